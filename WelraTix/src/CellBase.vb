' Base class for the cells placed on a Sheet grid. Each cell has a grid position and size, a name
' and key binding, an optional Block, links to system items, and two reservation slots that tie it
' to a RouteNode, a Block, a status and an error flag. The position and size setters go through
' the Sheet, and repaints go through the engine, so a cell must be on a sheet with an engine
' before most members work. The class also saves itself to binary and XML, and runs a timer-driven
' fade animation. It finds neighbouring cells through the eight numbered corners and draws track
' bands as polygons built from corner points.
Option Explicit On

Imports System.Drawing

''' <summary>
''' Serializable together with ISerializable makes formatters call GetObjectData and the protected
''' (info, context) constructor instead of copying fields, so each concrete subclass needs its own
''' constructor with that signature that calls this one.
''' </summary>
<System.Serializable()> _
Public MustInherit Class CellBase
    Implements System.Runtime.Serialization.ISerializable
    Implements IBindToDCCItem

    ''' <summary>
    ''' Active animations. Anim_Start adds entries, Anim_MinalCzas steps each one per tick and
    ''' removes the ones that have faded out, and Anim_OnDraw paints them.
    ''' </summary>
    Protected ReadOnly Anim_Infos As New List(Of Anim_Info)

    ''' <summary>
    ''' One animation entry: Percent runs from 0 to 100, GoUp gives the direction, and Type is a
    ''' caller-chosen key that lets a unique start find and reuse an existing entry.
    ''' </summary>
    Protected Class Anim_Info
        ''' <summary>
        ''' A rising entry starts at 0 and a falling one at 100, so each begins at the far end of
        ''' the range it will travel.
        ''' </summary>
        Public Sub New(ByVal GoUp As Boolean, Type As Integer)
            Me.GoUp = GoUp
            Me.Type = Type
            If GoUp Then
                Percent = 0
            Else
                Percent = 100
            End If
        End Sub
        Public Percent As Integer
        Public GoUp As Boolean
        Public Type As Integer
    End Class

    ''' <summary>
    ''' With unique set, an existing entry of the same Type is reused and only its direction is
    ''' flipped, so Percent carries on from its current value instead of jumping to 0 or 100.
    ''' Without unique, a new entry is always added, even if one of the same Type exists. The timer
    ''' is armed only when something actually changed.
    ''' </summary>
    Protected Sub Anim_Start(ByVal GoUp As Boolean, ByVal type As Integer, ByVal unique As Boolean)
        Dim itm As Anim_Info = Nothing
        If unique Then
            For Each item In Anim_Infos
                If item.Type = type Then
                    itm = item
                    Exit For
                End If
            Next
        End If
        ' A unique request to go down when no entry of that Type exists does nothing, since there
        ' is nothing to fade out. A request for the direction an entry already has also falls
        ' through with no change.
        If itm Is Nothing And unique And Not GoUp Then
            'Nie ma ei startujemy up animacje
        ElseIf itm Is Nothing Then
            itm = New Anim_Info(GoUp, type)
            Anim_Infos.Add(itm)
            Anim_SetTimer()
        ElseIf itm.GoUp <> GoUp Then
            itm.GoUp = GoUp
            Anim_SetTimer()
        End If
    End Sub

    ''' <summary>
    ''' Turns every rising entry into a falling one. Entries already falling are left as they are,
    ''' and the timer is armed only if at least one entry was flipped.
    ''' </summary>
    Protected Sub Anim_GoDownAll()
        Dim has_any As Boolean = False
        For Each item In Anim_Infos
            If item.GoUp Then
                item.GoUp = False
                has_any = True
            End If
        Next
        If has_any Then
            Anim_SetTimer()
        End If
    End Sub

    ''' <summary>
    ''' Each tick moves Percent by 10 every 50 ms, so a full run from 0 to 100 or from 100 to 0
    ''' takes 10 ticks, about half a second.
    ''' </summary>
    Const PERCENT_STEP As Integer = 10
    Const STEP_TIME_MSEC As Integer = 50

    ''' <summary>
    ''' The pending timer entry. While it is not Nothing a tick is already scheduled, and
    ''' Anim_SetTimer uses that to avoid scheduling a second one.
    ''' </summary>
    Private m_Timer As Timer.TimerWpis

    ''' <summary>
    ''' Timer callback. m_Timer is cleared first so that Anim_SetTimer at the end can schedule the
    ''' next tick. If the timer reports an exception, every animation is dropped and the cell is
    ''' repainted once.
    ''' </summary>
    Private Sub Anim_MinalCzas(ByVal Wpis As Timer.TimerWpis, ByVal WasException As System.Exception)
        m_Timer = Nothing
        If WasException IsNot Nothing Then
            Anim_Infos.Clear()
            Redraw()
            Exit Sub
        End If
        Dim has_any As Boolean = False
        ' Walks backwards because falling entries are removed with RemoveAt, and a forward walk
        ' would skip the entry that follows each removed one.
        For i = Anim_Infos.Count - 1 To 0 Step -1
            Dim itm As Anim_Info = Anim_Infos(i)
            If itm.GoUp Then
                ' A rising entry stops at 100 and stays in the list, drawn fully, but it no longer
                ' asks for ticks. For example, Percent 95 becomes 105 and is clamped to 100.
                If itm.Percent < 100 Then
                    itm.Percent += PERCENT_STEP
                    If itm.Percent > 100 Then
                        itm.Percent = 100
                    End If
                    has_any = True
                End If
            Else
                ' A falling entry that starts at 100 reaches 0 after 10 ticks and is removed.
                ' has_any is set even on the removal tick, so the cell is repainted without it.
                itm.Percent -= PERCENT_STEP
                If itm.Percent <= 0 Then
                    Anim_Infos.RemoveAt(i)
                End If
                has_any = True
            End If
        Next
        ' Ticks continue only while some entry moved. Once the rising entries sit at 100 and no
        ' falling ones remain, no new timer is scheduled.
        If has_any Then
            Anim_SetTimer()
            Redraw()
        End If
    End Sub

    ''' <summary>
    ''' Schedules the next tick, and this is re-armed from the callback on each step. TimeSpan
    ''' counts in 100 ns units, so 50 × 10000 = 500000 units = 50 ms.
    ''' </summary>
    Private Sub Anim_SetTimer()
        If m_Timer IsNot Nothing Then Exit Sub
        m_Timer = New Timer.TimerWpis(Timer.TimerWpis.FlagList.Normal, AddressOf Me.Anim_MinalCzas)
        Engine.Timer.Dodaj(m_Timer, New TimeSpan(STEP_TIME_MSEC * 10000))
    End Sub


    ''' <summary>
    ''' Subclasses call this from their own drawing to paint every active animation inside wnetrze.
    ''' </summary>
    Protected Sub Anim_OnDraw(ByVal par As Sheet_DrawParam, ByVal wnetrze As Rectangle)
        For Each item In Anim_Infos
            Anim_DrawOne(item, par, wnetrze)
        Next
    End Sub

    ''' <summary>
    ''' Empty by default. Overrides read itm.Percent and itm.Type to paint one animation frame.
    ''' </summary>
    Protected Overridable Sub Anim_DrawOne(ByVal itm As Anim_Info, ByVal par As Sheet_DrawParam, ByVal wnetrze As Rectangle)

    End Sub

    Friend m_OK As Boolean

    ''' <summary>
    ''' A cell built this way is not on a sheet yet, so Engine returns Nothing and Redraw, SetDirty
    ''' and the state setters skip their engine work until m_Sheet is assigned.
    ''' </summary>
    Protected Sub New()
        m_X = 0
        m_Y = 0
        m_Sheet = Nothing
    End Sub


    ''' <summary>
    ''' Reads back what GetObjectData wrote. Wersja gates the fields added in later formats: older
    ''' streams leave m_Block as Nothing, keep Width and Height at the initializer value 1, or keep
    ''' the empty RouteNodes list built by the field initializer. m_Block is assigned directly, so
    ''' the Block setter and its Wewn_DodajElement call are not run here.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

        Dim wersja As Integer = info.GetInt32("Wersja")
        m_Name = info.GetString("Nazwa")
        m_Key_Key = info.GetInt32("KlawiszKey")
        m_Key_Modifiers = info.GetInt32("KlawiszMod")
        m_Sheet = info.GetValue("Matryca", (New Sheet).GetType)
        m_X = info.GetInt32("X")
        m_Y = info.GetInt32("Y")
        ' Replaces the ArrayList created by the field initializer with the deserialized link list.
        _WieziDoElementowSystemow = info.GetValue("Wiezi", GetType(ArrayList))
        If wersja >= 2 Then
            m_Block = info.GetValue("Blok", GetType(Block))
        End If
        If wersja >= 3 Then
            m_Height = info.GetInt32("Height")
            m_Width = info.GetInt32("Width")
        End If
        If wersja >= 4 Then
            m_RouteNodes = info.GetValue("RouteNodes", GetType(CellBase_RouteNodeList))
        End If

    End Sub


    ''' <summary>
    ''' Format number written by GetObjectData and by SaveToXML_CellBase. When a field is added,
    ''' this must go up and the new read must be gated on it in the deserialization constructor.
    ''' </summary>
    Const VERSION As Integer = 4

    ''' <summary>
    ''' Writes every field under the keys the deserialization constructor reads. The constructor
    ''' reads "Wersja", "Nazwa" and the other base keys unconditionally, so an override in a
    ''' subclass must still call this method or deserialization fails. The current VERSION is always
    ''' written, so every version gate passes on read-back.
    ''' </summary>
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
 Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("Nazwa", Me.Name)
        info.AddValue("KlawiszKey", m_Key_Key)
        info.AddValue("KlawiszMod", m_Key_Modifiers)
        info.AddValue("Matryca", m_Sheet)
        info.AddValue("X", m_X)
        info.AddValue("Y", m_Y)
        info.AddValue("Wiezi", BindList, GetType(ArrayList))
        info.AddValue("Blok", m_Block)
        info.AddValue("Height", m_Height)
        info.AddValue("Width", m_Width)
        info.AddValue("RouteNodes", m_RouteNodes, GetType(CellBase_RouteNodeList))

        info.AddValue("Wersja", VERSION)
    End Sub

    ''' <summary>
    ''' Writes only attributes onto an element the caller has already opened, so XmlWriter needs it
    ''' called before any child content of that element. Default values are left out: an empty Name,
    ''' a key pair that is zero on both sides, and a Height or Width of 1. A reader has to supply
    ''' those defaults when the attributes are missing.
    ''' </summary>
    Protected Sub SaveToXML_CellBase(ByVal X As System.Xml.XmlWriter)
        X.WriteAttributeString("Version", System.Xml.XmlConvert.ToString(VERSION))
        If Not String.IsNullOrEmpty(Name) Then
            X.WriteAttributeString("Name", System.Xml.XmlConvert.EncodeName(Name))
        End If
        If Key_Key <> 0 OrElse Key_Modifiers <> 0 Then
            ' The key numbers go through EncodeName as text, and a leading digit is not valid at
            ' the start of an XML name. For example, 65 is written as "_x0036_5", so a reader must
            ' apply DecodeName before parsing the number.
            X.WriteAttributeString("Key_Key", System.Xml.XmlConvert.EncodeName(CStr(Key_Key)))
            X.WriteAttributeString("Key_Modifiers", System.Xml.XmlConvert.EncodeName(CStr(Key_Modifiers)))
        End If
        X.WriteAttributeString("X", System.Xml.XmlConvert.ToString(Me.X))
        X.WriteAttributeString("Y", System.Xml.XmlConvert.ToString(Me.Y))
        If Me.Height <> 1 Then
            X.WriteAttributeString("Height", System.Xml.XmlConvert.ToString(Me.Height))
        End If
        If Me.Width <> 1 Then
            X.WriteAttributeString("Width", System.Xml.XmlConvert.ToString(Me.Width))
        End If
    End Sub

    ''' <summary>
    ''' Writes a child element with the given tag that identifies this cell by its sheet's index in
    ''' the engine and its X and Y. It needs both Sheet and Engine to be set.
    ''' </summary>
    Public Sub SaveToXML_CellRef(ByVal x As System.Xml.XmlWriter, ByVal Name As String)
        x.WriteStartElement(Name)
        x.WriteAttributeString("SheetIndex", System.Xml.XmlConvert.ToString(Engine.Sheets_IndexOf(Me.Sheet)))
        x.WriteAttributeString("X", System.Xml.XmlConvert.ToString(Me.X))
        x.WriteAttributeString("Y", System.Xml.XmlConvert.ToString(Y))
        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Only Yes lets ChangeStateFromUI go on to ChangeStateFromUI_Direct. Every other answer makes
    ''' it return False.
    ''' </summary>
    Public Enum CanChangeState_Answer As Integer
        CanNot = 0      'Nie da się przełączyć
        CanNot_Wait = 1 'Nie da się przełączyć, ale można jeśli odczeka się chwile
        CanNot_Error = 2  'Jest jakaś awaria elementu i w ten sposób nie da sie zmienic jego stanu
        Yes = 3         'Mozna zmienic stan
    End Enum


    ''' <summary>
    ''' An exit corner paired with an integer Preferencja. Overrides of Chodzenie_ZWejDoWieluWyjsc
    ''' fill an array of these.
    ''' </summary>
    Public Structure Chodzenie_ZWejDoWieluWyjsc_Kierunki
        Public KierunekDo As Corners
        Public Preferencja As Integer
    End Structure

    ''' <summary>
    ''' The values are not contiguous (0, 1, 10, 11). The Reservation_Status setter repaints only
    ''' when Przydzielony or OgonPociagu is involved on one side of the change, and Rysuj_Kolor
    ''' gives those same two statuses the reserved colour.
    ''' </summary>
    Public Enum Reservation_Statuses As Integer
        Wolny = 0                       'Element jest całkówicie wolny
        WstepnaRezerwacja = 1           'Element jest zarezerwowany przez pociąg ale nie posiada jeszcze przydziału
        Przydzielony = 10               'Element jest we władaniu pociągu, który wyda do niego komendę
        OgonPociagu = 11                'Element drogowy jest chwilowo wolny ale nie może być ponownie zarezerwowany
    End Enum

    ''' <summary>
    ''' Changing WarningShow to a different value queues a repaint.
    ''' </summary>
    Public Enum WarningTypes
        BrakBledu               'Komórka nie wymaga nadzoru operatora
        Przelaczamy             'Komórka w żółtym kolorze, czeka na zmiane stanu. Ale w każdej chwili może to być zmiana maszynisty. Wtedy moze być błąd
        JestBlad                'Komórka w czerwonym kolorze
    End Enum

#Region "XMLParse (partial)"
    Public MustOverride Sub SaveToXML(ByVal x As System.Xml.XmlWriter)

    Public MustOverride Sub HandleOnDraw(ByVal par As Sheet_DrawParam, wnetrze As Rectangle, ByVal KeyName As String)

    Public MustOverride Function Clone() As CellBase

    ''' <summary>
    ''' Empty by default. Subclasses override it to react to state reports for sub-item
    ''' NrPodelementu, including a reported exception.
    ''' </summary>
    Public Overridable Sub OnStateChange(ByVal caller As CellBase, ByVal NrPodelementu As Integer, ByVal ex As System.Exception, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
    End Sub

#End Region '#XMLParse (partial)

    Private m_Name As String
    ''' <summary>
    ''' The setters of Name, Key_Key and Key_Modifiers return early on an equal value, so only a
    ''' real change marks the engine dirty.
    ''' </summary>
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            If m_Name = value Then Exit Property
            m_Name = value
            SetDirty()
        End Set
    End Property

    Private m_Key_Key As Integer
    Public Property Key_Key() As Integer
        Get
            Return m_Key_Key
        End Get
        Set(ByVal value As Integer)
            If m_Key_Key = value Then Exit Property
            m_Key_Key = value
            SetDirty()
        End Set
    End Property

    Private m_Key_Modifiers As Integer
    Public Property Key_Modifiers() As Integer
        Get
            Return m_Key_Modifiers
        End Get
        Set(ByVal value As Integer)
            If m_Key_Modifiers = value Then Exit Property
            m_Key_Modifiers = value
            SetDirty()
        End Set
    End Property


    ''' <summary>
    ''' Assigned by code outside this class. While it is Nothing, Engine returns Nothing and the X,
    ''' Y, Width and Height setters throw NullReferenceException.
    ''' </summary>
    Friend m_Sheet As Sheet
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Sheet() As Sheet
        Get
            Return m_Sheet
        End Get
    End Property

    ''' <summary>
    ''' The setter does not store the value itself. It asks the sheet to move the cell from its
    ''' current position, so m_X changes only through the sheet and a cell with no sheet cannot be
    ''' moved this way.
    ''' </summary>
    Protected Friend m_X As Integer
    <System.ComponentModel.Browsable(False)> _
    Public Property X() As Integer
        Get
            Return m_X
        End Get
        Set(ByVal value As Integer)
            Sheet.Cells_Move(X, Y, value, Y)
        End Set
    End Property

    Protected Friend m_Y As Integer
    <System.ComponentModel.Browsable(False)> _
    Public Property Y() As Integer
        Get
            Return m_Y
        End Get
        Set(ByVal value As Integer)
            Sheet.Cells_Move(X, Y, X, value)
        End Set
    End Property

    ''' <summary>
    ''' The default of 1 matches what SaveToXML_CellBase leaves out and what pre-version-3 streams
    ''' imply. Resizing goes through Sheet.Cells_ChangeSize with the current X and Y.
    ''' </summary>
    Protected Friend m_Width As Integer = 1
    Public Property Width() As Integer
        Get
            Return m_Width
        End Get
        Set(ByVal value As Integer)
            Sheet.Cells_ChangeSize(X, Y, value, Height)
        End Set
    End Property

    Protected Friend m_Height As Integer = 1
    Public Property Height() As Integer
        Get
            Return m_Height
        End Get
        Set(ByVal value As Integer)
            Sheet.Cells_ChangeSize(X, Y, Width, value)
        End Set
    End Property


    ''' <summary>
    ''' The old block is detached before the new one is attached. If the new block throws while
    ''' adding the cell, m_Block is reset to Nothing and the exception is rethrown, so the cell ends
    ''' up in no block at all, because the old one has already let it go. Assigning the same block
    ''' again removes the cell and re-adds it.
    ''' </summary>
    Private m_Block As Block
    Public Property Block() As Block
        Get
            Return m_Block
        End Get
        Set(ByVal value As Block)

            If m_Block IsNot Nothing Then
                m_Block.Wewn_UsunElement(Me)
            End If
            m_Block = value
            If m_Block IsNot Nothing Then
                Try
                    m_Block.Wewn_DodajElement(Me)
                Catch ex As Exception
                    m_Block = Nothing
                    Throw
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Links to system items, saved as "Wiezi". OnBeforeDeleteFromPanel walks this list to detach
    ''' the links that belong to this cell.
    ''' </summary>
    Private _WieziDoElementowSystemow As New ArrayList
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property BindList() As ArrayList Implements IBindToDCCItem.BindList
        Get
            Return _WieziDoElementowSystemow
        End Get
    End Property

    ''' <summary>
    ''' Created with this cell as its owner. Streams of version 4 or later replace it.
    ''' </summary>
    Private m_RouteNodes As New WelraTix.CellBase_RouteNodeList(Me)
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property RouteNodes() As WelraTix.CellBase_RouteNodeList
        Get
            Return m_RouteNodes
        End Get
    End Property

    ''' <summary>
    ''' The cell has two reservation slots, 0 and 1, since VB arrays declared with (1) hold two
    ''' elements. m_Reservation_ByRoute, m_Reservation_ByBlock, _Ruch_StatusRezerwacji and m_IsError
    ''' share this index, and a slot counts as free when its RouteNode is Nothing. The default
    ''' property makes cell(i) return slot i's RouteNode, and any index outside 0 to 1 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Friend m_Reservation_ByRoute(1) As RouteNode
    <System.ComponentModel.Browsable(False)> _
    Default Public ReadOnly Property Reservation_ByRoute(ByVal nr As Integer) As RouteNode
        Get
            Return m_Reservation_ByRoute(nr)
        End Get

    End Property

    Friend m_Reservation_ByBlock(1) As Block
    Public ReadOnly Property Reservation_ByBlock(ByVal Nr As Integer) As Block
        Get
            Return Me.m_Reservation_ByBlock(Nr)
        End Get
    End Property


    ''' <summary>
    ''' The setter queues Redraw on the engine's synchronization context instead of calling it
    ''' inline, since Redraw calls Engine.CheckMainThread. No repaint is queued while the cell has
    ''' no engine.
    ''' </summary>
    Private m_IsError(1) As Boolean
    Public Property IsError(ByVal nr As Integer) As Boolean
        Get
            Return m_IsError(nr)
        End Get
        Set(ByVal Value As Boolean)
            If m_IsError(nr) = Value Then Exit Property
            m_IsError(nr) = Value
            If Me.Engine IsNot Nothing Then
                Engine.SynchContx.Post(AddressOf Redraw, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter is Friend, so only this assembly changes the status, and the Ruch_wewn_ methods
    ''' below are the ones in this class that do so.
    ''' </summary>
    Friend _Ruch_StatusRezerwacji(1) As Reservation_Statuses
    Public Property Reservation_Status(ByVal Nr As Integer) As Reservation_Statuses
        Get
            Return Me._Ruch_StatusRezerwacji(Nr)
        End Get
        Friend Set(ByVal Value As Reservation_Statuses)
            If Me._Ruch_StatusRezerwacji(Nr) = Value Then Exit Property
            Dim oldstan As Reservation_Statuses
            oldstan = Me._Ruch_StatusRezerwacji(Nr)
            Me._Ruch_StatusRezerwacji(Nr) = Value
            ' A repaint is queued only if the old or the new status is something other than Wolny
            ' or WstepnaRezerwacja. For example, Wolny to WstepnaRezerwacja queues nothing, while
            ' WstepnaRezerwacja to Przydzielony and Przydzielony to Wolny each queue one.
            If (oldstan <> 0 And oldstan <> Reservation_Statuses.WstepnaRezerwacja) OrElse (Value <> 0 And Value <> Reservation_Statuses.WstepnaRezerwacja) Then
                'Trzeba odmalowac element
                If Me.Engine IsNot Nothing Then
                    Engine.SynchContx.Post(AddressOf Redraw, Nothing)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Takes the first free slot, 0 before 1, and stores the block, the route and the status in it.
    ''' If both slots are taken it throws ArgumentOutOfRangeException. It does not check whether
    ''' przeb is already held, so adding the same RouteNode twice fills both slots.
    ''' </summary>
    Friend Sub Ruch_wewn_UstawPrzebieg(ByVal blok As Block, ByVal przeb As RouteNode, ByVal Status As Reservation_Statuses)
        'Ustawia stan wybranego elementu drogowego
        'Parametry:
        '   przeb - Element drogowy którego status należy zmienić
        '   status - Nowy stan
        Dim nr As Integer
        If m_Reservation_ByRoute(0) Is Nothing Then
            nr = 0
        ElseIf m_Reservation_ByRoute(1) Is Nothing Then
            nr = 1
        Else
            Throw New ArgumentOutOfRangeException("Brak wolnych slotów na kolejną rezerwację przebiegu!")
        End If
        Me.m_Reservation_ByBlock(nr) = blok
        m_Reservation_ByRoute(nr) = przeb
        ' Going through the property, not the field, means the repaint rule of the setter applies
        ' to the initial status as well.
        Reservation_Status(nr) = Status
    End Sub

    ''' <summary>
    ''' Finds the slot by reference identity of the RouteNode, preferring slot 0 if both slots hold
    ''' it. It throws ArgumentException when this cell does not hold przeb.
    ''' </summary>
    Friend Sub Ruch_wewn_UstawStatus(ByVal przeb As RouteNode, ByVal status As Reservation_Statuses)
        'Ustawia stan wybranego elementu drogowego
        'Parametry:
        '   przeb - Element drogowy którego status należy zmienić
        '   status - Nowy stan
        Dim nr As Integer
        If m_Reservation_ByRoute(0) Is przeb Then
            nr = 0
        ElseIf m_Reservation_ByRoute(1) Is przeb Then
            nr = 1
        Else
            Throw New ArgumentException(My.Resources.PlanszaElemBaza_SetStatus_WrongItem)
        End If
        Reservation_Status(nr) = status
    End Sub

    ''' <summary>
    ''' Uses the same slot lookup as Ruch_wewn_UstawStatus, but sets that slot's IsError flag, which
    ''' queues a repaint when the flag changes.
    ''' </summary>
    Friend Sub Ruch_wewn_UstawAwaria(ByVal przeb As RouteNode, ByVal status As Boolean)
        'Ustawia stan wybranego elementu drogowego
        'Parametry:
        '   przeb - Element drogowy którego status należy zmienić
        '   status - Nowy stan
        Dim nr As Integer
        If m_Reservation_ByRoute(0) Is przeb Then
            nr = 0
        ElseIf m_Reservation_ByRoute(1) Is przeb Then
            nr = 1
        Else
            Throw New ArgumentException(My.Resources.PlanszaElemBaza_SetStatus_WrongItem)
        End If
        Me.IsError(nr) = status
    End Sub

    ''' <summary>
    ''' Clears the slot so that Ruch_wewn_UstawPrzebieg can reuse it. Setting the status back to
    ''' Wolny queues a repaint if the slot was Przydzielony or OgonPociagu.
    ''' </summary>
    Friend Sub Ruch_wewn_UsunPrzebieg(ByVal przeb As RouteNode)
        Dim nr As Integer
        If m_Reservation_ByRoute(0) Is przeb Then
            nr = 0
        ElseIf m_Reservation_ByRoute(1) Is przeb Then
            nr = 1
        Else
            Throw New ArgumentException(My.Resources.PlanszaElemBaza_SetStatus_WrongItem)
        End If
        Me.m_Reservation_ByBlock(nr) = Nothing
        Me.m_Reservation_ByRoute(nr) = Nothing
        Me.Reservation_Status(nr) = Reservation_Statuses.Wolny
    End Sub

    ''' <summary>
    ''' Shown state that needs the operator's attention. The setter queues a repaint through the
    ''' engine, as IsError does.
    ''' </summary>
    Private m_WarningShow As WarningTypes
    <System.ComponentModel.Browsable(False)> _
    Public Property WarningShow() As WarningTypes
        Get
            Return m_WarningShow
        End Get
        Set(ByVal value As WarningTypes)
            If m_WarningShow = value Then Exit Property
            m_WarningShow = value
            If Me.Engine IsNot Nothing Then
                Engine.SynchContx.Post(AddressOf Redraw, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no link, only this cell's warning is set. With a link, the warning is set on every
    ''' CellBase bound to that link's system item, found through its WieziDoElementowPulpitow list.
    ''' This cell is included only if it appears in that list, and entries that are not CellBase are
    ''' skipped.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Sub PokazBladWgWiezi(ByVal w As WiezSystemAPulpit, ByVal Blad As WarningTypes)
        'Ustawia informacje o stanie wsystekich podpiętych komórek w panelu dla podanego systemu. Używane do informowania o przełączaniu.
        If w Is Nothing Then
            Me.WarningShow = Blad
            Exit Sub
        End If
        For Each wp As WiezSystemAPulpit In w.ElementSystemu.WieziDoElementowPulpitow
            If TypeOf wp.ElementPlansz Is CellBase Then
                DirectCast(wp.ElementPlansz, CellBase).WarningShow = Blad
            End If
        Next
    End Sub

    ''' <summary>
    ''' Highlight slots indexed like the reservation slots. Drawing_IsSelected reads them to pick
    ''' the highlight colour.
    ''' </summary>
    Friend _Podswietlenie_Przebieg(1) As RouteNode
    Public ReadOnly Property Podswietlenie_Przebieg(ByVal nr As Integer) As RouteNode
        Get
            Return _Podswietlenie_Przebieg(nr)
        End Get
    End Property

    ''' <summary>
    ''' Default reaction to a highlight change: just repaint. Overrides can do more.
    ''' </summary>
    Protected Friend Overridable Sub Podswietlanie_Aktualizuj()
        Me.Redraw()
    End Sub


    Public Overridable Sub Rozlacz()
    End Sub

    Protected Friend Overridable Sub AfterEngineLoad()
        'Po załadowaniu wszyskich obiektów można zrobić wstępną konfigurację.
        'Wstępnie: przypisanie komórki bąk do tego obiektu
    End Sub

    ''' <summary>
    ''' Detaches only the links whose Tag is this cell. The walk runs from the end, which stays
    ''' correct even if Odlacz removes the current entry from BindList.
    ''' </summary>
    Protected Friend Overridable Sub OnBeforeDeleteFromPanel()
        'Wywoływane z usuwane komórki z panelu
        For k = Me.BindList.Count - 1 To 0 Step -1
            Dim wys As WiezSystemAPulpit = Me.BindList.Item(k)
            If wys.Tag Is Me Then
                wys.Odlacz()
            End If
        Next
    End Sub

    Protected Friend Overridable Sub OnAfterAddToPanel()
        'Wywoływane po dodaniu komórki do panelu
    End Sub

    Public Overridable Sub OnMouseMove(ByVal PositionDX As Integer, ByVal PositionDY As Integer)
    End Sub

    Public Overridable Sub OnMouseLeave()
    End Sub


    ''' <summary>
    ''' A cell in a block hands the whole click, double-clicks included, to the block, without the
    ''' click position or the callback. Otherwise double-clicks are refused, and a single click is
    ''' checked with CanChangeState while ignoring errors, with no switch index and no route. Only
    ''' Yes runs ChangeStateFromUI_Direct and returns True.
    ''' </summary>
    Public Overridable Function ChangeStateFromUI(ByVal dblclick As Boolean, ByVal ClickX As Integer, ByVal ClickY As Integer, ByVal callback As EndOfJobCallback) As Boolean
        'Zmienia stan elementu. Funkcja zwraca False jeśli operacja się nie powiodła. Bedzie to wtedy powód do wyświetlęnia komunikatu
        If Block IsNot Nothing Then
            Return Block.ChangeStateFromUI_Direct(Me, dblclick)
        End If
        If dblclick Then Return False
        If CanChangeState(True, -1, Nothing) = CanChangeState_Answer.Yes Then
            ChangeStateFromUI_Direct(ClickX, ClickY, callback)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Default for cells that give no name to a link.
    ''' </summary>
    Public Overridable Function GetBindName(w As WiezSystemAPulpit) As String Implements IBindToDCCItem.GetBindName
        Return ""
    End Function

    Public Overridable Function GetListOfBindNames() As List(Of BindNameWithType) Implements IBindToDCCItem.GetListOfBindNames
        Throw New NotImplementedException("CellBase.GetListOfBindNames: not implemented!")
    End Function


    ''' <summary>
    ''' Falls back to ToString, so subclasses that override ToString also change this description.
    ''' </summary>
    Public Overridable Function GetDescription() As String Implements IBindToDCCItem.GetDescription
        Return ToString()
    End Function

    ''' <summary>
    ''' An empty base name turns off automatic naming in CheckNameUnique. Subclasses return a prefix
    ''' to get names like prefix plus number.
    ''' </summary>
    Protected Overridable Function NazwaBazowa() As String
        Return ""
    End Function

    ''' <summary>
    ''' True switches CheckNameUnique from numeric suffixes to letter suffixes.
    ''' </summary>
    Protected Overridable Function NumerujLiterowo() As Boolean
        Return False
    End Function


    Public Overridable Function GetDccItemType(ByVal NrPodelementu As Integer, ByVal RodzajWiezi As Integer) As SystemBaza.DccItemTypes Implements IBindToDCCItem.GetDccItemType
        'Dla danego podelementu tej plansz-elementu zwraca do jakiego elementu takiego systemu można to dołączyć.
        Throw New ApplicationException("Internal error: calling to PodajRodzajCzujki")
    End Function

    ''' <summary>
    ''' Default is a fixed size. Subclasses that allow resizing override this together with
    ''' GetMinMaxWidthHeight.
    ''' </summary>
    Public Overridable Function CanChangeWidthHeight() As Boolean
        Return False
    End Function


    ''' <summary>
    ''' The default limits are a minimum of 1 by 1 and a maximum of -1 in both directions.
    ''' </summary>
    Public Overridable Sub GetMinMaxWidthHeight(ByRef minWidth As Integer, ByRef MinHeigh As Integer, ByRef MaxWidth As Integer, ByRef MaxHeight As Integer)
        minWidth = 1
        MinHeigh = 1
        MaxWidth = -1
        MaxHeight = -1
    End Sub

    Public Overridable Sub FeedbackFromDCCItem(ByVal Stan As Integer, ByVal wiez As WiezSystemAPulpit, ByVal powod As IBindToDCCItem.FeedbackReason, ByVal elem As SystemElementBaza, ByVal par As Object) Implements IBindToDCCItem.FeedbackFromDCCItem
        'Ustawia w panelu stan
    End Sub


    ''' <summary>
    ''' The default always answers Yes, so a plain cell outside a block changes state on any single
    ''' click.
    ''' </summary>
    Public Overridable Function CanChangeState(ByVal IgnorujBlad As Boolean, ByVal NrZwrotnicy As Integer, ByVal ReservedByRoute As Route) As CanChangeState_Answer
        'Sprawdza tylko, czy możliwe/dozwolone jest przełączenie tego elementu. Nie zmienia nic.
        '   IgnorujBlad - Jak jest True to wtedy nie sprawdza czy element jest w błędzie
        '   NrZwrotnicy - indeks zwrotnicy, którą można przełączyć nie patrząc czy jest chwilowo w błędzie
        '   ReservedByRoute - Element może być przełączony jeśli jest zarezerwowany przez to pasmo ruchu
        Return CanChangeState_Answer.Yes
    End Function

    Protected Overridable Sub ChangeStateFromUI_Direct(ByVal ClickX As Integer, ByVal ClickY As Integer, ByVal callback As EndOfJobCallback)
        'Zmienia stan elementu zgodnie z rządaniem klienta (kliknięto myszką). Przyjmuje się że wszystkie warunki zmienienia stanu są spełnione
        'Jeśli stan elementu jest zmianiany przez komputer to jest wywoływana funkcja element.
    End Sub

    ''' <summary>
    ''' The default reports no entrance at any corner, so GetNeighbourCell with the end test on
    ''' never enters a cell that does not override this.
    ''' </summary>
    Public Overridable Function Chodzenie_CzyJestWejscie(ByVal KierunekZ As Corners) As Boolean

        Return False
    End Function

    Public Overridable Function Chodzenie_ZWejDoWyjscia(ByVal KierunekZ As Corners, ByRef ElementWyjscia As CellBase, ByRef KierunekDo As Corners) As Boolean

        Return False
    End Function

    Public Overridable Function Chodzenie_ZWejDoWieluWyjsc(ByVal KierunekZ As Corners, ByRef ElementWyjscia As CellBase, ByRef KierunkiDo() As Chodzenie_ZWejDoWieluWyjsc_Kierunki, ByVal TylkoDostepna As Boolean) As Boolean

        Return False
    End Function

    ''' <summary>
    ''' A path from KierunekZ to KierunekDo is free only if neither corner is an end of a route held
    ''' by this cell, and if the neighbours sharing each corner point hold no route ending there
    ''' either.
    ''' </summary>
    Public Overridable Function Ruch_CzyWolneKonce(ByVal KierunekZ As Corners, ByVal KierunekDo As Corners) As Boolean
        If Not IsFreeEnd_Internal(KierunekZ, KierunekDo) Then Return False

        '# Trzeba sprawdzic koncowki
        If Not IsFreeEnd_CheckCorner(KierunekZ) Then Return False
        If Not IsFreeEnd_CheckCorner(KierunekDo) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Only the four cell corners need a neighbour check, because they touch two other cells. For
    ''' Corner2_RightTop, the cell above must be free at its Corner4_RightBottom, and the cell to
    ''' the right must be free at its Corner0_LeftTop. Edge midpoints return True at once. The
    ''' two-argument GetNeighbourCell skips the entrance test, so neighbours count even when they
    ''' have no track at that side.
    ''' </summary>
    Private Function IsFreeEnd_CheckCorner(ByVal Corner As Corners) As Boolean
        Dim NextElem As CellBase = Nothing, OtherCorner As Corners
        Dim NextElem2 As CellBase = Nothing, OtherCorner2 As Corners
        Dim IsNext As Boolean, IsNext2 As Boolean
        Select Case Corner
            Case Corners.Corner2_RightTop : IsNext = Me.GetNeighbourCell(Corners.Corner1_Top, NextElem)
                OtherCorner = Corners.Corner4_RightBottom
                IsNext2 = Me.GetNeighbourCell(Corners.Corner3_Right, NextElem2)
                OtherCorner2 = Corners.Corner0_LeftTop
            Case Corners.Corner4_RightBottom : IsNext = Me.GetNeighbourCell(Corners.Corner5_Bottom, NextElem)
                OtherCorner = Corners.Corner2_RightTop
                IsNext2 = Me.GetNeighbourCell(Corners.Corner3_Right, NextElem2)
                OtherCorner2 = Corners.Corner6_LeftBottom
            Case Corners.Corner0_LeftTop : IsNext = Me.GetNeighbourCell(Corners.Corner1_Top, NextElem)
                OtherCorner = Corners.Corner6_LeftBottom
                IsNext2 = Me.GetNeighbourCell(Corners.Corner7_Left, NextElem2)
                OtherCorner2 = Corners.Corner2_RightTop
            Case Corners.Corner6_LeftBottom : IsNext = Me.GetNeighbourCell(Corners.Corner5_Bottom, NextElem)
                OtherCorner = Corners.Corner0_LeftTop
                IsNext2 = Me.GetNeighbourCell(Corners.Corner7_Left, NextElem2)
                OtherCorner2 = Corners.Corner4_RightBottom
            Case Else : Return True
        End Select
        ' aaNon goes in as the second corner, so each neighbour is asked only about the single
        ' shared corner point.
        If IsNext AndAlso Not NextElem.IsFreeEnd_Internal(OtherCorner, Corners.aaNon) Then Return False
        If IsNext2 AndAlso Not NextElem2.IsFreeEnd_Internal(OtherCorner2, Corners.aaNon) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Returns False when either given corner equals the entry or leave corner of a RouteNode held
    ''' in either slot. Any held RouteNode blocks, whatever the slot's status.
    ''' </summary>
    Private Function IsFreeEnd_Internal(ByVal KierunekZ As Corners, ByVal KierunekDo As Corners) As Boolean
        'Nie sprawdza, czy sasiednie komórki nie blokują konca, ale sprawdza czy w ruch_IsEnd nie ma KierunekZ/KierunekDo    
        '######################
        'Chodzenie

        'Sprawdzenie, czy oba konce są wolne
        For i = 0 To 1
            Dim przeb As RouteNode = Me(i)
            If przeb Is Nothing Then Continue For
            If KierunekZ = przeb.EnterCorner OrElse KierunekDo = przeb.EnterCorner Then
                '# Zmienna przeb.Stan jest nieważna
                Return False
            End If
            If KierunekZ = przeb.LeaveCorner OrElse KierunekDo = przeb.LeaveCorner Then
                '# Zmienna przeb.Stan jest nieważna
                Return False
            End If
        Next
        '#####################
        '# Ten element jest OK
        Return True
    End Function

    ''' <summary>
    ''' Returns the slot whose RouteNode runs between the two corners in either direction, with
    ''' aaNon matching any corner on that side, or -1 if none does. For example, slot 0 with Enter
    ''' Corner7_Left and Leave Corner3_Right matches (Corner3_Right, aaNon) through the second test
    ''' and returns 0. Passing aaNon on both sides returns the first occupied slot.
    ''' </summary>
    Public Function Ruch_WezNr(ByVal KierunekZ As Corners, ByVal KierunekDo As Corners) As Integer

        For i = 0 To 1
            Dim RouteNode As RouteNode = Me(i)
            If RouteNode Is Nothing Then Continue For
            If KierunekZ = Corners.aaNon OrElse KierunekZ = RouteNode.EnterCorner Then
                If KierunekDo = Corners.aaNon OrElse KierunekDo = RouteNode.LeaveCorner Then
                    Return i
                End If
            End If
            If KierunekZ = Corners.aaNon OrElse KierunekZ = RouteNode.LeaveCorner Then
                If KierunekDo = Corners.aaNon OrElse KierunekDo = RouteNode.EnterCorner Then
                    Return i
                End If
            End If
            RouteNode = Nothing
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Maps corner r to a pixel on rectangle c and then shifts it. The sign of dd_wbok and the
    ''' drugi flag decide which of the along-side and toward-centre pairs receive the offsets. With
    ''' drugi the along-side offset is mirrored, so both ends of a band list their points in the
    ''' same winding. For example, with c.Left 0 and c.Width 20 at Corner1_Top, dd_wbok 3 gives x
    ''' 13, -3 gives x 7, and 3 with drugi gives x 7.
    ''' </summary>
    Public Sub Rog2Point(ByVal r As Corners, ByVal c As System.Drawing.Rectangle, ByRef x As Integer, ByRef y As Integer, ByVal dd_wbok As Integer, ByVal dd_dosrodka As Integer, ByVal drugi As Boolean)
        'Odczuwa dany róg komórki na jej prostokąt w planszy. Dodatkowo przesuwa punkt w kierunku jednego z boków prostokąta kreski i środka komórki. To przesunięcie jest podawane w argumentach funkcji. Druga część procedury zajmuje się odpowiadaniem punktu wzłuż prostokąta kreski
        'Parametry:
        '   r - Róg komórki
        '   c - Prostokąt całej komórki.
        '   x, y - Parametry wyjściowe. Tu będzie umieszczony wynik
        '   dd_wbok - Przesunięcie punktu o dd_wbok punktów w kierunku boku komórki
        '   dd_dosrodka - Przesunięcie punktu w krunku centrum komórki
        '   drugi - Bok prostokąta kreski którego punkt chcemy podać. Zobacz Rysuj_Kreska
        'Dane przesunięcie dd_wbok | <------------------ dd_wbok ------------------>
        'Dane przesunięcie dd_dosrodka | <------------------ dd_dosrodka -(o------>
        Dim prz_bok_lewo As Integer = 0, prz_bok_prawo As Integer = 0, prz_srodek_lewo As Integer = 0, prz_srodek_prawo As Integer = 0
        If drugi = False Then 'Algorytm będzie sie ciwcząc, że punkt jest z przodu
            If dd_wbok >= 0 Then 'Trzeba przsunąć w kierunku następnego punktu lub w kierunku środka
                prz_bok_prawo = dd_wbok
                prz_bok_lewo = dd_dosrodka
            Else
                prz_srodek_prawo = -dd_wbok
                prz_srodek_lewo = dd_dosrodka
            End If
        Else
            If dd_wbok >= 0 Then
                prz_srodek_prawo = dd_wbok
                prz_srodek_lewo = dd_dosrodka
            Else
                prz_bok_prawo = -dd_wbok
                prz_bok_lewo = dd_dosrodka
            End If
        End If
        ' Adding 1 places the right and bottom edges at c.Left + c.Width, the Rectangle's Right.
        ' For example, Left 0 and Width 20 give szer 21, x 20 at Corner3_Right, and x 21 \ 2 = 10
        ' at Corner1_Top.
        Dim szer As Integer = c.Width + 1, wys As Integer = c.Height + 1

        Select Case r
            Case Corners.Corner0_LeftTop : x = c.Left + prz_bok_prawo + prz_srodek_lewo : y = c.Top + prz_srodek_prawo + prz_bok_lewo
            Case Corners.Corner1_Top : x = c.Left + szer \ 2 + prz_bok_prawo - prz_srodek_prawo : y = c.Top + prz_bok_lewo + prz_srodek_lewo
            Case Corners.Corner2_RightTop : x = c.Left + szer - 1 - prz_srodek_prawo - prz_bok_lewo : y = c.Top + prz_bok_prawo + prz_srodek_lewo
            Case Corners.Corner3_Right : x = c.Left + szer - 1 - prz_bok_lewo - prz_srodek_lewo : y = c.Top + wys \ 2 + prz_bok_prawo - prz_srodek_prawo
            Case Corners.Corner4_RightBottom : x = c.Left + szer - 1 - prz_bok_prawo - prz_srodek_lewo : y = c.Top + wys - 1 - prz_srodek_prawo - prz_bok_lewo
            Case Corners.Corner5_Bottom : x = c.Left + szer \ 2 - prz_bok_prawo + prz_srodek_prawo : y = c.Top + wys - 1 - prz_bok_lewo - prz_srodek_lewo
            Case Corners.Corner6_LeftBottom : x = c.Left + prz_srodek_prawo + prz_bok_lewo : y = c.Top + wys - 1 - prz_bok_prawo - prz_srodek_lewo
            Case Corners.Corner7_Left : x = c.Left + prz_bok_lewo + prz_srodek_lewo : y = c.Top + wys \ 2 - prz_bok_prawo + prz_srodek_prawo
        End Select
    End Sub

    ''' <summary>
    ''' Same mapping as Rog2Point with drugi False, but the right and bottom edges sit at Width - 1.
    ''' At the four cell corners dd_dosrodka is added to both x and y, moving the point diagonally
    ''' toward the centre. For example, Corner0_LeftTop with dd_wprawo 0 and dd_dosrodka 10 gives
    ''' (c.Left + 10, c.Top + 10).
    ''' </summary>
    Public Sub Rog2Point2(ByVal r As Corners, ByVal c As System.Drawing.Rectangle, ByRef x As Integer, ByRef y As Integer, ByVal dd_wprawo As Integer, ByVal dd_dosrodka As Integer)
        'Odczuwa dany róg komórki na jej prostokąt w planszy. Dodatkowo przesuwa punkt w kierunku jednego z boków prostokąta kreski i środka komórki. To przesunięcie jest podawane w argumentach funkcji. Druga część procedury zajmuje się odpowiadaniem punktu wzłuż prostokąta kreski
        'Parametry:
        '   r - Róg komórki
        '   c - Prostokąt całej komórki.
        '   x, y - Parametry wyjściowe. Tu będzie umieszczony wynik
        '   dd_wprawo - Przesunięcie punktu o dd_wprawo punktów w kierunku boku komórki
        '   dd_dosrodka - Przesunięcie punktu w krunku centrum komórki
        'Dane przesunięcie dd_wprawo | <------------------ dd_wprawo ------------------>
        'Dane przesunięcie dd_dosrodka | <------------------ dd_dosrodka -(o------>
        Dim prz_bok_lewo As Integer = 0, prz_bok_prawo As Integer = 0, prz_srodek_lewo As Integer = 0, prz_srodek_prawo As Integer = 0
        If dd_wprawo >= 0 Then 'Trzeba przesunąć w kierunku następnego punktu lub w kierunku środka
            prz_bok_prawo = dd_wprawo
            prz_bok_lewo = dd_dosrodka
        Else
            prz_srodek_prawo = -dd_wprawo
            prz_srodek_lewo = dd_dosrodka
        End If
        Select Case r
            Case Corners.Corner0_LeftTop : x = c.Left + prz_bok_prawo + dd_dosrodka : y = c.Top + prz_srodek_prawo + dd_dosrodka
            Case Corners.Corner1_Top : x = c.Left + c.Width \ 2 + prz_bok_prawo - prz_srodek_prawo : y = c.Top + prz_bok_lewo + prz_srodek_lewo
            Case Corners.Corner2_RightTop : x = c.Left + c.Width - 1 - prz_srodek_prawo - dd_dosrodka : y = c.Top + prz_bok_prawo + dd_dosrodka
            Case Corners.Corner3_Right : x = c.Left + c.Width - 1 - prz_bok_lewo - prz_srodek_lewo : y = c.Top + c.Height \ 2 + prz_bok_prawo - prz_srodek_prawo
            Case Corners.Corner4_RightBottom : x = c.Left + c.Width - 1 - prz_bok_prawo - dd_dosrodka : y = c.Top + c.Height - 1 - prz_srodek_prawo - dd_dosrodka
            Case Corners.Corner5_Bottom : x = c.Left + c.Width \ 2 - prz_bok_prawo + prz_srodek_prawo : y = c.Top + c.Height - 1 - prz_bok_lewo - prz_srodek_lewo
            Case Corners.Corner6_LeftBottom : x = c.Left + prz_srodek_prawo + dd_dosrodka : y = c.Top + c.Height - 1 - prz_bok_prawo - dd_dosrodka
            Case Corners.Corner7_Left : x = c.Left + prz_bok_lewo + prz_srodek_lewo : y = c.Top + c.Height \ 2 - prz_bok_prawo + prz_srodek_prawo
        End Select
    End Sub

    ''' <summary>
    ''' Matches the segment against the two highlight slots in either direction, so (rogA, rogB) and
    ''' (rogB, rogA) give the same answer.
    ''' </summary>
    Friend Function Drawing_IsSelected(ByVal rogA As Corners, ByVal rogB As Corners) As Boolean
        'Sprawdza czy przebieg jest podświetlony czy nie.
        'Parametry:
        '   rogA, rogB - Dwa rogi definiujące odcinek drogowy do sprawdzenia
        'Uwagi: zwraca czy jest wybrany przebieg rogA<->rogB (lub rogB<->rogA). Nie zwraca któy z elementów został wybrany
        For i = 0 To 1
            Dim przebieg As RouteNode = Me.Podswietlenie_Przebieg(i)
            If przebieg Is Nothing Then Continue For
            If przebieg.EnterCorner = rogA And przebieg.LeaveCorner = rogB Then Return True
            If przebieg.EnterCorner = rogB And przebieg.LeaveCorner = rogA Then Return True
            przebieg = Nothing
        Next
        Return False
    End Function

    ''' <summary>
    ''' The colour priority is highlight first, then a slot that is Przydzielony or OgonPociagu for
    ''' this segment, found through Ruch_WezNr, then a set switch, then free track.
    ''' WstepnaRezerwacja therefore draws as free. It requires Sheet and its Engine to be set.
    ''' </summary>
    Protected Function Rysuj_Kolor(ByVal rogA As Corners, ByVal rogB As Corners, ByVal ZwrotnicaUstawiona As Boolean) As Brush
        'Oblicza kolor którym powinien być narysowany dany element.
        'Parametry:
        '   rogA i rogB - Rogi pomiędzy którymi będzie rysowana kreska/l (Rysuje_Kreska(rogA, rogB, zwrot)
        '   zwrot - true/false - czy zwrotnica przełączona prostopadle (szerzej) x false/true (prosto)
        'Wartość zwracana:
        '   Do rysowania należy użyć podanego pędzla (obiekt klasy Brush). Nalezy go zniszczyć.
        Dim par As Parameters = Me.Sheet.Engine.Parameters
        Dim wyn As Brush
        If Drawing_IsSelected(rogA, rogB) Then   'Jeśli jest one  wybrane to rysujemy tylko zółto
            wyn = New Drawing.SolidBrush(par.Tor_Zaznaczony)
        Else ' Ale jak jest zarezerwowany ruch to rysujemy zielono
            Dim nr As Integer = Me.Ruch_WezNr(rogA, rogB)
            If nr >= 0 AndAlso (Me.Reservation_Status(nr) = Reservation_Statuses.Przydzielony OrElse _
                                Me.Reservation_Status(nr) = Reservation_Statuses.OgonPociagu) Then
                wyn = New Drawing.SolidBrush(par.Tor_Zarezerwowany)
            ElseIf ZwrotnicaUstawiona Then 'Jeśli zwrotnica jest ustawiona prostopadle
                wyn = New Drawing.SolidBrush(par.Tor_ZwrotnicaProsto)
            Else
                wyn = New Drawing.SolidBrush(par.Tor_Wolny)
            End If
        End If
        par = Nothing
        Return wyn
    End Function

    ''' <summary>
    ''' NaSkroty makes Rysuj_Kreska use the six-point straight band whatever the two corners are.
    ''' </summary>
    Public Enum Rysuj_Kreska_Tryb
        PrzezSrodek
        NaSkroty
    End Enum

    ''' <summary>
    ''' The corners are numbered around the cell as their names show: odd values are edge midpoints
    ''' and even values are cell corners. The band's shape follows from that: two midpoints give a
    ''' four-point band, opposite cell corners or NaSkroty give a six-point band, and any other pair
    ''' gives a seven-point band. Only the long sides are outlined, so the band ends stay open. The
    ''' pen and brush are created here and disposed at the end.
    ''' </summary>
    Protected Sub Rysuj_Kreska(ByVal par As Sheet_DrawParam, ByVal wnetrze As System.Drawing.Rectangle, ByVal rogA As Corners, ByVal rogB As Corners, ByVal ZwrotnicaUstawiona As Boolean, Optional ByVal tryb As Rysuj_Kreska_Tryb = Rysuj_Kreska_Tryb.PrzezSrodek)
        'Rysuje normalną kreskę w środku komórki (side-effekt osdpowiedni cień). Rysowane elementy zależne od rodzaju komórki
        'Parametry:
        '   par - Standardowe parametry rysowania (właściwości obiektu, Graphics)
        '   wnetrze - Obszar pomiędzy siadem i mostkami. Koordynaty są w ścisłe matrycy
        '   rogA, rogB - róg z którego idzie kreska i róg do którego idzie
        '   zwrot - True - Kreska jest prostopadła, False - kreska jest prosta lub nie ma zwrotnicy
        Dim Pen As Pen = New Pen(Me.Sheet.Engine.Parameters.Tor_Ramka), Brush As Brush = Rysuj_Kolor(rogA, rogB, ZwrotnicaUstawiona)
        Dim x As Integer, y As Integer

        ' Both ends are edge midpoints. rogB is mapped with drugi True, so points 0 to 3 run
        ' around the quadrilateral in order, for example from Corner7_Left to Corner3_Right as a
        ' horizontal band.
        If rogA Mod 2 = 1 AndAlso rogB Mod 2 = 1 Then
            'Rysowanie zakratowanych ramek

            'Utworzenie figury z głownej części kreski (z tłem)
            Dim Punkty(3) As Point
            Rog2Point(rogA, wnetrze, x, y, -par.HalfLineWidth, 0, False) : Punkty(0).X = x : Punkty(0).Y = y
            Rog2Point(rogA, wnetrze, x, y, par.HalfLineWidth, 0, False) : Punkty(1).X = x : Punkty(1).Y = y
            Rog2Point(rogB, wnetrze, x, y, par.HalfLineWidth, 0, True) : Punkty(2).X = x : Punkty(2).Y = y
            Rog2Point(rogB, wnetrze, x, y, -par.HalfLineWidth, 0, True) : Punkty(3).X = x : Punkty(3).Y = y
            par.g.FillPolygon(Brush, Punkty)
            ' Corner pairs four steps apart, such as 0 and 4 or 2 and 6, cross the cell
            ' diagonally. The middle points 1 and 4 sit on the corner tips so the ends are filled
            ' out to the corner.
            par.g.DrawLine(Pen, Punkty(0), Punkty(3)) : par.g.DrawLine(Pen, Punkty(1), Punkty(2))
        ElseIf ((rogA Mod 2 = 0 AndAlso rogB Mod 2 = 0 AndAlso (rogA + 4) Mod 8 = rogB)) OrElse tryb = Rysuj_Kreska_Tryb.NaSkroty Then
            'Rysowanie nwj na skroty pomiędzy x i y
            Dim Punkty(5) As Point
            Rog2Point(rogA, wnetrze, x, y, -par.HalfLineWidth, 0, False) : Punkty(0).X = x : Punkty(0).Y = y
            Rog2Point(rogA, wnetrze, x, y, 0, 0, False) : Punkty(1).X = x : Punkty(1).Y = y
            Rog2Point(rogA, wnetrze, x, y, par.HalfLineWidth, 0, False) : Punkty(2).X = x : Punkty(2).Y = y

            Rog2Point(rogB, wnetrze, x, y, par.HalfLineWidth, 0, True) : Punkty(3).X = x : Punkty(3).Y = y
            Rog2Point(rogB, wnetrze, x, y, 0, 0, True) : Punkty(4).X = x : Punkty(4).Y = y
            Rog2Point(rogB, wnetrze, x, y, -par.HalfLineWidth, 0, True) : Punkty(5).X = x : Punkty(5).Y = y
            par.g.FillPolygon(Brush, Punkty)

            par.g.DrawLine(Pen, Punkty(0), Punkty(5))
            par.g.DrawLine(Pen, Punkty(2), Punkty(3))
        Else
            'Rysowanie nwj na skroty pomiędzy naroznikiem i środkiem krawędzi
            Dim poczatek As Corners, koniec As Corners
            ' The even end, a cell corner, always becomes poczatek. Two even corners that are not
            ' opposite also land here, with rogA as the start.
            If rogA Mod 2 = 0 Then poczatek = rogA : koniec = rogB Else poczatek = rogB : koniec = rogA
            Dim Punkty(6) As Point
            Rog2Point(poczatek, wnetrze, x, y, -par.HalfLineWidth, 0, False) : Punkty(0).X = x : Punkty(0).Y = y
            Rog2Point(poczatek, wnetrze, x, y, 0, 0, False) : Punkty(1).X = x : Punkty(1).Y = y
            Rog2Point(poczatek, wnetrze, x, y, par.HalfLineWidth, 0, False) : Punkty(2).X = x : Punkty(2).Y = y

            Rog2Point(koniec, wnetrze, x, y, par.HalfLineWidth, 0, True) : Punkty(4).X = x : Punkty(4).Y = y
            Rog2Point(koniec, wnetrze, x, y, -par.HalfLineWidth, 0, True) : Punkty(5).X = x : Punkty(5).Y = y

            ' Points 3 and 6 are moved half the interior width toward the centre from the midpoint
            ' end. That makes a bend, so the band runs from the corner to near the centre and then
            ' out to the edge. Points 4 and 5 are filled before them only because of the order of
            ' the calls.
            Rog2Point(koniec, wnetrze, x, y, par.HalfLineWidth, wnetrze.Width \ 2, True) : Punkty(3).X = x : Punkty(3).Y = y
            Rog2Point(koniec, wnetrze, x, y, -par.HalfLineWidth, wnetrze.Width \ 2, True) : Punkty(6).X = x : Punkty(6).Y = y
            par.g.FillPolygon(Brush, Punkty)

            par.g.DrawLine(Pen, Punkty(0), Punkty(6))
            par.g.DrawLine(Pen, Punkty(2), Punkty(3))
            par.g.DrawLine(Pen, Punkty(5), Punkty(6))
            par.g.DrawLine(Pen, Punkty(4), Punkty(3))
        End If
        Pen.Dispose() : Brush.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a band from corner rogA to the cell centre. Colouring with aaNon as the other corner
    ''' lets Ruch_WezNr match any slot with rogA at either end. Rog2Point2 places points 3 and 4
    ''' half the interior width inward, for example 10 px for a width of 20.
    ''' </summary>
    Protected Sub Rysuj_PolKreski(ByVal par As Sheet_DrawParam, ByVal wnetrze As Rectangle, ByVal rogA As Corners)

        Dim Pen As Pen = New Pen(Me.Sheet.Engine.Parameters.Tor_Ramka), Brush As Brush = Rysuj_Kolor(rogA, Corners.aaNon, False)
        Dim x As Integer, y As Integer
        Dim Punkty(4) As Point
        Rog2Point(rogA, wnetrze, x, y, -par.HalfLineWidth, 0, False) : Punkty(0).X = x : Punkty(0).Y = y
        Rog2Point(rogA, wnetrze, x, y, 0, 0, False) : Punkty(1).X = x : Punkty(1).Y = y
        Rog2Point(rogA, wnetrze, x, y, par.HalfLineWidth, 0, False) : Punkty(2).X = x : Punkty(2).Y = y

        Rog2Point2(rogA, wnetrze, x, y, par.HalfLineWidth, wnetrze.Width \ 2) : Punkty(3).X = x : Punkty(3).Y = y
        Rog2Point2(rogA, wnetrze, x, y, -par.HalfLineWidth, wnetrze.Width \ 2) : Punkty(4).X = x : Punkty(4).Y = y

        par.g.FillPolygon(Brush, Punkty)
        par.g.DrawLine(Pen, Punkty(2), Punkty(3))
        par.g.DrawLine(Pen, Punkty(4), Punkty(0))
        Pen.Dispose() : Brush.Dispose()
    End Sub


    ''' <summary>
    ''' Draws a band from rogB to rogA with the rogA end cut short, leaving a gap of
    ''' WielkoscPrzerwyPrzyKreskachObcietych half-widths. For example, with a gap factor of 3 and
    ''' HalfLineWidth 2, the cut end moves 6 px along the side and lies between 4 and 8 px inward,
    ''' so the cut face is slanted. Corner combinations that match no branch draw nothing, though
    ''' the pen and brush are still disposed.
    ''' </summary>
    Protected Sub Rysuj_KreskaObcieta(ByVal par As Sheet_DrawParam, ByVal wnetrze As Rectangle, ByVal rogA As Corners, ByVal rogB As Corners, ByVal rogObciecia As Corners)
        Dim Pen As Pen = New Pen(Me.Sheet.Engine.Parameters.Tor_Ramka), Brush As Brush
        Brush = Rysuj_Kolor(rogA, rogB, False)
        Dim x As Integer, y As Integer
        'Rysuje kreskę obciętą. Góra/boki obcięte
        If rogB Mod 2 = 1 AndAlso rogObciecia Mod 2 = 1 Then
            If (rogB + 2) Mod 8 = rogA AndAlso rogA Mod 2 = 1 Then
                Dim Punkty(3) As Point
                Rog2Point(rogA, wnetrze, x, y, -par.WielkoscPrzerwyPrzyKreskachObcietych * par.HalfLineWidth, (par.WielkoscPrzerwyPrzyKreskachObcietych - 1) * par.HalfLineWidth, False) : Punkty(0).X = x : Punkty(0).Y = y
                Rog2Point(rogA, wnetrze, x, y, -par.WielkoscPrzerwyPrzyKreskachObcietych * par.HalfLineWidth, (par.WielkoscPrzerwyPrzyKreskachObcietych + 1) * par.HalfLineWidth, False) : Punkty(1).X = x : Punkty(1).Y = y

                Rog2Point(rogB, wnetrze, x, y, par.HalfLineWidth, 0, True) : Punkty(2).X = x : Punkty(2).Y = y
                Rog2Point(rogB, wnetrze, x, y, -par.HalfLineWidth, 0, True) : Punkty(3).X = x : Punkty(3).Y = y
                par.g.FillPolygon(Brush, Punkty)
                par.g.DrawLine(Pen, Punkty(0), Punkty(3))
                par.g.DrawLine(Pen, Punkty(1), Punkty(2))
                par.g.DrawLine(Pen, Punkty(0), Punkty(1))
            ElseIf (rogA + 2) Mod 8 = rogB AndAlso rogA Mod 2 = 1 Then
                Dim Punkty(3) As Point
                Rog2Point(rogA, wnetrze, x, y, par.WielkoscPrzerwyPrzyKreskachObcietych * par.HalfLineWidth, (par.WielkoscPrzerwyPrzyKreskachObcietych + 1) * par.HalfLineWidth, False) : Punkty(0).X = x : Punkty(0).Y = y
                Rog2Point(rogA, wnetrze, x, y, par.WielkoscPrzerwyPrzyKreskachObcietych * par.HalfLineWidth, (par.WielkoscPrzerwyPrzyKreskachObcietych - 1) * par.HalfLineWidth, False) : Punkty(1).X = x : Punkty(1).Y = y

                Rog2Point(rogB, wnetrze, x, y, par.HalfLineWidth, 0, True) : Punkty(2).X = x : Punkty(2).Y = y
                Rog2Point(rogB, wnetrze, x, y, -par.HalfLineWidth, 0, True) : Punkty(3).X = x : Punkty(3).Y = y
                par.g.FillPolygon(Brush, Punkty)
                par.g.DrawLine(Pen, Punkty(0), Punkty(3))
                par.g.DrawLine(Pen, Punkty(1), Punkty(2))
                par.g.DrawLine(Pen, Punkty(0), Punkty(1))
            ElseIf rogA Mod 2 = 1 And (rogA + 4) Mod 8 = rogB Then
                Dim Punkty(3) As Point
                ' For the straight case the slant of the cut face depends on which side
                ' rogObciecia lies on. When it is two steps before rogA, the first point is placed
                ' deeper.
                If (rogObciecia + 2) Mod 8 = rogA Then
                    Rog2Point(rogA, wnetrze, x, y, -par.HalfLineWidth, (par.WielkoscPrzerwyPrzyKreskachObcietych + 1) * par.HalfLineWidth, False) : Punkty(0).X = x : Punkty(0).Y = y
                    Rog2Point(rogA, wnetrze, x, y, par.HalfLineWidth, (par.WielkoscPrzerwyPrzyKreskachObcietych - 1) * par.HalfLineWidth, False) : Punkty(1).X = x : Punkty(1).Y = y
                Else
                    Rog2Point(rogA, wnetrze, x, y, -par.HalfLineWidth, (par.WielkoscPrzerwyPrzyKreskachObcietych - 1) * par.HalfLineWidth, False) : Punkty(0).X = x : Punkty(0).Y = y
                    Rog2Point(rogA, wnetrze, x, y, par.HalfLineWidth, (par.WielkoscPrzerwyPrzyKreskachObcietych + 1) * par.HalfLineWidth, False) : Punkty(1).X = x : Punkty(1).Y = y
                End If
                Rog2Point(rogB, wnetrze, x, y, par.HalfLineWidth, 0, True) : Punkty(2).X = x : Punkty(2).Y = y
                Rog2Point(rogB, wnetrze, x, y, -par.HalfLineWidth, 0, True) : Punkty(3).X = x : Punkty(3).Y = y
                par.g.FillPolygon(Brush, Punkty)
                par.g.DrawLine(Pen, Punkty(0), Punkty(3))
                par.g.DrawLine(Pen, Punkty(1), Punkty(2))
                par.g.DrawLine(Pen, Punkty(0), Punkty(1))
            End If
        Else
            ' For the other combinations the cut end is moved a further half interior width toward
            ' the centre. The first two branches handle rogA three steps from rogB on either side,
            ' drawn as a bend, and the last handles opposite corners.
            If (rogB + 3) Mod 8 = rogA Then
                'Rysuje obcięty łuk
                Dim Punkty(4) As Point
                Rog2Point(rogB, wnetrze, x, y, -par.HalfLineWidth, 0, False) : Punkty(0).X = x : Punkty(0).Y = y
                Rog2Point(rogB, wnetrze, x, y, 0, 0, False) : Punkty(1).X = x : Punkty(1).Y = y
                Rog2Point(rogB, wnetrze, x, y, par.HalfLineWidth, 0, False) : Punkty(2).X = x : Punkty(2).Y = y

                Rog2Point(rogA, wnetrze, x, y, -par.WielkoscPrzerwyPrzyKreskachObcietych * par.HalfLineWidth, (par.WielkoscPrzerwyPrzyKreskachObcietych - 1) * par.HalfLineWidth + wnetrze.Width \ 2, False) : Punkty(3).X = x : Punkty(3).Y = y
                Rog2Point(rogA, wnetrze, x, y, -par.WielkoscPrzerwyPrzyKreskachObcietych * par.HalfLineWidth, (par.WielkoscPrzerwyPrzyKreskachObcietych + 1) * par.HalfLineWidth + wnetrze.Width \ 2, False) : Punkty(4).X = x : Punkty(4).Y = y
                par.g.FillPolygon(Brush, Punkty)
                par.g.DrawLine(Pen, Punkty(2), Punkty(3))
                par.g.DrawLine(Pen, Punkty(3), Punkty(4))
                par.g.DrawLine(Pen, Punkty(4), Punkty(0))

            ElseIf (rogA + 3) Mod 8 = rogB Then
                'Rysuje obcięty łuk
                Dim Punkty(4) As Point
                Rog2Point(rogB, wnetrze, x, y, -par.HalfLineWidth, 0, False) : Punkty(0).X = x : Punkty(0).Y = y
                Rog2Point(rogB, wnetrze, x, y, 0, 0, False) : Punkty(1).X = x : Punkty(1).Y = y
                Rog2Point(rogB, wnetrze, x, y, par.HalfLineWidth, 0, False) : Punkty(2).X = x : Punkty(2).Y = y

                Rog2Point(rogA, wnetrze, x, y, par.WielkoscPrzerwyPrzyKreskachObcietych * par.HalfLineWidth, (par.WielkoscPrzerwyPrzyKreskachObcietych + 1) * par.HalfLineWidth + wnetrze.Width \ 2, False) : Punkty(3).X = x : Punkty(3).Y = y
                Rog2Point(rogA, wnetrze, x, y, par.WielkoscPrzerwyPrzyKreskachObcietych * par.HalfLineWidth, (par.WielkoscPrzerwyPrzyKreskachObcietych - 1) * par.HalfLineWidth + wnetrze.Width \ 2, False) : Punkty(4).X = x : Punkty(4).Y = y
                par.g.FillPolygon(Brush, Punkty)
                par.g.DrawLine(Pen, Punkty(2), Punkty(3))
                par.g.DrawLine(Pen, Punkty(3), Punkty(4))
                par.g.DrawLine(Pen, Punkty(4), Punkty(0))

            ElseIf (rogA + 4) Mod 8 = rogB Then
                Dim Punkty(3) As Point
                If (rogObciecia + 3) Mod 8 = rogA Then
                    Rog2Point(rogA, wnetrze, x, y, -par.HalfLineWidth, (par.WielkoscPrzerwyPrzyKreskachObcietych + 1) * par.HalfLineWidth + wnetrze.Width \ 2, False) : Punkty(0).X = x : Punkty(0).Y = y
                    Rog2Point(rogA, wnetrze, x, y, par.HalfLineWidth, (par.WielkoscPrzerwyPrzyKreskachObcietych - 1) * par.HalfLineWidth + wnetrze.Width \ 2, False) : Punkty(1).X = x : Punkty(1).Y = y
                Else
                    Rog2Point(rogA, wnetrze, x, y, -par.HalfLineWidth, (par.WielkoscPrzerwyPrzyKreskachObcietych - 1) * par.HalfLineWidth + wnetrze.Width \ 2, False) : Punkty(0).X = x : Punkty(0).Y = y
                    Rog2Point(rogA, wnetrze, x, y, par.HalfLineWidth, (par.WielkoscPrzerwyPrzyKreskachObcietych + 1) * par.HalfLineWidth + wnetrze.Width \ 2, False) : Punkty(1).X = x : Punkty(1).Y = y
                End If
                Rog2Point(rogB, wnetrze, x, y, par.HalfLineWidth, 0, True) : Punkty(2).X = x : Punkty(2).Y = y
                Rog2Point(rogB, wnetrze, x, y, -par.HalfLineWidth, 0, True) : Punkty(3).X = x : Punkty(3).Y = y
                par.g.FillPolygon(Brush, Punkty)
                par.g.DrawLine(Pen, Punkty(0), Punkty(3))
                par.g.DrawLine(Pen, Punkty(1), Punkty(2))
                par.g.DrawLine(Pen, Punkty(0), Punkty(1))
            End If

        End If
        Pen.Dispose() : Brush.Dispose()
    End Sub

    ''' <summary>
    ''' The unused parameter gives this method the shape that SynchContx.Post expects, so the
    ''' setters can queue it directly. Only the sheet position at m_X and m_Y is refreshed. OnRedraw
    ''' is raised even when the cell has no sheet.
    ''' </summary>
    Public Sub Redraw(Optional ByVal empty As Object = Nothing)
        If Engine IsNot Nothing Then
            Engine.CheckMainThread()
        End If
        If m_Sheet IsNot Nothing Then
            m_Sheet.Cells_Refresh(m_X, m_Y)
        End If
        RaiseEvent OnRedraw(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Steps element and kierunek in place to the neighbour and its entry corner, with the entrance
    ''' test on, and returns False without changing them when no neighbour is found. kierunek goes
    ''' to the instance overload by value, so it is read before being overwritten. A Nothing element
    ''' just returns False.
    ''' </summary>
    Public Shared Function GetNeighbourCell(ByRef element As CellBase, ByRef kierunek As Corners) As Boolean
        'Sprawdza czy element istnieje i jeśli tak to daje jego sąsiada. Ta funkcja jest do użycia równierz gdy element to Nothing
        If element Is Nothing Then Return False
        Return element.GetNeighbourCell(kierunek, element, kierunek, True)
    End Function

    ''' <summary>
    ''' Runs with the entrance test off, so it finds the adjacent cell even when that cell has no
    ''' track end at the shared corner.
    ''' </summary>
    Public Function GetNeighbourCell(ByVal kierunek As Corners, ByRef NastElement As CellBase) As Boolean
        'Sprawdza czy z danego kierunku da się przejść do innego elementu.
        Dim tmp As Corners
        Return GetNeighbourCell(kierunek, NastElement, tmp, False)
    End Function

    ''' <summary>
    ''' Gets the outgoing grid position and corner from an overridable hook, steps to the adjacent
    ''' position, and flips to the matching corner there. For example, from (5,3) through
    ''' Corner2_RightTop it reaches (6,2) at Corner6_LeftBottom. That cell then maps the position
    ''' and corner to its own corner, and the optional entrance test applies. The outputs are
    ''' written only on success.
    ''' </summary>
    Public Function GetNeighbourCell(ByVal kierunek As Corners, ByRef NastElement As CellBase, ByRef KierunekPrzyjscia As Corners, Optional ByVal TestIsNeighbourEndPresent As Boolean = True) As Boolean
        'Sprawdza czy z danego kierunku da się przejść do innego elementu.
        'KierunekZ - Kierunek w którym mam isc
        'NastElement - Element do którego da się przejść
        'KierunekPrzyjscia - Kierunek przez który zostanie podłączony ten element
        'TestIsNeighbourEndPresent -  czy sprawdzać czy na następnym elemencie jest koniec pasma prowadzące w dane miejsce 
        '   Jeśli tak to poprostu false, jeśli nie to poprostu nie podłączano tego kierunku. Ale przechodzanie dalej coś nie ma sensu
        '   Ustawiane jest na False TYLKO(!!!) jeśli chcemy sobie zaradzić jakieś awarii i trzeba przejść do elementu dalej
        Dim sheet As Sheet
        sheet = Me.Sheet
        If sheet Is Nothing Then Throw New NullReferenceException(My.Resources.PlanszaElemBaza_GotoNeighor_NoOnPanel)
        Dim x As Integer, y As Integer, ZCorner As Corners
        If GetNeighbourCell_Out_to_XYCorner(kierunek, x, y, ZCorner) = False Then Return False
        'Róg do którego przechodzimy. Jeśli Z jakiś powodów od razu jest wiadomo do którego elementu, od któego rogu przechodzimy to nie trzeba
        'tej procedury wywoływać. Bo teoretycznie nie da się sprawdzić czy po drugiej stronie mostka czy zakrętu znajduje się jeszcze długa prosta.
        Select Case ZCorner
            Case Corners.Corner0_LeftTop : x -= 1 : y -= 1 : ZCorner = Corners.Corner4_RightBottom
            Case Corners.Corner1_Top : y -= 1 : ZCorner = Corners.Corner5_Bottom
            Case Corners.Corner2_RightTop : x += 1 : y -= 1 : ZCorner = Corners.Corner6_LeftBottom
            Case Corners.Corner3_Right : x += 1 : ZCorner = Corners.Corner7_Left
            Case Corners.Corner4_RightBottom : x += 1 : y += 1 : ZCorner = Corners.Corner0_LeftTop
            Case Corners.Corner5_Bottom : y += 1 : ZCorner = Corners.Corner1_Top
            Case Corners.Corner6_LeftBottom : x -= 1 : y += 1 : ZCorner = Corners.Corner2_RightTop
            Case Corners.Corner7_Left : x -= 1 : ZCorner = Corners.Corner3_Right
            ' For a value outside the eight corners, x, y and ZCorner pass through unchanged, so
            ' the lookup is made at the outgoing position itself.
            Case Else
        End Select

        'Teraz jest rog x, y - pole z pktórego przechodzimy i KierunekDo z którego przechodzimy
        Dim el As CellBase
        el = sheet.Cells_Get(x, y)
        If el Is Nothing Then Return False
        Dim Kier2 As Corners
        If el.GetNeighbourCell_InXYCorner_to_Corner(x, y, ZCorner, Kier2) = False Then Return False
        If TestIsNeighbourEndPresent Then
            If el.Chodzenie_CzyJestWejscie(Kier2) = False Then Return False
        End If
        NastElement = el
        KierunekPrzyjscia = Kier2
        Return True
    End Function

    ''' <summary>
    ''' Default: the exit leaves from the cell's own X and Y through the same corner. Overrides can
    ''' choose another covered grid position or corner.
    ''' </summary>
    Protected Overridable Function GetNeighbourCell_Out_to_XYCorner(ByVal kierunek As Corners, ByRef OutX As Integer, ByRef OutY As Integer, ByRef OutCorner As Corners) As Boolean
        OutX = Me.X : OutY = Me.Y
        OutCorner = kierunek
        Return True
    End Function
    ''' <summary>
    ''' Default identity mapping: the arriving corner is used as is, and X and Y are ignored.
    ''' </summary>
    Protected Overridable Function GetNeighbourCell_InXYCorner_to_Corner(ByVal X As Integer, ByVal Y As Integer, ByVal Corner As Corners, ByRef InCorner As Corners) As Boolean
        InCorner = Corner
        Return True
    End Function

    ''' <summary>
    ''' Nothing whenever the cell is not on a sheet, which is why the setters and Redraw check it
    ''' before use.
    ''' </summary>
    Public Function Engine() As DccEngine
        If Me.Sheet Is Nothing Then Return Nothing
        Return Me.Sheet.Engine
    End Function

    ''' <summary>
    ''' Gives the cell a name only when it has a base name and no name of its own, and it needs
    ''' Sheet to be set. In numeric mode it takes the highest numeric suffix among same-kind cells
    ''' and adds 1, so suffixes 1 and 7 give 8, and none gives 1. Suffixes that are not numeric are
    ''' ignored.
    ''' </summary>
    Friend Sub CheckNameUnique()
        Dim bm As String = NazwaBazowa()
        Dim bmLiterowo As Boolean = NumerujLiterowo()
        If bm <> "" And Name = "" Then
            Dim max As Integer = 0
            Dim mLiterowo As String = ""

            For Each item As CellBase In Me.Sheet.Cells_List
                ' Only cells whose own NazwaBazowa equals this one and whose Name starts with it
                ' are counted, so kinds that share a prefix text but not a base name stay apart.
                If item.NazwaBazowa = bm AndAlso Left(item.Name, NazwaBazowa.Length) = NazwaBazowa Then
                    Dim tmp As String = Mid(item.Name, NazwaBazowa.Length + 1)
                    ' In letter mode the longest suffix wins, and among suffixes of equal length
                    ' the greater string wins.
                    If bmLiterowo Then
                        If Len(tmp) > Len(mLiterowo) Then
                            mLiterowo = tmp
                        ElseIf Len(tmp) = Len(mLiterowo) AndAlso tmp > mLiterowo Then
                            mLiterowo = tmp
                        End If
                    Else
                        If IsNumeric(tmp) Then
                            Dim v As Integer = CInt(tmp)
                            If v > max Then max = v
                        End If
                    End If
                End If
            Next
            If bmLiterowo Then
                If mLiterowo = "" Then
                    mLiterowo = "A"
                Else
                    ' Increments the suffix like a letter counter from the right: "A" becomes "B",
                    ' "AY" becomes "AZ", "AZ" becomes "BA", and "Z" or "ZZ" wrap to "AA" or "AAA".
                    ' The test compares Mid from position i to the end, and for a Z the position
                    ' is reset to A before the loop carries one step left.
                    For i = Len(mLiterowo) To 1 Step -1
                        If UCase(Mid(mLiterowo, i)) >= "Z" Then
                            mLiterowo = Left(mLiterowo, i - 1) & "A" & Mid(mLiterowo, i + 1)
                            If i = 1 Then mLiterowo &= "A" : Exit For
                        Else
                            mLiterowo = Left(mLiterowo, i - 1) & Chr(Asc(Mid(mLiterowo, i)) + 1) & Mid(mLiterowo, i + 1)
                            Exit For
                        End If
                    Next
                End If
                Me.Name = bm & mLiterowo
            Else
                Me.Name = bm & CStr(max + 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Raised by Redraw after the sheet refresh, with the cell as caller.
    ''' </summary>
    Public Event OnRedraw As OnRedrawEventHandler

    Public Delegate Sub OnRedrawEventHandler(ByVal caller As Object, ByVal arg As System.EventArgs)

    ''' <summary>
    ''' Marks the engine as holding unsaved changes. It does nothing when the cell has no sheet or
    ''' the sheet has no engine.
    ''' </summary>
    Public Overridable Sub SetDirty()
        If Me.m_Sheet IsNot Nothing AndAlso Me.m_Sheet.Engine IsNot Nothing Then Me.m_Sheet.Engine.Dirty = True
    End Sub


End Class
