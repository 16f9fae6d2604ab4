''' <summary>For tests whose engine posts to the Windows Forms context of their thread.</summary>
Friend Module Pumping
    ''' <summary>Takes the thread's messages until done or the given seconds have passed.</summary>
    Public Sub WaitFor(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 10)
        Dim until As Date = Date.Now.AddSeconds(seconds)
        Do Until done() OrElse Date.Now > until
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub
End Module
