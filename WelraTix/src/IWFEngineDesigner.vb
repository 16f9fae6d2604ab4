''' <summary>
''' Opens a designer for a WFEvent under an owner object, and closes it.
''' </summary>
Public Interface IWFEngineDesigner
    Sub RunDesigner(ByVal Engine As DccEngine, ByVal ev As WFEvent, ByVal owner As Object)
    Sub CloseDesigner()
End Interface
