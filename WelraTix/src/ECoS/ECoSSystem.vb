' Talks to a command station over TCP with line-based text commands, matches each reply to the
' command that caused it, and turns unsolicited events into updates of trains, feedback sensors
' and switches. An input thread reads lines and assembles each message from a <REPLY or <EVENT
' header up to an <END line. A reply whose command text equals the pending CurrentItem completes
' that item's callback; every other message goes to InputQueue and is handled by PrzetworzPakiety
' on the engine's synchronization context. An output thread sends the next queued command only
' when none is pending, so at most one is in flight, and it drops a pending one with a timeout
' error after 10 seconds. SendSynch wraps SendAsynch with a 2 second wait; Polacz opens the socket
' and starts both threads before any SendSynch call, and _Rozlacz undoes this in reverse.
Imports System.Runtime.Serialization
Imports CydaRio
Imports System.Threading
Imports System.Net.Sockets
Imports System.IO
Imports System.Text
Imports MessageType = CydaRio.ILog.MessageType

Namespace ECoS

''' <summary>
''' Serializable, but GetObjectData stores only the server address, the port and a "Wersja2" marker
''' on top of the base data; sockets, threads and queues are rebuilt by Polacz.
''' </summary>
<Serializable()> _
Public Class ECoSSystem
    Inherits SystemBaza

#Region "Odbieranie informacji od ECoS (InputProcess)"
    ''' <summary>
    ''' Holds messages that matched no pending command. The input thread fills it and the
    ''' synchronization context drains it, so every access locks the queue itself. The 10 is only an
    ''' initial capacity.
    ''' </summary>
    Private InputQueue As New Queue(Of ECoSMessage)(10)
    ''' <summary>
    ''' The single command that has been written and is waiting for its reply. The output thread
    ''' sets it, and it is cleared by a matching reply in NewMsgReceived or by the timeout in
    ''' OutputProcess. Both of those paths run under CurrentItem_Sync.
    ''' </summary>
    Private CurrentItem As OutputQueueItem
    Private CurrentItem_Sync As New Object
    ''' <summary>
    ''' Message being assembled from incoming lines; only InputProcess touches it, and it is reset
    ''' to Nothing once the &lt;END line arrives.
    ''' </summary>
    Private InputMsg As ECoSMessage
    Private InputThread As Threading.Thread

    ''' <summary>
    ''' One parsed station message. Lines keeps every raw line, header and &lt;END line included;
    ''' cmd is the text after the first space of the header; ErrNo and ErrText come from the &lt;END
    ''' line.
    ''' </summary>
    Public Class ECoSMessage
        Public Enum Types
            ReplyMsg
            EventMsg
        End Enum
        Public Type As Types
        Public cmd As String
        Public Lines() As String
        Public ErrNo As Integer
        Public ErrText As String

        ''' <summary>
        ''' Builds a one-line dump for the preview and for error texts: a type prefix, then each
        ''' line followed by "|". Example: lines "&lt;REPLY x&gt;" and "&lt;END 0&gt;" give "REPLY:
        ''' &lt;REPLY x&gt;|&lt;END 0&gt;|".
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim sb As New StringBuilder
            Select Case Type
                Case Types.ReplyMsg
                    sb.Append("REPLY: ")
                Case Types.EventMsg
                    sb.Append("EVENT: ")
            End Select
            If Lines IsNot Nothing Then
                For Each s As String In Lines
                    sb.Append(s)
                    sb.Append("|")
                Next
            End If
            Return sb.ToString
        End Function

    End Class

    ''' <summary>
    ''' Runs on InputThread and blocks on ReadLine; Nothing means the stream has ended, so the loop
    ''' exits. A ThreadAbortException from _Rozlacz ends the thread quietly. Other errors are logged
    ''' only while the status is not disconnected, because closing the stream during teardown also
    ''' makes ReadLine fail.
    ''' </summary>
    Private Sub InputProcess(ByVal obj As Object)
        Try
            Do
                Dim Linia As String = TcpReader.ReadLine
                If Linia Is Nothing Then Exit Do
                If InputMsg Is Nothing Then InputMsg = New ECoSMessage
                With InputMsg
                    Dim Dodaj As Boolean = True
                    ' The header is checked only while the message is still empty. A line that
                    ' arrives before any <REPLY or <EVENT header is dropped, so stray text between
                    ' messages cannot start a message.
                    If .Lines Is Nothing OrElse .Lines.Length = 0 Then
                        Dodaj = False
                        If Linia.StartsWith("<REPLY") Then
                            .Type = ECoSMessage.Types.ReplyMsg
                            Dodaj = True
                        ElseIf Linia.StartsWith("<EVENT") Then
                            .Type = ECoSMessage.Types.EventMsg
                            Dodaj = True
                        End If
                    End If
                    If Dodaj Then
                        ' Lines grows by one slot per line: it is created with one element, then
                        ' extended with ReDim Preserve, and the new line goes into the last slot.
                        If .Lines Is Nothing Then
                            ReDim .Lines(0)
                        Else
                            ReDim Preserve .Lines(.Lines.GetUpperBound(0) + 1)
                        End If
                        .Lines(.Lines.GetUpperBound(0)) = Linia
                        ' An <END line closes the message. InputMsg is cleared before dispatch so
                        ' that the next line read starts a fresh message.
                        If Linia.StartsWith("<END") Then
                            Dim Msg As ECoSMessage = InputMsg
                            InputMsg = Nothing
                            NewMsgReceived(Msg)
                        End If
                    End If
                End With
            Loop
        Catch ex As ThreadAbortException
        Catch ex As Exception
            If Status_Tryb <> DccEngine.PowerStatuses.Status_9Rozlaczony Then
                Engine.Log_Exception(ex, "ECoS: InputProcess")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Parses header and end line, then routes the message. Header "&lt;REPLY get(1, status)&gt;"
    ''' (22 chars, first space at 6) gives cmd = Substring(7, 14) = "get(1, status)"; an event
    ''' header "&lt;EVENT 1000&gt;" gives cmd "1000". End line "&lt;END 0 (OK)&gt;": spaces at 4 and
    ''' 6, so ErrNo = "0"; the "(" moves en to 7, and ErrText = Substring(8, 12-7-3) = "OK", which
    ''' drops ")&gt;". Parse errors are only logged, so the message is then neither matched nor
    ''' queued.
    ''' </summary>
    Private Sub NewMsgReceived(ByVal Msg As ECoSMessage)
        Try
            ' A message needs at least a header and an end line; fewer lines cannot be parsed.
            If Msg.Lines.GetUpperBound(0) < 1 Then Throw New ApplicationException("ECoSMessage must have 2 lines or more!")
            Dim ss As Integer = Msg.Lines(0).IndexOf(" ")
            If ss >= 0 Then
                If Not Msg.Lines(0).EndsWith(">") Then ThrowBlad("Missing '>' on end of first line!", Msg)
                Msg.cmd = Msg.Lines(0).Substring(ss + 1, Msg.Lines(0).Length - ss - 2)
            End If
            Dim en As Integer
            Dim Ostatnia As String = Msg.Lines(Msg.Lines.GetUpperBound(0))
            ' If the last line has fewer than two spaces, ErrNo stays 0 and the message counts as
            ' successful.
            If Not Ostatnia.EndsWith(">") Then ThrowBlad("Missing '>' on end of last line!", Msg)
            ss = Ostatnia.IndexOf(" ")
            If ss >= 0 Then
                en = Ostatnia.IndexOf(" ", ss + 1)
                If en >= 0 Then
                    Msg.ErrNo = Integer.Parse(Ostatnia.Substring(ss + 1, en - ss - 1))
                    If Ostatnia.Chars(en + 1) = "(" Then en = en + 1
                    Msg.ErrText = Ostatnia.Substring(en + 1, Ostatnia.Length - en - 3)
                End If
            End If
            Ostatnia = Nothing

            DoPodgladu("ECOS", Msg.ToString)

            ' Matching and clearing CurrentItem must be atomic with the timeout check in
            ' OutputProcess. Otherwise a reply and a timeout could both complete the same item.
            SyncLock CurrentItem_Sync
                ' A reply is matched to the pending item only by the exact command text. Events,
                ' unmatched replies and late replies to items that already timed out all take the
                ' Else branch.
                If CurrentItem IsNot Nothing AndAlso CurrentItem.cmd = Msg.cmd Then
                    Dim itm As OutputQueueItem = CurrentItem
                    CurrentItem = Nothing
                    ' The slot is freed and the output thread is woken before the callback runs,
                    ' so the next command can go out without waiting for the 500 ms poll.
                    OutputQueue_ProcessNewItem_Signal.Set()
                    itm.Msg = Msg
                    If itm.callback IsNot Nothing Then
                        ' A non-zero ErrNo is turned into an exception that carries the number,
                        ' the text and the message dump, and it is handed to the callback instead
                        ' of a plain success.
                        If itm.Msg.ErrNo = 0 Then
                            itm.callback.CallCallback(itm.Msg)
                        Else
                            Dim blad As New ApplicationException(Nazwa & ": " & itm.Msg.ErrNo & " - " & itm.Msg.ErrText & " (" & itm.Msg.ToString & ")")
                            itm.callback.CallCallback(itm.Msg, blad)
                        End If
                    End If
                Else
                    ' Unmatched messages are always queued for PrzetworzPakiety, and those
                    ' carrying an error are also written to the communication log.
                    PrzeslijPakietDoGlownejKolejki(Msg)
                    If Msg.ErrNo <> 0 Then DoLogu(Msg.ToString, MessageType.CommError)
                End If
            End SyncLock
        Catch ex As Exception
            Engine.Log_Exception(ex, "ECoS: InputParser")
        End Try
    End Sub

    ''' <summary>
    ''' Enqueues under the queue lock and then posts PrzetworzPakiety to the engine's context. Each
    ''' posted call drains the whole queue, so a later posted call may find it already empty and
    ''' return at once.
    ''' </summary>
    Private Sub PrzeslijPakietDoGlownejKolejki(ByVal m As ECoSMessage)
        SyncLock InputQueue
            InputQueue.Enqueue(m)
        End SyncLock
        Engine.SynchContx.Post(New SendOrPostCallback(AddressOf PrzetworzPakiety), Nothing)
    End Sub

    ''' <summary>
    ''' Runs on the engine's synchronization context and takes one message at a time under the lock
    ''' until the queue is empty. An exception for one message is logged and the loop goes on with
    ''' the next. Only messages with ErrNo 0 are acted on.
    ''' </summary>
    Public Sub PrzetworzPakiety(ByVal dummy As Object)
        Do
            Try
                Dim m As ECoSMessage
                SyncLock InputQueue
                    If InputQueue.Count = 0 Then
                        m = Nothing
                    Else
                        m = InputQueue.Dequeue
                    End If
                End SyncLock
                If m Is Nothing Then Exit Do

                If m.ErrNo = 0 Then
                    ' Fixed headers come first: object 1 carries the power status, and objects 10,
                    ' 26 and 11 report list changes. Only after these are headers told apart by
                    ' length and first digit.
                    If m.Lines(0) = "<EVENT 1>" Then
                        For Each s As String In m.Lines
                            If s.StartsWith("1 status[") Then
                                ' A GO, STOP or SHUTDOWN status event updates the stored status
                                ' and notifies listeners; other values are ignored.
                                Select Case GetValue(s)
                                    Case "STOP", "SHUTDOWN"
                                        m_Status_Tryb = DccEngine.PowerStatuses.Status_2PowerOff
                                        AktualizujStatusTryb()
                                    Case "GO"
                                        m_Status_Tryb = DccEngine.PowerStatuses.Status_0Normalny
                                        AktualizujStatusTryb()
                                End Select
                            End If
                        Next
                    ElseIf m.Lines(0) = "<EVENT 10>" Then
                        For Each s As String In m.Lines
                            ' A changed train list triggers a full resync; Loc_SynchList ignores
                            ' the call if a resync is already running.
                            If s = "10 msg[LIST_CHANGED]" Then Loc_SynchList()
                        Next
                    ElseIf m.Lines(0) = "<EVENT 26>" Then
                        For Each s As String In m.Lines
                            If s = "26 msg[LIST_CHANGED]" Then RequestReleaseS88View(True)
                        Next
                    ElseIf m.Lines(0) = "<EVENT 11>" Then
                        For Each s As String In m.Lines
                            If s = "11 msg[LIST_CHANGED]" Then RequestReleaseSwitchesView(True, False)
                        Next
                    ElseIf m.Lines(0).Length = 12 AndAlso m.Lines(0).StartsWith("<EVENT 1") Then
                        ' Only trains already known for this system are updated; events for
                        ' unknown ids are ignored until the next list sync adds them.
                        Dim id As Integer = CInt(m.cmd)
                        Dim existing As Boolean
                        Dim Lok As Train = Nothing
                        existing = False
                        For Each Lok In Engine.Trains
                            If Lok.SystemDCC Is Me AndAlso Lok.SystemDCC_Id IsNot Nothing AndAlso Lok.SystemDCC_Id = id Then
                                existing = True
                                Exit For
                            End If
                        Next
                        If existing Then
                            ' Flags gather over all lines of the event, so AfterTrainParamsChanged
                            ' runs once and only when at least one property was taken.
                            Dim ChangesFlags As Train.SendChanges_Flags = Nothing
                            For Each s As String In m.Lines
                                Loc_GetTrainProp(Lok, s, ChangesFlags)
                            Next
                            If CInt(ChangesFlags) <> 0 Then
                                Lok.AfterTrainParamsChanged(Me, ChangesFlags, Nothing)
                            End If
                        End If
                    ElseIf m.Lines(0).Length = 11 AndAlso m.Lines(0).StartsWith("<EVENT 1") Then
                        Dim id As Integer = CInt(m.cmd)
                        ObslugaFeedback(m, id)
                    ElseIf m.Lines(0).Length = 13 AndAlso m.Lines(0).StartsWith("<EVENT 2") Then
                        Dim id As Integer = CInt(m.cmd)
                        GetSwitchState(id, False)
                    End If
                End If
            Catch ex As Exception
                Engine.Log_Exception(ex, Nazwa & ": ")
            End Try
        Loop
    End Sub

#End Region


#Region "Wysylanie informacji do ECoS (OuputProcess)"

    ''' <summary>
    ''' One queued command. cmd is both the line that is sent and the key used to match the reply,
    ''' and StartTime drives the 10 second timeout. callback may be Nothing, and Msg receives the
    ''' reply.
    ''' </summary>
    Public Class OutputQueueItem
        Public cmd As String
        Public StartTime As DateTime
        Public OpisKomendy As String
        Public callback As EndOfJobCallback
        Public Msg As ECoSMessage
    End Class

    Private OutputQueue As New Queue(Of OutputQueueItem)
    ''' <summary>
    ''' Wakes the output thread when a command is queued or a reply frees the slot. The thread also
    ''' wakes every 500 ms by itself, so timeouts are found even without a signal.
    ''' </summary>
    Private OutputQueue_ProcessNewItem_Signal As New AutoResetEvent(False)
    Private OutputThread As Threading.Thread
    Private m_AdresSerwera As String
    ''' <summary>
    ''' Default port; Polacz uses whatever value is current after the Port setter or deserialization
    ''' has run.
    ''' </summary>
    Private m_Port As Integer = CInt("15471")

    ''' <summary>
    ''' Blocks the caller for up to 2000 ms. SendSynch_Callback stores the reply in cb.param2, and
    ''' an exception returned by WaitForEndOfJob, such as an error reply, is rethrown. Callers must
    ''' not run on the input thread, because that thread delivers the reply.
    ''' </summary>
    Public Function SendSynch(ByVal Polecenie As String, ByVal OpisKomendy As String) As ECoSMessage
        Dim cb As New EndOfJobCallback(AddressOf SendSynch_Callback, Nothing)
        SendAsynch(Polecenie, OpisKomendy, cb)
        Dim ex As Exception = cb.WaitForEndOfJob(2000, Nazwa & " (" & OpisKomendy & "): ")
        If ex IsNot Nothing Then Throw ex
        Return CType(cb.param2, ECoSMessage)
    End Function

    ''' <summary>
    ''' Stores only real replies. On an output-thread timeout retParam is Nothing, so param2 is left
    ''' unchanged.
    ''' </summary>
    Private Sub SendSynch_Callback(ByVal retParam As Object, ByVal arg As EndOfJobCallback)
        If TypeOf retParam Is ECoSMessage Then
            arg.param2 = retParam
        End If
    End Sub

    ''' <summary>
    ''' Does not block. StartTime set here is replaced when the item is actually sent, so the time
    ''' an item waits in the queue does not count toward the timeout.
    ''' </summary>
    Public Sub SendAsynch(ByVal Polecenie As String, ByVal OpisKomendy As String, ByVal callback As EndOfJobCallback)
        Dim itm As New OutputQueueItem
        itm.cmd = Polecenie
        itm.OpisKomendy = OpisKomendy
        itm.StartTime = DateTime.Now
        itm.callback = callback
        SyncLock OutputQueue
            OutputQueue.Enqueue(itm)
            OutputQueue_ProcessNewItem_Signal.Set()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs on OutputThread. Each wake-up enters an inner loop: if the pending item is still within
    ''' 10 seconds it stops and waits; otherwise it drops the item and sends the next one. Example:
    ''' an item sent at t and checked at t+10.5 s has timed out, so its callback gets Nothing plus a
    ''' timeout exception and the slot is freed.
    ''' </summary>
    Private Sub OutputProcess()
        Try
            Do
                ' Passing True for exitContext leaves the synchronization domain during the wait;
                ' the 500 ms limit keeps the timeout check running even when nothing is signalled.
                OutputQueue_ProcessNewItem_Signal.WaitOne(500, True)
                Do
                    Dim itm As OutputQueueItem
                    SyncLock CurrentItem_Sync
                        If CurrentItem IsNot Nothing Then
                            Dim Timeout As Integer = 10
                            If CurrentItem.StartTime.AddSeconds(Timeout) < DateTime.Now Then
                                Dim blad As Exception = New ApplicationException(Nazwa & ": Timeout!")
                                Engine.Log_Exception(blad, Nothing)
                                If CurrentItem.callback IsNot Nothing Then CurrentItem.callback.CallCallback(Nothing, blad)
                                CurrentItem = Nothing
                            Else
                                Exit Do
                            End If
                        End If
                    End SyncLock
                    SyncLock OutputQueue
                        ' Exit Do inside SyncLock leaves the inner loop and releases the lock; the
                        ' thread then waits for the next signal.
                        If OutputQueue.Count = 0 Then Exit Do
                        itm = OutputQueue.Dequeue
                    End SyncLock
                    ' The timeout is counted from the moment of sending, and the item becomes
                    ' pending before its line is written.
                    itm.StartTime = DateTime.Now
                    CurrentItem = itm
                    SendInternal(itm)
                Loop
            Loop
        Catch ex As ThreadAbortException
        Catch ex As Exception
            Engine.Log_Exception(ex, Nazwa & ": ")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the command in the preview and writes it as one line; items without command text are
    ''' not written.
    ''' </summary>
    Private Sub SendInternal(ByVal itm As OutputQueueItem)
        DoPodgladu(itm.cmd, itm.OpisKomendy)
        If itm IsNot Nothing AndAlso Not String.IsNullOrEmpty(itm.cmd) Then
            TcpWriter.WriteLine(itm.cmd)
            TcpWriter.Flush()
        End If
    End Sub

#End Region

#Region "Funkcje publiczne"

    ''' <summary>
    ''' Marks the settings dirty only on a real change, so setting the same address again has no
    ''' effect.
    ''' </summary>
    Public Property AdresSerwera() As String
        Get
            Return m_AdresSerwera
        End Get
        Set(ByVal value As String)
            If m_AdresSerwera <> value Then
                m_AdresSerwera = value
                SetDirty()
            End If
        End Set
    End Property

    Public Property Port() As Integer
        Get
            Return m_Port
        End Get
        Set(ByVal value As Integer)
            If m_Port <> value Then
                m_Port = value
                SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passes the fixed system name "ECoS" to the base class.
    ''' </summary>
    Public Sub New()
        MyBase.New("ECoS")

    End Sub

#End Region

#Region "Funkcje prywatne"

    ''' <summary>
    ''' Preview target set by WlaczPodglad; while it is Nothing, DoPodgladu does nothing.
    ''' </summary>
    Friend _InfoSystem As PodgladInfo
    Dim Kolejka As New Queue(50, 5)
    Dim tcpClient As TcpClient
    Dim TcpKanal As NetworkStream
    Dim TcpReader As StreamReader
    Dim TcpWriter As StreamWriter
    ''' <summary>
    ''' Filled by Polacz from the get(1, info) reply.
    ''' </summary>
    Dim ProtocolVersion As Double
    Dim ApplicationVersion As String
    Dim HardwareVersion As String
    ''' <summary>
    ''' Guard that makes Loc_SynchList skip nested or repeated calls while a sync is running.
    ''' </summary>
    Private m_In_Loc_SynchList As Boolean
    Private Prog_Zainicjowano As Boolean

    Public Overrides Sub WlaczPodglad(ByVal InfoSystem As PodgladInfo)
        _InfoSystem = InfoSystem
    End Sub

    ''' <summary>
    ''' Only statuses below Status_3ServiceMode are accepted. Normalny sends go, and every other
    ''' accepted status, EmergencyStop included, sends stop. The status is recorded only after
    ''' SendSynch returns without throwing.
    ''' </summary>
    Friend Overrides Function ZmienStatus(ByVal nowy As DccEngine.PowerStatuses) As Boolean
        Dim Poleçenie() As Byte = New Byte(16) {}
        If nowy >= DccEngine.PowerStatuses.Status_3ServiceMode Then Throw New NotSupportedException("Internal error: Unknown new status: " & nowy)
        If nowy = DccEngine.PowerStatuses.Status_0Normalny Then
            SendSynch("set(1, go)", "Go command")
        Else
            SendSynch("set(1, stop)", "Stop command")
        End If
        m_Status_Tryb = nowy
        Return True
    End Function

    ''' <summary>
    ''' Always throws; the exception text holds the system name, the reason and the message dump.
    ''' </summary>
    Friend Sub ThrowBlad(ByVal Text As String, ByVal Msg As ECoSMessage)
        Throw New ApplicationException(Nazwa & ": " & Text & " (" & Msg.ToString & ")")
    End Sub

    ''' <summary>
    ''' Adds a second-resolution timestamp and passes one line to the preview; it does nothing while
    ''' no preview is attached.
    ''' </summary>
    Friend Sub DoPodgladu(ByVal Tekst As String, ByVal Opis As String)
        If _InfoSystem IsNot Nothing Then
            Dim sb As New StringBuilder
            sb.AppendFormat("{0:yyyy-MM-dd HH:mm:ss} ", Now)
            sb.Append(Tekst)
            sb.Append(": ")
            sb.Append(Opis)
            _InfoSystem.NoweInfo(Me, sb.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Prefixes the system name and sends the text to the engine log; it is skipped while Engine is
    ''' Nothing.
    ''' </summary>
    Friend Sub DoLogu(ByVal Tekst As String, ByVal MsgType As MessageType)
        If Engine IsNot Nothing Then
            Dim sb As New StringBuilder
            sb.Append(Nazwa)
            sb.Append(": ")
            sb.Append(Tekst)
            Engine.Log.Send(sb.ToString, MsgType)
        End If
    End Sub

    ''' <summary>
    ''' Returns the text between the first "[" and the first "]". Example: "1 status[GO]" gives "GO"
    ''' and "1005 func[3, 1]" gives "3, 1". It returns Nothing if either bracket is missing or "]"
    ''' comes first.
    ''' </summary>
    Private Function GetValue(ByVal s As String) As String
        Dim ss As Integer = s.IndexOf("[")
        If ss < 0 Then
            Return Nothing
        Else
            Dim en As Integer = s.IndexOf("]")
            If en < 0 OrElse en <= ss Then
                Return Nothing
            Else
                Return s.Substring(ss + 1, en - ss - 1)
            End If
        End If
    End Function

    ''' <summary>
    ''' Strips one pair of surrounding double quotes from names, so "\"Loco\"" becomes Loco; other
    ''' input is returned as it is.
    ''' </summary>
    Private Function RemoveQuotation(ByVal s As String) As String
        If s IsNot Nothing AndAlso s.StartsWith("""") AndAlso s.EndsWith("""") Then
            Return s.Substring(1, s.Length - 2)
        Else
            Return s
        End If
    End Function

#End Region

    ''' <summary>
    ''' Deserialization constructor. It reads back the address and port written by GetObjectData;
    ''' the connection fields stay empty until Polacz runs.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        Dim Wersja2 As Integer = info.GetInt32("Wersja2")
        m_AdresSerwera = info.GetString("AdresSerwera")
        m_Port = info.GetInt32("Port")
    End Sub

    ''' <summary>
    ''' Writes the two connection settings and the marker Wersja2 = 1 after the base data.
    ''' </summary>
    <Security.Permissions.SecurityPermission( _
       Security.Permissions.SecurityAction.Demand, _
       SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal _
       context As StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("AdresSerwera", m_AdresSerwera)
        info.AddValue("Port", m_Port)
        info.AddValue("Wersja2", 1)
    End Sub

    Public Overrides Function Rodzaj() As String
        Return "ECoS"
    End Function

    ''' <summary>
    ''' Offers one new element of the matching class for each supported kind; any other kind gives
    ''' an empty list.
    ''' </summary>
    Public Overrides Function PodajListeNowychElementow(ByVal RodzajCzujki As DccItemTypes) As System.Collections.ArrayList
        Dim lst As New ArrayList
        Select Case RodzajCzujki
            Case DccItemTypes.DekoderUrzadzen : lst.Add(New ECoSPulse)
            Case DccItemTypes.DekoderZwrotnicy : lst.Add(New ECoSSwitch)
            Case DccItemTypes.InformacjaZwrotna : lst.Add(New ECoSFeedback)
        End Select
        Return lst
    End Function

    ''' <summary>
    ''' Returns the existing elements whose class fits the requested kind, in the order they appear
    ''' in Elementy.
    ''' </summary>
    Public Overrides Function PodajListePasujacychElementow(ByVal RodzajCzujki As DccItemTypes) As System.Collections.ArrayList
        Dim lst As New ArrayList
        For Each elem As SystemElementBaza In Elementy
            If TypeOf elem Is ECoSFeedback Then
                If RodzajCzujki = DccItemTypes.InformacjaZwrotna Then lst.Add(elem)
            ElseIf TypeOf elem Is ECoSPulse Then
                If RodzajCzujki = DccItemTypes.DekoderUrzadzen Then lst.Add(elem)
            ElseIf TypeOf elem Is ECoSSwitch Then
                If RodzajCzujki = DccItemTypes.DekoderZwrotnicy Then lst.Add(elem)
            End If
        Next
        Return lst
    End Function


    ''' <summary>
    ''' The order matters: both threads must be running before the first SendSynch, because replies
    ''' are read by InputThread and commands are written by OutputThread. Any failure during setup
    ''' tears everything down through _Rozlacz and rethrows. Views on objects 1, 10, 26 and 11 make
    ''' the station send the events handled in PrzetworzPakiety.
    ''' </summary>
    Friend Overrides Sub Polacz()
        If Engine Is Nothing Then Throw New NotSupportedException("Engine=nothing")
        If String.IsNullOrEmpty(AdresSerwera) Then Throw New ApplicationException(My.Resources.Systemy_ECoS_NoIpAddress)
        Try
            tcpClient = New TcpClient(AdresSerwera, Port)
            TcpKanal = tcpClient.GetStream
            TcpReader = New StreamReader(TcpKanal, System.Text.Encoding.UTF8)
            TcpWriter = New StreamWriter(TcpKanal, New System.Text.UTF8Encoding(False))
            ' AutoFlush makes each WriteLine reach the socket at once.
            TcpWriter.AutoFlush = True

            InputThread = New Threading.Thread(AddressOf InputProcess)
            InputThread.Name = "ECoS Input Thread"

            OutputThread = New Threading.Thread(AddressOf OutputProcess)
            OutputThread.Name = "ECoS Output Thread"

            InputThread.Start()
            OutputThread.Start()

            ' The power status counts as off until the status reply reports GO.
            m_Status_Tryb = DccEngine.PowerStatuses.Status_2PowerOff
            For Each s As String In SendSynch("get(1, info)", "Get Info").Lines
                If s.StartsWith("1 ProtocolVersion[") Then
                    ' Val reads the leading numeric part of the value and gives 0 if there is
                    ' none.
                    ProtocolVersion = Val(GetValue(s))
                ElseIf s.StartsWith("1 ApplicationVersion[") Then
                    ApplicationVersion = GetValue(s)
                ElseIf s.StartsWith("1 HardwareVersion[") Then
                    HardwareVersion = GetValue(s)
                End If
            Next

            For Each s As String In SendSynch("get(1, status)", "Get power status").Lines
                If s.StartsWith("1 status[") Then
                    Select Case GetValue(s)
                        Case "STOP", "SHUTDOWN" : m_Status_Tryb = DccEngine.PowerStatuses.Status_2PowerOff
                        Case "GO" : m_Status_Tryb = DccEngine.PowerStatuses.Status_0Normalny
                    End Select
                End If
            Next

            SendSynch("request(1, view)", "Set view on ECoS")
            SendSynch("request(10, view)", "Set view on LokManager")
            SendSynch("request(26, view)", "Set view on S88Manager")
            RequestReleaseS88View(True)
            SendSynch("request(11, view)", "Set view on SwitchManager")
            RequestReleaseSwitchesView(True, True)
        Catch ex As Exception
            _Rozlacz()
            Throw
        End Try

        ' Every train of this system is marked Zabrana after connecting. While it is set, speed,
        ' direction and functions are taken from the station, and the first local speed change
        ' first asks for control with force.
        For Each lok As Train In Engine.Trains
            If lok.SystemDCC Is Me Then lok.Zabrana = True
        Next

        Loc_SynchList()


    End Sub

    ''' <summary>
    ''' Teardown runs only once. The Finally block leaves the status disconnected even if _Rozlacz
    ''' throws.
    ''' </summary>
    Friend Overrides Sub Rozlacz()
        If m_Status_Tryb <> DccEngine.PowerStatuses.Status_9Rozlaczony Then
            Try
                _Rozlacz()
            Finally
                m_Status_Tryb = DccEngine.PowerStatuses.Status_9Rozlaczony
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Release commands go out first, while both threads still run, because SendSynch needs them;
    ''' errors there are only logged so that cleanup goes on. The status is set to disconnected
    ''' before the streams close, so the read error in InputProcess is not logged. Then the output
    ''' thread is stopped, the writer, reader, stream and client are closed, and finally the input
    ''' thread is aborted and joined.
    ''' </summary>
    Private Sub _Rozlacz()
        If m_Status_Tryb <> DccEngine.PowerStatuses.Status_9Rozlaczony Then
            Try
                ' Stops the layout on exit only if the parameter asks for it and power is
                ' currently on.
                If Engine.Parameters.ZatrzymajMakietePrzyWyjsciu AndAlso Status_Tryb = DccEngine.PowerStatuses.Status_0Normalny Then
                    ZmienStatus(DccEngine.PowerStatuses.Status_1EmergencyStop)
                End If
                RequestReleaseS88View(False)
                RequestReleaseSwitchesView(False, False)
                SendSynch("release(1, view)", "Cancel view on ECoS")
                SendSynch("release(10, view)", "Cancel view on LokManager")
                SendSynch("release(26, view)", "Cancel view on S88Manager")
                SendSynch("release(11, view)", "Cancel view on SwitchManager")
                For Each lok As Train In Engine.Trains
                    If lok.SystemDCC Is Me AndAlso lok.SystemDCC_Connected Then
                        lok.SystemDCC_Connected = False
                        ' Releases view and control for each train still connected and clears its
                        ' connected flag.
                        If lok.SystemDCC_Id IsNot Nothing Then SendSynch("release(" & lok.SystemDCC_Id & ", view, control)", "Cancel view on Engine: " & lok.SystemDCC_Id)
                    End If
                Next
            Catch ex As Exception
                DoLogu(Nazwa & ": " & ex.Message, MessageType.CommError)
            End Try
        End If
        m_Status_Tryb = DccEngine.PowerStatuses.Status_9Rozlaczony

        If OutputThread IsNot Nothing Then
            OutputThread.Abort()
            OutputThread.Join()
            OutputThread = Nothing
        End If
        If TcpWriter IsNot Nothing Then
            TcpWriter.Dispose()
            TcpWriter = Nothing
        End If
        If TcpReader IsNot Nothing Then
            TcpReader.Dispose()
            TcpReader = Nothing
        End If
        If TcpKanal IsNot Nothing Then
            TcpKanal.Flush()
            TcpKanal.Close()
            TcpKanal.Dispose()
            TcpKanal = Nothing
        End If
        If tcpClient IsNot Nothing Then
            tcpClient.Close()
            tcpClient = Nothing
        End If
        If InputThread IsNot Nothing Then
            InputThread.Abort()
            InputThread.Join()
            InputThread = Nothing
        End If
    End Sub

    Public Overrides Function IsLocSupported() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Marks every train of this system as not OK, queries the station's train list, and syncs each
    ''' listed id, which sets OK again. Trains that are still not OK are released and removed. The
    ''' reverse loop keeps RemoveAt from shifting indices that are still to be visited. Errors are
    ''' logged, and Finally clears the guard.
    ''' </summary>
    Public Sub Loc_SynchList()
        If m_In_Loc_SynchList Then Exit Sub
        Try
            m_In_Loc_SynchList = True
            For Each lok As Train In Engine.Trains
                If lok.SystemDCC Is Me Then lok.SystemDCC_OK = False
            Next
            'Comando "request(10,view)" doit etre envoyé AVANT la recuperation de la liste des locos
            For Each s As String In SendSynch("queryObjects(10)", "Get all locks").Lines
                ' Every line that is not a header or end line is read as a train id.
                If Not s.StartsWith("<") Then
                    Dim id As Integer = Integer.Parse(s)
                    Loc_SynchTrain(id)
                End If
            Next
            For n As Integer = Engine.Trains.Count - 1 To 0 Step -1
                Dim Lok As Train = Engine.Trains(n)
                If Lok.SystemDCC Is Me AndAlso Not Lok.SystemDCC_OK Then
                    If Lok.SystemDCC_Connected Then
                        Lok.SystemDCC_Connected = False
                        If Lok.SystemDCC_Id IsNot Nothing Then SendSynch("release(" & Lok.SystemDCC_Id & ", view)", "Cancel view on Engine: " & Lok.SystemDCC_Id)
                    End If
                    Engine.Trains.RemoveAt(n)
                End If
            Next
            m_In_Loc_SynchList = False
        Catch ex As Exception
            Engine.Log_Exception(ex, Nazwa & ": ")
        Finally
            m_In_Loc_SynchList = False
        End Try

    End Sub

    ''' <summary>
    ''' Looks up the train by system and id, or creates a new one, and fetches its attributes with
    ''' three get commands: basic data, functions 0-8 and functions 9-16. It requests a view if the
    ''' train is not connected yet. A new train is added to Engine.Trains only after it has been
    ''' filled. The existing flag, not Lok, decides whether the train was found, because For Each
    ''' leaves Lok on the last train when there is no match.
    ''' </summary>
    Private Sub Loc_SynchTrain(ByVal Id As Integer)
        Dim Lok As Train = Nothing
        Dim ChangesFlags As Train.SendChanges_Flags = Nothing
        Dim existing As Boolean = False
        For Each Lok In Engine.Trains
            If Lok.SystemDCC Is Me AndAlso Lok.SystemDCC_Id IsNot Nothing AndAlso Lok.SystemDCC_Id = Id Then
                existing = True
                Exit For
            End If
        Next

        If Not existing Then
            'Creation de nouveau lok
            Lok = New Train(Engine)
            Lok.SystemDCC = Me
            Lok.SystemDCC_Id = Id
        End If
        Lok.SystemDCC_OK = True

        For Each s As String In SendSynch("get(" & Id & ", addr, name, protocol, speedstep, dir)", "Get train info: " & Id).Lines
            Loc_GetTrainProp(Lok, s, ChangesFlags)
        Next
        For Each s As String In SendSynch("get(" & Id & ", func[0], func[1], func[2], func[3], func[4], func[5], func[6], func[7], func[8])", "Get train func[0-8]: " & Id).Lines
            Loc_GetTrainProp(Lok, s, ChangesFlags)
        Next
        For Each s As String In SendSynch("get(" & Id & ", func[9], func[10], func[11], func[12], func[13], func[14], func[15], func[16])", "Get train func[9-16]: " & Id).Lines
            Loc_GetTrainProp(Lok, s, ChangesFlags)
        Next

        If Not Lok.SystemDCC_Connected Then
            'ultimo, richiedo la view
            If Lok.SystemDCC_Id IsNot Nothing Then SendSynch("request(" & Lok.SystemDCC_Id & ", view)", "Set view on Engine: " & Lok.SystemDCC_Id)
            Lok.SystemDCC_Connected = True
        End If

        If Not existing Then
            Engine.Trains.Add(Lok)
        End If

        If CInt(ChangesFlags) <> 0 Then
            Lok.AfterTrainParamsChanged(Me, ChangesFlags, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Parses one "id name[value]" line. The name lies between the first space and the next "[", so
    ''' "1005 speedstep[12]" gives "speedstep" and "12". Headers and lines without a space or "["
    ''' are ignored. Name, address and protocol are always taken; speed, direction and functions
    ''' only while t.Zabrana is set.
    ''' </summary>
    Private Sub Loc_GetTrainProp(ByVal t As Train, ByVal m As String, ByRef flags As Train.SendChanges_Flags)
        If m Is Nothing Then Exit Sub
        If m.StartsWith("<") Then Exit Sub
        Dim ss As Integer
        ss = m.IndexOf(" ")
        If ss < 0 Then Exit Sub
        Dim en As Integer
        en = m.IndexOf("[", ss)
        If en < 0 Then Exit Sub
        Dim varName As String = m.Substring(ss + 1, en - ss - 1)
        Select Case varName
            Case "msg"
                ' Losing control sets Zabrana, so later station values are accepted and the next
                ' local speed change asks for control again.
                If GetValue(m) = "CONTROL_LOST" Then
                    t.Zabrana = True
                    flags = flags Or Train.SendChanges_Flags.Zabrana
                End If

            Case "addr"
                t.Address = CInt(GetValue(m))
                flags = flags Or Train.SendChanges_Flags.AddressProtocol

            Case "name"
                t.Name = RemoveQuotation(GetValue(m))
                flags = flags Or Train.SendChanges_Flags.Name

            Case "protocol"
                Select Case GetValue(m)
                    Case "DCC14" : t.SpeedStepsType = Train.SpeedStepsTypes.SpeedSteps14
                    Case "DCC28" : t.SpeedStepsType = Train.SpeedStepsTypes.SpeedSteps28
                    Case "DCC128" : t.SpeedStepsType = Train.SpeedStepsTypes.SpeedSteps128
                End Select
                flags = flags Or Train.SendChanges_Flags.AddressProtocol

            Case "speedstep"
                If t.Zabrana Then
                    t.Speed = CInt(GetValue(m))
                    flags = flags Or Train.SendChanges_Flags.Speed
                End If

            Case "dir"
                If t.Zabrana Then
                    ' A direction of "0" means forward; any other value means backward.
                    If GetValue(m) = "0" Then t.DriveForward = True Else t.DriveForward = False
                    flags = flags Or Train.SendChanges_Flags.Direction
                End If

            ' The value is "number, state". Example "func[3, 1]": fa = 3 and fs = " 1", trimmed to
            ' "1", so the function is on, and it gets type OnOff if it had none. Any function
            ' change sets all five function-group flags.
            Case "func"
                If t.Zabrana Then
                    Dim s2 As String = GetValue(m)
                    If Not String.IsNullOrEmpty(s2) Then
                        ss = s2.IndexOf(",")
                        If ss >= 0 Then
                            Dim fa As Integer = CInt(s2.Substring(0, ss))
                            Dim fs As String = s2.Substring(ss + 1)
                            If fs.Trim = "0" Then
                                t.FunctionStatus(fa) = False
                            Else
                                If t.FunctionType(fa) = Train.FunctionTypes.Brak Then t.FunctionType(fa) = Train.FunctionTypes.OnOff
                                t.FunctionStatus(fa) = True
                            End If
                            flags = flags Or Train.SendChanges_Flags.Func0to4 Or Train.SendChanges_Flags.Func5to8 Or Train.SendChanges_Flags.Func9to12 Or Train.SendChanges_Flags.Func13to20 Or Train.SendChanges_Flags.Func21to28
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Turns changed flags into commands queued with SendAsynch. Each command gets its own callback
    ''' from multi, and multi.CallCallbackIfRequired completes the caller's callback. If queuing
    ''' throws, the exception goes to the callback and AfterTrainParamsChanged is skipped. It
    ''' returns silently while disconnected or while the train has no id.
    ''' </summary>
    Protected Overrides Sub SendLocChanges_Driver(ByVal lok As Train, ByVal flags As Train.SendChanges_Flags, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        Try
            Dim multi As New EndOfJobCallbackMulti(callback)
            If Status_Tryb = DccEngine.PowerStatuses.Status_9Rozlaczony Then Exit Sub

            If lok.SystemDCC_Id Is Nothing Then Exit Sub

            ' While the train is marked Zabrana, a speed or Zabrana change first asks for control
            ' with force. The mark is cleared and the Zabrana flag is added so listeners see the
            ' change.
            If (flags And Train.SendChanges_Flags.Zabrana) Or (flags And Train.SendChanges_Flags.Speed) Then
                If lok.Zabrana Then
                    flags = flags Or Train.SendChanges_Flags.Zabrana
                    lok.Zabrana = False
                    SendAsynch("request(" & lok.SystemDCC_Id & ", control, force)", "Get control for Engine=" & lok.SystemDCC_Id, multi.GetNewCallback)
                End If
            End If

            ' Speed and direction always go together in one set command, with direction 0 for
            ' forward and 1 for backward.
            If (flags And Train.SendChanges_Flags.Speed) Or (flags And Train.SendChanges_Flags.Direction) Then
                Dim sb As New StringBuilder
                sb.Append("set(")
                sb.Append(lok.SystemDCC_Id)
                sb.Append(", speedstep[")
                sb.Append(lok.Speed)
                sb.Append("], dir[")
                If lok.DriveForward Then
                    sb.Append("0")
                Else
                    sb.Append("1")
                End If
                sb.Append("])")
                'Invio non piu il comando Stop "set(nr locom, stop)" per evitare doppie interruzioni del comando stop
                SendAsynch(sb.ToString, "Set speed and direction for Engine=" & lok.SystemDCC_Id, multi.GetNewCallback)
                'Gestion hard coded de EmergencyStop
                If (flags And Train.SendChanges_Flags.Speed) Then
                    ' A speed change that does not come with the EmergencyStop flag clears a
                    ' standing emergency stop on the train.
                    If CInt(flags And Train.SendChanges_Flags.EmergencyStop) = 0 Then 'si vitesse SAUF emergencystop
                        If lok.EmergencyStop Then
                            lok.EmergencyStop = False
                            flags = flags And (Not Train.SendChanges_Flags.EmergencyStop)
                        End If
                    End If
                End If
            End If

            ' Each function group becomes one set command listing every function of the group as
            ' on or off. Example: for group 0-4 with only F0 on, the command is "set(id, func[0,
            ' 1], func[1, 0], func[2, 0], func[3, 0], func[4, 0])".
            If (flags And Train.SendChanges_Flags.Func0to4) Then
                Dim sb As New StringBuilder
                sb.Append("set(")
                sb.Append(lok.SystemDCC_Id)
                For n As Integer = 0 To 4
                    sb.Append(", func[")
                    sb.Append(n)
                    sb.Append(", ")
                    If lok.FunctionStatus(n) Then sb.Append("1") Else sb.Append("0")
                    sb.Append("]")
                Next
                sb.Append(")")
                SendAsynch(sb.ToString, "Set func[0-4] for Engine=" & lok.SystemDCC_Id, multi.GetNewCallback)
            End If

            If (flags And Train.SendChanges_Flags.Func5to8) Then
                Dim sb As New StringBuilder
                sb.Append("set(")
                sb.Append(lok.SystemDCC_Id)
                For n As Integer = 5 To 8
                    sb.Append(", func[")
                    sb.Append(n)
                    sb.Append(", ")
                    If lok.FunctionStatus(n) Then sb.Append("1") Else sb.Append("0")
                    sb.Append("]")
                Next
                sb.Append(")")
                SendAsynch(sb.ToString, "Set func[5-8] for Engine=" & lok.SystemDCC_Id, multi.GetNewCallback)
            End If

            If (flags And Train.SendChanges_Flags.Func9to12) Then
                Dim sb As New StringBuilder
                sb.Append("set(")
                sb.Append(lok.SystemDCC_Id)
                For n As Integer = 9 To 16
                    sb.Append(", func[")
                    sb.Append(n)
                    sb.Append(", ")
                    If lok.FunctionStatus(n) Then sb.Append("1") Else sb.Append("0")
                    sb.Append("]")
                Next
                sb.Append(")")
                SendAsynch(sb.ToString, "Set func[9-16] for Engine=" & lok.SystemDCC_Id, multi.GetNewCallback)

            End If

            If (flags And Train.SendChanges_Flags.Func13to20) Then
                Dim sb As New StringBuilder
                sb.Append("set(")
                sb.Append(lok.SystemDCC_Id)
                For n As Integer = 13 To 20
                    sb.Append(", func[")
                    sb.Append(n)
                    sb.Append(", ")
                    If lok.FunctionStatus(n) Then sb.Append("1") Else sb.Append("0")
                    sb.Append("]")
                Next
                sb.Append(")")
                SendAsynch(sb.ToString, "Set func[13-20] for Engine=" & lok.SystemDCC_Id, multi.GetNewCallback)

            End If

            If (flags And Train.SendChanges_Flags.Func21to28) Then
                Dim sb As New StringBuilder
                sb.Append("set(")
                sb.Append(lok.SystemDCC_Id)
                For n As Integer = 21 To 28
                    sb.Append(", func[")
                    sb.Append(n)
                    sb.Append(", ")
                    If lok.FunctionStatus(n) Then sb.Append("1") Else sb.Append("0")
                    sb.Append("]")
                Next
                sb.Append(")")
                SendAsynch(sb.ToString, "Set func[21-28] for Engine=" & lok.SystemDCC_Id, multi.GetNewCallback)

            End If

            ' The stop command is sent only while the train's emergency stop is still set.
            If (flags And Train.SendChanges_Flags.EmergencyStop) Then
                If lok.EmergencyStop Then
                    SendAsynch("set(" & lok.SystemDCC_Id & ", stop)", "Set STOP for Engine=" & lok.SystemDCC_Id, multi.GetNewCallback)
                End If
            End If

            multi.CallCallbackIfRequired()
        Catch ex As Exception
            If callback IsNot Nothing Then callback.CallCallback(Nothing, ex)
            Exit Sub
        End Try
        ' Any non-zero flags, possibly widened above, are reported to listeners together with the
        ' server context.
        If flags Then lok.AfterTrainParamsChanged(Me, flags, ServerCtx)
    End Sub

#Region "S88 support"
    ''' <summary>
    ''' Lists the feedback modules through object 26. The leading number of each data line, read
    ''' with Val, is the module id. When requesting, it sets a view and queues a state get whose
    ''' callback runs on the engine context and carries the id. When releasing, it waits for each
    ''' release in turn.
    ''' </summary>
    Private Sub RequestReleaseS88View(ByVal Request As Boolean)
        Dim cb As EndOfJobCallback
        For Each s As String In SendSynch("queryObjects(26, ports)", "Get all S88 modules").Lines
            If Not s.StartsWith("<") Then
                Dim adres As Integer = CInt(Val(s))
                If Request Then
                    SendAsynch("request(" & adres & ", view)", "Set view on S88module: " & adres, Nothing)
                    cb = New EndOfJobCallback(AddressOf Feedback_Callback, Engine.SynchContx)
                    cb.Param = adres
                    SendAsynch("get(" & adres & ", state)", "Get S88module state: " & adres, cb)
                Else
                    SendSynch("release(" & adres & ", view)", "Rest view on S88module: " & adres)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Logs failed requests. Replies with at least a header and an end line go to ObslugaFeedback,
    ''' using the module id stored in arg.Param.
    ''' </summary>
    Private Sub Feedback_Callback(ByVal RetParam As Object, ByVal arg As EndOfJobCallback)
        If arg.WasException IsNot Nothing Then
            DoLogu(arg.WasException.Message, MessageType.CommError)
            Exit Sub
        End If

        If TypeOf RetParam Is ECoSMessage Then
            Dim m As ECoSMessage = DirectCast(RetParam, ECoSMessage)
            If m.Lines.Length >= 2 Then
                Dim feedbackId As Integer = CInt(arg.Param)

                ObslugaFeedback(m, feedbackId)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Each data line holds the module state, either hex with a 0x prefix or decimal. The module
    ''' number is id - 99, so id 100 is module 1, and each value is applied to that same module.
    ''' </summary>
    Private Sub ObslugaFeedback(ByVal msg As ECoSMessage, ByVal id As Integer)
        For Each s As String In msg.Lines
            If s.StartsWith("<") = False Then
                Dim val As Long
                Dim valStr As String = GetValue(s)
                If valStr.StartsWith("0x") Then 'wartosc jest Hex'em
                    Dim hexStr As String = valStr.Substring(2)
                    val = Long.Parse(hexStr, Globalization.NumberStyles.HexNumber)
                Else 'wartosc jest decymalna
                    val = Long.Parse(valStr)
                End If
                ObslugaFeedback(id - 99, val)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each feedback element on the module reads bit SubAdres of the value. Example: value 5
    ''' (binary 101) gives 1 for SubAdres 2, because (5 &gt;&gt; 2) And 1 = 1, and 0 for SubAdres 1.
    ''' </summary>
    Private Sub ObslugaFeedback(ByVal moduleNo As Integer, ByVal value As Long)
        For Each elem As SystemElementBaza In Elementy
            If elem.Adres = moduleNo AndAlso TypeOf elem Is ECoSFeedback Then
                Dim bitVal As Long = (value >> elem.SubAdres) And 1L
                Dim fb As ECoSFeedback = CType(elem, ECoSFeedback)
                fb.Feedback(CInt(bitVal))
            End If
        Next
    End Sub
#End Region

#Region "Switch support"
    ''' <summary>
    ''' Lists object 11 and handles only ids starting with "2". When requesting, it sets a view and
    ''' queues a state read that passes on OnConnectionStart. When releasing, it waits for each
    ''' release.
    ''' </summary>
    Public Sub RequestReleaseSwitchesView(ByVal Request As Boolean, ByVal OnConnectionStart As Boolean)
        For Each s As String In SendSynch("queryObjects(11)", "Get all switches").Lines
            If Not s.StartsWith("<") Then
                If s.StartsWith("2") Then 'zwrotnice ecos*start*** maja numery 2****
                    Dim adres As Integer = CInt(Val(s))
                    If Request Then
                        SendAsynch("request(" & adres & ", view)", "Set view on switch: " & adres, Nothing)
                        GetSwitchState(adres, OnConnectionStart)
                    Else
                        SendSynch("release(" & adres & ", view)", "Rest view on switch: " & adres)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Queues a get of address and state. The callback runs on the engine context and carries the
    ''' id in Param and the connection-start flag in param2.
    ''' </summary>
    Private Sub GetSwitchState(ByVal id As Integer, ByVal OnConnectionStart As Boolean)
        Dim cb As EndOfJobCallback
        cb = New EndOfJobCallback(AddressOf Switch_Callback, Engine.SynchContx)
        cb.Param = id
        cb.param2 = OnConnectionStart
        SendAsynch("get(" & id & ", addr, state)", "Get switch state: " & id, cb)
    End Sub

    ''' <summary>
    ''' Logs failed requests and passes replies with at least two lines, together with the stored id
    ''' and flag, to ObslugaSwitch.
    ''' </summary>
    Private Sub Switch_Callback(ByVal RetParam As Object, ByVal arg As EndOfJobCallback)
        If arg.WasException IsNot Nothing Then
            DoLogu(arg.WasException.Message, MessageType.CommError)
            Exit Sub
        End If

        If TypeOf RetParam Is ECoSMessage Then
            Dim m As ECoSMessage = DirectCast(RetParam, ECoSMessage)
            If m.Lines.Length >= 2 Then
                Dim switchId As Integer = CInt(arg.Param)

                ObslugaSwitch(m, CInt(arg.Param), CBool(arg.param2))
            End If
        End If
    End Sub

    ''' <summary>
    ''' An "addr" line selects ECoSSwitch with subaddress 0. An "addrext" line selects ECoSPulse:
    ''' the first entry before a comma is used, and a trailing g gives subaddress 0 while r gives 1.
    ''' Example: "addrext[5g, 5r]" gives address "5" and subaddress "0". Without either line the
    ''' type stays Nothing, so no element matches.
    ''' </summary>
    Private Sub ObslugaSwitch(ByVal msg As ECoSMessage, ByVal id As Integer, ByVal OnConnectionStart As Boolean)
        Dim Adres As String = CStr(0)
        Dim subadres As String = CStr(0)
        Dim Stan As Integer = 0
        Dim ZwrotnicaEcosType As Type = Nothing
        For Each s As String In msg.Lines
            If s.StartsWith("<") = False Then
                Dim ss As Integer = s.IndexOf(" ")
                Dim en As Integer = s.IndexOf("[")
                If ss >= 0 And en > ss Then
                    Dim varName As String = s.Substring(ss + 1, en - ss - 1)
                    Select Case varName
                        Case "addr"
                            Adres = GetValue(s)
                            ZwrotnicaEcosType = GetType(ECoSSwitch)
                        Case "addrext"
                            Dim AdresExt As String = GetValue(s)
                            If AdresExt.IndexOf(",") >= 0 Then
                                AdresExt = AdresExt.Substring(0, AdresExt.IndexOf(",")).Trim
                            End If
                            If AdresExt.EndsWith("g") Then
                                subadres = CStr(0)
                                AdresExt = AdresExt.Substring(0, AdresExt.Length - 1)
                            ElseIf AdresExt.EndsWith("r") Then
                                subadres = CStr(1)
                                AdresExt = AdresExt.Substring(0, AdresExt.Length - 1)
                            End If
                            Adres = AdresExt
                            ZwrotnicaEcosType = GetType(ECoSPulse)
                        Case "state"
                            Stan = CInt(GetValue(s))
                    End Select
                End If
            End If
        Next

        For Each elem As SystemElementBaza In Elementy
            ' An element is updated only if its exact class, address and subaddress match.
            ' Feedback is raised only when the state really changes, with reason DccItemStateRead
            ' during connection start and NormalFeedback otherwise.
            If elem.GetType Is ZwrotnicaEcosType AndAlso elem.Adres = Adres AndAlso elem.SubAdres = subadres Then
                If elem.m_Stan <> Stan Then
                    elem.m_Stan = Stan

                    If OnConnectionStart Then
                        elem.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.DccItemStateRead, Nothing)
                    Else
                        elem.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.NormalFeedback, Nothing)
                    End If
                End If
            End If
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Reports no programming modes for this system.
    ''' </summary>
    Public Overrides Function Prog_DostepneTryby() As Integer
        Return 0
    End Function

End Class

End Namespace
