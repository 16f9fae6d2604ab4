' Wraps one TCP connection to an SRCP server as a line-oriented channel. Write sends encoded text.
' The parameterless Read assembles received bytes into LF-terminated lines, joining backslash
' continuations and turning tabs and stray CRs into spaces. The ByRef Read parses a line's status
' code and channel id into an Odpowiedz and decides whether to return, log or throw. WriteAndRead
' holds a lock across one command and its reply so callers on different threads cannot interleave
' them, and logging leaves the class only through the OnSendToLog and OnSendErrorToLog events.
Option Strict On : Option Explicit On

Imports System.Net.Sockets
Imports CydaRio
Imports System.Threading 'use only for Syncronisation purpose

Public Class SRCP_TCPChannel
    Public Const NAME_SPACE_CODE As Char = ChrW(&H1F)

    Private Name As String
    Private m_tcpClient As TcpClient
    Private netStream As NetworkStream
    ''' <summary>
    ''' Decides whether a receive timeout is set and whether log lines are tagged INFO.
    ''' </summary>
    Private m_IsInfoChannel As Boolean
    Private isUTF8 As Boolean

    Public Class SendToLogEvent
        Inherits EventArgs
        Public Message, Description As String
        Public AddNewLine As Boolean
        Public isInfoChannel As Boolean
        Public Sub New(ByVal msg As String, ByVal desc As String, ByVal newline As Boolean, ByVal isInfoChan As Boolean)
            Message = msg : Description = desc : AddNewLine = newline : isInfoChannel = isInfoChan
        End Sub
        ''' <summary>
        ''' Prefixes the current local time, adds "INFO " for info channels, and appends Message and
        ''' Description with no separator between them.
        ''' </summary>
        Public Function ToString() As String
            Dim sb As New System.Text.StringBuilder
            sb.AppendFormat("{0:yyyy-MM-dd HH:mm:ss} ", Now)
            If isInfoChannel Then sb.Append("INFO ")
            sb.Append(Message) : sb.Append(Description)
            Return sb.ToString
        End Function
    End Class
    Public Event OnSendToLog(ByVal sender As Object, ByVal arg As SendToLogEvent)
    Public Sub SendToLog(ByVal Tekst As String, ByVal Opis As String, ByVal OdNowegoWiersza As Boolean)
        RaiseEvent OnSendToLog(Me, New SendToLogEvent(Tekst, Opis, OdNowegoWiersza, m_IsInfoChannel))
    End Sub

    Public Class SendErrorToLogEvent
        Inherits EventArgs
        Public Message As String
        Public MsgType As ILog.MessageType
        Public Sub New(ByVal Msg As String, ByVal MsgType As ILog.MessageType)
            Message = Msg : Me.MsgType = MsgType
        End Sub
    End Class
    Public Event OnSendErrorToLog(ByVal sender As Object, ByVal arg As SendErrorToLogEvent)

    '====================================================================
    ' Constructor
    '====================================================================
    Public Sub New(ByVal Name As String, ByVal isInfoChannel As Boolean, ByVal ServerAddress As String, ByVal ServerPort As Integer, ByVal ServerTimeout As Integer, ByVal isUTF8 As Boolean)
        Me.Name = Name
        m_IsInfoChannel = isInfoChannel
        ' The TcpClient constructor connects immediately, so creating a channel fails at once if
        ' the server cannot be reached.
        m_tcpClient = New TcpClient(ServerAddress, ServerPort)
        netStream = m_tcpClient.GetStream()
        ' Info channels keep the default unlimited timeout because they wait for unsolicited
        ' lines. Command channels fail a read after ServerTimeout milliseconds.
        If Not isInfoChannel Then m_tcpClient.ReceiveTimeout = ServerTimeout
        Me.isUTF8 = isUTF8
    End Sub

    '====================================================================
    ' CLose
    '====================================================================
    Public Sub Close()
        ' The fields are set to Nothing, so a second Close does nothing.
        If netStream IsNot Nothing Then
            netStream.Flush() : netStream.Close() : netStream = Nothing
        End If
        If m_tcpClient IsNot Nothing Then
            m_tcpClient.Close() : m_tcpClient = Nothing
        End If
    End Sub

    '====================================================================
    ' Write
    '====================================================================
    Public Sub Write(ByVal s As String)
        ' The text is logged before it is sent.
        SendToLog(My.Resources.Systemy_DDW_TCPIP_Sending, s, False)
        Dim outb As Byte()
        If isUTF8 Then
            outb = System.Text.Encoding.UTF8.GetBytes(s)
        Else
            outb = System.Text.Encoding.ASCII.GetBytes(s)
        End If
        ' No terminator is added here; WriteAndRead appends the LF that ends each command.
        netStream.Write(outb, 0, outb.GetLength(0))
        netStream.Flush()
    End Sub

    '====================================================================
    ' Read
    '====================================================================
#Region "Read"
    '--- Buffer of Read thread
    Private bufIn(2000) As Byte
    ''' <summary>
    ''' Count of valid bytes at the start of bufIn. Bytes after the first LF stay in the buffer for
    ''' the next call.
    ''' </summary>
    Private bufInDlug As Integer = 0
    '--- End Buffer of Read thread

    ' Read - returns a line in the SRCP format
    Public Function Read() As String
        Dim i As Integer
        Dim poczatek As Integer = 0
restart_bufInDlug:
        ' Scans from poczatek: 0 on entry, and after each network read only the newly arrived
        ' bytes.
        For i = poczatek To bufInDlug - 1
            If (bufIn(i) = &HA) Then Exit For
        Next i
        If i < bufInDlug Then
            Dim txt As String
            If isUTF8 Then
                ' Decodes only the bytes before the LF; the LF itself is not part of the returned
                ' text.
                txt = Text.Encoding.UTF8.GetString(bufIn, 0, i)
            Else
                txt = Text.Encoding.ASCII.GetString(bufIn, 0, i)
            End If
            ' Repeats until no double space is left, so runs of any length, including those made
            ' by the normalisation below, become a single space.
            Do While txt.IndexOf("  ") >= 0 : txt = txt.Replace("  ", " ") : Loop

            ' Shifts the unread remainder to the front. With 10 bytes and an LF at index 3, 6
            ' bytes move and bufInDlug becomes 6.
            Array.Copy(bufIn, i + 1, bufIn, 0, bufInDlug - (i + 1))
            bufInDlug -= (i + 1)
            SendToLog(My.Resources.Systemy_DDW_TCPIP_Received, txt, True)
            Return txt
        End If
        ' The buffer grows only when full, doubling and adding one. The upper bound 2000 (2001
        ' bytes) becomes 4002 (4003 bytes).
        If UBound(bufIn) - bufInDlug + 1 = 0 Then ReDim Preserve bufIn(bufIn.Length * 2)

        poczatek = bufInDlug
        ' Blocks until data arrives. On a command channel it fails once the receive timeout
        ' expires.
        Dim dlug As Integer = netStream.Read(bufIn, bufInDlug, UBound(bufIn) - bufInDlug + 1)
        ' An empty string is returned when the stream ends, and callers
        ' treat that as a lost connection.
        If dlug = 0 Then Return ""

        ' Only new bytes are normalised, but each check looks back at earlier bytes, so a sequence
        ' split across two reads is still caught.
        For i = poczatek To bufInDlug + dlug - 1
            If i > 0 Then
                ' A backslash before LF marks a continuation: both bytes become spaces, so the
                ' next line is joined to this one.
                If bufIn(i) = &HA AndAlso bufIn(i - 1) = &H5C Then
                    bufIn(i) = &H20 : bufIn(i - 1) = &H20
                End If
            End If
            ' The same continuation written with CRLF: backslash, CR and LF all become spaces.
            If i > 1 AndAlso bufIn(i) = &HA AndAlso bufIn(i - 1) = &HD AndAlso bufIn(i - 2) = &H5C Then
                bufIn(i) = &H20 : bufIn(i - 1) = &H20 : bufIn(i - 2) = &H20
            End If
            ' Tabs become spaces. A CR also becomes a space unless it follows a backslash, where
            ' it is kept so the three-byte rule can match once the LF arrives.
            If bufIn(i) = &H9 OrElse (bufIn(i) = &HD AndAlso Not (i > 0 AndAlso bufIn(i - 1) = &H5C)) Then
                bufIn(i) = &H20
            End If
            ' A CR followed by anything other than LF is turned into a space.
            If i > 0 AndAlso bufIn(i) <> &HA AndAlso bufIn(i - 1) = &HD Then bufIn(i - 1) = &H20
        Next i

        bufInDlug += dlug
        ' Goes back to search the enlarged buffer for a complete line.
        GoTo restart_bufInDlug
    End Function

    Public Class Pakiet
        Public Bufor As String
        Public Sub New(ByVal pBufor As String)
            Me.Bufor = pBufor
        End Sub
    End Class

    Public Class Odpowiedz
        Inherits Pakiet

        ''' <summary>
        ''' Code assigned when the parameterless Read returns empty. Read always throws for it, even
        ''' when NieZglaszajWyjatku is set.
        ''' </summary>
        Public Const INFO_BRAKPOLACZENIA As Integer = 699

        ''' <summary>
        ''' Numer holds the line's status code. OrgChanelID holds the second comma-separated part of
        ''' the first token, or 0 if there is none.
        ''' </summary>
        Public Numer As Integer
        Public OrgChanelID As Integer

        Public Sub New(ByVal Bufor As String, ByVal Numer As Integer, ByVal OrgChanelID As Integer)
            MyBase.New(Bufor) : Me.Numer = Numer : Me.OrgChanelID = OrgChanelID
        End Sub
    End Class

    ' Read - returns True if first number is lower than 400 (is 100,200 etc.)
    '    Bufor - answer message
    '    AkceptowalnyBlad<n> - values that function doesn't exit with exception and return false, default -1
    Public Function Read(ByRef BufOdp As Odpowiedz, Optional ByVal AkceptowalnyBlad1 As Integer = -1, Optional ByVal AkceptowalnyBlad2 As Integer = -1, Optional ByVal AkceptowalnyBlad3 As Integer = -1, Optional ByVal NieZglaszajWyjatku As Boolean = False) As Boolean
        Do
            Dim txt As String = Read()
            Dim ok As Boolean
            If txt = "" Then
                ' An empty result from the line reader is treated as a lost connection.
                BufOdp = New Odpowiedz(My.Resources.Systemy_DDW_TCPIP_NoConnection, Odpowiedz.INFO_BRAKPOLACZENIA, 0)
            Else
                ok = False
                ' For "123.4,3 100 INFO 1 GL", the token between the first two spaces gives Numer
                ' 100 and the first token gives OrgChanelID 3. A line with a leading space or a
                ' non-numeric second token fails this parse.
                Dim i As Integer = txt.IndexOf(" "c)
                If i > 0 Then
                    Dim j As Integer = txt.IndexOf(" "c, i + 1)
                    If j < 0 Then j = txt.Length
                    Dim txt2 As String = txt.Substring(i + 1, j - i - 1)
                    If IsNumeric(txt2) Then
                        Dim OrgChanelID As Integer = 0
                        Dim txt3() As String = txt.Substring(0, i).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                        If txt3.Length >= 2 Then
                            If IsNumeric(txt3(1)) Then
                                OrgChanelID = CInt(txt3(1))
                            End If
                        End If
                        BufOdp = New Odpowiedz(txt, CInt(txt2), OrgChanelID)
                        ok = True
                    End If
                End If
                If Not ok Then
                    ' Lines that fail the parse get code 698, which is then handled like any other
                    ' error code.
                    BufOdp = New Odpowiedz(My.Resources.Systemy_DDW_TCPIP_UknownAnswer & txt, 698, 0)
                End If
            End If
            ' Accepted codes return False without an exception, and these checks run before the
            ' test for codes under 400. Any other code of 400 or above either throws or, with
            ' NieZglaszajWyjatku, is logged and the next line is read; a lost connection always throws.
            If BufOdp.Numer = AkceptowalnyBlad1 Then Return False
            If BufOdp.Numer = AkceptowalnyBlad2 Then Return False
            If BufOdp.Numer = AkceptowalnyBlad3 Then Return False
            If BufOdp.Numer < 400 Then Return True
            If NieZglaszajWyjatku AndAlso BufOdp.Numer <> Odpowiedz.INFO_BRAKPOLACZENIA Then
                ' The error is logged instead of thrown, and the loop reads the next line.
                RaiseEvent OnSendErrorToLog(Me, New SendErrorToLogEvent(Name & ": " & BufOdp.Bufor, ILog.MessageType.errorComm))
            Else
                Throw New ApplicationException(Name & ": " & BufOdp.Bufor)
            End If
        Loop
    End Function

#End Region

    '====================================================================
    ' Write_And_Read
    '====================================================================
#Region "Write_And_Read"
    '--- Lock
    Public Function WriteAndRead(ByVal BufOut As String, ByRef BufOdp As Odpowiedz, _
                                 Optional ByVal AkceptowalnyBlad1 As Integer = -1, Optional ByVal AkceptowalnyBlad2 As Integer = -1, Optional ByVal AkceptowalnyBlad3 As Integer = -1) As Boolean
        Try
            ' The lock is held across both the write and the read, so each caller receives the
            ' reply to its own command even when several threads share the channel.
            SyncLock Me
                Write(BufOut & ControlChars.Lf)
                Return Read(BufOdp, AkceptowalnyBlad1, AkceptowalnyBlad2, AkceptowalnyBlad3, False)
            End SyncLock
        Catch aex As ApplicationException
            ' Only ApplicationException is rewrapped, with the command text appended. Other
            ' exceptions, such as a socket read timing out, pass through unchanged.
            Throw New ApplicationException(aex.Message & " (" & BufOut & ")")
        End Try
    End Function
    Public Function WriteAndRead(ByVal BufOut As String, _
                                 Optional ByVal AkceptowalnyBlad1 As Integer = -1, Optional ByVal AkceptowalnyBlad2 As Integer = -1, Optional ByVal AkceptowalnyBlad3 As Integer = -1) As Boolean
        ' Convenience overload that discards the reply and keeps only the success result.
        Dim DummyBufOdp As Odpowiedz = Nothing
        Return WriteAndRead(BufOut, DummyBufOdp, AkceptowalnyBlad1, AkceptowalnyBlad2, AkceptowalnyBlad3)
    End Function
    '--- End Lock
#End Region

End Class
