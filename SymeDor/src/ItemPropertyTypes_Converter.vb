' Translates ItemPropertyTypes to and from display names taken from the resources, and supplies
' the fixed drop-down list a property editor offers for the type. A non-invariant culture,
' including Nothing, uses the resource names, while the invariant culture defers to the base
' TypeConverter. Shared helpers compare items by the value they hold for a given property, for
' sorting. Items are ordered either by the values themselves, level by level down the value tree,
' or by each value's position in its list. ToStringXML and FromStringXML form a separate,
' culture-independent pair of fixed names for persisting the type.
Option Strict On
Option Explicit On
Option Infer On
Imports System.ComponentModel
Imports System.Globalization

Public Class ItemPropertyTypes_Converter
    Inherits TypeConverter

    ''' <summary>
    ''' Name of ItemPropertyType translated into ItemPropertyType.
    ''' </summary>
    ''' <param name="context">passed to the base converter only</param>
    ''' <param name="value">name to translate</param>
    ''' <returns>ItemPropertyType whose name in resources (ItemPropertyTypes_[Value]) equals value</returns>
    Public Overrides Function ConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object) As Object
        ' The culture test is by reference, so only the InvariantCulture instance itself bypasses
        ' the resource names; a null culture still uses them. For example, a string equal to the
        ' resource for Type_Money yields Type_Money.
        If culture IsNot CultureInfo.InvariantCulture AndAlso TypeOf value Is String Then
            Dim v As String = DirectCast(value, String)
            If v = My.Resources.ItemPropertyTypes_Type_String Then
                Return ItemPropertyTypes.Type_String
            ElseIf v = My.Resources.ItemPropertyTypes_Type_Date Then
                Return ItemPropertyTypes.Type_Date
            ElseIf v = My.Resources.ItemPropertyTypes_Type_Integer Then
                Return ItemPropertyTypes.Type_Integer
            ElseIf v = My.Resources.ItemPropertyTypes_Type_Double Then
                Return ItemPropertyTypes.Type_Double
            ElseIf v = My.Resources.ItemPropertyTypes_Type_Money Then
                Return ItemPropertyTypes.Type_Money
            ElseIf v = My.Resources.ItemPropertyTypes_Type_Colour Then
                Return ItemPropertyTypes.Type_Color
            Else
                ' Any string that matches none of the six resource names fails here rather than
                ' reaching the base converter.
                Throw New ArgumentException("Unknown ItemPropertyTypes name: " & value.ToString)
            End If
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    ''' <summary>
    ''' Checks if string is valid ItemPropertyTypes (returns true) or not (returns false)
    ''' </summary>
    ''' <param name="context">passed to the base converter only</param>
    ''' <param name="value">string to check</param>
    Public Overloads Overrides Function IsValid(context As System.ComponentModel.ITypeDescriptorContext, value As Object) As Boolean
        ' Strings are checked against the resource names whatever the culture, so a name accepted
        ' here is also one that ConvertFrom accepts for a non-invariant culture.
        If TypeOf value Is String Then
            Dim v As String = DirectCast(value, String)
            If v = My.Resources.ItemPropertyTypes_Type_String Then
                Return True
            ElseIf v = My.Resources.ItemPropertyTypes_Type_Date Then
                Return True
            ElseIf v = My.Resources.ItemPropertyTypes_Type_Integer Then
                Return True
            ElseIf v = My.Resources.ItemPropertyTypes_Type_Double Then
                Return True
            ElseIf v = My.Resources.ItemPropertyTypes_Type_Money Then
                Return True
            ElseIf v = My.Resources.ItemPropertyTypes_Type_Colour Then
                Return True
            Else
                Return False
            End If
        End If
        Return MyBase.IsValid(context, value)
    End Function

    Public Overrides Function CanConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, sourceType As System.Type) As Boolean
        If sourceType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function CanConvertTo(context As System.ComponentModel.ITypeDescriptorContext, sourceType As System.Type) As Boolean
        ' Conversion to String is always reported as possible; ConvertTo produces the resource
        ' name only for a non-invariant culture.
        If sourceType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertTo(context, sourceType)
    End Function

    Public Overrides Function ConvertTo(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As System.Type) As Object
        If culture IsNot CultureInfo.InvariantCulture AndAlso destinationType Is GetType(String) Then
            ' The value must be convertible to ItemPropertyTypes; an enum value outside the six
            ' listed cases reaches Case Else and throws.
            Select Case CType(value, SymeDor.ItemPropertyTypes)
                Case ItemPropertyTypes.Type_String
                    Return My.Resources.ItemPropertyTypes_Type_String
                Case ItemPropertyTypes.Type_Date
                    Return My.Resources.ItemPropertyTypes_Type_Date
                Case ItemPropertyTypes.Type_Integer
                    Return My.Resources.ItemPropertyTypes_Type_Integer
                Case ItemPropertyTypes.Type_Double
                    Return My.Resources.ItemPropertyTypes_Type_Double
                Case ItemPropertyTypes.Type_Money
                    Return My.Resources.ItemPropertyTypes_Type_Money
                Case ItemPropertyTypes.Type_Color
                    Return My.Resources.ItemPropertyTypes_Type_Colour
                Case Else
                    Throw New ArgumentException("Unknown ItemPropertyTypes: " & value.ToString)
            End Select
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

    Private Shared values As TypeConverter.StandardValuesCollection
    Public Overrides Function GetStandardValues(context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        ' The collection is built on first use and then shared by every converter instance, in the
        ' same order as the six types are listed in ConvertFrom.
        If values Is Nothing Then
            values = New TypeConverter.StandardValuesCollection(New Object() {ItemPropertyTypes.Type_String, _
                                                                               ItemPropertyTypes.Type_Date, _
                                                                               ItemPropertyTypes.Type_Integer, _
                                                                               ItemPropertyTypes.Type_Double, _
                                                                               ItemPropertyTypes.Type_Money, _
                                                                               ItemPropertyTypes.Type_Color})
        End If
        Return values
    End Function

    Public Overrides Function GetStandardValuesExclusive(context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        ' Returning True makes the standard values the only choices offered, so the editor shows a
        ' closed list rather than free text.
        Return True
    End Function

    Public Overrides Function GetStandardValuesSupported(context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Comparing items for sorting.
    ''' </summary>
    ''' <remarks>Compares the values of prop assigned to x and y, see CompareValues.
    ''' Result is multiplied by Mnoznik.</remarks>
    Public Shared Function CompareItems(ByVal prop As ItemProperty, x As SymeDor.Item, y As SymeDor.Item, Optional ByVal Mnoznik As Integer = 1) As Integer
        ' The same object on both sides is equal without any lookup.
        If x Is y Then
            Return 0
        End If
        ' Each item's value is its first association whose value belongs to prop; an item with no
        ' such association leaves Nothing, which CompareValues sorts after items that have a
        ' value.
        Dim xV As ItemValue = Nothing, yV As ItemValue = Nothing
        For Each ass As ItemAssociation In x.Assocations
            If ass.ItemValue.ItemProperty Is prop Then
                xV = ass.ItemValue
                Exit For
            End If
        Next ass
        For Each ass As ItemAssociation In y.Assocations
            If ass.ItemValue.ItemProperty Is prop Then
                yV = ass.ItemValue
                Exit For
            End If
        Next ass

        ' Passing the item names lets two items that both lack a value still be ordered, by name.
        Return CompareValues(xV, yV, x.Name, y.Name, Mnoznik, prop.AutoSortValues, prop.Type)
    End Function

    ''' <summary>
    ''' Comparing values for sorting.
    ''' </summary>
    ''' <remarks>If AutoSort=True then compares values from the top level down, otherwise positions of values in their lists.
    ''' Names are compared only when both values are missing. Result is multiplied by Mnoznik.</remarks>
    Public Shared Function CompareValues(ByVal xV As ItemValue, ByVal yV As ItemValue, ByVal XName As String, ByVal YName As String, ByVal Mnoznik As Integer, ByVal AutoSort As Boolean, ByVal PropType As ItemPropertyTypes) As Integer
        ' Missing values: both missing orders by name, and only x missing returns Mnoznik, so with
        ' Mnoznik = 1 an item without a value comes after one with a value. Mnoznik = -1 reverses
        ' every result.
        If xV Is Nothing Then
            If yV Is Nothing Then
                Return String.Compare(XName, YName) * Mnoznik
            Else
                Return Mnoznik
            End If
        End If

        If yV Is Nothing Then
            Return -Mnoznik
        End If

        If xV Is yV Then
            Return 0
        End If

        ' Both paths are sized by GetLevel and filled from the last slot back as the Parent chain
        ' is climbed, so GetLevel must equal the number of values on the chain, the value itself
        ' included.
        Dim xLevel As Integer = xV.GetLevel
        Dim yLevel As Integer = yV.GetLevel

        Dim I As Integer
        If AutoSort Then
            ' Each path lists the values from the top level down to the value itself, so index 0
            ' holds the root ancestor.
            Dim xV_Path(xLevel - 1) As ItemValue
            Dim yV_Path(yLevel - 1) As ItemValue
            Dim xVtemp As ItemValue = xV
            I = xLevel - 1
            While xVtemp IsNot Nothing
                xV_Path(I) = xVtemp
                xVtemp = xVtemp.Parent
                I -= 1
            End While
            xVtemp = yV
            I = yLevel - 1
            While xVtemp IsNot Nothing
                yV_Path(I) = xVtemp
                xVtemp = xVtemp.Parent
                I -= 1
            End While

            I = 0

            ' Paths are compared level by level and the first level that differs decides. Example:
            ' x has path [A, A1] and y has path [A]; level 0 is equal, the loop stops at I = 1
            ' because y has no level 1, and the check below returns Mnoznik, so a parent sorts
            ' before its child.
            While I < xV_Path.GetLength(0) AndAlso I < yV_Path.GetLength(0)
                xV = xV_Path(I)
                yV = yV_Path(I)
                Dim r As Integer
                Select Case PropType
                    Case ItemPropertyTypes.Type_String
                        r = String.Compare(CStr(xV.Value), CStr(yV.Value))
                    Case ItemPropertyTypes.Type_Date
                        r = Date.Compare(xV.ValueData, yV.ValueData)
                    ' Colours are ordered by their integer value, like integers.
                    Case ItemPropertyTypes.Type_Integer, ItemPropertyTypes.Type_Color
                        Dim xVl = xV.ValueInteger
                        Dim yVl = yV.ValueInteger

                        If xVl < yVl Then
                            r = -1
                        ElseIf xVl > yVl Then
                            r = 1
                        Else
                            r = 0
                        End If
                    Case ItemPropertyTypes.Type_Double
                        Dim xVl = xV.ValueDouble
                        Dim yVl = yV.ValueDouble

                        If xVl < yVl Then
                            r = -1
                        ElseIf xVl > yVl Then
                            r = 1
                        Else
                            r = 0
                        End If
                    Case ItemPropertyTypes.Type_Money
                        Dim xVl = xV.ValueMoney
                        Dim yVl = yV.ValueMoney

                        If xVl < yVl Then
                            r = -1
                        ElseIf xVl > yVl Then
                            r = 1
                        Else
                            r = 0
                        End If

                    Case Else
                        Throw New ArgumentException("Internal error: Unknown ItemPropertyTypes: " & PropType.ToString)
                End Select
                ' Equal at this level: the next level down decides.
                If r <> 0 Then Return r * Mnoznik
                ' Equal at this level, so the next level down decides.
                I += 1
            End While
            ' Running out of the x path first makes x the shallower value, so it sorts first; the
            ' y check gives the mirrored case.
            If I >= xV_Path.GetLength(0) Then
                Return -Mnoznik
            ElseIf I >= yV_Path.GetLength(0) Then
                Return Mnoznik
            End If
            Return 0
        Else   'not prop AutoSort -comapring by IndexOf
            ' Positions instead of values: a top-level value is indexed within its property's
            ' ValuesMain list, a child within its parent's Children, giving the value's place in
            ' the tree as a list of indexes.
            Dim xV_Path(xLevel - 1) As Integer
            Dim yV_Path(yLevel - 1) As Integer
            Dim xVtemp As ItemValue = xV
            I = xLevel - 1
            While xVtemp IsNot Nothing
                If xVtemp.Parent Is Nothing Then
                    xV_Path(I) = xVtemp.ItemProperty.ValuesMain.IndexOf(xVtemp)
                Else
                    xV_Path(I) = xVtemp.Parent.Children.IndexOf(xVtemp)
                End If
                xVtemp = xVtemp.Parent
                I -= 1
            End While
            xVtemp = yV
            I = yLevel - 1
            While xVtemp IsNot Nothing
                If xVtemp.Parent Is Nothing Then
                    yV_Path(I) = xVtemp.ItemProperty.ValuesMain.IndexOf(xVtemp)
                Else
                    yV_Path(I) = xVtemp.Parent.Children.IndexOf(xVtemp)
                End If
                xVtemp = xVtemp.Parent
                I -= 1
            End While

            I = 0

            ' Example: positions [2, 0] against [2, 1] are equal at level 0 and differ at level 1,
            ' where 0 < 1 returns -Mnoznik, so the earlier sibling sorts first.
            While I < xV_Path.GetLength(0) AndAlso I < yV_Path.GetLength(0)
                If xV_Path(I) < yV_Path(I) Then
                    Return -Mnoznik
                ElseIf xV_Path(I) > yV_Path(I) Then
                    Return Mnoznik
                End If
                I += 1
            End While
            If I >= xV_Path.GetLength(0) Then
                Return -Mnoznik
            ElseIf I >= yV_Path.GetLength(0) Then
                Return Mnoznik
            End If
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Converting ItemPropertyTypes into string for XML.
    ''' </summary>
    ''' <remarks>Can be: "String", "Date", "Integer", "Colour", "Double", "Money".</remarks>
    Public Shared Function ToStringXML(ByVal t As ItemPropertyTypes) As String
        ' The names are fixed and do not depend on the resources, so stored data reads back the
        ' same under any language; FromStringXML maps each name back to the same type.
        Select Case t
            Case ItemPropertyTypes.Type_String
                Return "String"
            Case ItemPropertyTypes.Type_Date
                Return "Date"
            Case ItemPropertyTypes.Type_Integer
                Return "Integer"
            Case ItemPropertyTypes.Type_Double
                Return "Double"
            Case ItemPropertyTypes.Type_Money
                Return "Money"
            Case ItemPropertyTypes.Type_Color
                Return "Colour"
            Case Else
                Throw New ArgumentException("Unknown ItemPropertyTypes: " & t.ToString)
        End Select
    End Function


    Public Shared Function FromStringXML(ByVal s As String) As ItemPropertyTypes
        ' Only the exact six names are accepted; any other string, including Nothing, throws.
        Select Case s
            Case "String"
                Return ItemPropertyTypes.Type_String
            Case "Date"
                Return ItemPropertyTypes.Type_Date
            Case "Integer"
                Return ItemPropertyTypes.Type_Integer
            Case "Double"
                Return ItemPropertyTypes.Type_Double
            Case "Money"
                Return ItemPropertyTypes.Type_Money
            Case "Colour"
                Return ItemPropertyTypes.Type_Color
            Case Else
                Throw New ArgumentException("Unknown ItemPropertyType: " & s)
        End Select
    End Function

End Class
