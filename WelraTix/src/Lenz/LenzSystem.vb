' Drives a DCC command station over a serial or network link. Commands get a checksum and are
' queued by the SendAsynch/SendSynch family. A background thread (InputPompProcess) writes them
' one at a time through the subdriver. Received bytes are framed, checked and matched against the
' single pending command in NewPacketReceived; a matching reply completes that command and runs
' its callbacks. Unsolicited power, feedback and locomotive-taken frames are queued and applied on
' the engine's synchronization context by PrzetworzPakiety. Polacz must run first, and Rozlacz
' stops the thread and fails every pending command.
Imports System.Threading
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports CydaRio
Imports System.IO.Ports
Imports WelraTix.DccEngine

Namespace Lenz
    ''' <summary>
    ''' GetObjectData writes the settings under a version number, and the protected constructor
    ''' reads them back. The queues, the thread and the subdriver are not among the values written
    ''' here.
    ''' </summary>
    <Serializable()> Public Class LenzSystem
        Inherits SystemBaza

#Region " Zmienne własne Lenz "

        ''' <summary>
        ''' Holds frames the receive path hands to the main thread, but only the status, feedback
        ''' and locomotive-taken kinds picked by PrzeslijPakietDoGlownejKolejki. Producer and
        ''' consumer both lock on the queue itself. LENZ_TIMEOUT_SEK is used here only as the
        ''' initial capacity.
        ''' </summary>
        Private KolejkaGlowna As New Queue(Of LenzPakiet)(LENZ_TIMEOUT_SEK)
        ''' <summary>
        ''' The one sent command still waiting for its reply, or Nothing when none is outstanding.
        ''' While it is set, InputPompProcess sends nothing else, so a reply can be matched to it
        ''' without sequence numbers. The receive path and the sending thread read and clear it
        ''' under CurrentItem_Sync.
        ''' </summary>
        Private CurrentItem As QueueItem
        Private CurrentItem_Sync As Object = New Object

        ''' <summary>
        ''' Frame assembly state for NewCharReceived. The 41 bytes cover the longest frame the
        ''' length nibble allows: 15 + 2 on serial links, 15 + 4 on network links. Input_WBuforze
        ''' counts the bytes stored so far.
        ''' </summary>
        Private Input_Bufor(40) As Byte
        Private Input_WBuforze As Integer = 0
        ''' <summary>
        ''' Set from the header byte. The -1 value, and the initial 0, mean the length is not known
        ''' yet; the end-of-frame test needs a value above 1.
        ''' </summary>
        Private Input_Dlugosc As Integer ' Długość pakietu, -1 = nieznana
        ''' <summary>
        ''' Commands waiting to be sent. InputPompProcess always takes from OutputLocQueue before
        ''' OutputQueue. Both queues are guarded by SyncLock OutputQueue.
        ''' </summary>
        Private OutputQueue As New Queue(Of QueueItem)
        Private OutputLocQueue As New Queue(Of QueueItem)
        ''' <summary>
        ''' Wakes the sending thread when a command is queued or a reply frees the line. The thread
        ''' also polls every 500 ms, so it finds timeouts without a signal.
        ''' </summary>
        Private OutputQueue_ProcessNewItem_Signal As New AutoResetEvent(False)
        Private InputThread As Thread


        ''' <summary>
        ''' Serves three roles: the reply timeout in seconds, the limit on resends after busy
        ''' replies, and the SendSynch wait (times 1000 ms).
        ''' </summary>
        Public Const LENZ_TIMEOUT_SEK As Integer = 10

        Private m_Subdriver As ILenzSubdriver

        ''' <summary>
        ''' One received frame with any network prefix removed. Bufor starts at the header byte, and
        ''' Dlugosc counts from there including the trailing checksum: a serial frame 61 01 60 gives
        ''' Dlugosc 3. NewPacketReceived fills ex when the frame reports an error.
        ''' </summary>
        Public Class LenzPakiet
            Public ReadOnly Dlugosc As Integer
            Public Bufor(20) As Byte
            Public ReceivedEnd As Boolean

            Public ex As Exception

            Sub New(ByVal pDlugosc As Integer, ByVal pBufor() As Byte, ByVal PierwszyBajt As Integer)
                ' pDlugosc is the full frame length including the prefix, so Dlugosc subtracts the
                ' PierwszyBajt prefix bytes, and the copy starts just past them.
                Dlugosc = pDlugosc - PierwszyBajt
                Array.Copy(pBufor, PierwszyBajt, Bufor, 0, pDlugosc)
            End Sub

            Sub New()
            End Sub
        End Class

        ''' <summary>
        ''' One queued command. outbuf already carries the checksum, which outlen counts. odpbuf
        ''' holds the reply prefix to match over odplen bytes, or Nothing when no reply is awaited;
        ''' on a match the received bytes are copied back into it. After a queue merge, callback may
        ''' hold several entries, and any entry may be Nothing. LicznikBusy counts resends after
        ''' busy replies.
        ''' </summary>
        Public Class QueueItem
            Public outbuf() As Byte
            Public outlen As Integer
            Public odpbuf() As Byte
            Public odplen As Integer
            Public OdpMozeBycStand As Boolean
            Public StartTime As Date
            Public OpisKomendy As String
            Public callback As New List(Of EndOfJobCallback)
            Public Odpowiedz As LenzPakiet
            Public OdpEOF As Boolean
            Public LicznikBusy As Integer
        End Class

#End Region

#Region " Podgląd "

        ''' <summary>
        ''' Selects the tag DoPodgladu writes before a logged frame. Wrong marks a checksum failure.
        ''' </summary>
        Private Enum DoPodgladuText
            Received
            Sent
            Timeout
            Wrong
        End Enum

        ''' <summary>
        ''' Handler for the subdriver's data event. It feeds bytes one at a time into the frame
        ''' parser, so one chunk may finish several frames or stop in the middle of one.
        ''' </summary>
        Private Sub DataReceived(ByVal b() As Byte, ByVal len As Integer)
            For i As Integer = 0 To len - 1
                NewCharReceived(b(i))
            Next
        End Sub

        ''' <summary>
        ''' Builds frames byte by byte. On serial links the header's low nibble is the payload
        ''' count, so the total is nibble + 2 (header and checksum); 61 01 60 has nibble 1 and
        ''' length 3. Network frames start with FF FE or FF FD and carry the header third, so the
        ''' total is nibble + 4. The last byte must equal the XOR of the bytes after the prefix. A
        ''' good frame is wrapped without its prefix and dispatched, and the counters reset either
        ''' way.
        ''' </summary>
        Private Sub NewCharReceived(ByVal ch As Byte)
            Dim IsNetwork As Boolean
            If RodzajUrzadzenia = RodzajeUrzadzen.LIUSB OrElse RodzajUrzadzenia = RodzajeUrzadzen.LINet Then
                IsNetwork = True
            Else
                IsNetwork = False
            End If

            If IsNetwork Then
                ' On network links bytes are dropped until an FF arrives. If the second byte is
                ' neither FE nor FD, the partial frame is dropped together with that byte.
                If Input_WBuforze = 0 AndAlso ch <> 255 Then Exit Sub
                If Input_WBuforze = 1 AndAlso ch <> 254 AndAlso ch <> 253 Then
                    Input_WBuforze = 0
                    Exit Sub
                End If
                ' The third network byte is the header. For example, 62 gives 2 + 4 = 6 bytes: FF
                ' FE 62 xx yy crc.
                If Input_WBuforze = 2 Then Input_Dlugosc = (ch And 15) + 2 + 2
            Else
                ' Serial links have no start marker, so whatever byte lands at position 0 is taken
                ' as the header and sets the length.
                If Input_WBuforze = 0 Then Input_Dlugosc = (ch And 15) + 2
            End If

            Input_Bufor(Input_WBuforze) = ch
            Input_WBuforze += 1

            ' Requiring Input_Dlugosc > 1 stops the stale -1, or the initial 0, from ending a
            ' frame before the header has set the length.
            If Input_Dlugosc > 1 AndAlso Input_WBuforze = Input_Dlugosc Then ' koniec wiadomości
                Dim crc As Byte = 0
                Dim i As Integer
                ' XOR runs from the header to the byte before the checksum, skipping the two
                ' prefix bytes on network links. For 61 01 that gives 61 xor 01 = 60.
                For i = CInt(IIf(IsNetwork, 2, 0)) To Input_WBuforze - 2
                    crc = crc Xor Input_Bufor(i)
                Next
                If crc <> Input_Bufor(Input_WBuforze - 1) Then
                    ' błędna suma kontrolna
                    DoPodgladu(DoPodgladuText.Wrong, Input_Bufor, Input_WBuforze)
                    ' The bad frame is logged as ERR and discarded. A pending command, if any,
                    ' keeps waiting and may time out.
                    Input_WBuforze = 0
                    Input_Dlugosc = -1
                    Exit Sub
                End If
                DoPodgladu(DoPodgladuText.Received, Input_Bufor, Input_WBuforze)

                Dim wiad As LenzPakiet
                If IsNetwork Then
                    ' Offset 2 removes FF FE/FD, so Bufor(0) is the header on both link kinds.
                    wiad = New LenzPakiet(Input_WBuforze, Input_Bufor, 2)
                Else
                    wiad = New LenzPakiet(Input_WBuforze, Input_Bufor, 0)
                End If
                ' The parser state is reset before dispatch, so it is ready for the next frame
                ' whatever NewPacketReceived does.
                Input_WBuforze = 0
                Input_Dlugosc = -1
                NewPacketReceived(wiad)
            End If
        End Sub

        ''' <summary>
        ''' Decides whether a frame answers the pending command, reports an error, or arrived
        ''' unsolicited. The whole method runs under CurrentItem_Sync, so the sending thread can
        ''' neither time out nor replace CurrentItem meanwhile; the callbacks and the busy-retry
        ''' sleep also run under that lock. wasOdpOK means the frame is accounted for. DoOdpowiedzi
        ''' False means the command was resent and stays pending. PrzetworzCallback means a
        ''' broadcast-type frame both completes the command and goes to the main queue.
        ''' </summary>
        Private Sub NewPacketReceived(ByVal m As LenzPakiet)
            Dim wasOdpOK As Boolean = False
            Dim DoOdpowiedzi As Boolean = True
            Dim PrzetworzCallback As Boolean = False
            Dim opis As String = Nothing

            SyncLock CurrentItem_Sync
                If CurrentItem IsNot Nothing Then
                    opis = CurrentItem.OpisKomendy

                    If CurrentItem.odpbuf IsNot Nothing Then
                        With CurrentItem

                            ' odpowiedż do bieżącego pakietu?

                            wasOdpOK = True
                            ' Only the first odplen bytes must match, so odpbuf E4 with odplen 1
                            ' accepts any frame that starts with E4.
                            For i As Integer = 0 To .odplen - 1
                                If m.Bufor(i) <> .odpbuf(i) Then
                                    wasOdpOK = False
                                    Exit For
                                End If
                            Next

                            If wasOdpOK Then
                                ' skopiuj bajty które przyszly, aby być może pobrać jakieś dodatkowe dane
                                For i As Integer = Math.Min(m.Dlugosc - 1, UBound(.odpbuf)) To 0 Step -1
                                    .odpbuf(i) = m.Bufor(i)
                                Next
                            End If

                            ' With OdpMozeBycStand set, other frames also count as the answer: the
                            ' acknowledgement 01 04, or one of the listed broadcasts (feedback 4x,
                            ' the 61 00/01/02 and 81 00 power frames, and E3 40). The broadcasts
                            ' also set PrzetworzCallback, so the main thread still receives them.
                            If Not wasOdpOK AndAlso .OdpMozeBycStand Then
                                If m.Bufor(0) = &H1 AndAlso m.Bufor(1) = &H4 Then
                                    wasOdpOK = True
                                ElseIf (m.Bufor(0) And &HF0) = &H40 Then ' informacja zwrotna
                                    wasOdpOK = True
                                    PrzetworzCallback = True
                                ElseIf m.Dlugosc = 3 AndAlso m.Bufor(0) = &H61 AndAlso m.Bufor(1) = &H1 Then
                                    wasOdpOK = True
                                    PrzetworzCallback = True
                                ElseIf m.Dlugosc = 3 AndAlso m.Bufor(0) = &H61 AndAlso m.Bufor(1) = &H0 Then
                                    wasOdpOK = True
                                    PrzetworzCallback = True
                                ElseIf m.Dlugosc = 3 AndAlso m.Bufor(0) = &H81 AndAlso m.Bufor(1) = &H0 Then
                                    wasOdpOK = True
                                    PrzetworzCallback = True
                                ElseIf m.Dlugosc = 3 AndAlso m.Bufor(0) = &H61 AndAlso m.Bufor(1) = &H2 Then
                                    wasOdpOK = True
                                    PrzetworzCallback = True
                                ElseIf m.Dlugosc = 5 AndAlso m.Bufor(0) = &HE3 AndAlso m.Bufor(1) = &H40 Then
                                    wasOdpOK = True
                                    PrzetworzCallback = True
                                End If
                            End If

                            If Not wasOdpOK Then
                                ' 01 09 completes the command with an incorrect-format error that
                                ' names the command and quotes the bytes it sent.
                                If m.Bufor(0) = &H1 AndAlso m.Bufor(1) = &H9 Then
                                    m.ex = New ApplicationException(String.Format(My.Resources.Systemy_Lenz_Send_IncorrectFormat, opis, PodajOpisWiadomosci(.outbuf, .outlen)))
                                    wasOdpOK = True
                                End If
                                If m.Bufor(0) = &H61 Then
                                    If m.Bufor(1) = &H81 OrElse m.Bufor(1) = &H1F Then
                                        ' Replies 61 81 and 61 1F resend the same command after
                                        ' 100 ms, at most LENZ_TIMEOUT_SEK (10) times. StartTime
                                        ' is not reset, so the timeout still counts from the first
                                        ' send. After the tenth resend the frame reaches the
                                        ' handling below: 61 81 becomes an error, while 61 1F is
                                        ' treated as unsolicited.
                                        If .LicznikBusy < LENZ_TIMEOUT_SEK Then
                                            Thread.Sleep(100) : .LicznikBusy += 1
                                            SendInternal(CurrentItem)
                                            wasOdpOK = True
                                            DoOdpowiedzi = False
                                        End If
                                    End If
                                End If
                            End If
                        End With
                    End If
                End If
                ' Normalne przetwarzanie
                If Not wasOdpOK Then
                    ' Error reports are recognised whether or not a command is pending. With none
                    ' pending, opis is Nothing, and wasOdpOK is reset further down, so the error
                    ' is only logged.
                    If m.Bufor(0) = &H1 Then
                        If m.Bufor(1) = &H9 Then
                            ' 01 09 with no matching pending command. The sent bytes are not known
                            ' here, hence the question mark.
                            m.ex = New ApplicationException(String.Format(My.Resources.Systemy_Lenz_Send_IncorrectFormat, opis, "?"))
                            wasOdpOK = True
                        ElseIf m.Bufor(1) <> &H4 AndAlso m.Bufor(1) <> &H7 AndAlso _
                               m.Bufor(1) <> LENZ_TIMEOUT_SEK Then
                            ' Other 01 frames become a send error quoting the received bytes. The
                            ' exceptions are second bytes 04, 07, or a value equal to
                            ' LENZ_TIMEOUT_SEK.
                            m.ex = New ApplicationException(String.Format(My.Resources.Systemy_Lenz_Send_Error, opis, PodajOpisWiadomosci(m.Bufor, m.Dlugosc)))
                            wasOdpOK = True
                        End If
                    ElseIf m.Bufor(0) = &H61 Then
                        ' 61 80, 61 81 and 61 82 become send errors. 61 12 and 61 13 carry fixed
                        ' programming-track messages.
                        If (m.Bufor(1) = &H80 Or m.Bufor(1) = &H81 Or m.Bufor(1) = &H82) Then
                            m.ex = New ApplicationException(String.Format(My.Resources.Systemy_Lenz_Send_Error, opis, PodajOpisWiadomosci(m.Bufor, m.Dlugosc)))
                            wasOdpOK = True
                        ElseIf m.Bufor(1) = &H12 Then
                            m.ex = New ApplicationException(My.Resources.Systemy_Lenz_Send_Prog_ShortCircuit)
                            wasOdpOK = True
                        ElseIf m.Bufor(1) = &H13 Then
                            m.ex = New ApplicationException(My.Resources.Systemy_Lenz_Send_Prog_NoAnswer)
                            wasOdpOK = True
                        End If
                    End If
                End If
                ' After a busy resend the frame is neither completed nor forwarded, and the
                ' command stays in CurrentItem.
                If DoOdpowiedzi Then
                    ' Jeżeli DoOdpowiedzi=false, to znaczy ze coś się nie udało (np. "Busy") i trzeba wyslac lokomotywę jeszcze raz
                    If wasOdpOK Then
                        ' odpowiedzialny za pakiet
                        If (Not CurrentItem Is Nothing) Then
                            With CurrentItem
                                ' Cleared before the callbacks so the line counts as free. The
                                ' With block keeps the reference. The sending thread, signalled
                                ' here, can only go on once this method releases CurrentItem_Sync.
                                CurrentItem = Nothing
                                ' For broadcast answers the signal is set further down, after
                                ' forwarding.
                                If Not PrzetworzCallback Then
                                    OutputQueue_ProcessNewItem_Signal.Set() ' przetwarzaj dalej
                                End If
                                .Odpowiedz = m
                                ' An error frame fails every merged callback with m.ex and is
                                ' logged once. Otherwise each callback receives the packet, which
                                ' SendSynch_Callback stores for SendSynch to return.
                                If .callback.Count > 0 Then
                                    If m.ex IsNot Nothing Then
                                        Engine.Log_Exception(m.ex, Nazwa & ": ")
                                        For Each cb As EndOfJobCallback In .callback
                                            If cb IsNot Nothing Then
                                                cb.CallCallback(.Odpowiedz, m.ex)
                                            End If
                                        Next
                                    Else
                                        For Each cb As EndOfJobCallback In .callback
                                            If cb IsNot Nothing Then
                                                cb.CallCallback(.Odpowiedz)
                                            End If
                                        Next
                                    End If
                                Else
                                    If m.ex IsNot Nothing Then
                                        Engine.Log_Exception(m.ex, Nazwa & ": ")
                                    End If
                                End If
                            End With
                        Else
                            ' A frame that looks like an answer or error but has no pending
                            ' command is handled as unsolicited.
                            wasOdpOK = False
                        End If
                    End If

                    If Not wasOdpOK OrElse PrzetworzCallback Then
                        ' nie odpowiedzialny za pakiet TO powstał w wyniku uruchomienia autmatyki w centralce, 
                        ' wysłanie przycisków na pulpicie, lub pakiet został przetworzony callback-iem
                        PrzeslijPakietDoGlownejKolejki(m)
                        ' Set even when nothing was completed. The sending thread then only
                        ' re-checks its queues and the timeout.
                        OutputQueue_ProcessNewItem_Signal.Set() ' przetwarzaj dalej
                        If m.ex IsNot Nothing Then
                            Engine.Log_Exception(m.ex, Nazwa & ": ")
                        End If
                    End If
                End If
            End SyncLock
        End Sub

#End Region

#Region " Przetwarzanie glownego watku "

        ''' <summary>
        ''' Only the power frames 61 00, 61 01, 61 02 and 81 00, feedback headers 40 to 4F, and E3
        ''' 40 are queued; anything else is dropped. Each queued frame posts a PrzetworzPakiety run.
        ''' One run drains the whole queue, so later runs may find it empty.
        ''' </summary>
        Private Sub PrzeslijPakietDoGlownejKolejki(ByVal m As LenzPakiet)
            Dim kwal As Boolean = False
            If m.Bufor(0) = &H61 AndAlso m.Bufor(1) = &H1 Then kwal = True
            If m.Bufor(0) = &H61 AndAlso m.Bufor(1) = &H0 Then kwal = True
            If m.Bufor(0) = &H81 AndAlso m.Bufor(1) = &H0 Then kwal = True
            If m.Bufor(0) = &H61 AndAlso (m.Bufor(1) = &H2) Then kwal = True
            If (m.Bufor(0) >= &H40 AndAlso m.Bufor(0) <= &H4F) Then kwal = True
            If (m.Bufor(0) = &HE3 AndAlso m.Bufor(1) = &H40) Then kwal = True

            If kwal Then
                SyncLock KolejkaGlowna
                    KolejkaGlowna.Enqueue(m)
                End SyncLock
                Engine.SynchContx.Post(AddressOf PrzetworzPakiety, Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Runs on the engine's synchronization context and empties KolejkaGlowna one frame at a
        ''' time. The lock is held only around Dequeue, so frames keep arriving meanwhile. Each
        ''' frame is handled in its own Try: a failing handler is logged and the loop moves on to
        ''' the next frame.
        ''' </summary>
        Public Sub PrzetworzPakiety(ByVal dummy As Object)
            Do
                Try
                    Dim m As LenzPakiet
                    SyncLock KolejkaGlowna
                        If KolejkaGlowna.Count = 0 Then m = Nothing Else m = KolejkaGlowna.Dequeue
                    End SyncLock
                    If m Is Nothing Then Exit Do

                    If m.Bufor(0) = &H61 AndAlso m.Bufor(1) = &H1 Then
                        ' Szyna zasilana
                        If m_Status_Tryb < PowerStatuses.Status_9Rozlaczony Then
                            m_Status_Tryb = PowerStatuses.Status_0Normalny
                            Me.AktualizujStatusTryb()
                        End If
                        Continue Do
                    End If
                    If m.Bufor(0) = &H61 AndAlso m.Bufor(1) = &H0 Then
                        ' Szyna bez zasilania
                        If m_Status_Tryb < PowerStatuses.Status_9Rozlaczony Then
                            m_Status_Tryb = PowerStatuses.Status_2PowerOff
                            Me.AktualizujStatusTryb()
                        End If
                        Continue Do
                    End If
                    If m.Bufor(0) = &H81 AndAlso m.Bufor(1) = &H0 Then
                        ' Zatrzymanie awaryjne
                        If m_Status_Tryb < PowerStatuses.Status_9Rozlaczony Then
                            m_Status_Tryb = PowerStatuses.Status_1EmergencyStop
                            Me.AktualizujStatusTryb()
                        End If
                        Continue Do
                    End If
                    If m.Bufor(0) = &H61 AndAlso m.Bufor(1) = &H2 Then
                        ' Prog
                        If m_Status_Tryb < PowerStatuses.Status_9Rozlaczony Then
                            m_Status_Tryb = PowerStatuses.Status_3ServiceMode
                            Me.AktualizujStatusTryb()
                        End If
                        Continue Do
                    End If
                    If (m.Bufor(0) And &HF0) = &H40 Then
                        ' Feedback
                        ObslugaFeedback(m)
                    ElseIf m.Bufor(0) = &HE3 AndAlso m.Bufor(1) = &H40 Then
                        ' Zabrana lokomotywy
                        Dim Adres As Integer = DekodujNumerLokomotywy(m.Bufor(2), m.Bufor(3))
                        ' Marks the address as taken both on this system's locomotive elements and
                        ' on every Train bound to this system. The Zabrana flag is then pushed to
                        ' each train through SendLocChanges.
                        For Each el As ElementLenz In Elementy
                            If el.RodzajAdresowania = SystemElementBaza.RodzajeAdresowania.Lokomotywa AndAlso el.Adres = Adres Then
                                el.Lokomotywa_Zabrana(m)
                            End If
                        Next

                        For Each tr As Train In Engine.Trains
                            If tr.SystemDCC Is Me And tr.Address = Adres Then
                                tr.Zabrana = True
                                tr.SendLocChanges(Train.SendChanges_Flags.Zabrana, Nothing, Nothing)
                            End If
                        Next
                    End If

                Catch ex As Exception
                    Engine.Log_Exception(ex, Nazwa & ": ")
                End Try
            Loop

        End Sub

#End Region

#Region " Przetwarzanie feedback "

        ''' <summary>
        ''' The header's low nibble counts the data bytes, which come in address/data pairs, and
        ''' konc is the index of the last pair's address. Header 44 gives konc 3, so the pairs are
        ''' at 1-2 and 3-4; header 42 gives only 1-2. Each data byte is split into its low nibble
        ''' and bit 4. Both go to every feedback or accessory element whose Adres equals the whole
        ''' address byte.
        ''' </summary>
        Private Sub ObslugaFeedback(ByVal m As LenzPakiet)
            ' &H4x [xxxA yyyy]
            Dim konc As Integer = (m.Bufor(0) And &HF) - 1
            For i As Integer = 1 To konc Step 2
                Dim nibb1 As Byte = m.Bufor(i + 1) And &HF
                Dim nibb2 As Byte = (m.Bufor(i + 1) And &H10) >> 4
                For Each el As ElementLenz In Elementy
                    If el.RodzajAdresowania = SystemElementBaza.RodzajeAdresowania.InformacjaZwrotna OrElse _
                        el.RodzajAdresowania = SystemElementBaza.RodzajeAdresowania.Akcesoria Then
                        If el.Adres = m.Bufor(i) Then
                            el.Feedback(nibb2, nibb1)
                        End If
                    End If
                Next
            Next
        End Sub

#End Region

#Region " Podgląd "

        ''' <summary>
        ''' Writes a log line only when WlaczPodglad has set a viewer: a timestamp, a direction tag,
        ''' then the PodajOpisWiadomosci text. Frames appear as they are on the wire, network prefix
        ''' included.
        ''' </summary>
        Private Sub DoPodgladu(ByVal Przyjete As DoPodgladuText, ByVal buf() As Byte, ByVal dlug As Integer)
            If mInfoSystem IsNot Nothing Then
                Dim buff As New Text.StringBuilder
                buff.AppendFormat("{0:yyyy-MM-dd HH:mm:ss.ffff} ", Now)

                Select Case Przyjete
                    Case DoPodgladuText.Received
                        buff.Append(My.Resources.Systemy_Lenz_ToLog_Received)
                    Case DoPodgladuText.Sent
                        buff.Append(My.Resources.Systemy_Lenz_ToLog_Sent)
                    Case DoPodgladuText.Timeout
                        buff.Append("TIMEOUT ")
                    Case Else
                        buff.Append("ERR ")
                End Select
                buff.Append(PodajOpisWiadomosci(buf, dlug))
                mInfoSystem.NoweInfo(Me, buff.ToString)
            End If
        End Sub

#End Region

#Region " Wysylanie "

        ''' <summary>
        ''' On LI101F the command is only queued with no reply expected (odpbuf Nothing), so the
        ''' call returns at once. Other interfaces block until the 01 04 acknowledgement, an error
        ''' frame or the timeout.
        ''' </summary>
        Public Sub SendSynch0(ByVal outbuf() As Byte, ByVal outlen As Integer, ByVal OpisKomendy As String, ByVal TryUpdateQueue_Len As Integer, ByVal ToLocQueue As Boolean)
            'Porzypomnienie: SendSynchronic czeka na wyslanie pakietu ale NIE czeka na odpowiedź. Odpowiedzi są przetwarzane przez InputPompProcess
            If RodzajUrzadzenia = RodzajeUrzadzen.LI101F Then
                SendAsynch(outbuf, outlen, Nothing, 0, OpisKomendy, False, Nothing, TryUpdateQueue_Len, ToLocQueue)
            Else
                SendSynch(outbuf, outlen, OpisKomendy, TryUpdateQueue_Len, ToLocQueue)
            End If
        End Sub

        ''' <summary>
        ''' Expects 01 04 with OdpMozeBycStand False, so broadcasts do not complete the wait. odp
        ''' has 17 bytes because a matching reply is copied back into it.
        ''' </summary>
        Public Sub SendSynch(ByVal outbuf() As Byte, ByVal outlen As Integer, ByVal OpisKomendy As String, ByVal TryUpdateQueue_Len As Integer, ByVal ToLocQueue As Boolean)
            ' czeka AŻ wyśle sie pakiet i odbierze odpowiedź
            Dim odp(16) As Byte : odp(0) = &H1 : odp(1) = &H4
            SendSynch(outbuf, outlen, odp, 2, OpisKomendy, False, TryUpdateQueue_Len, ToLocQueue)
        End Sub

        Public Function SendSynch(ByVal outbuf() As Byte, ByVal outlen As Integer, ByVal odpbuf() As Byte, ByVal odplen As Integer, _
                     ByVal OpisKomendy As String, ByVal OdpMozeBycStand As Boolean, ByVal TryUpdateQueue_Len As Integer, _
                    ByVal ToLocQueue As Boolean) As LenzPakiet
            ' czeka AŻ wyśle sie pakiet i odbierze odpowiedź

            Dim Koniec As New EndOfJobCallback(AddressOf SendSynch_Callback, Nothing)
            ' When the job completes, SendSynch_Callback stores the received packet in
            ' Koniec.param2.
            SendAsynch(outbuf, outlen, odpbuf, odplen, OpisKomendy, OdpMozeBycStand, Koniec, TryUpdateQueue_Len, ToLocQueue)
            ' Waits up to 10 000 ms. The label used for a timeout names the system and the
            ' command.
            Dim retExc As Exception = Koniec.WaitForEndOfJob(LENZ_TIMEOUT_SEK * 1000, Nazwa & " (" & OpisKomendy & ")")
            If retExc IsNot Nothing Then
                Throw retExc
            Else
                Return DirectCast(Koniec.param2, LenzPakiet)
            End If
        End Function

        ''' <summary>
        ''' Only a LenzPakiet is stored. The timeout and disconnect paths pass Nothing with an
        ''' exception, which leaves param2 unset.
        ''' </summary>
        Private Sub SendSynch_Callback(ByVal retParam As Object, ByVal arg As EndOfJobCallback)
            If TypeOf retParam Is LenzPakiet Then
                arg.param2 = retParam
            End If
        End Sub

        Public Sub SendAsynch0(ByVal outbuf() As Byte, ByVal outlen As Integer, ByVal OpisKomendy As String, ByVal callback As EndOfJobCallback, ByVal TryUpdateQueue_Len As Integer, ByVal ToLocQueue As Boolean)
            'Porzypomnienie: SendAsynchronic czeka tylko na wyslanie pakietu ale NIE czeka na odpowiedź

            SendAsynch(outbuf, outlen, OpisKomendy, callback, TryUpdateQueue_Len, ToLocQueue)
        End Sub

        ''' <summary>
        ''' Expects the 01 04 acknowledgement, but with OdpMozeBycStand True, so a broadcast that
        ''' arrives first, such as a feedback frame, also completes the command.
        ''' </summary>
        Public Sub SendAsynch(ByVal outbuf() As Byte, ByVal outlen As Integer, ByVal OpisKomendy As String, ByVal callback As EndOfJobCallback, ByVal TryUpdateQueue_Len As Integer, ByVal ToLocQueue As Boolean)
            Dim odp(16) As Byte : odp(0) = &H1 : odp(1) = &H4
            SendAsynch(outbuf, outlen, odp, 2, OpisKomendy, True, callback, TryUpdateQueue_Len, ToLocQueue)
        End Sub

        ''' <summary>
        ''' Appends the XOR checksum at outbuf(outlen), so the caller's array needs one spare byte
        ''' past outlen; every caller here passes a 17-byte array. For 21 24 the checksum is 05 and
        ''' outlen becomes 3. A copy goes into a new QueueItem, which is either merged into a
        ''' matching queued locomotive command or appended, and in the append case the thread is
        ''' signalled. It throws when the subdriver is missing or closed.
        ''' </summary>
        Public Sub SendAsynch(ByVal outbuf() As Byte, ByVal outlen As Integer, _
          ByVal odpbuf() As Byte, ByVal odplen As Integer, ByVal OpisKomendy As String, ByVal OdpMozeBycStand As Boolean, _
          ByVal callback As EndOfJobCallback, ByVal TryUpdateQueue_Len As Integer, ByVal ToLocQueue As Boolean)

            If m_Subdriver Is Nothing OrElse Not m_Subdriver.IsOpen Then
                Throw New ApplicationException(Nazwa & ": Disconected yet!")
            End If

            Dim crc As Byte = 0
            For i As Integer = 0 To outlen - 1
                crc = crc Xor outbuf(i)
            Next
            ' The checksum stays in the caller's array after the call.
            outbuf(outlen) = crc : outlen += 1

            Dim NowyItem As New QueueItem
            With NowyItem
                ReDim .outbuf(outbuf.GetUpperBound(0))
                Array.Copy(outbuf, .outbuf, outbuf.GetUpperBound(0))
                .outlen = outlen
                .odpbuf = odpbuf
                .odplen = odplen
                .OdpMozeBycStand = OdpMozeBycStand
                .OpisKomendy = OpisKomendy
                .callback.Add(callback)
            End With
            SyncLock OutputQueue
                Dim Dodaj_Nowy As Boolean = True
                ' Merging looks only at OutputLocQueue. A queued item matches when it has the same
                ' length, the same first TryUpdateQueue_Len bytes, the same expected reply and the
                ' same OdpMozeBycStand flag. Speed commands use length 4 (E4, step code, two
                ' address bytes), so a newer speed for the same locomotive overwrites one not yet
                ' sent.
                If TryUpdateQueue_Len > 0 Then
                    For Each sd As QueueItem In OutputLocQueue
                        If sd.outlen = NowyItem.outlen AndAlso ArrayEqual(sd.outbuf, NowyItem.outbuf, TryUpdateQueue_Len) AndAlso _
                            sd.odplen = NowyItem.odplen AndAlso ArrayEqual(sd.odpbuf, NowyItem.odpbuf, sd.odplen) AndAlso _
                            sd.OdpMozeBycStand = NowyItem.OdpMozeBycStand Then
                            ' The merged item keeps its place in the queue and gains the new
                            ' callback. No signal is set, because the item was already pending.
                            Array.Copy(NowyItem.outbuf, sd.outbuf, sd.outlen)
                            sd.callback.Add(callback)
                            Dodaj_Nowy = False
                            Exit For
                        End If
                    Next
                End If
                If Dodaj_Nowy Then
                    If ToLocQueue Then
                        OutputLocQueue.Enqueue(NowyItem)
                    Else
                        OutputQueue.Enqueue(NowyItem)
                    End If
                    OutputQueue_ProcessNewItem_Signal.Set()
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' Compares the first len bytes, and Nothing on either side counts as unequal. If either
        ''' array is shorter than len, both need the same upper bound and are compared in full. Two
        ''' 17-byte buffers with len 4 compare indices 0 to 3 only.
        ''' </summary>
        Private Function ArrayEqual(ByVal a() As Byte, ByVal b() As Byte, ByVal len As Integer) As Boolean
            If a Is Nothing Then Return False
            If b Is Nothing Then Return False
            If a.GetUpperBound(0) + 1 < len OrElse b.GetUpperBound(0) + 1 < len Then
                If a.GetUpperBound(0) <> b.GetUpperBound(0) Then Return False
                len = a.GetUpperBound(0) + 1
            End If
            For i As Integer = 0 To len - 1
                If a(i) <> b(i) Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Sending thread started by Polacz. Each wake-up (signal or 500 ms poll) runs the inner
        ''' loop. A pending CurrentItem still within LENZ_TIMEOUT_SEK ends the loop at once; an
        ''' older one is failed with a timeout. Then the next command is taken, locomotive queue
        ''' first, and sent. A command that expects a reply becomes CurrentItem, so the next pass
        ''' exits. A command without one completes immediately, and the loop continues with the next
        ''' item. Rozlacz ends the thread with Abort, which the first Catch absorbs.
        ''' </summary>
        Private Sub InputPompProcess()
            Try
                Do
                    OutputQueue_ProcessNewItem_Signal.WaitOne(500, True)
                    Do
                        Dim Timeout_Item As QueueItem = Nothing
                        Dim itm As QueueItem
                        SyncLock CurrentItem_Sync
                            If CurrentItem IsNot Nothing Then
                                Dim TimeoutSeconds As Integer = LENZ_TIMEOUT_SEK
                                ' A command sent at time t expires once the clock passes t + 10 s.
                                ' Busy resends share this window because they leave StartTime
                                ' alone.
                                If CurrentItem.StartTime.AddSeconds(TimeoutSeconds) < Date.Now Then
                                    Timeout_Item = CurrentItem
                                    CurrentItem = Nothing
                                Else
                                    Exit Do 'No timeout yet
                                End If
                            End If
                        End SyncLock

                        ' Timeout callbacks run outside CurrentItem_Sync and receive Nothing plus
                        ' the timeout exception. A reply that arrives after this finds no
                        ' CurrentItem and is handled as unsolicited.
                        If Timeout_Item IsNot Nothing Then
                            Dim ex As New ApplicationException(Nazwa & ": Timeout!")
                            Engine.Log_Exception(ex, Nothing)
                            DoPodgladu(DoPodgladuText.Timeout, Timeout_Item.outbuf, Timeout_Item.outlen)
                            If Timeout_Item.callback.Count > 0 Then
                                For Each cb As EndOfJobCallback In Timeout_Item.callback
                                    If cb IsNot Nothing Then
                                        cb.CallCallback(Nothing, ex)
                                    End If
                                Next
                            End If
                        End If


                        SyncLock OutputQueue
                            If OutputLocQueue.Count <> 0 Then
                                itm = OutputLocQueue.Dequeue
                            ElseIf OutputQueue.Count <> 0 Then
                                itm = OutputQueue.Dequeue
                            Else
                                Exit Do
                            End If
                        End SyncLock

                        itm.StartTime = Date.Now
                        ' StartTime is stamped before sending. Only commands that expect a reply
                        ' occupy CurrentItem; the rest leave the line free.
                        If itm.odpbuf IsNot Nothing Then CurrentItem = itm

                        SendInternal(itm)

                        ' Commands without an expected reply complete as soon as they are written:
                        ' each callback gets Nothing and no exception.
                        If itm.odpbuf Is Nothing AndAlso itm.callback.Count > 0 Then
                            For Each cb As EndOfJobCallback In itm.callback
                                If cb IsNot Nothing Then
                                    cb.CallCallback(Nothing)
                                End If
                            Next
                        End If
                        If itm.odpbuf Is Nothing Then
                            ' Optional pause in milliseconds after such commands. A value of 0
                            ' skips it.
                            If WaitTimeAfterNoRespondCommand > 0 Then
                                Thread.Sleep(WaitTimeAfterNoRespondCommand)
                            End If
                        End If
                    Loop
                Loop
            Catch exThread As ThreadAbortException
            Catch ex As Exception
                Engine.Log_Exception(ex, Nazwa & ": ")
            End Try
        End Sub

        ''' <summary>
        ''' Writes one command through the subdriver, with an FF FE prefix on LIUSB and LINet; 21 24
        ''' 05 goes out as FF FE 21 24 05. Without a subdriver it does nothing. NewPacketReceived
        ''' also calls it for busy resends, from the receive side.
        ''' </summary>
        Private Sub SendInternal(ByVal itm As QueueItem)
            If m_Subdriver IsNot Nothing Then
                If RodzajUrzadzenia = RodzajeUrzadzen.LIUSB OrElse RodzajUrzadzenia = RodzajeUrzadzen.LINet Then
                    Dim wys((itm.outlen + 2) - 1) As Byte
                    wys(0) = &HFF : wys(1) = &HFE
                    Array.Copy(itm.outbuf, 0, wys, 2, itm.outlen)
                    DoPodgladu(DoPodgladuText.Sent, wys, itm.outlen + 2)
                    m_Subdriver.Write(wys, itm.outlen + 2)
                Else
                    DoPodgladu(DoPodgladuText.Sent, itm.outbuf, itm.outlen)
                    m_Subdriver.Write(itm.outbuf, itm.outlen)
                End If
            End If
        End Sub

#End Region

#Region " Parametry "

        ''' <summary>
        ''' Each settings setter calls SetDirty only when the value actually changes; the same
        ''' pattern repeats in every property below.
        ''' </summary>
        Public Property PortName() As String
            Get
                Return m_PortName
            End Get
            Set(ByVal value As String)
                If m_PortName <> value Then
                    m_PortName = value
                    SetDirty()
                End If
            End Set
        End Property
        Private Property m_PortName() As String = "COM1"

        Public Property BaudRate() As Integer
            Get
                Return m_BaudRate
            End Get
            Set(ByVal value As Integer)
                If m_BaudRate <> value Then
                    m_BaudRate = value
                    SetDirty()
                End If
            End Set
        End Property
        Private m_BaudRate As Integer = 19200

        Public Property NetAddress() As String
            Get
                Return m_NetAddress
            End Get
            Set(ByVal value As String)
                If value <> m_NetAddress Then
                    m_NetAddress = value
                    SetDirty()
                End If
            End Set
        End Property
        Private m_NetAddress As String = "192.168.0.200"

        Public Property NetPort() As Integer
            Get
                Return m_NetPort
            End Get
            Set(ByVal value As Integer)
                If value <> m_NetPort Then
                    m_NetPort = value
                    SetDirty()
                End If
            End Set
        End Property
        Private m_NetPort As Integer = 5550

        Public Property AltDriver() As Boolean
            Get
                Return m_AltDriver
            End Get
            Set(ByVal value As Boolean)
                If value <> m_AltDriver Then
                    m_AltDriver = value
                    SetDirty()
                End If
            End Set
        End Property
        Private m_AltDriver As Boolean = True

        ''' <summary>
        ''' GetObjectData stores these values as integers, so existing numbers must stay stable.
        ''' </summary>
        Public Enum RodzajeUrzadzen
            LI101F = 10
            LIUSB = 100
            LINet = 200
        End Enum
        Public Structure RodzajeUrzadzen_Item
            Public mRodzaj As RodzajeUrzadzen
            Public mNazwa As String

            Public Overrides Function ToString() As String
                Return Me.mNazwa
            End Function
        End Structure
        ''' <summary>
        ''' Returns the three kinds in a fixed order with localized names. ToString on an item gives
        ''' its name, for list display.
        ''' </summary>
        Public Shared Function RodzajeUrzadzen_Lista() As RodzajeUrzadzen_Item()
            Dim Ret(2) As RodzajeUrzadzen_Item
            Ret(0).mRodzaj = RodzajeUrzadzen.LI101F
            Ret(0).mNazwa = My.Resources.Systemy_Lenz_Accessory_LI101F
            Ret(1).mRodzaj = RodzajeUrzadzen.LIUSB
            Ret(1).mNazwa = My.Resources.Systemy_Lenz_Accessory_LIUSB
            Ret(2).mRodzaj = RodzajeUrzadzen.LINet
            Ret(2).mNazwa = My.Resources.Systemy_Lenz_Accessory_LINET
            Return Ret
        End Function

        ''' <summary>
        ''' Changing the kind also resets BaudRate, to 57600 for LIUSB and 19200 otherwise, which
        ''' overwrites any custom rate. The deserialization constructor sets the backing field
        ''' directly, so a stored rate survives loading.
        ''' </summary>
        Public Property RodzajUrzadzenia() As RodzajeUrzadzen
            Get
                Return _RodzajUrzadzenia
            End Get
            Set(ByVal value As RodzajeUrzadzen)
                If _RodzajUrzadzenia <> value Then
                    _RodzajUrzadzenia = value
                    If value = RodzajeUrzadzen.LIUSB Then
                        BaudRate = 57600
                    Else
                        BaudRate = 19200
                    End If
                    SetDirty()
                End If
            End Set
        End Property
        Private _RodzajUrzadzenia As RodzajeUrzadzen = RodzajeUrzadzen.LI101F

        ''' <summary>
        ''' Negative values are rejected. InputPompProcess uses the value in milliseconds after
        ''' commands that await no reply.
        ''' </summary>
        Public Property WaitTimeAfterNoRespondCommand() As Integer
            Get
                Return m_WaitTimeAfterNoRespondCommand
            End Get
            Set(ByVal value As Integer)
                If (value < 0) Then Throw New ArgumentException("Wait time can't be less than 0")
                If m_WaitTimeAfterNoRespondCommand <> value Then
                    m_WaitTimeAfterNoRespondCommand = value
                    SetDirty()
                End If
            End Set
        End Property
        Private m_WaitTimeAfterNoRespondCommand As Integer = 0

        Public Property DontReadInitStateFromCommandStation() As Boolean
            Get
                Return m_DontReadInitStateFromCommandStation
            End Get
            Set(ByVal value As Boolean)
                If m_DontReadInitStateFromCommandStation <> value Then
                    m_DontReadInitStateFromCommandStation = value
                    SetDirty()
                End If
            End Set
        End Property
        Private m_DontReadInitStateFromCommandStation As Boolean

        ''' <summary>
        ''' When set, SendLocChanges_Driver uses header bytes F3 and F8 instead of 23 and 28 for
        ''' function groups 13-20 and 21-28.
        ''' </summary>
        Public Property F13forRoco() As Boolean
            Get
                Return m_F13forRoco
            End Get
            Set(ByVal value As Boolean)
                If m_F13forRoco <> value Then
                    m_F13forRoco = value
                    SetDirty()
                End If
            End Set
        End Property
        Private m_F13forRoco As Boolean = False

#End Region

#Region "Konstruktory"

        Public Sub New()
            MyBase.New("Lenz")
        End Sub

        ''' <summary>
        ''' Reads fields according to the stored version 'Wersja2'. Version 1 data has no device
        ''' kind and defaults to LI101F, and each later version adds fields, up to AltDriver in
        ''' version 7. PortName and BaudRate go through their setters; the kind goes through its
        ''' backing field, so BaudRate is not reset. A new field needs a new version number here and
        ''' in GetObjectData.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            Dim wersja As Integer = info.GetInt32("Wersja2")
            Me.PortName = info.GetString("Port")
            Me.BaudRate = info.GetInt32("Predkosc")
            If wersja < 2 Then
                ' nie ma nic
                _RodzajUrzadzenia = RodzajeUrzadzen.LI101F
            Else
                _RodzajUrzadzenia = CType(info.GetInt32("RodzajUrzadzenia"), RodzajeUrzadzen)
            End If
            If wersja >= 3 Then m_WaitTimeAfterNoRespondCommand = info.GetInt32("WaitTimeAfterNoRespondCommand")
            If wersja >= 4 Then m_DontReadInitStateFromCommandStation = info.GetBoolean("DontReadInitStateFromCommandStation")
            If wersja >= 5 Then
                m_NetAddress = info.GetString("NetAddress")
                m_NetPort = CInt(info.GetString("NetPort"))
            End If
            If wersja >= 6 Then
                m_F13forRoco = info.GetBoolean("F13forRoco")
            End If
            If wersja >= 7 Then
                m_AltDriver = info.GetBoolean("AltDriver")
            End If
        End Sub

        ''' <summary>
        ''' Writes every setting with version 7. The key names must match the constructor's reads
        ''' exactly.
        ''' </summary>
        <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
            info.AddValue("Port", Me.PortName)
            info.AddValue("Predkosc", Me.BaudRate)
            info.AddValue("RodzajUrzadzenia", CInt(_RodzajUrzadzenia))
            info.AddValue("WaitTimeAfterNoRespondCommand", Me.WaitTimeAfterNoRespondCommand)
            info.AddValue("DontReadInitStateFromCommandStation", Me.DontReadInitStateFromCommandStation)
            info.AddValue("NetAddress", NetAddress)
            info.AddValue("NetPort", NetPort)
            info.AddValue("F13forRoco", F13forRoco)
            info.AddValue("AltDriver", AltDriver)

            info.AddValue("Wersja2", 7)
        End Sub

#End Region

#Region " Rodzaj Systemu "

        Public Overrides Function Rodzaj() As String
            Return "Lenz"
        End Function

#End Region

#Region " Nowe Elementy "

        ''' <summary>
        ''' Returns one fresh template for each element type that can be created for the requested
        ''' kind. Other kinds give an empty list.
        ''' </summary>
        Public Overloads Overrides Function PodajListeNowychElementow(ByVal RodzajCzujki As SystemBaza.DccItemTypes) As System.Collections.ArrayList
            Dim lst As New ArrayList
            Select Case RodzajCzujki
                Case DccItemTypes.DekoderUrzadzen
                    lst.Add(New LenzDekoderAkcesoriow)
                    lst.Add(New LenzDekoderAkcesoriowF1)
                Case DccItemTypes.DekoderZwrotnicy
                    lst.Add(New LenzZwrotnica)
                    lst.Add(New LenzZwrotnicaRoco)
                Case DccItemTypes.InformacjaZwrotna
                    lst.Add(New LenzFeedback)
            End Select
            Return lst
        End Function

        ''' <summary>
        ''' Picks existing elements whose concrete type belongs to the requested kind. Elements of
        ''' other types are not returned.
        ''' </summary>
        Public Overloads Overrides Function PodajListePasujacychElementow(ByVal RodzajCzujki As SystemBaza.DccItemTypes) As System.Collections.ArrayList
            Dim lst As New ArrayList
            For Each d As SystemElementBaza In Elementy
                If TypeOf d Is LenzZwrotnicaRoco Then
                    If RodzajCzujki = DccItemTypes.DekoderZwrotnicy Then lst.Add(d)
                ElseIf TypeOf d Is LenzZwrotnica Then
                    If RodzajCzujki = DccItemTypes.DekoderZwrotnicy Then lst.Add(d)

                ElseIf TypeOf d Is LenzDekoderAkcesoriow Then
                    If RodzajCzujki = DccItemTypes.DekoderUrzadzen Then lst.Add(d)
                ElseIf TypeOf d Is LenzDekoderAkcesoriowF1 Then
                    If RodzajCzujki = DccItemTypes.DekoderUrzadzen Then lst.Add(d)

                ElseIf TypeOf d Is LenzFeedback Then
                    If RodzajCzujki = DccItemTypes.InformacjaZwrotna Then lst.Add(d)
                End If
            Next
            Return lst
        End Function

#End Region

#Region " Połącz, Rozłącz oraz ZmienStatus "

        ''' <summary>
        ''' Enables frame logging in DoPodgladu; passing Nothing disables it.
        ''' </summary>
        Public Overrides Sub WlaczPodglad(ByVal InfoSystem As PodgladInfo)
            mInfoSystem = InfoSystem
        End Sub
        Friend mInfoSystem As PodgladInfo

        ''' <summary>
        ''' Picks and opens the subdriver, starts the sending thread, then reads the station status
        ''' synchronously. The thread must be running before SendSynch, because only it writes
        ''' queued commands. Any failure after opening runs Rozlacz and rethrows; Rozlacz stops the
        ''' thread and closes the link.
        ''' </summary>
        Friend Overrides Sub Polacz()
            If Engine Is Nothing Then Throw New NotSupportedException("Engine=nothing")

            ' Fx is emptied on every connect.
            Fx_Clear()

            ' LINet uses the network subdriver; the other kinds use one of two serial subdrivers,
            ' chosen by AltDriver.
            If RodzajUrzadzenia = RodzajeUrzadzen.LINet Then
                m_Subdriver = New Lenz_Net
            Else
                If AltDriver Then
                    m_Subdriver = New Lenz_RS232MS
                Else
                    m_Subdriver = New Lenz_RS232
                End If
            End If
            Try
                ' Handlers are attached before Open, so data raised while opening already reaches
                ' the parser. If Open fails they are removed again, and the error is wrapped with
                ' the port or the address.
                AddHandler m_Subdriver.ErrorReceived, AddressOf ErrorReceived
                AddHandler m_Subdriver.DataReceived, AddressOf DataReceived
                m_Subdriver.Open(Me)
            Catch ex As Exception
                RemoveHandler m_Subdriver.ErrorReceived, AddressOf ErrorReceived
                RemoveHandler m_Subdriver.DataReceived, AddressOf DataReceived
                If Me.RodzajUrzadzenia = RodzajeUrzadzen.LINet Then
                    Throw New ApplicationException(String.Format(My.Resources.Systemy_Lenz_Connect_ErrNet, NetAddress, Nazwa), ex)
                Else
                    Throw New ApplicationException(String.Format(My.Resources.Systemy_Lenz_Connect_Err, PortName, Nazwa), ex)
                End If
            End Try

            Try
                ' Uruchom watek wysylajacy
                Dim th As New Thread(AddressOf InputPompProcess)
                th.IsBackground = True
                th.Name = "Lenz sending thread"
                InputThread = th
                th.Start()

                ' Read init status
                Dim PakietWyslij(16) As Byte
                Dim PakietOdbierz(16) As Byte
                ' Status request 21 24, expecting a reply that starts 62 22. The status byte comes
                ' back in Bufor(2).
                PakietWyslij(0) = &H21 : PakietWyslij(1) = &H24
                PakietOdbierz(0) = &H62 : PakietOdbierz(1) = &H22
                Dim StatusMsg As LenzPakiet = SendSynch(PakietWyslij, 2, PakietOdbierz, 2, _
                     My.Resources.Systemy_Lenz_Connect_Desc1, False, 0, False)

                ' Later tests win. A status byte with bits 01 and 02 both set ends as
                ' Status_2PowerOff, and bit 08 overrides both. Bit 80 aborts the connection.
                m_Status_Tryb = PowerStatuses.Status_0Normalny
                If (StatusMsg.Bufor(2) And &H2) <> 0 Then m_Status_Tryb = PowerStatuses.Status_1EmergencyStop
                If (StatusMsg.Bufor(2) And &H1) <> 0 Then m_Status_Tryb = PowerStatuses.Status_2PowerOff
                If (StatusMsg.Bufor(2) And &H8) <> 0 Then m_Status_Tryb = PowerStatuses.Status_3ServiceMode

                If (StatusMsg.Bufor(2) And &H80) <> 0 Then
                    ' Short circuit
                    Rozlacz()
                    Throw New ApplicationException(Nazwa & ": " & My.Resources.Systemy_Lenz_Connect_Err1)
                End If

                ' Inicjuj wszystkie elementy
                For Each el As ElementLenz In Elementy
                    el.Status = ElementLenz.Statusy.Niezainicjowany
                Next
                For Each el As ElementLenz In Elementy
                    If el.Status = ElementLenz.Statusy.Niezainicjowany Then
                        el.Polacz()
                    End If
                Next

            Catch ex As Exception
                Rozlacz()
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Subdriver errors are logged, not thrown. Nothing is logged when Engine is Nothing.
        ''' </summary>
        Private Sub ErrorReceived(ByVal e As Exception)
            If Engine IsNot Nothing Then
                Engine.Log_Exception(New ApplicationException(My.Resources.Systemy_Lenz_Driver_Err & e.Message), "rs232: ")
            End If
        End Sub

        ' Rozlacz
        Friend Overrides Sub Rozlacz()
            ' Teardown runs in order. First come the elements and the optional emergency stop,
            ' while the thread and link still work, since ZmienStatus sends through them. Then the
            ' thread is aborted and joined, the subdriver is detached and closed, and pending
            ' commands are failed. Each stage has its own Try, so a failure does not skip later
            ' stages. On a second call the element stage is skipped, because the status is already
            ' Status_9Rozlaczony.
            Try
                If m_Status_Tryb <> PowerStatuses.Status_9Rozlaczony Then
                    ' Dezaktywacja wszystkich elementow
                    For Each el As ElementLenz In Elementy
                        If el.Status <> ElementLenz.Statusy.Niezainicjowany Then
                            el.Rozlacz()
                        End If
                    Next

                    ' Sent only when the engine parameter asks for it and the layout is in the
                    ' normal state. On interfaces other than LI101F this waits for the
                    ' acknowledgement or the timeout.
                    If Engine.Parameters.ZatrzymajMakietePrzyWyjsciu Then
                        If Status_Tryb = PowerStatuses.Status_0Normalny Then
                            Me.ZmienStatus(PowerStatuses.Status_1EmergencyStop)
                        End If
                    End If
                End If
            Catch ex As Exception
                Engine.Log_Exception(ex, Nazwa & ": ")
            End Try

            Try
                If Not InputThread Is Nothing Then
                    InputThread.Abort()
                    If InputThread.IsAlive Then InputThread.Join()
                    InputThread = Nothing
                End If
            Catch ex As Exception
                Engine.Log_Exception(ex, Nazwa & ": ")
            End Try

            Try
                If m_Subdriver IsNot Nothing Then
                    RemoveHandler m_Subdriver.DataReceived, AddressOf DataReceived
                    RemoveHandler m_Subdriver.ErrorReceived, AddressOf ErrorReceived
                    m_Subdriver.Close()
                End If
            Catch ex As Exception
                Engine.Log_Exception(ex, Nazwa & ": ")
            End Try

            ' Fails the in-flight command, then both queues, with this exception. Each callback is
            ' guarded, so one that throws does not stop the rest. The sending thread has already
            ' been stopped at this point.
            Dim exc As New ApplicationException("Diconnecting...")
            If CurrentItem IsNot Nothing Then
                If CurrentItem.callback.Count > 0 Then
                    For Each cb As EndOfJobCallback In CurrentItem.callback
                        If cb IsNot Nothing Then
                            Try
                                cb.CallCallback(Nothing, exc)
                            Catch ex As Exception
                                Engine.Log_Exception(ex, Nazwa & ": ")
                            End Try
                        End If
                    Next
                End If
                CurrentItem = Nothing
            End If
            For Each ii As QueueItem In OutputLocQueue
                If ii.callback.Count > 0 Then
                    For Each cb As EndOfJobCallback In ii.callback
                        If cb IsNot Nothing Then
                            Try
                                cb.CallCallback(Nothing, exc)
                            Catch ex As Exception
                                Engine.Log_Exception(ex, Nazwa & ": ")
                            End Try
                        End If
                    Next
                End If
            Next
            OutputLocQueue.Clear()
            For Each itm As QueueItem In OutputQueue
                If itm.callback.Count > 0 Then
                    For Each cb As EndOfJobCallback In itm.callback
                        If cb IsNot Nothing Then
                            Try
                                cb.CallCallback(Nothing, exc)
                            Catch ex As Exception
                                Engine.Log_Exception(ex, Nazwa & ": ")
                            End Try
                        End If
                    Next
                End If
            Next
            OutputQueue.Clear()

            ' Set last. From here on PrzetworzPakiety leaves the status unchanged.
            m_Status_Tryb = PowerStatuses.Status_9Rozlaczony
        End Sub

        ' Zmiana stanu systemu na inny
        Friend Overrides Function ZmienStatus(ByVal nowy As PowerStatuses) As Boolean
            ' Maps the requested state to a command: Status_0Normalny is 21 81,
            ' Status_1EmergencyStop is the single byte 80, and Status_2PowerOff is 21 80; any
            ' other state throws. SendSynch0 sends it, so on LI101F it is only queued.
            ' m_Status_Tryb is set right away without waiting for a broadcast. For states up to
            ' Status_1EmergencyStop a one-second pause follows, and a return to normal
            ' re-initialises each LenzZwrotnicaRoco.
            Dim pakiet(16) As Byte
            Dim dlug As Integer
            Dim msg As String

            If nowy = PowerStatuses.Status_0Normalny Then
                pakiet(0) = &H21 : pakiet(1) = &H81 : dlug = 2
                msg = My.Resources.Systemy_Lenz_ChangeStatus_Desc1
            ElseIf nowy = PowerStatuses.Status_1EmergencyStop Then
                pakiet(0) = &H80 : dlug = 1
                msg = My.Resources.Systemy_Lenz_ChangeStatus_Desc2
            ElseIf nowy = PowerStatuses.Status_2PowerOff Then
                pakiet(0) = &H21 : pakiet(1) = &H80 : dlug = 2
                msg = My.Resources.Systemy_Lenz_ChangeStatus_Desc3
            Else
                Throw New NotSupportedException("Internal error: Unknown new status: " & CInt(nowy))
            End If

            SendSynch0(pakiet, dlug, msg, 0, False)
            m_Status_Tryb = nowy

            If nowy <= PowerStatuses.Status_1EmergencyStop Then
                Thread.Sleep(1000)
            End If

            If nowy = PowerStatuses.Status_0Normalny Then
                ' Aktualizuj kierunki zwrotnic
                For Each el As ElementLenz In Elementy
                    If TypeOf el Is LenzZwrotnicaRoco Then
                        CType(el, LenzZwrotnicaRoco).Inicjuj()
                    End If
                Next
            End If
            Return True
        End Function

#End Region

#Region " Timer "

        ''' <summary>
        ''' Runs once a second while the status is at most Status_2PowerOff. Each LenzZwrotnicaRoco
        ''' or LenzDekoderAkcesoriowF1 in the Zabrany state re-reads its state from the station.
        ''' </summary>
        Friend Overrides Sub Wykonaj_Timer1s()
            If Status_Tryb <= PowerStatuses.Status_2PowerOff Then
                For Each el As ElementLenz In Elementy
                    If TypeOf el Is LenzZwrotnicaRoco Then
                        With CType(el, LenzZwrotnicaRoco)
                            If .Status = ElementLenz.Statusy.Zabrany Then
                                .OdczytajStanZDCC()
                            End If
                        End With
                    ElseIf TypeOf el Is LenzDekoderAkcesoriowF1 Then
                        With CType(el, LenzDekoderAkcesoriowF1)
                            If .Status = ElementLenz.Statusy.Zabrany Then
                                .OdczytajStanZDCC()
                            End If
                        End With
                    End If
                Next
            End If
        End Sub

#End Region

#Region " UpdateLoc + SendLocFxSpeedDir "

        Public Overrides Function IsLocSupported() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Reads a locomotive's state by sending E3 00 with the encoded address and accepting any
        ''' reply that starts with E4 (odplen 1). It must run on the main thread. When disconnected,
        ''' or when TylkoGdyZabrana is set and the locomotive is not taken, only the callback runs.
        ''' Both paths use the locomotive queue with TryUpdateQueue_Len 0, so reads are never
        ''' merged.
        ''' </summary>
        Protected Overrides Sub UpdateLoc_Driver(ByVal lok As Train, ByVal TylkoGdyZabrana As Boolean, _
                                                 ByVal Asynchronicznie As Boolean, ByVal callback As EndOfJobCallback, _
                                                 ByVal ServerCtx As IRemoteClient.ServerClientCtx)
            Engine.CheckMainThread()
            If Status_Tryb = PowerStatuses.Status_9Rozlaczony OrElse TylkoGdyZabrana And Not lok.Zabrana Then
                If callback IsNot Nothing Then callback.CallCallback()
                Exit Sub
            End If

            Dim outbuf(16) As Byte
            Dim odpbuf(16) As Byte
            outbuf(0) = &HE3
            outbuf(1) = &H0
            KodujNumerLokomotywy(lok.Address, outbuf(2), outbuf(3))
            odpbuf(0) = &HE4

            If Asynchronicznie Then
                ' The wrapper carries the train in Param and ServerCtx in param2, and is built
                ' with Engine.SynchContx. UpdateLoc_Driver_cb gets both back together with the
                ' reply.
                Dim cb As New EndOfJobCallback(callback, AddressOf UpdateLoc_Driver_cb, Engine.SynchContx)
                cb.Param = lok
                cb.param2 = ServerCtx
                SendAsynch(outbuf, 4, odpbuf, 1, My.Resources.Systemy_Lenz_UpdateLok_Desc1 & lok.Address, False, cb, 0, True)
            Else
                Dim pak As LenzPakiet = SendSynch(outbuf, 4, odpbuf, 1, My.Resources.Systemy_Lenz_UpdateLok_Desc1 & lok.Address, False, 0, True)
                UpdateLoc_Driver_ProcessPakiet(pak, lok, ServerCtx)
                If callback IsNot Nothing Then callback.CallCallback()
            End If
        End Sub

        ''' <summary>
        ''' On failure the exception goes to the caller's callback, or is logged when there is no
        ''' callback. On success the reply is applied before the caller's callback runs.
        ''' </summary>
        Private Sub UpdateLoc_Driver_cb(ByVal RetParam As Object, ByVal arg As EndOfJobCallback)
            If arg.WasException IsNot Nothing Then
                If arg.PrevCallback IsNot Nothing Then
                    arg.PrevCallback.CallCallback(Nothing, arg.WasException)
                Else
                    Engine.Log_Exception(arg.WasException, Nazwa)
                End If
                Exit Sub
            End If

            UpdateLoc_Driver_ProcessPakiet(DirectCast(RetParam, LenzPakiet), CType(arg.Param, Train), CType(arg.param2, IRemoteClient.ServerClientCtx))

            If arg.PrevCallback IsNot Nothing Then arg.PrevCallback.CallCallback()
        End Sub

        ''' <summary>
        ''' Applies a locomotive reply to the Train and collects change flags. Bufor(1) holds the
        ''' taken bit 08 and the step mode in its low 3 bits. Bufor(2) holds direction bit 80 and
        ''' the speed. Bufor(3) has F0 in bit 4 and F1-F4 in bits 0-3; Bufor(4) has F5-F8 in bits
        ''' 0-3 and F9-F12 in bits 4-7. AfterTrainParamsChanged is called only if something changed.
        ''' </summary>
        Private Sub UpdateLoc_Driver_ProcessPakiet(ByVal m As LenzPakiet, ByVal lok As Train, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
            Dim changes As Train.SendChanges_Flags = 0

            ' Zabrana
            If Not lok.Zabrana Then
                Dim Zabrana As Boolean
                If (m.Bufor(1) And 8) <> 0 Then
                    Zabrana = True
                Else : Zabrana = False
                End If
                If Zabrana Then
                    lok.Zabrana = Zabrana
                    changes = changes Or Train.SendChanges_Flags.Zabrana
                End If
            End If

            ' Speed Steps Type
            Dim NewSpeedStep As Train.SpeedStepsTypes = lok.SpeedStepsType
            ' Step codes 0, 1, 2 and 4 map to 14, 27, 28 and 128 steps. Any other value keeps the
            ' current setting.
            Select Case m.Bufor(1) And 7
                Case 0
                    NewSpeedStep = Train.SpeedStepsTypes.SpeedSteps14
                Case 1
                    NewSpeedStep = Train.SpeedStepsTypes.SpeedSteps27
                Case 2
                    NewSpeedStep = Train.SpeedStepsTypes.SpeedSteps28
                Case 4
                    NewSpeedStep = Train.SpeedStepsTypes.SpeedSteps128
            End Select
            If lok.SpeedStepsType <> NewSpeedStep Then
                lok.SpeedStepsType = NewSpeedStep
                changes = changes Or Train.SendChanges_Flags.Speed
            End If

            ' Direction
            Dim DriveForward As Boolean
            If (m.Bufor(2) And CByte(128)) <> 0 Then DriveForward = True Else DriveForward = False
            If lok.DriveForward <> DriveForward Then
                lok.DriveForward = DriveForward
                changes = changes Or Train.SendChanges_Flags.Direction
            End If

            ' Speed
            Dim NewPrevSpeed As Integer = -1
            Dim EmerStop As Boolean = False
            ' Decoded with the step mode set just above. In every mode, raw 1 is emergency stop
            ' and raw 0 is stop.
            Select Case lok.SpeedStepsType
                Case Train.SpeedStepsTypes.SpeedSteps14
                    ' In 14-step mode, raw 6 gives speed 5.
                    NewPrevSpeed = (m.Bufor(2) And CByte(15))
                    If NewPrevSpeed = 1 Then
                        EmerStop = True : NewPrevSpeed = 0
                    ElseIf NewPrevSpeed > 1 Then
                        NewPrevSpeed -= 1
                    End If
                Case Train.SpeedStepsTypes.SpeedSteps27, Train.SpeedStepsTypes.SpeedSteps28
                    NewPrevSpeed = (m.Bufor(2) And CByte(15))
                    If NewPrevSpeed = 1 Then
                        EmerStop = True : NewPrevSpeed = 0
                    Else
                        ' The low nibble is shifted up and bit 4 becomes the least significant
                        ' bit, then 3 is subtracted. Raw 16h (22) gives (6 << 1) Or 1 = 13, which
                        ' is speed 10. Combined values below 4 mean stop.
                        NewPrevSpeed = NewPrevSpeed << 1 Or (m.Bufor(2) And CByte(16)) >> 4
                        If NewPrevSpeed < 4 Then
                            NewPrevSpeed = 0
                        Else : NewPrevSpeed -= 3
                        End If
                    End If
                Case Train.SpeedStepsTypes.SpeedSteps128
                    ' A 7-bit value minus one: raw 33h (51) gives speed 50.
                    NewPrevSpeed = (m.Bufor(2) And CByte(127))
                    If NewPrevSpeed = 1 Then
                        EmerStop = True : NewPrevSpeed = 0
                    ElseIf NewPrevSpeed > 1 Then
                        NewPrevSpeed -= 1
                    End If
            End Select
            If EmerStop <> lok.EmergencyStop Then
                lok.EmergencyStop = EmerStop
                changes = changes Or Train.SendChanges_Flags.EmergencyStop
            End If
            If NewPrevSpeed <> -1 AndAlso NewPrevSpeed <> lok.Speed Then
                lok.Speed = NewPrevSpeed
                changes = changes Or Train.SendChanges_Flags.Speed
            End If

            ' Fx 
            Dim f As Boolean
            f = (m.Bufor(3) And &H10) <> 0
            If lok.FunctionStatus(0) <> f Then
                lok.FunctionStatus(0) = f
                changes = changes Or Train.SendChanges_Flags.Func0to4
            End If
            For i As Integer = 1 To 4
                f = (m.Bufor(3) And (1 << (i - 1))) <> 0
                If lok.FunctionStatus(i) <> f Then
                    lok.FunctionStatus(i) = f
                    changes = changes Or Train.SendChanges_Flags.Func0to4
                End If
            Next
            For i As Integer = 5 To 8
                f = (m.Bufor(4) And (1 << (i - 5))) <> 0
                If lok.FunctionStatus(i) <> f Then
                    lok.FunctionStatus(i) = f
                    changes = changes Or Train.SendChanges_Flags.Func5to8
                End If
            Next
            For i As Integer = 9 To 12
                ' The shift i - 5 selects bits 4 to 7 for F9-F12, the upper half of the byte that
                ' holds F5-F8.
                f = (m.Bufor(4) And (1 << (i - 5))) <> 0
                If lok.FunctionStatus(i) <> f Then
                    lok.FunctionStatus(i) = f
                    changes = changes Or Train.SendChanges_Flags.Func9to12
                End If
            Next

            If CBool(changes) Then
                lok.AfterTrainParamsChanged(Me, changes, ServerCtx)
            End If
        End Sub

        ''' <summary>
        ''' Turns the change flags into up to six commands: speed/direction, then function groups
        ''' 0-4, 5-8, 9-12, 13-20 and 21-28. They are queued on the locomotive queue in that order,
        ''' and only the last carries the caller's callback. AfterTrainParamsChanged runs right
        ''' after queuing, not after acknowledgement. When disconnected nothing is queued, and the
        ''' callback runs at once.
        ''' </summary>
        Protected Overrides Sub SendLocChanges_Driver(ByVal lok As Train, ByVal flags As Train.SendChanges_Flags, ByVal callback As EndOfJobCallback, _
                                                      ByVal ServerCtx As IRemoteClient.ServerClientCtx)
            Dim to_send As New List(Of SendLocArg)

            If Status_Tryb <> PowerStatuses.Status_9Rozlaczony Then

                ' Speed
                If (flags And (Train.SendChanges_Flags.EmergencyStop Or Train.SendChanges_Flags.Direction Or _
                    Train.SendChanges_Flags.Speed)) <> 0 Then
                    Dim SL As New SendLocArg
                    With SL
                        ' Speed command: E4, then step code 10/11/12/13, the address in bytes 2-3
                        ' and the speed in byte 4. In byte 4, 1 encodes emergency stop and 0
                        ' encodes stop.
                        .outbuff(0) = &HE4
                        Select Case lok.SpeedStepsType
                            Case Train.SpeedStepsTypes.SpeedSteps14
                                .outbuff(1) = &H10
                                If lok.EmergencyStop Then
                                    .outbuff(4) = 1
                                ElseIf lok.Speed = 0 Then
                                    .outbuff(4) = 0
                                Else
                                    ' Speeds above 14 are clamped to code 15 and left unmerged,
                                    ' since TryUpdateQueue_Len stays 0. Within range, speed 5
                                    ' gives code 6, which may replace a queued speed for the same
                                    ' address.
                                    If lok.Speed > 14 Then
                                        .outbuff(4) = 15
                                    Else
                                        .outbuff(4) = lok.Speed + 1
                                        SL.TryUpdateQueue_Len = 4
                                    End If
                                End If
                            Case Train.SpeedStepsTypes.SpeedSteps27
                                .outbuff(1) = &H11
                                If lok.EmergencyStop Then
                                    .outbuff(4) = 1
                                ElseIf lok.Speed = 0 Then
                                    .outbuff(4) = 0
                                Else
                                    Dim sp_val As Integer
                                    ' Uses the split encoding that UpdateLoc_Driver_ProcessPakiet
                                    ' decodes. Speed 10 gives sp_val 13, which encodes as (1 << 4)
                                    ' Or 6 = 16h.
                                    If lok.Speed > 27 Then sp_val = 27 Else sp_val = lok.Speed
                                    sp_val += 3
                                    .outbuff(4) = ((sp_val And 1) << 4) Or ((sp_val And 30) >> 1)
                                    SL.TryUpdateQueue_Len = 4
                                End If
                            Case Train.SpeedStepsTypes.SpeedSteps28
                                .outbuff(1) = &H12
                                If lok.EmergencyStop Then
                                    .outbuff(4) = 1
                                ElseIf lok.Speed = 0 Then
                                    .outbuff(4) = 0
                                Else
                                    Dim sp_val As Integer
                                    ' Clamps at 28. sp_val 31 encodes as (1 << 4) Or 15 = 1Fh.
                                    If lok.Speed > 28 Then sp_val = 28 Else sp_val = lok.Speed
                                    sp_val += 3
                                    .outbuff(4) = ((sp_val And 1) << 4) Or ((sp_val And 30) >> 1)
                                    SL.TryUpdateQueue_Len = 4
                                End If
                            Case Train.SpeedStepsTypes.SpeedSteps128
                                .outbuff(1) = &H13
                                If lok.EmergencyStop Then
                                    .outbuff(4) = 1
                                ElseIf lok.Speed = 0 Then
                                    .outbuff(4) = 0
                                Else
                                    ' Speeds above 126 are clamped to code 127 and are not merged.
                                    If lok.Speed > 126 Then
                                        .outbuff(4) = 127
                                    Else
                                        .outbuff(4) = lok.Speed + 1
                                        SL.TryUpdateQueue_Len = 4
                                    End If
                                End If
                            Case Else
                                Throw New ApplicationException("Internal error: Unknown number of steps: " & CInt(lok.SpeedStepsType))
                        End Select
                        KodujNumerLokomotywy(lok.Address, .outbuff(2), .outbuff(3))

                        ' The direction bit 80 is added after the speed code is chosen.
                        If lok.DriveForward Then .outbuff(4) = .outbuff(4) Or &H80
                        .outlen = 5
                        .Desc = My.Resources.Systemy_Lenz_SendSpeed_Desc1 & lok.Address
                        .send0 = True
                    End With
                    to_send.Add(SL)
                    ' Sending a speed clears the taken flag locally.
                    lok.Zabrana = False
                End If

                ' Fx 0-4
                If (flags And Train.SendChanges_Flags.Func0to4) <> 0 Then
                    Dim SL As New SendLocArg
                    With SL
                        Dim i As Byte, b As Byte = 0
                        .outbuff(0) = &HE4 : .outbuff(1) = &H20
                        KodujNumerLokomotywy(lok.Address, .outbuff(2), .outbuff(3))
                        ' F0 goes in bit 4 and F1-F4 in bits 0-3, so F0 and F2 on give 10h Or 02h
                        ' = 12h.
                        If lok.FunctionStatus(0) Then b = b Or &H10
                        i = 1
                        For n_fx As Integer = 1 To 4
                            If lok.FunctionStatus(n_fx) Then b = b Or i
                            i <<= 1
                        Next
                        .outbuff(4) = b
                        .outlen = 5 : .Desc = My.Resources.Systemy_Lenz_SendFx_Desc1 : .send0 = True
                    End With
                    to_send.Add(SL)
                End If

                ' Fx 5-8
                If (flags And Train.SendChanges_Flags.Func5to8) <> 0 Then
                    Dim SL As New SendLocArg
                    With SL
                        Dim i As Byte, b As Byte = 0
                        .outbuff(0) = &HE4 : .outbuff(1) = &H21
                        KodujNumerLokomotywy(lok.Address, .outbuff(2), .outbuff(3))
                        ' F5 goes in bit 0 through F8 in bit 3. The function groups below follow
                        ' the same lowest-bit-first packing.
                        i = 1
                        For n_fx As Integer = 5 To 8
                            If lok.FunctionStatus(n_fx) Then b = b Or i
                            i <<= 1
                        Next
                        .outbuff(4) = b
                        .outlen = 5 : .Desc = My.Resources.Systemy_Lenz_SendFx_Desc1 : .send0 = True
                    End With
                    to_send.Add(SL)
                End If

                ' Fx 9-12
                If (flags And Train.SendChanges_Flags.Func9to12) <> 0 Then
                    Dim SL As New SendLocArg
                    With SL
                        Dim i As Byte, b As Byte = 0
                        .outbuff(0) = &HE4 : .outbuff(1) = &H22
                        KodujNumerLokomotywy(lok.Address, .outbuff(2), .outbuff(3))
                        i = 1
                        For n_fx As Integer = 9 To 12
                            If lok.FunctionStatus(n_fx) Then b = b Or i
                            i <<= 1
                        Next
                        .outbuff(4) = b
                        .outlen = 5 : .Desc = My.Resources.Systemy_Lenz_SendFx_Desc1 : .send0 = True
                    End With
                    to_send.Add(SL)
                End If

                ' Fx 13-20
                If (flags And Train.SendChanges_Flags.Func13to20) <> 0 Then
                    Dim SL As New SendLocArg
                    With SL
                        Dim i As Byte, b As Byte = 0
                        .outbuff(0) = &HE4
                        If F13forRoco Then .outbuff(1) = &HF3 Else .outbuff(1) = &H23
                        KodujNumerLokomotywy(lok.Address, .outbuff(2), .outbuff(3))
                        ' All eight functions 13-20 fill one byte, with F13 in bit 0.
                        i = 1
                        For n_fx As Integer = 13 To 20
                            If lok.FunctionStatus(n_fx) Then b = b Or i
                            i <<= 1
                        Next
                        .outbuff(4) = b
                        .outlen = 5 : .Desc = My.Resources.Systemy_Lenz_SendFx_Desc1 : .send0 = True
                    End With
                    to_send.Add(SL)
                End If

                ' Fx 21-28
                If (flags And Train.SendChanges_Flags.Func21to28) <> 0 Then
                    Dim SL As New SendLocArg
                    With SL
                        Dim i As Byte, b As Byte = 0
                        .outbuff(0) = &HE4
                        If F13forRoco Then .outbuff(1) = &HF8 Else .outbuff(1) = &H28
                        KodujNumerLokomotywy(lok.Address, .outbuff(2), .outbuff(3))
                        i = 1
                        For n_fx As Integer = 21 To 28
                            If lok.FunctionStatus(n_fx) Then b = b Or i
                            i <<= 1
                        Next
                        .outbuff(4) = b
                        .outlen = 5 : .Desc = My.Resources.Systemy_Lenz_SendFx_Desc1 : .send0 = True
                    End With
                    to_send.Add(SL)
                End If


            End If

            If to_send.Count = 0 Then
                lok.AfterTrainParamsChanged(Me, flags, ServerCtx)
                If callback IsNot Nothing Then callback.CallCallback(Nothing)
            Else
                For i As Integer = 0 To to_send.Count - 1
                    Dim cb As EndOfJobCallback = Nothing
                    ' Only the last command gets the caller's callback; the earlier ones carry
                    ' Nothing.
                    If i = to_send.Count - 1 Then cb = callback
                    Dim cmd_send As SendLocArg = to_send(i)
                    If cmd_send.send0 Then
                        Me.SendAsynch0(cmd_send.outbuff, cmd_send.outlen, cmd_send.Desc, cb, cmd_send.TryUpdateQueue_Len, True)
                    Else
                        Me.SendAsynch(cmd_send.outbuff, cmd_send.outlen, cmd_send.Desc, cb, cmd_send.TryUpdateQueue_Len, True)
                    End If
                Next
                lok.AfterTrainParamsChanged(Me, flags, ServerCtx)
            End If
        End Sub

        ''' <summary>
        ''' A command under construction. outbuff has room for the checksum that SendAsynch writes
        ''' at outbuff(outlen). send0 routes the command through SendAsynch0.
        ''' </summary>
        Private Class SendLocArg
            Public outbuff(16) As Byte
            Public outlen As Integer
            Public Desc As String
            Public send0 As Boolean
            Public TryUpdateQueue_Len As Integer
        End Class

#End Region

#Region " Programming "

        Public Overrides Function Prog_DostepneTryby() As Integer
            Return 7
        End Function

        ''' <summary>
        ''' Reads a CV in two synchronous steps. A read request (22 15 direct or 22 14 paged, CV in
        ''' byte 2) waits for 61 02. A status request 21 10 then waits for a reply starting 63. The
        ''' result is Bufor(3) when Bufor(1) is 10 or 14; otherwise it throws. Error frames such as
        ''' 61 12 or 61 13 that arrive during a step fail it, and SendSynch throws. These modes do
        ''' not use Adres.
        ''' </summary>
        Public Overrides Function Prog_Wczytaj(ByVal tryb As Prog_Tryby, ByVal Adres As Integer, ByVal CV As Integer) As Byte
            If Status_Tryb = PowerStatuses.Status_9Rozlaczony Then Throw New ApplicationException(My.Resources.Systemy_Lenz_Prog_NoConnection)
            If CV < 1 Then Throw New ApplicationException(My.Resources.Systemy_Lenz_Prog_CVTooSmall)

            Dim pakiet_out(16) As Byte, pakiet_in(16) As Byte
            Dim pak As LenzPakiet = Nothing

            Select Case tryb
                Case Prog_Tryby.Tryb_Direct
                    pakiet_out(0) = &H22 : pakiet_out(1) = &H15 ' direct byte conf
                    ' CV 256 is sent as 0 so it fits the one CV byte. CVs 1 to 255 are sent as
                    ' they are.
                    If CV = 256 Then
                        pakiet_out(2) = 0
                    Else
                        pakiet_out(2) = CV
                    End If
                Case Prog_Tryby.Tryb_Paged
                    pakiet_out(0) = &H22 : pakiet_out(1) = &H14 ' Paged mode byte conf
                    If CV = 256 Then
                        pakiet_out(2) = 0
                    Else
                        pakiet_out(2) = CV
                    End If
                Case Else
                    Throw New ApplicationException(My.Resources.Systemy_Lenz_ProgRead_Unsupported)
            End Select

            pakiet_in(0) = &H61 : pakiet_in(1) = &H2 ' Verify Byte Response
            ' OdpMozeBycStand True also lets 01 04, or a broadcast, complete this step.
            SendSynch(pakiet_out, 3, pakiet_in, 2, _
                      My.Resources.Systemy_Lenz_ProgRead_Desc1 & CV, True, 0, False)

            pakiet_out(0) = &H21 : pakiet_out(1) = &H10 ' Read status
            pakiet_in(0) = &H63  ' Odczyt statusu
            pak = SendSynch(pakiet_out, 2, _
                 pakiet_in, 1, _
                 My.Resources.Systemy_Lenz_ProgRead_Desc2, True, 0, False)
            If pak.Bufor(0) <> &H63 OrElse (pak.Bufor(1) <> &H10 AndAlso pak.Bufor(1) <> &H14) Then
                Throw New ApplicationException(My.Resources.Systemy_Lenz_ProgRead_Err)
            End If
            Return pak.Bufor(3)
        End Function

        ''' <summary>
        ''' Direct (23 16) and paged (23 17) writes send the CV and the value, wait for 61 02, then
        ''' pause one second. An operations-mode write sends E6 30, the locomotive address, the
        ''' zero-based CV with its top two bits added to ECh in byte 4, the low CV byte and the
        ''' value; it waits only for the 01 04 acknowledgement. Any other mode sends nothing.
        ''' </summary>
        Public Overrides Sub Prog_Zapisz(ByVal tryb As Prog_Tryby, ByVal Adres As Integer, ByVal CV As Integer, ByVal Wartosc As Byte)
            If Status_Tryb = PowerStatuses.Status_9Rozlaczony Then Throw New ApplicationException(My.Resources.Systemy_Lenz_Prog_NoConnection)
            If CV < 1 Then Throw New ApplicationException(My.Resources.Systemy_Lenz_Prog_CVTooSmall)

            Select Case tryb
                Case Prog_Tryby.Tryb_Direct
                    Dim pakiet_out(16) As Byte, pakiet_in(16) As Byte
                    pakiet_out(0) = &H23 : pakiet_out(1) = &H16 ' direct byte write
                    If CV = 256 Then
                        pakiet_out(2) = 0
                    Else
                        pakiet_out(2) = CV
                    End If
                    pakiet_out(3) = Wartosc

                    pakiet_in(0) = &H61 : pakiet_in(1) = &H2 ' Verify Byte Response
                    SendSynch(pakiet_out, 4, pakiet_in, 2, _
                              My.Resources.Systemy_Lenz_ProgWrite_Desc1 & CV, True, 0, False)
                    System.Threading.Thread.Sleep(1000)
                Case Prog_Tryby.Tryb_Paged
                    Dim pakiet_out(16) As Byte, pakiet_in(16) As Byte
                    pakiet_out(0) = &H23 : pakiet_out(1) = &H17 ' page bits transfer
                    If CV = 256 Then
                        pakiet_out(2) = 0
                    Else
                        pakiet_out(2) = CV
                    End If
                    pakiet_out(3) = Wartosc

                    pakiet_in(0) = &H61 : pakiet_in(1) = &H2 ' Verify Byte Response
                    SendSynch(pakiet_out, 4, pakiet_in, 2, _
                              My.Resources.Systemy_Lenz_ProgWrite_Desc1 & CV, True, 0, False)
                    System.Threading.Thread.Sleep(1000)
                Case Prog_Tryby.Tryb_PoM
                    ' CV 29 becomes 28, sent as byte 4 = ECh and byte 5 = 1Ch. CV 300 becomes 299,
                    ' sent as EDh and 2Bh.
                    CV -= 1
                    Dim pakiet(16) As Byte ' Byte write in operations mode
                    pakiet(0) = &HE6 : pakiet(1) = &H30
                    KodujNumerLokomotywy(Adres, pakiet(2), pakiet(3))
                    pakiet(4) = &HEC + ((CV >> 8) And 3)
                    pakiet(5) = CV And 255
                    pakiet(6) = Wartosc

                    ' The description shows the CV after it has been decremented.
                    SendSynch(pakiet, 7, String.Format(My.Resources.Systemy_Lenz_ProgWrite_POMDesc, Adres, CV, 0), 0, False)
            End Select
        End Sub

        ''' <summary>
        ''' Sends 21 81 and waits for 61 01 60. The match covers all three bytes, checksum included
        ''' (61 xor 01 = 60). OdpMozeBycStand also accepts 01 04 or a broadcast. A one-second pause
        ''' follows.
        ''' </summary>
        Public Overrides Sub Prog_Koniec()
            If Status_Tryb = PowerStatuses.Status_9Rozlaczony Then Throw New ApplicationException(My.Resources.Systemy_Lenz_Prog_NoConnection)

            ' Stop programming track operation
            Dim pakiet_out(16) As Byte, pakiet_in(16) As Byte
            pakiet_out(0) = &H21 : pakiet_out(1) = &H81
            pakiet_in(0) = &H61 : pakiet_in(1) = &H1 : pakiet_in(2) = &H60
            SendSynch(pakiet_out, 2, pakiet_in, 3, My.Resources.Systemy_Lenz_ProgEnd_Desc, True, 0, False)
            System.Threading.Thread.Sleep(1000)
        End Sub

#End Region

#Region "Pomocnik"

        ''' <summary>
        ''' Builds log and error text. A name is chosen from the 01 or 61 codes, or a generic prefix
        ''' is used, followed by the bytes in two-digit hex separated by colons, such as
        ''' "(61:01:60)". A zero length gives an empty string.
        ''' </summary>
        Public Shared Function PodajOpisWiadomosci(ByVal buf() As Byte, ByVal dlugosc As Integer) As String
            If dlugosc = 0 Then Return ""
            Dim txt As String = Nothing
            If buf(0) = &H1 Then
                Select Case buf(1)
                    Case &H1 : txt = My.Resources.Systemy_Lenz_Send_LI_1
                    Case &H2 : txt = My.Resources.Systemy_Lenz_Send_LI_2
                    Case &H3 : txt = My.Resources.Systemy_Lenz_Send_LI_3
                    Case &H4 : txt = My.Resources.Systemy_Lenz_Send_LI_4
                    Case &H5 : txt = My.Resources.Systemy_Lenz_Send_LI_5
                    Case &H6 : txt = My.Resources.Systemy_Lenz_Send_LI_6
                End Select
            End If
            If buf(0) = &H61 Then
                Select Case buf(1)
                    Case &H80 : txt = My.Resources.Systemy_Lenz_Send_LI_7
                    Case &H81 : txt = My.Resources.Systemy_Lenz_Send_LI_8
                    Case &H82 : txt = My.Resources.Systemy_Lenz_Send_LI_9
                End Select
            End If
            If (String.IsNullOrEmpty(txt)) Then txt = My.Resources.Systemy_Lenz_Send_DescPrefix
            txt &= " ("
            For i As Integer = 0 To dlugosc - 1
                txt &= buf(i).ToString("x2")
                If i <> dlugosc - 1 Then txt &= ":"
            Next
            txt &= ")"
            Return txt
        End Function

        ''' <summary>
        ''' Inverse of KodujNumerLokomotywy. A zero high byte means the address is just bL;
        ''' otherwise the two top marker bits are masked off. C4h D2h gives (4 &lt;&lt; 8) + 210 =
        ''' 1234.
        ''' </summary>
        Public Shared Function DekodujNumerLokomotywy(ByVal bH As Byte, ByVal bL As Byte) As Integer
            If bH = 0 Then
                Return bL
            Else
                Return ((bH And &H3F) << 8) + bL
            End If
        End Function

        ''' <summary>
        ''' Addresses 0-99 use a zero high byte. Addresses 100-9999 set the two top bits (C0h) above
        ''' the upper address bits, so 1234 gives C4h and D2h. Values outside 0-9999 throw.
        ''' </summary>
        Public Shared Sub KodujNumerLokomotywy(ByVal Nr As Integer, ByRef bH As Byte, ByRef bL As Byte)
            If Nr < 0 Or Nr > 9999 Then Throw New NotSupportedException(My.Resources.Systemy_Lenz_LocNo_Err & Nr)
            If Nr < 100 Then
                bH = 0 : bL = CType(Nr, Byte)
            Else
                bH = CType((Nr >> 8) + &HC0, Byte)
                bL = CType(Nr Mod 256, Byte)
            End If
        End Sub

#End Region

#Region " Fx "

        Public Class FxNode
            Public LastUpdateNo As Integer
            Public Bufor3 As Byte
            Public Bufor4 As Byte
        End Class

        ''' <summary>
        ''' A public array guarded by Fx_Sync.
        ''' </summary>
        Public Fx() As FxNode
        Public Fx_Sync As New Object

        ''' <summary>
        ''' Replaces Fx with an empty array under Fx_Sync. Polacz calls it at the start of every
        ''' connect.
        ''' </summary>
        Private Sub Fx_Clear()
            SyncLock Fx_Sync
                ReDim Fx(-1)
            End SyncLock
        End Sub

#End Region

    End Class

End Namespace
