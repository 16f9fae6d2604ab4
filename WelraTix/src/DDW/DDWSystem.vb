' Drives a model railway command station over TCP using the SRCP text protocol, exposing
' locomotives, accessory decoders, feedback sensors, track power, programming and the layout clock
' to the engine. Connecting opens a command channel (KanalTcp) for request and reply pairs, then
' starts a thread (InfoClass) with a second connection in INFO mode. That thread queues each reply
' line, and PrzetworzPakiety later dispatches the lines on the engine's synchronisation context to
' locomotives, elements, power status and clock. The Obsluguje_* flags are shared by the whole
' class. They start from the constructor or stored data and are replaced by the server's
' DESCRIPTION reply during Polacz. The settings are stored through a versioned ISerializable
' implementation.
Imports System.Runtime.Serialization
Imports System.Net.Sockets
Imports System.Text

Namespace DDW
''' <summary>System obsługujący sterownie z komputera przez DDW</summary>
<Serializable()> Public Class DDWSystem
    Inherits SystemBaza
#Region "Properties"
    '*** Definicja pól ***
    Private m_AdresSerwera As String = "localhost"
    ''' <summary>
    ''' The string literal is converted to Integer 12345 by VB's implicit conversion.
    ''' </summary>
    Private m_Port As Integer = "12345"
    ''' <summary>Adres serewra. Domyślnie "localhost"</summary>
    Public Property AdresSerwera() As String
        Get
            Return m_AdresSerwera
        End Get
        Set(ByVal Value As String)
            If Not m_AdresSerwera = Value Then
                ' WeryfikujString throws before assignment, so a rejected value leaves the field
                ' and the dirty state unchanged.
                WeryfikujString(Value, False)
                m_AdresSerwera = Value
                SetDirty()
            End If
        End Set
    End Property
    ''' <summary>Port na jakim nasłuchuje serwer. Domyślnie 12345</summary>
    Public Property Port() As Integer
        Get
            Return m_Port
        End Get
        Set(ByVal Value As Integer)
            If Not m_Port = Value Then
                m_Port = Value
                SetDirty()
            End If
        End Set
    End Property
    ''' <summary>Czas w milisekundach, po jakim połączenie jest uznane za zerwane. Domyślnie 2000 ms.</summary>
    Public Property SerwerTimeout() As Integer
        Get
            Return m_SerwerTimeout
        End Get
        Set(ByVal Value As Integer)
            If Not m_SerwerTimeout = Value Then
                m_SerwerTimeout = Value
                SetDirty()
            End If
        End Set
    End Property
    Private m_SerwerTimeout As Integer = 2000
    ''' <summary>
    ''' Bus number placed in every command and compared against token 3 of replies, so a wrong value
    ''' makes all replies for this system be ignored.
    ''' </summary>
    Private m_NrPodsystemu As Integer = "2"
    ''' <summary>Domyślnie 2</summary>
    Public Property NrPodsystemu() As Integer
        Get
            Return m_NrPodsystemu
        End Get
        Set(ByVal Value As Integer)
            If Not m_NrPodsystemu = Value Then
                m_NrPodsystemu = Value
                SetDirty()
            End If
        End Set
    End Property
    Private m_Lok_Protokol As String = "N"
    ''' <summary>Domyślnie N</summary>
    ''' <remarks>Ustawienia TESTOWE nie są obsługiwane</remarks>
    Public Property Lok_Protokol() As String
        Get
            Return m_Lok_Protokol
        End Get
        Set(ByVal Value As String)
            If Not m_Lok_Protokol = Value Then
                WeryfikujString(Value, False)
                m_Lok_Protokol = Value
                SetDirty()
            End If
        End Set
    End Property
    Private m_Lok_ProtokolWersja As String = "1"
    ''' <summary>Domyślnie 1</summary>
    ''' <remarks>Ustawienia TESTOWE nie są obsługiwane</remarks>
    Public Property Lok_ProtokolWersja() As String
        Get
            Return m_Lok_ProtokolWersja
        End Get
        Set(ByVal Value As String)
            If Not m_Lok_ProtokolWersja = Value Then
                WeryfikujString(Value, False)
                m_Lok_ProtokolWersja = Value
                SetDirty()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Sent verbatim after "INIT &lt;bus&gt; FB" in Polacz, which is why spaces are allowed here.
    ''' </summary>
    Private m_FB_Parametry As String = "S88 LPT1 1"
    ''' <summary>Domyślnie "S88 LPT1 1"</summary>
    ''' <remarks>Ustawienia TESTOWE nie są obsługiwane</remarks>
    Public Property FB_Parametry() As String
        Get
            Return m_FB_Parametry
        End Get
        Set(ByVal Value As String)
            If Not m_FB_Parametry = Value Then
                WeryfikujString(Value, True)
                m_FB_Parametry = Value
                SetDirty()
            End If
        End Set
    End Property
    Private m_GA_Protokol As String = "N"
    ''' <summary>Domyślnie N</summary>
    ''' <remarks>Ustawienia TESTOWE nie są obsługiwane</remarks>
    Public Property GA_Protokol() As String
        Get
            Return m_GA_Protokol
        End Get
        Set(ByVal Value As String)
            If Not m_GA_Protokol = Value Then
                WeryfikujString(Value, False)
                m_GA_Protokol = Value
                SetDirty()
            End If
        End Set
    End Property
    Private m_GA_Parametry As String
    Public Property GA_Parametry() As String
        Get
            Return m_GA_Parametry
        End Get
        Set(ByVal Value As String)
            If Not m_GA_Parametry = Value Then
                WeryfikujString(Value, True)
                m_GA_Parametry = Value
                SetDirty()
            End If
        End Set
    End Property
    ''' <summary>Jeżeli włączono, to informacje zwrotne (INFO) o lokomotywach
    ''' otrzymywane z serwera są przetwarzane.</summary>
    Private m_WlaczFeedbackGL As Boolean
    ''' <summary>
    ''' When off, Lok_Dekoduj drops GL lines that arrive through the info channel but still decodes
    ''' direct GET replies.
    ''' </summary>
    Public Property WlaczFeedbackGL() As Boolean
        Get
            Return m_WlaczFeedbackGL
        End Get
        Set(ByVal Value As Boolean)
            If Not m_WlaczFeedbackGL = Value Then
                m_WlaczFeedbackGL = Value
                SetDirty()
            End If
        End Set
    End Property
    ''' <summary>Czy próbować pobierać i synchronizować zegar z serwerem</summary>
    Private m_ReadClock As Boolean
    ''' <summary>
    ''' When on, Polacz initialises and sets the server clock, and PrzetworzPakiety applies "100 ...
    ''' TIME" lines.
    ''' </summary>
    Public Property ReadClock() As Boolean
        Get
            Return m_ReadClock
        End Get
        Set(ByVal Value As Boolean)
            If Not m_ReadClock = Value Then
                m_ReadClock = Value
                SetDirty()
            End If
        End Set
    End Property
#End Region

    ''' <summary>Tworzy nowy obiekt.</summary>
    Public Sub New(ByVal Type As DDWSystem.Types)
        ' Field initializers run after the base constructor, so all six Obsluguje_* flags are True
        ' here. Each known Types value narrows support to one group, and Types.Other leaves them
        ' all enabled.
        MyBase.New("DDW")
        Select Case Type
            Case Types.GA
                Obsluguje_GA = True
                Obsluguje_GL = False
                Obsluguje_FB = False
            Case Types.GL
                Obsluguje_GA = False
                Obsluguje_GL = True
                Obsluguje_FB = False
            Case Types.FB
                Obsluguje_GA = False
                Obsluguje_GL = False
                Obsluguje_FB = True
        End Select
    End Sub
    ''' <summary>
    ''' Restores settings written by GetObjectData. The "Wersja2" number decides which later keys
    ''' exist: below 2 the timeout keeps 2000 ms, below 3 all three groups stay enabled, and below 4
    ''' ReadClock stays False.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        Dim wers As Integer
        '*** Deserializacja ***
        wers = info.GetInt32("Wersja2")
        m_AdresSerwera = info.GetString("AdresSerwera")
        m_Port = info.GetInt32("Port")
        ' The value is read as a string and converted to Integer on assignment.
        m_NrPodsystemu = info.GetString("NrPodsystemu")
        m_Lok_Protokol = info.GetString("Lok_Protokol")
        m_Lok_ProtokolWersja = info.GetString("Lok_ProtokolWersja")
        m_FB_Parametry = info.GetString("FB_Parametry")
        If wers >= 2 Then m_SerwerTimeout = info.GetInt32("SerwerTimeout")
        If wers >= 3 Then
            Obsluguje_GL = info.GetBoolean("Obsluguje_GL")
            Obsluguje_GA = info.GetBoolean("Obsluguje_GA")
            Obsluguje_FB = info.GetBoolean("Obsluguje_FB")
        Else
            Obsluguje_GL = True
            Obsluguje_GA = True
            Obsluguje_FB = True
        End If
        If wers >= 4 Then m_ReadClock = info.GetBoolean("ReadClock")
    End Sub
    ''' <summary>
    ''' Writes the current format, version 4. A new stored field needs a key here, a version check
    ''' in the deserialization constructor and a higher "Wersja2" number.
    ''' </summary>
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("AdresSerwera", m_AdresSerwera)
        info.AddValue("Port", m_Port)
        info.AddValue("NrPodsystemu", m_NrPodsystemu)
        info.AddValue("Lok_Protokol", m_Lok_Protokol)
        info.AddValue("Lok_ProtokolWersja", m_Lok_ProtokolWersja)
        info.AddValue("FB_Parametry", m_FB_Parametry)
        info.AddValue("SerwerTimeout", m_SerwerTimeout)
        info.AddValue("Obsluguje_GL", Obsluguje_GL)
        info.AddValue("Obsluguje_GA", Obsluguje_GA)
        info.AddValue("Obsluguje_FB", Obsluguje_FB)
        info.AddValue("ReadClock", m_ReadClock)
        info.AddValue("Wersja2", 4)
    End Sub
#Region "Funkcje ogólne"
    Public Overrides Function Rodzaj() As String
        Return "DDW"
    End Function
    ''' <summary>
    ''' Returns template elements a user may add for a category: an accessory decoder or a feedback
    ''' item, only when that group is supported. Switch decoders and other categories yield an empty
    ''' list.
    ''' </summary>
    Public Overrides Function PodajListeNowychElementow(ByVal RodzajCzujki As SystemBaza.DccItemTypes) As System.Collections.ArrayList
        PodajListeNowychElementow = New ArrayList
        Select Case RodzajCzujki
            Case DccItemTypes.DekoderUrzadzen
                If Obsluguje_GA Then PodajListeNowychElementow.Add(New DDWDekoderAkcesoriow)
            Case DccItemTypes.InformacjaZwrotna
                If Obsluguje_FB Then PodajListeNowychElementow.Add(New DDWFeedback)
            Case DccItemTypes.DekoderZwrotnicy
                ' Nie Obsługuje
        End Select
    End Function
    ''' <summary>
    ''' Filters existing elements by concrete type. DDWFeedback matches InformacjaZwrotna,
    ''' DDWDekoderAkcesoriow matches DekoderUrzadzen, and everything else is never returned.
    ''' </summary>
    Public Overrides Function PodajListePasujacychElementow(ByVal RodzajCzujki As SystemBaza.DccItemTypes) As System.Collections.ArrayList
        PodajListePasujacychElementow = New ArrayList
        For Each Element As SystemElementBaza In Elementy
            If TypeOf Element Is DDWFeedback Then
                If RodzajCzujki = SystemBaza.DccItemTypes.InformacjaZwrotna Then PodajListePasujacychElementow.Add(Element)
            ElseIf TypeOf Element Is DDWDekoderAkcesoriow Then
                If RodzajCzujki = SystemBaza.DccItemTypes.DekoderUrzadzen Then PodajListePasujacychElementow.Add(Element)
            End If
        Next
    End Function
#End Region
#Region "Kanał Podglądowy"
    ''' <summary>
    ''' Friend so KanalTcp can check it before building monitor text. While it is Nothing,
    ''' DoPodgladu does nothing.
    ''' </summary>
    Friend _InfoSystem As PodgladInfo
    Public Overrides Sub WlaczPodglad(ByVal InfoSystem As PodgladInfo)
        _InfoSystem = InfoSystem
    End Sub
#End Region
#Region "Obsługa połączenia"
    ''' <summary>Kanał komunikacyjny TCP/IP do DDW</summary>
    Friend Kanal As KanalTcp
    ''' <summary>
    ''' The info receiver and its thread exist only between Polacz and _Rozlacz.
    ''' </summary>
    Private Info_Class As InfoClass
    Private Info_Thread As Threading.Thread
    ''' <summary>
    ''' Holds info lines between the receiving thread and PrzetworzPakiety, with initial capacity 50
    ''' and growth factor 5. All access goes through SyncRoot.
    ''' </summary>
    Private Info_Kolejka As New Queue(50, 5)
    ''' <summary>
    ''' The order matters: the protocol greeting and GO come first, then DESCRIPTION fixes the
    ''' supported groups, and that result gates the FB, POWER and later GL steps.
    ''' </summary>
    Friend Overrides Sub Polacz()
        If Engine Is Nothing Then Throw New NotSupportedException("Engine=nothing")
        Try
            Kanal = New KanalTcp(Me, False)
            ' Consumes the server's greeting line before the first command, so replies line up
            ' with requests.
            Kanal.Odbierz()
            Kanal.WyslijIOdbierz("SET PROTOCOL SRCP 0.8")
            Dim odp As Odpowiedz = Nothing
            Kanal.WyslijIOdbierz("GO", odp)
            ' Power is assumed off after GO until the server or ZmienStatus says otherwise.
            m_Status_Tryb = DccEngine.PowerStatuses.Status_2PowerOff
            Kanal.WyslijIOdbierz("GET " & NrPodsystemu & " DESCRIPTION", odp)
            Descr_Dekoduj(odp)
            ' Only the FB line may carry spaces, via FB_Parametry.
            If Obsluguje_FB Then Kanal.WyslijIOdbierz("INIT " & NrPodsystemu & " FB " & m_FB_Parametry)
            For Each el As SystemElementBaza In Elementy
                ' Each accessory decoder owned by this system reads its current state from the
                ' server.
                If TypeOf el Is DDWDekoderAkcesoriow AndAlso el.System Is Me Then DirectCast(el, DDWDekoderAkcesoriow).OdczytajStanZDCC()
            Next
            If Obsluguje_POWER Then
                ' A reply of 424, 499 or 601 makes the call return False, so power is not switched
                ' off and no exception is raised.
                If Kanal.WyslijIOdbierz("INIT " & NrPodsystemu & " POWER", 424, 499, 601) Then
                    Kanal.WyslijIOdbierz("SET " & NrPodsystemu & " POWER OFF")
                End If
            End If

            ' The info thread opens its own connection. The 250 ms pause gives it time to start
            ' before locomotives are initialised.
            Info_Class = New InfoClass(Me)
            Info_Thread = New Threading.Thread(AddressOf Info_Class.ThreadProc)
            Info_Thread.Name = "Kanał INFO"
            Info_Thread.Start()
            Threading.Thread.Sleep(250)
        Catch ex As Exception
            ' Closes whatever was opened so far before rethrowing, so a failed connect does not
            ' leave a thread or socket behind.
            _Rozlacz()
            Throw
        End Try
        'Inicjalizacja lokomotyw
        For Each lok In Engine.Trains
            ' Locomotive initialisation runs outside the Try, and only for trains bound to this
            ' system.
            If lok.SystemDCC Is Me Then Loc_Inicjuj(lok)
        Next
        If ReadClock Then
            Dim Odp As Odpowiedz = Nothing
            ' Replies 424 and 601 return False and skip all clock steps. On success the reply must
            ' split into at least 8 tokens, of which tokens 6 and 7 are applied as the clock
            ' ratio.
            If Kanal.WyslijIOdbierz("INIT 0 TIME " & Engine.Clock_FX & " " & Engine.Clock_FY, Odp, 424, 601) Then
                Dim tokens() As String = Odp.Bufor.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                If tokens Is Nothing OrElse tokens.GetUpperBound(0) < 7 OrElse Not Engine.SRCP_TIME_DecodeINIT(tokens) Then
                    Engine.Log.Send("INIT TIME: Wrong answer: " & Odp.Bufor, CydaRio.ILog.MessageType.Error110_WrongDataFromThrottleScript)
                Else
                    Engine.Clock_SetFX_FY(tokens(6), tokens(7))
                End If
                ' Builds, for example, "SET 0 TIME 3 14 5 9" for day 3, 14:05:09. A 423 reply is
                ' accepted without an exception.
                Dim buf As New Text.StringBuilder
                With Engine.Clock_CurrTime
                    buf.Append("SET 0 TIME ")
                    buf.Append(.Day)
                    buf.Append(" ")
                    buf.Append(.Hour)
                    buf.Append(" ")
                    buf.Append(.Minute)
                    buf.Append(" ")
                    buf.Append(.Second)
                End With
                Kanal.WyslijIOdbierz(buf.ToString(), 423)

                ' Reads the clock back so the engine reflects the server's actual time.
                If Kanal.WyslijIOdbierz("GET 0 TIME", Odp) Then
                    Engine.SRCP_TIME_Decode(Odp.Bufor.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Repeated calls do nothing once disconnected. Finally keeps the status at disconnected even
    ''' if _Rozlacz throws.
    ''' </summary>
    Friend Overrides Sub Rozlacz()
        If Not m_Status_Tryb = DccEngine.PowerStatuses.Status_9Rozlaczony Then
            Try
                _Rozlacz()
            Finally
                m_Status_Tryb = DccEngine.PowerStatuses.Status_9Rozlaczony
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Also used by Polacz on failure, when some of the objects below may still be Nothing.
    ''' </summary>
    Private Sub _Rozlacz()
        ' The emergency stop is sent before the command channel is closed, because ZmienStatus
        ' needs it.
        If Engine.Parameters.ZatrzymajMakietePrzyWyjsciu AndAlso Status_Tryb = DccEngine.PowerStatuses.Status_0Normalny Then
            ZmienStatus(DccEngine.PowerStatuses.Status_1EmergencyStop)
        End If
        ' Zakoncz marks the stop as expected and closes the info socket, which unblocks the
        ' thread's pending Read before Abort and Join.
        If Info_Class IsNot Nothing Then Info_Class.Zakoncz()
        If Info_Thread IsNot Nothing Then
            Info_Thread.Abort()
            Info_Thread.Join()
            Info_Thread = Nothing
        End If
        If Info_Class IsNot Nothing Then Info_Class = Nothing ' Tylko po to, żeby się pozbyć warningu, kiedy variable info_class nie jest wykorzystywana

        If Kanal IsNot Nothing Then
            Kanal.Rozlacz()
            Kanal = Nothing
        End If
        m_Status_Tryb = DccEngine.PowerStatuses.Status_9Rozlaczony
    End Sub
    ''' <summary>
    ''' Only normal, emergency stop and power-off can be set. Without POWER support nothing is sent,
    ''' but the local status still changes. A 415 reply is accepted instead of throwing.
    ''' </summary>
    Friend Overrides Function ZmienStatus(ByVal nowy As DccEngine.PowerStatuses) As Boolean
        Dim buf(16) As Byte
        If nowy >= DccEngine.PowerStatuses.Status_3ServiceMode Then Throw New NotSupportedException("Internal error: Unknown new status: " & nowy)
        If Obsluguje_POWER Then
            If nowy = DccEngine.PowerStatuses.Status_0Normalny Then
                Kanal.WyslijIOdbierz("SET " & NrPodsystemu & " POWER ON", 415)
            Else
                Kanal.WyslijIOdbierz("SET " & NrPodsystemu & " POWER OFF", 415)
            End If
        End If

        ' Info channel POWER lines can later overwrite this value.
        m_Status_Tryb = nowy
        Return True
    End Function
    Friend Overrides Sub Wykonaj_Timer1s()
    End Sub
#End Region

    ''' <summary>
    ''' Splits on single spaces, so the tokens line up only because Odbierz has already collapsed
    ''' repeated spaces.
    ''' </summary>
    Public Sub Descr_Dekoduj(ByVal odp As Odpowiedz)
        Dim s As String() = odp.Bufor.Split(New Char() {" "c})
        Descr_Dekoduj(s)
    End Sub
    ''' <summary>
    ''' Replaces all six Obsluguje_* flags from a DESCRIPTION reply. Example: "12.5 100 INFO 2
    ''' DESCRIPTION GL GA POWER" with bus 2 enables GL, GA and POWER and disables BL, FB and SM.
    ''' </summary>
    Public Sub Descr_Dekoduj(ByVal s As String())
        Dim tmp As String
        ' A reply that is too short, for another bus or not a 100 DESCRIPTION reply leaves the
        ' current flags untouched.
        If UBound(s) < 5 OrElse Not s(1) = "100" OrElse Not s(4) = "DESCRIPTION" OrElse
             CDbl(s(3)) <> NrPodsystemu Then
            Exit Sub
        End If
        Obsluguje_GL = False
        Obsluguje_GA = False
        Obsluguje_BL = False
        Obsluguje_POWER = False
        Obsluguje_FB = False
        Obsluguje_SM = False

        For i As Integer = 5 To UBound(s)
            tmp = s(i)
            If tmp = "GL" Then
                Obsluguje_GL = True
            ElseIf tmp = "GA" Then
                Obsluguje_GA = True
            ElseIf tmp = "BL" Then
                Obsluguje_BL = True
            ElseIf tmp = "POWER" Then
                Obsluguje_POWER = True
            ElseIf tmp = "FB" Then
                Obsluguje_FB = True
            ElseIf tmp = "SM" Then
                Obsluguje_SM = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' All start True and are later changed by the constructor, deserialization or Descr_Dekoduj.
    ''' </summary>
    Dim Obsluguje_GL As Boolean = True
    Dim Obsluguje_GA As Boolean = True
    Dim Obsluguje_FB As Boolean = True
    Dim Obsluguje_BL As Boolean = True
    Dim Obsluguje_POWER As Boolean = True
    Dim Obsluguje_SM As Boolean = True

#Region "Loc"
    Public Overrides Function IsLocSupported() As Boolean
        Return Obsluguje_GL
    End Function
    ''' <summary>
    ''' Returns True only when the server answers 424: the locomotive is then reported with the
    ''' Zabrana flag. Success, or an ApplicationException that gets logged, returns False.
    ''' </summary>
    Public Function Loc_Inicjuj(ByVal lok As Train) As Boolean
        Try
            Loc_Inicjuj = False
            ' INIT <n> GL <DCCAddress> <protokół> <wersja> <ilość kroków> <ilość funkcji>
            Dim tb As New Text.StringBuilder
            tb.Append("INIT ")
            tb.Append(NrPodsystemu)
            tb.Append(" GL ")
            tb.Append(lok.Address)
            tb.Append(" ")
            tb.Append(Lok_Protokol)
            tb.Append(" ")
            tb.Append(Lok_ProtokolWersja)
            tb.Append(" ")
            ' The maximum speed for the train's step type, followed by a fixed function count of
            ' 29, giving for example "INIT 2 GL 3 N 1 <max> 29".
            tb.Append(Train.Kroki2PredkoscMax(lok.SpeedStepsType))
            tb.Append(" " & 29.ToString)
            If Not Kanal.WyslijIOdbierz(tb.ToString(), 424) Then
                ' Serwer zwrócił błąd 424
                SendLocChanges(lok, Train.SendChanges_Flags.Zabrana, Nothing, Nothing)
                Return True
            End If
        Catch ex As ApplicationException
            If Engine IsNot Nothing Then Engine.Log_Exception(ex, Nazwa)
        End Try
    End Function
    ''' <summary>
    ''' Reads the locomotive state from the server. The callback is called on every path that does
    ''' not throw, including the skipped ones. Only ApplicationException is caught.
    ''' </summary>
    Protected Overloads Overrides Sub UpdateLoc_Driver(ByVal lok As Train, ByVal TylkoGdyZabrana As Boolean, ByVal Asynchronicznie As Boolean, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        Try
            If TylkoGdyZabrana OrElse Status_Tryb = DccEngine.PowerStatuses.Status_9Rozlaczony Then
                ' Nie pobieramy
            Else
                Dim tb As New Text.StringBuilder
                Dim BufOdp As Odpowiedz = Nothing
                tb.Append("GET ") : tb.Append(NrPodsystemu) : tb.Append(" GL ") : tb.Append(lok.Address)
                ' 416 is accepted as a non-exception result and read as the locomotive not being
                ' initialised yet. It is initialised, then the same GET is repeated, unless
                ' initialisation reported 424.
                If Kanal.WyslijIOdbierz(tb.ToString(), BufOdp, 416) Then
                    Lok_Dekoduj(lok, BufOdp, False, ServerCtx)
                Else
                    ' Lok nie zainicjowana...
                    If Not Loc_Inicjuj(lok) Then
                        Kanal.WyslijIOdbierz(tb.ToString(), BufOdp)
                        Lok_Dekoduj(lok, BufOdp, False, ServerCtx)
                    End If
                End If
            End If
            If callback IsNot Nothing Then
                callback.CallCallback()
            End If
        Catch ex As ApplicationException
            If callback IsNot Nothing Then
                callback.CallCallback(Nothing, ex)
            Else
                Engine.Log_Exception(ex, Nazwa)
            End If
        End Try
    End Sub
    Friend Sub Lok_Dekoduj(ByVal lok As Train, ByVal odp As Odpowiedz, ByVal Feedback As Boolean, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        Dim s As String() = odp.Bufor.Split(New Char() {" "c})
        Lok_Dekoduj(lok, s, Feedback, ServerCtx)
    End Sub
    ''' <summary>
    ''' Applies a "100 INFO &lt;bus&gt; GL &lt;addr&gt; &lt;dir&gt; &lt;speed&gt; &lt;max&gt;
    ''' &lt;functions...&gt;" line to the train. Only changed values are written, and their flags
    ''' are collected for a single notification.
    ''' </summary>
    Friend Sub Lok_Dekoduj(ByVal lok As Train, ByVal s As String(), ByVal Feedback As Boolean, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        Dim Flags As Train.SendChanges_Flags = 0 ' Suma flag zmian dla lokomotywy
        Dim KrokiPredkosci As Train.SpeedStepsTypes
        Dim tmp_on As Boolean
        ' Rejects lines that are not 100 INFO GL lines for this bus and this train's address.
        ' Lines from the info channel are also rejected while WlaczFeedbackGL is off.
        If UBound(s) < 5 OrElse (Not WlaczFeedbackGL And Feedback) OrElse Not s(2) = "INFO" OrElse
                Not s(4) = "GL" OrElse Not s(3) = CStr(NrPodsystemu) OrElse Not s(5) = CStr(lok.Address) OrElse Not s(1) = "100" Then
           Exit Sub
        End If

        If s(1) = "100" Then
            If UBound(s) < 9 Then Exit Sub ' Na razie nie interesują nas odpowiedzi: < 1199   2 INFO n GL adres 0 0 100
            Dim NewEmergStop As Boolean = False
            Dim NewDir As Boolean = lok.DriveForward
            ' Direction token: "2" sets emergency stop and keeps the direction, "1" is forward,
            ' "0" is backward, and any other value keeps the direction. Every value except "2"
            ' clears emergency stop.
            If s(6) = "2" Then
                NewEmergStop = True
            ElseIf s(6) = "1" Then
                NewDir = True
            ElseIf s(6) = "0" Then
                NewDir = False
            End If
            If lok.DriveForward <> NewDir Then
                lok.DriveForward = NewDir
                Flags = Flags Or Train.SendChanges_Flags.Direction
            End If
            If NewEmergStop <> lok.EmergencyStop Then
                lok.EmergencyStop = NewEmergStop
                Flags = Flags Or Train.SendChanges_Flags.EmergencyStop
            End If

            ' Example: "7.1 100 INFO 2 GL 3 1 10 0 1 0" sets forward, speed 10, keeps the step
            ' type because the max token is "0", turns F0 on and turns F1 off.
            Dim NewSpeed As Integer = s(7)
            If NewSpeed <> lok.Speed Then
                lok.Speed = NewSpeed
                Flags = Flags Or Train.SendChanges_Flags.Speed
            End If
            If s(8) = "0" Then
                ' Nie podany krok prędkości
            Else
                KrokiPredkosci = Train.PredkoscMax2Kroki(s(8))
                If lok.SpeedStepsType <> KrokiPredkosci Then
                    lok.SpeedStepsType = KrokiPredkosci
                    Flags = Flags Or Train.SendChanges_Flags.Speed
                End If
            End If
            For i As Integer = 9 To UBound(s)
                ' Tokens 9 to 36 map to FunctionStatus 0 to 27, and later tokens are ignored. Any
                ' value other than "0" counts as on.
                If i < 37 Then
                    If s(i) <> "0" Then
                        tmp_on = True
                    Else
                        tmp_on = False
                    End If
                    If lok.FunctionStatus(i - 9) <> tmp_on Then
                        lok.FunctionStatus(i - 9) = tmp_on
                        ' All five function group flags are raised together, whichever function
                        ' changed.
                        Flags = Flags Or Train.SendChanges_Flags.Func0to4 _
                                        Or Train.SendChanges_Flags.Func13to20 _
                                        Or Train.SendChanges_Flags.Func21to28 _
                                        Or Train.SendChanges_Flags.Func5to8 _
                                        Or Train.SendChanges_Flags.Func9to12
                    End If
                End If
            Next
        End If
        ' A non-zero flag sum counts as True, so nothing is announced when no value changed.
        If Flags Then
            ' Powiadamianie systemu/programu o zmianach
            lok.AfterTrainParamsChanged(Me, Flags, ServerCtx)
        End If
    End Sub
    ''' <summary>
    ''' Sends the full locomotive state in one SET line, for example "SET 2 GL 3 1 10 &lt;max&gt; 1
    ''' 0 … 0" with 29 function values F0 to F28.
    ''' </summary>
    Protected Overrides Sub SendLocChanges_Driver(ByVal lok As Train, ByVal flags As WelraTix.Train.SendChanges_Flags, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        Dim f As Train.SendChanges_Flags = 0
        Try
            If Not Me.Status_Tryb = DccEngine.PowerStatuses.Status_9Rozlaczony Then


                Dim tb As New Text.StringBuilder
                'Generuje ramkę      
                Dim i As Integer

                tb.Append("SET ") : tb.Append(NrPodsystemu) : tb.Append(" GL ") : tb.Append(lok.Address)
                ' Emergency stop takes precedence and replaces the direction token with 2.
                If lok.EmergencyStop Then
                    tb.Append(" 2 ")
                Else
                    If lok.DriveForward = True Then
                        tb.Append(" 1 ")
                    Else
                        tb.Append(" 0 ")
                    End If
                End If

                tb.Append(lok.Speed)
                tb.Append(" ")
                tb.Append(Train.Kroki2PredkoscMax(lok.SpeedStepsType))

                For i = 0 To 28
                    If lok.FunctionStatus(i) = True Then
                        tb.Append(" 1")
                    Else
                        tb.Append(" 0")
                    End If
                Next

                'Wysyła ramkę
                Kanal.WyslijIOdbierz(tb.ToString(), -1)
            End If
        Catch ex As Exception
            ' On a send failure the error goes to the callback and the change notification is
            ' skipped.
            If callback IsNot Nothing Then callback.CallCallback(Nothing, ex)
            Exit Sub
        End Try
        If callback IsNot Nothing Then callback.CallCallback()

        ' Direction, speed and emergency stop are always announced after a send, even when the
        ' system is disconnected and nothing was sent.
        f = f Or Train.SendChanges_Flags.Direction Or Train.SendChanges_Flags.Speed Or Train.SendChanges_Flags.EmergencyStop
        If f Then
            lok.AfterTrainParamsChanged(Me, f, ServerCtx)
        End If
    End Sub
#End Region
#Region "Programator przez GL"
    Private Prog_Zainicjowano As Boolean
    ''' <summary>
    ''' Programming is offered only when the server's DESCRIPTION lists SM.
    ''' </summary>
    Public Overrides Function Prog_DostepneTryby() As Integer
        If Obsluguje_SM Then Return 5
        Return 0
    End Function
    ''' <summary>
    ''' Reads a CV. Only PoM mode addresses a decoder, with a non-zero address; other modes send
    ''' address 0. The reply must have at least four tokens starting "100 INFO", and token 3 is
    ''' converted with CByte, which throws above 255.
    ''' </summary>
    Public Overrides Function Prog_Wczytaj(ByVal tryb As SystemBaza.Prog_Tryby, ByVal Adres As Integer, ByVal CV As Integer) As Byte
        ' SM is initialised once per session and stays so until Prog_Koniec.
        Prog_Init()
        Dim tb As New Text.StringBuilder
        tb.Append("GET ")
        tb.Append(NrPodsystemu)
        tb.Append(" SM ")
        If tryb = SystemBaza.Prog_Tryby.Tryb_PoM Then
            If Adres = 0 Then Throw New ApplicationException("Decoder address can't be zero!")
            tb.Append(Adres)
        Else
            tb.Append("0")
        End If
        tb.Append(" CV ")
        tb.Append(CV)
        Dim Odp As Odpowiedz = Nothing
        Kanal.WyslijIOdbierz(tb.ToString(), Odp)
        Dim args As String() = Odp.Bufor.Split(New Char() {" "c})
        If args Is Nothing OrElse args.GetUpperBound(0) < 3 OrElse Not args(1) = "100" OrElse Not args(2) = "INFO" Then Throw New ApplicationException("Wrong answer for: " & tb.ToString)
        Return CByte(Integer.Parse(args(3)))
    End Function
    Public Overrides Sub Prog_Zapisz(ByVal tryb As SystemBaza.Prog_Tryby, ByVal Adres As Integer, ByVal CV As Integer, ByVal Wartosc As Byte)
        Prog_Init()
        Dim tb As New Text.StringBuilder
        tb.Append("SET ")
        tb.Append(NrPodsystemu)
        tb.Append(" SM ")
        If tryb = SystemBaza.Prog_Tryby.Tryb_PoM Then
            If Adres = 0 Then Throw New ApplicationException("Decoder address can't be zero!")
            tb.Append(Adres)
        Else
            tb.Append("0")
        End If
        tb.Append(" CV ")
        tb.Append(CV)
        tb.Append(" ")
        tb.Append(Wartosc)
        ' An error reply of 400 or more throws from WyslijIOdbierz, so returning means the server
        ' accepted the write.
        Kanal.WyslijIOdbierz(tb.ToString())
    End Sub
    Private Sub Prog_Init()
        If Prog_Zainicjowano Then Exit Sub
        Dim tb As New Text.StringBuilder
        tb.Append("INIT ")
        tb.Append(NrPodsystemu)
        tb.Append(" SM NMRA")
        Kanal.WyslijIOdbierz(tb.ToString())
        Prog_Zainicjowano = True
    End Sub
    Public Overrides Sub Prog_Koniec()
        If Prog_Zainicjowano = False Then Exit Sub
        ' The flag is cleared before TERM is sent, so a failing TERM still makes the next access
        ' send INIT again.
        Prog_Zainicjowano = False
        Dim tb As New Text.StringBuilder
        tb.Append("TERM ")
        tb.Append(NrPodsystemu)
        tb.Append(" SM")
        Kanal.WyslijIOdbierz(tb.ToString())
    End Sub
#End Region
#Region "Odbieranie INFO"
    ''' <summary>
    ''' Runs on the info thread. It only queues the line and posts processing to the engine's
    ''' context, so the element logic never runs on the socket thread.
    ''' </summary>
    Friend Sub Info_DodajDoKolejki(ByVal odp As Odpowiedz)
        SyncLock Info_Kolejka.SyncRoot
            Info_Kolejka.Enqueue(odp)
        End SyncLock
        ' Oddzielam wątek, bo inaczej takie akcje jak DODAJ, USUŃ etc, nie mogą, w tym wątku, przetwarzać Info.
        Engine.SynchContx.Post(AddressOf PrzetworzPakiety, Nothing)
    End Sub
    ''' <summary>
    ''' Drains the whole queue on each run. A run started by a later post may find it empty and
    ''' return at once.
    ''' </summary>
    Public Sub PrzetworzPakiety(ByVal dummy As Object)
        Dim odp As Odpowiedz
        While True
            SyncLock Info_Kolejka.SyncRoot
                If Info_Kolejka.Count Then
                    odp = CType(Info_Kolejka.Dequeue, Odpowiedz)
                Else
                    odp = Nothing
                End If
            End SyncLock
            If odp Is Nothing Then Exit While
            Dim t() As String = odp.Bufor.Split(New Char() {" "c})
            ' Token 3 is the bus. Lines for this bus feed GL, FB, GA and POWER, and bus 0 carries
            ' TIME.
            If t(3) = CStr(NrPodsystemu) Then
                If t(1) = "100" Then
                    If t(4) = "GL" Then
                        Dim Adres As Integer = t(5)
                        For Each lok As Train In Engine.Trains
                            ' Several trains bound to this system with the same address all
                            ' receive the line.
                            If lok.Address = Adres And lok.SystemDCC Is Me Then
                                Lok_Dekoduj(lok, t, True, Nothing)
                            End If
                        Next
                    ElseIf t(4) = "FB" Then
                        Dim Adres As Integer = t(5)
                        For Each el As SystemElementBaza In Elementy
                            If TypeOf el Is DDWFeedback AndAlso el.Adres = Adres Then
                                Dim stan As Integer
                                ' Any feedback value other than "0" is passed as 1.
                                If t(6) <> "0" Then
                                    stan = 1
                                Else
                                    stan = 0
                                End If
                                CType(el, DDWFeedback).Feedback(stan)
                            End If
                        Next
                    ElseIf t(4) = "GA" Then
                        Dim Adres As Integer = t(5)
                        For Each el As SystemElementBaza In Elementy
                            If TypeOf el Is DDWDekoderAkcesoriow AndAlso el.Adres = Adres Then
                                CType(el, DDWDekoderAkcesoriow).GA_Dekoduj(t, IBindToDCCItem.FeedbackReason.NormalFeedback)
                            End If
                        Next
                    ElseIf t(4) = "POWER" Then
                        If t(5) = "OFF" Then
                            ' Power lines change the status only while connected, so late lines
                            ' after Rozlacz do not revive it.
                            If m_Status_Tryb < DccEngine.PowerStatuses.Status_9Rozlaczony Then
                                m_Status_Tryb = DccEngine.PowerStatuses.Status_2PowerOff
                                AktualizujStatusTryb()
                            End If
                        ElseIf t(5) = "ON" Then
                            If m_Status_Tryb < DccEngine.PowerStatuses.Status_9Rozlaczony Then
                                m_Status_Tryb = DccEngine.PowerStatuses.Status_0Normalny
                                AktualizujStatusTryb()
                            End If
                        End If
                    End If
                End If
            ElseIf t(3) = "0" Then
                ' 100 applies the time only if ReadClock is on, 101 is a clock initialisation that
                ' starts the clock if it decodes, and 102 stops the clock.
                If t(4) = "TIME" Then
                    If t(1) = "100" Then
                        If ReadClock Then
                            Engine.SRCP_TIME_Decode(t)
                        End If
                    ElseIf t(1) = "101" Then
                        If Engine.SRCP_TIME_DecodeINIT(t) Then
                            Engine.Clock_IsRunning = True
                        End If
                    ElseIf t(1) = "102" Then
                        Engine.Clock_IsRunning = False
                    End If
                End If
            End If
        End While
    End Sub
#End Region
#Region "Różne funkcje"
    ''' <summary>
    ''' Allows only ASCII from space to 127, with spaces only when WolnoSpacje is True, because
    ''' these values are inserted into space-separated command lines.
    ''' </summary>
    Friend Shared Sub WeryfikujString(ByVal s As String, ByVal WolnoSpacje As Boolean)
        For Each c As Char In s
            If Not WolnoSpacje AndAlso c = " " Then
                Throw New ArgumentException(My.Resources.Systemy_DDW_CheckString_Err & s)
            ElseIf Asc(c) < Asc(" ") Or Asc(c) > 127 Then
                Throw New ArgumentException(My.Resources.Systemy_DDW_CheckString_Err & s)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Prefixes the server text with the system name and always throws, so callers never continue
    ''' past it.
    ''' </summary>
    Friend Sub ThrowBlad(ByVal BufOdp As Odpowiedz)
        Throw New ApplicationException(Nazwa & ": " & BufOdp.Bufor)
    End Sub
    ''' <summary>
    ''' Appends a timestamped line to the monitor channel set through WlaczPodglad. Opis follows
    ''' Tekst directly with no separator.
    ''' </summary>
    Friend Sub DoPodgladu(ByVal Tekst As String, ByVal Opis As String, ByVal OdNowegoWiersza As Boolean, ByVal kanalInfo As Boolean)
        If _InfoSystem IsNot Nothing Then
            Dim sb As New Text.StringBuilder
            sb.AppendFormat("{0:yyyy-MM-dd HH:mm:ss} ", Now)
            If kanalInfo Then sb.Append("INFO ")
            sb.Append(Tekst)
            sb.Append(Opis)
            _InfoSystem.NoweInfo(Me, sb.ToString)
        End If
    End Sub
#End Region
    ''' <summary>
    ''' One TCP connection to the server, used either for request and reply (commands) or as a
    ''' passive receiver (INFO). It keeps partial input across reads in bufIn.
    ''' </summary>
    Friend Class KanalTcp
        Private tcpClient As TcpClient
        Private kanal As NetworkStream
        Private InfoKanal As Boolean
        ''' <summary>
        ''' Upper bound 2000, so 2001 bytes. It grows in Odbierz when a line does not fit.
        ''' </summary>
        Private bufIn(2000) As Byte ' bufor na odebrane dane
        ''' <summary>
        ''' Number of valid bytes at the start of bufIn that have not yet been returned as lines.
        ''' </summary>
        Private bufInDlug As Integer = 0
        Public DDWSystem As DDWSystem
        Public Sub New(ByVal pDDWSystem As DDWSystem, ByVal InfoKanal As Boolean)
            Me.DDWSystem = pDDWSystem
            Me.InfoKanal = InfoKanal
            ' Connects in the constructor, so creating a channel throws if the server cannot be
            ' reached.
            tcpClient = New TcpClient(Me.DDWSystem.AdresSerwera, Me.DDWSystem.Port)
            kanal = tcpClient.GetStream()
            ' Only the command channel gets a receive timeout. The info channel blocks in Read
            ' until data arrives or the socket is closed.
            If Not InfoKanal Then tcpClient.ReceiveTimeout = pDDWSystem.SerwerTimeout
        End Sub
        Public Sub Wyslij(ByVal s As String)
            Me.DDWSystem.DoPodgladu(My.Resources.Systemy_DDW_TCPIP_Sending, s, False, InfoKanal)
            Dim Bufor() As Byte
            ' Commands are sent as ASCII, matching the character range WeryfikujString enforces.
            Bufor = System.Text.Encoding.ASCII.GetBytes(s)
            kanal.Write(Bufor, 0, Bufor.GetLength(0))
            kanal.Flush()
        End Sub
        ''' <summary>
        ''' Returns the next non-empty line without its LF, with runs of spaces collapsed to one, or
        ''' "" when the server closed the connection. Bytes after the returned line stay buffered
        ''' for the next call.
        ''' </summary>
        Public Function Odbierz() As String
            Dim box As String
            Do
                Dim ile, i As Integer
                ' If no LF is found, i ends equal to bufInDlug, and the check below then falls
                ' through to reading more data.
                For i = 0 To bufInDlug - 1
                    If bufIn(i) = 10 Then Exit For
                Next
                If i < bufInDlug Then
                    box = System.Text.Encoding.ASCII.GetString(bufIn, 0, i)
                    ' Collapsing spaces lets callers split on single spaces and rely on fixed
                    ' token positions.
                    While (box.IndexOf("  ") >= 0)
                        box = box.Replace("  ", " ")
                    End While

                    ' Shifts the remaining bytes to the front. Example: with 10 buffered bytes and
                    ' LF at index 4, bytes 5 to 9 move to 0 to 4 and bufInDlug becomes 5.
                    Array.Copy(bufIn, i + 1, bufIn, 0, bufInDlug - (i + 1))
                    bufInDlug -= i + 1

                    If Me.DDWSystem._InfoSystem IsNot Nothing Then
                        Me.DDWSystem.DoPodgladu(My.Resources.Systemy_DDW_TCPIP_Received, box, True, InfoKanal)
                    End If
                    ' Empty lines, such as those left by line continuations, are skipped and the
                    ' loop looks for the next line.
                    If box.Length > 0 Then
                        Return box
                    End If
                End If
                ' With a full buffer this asks for zero bytes, which is why the check below also
                ' tests for free space before treating zero as closed.
                ile = kanal.Read(bufIn, bufInDlug, UBound(bufIn) - bufInDlug + 1)
                ' A read of zero bytes while the buffer had free space means the server closed the socket.
                ' The empty string is the signal that Odbierz(ByRef) turns into code 699.
                If ile = 0 AndAlso UBound(bufIn) - bufInDlug + 1 > 0 Then
                    Return ""
                End If
                ' Example: a full 2001-byte buffer is resized to upper bound 4002, a length of
                ' 4003, keeping its contents.
                If UBound(bufIn) - bufInDlug + 1 = 0 Then
                    ReDim Preserve bufIn(bufIn.Length * 2)
                End If
                ' Normalises only the newly read bytes, but looks back into older bytes, so
                ' sequences split across reads are still handled.
                For i = bufInDlug To bufInDlug + ile - 1
                    ' A backslash before LF joins the next line: both bytes become spaces, so no
                    ' line end is seen.
                    If i > 0 AndAlso bufIn(i) = 10 AndAlso bufIn(i - 1) = 92 Then
                        bufIn(i) = 32 : bufIn(i - 1) = 32
                    End If
                    ' The same continuation with a CRLF ending: backslash, CR and LF all become
                    ' spaces.
                    If i > 1 AndAlso bufIn(i) = 10 AndAlso bufIn(i - 1) = 13 AndAlso bufIn(i - 2) = 92 Then
                        bufIn(i) = 32 : bufIn(i - 1) = 32 : bufIn(i - 2) = 32
                    End If
                    If bufIn(i) = 9 OrElse (bufIn(i) = 13 AndAlso Not (i > 0 AndAlso bufIn(i - 1) = 92)) Then bufIn(i) = 32 ' Zamieniamy tabulatory na spacje, gdyż w DDW miejscami zdarzają się tabulatory jako seperatory.
                    ' A CR followed by anything other than LF becomes a space.
                    If i > 0 AndAlso bufIn(i) <> 10 AndAlso bufIn(i - 1) = 13 Then bufIn(i - 1) = 32
                Next
                ' Counting the new bytes only after normalising keeps the LF scan from seeing
                ' partly processed data.
                bufInDlug += ile
            Loop
        End Function
        ''' <summary>
        ''' Reads lines until one has a reply code. The code is the second space-separated token, so
        ''' "12.3 200 OK" gives 200. A lost connection gives 699, and a line without a numeric
        ''' second token gives 698.
        ''' </summary>
        Public Function Odbierz(ByRef BufOdp As Odpowiedz, Optional ByVal AkceptowalnyBlad1 As Integer = -1, Optional ByVal AkceptowalnyBlad2 As Integer = -1, Optional ByVal AkceptowalnyBlad3 As Integer = -1, Optional ByVal NieZglaszajWyjatku As Boolean = False) As Boolean
            Dim buf As String
            Do
                buf = Odbierz()
                If buf = "" Then
                    ' Nie ma połączenia
                    BufOdp = New Odpowiedz(My.Resources.Systemy_DDW_TCPIP_NoConnection, 699)
                Else
                    Dim numerRozpoznany As Boolean = False
                    Dim spacja1 As Integer = buf.IndexOf(" "c)
                    If spacja1 > 0 Then
                        Dim spacja2 As Integer = buf.IndexOf(" "c, spacja1 + 1)
                        If spacja2 < 0 Then spacja2 = buf.Length
                        Dim tmp As String = buf.Substring(spacja1 + 1, spacja2 - spacja1 - 1)
                        If IsNumeric(tmp) Then
                            BufOdp = New Odpowiedz(buf, CInt(tmp))
                            numerRozpoznany = True
                        End If
                    End If
                    If Not numerRozpoznany Then
                        BufOdp = New Odpowiedz(My.Resources.Systemy_DDW_TCPIP_UknownAnswer & buf, 698)
                    End If
                End If
                ' Codes listed by the caller return False without an exception. -1 is the default
                ' meaning none.
                If BufOdp.Numer = AkceptowalnyBlad1 Then Return False
                If BufOdp.Numer = AkceptowalnyBlad2 Then Return False
                If BufOdp.Numer = AkceptowalnyBlad3 Then Return False

                ' Codes below 400 are success.
                If BufOdp.Numer < 400 Then
                    Return True
                Else
                    ' With NieZglaszajWyjatku the error is only logged and the loop reads the next
                    ' line instead of returning, except a lost connection (699), which always
                    ' throws. The info channel uses this so that one bad line does not end it.
                    If Not NieZglaszajWyjatku OrElse BufOdp.Numer = 699 Then Me.DDWSystem.ThrowBlad(BufOdp)
                    Me.DDWSystem.Engine.Log.Send(Me.DDWSystem.Nazwa & ": " & BufOdp.Bufor, CydaRio.ILog.MessageType.Error130_WrongDataFromDevice)
                End If
            Loop
        End Function
        ''' <summary>
        ''' Appends the LF terminator and reads the matching reply. SyncLock keeps concurrent
        ''' callers from mixing one command with another's reply.
        ''' </summary>
        Public Function WyslijIOdbierz(ByVal BufOut As String, ByRef BufOdp As Odpowiedz, Optional ByVal AkceptowalnyBlad1 As Integer = -1, Optional ByVal AkceptowalnyBlad2 As Integer = -1, Optional ByVal AkceptowalnyBlad3 As Integer = -1) As Boolean
            Try
                SyncLock Me
                    Wyslij(BufOut & vbLf)   ' Program oczekuje wysłania "terminatora"
                    Return Odbierz(BufOdp, AkceptowalnyBlad1, AkceptowalnyBlad2, AkceptowalnyBlad3, False)
                End SyncLock
            Catch ex As ApplicationException
                ' Adds the command text to the error message so a log shows which request failed.
                Throw New ApplicationException(ex.Message & " (" & BufOut & ")")
            End Try
        End Function
        ''' <summary>
        ''' Same as above for callers that need only success or an accepted code, not the reply
        ''' text.
        ''' </summary>
        Public Function WyslijIOdbierz(ByVal BufOut As String, Optional ByVal AkceptowalnyBlad1 As Integer = -1, Optional ByVal AkceptowalnyBlad2 As Integer = -1, Optional ByVal AkceptowalnyBlad3 As Integer = -1) As Boolean
            Dim Bufor As Odpowiedz = Nothing
            Return WyslijIOdbierz(BufOut, Bufor, AkceptowalnyBlad1, AkceptowalnyBlad2, AkceptowalnyBlad3)
        End Function
        ''' <summary>
        ''' Safe to call twice, and from another thread than the reader, since each part is checked
        ''' and cleared.
        ''' </summary>
        Public Sub Rozlacz()
            If kanal IsNot Nothing Then
                kanal.Flush()
                kanal.Close()
                kanal = Nothing
            End If
            If Me.tcpClient IsNot Nothing Then
                Me.tcpClient.Close()
                tcpClient = Nothing
            End If
        End Sub
    End Class

    ''' <summary>Specjalna klasa odbierajaca komunikaty od serwera</summary>
    Private Class InfoClass
        ''' <summary>
        ''' Receives unsolicited server lines on its own connection and hands each one to
        ''' DDWSystem.Info_DodajDoKolejki.
        ''' </summary>
        Private DDWSystem As DDWSystem
        Private Kanal As KanalTcp
        ''' <summary>
        ''' Set by Zakoncz so the exception caused by the deliberate socket close is not logged as a
        ''' fault.
        ''' </summary>
        Private Konczymy As Boolean
        Public Sub New(ByVal DDWSystem As DDWSystem)
            Me.DDWSystem = DDWSystem
        End Sub
        ''' <summary>
        ''' Runs on the "Kanał INFO" thread: greeting, protocol, INFO connection mode and GO, then a
        ''' loop that queues every line with a code below 400.
        ''' </summary>
        Public Sub ThreadProc()
            Try
                Kanal = New KanalTcp(DDWSystem, True)
                Kanal.Odbierz() 'Powitanie
                Kanal.WyslijIOdbierz("SET PROTOCOL SRCP 0.8")
                Kanal.WyslijIOdbierz("SET CONNECTIONMODE SRCP INFO")
                Kanal.WyslijIOdbierz("GO")

                While (True)
                    Dim Odp As Odpowiedz = Nothing
                    ' Error lines are only logged here. The loop ends when Odbierz returns False
                    ' or throws, and a closed connection throws as 699.
                    If Kanal.Odbierz(Odp, -1, -1, -1, True) Then
                        DDWSystem.Info_DodajDoKolejki(Odp)
                    Else
                        Exit While
                    End If
                End While
                If DDWSystem._InfoSystem IsNot Nothing Then DDWSystem.DoPodgladu(My.Resources.Systemy_DDW_INFO_End, My.Resources.Systemy_DDW_INFO_EndDesc, True, True)
            Catch ex As Threading.ThreadAbortException
                ' Rethrown so the abort from _Rozlacz is not treated as a device error.
                Throw
            Catch ex As Exception
                If Not Konczymy AndAlso DDWSystem IsNot Nothing AndAlso DDWSystem.Engine IsNot Nothing Then DDWSystem.Engine.Log.Send(My.Resources.Systemy_DDW_INFO_Desc & ex.Message, CydaRio.ILog.MessageType.Error130_WrongDataFromDevice)
                Threading.Thread.Sleep(0)
            Finally
                ' The channel is closed on every exit path from the thread.
                If Kanal IsNot Nothing Then
                    Kanal.Rozlacz()
                    Kanal = Nothing
                End If
            End Try
        End Sub
        ''' <summary>
        ''' Called from the disconnecting thread. Closing the socket makes the blocked Read return
        ''' or fail, ending ThreadProc.
        ''' </summary>
        Public Sub Zakoncz()
            Konczymy = True
            If Kanal IsNot Nothing Then Kanal.Rozlacz()
        End Sub
    End Class

    ''' <summary>Możliwe rodzaje podsystemów połączonych do jednego systemu</summary>
    Public Enum Types
        ''' <summary>
        ''' GL, GA and FB each make the constructor enable only that group, while Other keeps all
        ''' groups enabled.
        ''' </summary>
        GL
        GA
        FB
        Other
    End Enum

End Class

End Namespace
