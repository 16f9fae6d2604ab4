''' <summary>
''' Receives a text message paired with a SystemBaza value.
''' </summary>
Public Interface PodgladInfo
    Sub NoweInfo(ByVal system As SystemBaza, ByVal s As String)
End Interface
