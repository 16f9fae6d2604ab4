' Keeps the nodes of one Route in a bindable list and keeps each node's Route back-reference in
' step with membership: inserting a node sets it, and removing a node clears it. Replacing an item
' and AddNew are refused. The list serializes together with its owning Route and a version entry.
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports CydaRio

<Serializable> Public Class RouteNode_List
    Inherits Util_BindingList(Of RouteNode)
    Implements ISerializable

    Private m_Route As Route
    Public ReadOnly Property Route() As Route
        Get
            Return m_Route
        End Get
    End Property
    ''' <summary>
    ''' The owning Route is fixed here and is stamped onto every node inserted later.
    ''' </summary>
    Friend Sub New(ByVal r As Route)
        m_Route = r
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        LoadFrom(info)
        ' The version value is discarded, but GetInt32 still throws if the entry is missing.
        info.GetInt32("Wersja2")
        m_Route = CType(info.GetValue("Route", GetType(Route)), Route)
    End Sub

    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        SaveTo(info)
        info.AddValue("Route", m_Route, GetType(Route))
        info.AddValue("Wersja2", 1)
    End Sub

    Protected Overrides Sub OnAddingNew(ByVal e As System.ComponentModel.AddingNewEventArgs)
        Throw New NotSupportedException("AddNew")
    End Sub
    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        ' The node is fetched before removal because the index no longer refers to it afterwards.
        Dim Ttmp As RouteNode = MyBase.Item(index)
        MyBase.RemoveItem(index)
        Ttmp.Route = Nothing
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As RouteNode)
        ' A node already in the list is silently skipped, so each node appears at most once.
        If MyBase.IndexOf(item) >= 0 Then Return
        MyBase.InsertItem(index, item)
        ' The back-reference is set only after the base insert has succeeded.
        item.Route = m_Route
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As RouteNode)
        Throw New NotSupportedException("SetItem")
    End Sub
    Protected Overrides Sub ClearItems()
        Do While MyBase.Count > 0
            MyBase.Item(0).Route = Nothing
        Loop

    End Sub

End Class
