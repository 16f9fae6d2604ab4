Imports System.Windows.Forms
Imports WelraTix
Imports VelteVo

' The routes and timetables windows on a layout of four blocks and two switches:
'   Block1 (0,0) - (1,0) - S1 (2,0) - (3,0) - Block2 (4,0)
'                          S1 turns to (3,1) - S2 (4,1) - Block3 (5,1)
'                                              S2 turns to (5,2) - Block4 (6,2)
<TestFixture>
Public Class RoutesTimetablesTests


    Private m_Engine As DccEngine
    Private m_Blocks(3) As Block
    Private m_S1, m_S2 As Switch
    Private m_Form As Form
    Private m_Watchdog As System.Windows.Forms.Timer

    <SetUp>
    Public Sub SetUp()
        ' The engine posts the steps of setting a route to the context it is made on, as the
        ' program's window thread has it.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        m_Engine = New DccEngine()
        m_Engine.Init(New NoLog, True)
        Dim sh As Sheet = m_Engine.Sheets(0)
        For Each x In {0, 1, 3, 4}
            sh.Cells_Set(x, 0, New PlanszaTor(Corners.Corner7_Left, Corners.Corner3_Right))
        Next
        m_S1 = New Switch(Corners.Corner7_Left, Corners.Corner3_Right, Corners.Corner4_RightBottom)
        sh.Cells_Set(2, 0, m_S1)
        sh.Cells_Set(3, 1, New PlanszaTor(Corners.Corner0_LeftTop, Corners.Corner3_Right))
        m_S2 = New Switch(Corners.Corner7_Left, Corners.Corner3_Right, Corners.Corner4_RightBottom)
        sh.Cells_Set(4, 1, m_S2)
        sh.Cells_Set(5, 1, New PlanszaTor(Corners.Corner7_Left, Corners.Corner3_Right))
        sh.Cells_Set(5, 2, New PlanszaTor(Corners.Corner0_LeftTop, Corners.Corner3_Right))
        sh.Cells_Set(6, 2, New PlanszaTor(Corners.Corner7_Left, Corners.Corner3_Right))
        Dim p(,) As Integer = {{0, 0}, {4, 0}, {5, 1}, {6, 2}}
        For i = 0 To 3
            m_Blocks(i) = New Block With {.Engine = m_Engine, .Name = "Block" & (i + 1)}
            sh.Cells_Get(p(i, 0), p(i, 1)).Block = m_Blocks(i)
        Next
        ' A message box (a refused route or choice) is closed, so the test fails instead of hanging.
        m_Watchdog = New System.Windows.Forms.Timer With {.Interval = 500}
        AddHandler m_Watchdog.Tick, Sub()
                                        For Each f As Form In Application.OpenForms
                                            If f.Modal Then
                                                f.DialogResult = DialogResult.Cancel
                                                Return
                                            End If
                                        Next
                                    End Sub
        m_Watchdog.Start()
    End Sub

    <TearDown>
    Public Sub TearDown()
        m_Watchdog.Dispose()
        If m_Form IsNot Nothing Then m_Form.Dispose()
        ShutDownEngine(m_Engine)
    End Sub

    Private Function Ctl(Of T As Control)(name As String) As T
        Return CType(m_Form.Controls.Find(name, True)(0), T)
    End Function

    ' Block1's right end into Block2, then into Block4: the second route from the same block end is
    ' found although the first is stored, and setting each throws its switches.
    <Test>
    Public Sub RoutesForm_TwoRoutesFromOneBlockEnd_AreStoredAndSet()
        m_Form = New Plansza_fRoutes With {.ourEngine = m_Engine}
        m_Form.Show()
        Ctl(Of ComboBox)("ComboBox_BlokZ").SelectedItem = m_Blocks(0)
        Ctl(Of ComboBox)("ComboBox_KoniecZ").SelectedItem = Block.BlockEnds.RightTopEnd
        Ctl(Of ComboBox)("ComboBox_KoniecDo").SelectedItem = Block.BlockEnds.LeftBottomEnd
        For Each doBloku In {m_Blocks(1), m_Blocks(3)}
            Ctl(Of ComboBox)("ComboBox_BlokDo").SelectedItem = doBloku
            Ctl(Of Button)("Button_Nowy").PerformClick()
        Next
        Assert.That(m_Engine.Routes.Select(Function(r) r.Name), [Is].EqualTo({"Block1 - Block2", "Block1 - Block4"}))

        Dim lista = Ctl(Of ListBox)("ListBox_Routes")
        lista.SelectedIndex = 1
        Ctl(Of Button)("Button_Ustaw").PerformClick()
        Application.DoEvents()
        Assert.That({m_S1.Status(0), m_S2.Status(0)}, [Is].EqualTo({Switch.Statuses.NotStraight, Switch.Statuses.NotStraight}))
        lista.SelectedIndex = 0
        Ctl(Of Button)("Button_Ustaw").PerformClick()
        Application.DoEvents()
        Assert.That(m_S1.Status(0), [Is].EqualTo(Switch.Statuses.Straight))
    End Sub

    ' Picks the item shown as tekst in a drop-down cell of the grid's last row, as a user does;
    ' Nothing opens the cell and leaves it as it is.
    Private Sub Wybierz(siatka As String, kolumna As String, tekst As String)
        Dim grid = Ctl(Of DataGridView)(siatka)
        grid.CurrentCell = grid.Rows(grid.RowCount - 1).Cells(kolumna)
        grid.BeginEdit(True)
        Dim cb = CType(grid.EditingControl, ComboBox)
        If tekst IsNot Nothing Then cb.SelectedIndex = cb.FindStringExact(tekst)
        grid.EndEdit()
    End Sub

    ' A block-to-block entry and a start-timetable entry made in the grids: every drop-down's
    ' choice reaches the entry, and a drop-down opened and left keeps the entry's value.
    <Test>
    Public Sub TimeTablesForm_GridChoices_ReachTheEntries()
        m_Form = New TimeTables_Form With {.Engine = m_Engine}
        m_Form.Show()
        Ctl(Of Button)("Button_Nowy").PerformClick()
        Ctl(Of Button)("Button_WpisNowy").PerformClick()
        Wybierz("DataGridView_Wpisy", "Col_TimeMode", "Time from the start")
        Wybierz("DataGridView_Wpisy", "Col_ErrorMode", "Stop the timetable")
        Ctl(Of Button)("Button_StartDodaj").PerformClick()
        Wybierz("DataGridView_Start", "Col_StartBlok", "Block1")
        Ctl(Of Button)("Button_KoniecDodaj").PerformClick()
        Wybierz("DataGridView_Koniec", "Col_KoniecBlok", "Block2")
        Ctl(Of Button)("Button_WpisNowy").PerformClick()
        Wybierz("DataGridView_Wpisy", "Col_Typ", "StartTimeTable")
        Wybierz("DataGridView_Wpisy", "Col_TimeTableRef", m_Engine.TimeTables(0).Name)
        Wybierz("DataGridView_Wpisy", "Col_Operacja", "Pause")
        Wybierz("DataGridView_Wpisy", "Col_TimeMode", Nothing)

        Dim tt = m_Engine.TimeTables(0)
        Dim n = tt.Nodes(0)
        Assert.That({n.TimeMode, n.ErrorMode}, [Is].EqualTo({TimeTableNode.TimeModes.StartTime, TimeTableNode.ErrorModes.StopOnError}))
        Assert.That(n.StartBlocks(0).Block, [Is].SameAs(m_Blocks(0)))
        Assert.That(n.EndBlocks(0).Block, [Is].SameAs(m_Blocks(1)))
        Assert.That(tt.Nodes(1).TimeTableRef, [Is].SameAs(tt))
        Assert.That(tt.Nodes(1).TimeTable_Operation, [Is].EqualTo(TimeTableNode.TimeTable_Operations.Operation_Pause))
        Assert.That(tt.Nodes(1).TimeMode, [Is].EqualTo(TimeTableNode.TimeModes.WaitTime))
    End Sub

    ' A timetable there and back against the DDW stand-in, with the blocks' sensors on FB 11 and 14:
    ' Block1 to Block4, back to Block1 once the train has stopped in Block4, then a wait for it to
    ' come into Block1. Each entry goes on only once the train has arrived in its start block.
    <Test>
    Public Sub TimeTable_ThereAndBack_RunsToItsEnd()
        Using st As New StationProcess("ddw", "12398")
            Dim s As DDW.DDWSystem = ListaFabrykSystemow.WezListe().OfType(Of DDW.DDWFabryka)().First().Nowy()
            s.Port = 12398
            s.Engine = m_Engine
            For Each i In {0, 3}
                Dim w As New WiezSystemAPulpit(New WelraTix.DDW.DDWFeedback With {.System = s, .Adres = 11 + i}, m_Blocks(i), 1, 1)
            Next
            Dim lok As Train = m_Engine.Trains.AddNew()
            lok.Address = 3
            m_Blocks(0).CurrentTrain = lok
            Dim tt As TimeTable = m_Engine.TimeTables.AddNew()
            m_Engine.TimeTables.Add(tt)
            Wpis(tt, TimeTableNode.Types.FromBlockToBlock, TimeTableNode.TimeModes.StartTime, m_Blocks(0), Block.BlockEnds.RightTopEnd, m_Blocks(3), Block.BlockEnds.LeftBottomEnd)
            Wpis(tt, TimeTableNode.Types.FromBlockToBlock, TimeTableNode.TimeModes.WaitTime, m_Blocks(3), Block.BlockEnds.LeftBottomEnd, m_Blocks(0), Block.BlockEnds.RightTopEnd)
            Wpis(tt, TimeTableNode.Types.WaitForTrainInBlock, TimeTableNode.TimeModes.WaitTime, m_Blocks(0), Block.BlockEnds.RightTopEnd).WaitForTrainEnter = True
            Try
                m_Engine.EditMode = False
                m_Engine.ConnectToDCCSystems()
                m_Engine.PowerStatus_Set(DccEngine.PowerStatuses.Status_0Normalny, Nothing)
                st.Command("fb 11 on")
                tt.DoSTART(False)
                WaitFor(Function() lok.Speed > 0)
                st.Command("fb 14 on")
                st.Command("fb 11 off")
                WaitFor(Function() tt.Nodes(1).DepartureTime IsNot Nothing, 30)
                Assert.That(tt.Nodes(1).ArrivalTime, [Is].Not.Null)
                st.Command("fb 11 on")
                st.Command("fb 14 off")
                WaitFor(Function() tt.Status = TimeTable.Statuses.Stopped, 30)
                Assert.That(tt.Nodes(2).ArrivalTime, [Is].Not.Null)
                Assert.That(m_Blocks(0).CurrentTrain, [Is].SameAs(lok))
            Finally
                m_Engine.DisconnectFromDCCSystems()
            End Try
        End Using
    End Sub

    ' The clock is held and moved by hand: 10 minutes running, then paused. Stopping keeps those 10
    ' minutes, and so does a later stop of the stopped timetable.
    <Test>
    Public Sub TimeTable_StopAfterPause_KeepsRunningTime()
        m_Engine.Clock_IsRunning = False
        Dim t0 As New Date(2026, 1, 1, 8, 0, 0)
        m_Engine.Clock_CurrTime = t0
        Dim tt As TimeTable = m_Engine.TimeTables.AddNew()
        m_Engine.TimeTables.Add(tt)
        Wpis(tt, TimeTableNode.Types.FromBlockToBlock, TimeTableNode.TimeModes.WaitTime, m_Blocks(0), Block.BlockEnds.RightTopEnd, m_Blocks(3), Block.BlockEnds.LeftBottomEnd)
        tt.DoSTART(False)
        m_Engine.Clock_CurrTime = t0.AddMinutes(10)
        tt.DoPAUSE(True, False)
        m_Engine.Clock_CurrTime = t0.AddMinutes(15)
        tt.DoSTOP()
        Assert.That(tt.Status, [Is].EqualTo(TimeTable.Statuses.Stopped))
        Assert.That(tt.RunningTime, [Is].EqualTo(TimeSpan.FromMinutes(10)))
        m_Engine.Clock_CurrTime = t0.AddMinutes(20)
        tt.DoSTOP()
        Assert.That(tt.RunningTime, [Is].EqualTo(TimeSpan.FromMinutes(10)))
    End Sub

    ' Deleting an entry of a timetable that was never started makes no other entry current.
    <Test>
    Public Sub TimeTable_DeleteEntryWhenNotStarted_MarksNoEntry()
        Dim tt As TimeTable = m_Engine.TimeTables.AddNew()
        m_Engine.TimeTables.Add(tt)
        Wpis(tt, TimeTableNode.Types.FromBlockToBlock, TimeTableNode.TimeModes.WaitTime, m_Blocks(0), Block.BlockEnds.RightTopEnd)
        Wpis(tt, TimeTableNode.Types.FromBlockToBlock, TimeTableNode.TimeModes.WaitTime, m_Blocks(1), Block.BlockEnds.RightTopEnd)
        tt.Nodes.RemoveAt(0)
        Assert.That(tt.CurrItem, [Is].Null)
        Assert.That(tt.Nodes(0).ErrorDesc, [Is].Null)
    End Sub

    Private Function Wpis(tt As TimeTable, typ As TimeTableNode.Types, tryb As TimeTableNode.TimeModes, z As Block, zKonca As Block.BlockEnds, Optional doBloku As Block = Nothing, Optional doKonca As Block.BlockEnds = Nothing) As TimeTableNode
        Dim n As New TimeTableNode(tt) With {.Type = typ, .TimeMode = tryb, .Time = Nothing}
        tt.Nodes.Add(n)
        Dim b As New TimeTableBlock(n, TimeTableBlock.BlockTypes.StartBlock) With {.Block = z, .BlockEnd = zKonca}
        If doBloku IsNot Nothing Then b = New TimeTableBlock(n, TimeTableBlock.BlockTypes.EndBlock) With {.Block = doBloku, .BlockEnd = doKonca}
        Return n
    End Function

End Class
