Imports System.Windows.Forms
Imports WelraTix
Imports VelteVo

' The timetables, routes and CV sets windows, made as Form_Start makes them (a new window given the
' engine, then shown) and worked through their buttons as a user's clicks would.
<TestFixture>
Public Class WindowsTests


    Private m_Engine As DccEngine
    Private m_Form As Form
    Private m_Watchdog As System.Windows.Forms.Timer

    <SetUp>
    Public Sub SetUp()
        m_Engine = New DccEngine()
        m_Engine.Init(New NoLog, True)
        ' An error message box fails the test instead of hanging the run.
        m_Watchdog = Answer(DialogResult.Cancel, 3000)
    End Sub

    <TearDown>
    Public Sub TearDown()
        m_Watchdog.Dispose()
        If m_Form IsNot Nothing Then m_Form.Dispose()
    End Sub

    Private Function Ctl(Of T As Control)(name As String) As T
        Return CType(m_Form.Controls.Find(name, True)(0), T)
    End Function

    Private Sub Click(name As String)
        Ctl(Of Button)(name).PerformClick()
    End Sub

    ''' <summary>
    ''' Answers the next message box (or other modal window) with r after ms, as the user would.
    ''' </summary>
    Private Shared Function Answer(r As DialogResult, ms As Integer) As System.Windows.Forms.Timer
        Dim t As New System.Windows.Forms.Timer With {.Interval = ms}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Modal Then
                                       t.Stop()
                                       f.DialogResult = r
                                       Return
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    <Test>
    Public Sub TimeTablesForm_New_AddsTimetableWithEntry()
        m_Form = New TimeTables_Form With {.Engine = m_Engine}
        m_Form.Show()
        Click("Button_Nowy")
        Click("Button_WpisNowy")
        Click("Button_StartDodaj")

        Assert.That(m_Engine.TimeTables.Count, [Is].EqualTo(1))
        Dim tt = m_Engine.TimeTables(0)
        Assert.That(Ctl(Of TextBox)("TextBox_Nazwa").Text, [Is].EqualTo(tt.Name))
        Assert.That(tt.Nodes.Count, [Is].EqualTo(1))
        Assert.That(tt.Nodes(0).StartBlocks.Count, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub TimeTablesForm2_StartAndStop()
        Dim tt = m_Engine.TimeTables.AddNew()
        m_Engine.TimeTables.Add(tt)
        tt.Nodes.Add(New TimeTableNode(tt))
        m_Form = New TimeTables_Form2 With {.Engine = m_Engine}
        m_Form.Show()

        Click("Button_Start")
        Assert.That(tt.Status, [Is].EqualTo(TimeTable.Statuses.Running))
        Click("Button_PauzaAll")
        Assert.That(tt.Status, [Is].EqualTo(TimeTable.Statuses.Paused))
        Click("Button_Stop")
        Assert.That(tt.Status, [Is].EqualTo(TimeTable.Statuses.Stopped))
    End Sub

    ' Blocks A (0,0) and B (2,0) joined by a plain track: a route from A's right end into B's left
    ' end.
    <Test>
    Public Sub RoutesForm_New_MakesRouteBetweenBlocks()
        Dim sh As Sheet = m_Engine.Sheets(0)
        For x = 0 To 2
            sh.Cells_Set(x, 0, New PlanszaTor(Corners.Corner7_Left, Corners.Corner3_Right))
        Next
        For Each p In {New With {.X = 0, .Name = "A"}, New With {.X = 2, .Name = "B"}}
            Dim b As New Block()
            b.Engine = m_Engine
            b.Name = p.Name
            sh.Cells_Get(p.X, 0).Block = b
        Next
        m_Form = New Plansza_fRoutes With {.ourEngine = m_Engine}
        m_Form.Show()
        Ctl(Of ComboBox)("ComboBox_BlokZ").SelectedIndex = 0
        Ctl(Of ComboBox)("ComboBox_KoniecZ").SelectedItem = Block.BlockEnds.RightTopEnd
        Ctl(Of ComboBox)("ComboBox_BlokDo").SelectedIndex = 1
        Ctl(Of ComboBox)("ComboBox_KoniecDo").SelectedItem = Block.BlockEnds.LeftBottomEnd
        Click("Button_Nowy")

        Assert.That(m_Engine.Routes.Count, [Is].EqualTo(1))
        Dim r = m_Engine.Routes(0)
        Assert.That(r.Name, [Is].EqualTo("A - B"))
        Assert.That(r.Nodes.Select(Function(n) n.Cell.X), [Is].EqualTo({0, 1, 2}))
        Assert.That(Ctl(Of ListBox)("ListBox_Wezly").Items.Count, [Is].EqualTo(3))
    End Sub

    <Test>
    Public Sub CVSetsForm_Delete_RemovesSet()
        Dim keep As CVSet = m_Engine.CVSets.AddNew()
        Dim gone As CVSet = m_Engine.CVSets.AddNew()
        m_Form = New Form_CVSets With {.ourEngine = m_Engine}
        m_Form.Show()
        Ctl(Of ListBox)("ListBox_CVSets").SelectedItem = gone
        Answer(DialogResult.Yes, 50)
        Click("Button_Usun")

        Assert.That(m_Engine.CVSets, [Is].EqualTo({keep}))
    End Sub

End Class
