' Connects to an HSI-88 feedback interface over a serial line and turns its replies into feedback
' state changes on HSI88Feedback elements. Two subdrivers wrap a serial port behind IHSISubdriver
' and report incoming bytes through DataReceived and failures through ErrorReceived.
' HSI88System.Polacz resets the receive parser, opens HSI_RS232, hooks both events and sends an
' "s" command that carries three module counts. Received bytes are framed one at a time by
' OnRxChar, and each complete message is copied into a Pakiet and queued. PrzetworzPakiety, posted
' through Engine.SynchContx, drains the queue and applies "i" messages to elements by address and
' bit.
Namespace HSI88
    Public Class HSI_RS232
        Inherits JH.CommBase.CommBase
        Implements IHSISubdriver
        ''' <summary>
        ''' Returned to the base class through CommSettings; Open overwrites its port and baud rate
        ''' before MyBase.Open reads them.
        ''' </summary>
        Private ParametryCom As New HSICommSettings
        Private Class HSICommSettings
            Inherits JH.CommBase.CommBase.CommBaseSettings
            Public Sub New()
                ' SetStandard sets the port, 19200 baud and CTS/RTS handshake, and the lines below
                ' override single fields. Open later replaces the port and baud with the system's
                ' values.
                SetStandard("COM1", 19200, Handshake.CtsRts)
                Me.AutoReopen = True
                Me.dataBits = 8
                Me.parity = Parity.None
                Me.stopBits = StopBits.One
                Me.sendTimeoutMultiplier = Convert.ToUInt32(1000)

                Me.port = "COM1"
            End Sub
        End Class

        Public Event DataReceived(ByVal buf As Byte(), ByVal len As Integer) Implements IHSISubdriver.DataReceived   'zdarzenie, ktore mamy zglaszac
        Public Event ErrorReceived(ByVal ex As Exception) Implements IHSISubdriver.ErrorReceived                    'zdarzenie, ktore mamy zglaszac

        ''' <summary>
        ''' Port and baud are copied first because the base class takes its settings from
        ''' CommSettings when MyBase.Open runs.
        ''' </summary>
        Public Sub Open(ByVal Params As HSI88System) Implements IHSISubdriver.Open
            ParametryCom.port = Params.Port
            ParametryCom.baudRate = Params.BaudRate
            MyBase.Open()
        End Sub

        Public Overloads Sub Close() Implements IHSISubdriver.Close
            MyBase.Close()
        End Sub

        Public Sub Write(ByVal Buff() As Byte, ByVal len As Integer) Implements IHSISubdriver.Write
            MyBase.Send(Buff, len)
        End Sub

        Public Function IsOpen() As Boolean Implements IHSISubdriver.IsOpen
            Return MyBase.Online
        End Function

        'Tego maja uzywac klasy pochodne
        Protected Overrides Function CommSettings() As JH.CommBase.CommBase.CommBaseSettings 'to trzeba zaimplementowac
            Return Me.ParametryCom
        End Function

        ''' <summary>
        ''' The base class hands over one byte per call, so each byte becomes a one-element array
        ''' and the event has the same shape as in HSI_RS232MS.
        ''' </summary>
        Protected Overrides Sub OnRxChar(ByVal ch As Byte)
            Dim buf(0) As Byte
            buf(0) = ch
            RaiseEvent DataReceived(buf, 1)
        End Sub

        Protected Overrides Sub OnRxException(ByVal e As System.Exception)
            RaiseEvent ErrorReceived(e)
        End Sub
    End Class

    Public Class HSI_RS232MS
        Implements IHSISubdriver
        Public Event DataReceived(ByVal buf As Byte(), ByVal len As Integer) Implements IHSISubdriver.DataReceived   'zdarzenie, ktore mamy zglaszac
        Public Event ErrorReceived(ByVal ex As Exception) Implements IHSISubdriver.ErrorReceived                    'zdarzenie, ktore mamy zglaszac

        Private SP As IO.Ports.SerialPort

        Public Sub Open(ByVal Params As HSI88System) Implements IHSISubdriver.Open
            ' A fresh SerialPort is created on each Open and released by Close; Write and IsOpen
            ' use SP directly, so they need Open to have run first.
            SP = New IO.Ports.SerialPort
            SP.BaudRate = Params.BaudRate
            SP.PortName = Params.Port
            SP.ReadTimeout = -1             'Nieskonczonosc. Nie ustawiac na 0 bo nie bedzie komunikacji
            SP.Parity = IO.Ports.Parity.None
            SP.StopBits = IO.Ports.StopBits.One
            ' Handlers are attached before SP.Open so bytes arriving right after opening are not
            ' missed.
            AddHandler SP.DataReceived, AddressOf SerialPort_DataReceived
            AddHandler SP.ErrorReceived, AddressOf SerialPort_ErrorReceived
            SP.Open()
        End Sub

        Public Sub Close() Implements IHSISubdriver.Close
            If Not (SP Is Nothing) Then
                SP.Close()
                ' Handlers are detached before disposal so the closed port keeps no delegates
                ' pointing back at this object.
                RemoveHandler SP.DataReceived, AddressOf SerialPort_DataReceived
                RemoveHandler SP.ErrorReceived, AddressOf SerialPort_ErrorReceived
                SP.Dispose()
                SP = Nothing
            End If
        End Sub

        Public Sub Write(ByVal Buff() As Byte, ByVal len As Integer) Implements IHSISubdriver.Write
            SP.Write(Buff, 0, len)
        End Sub

        Public Function IsOpen() As Boolean Implements IHSISubdriver.IsOpen
            Return SP.IsOpen
        End Function

        Private Sub SerialPort_DataReceived(ByVal sender As Object, ByVal e As IO.Ports.SerialDataReceivedEventArgs)
            Dim ile As Integer
            ' Reads everything pending in one call; with 7 bytes waiting, a 7-byte array is filled
            ' and raised. SerialPort raises this event on a secondary thread, so DataReceived
            ' listeners run there too.
            ile = SP.BytesToRead
            Dim buf(ile - 1) As Byte
            SP.Read(buf, 0, ile)
            RaiseEvent DataReceived(buf, ile)
        End Sub

        Private Sub SerialPort_ErrorReceived(ByVal sender As Object, ByVal e As IO.Ports.SerialErrorReceivedEventArgs)
            Dim E2 As String
            ' Maps each SerialError kind to fixed text and wraps it in an ApplicationException, so
            ' ErrorReceived carries the same type as the other subdriver.
            Select Case e.EventType
                Case IO.Ports.SerialError.Frame
                    E2 = "SerialPort: Frame error"
                Case IO.Ports.SerialError.Overrun
                    E2 = "SerialPort: Overrun error"
                Case IO.Ports.SerialError.RXOver
                    E2 = "SerialPort: RXOver error"
                Case IO.Ports.SerialError.RXParity
                    E2 = "SerialPort: RXParity error"
                Case IO.Ports.SerialError.TXFull
                    E2 = "SerialPort: TXFull error"
                Case Else
                    E2 = "SerialPort: Unknown error"
            End Select
            RaiseEvent ErrorReceived(New ApplicationException(E2))
        End Sub
    End Class


    ''' <summary>
    ''' Copies the first pDlugosc bytes, so the caller can reuse its buffer right after
    ''' construction; pDlugosc must not exceed the length of pBufor.
    ''' </summary>
    Public Class Pakiet
        Public ReadOnly Dlugosc As Integer
        Public Bufor() As Byte
        Public Sub New(ByVal pDlugosc As Integer, ByVal pBufor() As Byte)
            Dlugosc = pDlugosc
            ReDim Bufor(pDlugosc - 1)
            Array.Copy(pBufor, Bufor, pDlugosc)
        End Sub
    End Class

    <Serializable()> _
    Public Class HSI88System
        Inherits SystemBaza

        ''' <summary>
        ''' Used as the index into _IloscModulow: Lewy is 0, Srodkowy 1 and Prawy 2.
        ''' </summary>
        Public Enum RodzajePodlaczen
            Lewy
            Srodkowy
            Prawy
        End Enum

        Public BaudRate As Integer = 9600
        Private m_Subdriver As IHSISubdriver     'polaczenie z HSI-88

        ''' <summary>
        ''' Initial capacity 10, growth factor 5. Filled from the receive path and emptied by
        ''' PrzetworzPakiety, so every access locks SyncRoot.
        ''' </summary>
        Private KolejkaGlowna As New System.Collections.Queue(10, 5.0!)

        Public Sub New()
            MyBase.New("HSI-88")
            CzasAwarii = 0
            CzasPrzelaczenia = 0
            _IloscModulow(0) = 0
            _IloscModulow(1) = 0
            _IloscModulow(2) = 0
        End Sub

        'Konstruktor dla serializacji
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            m_Port = info.GetString("Port")

            ' Reads the keys that GetObjectData writes for the three module counts.
            _IloscModulow(0) = info.GetInt32("IloscModulow0")
            _IloscModulow(1) = info.GetInt32("IloscModulow1")
            _IloscModulow(2) = info.GetInt32("IloscModulow2")
        End Sub

        'Dla serializacji
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            info.AddValue("Wersja2", 1)
            info.AddValue("Port", m_Port)
            info.AddValue("IloscModulow0", _IloscModulow(0))
            info.AddValue("IloscModulow1", _IloscModulow(1))
            info.AddValue("IloscModulow2", _IloscModulow(2))
        End Sub

        Public Overrides Function Rodzaj() As String
            Return "HSI88"
        End Function

        ''' <summary>
        ''' Only the feedback kind yields a new element, an HSI88Feedback; every other kind gives an
        ''' empty list.
        ''' </summary>
        Public Overrides Function PodajListeNowychElementow(ByVal RodzajCzujki As DccItemTypes) As System.Collections.ArrayList
            Dim L As New System.Collections.ArrayList
            Select Case RodzajCzujki
                Case DccItemTypes.InformacjaZwrotna
                    L.Add(New HSI88Feedback)
                Case DccItemTypes.DekoderZwrotnicy
                    'Do nothing
                Case DccItemTypes.DekoderUrzadzen
                    'Do nothing
            End Select
            Return L
        End Function

        Public Overrides Function PodajListePasujacychElementow(ByVal RodzajCzujki As DccItemTypes) As System.Collections.ArrayList
            Dim L As New System.Collections.ArrayList
            Dim E As SystemElementBaza
            ' Only HSI88Feedback elements are returned, and only when feedback items are asked
            ' for; any other kind gives an empty list.
            For Each E In Elementy
                If TypeOf E Is HSI88Feedback Then
                    If RodzajCzujki = DccItemTypes.InformacjaZwrotna Then
                        L.Add(E)
                    End If
                End If
            Next
            Return L
        End Function


        Friend mInfoSystem As PodgladInfo
        Public Overrides Sub WlaczPodglad(ByVal InfoSystem As PodgladInfo)
            mInfoSystem = InfoSystem
        End Sub


        ''' <summary>
        ''' Upper bound 2, so three slots, one per RodzajePodlaczen value.
        ''' </summary>
        Private _IloscModulow(2) As Integer
        Default Public Property IloscModulow(ByVal r As RodzajePodlaczen) As Integer
            Get
                Return _IloscModulow(r)
            End Get
            Set(ByVal Value As Integer)
                ' SetDirty runs only on a real change, so assigning the same count leaves the
                ' system unmodified.
                If _IloscModulow(r) <> Value Then
                    _IloscModulow(r) = Value
                    SetDirty()
                End If
            End Set
        End Property

        Private m_Port As String
        Public Property Port() As String
            Get
                Return m_Port
            End Get
            Set(ByVal Value As String)
                If m_Port <> Value Then
                    m_Port = Value
                    SetDirty()
                End If
            End Set
        End Property

        Friend Overrides Sub Polacz()
            ' Engine is needed later for posting packet processing and for logging.
            If Engine Is Nothing Then Throw New NotSupportedException("Engine=nothing")

            ' Clears the parser state so bytes left from an earlier session cannot prefix the
            ' first new message.
            Init()
            m_Subdriver = New HSI_RS232
            Try
                AddHandler m_Subdriver.ErrorReceived, AddressOf ErrorReceived
                AddHandler m_Subdriver.DataReceived, AddressOf DataReceived
                ' If opening fails, both handlers are removed and the error is rethrown with the
                ' port and system name added.
                m_Subdriver.Open(Me)
            Catch ex As Exception
                RemoveHandler m_Subdriver.ErrorReceived, AddressOf ErrorReceived
                RemoveHandler m_Subdriver.DataReceived, AddressOf DataReceived
                Throw New ApplicationException(String.Format(My.Resources.Systemy_HSI88_Connect_Err, Port, Nazwa) & ": " & ex.Message)
            End Try

            Try
                ' Status is set before sending, so that if sending fails Rozlacz does not skip its
                ' work and the port is still closed.
                m_Status_Tryb = DccEngine.PowerStatuses.Status_0Normalny
                ' Command layout is "s", the three module counts, then CR; counts 2, 1, 0 give 73
                ' 02 01 00 0d. CByte throws for values outside 0–255, which leads to Rozlacz and a
                ' rethrow.
                Dim b(4) As Byte
                b(0) = Asc("s"c)
                b(1) = CByte(_IloscModulow(0))
                b(2) = CByte(_IloscModulow(1))
                b(3) = CByte(_IloscModulow(2))
                b(4) = 13
                WyslijKomende(b, 5)
            Catch ex As Exception
                Rozlacz()
                Throw
            End Try
        End Sub

        Friend Overrides Sub Rozlacz()
            ' The guard makes repeated calls do nothing. Errors from Close are logged, and the
            ' status still becomes disconnected.
            If m_Status_Tryb <> DccEngine.PowerStatuses.Status_9Rozlaczony Then
                Try
                    If Not m_Subdriver Is Nothing Then
                        RemoveHandler m_Subdriver.DataReceived, AddressOf DataReceived
                        RemoveHandler m_Subdriver.ErrorReceived, AddressOf ErrorReceived
                        m_Subdriver.Close()
                    End If
                Catch ex As Exception
                    Engine.Log_Exception(ex, Nazwa & ": ")
                End Try
                m_Status_Tryb = DccEngine.PowerStatuses.Status_9Rozlaczony
            End If
        End Sub

        Friend Overrides Function ZmienStatus(ByVal nowy As DccEngine.PowerStatuses) As Boolean
            ' Accepts every requested status without acting on it.
            Return True
        End Function


        Friend Sub PrzeslijPakietDoGlownejKolejki(ByVal m As Pakiet)
            SyncLock KolejkaGlowna.SyncRoot
                KolejkaGlowna.Enqueue(m)
            End SyncLock
            ' One post per packet, but each run drains the whole queue, so later posts may find it
            ' empty and return at once.
            Engine.SynchContx.Post(AddressOf PrzetworzPakiety, Nothing)
        End Sub

        Public Sub PrzetworzPakiety(ByVal dummy As Object)
            Try
                Do
                    Dim pak As Pakiet
                    SyncLock KolejkaGlowna.SyncRoot
                        ' The lock covers only the dequeue, so element updates run without holding
                        ' it.
                        If KolejkaGlowna.Count = 0 Then
                            pak = Nothing
                        Else
                            pak = CType(KolejkaGlowna.Dequeue(), Pakiet)
                        End If
                    End SyncLock
                    If pak Is Nothing Then Exit Do

                    ' Only "i" messages are acted on; all other queued packets are dropped.
                    If pak.Bufor(0) = Asc("i"c) Then
                        ObslugaFeedback(pak)
                    End If
                Loop
            Catch ex As Exception
                ' With no Engine to log to, the exception is passed on to the caller.
                If Not Engine Is Nothing Then
                    Engine.Log_Exception(ex, Nazwa)
                Else
                    Throw
                End If
            End Try
        End Sub

        Private Sub ObslugaFeedback(ByVal m As Pakiet)
            ' Six bytes is the smallest "i" message with one group: letter, count, three data
            ' bytes and CR.
            If m.Dlugosc < 6 Then Return
            ' Groups of three start at index 2: address, bits 8–15, bits 0–7. For count 2 the
            ' length is 9 and i takes 2 and 5, so the closing CR is never read as data.
            For i As Integer = 2 To m.Dlugosc - 2 Step 3
                Dim m_Addr As Integer = m.Bufor(i)

                'obsluga Feedback'ow, wiec spr.czy jakis takie element ma taki adres
                Dim E As HSI88Feedback
                For Each E In Elementy
                    ' Every element with a matching address is updated, so several inputs on one
                    ' module are all refreshed from the same group.
                    If E.Adres = m_Addr Then
                        'Zgadza sie
                        Dim ostbyte As Integer = 0
                        ' Sub-addresses 0–7 test the third byte of the group and 8–15 the second;
                        ' sub-address 10 tests bit 2 of Bufor(i + 1).
                        If E.SubAdres <= 7 Then
                            If (m.Bufor(i + 2) And (1 << E.SubAdres)) <> 0 Then ostbyte = 1
                        Else
                            If (m.Bufor(i + 1) And (1 << (E.SubAdres - 8))) <> 0 Then ostbyte = 1
                        End If
                        ' Passes 1 when the bit is set and 0 otherwise.
                        E.Feedback(ostbyte)
                    End If
                Next
            Next
        End Sub

        Public Overrides Function IsLocSupported() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Holds up to 111 bytes of the message being framed; it is reused after each message.
        ''' </summary>
        Private Bufor(110) As Byte
        Private WBuforze As Integer = 0
        Private Dlugosc As Integer
        ''' <summary>
        ''' When set, bytes are dropped until the next CR, which resynchronizes framing.
        ''' </summary>
        Private CzekamyNaCR As Boolean = False

        Private Sub Init()
            WBuforze = 0
            CzekamyNaCR = False
            Dlugosc = 0
        End Sub

        Private Sub DataReceived(ByVal b As Byte(), ByVal len As Integer)
            For i As Integer = 0 To len - 1
                Me.OnRxChar(b(i))
            Next
        End Sub

        Protected Sub OnRxChar(ByVal ch As Byte)

            ' Once the buffer is full, further bytes are not stored and the parser waits for CR to
            ' discard the message.
            If WBuforze <= UBound(Bufor) Then
                Bufor(WBuforze) = ch
                WBuforze += 1
            Else
                CzekamyNaCR = True
            End If
            If CzekamyNaCR Then
                If ch = 13 Then
                    ' The dropped bytes are shown, then all framing state resets for the next
                    ' message.
                    DoPodgladu(My.Resources.Systemy_HSI88_Driver_Skipped, Bufor, WBuforze)
                    WBuforze = 0
                    CzekamyNaCR = False
                    Dlugosc = 0
                End If
            Else
                ' The first byte decides the length: "i" and "m" wait for a count byte, "t" and
                ' "s" are three bytes, a lone CR is dropped, and anything else is discarded up to
                ' CR.
                If WBuforze = 1 Then
                    Select Case Bufor(0)
                        Case Asc("i"c), Asc("m"c)
                            'continue
                        Case Asc("t"c)
                            Dlugosc = 3
                        Case Asc("s"c)
                            Dlugosc = 3
                        Case 13
                            WBuforze = 0 'IGNORE LEADING CR
                        Case Else
                            CzekamyNaCR = True
                    End Select
                ElseIf (WBuforze = 2) And (Dlugosc = 0) Then
                    Select Case Bufor(0)
                        Case Asc("i"c), Asc("m"c)
                            ' Letter, count, three bytes per module and CR; count 2 gives 9. Large
                            ' counts exceed the 111-byte buffer and end in discard mode.
                            Dlugosc = Bufor(1) * 3 + 3
                        Case Else
                            CzekamyNaCR = True
                    End Select
                ElseIf WBuforze >= Dlugosc Then
                    If ch <> 13 Then
                        DoPodgladu(My.Resources.Systemy_HSI88_Driver_Skipped, Bufor, WBuforze)
                    Else
                        DoPodgladu(My.Resources.Systemy_HSI88_Driver_Received, Bufor, WBuforze)
                        ' Pakiet copies the bytes, so the buffer can be reset on the next lines.
                        PrzeslijPakietDoGlownejKolejki(New Pakiet(WBuforze, Bufor))
                    End If
                    WBuforze = 0
                    CzekamyNaCR = False
                    Dlugosc = 0
                End If
            End If

        End Sub


        Private Sub WyslijKomende(ByVal inbuf() As Byte, ByVal inlen As Integer)
            ' Every command must end with CR.
            If inbuf(inlen - 1) <> 13 Then Throw New ApplicationException("Internal error: Last character isn't CR")
            DoPodgladu(My.Resources.Systemy_HSI88_Driver_Sending, inbuf, inlen)
            m_Subdriver.Write(inbuf, inlen)
        End Sub


        Private Sub ErrorReceived(ByVal e As System.Exception)
            If Not mInfoSystem Is Nothing Then
                mInfoSystem.NoweInfo(Me, My.Resources.Systemy_HSI88_Driver_Err & e.Message)
            End If
        End Sub

        'Na podglad
        Private Sub DoPodgladu(ByVal Tekst As String, ByVal buf() As Byte, ByVal dlug As Integer)
            If mInfoSystem Is Nothing Then Exit Sub
            Dim [out] As New System.Text.StringBuilder
            ' Each line of the preview begins with a local timestamp.
            [out].AppendFormat("{0:yyyy-MM-dd HH:mm:ss} ", Now)
            [out].Append(Tekst)
            [out].Append(PodajOpisWiadomosci(buf, dlug))
            [out].Append(vbCrLf)
            [out].Append("   ")
            For i As Integer = 0 To dlug - 1
                [out].AppendFormat("{0:x2} ", buf(i))
            Next
            mInfoSystem.NoweInfo(Me, [out].ToString)
        End Sub

        ''' <summary>
        ''' Shows the first byte as a character and the rest as colon-separated hex; 73 02 01 00 0d
        ''' becomes "s: 02:01:00:0d". Zero length returns an empty string.
        ''' </summary>
        Public Shared Function PodajOpisWiadomosci(ByVal buf() As Byte, ByVal dlugosc As Integer) As String
            If dlugosc = 0 Then Return ""
            Dim b As String
            b = Chr(buf(0)) & ": "
            For i As Integer = 1 To dlugosc - 1
                b = b & buf(i).ToString("x2")
                If i <> dlugosc - 1 Then b = b & ":"
            Next
            Return b
        End Function
    End Class

    <Serializable()> _
    Public Class HSI88Feedback
        Inherits SystemElementBaza

        Public Sub New()
            MyBase.New(My.Resources.DCCItemName_Feedback, RodzajeAdresowania.InformacjaZwrotna, 1, 0, 15)
            ' Starting at -1 means the first reported 0 or 1 always counts as a change and is
            ' raised.
            m_Stan = -1
        End Sub

        'Konstruktor dla serializacji
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context, RodzajeAdresowania.InformacjaZwrotna, 1, 0, 15)
            m_Stan = -1
            ' Streams older than version 2 keep the sub-address under "NrWyjscia"; newer ones
            ' leave it to the base constructor.
            If info.GetInt32("Wersja") < 2 Then
                SubAdres = info.GetInt32("NrWyjscia")
            End If
        End Sub

        'Dla serializacji
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            ' "NrWyjscia" is still written, so the key the constructor looks for in older streams
            ' keeps its meaning.
            info.AddValue("NrWyjscia", SubAdres)
            info.AddValue("Wersja3", 2)
        End Sub


        Public Overrides Function ToString() As String
            ' The address and sub-address are added only when the element belongs to a system.
            If Me.System Is Nothing Then
                Return Nazwa
            Else
                Return Nazwa & " " & String.Format(My.Resources.Systemy_HSI88Feedback_Name, Adres, SubAdres)
            End If
        End Function

        Public Sub Feedback(ByVal Nowystan As Integer)
            ' Only a change of state raises ZmianaStanu_FeedBack, so repeated reports of the same
            ' bit are ignored.
            If Nowystan <> m_Stan Then
                m_Stan = Nowystan
                ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.NormalFeedback, Nothing)
            End If
        End Sub
    End Class
End Namespace
