''' <summary>A log for the engines the tests make: it drops what it is sent.</summary>
Friend Class NoLog
    Implements CydaRio.ILog
    Public Sub Send(Message As String, MsgType As CydaRio.ILog.MessageType) Implements CydaRio.ILog.Send
    End Sub
    Public Sub SendProgress(Message As String, Percentage As Integer) Implements CydaRio.ILog.SendProgress
    End Sub
End Class
