' Stand-in for a DDW command station (see Program.vb): an SRCP 0.8 server on TCP.
Public Class DdwStation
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
