Imports System.Threading
Imports System.Windows.Forms
Imports WelraTix

' A LocoNet system through the program's own DccEngine and LoconetSystem, added and connected as
' Systemy_fSystemy and Form_Start do, against the stand-in "DccStations loconet" on a socat pty pair.
<TestFixture>
Public Class LocoNetTests

    <Test>
    Public Sub Connect_Power_Speed_Feedback()
        ' The engine is made on a thread with the Windows Forms context, as in the program: what
        ' the system posts to it runs only while the thread takes its messages.
        Dim context As SynchronizationContext = SynchronizationContext.Current
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        Try
            Using pair As New PtyPair("COM5"), station As New StationProcess("loconet", pair.StationEnd)
                Dim e As New DccEngine()
                e.Init(New NoLog, True)
                Dim t As Train = e.Trains.AddNew()
                t.Address = 3
                Dim s As New Loconet.LoconetSystem With {.Port = "Com5"}
                s.Engine = e
                Dim fb As New Loconet.f With {.System = s, .Adres = 5}

                Assert.That(e.ConnectToDCCSystems())
                station.WaitFor("loco 3: slot 1")
                e.PowerStatus_Set(DccEngine.PowerStatuses.Status_0Normalny, Nothing)
                station.WaitFor("power on")
                t.Speed = 20
                t.SendLocChanges(Train.SendChanges_Flags.Speed, Nothing, Nothing)
                station.WaitFor("slot 1 loco 3: speed 23")
                station.Command("fb 5 on")
                WaitFor(Function() fb.Stan = 1)
                Assert.That(fb.Stan, [Is].EqualTo(1))
                ShutDownEngine(e)
            End Using
        Finally
            SynchronizationContext.SetSynchronizationContext(context)
        End Try
    End Sub

End Class
