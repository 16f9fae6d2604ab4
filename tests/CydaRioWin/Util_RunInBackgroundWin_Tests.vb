Imports System.ComponentModel
Imports System.Threading
Imports CydaRioWin

<TestFixture>
Public Class Util_RunInBackgroundWin_Tests

    Private Shared Sub Praca(ByVal sender As BackgroundWorker, ByVal arg As DoWorkEventArgs)
        sender.ReportProgress(50, "polowa")
        CType(arg.Argument, List(Of Integer)).Add(Thread.CurrentThread.ManagedThreadId)
    End Sub

    Private Shared Sub PracaZBledem(ByVal sender As BackgroundWorker, ByVal arg As DoWorkEventArgs)
        Throw New ApplicationException("blad kompilacji")
    End Sub

    ' The "compile events" job: Show2 runs the work off the UI thread behind its window, closes
    ' the window itself and tells whether the work ended without an exception.
    <Test, Timeout(60000)>
    Public Sub Show2_RunsTheWorkInTheBackground_AndReturnsWhetherItSucceeded()
        Dim Watki As New List(Of Integer)
        Assert.IsTrue((New Util_RunInBackgroundWin).Show2(Nothing, AddressOf Praca, "Kompilacja", Watki, False))
        Assert.AreEqual(1, Watki.Count)
        Assert.AreNotEqual(Thread.CurrentThread.ManagedThreadId, Watki(0))

        Assert.IsFalse((New Util_RunInBackgroundWin).Show2(Nothing, AddressOf PracaZBledem, "Kompilacja", Nothing, False))
    End Sub

End Class
