' Holds the collections bound to a collector: shown properties with column widths, a
' pipe-separated encoding of selected property values, item associations and items. All three
' lists refuse SetItem and ClearItems, so their work happens in InsertItem and RemoveItem, which
' check the owner or read-only state and mark the collector dirty. An association sits in both its
' item's list and its value's list; removing it from one also removes it from the other. Removing
' an item first removes all its associations and then deletes its folder on disk.
#Region "Imports"
Imports System.IO
Imports System.Text
Imports System.Collections.Generic
Imports System.ComponentModel
Imports CydaRio
#End Region
#Region "ShowProperty"
''' <summary>
''' Ordered list of the properties a collector shows; insertions, removals and moves stay within one
''' collector.
''' </summary>
<Serializable()> _
Public Class ShowProperty_List
  Inherits Util_BindingList(Of ShowProperty)

  Private Collector As Collector
  Friend Sub New(ByVal col As Collector)
    If (col Is Nothing) Then Throw New ArgumentNullException("Collector")
    Me.Collector = col
  End Sub
  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ShowProperty)
    ' Reference check: a ShowProperty built for another collector is rejected.
    If (Collector IsNot item.Collector) Then Throw New ArgumentException("Item from different Collector!")
    MyBase.InsertItem(index, item)
    Collector.Dirty = True
  End Sub

  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    MyBase.RemoveItem(index)
    Collector.Dirty = True
  End Sub
  Public Overrides Function MoveItem(ByVal oldIndex As Integer, ByVal InsertBeforeIndex As Integer, Optional ByVal NewList As Util_BindingList(Of ShowProperty) = Nothing) As ShowProperty
    ' Moving is allowed only inside this list; any target list is rejected.
    If (NewList IsNot Nothing) Then Throw New ApplicationException("Can't move to different list!")
    Return MyBase.MoveItem(oldIndex, InsertBeforeIndex, NewList)
  End Function

  Protected Overrides Sub OnAddingNew(ByVal e As System.ComponentModel.AddingNewEventArgs)
    Throw New NotSupportedException("OnAddingNew")
  End Sub
  Protected Overrides Sub ClearItems()
    Throw New NotSupportedException("ClearItems")
  End Sub
  Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As ShowProperty)
    Throw New NotSupportedException("SetItem")
  End Sub

End Class

''' <summary>
''' Pairs an item property with a display width and reports width changes to the owning collector.
''' </summary>
<Serializable()> _
Public Class ShowProperty
  Public ReadOnly Collector As Collector
  Public ReadOnly ItemProperty As ItemProperty
  Public Property Width() As Integer
    Get
      ' An unset width (0) reads as 100; setting 100 then stores it and marks dirty although the
      ' visible width stays the same.
      If (m_Width = 0) Then Return 100 Else Return m_Width
    End Get
    Set(ByVal value As Integer)
      If (value <> m_Width) Then
        m_Width = value
        UstawDirty()
      End If
    End Set
  End Property
  Private m_Width As Integer
  Public Sub New(ByVal col As Collector, ByVal prop As ItemProperty)
    If (prop Is Nothing) Then Throw New ArgumentNullException("Prop")
    ' The collector may be Nothing; then UstawDirty and InformujOZmianiach do nothing.
    Me.Collector = col
    Me.ItemProperty = prop
  End Sub
  Public Overrides Function ToString() As String
    Return ItemProperty.ToString
  End Function

  Public Sub UstawDirty()
    If (Collector IsNot Nothing) Then Collector.Dirty = True : InformujOZmianiach()
  End Sub
  Public Sub InformujOZmianiach()
    ' Raises an item-changed notice through the collector's ShowProperties list so bound views
    ' refresh this entry.
    If (Collector IsNot Nothing) Then Collector.ShowProperties.OnItemChanged(Me)
  End Sub
End Class
#End Region
Public Class ItemValuesSelected
  Public Prop As ItemProperty
  Public Values As New List(Of ItemValue)
  Friend Count As Integer
  ''' <summary>
  ''' Writes one "name:value" entry per selected value, joined by "|", e.g. Color with Red and Blue
  ''' plus Size with L gives "Color:Red|Color:Blue|Size:L"; Nothing values are skipped.
  ''' </summary>
  Public Shared Function ToUrlString(ByVal l As List(Of ItemValuesSelected), ByVal col As Collector) As String
    Dim sb As New StringBuilder
    Dim c As Boolean = True
    For Each ips As ItemValuesSelected In l
      If (ips.Values.Count > 0) Then
        For Each Value As ItemValue In ips.Values
          If (Value Is Nothing) Then Continue For
          ' The flag puts a separator before every entry except the first written.
          If (c) Then c = False Else sb.Append("|")
          sb.Append(ips.Prop.Name)
          sb.Append(":")
          sb.Append(Value.ToString)
        Next
      End If
    Next
    Return sb.ToString
  End Function
  Public Shared Function FromUrlString(ByVal s As String, ByVal col As Collector) As List(Of ItemValuesSelected)
    Dim List1 As New List(Of ItemValuesSelected)
    If (Not String.IsNullOrEmpty(s)) Then
      ' Empty entries are dropped; each entry is split at its first colon, so a value may itself
      ' contain colons.
      For Each ss As String In s.Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries)
        s = ss
        Dim P, V As String
        Dim j As Integer = s.IndexOf(":")
        If (j < 0) Then
          P = s
          ' With no colon, V is Nothing, which VB string comparison treats like "", so it can
          ' match a value whose text is empty.
          V = Nothing
        Else
          P = s.Substring(0, j)
          V = s.Substring(j + 1)
        End If

        Dim prop As ItemProperty = Nothing
        ' Searches every property group; the first property with a matching name wins, and unknown
        ' names are skipped.
        For Each pg As ItemPropertyGroup In col.ItemPropertyGroups
          For Each p1 As ItemProperty In pg.Properties
            If (p1.Name = P) Then prop = p1 : Exit For
          Next
          If (prop IsNot Nothing) Then Exit For
        Next
        If (prop IsNot Nothing) Then
          Dim Value As ItemValue = Nothing
          For Each v1 As ItemValue In prop.Values
            ' If no value matches, Value stays Nothing and is still added; ToUrlString skips such
            ' entries later.
            If (v1.ToString = V) Then Value = v1 : Exit For
          Next

          Dim ips As ItemValuesSelected = Nothing
          ' Entries with the same property merge into one ItemValuesSelected.
          For Each ips1 As ItemValuesSelected In List1
            If (ips1.Prop Is prop) Then ips = ips1 : Exit For
          Next
          If (ips Is Nothing) Then
            ips = New ItemValuesSelected
            ips.Prop = prop
            List1.Add(ips)
          End If
          ips.Values.Add(Value)
        End If
      Next
    End If
    ' Returns Nothing rather than an empty list when nothing matched, so callers must check for
    ' Nothing.
    If (List1.Count = 0) Then Return Nothing Else Return List1
  End Function
End Class
''' <summary>
''' Association list owned by either an Item or an ItemValue, depending on which constructor was
''' used; the other owner stays Nothing.
''' </summary>
<Serializable()> _
Public Class ItemAssociation_List
  Inherits BindingList(Of ItemAssociation)
  Private m_Item As Item
  Private m_ItemValue As ItemValue
  Public ReadOnly Property ItemOwner() As Item
    Get
      Return m_Item
    End Get
  End Property

  Public ReadOnly Property ItemValueOwner() As ItemValue
    Get
      Return m_ItemValue
    End Get
  End Property

  Public Sub New(ByVal parent As Item)
    If (parent Is Nothing) Then Throw New ArgumentNullException("Parent")
    m_Item = parent
  End Sub
  Public Sub New(ByVal parent As ItemValue)
    If (parent Is Nothing) Then Throw New ArgumentNullException("Parent")
    m_ItemValue = parent
  End Sub
  Friend Sub OnItemChanged(ByVal Item As ItemAssociation)
    ' IndexOf returns -1 for an association not in this list.
    OnListChanged(New ListChangedEventArgs(ListChangedType.ItemChanged, IndexOf(Item)))
  End Sub



  Protected Overrides Sub OnAddingNew(ByVal e As System.ComponentModel.AddingNewEventArgs)
    Throw New NotSupportedException()
  End Sub

  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    ' The read-only check applies to whichever owner this list has.
    If (m_Item IsNot Nothing) Then If (m_Item.Collector.IsReadOnly) Then Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
    If (m_ItemValue IsNot Nothing) Then If (m_ItemValue.Collector.IsReadOnly) Then Throw New ApplicationException(My.Resources.Collector_IsReadOnly)

    Dim v As ItemAssociation = Me(index)
    MyBase.RemoveItem(index)
    ' Removing from the counterpart lists also targets this list; Remove finds nothing there and
    ' returns without recursing.
    If (v.Item IsNot Nothing) Then v.Item.Assocations.Remove(v) : v.Item.Collector.Dirty = True
    If (v.ItemValue IsNot Nothing) Then
      v.ItemValue.Assocations.Remove(v) : v.ItemValue.Collector.Dirty = True
      ' With AutoDeleteValues, a value left without associations is removed from its property's
      ' top-level values or its parent's children.
      If (v.ItemValue.Assocations.Count = 0 AndAlso v.ItemValue.ItemProperty.AutoDeleteValues) Then
        If (v.ItemValue.Parent Is Nothing) Then
          v.ItemValue.ItemProperty.ValuesMain.Remove(v.ItemValue)
        Else
          v.ItemValue.Parent.Children.Remove(v.ItemValue)
        End If
      End If
    End If
  End Sub
  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ItemAssociation)
    If (m_Item IsNot Nothing) Then If (m_Item.Collector.IsReadOnly) Then Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
    If (m_ItemValue IsNot Nothing) Then If (m_ItemValue.Collector.IsReadOnly) Then Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
    ' Rejects the same instance twice and any second association joining the same item and value.
    If (IndexOf(item) >= 0) Then Throw New ApplicationException("Internal error: Accesociation can't be added to list twice!")

    Dim it As ItemAssociation = item
    For Each ItX As ItemAssociation In Me
      If (ItX IsNot it) Then
        If (ItX.Item Is it.Item AndAlso ItX.ItemValue Is it.ItemValue) Then
          Throw New ApplicationException("Value can be only one time connected with item!")
        End If
      End If
    Next
    ' Only this list is updated; the counterpart list must receive the association separately.
    MyBase.InsertItem(index, item)
    If (m_Item IsNot Nothing) Then m_Item.Collector.Dirty = True
    If (m_ItemValue IsNot Nothing) Then m_ItemValue.Collector.Dirty = True
  End Sub

  Protected Overrides Sub ClearItems()
    Throw New NotSupportedException("ClearItems")
  End Sub
  Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As ItemAssociation)
    Throw New NotSupportedException("SetItem")
  End Sub
End Class

''' <summary>
''' Items of one collector; inserts and removals are blocked when it is read-only and mark it dirty.
''' </summary>
<Serializable()> _
Public Class Item_List
  Inherits BindingList(Of Item)
  Private m_Collector As Collector
  Public ReadOnly Property Collector() As Collector
    Get
      Return m_Collector
    End Get
  End Property

  Public Sub New(ByVal parent As Collector)
    If (parent Is Nothing) Then Throw New ArgumentNullException("Parent")
    m_Collector = parent
  End Sub

  Friend Sub OnItemChanged(ByVal Item As Item)
    OnListChanged(New ListChangedEventArgs(ListChangedType.ItemChanged, IndexOf(Item)))
  End Sub
  Protected Overrides Sub OnAddingNew(ByVal e As System.ComponentModel.AddingNewEventArgs)
    If (m_Collector.IsReadOnly) Then Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
    ' The new item is bound to this collector, so InsertItem's owner check passes.
    e.NewObject = New Item(m_Collector)
    MyBase.OnAddingNew(e)
  End Sub

  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    If (m_Collector.IsReadOnly) Then Throw New ApplicationException(My.Resources.Collector_IsReadOnly)

    Dim it As Item = Me(index)
    ' Removes from the front until empty; each removal also clears the value side and may
    ' auto-delete values.
    While (it.Assocations.Count > 0)
      it.Assocations.RemoveAt(0)
    End While
    MyBase.RemoveItem(index)
    m_Collector.Dirty = True
    ' Deletes the files directly inside the item's folder, then the folder; any failure, such as a
    ' nested folder, is swallowed, so the item stays removed.
    Try
      Dim Dir As String = it.SubDir_FullPath
      If (Directory.Exists(Dir)) Then
        For Each f As String In Directory.GetFiles(Dir)
          File.Delete(f)
        Next
        Directory.Delete(Dir)
      End If
    Catch ex As Exception
      ' Ignorujemy
    End Try
  End Sub

  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Item)
    If (m_Collector.IsReadOnly) Then Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
    ' Items created for a different collector are rejected by reference comparison.
    If (item.Collector IsNot Me.Collector) Then Throw New ArgumentException("Item from other Collector list!")
    MyBase.InsertItem(index, item)
    m_Collector.Dirty = True
  End Sub

  Protected Overrides Sub ClearItems()
    Throw New NotSupportedException("ClearItems")
  End Sub

  Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As Item)
    Throw New NotSupportedException("SetItem")
  End Sub
End Class
