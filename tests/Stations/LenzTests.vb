Imports System.Threading
Imports WelraTix
Imports WelraTix.Lenz

' The program's Lenz system (LI-Net) against the stand-in (stubs/DccStations "lenz net"), joined as
' the program joins it: a LenzSystem added to the engine (Design > DCC systems), trains and a block
' bound to a feedback input, DccEngine.ConnectToDCCSystems and PowerStatus_Set (Panel menu), a
' train's SendLocChanges (engine panel). Replies are handled on the engine's WinForms context, as
' under Form_Start.
<TestFixture>
Public Class LenzTests

    <Test>
    Public Sub LINet_ConnectPowerSpeedFeedback()
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Dim before As SynchronizationContext = SynchronizationContext.Current
        Try
            Using st As New StationProcess("lenz", "net", port.ToString)
                SynchronizationContext.SetSynchronizationContext(New Windows.Forms.WindowsFormsSynchronizationContext)
                Dim e As New DccEngine()
                e.Init(New NoLog, True)
                Dim sys As New LenzSystem With {.RodzajUrzadzenia = LenzSystem.RodzajeUrzadzen.LINet, .NetAddress = "127.0.0.1", .NetPort = port}
                sys.Engine = e
                Dim t As Train = e.Trains.AddNew()
                e.Sheets(0).Cells_Set(0, 0, New PlanszaTor(Corners.Corner7_Left, Corners.Corner3_Right))
                Dim b As New Block()
                b.Engine = e
                e.Sheets(0).Cells_Get(0, 0).Block = b
                Dim fb As New LenzFeedback()
                fb.System = sys
                fb.Adres = 64
                fb.SubAdres = 1
                Dim w As New WiezSystemAPulpit(fb, b, 1, 1)

                Assert.That(e.ConnectToDCCSystems(), [Is].True)
                st.WaitFor("status asked")
                Assert.That(e.PowerStatus, [Is].EqualTo(CInt(DccEngine.PowerStatuses.Status_2PowerOff)))
                e.PowerStatus_Set(DccEngine.PowerStatuses.Status_0Normalny, Nothing)
                st.WaitFor("power on")
                t.Speed = 10
                t.SendLocChanges(Train.SendChanges_Flags.Speed, Nothing, Nothing)
                st.WaitFor("loco 3 speed 10 of 28 forward")
                ' An inverted function decoder reads F1 off as 1 and F1 on as 0.
                Dim dek As New LenzDekoderAkcesoriowF1 With {.Adres = 3, .SubAdres = 1, .Odwrotnie = True}
                dek.System = sys
                dek.Polacz()
                Assert.That(dek.Stan, [Is].EqualTo(1))
                t.FunctionStatus(1) = True
                t.SendLocChanges(Train.SendChanges_Flags.Func0to4, Nothing, Nothing)
                st.WaitFor("functions on: F1")
                dek.Polacz()
                Assert.That(dek.Stan, [Is].EqualTo(0))
                st.Command("fb 513 on")
                WaitFor(Function() b.SensorLeftBottomStatus = 1)
                Assert.That(b.SensorLeftBottomStatus, [Is].EqualTo(1))
                ShutDownEngine(e)
            End Using
        Finally
            SynchronizationContext.SetSynchronizationContext(before)
        End Try
    End Sub

End Class
