' Defines three attributes that act as category, description and display-name attributes. The text
' given to each constructor is used as a key for PROP.GetString, and the returned text is exposed
' instead. The category attribute uses CategoryAttribute's own localization hook. The other two
' overwrite their stored value on the first read and return it after that.
Imports System
Imports System.ComponentModel
Imports System.Resources

<AttributeUsage(AttributeTargets.All)> _
Public NotInheritable Class PROPCategoryAttribute
    Inherits CategoryAttribute

    Public Sub New(ByVal category As String)
        MyBase.New(category)
    End Sub

    ''' <summary>
    ''' CategoryAttribute calls this on the first read of Category and falls back to the key if this
    ''' returns Nothing.
    ''' </summary>
    Protected Overrides Function GetLocalizedString(ByVal value As String) As String
        Return PROP.GetString(value)
    End Function
End Class

<AttributeUsage(AttributeTargets.All)> _
Public NotInheritable Class PROPDescriptionAttribute
    Inherits DescriptionAttribute

    Public Sub New(ByVal description As String)
        MyBase.New(description)
    End Sub

    Public Overrides ReadOnly Property Description() As String
        Get
            ' The flag is set before the lookup, so a lookup that throws is not retried, and later
            ' reads return the raw key.
            If Not Me.loaded Then
                Me.loaded = True
                Me.DescriptionValue = PROP.GetString(MyBase.Description)
            End If
            ' The base property now returns the looked-up text.
            Return MyBase.Description
        End Get
    End Property

    Private loaded As Boolean
End Class

<AttributeUsage(AttributeTargets.All)> _
Public NotInheritable Class PROPNameAttribute
    Inherits DisplayNameAttribute

    Public Sub New(ByVal description As String)
        MyBase.New(description)
    End Sub

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            If Not Me.loaded Then
                Me.loaded = True
                ' As with the description, the constructor text is the key and is replaced once.
                Me.DisplayNameValue = PROP.GetString(MyBase.DisplayName)
            End If
            Return MyBase.DisplayName
        End Get
    End Property

    Private loaded As Boolean
End Class
