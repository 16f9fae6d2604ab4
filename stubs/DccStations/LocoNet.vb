' Stand-in for a LocoNet command station (see Program.vb): LocoNet packets on a serial pty.
Public Class LocoNetStation
    Inherits Station

    Public Sub New(ByVal args() As String)
    End Sub

    Public Overrides Sub Start()
        Throw New NotImplementedException
    End Sub

    Public Overrides Sub SetFeedback(ByVal address As Integer, ByVal isOn As Boolean)
    End Sub

    Public Overrides Sub SetPower(ByVal isOn As Boolean)
    End Sub
End Class
