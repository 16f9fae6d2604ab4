''' <summary>
''' Gives derived classes typed access, by variable name, to a list of workflow global variables
''' passed in at construction. Each Set method writes into the named entry's Value, and each Get
''' method reads it back through an implicit conversion to the requested type. Every accessor looks
''' the name up again, so no value is cached here.
''' </summary>
Public Class GlobalsBase
    Private m_Globals As WelraTix.WFGlobalVariable_List
    Public Sub New(ByVal g As WelraTix.WFGlobalVariable_List)
        m_Globals = g
    End Sub
    Protected Sub SetDouble(ByVal VarName As String, ByVal value As Double)
        m_Globals(VarName).Value = value
    End Sub
    Protected Function GetDouble(ByVal VarName As String) As Double
        Return m_Globals(VarName).Value
    End Function
    Protected Sub SetLong(ByVal VarName As String, ByVal value As Long)
        m_Globals(VarName).Value = value
    End Sub
    Protected Function GetLong(ByVal VarName As String) As Long
        Return m_Globals(VarName).Value
    End Function
    Protected Sub SetInteger(ByVal VarName As String, ByVal value As Integer)
        m_Globals(VarName).Value = value
    End Sub
    Protected Function GetInteger(ByVal VarName As String) As Integer
        Return m_Globals(VarName).Value
    End Function
    Protected Sub SetString(ByVal VarName As String, ByVal value As String)
        m_Globals(VarName).Value = value
    End Sub
    Protected Function GetString(ByVal VarName As String) As String
        Return m_Globals(VarName).Value
    End Function
    Protected Sub SetBoolean(ByVal VarName As String, ByVal value As Boolean)
        m_Globals(VarName).Value = value
    End Sub
    Protected Function GetBoolean(ByVal VarName As String) As Boolean
        Return m_Globals(VarName).Value
    End Function
    Protected Sub SetTimeSpan(ByVal VarName As String, ByVal value As TimeSpan)
        m_Globals(VarName).Value = value
    End Sub
    Protected Function GetTimeSpan(ByVal VarName As String) As TimeSpan
        ' A Nothing Value is returned as Nothing, which in a TimeSpan function becomes
        ' TimeSpan.Zero rather than an error.
        Dim t As Object = m_Globals(VarName).Value
        If t Is Nothing Then
            Return Nothing
        Else
            Return t
        End If
    End Function
End Class
