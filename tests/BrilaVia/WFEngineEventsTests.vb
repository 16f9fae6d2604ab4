Imports System.Threading
Imports System.Windows.Forms
Imports WelraTix

' Events (workflows) through DccEngine as the program joins them: the engine loads BrilaVia.dll
' from WelraTix.dll's folder (LoadWFEngine), CompileAll compiles the events and the blocks run them
' (RunEvents) on a UI synchronisation context, as in the program. Inside the demo limits.
<TestFixture>
Public Class WFEngineEventsTests

    Private Const Wf As String = "http://schemas.microsoft.com/winfx/2006/xaml/workflow"

    Private Class ListLog
        Implements CydaRio.ILog
        Public ReadOnly Lines As New List(Of String)
        Public Sub Send(Message As String, MsgType As CydaRio.ILog.MessageType) Implements CydaRio.ILog.Send
            SyncLock Lines
                Lines.Add(MsgType.ToString & ": " & Message)
            End SyncLock
        End Sub
        Public Sub SendProgress(Message As String, Percentage As Integer) Implements CydaRio.ILog.SendProgress
        End Sub
        Public Function Has(text As String) As Boolean
            SyncLock Lines
                Return Lines.Any(Function(l) l.Contains(text))
            End SyncLock
        End Function
    End Class

    Private m_Log As ListLog
    Private m_Engine As DccEngine

    <SetUp>
    Public Sub SetUp()
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        m_Log = New ListLog
        m_Engine = New DccEngine()
        m_Engine.Init(m_Log, True)
    End Sub

    <TearDown>
    Public Sub TearDown()
        m_Engine.Shutdown()
        DccEngine.CurrentEngine = Nothing
        SynchronizationContext.SetSynchronizationContext(Nothing)
    End Sub

    ''' <summary>Adds an event to the list and puts the given activities (XOML) into its workflow.</summary>
    Private Shared Function AddEvent(list As WFEvent_List, activities As String, Optional rules As String = Nothing) As WFEvent
        Dim ev As WFEvent = list.AddNew()
        Dim root As XElement = XElement.Parse(ev.WorkflowXoml)
        Dim body As XElement = XElement.Parse("<r xmlns=""" & Wf & """ xmlns:x=""http://schemas.microsoft.com/winfx/2006/xaml"" xmlns:b=""clr-namespace:BrilaVia;Assembly=BrilaVia"">" & activities & "</r>")
        root.Add(body.Elements())
        ev.WorkflowXoml = root.ToString()
        ev.RulesData = rules
        Return ev
    End Function

    Private Shared Function Message(text As String) As String
        Return "<b:Message_Activity x:Name=""" & text.Replace(" ", "_") & """ Message=""" & text & """ />"
    End Function

    <Test>
    Public Sub TrainEntersBlock_OnBlockEnterMessageReachesLog()
        Dim sh As Sheet = m_Engine.Sheets(0)
        For x = 0 To 4
            sh.Cells_Set(x, 0, New PlanszaTor(Corners.Corner7_Left, Corners.Corner3_Right))
        Next
        Dim a As New Block() With {.Engine = m_Engine}
        sh.Cells_Get(1, 0).Block = a
        Dim b As New Block() With {.Engine = m_Engine}
        sh.Cells_Get(3, 0).Block = b
        Dim t As Train = m_Engine.Trains.AddNew()
        t.Name = "BR 52"
        a.CurrentTrain = t
        AddEvent(b.Event_OnBlockEnter, Message("BR 52 entered"))
        m_Engine.CompileAll()
        m_Engine.EditMode = False

        Assert.That(a.RUN(Block.STARTInfo_Modes.StartTrain, Block.BlockEnds.RightTopEnd, "Test", Nothing), [Is].True)
        b.FeedbackFromDCCItem(1, Nothing, IBindToDCCItem.FeedbackReason.NormalFeedback, Nothing, Nothing)
        WaitFor(Function() m_Log.Has("BR 52 entered"), 30)

        Assert.That(b.CurrentTrain, [Is].SameAs(t))
        Assert.That(m_Log.Lines, Has.Some.EqualTo("Log: BR 52 entered"))
    End Sub

    <Test>
    Public Sub IfElseOnGlobalVariable_TakesMatchingBranch()
        Dim limit As WFGlobalVariable = m_Engine.GlobalVariables.AddNew()
        limit.Name = "Limit"
        limit.VariableType = WFGlobalVariable.VariableTypes.IntegerType
        Dim b As New Block() With {.Engine = m_Engine}
        AddEvent(b.Event_OnBlockEnter,
                 "<IfElseActivity x:Name=""ifElse1"">" &
                 "<IfElseBranchActivity x:Name=""high""><IfElseBranchActivity.Condition><RuleConditionReference ConditionName=""IsHigh"" /></IfElseBranchActivity.Condition>" & Message("high") & "</IfElseBranchActivity>" &
                 "<IfElseBranchActivity x:Name=""low"">" & Message("low") & "</IfElseBranchActivity>" &
                 "</IfElseActivity>",
                 "<RuleDefinitions xmlns=""" & Wf & """><RuleDefinitions.Conditions>" &
                 "<RuleExpressionCondition Name=""IsHigh"" Expression=""this.Globals.Limit &gt; 3"" />" &
                 "</RuleDefinitions.Conditions></RuleDefinitions>")
        m_Engine.CompileAll()

        limit.Value = 5
        b.Event_OnBlockEnter.RunEvents(New WFEventContext(m_Engine, Nothing, b))
        WaitFor(Function() m_Log.Has("high"), 30)
        limit.Value = 1
        b.Event_OnBlockEnter.RunEvents(New WFEventContext(m_Engine, Nothing, b))
        WaitFor(Function() m_Log.Has("low"), 30)

        Assert.That(m_Log.Lines.Where(Function(l) l.StartsWith("Log:")), [Is].EqualTo({"Log: high", "Log: low"}))
    End Sub

    <Test>
    Public Sub EmptyForLoopThenStringExpression_WorkflowGoesOnWithJoinedText()
        Dim b As New Block() With {.Engine = m_Engine}
        AddEvent(b.Event_OnBlockEnter,
                 "<b:ForLoop_Activity x:Name=""loop1"" StartValue=""1"" EndValue=""3"" />" &
                 "<b:StringExpression_Activity x:Name=""str1"" Argument1=""Loco"" Argument2=""-12"" />" &
                 "<b:Message_Activity x:Name=""msg1"" Message=""{ActivityBind str1,Path=SaveAsString}"" />")
        m_Engine.CompileAll()

        b.Event_OnBlockEnter.RunEvents(New WFEventContext(m_Engine, Nothing, b))
        WaitFor(Function() m_Log.Has("Loco-12"), 10)

        Assert.That(m_Log.Lines, Has.Some.EqualTo("Log: Loco-12"))
    End Sub

    <Test>
    Public Sub RunEvents_EventFailsToCompile_DoneCallbackStillRuns()
        Dim b As New Block() With {.Engine = m_Engine}
        AddEvent(b.Event_OnBlockEnter, "<b:Message_Activity x:Name=""bad"" Mesage=""typo"" />")
        Dim done As Boolean = False

        b.Event_OnBlockEnter.RunEvents(Sub(c) done = True, New WFEventContext(m_Engine, Nothing, b))
        WaitFor(Function() done, 10)

        Assert.That(done, [Is].True)
    End Sub

    <Test>
    Public Sub CompileAll_ErrorInEvent_LoggedWithLine()
        Dim b As New Block() With {.Engine = m_Engine}
        AddEvent(b.Event_OnBlockEnter, Message("ok") & "<b:Message_Activity x:Name=""bad"" Mesage=""typo"" />")

        Assert.Throws(Of ApplicationException)(Sub() m_Engine.CompileAll())

        Dim errors = m_Log.Lines.Where(Function(l) l.StartsWith("Error:")).ToList()
        Assert.That(errors.Count, [Is].EqualTo(1))
        StringAssert.Contains("_Workflow.xoml (3,", errors(0))
        StringAssert.Contains("Mesage", errors(0))
        Assert.That(b.Event_OnBlockEnter(0).NeedCompile(), [Is].True)
    End Sub

End Class
