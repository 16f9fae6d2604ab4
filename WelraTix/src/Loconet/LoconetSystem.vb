' Connects the layout program to a LocoNet command station through RRAutoLib's LoconetService, and
' keeps port, baud rate and device type as serializable settings. Polacz starts the service, hooks
' RxPacketHandler and connects each element. Rozlacz undoes this and always ends with the system
' marked disconnected. Outgoing traffic goes through Send, which logs to the preview panel and
' attaches an OurPacketArg so that a reply or a send confirmation can fire an EndOfJobCallback.
' Received packets arrive on the service's worker thread and are queued in KolejkaGlowna.
' PrzetworzPakiety drains that queue on the main thread, where slot reports update trains, power
' packets update the status and input packets reach feedback elements.
Imports System.ComponentModel
Imports System.Text
Imports WelraTix.Loconet
Imports CydaRio
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports RRAutoLib.Loconet

Namespace Loconet
<Serializable()> _
Public Class LoconetSystem
    Inherits SystemBaza

    ''' <summary>
    ''' Owns the serial link; Port and Speed read and write it directly, so these settings have no
    ''' separate backing fields.
    ''' </summary>
    Private service As New RRAutoLib.Loconet.LoconetService()
    ''' <summary>
    ''' zzNoOfItems is kept last so its value equals the number of real device types and can size
    ''' the table in GetDeviceTypesAndSpeeds.
    ''' </summary>
    Public Enum DeviceTypes
        Unknown = 0
        LocoBuffer
        LocoBuffer_Intellibox
        MS100
        zzNoOfItems 'NoOfItems
    End Enum
    ''' <summary>
    ''' Pairs a device type with its default baud rate and display name; ToString returns the name
    ''' so a bound list shows the entry directly.
    ''' </summary>
    Public Class DeviceTypeAndSpeed
        Public DeviceType As DeviceTypes
        Public Speed As Integer
        Public Name As String
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class
    ''' <summary>
    ''' Builds a new table on every call, so a caller that changes an entry affects no other caller.
    ''' </summary>
    Public Shared Function GetDeviceTypesAndSpeeds() As DeviceTypeAndSpeed()
        ' VB array bounds are inclusive, so this allocates zzNoOfItems + 1 slots, indexes 0 to 4.
        Dim l(DeviceTypes.zzNoOfItems) As DeviceTypeAndSpeed
        ' Every slot gets an object first so the assignments below never touch Nothing; a slot not
        ' assigned below keeps Unknown, 0 and Nothing.
        For a As Integer = 0 To l.GetUpperBound(0)
            l(a) = New DeviceTypeAndSpeed
        Next
        l(0).DeviceType = DeviceTypes.Unknown
        l(0).Speed = 19200
        l(0).Name = My.Resources.Systemy_Loconet_Unknown
        l(1).DeviceType = DeviceTypes.LocoBuffer
        l(1).Speed = 57600
        l(1).Name = "LocoBuffer"
        l(2).DeviceType = DeviceTypes.LocoBuffer_Intellibox
        l(2).Speed = 19200
        l(2).Name = "Intellibox"
        l(3).DeviceType = DeviceTypes.MS100
        l(3).Speed = 16457
        l(3).Name = "MS100"
        Return l
    End Function
    ''' <summary>
    ''' Serialized on its own because, unlike port and speed, it is not held by the service.
    ''' </summary>
    Private m_DeviceType As DeviceTypes = DeviceTypes.Unknown
    Public Property DeviceType() As DeviceTypes
        Get
            Return m_DeviceType
        End Get
        Set(ByVal value As DeviceTypes)
            ' Only a real change does anything, so setting the same type again keeps a speed the
            ' user chose by hand.
            If value <> m_DeviceType Then
                m_DeviceType = value
                If value <> DeviceTypes.Unknown Then 'Ustaw domyślną prędkość
                    ' Picking a known type resets Speed to that type's default, e.g. LocoBuffer
                    ' gives 57600, and the Speed setter validates it and marks dirty as well;
                    ' choosing Unknown leaves the current speed.
                    Dim a() As DeviceTypeAndSpeed = GetDeviceTypesAndSpeeds()
                    For Each typik As DeviceTypeAndSpeed In a
                        If typik.DeviceType = value Then
                            Speed = typik.Speed
                            Exit For
                        End If
                    Next
                End If
                SetDirty()
            End If
        End Set
    End Property
    Public Property Port() As String
        Get
            ' Returns the ComPort enum name, the same text the setter matches, so the value
            ' survives a save and load.
            Return service.ComPort.ToString
        End Get
        Set(ByVal value As String)
            ' GetNames and GetValues list members in the same order, so index a pairs a name with
            ' its value, e.g. "Com1" selects ComPort.Com1; a name not in the enum throws and
            ' leaves the port unchanged.
            Dim values() As Integer = CType(System.Enum.GetValues(GetType(ComPort)), Integer())
            Dim names() As String = System.Enum.GetNames(GetType(ComPort))
            For a As Integer = 0 To names.GetUpperBound(0)
                If names(a) = value Then
                    service.ComPort = values(a)
                    SetDirty()
                    Exit Property
                End If
            Next
            Throw New ArgumentException("Wrong COM name!")
        End Set
    End Property
    Public Property Speed() As Integer
        Get
            Return service.BaudRate
        End Get
        Set(ByVal value As Integer)
            ' Checked against the numeric values of BaudRate, not their names; a number with no
            ' enum member throws ArgumentException and keeps the previous rate.
            Dim values() As Integer = CType(System.Enum.GetValues(GetType(BaudRate)), Integer())
            For a As Integer = 0 To values.GetUpperBound(0)
                If values(a) = value Then
                    service.BaudRate = values(a)
                    SetDirty()
                    Exit Property
                End If
            Next
            Throw New ArgumentException("Wrong BoundRate name!")
        End Set
    End Property
    ''' <summary>
    ''' Set by WlaczPodglad; while it is Nothing, DoPodgladu formats and writes nothing.
    ''' </summary>
    Friend mInfoSystem As PodgladInfo 'Panel informacji
    Private KolejkaGlowna As New Queue(Of RRAutoLib.Loconet.Packet)(10) 'Pakiety odebrane z LocoNet wstawiane do wątku głównego
    Public Sub New()
        MyBase.New("Loconet")
        ' Defaults go straight to the service, so a newly created system is not marked dirty.
        With service
            .ComPort = ComPort.Com1
            .BaudRate = BaudRate.bd57600
        End With
    End Sub
    ''' <summary>
    ''' Reads back the keys written by GetObjectData. DeviceType goes to the field so the setter's
    ''' default-speed lookup does not run; Port and Speed use their setters, so a stored value the
    ''' enums no longer contain throws and stops the load.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        Dim Wersja2 As Integer = info.GetInt32("Wersja2")
        m_DeviceType = info.GetInt32("DeviceType")
        Port = info.GetString("Port")
        Speed = info.GetInt32("Predkosc")
    End Sub
    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Key names here must match the deserialization constructor; the speed is stored under
        ' "Predkosc".
        MyBase.GetObjectData(info, context)
        info.AddValue("DeviceType", CInt(m_DeviceType))
        info.AddValue("Port", Port)
        info.AddValue("Predkosc", Speed)
        info.AddValue("Wersja2", CInt(1))
    End Sub
    Public Overrides Function Rodzaj() As String
        Return "Loconet"
    End Function
    ''' <summary>
    ''' Returns a one-item list holding a new, unattached element of the requested kind, or an empty
    ''' list for any other kind.
    ''' </summary>
    Public Overrides Function PodajListeNowychElementow(ByVal RodzajCzujki As DccItemTypes) As System.Collections.ArrayList
        Dim wynik As New ArrayList
        Select Case RodzajCzujki
            Case DccItemTypes.DekoderUrzadzen : wynik.Add(New DecoderAccessory)
            Case DccItemTypes.DekoderZwrotnicy : wynik.Add(New DecoderSwitch)
            Case DccItemTypes.InformacjaZwrotna : wynik.Add(New f)
        End Select
        Return wynik
    End Function
    Public Overrides Function PodajListePasujacychElementow(ByVal RodzajCzujki As DccItemTypes) As System.Collections.ArrayList
        Dim wynik As New ArrayList
        ' The first TypeOf test that matches decides, so each element is returned for at most one
        ' kind.
        For Each enkoder As SystemElementBaza In Elementy
            If TypeOf (enkoder) Is DecoderSwitch Then
                If RodzajCzujki = DccItemTypes.DekoderZwrotnicy Then wynik.Add(enkoder)
            ElseIf TypeOf (enkoder) Is DecoderAccessory Then
                If RodzajCzujki = DccItemTypes.DekoderUrzadzen Then wynik.Add(enkoder)
            ElseIf TypeOf (enkoder) Is f Then
                If RodzajCzujki = DccItemTypes.InformacjaZwrotna Then wynik.Add(enkoder)
            End If
        Next
        Return wynik
    End Function
    Public Overrides Sub WlaczPodglad(ByVal InfoSystem As PodgladInfo)
        mInfoSystem = InfoSystem
    End Sub
    'Połącz system
    Friend Overrides Sub Polacz()
        ' Packet handling and disconnect log through Engine, so a system without one cannot
        ' connect.
        If Engine Is Nothing Then Throw New NotSupportedException("Engine=nothing")

        ' Start reports failure as a returned exception rather than throwing; it is wrapped with
        ' the port and system name for the user.
        Dim blad As Exception = service.Start
        If blad IsNot Nothing Then Throw New ApplicationException( _
            String.Format(My.Resources.Systemy_Lenz_Connect_Err, Port, Nazwa), blad)
        ' Attached only after a successful start; Rozlacz removes it again.
        AddHandler service.RxPacketOnWorkerThread, AddressOf RxPacketHandler

        Try
            'Ustaw statusy
            m_Status_Tryb = DccEngine.PowerStatuses.Status_2PowerOff
            ' The status starts at power off until the station reports otherwise. In two passes,
            ' every connectable element is first reset to NoInit, then each NoInit one is
            ' connected and marked Inited, so after a failure part way through only the elements
            ' already connected are Inited and get disconnected.
            For Each kom As SystemElementBaza In Elementy
                If TypeOf (kom) Is IConnectDisconnect Then DirectCast(kom, IConnectDisconnect).Status = IConnectDisconnect.Statuses.NoInit
            Next
            For Each kom As SystemElementBaza In Elementy
                If TypeOf (kom) Is IConnectDisconnect Then
                    Dim xx As IConnectDisconnect = DirectCast(kom, IConnectDisconnect)
                    If xx.Status = IConnectDisconnect.Statuses.NoInit Then
                        xx.Polacz()
                        xx.Status = IConnectDisconnect.Statuses.Inited
                    End If
                End If
            Next
        Catch ex As Exception
            ' Stops the service and disconnects the elements already marked Inited before the
            ' original exception is rethrown.
            Rozlacz() 'A czy to trzeba?
            Throw
        End Try
    End Sub
    'Rozłącz system
    Friend Overrides Sub Rozlacz()
        Try
            ' Elements are disconnected only once; a second call on a disconnected system just
            ' stops the service again.
            If m_Status_Tryb <> DccEngine.PowerStatuses.Status_9Rozlaczony Then
                For Each kom As SystemElementBaza In Elementy
                    If TypeOf (kom) Is IConnectDisconnect Then
                        Dim xx As IConnectDisconnect = DirectCast(kom, IConnectDisconnect)
                        If xx.Status = IConnectDisconnect.Statuses.Inited Then
                            xx.Rozlacz()
                            xx.Status = IConnectDisconnect.Statuses.NoInit
                        End If
                    End If
                Next
                ' The emergency stop is sent while the service is still running, which is why it
                ' comes before Stop.
                If Engine.Parameters.ZatrzymajMakietePrzyWyjsciu AndAlso Status_Tryb = DccEngine.PowerStatuses.Status_0Normalny Then ZmienStatus(DccEngine.PowerStatuses.Status_1EmergencyStop)
            End If
        Catch ex As Exception
            Engine.Log_Exception(ex, Nazwa & ": ")
        End Try
        ' Each stage has its own Try, so a failing element still lets the service stop and the
        ' status reach Status_9Rozlaczony.
        Try
            service.Stop()
        Catch ex As Exception
            Engine.Log_Exception(ex, Nazwa & ": ")
        End Try
        RemoveHandler service.RxPacketOnWorkerThread, AddressOf RxPacketHandler
        ' Set last and unconditionally, overwriting any status ZmienStatus just set; Send callers
        ' and UpdateLoc_Driver check for this value.
        m_Status_Tryb = DccEngine.PowerStatuses.Status_9Rozlaczony
    End Sub
    'Zmiana trybu
    Friend Overrides Function ZmienStatus(ByVal nowy As DccEngine.PowerStatuses) As Boolean
        ' The status is set at once without waiting for the station, and a matching power packet
        ' in PrzetworzPakiety sets it again; only the three power states are accepted, and
        ' anything else, such as Status_9Rozlaczony, throws before anything is sent.
        If nowy = DccEngine.PowerStatuses.Status_0Normalny Then 'Włącz prąd
            Send(New PkSetPowerOn(), False)
        ElseIf nowy = DccEngine.PowerStatuses.Status_1EmergencyStop Then 'Stop awaryjny
            ' Emergency stop is the only one sent with Priority, so it goes through
            ' TxPriorityPacket instead of the normal queue.
            Send(New PkSetEmergStop(), True)
        ElseIf nowy = DccEngine.PowerStatuses.Status_2PowerOff Then 'Stop
            Send(New PkSetPowerOff(), False)
        Else
            Throw New NotSupportedException("Internal error: Unknown new status: " & CInt(nowy))
        End If
        m_Status_Tryb = nowy
        Return True
    End Function
    ''' <summary>
    ''' Tag carries arg, or Nothing, with the packet. For a packet that expects a response, the
    ''' callback is left to PrzetworzPakiety, which runs it for a received packet whose Tag holds an
    ''' OurPacketArg. For any other packet, it fires through CallBackOnRequest and
    ''' Send_PackegeSendHandler.
    ''' </summary>
    Friend Sub Send(ByVal p As RRAutoLib.Loconet.Packet, Optional ByVal Priority As Boolean = False, _
            Optional ByVal arg As OurPacketArg = Nothing)
        DoPodgladu(False, p)
        p.Tag = arg
        If Not p.NeedsPacketResponse Then
            If arg IsNot Nothing AndAlso arg.callback IsNot Nothing Then
                p.CallBackOnRequest = New RRAutoLib.Loconet.Packet.CallBack(AddressOf Send_PackegeSendHandler, Nothing)
            End If
        End If
        If Priority Then
            service.TxPriorityPacket(p)
        Else
            service.TxPacket(p)
        End If

    End Sub
    ''' <summary>
    ''' Runs the callback with no result and no exception; a Tag of any other type is ignored.
    ''' </summary>
    Private Sub Send_PackegeSendHandler(ByVal p As RRAutoLib.Loconet.Packet)
        If TypeOf p.Tag Is OurPacketArg Then
            Dim arg As OurPacketArg = p.Tag
            If arg.callback IsNot Nothing Then arg.callback.CallCallback()
        End If
        Return
    End Sub

    ''' <summary>
    ''' Runs on the service worker thread, so DoPodgladu is called from that thread too. Each packet
    ''' gets its own Post, but one PrzetworzPakiety run empties the whole queue, so later posts may
    ''' find it empty and return at once.
    ''' </summary>
    Private Sub RxPacketHandler(ByVal p As RRAutoLib.Loconet.Packet)
        DoPodgladu(True, p)
        ' The lock guards the queue against PrzetworzPakiety dequeuing on the main thread at the
        ' same moment.
        SyncLock KolejkaGlowna
            KolejkaGlowna.Enqueue(p)
        End SyncLock
        'Zmiana danych musi być zrobiona w wątku głównym
        Engine.SynchContx.Post(AddressOf PrzetworzPakiety, Nothing)
    End Sub
    Public Sub PrzetworzPakiety(ByVal d As Object)
        ' Each pass handles one packet, and the loop ends only when the queue is empty; the outer
        ' Try keeps one bad packet from stopping the rest.
        Do
        Try
            Dim p As Packet 'Pakiet do przetworzenia
            SyncLock KolejkaGlowna
                If KolejkaGlowna.Count = 0 Then
                    p = Nothing
                Else
                    p = KolejkaGlowna.Dequeue
                End If
            End SyncLock
            ' The lock is held only for the dequeue, so the worker thread can keep enqueuing while
            ' a packet is processed.
            If p Is Nothing Then Exit Sub
            'Zrób coś z pakietem
            Dim wyjatek As Exception = Nothing
            ' Nothing is ever assigned to it, so callbacks always receive Nothing as their result.
            Dim przekaz_tag As Object = Nothing
            Dim tag As OurPacketArg = Nothing
            If TypeOf p.Tag Is OurPacketArg Then tag = DirectCast(p.Tag, OurPacketArg)
            Try
                ' A LongAck does not throw here; its error is held in wyjatek and later passed to
                ' the caller's callback or logged.
                If TypeOf p Is PkLongAck Then
                    Dim pla = DirectCast(p, PkLongAck)
                    Select Case pla.Type
                        Case LongAckType.NoFreeSlot : wyjatek = New ApplicationException("NO FREE SLOTS!")
                        Case Else : wyjatek = New ApplicationException(pla.ParmsDesc)
                    End Select
                End If

                'Informacja o pojeździe
                If Not p.IsEchoe AndAlso TypeOf p Is PkLocoSlot Then
                    Dim pls As PkLocoSlot = p

                    ' Packets with IsEchoe set are skipped by the check above, so only received
                    ' slot data changes trains.
                    Dim nowaLokomotywa As Boolean = False 'Czy Loconet zajął nowy slot dla znanej lokomotywy
                    Dim Loc As Train = Nothing 'Lokomotywa
                    ' A tag with a train means this slot answers UpdateLoc_Driver's address
                    ' request, so that train is bound to the slot. Otherwise the slot is matched
                    ' against trains already bound: slot 0 never matches, and if several trains
                    ' hold the same slot the last one wins.
                    If tag IsNot Nothing AndAlso tag.loc IsNot Nothing Then
                        Loc = tag.loc
                        Loc.Loconet_Slot = pls.Slot 'Zapamiętaj slot
                        nowaLokomotywa = True
                    Else
                        For Each l As Train In Engine.Trains
                            If l.Loconet_Slot <> 0 AndAlso l.Loconet_Slot = pls.Slot Then Loc = l
                        Next
                    End If

                    If Loc IsNot Nothing Then
                        'Lokomotywa istnieje - Sprawdż co zmienić 
                        If pls.Activity <> SlotActivity.Free_Idle Then
                            ' Free_Idle slots leave the train untouched. Each difference found
                            ' sets a flag, so AfterTrainParamsChanged is told only what changed.
                            Dim zmiany As Train.SendChanges_Flags = 0 'Co trzeba poaktualizować
                            'Zabrana
                            Dim p_zabrana As Boolean = pls.Activity <> SlotActivity.Common_in_Use
                            ' Any activity other than Common_in_Use counts as taken.
                            If p_zabrana <> Loc.Zabrana Then
                                Loc.Zabrana = p_zabrana
                                zmiany = zmiany Or Train.SendChanges_Flags.Zabrana
                            End If
                            'SpeedTyp
                            Dim p_type As Train.SpeedStepsTypes = Loc.SpeedStepsType
                            ' Unlisted step codes keep the train's current type, and this mapping
                            ' never yields SpeedSteps27.
                            Select Case pls.SpeedSteps
                                Case SpeedSteps.S14, SpeedSteps.S14_Active : p_type = Train.SpeedStepsTypes.SpeedSteps14
                                Case SpeedSteps.S28, SpeedSteps.S28_Active3 : p_type = Train.SpeedStepsTypes.SpeedSteps28
                                Case SpeedSteps.S128, SpeedSteps.S128_supported : p_type = Train.SpeedStepsTypes.SpeedSteps128
                            End Select
                            If Loc.SpeedStepsType <> p_type Then
                                Loc.SpeedStepsType = p_type
                                zmiany = zmiany Or Train.SendChanges_Flags.Speed
                            End If
                            'Kierunek
                            Dim p_kier As Boolean = pls.Direction = LocoDirection.Forward
                            If p_kier <> Loc.DriveForward Then
                                Loc.DriveForward = p_kier
                                zmiany = zmiany Or Train.SendChanges_Flags.Direction
                            End If
                            'Prędkość
                            Dim p_speed As Integer = -1
                            Dim p_estop As Boolean = False
                            ' A raw slot speed of 1 means emergency stop. For 14 and 128 steps the
                            ' speed is the raw value minus 1, e.g. 5 gives 4. For 27 and 28 steps,
                            ' raw 0 to 3 give 0 and higher values lose 3, e.g. 10 gives 7. Any
                            ' other step type leaves p_speed at -1, and the speed is then not
                            ' updated.
                            Select Case Loc.SpeedStepsType
                                Case Train.SpeedStepsTypes.SpeedSteps14
                                    p_speed = pls.Speed
                                    If p_speed = 1 Then
                                        p_estop = True
                                    ElseIf p_speed > 1 Then
                                        p_speed -= 1
                                    End If
                                Case Train.SpeedStepsTypes.SpeedSteps27, Train.SpeedStepsTypes.SpeedSteps28
                                    p_speed = pls.Speed
                                    If p_speed = 1 Then
                                        p_estop = True
                                    Else
                                        p_speed = pls.Speed
                                        If p_speed < 4 Then
                                            p_speed = 0
                                        Else
                                            p_speed -= 3
                                        End If
                                    End If
                                Case Train.SpeedStepsTypes.SpeedSteps128
                                    p_speed = pls.Speed
                                    If p_speed = 1 Then
                                        p_estop = True
                                    ElseIf p_speed > 1 Then
                                        p_speed -= 1
                                    End If
                            End Select
                            If p_estop <> Loc.EmergencyStop Then
                                Loc.EmergencyStop = p_estop
                                zmiany = zmiany Or Train.SendChanges_Flags.EmergencyStop
                            End If
                            If p_speed <> -1 AndAlso p_speed <> Loc.Speed Then
                                Loc.Speed = p_speed
                                zmiany = zmiany Or Train.SendChanges_Flags.Speed
                            End If
                            'Funkcje
                            Dim functs As OnOffState() = pls.Functions0to4
                            For a7 As Integer = 0 To 4
                                ' One Func0to4 flag covers all five bits; each differing bit is
                                ' overwritten on the train.
                                If Loc.FunctionStatus(a7) <> (functs(a7) = OnOffState.ON) Then
                                    Loc.FunctionStatus(a7) = functs(a7) = OnOffState.ON
                                    zmiany = zmiany Or Train.SendChanges_Flags.Func0to4
                                End If
                            Next
                            ' Index 0 to 3 holds functions 5 to 8, as in SendLocChanges.
                            functs = pls.Functions5to8
                            For a7 As Integer = 5 To 8
                                If Loc.FunctionStatus(a7) <> (functs(a7 - 5) = OnOffState.ON) Then
                                    Loc.FunctionStatus(a7) = functs(a7 - 5) = OnOffState.ON
                                    zmiany = zmiany Or Train.SendChanges_Flags.Func5to8
                                End If
                            Next
                            'Wyślij informację
                            If zmiany <> 0 Then
                                ' Called only when something changed, with no client context
                                ' because the change came from the bus.
                                Loc.AfterTrainParamsChanged(Me, zmiany, Nothing)
                            End If
                            'Jeśli lokomotywa zajęła nowy slot, ustawiamy jej adres w centrali
                            If nowaLokomotywa Then
                                ' Sent only for a slot just allocated through UpdateLoc_Driver: a
                                ' move of the slot onto itself, then a status packet marking it
                                ' Common_in_Use with the train's step mode. Step types other than
                                ' 14 and 128 send SpeedSteps value 0.
                                Send(New PkSlotMove(Loc.Loconet_Slot, Loc.Loconet_Slot), False)
                                Dim spsts As SpeedSteps = 0
                                Select Case Loc.SpeedStepsType
                                    Case Train.SpeedStepsTypes.SpeedSteps14
                                        spsts = SpeedSteps.S14_Active
                                    Case Train.SpeedStepsTypes.SpeedSteps128
                                        spsts = SpeedSteps.S128_supported
                                End Select
                                Send(New PkStatus(Loc.Loconet_Slot, SlotActivity.Common_in_Use, ConsistType.No_Consist, spsts), False)
                            End If
                        End If
                    End If
                End If
                'Zmiana trybu
                If TypeOf (p) Is PkSetPowerOn Then
                    ' There is no IsEchoe check here, so any power packet that reaches the queue
                    ' updates the status, and AktualizujStatusTryb publishes it.
                    m_Status_Tryb = DccEngine.PowerStatuses.Status_0Normalny
                    AktualizujStatusTryb()
                ElseIf TypeOf (p) Is PkSetPowerOff Then
                    m_Status_Tryb = DccEngine.PowerStatuses.Status_2PowerOff
                    AktualizujStatusTryb()
                ElseIf TypeOf (p) Is PkSetEmergStop Then
                    m_Status_Tryb = DccEngine.PowerStatuses.Status_1EmergencyStop
                    AktualizujStatusTryb()
                ElseIf TypeOf (p) Is PkRdWrSlotData Then
                    ' Only slot 0 data is used for the track state: power off takes precedence
                    ' over pause, and power on without pause counts as normal.
                    Dim pwr As PkRdWrSlotData = p
                    If pwr.Slot = 0 Then
                        If Not pwr.TrackPowerIsOn Then
                            m_Status_Tryb = DccEngine.PowerStatuses.Status_2PowerOff
                            AktualizujStatusTryb()
                        ElseIf pwr.TrackIsPaused Then
                            m_Status_Tryb = DccEngine.PowerStatuses.Status_1EmergencyStop
                            AktualizujStatusTryb()
                        Else
                            m_Status_Tryb = DccEngine.PowerStatuses.Status_0Normalny
                            AktualizujStatusTryb()
                        End If
                    End If
                End If
                'Informacja zwrotna
                If TypeOf p Is PkInput Then
                    ' Every element with this address, feedback addressing and IFeedback gets the
                    ' state, so elements sharing an address are all notified.
                    Dim pin As PkInput = p
                    For Each Element As SystemElementBaza In Elementy
                        If Element.Adres = pin.Address AndAlso Element.RodzajAdresowania = SystemElementBaza.RodzajeAdresowania.InformacjaZwrotna AndAlso TypeOf (Element) Is IFeedback Then
                            DirectCast(Element, IFeedback).Feedback(pin.State)
                        End If
                    Next
                End If
                'Informacja zwrotna zwrotnic
                If TypeOf p Is PkSwitchInput Then
                    ' The same dispatch for switch reports, matching accessory-addressed elements
                    ' and passing them the whole packet.
                    Dim pin As PkSwitchInput = p
                    For Each Element As SystemElementBaza In Elementy
                        If Element.Adres = pin.Address AndAlso Element.RodzajAdresowania = SystemElementBaza.RodzajeAdresowania.Akcesoria AndAlso TypeOf (Element) Is ISwitchFeedback Then
                            DirectCast(Element, ISwitchFeedback).Feedback(pin)
                        End If
                    Next
                End If
            Catch ex As Exception
                ' Logged and swallowed, so the callback below still runs and the loop moves on to
                ' the next packet.
                Engine.Log_Exception(ex, Nazwa)
            End Try
            'Jak trzeba to przekaż sygnał zakończenia
            If tag IsNot Nothing AndAlso tag.callback IsNot Nothing Then
                ' The callback runs after all processing, so the caller sees the updated train and
                ' status; a LongAck reaches it as the exception.
                Dim callback As EndOfJobCallback = tag.callback
                If wyjatek Is Nothing Then
                    callback.CallCallback(przekaz_tag)
                Else
                    callback.CallCallback(przekaz_tag, wyjatek)
                End If
            ElseIf wyjatek IsNot Nothing Then 'Przypadkowy błąd
                ' With no callback waiting, a LongAck error is only logged.
                Engine.Log_Exception(wyjatek, Nazwa)
            End If
        Catch ex As Exception
            Engine.Log_Exception(ex, Nazwa)
        End Try
        Loop
    End Sub
    ''' <summary>
    ''' Travels in Packet.Tag: callback is signalled when the send or the reply is handled, and loc
    ''' lets a slot reply be bound to the requesting train.
    ''' </summary>
    Friend Class OurPacketArg
        Public callback As EndOfJobCallback
        Public loc As Train 'Używane w przypadku gdy loconet zaalokuje slot dla pojazdu, którego nie ma
        Public Sub New()

        End Sub
        Public Sub New(ByVal cb As EndOfJobCallback)
            callback = cb
        End Sub
    End Class
    Public Overrides Function IsLocSupported() As Boolean
        Return True
    End Function
    'Wysłanie wszystkich parametrów. Używane np, gdy zmieniamy wyświetlacz ręcznie z 27 na 128
    Protected Overrides Sub UpdateLoc_Driver(ByVal lok As Train, ByVal TylkoGdyZabrana As Boolean, ByVal Asynchronicznie As Boolean, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        'Zapytaj o slot
        If Status_Tryb <> DccEngine.PowerStatuses.Status_9Rozlaczony Then
            ' A disconnected system skips straight to the callback; with TylkoGdyZabrana set, a
            ' train not marked as taken is skipped the same way.
            If TylkoGdyZabrana AndAlso Not lok.Zabrana Then GoTo Done
            Dim p As New PkSetLocoAdr(lok.Address)
            Dim arg As New OurPacketArg
            ' Asynchronous calls reuse the caller's callback and return at once; synchronous ones
            ' get a private EndOfJobCallback to wait on.
            If Asynchronicznie Then
                arg.callback = callback
            Else
                arg.callback = New EndOfJobCallback
            End If
            ' Setting loc makes PrzetworzPakiety bind the slot in the reply to this train and then
            ' claim that slot.
            arg.loc = lok
            Me.Send(New PkSetLocoAdr(lok.Address), False, arg)
            If Asynchronicznie Then Return
            ' A failure reported through the callback, such as a LongAck, is thrown to the caller
            ' here. The answer is taken by PrzetworzPakiety, posted to the main thread, so on that
            ' thread it runs here while waiting; once called back, the wait gives the callback's
            ' own exception (or Nothing), else a new time-out one.
            Dim blad As Exception
            ' The wait is capped at 2000 ms and polled in 10 ms steps.
            Dim koniec As Date = Now.AddMilliseconds(2000)
            Do
                If Engine.IsMainThread Then PrzetworzPakiety(Nothing)
                blad = arg.callback.WaitForEndOfJob(10, Nazwa)
            Loop Until blad Is arg.callback.WasException OrElse Now > koniec
            If blad IsNot Nothing Then Throw blad
            Return
        End If
        'Jeśli rozłączony lub nie trzeba
Done:
        ' Completion is still signalled when nothing was sent, so a waiting caller is released.
        If callback IsNot Nothing Then callback.CallCallback()
    End Sub
    Private Class SendLocArg
        Public outbuff(16) As Byte
        Public outlen As Integer
        Public Desc As String
        Public send0 As Boolean
    End Class
    ''' <summary>
    ''' If the train has no slot, the address request first runs synchronously, so this call can
    ''' block for about two seconds and rethrows if that request fails. Each flag group becomes its
    ''' own packet, queued in this order: direction and functions 0 to 4, speed, functions 5 to 8,
    ''' functions 9 to 12.
    ''' </summary>
    Protected Overrides Sub SendLocChanges_Driver(ByVal lok As Train, ByVal flags As Train.SendChanges_Flags, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        Dim packety As New List(Of SendLocArg)
        If Status_Tryb <> DccEngine.PowerStatuses.Status_9Rozlaczony Then
            If lok.Loconet_Slot = 0 Then UpdateLoc_Driver(lok, False, False, Nothing, ServerCtx)
            'Kierunek i funkcje
            If (flags And (Train.SendChanges_Flags.Direction Or Train.SendChanges_Flags.Func0to4)) <> 0 Then
                Dim dir As LocoDirection 'Kierunek jazdy 
                Dim fn(4) As OnOffState 'Funkcje 0-4
                'Dir
                If lok.DriveForward Then dir = LocoDirection.Forward Else dir = LocoDirection.Reverse
                'Fn 0-4
                For n As Integer = 0 To 4
                    If lok.FunctionStatus(n) Then fn(n) = OnOffState.ON Else fn(n) = OnOffState.OFF
                Next
                Send(New PkSetSlotDirFunc(lok.Loconet_Slot, dir, fn), False)
            End If
            'Speed and estop
            If (flags And (Train.SendChanges_Flags.Speed Or Train.SendChanges_Flags.EmergencyStop)) <> 0 Then
                ' Emergency stop is sent as speed value 1, the same code that is decoded as
                ' emergency stop when a slot is read. A speed above 0 gets the offset the slot
                ' decode takes off: 3 for 27 and 28 steps, 1 otherwise.
                Dim predkosc As Byte = lok.Speed
                ' For example, speed 7 at 28 steps sends 10, which the slot decode turns back into
                ' 7; speed 4 at 128 steps sends 5.
                If predkosc > 0 Then predkosc += If(lok.SpeedStepsType = Train.SpeedStepsTypes.SpeedSteps27 OrElse lok.SpeedStepsType = Train.SpeedStepsTypes.SpeedSteps28, 3, 1)
                ' Applied after the offset so that emergency stop overrides any speed.
                If lok.EmergencyStop Then predkosc = 1
                Send(New PkSetSlotSpeed(lok.Loconet_Slot, predkosc, Nothing), False)
            End If
            'Fn 5-8
            If (flags And (Train.SendChanges_Flags.Func5to8)) <> 0 Then
                Dim fn(3) As OnOffState
                For n As Integer = 0 To 3
                    If lok.FunctionStatus(n + 5) Then fn(n) = OnOffState.ON Else fn(n) = OnOffState.OFF
                Next
                Send(New PkSetSlotFunc5to8(lok.Loconet_Slot, fn), False)
            End If

            'Fn 9-12
            If (flags And (Train.SendChanges_Flags.Func9to12)) <> 0 Then
                Dim fn(3) As OnOffState
                For n As Integer = 0 To 3
                    If lok.FunctionStatus(n + 9) Then fn(n) = OnOffState.ON Else fn(n) = OnOffState.OFF
                Next
                Send(New PkSetSlotFunc9to12(lok.Loconet_Slot, fn), False)
            End If

            ' Listeners are told about the change right after the packets are queued, without
            ' waiting for the station to answer.
            lok.AfterTrainParamsChanged(Me, flags, ServerCtx)
            If callback IsNot Nothing Then callback.CallCallback()
        End If
    End Sub
    Public Overrides Function Prog_DostepneTryby() As Integer
        Return 0
    End Function
    ''' <summary>
    ''' Formats one preview entry: a timestamp, a received or sent label, the description with its
    ''' parameters, and then the raw bytes on an indented second line.
    ''' </summary>
    Private Sub DoPodgladu(ByVal Przyjete As Boolean, ByVal p As Packet)
        ' Returns without formatting anything when no preview panel is attached.
        If mInfoSystem IsNot Nothing Then
            Dim s As New StringBuilder
            s.AppendFormat("{0:yyyy-MM-dd HH:mm:ss} ", Now())
            If Przyjete Then
                s.Append(My.Resources.Systemy_Lenz_ToLog_Received)
            Else
                s.Append(My.Resources.Systemy_Lenz_ToLog_Sent)
            End If
            s.Append(p.Description)
            s.Append(" (")
            s.Append(p.ParmsDesc)
            s.Append(")")
            s.AppendLine()
            s.Append("  ")
            s.Append(p.BytesToString(True))
            mInfoSystem.NoweInfo(Me, s.ToString)
        End If
    End Sub
End Class
End Namespace
