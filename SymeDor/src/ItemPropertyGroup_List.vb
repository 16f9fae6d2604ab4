' Keeps the ItemPropertyGroups of one Collector and checks every change against that Collector's
' read-only flag. Rows created through AddNew are built already tied to the owning Collector, and
' inserts and removals mark the Collector dirty. Outside a move, removal is refused while the
' group still holds properties, and a removed group loses its Collector link. Clearing and
' in-place replacement are rejected, so every removal goes through the RemoveItem checks.
Option Strict On
Option Explicit On
Option Infer On

''' <summary>
''' List of ItemPropertyGroup objects.
''' </summary>
<Serializable()> _
Public Class ItemPropertyGroup_List
    Inherits CydaRio.Util_BindingList(Of SymeDor.ItemPropertyGroup)

    ''' <summary>
    ''' Gets the Collector that owns this list of ItemPropertyGroups.
    ''' </summary>
    Public ReadOnly Property Collector() As SymeDor.Collector
        Get
            Return m_Collector
        End Get
    End Property
    Private m_Collector As SymeDor.Collector

    ''' <summary>
    ''' Creates a new list.
    ''' </summary>
    ''' <param name="parent">The Collector that owns this list of ItemPropertyGroups.</param>
    Public Sub New(ByVal parent As SymeDor.Collector)
        MyBase.New()
        ' Rejecting Nothing here lets the other members dereference m_Collector without checking
        ' it again.
        If parent Is Nothing Then
            Throw New ArgumentNullException("Parent")
        End If
        Me.m_Collector = parent
    End Sub

    Protected Overrides Sub OnAddingNew(ByVal e As System.ComponentModel.AddingNewEventArgs)
        If Me.Collector.IsReadOnly = True Then
            Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
        End If
        ' The base list adds the object placed in NewObject, so a group created through AddNew
        ' belongs to this Collector from the start.
        e.NewObject = New SymeDor.ItemPropertyGroup(Me.m_Collector)
        MyBase.OnAddingNew(e)
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        If Me.Collector.IsReadOnly = True Then
            Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
        End If
        ' While the base list reports a move in progress, the item is removed without the
        ' emptiness check and keeps its Collector link.
        If Me.IsInMoving = True Then
            MyBase.RemoveItem(index)
        Else
            Dim c As SymeDor.ItemPropertyGroup = Me.Item(index)
            If c.Properties.Count > 0 Then
                Throw New ApplicationException(My.Resources.ItemPropertyGroup_List_CantDelete)
            Else
                MyBase.RemoveItem(index)
                ' The link is cleared only after the base removal has succeeded, so a refused or
                ' failed removal leaves the group attached.
                c.m_Collector = Nothing
            End If
        End If
        Me.m_Collector.Dirty = True
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As SymeDor.ItemPropertyGroup)
        If Me.Collector.IsReadOnly = True Then
            Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
        End If
        MyBase.InsertItem(index, item)
        Me.m_Collector.Dirty = True
    End Sub

    Protected Overrides Sub ClearItems()
        Throw New NotSupportedException("ClearItems")
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As SymeDor.ItemPropertyGroup)
        Throw New NotSupportedException("SetItem")
    End Sub

End Class
