''' <summary>
''' Pairs a name with an integer bind type and an optional attached object, and ToString returns the
''' name so list controls display it.
''' </summary>
Public Class BindNameWithType
  Public BindType As Int32
  Public Name As String
  Public Obj As Object

  Public Sub New(ByVal BindType As Int32, ByVal Name As String)
    Me.BindType = BindType
    Me.Name = Name
  End Sub

  Public Sub New(ByVal BindType As Int32, ByVal Name As String, ByVal o As Object)
    Me.BindType = BindType
    Me.Name = Name
    Obj = o
  End Sub

  Public Overrides Function ToString() As String
    Return Name
  End Function
End Class
