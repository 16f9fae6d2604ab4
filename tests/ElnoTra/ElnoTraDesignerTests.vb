Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Threading
Imports System.Windows.Forms
Imports WelraTix

' The events designer (ElnoTra) over an engine made as Form_Start makes it: the designer control
' loads an event through its Loader and saves it back; Globals_Form edits the engine's globals.
<TestFixture>
Public Class ElnoTraDesignerTests


    Private m_Engine As DccEngine

    <SetUp>
    Public Sub SetUp()
        m_Engine = New DccEngine()
        m_Engine.Init(New NoLog, True)
    End Sub

    <TearDown>
    Public Sub TearDown()
        m_Engine.Shutdown()
        DccEngine.CurrentEngine = Nothing
    End Sub

    <Test>
    Public Sub Loader_LoadsEventIntoHost_SaveWritesAddedActivityAndRulesBack()
        Const Wf As String = "http://schemas.microsoft.com/winfx/2006/xaml/workflow"
        Dim ev As WFEvent = New Block() With {.Engine = m_Engine}.Event_OnBlockEnter.AddNew()
        Dim root As XElement = XElement.Parse(ev.WorkflowXoml)
        root.Add(XElement.Parse("<IfElseActivity xmlns=""" & Wf & """ xmlns:x=""http://schemas.microsoft.com/winfx/2006/xaml"" x:Name=""ifElse1"">" &
                                "<IfElseBranchActivity x:Name=""high""><IfElseBranchActivity.Condition><RuleConditionReference ConditionName=""IsHigh"" /></IfElseBranchActivity.Condition></IfElseBranchActivity>" &
                                "</IfElseActivity>"))
        ev.WorkflowXoml = root.ToString()
        ev.RulesData = "<RuleDefinitions xmlns=""" & Wf & """><RuleDefinitions.Conditions><RuleExpressionCondition Name=""IsHigh"" Expression=""1 &gt; 0"" /></RuleDefinitions.Conditions></RuleDefinitions>"

        Using ctl As New ElnoTra.WorkflowDesignerControl
            ctl.LoadWorkflow(ev)
            Dim host As IDesignerHost = DirectCast(ctl.GetService(GetType(IDesignerHost)), IDesignerHost)
            Assert.That(host.Container.Components("high"), [Is].Not.Null)

            DirectCast(host.GetDesigner(host.RootComponent), IToolboxUser).ToolPicked(New ToolboxItem(GetType(BrilaVia.Message_Activity)))
            ctl.Save()
        End Using
        Assert.That(ev.WorkflowXoml, Does.Contain("Message_Activity").And.Contain("ifElse1"))
        Assert.That(ev.RulesData, Does.Contain("RuleExpressionCondition"))
    End Sub

    <Test>
    Public Sub GlobalsForm_AddAndDeleteChangeEngineGlobals()
        Dim globals As WFGlobalVariable_List = m_Engine.GlobalVariables
        Dim before As Integer = globals.Count
        Using gf As New ElnoTra.Globals_Form
            gf.OurGlobals = globals
            gf.Show()
            DirectCast(gf.Controls("Add_Button"), Button).PerformClick()
            Assert.That(globals.Count, [Is].EqualTo(before + 1))

            Dim added As WFGlobalVariable = globals(globals.Count - 1)
            DirectCast(gf.Controls("Globals_ListBox"), ListBox).SelectedItem = added
            DirectCast(gf.Controls("Delete_Button"), Button).PerformClick()
            Assert.That(globals.Contains(added), [Is].False)
            Assert.That(globals.Count, [Is].EqualTo(before))
        End Using
    End Sub
End Class
