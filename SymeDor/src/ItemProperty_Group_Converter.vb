' Lets a property editor choose an ItemProperty's group by name. Every conversion looks up the
' groups of the Collector that owns the ItemProperty being edited, which it reaches through
' context.Instance. Without such a context, conversions and validation fall back to the base
' TypeConverter, and no standard values are offered. The owning Collector's current group list
' serves as the closed set of choices.
Imports System.ComponentModel
Imports System.Globalization

Public Class ItemProperty_Group_Converter
    Inherits TypeConverter

    Public Overrides Function CanConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, sourceType As System.Type) As Boolean
        If sourceType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overloads Overrides Function IsValid(context As System.ComponentModel.ITypeDescriptorContext, value As Object) As Boolean
        ' A name is valid only if some group of the edited property's Collector currently has
        ' exactly that name.
        If TypeOf value Is String AndAlso Not context Is Nothing AndAlso TypeOf context.Instance Is ItemProperty Then
            Dim v As String = DirectCast(value, String)
            Dim dummy As ItemProperty = DirectCast(context.Instance, SymeDor.ItemProperty)
            For Each _group As SymeDor.ItemPropertyGroup In dummy.Collector.ItemPropertyGroups
                If _group.Name = v Then
                    Return True
                End If
            Next
            Return False
        End If
        Return MyBase.IsValid(context, value)
    End Function

    Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, _
                                          culture As CultureInfo, _
                                          value As Object) As Object

        If TypeOf value Is String AndAlso Not context Is Nothing AndAlso TypeOf context.Instance Is ItemProperty Then
            Dim StringValue As String = DirectCast(value, String)
            Dim dummy As ItemProperty = DirectCast(context.Instance, SymeDor.ItemProperty)
            ' The first group with a matching name wins, so with duplicate names the later groups
            ' cannot be chosen by name.
            For Each itemPropertyGroup As SymeDor.ItemPropertyGroup In dummy.Collector.ItemPropertyGroups
                If itemPropertyGroup.Name = StringValue Then
                    Return itemPropertyGroup
                End If
            Next
            ' An unknown name gives Nothing rather than an exception.
            Return Nothing
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, _
                                           destinationType As System.Type) As Boolean

        If destinationType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertTo(context, destinationType)
    End Function


    Public Overrides Function ConvertTo(context As ITypeDescriptorContext, _
                                        culture As CultureInfo, _
                                        value As Object, _
                                        destinationType As System.Type) As Object

        If TypeOf value Is ItemPropertyGroup AndAlso destinationType Is GetType(String) AndAlso Not context Is Nothing AndAlso TypeOf context.Instance Is ItemProperty Then
            Dim ipg As ItemPropertyGroup = DirectCast(value, ItemPropertyGroup)
            Dim dummy As ItemProperty = DirectCast(context.Instance, SymeDor.ItemProperty)
            For Each itemPropertyGroup As SymeDor.ItemPropertyGroup In dummy.Collector.ItemPropertyGroups
                ' Matching is by reference, so a group that is not in this Collector's list yields
                ' Nothing instead of its name.
                If itemPropertyGroup Is ipg Then
                    Return itemPropertyGroup.Name
                End If
            Next
            Return Nothing
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

    Public Overrides Function GetStandardValues(context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        If Not context Is Nothing AndAlso TypeOf context.Instance Is ItemProperty Then
            Dim dummy As ItemProperty = DirectCast(context.Instance, SymeDor.ItemProperty)
            ' The groups themselves are the standard values; ConvertTo turns each of them into its
            ' name for display.
            Return New TypeConverter.StandardValuesCollection(dummy.Collector.ItemPropertyGroups)
        End If
        Return Nothing
    End Function

    Public Overrides Function GetStandardValuesSupported(context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        If Not context Is Nothing AndAlso TypeOf context.Instance Is ItemProperty Then
            ' Offering values is tied to the same context test as GetStandardValues, which returns
            ' Nothing otherwise.
            Return True
        End If
        Return False
    End Function

    Public Overrides Function GetStandardValuesExclusive(context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class
