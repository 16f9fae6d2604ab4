''' <summary>
''' A DCC station stand-in (stubs/DccStations) run by a test: started with its arguments, driven
''' through its console, ended on Dispose.
''' </summary>
Friend Class StationProcess
    Implements IDisposable

    Private ReadOnly P As Process
    Private ReadOnly Lines As New Concurrent.BlockingCollection(Of String)

    Public Sub New(ByVal ParamArray args() As String)
        Dim exe As String = IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "DccStations.exe")
        P = New Process With {.StartInfo = New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", args)) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}}
        AddHandler P.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing Then Lines.Add(e.Data)
        P.Start()
        P.BeginOutputReadLine()
        WaitFor("ready")
    End Sub

    ''' <summary>A console command, e.g. "fb 3 on".</summary>
    Public Sub Command(ByVal line As String)
        P.StandardInput.WriteLine(line)
        P.StandardInput.Flush()
    End Sub

    ''' <summary>Waits for a console line that contains text; fails after 10 s.</summary>
    Public Function WaitFor(ByVal text As String) As String
        Dim l As String = Nothing
        Do While Lines.TryTake(l, 10000)
            If l.Contains(text) Then Return l
        Loop
        Assert.Fail("The station printed no '" & text & "'")
        Return Nothing
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            P.Kill()
        Catch
        End Try
        P.Dispose()
    End Sub
End Class
