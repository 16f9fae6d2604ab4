''' <summary>
''' A socat pseudo-terminal pair for a serial station stand-in, in a folder of its own: one end is
''' the link Port (e.g. COM5) there, which the program's serial drivers open by that name from the
''' working folder, so the folder is made the working folder until Dispose; the other end is
''' StationEnd, for DccStations.
''' </summary>
Friend Class PtyPair
    Implements IDisposable

    Private ReadOnly Socat As Process
    Private ReadOnly Dir, OldDir As String
    Public ReadOnly StationEnd As String

    Public Sub New(ByVal port As String)
        Dir = IO.Path.Combine(IO.Path.GetTempPath, "pty_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        StationEnd = IO.Path.Combine(Dir, "station")
        Dim programEnd As String = IO.Path.Combine(Dir, port)
        Socat = Process.Start(New ProcessStartInfo("socat", String.Format("pty,raw,echo=0,link={0} pty,raw,echo=0,link={1}", programEnd, StationEnd)) With {.UseShellExecute = False})
        Dim until As Date = Now.AddSeconds(10)
        Do Until IO.File.Exists(programEnd) AndAlso IO.File.Exists(StationEnd)
            If Now > until Then Assert.Fail("socat made no pty pair")
            Threading.Thread.Sleep(50)
        Loop
        OldDir = Environment.CurrentDirectory
        Environment.CurrentDirectory = Dir
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = OldDir
        Try
            Socat.Kill()
            Socat.WaitForExit(2000)
        Catch
        End Try
        Socat.Dispose()
        IO.Directory.Delete(Dir, True)
    End Sub
End Class
