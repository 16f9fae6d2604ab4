' Extends ArrayList so that additions, removals and explicit item-change notices raise the
' IBindingList ListChanged event, which lets bound views refresh. The list serializes itself as an
' item count plus one entry per item, keyed by the item's index as a string, and the protected
' constructor rebuilds the list in the same order. Sorting, searching, indexing and AddNew are
' reported as unsupported.
Imports System.ComponentModel
Imports System.Runtime.Serialization

<Serializable()> _
Public Class OurArrayList
    Inherits ArrayList
    Implements IBindingList
    Implements ISerializable

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Entries "0" through Count-1 are added back in index order, so the original order is kept,
    ''' and a stored Count of 0 gives an empty list. MyBase.Add is used, so rebuilding raises no
    ''' ListChanged events.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Dim wersja As Integer = info.GetInt32("Wersja")
        For ix As Integer = 0 To info.GetInt32("Count") - 1
            MyBase.Add(info.GetValue(CStr(ix), GetType(Object)))
        Next
    End Sub
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("Count", Me.Count)
        For ix As Integer = 0 To Me.Count - 1
            ' Each item is stored typed as Object, so it is written with its own runtime type. The
            ' keys are the same index strings that the constructor reads.
            info.AddValue(CStr(ix), Me(ix), GetType(Object))
        Next
        info.AddValue("Wersja", 1)
    End Sub

    Public Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex
        Throw New NotImplementedException("AddIndex")
    End Sub
    Public Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
        Throw New NotImplementedException("AddNew")
    End Function
    ''' <summary>
    ''' AllowEdit, AllowNew and AllowRemove all report False, so bound controls should not offer
    ''' editing, adding or deleting rows themselves.
    ''' </summary>
    ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
        Get
            Return False
        End Get
    End Property
    ReadOnly Property AllowNew() As Boolean Implements System.ComponentModel.IBindingList.AllowNew
        Get
            Return False
        End Get
    End Property
    ReadOnly Property AllowRemove() As Boolean Implements System.ComponentModel.IBindingList.AllowRemove
        Get
            Return False
        End Get
    End Property
    Public Sub ApplySort(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection) Implements System.ComponentModel.IBindingList.ApplySort
        Throw New NotImplementedException("ApplySort")
    End Sub
    Public Function Find(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal key As Object) As Integer Implements System.ComponentModel.IBindingList.Find
        Throw New NotImplementedException("Find")
    End Function
    ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
        Get
            Return False
        End Get
    End Property
    Public Sub RemoveIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.RemoveIndex
        Throw New NotImplementedException("RemoveIndex")
    End Sub
    Public Sub RemoveSort() Implements System.ComponentModel.IBindingList.RemoveSort
        Throw New NotImplementedException("RemoveSort")
    End Sub
    ReadOnly Property SortDirection() As System.ComponentModel.ListSortDirection Implements System.ComponentModel.IBindingList.SortDirection
        Get
            Throw New NotImplementedException("SortDirection")
        End Get
    End Property
    ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
        Get
            Throw New NotImplementedException("SortProperty")
        End Get
    End Property
    ''' <summary>
    ''' Reports True because Add, Remove and OnItemChanged raise ListChanged.
    ''' </summary>
    ReadOnly Property SupportsChangeNotification() As Boolean Implements System.ComponentModel.IBindingList.SupportsChangeNotification
        Get
            Return True
        End Get
    End Property
    ReadOnly Property SupportsSearching() As Boolean Implements System.ComponentModel.IBindingList.SupportsSearching
        Get
            Return False
        End Get
    End Property
    ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
        Get
            Return False
        End Get
    End Property

    Public Event ListChanged As System.ComponentModel.ListChangedEventHandler Implements System.ComponentModel.IBindingList.ListChanged
    ''' <summary>
    ''' Overridable, so a derived list can intercept or extend notifications. The sender is passed
    ''' through unchanged.
    ''' </summary>
    Public Overridable Sub OnListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        RaiseEvent ListChanged(sender, e)
    End Sub
    Public Sub OnItemChanged(ByVal element As Object)
        ' The index comes from IndexOf, so an element that is not in the list is reported with
        ' index -1.
        OnListChanged(Me, New ListChangedEventArgs(System.ComponentModel.ListChangedType.ItemChanged, Me.IndexOf(element)))
    End Sub
    Public Overrides Function Add(ByVal value As Object) As Integer
        ' The event carries the index the base class assigned. For example, adding to a list of 3
        ' items reports index 3.
        Dim ret As Integer = MyBase.Add(value)
        OnListChanged(Me, New ListChangedEventArgs(System.ComponentModel.ListChangedType.ItemAdded, ret))
        Return ret
    End Function
    Public Overrides Sub Remove(ByVal obj As Object)
        ' Only the first occurrence is removed. An object that is not found causes no event and no
        ' exception.
        Dim ix As Integer = MyBase.IndexOf(obj)
        If ix >= 0 Then
            MyBase.RemoveAt(ix)
            ' The index reported is the position the item held before it was removed.
            OnListChanged(Me, New ListChangedEventArgs(System.ComponentModel.ListChangedType.ItemDeleted, ix))
        End If
    End Sub

End Class
