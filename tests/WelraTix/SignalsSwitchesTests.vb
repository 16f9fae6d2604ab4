Imports WelraTix

' Signals of a connected engine, with no DCC system connected.
<TestFixture>
Public Class SignalsSwitchesTests

    ' The "switch all lights on" task (Panel menu) sets each signal once, one after another, and
    ' reports its end once.
    <Test>
    Public Sub AllLightsOn_SetsEachSignalOnce_FinishesOnce()
        Dim e As New DccEngine()
        e.Init(New NoLog, True)
        For i = 0 To 2
            e.Sheets(0).Cells_Set(i + 1, 1, New PlanszaTor(Corners.Corner7_Left, Corners.Corner3_Right))
            e.Sheets(0).Cells_Set(i + 1, 1, New Semaphore2(Corners.Corner7_Left, Corners.Corner3_Right, False, 1))
        Next
        Dim sygnaly = e.Sheets(0).Cells_List.OfType(Of Semaphore2)().ToList()
        Assert.That(sygnaly.Count, [Is].EqualTo(3))
        Dim kolejnosc As New List(Of Integer)
        For Each s In sygnaly
            AddHandler s.OnRedraw, Sub(c, a)
                                       Dim n = sygnaly.IndexOf(DirectCast(c, Semaphore2))
                                       If kolejnosc.Count = 0 OrElse kolejnosc.Last() <> n Then kolejnosc.Add(n)
                                   End Sub
        Next
        e.EditMode = False
        e.ConnectToDCCSystems()
        Try
            Dim konce As New List(Of Boolean)
            Dim t As New TaskOne_AllLightsOnSignals(e)
            AddHandler t.OnFinishEvent, Sub(c, awaria) konce.Add(awaria)
            t.Start()
            Assert.That(konce, [Is].EqualTo({False}))
            Assert.That(kolejnosc, [Is].EqualTo({0, 1, 2}))
        Finally
            e.DisconnectFromDCCSystems()
        End Try
    End Sub

    ' A new engine that syncs nothing on connecting, and a DDW system from the program's list,
    ' not connected.
    Private Shared Function NowyEngineZDDW(ByRef s As WelraTix.DDW.DDWSystem) As DccEngine
        Dim e As New DccEngine()
        e.Init(New NoLog, True)
        e.Parameters.SynchronizujUrzadzenia = False
        e.Parameters.SynchronizujSemafory = False
        s = VelteVo.ListaFabrykSystemow.WezListe().OfType(Of VelteVo.DDW.DDWFabryka)().First().Nowy()
        Return e
    End Function

    ' A coupled two-arm signal (its arms stand the same for Go and Slowly) bound to the outputs of
    ' a DDW accessory decoder whose system is not connected (the decoder then only keeps the
    ' state): Slowly completes as Slowly after the switching time, and the next change can start.
    <Test>
    Public Sub CoupledArms_Slowly_Completes_ThenStop()
        Threading.SynchronizationContext.SetSynchronizationContext(New Windows.Forms.WindowsFormsSynchronizationContext())
        Try
            Dim s As WelraTix.DDW.DDWSystem = Nothing
            Dim e As DccEngine = NowyEngineZDDW(s)
            e.Sheets(0).Cells_Set(1, 1, New PlanszaTor(Corners.Corner7_Left, Corners.Corner3_Right))
            e.Sheets(0).Cells_Set(1, 1, New Semaphore(Corners.Corner7_Left, Corners.Corner3_Right, False))
            Dim sem As Semaphore = e.Sheets(0).Cells_List.OfType(Of Semaphore)().Single()
            sem.Type2 = Semaphore.Types.Ksztaltowy2Sprzezony
            Dim w1 As New WiezSystemAPulpit(New WelraTix.DDW.DDWDekoderAkcesoriow With {.System = s}, sem, 1, Semaphore.RodzajeWiezi.UrzadzenieRamie_Gorne_WGore)
            Dim w2 As New WiezSystemAPulpit(New WelraTix.DDW.DDWDekoderAkcesoriow With {.System = s}, sem, 1, Semaphore.RodzajeWiezi.UrzadzenieRamie_Gorne_WDol)
            e.EditMode = False
            e.ConnectToDCCSystems()
            Dim gotowe As Integer = 0
            Dim cb As New EndOfJobCallback(Sub(r, a) gotowe += 1, Nothing)
            sem.SetSignal(ISemaphore.UISignalTypes.Signal_Slowly, cb)
            WaitFor(Function() gotowe = 1, 5)
            Assert.That({gotowe, sem.GetSignalNo()}, [Is].EqualTo({1, CInt(ISemaphore.UISignalTypes.Signal_Slowly)}))
            sem.SetSignal(ISemaphore.UISignalTypes.Signal_Stop, cb)
            WaitFor(Function() gotowe = 2, 5)
            Assert.That({gotowe, sem.GetSignalNo()}, [Is].EqualTo({2, CInt(ISemaphore.UISignalTypes.Signal_Stop)}))
            ShutDownEngine(e)
        Finally
            Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        End Try
    End Sub

    ' Syncing a device that waits for feedback (switching time -1) from a DDW accessory decoder
    ' whose system is not connected: no feedback comes, the error time passes, and the sync task
    ' reports its end once as a failure.
    <Test>
    Public Sub SynchDevice_NoFeedback_FinishesAsFailure()
        Threading.SynchronizationContext.SetSynchronizationContext(New Windows.Forms.WindowsFormsSynchronizationContext())
        Try
            Dim s As WelraTix.DDW.DDWSystem = Nothing
            Dim e As DccEngine = NowyEngineZDDW(s)
            e.Sheets(0).Cells_Set(1, 1, New Device() With {.SwitchingTime = -1, .ErrorTime = 50})
            Dim d As Device = e.Sheets(0).Cells_List.OfType(Of Device)().Single()
            Dim w As New WiezSystemAPulpit(New WelraTix.DDW.DDWDekoderAkcesoriow With {.System = s}, d, 1, Device.RodzajeWiezi.UrzadzenieDekoder)
            e.EditMode = False
            e.ConnectToDCCSystems()
            Dim konce As New List(Of Boolean)
            Dim t As New TaskOne_SynchUrzadzen(e)
            AddHandler t.OnFinishEvent, Sub(c, awaria) konce.Add(awaria)
            t.Start()
            WaitFor(Function() konce.Count > 0, 5)
            Assert.That(konce, [Is].EqualTo({True}))
            ShutDownEngine(e)
        Finally
            Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        End Try
    End Sub

End Class
