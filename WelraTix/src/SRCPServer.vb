' Runs a TCP server on a BackgroundWorker and fans engine events out to the connected SRCP
' channels. StartServer subscribes to engine events and starts the worker. The worker binds a
' TcpListener, then wraps each accepted client in an SRCPServer_Channel kept in Channels.
' StopServer stops the listener, which ends the accept loop, and then winds down every channel.
' Train-list changes, clock changes and engine messages become InfoMsg objects queued to channels
' in Info mode. Separately, channels report each sent or received line through AddInfoMsg into a
' shared text log that a UI drains with GetInfoMsgs.
Imports System.Net
Imports System.Net.Sockets
Imports System.ComponentModel
Imports System.Security.AccessControl
Imports CommBase
Imports System.Text

Public Class SRCPServer
    ''' <summary>
    ''' Incremented before each channel is built, so the first accepted client gets id 1; stopping
    ''' and restarting the server does not reset it.
    ''' </summary>
    Private m_NextId As Integer
    Private WithEvents m_BackgroundWorker As New BackgroundWorker
    Private m_listener As TcpListener

    'Event dispatch
    Private InfoLock As New Object
    ''' <summary>
    ''' Pending log text guarded by InfoLock; GetInfoMsgs hands it out and replaces it with an empty
    ''' builder.
    ''' </summary>
    Private InfoMsgs As New StringBuilder
    ''' <summary>
    ''' Set when OnSendReceiveInfoEvent is raised and cleared only by OnSendReceiveInfo_Init or
    ''' GetInfoMsgs, so a subscriber gets one event per batch and must fetch the log to be notified
    ''' again.
    ''' </summary>
    Private InfoEventSend As Boolean
    Public Event OnSendReceiveInfoEvent(ByVal sender As Object, ByVal arg As EventArgs)
#Region "Server start/stop section"
    Public Sub OnSendReceiveInfo_Init()
        SyncLock Me.InfoLock
            InfoEventSend = False
            InfoMsgs = New StringBuilder
        End SyncLock
    End Sub
    ''' <summary>
    ''' Swaps in an empty builder of the same capacity under the lock, then builds the string
    ''' outside it, because writers can no longer reach the old builder.
    ''' </summary>
    Public Function GetInfoMsgs() As String
        Dim s As StringBuilder
        SyncLock Me.InfoLock
            s = InfoMsgs
            InfoMsgs = New StringBuilder(s.Capacity)
            InfoEventSend = False
        End SyncLock
        Return s.ToString
    End Function
    ''' <summary>
    ''' Produces entries such as "12:34:56 7  INFO : &lt;- text", each ended by a newline and
    ''' preceded by another when the log is not empty, so entries are separated by a blank line.
    ''' </summary>
    Friend Sub AddInfoMsg(ByVal c As SRCPServer_Channel, ByVal isReceived As Boolean, ByVal line As String)
        SyncLock Me.InfoLock
            If InfoMsgs.Length > 0 Then InfoMsgs.AppendLine()
            InfoMsgs.Append(DateTime.Now.ToLongTimeString)
            InfoMsgs.Append(" "c)
            InfoMsgs.Append(c.ChannelId)
            InfoMsgs.Append(" "c)

            If c.ChannelMode = SRCPServer_Channel.ChannelModes.Info Then
                InfoMsgs.Append(" INFO ")
            ElseIf c.ChannelMode = SRCPServer_Channel.ChannelModes.Command Then
                InfoMsgs.Append(" COMM ")
            Else
                InfoMsgs.Append(" START ")
            End If

            If isReceived Then
                InfoMsgs.Append(": <- ")
            Else
                InfoMsgs.Append(": -> ")
            End If

            If line Is Nothing Then
                InfoMsgs.Append(" (null) ")
            Else
                Dim s As String = line.Replace(vbCrLf, "")
                ' A 300-character line keeps its first 255 characters plus "..."; a line of
                ' exactly 256 characters is kept whole.
                If s.Length > 256 Then
                    InfoMsgs.Append(s.Substring(0, 255))
                    InfoMsgs.Append("...")
                Else
                    InfoMsgs.Append(s)
                End If
            End If
            InfoMsgs.AppendLine()
        End SyncLock
        ' The event is raised after the lock is released, and only for the first entry since the
        ' last fetch.
        If Not InfoEventSend Then
            InfoEventSend = True
            RaiseEvent OnSendReceiveInfoEvent(Me, System.EventArgs.Empty)
        End If
    End Sub

    ''' <summary>Return status value (Is server: running, not running, waiting to stop).</summary>
    Public ReadOnly Property Status() As Statuses
        Get
            Return Me.m_Status
        End Get
    End Property

    ''' <summary> Gets or sets server port number.</summary>
    ''' <remarks> If server is running, it will be stoped and started on new port. </remarks>
    Public Property Port() As Integer
        Get
            Return Me.m_Port
        End Get
        Set(ByVal Value As Integer)
            ' Assigning the current port does nothing; any other value stops and then starts the
            ' server, so it ends up running even if it was stopped before.
            If m_Port <> Value Then
                Me.StopServer()
                Me.m_Port = Value
                Me.StartServer()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Tracks the worker rather than Status, so it can stay True for a short time after StopServer,
    ''' until the accept loop has ended.
    ''' </summary>
    Public ReadOnly Property IsRunning() As Boolean
        Get
            If Me.m_BackgroundWorker Is Nothing Then Return False
            Return Me.m_BackgroundWorker.IsBusy
        End Get
    End Property

    ''' <summary> Returns sink to DccEngine </summary>
    Public ReadOnly Property Engine() As DccEngine
        Get
            Return Me.m_Engine
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The clock handler is attached here for the object's whole lifetime, unlike the handlers that
    ''' StartServer adds and StopServer removes.
    ''' </summary>
    Public Sub New(ByVal Engine As DccEngine)
        Me.m_Engine = Engine
        AddHandler Engine.AfterClockRunningChangesEvent, AddressOf TIME_AfterClockRunningChanged
        m_Port = 12346
    End Sub

    Public Sub StartServer()
        ' Returning unless NotRunning keeps the engine handlers from being added twice.
        If Me.m_Status <> Statuses.NotRunning Then Return

        AddHandler m_Engine.OnShutdownEvent, AddressOf OnEngineShutDownHandler
        AddHandler m_Engine.Trains.ListChanged, AddressOf AfterLocListChangedHandler
        AddHandler m_Engine.SRCPSever_SendToInfosEvent, AddressOf SRCPSever_SendToInfosEvent

        Me.m_Status = Statuses.Running
        ' A worker stopped just before may not have completed yet. A new worker takes over the
        ' Handles clauses, and the old one ends on its own since its listener is stopped.
        If Me.m_BackgroundWorker.IsBusy Then Me.m_BackgroundWorker = New BackgroundWorker
        Me.m_BackgroundWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Marking Terminating first lets RunWorkerCompleted treat the accept error caused by stopping
    ''' the listener as a normal stop. Connected Info channels are then queued an ExitLoop message,
    ''' and every channel is cancelled.
    ''' </summary>
    Public Sub StopServer()
        If Me.m_Status = Statuses.Running Then
            Me.m_Status = Statuses.Terminating
        End If
        Try
            If m_listener IsNot Nothing Then
                m_listener.Stop()
                m_listener = Nothing
            End If

            Dim msg As New SRCPServer_Channel.InfoMsg(SRCPServer_Channel.InfoTypes.ExitLoop, Nothing)
            SyncLock Me.Channels
                Dim c As SRCPServer_Channel
                For Each c In Me.Channels
                    If c.ChannelMode = SRCPServer_Channel.ChannelModes.Info AndAlso c.IsConnected Then
                        c.RunInfoMode_Add(msg)
                    End If
                Next
            End SyncLock

            SyncLock Me.Channels
                For Each c As SRCPServer_Channel In Me.Channels
                    c.CancelChannel()
                Next c
            End SyncLock

            ' These removals mirror the three handlers added in StartServer.
            RemoveHandler m_Engine.Trains.ListChanged, AddressOf AfterLocListChangedHandler
            RemoveHandler m_Engine.OnShutdownEvent, AddressOf OnEngineShutDownHandler
            RemoveHandler m_Engine.SRCPSever_SendToInfosEvent, AddressOf SRCPSever_SendToInfosEvent
        Finally
            ' Reset even when a step above throws, so StartServer can run again.
            Me.m_Status = Statuses.NotRunning
        End Try
    End Sub
    Private Sub OnEngineShutDownHandler(ByVal caller As Object, ByVal arg As EventArgs)
        StopServer()
    End Sub

    Public Enum Statuses
        NotRunning
        Running
        Terminating
    End Enum
    Private m_Status As Statuses
    Private m_Port As Integer
    Private ReadOnly m_Engine As DccEngine

#Region "Server work methods"
    ' Main method (not working windows)
    Private Sub SRCPServer_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles m_BackgroundWorker.DoWork
        ' Created on the worker thread and bound on all interfaces. The default address use
        ' keeps a second listener off the port and lets a restart bind while closed connections
        ' wait in TIME-WAIT. If Start throws, the worker completes with the error.
        m_listener = New TcpListener(IPAddress.Any, m_Port)
        m_listener.Start()

        ' Loop infinitely 
        While True
            ' Blocks until a client connects; the loop ends only when this throws after the
            ' listener is stopped.
            Dim client As TcpClient = m_listener.AcceptTcpClient()
            m_NextId += 1
            Dim channel As New SRCPServer_Channel(Me, Me.m_NextId, client)
            ' The channel is listed under the lock before it starts, so broadcasts and
            ' StopServer's loops reach it from its first message.
            SyncLock Me.Channels
                Me.Channels.Add(channel)
            End SyncLock
            channel.StartChannel()
        End While
    End Sub

    Private Sub SRCPServer_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles m_BackgroundWorker.RunWorkerCompleted
        ' Also releases the listener when the worker ends without StopServer, for example when
        ' Start failed.
        If m_listener IsNot Nothing Then
            m_listener.Stop()
            m_listener = Nothing
        End If
        ' An error while still Running is a failed start (or a lost listener), not a stop.
        If e.Error IsNot Nothing AndAlso m_Status = Statuses.Running Then
            m_Engine.Log.Send("SRCP server: " & e.Error.Message, CydaRio.ILog.MessageType.Error)
            StopServer()
        End If
    End Sub

    Friend ReadOnly Channels As New List(Of SRCPServer_Channel)

#End Region

#Region "TIME"
    ''' <summary>
    ''' Gates the TIME handler; while it is False, clock running changes send nothing.
    ''' </summary>
    Friend IsTimeOn As Boolean = False
    Private LastDay, LastHour, LastMin, LastSec As Integer
    ''' <summary>
    ''' Sends the current TIME info only when day, hour or minute changed since the last send. When
    ''' IsTimeOn is False and the clock is running, it instead clears LastDay and returns, so the
    ''' next call that gets past this check always sends.
    ''' </summary>
    Friend Sub Timer01()
        If Not IsTimeOn AndAlso Engine.Clock_IsRunning Then
            LastDay = 0
            Return
        End If
        Dim t As DateTime = Engine.Clock_CurrTime
        Dim d As Integer = t.Day
        Dim h As Integer = t.Hour
        Dim m As Integer = t.Minute
        ' For example, 14:05:09 and then 14:05:59 on the same day give one message; 14:06:00 gives
        ' the next.
        If d <> LastDay OrElse h <> LastHour OrElse m <> LastMin Then
            LastDay = d
            LastHour = h
            LastMin = m
            Dim msg As New SRCPServer_Channel.InfoMsg(100, TIME_CreateInfo(), Nothing)
            SendToInfoChannels(msg)
        End If
    End Sub
    ''' <summary>
    ''' Day 16 at 14:05:09 yields "INFO 0 TIME 16 14 5 9"; the numbers are not zero-padded.
    ''' </summary>
    Friend Function TIME_CreateInfo() As String
        'INFO 0 TIME 3660 16 2 0
        Dim s As New StringBuilder
        s.Append("INFO 0 TIME ")
        Dim d As DateTime = Engine.Clock_CurrTime
        s.Append(d.Day)
        s.Append(" ")
        s.Append(d.Hour)
        s.Append(" ")
        s.Append(d.Minute)
        s.Append(" ")
        s.Append(d.Second)
        Return s.ToString()
    End Function
    Private Sub TIME_AfterClockRunningChanged(ByVal sender As Object, ByVal arg As EventArgs)
        If Not Me.IsTimeOn Then Return
        ' A stopped clock sends the bare "INFO 0 TIME" line. A started clock sends the description
        ' and then the current time, in that order.
        If Not Engine.Clock_IsRunning Then
            Dim msg As New SRCPServer_Channel.InfoMsg(102, "INFO 0 TIME", Nothing)
            SendToInfoChannels(msg)
        Else
            Dim msg As New SRCPServer_Channel.InfoMsg(101, SRCPServer_Channel.TIME_CreateDesc(Engine, True), Nothing)
            SendToInfoChannels(msg)
            msg = New SRCPServer_Channel.InfoMsg(100, TIME_CreateInfo(), Nothing)
            SendToInfoChannels(msg)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Skips channels not in Info mode or disconnected. With the flag set, it also skips channels
    ''' whose VelvatorExtVersion is not above 0.
    ''' </summary>
    Friend Sub SendToInfoChannels(ByVal msg As SRCPServer_Channel.InfoMsg, Optional ByVal OnlyIfVelvatorExOn As Boolean = False)
        ' Queuing happens while Channels is locked, so no channel is added or cancelled during the
        ' loop.
        SyncLock Me.Channels
            For Each c As SRCPServer_Channel In Me.Channels
                If c.ChannelMode <> SRCPServer_Channel.ChannelModes.Info OrElse Not c.IsConnected Then Continue For
                If OnlyIfVelvatorExOn AndAlso Not c.VelvatorExtVersion > 0 Then Continue For
                c.RunInfoMode_Add(msg)
            Next c
        End SyncLock
    End Sub

#Region "Info msg along loc msg"
    Private Sub AfterLocListChangedHandler(ByVal sender As Object, ByVal args As ListChangedEventArgs)
        Select Case args.ListChangedType
            ' Both additions and changes are sent as GL_LocCreated, with the train read at
            ' NewIndex.
            Case ListChangedType.ItemAdded, ListChangedType.ItemChanged
                Dim msg As New SRCPServer_Channel.InfoMsg(SRCPServer_Channel.InfoTypes.GL_LocCreated, Nothing)
                msg.loc = Engine.Trains(args.NewIndex)
                SendToInfoChannels(msg)
            Case ListChangedType.ItemDeleted
                ' A deletion is forwarded only when the args carry the deleted train, since
                ' NewIndex no longer points to it.
                If TypeOf args IsNot Train_List.ListChangedEventArgs_LocDeleted Then Return
                Dim argsLocDeleted As Train_List.ListChangedEventArgs_LocDeleted = DirectCast(args, Train_List.ListChangedEventArgs_LocDeleted)
                Dim msg As New SRCPServer_Channel.InfoMsg(SRCPServer_Channel.InfoTypes.GL_LocDeleted, Nothing)
                msg.loc = argsLocDeleted.Loc
                SendToInfoChannels(msg)
        End Select
    End Sub

    ' Send loc msg to all channels in info mode
    Private Sub SRCPSever_SendToInfosEvent(ByVal msg As IRemoteClient.ClientToServerMessage, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        ' Wraps the engine message and its server context so that every Info channel receives
        ' them.
        Dim msg2 As New SRCPServer_Channel.InfoMsg(msg, ServerCtx)
        SendToInfoChannels(msg2)
    End Sub

#End Region

    Friend Enum MessageTypes
        TermServer
    End Enum
    Friend Class MessageFromChannel
        Public Sub New(ByVal Message As MessageTypes)
            MessageType = Message
        End Sub
        Public MessageType As MessageTypes
    End Class

    Friend Sub MessageFromChannel_Received(ByVal msg As MessageFromChannel)
        Select Case msg.MessageType
            ' A channel can stop the whole server this way, with the same steps as StopServer.
            Case MessageTypes.TermServer
                StopServer()
        End Select
    End Sub

    Private Sub SRCPServer_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles m_BackgroundWorker.ProgressChanged
    End Sub
End Class
