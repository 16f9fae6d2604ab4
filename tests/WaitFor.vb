''' <summary>For tests whose engine posts to the Windows Forms context of their thread.</summary>
Friend Module Pumping
    ''' <summary>Takes the thread's messages until done or the given seconds have passed.</summary>
    Public Sub WaitFor(ByVal done As Func(Of Boolean), Optional ByVal seconds As Double = 10)
        Dim until As Date = Date.Now.AddSeconds(seconds)
        Do Until done() OrElse Date.Now > until
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Shuts the engine down, as the program does on closing, and takes the thread's messages a
    ''' moment more: the last tick of its timer, sent to this thread, would else keep a pool thread
    ''' waiting for good, and enough of those starve a later test's sockets and station output.
    ''' </summary>
    Public Sub ShutDownEngine(ByVal e As WelraTix.DccEngine)
        e.Shutdown()
        WaitFor(Function() False, 0.2)
    End Sub
End Module
