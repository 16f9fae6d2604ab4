Imports System.Threading
Imports System.Windows.Forms
Imports WelraTix

' An HSI-88 system through the program's own DccEngine and HSI88System, added and connected as
' Systemy_fSystemy and Form_Start do, against the stand-in "DccStations hsi88" on a socat pty pair.
<TestFixture>
Public Class Hsi88Tests

    <Test>
    Public Sub Connect_Feedback()
        ' The engine is made on a thread with the Windows Forms context, as in the program: what
        ' the system posts to it runs only while the thread takes its messages.
        Dim context As SynchronizationContext = SynchronizationContext.Current
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        Try
            Using pair As New PtyPair("COM6"), station As New StationProcess("hsi88", pair.StationEnd)
                Dim e As New DccEngine()
                e.Init(New NoLog, True)
                Dim s As New HSI88.HSI88System With {.Port = "COM6"}
                s(HSI88.HSI88System.RodzajePodlaczen.Lewy) = 2
                s.Engine = e
                Dim fb As New HSI88.HSI88Feedback With {.System = s, .Adres = 2, .SubAdres = 9}

                Assert.That(e.ConnectToDCCSystems())
                station.WaitFor("modules: 2 left")
                station.Command("fb 26 on")
                WaitFor(Function() fb.Stan = 1)
                Assert.That(fb.Stan, [Is].EqualTo(1))
                ShutDownEngine(e)
            End Using
        Finally
            SynchronizationContext.SetSynchronizationContext(context)
        End Try
    End Sub

End Class
