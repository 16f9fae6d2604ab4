Imports WelraTix
Imports WelraTix.Shapes

''' <summary>
''' One sheet of the layout on a tab of Form_Start. It paints the sheet's shapes and cells
''' (CellBase.HandleOnDraw), operates the elements in run mode and designs the sheet in edit mode
''' with the cursor tool Form_Start picks through Tryb_Start / Tryb_StartDrawing; Tryb_Stop (Esc,
''' the arrow button, a change of edit mode) goes back to the plain pointer.
''' </summary>
Public Class PlanszaCtrl
    Inherits System.Windows.Forms.UserControl

    Public Enum TrybyKursora
        trybBrak                    'zwykły kursor: w trybie pracy przełącza elementy
        trybNowyElement             'stawia kopię wzoru (albo rysuje nowy kształt)
        trybZmianaElementu          'otwiera okno ustawień klikniętego elementu
        trybDelete
        trybPrzesuwanieElementu     'przeciągnięcie elementu na inne pole
        trybBlok                    'dołącza tor do bloku / odłącza go
        trybDrawingSelect           'zaznacza kształt; jego punkty można przeciągać
        trybDrawingDelete
    End Enum

    Private m_Sheet As Sheet
    Private m_TrybKursora As TrybyKursora = TrybyKursora.trybBrak
    Private m_Obraz As Image            'obrazek narzędzia, rysowany przy kursorze
    Private m_NowyElement As CellBase   'wzór: na planszę trafia jego kopia (Clone)
    Private m_NowyShape As ShapeBase    'wzór nowego kształtu
    Private m_CurrShape As ShapeBase    'kształt zaznaczony albo właśnie rysowany
    Private m_Rysowanie As Boolean      'ostatni punkt m_CurrShape idzie za myszą
    Private m_Uchwyt As RelativePoint   'punkt zaznaczonego kształtu przeciągany myszą
    Private m_MyszX As Integer = -1, m_MyszY As Integer = -1      'pole pod myszą (-1: mysz poza planszą)
    Private m_Mysz As Point                                       'położenie myszy
    Private m_ZX As Integer = -1, m_ZY As Integer = -1            'pole chwycone do przesunięcia
    Private m_MyszElement As CellBase   'element, który dostał OnMouseMove
    Private m_DoDialogu As CellBase     'element, którego okno otworzy OnMouseUp
    Private Shared ReadOnly m_Klawisze As New KeysConverter

    Public Sub New()
        DoubleBuffered = True
        ResizeRedraw = True
    End Sub

    Public Property Sheet() As Sheet
        Get
            Return m_Sheet
        End Get
        Set(ByVal value As Sheet)
            If m_Sheet IsNot Nothing Then
                RemoveHandler m_Sheet.CellItem_RefreshEvent, AddressOf Sheet_CellItem_Refresh
                RemoveHandler m_Sheet.Shape_RefreshEvent, AddressOf Sheet_Shape_Refresh
                RemoveHandler m_Sheet.Engine.Status_WEdycji_PoZmianieEvent, AddressOf Engine_Zmiana
                RemoveHandler m_Sheet.Engine.AfterPowerStatusChangedEvent, AddressOf Engine_ZmianaZasilania
            End If
            m_Sheet = value
            If m_Sheet IsNot Nothing Then
                AddHandler m_Sheet.CellItem_RefreshEvent, AddressOf Sheet_CellItem_Refresh
                AddHandler m_Sheet.Shape_RefreshEvent, AddressOf Sheet_Shape_Refresh
                AddHandler m_Sheet.Engine.Status_WEdycji_PoZmianieEvent, AddressOf Engine_Zmiana
                AddHandler m_Sheet.Engine.AfterPowerStatusChangedEvent, AddressOf Engine_ZmianaZasilania
                UstawPrzewijanie()
            End If
            Invalidate()
        End Set
    End Property

    Public ReadOnly Property TrybKursora() As TrybyKursora
        Get
            Return m_TrybKursora
        End Get
    End Property

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then Me.Sheet = Nothing
        MyBase.Dispose(disposing)
    End Sub

#Region "Tryby kursora"
    ''' <summary>
    ''' The image is drawn at the cross cursor as its picture (a cursor made from a bitmap does not
    ''' work under Mono). element is the pattern of trybNowyElement; the other modes pass Nothing.
    ''' </summary>
    Public Sub Tryb_Start(ByVal tryb As TrybyKursora, ByVal obraz As Image, ByVal element As CellBase)
        Tryb_Stop(tryb)
        m_NowyElement = element
        m_Obraz = obraz
        Cursor = Cursors.Cross
    End Sub

    Public Sub Tryb_StartDrawing(ByVal tryb As TrybyKursora, ByVal obraz As Image)
        Tryb_Start(tryb, obraz, Nothing)
    End Sub

    ''' <summary>
    ''' A new shape is a new element of the drawing: each click fixes a point of a copy of shape, until
    ''' it has MaxNoOfPoints; a line of many points ends with a double or right click.
    ''' </summary>
    Public Sub Tryb_StartDrawing(ByVal obraz As Image, ByVal shape As ShapeBase)
        Tryb_Start(TrybyKursora.trybNowyElement, obraz, Nothing)
        m_NowyShape = shape
    End Sub

    Public Sub Tryb_Stop(ByVal tryb As TrybyKursora)
        KoniecRysowania()
        m_TrybKursora = tryb
        m_NowyElement = Nothing
        m_Obraz = Nothing
        m_NowyShape = Nothing
        m_CurrShape = Nothing
        m_Uchwyt = Nothing
        m_ZX = -1
        Cursor = Cursors.Default
        Invalidate()
    End Sub

    Public Sub CurrShape_SetBorderColorFrom(ByVal shape As ShapeBase)
        If m_CurrShape IsNot Nothing Then shape.CopyBorderColorsTo(m_CurrShape)
    End Sub

    Public Sub CurrShape_SetFillColorsFrom(ByVal shape As ShapeBase)
        If m_CurrShape IsNot Nothing Then shape.CopyFillColorsTo(m_CurrShape)
    End Sub

    Public Sub MoveSheet(ByVal dx As Integer, ByVal dy As Integer)
        m_Sheet.Cells_MoveAll(dx, dy)
        UstawPrzewijanie()
        Invalidate()
    End Sub

    ''' <summary>
    ''' In run mode a key bound to elements of this sheet switches each of them as a click without a
    ''' position does.
    ''' </summary>
    Public Sub OnKeyDown_Wykonaj(ByVal e As KeyEventArgs)
        If m_Sheet Is Nothing OrElse m_Sheet.Engine.EditMode Then Exit Sub
        For Each el As CellBase In m_Sheet.Cells_FindByButtonKey(CInt(e.KeyCode), CInt(e.Modifiers))
            el.ChangeStateFromUI(False, -1, -1, Nothing)
            e.Handled = True
        Next
    End Sub
#End Region

#Region "Odświeżanie"
    Private Sub Sheet_CellItem_Refresh(ByVal caller As Sheet, ByVal PozX As Integer, ByVal PozY As Integer)
        Dim el As CellBase = caller.Cells_Get(PozX, PozY)
        Dim w As Integer = 1, h As Integer = 1
        If el IsNot Nothing Then
            PozX = el.X : PozY = el.Y : w = el.Width : h = el.Height
        End If
        UstawPrzewijanie()
        Dim r As Rectangle = Prostokat(PozX, PozY, w, h)
        r.Inflate(2, 2)
        Invalidate(r)
    End Sub

    Private Sub Sheet_Shape_Refresh(ByVal caller As Sheet, ByVal s As ShapeBase)
        Invalidate()
    End Sub

    Private Sub Engine_Zmiana(ByVal caller As Object, ByVal arg As EventArgs)
        Invalidate()
    End Sub

    Private Sub Engine_ZmianaZasilania(ByVal caller As Object, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        Invalidate()
    End Sub

    Private Sub UstawPrzewijanie()
        If AutoScroll <> m_Sheet.ShowScrollBars Then AutoScroll = m_Sheet.ShowScrollBars
        If AutoScroll Then AutoScrollMinSize = New Size((m_Sheet.WielkoscX + 1) * m_Sheet.CellSizeInPixels, (m_Sheet.WielkoscY + 1) * m_Sheet.CellSizeInPixels)
    End Sub

    Protected Overrides Sub OnScroll(ByVal se As ScrollEventArgs)
        MyBase.OnScroll(se)
        Invalidate()
    End Sub
#End Region

#Region "Rysowanie"
    Private Function Prostokat(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Rectangle
        Dim size As Integer = m_Sheet.CellSizeInPixels
        Return New Rectangle(x * size + AutoScrollPosition.X, y * size + AutoScrollPosition.Y, w * size, h * size)
    End Function

    Private Function NowyParam(ByVal g As Graphics) As Sheet_DrawParam
        Dim par As New Sheet_DrawParam(m_Sheet, g, AutoScrollPosition)
        par.IsDesignMode = m_Sheet.Engine.EditMode
        Return par
    End Function

    ''' <summary>
    ''' Background (the emergency colour while the power is in emergency stop), the grid when the sheet
    ''' asks for it, the shapes under the cells, the switching/error squares, the cells, then the
    ''' handles of the selected shape, the square of the field under a design tool and its picture.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If m_Sheet Is Nothing Then Exit Sub
        Dim prm As Parameters = m_Sheet.Engine.Parameters
        Dim par As Sheet_DrawParam = NowyParam(e.Graphics)
        Dim size As Integer = par.CellSizeInPixels
        If m_Sheet.Engine.PowerStatus2 = DccEngine.PowerStatuses.Status_1EmergencyStop Then
            e.Graphics.Clear(prm.Plansza_TloAwaria)
        Else
            e.Graphics.Clear(prm.Plansza_Tlo)
        End If
        If m_Sheet.DrawVerHorLines Then
            Using p As New Pen(prm.Plansza_Kreski)
                p.DashStyle = Drawing2D.DashStyle.Dot
                For x As Integer = par.AutoScrollPosition_X Mod size To ClientSize.Width Step size
                    e.Graphics.DrawLine(p, x, 0, x, ClientSize.Height)
                Next
                For y As Integer = par.AutoScrollPosition_Y Mod size To ClientSize.Height Step size
                    e.Graphics.DrawLine(p, 0, y, ClientSize.Width, y)
                Next
            End Using
        End If
        For Each s As ShapeBase In m_Sheet.Shapes
            s.DrawSelf(par)
        Next
        Using f As New Font(Font.FontFamily, par.FontSize, FontStyle.Bold, GraphicsUnit.Pixel)
            If par.IsDesignMode Then par.TurnTable_NumberFont = f
            For Each el As CellBase In m_Sheet.Cells_List
                Dim r As Rectangle = Prostokat(el.X, el.Y, el.Width, el.Height)
                If Not Rectangle.Inflate(r, size \ 2, size \ 2).IntersectsWith(e.ClipRectangle) Then Continue For
                If el.WarningShow <> CellBase.WarningTypes.BrakBledu Then
                    Using b As New SolidBrush(If(el.WarningShow = CellBase.WarningTypes.JestBlad, prm.Kwadrat_Awaria, prm.Kwadrat_Przelaczanie))
                        e.Graphics.FillRectangle(b, r)
                    End Using
                End If
                Dim klawisz As String = Nothing
                If el.Key_Key <> 0 Then klawisz = m_Klawisze.ConvertToString(CType(el.Key_Key Or el.Key_Modifiers, Keys))
                el.HandleOnDraw(par, r, klawisz)
            Next
        End Using
        Using b As New SolidBrush(prm.Kwadrat_Zaznaczenie), p As New Pen(prm.Kwadrat_Zaznaczenie, 2)
            If m_CurrShape IsNot Nothing AndAlso Not m_Rysowanie Then
                For Each rp As RelativePoint In m_CurrShape.Points
                    Dim pt As Point = rp.ToPoint(par)
                    e.Graphics.FillRectangle(b, pt.X - 3, pt.Y - 3, 7, 7)
                Next
            End If
            If m_ZX >= 0 Then e.Graphics.DrawRectangle(p, Prostokat(m_ZX, m_ZY, 1, 1))
            If m_MyszX >= 0 AndAlso m_NowyShape Is Nothing AndAlso m_TrybKursora <> TrybyKursora.trybBrak _
                AndAlso m_TrybKursora < TrybyKursora.trybDrawingSelect Then
                e.Graphics.DrawRectangle(p, Prostokat(m_MyszX, m_MyszY, 1, 1))
            End If
        End Using
        If m_Obraz IsNot Nothing AndAlso m_MyszX >= 0 Then e.Graphics.DrawImage(m_Obraz, ObrazKursora())
    End Sub
#End Region

#Region "Mysz"
    Private Function ObrazKursora() As Rectangle
        Return New Rectangle(m_Mysz.X + 12, m_Mysz.Y + 12, m_Obraz.Width, m_Obraz.Height)
    End Function

    Private Sub Pole(ByVal p As Point, ByRef x As Integer, ByRef y As Integer)
        x = (p.X - AutoScrollPosition.X) \ m_Sheet.CellSizeInPixels
        y = (p.Y - AutoScrollPosition.Y) \ m_Sheet.CellSizeInPixels
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If m_Sheet Is Nothing Then Exit Sub
        Try
            Dim x, y As Integer
            Pole(e.Location, x, y)
            Dim el As CellBase = m_Sheet.Cells_Get(x, y)
            If e.Button = MouseButtons.Right Then KoniecRysowania()
            If e.Button <> MouseButtons.Left Then Exit Sub
            Select Case m_TrybKursora
                Case TrybyKursora.trybBrak
                    If m_Sheet.Engine.EditMode Then
                        If e.Clicks > 1 AndAlso el IsNot Nothing Then m_DoDialogu = el
                    ElseIf el IsNot Nothing Then
                        Dim r As Rectangle = Prostokat(el.X, el.Y, 1, 1)
                        ' False means the element can't be switched now: a single click beeps.
                        If Not el.ChangeStateFromUI(e.Clicks > 1, e.X - r.X, e.Y - r.Y, Nothing) AndAlso e.Clicks = 1 Then Beep()
                    End If
                Case TrybyKursora.trybNowyElement
                    If m_NowyShape IsNot Nothing Then
                        RysujPunkt(e)
                    ElseIf m_NowyElement IsNot Nothing Then
                        If Not m_Sheet.Cells_Set(x, y, m_NowyElement.Clone()) Then Beep()
                    End If
                Case TrybyKursora.trybZmianaElementu
                    If el IsNot Nothing Then m_DoDialogu = el
                Case TrybyKursora.trybDelete
                    If el IsNot Nothing Then
                        Dim b As Block = el.Block
                        m_Sheet.Cells_Clear(x, y)
                        If b IsNot Nothing Then b.RemoveIfWithoutCells()
                    End If
                Case TrybyKursora.trybPrzesuwanieElementu
                    If el IsNot Nothing Then m_ZX = x : m_ZY = y
                Case TrybyKursora.trybBlok
                    If el IsNot Nothing Then ZmienBlok(el)
                Case TrybyKursora.trybDrawingSelect
                    ZaznaczShape(e.Location)
                Case TrybyKursora.trybDrawingDelete
                    Dim s As ShapeBase = ZnajdzShape(e.Location)
                    If s IsNot Nothing Then m_Sheet.Shapes.Remove(s)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If m_Sheet Is Nothing Then Exit Sub
        Dim x, y As Integer
        Pole(e.Location, x, y)
        Dim el As CellBase = m_Sheet.Cells_Get(x, y)
        If el IsNot m_MyszElement Then
            If m_MyszElement IsNot Nothing Then m_MyszElement.OnMouseLeave()
            m_MyszElement = el
        End If
        If el IsNot Nothing Then
            Dim r As Rectangle = Prostokat(el.X, el.Y, 1, 1)
            el.OnMouseMove(e.X - r.X, e.Y - r.Y)
        End If
        If m_Rysowanie Then
            m_CurrShape.Points(m_CurrShape.Points.Count - 1).FromPoint(NowyParam(Nothing), e.Location)
        ElseIf m_Uchwyt IsNot Nothing Then
            m_Uchwyt.FromPoint(NowyParam(Nothing), e.Location)
        End If
        If m_Obraz IsNot Nothing Then Invalidate(ObrazKursora())
        m_Mysz = e.Location
        If m_Obraz IsNot Nothing Then Invalidate(ObrazKursora())
        If x <> m_MyszX OrElse y <> m_MyszY Then
            m_MyszX = x : m_MyszY = y
            If m_TrybKursora <> TrybyKursora.trybBrak Then Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        m_Uchwyt = Nothing
        ' A dialog opens on the button-up: opened on the button-down, under Mono it keeps that
        ' click's button-up from the board, and the next click then comes as a double click.
        Dim el As CellBase = m_DoDialogu
        m_DoDialogu = Nothing
        If m_ZX < 0 AndAlso el Is Nothing Then Exit Sub
        Try
            Dim x, y As Integer
            Pole(e.Location, x, y)
            If el IsNot Nothing Then OtworzDialog(el) Else m_Sheet.Cells_Move(m_ZX, m_ZY, x, y)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            m_ZX = -1
            Invalidate()
        End Try
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        If m_MyszElement IsNot Nothing Then m_MyszElement.OnMouseLeave()
        m_MyszElement = Nothing
        m_MyszX = -1
        Invalidate()
    End Sub
#End Region

#Region "Edycja"
    ''' <summary>
    ''' A cell in a block leaves it (an emptied block is removed). Any other cell joins the block
    ''' next to it, or a new block; a new block that could not take the cell is removed again.
    ''' </summary>
    Private Sub ZmienBlok(ByVal el As CellBase)
        Dim b As Block = el.Block
        If b IsNot Nothing Then
            el.Block = Nothing
            b.RemoveIfWithoutCells()
            Exit Sub
        End If
        If Not Block.ZnajdzSasiedniBlok(el, b) Then
            b = New Block()
            b.Engine = m_Sheet.Engine
        End If
        Try
            el.Block = b
        Finally
            b.RemoveIfWithoutCells()
        End Try
    End Sub

    ''' <summary>
    ''' Each Plansza_f* dialog edits its element in place. A plain track in a block opens the block.
    ''' </summary>
    Private Sub OtworzDialog(ByVal el As CellBase)
        Dim dlg As Form = Nothing
        If TypeOf el Is Semaphore2 Then
            dlg = New Plansza_fSemafor2 With {.OurSemaphore2 = el}
        ElseIf TypeOf el Is Semaphore Then
            dlg = New Plansza_fSemafor With {.OurSemafor = el, .ListaFabrykSystemow = ListaFabrykSystemow.WezListe()}
        ElseIf TypeOf el Is Device Then
            dlg = New Plansza_fUrzadzenie With {.Element = el, .ListaFabrykSystemow = ListaFabrykSystemow.WezListe()}
        ElseIf TypeOf el Is SpeedLimitCell Then
            dlg = New Plansza_fSpeedLimit With {.OurSpeedLimit = el}
        ElseIf TypeOf el Is WelraTix.Switch Then
            Dim typ As WelraTix.Switch.Types = CType(el, WelraTix.Switch).Type
            If typ = WelraTix.Switch.Types.CrossSwitch_1Motor OrElse typ = WelraTix.Switch.Types.CrossSwitch_2Motors Then
                dlg = New Plansza_fRozjazdAngielski With {.OurRozjazd = el, .OurListaFabrykSystemow = ListaFabrykSystemow.WezListe()}
            Else
                dlg = New Plansza_fRozjazd With {.OurRozjazd = el, .ListaFabrykSystemow = ListaFabrykSystemow.WezListe()}
            End If
        ElseIf TypeOf el Is PlanszaTorSkok Then
            dlg = New Plansza_fTorSkok With {.PlanszaTorSkok = el}
        ElseIf el.Block IsNot Nothing Then
            dlg = New Plansza_fBlok With {.PlanszaBlok = el.Block, .ListaFabrykSystemow = ListaFabrykSystemow.WezListe()}
        ElseIf TypeOf el Is PlanszaTor AndAlso CType(el, PlanszaTor).JestSkrzyzowanie() Then
            dlg = New Plansza_fTorSkrzyzowane With {.PlanszaTor = el}
        End If
        If dlg Is Nothing Then Exit Sub
        dlg.ShowDialog(Me)
        dlg.Dispose()
        Invalidate()
    End Sub
#End Region

#Region "Kształty"
    Private Sub RysujPunkt(ByVal e As MouseEventArgs)
        Dim par As Sheet_DrawParam = NowyParam(Nothing)
        If m_Rysowanie Then
            If e.Clicks > 1 Then
                KoniecRysowania()
                Exit Sub
            End If
            m_CurrShape.Points(m_CurrShape.Points.Count - 1).FromPoint(par, e.Location)
            If m_CurrShape.Points.Count = m_CurrShape.MaxNoOfPoints Then
                m_Rysowanie = False
                Exit Sub
            End If
        ElseIf e.Clicks > 1 Then
            Exit Sub
        Else
            m_CurrShape = m_NowyShape.Clone()
            DodajPunkt(par, e.Location)
            m_Sheet.Shapes.Add(m_CurrShape)
            If m_CurrShape.MaxNoOfPoints = 1 Then Exit Sub
            m_Rysowanie = True
        End If
        DodajPunkt(par, e.Location)
    End Sub

    Private Sub DodajPunkt(ByVal par As Sheet_DrawParam, ByVal p As Point)
        Dim rp As New RelativePoint
        rp.FromPoint(par, p)
        m_CurrShape.Points.Add(rp)
    End Sub

    ''' <summary>
    ''' Drops the point that follows the mouse; a shape left with fewer than two points goes.
    ''' </summary>
    Private Sub KoniecRysowania()
        If Not m_Rysowanie Then Exit Sub
        m_Rysowanie = False
        m_CurrShape.Points.RemoveAt(m_CurrShape.Points.Count - 1)
        If m_CurrShape.Points.Count < 2 Then
            m_Sheet.Shapes.Remove(m_CurrShape)
            m_CurrShape = Nothing
        End If
    End Sub

    Private Sub ZaznaczShape(ByVal p As Point)
        m_Uchwyt = Nothing
        If m_CurrShape IsNot Nothing Then
            Dim par As Sheet_DrawParam = NowyParam(Nothing)
            For Each rp As RelativePoint In m_CurrShape.Points
                Dim pt As Point = rp.ToPoint(par)
                If Math.Abs(pt.X - p.X) <= 3 AndAlso Math.Abs(pt.Y - p.Y) <= 3 Then
                    m_Uchwyt = rp
                    Exit Sub
                End If
            Next
        End If
        m_CurrShape = ZnajdzShape(p)
        Invalidate()
    End Sub

    ''' <summary>
    ''' The top shape (the last drawn) touching a 7x7 square around the point.
    ''' </summary>
    Private Function ZnajdzShape(ByVal p As Point) As ShapeBase
        Using g As Graphics = CreateGraphics()
            Dim par As Sheet_DrawParam = NowyParam(g)
            Dim r As New Rectangle(p.X - 3, p.Y - 3, 7, 7)
            For i As Integer = m_Sheet.Shapes.Count - 1 To 0 Step -1
                If m_Sheet.Shapes(i).IsInside(r, par) Then Return m_Sheet.Shapes(i)
            Next
        End Using
        Return Nothing
    End Function
#End Region

End Class
