' Stand-in for an ECoS command station (see Program.vb): its text protocol on TCP.
Public Class ECoSStation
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
