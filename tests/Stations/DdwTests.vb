Imports WelraTix
Imports WelraTix.DDW

' A DDW system as the program makes and connects it (the DDW entry of the systems list added to an
' engine, DccEngine.ConnectToDCCSystems, PowerStatus_Set), against the stand-in on a port of its own.
<TestFixture>
Public Class DdwTests

    <Test>
    Public Sub Connect_Power_Speed_Feedback()
        Using st As New StationProcess("ddw", "12399")
            Dim e As New DccEngine()
            e.Init(New NoLog, True)
            Dim lok As Train = e.Trains.AddNew()
            lok.Address = 3
            Dim s As DDWSystem = VelteVo.ListaFabrykSystemow.WezListe().OfType(Of VelteVo.DDW.DDWFabryka)().First().Nowy()
            s.Port = 12399
            s.Engine = e
            Dim fb As New DDWFeedback
            fb.System = s
            fb.Adres = 5
            Dim seen As New Threading.ManualResetEventSlim
            AddHandler fb.OnZmianaStanu_Feedback, Sub(c, p) If c.Stan = 1 Then seen.Set()
            Try
                e.ConnectToDCCSystems()
                st.WaitFor("SET 2 POWER OFF")
                e.PowerStatus_Set(DccEngine.PowerStatuses.Status_0Normalny, Nothing)
                st.WaitFor("SET 2 POWER ON")
                Assert.That(s.Status_Tryb, [Is].EqualTo(DccEngine.PowerStatuses.Status_0Normalny))

                lok.Speed = 10
                lok.SendLocChanges(Train.SendChanges_Flags.Speed, Nothing, Nothing)
                st.WaitFor("SET 2 GL 3 1 10 ")

                st.Command("fb 5 on")
                Assert.That(seen.Wait(5000), [Is].True)
            Finally
                e.DisconnectFromDCCSystems()
            End Try
        End Using
    End Sub

    Private Class CountLog
        Implements CydaRio.ILog
        Public Count As Integer
        Public Sub Send(Message As String, MsgType As CydaRio.ILog.MessageType) Implements CydaRio.ILog.Send
            Threading.Interlocked.Increment(Count)
        End Sub
        Public Sub SendProgress(Message As String, Percentage As Integer) Implements CydaRio.ILog.SendProgress
        End Sub
    End Class

    <Test>
    Public Sub StationGone_InfoSessionEnds()
        Dim log As New CountLog
        Dim e As New DccEngine()
        e.Init(log, True)
        Dim s As DDWSystem = VelteVo.ListaFabrykSystemow.WezListe().OfType(Of VelteVo.DDW.DDWFabryka)().First().Nowy()
        s.Port = 12399
        s.Engine = e
        Try
            Using st As New StationProcess("ddw", "12399")
                e.ConnectToDCCSystems()
                st.WaitFor("SET CONNECTIONMODE SRCP INFO")
                Threading.Thread.Sleep(500)
            End Using
            ' The lost connection ends the info session with one log line, not a line per read.
            Dim n As Integer = log.Count
            Threading.Thread.Sleep(1000)
            Assert.That(log.Count - n, [Is].LessThan(5))
        Finally
            e.DisconnectFromDCCSystems()
        End Try
    End Sub

End Class
