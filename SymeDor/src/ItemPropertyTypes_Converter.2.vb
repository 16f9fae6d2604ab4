' Gives each ItemPropertyTypes member its display text when the value is converted to a string.
' The text is the result of PROP.GetString for a key equal to the member's name. Any other value,
' and any other destination type, falls through to the standard EnumConverter behaviour.
' ConvertFrom is not overridden, so parsing text back uses the base converter.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Globalization

''' <summary>
''' Converts Enum PropertyTypes to and from string.
''' </summary>
Public Class ItemPropertyTypes_Converter
    Inherits EnumConverter

    Public Sub New()
        ' The base converter needs the enum type to list the standard values and to parse names.
        MyBase.New(GetType(SymeDor.ItemPropertyTypes))
    End Sub

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destType As Type) As Object
        If destType = GetType(String) Then

            Select Case DirectCast(value, ItemPropertyTypes)
                Case ItemPropertyTypes.Type_Color
                    Return PROP.GetString("Type_Color")

                Case ItemPropertyTypes.Type_Date
                    Return PROP.GetString("Type_Date")

                Case ItemPropertyTypes.Type_Double
                    Return PROP.GetString("Type_Double")

                Case ItemPropertyTypes.Type_Integer
                    Return PROP.GetString("Type_Integer")

                Case ItemPropertyTypes.Type_Money
                    Return PROP.GetString("Type_Money")

                Case ItemPropertyTypes.Type_String
                    Return PROP.GetString("Type_String")

            End Select

        End If
        ' An undefined value, such as 5, and any non-string target reach this base call.
        Return MyBase.ConvertTo(context, culture, value, destType)
    End Function

End Class
