Imports System
Imports System.CodeDom
Imports System.ComponentModel
Imports System.Drawing
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports CydaRio
Imports System.Runtime.CompilerServices
Imports SymeDor.ReportItem

''' <summary>
''' Describes one grouping key of a report section, either an item property or a special item type,
''' and announces each change through the changing and changed events so listeners can react to
''' edits.
''' </summary>
<Serializable()> _
Public Class ReportGroupField
    Implements ISerializable, INotifyPropertyChanging, INotifyPropertyChanged

    Private m_Section As ReportSection
    <Browsable(False)> _
    Public Property Section() As ReportSection
        Get
            Return Me.m_Section
        End Get
        Friend Set(value As ReportSection)
            ' Compares by reference, so assigning a different but equal section still raises both
            ' events, while reassigning the same instance raises nothing.
            If Not (CObj(Me.m_Section) Is CObj(value)) Then
                ' Raised before the field changes, carrying the new value, so handlers can still
                ' see the old value through the property.
                Me.OnPropertyChanging("Section", value)
                m_Section = value
                Me.OnPropertyChanged("Section")
            End If
        End Set
    End Property

    Private m_ItemProperty As ItemProperty
    <Browsable(False)> _
    Public Property ItemProperty() As ItemProperty
        Get
            Return Me.m_ItemProperty
        End Get
        Set(ByVal value As ItemProperty)
            If Not CObj(value) Is CObj(Me.m_ItemProperty) Then
                Me.OnPropertyChanging("ItemProperty", value)
                Me.m_ItemProperty = value
                Me.OnPropertyChanged("ItemProperty")
            End If
        End Set
    End Property

    Private m_SpecialItemType As ReportItem.SpecialItemTypes
    <Browsable(False)> _
    Public Property SpecialItemType() As ReportItem.SpecialItemTypes
        Get
            Return Me.m_SpecialItemType
        End Get
        Set(ByVal value As ReportItem.SpecialItemTypes)
            ' Enum values compare by value, so setting the current value again raises no events.
            If Not value = Me.m_SpecialItemType Then
                Me.OnPropertyChanging("SpecialItemType", value)
                Me.m_SpecialItemType = value
                Me.OnPropertyChanged("SpecialItemType")
            End If
        End Set
    End Property

    Private m_Descending As Boolean
    <PROPCategory("PROP_MainGroup"), PROPDescription("ReportGroupField_Descending_Desc"), PROPName("ReportGroupField_Descending_Name")> _
    Public Property Descending() As Boolean
        Get
            Return Me.m_Descending
        End Get
        Set(ByVal value As Boolean)
            If Not value = Me.m_Descending Then
                Me.OnPropertyChanging("Descending", value)
                Me.m_Descending = value
                Me.OnPropertyChanged("Descending")
            End If
        End Set
    End Property

#Region "INotifyProperty..."

    ''' <summary>
    ''' Declared private, so handlers can only be attached through the INotifyPropertyChanging and
    ''' INotifyPropertyChanged interfaces.
    ''' </summary>
    Private Event PropertyChangingEvent As System.ComponentModel.PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Private Event PropertyChangedEvent As System.ComponentModel.PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub OnPropertyChanging(ByVal propName As String, ByVal newValue As Object)
        ' Wraps the name and the new value in the CydaRio event args, which are passed where the
        ' standard changing args are expected.
        Me.OnPropertyChanging(Me, New CydaRio.PropertyChangingEventArgs(propName, newValue))
    End Sub

    Public Overridable Sub OnPropertyChanging(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangingEventArgs)
        RaiseEvent PropertyChangingEvent(sender, arg)
    End Sub

    Protected Sub OnPropertyChanged(ByVal propName As String)
        Me.OnPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Public Overridable Sub OnPropertyChanged(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent PropertyChangedEvent(sender, arg)
    End Sub

#End Region

    Public Sub New()
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Stream version written as "Wersja"; GetObjectData always writes 2.
        Dim v As Integer = info.GetInt32("Wersja")

        Me.m_Section = DirectCast(info.GetValue("Section", GetType(ReportSection)), ReportSection)
        Me.m_ItemProperty = DirectCast(info.GetValue("ItemProperty", GetType(ItemProperty)), ItemProperty)
        Me.m_Descending = info.GetBoolean("Descending")
        ' Streams older than version 2 have no SpecialItemType entry, so the field keeps its enum
        ' default instead of failing on the missing key.
        If v >= 2 Then Me.m_SpecialItemType = CType(info.GetInt32("SpecialItemType"), ReportItem.SpecialItemTypes)
    End Sub

    ''' <summary>
    ''' Fields are written by key, so their order here does not need to match the reading
    ''' constructor.
    ''' </summary>
    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)>
    Public Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData

        info.AddValue("Section", Me.m_Section, GetType(ReportSection))
        info.AddValue("ItemProperty", Me.m_ItemProperty, GetType(ItemProperty))
        info.AddValue("Descending", Me.m_Descending)
        info.AddValue("SpecialItemType", CInt(Me.m_SpecialItemType))

        info.AddValue("Wersja", 2)
    End Sub

    ''' <summary>
    ''' Falls back to the special item type when no property is set: ItemName gives the localized
    ''' item-name resource text, and every other type gives "?".
    ''' </summary>
    Public Overloads Function ToString() As String
        If Me.ItemProperty IsNot Nothing Then
            Return Me.ItemProperty.ToString()
        Else
            Select Case Me.SpecialItemType
                Case ReportItem.SpecialItemTypes.ItemName
                    Return My.Resources.Item_Name_PROPName
                Case Else

                    Return "?"
            End Select

        End If
    End Function

    ''' <summary>
    ''' Not written by GetObjectData, so it is empty again after deserialization.
    ''' </summary>
    Public LastItemValue As ItemValue

End Class

''' <summary>
''' Holds the group fields of one section and keeps each field's Section pointing at the owning
''' list's section while it is in the list.
''' </summary>
<Serializable()>
Public Class ReportGroupField_List
    Inherits Util_BindingList(Of ReportGroupField)
    Implements ISerializable


    Private m_Section As ReportSection

    Public Sub New(ByVal Section As ReportSection)
        Me.m_Section = Section
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Base list contents are restored first, then this class's own entries.
        MyBase.LoadFrom(info)

        Dim Wersja2 As Integer = info.GetInt32("Wersja2")

        Me.m_Section = DirectCast(info.GetValue("Section", GetType(ReportSection)), ReportSection)
    End Sub

    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
    Overloads Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Me.SaveTo(info)
        info.AddValue("Section", Me.m_Section, GetType(ReportSection))
        info.AddValue("Wersja2", 1)
    End Sub

    ''' <summary>
    ''' Blocks AddNew, so fields can only be added as already built objects.
    ''' </summary>
    Protected Overrides Sub OnAddingNew(ByVal e As System.ComponentModel.AddingNewEventArgs)
        Throw New System.NotSupportedException("AddNew")
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        ' Read before removal because the index no longer refers to this item afterwards.
        Dim item As ReportGroupField = Me.Item(index)
        MyBase.RemoveItem(index)
        ' Detached only after the base removal, so the field still reports its section while
        ' removal notifications run.
        item.Section = Nothing
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ReportGroupField)
        ' Inserting a field already in the list is silently ignored, so the list never holds
        ' duplicates.
        If Me.IndexOf(item) >= 0 Then
            Exit Sub
        End If
        Try
            ' Section is set before the base insert, so listeners see the field already attached.
            item.Section = Me.m_Section
            MyBase.InsertItem(index, item)
        Catch ex As System.Exception
            ' If the base insert or one of its handlers throws, the item may already be in the
            ' list; it is taken out and detached before the exception is rethrown, leaving the
            ' list as it was.
            Dim insertedAt As Integer = Me.IndexOf(item)
            If insertedAt >= 0 Then MyBase.RemoveItem(insertedAt)
            item.Section = Nothing
            Throw
        End Try
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As ReportGroupField)
        ' Replacing by index is refused; callers must remove and insert instead.
        Throw New System.NotSupportedException("SetItem")
    End Sub

    Protected Overrides Sub ClearItems()
        ' Clear is refused, so fields must be removed one at a time through RemoveItem, which
        ' detaches each one.
        Throw New System.NotSupportedException("ClearItems")
    End Sub


End Class
