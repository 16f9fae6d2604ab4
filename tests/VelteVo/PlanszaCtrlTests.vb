Imports System.Drawing
Imports System.Windows.Forms
Imports WelraTix
Imports VelteVo

' The board control of Form_Start on a sheet of a new engine, driven through its own mouse and
' paint handlers as a click, a drag or a repaint would drive it. Cells are 40 pixels (the sheet's
' default), so the pixel (40 * x + 20, 40 * y + 20) is the middle of cell (x, y).
<TestFixture>
Public Class PlanszaCtrlTests


    Private Class Plansza
        Inherits PlanszaCtrl
        Public Sub Klik(x As Integer, y As Integer)
            Dim e As New MouseEventArgs(MouseButtons.Left, 1, 40 * x + 20, 40 * y + 20, 0)
            OnMouseDown(e)
            OnMouseUp(e)
        End Sub
        Public Sub Przeciagnij(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
            OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, 40 * x1 + 20, 40 * y1 + 20, 0))
            OnMouseMove(New MouseEventArgs(MouseButtons.Left, 0, 40 * x2 + 20, 40 * y2 + 20, 0))
            OnMouseUp(New MouseEventArgs(MouseButtons.Left, 1, 40 * x2 + 20, 40 * y2 + 20, 0))
        End Sub
        Public Function Obraz() As Bitmap
            Dim b As New Bitmap(200, 120)
            Using g = Graphics.FromImage(b)
                OnPaint(New PaintEventArgs(g, New Rectangle(0, 0, 200, 120)))
            End Using
            Return b
        End Function
    End Class

    Private m_Sheet As Sheet
    Private m_Plansza As Plansza

    <SetUp>
    Public Sub SetUp()
        Dim e As New DccEngine()
        e.Init(New NoLog, True)
        m_Sheet = e.Sheets(0)
        m_Plansza = New Plansza With {.Size = New Size(400, 300)}
        m_Plansza.Sheet = m_Sheet
    End Sub

    <TearDown>
    Public Sub TearDown()
        m_Plansza.Dispose()
    End Sub

    Private Function Tor(x As Integer, y As Integer) As PlanszaTor
        Dim t As New PlanszaTor(Corners.Corner7_Left, Corners.Corner3_Right)
        m_Sheet.Cells_Set(x, y, t)
        Return t
    End Function

    <Test>
    Public Sub NewElement_PlacesCopiesInTheClickedCells()
        Dim wzor As New PlanszaTor(Corners.Corner7_Left, Corners.Corner3_Right)
        m_Plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, Nothing, wzor)
        m_Plansza.Klik(2, 1)
        m_Plansza.Klik(3, 1)
        Assert.That(m_Sheet.Cells_Get(2, 1), [Is].TypeOf(Of PlanszaTor)())
        Assert.That(m_Sheet.Cells_Get(3, 1), [Is].TypeOf(Of PlanszaTor)())
        Assert.That(wzor.Sheet, [Is].Null)
    End Sub

    <Test>
    Public Sub Move_DragsTheElementToAnotherCell()
        Dim t = Tor(1, 1)
        m_Plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybPrzesuwanieElementu, Nothing, Nothing)
        m_Plansza.Przeciagnij(1, 1, 4, 2)
        Assert.That(m_Sheet.Cells_Get(1, 1), [Is].Null)
        Assert.That(m_Sheet.Cells_Get(4, 2), [Is].SameAs(t))
    End Sub

    <Test>
    Public Sub Delete_RemovesTheElementAndItsEmptiedBlock()
        Dim t = Tor(1, 1)
        m_Plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybBlok, Nothing, Nothing)
        m_Plansza.Klik(1, 1)
        Assert.That(m_Sheet.Engine.Blocks.Count, [Is].EqualTo(1))
        m_Plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybDelete, Nothing, Nothing)
        m_Plansza.Klik(1, 1)
        Assert.That(m_Sheet.Cells_List.Count, [Is].EqualTo(0))
        Assert.That(m_Sheet.Engine.Blocks.Count, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub Block_NextTrackJoinsTheBlock_SecondClickTakesItOut()
        Dim t1 = Tor(1, 1), t2 = Tor(2, 1)
        m_Plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybBlok, Nothing, Nothing)
        m_Plansza.Klik(1, 1)
        m_Plansza.Klik(2, 1)
        Assert.That(t2.Block, [Is].SameAs(t1.Block).And.Not.Null)
        m_Plansza.Klik(2, 1)
        Assert.That(t2.Block, [Is].Null)
        Assert.That(t1.Block.Cells.Count, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub Drawing_TwoClicksMakeARectangle()
        m_Plansza.Tryb_StartDrawing(Nothing, New Shapes.Shape_Rect())
        m_Plansza.Klik(1, 1)
        m_Plansza.Klik(3, 2)
        Assert.That(m_Sheet.Shapes.Count, [Is].EqualTo(1))
        Dim p = m_Sheet.Shapes(0).Points
        Assert.That({p(0).X, p(0).Y, p(1).X, p(1).Y}, [Is].EqualTo({1, 1, 3, 2}))
    End Sub

    <Test>
    Public Sub Paint_DrawsTheTrackOnTheBackground()
        Tor(0, 0)
        Dim tlo = m_Sheet.Engine.Parameters.Plansza_Tlo.ToArgb()
        Using b = m_Plansza.Obraz()
            Assert.That(b.GetPixel(20, 20).ToArgb(), [Is].Not.EqualTo(tlo))
            Assert.That(b.GetPixel(60, 60).ToArgb(), [Is].EqualTo(tlo))
        End Using
    End Sub

    <Test>
    Public Sub RunMode_ClickOnSwitch_ChangesItsState()
        Dim sw As New Switch(Corners.Corner7_Left, Corners.Corner3_Right, Corners.Corner2_RightTop)
        m_Sheet.Cells_Set(1, 1, sw)
        m_Sheet.Engine.EditMode = False
        Dim przed = sw.Status(0)
        m_Plansza.Klik(1, 1)
        Assert.That(sw.Status(0), [Is].Not.EqualTo(przed))
    End Sub

    <Test>
    Public Sub RunMode_ShortcutKey_SwitchesTheBoundElement()
        Dim sw As New Switch(Corners.Corner7_Left, Corners.Corner3_Right, Corners.Corner2_RightTop)
        m_Sheet.Cells_Set(1, 1, sw)
        sw.Key_Key = Keys.F5
        m_Sheet.Engine.EditMode = False
        Dim przed = sw.Status(0)
        Dim e As New KeyEventArgs(Keys.F5)
        m_Plansza.OnKeyDown_Wykonaj(e)
        Assert.That(e.Handled, [Is].True)
        Assert.That(sw.Status(0), [Is].Not.EqualTo(przed))
    End Sub

    ' A turntable takes a train in on one track and out on the opposite end of the bridge; a
    ' transfer table's turn corner keeps the target among its Tracks_Count / 2 positions.
    <Test>
    Public Sub Turntable_ExitIsOpposite_TransferTableTurnStaysInRange()
        Dim tt As New Turntable()
        m_Sheet.Cells_Set(0, 0, tt)
        Dim el As CellBase = Nothing, gk() As CellBase.Chodzenie_ZWejDoWieluWyjsc_Kierunki = Nothing
        Assert.That(tt.Chodzenie_ZWejDoWieluWyjsc(Corners.Turntable_TrackNo + 3, el, gk, False), [Is].True)
        Assert.That(gk.Select(Function(k) CInt(k.KierunekDo)), [Is].EqualTo({Corners.Turntable_TrackNo + 15}))

        Dim pt As New Turntable With {.Tracks_Count = 8, .IsTransferTable = True}
        m_Sheet.Cells_Set(5, 0, pt)
        m_Sheet.Engine.EditMode = False
        m_Plansza.Klik(8, 3)
        Assert.That(pt.RequiredPosition, [Is].LessThan(4))
    End Sub

    ' A track put on a turntable that a stored route uses is refused, and the route keeps its node.
    <Test>
    Public Sub NewTrackOnTurntableInRoute_IsRefused()
        Dim tt As New Turntable()
        m_Sheet.Cells_Set(0, 0, tt)
        Dim n As New RouteNode(New Route(False, m_Sheet.Engine), tt, Corners.Turntable_TrackNo, Corners.aaNon)
        Assert.Throws(Of NotSupportedException)(Sub() m_Sheet.Cells_Set(1, 1, New PlanszaTor(Corners.Corner7_Left, Corners.Corner3_Right)))
        Assert.That(n.Cell, [Is].SameAs(tt))
    End Sub

    ' Real mouse events (xdotool on the test's X display) on the board in a shown window: under
    ' Mono the button-up of a double click that opened a dialog was lost, so the next single click
    ' came as a double click (a dialog again in design mode, no switching in run mode).
    <Test, Timeout(30000)>
    Public Sub DialogZDwukliku_NastepnyKlikJestPojedynczy()
        Dim sw As New Switch(Corners.Corner7_Left, Corners.Corner3_Right, Corners.Corner2_RightTop)
        m_Sheet.Cells_Set(1, 1, sw)
        m_Sheet.Cells_Set(3, 1, sw.Clone())
        Dim dialogi As Integer = 0
        Using f As New Form With {.ClientSize = m_Plansza.Size}, t As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   For Each d As Form In Application.OpenForms
                                       If d.Modal Then dialogi += 1 : d.Close() : Exit For
                                   Next
                               End Sub
            f.Controls.Add(m_Plansza)
            f.Show()
            t.Start()
            Mysz(1, 1, 2)
            Mysz(3, 1, 1)
            m_Sheet.Engine.EditMode = False
            Dim przed = sw.Status(0)
            Mysz(1, 1, 1)
            Assert.That(dialogi, [Is].EqualTo(1))
            Assert.That(sw.Status(0), [Is].Not.EqualTo(przed))
        End Using
    End Sub

    ' Clicks the middle of cell (x, y) with the X pointer, and lets the board take the events.
    Private Sub Mysz(x As Integer, y As Integer, klikniecia As Integer)
        Application.DoEvents()
        Dim p = m_Plansza.PointToScreen(New Point(40 * x + 20, 40 * y + 20))
        Using xdo = Process.Start("xdotool", String.Format("mousemove {0} {1} click --repeat {2} 1", p.X, p.Y, klikniecia))
            Dim koniec = Date.Now.AddSeconds(1)
            While Not xdo.HasExited OrElse Date.Now < koniec
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
        End Using
    End Sub

End Class
