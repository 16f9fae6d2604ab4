' Keeps one drawing sheet: a grid of cells, stored both as a jagged array indexed by column then
' row and as a flat list, plus a list of free shapes. Every change marks the owning engine dirty.
' Cells_Set adds cells and Cells_Clear removes them, keeping the grid, the list, each cell's
' position and sheet back-reference, and its route nodes in step. Cells_Move, Cells_ChangeSize and
' Cells_MoveAll rearrange cells that are already placed. The grid grows on demand through
' PowiekszPlansze and is trimmed by KompresujPlansze just before binary serialization, whose
' stored version lets older streams load with defaults. Changes are announced through two refresh
' events, and the screen points of shapes are cached until the scroll position or cell size
' changes.
Imports WelraTix.Shapes
Imports System.Xml
Imports System.Drawing

<Serializable()> _
Public Class Sheet
    Implements System.Runtime.Serialization.ISerializable

    ''' <summary>
    ''' Owning engine. The Engine setter lets it be set once and then never switched to a different
    ''' engine; it can go back to Nothing only while the sheet holds no cells.
    ''' </summary>
    Private m_Engine As DccEngine
    Private m_Name As String = My.Resources.Plansza_Name_Default
    ''' <summary>
    ''' Indexed as m_Cells(x)(y). A cell that spans Width by Height slots is stored by the same
    ''' reference in every slot it covers. Columns may be Nothing and may have different lengths, so
    ''' every read must check both bounds.
    ''' </summary>
    Private m_Cells As CellBase()() 'Przechowuje pozycje wszystkich urządzeń w sieci (rysunek planszy)
    ''' <summary>
    ''' Each placed cell appears here once, however many grid slots it covers; SaveToXML, Rozlacz
    ''' and the key search iterate this list rather than the grid.
    ''' </summary>
    Private m_CellsList As New ArrayList 'j/w, ale inaczej zapisane (list)
    Private m_CellSizeInPixels As Integer = 40 'Rozmiar urządzeń na planszy
    Private m_DrawVerHorLines As Boolean = True 'Czy rysować pozioma i pionowa linię w połowie ekranu
    Private m_ShowScrollBars As Boolean = True ' Show scroll bars in InfoPanel?
    Private m_Shapes As New ShapeList 'Shapes list

    Public Property Engine() As DccEngine
        Get
            Return m_Engine
        End Get
        Set(ByVal Value As DccEngine)
            ' Assigning the same engine again passes this check, and it still marks that engine
            ' dirty.
            If m_Engine IsNot Nothing AndAlso m_Engine IsNot Value Then
                Throw New ApplicationException(My.Resources.Plansza_SetEngine_CantMove)
            End If
            ' Detaching is refused while cells exist, because cells reach engine parameters
            ' through Engine, as in Cells_Clear.
            If Value Is Nothing And m_CellsList.Count > 0 Then
                Throw New ApplicationException(My.Resources.Plansza_SetEngine_CantDelete)
            End If
            m_Engine = Value
            ' When Value is Nothing, SetDirty has no engine to mark, so detaching never flags
            ' anything as changed.
            SetDirty()
        End Set
    End Property
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            If m_Name <> Value Then
                m_Name = Value
                SetDirty()
            End If
        End Set
    End Property
    Public ReadOnly Property Cells_List() As ArrayList
        Get
            ' Callers get a read-only wrapper over the live list, so all additions and removals
            ' must go through Cells_Set and Cells_Clear.
            Return ArrayList.ReadOnly(m_CellsList)
        End Get
    End Property
    Public Property CellSizeInPixels() As Integer
        Get
            Return m_CellSizeInPixels
        End Get
        Set(ByVal Value As Integer)
            If m_CellSizeInPixels <> Value Then
                m_CellSizeInPixels = Value
                SetDirty()
            End If
        End Set
    End Property
    Public Property DrawVerHorLines() As Boolean
        Get
            Return m_DrawVerHorLines
        End Get
        Set(ByVal value As Boolean)
            If value <> m_DrawVerHorLines Then
                m_DrawVerHorLines = value
                SetDirty()
            End If
        End Set
    End Property
    Public Property ShowScrollBars() As Boolean
        Get
            Return m_ShowScrollBars
        End Get
        Set(ByVal value As Boolean)
            If value <> m_ShowScrollBars Then
                m_ShowScrollBars = value
                SetDirty()
            End If
        End Set
    End Property
    Public ReadOnly Property Shapes() As ShapeList
        Get
            Return m_Shapes
        End Get
    End Property
    ''' <summary>
    ''' Handles both the before-change and after-change events of the shape list, so one shape edit
    ''' marks the engine dirty twice and, when the sender is a shape, asks listeners to redraw it
    ''' twice.
    ''' </summary>
    Private Sub m_FreeGraphics_OnBeforeAfterChanged(ByVal sender As Object, ByVal arg As EventArgs)
        SetDirty()
        If TypeOf sender Is ShapeBase Then Shape_Refresh(DirectCast(sender, ShapeBase))
    End Sub
    Public Event Shape_RefreshEvent(ByVal caller As Sheet, ByVal s As ShapeBase)
    Public Sub Shape_Refresh(ByVal s As ShapeBase)
        RaiseEvent Shape_RefreshEvent(Me, s)
    End Sub
    Public ReadOnly Property WielkoscX() As Integer
        Get
            ' Counts columns, including empty trailing ones. The constructors start with a single
            ' Nothing column, so a new sheet reports 1.
            If m_Cells Is Nothing Then Return 0
            Return UBound(m_Cells) + 1
        End Get
    End Property
    ''' <summary>
    ''' Cached length of the longest column. PowiekszPlansze only ever raises it; Licz_wielkoscY
    ''' recomputes it after trimming or loading.
    ''' </summary>
    Dim _wielkoscY As Integer = 0
    Public ReadOnly Property WielkoscY() As Integer
        Get
            Return _wielkoscY
        End Get
    End Property
    Public Event CellItem_RefreshEvent(ByVal caller As Sheet, ByVal PozX As Integer, ByVal PozY As Integer)


    '/////////////////////////////////////////////////////////////////////////////////////
#Region "Konstruktory"
    Public Sub New()
        ' With a fresh empty cell list, assigning Nothing passes both checks in the setter and
        ' marks nothing dirty.
        Me.Engine = Nothing
        ' One-element outer array whose single column is Nothing; PowiekszPlansze treats a Nothing
        ' column as a column to create.
        m_Cells = New CellBase(0)() {}
        ' The same handler serves both events; the deserialization constructor attaches it again
        ' to whichever list ends up in m_Shapes.
        AddHandler m_Shapes.OnBeforeChanged, AddressOf m_FreeGraphics_OnBeforeAfterChanged
        AddHandler m_Shapes.OnAfterChanged, AddressOf m_FreeGraphics_OnBeforeAfterChanged
    End Sub
    Public Sub New(ByVal Engine As DccEngine)
        Me.Engine = Engine
        m_Cells = New CellBase(0)() {}
        AddHandler m_Shapes.OnBeforeChanged, AddressOf m_FreeGraphics_OnBeforeAfterChanged
        AddHandler m_Shapes.OnAfterChanged, AddressOf m_FreeGraphics_OnBeforeAfterChanged
    End Sub
    ''' <summary>
    ''' Field initializers run before this body, so streams older than version 3 keep a new empty
    ''' ShapeList and streams older than version 2 keep DrawVerHorLines True. A key may be read only
    ''' under the version that first wrote it; otherwise reading throws.
    ''' </summary>
    Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
        Dim Wersja As Integer = info.GetInt32("Wersja")
        m_Cells = DirectCast(info.GetValue("Elementy", GetType(CellBase()())), CellBase()()) 'Array(PozX,PozY)
        m_CellsList = DirectCast(info.GetValue("ElementyLista", GetType(ArrayList)), ArrayList) 'ArrayList
        m_Engine = DirectCast(info.GetValue("Engine", GetType(DccEngine)), DccEngine)
        m_Name = info.GetString("Nazwa")
        m_CellSizeInPixels = info.GetInt32("Rozmiar")
        If Wersja >= 2 Then m_DrawVerHorLines = info.GetBoolean("DrawLines")
        ' The list read from the stream replaces the initializer's list, so handlers have to be
        ' attached after this line, not before.
        If Wersja >= 3 Then m_Shapes = DirectCast(info.GetValue("Shapes", GetType(ShapeList)), ShapeList)
        If Wersja >= 4 Then
            m_ShowScrollBars = info.GetBoolean("ShowScrollBars")
        Else
            m_ShowScrollBars = True 'Default
        End If
        AddHandler m_Shapes.OnBeforeChanged, AddressOf m_FreeGraphics_OnBeforeAfterChanged
        AddHandler m_Shapes.OnAfterChanged, AddressOf m_FreeGraphics_OnBeforeAfterChanged
        'Bez wywoływania żadnej procedury inicjującej (!!!)
        'Wszystkie inicjacje muszą być zawarte w procedurze GetObjectData (!!!)
        Licz_wielkoscY()
    End Sub
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializable.GetObjectData
        ' Trims the live grid, not a copy, so serializing also shrinks this sheet's arrays and its
        ' WielkoscX and WielkoscY.
        KompresujPlansze()
        info.AddValue("Elementy", m_Cells, GetType(CellBase()()))
        info.AddValue("ElementyLista", m_CellsList, GetType(ArrayList))
        info.AddValue("Engine", m_Engine, GetType(DccEngine))
        info.AddValue("Nazwa", m_Name)
        info.AddValue("Rozmiar", m_CellSizeInPixels)
        info.AddValue("DrawLines", DrawVerHorLines)
        info.AddValue("Shapes", Shapes, GetType(ShapeList))
        info.AddValue("ShowScrollBars", ShowScrollBars)
        ' The deserialization constructor reads every key after Rozmiar only when this number is
        ' high enough. A new key therefore needs a higher number here and a matching version check
        ' there.
        info.AddValue("Wersja", 4) 'Aktualna wersja (!!!)
    End Sub
#End Region

    '/////////////////////////////////////////////////////////////////////////////////////
#Region "Rysowanie"
    ''' <summary>
    ''' Version written to XML. It is a separate literal from the 4 written by GetObjectData, so the
    ''' two must be raised together by hand.
    ''' </summary>
    Private Const VERSION As Integer = 4
    Public Sub SaveToXML(ByVal x As XmlWriter)
        x.WriteStartElement("Sheet") 'Start Szkielet
        x.WriteAttributeString("Version", XmlConvert.ToString(Sheet.VERSION)) 'Plik jest od razu zgodny z bieżącą wersją
        ' Engine must already be set here; a sheet without one fails on this line before any cells
        ' are written.
        x.WriteAttributeString("Index", XmlConvert.ToString(Engine.Sheets_IndexOf(Me)))
        ' EncodeName escapes characters that are not allowed in XML names, so a reader must apply
        ' XmlConvert.DecodeName to get the name back.
        x.WriteAttributeString("Name", XmlConvert.EncodeName(Name))
        x.WriteAttributeString("CellSizeInPixels", XmlConvert.ToString(CellSizeInPixels))
        ' Written only when True, so a False value shows up as the attribute being absent; the
        ' same holds for ShowScrollBars below.
        If DrawVerHorLines Then
            x.WriteAttributeString("DrawLines", XmlConvert.ToString(DrawVerHorLines))
        End If
        If ShowScrollBars Then
            x.WriteAttributeString("ShowScrollBars", XmlConvert.ToString(ShowScrollBars))
        End If
        x.WriteStartElement("Cells") 'Start Urządzenia
        ' Each cell writes itself once from the list, not once per grid slot. This method writes
        ' no shapes.
        For Each i As CellBase In m_CellsList
            i.SaveToXML(x)
        Next
        x.WriteEndElement() 'End Urządzenia
        x.WriteEndElement() 'End Szkielet
    End Sub
#End Region

    '/////////////////////////////////////////////////////////////////////////////////////
#Region "Funkcje ogólne"
    Public Overrides Function ToString() As String
        Return Name
    End Function
    ''' <summary>
    ''' Calls Rozlacz on every cell. A failure is shown in a message box and the loop goes on, so
    ''' one failing cell does not stop the others from being processed.
    ''' </summary>
    Friend Sub Rozlacz()
        For Each i As CellBase In m_CellsList
            Try
                i.Rozlacz()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Next
    End Sub
#End Region

    '/////////////////////////////////////////////////////////////////////////////////////
#Region "Operacje z pozycjami"
    ''' <summary>
    ''' Shifts every cell and every shape point by dX columns and dY rows. All checks run before
    ''' anything moves, so a refused shift changes nothing. A negative shift is allowed only when
    ''' the first -dX columns, the first -dY rows of every column and all shape points in that band
    ''' are empty.
    ''' </summary>
    Public Sub Cells_MoveAll(ByVal dX As Integer, ByVal dY As Integer)
        If m_Cells Is Nothing Then Exit Sub
        If dX = 0 AndAlso dY = 0 Then Exit Sub
        'Sprawdza czy można przesunąć (czy nie wychodzi poza plansze)
        Dim OK As Boolean = True
        ' For dY = -2 this scans rows 0 and 1 of every column; Math.Min stops short columns from
        ' being read past their end.
        If dY < 0 Then
            For i As Integer = 0 To m_Cells.GetUpperBound(0)
                If m_Cells(i) IsNot Nothing Then
                    For j As Integer = 0 To Math.Min(-dY - 1, m_Cells(i).GetUpperBound(0))
                        If m_Cells(i)(j) IsNot Nothing Then
                            OK = False
                            Exit For
                        End If
                    Next
                End If
                If Not OK Then Exit For
            Next
        End If
        If dX < 0 Then
            If OK Then
                ' For dX = -3 this scans columns 0 to 2, or fewer if the grid is narrower.
                For i As Integer = 0 To Math.Min(-dX - 1, m_Cells.GetUpperBound(0))
                    If m_Cells(i) IsNot Nothing Then
                        For j As Integer = 0 To m_Cells(i).GetUpperBound(0)
                            If m_Cells(i)(j) IsNot Nothing Then
                                OK = False
                                Exit For
                            End If
                        Next
                    End If
                    If Not OK Then Exit For
                Next
            End If
        End If
        'Sprawdza czy żadne kształty na planszy nie spadłyby z planszy po przesunięciu
        For Each it As ShapeBase In Shapes
            For Each p As RelativePoint In it.Points
                If dX < 0 AndAlso p.X < -dX Then
                    OK = False
                    Exit For
                End If
                If dY < 0 AndAlso p.Y < -dY Then
                    OK = False
                    Exit For
                End If
            Next
            If Not OK Then Exit For
        Next
        If Not OK Then
            Throw New ApplicationException(My.Resources.Sheet_CantMoveAll)
        End If
        If dX < 0 Then
            'Przesunięcie w lewo
            Dim tmp As Integer = m_Cells.GetUpperBound(0) + 1 + dX
            ' Moves whole column references, not their contents. For 5 columns and dX = -2, tmp is
            ' 3, columns 2 to 4 become 0 to 2, and columns 3 and 4 are then set to Nothing.
            If tmp > 0 Then Array.Copy(m_Cells, -dX, m_Cells, 0, tmp)
            For i As Integer = Math.Max(tmp, 0) To m_Cells.GetUpperBound(0)
                m_Cells(i) = Nothing
            Next
        ElseIf dX > 0 Then
            'Przesunięcie w prawo
            Dim ile As Integer = (m_Cells.GetUpperBound(0) + 1)
            ' Grows the outer array to hold dX more columns. The overlapping Array.Copy below
            ' behaves as if the source were copied first, so shifting right inside one array does
            ' not overwrite columns before they are read.
            PowiekszPlansze(m_Cells.GetUpperBound(0) + dX, 0)
            Array.Copy(m_Cells, 0, m_Cells, dX, ile)
            ' The first dX columns still refer to the columns that were just shifted right, so
            ' they must be cut loose here or those cells would appear twice.
            For i As Integer = 0 To dX - 1
                m_Cells(i) = Nothing
            Next
        End If
        If dY <> 0 Then
            For i As Integer = 0 To m_Cells.GetUpperBound(0)
                If m_Cells(i) IsNot Nothing Then
                    If dY < 0 Then
                        'Przesunięcie w górę
                        Dim tmp As Integer = m_Cells(i).GetUpperBound(0) + 1 + dY
                        ' Same scheme as the column shift, applied to rows inside each column that
                        ' is not Nothing.
                        If tmp > 0 Then Array.Copy(m_Cells(i), -dY, m_Cells(i), 0, tmp)
                        For j As Integer = Math.Max(tmp, 0) To m_Cells(i).GetUpperBound(0)
                            m_Cells(i)(j) = Nothing
                        Next
                    Else
                        'Przesunięcie w dół
                        Dim ile As Integer = (m_Cells(i).GetUpperBound(0) + 1)
                        ' Grows this column by dY rows and raises _wielkoscY through
                        ' PowiekszPlansze before the rows are shifted down.
                        PowiekszPlansze(i, m_Cells(i).GetUpperBound(0) + dY)
                        Array.Copy(m_Cells(i), 0, m_Cells(i), dY, ile)
                        For j As Integer = 0 To dY - 1
                            m_Cells(i)(j) = Nothing
                        Next
                    End If
                End If
            Next
        End If
        ' A cell covering several slots is met once per slot in the scan below. The m_OK flag
        ' makes sure its stored X and Y are shifted only once.
        For Each i As CellBase In m_CellsList
            i.m_OK = False
        Next
        For x As Integer = 0 To m_Cells.GetUpperBound(0)
            If m_Cells(x) IsNot Nothing Then
                For y As Integer = 0 To m_Cells(x).GetUpperBound(0)
                    Dim e As CellBase = m_Cells(x)(y)
                    If e IsNot Nothing Then
                        If Not e.m_OK Then
                            e.m_X += dX
                            e.m_Y += dY
                            e.m_OK = True
                        End If
                    End If
                Next
            End If
        Next
        ' Point auto-correction is turned off on each shape while its points are shifted, and
        ' turned back on afterwards.
        For Each it As ShapeBase In Shapes
            it.DisablePointAutoCorection = True
            For Each p As RelativePoint In it.Points
                p.SetXY(p.X + dX, p.Y + dY)
            Next
            it.DisablePointAutoCorection = False
        Next
        SetDirty()
    End Sub
    ''' <summary>
    ''' Any slot of a multi-slot cell works, since each slot holds the same reference. Coordinates
    ''' outside the grid raise the array's index exception.
    ''' </summary>
    Public Sub Cells_ChangeSize(ByVal x As Integer, ByVal y As Integer, ByVal NewWidth As Integer, ByVal NewHeight As Integer)
        Dim e As CellBase = m_Cells(x)(y)
        Cells_ChangeSize(e, NewWidth, NewHeight)
    End Sub
    ''' <summary>
    ''' Resizes a cell while its top-left corner stays fixed at e.X and e.Y. The requested size is
    ''' clamped to the cell's own limits. Everything is checked before any slot changes, then the
    ''' old extent is cleared and the new one filled.
    ''' </summary>
    Public Sub Cells_ChangeSize(ByVal e As CellBase, ByVal NewWidth As Integer, ByVal NewHeight As Integer)
        If e Is Nothing Then
            Throw New ApplicationException("No item to change size!")
        End If
        If Not e.CanChangeWidthHeight() Then
            Throw New ApplicationException("Can't change width/height!")
        End If
        Dim X As Integer = e.X
        Dim Y As Integer = e.Y
        If NewWidth < 1 OrElse NewHeight < 1 Then
            Throw New ApplicationException("Can't set width/height less than 1!")
        End If
        Dim w1, w2, h1, h2 As Integer
        ' A maximum below 1 means no upper limit. For example, with w1 = 1 and w2 = 3, a width of
        ' 5 becomes 3, while with w2 = 0 it stays 5; minimums are always applied.
        e.GetMinMaxWidthHeight(w1, h1, w2, h2)
        If w2 >= 1 Then
            If NewWidth > w2 Then NewWidth = w2
        End If
        If h2 >= 1 Then
            If NewHeight > h2 Then NewHeight = h2
        End If
        If NewWidth < w1 Then NewWidth = w1
        If NewHeight < h1 Then NewHeight = h1
        ' Grows the grid to cover the new extent before the emptiness scan, so the scan never
        ' reads past a column's end.
        PowiekszPlansze(X, Y, NewWidth, NewHeight)
        'Sprawdzamy czy nowy obszar pusty
        For x2 As Integer = X To X + NewWidth - 1
            For y2 As Integer = Y To Y + NewHeight - 1
                If m_Cells(x2)(y2) IsNot Nothing AndAlso m_Cells(x2)(y2) IsNot e Then
                    Throw New ApplicationException("New place must be empty!")
                End If
            Next
        Next
        'Usuwamy stary element
        Cells_Refresh(X, Y)
        ' The old extent is cleared using e.Width and e.Height before they are overwritten a few
        ' lines below.
        For x2 As Integer = X To X + e.Width - 1
            For y2 As Integer = Y To Y + e.Height - 1
                m_Cells(x2)(y2) = Nothing
            Next
        Next
        'Dodajemy nowy element
        For x2 As Integer = X To X + NewWidth - 1
            For y2 As Integer = Y To Y + NewHeight - 1
                m_Cells(x2)(y2) = e
            Next
        Next
        e.m_Width = NewWidth
        e.m_Height = NewHeight
        Cells_Refresh(X, Y)
        SetDirty()
    End Sub
    ''' <summary>
    ''' z_x and z_y may name any slot of the cell; the origin is re-based to e.X and e.Y and the
    ''' same offset applied. For a 2x2 cell at (3,4), moving from (4,5) to (6,5) gives dx = 2 and
    ''' puts the origin at (5,4).
    ''' </summary>
    Public Sub Cells_Move(ByVal z_x As Integer, ByVal z_y As Integer, ByVal x As Integer, ByVal y As Integer)
        Dim dx As Integer = x - z_x
        Dim dy As Integer = y - z_y
        If dx = 0 And dy = 0 Then Exit Sub
        Dim e As CellBase = m_Cells(z_x)(z_y)
        If e Is Nothing Then Throw New ApplicationException("No item to move!")
        z_x = e.X
        z_y = e.Y
        x = z_x + dx
        y = z_y + dy
        If x < 0 OrElse y < 0 Then
            Throw New ApplicationException("Can't move item outside sheet!")
        End If
        ' Grows the grid to the target extent before the slot checks below, so reading the target
        ' slots cannot go past a column's end.
        PowiekszPlansze(x, y, e.Width, e.Height)
        ' A multi-slot cell may only land on empty slots or on its own slots. A single-slot cell
        ' may replace single-slot cells but never a multi-slot one.
        If e.Height > 1 Or e.Width > 1 Then
            For x2 As Integer = x To x + e.Width - 1
                For y2 As Integer = y To y + e.Height - 1
                    If m_Cells(x2)(y2) IsNot Nothing AndAlso m_Cells(x2)(y2) IsNot e Then
                        Throw New ApplicationException("New place must be empty!")
                    End If
                Next
            Next
        Else
            For x2 As Integer = x To x + e.Width - 1
                For y2 As Integer = y To y + e.Height - 1
                    Dim e2 As CellBase = m_Cells(x2)(y2)
                    If e2 IsNot Nothing Then
                        If e2.Height > 1 OrElse e2.Width > 1 Then
                            Throw New ApplicationException("Can't overrider turntable etc.")
                        End If
                    End If
                Next
            Next
        End If
        Cells_Refresh(z_x, z_y)
        For x2 As Integer = x To x + e.Width - 1
            For y2 As Integer = y To y + e.Height - 1
                If m_Cells(x2)(y2) IsNot Nothing AndAlso m_Cells(x2)(y2) IsNot e Then
                    ' Displaced cells go through Cells_Clear, so a displaced cell still used by a
                    ' route makes the move throw at this point.
                    Cells_Clear(x2, y2)
                End If
            Next
        Next
        Dim objRouteNodes As List(Of RouteNode) = Nothing
        ' Only a single-slot cell has its route nodes lifted off here and put back onto the same
        ' object after the move.
        If e.Width = 1 And e.Height = 1 Then
            If m_Cells(z_x)(z_y) IsNot Nothing Then
                'Zdejmujemy punkty węzłowe z urządzenia na starej pozycji
                objRouteNodes = New List(Of RouteNode)
                With m_Cells(z_x)(z_y)
                    ' The loop ends only because assigning Nothing to rn.Cell takes the node out
                    ' of .RouteNodes; otherwise it would never finish.
                    Do While .RouteNodes.Count > 0
                        Dim rn As RouteNode = .RouteNodes(0)
                        rn.Cell = Nothing
                        objRouteNodes.Add(rn)
                    Loop
                End With
            End If
        End If
        ' Clearing the old slots first and filling the new ones afterwards keeps a move onto
        ' overlapping slots correct.
        Try
            For x2 As Integer = z_x To z_x + e.Width - 1
                For y2 As Integer = z_y To z_y + e.Height - 1
                    m_Cells(x2)(y2) = Nothing
                Next
            Next
        Catch ex As Exception
            'Przywróc usuniete
            If objRouteNodes IsNot Nothing AndAlso objRouteNodes.Count > 0 Then
                For Each rn As RouteNode In objRouteNodes
                    ' Before rethrowing, the lifted nodes are pointed back at the cell still at
                    ' the old origin.
                    rn.Cell = m_Cells(z_x)(z_y)
                Next
            End If
            Throw
        End Try
        For x2 As Integer = x To x + e.Width - 1
            For y2 As Integer = y To y + e.Height - 1
                m_Cells(x2)(y2) = e
            Next
        Next
        e.m_X = x
        e.m_Y = y
        If objRouteNodes IsNot Nothing AndAlso objRouteNodes.Count > 0 Then
            'Dodaj do nowego (ten sam obiekt)
            For Each rn As RouteNode In objRouteNodes
                rn.Cell = e
            Next
        End If
        Cells_Refresh(x, y)
        SetDirty()
    End Sub
    ''' <summary>
    ''' Removes the whole cell covering slot (x, y) and returns it. Returns Nothing, with no change,
    ''' when the position is beyond the grid or empty. The route-node check throws before anything
    ''' is touched; after that the cell is notified, unlinked from its block and its bindings, and
    ''' taken out of both the list and the grid.
    ''' </summary>
    Public Function Cells_Clear(ByVal x As Integer, ByVal y As Integer) As CellBase
        Dim e As CellBase = Nothing
        If x <= UBound(m_Cells) AndAlso m_Cells(x) IsNot Nothing AndAlso y <= UBound(m_Cells(x)) AndAlso m_Cells(x)(y) IsNot Nothing Then
            e = m_Cells(x)(y)
            'Sprawdza czy nie ma połączeń
            If e.RouteNodes.Count > 0 Then
                Throw New NotSupportedException(My.Resources.Plansza_ItemDelete_UsedInPassage)
            End If
            'Jeżeli to semafor/urządzenie to niech sobie sam posprzątają najpierw
            e.OnBeforeDeleteFromPanel()
            Cells_Refresh(x, y)
            'Usuwanie bloków
            If e.Block IsNot Nothing Then
                e.Block = Nothing
            End If
            'Usuwanie wież
            Do While e.BindList.Count > 0
                ' Every entry of BindList is expected to be a WiezSystemAPulpit; any other type
                ' throws an InvalidCastException here.
                Dim w As WiezSystemAPulpit = DirectCast(e.BindList(0), WiezSystemAPulpit)
                ' With this engine option set, a system element is also taken out of its system
                ' once its last binding to the panel is gone.
                If Engine.Parameters.KasujNiepotrzebneElemDCC Then
                    'Przy odłączaniu niepotrzebne są usuwane
                    Dim s As SystemElementBaza = w.ElementSystemu
                    ' The loop depends on Odlacz removing w from e.BindList; otherwise it would
                    ' never end.
                    w.Odlacz()
                    If s.WezListeWieziDoElementowPulpituRO().Count = 0 Then
                        s.System = Nothing
                    End If
                Else
                    w.Odlacz()
                End If
            Loop
            e.m_Sheet = Nothing
            m_CellsList.Remove(e)
            ' Uses the cell's own origin and size, so clearing through any slot empties every slot
            ' the cell covers.
            For x2 As Integer = e.X To e.X + e.Width - 1
                For y2 As Integer = e.Y To e.Y + e.Height - 1
                    m_Cells(x2)(y2) = Nothing
                Next
            Next
            SetDirty()
        End If
        Return e
    End Function
    ''' <summary>
    ''' Places e with its top-left at (x, y) and returns True. Returns False, leaving cells
    ''' untouched but the grid possibly enlarged by PowiekszPlansze, when the placement is not
    ''' allowed. Throws for negative coordinates, a cell already on a sheet, or a sheet with no
    ''' engine.
    ''' </summary>
    Public Function Cells_Set(ByVal x As Integer, ByVal y As Integer, ByVal e As CellBase) As Boolean
        If x < 0 Or y < 0 Then
            Throw New NotSupportedException(My.Resources.Plansza_ItemAdd_WrongCoordinates)
        End If
        If e.Sheet IsNot Nothing Then
            Throw New NotSupportedException(My.Resources.Plansza_ItemAdd_AlreadyOnPanel)
        End If
        If Engine Is Nothing Then
            Throw New NotSupportedException(My.Resources.Plansza_ItemAdd_NoEngine)
        End If
        PowiekszPlansze(x, y, e.Width, e.Height)
        ' Semaphores must land on a suitable existing track. The object placed is a new one built
        ' from that track and e, so the caller's instance is not the one that ends up on the
        ' sheet.
        If TypeOf e Is Semaphore Then
            'Semafor ma szczególne traktowanie ...
            If m_Cells(x)(y) Is Nothing Then Return False
            If Not TypeOf m_Cells(x)(y) Is PlanszaTor Then Return False
            Dim PT As PlanszaTor = DirectCast(m_Cells(x)(y), PlanszaTor)
            If Not Semaphore.CzyTorDlaSemafora(PT) Then Return False
            e = New Semaphore(PT, CType(e, Semaphore))
        ElseIf TypeOf e Is Semaphore2 Then
            'Semafor ma szczególne traktowanie ...
            If m_Cells(x)(y) Is Nothing Then Return False
            If Not TypeOf m_Cells(x)(y) Is PlanszaTor Then Return False
            Dim PT As PlanszaTor = DirectCast(m_Cells(x)(y), PlanszaTor)
            If Not Semaphore2.CzyTorDlaSemafora(PT) Then Return False
            e = New Semaphore2(PT, CType(e, Semaphore2))
        ElseIf TypeOf e Is Device Then
            ' A device on an empty slot is placed as given; on a suitable track it is rebuilt
            ' together with the track, and on anything else it is refused.
            If m_Cells(x)(y) IsNot Nothing Then
                If Not TypeOf m_Cells(x)(y) Is PlanszaTor Then Return False
                Dim PT As PlanszaTor = DirectCast(m_Cells(x)(y), PlanszaTor)
                If Not Device.CzyTorDlaUrzadzenia(PT) Then Return False
                e = New Device(PT, CType(e, Device))
            End If
        ElseIf e.Height > 1 Or e.Width > 1 Then
            'Sprawdzamy czy nowy obszar pusty
            For x2 As Integer = x To x + e.Width - 1
                For y2 As Integer = y To y + e.Height - 1
                    If m_Cells(x2)(y2) IsNot Nothing Then
                        Return False
                    End If
                Next
            Next
        End If
        Dim objRouteNodes As List(Of RouteNode) = Nothing
        If e.Width = 1 And e.Height = 1 Then
            ' When a single-slot cell replaces another one, the old cell's route nodes move to the
            ' new cell, for example from a track to the semaphore built on it. A larger cell keeps
            ' its nodes, so Cells_Clear below refuses it while a route uses it.
            If m_Cells(x)(y) IsNot Nothing AndAlso m_Cells(x)(y).Width = 1 AndAlso m_Cells(x)(y).Height = 1 Then
                'Jeżeli na nowej pozycji było urządzenie to przenieś punkty wezłowe do nowego
                objRouteNodes = New List(Of RouteNode)
                With m_Cells(x)(y) 'Item to delete
                    ' As in Cells_Move, the loop ends only because setting rn.Cell to Nothing
                    ' removes the node from .RouteNodes.
                    Do While .RouteNodes.Count > 0
                        Dim rn As RouteNode = .RouteNodes(0)
                        rn.Cell = Nothing
                        objRouteNodes.Add(rn)
                    Loop
                End With
            End If
        End If
        Try
            'Usuwamy stary element (o ile jakiś był)
            For x2 As Integer = x To x + e.Width - 1
                For y2 As Integer = y To y + e.Height - 1
                    ' If an old cell still carries route nodes, Cells_Clear throws; the handler
                    ' below reattaches any lifted nodes before rethrowing.
                    If m_Cells(x2)(y2) IsNot Nothing Then Cells_Clear(x2, y2)
                Next
            Next
        Catch ex As Exception
            'Przywróc usuniete
            If objRouteNodes IsNot Nothing AndAlso objRouteNodes.Count > 0 Then
                For Each rn As RouteNode In objRouteNodes
                    rn.Cell = m_Cells(x)(y)
                Next
            End If
            Throw
        End Try
        For x2 As Integer = x To x + e.Width - 1
            For y2 As Integer = y To y + e.Height - 1
                m_Cells(x2)(y2) = e
            Next
        Next
        ' The list, the back-reference and the position are set before OnAfterAddToPanel and
        ' CheckNameUnique run, so those calls see the cell fully placed.
        m_CellsList.Add(e)
        e.m_Sheet = Me
        e.m_X = x
        e.m_Y = y
        e.OnAfterAddToPanel()
        e.CheckNameUnique()
        Cells_Refresh(x, y)
        SetDirty()
        If objRouteNodes IsNot Nothing AndAlso objRouteNodes.Count > 0 Then
            'Dodaj do nowego (ten sam obiekt)
            For Each rn As RouteNode In objRouteNodes
                rn.Cell = e
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Makes sure columns x to x + width - 1 each have rows up to y + height - 1. For x = 2, y = 3,
    ''' width = 2 and height = 1, columns 2 and 3 get at least 4 rows.
    ''' </summary>
    Private Sub PowiekszPlansze(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        For x2 As Integer = x To x + width - 1
            PowiekszPlansze(x2, y + height - 1)
        Next
    End Sub
    ''' <summary>
    ''' Only ever grows the grid. The outer array keeps its columns, a Nothing column is created
    ''' with y + 1 rows, and a shorter column is extended with its contents kept.
    ''' </summary>
    Private Sub PowiekszPlansze(ByVal x As Integer, ByVal y As Integer)
        If UBound(m_Cells) < x Then
            ReDim Preserve m_Cells(x)
        End If
        If m_Cells(x) Is Nothing Then
            ReDim m_Cells(x)(y)
        ElseIf UBound(m_Cells(x)) < y Then
            ReDim Preserve m_Cells(x)(y)
        End If
        ' Keeps the cached row count at least as large as the tallest column this call has
        ' touched.
        If (y + 1) > _wielkoscY Then _wielkoscY = y + 1
    End Sub
    ''' <summary>
    ''' Bounds-checked read that returns Nothing for negative or out-of-range positions instead of
    ''' throwing.
    ''' </summary>
    Public Function Cells_Get(ByVal x As Integer, ByVal y As Integer) As CellBase
        If x < 0 Or y < 0 Then
            Return Nothing
        End If
        If m_Cells IsNot Nothing AndAlso x <= UBound(m_Cells) AndAlso m_Cells(x) IsNot Nothing AndAlso y <= UBound(m_Cells(x)) Then
            Return m_Cells(x)(y)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns a new list of every cell whose key and modifiers both match exactly; it is empty
    ''' when none match.
    ''' </summary>
    Public Function Cells_FindByButtonKey(ByVal Key As Integer, ByVal Modifiers As Integer) As ArrayList
        Dim l As New ArrayList
        For Each i As CellBase In m_CellsList
            With i
                If .Key_Key = Key And .Key_Modifiers = Modifiers Then
                    l.Add(i)
                End If
            End With
        Next
        Return l
    End Function
    ''' <summary>
    ''' Only announces the slot; redrawing is left to the event's subscribers. Cells_Move and
    ''' Cells_ChangeSize call it with the cell's origin.
    ''' </summary>
    Public Sub Cells_Refresh(ByVal x As Integer, ByVal y As Integer)
        'Informujemy o potrzebie odświeżenia pozycji
        RaiseEvent CellItem_RefreshEvent(Me, x, y)
    End Sub
#End Region

#Region "ShapeCache"
    ''' <summary>
    ''' True while the cached shape points match the scroll position and cell size stored below.
    ''' Each shape and point also carries its own cache state.
    ''' </summary>
    Private ShapeCache_Ready As Boolean
    Private ShapeCache_AutoScrollPosition_X, ShapeCache_AutoScrollPosition_Y As Integer
    Private ShapeCache_CellSizeInPixels As Integer
    ''' <summary>
    ''' Resets only the sheet-level flag; the next ShapeCache_GetPoints call then marks every
    ''' shape's own cache stale.
    ''' </summary>
    Public Sub ShapeCache_Clear()
        ShapeCache_Ready = False
    End Sub
    ''' <summary>
    ''' Returns one screen point per point of itm. A change of scroll position or cell size, or a
    ''' prior ShapeCache_Clear, invalidates every shape at once; each shape is then recomputed
    ''' lazily the first time it is asked for. Point edits are not detected here.
    ''' </summary>
    Public Function ShapeCache_GetPoints(ByVal par As Sheet_DrawParam, ByVal itm As ShapeBase) As List(Of Point)
        If (Not ShapeCache_Ready) OrElse _
            par.AutoScrollPosition_X <> ShapeCache_AutoScrollPosition_X OrElse _
            par.AutoScrollPosition_Y <> ShapeCache_AutoScrollPosition_Y OrElse _
            par.CellSizeInPixels <> ShapeCache_CellSizeInPixels Then
            ShapeCache_Clear()
            ShapeCache_AutoScrollPosition_X = par.AutoScrollPosition_X
            ShapeCache_AutoScrollPosition_Y = par.AutoScrollPosition_Y
            ShapeCache_CellSizeInPixels = par.CellSizeInPixels
            For Each ob As ShapeBase In Shapes
                ob.ShapeCache_Ready = False
            Next
            ShapeCache_Ready = True
        End If
        Dim l As New List(Of Point)
        If itm.ShapeCache_Ready Then
            'Get from cache
            For Each p As RelativePoint In itm.Points
                l.Add(p.ShapeCache_Point)
            Next
        Else
            For Each p As RelativePoint In itm.Points
                ' The computed point is stored on the RelativePoint itself, which the cached
                ' branch above reads back.
                Dim pc As Point = p.ToPoint(par)
                p.ShapeCache_Point = pc
                l.Add(pc)
            Next
            itm.ShapeCache_Ready = True
        End If
        Return l
    End Function
#End Region

    '/////////////////////////////////////////////////////////////////////////////////////
#Region "Funkcje prywatne"
    ''' <summary>
    ''' Does nothing while the sheet has no engine.
    ''' </summary>
    Public Sub SetDirty()
        If m_Engine IsNot Nothing Then m_Engine.Dirty = True
    End Sub
    ''' <summary>
    ''' Recomputes the row count as the longest column, skipping Nothing columns; it is zero when
    ''' every column is Nothing.
    ''' </summary>
    Private Sub Licz_wielkoscY()
        _wielkoscY = 0
        If m_Cells Is Nothing Then Exit Sub
        For x As Integer = 0 To UBound(m_Cells)
            If m_Cells(x) IsNot Nothing AndAlso UBound(m_Cells(x)) + 1 > _wielkoscY Then _wielkoscY = UBound(m_Cells(x)) + 1
        Next
    End Sub
    ''' <summary>
    ''' Trims each column to its last occupied row, turns empty columns into Nothing, and cuts the
    ''' outer array after the last non-empty column. Columns of length 6 and 3 with last occupied
    ''' rows 2 and none become one column of length 3.
    ''' </summary>
    Private Sub KompresujPlansze()
        If m_Cells Is Nothing Then Exit Sub
        Dim uy As Integer
        Dim nx As Integer = 0
        For x As Integer = 0 To UBound(m_Cells)
            If m_Cells(x) IsNot Nothing Then
                uy = -1
                For y As Integer = UBound(m_Cells(x)) To 0 Step -1
                    If m_Cells(x)(y) IsNot Nothing Then
                        uy = y
                        Exit For
                    End If
                Next
                If uy < 0 Then
                    m_Cells(x) = Nothing
                Else
                    If nx < x Then nx = x
                    If uy <> UBound(m_Cells(x)) Then ReDim Preserve m_Cells(x)(uy)
                End If
            End If
        Next
        ' When every column is empty, nx stays 0 and one Nothing column remains, which matches a
        ' freshly constructed sheet.
        If nx <> UBound(m_Cells) Then ReDim Preserve m_Cells(nx)
        Licz_wielkoscY()
    End Sub
#End Region

End Class
