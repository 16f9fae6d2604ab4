' Runs the background listener of the remote client. It opens a second SRCP connection in info
' mode and turns each line it receives either into a clock update on the engine or into an
' OnMessageFromServer event. Both the info thread and SendToServer pass server lines through
' ProcessInfoMsg, which drops messages tagged with MainChannelID. Engine and MainChannelID are set
' by Init and Connect, so the info thread must only be started after both have run, as Connect
' does.
Option Strict On : Option Explicit On

Imports CydaRio

Partial Public Class SRCP_RemoteClient

#Region "declarations"
    '=====================================================
    ' declarations
    '=====================================================

    Private Engine As DccEngine
    Public Event OnMessageFromServer(ByVal itm As IRemoteClient.ClientToServerMessage) Implements IRemoteClient.OnMessageFromServer
#End Region

#Region "private fields"
    '=====================================================
    ' private fields
    '=====================================================

    Private m_AdresSerwera As String = "localhost"
    Private m_isConnected As Boolean
    Private m_VelvatorExtVer As Integer
    ' wartości na sztywno
    Private m_Port As Integer = CInt("12346") 'port
    Private m_SerwerTimeout As Integer = 2000 'milliseconds
    ''' <summary>
    ''' Subsystem number used when building GET DESCRIPTION and other commands, when matching
    ''' incoming INFO lines, and when encoding outgoing messages in SendToServer.
    ''' </summary>
    Private NrPodsystemu As Integer = CInt("1")

    Private MainChannel As SRCP_TCPChannel
    ''' <summary>
    ''' Channel id taken from the GO reply of the main connection. It stays -1 until Connect parses
    ''' it, and ProcessInfoMsg drops INFO lines that carry this id.
    ''' </summary>
    Private MainChannelID As Integer = -1

    ''' <summary>
    ''' These flags all start as True and are only narrowed by Descr_Dekoduj once a matching
    ''' DESCRIPTION reply has been decoded.
    ''' </summary>
    Private Obsluguje_GL As Boolean = True
    Private Obsluguje_GA As Boolean = True
    Private Obsluguje_FB As Boolean = True
    Private Obsluguje_BL As Boolean = True
    Private Obsluguje_POWER As Boolean = True
    Private Obsluguje_SM As Boolean = True
    Private Obsluguje_MAP As Boolean = True

    Private Info_Thread As System.Threading.Thread
    Private Info_Channel As SRCP_TCPChannel
#End Region

#Region "properties"
    '=====================================================
    ' properties
    '=====================================================
    Public ReadOnly Property isConnected() As Boolean
        Get
            Return Me.m_isConnected
        End Get
    End Property

    Public ReadOnly Property VelvatorExtVer() As Integer
        Get
            Return m_VelvatorExtVer
        End Get
    End Property
#End Region


#Region "info listener"
    Private Sub Info_ThreadProc()
        Try
            ' The info channel gets no receive timeout, so the Read below blocks until a line
            ' arrives or DisconectInternal closes the channel.
            Info_Channel = New SRCP_TCPChannel("RemoteClient Info", True, AdresSerwera, m_Port, m_SerwerTimeout, True)
            ' The greeting line is read and discarded, then the handshake is sent in order. Each
            ' WriteAndRead throws on a code of 400 or above, which ends the thread through the
            ' general Catch.
            Info_Channel.Read()
            Info_Channel.WriteAndRead("SET PROTOCOL SRCP 0.8")
            Info_Channel.WriteAndRead("SET PROTOCOL GBBEXT 0.2")
            Info_Channel.WriteAndRead("SET CONNECTIONMODE SRCP INFO")
            Info_Channel.WriteAndRead("GO")
            Do
                Dim InfoOdp As SRCP_TCPChannel.Odpowiedz = Nothing
                ' Error replies are logged and skipped here. A lost connection throws an
                ' ApplicationException, so the loop usually ends in the Catch or Finally blocks
                ' rather than through Exit Do.
                If Not Info_Channel.Read(InfoOdp, NieZglaszajWyjatku:=True) Then Exit Do
                ProcessInfoMsg(InfoOdp)
            Loop
        Catch ex As System.Threading.ThreadAbortException
            'nic
        Catch ex As Exception
            If Engine IsNot Nothing Then Engine.Log_Exception(ex, "RemoteClient: Info thread")
        Finally
            ' Runs however the loop ended, including the abort raised by DisconectInternal, so the
            ' socket is closed and the field is cleared.
            If Info_Channel IsNot Nothing Then
                Info_Channel.Close() : Info_Channel = Nothing
            End If
        End Try
    End Sub

    Private Sub ProcessInfoMsg(ByVal msg As SRCP_TCPChannel.Odpowiedz)
        Try
            ' For a line such as "123.4,3 100 INFO 1 GL 5", s(1) is "100", s(2) is "INFO", s(3) is
            ' "1" and s(4) onward is the payload.
            Dim s() As String = msg.Bufor.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim pom As IRemoteClient.ClientToServerMessage = Nothing
            ' Subsystem 0 TIME lines drive the engine clock. Code 100 decodes the current time,
            ' 101 starts the clock only if the init data decodes, and 102 stops it. Any other code
            ' is ignored.
            If s.GetUpperBound(0) >= 4 AndAlso s(2) = "INFO" AndAlso s(3) = "0" Then
                If s(4) = "TIME" Then
                    If s(1) = "100" Then
                        Engine.SRCP_TIME_Decode(s)
                    ElseIf s(1) = "101" Then
                        If Engine.SRCP_TIME_DecodeINIT(s) Then Engine.Clock_IsRunning = True
                    ElseIf s(1) = "102" Then
                        Engine.Clock_IsRunning = False
                    End If
                End If
            ElseIf s.GetUpperBound(0) >= 4 AndAlso s(2) = "INFO" AndAlso s(3) = CStr(NrPodsystemu) _
              AndAlso Engine.SRCP_ConvertString2ClientToServerMessage(s, 4, pom) Then
                ' Lines whose originating channel id equals MainChannelID are dropped, so no event
                ' is raised for them.
                If msg.OrgChanelID = MainChannelID Then pom = Nothing
            End If
            ' The event fires on whichever thread called this method: the info thread, or the
            ' caller of SendToServer.
            If pom IsNot Nothing Then RaiseEvent OnMessageFromServer(pom)
        Catch ex As Exception
            ' Exceptions are logged together with the raw line and not rethrown, so one malformed
            ' line does not stop the info thread.
            If Engine IsNot Nothing Then Engine.Log_Exception(ex, "RemoteClient: ProcessInfoMsg: " & msg.Bufor)
        End Try
    End Sub
#End Region

End Class
