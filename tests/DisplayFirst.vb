''' <summary>
''' Opens the display before the first test: opened first after the station tests had made and
''' closed their connections, it failed to open under Mono now and then.
''' </summary>
<SetUpFixture>
Public Class DisplayFirst
    <OneTimeSetUp>
    Public Sub OpenDisplay()
        Windows.Forms.Application.DoEvents()
    End Sub
End Class
