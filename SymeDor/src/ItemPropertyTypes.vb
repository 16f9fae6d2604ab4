' Lists the value types an item property can take; the type converter attribute supplies their
' display names.
Imports System.ComponentModel

<TypeConverter(GetType(ItemPropertyTypes_Converter))> _
Public Enum ItemPropertyTypes As Integer
    Type_String = 0
    Type_Date = 1
    Type_Integer = 2
    Type_Double = 3
    Type_Money = 4
    Type_Color = 100
End Enum
