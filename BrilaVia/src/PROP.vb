''' <summary>
''' Text lookup for the PROPCategory, PROPDescription and PROPName attributes (ReflectionHelper.vb,
''' shared with SymeDor): here the keys are read from BrilaVia's own resources.
''' </summary>
Friend Class PROP
    Public Shared Function GetString(ByVal name As String) As String
        Return My.Resources.ResourceManager.GetString(name)
    End Function
End Class
