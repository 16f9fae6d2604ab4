' Keeps the ItemValue entries owned either by an ItemProperty or by a parent ItemValue, which
' makes a tree of values. Adding and inserting are refused while the owner's collector is
' read-only. A new value is stamped with the owner's collector, property and parent, then mirrored
' into the property's m_Values list, and into m_ValuesMain when it has no parent, before the
' collector is marked dirty. Removal undoes that mirroring, and outside a move it refuses values
' with children or associations. Moves stay within one property, and clearing or replacing entries
' throws.
Imports System.ComponentModel

<Serializable()> _
Public Class ItemValue_List
    Inherits CydaRio.Util_BindingList(Of ItemValue)

    Private m_PropertyOwner As ItemProperty 'relation to property
    Private m_ItemValueOwner As ItemValue 'relation to ItemValue (for Tree of itemValues)
    ''' <summary>
    ''' True for a property's list of all values, which rejects MoveItem; it stays False for lists
    ''' built with an ItemValue parent. Only one of the two owner fields is ever set, chosen by the
    ''' constructor.
    ''' </summary>
    Private m_PropertyOwner_AllValueList As Boolean
    Public ReadOnly Property myPropertyOwner() As ItemProperty
        Get
            Return m_PropertyOwner
        End Get
    End Property
    Public ReadOnly Property myItemValueOwner() As ItemValue
        Get
            Return m_ItemValueOwner
        End Get
    End Property
    Public ReadOnly Property myPropertyOwner_AllValueList() As Boolean
        Get
            Return m_PropertyOwner_AllValueList
        End Get
    End Property

    ''' <summary>
    ''' Builds a list owned by a property; a missing owner throws at once, so later code can rely on
    ''' exactly one owner.
    ''' </summary>
    Public Sub New(ByVal parent As ItemProperty, ByVal AllValueList As Boolean)
        If parent Is Nothing Then Throw New ArgumentNullException("Parent")
        m_PropertyOwner = parent
        m_PropertyOwner_AllValueList = AllValueList
    End Sub
    ''' <summary>
    ''' Builds the child list of a value in a tree; the property is reached later through the
    ''' parent's m_ItemProperty.
    ''' </summary>
    Public Sub New(ByVal parent As ItemValue)
        If parent Is Nothing Then Throw New ArgumentNullException("Parent")
        m_ItemValueOwner = parent
    End Sub

    ''' <summary>
    ''' Supplies the object for AddNew: a top-level value with no parent, or a child of the owner
    ''' value when the property allows trees.
    ''' </summary>
    Protected Overrides Sub OnAddingNew(ByVal e As System.ComponentModel.AddingNewEventArgs)
        'check
        If Not m_ItemValueOwner Is Nothing Then
            If m_ItemValueOwner.m_Collector.IsReadOnly Then
                Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
            End If
        End If
        If Not m_PropertyOwner Is Nothing Then
            ' A property-owned list reaches the read-only flag through the property's group
            ' collector.
            If m_PropertyOwner.m_Group.m_Collector.IsReadOnly Then
                Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
            End If
        End If

        'create
        If m_ItemValueOwner Is Nothing Then
            e.NewObject = New ItemValue(m_PropertyOwner, Nothing)
        Else
            If Not m_ItemValueOwner.ItemProperty.ValueCanUsedTree() Then Throw New ApplicationException("For this type of property can't used tree for values!")
            e.NewObject = New ItemValue(m_ItemValueOwner.m_ItemProperty, m_ItemValueOwner)
        End If

        MyBase.OnAddingNew(e)
    End Sub

    ''' <summary>
    ''' Links the item to its owner before the base insert, then mirrors it into the property's
    ''' lists unless the base list is in a move.
    ''' </summary>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ItemValue)

        'check
        If Not m_ItemValueOwner Is Nothing Then
            If m_ItemValueOwner.m_Collector.IsReadOnly Then
                Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
            End If
        End If
        If Not m_PropertyOwner Is Nothing Then
            If m_PropertyOwner.m_Group.m_Collector.IsReadOnly Then
                Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
            End If
        End If

        'add
        If m_ItemValueOwner Is Nothing Then
            item.m_Collector = m_PropertyOwner.Collector
            item.m_ItemProperty = m_PropertyOwner
        Else
            If Not m_ItemValueOwner.ItemProperty.ValueCanUsedTree() Then Throw New ApplicationException("For this type of property can't used tree for values!")
            item.m_Collector = m_ItemValueOwner.Collector
            item.m_ItemProperty = m_ItemValueOwner.m_ItemProperty
            item.m_Parent = m_ItemValueOwner
        End If
        ' Linking first means the base insert sees an item that already knows its collector,
        ' property and parent.
        MyBase.InsertItem(index, item)
        If m_ItemValueOwner Is Nothing Then
            ' During a move the value is already mirrored, so only the dirty flag is set.
            If Not IsInMoving Then
                ' The IndexOf checks keep each value at most once in the mirror lists. Example:
                ' inserting a new top-level value adds it to both m_ValuesMain and m_Values, while
                ' a value that has a Parent goes only into m_Values.
                If item.Parent Is Nothing AndAlso m_PropertyOwner.m_ValuesMain.IndexOf(item) < 0 Then m_PropertyOwner.m_ValuesMain.Add(item)
                If m_PropertyOwner.m_Values.IndexOf(item) < 0 Then m_PropertyOwner.m_Values.Add(item)
            End If

            m_PropertyOwner.Collector.Dirty = True
        Else
            If Not IsInMoving Then
                ' Child values go only into the property's flat m_Values list, never into
                ' m_ValuesMain.
                If m_ItemValueOwner.m_ItemProperty.m_Values.IndexOf(item) < 0 Then m_ItemValueOwner.m_ItemProperty.m_Values.Add(item)
            End If
            m_ItemValueOwner.m_ItemProperty.Collector.Dirty = True
        End If
    End Sub

    ''' <summary>
    ''' Runs the same read-only checks, then deletes and unlinks the value at index.
    ''' </summary>
    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        If Not m_ItemValueOwner Is Nothing Then
            If m_ItemValueOwner.m_Collector.IsReadOnly Then
                Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
            End If
        End If
        If Not m_PropertyOwner Is Nothing Then
            If m_PropertyOwner.m_Group.m_Collector.IsReadOnly Then
                Throw New ApplicationException(My.Resources.Collector_IsReadOnly)
            End If
        End If

        'delete
        Dim val As ItemValue = Me(index)

        ' These checks run only on a real delete. A value with children or associations cannot be
        ' removed, and a value that is the property's default clears that default.
        If Not IsInMoving Then
            If val.Children.Count > 0 Then Throw New ApplicationException(My.Resources.ItemValue_List_Delete1)
            If val.Assocations.Count > 0 Then Throw New ApplicationException(My.Resources.ItemValue_List_Delete2)
            If Not val.m_ItemProperty Is Nothing AndAlso val.m_ItemProperty.m_DefaultValue Is val Then val.m_ItemProperty.m_DefaultValue = Nothing
        End If

        MyBase.RemoveItem(index)
        If m_ItemValueOwner Is Nothing Then
            If Not IsInMoving Then
                m_PropertyOwner.m_Values.Remove(val)
                m_PropertyOwner.m_ValuesMain.Remove(val)
            End If
            m_PropertyOwner.Collector.Dirty = True
        Else
            If Not IsInMoving Then
                ' Detaches the value from the parent's Children and from the property's flat list.
                m_ItemValueOwner.Children.Remove(val)
                m_ItemValueOwner.m_ItemProperty.m_Values.Remove(val)
            End If
            m_ItemValueOwner.m_ItemProperty.Collector.Dirty = True
        End If
        ' The parent link is cleared even during a move; inserting into a child list sets it
        ' again.
        val.m_Parent = Nothing
    End Sub


    Public Overrides Function MoveItem(ByVal oldIndex As Integer, ByVal InsertBeforeIndex As Integer, Optional ByVal NewList As CydaRio.Util_BindingList(Of ItemValue) = Nothing) As ItemValue
        ' A property's list of all values is a flat mirror, so reordering it directly is refused.
        If m_PropertyOwner_AllValueList Then Throw New ApplicationException("Can't call MoveItem on AllValue-List")
        If Not NewList Is Nothing Then
            ' NewList must be an ItemValue_List; any other list type fails this conversion.
            Dim list As ItemValue_List = NewList
            Dim propOwn As ItemProperty

            If Not m_PropertyOwner Is Nothing Then
                propOwn = m_PropertyOwner
            Else
                propOwn = m_ItemValueOwner.m_ItemProperty
            End If

            Dim listPropOwn As ItemProperty
            If Not list.m_PropertyOwner Is Nothing Then
                listPropOwn = list.m_PropertyOwner
            Else
                listPropOwn = list.m_ItemValueOwner.m_ItemProperty
            End If

            ' Both lists resolve to their property, through the parent value when needed. Example:
            ' moving a child value into the top-level list of the same property passes, while
            ' moving into another property's list throws.
            If Not propOwn Is listPropOwn Then Throw New ApplicationException("Can't move to other property")
        End If

        Return MyBase.MoveItem(oldIndex, InsertBeforeIndex, NewList)
    End Function


    ''' <summary>
    ''' Clearing would bypass RemoveItem's checks and unlinking, so it is refused.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        Throw New NotSupportedException("ClearItems")
    End Sub
    ''' <summary>
    ''' Replacing an entry is refused for the same reason; use remove and insert instead.
    ''' </summary>
    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As SymeDor.ItemValue)
        Throw New NotSupportedException("SetItem")
    End Sub
End Class
