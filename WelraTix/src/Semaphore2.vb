' Models a track cell that shows one aspect chosen from a configurable list of multi-lamp aspects,
' drives the bound decoder outputs for its lamps and aspects, blinks lamps on an engine timer,
' draws itself and saves itself by binary serialization and XML. Every change of aspect, whether
' from a click, a UI command or the route-driven overload that matches current and next speeds,
' ends in SetSignal(Semaphore2Signal, ...). That overload forwards to the server in remote mode,
' or else switches outputs, updates m_CurrSignal, redraws and raises OnStateChange. m_CurrSignal,
' the lamps' m_IsOn flags, m_Timer and m_BlinkindNotEnded form the shared state, and BlinkingOff
' must run before the current aspect changes and BlinkingOn after it.
Imports System.Drawing
Imports System.Runtime.Serialization
Imports System.Xml
Imports CydaRio

<Serializable()> Public Class Semaphore2
    Inherits PlanszaTor
    Implements ISemaphore

    ''' <summary>
    ''' Used as a sentinel by the route-driven SetSignal: a requested maximum speed equal to this
    ''' value makes NoSpeedLimit aspects the first choice, and limit searches then compare against
    ''' 1000.
    ''' </summary>
    Public Const SPEED_NO_LIMITS As Int32 = 1000
    Public Const SPEED_SUBSTITUTE As Int32 = 2
    Public Const SPEED_SHUNTING As Int32 = 1
    ''' <summary>
    ''' Written to the ByRef NewMaxSpeed whenever the chosen aspect is a SignalStop aspect.
    ''' </summary>
    Public Const SPEED_STOP As Int32 = 0

#Region " Config "

    ''' <summary>
    ''' Created in each constructor with Me as owner, or read back by the deserializing constructor;
    ''' Lights and Signals both read through it. The order of Signals matters: NextSignal cycling,
    ''' GetSignals, GetSignalNo and the remote messages all use positions in this list.
    ''' </summary>
    Private m_Cfg As Semaphore2Cfg
    ''' <summary>
    ''' Decides which of Corner1a and Corner1b counts as the exit corner in CheckSemaphoreDirection,
    ''' and which end of the cell the picture is anchored to in HandleOnDraw.
    ''' </summary>
    Private m_DirectionBack As Boolean  'Kierunek semafora (False - standard, True - przeciwnie)

    Public ReadOnly Property Lights() As Semaphore2Light_List
        Get
            Return Cfg.Lights
        End Get
    End Property
    Public ReadOnly Property Signals() As Semaphore2Signal_List
        Get
            Return Cfg.Signals
        End Get
    End Property
    Public ReadOnly Property Cfg() As Semaphore2Cfg
        Get
            Return m_Cfg
        End Get
    End Property
    Public ReadOnly Property DirectionBack() As Boolean
        Get
            Return m_DirectionBack
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Switching mode once bindings exist is refused by DCCType, because GetListOfBindNames offers
    ''' different bind types in each mode.
    ''' </summary>
    Private m_DCCType As RodzajeDCC = RodzajeDCC.Mode_OnOff         'Rodzaj semafora pod DCC
    Public Enum RodzajeDCC
        Mode_OnOff = 0
        Mode_Togle = 1
    End Enum
    ''' <summary>
    ''' With Bind_OnOff an output follows the lamp or aspect directly. In toggle mode each lamp gets
    ''' a Bind_On and a Bind_Off binding, and when the item turns on Bind_On outputs receive 1 and
    ''' Bind_Off outputs receive 0, with the reverse when it turns off.
    ''' </summary>
    Public Enum BindTypes As Int32
        Bind_OnOff = 1
        Bind_On = 10
        Bind_Off = 11
    End Enum
    ''' <summary>
    ''' Pairs a DCC mode with its display text; ToString returns the text so list controls show the
    ''' name.
    ''' </summary>
    Public Structure RodzajeDCC_Item
        Property Rodzaj() As RodzajeDCC
        Property Nazwa() As String

        Public Overrides Function ToString() As String
            Return Nazwa
        End Function
    End Structure
    ''' <summary>
    ''' Returns the localized name of a mode; any value outside the two members gives "?".
    ''' </summary>
    Public Shared Function RodzajeDCC_Opis(ByVal t As RodzajeDCC) As String
        Select Case t
            Case RodzajeDCC.Mode_OnOff : Return My.Resources.Semaphore2_Mode_OnOff
            Case RodzajeDCC.Mode_Togle : Return My.Resources.Semaphore2_Mode_Toggle
            Case Else : Return "?"
        End Select
    End Function
    ''' <summary>
    ''' Builds the choice list in the order Mode_OnOff, Mode_Togle, each with its text from
    ''' RodzajeDCC_Opis.
    ''' </summary>
    Public Shared Function RodzajeDCC_Lista() As RodzajeDCC_Item()
        Dim l As New List(Of RodzajeDCC_Item)
        Dim i As New RodzajeDCC_Item
        i.Rodzaj = RodzajeDCC.Mode_OnOff
        i.Nazwa = RodzajeDCC_Opis(i.Rodzaj)
        l.Add(i)
        i = New RodzajeDCC_Item
        i.Rodzaj = RodzajeDCC.Mode_Togle
        i.Nazwa = RodzajeDCC_Opis(i.Rodzaj)
        l.Add(i)
        RodzajeDCC_Lista = l.ToArray()
    End Function

    Public Property DCCType() As RodzajeDCC
        Get
            Return m_DCCType
        End Get
        Set(ByVal value As RodzajeDCC)
            ' Setting the value it already has does nothing; a real change with any entry in
            ' BindList throws ApplicationException, otherwise the mode is stored and the cell
            ' marked dirty.
            If m_DCCType <> value Then
                If BindList.Count <> 0 Then
                    Throw New ApplicationException(My.Resources.Semaphore2_SystemDCC_CantChange)
                End If
                m_DCCType = value
                SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A value of 1 selects the original picture with a white frame and a black block beneath it;
    ''' any other value makes HandleOnDraw use the DrawLightV2 layout.
    ''' </summary>
    Private m_LookVersion As Int32 = 1
    Public Property LookVersion() As Int32
        Get
            Return m_LookVersion
        End Get
        Set(ByVal value As Int32)
            If m_LookVersion <> value Then
                m_LookVersion = value
                SetDirty()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Boolean view of LookVersion: reads True for any value other than 1 (so 3 also reads True),
    ''' and writes 2 for True and 1 for False.
    ''' </summary>
    Public Property LookVersionV2() As Boolean
        Get
            Return (m_LookVersion <> 1)
        End Get
        Set(ByVal value As Boolean)
            Dim l As Int32 = If(value, 2, 1)
            If m_LookVersion <> l Then
                m_LookVersion = l
                SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gives the index of the active aspect in Signals, or 0 when no aspect is active or it is not
    ''' in the list, so "no aspect" and "first aspect" return the same number.
    ''' </summary>
    Public Function GetSignalNo() As Int32 Implements ISemaphore.GetSignalNo
        Dim i As Int32 = Signals.IndexOf(CurrSignal)
        If i >= 0 Then
            Return i
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Nothing until an aspect is set. Only the SetSignal overload taking a Semaphore2Signal
    ''' assigns it, always after the outputs were switched, and the deserializing constructor does
    ''' not restore it.
    ''' </summary>
    Friend m_CurrSignal As Semaphore2Signal         'Aktywny sygnał
    Public ReadOnly Property CurrSignal() As Semaphore2Signal
        Get
            Return m_CurrSignal
        End Get
    End Property

    Private Const VERSION As Int32 = 2

    ''' <summary>
    ''' Takes the corners from the track t and only the direction from wzorzec; the configuration is
    ''' created anew rather than copied, and DCC mode and look version keep their defaults of
    ''' Mode_OnOff and 1.
    ''' </summary>
    Public Sub New(ByVal t As PlanszaTor, ByVal wzorzec As Semaphore2)
        MyBase.New(t.Corner1a, t.Corner1b)
        m_Cfg = New Semaphore2Cfg(Me)
        m_DirectionBack = wzorzec.m_DirectionBack
    End Sub

    ''' <summary>
    ''' The direction is stored before the configuration is created, so Semaphore2Cfg sees the final
    ''' direction if it reads it.
    ''' </summary>
    Public Sub New(ByVal rogPoczatek As Corners, ByVal rogKoniec As Corners, ByVal SemaforWTyl As Boolean, ByVal LookVersion As Int32)
        MyBase.New(rogPoczatek, rogKoniec)
        m_DirectionBack = SemaforWTyl
        m_Cfg = New Semaphore2Cfg(Me)
        m_LookVersion = LookVersion
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)

        ' Keys read here must match those written by GetObjectData.
        m_Cfg = DirectCast(info.GetValue("Cfg", GetType(Semaphore2Cfg)), Semaphore2Cfg)

        ' "Wersja3" gates optional keys: only streams with version 2 or higher carry
        ' "LookVersion", and older ones fall back to look 1.
        Dim w As Int32 = info.GetInt32("Wersja3")

        ' Any nonzero value counts as facing backwards.
        m_DirectionBack = info.GetInt32("WTyl") <> 0
        m_DCCType = CType(info.GetInt32("RodzajDCC"), RodzajeDCC)
        If w >= 2 Then
            m_LookVersion = info.GetInt32("LookVersion")
        Else
            m_LookVersion = 1
        End If
    End Sub
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Writes exactly the keys the deserializing constructor reads; "Wersja3" is always 2 so
        ' the reader also finds "LookVersion". A new key needs a higher version here and a
        ' matching guard there.
        MyBase.GetObjectData(info, context)
        info.AddValue("WTyl", m_DirectionBack)
        info.AddValue("RodzajDCC", CInt(m_DCCType))

        info.AddValue("Cfg", m_Cfg, GetType(Semaphore2Cfg))

        info.AddValue("LookVersion", LookVersion)
        info.AddValue("Wersja3", 2)
    End Sub

    ''' <summary>
    ''' All attributes are written before Cfg.WriteToXML, because an XmlWriter accepts attributes on
    ''' an element only before its content. DirectionBack is written only when True and LookVersion
    ''' only when it differs from 1, so a reader has to treat missing attributes as False and 1.
    ''' </summary>
    Public Overrides Sub SaveToXML(ByVal x As XmlWriter)
        x.WriteStartElement("Semaphore2")
        SaveToXML_PlanszaTor(x)

        '-----------------------------------------------------------------
        Const ThisVersion As Int32 = 2
        x.WriteAttributeString("Version3", XmlConvert.ToString(ThisVersion))
        If DirectionBack Then
            x.WriteAttributeString("DirectionBack", XmlConvert.ToString(DirectionBack))
        End If
        ' The DCC mode is stored as its integer value, 0 or 1.
        x.WriteAttributeString("Type", XmlConvert.ToString(CInt(DCCType)))
        If LookVersion <> 1 Then x.WriteAttributeString("LookVersion", CStr(LookVersion))

        '-----------------------------------------------------------------
        Cfg.WriteToXML(x)

        x.WriteEndElement()
    End Sub

    Public Overrides Function ToString() As String
        Return My.Resources.PlanszaSemafor_ToString_Prefix & Name
    End Function

    ''' <summary>
    ''' The copy keeps corners, direction and look version, but the constructor gives it a fresh
    ''' configuration and the default DCC mode, so aspects, lamps and bindings are not carried over.
    ''' </summary>
    Public Overrides Function Clone() As CellBase
        'Tutaj, bo nie dla każdego typu CellBase
        Return New Semaphore2(Corner1a, Corner1b, m_DirectionBack, m_LookVersion)
    End Function

    Protected Overrides Function NazwaBazowa() As String
        Return My.Resources.PlanszaSemafor_Name_Default
    End Function

    Protected Overrides Function NumerujLiterowo() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Accepts only a plain track: no second corner pair, an odd Corner1a, and Corner1b exactly
    ''' four steps round an eight-step ring from Corner1a. As integers, 1 with 5 passes, 1 with 3
    ''' fails, and 7 with 3 passes since (7 + 4) mod 8 = 3.
    ''' </summary>
    Public Shared Function CzyTorDlaSemafora(ByVal t As PlanszaTor) As Boolean
        If t.Corner2a <> Corners.aaNon Then Return False
        If t.Corner1a Mod 2 <> 1 Then Return False
        If (CInt(t.Corner1a) + 4) Mod 8 <> CInt(t.Corner1b) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' A click ignores its coordinates and just advances to the next aspect in Signals.
    ''' </summary>
    Protected Overrides Sub ChangeStateFromUI_Direct(ByVal ClickX As Int32, ByVal ClickY As Int32, ByVal callback As EndOfJobCallback)
        If Engine IsNot Nothing Then Engine.CheckMainThread()
        SetSignal(ISemaphore.UISignalTypes.NextSignal, callback, 0)
    End Sub
    ''' <summary>
    ''' Refuses only when an error warning is showing and the caller did not ask to ignore errors;
    ''' the aspect-setting overload below passes True, so there it always gets Yes.
    ''' </summary>
    Public Overrides Function CanChangeState(ByVal IgnorujBlad As Boolean, ByVal NrZwrotnicy As Int32, ByVal ReservedByRoute As Route) As CanChangeState_Answer
        If Engine IsNot Nothing Then Engine.CheckMainThread()
        If Not IgnorujBlad AndAlso WarningShow = WarningTypes.JestBlad Then Return CanChangeState_Answer.CanNot_Error
        Return CanChangeState_Answer.Yes
    End Function


    ''' <summary>
    ''' Names come out in Signals order, so an index into this array is the same SignalNo that
    ''' SetSignal and GetSignalNo use.
    ''' </summary>
    Public Function GetSignals() As String() Implements ISemaphore.GetSignals
        Dim l As New List(Of String)
        For Each s As Semaphore2Signal In Cfg.Signals
            l.Add(s.FullName)
        Next
        Return l.ToArray()
    End Function

    ''' <summary>
    ''' Jeśli na semaforze obecny jest sygnał podanego typu, zwraca True
    ''' </summary>
    Public Function IsSignalPresent(ByVal signal As ISemaphore.SemaphoreSignalTypes) As Boolean Implements ISemaphore.IsSignalPresent
        For Each sig As Semaphore2Signal In Cfg.Signals
            If sig.ThisSignalType = signal Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' True when the exit corner is the one the semaphore faces: Corner1a normally, Corner1b when
    ''' DirectionBack is set.
    ''' </summary>
    Public Function CheckSemaphoreDirection(ByVal ExitCorner As Corners) As Boolean Implements ISemaphore.CheckSemaphoreDirection
        If DirectionBack Then
            Return (Corner1b = ExitCorner)
        Else
            Return (Corner1a = ExitCorner)
        End If
    End Function
    ''' <summary>
    ''' Picks an aspect in two filtering stages and then applies it. The first stage keeps aspects
    ''' whose own indication (ThisSignalType, ThisSignalSpeedLimit) fits CurrSignal and
    ''' CurrMaxSpeed; the second keeps, among those, aspects whose announcement of the next signal
    ''' (NextSignalType, NextSignalSpeedLimit) fits NextSignal and NextMaxSpeed. NewMaxSpeed comes
    ''' in from the caller and is only ever lowered. When nothing fits and DontChangeIfMissing is
    ''' True, nothing happens at all, and the callback is not called.
    ''' </summary>
    Public Sub SetSignal(ByVal CurrSignal As ISemaphore.UISignalTypes, ByVal CurrMaxSpeed As Int32, ByVal NextSignal As ISemaphore.UISignalTypes, ByVal NextMaxSpeed As Int32, ByRef NewMaxSpeed As Int32, ByVal callback As EndOfJobCallback, ByVal DontChangeIfMissing As Boolean) Implements ISemaphore.SetSignal

        Dim l As New List(Of Semaphore2Signal)
        ' Stop, shunting and substitute requests keep every aspect of the matching type, with no
        ' speed comparison.
        If CurrSignal = ISemaphore.UISignalTypes.Signal_Stop Then
            For Each sig As Semaphore2Signal In Cfg.Signals
                If sig.ThisSignalType = ISemaphore.SemaphoreSignalTypes.SignalStop Then
                    l.Add(sig)
                End If
            Next
        ElseIf CurrSignal = ISemaphore.UISignalTypes.Signal_Shunting Then
            For Each sig As Semaphore2Signal In Cfg.Signals
                If sig.ThisSignalType = ISemaphore.SemaphoreSignalTypes.Shunting Then
                    l.Add(sig)
                End If
            Next
        ElseIf CurrSignal = ISemaphore.UISignalTypes.Signal_Substitute Then
            For Each sig As Semaphore2Signal In Cfg.Signals
                If sig.ThisSignalType = ISemaphore.SemaphoreSignalTypes.Substitute Then
                    l.Add(sig)
                End If
            Next
        ElseIf CurrSignal = ISemaphore.UISignalTypes.Signal_Go Then

            ' An unlimited request prefers NoSpeedLimit aspects; the limit searches below run only
            ' if none exists.
            If CurrMaxSpeed = Semaphore2.SPEED_NO_LIMITS Then
                For Each sig As Semaphore2Signal In Cfg.Signals
                    If sig.ThisSignalType = ISemaphore.SemaphoreSignalTypes.NoSpeedLimit Then
                        l.Add(sig)
                    End If
                Next

            End If

            ' Keeps the highest limit that does not exceed CurrMaxSpeed, with ties all kept. For
            ' limits 40, 60 and 100 and CurrMaxSpeed 80, only the 60 aspects remain; with
            ' CurrMaxSpeed 1000 and no NoSpeedLimit aspect, the 100 aspects remain.
            If l.Count = 0 Then
                '-----Szukam najwyższego ograniczenia prędkości, nie większego niż obecne---'
                For Each sig As Semaphore2Signal In Cfg.Signals
                    If sig.ThisSignalType = ISemaphore.SemaphoreSignalTypes.SpeedLimit AndAlso sig.ThisSignalSpeedLimit <= CurrMaxSpeed Then
                        If l.Count = 0 Then
                            l.Add(sig)
                        Else
                            If sig.ThisSignalSpeedLimit = l(0).ThisSignalSpeedLimit Then
                                l.Add(sig)
                            ElseIf sig.ThisSignalSpeedLimit > l(0).ThisSignalSpeedLimit Then
                                l.Clear()
                                l.Add(sig)
                            End If
                        End If
                    End If
                Next
            End If
            '-----Szukam najniższego ograniczenia prędkości, nie mniejszego niż obecne---'
            If l.Count = 0 Then
                ' Used only when every limit exceeds the request: keeps the lowest one at or above
                ' it. For limits 40 and 60 and CurrMaxSpeed 30, the 40 aspects remain.
                For Each sig As Semaphore2Signal In Cfg.Signals
                    If sig.ThisSignalType = ISemaphore.SemaphoreSignalTypes.SpeedLimit AndAlso sig.ThisSignalSpeedLimit >= CurrMaxSpeed Then
                        If l.Count = 0 Then
                            l.Add(sig)
                        Else
                            If sig.ThisSignalSpeedLimit = l(0).ThisSignalSpeedLimit Then
                                l.Add(sig)
                            ElseIf sig.ThisSignalSpeedLimit < l(0).ThisSignalSpeedLimit Then
                                l.Clear()
                                l.Add(sig)
                            End If
                        End If
                    End If
                Next
            End If

            ' Last resort for a Go request: a NoSpeedLimit aspect even though a limit was asked
            ' for.
            If l.Count = 0 Then
                For Each sig As Semaphore2Signal In Cfg.Signals
                    If sig.ThisSignalType = ISemaphore.SemaphoreSignalTypes.NoSpeedLimit Then
                        l.Add(sig)
                    End If
                Next
            End If
        Else
            ' Any other request type, such as NextSignal or SynchOperation, is not valid for this
            ' overload.
            Throw New ArgumentException("Wrong CurrSignal parameter!")
        End If

        '--------------------------Na tej liście będą potencjalne sygnały po przejechaniu
        '                         obecny sygnał (CurrSignal) jest właściwy----------------------

        Dim listaPoPrzejechaniu As List(Of Semaphore2Signal) = l

        ' Second stage: filters only the survivors of the first stage, so an aspect must fit both
        ' the current and the next requirement.
        l = New List(Of Semaphore2Signal)
        If NextSignal = ISemaphore.UISignalTypes.Signal_Stop Then
            For Each sig As Semaphore2Signal In listaPoPrzejechaniu
                ' NextSignalType DoesntMatter means the aspect announces nothing about the next signal, so
                ' it fits any next state here.
                If sig.NextSignalType = ISemaphore.SemaphoreSignalTypes.SignalStop OrElse sig.NextSignalType = ISemaphore.SemaphoreSignalTypes.DoesntMatter Then
                    l.Add(sig)
                End If
            Next
        ElseIf NextSignal = ISemaphore.UISignalTypes.Signal_Shunting Then
            For Each sig As Semaphore2Signal In listaPoPrzejechaniu
                If sig.NextSignalType = ISemaphore.SemaphoreSignalTypes.Shunting OrElse sig.NextSignalType = ISemaphore.SemaphoreSignalTypes.DoesntMatter Then
                    l.Add(sig)
                End If
            Next
        ElseIf NextSignal = ISemaphore.UISignalTypes.Signal_Substitute Then
            For Each sig As Semaphore2Signal In listaPoPrzejechaniu
                If sig.NextSignalType = ISemaphore.SemaphoreSignalTypes.Substitute OrElse sig.NextSignalType = ISemaphore.SemaphoreSignalTypes.DoesntMatter Then
                    l.Add(sig)
                End If
            Next
        ElseIf NextSignal = ISemaphore.UISignalTypes.Signal_Go Then

            ' Same order as the first stage, but here DoesntMatter announcements also qualify for
            ' an unlimited next speed.
            If NextMaxSpeed = Semaphore2.SPEED_NO_LIMITS Then
                For Each sig As Semaphore2Signal In listaPoPrzejechaniu
                    If sig.NextSignalType = ISemaphore.SemaphoreSignalTypes.NoSpeedLimit OrElse sig.NextSignalType = ISemaphore.SemaphoreSignalTypes.DoesntMatter Then
                        l.Add(sig)
                    End If
                Next

            End If

            ' For NextMaxSpeed 60 and announcements of 40 and 100, the 40 aspects remain; with 80
            ' and 100 announced, this search finds nothing and the next one keeps the 80 aspects.
            If l.Count = 0 Then
                '-----Szukam najwyższego ograniczenia prędkości, nie większego niż obecne---'
                For Each sig As Semaphore2Signal In listaPoPrzejechaniu
                    ' Unlike the other branches, the two limit searches accept only an explicit
                    ' SpeedLimit announcement. DoesntMatter is accepted again in the final fallback.
                    If sig.NextSignalType = ISemaphore.SemaphoreSignalTypes.SpeedLimit AndAlso sig.NextSignalSpeedLimit <= NextMaxSpeed Then
                        If l.Count = 0 Then
                            l.Add(sig)
                        Else
                            If sig.NextSignalSpeedLimit = l(0).NextSignalSpeedLimit Then
                                l.Add(sig)
                            ElseIf sig.NextSignalSpeedLimit > l(0).NextSignalSpeedLimit Then
                                l.Clear()
                                l.Add(sig)
                            End If
                        End If
                    End If
                Next
            End If
            '-----Szukam najniższego ograniczenia prędkości, nie mniejszego niż obecne---'
            If l.Count = 0 Then
                For Each sig As Semaphore2Signal In listaPoPrzejechaniu
                    If sig.NextSignalType = ISemaphore.SemaphoreSignalTypes.SpeedLimit AndAlso sig.NextSignalSpeedLimit >= NextMaxSpeed Then
                        If l.Count = 0 Then
                            l.Add(sig)
                        Else
                            If sig.NextSignalSpeedLimit = l(0).NextSignalSpeedLimit Then
                                l.Add(sig)
                            ElseIf sig.NextSignalSpeedLimit < l(0).NextSignalSpeedLimit Then
                                l.Clear()
                                l.Add(sig)
                            End If
                        End If
                    End If
                Next
            End If

            ' Final fallback for the next signal, accepting aspects that announce no limit or
            ' nothing at all.
            If l.Count = 0 Then
                For Each sig As Semaphore2Signal In listaPoPrzejechaniu
                    If sig.NextSignalType = ISemaphore.SemaphoreSignalTypes.NoSpeedLimit OrElse sig.NextSignalType = ISemaphore.SemaphoreSignalTypes.DoesntMatter Then
                        l.Add(sig)
                    End If
                Next
            End If
        Else
            Throw New ArgumentException("Wrong CurrSignal parameter!")
        End If

        '--------------------------Na tej liście będą potencjalne sygnały następne (po przejechaniu semafora)

        Dim s As Semaphore2Signal = Nothing
        ' From the remaining candidates takes the one Semaphore2Signal.Compare ranks lowest; since
        ' only a strictly lower result replaces it, the first in configuration order wins ties.
        If l.Count > 0 Then
            s = Nothing
            For Each sig As Semaphore2Signal In l
                If s Is Nothing Then
                    s = sig
                Else
                    If sig.Compare(s) < 0 Then s = sig
                End If
            Next
        End If


        ' With no match and changes allowed, a warning with the four request values is logged and
        ' the Nothing passed on below turns the semaphore to its stop aspect.
        If s Is Nothing Then
            If Not DontChangeIfMissing Then Engine.Log.Send( _
                         String.Format(My.Resources.Semaphore2_NoSignals, Name) & " (" & CInt(CurrSignal) & ", " & CurrMaxSpeed & ", " & CInt(NextSignal) & ", " & NextMaxSpeed & ")", ILog.MessageType.Warning)
        Else
            ' A stop aspect sets the speed to 0, a speed-limit aspect caps it at its limit, and a
            ' positive SlowDownToSpeed caps it again. For NewMaxSpeed 100, a limit of 60 and
            ' SlowDownToSpeed 40, the result is 40; NoSpeedLimit aspects leave it untouched unless
            ' SlowDownToSpeed applies.
            Select Case s.ThisSignalType
                Case ISemaphore.SemaphoreSignalTypes.SignalStop : NewMaxSpeed = SPEED_STOP
                Case ISemaphore.SemaphoreSignalTypes.SpeedLimit : If NewMaxSpeed > s.ThisSignalSpeedLimit Then NewMaxSpeed = s.ThisSignalSpeedLimit
            End Select
            If s.SlowDownToSpeed > 0 AndAlso NewMaxSpeed > s.SlowDownToSpeed Then NewMaxSpeed = s.SlowDownToSpeed
        End If


        ' Applies the chosen aspect, or Nothing for stop, with no server context, so in remote
        ' mode it is forwarded to the server.
        If s IsNot Nothing OrElse Not DontChangeIfMissing Then
            SetSignal(s, callback, Nothing, False)
        End If
    End Sub


    ''' <summary>
    ''' Zmiana sygnału
    ''' </summary>
    Public Sub SetSignal(ByVal Signal As ISemaphore.UISignalTypes, ByVal callback As EndOfJobCallback, Optional ByVal SignalNo As Int32 = 0) Implements ISemaphore.SetSignal
        ' SwitchAllLightsOn goes straight to the applying overload with no aspect and the all-on
        ' flag, which bypasses both the stop lookup and the already-set check.
        If Signal = ISemaphore.UISignalTypes.SwitchAllLightsOn Then
            SetSignal(Nothing, callback, Nothing, False, True)
            Exit Sub
        End If

        Dim NewSignal As Semaphore2Signal = Nothing
        Dim SynchStanu As Boolean = False
        ' Go, Shunting and Substitute take the first aspect of the matching type in configuration
        ' order; when none exists NewSignal stays Nothing and falls through to the stop lookup
        ' below.
        Select Case Signal
            Case ISemaphore.UISignalTypes.Signal_Go
                For Each sig As Semaphore2Signal In Cfg.Signals
                    If sig.ThisSignalType = ISemaphore.SemaphoreSignalTypes.NoSpeedLimit Then
                        NewSignal = sig
                        Exit For
                    End If
                Next

            Case ISemaphore.UISignalTypes.Signal_Shunting
                For Each sig As Semaphore2Signal In Cfg.Signals
                    If sig.ThisSignalType = ISemaphore.SemaphoreSignalTypes.Shunting Then
                        NewSignal = sig
                        Exit For
                    End If
                Next

            Case ISemaphore.UISignalTypes.Signal_Substitute
                For Each sig As Semaphore2Signal In Cfg.Signals
                    If sig.ThisSignalType = ISemaphore.SemaphoreSignalTypes.Substitute Then
                        NewSignal = sig
                        Exit For
                    End If
                Next

            ' Slowly takes the highest speed-limit aspect, the first one among equals: limits 40,
            ' 60, 60 give the first 60.
            Case ISemaphore.UISignalTypes.Signal_Slowly
                For Each sig As Semaphore2Signal In Cfg.Signals
                    If sig.ThisSignalType = ISemaphore.SemaphoreSignalTypes.SpeedLimit Then
                        If NewSignal Is Nothing OrElse NewSignal.ThisSignalSpeedLimit < sig.ThisSignalSpeedLimit Then NewSignal = sig
                    End If
                Next

            ' Resends the current aspect with SynchStanu set, so outputs are rewritten even though
            ' nothing changed. With no current aspect it scans the list and stops at the first
            ' SignalStop aspect, or ends on the last aspect if there is none.
            Case ISemaphore.UISignalTypes.SynchOperation
                NewSignal = CurrSignal
                If NewSignal Is Nothing Then
                    For Each sig As Semaphore2Signal In Cfg.Signals
                        NewSignal = sig
                        If NewSignal.ThisSignalType = ISemaphore.SemaphoreSignalTypes.SignalStop Then Exit For
                    Next
                End If
                SynchStanu = True

            ' Advances by one and wraps: with three aspects, index 2 goes to 0. With no current
            ' aspect it starts from index 0 and moves to index 1. A current aspect no longer in
            ' the list gives IndexOf -1 and so index 0; an empty list leaves Nothing.
            Case ISemaphore.UISignalTypes.NextSignal
                NewSignal = CurrSignal
                If NewSignal Is Nothing AndAlso Cfg.Signals.Count > 0 Then NewSignal = Cfg.Signals(0)
                If NewSignal IsNot Nothing Then
                    Dim i As Int32 = Cfg.Signals.IndexOf(NewSignal)
                    i += 1
                    If i >= Cfg.Signals.Count Then i = 0
                    If i >= Cfg.Signals.Count Then
                        NewSignal = Nothing
                    Else
                        NewSignal = Cfg.Signals(i)
                    End If
                End If
            ' Rejects numbers outside 0 to Count - 1 before indexing.
            Case ISemaphore.UISignalTypes.SignalFromList
                If SignalNo < 0 OrElse SignalNo >= Cfg.Signals.Count Then Throw New ApplicationException("Wrong signal number: " & SignalNo)
                NewSignal = Cfg.Signals(SignalNo)

            Case ISemaphore.UISignalTypes.Signal_Stop
                NewSignal = Nothing
        End Select

        ' Nothing from any case above, including an explicit stop, resolves to the first
        ' SignalStop aspect.
        If NewSignal Is Nothing Then
            For Each sig As Semaphore2Signal In Cfg.Signals
                If sig.ThisSignalType = ISemaphore.SemaphoreSignalTypes.SignalStop Then
                    NewSignal = sig : Exit For
                End If
            Next
        End If
        ' Without a stop aspect every request except SynchOperation throws. SynchOperation only
        ' logs, calls the callback and raises OnStateChange, leaving outputs and m_CurrSignal
        ' untouched.
        If NewSignal Is Nothing Then
            If Signal <> ISemaphore.UISignalTypes.SynchOperation Then
                Throw New ApplicationException("Can't find STOP signal for: " & Name)
            Else
                If Cfg.Signals.Count = 0 Then
                    Engine.Log.Send("No signals on signal: " & Name, ILog.MessageType.Info)
                Else
                    Engine.Log.Send("No STOP signal on signal: " & Name, ILog.MessageType.Info)
                End If
                If callback IsNot Nothing Then callback.CallCallback()
                OnStateChange(Me, 0, Nothing, Nothing)
                Exit Sub
            End If
        End If

        ' No server context is passed, so in remote mode the request goes to the server instead of
        ' changing local state.
        SetSignal(NewSignal, callback, Nothing, SynchStanu, False)
    End Sub
    ''' <summary>
    ''' Selects by position in Signals and reports True whenever the inner call returns.
    ''' </summary>
    Public Function SetSignal(ByVal SignalNo As Int32, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx) As Boolean Implements ISemaphore.SetSignal
        SetSignal(Signals(SignalNo), callback, ServerCtx)
        Return True
    End Function

    ''' <summary>
    ''' Ustaw sygnał podany (tylko jeśli taki sygnał jest) NewSignal=Nothing, aby ustawić 'STOP'
    ''' </summary>
    Public Sub SetSignal(ByVal NewSignal As Semaphore2Signal, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx _
        , Optional ByVal SynchStanu As Boolean = False, Optional ByVal SwitchAllSignalsOn As Boolean = False)

        ' Outputs and lamp state may only be changed on the engine's main thread.
        If Engine IsNot Nothing Then Engine.CheckMainThread()
        ' The aspect has to belong to this semaphore's configuration, because its lamps are looked
        ' up in this BindList.
        If NewSignal IsNot Nothing AndAlso NewSignal.Semaphore2 IsNot Me Then Throw New ArgumentException("NewSignal from different Semaphore!")

        '------Jeśli nie synchroniczny, to sprawdz czy aby nie jest już ustawiony-------------
        If Not SynchStanu AndAlso Not SwitchAllSignalsOn AndAlso NewSignal Is CurrSignal Then
            ' Choosing the aspect already shown only completes the callback; there is no redraw
            ' and no OnStateChange. Synchronisation and all-on requests always go through.
            If callback IsNot Nothing Then callback.CallCallback()
            Return
        End If

        If CanChangeState(True, -1, Nothing) <> CellBase.CanChangeState_Answer.Yes Then _
                            Throw New ApplicationException(String.Format(My.Resources.PlanszaSemafor_Change_CantChange, ToString))
        ' Has to run while m_CurrSignal still holds the old aspect: it removes the timer and
        ' clears IsBlinking on that aspect's lamps, and doing it after the switch would leave the
        ' old lamps flagged as blinking.
        BlinkingOff()

        '-------------------------------
        If Engine IsNot Nothing AndAlso Engine.isRemoteMode Then
            '---Jeśli Zdalnie-----------------
            If ServerCtx Is Nothing OrElse Not ServerCtx.isFromRemoteServer Then
                ' A client sends the aspect index and its callback to the server and stops here;
                ' local state changes only when the server's answer arrives with a server context.
                Engine.RemoteClient_SendOperationToServer( _
                    New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Semaphore, Me, Signals.IndexOf(NewSignal), callback))
                Exit Sub
            Else
                '---Jeśli na serwerze -----------
                For Each L As Semaphore2Light In Lights : L.m_IsOn = False : Next
                ' Applying a change received from the server only updates the drawn lamp state; no
                ' decoder outputs are switched. NewSignal must not be Nothing here, since its
                ' Lights are read.
                For Each SL As Semaphore2Matrix In NewSignal.Lights
                    If SL.Action <> Semaphore2Matrix.Actions.LightOff Then SL.Light.m_IsOn = True
                Next
                m_CurrSignal = NewSignal
                WarningShow = WarningTypes.BrakBledu
                Redraw(Nothing)
                BlinkingOn()

                If callback IsNot Nothing Then callback.CallCallback()
                OnStateChange(Me, 0, Nothing, Nothing)
                Exit Sub
            End If
        End If
        '--------------------------------------------------------------------------------------

        If SwitchAllSignalsOn Then
            '----------officialy on (default)------------
            For Each w As WiezSystemAPulpit In BindList
                ' All-on mode puts every bound output, including those bound to aspects, into its
                ' on state: 1 for Bind_OnOff (the Case 1) and Bind_On, 0 for Bind_Off, skipping
                ' outputs already in that state. Neither m_CurrSignal nor the lamps' m_IsOn flags
                ' change here.
                Select Case w.BindType
                    Case 1
                        If w.ElementSystemu.Stan = 0 Then w.ElementSystemu.ZmianaStanu(1, True, w, Me, False, Nothing)
                    Case BindTypes.Bind_On
                        If w.ElementSystemu.Stan = 0 Then w.ElementSystemu.ZmianaStanu(1, True, w, Me, False, Nothing)
                    Case BindTypes.Bind_Off
                        If w.ElementSystemu.Stan <> 0 Then w.ElementSystemu.ZmianaStanu(0, True, w, Me, False, Nothing)
                End Select
            Next
            ' Feedback is requested only after all outputs were commanded.
            For Each w As WiezSystemAPulpit In BindList
                w.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, Nothing)
            Next

        Else
            '-------------Zmiana status on/off----------------

            If Not SynchStanu Then
                ' A normal change first drives every lamp-bound output to its off state and clears
                ' all drawn lamps, so lamps not used by the new aspect go dark.
                For Each w As WiezSystemAPulpit In BindList
                    If TypeOf w.Tag Is Semaphore2Light Then
                        Select Case w.BindType
                            Case 1 : w.ElementSystemu.ZmianaStanu(0, True, w, Me, False, Nothing)
                            Case BindTypes.Bind_On : w.ElementSystemu.ZmianaStanu(0, True, w, Me, False, Nothing)
                            Case BindTypes.Bind_Off : w.ElementSystemu.ZmianaStanu(1, True, w, Me, False, Nothing)
                        End Select
                    End If
                Next

                For Each L As Semaphore2Light In Cfg.Lights
                    L.m_IsOn = False
                Next

                For Each w As WiezSystemAPulpit In BindList
                    ' CurrSignal is still the previous aspect here, so this switches off outputs
                    ' bound to the old aspect before the new one is turned on.
                    If w.Tag Is CurrSignal Then
                        Select Case w.BindType
                            Case 1 : w.ElementSystemu.ZmianaStanu(0, True, w, Me, False, Nothing)
                            Case BindTypes.Bind_On : w.ElementSystemu.ZmianaStanu(0, True, w, Me, False, Nothing)
                            Case BindTypes.Bind_Off : w.ElementSystemu.ZmianaStanu(1, True, w, Me, False, Nothing)
                        End Select
                    End If
                Next
            End If

            '-------------------
            Dim HasFeedback As Boolean = False
            ' Nothing at this point means no stop aspect was found for a route request; every
            ' output then stays off and m_CurrSignal becomes Nothing.
            If NewSignal IsNot Nothing Then
                If SynchStanu Then
                    ' Synchronisation skips the blanket switch-off and instead sends the off
                    ' state, with the synch flag, to every binding not tagged with a lit lamp of
                    ' the new aspect; bindings tagged with aspects also get off here and the new
                    ' aspect's own binding is turned back on below.
                    For Each w As WiezSystemAPulpit In BindList
                        Dim ti As Int32 = 0
                        For Each L As Semaphore2Matrix In NewSignal.Lights
                            If L.Action <> Semaphore2Matrix.Actions.LightOff AndAlso w.Tag Is L.Light Then
                                ti = 1 : Exit For
                            End If
                        Next
                        If ti = 0 Then
                            Select Case w.BindType
                                Case 1 : w.ElementSystemu.ZmianaStanu(0, True, w, Me, SynchStanu, Nothing)
                                Case BindTypes.Bind_On : w.ElementSystemu.ZmianaStanu(0, True, w, Me, SynchStanu, Nothing)
                                Case BindTypes.Bind_Off : w.ElementSystemu.ZmianaStanu(1, True, w, Me, SynchStanu, Nothing)
                            End Select
                        End If
                    Next
                End If

                ' Every lamp whose action is not LightOff is turned on, blinking ones included, so
                ' a blinking lamp starts lit and DoBlink toggles it from there.
                For Each L As Semaphore2Matrix In NewSignal.Lights
                    If L.Action <> Semaphore2Matrix.Actions.LightOff Then
                        For Each w As WiezSystemAPulpit In BindList
                            If w.Tag Is L.Light Then
                                Select Case w.BindType
                                    Case 1 : w.ElementSystemu.ZmianaStanu(1, True, w, Me, SynchStanu, Nothing)
                                    Case BindTypes.Bind_On : w.ElementSystemu.ZmianaStanu(1, True, w, Me, SynchStanu, Nothing)
                                    Case BindTypes.Bind_Off : w.ElementSystemu.ZmianaStanu(0, True, w, Me, SynchStanu, Nothing)
                                End Select
                                HasFeedback = True
                            End If
                        Next
                        L.Light.m_IsOn = True
                    End If
                Next

                ' Outputs bound to the aspect itself, rather than to its lamps, are switched on as
                ' well.
                For Each w As WiezSystemAPulpit In BindList
                    If w.Tag Is NewSignal Then
                        Select Case w.BindType
                            Case 1 : w.ElementSystemu.ZmianaStanu(1, True, w, Me, SynchStanu, Nothing)
                            Case BindTypes.Bind_On : w.ElementSystemu.ZmianaStanu(1, True, w, Me, SynchStanu, Nothing)
                            Case BindTypes.Bind_Off : w.ElementSystemu.ZmianaStanu(0, True, w, Me, SynchStanu, Nothing)
                        End Select
                        HasFeedback = True
                    End If
                Next
            End If
            ' Feedback runs for every binding, but only if the new aspect commanded at least one
            ' output.
            If HasFeedback Then
                For Each w As WiezSystemAPulpit In BindList
                    w.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, Nothing)
                Next
            End If

            ' Updated only after the outputs, because the loops above rely on CurrSignal still
            ' being the old aspect.
            m_CurrSignal = NewSignal
        End If

        ' Common ending for local and all-on changes: clear the warning, redraw, start blinking
        ' for the current aspect, complete the callback and announce the state.
        WarningShow = WarningTypes.BrakBledu
        Redraw(Nothing)

        BlinkingOn()


        If callback IsNot Nothing Then callback.CallCallback()
        OnStateChange(Me, 0, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' After the base handling, the current aspect's index in Signals is sent to info clients along
    ''' with the server context.
    ''' </summary>
    Public Overrides Sub OnStateChange(ByVal caller As CellBase, ByVal NrPodelementu As Int32, ByVal ex As System.Exception, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        MyBase.OnStateChange(caller, NrPodelementu, ex, ServerCtx)
        If Engine IsNot Nothing Then Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage( _
            IRemoteClient.ClientToServerMessage.Operations.Semaphore, Me, Signals.IndexOf(CurrSignal), Nothing), ServerCtx)
    End Sub

#Region "Blink"

    ''' <summary>
    ''' The one registered blink entry, Nothing while no lamp blinks.
    ''' </summary>
    Private m_Timer As Timer.TimerWpis
    ''' <summary>
    ''' True while a decoder command from a blink step is still pending; DoBlink skips toggling
    ''' until DoBlinkind_Ended clears it, so slow decoders do not pile up commands.
    ''' </summary>
    Private m_BlinkindNotEnded As Boolean

    ''' <summary>
    ''' Stops blinking for the aspect currently in m_CurrSignal and resets the pending flag, so a
    ''' completion arriving later cannot stall the next blink.
    ''' </summary>
    Private Sub BlinkingOff()
        If m_Timer IsNot Nothing Then Engine.Timer.Usun(m_Timer) : m_Timer = Nothing
        If Engine IsNot Nothing AndAlso CurrSignal IsNot Nothing Then
            For Each L As Semaphore2Matrix In m_CurrSignal.Lights
                If L.Action = Semaphore2Matrix.Actions.LightBlinking Then L.Light.IsBlinking = False
            Next
        End If
        m_BlinkindNotEnded = False
    End Sub

    ''' <summary>
    ''' Flags the blinking lamps of the current aspect and registers a timer only if at least one
    ''' such lamp exists.
    ''' </summary>
    Private Sub BlinkingOn()
        Dim BlinkingV2ask As Boolean = False
        If Engine IsNot Nothing AndAlso CurrSignal IsNot Nothing Then
            For Each L As Semaphore2Matrix In m_CurrSignal.Lights
                If L.Action = Semaphore2Matrix.Actions.LightBlinking Then
                    L.Light.IsBlinking = True
                    BlinkingV2ask = True
                End If
            Next
        End If
        If BlinkingV2ask Then
            m_Timer = New Timer.TimerWpis(Timer.TimerWpis.FlagList.Normal, AddressOf DoBlink)
            BlinkingAdd(m_Timer)
        End If
    End Sub

    Private Sub BlinkingAdd(ByVal t As Timer.TimerWpis)
        ' Interval is one period of BlinkingHz in 100 ns ticks; 2 Hz gives 0.5 s = 5,000,000
        ' ticks. Each tick toggles the lamp once, so a full on-off cycle takes two intervals.
        ' Requires CurrSignal set and BlinkingHz greater than zero.
        Dim LTW As Long = CLng(1.0 / CurrSignal.BlinkingHz * 10000000) '1 tick = 100 ns -> 10^7 ticks per second
        Dim TW As New TimeSpan(LTW)
        Engine.Timer.Dodaj(t, TW)
    End Sub

    ''' <summary>
    ''' Each tick re-adds the entry through BlinkingAdd; a reported exception or a missing aspect
    ''' ends blinking because the entry is then not re-added.
    ''' </summary>
    Private Sub DoBlink(ByVal Wpis As Timer.TimerWpis, ByVal WasException As Exception)
        If WasException IsNot Nothing Then Exit Sub
        If Engine IsNot Nothing AndAlso CurrSignal IsNot Nothing Then
            If Not m_BlinkindNotEnded Then
                For Each L As Semaphore2Matrix In CurrSignal.Lights
                    If L.Action <> Semaphore2Matrix.Actions.LightBlinking Then Continue For

                    Dim BlinkiNewStan As Int32
                    ' Toggles the drawn state first; the decoder outputs below follow it.
                    If L.Light.IsOn Then
                        L.Light.m_IsOn = False
                        BlinkiNewStan = 0
                    Else
                        L.Light.m_IsOn = True
                        BlinkiNewStan = 1
                    End If


                    ' In remote mode, or with power above Status_3ServiceMode, only the drawn state toggles
                    ' and no decoder is commanded.
                    If Engine.isRemoteMode Then Continue For
                    ' In remote mode, or with power above Status_3ServiceMode, only the drawn
                    ' state toggles and no decoder is commanded.
                    If Engine.PowerStatus2 > DccEngine.PowerStatuses.Status_3ServiceMode Then Continue For

                    ' The pending flag is set before each call so that a completion arriving at
                    ' once inside ZmianaStanu clears it; Bind_Off outputs receive the inverted
                    ' state.
                    For Each w As WiezSystemAPulpit In BindList
                        If w.Tag IsNot L.Light Then Continue For
                        Select Case w.BindType
                            Case 1
                                m_BlinkindNotEnded = True : w.ElementSystemu.ZmianaStanu(BlinkiNewStan, True, w, Me, False, New EndOfJobCallback(Nothing, AddressOf DoBlinkind_Ended))
                            Case BindTypes.Bind_On
                                m_BlinkindNotEnded = True : w.ElementSystemu.ZmianaStanu(BlinkiNewStan, True, w, Me, False, New EndOfJobCallback(Nothing, AddressOf DoBlinkind_Ended))
                            Case BindTypes.Bind_Off
                                m_BlinkindNotEnded = True : w.ElementSystemu.ZmianaStanu(1 - BlinkiNewStan, True, w, Me, False, New EndOfJobCallback(Nothing, AddressOf DoBlinkind_Ended))
                        End Select
                    Next

                Next
                Redraw(Nothing)
            End If
            ' Re-armed even while a command is pending, so the tick after completion resumes
            ' toggling.
            BlinkingAdd(Wpis)
        End If
    End Sub
    ''' <summary>
    ''' Completion of a blink command lets the next tick toggle again.
    ''' </summary>
    Private Sub DoBlinkind_Ended(ByVal RetParam As Object, ByVal arg As EndOfJobCallback)
        m_BlinkindNotEnded = False
    End Sub

#End Region

    ''' <summary>
    ''' Draws the base track, then up to three lamp slots in one of two looks, then the name and,
    ''' when given, the key name. kon2 is the corner the picture hangs from: Corner1a normally,
    ''' which CheckSemaphoreDirection also treats as the exit, and Corner1b when facing back.
    ''' </summary>
    Public Overrides Sub HandleOnDraw(ByVal par As Sheet_DrawParam, ByVal wnetrze As Rectangle _
       , ByVal KeyName As String)

        MyBase.HandleOnDraw(par, wnetrze, KeyName)

        Dim kon1 As Corners
        Dim kon2 As Corners
        If Not m_DirectionBack Then
            kon1 = Corner1b
            kon2 = Corner1a
        Else
            kon1 = Corner1a
            kon2 = Corner1b
        End If


        ' Disposed together with the fonts and brush at the end of the method.
        Dim p As Pen = New Pen(Color.Black)

        ' Three drawing slots; slot i normally holds lamp i of Cfg.Lights when it is lit or
        ' blinking, otherwise Nothing, which is drawn as a dark lamp.
        Dim Lights(0 To 2) As Semaphore2Light
        For i As Int32 = 0 To Lights.GetUpperBound(0)
            Lights(i) = Nothing
        Next
        Dim q As Int32 = 0
        ' Lit lamps past the third go to the last slot if it is free, or else a lower empty slot
        ' is closed up by shifting and the lamp appended. With A, C, D, E lit out of five lamps, D
        ' shifts C down to give [A, C, D], and E finds no space and is not drawn.
        For Each L As Semaphore2Light In Cfg.Lights
            If L.IsOn Or L.IsBlinking Then
                If q <= Lights.GetUpperBound(0) Then
                    Lights(q) = L
                Else
                    If Lights(Lights.GetUpperBound(0)) Is Nothing Then
                        Lights(Lights.GetUpperBound(0)) = L
                    Else
                        For qq As Int32 = Lights.GetUpperBound(0) - 1 To 0 Step -1
                            If Lights(qq) Is Nothing Then
                                For i As Int32 = qq To Lights.GetUpperBound(0) - 1
                                    Lights(i) = Lights(i + 1)
                                Next
                                Lights(Lights.GetUpperBound(0)) = L
                                Exit For
                            End If
                        Next

                    End If
                End If
            End If
            q += 1
        Next
        'BUG: Ponizsza zamiana dziala tylko dla 2 elementow
        If Lights(0) Is Nothing AndAlso Lights(1) IsNot Nothing AndAlso Lights(2) IsNot Nothing Then
            ' With slots [Nothing, B, E] this gives [B, Nothing, E].
            Lights(0) = Lights(1)
            Lights(1) = Nothing
        End If

        '-----------------
        Dim x1 As Int32
        ' Positions are multiples of par.HalfLineWidth passed to Rog2Point relative to kon2; with
        ' more than two lamps the frame grows by 3 units to fit the third.
        Dim y1 As Int32
        If LookVersion = 1 Then
            Dim yAdd As Int32 = 0
            ' Me. reaches the configuration's lamp list, since the local array named Lights hides
            ' the property inside this method.
            If Me.Lights.Count > 2 Then
                yAdd = 3
            End If
            Dim pp(0 To 3) As Point
            'Ramka picto
            Rog2Point(kon2, wnetrze, x1, y1, -5 * par.HalfLineWidth, 1 * par.HalfLineWidth, True)
            pp(0).X = x1 : pp(0).Y = y1
            Rog2Point(kon2, wnetrze, x1, y1, -2 * par.HalfLineWidth, 1 * par.HalfLineWidth, True)
            pp(1).X = x1 : pp(1).Y = y1
            Rog2Point(kon2, wnetrze, x1, y1, -2 * par.HalfLineWidth, (7 + yAdd) * par.HalfLineWidth, True)
            pp(2).X = x1 : pp(2).Y = y1
            Rog2Point(kon2, wnetrze, x1, y1, -5 * par.HalfLineWidth, (7 + yAdd) * par.HalfLineWidth, True)
            pp(3).X = x1 : pp(3).Y = y1

            ' The frame is filled white, which is why DrawLight outlines rather than fills white
            ' lamps.
            par.g.FillPolygon(Brushes.White, pp)
            par.g.DrawPolygon(p, pp)


            'Lampki
            DrawLight(Lights(0), kon2, wnetrze, par, 3, 7)
            DrawLight(Lights(1), kon2, wnetrze, par, 9, 13)
            If Me.Lights.Count > 2 Then DrawLight(Lights(2), kon2, wnetrze, par, 15, 19)

            'Falka na plecy
            Rog2Point(kon2, wnetrze, x1, y1, -4 * par.HalfLineWidth, (7 + yAdd) * par.HalfLineWidth, True)
            pp(0).X = x1 : pp(0).Y = y1
            Rog2Point(kon2, wnetrze, x1, y1, -3 * par.HalfLineWidth, (7 + yAdd) * par.HalfLineWidth, True)
            pp(1).X = x1 : pp(1).Y = y1
            Rog2Point(kon2, wnetrze, x1, y1, -3 * par.HalfLineWidth, (9 + yAdd) * par.HalfLineWidth, True)
            pp(2).X = x1 : pp(2).Y = y1
            Rog2Point(kon2, wnetrze, x1, y1, -4 * par.HalfLineWidth, (9 + yAdd) * par.HalfLineWidth, True)
            pp(3).X = x1 : pp(3).Y = y1

            par.g.DrawPolygon(p, pp)
            par.g.FillPolygon(Brushes.Black, pp)           'Falka

        Else
            'Lampki
            DrawLightV2(Lights(0), kon2, wnetrze, par, 0, 4)
            DrawLightV2(Lights(1), kon2, wnetrze, par, 4, 8)
            If Me.Lights.Count > 2 Then DrawLightV2(Lights(2), kon2, wnetrze, par, 8, 12)
        End If


        ' Fonts and brush are created on each draw and disposed at the end; the key name uses two
        ' thirds of the font size and is skipped when that is below 5 points.
        Dim font As Font = New Font("Arial", par.FontSize)
        Dim fontS As Font = New Font("Arial", par.FontSize * 2 / 3)
        Dim brush As SolidBrush = New SolidBrush(Color.Black)

        Dim px1 As Int32 = 0
        Dim py1 As Int32 = 0
        Dim tx2 As Int32 = 0
        Dim ty2 As Int32 = 0
        Dim t As SizeF = par.g.MeasureString(Name, font)
        Dim tKeyName As SizeF = par.g.MeasureString(KeyName, fontS)
        ' Name and key name are placed by kon1 and direction. On a vertical track the name sits at
        ' the bottom and the key name at the top, on the left normally and right-aligned when
        ' facing back; otherwise the key name is right-aligned, at the top normally and at the
        ' bottom when facing back.
        If kon1 = Corners.Corner1_Top Or kon1 = Corners.Corner5_Bottom Then
            If Not DirectionBack Then
                px1 = wnetrze.X
                py1 = wnetrze.Y + wnetrze.Height - font.Height
                tx2 = wnetrze.X
                ty2 = wnetrze.Y

            Else
                px1 = CInt(wnetrze.X + wnetrze.Width - t.Width)
                py1 = CInt(wnetrze.Y + wnetrze.Height - font.Height)
                tx2 = CInt(wnetrze.X + wnetrze.Width - tKeyName.Width)
                ty2 = wnetrze.Y
            End If
        Else
            If Not DirectionBack Then
                px1 = wnetrze.X
                py1 = wnetrze.Y
                tx2 = CInt(wnetrze.X + wnetrze.Width - tKeyName.Width)
                ty2 = wnetrze.Y

            Else
                px1 = wnetrze.X
                py1 = CInt(wnetrze.Y + wnetrze.Height - font.Height)
                tx2 = CInt(wnetrze.X + wnetrze.Width - tKeyName.Width)
                ty2 = CInt(wnetrze.Y + wnetrze.Height - font.Height)
            End If
        End If

        If KeyName IsNot Nothing Then
            If fontS.Size >= 5 Then par.g.DrawString(KeyName, fontS, brush, tx2, ty2)
        End If
        par.g.DrawString(Name, font, brush, px1, py1)
        font.Dispose()
        fontS.Dispose()
        brush.Dispose()
        p.Dispose()
        '----------------------------------

    End Sub


    Private Sub DrawLight(ByVal k As Semaphore2Light, ByVal rkon As Corners, ByVal c As Rectangle, ByVal par As Sheet_DrawParam, ByVal bb As Int32, ByVal dd As Int32)
        Dim x1 As Int32
        Dim y1 As Int32
        Dim x2 As Int32
        Dim y2 As Int32
        ' Empty slots and lamps of type NormalLight are drawn round. Any other type is drawn as a
        ' rectangle in its colour whether it is lit or not.
        If k Is Nothing OrElse k.LightType = Semaphore2Light.LightTypes.NormalLight Then
            ' Offsets are halved with integer division. For HalfLineWidth 4, bb 3 and dd 7, the
            ' lamp spans 6 to 15 along the slot; the point pairs are then swapped so FromLTRB gets
            ' left below right and top below bottom.
            Rog2Point(rkon, c, x1, y1, (0 - 5 * par.HalfLineWidth) \ 2, bb * par.HalfLineWidth \ 2, True)
            Rog2Point(rkon, c, x2, y2, (0 - 9 * par.HalfLineWidth) \ 2 - 1, dd * par.HalfLineWidth \ 2 + 1, True)
            If x1 > x2 Then Dim tt As Int32 = x1 : x1 = x2 : x2 = tt
            If y1 > y2 Then Dim tt As Int32 = y1 : y1 = y2 : y2 = tt
            If k Is Nothing OrElse Not k.IsOn Then
                Dim d As Rectangle = Rectangle.FromLTRB(x1, y1, x2, y2)
                par.g.FillEllipse(Brushes.Black, d)
            Else
                ' A lit white, white-smoke or transparent lamp is only outlined, one pixel inside
                ' its box, because a fill in those colours would not show on the white frame.
                If ColorEq(k.Color, Color.White) OrElse ColorEq(k.Color, Color.WhiteSmoke) OrElse ColorEq(k.Color, Color.Transparent) Then
                    Dim d As Rectangle = Rectangle.FromLTRB(x1 + 1, y1 + 1, x2 - 1, y2 - 1)
                    par.g.DrawEllipse(Pens.Black, d)
                Else
                    Dim d As Rectangle = Rectangle.FromLTRB(x1, y1, x2, y2)
                    Using br As New SolidBrush(k.Color)
                        par.g.FillEllipse(br, d)
                    End Using
                End If
            End If

        Else
            ' Non-round lamp types get a rectangle inset by one unit at each end of the slot,
            ' filled in the lamp's colour whether lit or not.
            Rog2Point(rkon, c, x1, y1, (0 - 4 * par.HalfLineWidth) \ 2, (bb + 1) * par.HalfLineWidth \ 2, True)
            Rog2Point(rkon, c, x2, y2, (0 - 10 * par.HalfLineWidth) \ 2 - 1, (dd - 1) * par.HalfLineWidth \ 2 + 1, True)
            If x1 > x2 Then Dim tt As Int32 = x1 : x1 = x2 : x2 = tt
            If y1 > y2 Then Dim tt As Int32 = y1 : y1 = y2 : y2 = tt
            Dim d As Rectangle = Rectangle.FromLTRB(x1, y1, x2, y2)
            Using br As New SolidBrush(k.Color)
                par.g.FillRectangle(br, d)
            End Using
        End If
    End Sub
    Private Sub DrawLightV2(ByVal k As Semaphore2Light, ByVal rkon As Corners, ByVal c As Rectangle, ByVal par As Sheet_DrawParam, ByVal bb As Int32, ByVal dd As Int32)
        Dim x1 As Int32
        Dim y1 As Int32
        Dim x2 As Int32
        Dim y2 As Int32
        ' Same slot logic as DrawLight but on full HalfLineWidth units; a lit lamp is always
        ' filled in its colour and outlined in black, with no special case for white.
        If k Is Nothing OrElse k.LightType = Semaphore2Light.LightTypes.NormalLight Then
            Rog2Point(rkon, c, x1, y1, -1 * par.HalfLineWidth - 1, bb * par.HalfLineWidth - 1, True)
            Rog2Point(rkon, c, x2, y2, -5 * par.HalfLineWidth - 1, dd * par.HalfLineWidth, True)
            If x1 > x2 Then Dim tt As Int32 = x1 : x1 = x2 : x2 = tt
            If y1 > y2 Then Dim tt As Int32 = y1 : y1 = y2 : y2 = tt

            If k Is Nothing OrElse Not k.IsOn Then
                Dim d As Rectangle = Rectangle.FromLTRB(x1, y1, x2, y2)
                par.g.FillEllipse(Brushes.Black, d)
            Else
                Dim d As Rectangle = Rectangle.FromLTRB(x1, y1, x2, y2)
                Using br As New SolidBrush(k.Color)
                    par.g.FillEllipse(br, d)
                End Using
                par.g.DrawEllipse(Pens.Black, d)
            End If

        Else

            ' Rectangular lamps are inset by one unit at both slot ends and filled in their colour
            ' regardless of lit state.
            Rog2Point(rkon, c, x1, y1, -1 * par.HalfLineWidth - 1 - 1, (bb + 1) * par.HalfLineWidth, True)
            Rog2Point(rkon, c, x2, y2, -5 * par.HalfLineWidth - 1, (dd - 1) * par.HalfLineWidth + 1, True)
            If x1 > x2 Then Dim tt As Int32 = x1 : x1 = x2 : x2 = tt
            If y1 > y2 Then Dim tt As Int32 = y1 : y1 = y2 : y2 = tt
            Dim d As Rectangle = Rectangle.FromLTRB(x1, y1, x2, y2)
            Using br As New SolidBrush(k.Color)
                par.g.FillRectangle(br, d)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Compares ARGB channels only; Color equality also checks whether a colour is a named or known
    ''' colour, so Color.White would not equal the same channel values created with FromArgb.
    ''' </summary>
    Private Function ColorEq(ByVal c1 As Color, ByVal c2 As Color) As Boolean
        Return (c1.R = c2.R) AndAlso (c1.G = c2.G) AndAlso (c1.B = c2.B) AndAlso (c1.A = c2.A)
    End Function

    ''' <summary>
    ''' In on/off mode each lamp gets one Bind_OnOff entry; in toggle mode each lamp gets a Bind_Off
    ''' entry and then a Bind_On entry; every aspect gets one Bind_OnOff entry in either mode. Three
    ''' lamps and two aspects give 5 entries in on/off mode and 8 in toggle mode.
    ''' </summary>
    Public Overrides Function GetListOfBindNames() As System.Collections.Generic.List(Of BindNameWithType)
        Dim l As New List(Of BindNameWithType)
        If DCCType = RodzajeDCC.Mode_OnOff Then
            For Each lt As Semaphore2Light In Lights
                l.Add(New BindNameWithType(BindTypes.Bind_OnOff, lt.ToString, lt))
            Next
        Else
            For Each lt As Semaphore2Light In Lights
                l.Add(New BindNameWithType(BindTypes.Bind_Off, GetBindName2(lt, BindTypes.Bind_Off), lt))
                l.Add(New BindNameWithType(BindTypes.Bind_On, GetBindName2(lt, BindTypes.Bind_On), lt))
            Next
        End If
        For Each s As Semaphore2Signal In Signals
            l.Add(New BindNameWithType(BindTypes.Bind_OnOff, s.ToString, s))
        Next
        Return l
    End Function
    Public Overrides Function GetBindName(ByVal w As WiezSystemAPulpit) As String
        ' Returns "???" for a missing binding or tag and "??" for a tag that is neither a lamp nor
        ' an aspect.
        If w Is Nothing OrElse w.Tag Is Nothing Then Return "???"

        If TypeOf w.Tag Is Semaphore2Light Then
            Dim c As Semaphore2Light = DirectCast(w.Tag, Semaphore2Light)
            Return GetBindName2(c, CType(w.BindType, BindTypes))
        End If

        If TypeOf w.Tag Is Semaphore2Signal Then
            Dim c As Semaphore2Signal = DirectCast(w.Tag, Semaphore2Signal)
            Return GetBindName2(c, CType(w.BindType, BindTypes))
        End If
        Return "??"
    End Function
    ''' <summary>
    ''' Adds the localized on or off suffix for Bind_On and Bind_Off; any other type, Bind_OnOff
    ''' included, gives the bare name.
    ''' </summary>
    Public Function GetBindName2(ByVal l As Semaphore2Light, ByVal bt As BindTypes) As String
        Select Case bt
            Case BindTypes.Bind_On : Return l.Name & " " & My.Resources.Semaphore2_Mode_On_Sufix
            Case BindTypes.Bind_Off : Return l.Name & " " & My.Resources.Semaphore2_Mode_Off_Sufix
            Case Else : Return l.Name
        End Select
    End Function
    Public Function GetBindName2(ByVal l As Semaphore2Signal, ByVal bt As BindTypes) As String
        Select Case bt
            Case BindTypes.Bind_On : Return l.Name & " " & My.Resources.Semaphore2_Mode_On_Sufix
            Case BindTypes.Bind_Off : Return l.Name & " " & My.Resources.Semaphore2_Mode_Off_Sufix
            Case Else : Return l.Name
        End Select
    End Function

    ''' <summary>
    ''' Every sub-element and bind kind reports the same item type.
    ''' </summary>
    Public Overrides Function GetDccItemType(ByVal NrPodelementu As Int32, ByVal RodzajWiezi As Int32) As WelraTix.SystemBaza.DccItemTypes
        Return SystemBaza.DccItemTypes.DekoderUrzadzen
    End Function
End Class
