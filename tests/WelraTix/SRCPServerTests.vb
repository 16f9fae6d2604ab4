Imports System.IO
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms
Imports WelraTix

' The program's own SRCP server (DccEngine.SRCPServer) on its port 12346, reached by a plain TCP
' client as the remote instance reaches it. Its workers complete on a UI synchronisation context,
' as in the program.
<TestFixture>
Public Class SRCPServerTests

    Private Class ListLog
        Implements CydaRio.ILog
        Public ReadOnly Lines As New List(Of String)
        Public Sub Send(Message As String, MsgType As CydaRio.ILog.MessageType) Implements CydaRio.ILog.Send
            SyncLock Lines
                Lines.Add(Message)
            End SyncLock
        End Sub
        Public Sub SendProgress(Message As String, Percentage As Integer) Implements CydaRio.ILog.SendProgress
        End Sub
    End Class

    Private m_Engines As New List(Of DccEngine)

    <SetUp>
    Public Sub SetUp()
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
    End Sub

    <TearDown>
    Public Sub TearDown()
        For Each e In m_Engines
            e.Shutdown()
            WaitFor(Function() Not e.SRCPServer.IsRunning)
        Next
        m_Engines.Clear()
        DccEngine.CurrentEngine = Nothing
        SynchronizationContext.SetSynchronizationContext(Nothing)
    End Sub

    Private Function StartedServer(log As CydaRio.ILog) As SRCPServer
        Dim e As New DccEngine()
        e.Init(log, True)
        m_Engines.Add(e)
        e.SRCPServer.StartServer()
        Return e.SRCPServer
    End Function

    ''' <summary>Connects (retrying while the server binds), reads the greeting and sends GO.</summary>
    Private Shared Function Connect(ByRef r As StreamReader, Optional ByVal SendGo As Boolean = True, Optional ByVal Port As Integer = 12346) As StreamWriter
        Dim c As TcpClient = Nothing
        WaitFor(Function()
                    Try
                        c = New TcpClient("127.0.0.1", Port)
                        Return True
                    Catch ex As SocketException
                        Return False
                    End Try
                End Function)
        Assert.That(c, [Is].Not.Null, "nothing listens on " & Port)
        r = New StreamReader(c.GetStream())
        Dim w As New StreamWriter(c.GetStream()) With {.AutoFlush = True}
        StringAssert.StartsWith("Welcome", r.ReadLine())
        If Not SendGo Then Return w
        w.WriteLine("GO")
        StringAssert.Contains(" 200 OK ", r.ReadLine())
        Return w
    End Function

    <Test>
    Public Sub StopWithClient_StartAgain_Answers_SecondInstanceFailsLoggedAndStopped()
        Dim server = StartedServer(New NoLog)
        Dim r As StreamReader = Nothing
        Connect(r)
        server.StopServer()
        WaitFor(Function() Not server.IsRunning)
        server.StartServer()
        Connect(r)

        Dim log As New ListLog
        Dim second = StartedServer(log)
        WaitFor(Function() second.Status = SRCPServer.Statuses.NotRunning)
        Assert.That(second.Status, [Is].EqualTo(SRCPServer.Statuses.NotRunning))
        Assert.That(second.IsRunning, [Is].False)
        Assert.That(log.Lines.Exists(Function(l) l.StartsWith("SRCP server: ")), [Is].True)
    End Sub

    ' A new port set while the server runs restarts it there at once (the stopped worker has not
    ' completed yet).
    <Test>
    Public Sub PortSetWhileRunning_AnswersOnNewPort()
        Dim server = StartedServer(New NoLog)
        Dim r As StreamReader = Nothing
        Connect(r)
        server.Port = 12347
        Connect(r, True, 12347)
        Assert.That(server.Status, [Is].EqualTo(SRCPServer.Statuses.Running))
    End Sub

    <Test>
    Public Sub TermTime_InfoOnBus0()
        StartedServer(New NoLog)
        Dim r As StreamReader = Nothing
        Dim w = Connect(r)
        w.WriteLine("TERM 0 TIME")
        StringAssert.EndsWith(" 102 INFO 0 TIME", r.ReadLine())
    End Sub

    <Test>
    Public Sub SetProtocol_ShortVersion_RefusedAndHandshakeGoesOn()
        StartedServer(New NoLog)
        Dim r As StreamReader = Nothing
        Dim w = Connect(r, False)
        w.WriteLine("SET PROTOCOL SRCP 0")
        StringAssert.Contains(" 400 ", r.ReadLine())
        w.WriteLine("SET PROTOCOL SRCP 0.8")
        StringAssert.Contains(" 201 ", r.ReadLine())
    End Sub

    <Test>
    Public Sub GetGL_EngineWithKmHMaximum_SameVMaxAsInit()
        StartedServer(New NoLog)
        Dim t As Train = m_Engines(0).Trains.AddNew()
        t.Address = 3
        t.Speed_MaximumKmH = 50
        Dim r As StreamReader = Nothing
        Dim w = Connect(r)
        w.WriteLine("INIT 1 GL 3 N 2")
        Dim init = r.ReadLine().Split(" "c)
        w.WriteLine("GET 1 GL 3")
        Dim info = r.ReadLine().Split(" "c)
        Assert.That(info(8), [Is].EqualTo(init(8)), "V_max (ts 100 INFO 1 GL addr dir V V_max)")
    End Sub
End Class
