' Models a panel element that switches a layout accessory on and off and persists itself to binary
' and XML streams. It keeps three states: m_Stan (requested), m_StanFinal (combined with dependent
' devices) and m_RealStan (confirmed by the bound hardware). A click, ChangeDevice or a start/stop
' feedback enters ChangeState, which sets m_Stan and calls Calculate_StatusFinal. That merges the
' dependents' final states per DependentModeT and hands the result to ChangeRealState.
' ChangeRealState sends commands through BindList, stores ParamStanu and the single
' ZmianaStanu_callback, and arms an autofeedback or a timeout timer. FeedbackFromDCCItem or
' PokazBlad then clears the timers and completes that callback, and Calculate_cb restarts flashing
' and runs the AfterStart or AfterStop events.
Option Explicit On
Option Strict On
Imports System.Drawing
Imports System.Runtime.Serialization
Imports System.Xml
Imports CydaRio

''' <summary>
''' Serialized through the ISerializable constructor and GetObjectData below, so a new persisted
''' field needs a key in both places and a version gate in the constructor.
''' </summary>
<Serializable()> _
Public Class Device
    Inherits PlanszaTor

#Region "Enumeration & Contants"
    ''' <summary>
    ''' Written under the key "Wersja3" in binary streams and "Version3" in XML; the deserialization
    ''' constructor reads fields only when the stored number is at least the level that introduced
    ''' them.
    ''' </summary>
    Private Const VERSION As Integer = 7   '08.02.2010
    '5-dodano Impulsowe
    '6-Public Enum RodzajeDCC / RodzajeWiezi
    '7-Position, FontSizePercent

    Public Enum RodzajeDCC
        ''' <summary>
        ''' The chosen kind decides, through RodzajeWiezi_Lista, which bind kinds the device offers;
        ''' the two _FB kinds also make the DccType setter put SwitchingTime at -1.
        ''' </summary>
        Urzadzenie_DekAkc1 = 0
        Urzadzenie_DekAkc1_FB = 1
        Urzadzenie_DekAkc2 = 10
        Urzadzenie_DekAkc2_FB = 11
        Urzadzenie_Zwrotnica = 20
    End Enum
    ''' <summary>
    ''' These values are the numbers compared with WiezSystemAPulpit.BindType in ChangeRealState,
    ''' minalCzas_Wylaczenie, PokazBlad and FeedbackFromDCCItem; 100 and 101 only trigger
    ''' ChangeState from incoming feedback and are never sent commands.
    ''' </summary>
    Public Enum RodzajeWiezi
        UrzadzenieZwrotnica = 1
        UrzadzenieDekoder = 10
        UrzadzenieDekoder_FB = 11
        UrzadzenieDekoder1 = 20
        UrzadzenieDekoder1_FB = 21
        UrzadzenieDekoder2 = 22
        UrzadzenieDekoder2_FB = 23
        UrzadzenieStart_FB = 100
        UrzadzenieStop_FB = 101
    End Enum

    ''' <summary>
    ''' Rule Calculate_StatusFinal uses to combine this device's Status2 with the final states of
    ''' DependentDevices; the explicit 10 is what the Int32 DependentMode property reads and writes.
    ''' </summary>
    Public Enum DependentModes
        All
        Any
        NonButThisOne = 10
    End Enum

    Enum Statuses
        StatusOff
        StatusOn
    End Enum

    Enum Types
        OnOff
    End Enum
    ''' <summary>
    ''' Which strip of the cell HandleOnDraw fills: top, middle or bottom half for horizontal, left,
    ''' middle or right half for vertical.
    ''' </summary>
    Public Enum Positions
        HorizontalTop
        HorizontalCenter
        HorizontalBottom
        VerticalLeft
        VerticalCenter
        VerticalRight
    End Enum

    'W XML zapisuje sie liczby na rzecz rodzaju ktory obsluguje dziala niezaleznie od view!
#End Region


#Region "Members & public Properties"
    ''' <summary>
    ''' Read only when deriving m_Position from streams older than 6 and written back out; no logic
    ''' in this class depends on it otherwise.
    ''' </summary>
    Private m_OnOtherSide As Boolean   'dla poprawnej deserializacji, poprawiona obsluga zmiennej jest w SetProperty/AfterDeserialz odczytaj i skas ta zmienna
    Private m_Position As Positions

    ''' <summary>
    ''' Millisecond windows for the random flashing delay: SwitchOn_* applies while RealStatus is
    ''' Off, SwitchOff_* while it is On (see Flashing). A From value of 0 or less disables flashing
    ''' in that direction.
    ''' </summary>
    Private m_SwitchOff_TimeFrom As Int64
    Private m_SwitchOff_TimeTo As Int64
    Private m_SwitchOn_TimeFrom As Int64
    Private m_SwitchOn_TimeTo As Int64
    Public Property Position() As Positions
        Get
            Return Me.m_Position
        End Get
        Set(ByVal Value As Positions)
            ' Only a real change marks the sheet dirty; the redraw is posted through
            ' Engine.SynchContx so drawing runs on the engine's synchronization context whichever
            ' thread sets the property.
            If Me.m_Position <> Value Then
                m_Position = Value
                SetDirty()
                If Me.Engine IsNot Nothing Then Engine.SynchContx.Post(AddressOf Redraw, Nothing)
            End If
        End Set
    End Property

    Public Property SwitchOff_TimeFrom() As Int64
        Get
            Return m_SwitchOff_TimeFrom
        End Get
        Set(ByVal Value As Int64)
            If Me.m_SwitchOff_TimeFrom <> Value Then
                ' The negative check sits inside the change test, so assigning the value already
                ' stored never throws.
                If Value < 0 Then Throw New ArgumentException(My.Resources.PlanszaUrzadzenie_SetTimeOff)
                m_SwitchOff_TimeFrom = Value
                SetDirty()
            End If
        End Set
    End Property
    Public Property SwitchOff_TimeTo() As Int64
        Get
            Return m_SwitchOff_TimeTo
        End Get
        Set(ByVal Value As Int64)
            If Me.m_SwitchOff_TimeTo <> Value Then
                ' Same rule as SwitchOff_TimeFrom; no check ties To to From here, Flashing raises
                ' a smaller To up to From when it picks a delay.
                If Value < 0 Then Throw New ArgumentException(My.Resources.PlanszaUrzadzenie_SetTimeOff)
                m_SwitchOff_TimeTo = Value
                SetDirty()
            End If
        End Set
    End Property

    Public Property SwitchOn_TimeFrom() As Int64
        Get
            Return m_SwitchOn_TimeFrom
        End Get
        Set(ByVal Value As Int64)
            If Me.m_SwitchOn_TimeFrom <> Value Then
                ' Negative on-window values are refused with the on-time message; 0 is allowed and
                ' disables the on-flash.
                If Value < 0 Then Throw New ArgumentException(My.Resources.PlanszaUrzadzenie_SetTimeOn)
                m_SwitchOn_TimeFrom = Value
                SetDirty()
            End If
        End Set
    End Property
    Public Property SwitchOn_TimeTo() As Int64
        Get
            Return m_SwitchOn_TimeTo
        End Get
        Set(ByVal Value As Int64)
            If Me.m_SwitchOn_TimeTo <> Value Then
                ' Same rule as SwitchOn_TimeFrom, checked only when the value differs.
                If Value < 0 Then Throw New ArgumentException(My.Resources.PlanszaUrzadzenie_SetTimeOn)
                m_SwitchOn_TimeTo = Value
                SetDirty()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set True only by the constructor that takes a track piece; HandleOnDraw draws the base track
    ''' under the device only when it is True.
    ''' </summary>
    Private m_IsDeviceOnTrack As Boolean
    <System.ComponentModel.Browsable(False)> _
    Public Property IsDeviceOnTrack() As Boolean
        Get
            Return m_IsDeviceOnTrack
        End Get
        Set(ByVal Value As Boolean)
            If Me.m_IsDeviceOnTrack <> Value Then
                m_IsDeviceOnTrack = Value
                SetDirty()
            End If
        End Set
    End Property

    Private m_ColorsOff, m_ColorsOn As System.Drawing.Color
    <System.ComponentModel.Browsable(False)> _
    Public Property ColorOff() As System.Drawing.Color
        Get
            Return Me.m_ColorsOff
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Compared by ARGB so two colours with the same components but different names do not
            ' mark the sheet dirty.
            If Me.m_ColorsOff.ToArgb <> Value.ToArgb Then
                m_ColorsOff = Value
                SetDirty()
            End If
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Property ColorOn() As System.Drawing.Color
        Get
            Return Me.m_ColorsOn
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Me.m_ColorsOn.ToArgb <> Value.ToArgb Then
                m_ColorsOn = Value
                SetDirty()
            End If
        End Set
    End Property

    Private m_FlashingAfterStart As Boolean
    Public Property FlashingAfterStart() As Boolean
        Get
            Return m_FlashingAfterStart
        End Get
        Set(ByVal Value As Boolean)
            If Me.m_FlashingAfterStart <> Value Then
                m_FlashingAfterStart = Value
                SetDirty()
            End If
        End Set
    End Property
    Private m_Type As Types = Types.OnOff
    Public Property Type() As Types
        Get
            Return Me.m_Type
        End Get
        Set(ByVal Value As Types)
            If Me.m_Type <> Value Then
                m_Type = Value
                SetDirty()
                If Me.Engine IsNot Nothing Then Engine.SynchContx.Post(AddressOf Redraw, Nothing)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Persisted as its integer value in both streams; GetBindName and RodzajeWiezi_Lista read it
    ''' to find the bind kinds that belong to this device.
    ''' </summary>
    Private m_RodzajDCC As RodzajeDCC = RodzajeDCC.Urzadzenie_DekAkc1
    <System.ComponentModel.Browsable(False)> _
    Public Property DccType() As RodzajeDCC
        Get
            Return Me.m_RodzajDCC
        End Get
        Set(ByVal Value As RodzajeDCC)
            If Me.m_RodzajDCC <> Value Then
                Me.m_RodzajDCC = Value
                ' Changing the kind resets SwitchingTime: -1 for feedback kinds so ChangeRealState
                ' arms the timeout timer and waits for a real report, 0 for the others so the
                ' bound system's own switching time is used.
                If Value = RodzajeDCC.Urzadzenie_DekAkc1_FB OrElse Value = RodzajeDCC.Urzadzenie_DekAkc2_FB Then
                    Me.m_SwitchingTime = CType(-1, Long)
                Else
                    m_SwitchingTime = CType(0, Long)
                End If
                SetDirty()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Meaning depends on sign in ChangeRealState: negative waits for feedback up to ErrorTime, 0
    ''' takes the bound system's CzasPrzelaczenia, a positive value is the delay before an automatic
    ''' feedback.
    ''' </summary>
    Private m_SwitchingTime As Long 'Czas przełączenia w ms
    Public Property SwitchingTime() As Long
        Get
            Return m_SwitchingTime
        End Get
        Set(ByVal value As Long)
            If value <> m_SwitchingTime Then
                m_SwitchingTime = value
                SetDirty()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Limit for the timeout timer used when SwitchingTime is negative; 0 is replaced by the bound
    ''' system's CzasAwarii in ChangeRealState.
    ''' </summary>
    Private m_ErrorTime As Long  'Czas awarii w ms
    Public Property ErrorTime() As Long
        Get
            Return m_ErrorTime
        End Get
        Set(ByVal value As Long)
            If value <> m_ErrorTime Then
                m_ErrorTime = value
                SetDirty()
            End If
        End Set
    End Property

    Private m_DependentMode As DependentModes  'Status, na podstawie którego wyznaczamy status urządzenia. Bez znaczenia dla obiektow zewnetrznych.
    <System.ComponentModel.Browsable(False)> _
    Public Property DependentModeT() As DependentModes
        Get
            Return m_DependentMode
        End Get
        Set(ByVal value As DependentModes)
            If m_DependentMode <> value Then
                m_DependentMode = value
                SetDirty()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Integer view of the same field; any Int32 is cast without a range check, and a value other
    ''' than 0, 1 or 10 matches no case in Calculate_StatusFinal, so the final state then equals
    ''' Status2.
    ''' </summary>
    Public Property DependentMode() As Int32
        Get
            Return CInt(Me.m_DependentMode)
        End Get
        Set(ByVal value As Int32)
            If CInt(Me.m_DependentMode) <> value Then
                Me.m_DependentMode = CType(value, DependentModes)
                SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Devices whose Status2_Final feeds this device's final state; built with Me as owner and
    ''' replaced wholesale by the deserialization constructor for streams of version 5 and later.
    ''' </summary>
    Friend m_DependentDevices As New Device_DepDevices(Me)
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property DependentDevices() As Util_BindingList(Of Device_DepRef)
        Get
            Return m_DependentDevices
        End Get
    End Property

    ''' <summary>
    ''' Devices whose readiness CanChangeState also checks and which Calculate_StatusFinal
    ''' recalculates after this device's final state changes.
    ''' </summary>
    Friend m_UsedInDevices As New Util_BindingList(Of Device)
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property UsedInDevices() As System.Collections.ObjectModel.ReadOnlyCollection(Of Device)
        Get
            ' Each call returns a new read-only wrapper over the live list, so callers see later
            ' additions but cannot add or remove through it.
            Return New System.Collections.ObjectModel.ReadOnlyCollection(Of Device)(m_UsedInDevices)
        End Get
    End Property

    ''' <summary>
    ''' Percentage applied to the sheet font size in HandleOnDraw; 100 is the default and is also
    ''' assumed for streams older than 7.
    ''' </summary>
    Private m_FontSizePercent As Int32 = 100
    Public Property FontSizePercent() As Int32
        Get
            Return Me.m_FontSizePercent
        End Get
        Set(ByVal Value As Int32)
            If Value <> m_FontSizePercent Then
                m_FontSizePercent = Value
                SetDirty()
                If Me.Engine IsNot Nothing Then Engine.SynchContx.Post(AddressOf Redraw, Nothing)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Requested logical state; changed only in ChangeState, locally after the CanChangeState check
    ''' or directly when the server sends it.
    ''' </summary>
    Private m_Stan As Statuses
    Public ReadOnly Property Status() As Int32
        Get
            Return CInt(m_Stan)
        End Get
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Status2() As Statuses
        Get
            Return m_Stan
        End Get
    End Property

    ''' <summary>
    ''' Result of Calculate_StatusFinal; drives ChangeRealState, the choice of AfterStart or
    ''' AfterStop events in OnStateChange, and whether Calculate_cb restarts flashing.
    ''' </summary>
    Private m_StanFinal As Statuses
    Public ReadOnly Property Status_Final() As Int32
        Get
            Return CInt(m_StanFinal)
        End Get
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Status2_Final() As Statuses
        Get
            Return m_StanFinal
        End Get
    End Property

    ''' <summary>
    ''' Assigned only in ChangeRealState (when no bind takes a command) and in FeedbackFromDCCItem;
    ''' HandleOnDraw chooses the fill colour from it.
    ''' </summary>
    Private m_RealStan As Statuses    'To informuje sie o stanie urzadzenia
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property RealStatus() As Statuses
        Get
            Return m_RealStan
        End Get
    End Property

    Private m_Flash As Boolean
    Public Property Flashing() As Boolean
        Get
            ' Flashing is true exactly while a flash timer entry exists.
            Return (Me.Miganie_timer IsNot Nothing)
        End Get
        Set(ByVal value As Boolean)
            ' The lock keeps two setters from both creating a timer or both removing the same one.
            SyncLock Me
                If value Then
                    If Me.Miganie_timer Is Nothing Then
                        Dim czasW_min As Int64, czasW_max As Int64
                        ' The window is chosen by the current real state, because the timer will
                        ' flip that state: while Off, the on-window sets how long to wait before
                        ' switching on.
                        If (CInt(Me.RealStatus) = CInt(Statuses.StatusOff)) Then
                            czasW_min = SwitchOn_TimeFrom : czasW_max = SwitchOn_TimeTo
                        Else
                            czasW_min = SwitchOff_TimeFrom : czasW_max = SwitchOff_TimeTo
                        End If
                        ' With a From value of 0 or less no timer is created, so asking for
                        ' flashing has no effect and Flashing stays False.
                        If (czasW_min > 0) Then
                            If (czasW_max < czasW_min) Then czasW_max = czasW_min   'jesli nie ma okresla max to ma niezmieniony czas
                            ' Example: From 1000 and To 3000 gives 1000 + Rnd() * 2000, a delay
                            ' between 1000 and 3000 ms; with To 0 it was raised to 1000 above, so
                            ' the delay is exactly 1000 ms.
                            czasW_min = CType(czasW_min + Rnd() * (czasW_max - czasW_min), Int64)
                            ' The timer entry's Rodzaj holds the real state at arm time;
                            ' Miganie_OnTimer switches to the opposite of that value.
                            Me.Miganie_timer = New Timer.TimerWpis(WelraTix.Timer.TimerWpis.FlagList.StopOnPowerOffOrDisconnect, CInt(Me.RealStatus))
                            AddHandler Me.Miganie_timer.MinalCzas, AddressOf Me.Miganie_OnTimer
                            Me.Sheet.Engine.Timer.Dodaj(Me.Miganie_timer, TimeSpan.FromMilliseconds(czasW_min))
                        End If
                    End If
                ElseIf Me.Miganie_timer IsNot Nothing Then
                    ' Turning flashing off removes the entry from the engine timer before
                    ' unhooking the handler, then clears the field so the getter reports False.
                    Me.Sheet.Engine.Timer.Usun(Me.Miganie_timer)
                    RemoveHandler Me.Miganie_timer.MinalCzas, AddressOf Me.Miganie_OnTimer
                    Me.Miganie_timer = Nothing
                End If
            End SyncLock
        End Set
    End Property
#End Region

#Region "Events - List & property"
    ''' <summary>
    ''' Owner list shared by Event_AfterStart and Event_AfterStop; rebuilt by Event_Stworz and
    ''' closed in OnBeforeDeleteFromPanel.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public EventList As WFEventOwner_List
    <System.ComponentModel.Browsable(False)> _
    Public Event_AfterStop As WFEvent_List
    <System.ComponentModel.Browsable(False)> _
    Public Event_AfterStart As WFEvent_List
#End Region

#Region "Members: variables/ctor// Start/stop timers"
    ''' <summary>
    ''' At most one of these timers is set during a pending hardware change; while either is set
    ''' CanChangeRealState answers CanNot_Wait, and CzyscTimery clears both.
    ''' </summary>
    Private ZmianaStanu_timerTimeout As WelraTix.Timer.TimerWpis
    Private ZmianaStanu_timerWylacz As WelraTix.Timer.TimerWpis
    ''' <summary>
    ''' The single callback of the pending real change; ChangeRealState throws if it is still set,
    ''' and PokazBlad or FeedbackFromDCCItem take it and clear the field before calling it.
    ''' </summary>
    Private ZmianaStanu_callback As EndOfJobCallback
    ''' <summary>
    ''' Snapshot of one requested real change; elem lets FeedbackFromDCCItem recognise its own
    ''' snapshot when a bound element hands it back as par0.
    ''' </summary>
    Private Class ParametryStanu
        Public ReadOnly elem As Device
        Public ZmianaStanu_OczekiwanyStan As Device.Statuses
        Public ZmianaStanu_SynchStanu As Boolean
        Public Sub New(ByVal elem As Device)
            Me.elem = elem
        End Sub
    End Class
    Private ParamStanu As ParametryStanu   'Parametry aktualnej zmiany stanu. Nothing gdy nie trwa.
    Private Miganie_timer As WelraTix.Timer.TimerWpis

    ''' <summary>
    ''' Standalone device with fixed corners and default colours; it is not on track, so
    ''' HandleOnDraw draws no track below it.
    ''' </summary>
    Public Sub New()
        MyBase.New(Corners.Corner7_Left, Corners.Corner3_Right)
        ColorOff = System.Drawing.Color.White
        ColorOn = System.Drawing.Color.Yellow
        m_IsDeviceOnTrack = False
        Event_Stworz()
    End Sub
    ''' <summary>
    ''' Takes its corners from the track piece it replaces; a piece whose Corner1a is Corner3_Right
    ''' gets a horizontal top strip, any other a vertical left one.
    ''' </summary>
    Public Sub New(ByVal t As PlanszaTor, ByVal wzorzec As Device)
        MyBase.New(t.Corner1a, t.Corner1b)
        ColorOff = System.Drawing.Color.White
        ColorOn = System.Drawing.Color.Yellow
        m_IsDeviceOnTrack = True

        If t.Corner1a = Corners.Corner3_Right Then
            Me.m_Position = Positions.HorizontalTop
        Else
            Me.m_Position = Positions.VerticalLeft
        End If
        Event_Stworz()
    End Sub

    ''' <summary>
    ''' Copy used by Clone: copies corners, colours, flash windows, placement and the track flag;
    ''' other settings start from their field defaults, and new event lists are created rather than
    ''' shared.
    ''' </summary>
    Public Sub New(ByVal wzorzec As Device)
        MyBase.New(wzorzec.Corner1a, wzorzec.Corner1b)
        ColorOff = wzorzec.ColorOff
        ColorOn = wzorzec.ColorOn
        m_SwitchOff_TimeFrom = wzorzec.m_SwitchOff_TimeFrom
        m_SwitchOff_TimeTo = wzorzec.m_SwitchOff_TimeTo
        m_SwitchOn_TimeFrom = wzorzec.m_SwitchOn_TimeFrom
        m_SwitchOn_TimeTo = wzorzec.m_SwitchOn_TimeTo
        m_IsDeviceOnTrack = wzorzec.m_IsDeviceOnTrack
        Me.m_OnOtherSide = wzorzec.m_OnOtherSide
        Me.m_Position = wzorzec.m_Position
        Event_Stworz()
    End Sub
#End Region

#Region "AfterLoad"
    ''' <summary>
    ''' After the engine loads, the owner list is emptied and both event lists are pointed back at
    ''' this device's list.
    ''' </summary>
    Protected Friend Overrides Sub AfterEngineLoad()
        Me.EventList.Clear()
        Me.Event_AfterStart.OwnerList = Me.EventList
        Me.Event_AfterStop.OwnerList = Me.EventList
    End Sub
#End Region

#Region "Serialization (ISerializable, IXmlFileable"
    ''' <summary>
    ''' Fields are read in stream-version order; each gate supplies a default for older streams so
    ''' every field is set whatever version was stored.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        Dim Wersja As Int32 = info.GetInt32("Wersja3")
        m_IsDeviceOnTrack = info.GetBoolean("JestTor")
        Me.m_ColorsOff = CType(info.GetValue("Kolor_0", GetType(System.Drawing.Color)), System.Drawing.Color)
        Me.m_ColorsOn = CType(info.GetValue("Kolor_1", GetType(System.Drawing.Color)), System.Drawing.Color)
        m_RodzajDCC = CType(info.GetInt32("RodzajDCC"), RodzajeDCC)
        m_SwitchingTime = info.GetInt32("czasPrzelaczenia")
        m_ErrorTime = info.GetInt32("czasAwarii")

        If Wersja >= 2 Then
            Me.m_SwitchOff_TimeFrom = info.GetInt64("CzasWylaczenia_0")
            Me.m_SwitchOff_TimeTo = info.GetInt64("CzasWylaczenia_1")
            Me.m_SwitchOn_TimeFrom = info.GetInt64("CzasWlaczenia_0")
            Me.m_SwitchOn_TimeTo = info.GetInt64("CzasWlaczenia_1")
            Me.m_OnOtherSide = info.GetBoolean("Odwrotnie")
        End If
        ' Streams older than 3 have no flag, and such devices flash after start by default.
        If Wersja >= 3 Then
            Me.m_FlashingAfterStart = info.GetBoolean("FlashingAfterStart")
        Else
            Me.m_FlashingAfterStart = True
        End If

        If Wersja >= 4 Then
            ' A stored null list is replaced by a fresh one; an existing list gets its display
            ' name reset from the current resources.
            Me.EventList = CType(info.GetValue("EventList", GetType(WFEventOwner_List)), WFEventOwner_List)
            If Me.EventList Is Nothing Then Me.EventList = New WFEventOwner_List(Me)
            Me.Event_AfterStart = CType(info.GetValue("Event_AfterStart", GetType(WFEvent_List)), WFEvent_List)
            If Me.Event_AfterStart Is Nothing Then Me.Event_AfterStart = New WFEvent_List(Me.Engine, EventList, My.Resources.PlanszaUrzadzenie_Event_AfterStart_Name) _
            Else Me.Event_AfterStart.EventTypeName = My.Resources.PlanszaUrzadzenie_Event_AfterStart_Name
            Me.Event_AfterStop = CType(info.GetValue("Event_AfterStop", GetType(WFEvent_List)), WFEvent_List)
            If Me.Event_AfterStop Is Nothing Then Me.Event_AfterStop = New WFEvent_List(Me.Engine, EventList, My.Resources.PlanszaUrzadzenie_Event_AfterStop_Name) _
            Else Me.Event_AfterStop.EventTypeName = My.Resources.PlanszaUrzadzenie_Event_AfterStop_Name
        Else
            ' Streams older than 4 carry no event lists, so empty ones are built.
            Me.Event_Stworz()   'Jesli element jest wyciety ze stacji
        End If
        If Wersja >= 5 Then
            m_DependentMode = CType(info.GetInt32("DependentMode"), DependentModes)
            m_DependentDevices = CType(info.GetValue("DependentDevices", GetType(Device_DepDevices)), Device_DepDevices)
            m_UsedInDevices = CType(info.GetValue("UsedInDevices", GetType(Util_BindingList(Of Device))), Util_BindingList(Of Device))
        End If
        ' Older streams store only m_OnOtherSide: for a Corner1a of Corner3_Right, True gives
        ' HorizontalBottom and False HorizontalTop; otherwise True gives VerticalRight and False
        ' VerticalLeft.
        If Wersja >= 6 Then
            m_Position = CType(info.GetInt32("Position"), Positions)
        ElseIf Corner1a = Corners.Corner3_Right Then
            If m_OnOtherSide Then m_Position = Positions.HorizontalBottom Else m_Position = Positions.HorizontalTop
        Else
            If m_OnOtherSide Then m_Position = Positions.VerticalRight Else m_Position = Positions.VerticalLeft
        End If

        If Wersja >= 7 Then
            m_FontSizePercent = info.GetInt32("FontSizePercent")
        Else
            m_FontSizePercent = 100
        End If
    End Sub

    ''''Wymagane przez ISerializable
    <Security.Permissions.SecurityPermissionAttribute(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As StreamingContext)
        ' Every field is always written at the current level, so a stream saved here is read back
        ' through all version gates.
        MyBase.GetObjectData(info, context)
        info.AddValue("JestTor", m_IsDeviceOnTrack)
        info.AddValue("Kolor_0", Me.m_ColorsOff)
        info.AddValue("Kolor_1", Me.m_ColorsOn)
        info.AddValue("RodzajDCC", CInt(Me.m_RodzajDCC))
        info.AddValue("czasPrzelaczenia", m_SwitchingTime)
        info.AddValue("czasAwarii", m_ErrorTime)

        info.AddValue("CzasWylaczenia_0", Me.m_SwitchOff_TimeFrom)
        info.AddValue("CzasWylaczenia_1", Me.m_SwitchOff_TimeTo)
        info.AddValue("CzasWlaczenia_0", Me.m_SwitchOn_TimeFrom)
        info.AddValue("CzasWlaczenia_1", Me.m_SwitchOn_TimeTo)
        info.AddValue("Odwrotnie", Me.m_OnOtherSide)

        info.AddValue("FlashingAfterStart", Me.m_FlashingAfterStart)

        info.AddValue("EventList", Me.EventList, GetType(WFEventOwner_List))
        info.AddValue("Event_AfterStart", Me.Event_AfterStart, GetType(WFEvent_List))
        info.AddValue("Event_AfterStop", Me.Event_AfterStop, GetType(WFEvent_List))

        info.AddValue("DependentMode", CInt(Me.m_DependentMode))
        info.AddValue("DependentDevices", m_DependentDevices, GetType(Device_DepDevices))
        info.AddValue("UsedInDevices", m_UsedInDevices, GetType(Util_BindingList(Of Device)))
        info.AddValue("Position", CInt(m_Position))

        info.AddValue("FontSizePercent", m_FontSizePercent)
        ' Written last under the key the constructor reads first.
        info.AddValue("Wersja3", VERSION)
    End Sub

    ''''Wymagane przez IXmlFileable
    Public Overrides Sub SaveToXML(ByVal x As System.Xml.XmlWriter)
        ' Attributes for the base track come first, then this device's own ones.
        x.WriteStartElement("Device")
        SaveToXML_PlanszaTor(x)
        x.WriteAttributeString("Version3", XmlConvert.ToString(VERSION))
        If Me.IsDeviceOnTrack Then x.WriteAttributeString("IsDeviceOnTrack", XmlConvert.ToString(IsDeviceOnTrack))  ' na razie bez sensu - rezerwa dla Linuxa
        ' Zero, False and zero-ARGB values are omitted, so a reader must treat a missing attribute
        ' as that default.
        If Me.ColorOff.ToArgb <> 0 Then x.WriteAttributeString("ColorOff", XmlConvert.ToString(ColorOff.ToArgb))
        If Me.ColorOn.ToArgb <> 0 Then x.WriteAttributeString("ColorOn", XmlConvert.ToString(ColorOn.ToArgb))
        x.WriteAttributeString("DccType", XmlConvert.ToString(CInt(DccType)))

        If Me.SwitchingTime <> 0 Then x.WriteAttributeString("SwitchingTime", XmlConvert.ToString(SwitchingTime))
        If Me.ErrorTime <> 0 Then x.WriteAttributeString("ErrorTime", XmlConvert.ToString(ErrorTime))
        If Me.SwitchOff_TimeFrom <> 0 Then x.WriteAttributeString("SwitchOff_TimeFrom", XmlConvert.ToString(SwitchOff_TimeFrom))
        If Me.SwitchOff_TimeTo <> 0 Then x.WriteAttributeString("SwitchOff_TimeTo", XmlConvert.ToString(SwitchOff_TimeTo))
        If Me.SwitchOn_TimeFrom <> 0 Then x.WriteAttributeString("SwitchOn_TimeFrom", XmlConvert.ToString(SwitchOn_TimeFrom))
        If Me.SwitchOn_TimeTo <> 0 Then x.WriteAttributeString("SwitchOn_TimeTo", XmlConvert.ToString(SwitchOn_TimeTo))
        If m_OnOtherSide Then x.WriteAttributeString("OnOtherSide", XmlConvert.ToString(Me.m_OnOtherSide))

        If Me.FlashingAfterStart Then x.WriteAttributeString("FlashingAfterStart", XmlConvert.ToString(Me.FlashingAfterStart))

        ' DccType, Position, FontSizePercent and the version number are always written, even at
        ' their defaults.
        x.WriteAttributeString("Position", XmlConvert.ToString(CInt(Me.m_Position)))
        'Nie zapisujemy  EventList, Event_AfterStart, Event_AfterStop bo to beda pliki WFS i sa pobierane przez nazwy. Tylko w designerze ich uzywamy i mozemy olac obsluge zmiany nazyw plikow
        'Uwaga: UsedInDevices jest wypelniane po polaczeniu zwrotnicy z tablica

        x.WriteAttributeString("FontSizePercent", XmlConvert.ToString(m_FontSizePercent))
        x.WriteEndElement()
    End Sub
#End Region

#Region "ToString, Clone, NazwaBazowa, NumerujLiterowo"
    Public Overrides Function ToString() As String
        ' The name shown is the resource prefix followed by the cell's Name.
        Return My.Resources.PlanszaUrzadzenie_Name_Prefix & Me.Name
    End Function

    ''' <summary>
    ''' Returns a copy built by the copy constructor, with only the settings that constructor
    ''' copies.
    ''' </summary>
    Public Overrides Function Clone() As CellBase
        Return New Device(Me)
    End Function

    Protected Overrides Function NazwaBazowa() As String
        Return My.Resources.PlanszaUrzadzenie_Name_Default
    End Function
    Protected Overrides Function NumerujLiterowo() As Boolean
        Return False
    End Function
#End Region

#Region "CzyTor"
    'Sprawdz czy moze byc urzadzeniem - czy ma koncowki na przeciwnych bokach
    Public Shared Function CzyTorDlaUrzadzenia(ByVal t As PlanszaTor) As Boolean
        ' A track qualifies only with a single path, an odd Corner1a, and a Corner1b on the
        ' opposite side: for a Corner1a whose numeric value is 5, Corner1b must be (5 + 4) Mod 8 =
        ' 1.
        If t.Corner2a <> Corners.aaNon Then Return False
        If CInt(t.Corner1a) Mod 2 <> 1 Then Return False
        If (CInt(t.Corner1a) + 4) Mod 8 <> CInt(t.Corner1b) Then Return False
        Return True
    End Function

    Public Overrides Sub Rozlacz()
        ' On disconnect a pending hardware change is ended as a timeout: timers cleared, error
        ' shown, pending callback completed with an exception.
        If Me.ZmianaStanu_timerTimeout IsNot Nothing OrElse Me.ZmianaStanu_timerWylacz IsNot Nothing Then Me.minalCzas_Timeout(Nothing, Nothing)
    End Sub
#End Region

#Region "Impulsowe"
    ''' <summary>
    ''' Called by the flash timer; it stops the current timer entry first so ChangeRealState sees no
    ''' flash in progress.
    ''' </summary>
    Private Sub Miganie_OnTimer(ByVal param As WelraTix.Timer.TimerWpis, ByVal WasException As Exception)
        If Me.Engine IsNot Nothing Then Me.Engine.CheckMainThread()
        If WasException Is Nothing Then
            Me.Flashing = False
            ' When the answer's numeric value is 0 no change is made and flashing is rearmed with
            ' a fresh random delay.
            If Me.CanChangeRealState(False) = 0 Then Me.Flashing = True : Exit Sub 'Try again later
            ' Switches to the opposite of the real state recorded in the timer entry when it was
            ' armed.
            Dim stan As Statuses = CType(IIf(param.Rodzaj = CInt(Statuses.StatusOff), Statuses.StatusOn, Statuses.StatusOff), Statuses)
            Me.ChangeRealState(stan, New EndOfJobCallback(Nothing, AddressOf Me.Miganie_Done))
        End If
    End Sub
    ''' <summary>
    ''' On an error the error is shown and flashing stays stopped.
    ''' </summary>
    Private Sub Miganie_Done(ByVal RetParam As Object, ByVal callback As EndOfJobCallback)
        If callback IsNot Nothing AndAlso callback.WasException IsNot Nothing Then PokazBlad(callback.WasException) : Exit Sub
        ' Once the device is really Off and no on-window is set (both on values 0 or less), the
        ' logical state is also switched Off; in every other case the next flash is armed.
        If (Me.RealStatus = Statuses.StatusOff) AndAlso (Me.SwitchOn_TimeFrom <= 0 AndAlso Me.SwitchOn_TimeTo <= 0) Then Me.ChangeState(Statuses.StatusOff, Nothing, Nothing, False) Else Me.Flashing = True
    End Sub
#End Region

#Region "Stworzenie listy, po dodaniu do panelu, przed usunieciem z niej"
    ''' <summary>
    ''' Each time the device is added to a panel it gets fresh event lists, replacing any it had
    ''' before.
    ''' </summary>
    Protected Friend Overrides Sub OnAfterAddToPanel()
        MyBase.OnAfterAddToPanel()
        Event_Stworz()
    End Sub
    Private Sub Event_Stworz()
        Me.EventList = New WFEventOwner_List(Me)
        Me.Event_AfterStart = New WFEvent_List(Me.Engine, Me.EventList, My.Resources.PlanszaUrzadzenie_Event_AfterStart_Name)
        Me.Event_AfterStop = New WFEvent_List(Me.Engine, Me.EventList, My.Resources.PlanszaUrzadzenie_Event_AfterStop_Name)
    End Sub

    ''' <summary>
    ''' After this the event lists are Nothing, so OnStateChange must not run again until
    ''' Event_Stworz is called.
    ''' </summary>
    Protected Friend Overrides Sub OnBeforeDeleteFromPanel()
        MyBase.OnBeforeDeleteFromPanel()
        Me.EventList.Close()
        Me.EventList = Nothing
        Me.Event_AfterStart = Nothing
        Me.Event_AfterStop = Nothing
    End Sub
#End Region

#Region "Change state: Wyjscia"
    ''' <summary>
    ''' Parameter object for ChangeDevice; the Object overload lets it be used as an untyped
    ''' delegate argument.
    ''' </summary>
    Public Class ChangeDeviceInfo    'Przekaazanie parametrow dla konkretnego znaku na torze
        Public Enum DeviceStates
            SwitchOff
            SwitchOn
            Change = 100
        End Enum
        Public DeviceState As DeviceStates
        Public callback As EndOfJobCallback     'Callback after all setting actions - switching, summary info for dependent objects, starting next device actions
    End Class

    Public Sub ChangeDevice(ByVal info As Object)
        ChangeDevice(CType(info, ChangeDeviceInfo))
    End Sub
    ''' <summary>
    ''' Converts the requested DeviceState into a Statuses value and goes through ChangeState with
    ''' no server context; an unknown value throws.
    ''' </summary>
    Public Sub ChangeDevice(ByVal info As ChangeDeviceInfo)
        Dim NowyStan As Statuses
        Select Case info.DeviceState
            Case ChangeDeviceInfo.DeviceStates.SwitchOn
                NowyStan = Statuses.StatusOn
            Case ChangeDeviceInfo.DeviceStates.SwitchOff
                NowyStan = Statuses.StatusOff
            Case ChangeDeviceInfo.DeviceStates.Change
                ' Change toggles the logical state Status2, not the real one, so a pending
                ' hardware change does not alter which way it toggles.
                NowyStan = CType(IIf(Me.Status2 = Statuses.StatusOff, Statuses.StatusOn, Statuses.StatusOff), Statuses)
            Case Else : Throw New ApplicationException("Unknown new Device state: " & CStr(CInt(info.DeviceState)))
        End Select
        ChangeState(NowyStan, info.callback, Nothing, False)
    End Sub
    ''' <summary>
    ''' A click toggles the logical state whatever point inside the cell was clicked.
    ''' </summary>
    Protected Overrides Sub ChangeStateFromUI_Direct(ByVal ClickX As Integer, ByVal ClickY As Integer, ByVal callback As EndOfJobCallback)
        If Me.Engine IsNot Nothing Then Me.Engine.CheckMainThread()

        Dim NewState As Statuses
        If (Me.Status = CInt(Statuses.StatusOff)) Then NewState = Statuses.StatusOn Else NewState = Statuses.StatusOff
        Me.ChangeState(NewState, callback, Nothing, False)
    End Sub

    ''' <summary>
    ''' Answers Yes only if this device and, recursively, every device in UsedInDevices can change;
    ''' the first non-Yes answer is returned.
    ''' </summary>
    Public Overrides Function CanChangeState(ByVal IgnorujBlad As Boolean, ByVal NrZwrotnicy As Int32, ByVal ReservedByRoute As Route) As CellBase.CanChangeState_Answer
        Dim odp As CellBase.CanChangeState_Answer
        odp = Me.CanChangeRealState(IgnorujBlad)
        If (odp <> CellBase.CanChangeState_Answer.Yes) Then Return odp
        For Each d As Device In Me.UsedInDevices
            odp = d.CanChangeState(IgnorujBlad, NrZwrotnicy, ReservedByRoute)
            If (odp <> WelraTix.CellBase.CanChangeState_Answer.Yes) Then Return odp
        Next
        Return CellBase.CanChangeState_Answer.Yes
    End Function
#End Region

#Region "ChangeState: Punkt wejscia"
    ''' <summary>
    ''' Error beats waiting: a device showing JestBlad answers CanNot_Error even while a timer is
    ''' running; the IgnorujBlad argument does not affect the answer.
    ''' </summary>
    Private Function CanChangeRealState(ByVal IgnorujBlad As Boolean) As CellBase.CanChangeState_Answer
        If (Me.WarningShow = WarningTypes.JestBlad) Then Return CellBase.CanChangeState_Answer.CanNot_Error
        If (Me.ZmianaStanu_timerTimeout IsNot Nothing) OrElse (Me.ZmianaStanu_timerWylacz IsNot Nothing) Then Return CellBase.CanChangeState_Answer.CanNot_Wait
        Return CellBase.CanChangeState_Answer.Yes
    End Function
    ''' <summary>
    ''' Entry point for logical changes; SynchStanu forces the chain to run and resend commands even
    ''' when the state would not change.
    ''' </summary>
    Public Sub ChangeState(ByVal NowyStan As Statuses, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx, Optional ByVal SynchStanu As Boolean = False)
        If Me.Engine IsNot Nothing Then Me.Engine.CheckMainThread()

        ' In remote mode this engine is a client: a request not marked as coming from the server
        ' is forwarded there, and local state changes only when the call arrives with
        ' isFromRemoteServer set.
        If Me.Engine IsNot Nothing AndAlso Me.Engine.isRemoteMode Then
            If ServerCtx Is Nothing OrElse Not ServerCtx.isFromRemoteServer Then
                'Not from server - send request
                Me.Engine.RemoteClient_SendOperationToServer(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Device, Me, NowyStan, callback))
                Exit Sub
            End If
            'From server - set data, call callback/events!
            If CInt(NowyStan) <> Me.Status Then
                m_Stan = NowyStan
                Me.WarningShow = WarningTypes.BrakBledu
                Me.ZmianaStanu_callback = Nothing
                If callback IsNot Nothing Then callback.CallCallback()
                Me.OnStateChange(Me, 0, Nothing, ServerCtx)
                Me.Redraw(Nothing)
            End If
        Else
            ' Requesting the current state without synchronisation just completes the callback; no
            ' events run.
            If (Me.Status2 = NowyStan) AndAlso Not SynchStanu Then
                If callback IsNot Nothing Then callback.CallCallback()
            Else
                ' Refuses by throwing rather than queueing: the change fails while this device or
                ' any device in UsedInDevices is in error or still waiting on a previous change.
                If Me.CanChangeState(True, -1, Nothing) <> CanChangeState_Answer.Yes Then Throw New ApplicationException("Urządzenia '" & Me.ToString & "' nie można obecnie zmienić!")
                m_Stan = NowyStan
                Me.Redraw(Nothing)
                ' A request that arrived from a client of this engine's server (context set, not
                ' from the remote server) is passed on to SRCPSever_SendToInfos with the new
                ' Status2.
                If Me.Engine IsNot Nothing AndAlso ServerCtx IsNot Nothing AndAlso Not ServerCtx.isFromRemoteServer Then
                    Me.Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Device, Me, Me.Status2, Nothing), ServerCtx)   'Hack: w meessage tylko self jest analyzowany
                End If

                Me.Calculate_StatusFinal(callback, SynchStanu)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Computes m_StanFinal from Status2 and the dependents, drives the real state toward it, and
    ''' cascades the recalculation to UsedInDevices.
    ''' </summary>
    Private Sub Calculate_StatusFinal(ByVal callback As EndOfJobCallback, ByVal SynchStanu As Boolean)
        Dim stan As Statuses = Me.Status2  'to jest status poczatkowy i bedzie modyfikowany wg obiektow zaleznych
        ' The loop stops at the first dependent that overrides Status2. All: own On while any
        ' dependent's final state is not On gives Off. Any: own Off while any dependent is On
        ' gives On. NonButThisOne: own On while any dependent is On gives Off. With no dependents
        ' the result equals Status2.
        For Each depR As Device_DepRef In Me.DependentDevices
            Select Case Me.DependentModeT
                Case DependentModes.All     'All
                    If (stan = Statuses.StatusOn) AndAlso (depR.DeviceRef.Status2_Final <> Statuses.StatusOn) Then stan = Statuses.StatusOff : Exit For
                Case DependentModes.Any     'Any
                    If (stan <> Statuses.StatusOn) AndAlso (depR.DeviceRef.Status2_Final = Statuses.StatusOn) Then stan = Statuses.StatusOn : Exit For
                Case DependentModes.NonButThisOne 'NonButThisOne:
                    If (stan = Statuses.StatusOn) AndAlso (depR.DeviceRef.Status2_Final = Statuses.StatusOn) Then stan = Statuses.StatusOff : Exit For
            End Select
        Next
        ' Hardware is driven only when the combined result changed or synchronisation is forced;
        ' otherwise the caller's callback is completed at once.
        If (Me.Status2_Final <> stan) OrElse (SynchStanu) Then
            ' Stopping flashing before an Off change keeps a pending flash timer from switching
            ' the device back on.
            If (CInt(stan) = CInt(Statuses.StatusOff)) Then Me.Flashing = False
            Me.m_StanFinal = stan
            ' Calculate_cb is chained in front of the caller's callback and receives SynchStanu
            ' through Param; ChangeRealState throws if another real change is still pending.
            Dim cback As New EndOfJobCallback(callback, AddressOf Calculate_cb) : cback.Param = CObj(SynchStanu)
            Me.ChangeRealState(stan, cback, SynchStanu)
            ' Recalculation of the devices in UsedInDevices is skipped during synchronisation and
            ' runs without callbacks, so the caller's callback tracks only this device.
            If SynchStanu = False Then
                For Each du As Device In Me.UsedInDevices
                    du.Calculate_StatusFinal(Nothing, False)
                Next
            End If
        Else
            If callback IsNot Nothing Then callback.CallCallback()
        End If
    End Sub
    ''' <summary>
    ''' Runs when the real change ends; a Nothing callback does nothing.
    ''' </summary>
    Private Sub Calculate_cb(ByVal RetParam As Object, ByVal callback As EndOfJobCallback)
        If callback IsNot Nothing Then
            Dim SynchStanu As Boolean = CBool(callback.Param)
            ' A final state of On always rearms flashing; Flashing itself does nothing when no on-
            ' or off-window is set.
            If (Me.m_StanFinal = Statuses.StatusOn) Then
                Me.Flashing = True
            End If
            ' OnStateChange runs even on failure so the base class sees the exception; the After
            ' events are skipped in that case.
            Me.OnStateChange(Me, 0, callback.WasException, Nothing) 'Event "After" odpala przy finiszu.
            If callback.WasException IsNot Nothing Then
                If callback.PrevCallback IsNot Nothing Then callback.PrevCallback.CallCallback(RetParam, callback.WasException) Else Me.PokazBlad(callback.WasException)
                Exit Sub
            End If

            ' On success the chain continues to the caller's original callback, if any.
            callback = callback.PrevCallback : If callback IsNot Nothing Then callback.CallCallback(RetParam, callback.WasException)
        End If
    End Sub

    ''' <summary>
    ''' After the base handling, AfterStart events run when the final state is On and AfterStop
    ''' events otherwise, only when no exception is passed.
    ''' </summary>
    Public Overrides Sub OnStateChange(ByVal caller As CellBase, ByVal NrPodelementu As Int32, ByVal ex As Exception, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        MyBase.OnStateChange(caller, NrPodelementu, ex, ServerCtx)
        If ex Is Nothing Then
            If Me.Status2_Final = Statuses.StatusOn Then Me.Event_AfterStart.RunEvents(New WFEventContext(Me.Engine, Me)) Else Me.Event_AfterStop.RunEvents(New WFEventContext(Me.Engine, Me))
        End If
    End Sub

    ''' <summary>
    ''' Sends the new real state to the bound hardware and leaves the change pending until feedback,
    ''' the autofeedback timer or the timeout ends it; throws if a change or its callback is already
    ''' pending.
    ''' </summary>
    Public Sub ChangeRealState(ByVal NowyStan As Statuses, ByVal callback As EndOfJobCallback, Optional ByVal SynchStanu As Boolean = False)
        If Me.Engine IsNot Nothing Then Me.Engine.CheckMainThread()
        If (NowyStan <> Me.RealStatus) OrElse (SynchStanu) Then
            If Me.CanChangeRealState(True) <> CanChangeState_Answer.Yes Then Throw New ApplicationException("Urządzenia '" & Me.ToString & "' nie można obecnie zmienić (2)!")
            If Me.ZmianaStanu_callback IsNot Nothing Then Throw New ApplicationException("Callback is not null!")
            ZmianaStanu_callback = callback
            Dim param As New ParametryStanu(Me)
            param.ZmianaStanu_OczekiwanyStan = NowyStan : param.ZmianaStanu_SynchStanu = SynchStanu
            ' Device times win; a value of 0 is later replaced by the time configured on the first
            ' bound system that receives a command.
            Dim czasPrzelW_ms As Long = Me.SwitchingTime, czasAwarii As Long = Me.ErrorTime
            Dim Bw_ok As WiezSystemAPulpit = Nothing

            ' Kinds 1 and 10 receive the target state itself; kind 20 is sent 1 only when
            ' switching On and kind 22 only when switching Off, so only the matching decoder is
            ' driven. Feedback-only kinds get no command.
            For Each bw As WiezSystemAPulpit In Me.BindList  'Bind Wyjscia - Change State
                Dim chg As Boolean = False
                Select Case bw.BindType
                    Case 1
                        bw.ElementSystemu.ZmianaStanu(CInt(NowyStan), True, bw, Me, SynchStanu, New EndOfJobCallback(AddressOf callback_checkerr, Me.Engine.SynchContx)) : chg = True
                    Case 10
                        bw.ElementSystemu.ZmianaStanu(CInt(NowyStan), True, bw, Me, SynchStanu, New EndOfJobCallback(AddressOf callback_checkerr, Me.Engine.SynchContx)) : chg = True
                    Case 20 'Dek_1 - ON
                        If NowyStan = Statuses.StatusOn Then bw.ElementSystemu.ZmianaStanu(1, True, bw, Me, SynchStanu, New EndOfJobCallback(AddressOf callback_checkerr, Me.Engine.SynchContx)) : chg = True
                    Case 22 'Dek_2 - Off
                        If CInt(NowyStan) = CInt(Statuses.StatusOff) Then bw.ElementSystemu.ZmianaStanu(1, True, bw, Me, SynchStanu, New EndOfJobCallback(AddressOf callback_checkerr, Me.Engine.SynchContx)) : chg = True
                End Select
                ' Bw_ok ends up as the last bind that received a command; it chooses where the
                ' switching warning is shown.
                If chg Then
                    If czasPrzelW_ms = 0 Then czasPrzelW_ms = bw.ElementSystemu.System.CzasPrzelaczenia
                    If czasAwarii = 0 Then czasAwarii = bw.ElementSystemu.System.CzasAwarii

                    Bw_ok = bw
                End If
            Next
            ' With no bind taking a command the change is immediate: real state set, error mark
            ' cleared, callback completed, no timer armed.
            If (Bw_ok Is Nothing) Then
                m_RealStan = NowyStan : Me.WarningShow = WarningTypes.BrakBledu : Me.ZmianaStanu_callback = Nothing
                If callback IsNot Nothing Then callback.CallCallback()
                Me.Redraw(Nothing)
                Exit Sub
            End If
            ' RealStatus is tested again after the commands; if it already equals the target and
            ' no synchronisation is asked for, no timer is armed and the callback completes at
            ' once.
            If (SynchStanu Or (NowyStan <> Me.RealStatus)) Then
                Me.PokazBladWgWiezi(Bw_ok, WarningTypes.Przelaczamy) : Me.Redraw(Nothing)
                Me.ParamStanu = param
                ' Example: SwitchingTime 0 with a system time of 300 arms the autofeedback timer
                ' for 300 ms; SwitchingTime -1 arms the timeout for ErrorTime (or the system's
                ' CzasAwarii) and waits for real feedback.
                If (czasPrzelW_ms >= 0) Then
                    Me.ZmianaStanu_timerWylacz = New WelraTix.Timer.TimerWpis(Timer.TimerWpis.FlagList.StopOnPowerOffOrDisconnect)
                    AddHandler Me.ZmianaStanu_timerWylacz.MinalCzas, AddressOf Me.minalCzas_Wylaczenie
                    Me.Sheet.Engine.Timer.Dodaj(ZmianaStanu_timerWylacz, TimeSpan.FromMilliseconds(czasPrzelW_ms))
                Else
                    Me.ZmianaStanu_timerTimeout = New WelraTix.Timer.TimerWpis(WelraTix.Timer.TimerWpis.FlagList.StopOnPowerOffOrDisconnect)
                    AddHandler Me.ZmianaStanu_timerTimeout.MinalCzas, AddressOf Me.minalCzas_Timeout
                    Me.Sheet.Engine.Timer.Dodaj(ZmianaStanu_timerTimeout, TimeSpan.FromMilliseconds(czasAwarii))
                End If
            Else
                Me.ZmianaStanu_callback = Nothing
                If callback IsNot Nothing Then callback.CallCallback()
            End If
        Else
            Me.ZmianaStanu_callback = Nothing
            If callback IsNot Nothing Then callback.CallCallback()
        End If
    End Sub
    ''' <summary>
    ''' Handles completion of the commands sent in ChangeRealState; only an exception is acted on,
    ''' by ending the pending change as an error.
    ''' </summary>
    Private Sub callback_checkerr(ByVal ret As Object, ByVal callback As EndOfJobCallback) 'Te callbacki to ochrona przed zatwierdzeniami/zerwaniem zaleznosci na tego samego tora
        If callback IsNot Nothing Then
            If callback.WasException IsNot Nothing Then Me.PokazBlad(callback.WasException)
        End If
    End Sub
#End Region

#Region "ChangeState: Punkt wyjscia - timery, callbacki z systemu"
    ''' <summary>
    ''' Autofeedback path: the switching time passed without a report, so each bound element that
    ''' was commanded is told to report the expected state.
    ''' </summary>
    Private Sub minalCzas_Wylaczenie(ByVal param As WelraTix.Timer.TimerWpis, ByVal WasException As Exception)
        If Me.Engine IsNot Nothing Then Me.Engine.CheckMainThread()
        If WasException IsNot Nothing Then            'Autousuwanie
            Me.CzyscTimery() : Me.PokazBlad(WasException) : Exit Sub
        End If
        ' ParamStanu is taken and cleared before the calls, but the snapshot is handed along so
        ' FeedbackFromDCCItem can still match it through par0.
        Dim LastParamStanu As ParametryStanu = Me.ParamStanu : Me.ParamStanu = Nothing
        For Each bw As WiezSystemAPulpit In Me.BindList  'Bind Wyjscia - Change State
            Select Case bw.BindType
                Case 1
                    bw.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, LastParamStanu)
                Case 10
                    bw.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, LastParamStanu)
                Case 20 'Dek_1 - ON
                    If LastParamStanu.ZmianaStanu_OczekiwanyStan = Statuses.StatusOn Then bw.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, LastParamStanu)
                Case 22 'Dek_2 - Off
                    If CInt(LastParamStanu.ZmianaStanu_OczekiwanyStan) = CInt(Statuses.StatusOff) Then bw.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, LastParamStanu)
            End Select
        Next
        ' Timers are cleared afterwards; if a feedback already cleared them this does nothing.
        Me.CzyscTimery()
    End Sub
    ''' <summary>
    ''' Also called from Rozlacz with Nothing arguments; a missing exception is replaced by a
    ''' timeout exception naming the device.
    ''' </summary>
    Private Sub minalCzas_Timeout(ByVal param As WelraTix.Timer.TimerWpis, ByVal WasException As Exception)
        Me.CzyscTimery()
        If WasException Is Nothing Then WasException = New ApplicationException(Me.ToString & ": Timeout")
        Me.PokazBlad(WasException)
    End Sub
    ''' <summary>
    ''' Ends a pending change as failed: it sends the same follow-up commands as a confirmed change,
    ''' marks JestBlad so CanChangeRealState refuses further changes, then completes the stored
    ''' callback with the exception.
    ''' </summary>
    Private Sub PokazBlad(ByVal ex As Exception)
        Dim LastParamStanu As ParametryStanu = Me.ParamStanu : Me.ParamStanu = Nothing
        Dim okBw As WiezSystemAPulpit = Nothing
        ' With no pending snapshot (for example after a callback error) no commands are sent and
        ' the mark goes on without a specific bind.
        If LastParamStanu IsNot Nothing Then
        For Each bw As WiezSystemAPulpit In Me.BindList  'Bind Wyjscia - Change State
            Select Case bw.BindType
                Case 1
                    bw.ElementSystemu.ZmianaStanu(CInt(LastParamStanu.ZmianaStanu_OczekiwanyStan), False, bw, Me, LastParamStanu.ZmianaStanu_SynchStanu, Nothing) : okBw = bw
                Case 20 'Dek_1 - ON
                    If LastParamStanu.ZmianaStanu_OczekiwanyStan = Statuses.StatusOn Then bw.ElementSystemu.ZmianaStanu(0, True, bw, Me, LastParamStanu.ZmianaStanu_SynchStanu, Nothing) : okBw = bw
                Case 22 'Dek_2 - Off
                    If CInt(LastParamStanu.ZmianaStanu_OczekiwanyStan) = CInt(Statuses.StatusOff) Then bw.ElementSystemu.ZmianaStanu(0, True, bw, Me, LastParamStanu.ZmianaStanu_SynchStanu, Nothing) : okBw = bw
            End Select
        Next
        End If
        ' The callback field is cleared before the call so the callback can start a new change
        ' without hitting the non-null check in ChangeRealState.
        Me.PokazBladWgWiezi(okBw, WarningTypes.JestBlad) : Me.Redraw(Nothing)
        Dim cb As EndOfJobCallback = ZmianaStanu_callback : ZmianaStanu_callback = Nothing : If cb IsNot Nothing Then cb.CallCallback(Nothing, ex)
    End Sub

    ''' <summary>
    ''' Receives state reports from bound system elements; start/stop kinds trigger logical changes,
    ''' the others confirm or update the real state.
    ''' </summary>
    Public Overrides Sub FeedbackFromDCCItem(ByVal Stan As Int32, ByVal wiez As WiezSystemAPulpit, ByVal powod As IBindToDCCItem.FeedbackReason, ByVal elem As SystemElementBaza, ByVal par0 As Object)
        If (Me.Engine IsNot Nothing) Then Me.Engine.CheckMainThread()  'Check only Windows and SRCP. Do not CheckMainThread if remote mode = client

        ' Start and stop feedbacks act only when the logical state is the opposite one and nothing
        ' blocks a change, so a repeated report is ignored.
        If (wiez.BindType = 100) Then
            If Me.Status = 0 AndAlso Me.CanChangeState(False, 0, Nothing) = CanChangeState_Answer.Yes Then Me.ChangeState(Statuses.StatusOn, Nothing, Nothing)
            Exit Sub
        ElseIf (wiez.BindType = 101) Then
            If Me.Status = 1 AndAlso Me.CanChangeState(False, 0, Nothing) = CanChangeState_Answer.Yes Then Me.ChangeState(Statuses.StatusOff, Nothing, Nothing)
            Exit Sub
        End If
        ' Starts from the current real state; kinds 1, 10 and 11 take the reported value, kinds
        ' 20/21 mean On and 22/23 mean Off, and a report of Off on those pairs is ignored.
        Dim Stan_NowyRealny As Statuses = Me.RealStatus                'Tu wpisujemy ewentualne zmiany
        Dim wiez_anal As Boolean = False
        If (wiez.BindType = 1) Then
            Stan_NowyRealny = CType(Stan, Statuses) : wiez_anal = True
        ElseIf (wiez.BindType = 10) OrElse (wiez.BindType = 11) Then
            Stan_NowyRealny = CType(Stan, Statuses) : wiez_anal = True
        ElseIf (wiez.BindType = 20) OrElse (wiez.BindType = 21) Then 'Dek_1 - ON
            If (Stan <> CInt(Statuses.StatusOff)) Then Stan_NowyRealny = Statuses.StatusOn : wiez_anal = True
        ElseIf (wiez.BindType = 22) OrElse (wiez.BindType = 23) Then 'Dek_2 - OFF
            If (Stan <> CInt(Statuses.StatusOff)) Then Stan_NowyRealny = Statuses.StatusOff : wiez_anal = True
        End If
        ' While a change is pending, only feedback kinds 11, 21 and 23 or an Autofeedback report
        ' are accepted; for example a report from kind 10 that is not Autofeedback is ignored
        ' until the timer ends.
        If (Me.ZmianaStanu_timerTimeout IsNot Nothing) OrElse (Me.ZmianaStanu_timerWylacz IsNot Nothing) Then
            If (wiez.BindType <> 21) AndAlso (wiez.BindType <> 23) AndAlso (wiez.BindType <> 11) AndAlso (powod <> WelraTix.IBindToDCCItem.FeedbackReason.Autofeedback) Then wiez_anal = False 'Gdy wiez z powodem autofeedback i wiez autofeedback to anal = True
        End If
        If (wiez_anal = True) Then 'Jesli konczymy stan, lub włączamy rolety.
            Dim fb_ok As Boolean = True
            Dim okBw As WiezSystemAPulpit = Nothing
            Dim synchStanu As Boolean = False
            Dim ParamStanuBackup As ParametryStanu
            ' A snapshot passed back as par0 wins when it belongs to this device; otherwise the
            ' pending ParamStanu is used.
            If (par0 IsNot Nothing AndAlso TypeOf (par0) Is ParametryStanu AndAlso CType(par0, ParametryStanu).elem Is Me) Then
                ParamStanuBackup = CType(par0, ParametryStanu)
            Else
                ParamStanuBackup = Me.ParamStanu
            End If
            If (ParamStanuBackup IsNot Nothing) Then
                ' A report that contradicts the expected state still updates the real state below
                ' but leaves the change pending and its callback uncalled.
                If Stan_NowyRealny <> ParamStanuBackup.ZmianaStanu_OczekiwanyStan Then
                    'Feedback sprzeczny z oczekiwaniami.
                    fb_ok = False
                Else 'Obie strony uzgodnione - mozna zatwierdzic
                    synchStanu = ParamStanuBackup.ZmianaStanu_SynchStanu
                    ' On agreement the timers stop, and the pending snapshot is dropped only if it
                    ' is the one just matched.
                    Me.CzyscTimery() : If ParamStanuBackup Is Me.ParamStanu Then Me.ParamStanu = Nothing

                    For Each bw As WiezSystemAPulpit In Me.BindList  'Bind Wyjscia - Change State
                        Select Case bw.BindType
                            Case 1 : bw.ElementSystemu.ZmianaStanu(CInt(Stan_NowyRealny), False, bw, Me, synchStanu, Nothing) : okBw = bw
                            Case 20 'Dek_1 - ON
                                If Stan_NowyRealny = Statuses.StatusOn Then bw.ElementSystemu.ZmianaStanu(0, True, bw, Me, synchStanu, Nothing) : okBw = bw
                            Case 22 'Dek_2 - Off
                                If CInt(Stan_NowyRealny) = CInt(Statuses.StatusOff) Then bw.ElementSystemu.ZmianaStanu(0, True, bw, Me, synchStanu, Nothing) : okBw = bw
                        End Select
                    Next
                End If
            End If
            ' With the expected state On and a kind-21 report of 1, Stan_NowyRealny is On,
            ' matching confirms it, the mark is cleared and the stored callback runs.
            If (Stan_NowyRealny <> Me.RealStatus) OrElse (synchStanu) Then
                m_RealStan = Stan_NowyRealny
                Me.PokazBladWgWiezi(okBw, WarningTypes.BrakBledu) : Me.Redraw(Nothing)
                ' The callback field is cleared before the call so the callback may start the next
                ' change.
                If (fb_ok = True) Then
                    Dim cb As EndOfJobCallback = ZmianaStanu_callback : Me.ZmianaStanu_callback = Nothing : If cb IsNot Nothing Then cb.CallCallback()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each timer is unhooked and removed before its field is cleared; after this no change is
    ''' pending as far as CanChangeRealState is concerned.
    ''' </summary>
    Private Sub CzyscTimery()
        If Me.ZmianaStanu_timerTimeout IsNot Nothing Then
            RemoveHandler Me.ZmianaStanu_timerTimeout.MinalCzas, AddressOf Me.minalCzas_Timeout
            Me.Sheet.Engine.Timer.Usun(Me.ZmianaStanu_timerTimeout) : Me.ZmianaStanu_timerTimeout = Nothing
        End If
        If Me.ZmianaStanu_timerWylacz IsNot Nothing Then
            RemoveHandler Me.ZmianaStanu_timerWylacz.MinalCzas, AddressOf Me.minalCzas_Wylaczenie
            Me.Sheet.Engine.Timer.Usun(Me.ZmianaStanu_timerWylacz) : Me.ZmianaStanu_timerWylacz = Nothing
        End If
    End Sub
#End Region

#Region "Rysowanie"
    ''' <summary>
    ''' Draws the device as a rectangle in one strip of the cell with its key name at the top left
    ''' and its name at the bottom left.
    ''' </summary>
    Public Overrides Sub HandleOnDraw(ByVal par As Sheet_DrawParam, ByVal wnetrze As Rectangle, ByVal KeyName As String)
        If (Me.IsDeviceOnTrack) Then MyBase.HandleOnDraw(par, wnetrze, KeyName)
        Dim p0, p1 As Point
        ' Example with a 40x40 cell at the origin and HalfLineWidth 2: HorizontalTop gives p0
        ' (2,2) and p1 (38,18); HorizontalCenter moves both down by 10; VerticalLeft gives p0
        ' (2,2) and p1 (18,38).
        Select Case Me.Position
            Case Positions.HorizontalTop
                p0 = New Point(wnetrze.Left + par.HalfLineWidth, wnetrze.Top + par.HalfLineWidth)
                p1 = New Point(wnetrze.Right - par.HalfLineWidth, wnetrze.Top + wnetrze.Height \ 2 - par.HalfLineWidth)
            Case Positions.HorizontalCenter
                p0 = New Point(wnetrze.Left + par.HalfLineWidth, wnetrze.Top + par.HalfLineWidth + wnetrze.Height \ 4)
                p1 = New Point(wnetrze.Right - par.HalfLineWidth, wnetrze.Top + wnetrze.Height \ 2 - par.HalfLineWidth + wnetrze.Height \ 4)
            Case Positions.HorizontalBottom
                p0 = New Point(wnetrze.Left + par.HalfLineWidth, wnetrze.Bottom - wnetrze.Height \ 2 + par.HalfLineWidth)
                p1 = New Point(wnetrze.Right - par.HalfLineWidth, wnetrze.Bottom - par.HalfLineWidth)
            Case Positions.VerticalLeft
                p0 = New Point(wnetrze.Left + par.HalfLineWidth, wnetrze.Top + par.HalfLineWidth)
                p1 = New Point(wnetrze.Left + wnetrze.Width \ 2 - par.HalfLineWidth, wnetrze.Bottom - par.HalfLineWidth)
            Case Positions.VerticalCenter
                p0 = New Point(wnetrze.Left + par.HalfLineWidth + wnetrze.Width \ 4, wnetrze.Top + par.HalfLineWidth)
                p1 = New Point(wnetrze.Left + wnetrze.Width \ 2 - par.HalfLineWidth + wnetrze.Width \ 4, wnetrze.Bottom - par.HalfLineWidth)
            ' Covers VerticalRight and any other value, using the right half of the cell.
            Case Else
                p0 = New Point(wnetrze.Right - wnetrze.Width \ 2 + par.HalfLineWidth, wnetrze.Top + par.HalfLineWidth)
                p1 = New Point(wnetrze.Right - par.HalfLineWidth, wnetrze.Bottom - par.HalfLineWidth)
        End Select
        ' Pulled in by one pixel so the outline stays inside the cell; the four corners are then
        ' built from p0 and p1.
        p1 = New Point(p1.X - 1, p1.Y - 1)
        Dim p(3) As Point
        p(0) = p0 : p(1) = New Point(p1.X, p0.Y) : p(2) = p1 : p(3) = New Point(p0.X, p1.Y)

        ' Outline follows the logical state and fill the real state, so with default colours a
        ' pending switch-on shows a yellow outline around a white fill until the hardware
        ' confirms.
        Dim pne As New System.Drawing.Pen(If(Me.Status2 = Statuses.StatusOn, Me.ColorOn, System.Drawing.Color.Black), CSng(par.HalfLineWidth))
        Dim br As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(If(Me.RealStatus = Statuses.StatusOff, Me.ColorOff, Me.ColorOn))
        par.g.FillPolygon(br, p)
        par.g.DrawPolygon(pne, p)
        ' A width-0 pen draws a one-pixel black border over the coloured outline.
        Dim pneB As New System.Drawing.Pen(System.Drawing.Color.Black, 0)
        par.g.DrawPolygon(pneB, p)
        pneB.Dispose() : pne.Dispose() : br.Dispose()

        ' Example: sheet font size 10 at 150 percent gives a size of 15.
        Dim fo As Font = New Font("Arial", CSng(par.FontSize) * CSng(Me.FontSizePercent) / 100)
        br = New System.Drawing.SolidBrush(Color.Black)
        If KeyName IsNot Nothing Then
            par.g.DrawString(KeyName, fo, br, New PointF(CSng(wnetrze.X), CSng(wnetrze.Y)))
        End If
        par.g.DrawString(Me.Name, fo, br, New PointF(CSng(wnetrze.X), CSng(wnetrze.Y + wnetrze.Height - fo.Height)))
        br.Dispose() : fo.Dispose()
    End Sub
#End Region

#Region "Types & DCC types"
    Public Structure Typy_Item
        Public Typ As Types
        Public Nazwa As String
        Public Overrides Function ToString() As String
            Return Nazwa
        End Function
    End Structure

    ''' <summary>
    ''' Any type without a resource text is shown as "?".
    ''' </summary>
    Public Shared Function Typy_Opis(ByVal t As Types) As String
        Select Case t
            Case Types.OnOff : Return My.Resources.PlanszaUrzadzenie_BindType
            Case Else : Return "?"
        End Select
    End Function

    ''' <summary>
    ''' Returns one entry per supported type; only OnOff is supported.
    ''' </summary>
    Public Shared Function Typy_Lista() As Typy_Item()   'Obsługiwane typy
        Dim tab(0) As Typy_Item
        tab(0).Typ = Types.OnOff : tab(0).Nazwa = Typy_Opis(tab(0).Typ)
        Return tab
    End Function

    Public Structure RodzajeDCC_Item : Public Rodzaj As RodzajeDCC : Public Nazwa As String  'Kontener na listę
        Public Overrides Function ToString() As String
            Return Nazwa
        End Function
    End Structure
    ''' <summary>
    ''' Any kind without a resource text is shown as "?".
    ''' </summary>
    Public Shared Function RodzajeDCC_Opis(ByVal t As RodzajeDCC) As String
        Select Case t
            Case RodzajeDCC.Urzadzenie_Zwrotnica : Return My.Resources.DCCItemName_SwitchDecoder
            Case RodzajeDCC.Urzadzenie_DekAkc1 : Return My.Resources.DCCItemName_AccessoryDecoder
            Case RodzajeDCC.Urzadzenie_DekAkc1_FB : Return My.Resources.DCCItemName_AccessoryDecoderFeedback
            Case RodzajeDCC.Urzadzenie_DekAkc2 : Return My.Resources.DCCItemName_TwoAccessoryDecoders
            Case RodzajeDCC.Urzadzenie_DekAkc2_FB : Return My.Resources.DCCItemname_TwoAccessoryDekoderAndFeedback
            Case Else : Return "?"
        End Select
    End Function
    ''' <summary>
    ''' Builds a new list on each call with the five kinds, switch decoder first.
    ''' </summary>
    Public Shared Function RodzajeDCC_Lista() As List(Of RodzajeDCC_Item)   'Obsługiwane typy
        Return New List(Of RodzajeDCC_Item)(New RodzajeDCC_Item() {New RodzajeDCC_Item With {.Rodzaj = RodzajeDCC.Urzadzenie_Zwrotnica, .Nazwa = RodzajeDCC_Opis(RodzajeDCC.Urzadzenie_Zwrotnica)}, _
                                            New RodzajeDCC_Item With {.Rodzaj = RodzajeDCC.Urzadzenie_DekAkc1, .Nazwa = RodzajeDCC_Opis(RodzajeDCC.Urzadzenie_DekAkc1)}, _
                                            New RodzajeDCC_Item With {.Rodzaj = RodzajeDCC.Urzadzenie_DekAkc1_FB, .Nazwa = RodzajeDCC_Opis(RodzajeDCC.Urzadzenie_DekAkc1_FB)}, _
                                            New RodzajeDCC_Item With {.Rodzaj = RodzajeDCC.Urzadzenie_DekAkc2, .Nazwa = RodzajeDCC_Opis(RodzajeDCC.Urzadzenie_DekAkc2)}, _
                                            New RodzajeDCC_Item With {.Rodzaj = RodzajeDCC.Urzadzenie_DekAkc2_FB, .Nazwa = RodzajeDCC_Opis(RodzajeDCC.Urzadzenie_DekAkc2_FB)}})
    End Function
    ''' <summary>
    ''' Drops the kinds for which no configured system offers a new element for any of their bind
    ''' kinds; with no systems configured the full list is returned.
    ''' </summary>
    Public Function RodzajeDCC_ListaFiltrowana() As List(Of RodzajeDCC_Item)   'Obsługiwane typy
        Dim Lst As List(Of RodzajeDCC_Item) = RodzajeDCC_Lista()
        If (Me.Engine.Systemy.Count > 0) Then             'It is only for initialize - detailed checks are made for each element
            ' Walks backwards so RemoveAt does not shift entries still to be checked.
            For idx As Int32 = Lst.Count - 1 To 0 Step -1
                Dim dccOK As Boolean = False
                Dim ld() As RodzajeWiezi_Item = RodzajeWiezi_Lista(Lst(idx).Rodzaj)
                If ld IsNot Nothing Then
                    For Each wi As RodzajeWiezi_Item In ld
                        For Each sys As SystemBaza In Me.Engine.Systemy
                            If sys.PodajListeNowychElementow(Me.GetDccItemType(0, CInt(wi.mRodzajWiezi))).Count > 0 Then dccOK = True : Exit For
                        Next
                        If dccOK Then Exit For
                    Next
                End If
                If (Not dccOK) Then Lst.RemoveAt(idx)
            Next
        End If
        Return Lst
    End Function
    ''' <summary>
    ''' Maps bind kinds to the system element type they need; start, stop and all _FB kinds need
    ''' feedback elements, and any other value returns the enum's default value.
    ''' </summary>
    Public Overrides Function GetDccItemType(ByVal NrPodelementu As Int32, ByVal RodzajWiezi As Int32) As SystemBaza.DccItemTypes
        Select Case CType(RodzajWiezi, RodzajeWiezi)
            Case RodzajeWiezi.UrzadzenieZwrotnica : Return SystemBaza.DccItemTypes.DekoderZwrotnicy
            Case RodzajeWiezi.UrzadzenieDekoder : Return SystemBaza.DccItemTypes.DekoderUrzadzen
            Case RodzajeWiezi.UrzadzenieDekoder1, RodzajeWiezi.UrzadzenieDekoder2 : Return SystemBaza.DccItemTypes.DekoderUrzadzen
            Case RodzajeWiezi.UrzadzenieDekoder_FB : Return SystemBaza.DccItemTypes.InformacjaZwrotna
            Case RodzajeWiezi.UrzadzenieDekoder1_FB, RodzajeWiezi.UrzadzenieDekoder2_FB : Return SystemBaza.DccItemTypes.InformacjaZwrotna
            Case RodzajeWiezi.UrzadzenieStart_FB : Return SystemBaza.DccItemTypes.InformacjaZwrotna
            Case RodzajeWiezi.UrzadzenieStop_FB : Return SystemBaza.DccItemTypes.InformacjaZwrotna
        End Select
    End Function

    Public Structure RodzajeWiezi_Item : Public mRodzajWiezi As RodzajeWiezi : Public mNazwa As String  'Kontener na listę
        Public Overrides Function ToString() As String
            Return mNazwa
        End Function
    End Structure
    ''' <summary>
    ''' Every kind offers start and stop feedback binds besides its decoder binds; an unknown kind
    ''' throws.
    ''' </summary>
    Public Shared Function RodzajeWiezi_Lista(ByVal r As RodzajeDCC) As RodzajeWiezi_Item()   'Obsługiwane typy
        Select Case r
            Case RodzajeDCC.Urzadzenie_Zwrotnica
                Dim tab(2) As RodzajeWiezi_Item
                tab(0).mRodzajWiezi = RodzajeWiezi.UrzadzenieZwrotnica : tab(0).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Decoder
                tab(1).mRodzajWiezi = RodzajeWiezi.UrzadzenieStart_FB : tab(1).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Start
                tab(2).mRodzajWiezi = RodzajeWiezi.UrzadzenieStop_FB : tab(2).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Stop
                Return tab
            Case RodzajeDCC.Urzadzenie_DekAkc1
                Dim tab(2) As RodzajeWiezi_Item
                tab(0).mRodzajWiezi = RodzajeWiezi.UrzadzenieDekoder : tab(0).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Decoder
                tab(1).mRodzajWiezi = RodzajeWiezi.UrzadzenieStart_FB : tab(1).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Start
                tab(2).mRodzajWiezi = RodzajeWiezi.UrzadzenieStop_FB : tab(2).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Stop
                Return tab
            Case RodzajeDCC.Urzadzenie_DekAkc1_FB
                Dim tab(3) As RodzajeWiezi_Item
                tab(0).mRodzajWiezi = RodzajeWiezi.UrzadzenieDekoder : tab(0).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Decoder
                tab(1).mRodzajWiezi = RodzajeWiezi.UrzadzenieDekoder_FB : tab(1).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Feedback
                tab(2).mRodzajWiezi = RodzajeWiezi.UrzadzenieStart_FB : tab(2).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Start
                tab(3).mRodzajWiezi = RodzajeWiezi.UrzadzenieStop_FB : tab(3).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Stop
                Return tab
            Case RodzajeDCC.Urzadzenie_DekAkc2
                Dim tab(3) As RodzajeWiezi_Item
                tab(0).mRodzajWiezi = RodzajeWiezi.UrzadzenieDekoder1 : tab(0).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_On
                tab(1).mRodzajWiezi = RodzajeWiezi.UrzadzenieDekoder2 : tab(1).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Off
                tab(2).mRodzajWiezi = RodzajeWiezi.UrzadzenieStart_FB : tab(2).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Start
                tab(3).mRodzajWiezi = RodzajeWiezi.UrzadzenieStop_FB : tab(3).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Stop
                Return tab
            Case RodzajeDCC.Urzadzenie_DekAkc2_FB
                Dim tab(5) As RodzajeWiezi_Item
                tab(0).mRodzajWiezi = RodzajeWiezi.UrzadzenieDekoder1 : tab(0).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_On
                tab(1).mRodzajWiezi = RodzajeWiezi.UrzadzenieDekoder1_FB : tab(1).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_On_FB
                tab(2).mRodzajWiezi = RodzajeWiezi.UrzadzenieDekoder2 : tab(2).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Off
                tab(3).mRodzajWiezi = RodzajeWiezi.UrzadzenieDekoder2_FB : tab(3).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Off_FB
                tab(4).mRodzajWiezi = RodzajeWiezi.UrzadzenieStart_FB : tab(4).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Start
                tab(5).mRodzajWiezi = RodzajeWiezi.UrzadzenieStop_FB : tab(5).mNazwa = My.Resources.PlanszaUrzadzenie_BindType_Stop
                Return tab
            Case Else : Throw New System.NotSupportedException("Internal error: Unknown DCC type: " & r.ToString)
        End Select
    End Function
    ''' <summary>
    ''' Looks the bind up among the kinds of the current DccType; a bind whose kind is not in that
    ''' list, for example after DccType changed, is named "???".
    ''' </summary>
    Public Overrides Function GetBindName(ByVal w As WiezSystemAPulpit) As String
        For Each i As RodzajeWiezi_Item In RodzajeWiezi_Lista(Me.DccType)
            If CInt(i.mRodzajWiezi) = w.BindType Then Return i.mNazwa
        Next
        Return "???"
    End Function
#End Region
End Class
