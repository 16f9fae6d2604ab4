Imports WelraTix
Imports WelraTix.ECoS

' An ECoS system as the program makes and connects it (the ECoS entry of the systems list added to
' an engine, DccEngine.ConnectToDCCSystems, PowerStatus_Set), against the stand-in on a port of its
' own holding one loco, which the program takes into its engine list on connecting.
<TestFixture>
Public Class ECoSTests

    <Test>
    Public Sub Connect_Power_Speed_Feedback()
        Using st As New StationProcess("ecos", "15499", "3=BR52")
            Dim e As New DccEngine()
            e.Init(New NoLog, True)
            Dim s As ECoSSystem = VelteVo.ListaFabrykSystemow.WezListe().OfType(Of VelteVo.ECoS.ECoSFabryka)().First().Nowy()
            s.AdresSerwera = "localhost"
            s.Port = 15499
            s.Engine = e
            Dim fb As New ECoSFeedback
            fb.System = s
            fb.SubAdres = 4
            Dim seen As New Threading.ManualResetEventSlim
            AddHandler fb.OnZmianaStanu_Feedback, Sub(c, p) If c.Stan = 1 Then seen.Set()
            Try
                e.ConnectToDCCSystems()
                st.WaitFor("request(1000, view)")
                Dim lok As Train = e.Trains.Single()
                Assert.That(lok.Name & "/" & lok.Address, [Is].EqualTo("BR52/3"))
                e.PowerStatus_Set(DccEngine.PowerStatuses.Status_0Normalny, Nothing)
                st.WaitFor("set(1, go)")
                Assert.That(s.Status_Tryb, [Is].EqualTo(DccEngine.PowerStatuses.Status_0Normalny))

                lok.Speed = 10
                lok.SendLocChanges(Train.SendChanges_Flags.Speed, Nothing, Nothing)
                st.WaitFor("set(1000, speedstep[10], dir[0])")
                ' An emergency stop sent together with a speed reaches the station.
                lok.EmergencyStop = True
                lok.SendLocChanges(Train.SendChanges_Flags.Speed Or Train.SendChanges_Flags.EmergencyStop, Nothing, Nothing)
                st.WaitFor("set(1000, stop)")

                st.Command("fb 5 on")
                Assert.That(seen.Wait(5000), [Is].True)

                ' A second sync asks for no second view of the loco; disconnecting releases it.
                s.Loc_SynchList()
                st.WaitFor("get(1000, func[9]")
                e.DisconnectFromDCCSystems()
                Assert.That(st.WaitFor("view"), Does.Contain("release"))
                st.WaitFor("release(1000, view, control)")
            Finally
                e.DisconnectFromDCCSystems()
            End Try
        End Using
    End Sub

End Class
