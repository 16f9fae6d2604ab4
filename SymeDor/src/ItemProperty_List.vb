' Holds the ItemProperties of one ItemPropertyGroup and checks changes against the read-only flag
' of that group's Collector. Inserting an item points it at this group. Outside a move, removal is
' refused while the property has values or is found among report section items. Once it is
' removed, the Collector's ShowProperty entries and the report bindings that point to it are
' dropped, and the property is detached from the group. Clearing and in-place replacement are
' rejected, so every removal takes this path.
Option Strict On
Option Explicit On
Option Infer On
''' <summary>
''' List of ItemProperty objects.
''' </summary>
<Serializable()> _
Public Class ItemProperty_List
    Inherits CydaRio.Util_BindingList(Of SymeDor.ItemProperty)

    ''' <summary>
    ''' Gets the ItemPropertyGroup that owns this list of ItemProperties.
    ''' </summary>
    Public ReadOnly Property Group() As SymeDor.ItemPropertyGroup
        Get
            Return m_Group
        End Get
    End Property
    Private m_Group As SymeDor.ItemPropertyGroup

    ''' <summary>
    ''' Creates a new list.
    ''' </summary>
    ''' <param name="parent">The ItemPropertyGroup that owns this list of ItemProperties.</param>
    Public Sub New(ByVal parent As SymeDor.ItemPropertyGroup)
        MyBase.New()
        If parent Is Nothing Then
            Throw New ArgumentNullException("Parent")
        End If
        Me.m_Group = parent
    End Sub

    Protected Overrides Sub OnAddingNew(ByVal e As System.ComponentModel.AddingNewEventArgs)
        If Me.m_Group IsNot Nothing Then
            If Me.m_Group.Collector.IsReadOnly = True Then
                Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
            End If
        End If

        ' The base list adds the object placed in NewObject, so a property created through AddNew
        ' is built for this group.
        e.NewObject = New SymeDor.ItemProperty(Me.m_Group)
        MyBase.OnAddingNew(e)
        If Me.m_Group IsNot Nothing Then
            m_Group.Collector.Dirty = True
        End If
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)

        If Me.m_Group IsNot Nothing Then
            If Me.m_Group.Collector.IsReadOnly = True Then
                Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
            End If
        End If
        ' The item is read before the base removal, since afterwards index no longer refers to it.
        Dim v As SymeDor.ItemProperty = Me.Item(index)
        If Me.IsInMoving = False Then
            ' Both refusals happen before MyBase.RemoveItem, so a refused removal leaves the list
            ' and all references unchanged.
            If v.Values.Count > 0 Then
                Throw New ApplicationException(My.Resources.ItemProperty_List_CantDelete)
            End If
            If Me.m_Group IsNot Nothing Then
                For Each report As SymeDor.Report In Me.m_Group.Collector.Reports
                    For Each section As SymeDor.ReportSection In report.Sections
                        For Each reportItem As SymeDor.ReportItem In section.Items
                            If reportItem Is v Then
                                Throw New ApplicationException(My.Resources.ItemProperty_List_CantDelete2)
                            End If
                        Next
                    Next
                Next
            End If
        End If
        MyBase.RemoveItem(index)
        If Me.m_Group IsNot Nothing Then
            m_Group.Collector.Dirty = True
        End If
        If Me.IsInMoving = False Then
            If Me.Group IsNot Nothing Then
                Dim removedShowProperties As New System.Collections.Generic.List(Of SymeDor.ShowProperty)
                ' Matches are gathered first and removed afterwards, so ShowProperties is not
                ' changed while it is being enumerated.
                For Each showProperty As SymeDor.ShowProperty In m_Group.Collector.ShowProperties
                    If showProperty.ItemProperty Is v Then
                        removedShowProperties.Add(showProperty)
                    End If
                Next
                For Each showProperty As SymeDor.ShowProperty In removedShowProperties
                    m_Group.Collector.ShowProperties.Remove(showProperty)
                Next
                ' Cleared only outside a move; a property that is being moved keeps its group.
                v.m_Group = Nothing
            End If

            If (Me.Group IsNot Nothing) AndAlso (Me.Group.Collector IsNot Nothing) Then
                For Each report As SymeDor.Report In Me.Group.Collector.Reports
                    ' Walking backwards keeps the indexes of the bindings not yet visited valid as
                    ' entries are removed.
                    For i As Integer = report.Bindings.Count - 1 To 0 Step -1
                        If report.Bindings.Item(i).ItemProperty Is v Then
                            report.Bindings.RemoveAt(i)
                        End If
                    Next
                Next
            End If
        End If

    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As SymeDor.ItemProperty)
        If Me.m_Group IsNot Nothing Then
            If Me.m_Group.Collector.IsReadOnly = True Then
                Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
            End If
        End If

        MyBase.InsertItem(index, item)
        ' Every inserted property, including one re-added during a move, is pointed at this list's
        ' group.
        item.m_Group = m_Group
    End Sub

    Protected Overrides Sub ClearItems()
        Throw New NotSupportedException("ClearItems")
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As SymeDor.ItemProperty)
        Throw New NotSupportedException("SetItem")
    End Sub

End Class
