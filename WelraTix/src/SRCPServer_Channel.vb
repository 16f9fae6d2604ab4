Imports System.Diagnostics
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.ComponentModel

''' <summary>
''' Serves one SRCP client over a TCP connection on a BackgroundWorker thread. The handshake loop in
''' DoWork chooses command or info mode, then the matching loop runs until the client leaves.
''' Command mode answers requests and, for SET commands, runs them on the engine's synchronization
''' context. Info mode first sends a snapshot of the current state, then streams InfoMsg items that
''' other channels queue through RunInfoMode_Add. When the worker completes, the channel removes
''' itself from the server's channel list.
''' </summary>
Friend Class SRCPServer_Channel
   ''' <summary>
   ''' Group list reported for bus 0, both for "GET 0 DESCRIPTION" and at the start of info mode.
   ''' </summary>
   Private Const BUS_0_GROUPS As String = "SERVER SESSION TIME"
   Private Const BUS_1_GROUPS As String = "POWER GL"
   ''' <summary>
   ''' Longer bus 1 group list, sent instead of BUS_1_GROUPS when the client negotiated extension
   ''' version 2 or higher.
   ''' </summary>
   Private Const BUS_1_GROUPS_v2 As String = "POWER GL MAP BLOCK AUTORUN"

   Public Enum ChannelModes
      HandShake
      Command
      Info
   End Enum
   ''' <summary>
   ''' This is the mode fixed by the "GO" handshake command; before that it keeps its default value,
   ''' HandShake.
   ''' </summary>
   Public ReadOnly Property ChannelMode() As ChannelModes
      Get
         Return m_ChannelMode
      End Get
   End Property

   ''' <summary>
   ''' Runs SRCPChannel_DoWork. WorkerReportsProgress is switched on in the constructor so that
   ''' ReportProgress can pass server-level requests to SRCPChannel_ProgressChanged.
   ''' </summary>
   Private WithEvents m_BackgroundWorker As New BackgroundWorker
   Private ReadOnly m_Client As TcpClient
   ''' <summary>
   ''' Extension level negotiated with "SET PROTOCOL GBBEXT": 0 if none, 1 for 0.1 and 2 for 0.2.
   ''' Several replies change their format or content based on it.
   ''' </summary>
   Friend VelvatorExtVersion As Integer = 0
   Private m_ChannelMode As ChannelModes
   ''' <summary>
   ''' Mode requested by "SET CONNECTIONMODE". It is copied into m_ChannelMode only when "GO"
   ''' arrives, and defaults to Command if the client never asks.
   ''' </summary>
   Private m_ReqChannelMode As ChannelModes = ChannelModes.Command
   Private ReadOnly m_Server As SRCPServer
   Private ReadOnly m_ChannelId As Integer

   Public ReadOnly Property Server() As SRCPServer
      Get
         Return m_Server
      End Get
   End Property
   Public ReadOnly Property Engine() As DccEngine
      Get
         Return m_Server.Engine
      End Get
   End Property
   Public ReadOnly Property ChannelId() As Integer
      Get
         Return m_ChannelId
      End Get
   End Property
   Public ReadOnly Property IsConnected() As Boolean
      Get
         Return m_Client.Connected
      End Get
   End Property

   ''' <summary>
   ''' Only stores its arguments. The network is not touched until StartChannel launches the worker.
   ''' </summary>
   Friend Sub New(ByVal Server As SRCPServer, ByVal id As Integer, ByVal Client As TcpClient)
      m_Server = Server
      m_ChannelId = id
      m_Client = Client
      m_BackgroundWorker.WorkerReportsProgress = True
   End Sub
   Public Sub StartChannel()
      m_BackgroundWorker.RunWorkerAsync()
   End Sub
   ''' <summary>
   ''' Closes the connection if it is still open. The worker thread then finds the stream closed and
   ''' runs its own cleanup.
   ''' </summary>
   Public Sub CancelChannel()
      If m_Client.Connected Then
         m_Client.Close()
      End If
   End Sub

   'messages to command mode
   Private Class GL_SetArg
      Public ServerCtx As IRemoteClient.ServerClientCtx
      Public sw As StreamWriter
      Public ss() As String
      Public l As Train
      Public OK As Boolean
      Public callback As EndOfJobCallback
   End Class
   Private Class DoSet_Parameters
      Public sw As StreamWriter
      Public ServerCtx As IRemoteClient.ServerClientCtx
      Public RemoteMessage As IRemoteClient.ClientToServerMessage
   End Class

   'messages to info mode
   Friend Enum InfoTypes
      SendMessage
      GL_LocCreated
      GL_LocDeleted
      ExitLoop
      IRemoteMessage
   End Enum
   Friend Class InfoMsg
      ''' <summary>
      ''' Context of the request that produced this message. Send uses it to tag info-mode lines
      ''' with the sender's channel id.
      ''' </summary>
      Public ServerCtx As IRemoteClient.ServerClientCtx
      Public Number As Integer
      Public Type As InfoTypes
      Public message As String
      Public loc As Train
      Public RemoteMessage As IRemoteClient.ClientToServerMessage
      ''' <summary>
      ''' Queues a client request message; in info mode it is answered through
      ''' Engine.SRCP_SendAnswer.
      ''' </summary>
      Public Sub New(ByVal msg As IRemoteClient.ClientToServerMessage, ByVal serverCtx As IRemoteClient.ServerClientCtx)
         Type = InfoTypes.IRemoteMessage
         RemoteMessage = msg
         Me.ServerCtx = serverCtx
      End Sub
      ''' <summary>
      ''' Queues a plain numbered reply line, for example 101 "INFO 0 SESSION 3", which the info
      ''' loop passes straight to Send.
      ''' </summary>
      Public Sub New(ByVal Number As Integer, ByVal msg As String, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
         Me.ServerCtx = ServerCtx
         Me.Number = Number
         message = msg
         Type = InfoTypes.SendMessage
      End Sub
      ''' <summary>
      ''' Used for messages that carry no text, such as ExitLoop. Fields like loc are left for the
      ''' caller to set.
      ''' </summary>
      Public Sub New(ByVal type As InfoTypes, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
         Me.ServerCtx = ServerCtx
         Me.Type = type
      End Sub
   End Class
   ''' <summary>
   ''' Info-mode work queue. Many threads write to it and only this channel's worker reads from it,
   ''' so every access happens under SyncLock InfoQueue.
   ''' </summary>
   Private InfoQueue As New Queue(Of InfoMsg)
   ''' <summary>
   ''' Starts at 0 and is released once for each queued InfoMsg. The semaphore count therefore
   ''' matches the queue length, and WaitOne in RunInfoMode blocks while the queue is empty.
   ''' </summary>
   Private InfoSemaphore As New System.Threading.Semaphore(0, Integer.MaxValue - 1)

#Region "Main thread loop"
   Private Sub SRCPChannel_DoWork(ByVal sender As Object, _
                                  ByVal e As DoWorkEventArgs) _
                                  Handles m_BackgroundWorker.DoWork
      ' The reader and the writer share one NetworkStream. The writer is closed at the end of this
      ' method, which also closes the underlying stream.
      Dim st As NetworkStream = m_Client.GetStream
      Dim sr As New StreamReader(st)
      Dim sw As New StreamWriter(st)
      Dim l As String

      Try
         SendDirect(sw, "Welcome to VelteVo SRCP server; SRCP 0.8; ServerVer 1.0; VelvatorExt 0.2")

         Dim ss As String
         ' Handshake loop. It answers negotiation commands one line at a time and leaves on "GO"
         ' or when Read returns Nothing after a disconnect.
         Do
            ss = Read(sr, sw)
            If ss Is Nothing Then
               Exit Do
            End If

            l = "SET PROTOCOL SRCP "
            If ss.StartsWith(l) Then
               ' Only the version prefix is compared. For example, "SET PROTOCOL SRCP 0.8.2" is
               ' accepted because the text after the prefix starts with "0.8".
               If ss.Substring(l.Length).StartsWith("0.8", StringComparison.Ordinal) Then
                  Send(sw, Nothing, 201, "OK PROTOCOL SRCP")
               Else
                  Send(sw, Nothing, 400, "ERROR unsupported protocol")
               End If
            Else

               l = "SET PROTOCOL GBBEXT "
               If ss.StartsWith(l) Then
                  If ss.Substring(l.Length).StartsWith("0.1", StringComparison.Ordinal) Then
                     VelvatorExtVersion = 1
                     Send(sw, Nothing, 201, "OK PROTOCOL GBBEXT 0.1")
                  ElseIf ss.Substring(l.Length).StartsWith("0.2", StringComparison.Ordinal) Then
                     VelvatorExtVersion = 2
                     Send(sw, Nothing, 201, "OK PROTOCOL GBBEXT 0.2")
                  Else
                     Send(sw, Nothing, 400, "ERROR unsupported protocol")
                  End If

               Else

                  ' These are exact-match comparisons, so trailing spaces or lowercase text fall
                  ' through to the 402 reply.
                  If ss = "SET CONNECTIONMODE SRCP INFO" Then
                     m_ReqChannelMode = ChannelModes.Info
                     Send(sw, Nothing, 202, "OK CONNECTIONMODE")
                  ElseIf ss = "SET CONNECTIONMODE SRCP COMMAND" Then
                     m_ReqChannelMode = ChannelModes.Command
                     Send(sw, Nothing, 202, "OK CONNECTIONMODE")

                  ElseIf ss = "GET PLANSZA BIN" Then
                     SendPlanszaFile(sw, "BIN")
                  ElseIf ss = "GET PLANSZA XML" Then
                     SendPlanszaFile(sw, "XML")
                  ElseIf ss = "GET PLANSZA XML-GZIP" Then
                     SendPlanszaFile(sw, "XML-GZIP")


                  ElseIf ss = "GO" Then
                     ' The requested mode becomes active only here, and the 200 reply tells the
                     ' client its channel id.
                     m_ChannelMode = m_ReqChannelMode
                     Send(sw, Nothing, 200, "OK " & m_ChannelId)
                     Exit Do
                  Else
                     Send(sw, Nothing, 402, "ERROR WRONG COMMAND")
                  End If
               End If
            End If
         Loop Until ss Is Nothing

         ' ss is non-null only when the loop ended through "GO". A disconnect during the handshake
         ' skips both run loops and the session-end notice.
         If ss IsNot Nothing Then
            If m_ChannelMode = ChannelModes.Command Then
               RunCommandMode(sr, sw)
            ElseIf m_ChannelMode = ChannelModes.Info Then
               RunInfoMode(sw)
            End If

            ' After either run loop ends, a 102 session line tells every info channel that this
            ' session has closed.
            SendToInfos(Nothing, 102, "INFO 0 SESSION " & m_ChannelId)
         End If

      Catch ioe As IOException
         ' Network failures are logged rather than rethrown, so the cleanup below still runs.
         Server.AddInfoMsg(Me, False, "ERROR: " + ioe.Message)
      End Try
      ' Flushing is attempted only while the socket still reports connected. Closing the writer
      ' then releases the stream in either case.
      If m_Client.Connected Then
         sw.Flush()
      End If
      sw.Close()
      If m_Client.Connected Then
         m_Client.Close()
      End If

      Server.AddInfoMsg(Me, False, "---- END")
   End Sub 'SRCPChannel_DoWork

   ''' <summary>
   ''' Serializes the engine layout in the requested format into memory and sends it as one 100
   ''' line: "PLANSZA", the format, the byte count, then the bytes in hexadecimal. The line is not
   ''' forwarded to info channels.
   ''' </summary>
   Private Sub SendPlanszaFile(ByVal sw As StreamWriter, ByVal Format As String)
      'Stream receiving the saved layout
      Dim ms As New MemoryStream

      Select Case Format
         Case "BIN"
            Server.Engine.Save(ms)
         Case "XML"
            Server.Engine.SaveToXML(ms)
         Case "XML-GZIP"
            ' leaveOpen is True, so closing the gzip stream writes its trailer but keeps ms open
            ' for reading below.
            Using gzipStream As New Compression.GZipStream(ms, Compression.CompressionMode.Compress, True)
               Server.Engine.SaveToXML(gzipStream)
               gzipStream.Flush()
               gzipStream.Close()
            End Using
         Case Else
            Throw New ApplicationException("Unknown format: " & Format)
      End Select

      ' GetBuffer returns the whole internal array, which can be longer than the data. The loop
      ' below is therefore bounded by ms.Length, not by the array length.
      Dim ss() As Byte = ms.GetBuffer
      Dim sb As New StringBuilder
      sb.Append("PLANSZA ")
      sb.Append(Format)
      sb.Append(" ")
      sb.Append(ms.Length)
      sb.Append(" ")

      Dim c1 As Integer = Asc("A")
      Dim c2 As Integer = Asc("0")
      Dim ctr As Integer = 0
      For i As Integer = 0 To CInt(ms.Length - 1)
         Dim ii As Integer = ss(i)
         ' The counter puts a space before byte indexes 16, 33, 50 and so on. The first group
         ' holds 16 bytes and each later group holds 17.
         If ctr = 16 Then
            sb.Append(" ")
            ctr = 0
         Else
            ctr = ctr + 1
         End If
         ' Each byte becomes two uppercase hex digits. For example, 183: 183 \ 16 = 11 gives
         ' Chr(11 - 10 + 65) = "B", and 183 Mod 16 = 7 gives Chr(7 + 48) = "7", so the output is
         ' "B7".
         Dim d As Integer = ii \ 16
         If d >= 10 Then
            sb.Append(Chr(d - 10 + c1))
         Else
            sb.Append(Chr(d + c2))
         End If
         d = ii Mod 16
         If d >= 10 Then
            sb.Append(Chr(d - 10 + c1))
         Else
            sb.Append(Chr(d + c2))
         End If

      Next

      Send(sw, Nothing, 100, sb.ToString, False)

      ms.Close()
      ms.Dispose()
   End Sub

   Private Sub RunCommandMode(ByVal sr As StreamReader, _
                              ByVal sw As StreamWriter)
      ' Tells every info channel that a new command session with this id has opened.
      SendToInfos(Nothing, 101, "INFO 0 SESSION " & m_ChannelId)

      Do
         Dim ss As String = Read(sr, sw)
         If ss Is Nothing Then Exit Do
         ' Tokens split on single spaces with empty entries removed. Index 0 is the verb, 1 the
         ' bus and 2 the group.
         Dim cmds() As String = ss.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

         Try
            ' Commands are matched by prefix in this order. The first match wins, so a new command
            ' must not be placed after a shorter prefix that also matches it.
            If ss.StartsWith("GET 0 SERVER") Then
               SERVER_SendInfo(sw, Nothing, False)

            ElseIf ss.StartsWith("TERM 0 SERVER") Then
               ' Server termination is not carried out on this thread. It is reported through the
               ' worker's progress event, and SRCPChannel_ProgressChanged hands it to the server.
               m_BackgroundWorker.ReportProgress(0, New SRCPServer.MessageFromChannel(SRCPServer.MessageTypes.TermServer))
               Send(sw, Nothing, 200, "OK")

            ElseIf ss.StartsWith("RESET 0 SERVER") Then
               Send(sw, Nothing, 200, "OK")

            ElseIf ss.StartsWith("GET 0 SESSION") Then
               Send(sw, Nothing, 100, "INFO 0 SESSION " & m_ChannelId)
            ElseIf ss.StartsWith("TERM 0 SESSION") Then
               Send(sw, Nothing, 200, "OK")
               Exit Do

            ElseIf ss.StartsWith("INIT 0 TIME") Then
               ' Turns the server clock on and announces the time description to this client and
               ' to all info channels as well.
               Server.IsTimeOn = True
               TIME_SendDesc(sw, Nothing, True)
            ElseIf ss.StartsWith("GET 0 TIME") Then
               Send(sw, Nothing, 100, Server.TIME_CreateInfo)
            ElseIf ss.StartsWith("SET 0 TIME") Then
               '100 INFO 0 TIME [hh:mm] [fx] [fy] [tx] [ty]
               Send(sw, Nothing, 423, "Unsupported operation, yet")
            ElseIf ss.StartsWith("WAIT 0 TIME") Then
               Send(sw, Nothing, 423, "Unsupported operation")
            ElseIf ss.StartsWith("RESET 0 TIME") Then
               Send(sw, Nothing, 423, "Unsupported operation, yet")
            ElseIf ss.StartsWith("TERM 0 TIME") Then
               Server.IsTimeOn = False
               Send(sw, Nothing, 102, "INFO 0 TIME", True)

            ElseIf ss.StartsWith("GET 0 DESCRIPTION") Then
               ' An upper bound of 2 means exactly the three tokens "GET 0 DESCRIPTION", which
               ' asks for the full group list.
               If cmds.GetUpperBound(0) = 2 Then
                  Send(sw, Nothing, 100, "INFO 0 DESCRIPTION " & BUS_0_GROUPS)
               ElseIf cmds.GetUpperBound(0) <= 3 AndAlso _
                      (cmds(3) = "TIME") Then
                  TIME_SendDesc(sw, Nothing, False)
               Else
                  Send(sw, Nothing, 412, "Wrong value")
               End If

               '100 INFO 0 DESCRIPTION SERVER SESSION TIME

            ElseIf ss = "INIT 1 POWER" Then
               ' The reply goes to this client and is also copied to the info channels, because
               ' Send's fourth argument is True.
               Send(sw, Nothing, 101, Engine.SRCP_POWER_100Info(VelvatorExtVersion), True)

            ElseIf ss = "TERM 1 POWER" Then
               Send(sw, Nothing, 102, "INFO 1 POWER", True)
            ElseIf ss.StartsWith("SET 1 POWER ") Then
               ' Every SET command is handed to DoSet, which converts the tokens into an engine
               ' message. DoSet raises an exception if the conversion fails.
               DoSet(sw, cmds)
            ElseIf ss.StartsWith("GET 1 POWER") Then
               Send(sw, Nothing, 100, Engine.SRCP_POWER_100Info(VelvatorExtVersion))
            ElseIf ss.StartsWith("GET 1 DESCRIPTION") Then
               If cmds.GetUpperBound(0) = 2 Then
                  If VelvatorExtVersion >= 2 Then
                     Send(sw, Nothing, 100, "INFO 1 DESCRIPTION " & BUS_1_GROUPS_v2)
                  Else
                     Send(sw, Nothing, 100, "INFO 1 DESCRIPTION " & BUS_1_GROUPS)
                  End If
               ElseIf cmds.GetUpperBound(0) >= 4 AndAlso _
                      (cmds(3) = "GL") Then
                  'INFO 1 DESCRIPTION GL <loc nr> N 2 [maxspd]
                  Dim l As Train = FindLoc(cmds(4), sw)
                  If l IsNot Nothing Then
                     Send(sw, Nothing, 101, String.Format("INFO 1 DESCRIPTION GL {0} N 2 {1} {2}", _
                                                          l.Address, _
                                                          Train.Kroki2PredkoscMax(l.SpeedStepsType), _
                                                          29), True)
                  End If
               Else
                  Send(sw, Nothing, 412, "Wrong value")
               End If


            ElseIf ss.StartsWith("INIT 1 GL ") Then
               'INIT 1 GL {addr} {protocol} {version}
               'INFO 1 GL {addr} N 2 [maxspd] [kroki2kmph]
               If cmds.GetUpperBound(0) < 3 Then
                  Send(sw, Nothing, 419, "Parameter list is too short")
               Else
                  Dim l As Train = FindLoc(cmds(3), sw)
                  If l IsNot Nothing Then
                     GL_Send101Info(sw, Nothing, l, True)
                  End If
               End If
            ElseIf ss.StartsWith("TERM 1 GL ") Then
               If cmds.GetUpperBound(0) < 3 Then
                  Send(sw, Nothing, 419, "Parameter list is too short")
               Else
                  Dim l As Train = FindLoc(cmds(3), sw)
                  If l IsNot Nothing Then
                     GL_Send102Info(sw, Nothing, l, True)
                  End If
               End If
            ElseIf ss.StartsWith("GET 1 GL ") Then
               If cmds.GetUpperBound(0) < 3 Then
                  Send(sw, Nothing, 419, "Parameter list is too short")
               Else
                  Dim l As Train = FindLoc(cmds(3), sw)
                  If l IsNot Nothing Then
                     ' A picture requires extension support and at least seven tokens: "GET 1 GL
                     ' addr PICTURE width height". Any other GET returns the plain 100 state line.
                     If VelvatorExtVersion > 0 AndAlso _
                        cmds.GetUpperBound(0) >= 6 AndAlso _
                        cmds(4) = "PICTURE" Then
                        GL_SendPicture(sw, l, cmds)
                     Else
                        Send(sw, Nothing, 100, Engine.SRCP_GL_100Info(l))
                     End If
                  End If
               End If
            ElseIf ss.StartsWith("SET 1 GL ") Then

               DoSet(sw, cmds)
            ElseIf ss.StartsWith("SET 1 MAP ") Then
               DoSet(sw, cmds)
            ElseIf ss.StartsWith("SET 1 BLOCK ") Then
               DoSet(sw, cmds)
            ElseIf ss.StartsWith("SET 1 AUTORUN ") Then
               DoSet(sw, cmds)

            Else
               Send(sw, Nothing, 410, "ERROR UNKNOWN COMMAND")
            End If

         Catch ex As Exception
            Send(sw, Nothing, 600, "EXCEPTION: " + ex.Message)
         End Try

      Loop Until False
   End Sub
#End Region 'Main thread loop

#Region "GL"
   ''' <summary>
   ''' Searches the engine's trains by numeric address and returns the first match. If none matches,
   ''' it sends 412 and returns Nothing. Integer.Parse throws on non-numeric text, and
   ''' RunCommandMode's handler catches that.
   ''' </summary>
   Private Function FindLoc(ByVal s As String, _
                            ByVal sw As StreamWriter) As Train
      Dim nr As Integer = Integer.Parse(s)
      For Each t As Train In Server.Engine.Trains
         If t.Address = nr Then
            Return t
         End If
      Next
      Send(sw, Nothing, 412, "Engine not on list!")
      Return Nothing
   End Function
   Private Sub GL_SendPicture(ByVal sw As StreamWriter, _
                              ByVal l As Train, _
                              ByVal ss() As String)
      ' Width and height are checked before the CInt conversions below, so bad sizes get a 412
      ' reply instead of an exception.
      If Not IsNumeric(ss(5)) OrElse _
         Not IsNumeric(ss(6)) Then
         Send(sw, Nothing, 412, "Wrong value")
         Return
      End If
      If l.Picture Is Nothing Then
         Send(sw, Nothing, 150, "INFO 1 GL " & l.Address & " NOPICTURE")
         Return
      End If
      Dim w As Integer = CInt(ss(5))
      Dim h As Integer = CInt(ss(6))
      ' The stored picture is copied and scaled onto a new w×h bitmap, then encoded as JPEG. Both
      ' bitmaps are disposed before the data is sent.
      Dim b As New Bitmap(l.Picture)
      Dim b2 As New Bitmap(w, h)
      Dim g As Graphics = Graphics.FromImage(b2)
      g.DrawImage(b, 0, 0, w, h)
      g.Dispose()
      b.Dispose()

      Dim ms As New MemoryStream
      b2.Save(ms, ImageFormat.Jpeg)
      b2.Dispose()
      Dim ss2() As Byte = ms.GetBuffer
      Dim sb As New StringBuilder
      sb.Append("INFO 1 GL ")
      sb.Append(l.Address)
      sb.Append(" PICTURE ")
      sb.Append(w)
      sb.Append(" ")
      sb.Append(h)
      sb.Append(" ")
      sb.Append(ms.Length)
      sb.Append(" ")

      Dim c1 As Integer = Asc("A")
      Dim c2 As Integer = Asc("0")
      Dim ctr As Integer = 0
      ' Same hex encoding and grouping as in SendPlanszaFile. The reply carries the width, height
      ' and byte count before the data.
      For i As Integer = 0 To CInt(ms.Length - 1)
         Dim ii As Integer = ss2(i)
         If ctr = 16 Then
            sb.Append(" ")
            ctr = 0
         Else
            ctr = ctr + 1
         End If
         Dim d As Integer = ii \ 16
         If d >= 10 Then
            sb.Append(Chr(d - 10 + c1))
         Else
            sb.Append(Chr(d + c2))
         End If
         d = ii Mod 16
         If d >= 10 Then
            sb.Append(Chr(d - 10 + c1))
         Else
            sb.Append(Chr(d + c2))
         End If

      Next

      Send(sw, Nothing, 150, sb.ToString)
      ms.Dispose()

   End Sub
   ''' <summary>
   ''' Announces a locomotive as created (101) to this writer. The info channels get a copy only
   ''' when SendToInfo is True. The last field is a fixed 29.
   ''' </summary>
   Private Sub GL_Send101Info(ByVal sw As StreamWriter, _
                              ByVal ServerCtx As IRemoteClient.ServerClientCtx, _
                              ByVal l As Train, _
                              ByVal SendToInfo As Boolean)
      Send(sw, ServerCtx, 101, _
           String.Format("INFO 1 GL {0} N 2 {1} {2}", _
                         l.Address, _
                         Train.Kroki2PredkoscMax(l.SpeedStepsType), _
                         29), _
           SendToAllInfos:=SendToInfo)
   End Sub 'GL_Send101Info
   Private Sub GL_Send102Info(ByVal sw As StreamWriter, _
                              ByVal ServerCtx As IRemoteClient.ServerClientCtx, _
                              ByVal l As Train, _
                              ByVal SendToInfo As Boolean)
      Send(sw, ServerCtx, 102, String.Format("INFO 1 GL {0}", l.Address), SendToAllInfos:=SendToInfo)
   End Sub 'GL_Send102Info
#End Region 'GL

#Region "TIME"
   ''' <summary>
   ''' Sends a 101 time description. When SendToAllInfo is True, the text starts with "INIT INFO"
   ''' and is also forwarded to the info channels.
   ''' </summary>
   Private Sub TIME_SendDesc(ByVal sw As StreamWriter, _
                             ByVal ServerCtx As IRemoteClient.ServerClientCtx, _
                             ByVal SendToAllInfo As Boolean)
      Send(sw, ServerCtx, 101, TIME_CreateDesc(Server.Engine, SendToAllInfo), SendToAllInfo)
   End Sub
   ''' <summary>
   ''' Shared so that callers without a channel instance can build the same text. For example, with
   ''' Clock_FX 1 and Clock_FY 60 it returns "INFO 0 TIME 1 60".
   ''' </summary>
   Friend Shared Function TIME_CreateDesc(ByVal dccengine As DccEngine, _
                                          ByVal SendToAllInfo As Boolean) As String
      Dim sb As New StringBuilder
      If SendToAllInfo Then
         sb.Append("INIT INFO 0 TIME ")
      Else
         sb.Append("INFO 0 TIME ")
      End If
      sb.Append(dccengine.Clock_FX)
      sb.Append(" ")
      sb.Append(dccengine.Clock_FY)
      Return sb.ToString
   End Function
#End Region 'TIME


#Region "POWER"
   Private Sub POWER_SendInfo(ByVal sw As StreamWriter, _
                              ByVal ServerCtx As IRemoteClient.ServerClientCtx, _
                              ByVal Number As Integer, _
                              ByVal SendToInfo As Boolean, _
                              ByVal FreeText As String)
      Dim s As String
      ' Optional trailing text is joined with one leading space. For example, "x" gives "INFO 1
      ' POWER ON x", and Nothing or "" gives "INFO 1 POWER ON".
      If FreeText Is Nothing OrElse _
         FreeText.Length = 0 Then
         s = ""
      Else
         s = " " & FreeText
      End If

      ' Only the Status_0Normalny status is reported as ON. Every other power status is reported
      ' as OFF.
      If m_Server.Engine.PowerStatus = DccEngine.PowerStatuses.Status_0Normalny Then
         Send(sw, ServerCtx, Number, "INFO 1 POWER ON" & s, SendToAllInfos:=SendToInfo)
      Else
         Send(sw, ServerCtx, Number, "INFO 1 POWER OFF" & s, SendToAllInfos:=SendToInfo)
      End If
   End Sub
#End Region 'POWER

#Region "SERVER"
   Private Sub SERVER_SendInfo(ByVal sw As StreamWriter, _
                               ByVal ServerCtx As IRemoteClient.ServerClientCtx, _
                               ByVal SendToInfo As Boolean)
      Send(sw, ServerCtx, 100, "INFO 0 SERVER RUNNING", SendToAllInfos:=SendToInfo)

   End Sub
#End Region 'SERVER


   ''' <summary>
   ''' The tokens are converted starting at index 2, the group token. A Nothing message after a
   ''' successful conversion means nothing needs to be run. SynchContx.Send blocks this worker until
   ''' DoSet_OnMainThread returns.
   ''' </summary>
   Private Sub DoSet(ByVal sw As StreamWriter, ByVal s() As String)
      Dim remotemsgg As IRemoteClient.ClientToServerMessage = Nothing
      If Not Engine.SRCP_ConvertString2ClientToServerMessage(s, 2, remotemsgg) Then
         Throw New ApplicationException("ERROR UNKNOWN COMMAND")
      End If

      If remotemsgg IsNot Nothing Then
         Dim params As New DoSet_Parameters
         params.RemoteMessage = remotemsgg
         params.sw = sw
         ' The context carries this channel's id, so replies forwarded to info channels can be
         ' tagged with their sender.
         params.ServerCtx = New IRemoteClient.ServerClientCtx(ChannelId)
         Engine.SynchContx.Send(New SendOrPostCallback(AddressOf DoSet_OnMainThread), params)
      End If
   End Sub
   ''' <summary>
   ''' Runs on the engine's synchronization context. The callback carries the parameters so that
   ''' DoSet_SendResp can reply on the right writer.
   ''' </summary>
   Private Sub DoSet_OnMainThread(ByVal _arg As Object)
      Dim params As DoSet_Parameters = CType(_arg, DoSet_Parameters)

      Dim callback As New EndOfJobCallback(Nothing, AddressOf DoSet_SendResp)
      callback.Param = params
      Try
         Engine.SRCP_Execute(params.RemoteMessage, params.ServerCtx, _
                             callback)

      Catch ex As Exception
         ' A failure while starting the job goes through the same callback, so the client always
         ' gets a reply, in this case 400.
         callback.CallCallback(params, ex)
      End Try
   End Sub
   ''' <summary>
   ''' Called when the engine job ends. An exception recorded on the callback becomes a 400 reply.
   ''' Otherwise the engine writes its own answer, and any failure while doing so is also reported
   ''' as 400.
   ''' </summary>
   Private Sub DoSet_SendResp(ByVal ret As Object, ByVal callback As EndOfJobCallback)
      Dim params As DoSet_Parameters = CType(callback.Param, DoSet_Parameters)
      If callback.WasException IsNot Nothing Then
         Send(params.sw, params.ServerCtx, 400, callback.WasException.Message)
      Else
         Try
            Engine.SRCP_SendAnswer(Me, params.sw, params.RemoteMessage, _
                                   params.ServerCtx)
         Catch ex As Exception
            Send(params.sw, params.ServerCtx, 400, ex.Message)
         End Try
      End If
   End Sub

#Region "INFO mode"
   ''' <summary>
   ''' Producer side of the info queue. The message is enqueued before the semaphore is released, so
   ''' a woken consumer always finds an item to dequeue.
   ''' </summary>
   Friend Sub RunInfoMode_Add(ByVal msg As InfoMsg)
      SyncLock InfoQueue
         InfoQueue.Enqueue(msg)
      End SyncLock
      InfoSemaphore.Release()
   End Sub

   ''' <summary>
   ''' Info-mode loop. It first sends a full snapshot: groups, every train, and with extension
   ''' version 2 or higher also map cells, occupied blocks and routes, and running autoruns, then
   ''' power and sessions. After that it streams queued messages until an ExitLoop message, a
   ''' disconnect or a write failure.
   ''' </summary>
   Private Sub RunInfoMode(ByVal sw As StreamWriter)
      Send(sw, Nothing, 100, "INFO 0 DESCRIPTION " & BUS_0_GROUPS)
      If VelvatorExtVersion >= 2 Then
         Send(sw, Nothing, 100, "INFO 1 DESCRIPTION " & BUS_1_GROUPS_v2)
      Else
         Send(sw, Nothing, 100, "INFO 1 DESCRIPTION " & BUS_1_GROUPS)
      End If

      For Each l As Train In m_Server.Engine.Trains
         Send(sw, Nothing, 100, Engine.SRCP_GL_100Info(l))
         ' Train names may contain spaces. From version 2 on, each space is replaced by
         ' ChrW(&H1F), so the name arrives as a single space-free token.
         If VelvatorExtVersion <= 1 Then
            Send(sw, Nothing, 150, _
                 String.Format("INFO 1 GL {0} NAME {1}", _
                               l.Address, l.Name), _
                 SendToAllInfos:=False)
         ElseIf VelvatorExtVersion >= 2 Then
            Send(sw, Nothing, 150, _
                 String.Format("INFO 1 GL {0} NAME {1}", _
                               l.Address, _
                               l.Name.Replace(" "c, ChrW(&H1F))), _
                 SendToAllInfos:=False)
         End If
      Next
      If VelvatorExtVersion >= 2 Then
         For Each sh As Sheet In Engine.Sheets
            For Each cell As CellBase In sh.Cells_List
               If TypeOf cell Is Switch Then
                  Dim sw1 As Switch = CType(cell, Switch)
                  Send(sw, Nothing, 100, Engine.SRCP_MAP_SW_100Info(sw1, 0, CInt(sw1.Status(0))))
                  ' These switch types have a second status. It is reported as index 1 alongside
                  ' index 0.
                  If sw1.Type = Switch.Types.TreeWay OrElse _
                     sw1.Type = Switch.Types.CrossSwitch_2Motors Then
                     Send(sw, Nothing, 100, Engine.SRCP_MAP_SW_100Info(sw1, 1, CInt(sw1.Status(1))))
                  End If
               ElseIf TypeOf cell Is ISemaphore Then
                  Send(sw, Nothing, 100, Engine.SRCP_MAP_SMPH_100Info(CType(cell, ISemaphore)))
               ElseIf TypeOf cell Is Device Then
                  Send(sw, Nothing, 100, Engine.SRCP_MAP_DEV_100Info(CType(cell, Device)))
               ElseIf TypeOf cell Is Turntable Then
                  Send(sw, Nothing, 100, Engine.SRCP_MAP_TT_100Info(CType(cell, Turntable)))
               End If
            Next
         Next
         For Each b As Block In Engine.Blocks
            If b.CurrentTrain IsNot Nothing Then
               Send(sw, Nothing, 100, Engine.SRCP_MAP_BLOCK_ATTACH_100Info(b, b.CurrentTrain, b.CurrentEngineDirection, b.CurrentTrainHasEngineOnEnd))
               Send(sw, Nothing, 100, Engine.SRCP_BLOCK_STATUS_100Info(b, b.CurrentTrainStatus, b.CurrentTrainRunningDirection))
            End If
            If b.CurrentRoute_IsPresent Then
               Send(sw, Nothing, 100, Engine.SRCP_BLOCK_ROUTE_100Info(b, b.CurrentRoute, IRemoteClient.ClientToServerMessage.RouteStatuses.Busy))
            End If
            If b.CurrentTrainTailNodes_IsPresent Then
               Send(sw, Nothing, 100, Engine.SRCP_BLOCK_ROUTE_100Info(b, b.CurrentTrainTailRoute, IRemoteClient.ClientToServerMessage.RouteStatuses.TailBusy))
            End If
         Next
         For Each ar As AutoRun In Engine.AutoRuns
            If ar.isRunning Then
               Send(sw, Nothing, 100, Engine.SRCP_AUTORUN_100Info(ar))
            End If
         Next
      End If

      Send(sw, Nothing, 100, Engine.SRCP_POWER_100Info(VelvatorExtVersion))
      ' Other threads add and remove channels from this list. RunWorkerCompleted also removes
      ' under the same lock, so enumerating it unlocked could fail.
      SyncLock m_Server.Channels
         For Each ch As SRCPServer_Channel In m_Server.Channels
            Send(sw, Nothing, 100, "INFO 0 SESSION " & ch.m_ChannelId)
         Next
      End SyncLock
      ' Announces this info session to all info channels, including, through the server, possibly
      ' this one.
      SendToInfos(Nothing, 101, "INFO 0 SESSION " & m_ChannelId)

      Do
         Try
            ' Flushing before each blocking wait makes the previous output reach the client. An
            ' IOException here means the client is gone, and the loop ends.
            sw.Flush()
         Catch ioe As IOException
            Exit Do
         End Try

         InfoSemaphore.WaitOne()

         Dim l As InfoMsg
         SyncLock InfoQueue
            l = InfoQueue.Dequeue
         End SyncLock

         ' The connection is checked only after a message arrives. A client that left is noticed
         ' when the next queued item wakes the loop.
         If m_Client.Connected = False Then
            Exit Do
         End If

         Select Case l.Type
            Case InfoTypes.ExitLoop
               Exit Do
            Case InfoTypes.GL_LocCreated
               GL_Send101Info(sw, l.ServerCtx, l.loc, False)
            Case InfoTypes.GL_LocDeleted
               GL_Send102Info(sw, l.ServerCtx, l.loc, False)
            Case InfoTypes.SendMessage
               Send(sw, l.ServerCtx, l.Number, l.message, False)
            Case InfoTypes.IRemoteMessage
               Engine.SRCP_SendAnswer(Me, sw, l.RemoteMessage, _
                                      l.ServerCtx)
            Case Else
         End Select
      Loop
   End Sub
#End Region 'INFO mode

#Region "Read"
   ''' <summary>
   ''' Flushes pending replies before blocking on ReadLine, so the client sees every answer before
   ''' it sends its next line. Nothing means end of stream or an IOException, and both callers treat
   ''' it as a disconnect.
   ''' </summary>
   Private Function Read(ByVal sr As StreamReader, ByVal sw As StreamWriter) As String
      Try
         sw.Flush()
         Dim l As String = sr.ReadLine
         Server.AddInfoMsg(Me, True, l)
         Return l

      Catch ioe As IOException
         Return Nothing
      End Try
   End Function
#End Region 'Read
#Region "Send"
   ''' <summary>
   ''' Builds "&lt;seconds&gt; &lt;Number&gt; &lt;Message&gt;", where seconds is the UTC Unix time
   ''' with four decimals. The en-US culture makes the decimal separator a period. For example, 12.5
   ''' s gives "12.5000 100 INFO ...". Each line is flushed at once.
   ''' </summary>
   Friend Sub Send(ByVal sw As StreamWriter, _
                   ByVal ServerCtx As IRemoteClient.ServerClientCtx, _
                   ByVal Number As Integer, ByVal Message As String, _
                   Optional ByVal SendToAllInfos As Boolean = False, _
                   Optional ByVal OnlyIfVelvatorExOn As Boolean = False)
      Dim s As New StringBuilder

      Dim dt As Date = Date.UtcNow
      Dim ts As TimeSpan = dt.Subtract(New Date(1970, 1, 1))
      s.Append(ts.TotalSeconds.ToString("F4", System.Globalization.CultureInfo.GetCultureInfo("en-US")))
      ' In version 2 info mode, the originating channel id is appended after a comma, as in
      ' "12.5000,3 100 ...". A sender id of 0 or a missing context leaves the timestamp bare.
      If VelvatorExtVersion >= 2 AndAlso _
         ChannelMode = ChannelModes.Info AndAlso _
         ServerCtx IsNot Nothing AndAlso _
         ServerCtx.SRCP_SenderChannelId <> 0 Then
         s.Append(",")
         s.Append(ServerCtx.SRCP_SenderChannelId)
      End If

      s.AppendFormat(" {0} {1}", Number, Message)

      SendDirect(sw, s.ToString)
      sw.Flush()

      ' Forwarding reuses the same number and message, so each info channel adds its own timestamp
      ' when it sends the line.
      If SendToAllInfos Then
         SendToInfos(ServerCtx, Number, Message, OnlyIfVelvatorExOn)
      End If
   End Sub 'Send
   Private Sub SendDirect(ByVal sw As StreamWriter, _
                          ByVal Message As String)
      ' Every outgoing line is logged through the server before it is written. The write is
      ' buffered until the next flush.
      Server.AddInfoMsg(Me, False, Message)
      sw.WriteLine(Message)
   End Sub 'SendDirect

   ''' <summary>
   ''' Wraps the line as a SendMessage InfoMsg and lets the server deliver it to the info channels.
   ''' OnlyIfVelvatorExOn is passed through to the server.
   ''' </summary>
   Private Sub SendToInfos(ByVal ServerCtx As IRemoteClient.ServerClientCtx, _
                           ByVal Number As Integer, ByVal Message As String, _
                           Optional ByVal OnlyIfVelvatorExOn As Boolean = False)
      m_Server.SendToInfoChannels(New InfoMsg(Number, Message, ServerCtx), OnlyIfVelvatorExOn)
   End Sub 'SendToInfos
#End Region 'Send

#Region "BackgroundWorker stuff"
   ''' <summary>
   ''' Receives the MessageFromChannel object passed by ReportProgress in RunCommandMode and hands
   ''' it to the server.
   ''' </summary>
   Private Sub SRCPChannel_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles m_BackgroundWorker.ProgressChanged
      m_Server.MessageFromChannel_Received(CType(e.UserState, SRCPServer.MessageFromChannel))

   End Sub 'SRCPChannel_ProgressChanged
   ''' <summary>
   ''' Final cleanup after DoWork ends. The socket is closed if still open, and the channel is
   ''' removed from the server's list under the same lock used when that list is enumerated.
   ''' </summary>
   Private Sub SRCPChannel_RunWorkerCompleted(ByVal sender As Object, _
                                              ByVal e As RunWorkerCompletedEventArgs) Handles m_BackgroundWorker.RunWorkerCompleted
      If m_Client.Connected Then m_Client.Close()
      SyncLock m_Server.Channels
         m_Server.Channels.Remove(Me)
      End SyncLock
   End Sub 'SRCPChannel_RunWorkerCompleted
#End Region 'BackgroundWorker stuff
End Class
