' A bindable list of RelativePoint items that relays each item's before and after change events
' through its own OnBeforeChanged and OnAfterChanged events, and raises the same pair when an item
' is inserted or removed. Forwarding handlers are attached on insertion and after loading through
' OnItemsLoaded, and they are detached on removal, so a point reports through this list only while
' it is a member. Replacing an item, clearing the list and AddNew all throw NotSupportedException.
Imports System.ComponentModel


Namespace Shapes
<Serializable()> _
Public Class RelativePointList
    Inherits CydaRio.Util_BindingList(Of RelativePoint)
    Implements System.Runtime.Serialization.ISerializable
    Public Delegate Sub OnBeforeChangedEventHandler(ByVal sender As Object, ByVal arg As System.EventArgs)
    Public Event OnBeforeChanged As OnBeforeChangedEventHandler
    Public Delegate Sub OnAfterChangedEventHandler(ByVal sender As Object, ByVal arg As System.EventArgs)
    Public Event OnAfterChanged As OnAfterChangedEventHandler
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Rebuilds the items from the serialized data through LoadFrom, then reads the "Wersja2" value
    ''' that GetObjectData writes.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.new()
        LoadFrom(info)
        Dim W As Integer = info.GetInt32("Wersja2")
    End Sub
    ''' <summary>
    ''' Subscribes to each loaded item so that its changes are relayed just like those of inserted
    ''' items.
    ''' </summary>
    Protected Overrides Sub OnItemsLoaded()
        For Each o As RelativePoint In Me
            AddHandler o.OnBeforeChanged, AddressOf RaiseBeforeChanged
            AddHandler o.OnAfterChanged, AddressOf RaiseAfterChanged
        Next
    End Sub
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, _
        SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) _
        Implements System.Runtime.Serialization.ISerializable.GetObjectData
        SaveTo(info)
        info.AddValue("Wersja2", 1)
    End Sub
    Public Overridable Function Clone() As RelativePointList
        Clone = New RelativePointList
        CloneTo(Clone)
    End Function
    ''' <summary>
    ''' Uses Add, so ret's InsertItem raises events for each clone and subscribes to it.
    ''' </summary>
    Public Overridable Sub CloneTo(ByVal ret As RelativePointList)
        For Each o As RelativePoint In Me
            ret.Add(o.Clone)
        Next
    End Sub
    Public Sub RaiseBeforeChanged(ByVal sender As Object, ByVal arg As System.EventArgs)
        RaiseEvent OnBeforeChanged(sender, arg)
    End Sub
    Public Sub RaiseAfterChanged(ByVal sender As Object, ByVal arg As System.EventArgs)
        RaiseEvent OnAfterChanged(sender, arg)
    End Sub
    Protected Overrides Sub OnAddingNew(ByVal e As AddingNewEventArgs)
        Throw New NotSupportedException("AddNew")
    End Sub
    ''' <summary>
    ''' Both events carry the removed point as sender, and the handlers are dropped so that point
    ''' stops reporting through this list.
    ''' </summary>
    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Dim o As RelativePoint = Me(index)
        RaiseBeforeChanged(o, New System.EventArgs)
        MyBase.RemoveItem(index)
        RemoveHandler o.OnBeforeChanged, AddressOf RaiseBeforeChanged
        RemoveHandler o.OnAfterChanged, AddressOf RaiseAfterChanged
        RaiseAfterChanged(o, New System.EventArgs)
    End Sub
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As RelativePoint)
        ' Inserting a point that is already present does nothing and raises no events.
        If Me.IndexOf(item) < 0 Then

            RaiseBeforeChanged(item, New System.EventArgs)
            MyBase.InsertItem(index, item)
            AddHandler item.OnBeforeChanged, AddressOf RaiseBeforeChanged
            AddHandler item.OnAfterChanged, AddressOf RaiseAfterChanged
            RaiseAfterChanged(item, New System.EventArgs)
        End If
    End Sub
    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As RelativePoint)
        Throw New NotSupportedException("SetItem")
    End Sub
    Protected Overrides Sub ClearItems()
        Throw New NotSupportedException("ClearItems")
    End Sub

End Class
End Namespace
