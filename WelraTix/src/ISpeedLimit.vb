''' <summary>
''' Gives a speed limit between two corners through maxspeed, with a Boolean result.
''' </summary>
Public Interface ISpeedLimit
    Overloads Function GetSpeedLimit(ByVal FromEnd As Corners, ByVal ToEnd As Corners, ByRef maxspeed As Integer) As Boolean
End Interface
