' Implements IRemoteClient over SRCP. Init opens the main command connection, negotiates the
' protocols, downloads the layout as hex text and loads a DccEngine from it. Connect then starts
' the session, reads the subsystem description, synchronises the clock and starts the info
' listener thread. SendToServer encodes client messages as commands on the main channel and routes
' each reply through ProcessInfoMsg. Calls must go New, Init, Connect and only then SendToServer;
' a failure in Init or Connect closes the open channels through DisconectInternal before the
' exception is rethrown.
Option Strict On : Option Explicit On

Imports CydaRio

Partial Public Class SRCP_RemoteClient
    Implements IRemoteClient

#Region "constructor/destructor"
    '=====================================================
    ' constructor/destructor
    '=====================================================

    Public Sub New(ByVal ServerAddress As String)
        m_AdresSerwera = ServerAddress
    End Sub
#End Region

#Region "properties"
    '=====================================================
    ' properties
    '=====================================================
    Public ReadOnly Property AdresSerwera() As String
        Get
            Return Me.m_AdresSerwera
        End Get
    End Property

#End Region

#Region "public methods"
    '=====================================================
    ' public methods
    '=====================================================

    Public Function Init() As DccEngine Implements IRemoteClient.Init
        Dim Bufor As SRCP_TCPChannel.Odpowiedz = Nothing
        Try
            ' This is not an info channel, so its reads fail after m_SerwerTimeout milliseconds
            ' instead of blocking indefinitely.
            MainChannel = New SRCP_TCPChannel("RemoteClient", False, AdresSerwera, m_Port, m_SerwerTimeout, True)
            MainChannel.Read()
            MainChannel.WriteAndRead("SET PROTOCOL SRCP 0.8")
            MainChannel.WriteAndRead("SET PROTOCOL GBBEXT 0.2")
            ' Recorded after the protocol handshake and passed on to
            ' SRCP_ClientToServerMessage2Set by SendToServer.
            m_VelvatorExtVer = 2

            MainChannel.WriteAndRead("GET PLANSZA BIN", Bufor)
            Dim znaki() As String = Bufor.Bufor.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            ' The expected reply looks like "t 100 PLANSZA BIN 3 0A1B 2C": token 4 is the byte
            ' count and tokens 5 onward are hex chunks. UBound > 4 requires at least one chunk.
            If UBound(znaki) > 4 AndAlso znaki(1) = "100" AndAlso znaki(2) = "PLANSZA" AndAlso znaki(3) = "BIN" Then
                Dim dlug As Integer = CInt(znaki(4))
                Dim dostepne As Long = 0
                For j As Integer = 5 To znaki.GetUpperBound(0)
                    ' Totals the bytes the chunks can hold, so the declared count can be checked
                    ' before the array is allocated. For example, chunks "0A1B" and "2C" give 2 +
                    ' 1 = 3.
                    dostepne += znaki(j).Length \ 2
                Next j
                ' A negative count, or one larger than the chunks can supply, is rejected before
                ' allocation.
                If dlug < 0 OrElse dlug > dostepne Then
                    Throw New ApplicationException("Wrong number of bytes for image")
                End If
                Dim bufor2(dlug - 1) As Byte
                Dim czyGotowe As Integer = 0
                Dim ex As Exception = Nothing
                For j As Integer = 5 To znaki.GetUpperBound(0)
                    Dim s As String = znaki(j)
                    ' Each byte is two hex digits, so a chunk of odd length cannot be decoded.
                    If ((s.Length Mod 2) <> 0) Then
                        ex = New ApplicationException("Wrong number of bytes in packet: " & znaki(j))
                        Exit For
                    End If
                    For i As Integer = 0 To s.Length - 1 Step 2
                        Dim v As Integer = Convert.ToInt32(s.Substring(i, 2), 16)
                        ' Stops before writing past the declared count. This catches odd-length
                        ' tails the earlier estimate rounded down.
                        If czyGotowe >= dlug Then
                            ex = New ApplicationException("Wrong number of bytes for image")
                            Exit For
                        End If
                        bufor2(czyGotowe) = CByte(v)
                        czyGotowe += 1
                    Next i
                    If ex IsNot Nothing Then Exit For
                Next j
                ' Catches replies that supplied fewer bytes than declared, which the loop alone
                ' would not detect.
                If ex Is Nothing AndAlso czyGotowe <> dlug Then
                    ex = New ApplicationException("Wrong number of bytes for image")
                End If
                If ex IsNot Nothing Then Throw ex
                ' The engine is loaded from the decoded bytes and given a reference back to this
                ' client before being stored and returned.
                Dim Eng As DccEngine = DccEngine.Load(New System.IO.MemoryStream(bufor2))
                Eng.RemoteClient = Me
                Me.Engine = Eng
                Return Eng
            End If
            Throw New ApplicationException("Wrong answer for GET PLANSZA: " & Bufor.Bufor)
        Catch ex As Exception
            ' Closes anything already opened, so a failed Init leaves no connection behind before
            ' the exception is rethrown.
            DisconectInternal()
            Throw
        End Try
    End Function

    Public Sub Connect() Implements IRemoteClient.Connect
        Dim Bufor As SRCP_TCPChannel.Odpowiedz = Nothing
        Try
            ' A reply such as "t 200 OK 7" sets MainChannelID to 7. Without an OK token it stays
            ' -1, and the info filter then matches no channel.
            MainChannel.WriteAndRead("GO", Bufor)
            ' Set before the remaining steps, so a later failure reaches DisconectInternal, which
            ' clears it again.
            m_isConnected = True
            Dim Slowa() As String = Bufor.Bufor.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If Slowa.GetUpperBound(0) >= 3 AndAlso Slowa(2) = "OK" Then
                Me.MainChannelID = Integer.Parse(Slowa(3))
            End If

            MainChannel.WriteAndRead("GET " & NrPodsystemu & " DESCRIPTION", Bufor)
            Slowa = Bufor.Bufor.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Descr_Dekoduj(Slowa)

            ' Codes 424 and 601 are accepted: WriteAndRead then returns False and both clock steps
            ' are skipped without an exception.
            If MainChannel.WriteAndRead("INIT 0 TIME " & Engine.Clock_FX & " " & Engine.Clock_FY, Bufor, 424, 601) Then
                Dim s() As String = Bufor.Bufor.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                ' At least eight tokens are needed because s(6) and s(7) are read as the clock FX
                ' and FY. A shorter or undecodable reply is only logged.
                If s Is Nothing OrElse s.GetUpperBound(0) < 7 OrElse Not Engine.SRCP_TIME_DecodeINIT(s) Then
                    Engine.Log.Send("INIT TIME: Wrong answer: " & Bufor.Bufor, ILog.MessageType.info)
                Else
                    Engine.Clock_SetFX_FY(CInt(s(6)), CInt(s(7)))
                End If
                If MainChannel.WriteAndRead("GET 0 TIME", Bufor) Then
                    Engine.SRCP_TIME_Decode(Bufor.Bufor.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
                End If
            End If

            Info_Thread = New System.Threading.Thread(AddressOf Info_ThreadProc)
            Info_Thread.Name = "RemoteClient: INFO"
            Info_Thread.Start()
            ' Waits 250 ms after starting the thread so the info connection has time to begin.
            ' Nothing checks that its handshake finished.
            System.Threading.Thread.Sleep(250)
        Catch ex As Exception
            DisconectInternal()
            Throw
        End Try
    End Sub

    Friend Sub Disconnect() Implements IRemoteClient.Disconnect
        ' Runs only while connected. The Finally keeps the flag cleared even if closing throws.
        If isConnected Then
            Try
                DisconectInternal()
            Finally
                m_isConnected = False
            End Try
        End If
    End Sub

#End Region

#Region "private properties and methods"
    '=====================================================
    ' private properties and methods
    '=====================================================

    Private Sub DisconectInternal()
        ' The info channel is closed first. It has no receive timeout, so closing it releases the
        ' thread blocked in Read; Join then waits for that thread's Finally to run.
        If Info_Channel IsNot Nothing Then
            Info_Channel.Close()
        End If
        If Info_Thread IsNot Nothing Then
            Info_Thread.Abort()
            Info_Thread.Join()
            Info_Thread = Nothing
        End If
        If MainChannel IsNot Nothing Then
            MainChannel.Close()
            MainChannel = Nothing
        End If
        Me.m_isConnected = False
    End Sub

    Public Sub Descr_Dekoduj(ByVal s() As String)
        ' The reply must name this subsystem, as in "t 100 INFO 1 DESCRIPTION GL FB POWER". Every
        ' flag is then cleared and only the listed ones are set again; otherwise the flags keep
        ' their current values.
        If UBound(s) >= 5 AndAlso s(1) = "100" AndAlso s(2) = "INFO" AndAlso s(4) = "DESCRIPTION" AndAlso CDbl(s(3)) = NrPodsystemu Then
            Obsluguje_GL = False
            Obsluguje_GA = False
            Obsluguje_BL = False
            Obsluguje_POWER = False
            Obsluguje_FB = False
            Obsluguje_SM = False
            Obsluguje_MAP = False
            ' Tokens not in the list are ignored.
            For i As Integer = 5 To UBound(s)
                Select Case s(i)
                    Case "GL" : Obsluguje_GL = True
                    Case "GA" : Obsluguje_GA = True
                    Case "BL" : Obsluguje_BL = True
                    Case "POWER" : Obsluguje_POWER = True
                    Case "FB" : Obsluguje_FB = True
                    Case "SM" : Obsluguje_SM = True
                    Case "MAP" : Obsluguje_MAP = True
                End Select
            Next i
        End If
    End Sub

#End Region

#Region "IRemoteClient methods"
    Public Sub SendToServer(ByVal itm As IRemoteClient.ClientToServerMessage) Implements IRemoteClient.SendToServer
        ' Precondition: Connect must have succeeded, since MainChannel and Engine are used below.
        If Not isConnected Then
            Throw New ApplicationException("Internal error: SendToServer but not connected!")
        End If
        Dim Bufor As SRCP_TCPChannel.Odpowiedz = Nothing

        Dim txt As String = Nothing
        ' A False result from the engine means the operation could not be encoded, so the
        ' operation number is reported instead.
        If Engine.SRCP_ClientToServerMessage2Set(itm, NrPodsystemu, txt, VelvatorExtVer) Then
            ' A code of 400 or above throws here, with the command text appended by WriteAndRead.
            MainChannel.WriteAndRead(txt, Bufor)
            ' The reply goes through the same filter as info lines, so an INFO-shaped reply raises
            ' OnMessageFromServer unless it is tagged with MainChannelID.
            ProcessInfoMsg(Bufor)
        Else
            Throw New ApplicationException("Internal error: Unknown operation: " & CInt(itm.Operation))
        End If
    End Sub

#End Region

End Class
