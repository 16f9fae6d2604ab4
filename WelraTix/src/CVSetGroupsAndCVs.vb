' Keeps a four-level tree of CV definitions: CVSet_List holds CVSets for a DccEngine, a
' CVSetGroup_List holds named CVSetGroup objects for one CVSet, each group's CVSetCV_List holds
' numbered CVSetCV entries, and each CV's CVSetCVValue_List holds value descriptions. Each list's
' InsertItem sets the item's m_Lista back-link and its RemoveItem clears it, while the Lista
' setters move an item by calling Remove on the old list and Add on the new one, so both sides
' stay in step. Any property change calls UstawDirty, which climbs from value to CV to group to
' the owning CVSet, and each item also reports itself through its list's OnItemChanged; at the
' top, CVSet_List.UstawDirty sets the engine's Dirty flag. Items that are in no list mark nothing,
' so objects built in Clone or XMLLoad stay silent until they are added. Each level has an
' XMLSave/XMLLoad pair plus ISerializable members that store the back-links alongside the data.
Imports System.Reflection
Imports System.Xml
Imports System.Math
Imports CydaRio

''' <summary>collection of CVSets</summary>
''' <remarks>Only greteded by DccEngine; can be accessed as DccEngine.CVSets</remarks>
<Serializable()> Public Class CVSet_List
    Inherits Util_BindingList2(Of CVSet)

    ''' <summary>DCC Engine</summary>
    Private ReadOnly m_Engine As DccEngine
    ''' <summary>
    ''' Nothing when the list was built with the public parameterless constructor; then RemoveItem
    ''' skips the train check, SetItem skips redirecting trains and UstawDirty does nothing.
    ''' </summary>
    Public ReadOnly Property Engine() As DccEngine
        Get
            Return Me.m_Engine
        End Get
    End Property
    ' ------------------------------------------------------------------------
    '             N E W
    ' ========================================================================
    Public Sub New()
        MyBase.New()
    End Sub '    ================================================================

    Friend Sub New(ByVal Engine As DccEngine)
        MyBase.New()
        Me.m_Engine = Engine
    End Sub '    ================================================================

    ' ------------------------------------------------------------------------
    '             S E R I A L I Z A T I O N
    ' ========================================================================
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Base list contents are restored first, then the engine link that GetObjectData wrote
        ' under the "Engine" key.
        MyBase.New(info, context)

        Dim Version As Integer = info.GetInt32("Wersja2")

        Me.m_Engine = CType(info.GetValue("Engine", GetType(DccEngine)), DccEngine)
    End Sub '  ========================================================

    ''' <summary>
    ''' Writes the base data first, then the engine link and the "Wersja2" number; the
    ''' deserialization constructor reads back the same keys.
    ''' </summary>
    <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)

        info.AddValue("Engine", Me.m_Engine)       '           Wersja 1

        info.AddValue("Wersja2", 1)
    End Sub '  =========================================================

    ' ------------------------------------------------------------------------
    '             A D D I N G   N E W   C V S E T
    ' ========================================================================
    Protected Overrides Sub OnAddingNew(ByVal ee As System.ComponentModel.AddingNewEventArgs)
        ' The new CVSet is placed in the event arguments before the base runs, and InsertItem
        ' later gives it a default name if its Nazwa is empty.
        ee.NewObject = New CVSet()
        MyBase.OnAddingNew(ee)
    End Sub '    =================================================================

    ' ------------------------------------------------------------------------
    '             R E M O V I N G
    ' ========================================================================
    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        ' The item is fetched before the base removal so its back-link and its use by trains can
        ' still be checked.
        Dim Item As CVSet = Me(index)

        ' Refuses an item whose back-link names a different list; an item with no back-link at all
        ' is let through.
        If Not Item.m_Lista Is Nothing And Not Item.m_Lista Is Me Then
            Throw New ApplicationException(String.Format("CVSet '{0}' isn't in this list!", Item.ToString))
        End If

        ' While IsInMoving is set the train check is skipped; otherwise removal fails on the first
        ' Train whose CVSet is this item, and the resource message names that train, leaving the
        ' list unchanged.
        If Not Me.IsInMoving Then
            If Not Me.Engine Is Nothing Then
                For Each Loc As Train In Me.Engine.Trains
                    If Loc.CVSet Is Item Then
                        Throw New ApplicationException(String.Format(My.Resources.CVSet_List_SetUsedInLoc, Loc.Name))
                    End If
                Next
            End If
        End If
        MyBase.RemoveItem(index)

        ' The back-link is kept while IsInMoving and cleared otherwise, so after a normal removal
        ' the set no longer counts as being in any list.
        If Not Me.IsInMoving Then Item.m_Lista = Nothing
        ' UstawDirty runs on every removal, moving or not.
        Me.UstawDirty()
    End Sub '    =================================================================

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As CVSet)
        ' A set that already belongs to a list is refused, so a set is never held by two lists at
        ' once.
        If Not item.Lista Is Nothing Then
            Throw New ApplicationException("Item in other list!")
        End If

        ' Unnamed sets get the first free default name: the resource text alone, then the text
        ' with 2, 3 and so on appended. If the base name and the base name followed by 2 are
        ' already used, the set receives the base name followed by 3.
        If item.Nazwa Is Nothing OrElse item.Nazwa.Length = 0 Then
            Dim basename As String = My.Resources.CVSet_DefaultName
            Dim newname As String
            Dim ok As Boolean
            For i As Integer = 1 To Integer.MaxValue
                If i = 1 Then
                    newname = basename
                Else
                    newname = basename & CStr(i)
                End If

                ok = True
                For Each t As CVSet In Me
                    If newname = t.Nazwa Then ok = False : Exit For
                Next
                If ok Then Exit For
            Next
            item.Nazwa = newname
        End If

        ' The back-link is set only after the base insert succeeds, so a failed insert leaves the
        ' item unlinked.
        MyBase.InsertItem(index, item)
        item.m_Lista = Me
        Me.UstawDirty()
    End Sub '    =================================================================


    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As CVSet)
        ' Same rule as InsertItem: the replacement must not belong to any list, or the slot stays
        ' unchanged.
        If Not item.Lista Is Nothing Then
            Throw New ApplicationException("Item in other list!")
        End If
        Dim stary As CVSet = Me(index)

        ' The old set is unlinked and the new one linked only after the base replacement succeeds.
        MyBase.SetItem(index, item)
        stary.m_Lista = Nothing
        item.m_Lista = Me

        ' Every Train of the engine that used the replaced set is switched to the new one, so no
        ' train keeps pointing at a set that has left the list.
        If Not Me.Engine Is Nothing Then
            For Each Loc As Train In Me.Engine.Trains
                If Loc.CVSet Is stary Then
                    Loc.CVSet = item
                End If
            Next
        End If
        Me.UstawDirty()
    End Sub

    ''' <summary>
    ''' Clear is refused; sets must leave one at a time through RemoveItem, which applies the train
    ''' check and clears each back-link.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        Throw New NotSupportedException("ClearItems")
    End Sub '    =================================================================

    ''' <summary>
    ''' Top of the dirty chain: sets the engine's Dirty flag when an engine is attached and does
    ''' nothing otherwise.
    ''' </summary>
    Public Sub UstawDirty()
        If Not Me.m_Engine Is Nothing Then
            m_Engine.Dirty = True
        End If
    End Sub
End Class  ' ================================================================================


''' <summary>Element of CVSet - collection ('group') of CV def</summary>
<Serializable()> Public Class CVSetGroup
    Implements System.Runtime.Serialization.ISerializable, ICloneable

    ''' <summary>list we belong to</summary>
    Friend m_Lista As CVSetGroup_List
    ''' <summary>
    ''' Setting Lista moves the group: assigning its current list does nothing, otherwise it leaves
    ''' the old list through Remove (RemoveItem clears m_Lista) and joins the new one through Add
    ''' (InsertItem sets m_Lista). Assigning Nothing only detaches it.
    ''' </summary>
    Public Property Lista() As CVSetGroup_List
        Get
            Return Me.m_Lista
        End Get
        Set(ByVal value As CVSetGroup_List)
            If value Is Me.m_Lista Then Exit Property
            If Not Me.m_Lista Is Nothing Then Me.m_Lista.Remove(Me)
            If Not value Is Nothing Then value.Add(Me)
        End Set
    End Property
    ''' <summary>list of CV defs</summary>
    Private ReadOnly m_CVs As New CVSetCV_List(Me)
    ''' <summary>list of CV defs</summary>
    Public ReadOnly Property CVs() As CVSetCV_List
        Get
            Return Me.m_CVs
        End Get
    End Property
    ''' <summary>group name</summary>
    Private m_Nazwa As String
    ''' <summary>group name</summary>
    Public Property Nazwa() As String
        Get
            Return Me.m_Nazwa
        End Get
        Set(ByVal Value As String)
            ' Only a real change marks dirty. VB string comparison treats Nothing and "" as equal,
            ' so switching between them neither stores the new value nor marks anything.
            If Me.m_Nazwa <> Value Then
                Me.m_Nazwa = Value
                Me.UstawDirty()
            End If
        End Set
    End Property
    ''' <summary>TRUE to expand group</summary>
    Private m_Rozwin As Boolean
    ''' <summary>TRUE to expand group</summary>
    Public Property Rozwin() As Boolean
        Get
            Return Me.m_Rozwin
        End Get
        Set(ByVal value As Boolean)
            If Me.m_Rozwin <> value Then
                Me.m_Rozwin = value
                Me.UstawDirty()
            End If
        End Set
    End Property
    ' ------------------------------------------------------------------------
    '             N E W
    ' ========================================================================
    Friend Sub New()
    End Sub '    ================================================================


    ' ------------------------------------------------------------------------
    '             S E R I A L I Z A T I O N
    ' ========================================================================
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' The field initializer has already created an empty CV list; it is replaced below by the
        ' stored one, and the back-link and fields are restored from the keys GetObjectData
        ' writes.
        Dim ver As Integer = info.GetInt32("Wersja")

        Me.m_Lista = CType(info.GetValue("Lista", GetType(CVSetGroup_List)), CVSetGroup_List)

        Me.m_CVs = CType(info.GetValue("CVs", GetType(CVSetCV_List)), CVSetCV_List)
        Me.m_Nazwa = info.GetString("Nazwa")
        Me.m_Rozwin = info.GetBoolean("Rozwin")
    End Sub '  ========================================================

    <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' The list back-link and the CV list are stored with the plain fields, so the rebuilt
        ' object graph has its links in both directions.
        info.AddValue("Lista", Me.m_Lista, GetType(CVSetGroup_List))

        info.AddValue("CVs", Me.m_CVs, GetType(CVSetCV_List))
        info.AddValue("Nazwa", Me.m_Nazwa)
        info.AddValue("Rozwin", Me.m_Rozwin)

        info.AddValue("Wersja", 1)
    End Sub '  =========================================================
    ' -------------------------------------------------------------------------------
    '            C L O N E
    ' ===============================================================================
    Public Function Clone() As Object Implements ICloneable.Clone
        ' The clone starts outside any list, so setting its properties marks nothing dirty; its
        ' CVs come through CloneTo, and it must be added to a list before it takes part in dirty
        ' tracking.
        Dim ret As New CVSetGroup()
        Me.CVs.CloneTo(ret.CVs)
        ret.Nazwa = Me.Nazwa
        ret.Rozwin = Me.Rozwin
        Return ret
    End Function
    ' -------------------------------------------------------------------------------
    '            X M L   S A V E   &   L O A D
    ' ===============================================================================
    Public Sub XMLSave(ByVal x As XmlWriter)
        ' Writes a Group element with Expand as an XML boolean, the name through
        ' CVSet.ExportTextToXML and, only when there are CVs, one CV element for each; XMLLoad
        ' reads the same shape.
        x.WriteStartElement("Group")
        x.WriteAttributeString("Expand", XmlConvert.ToString(m_Rozwin))
        CVSet.ExportTextToXML(x, "Name", Nazwa)

        If Me.CVs.Count > 0 Then Me.CVs.XMLSave(x)

        x.WriteEndElement()
    End Sub  '  =====================================================

    ''' <summary>
    ''' The reader must be on a Group start tag. It reads Expand if present, then steps through the
    ''' children, loading Name and CV and skipping anything else. It returns with the reader on the
    ''' group's end tag, or still on the element when it is empty.
    ''' </summary>
    Public Shared Function XMLLoad(ByVal x As XmlReader) As CVSetGroup
        If x.Name <> "Group" Then Throw New ApplicationException("x.Name isn't 'Group'")
        Dim ret As New CVSetGroup()
        Dim v As String

        v = x.GetAttribute("Expand")
        ' A missing Expand leaves Rozwin False; text other than true, false, 1 or 0 makes
        ' XmlConvert.ToBoolean throw.
        If Not v Is Nothing Then ret.Rozwin = XmlConvert.ToBoolean(v)

        If Not x.IsEmptyElement Then
            x.ReadStartElement()
            ' Each pass handles the current node and then calls Skip, which moves past it and its
            ' subtree; CVSetCV.XMLLoad leaves the reader on its own end tag, so this Skip steps
            ' just past that CV.
            Do While x.NodeType <> XmlNodeType.EndElement
                If x.NodeType = XmlNodeType.Element Then
                    Select Case x.Name
                        Case "Name" : ret.Nazwa = CVSet.ImportTextFromXML(x)
                        ' The group is not in a list yet, so CVs.Add checks CV numbers only within
                        ' this group; a repeated Number inside one group throws "CV number must be
                        ' unique!".
                        Case "CV" : ret.CVs.Add(CVSetCV.XMLLoad(x))
                    End Select
                End If
                x.Skip()
            Loop
        End If
        Return ret
    End Function  '  ======================================================
    ' ------------------------------------------------------------------------
    '             S H O W   T E X T
    ' ========================================================================
    Public Overrides Function ToString() As String
        ' Returns Nothing when the group has no name.
        Return Me.m_Nazwa
    End Function

    ' ------------------------------------------------------------------------
    '             D I R T Y
    ' ========================================================================
    Public Sub UstawDirty()
        ' A group in no list neither marks dirty nor notifies; otherwise the list's dirty chain
        ' runs first, then OnItemChanged reports this group.
        If Not Me.m_Lista Is Nothing Then
            Me.m_Lista.UstawDirty()
            Me.InformujOZmianiach()
        End If
    End Sub
    Public Sub InformujOZmianiach()
        If Not Me.m_Lista Is Nothing Then Me.m_Lista.OnItemChanged(Me)
    End Sub
End Class  ' ================================================================================


''' <summary>list of CVSetGroup</summary>
''' <remarks>can be accessed as CVSet.CVListy</remarks>
<Serializable()> Public Class CVSetGroup_List
    Inherits Util_BindingList2(Of CVSetGroup)

    ''' <summary>set of CVSetGroups</summary>
    Private ReadOnly m_CVSet As CVSet
    ''' <summary>
    ''' Nothing when built with the parameterless constructor, in which case UstawDirty stops at
    ''' this list.
    ''' </summary>
    Public ReadOnly Property CVSet() As CVSet
        Get
            Return Me.m_CVSet
        End Get
    End Property
    ' ------------------------------------------------------------------------
    '             N E W
    ' ========================================================================
    Public Sub New()
        MyBase.New()
    End Sub '    ================================================================

    Friend Sub New(ByVal CVSet As CVSet)
        MyBase.New()
        Me.m_CVSet = CVSet
    End Sub '    ================================================================

    ' ------------------------------------------------------------------------
    '             S E R I A L I Z A T I O N
    ' ========================================================================
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)

        Dim Version As Integer = info.GetInt32("Wersja2")

        Me.m_CVSet = CType(info.GetValue("CVSet", GetType(CVSet)), CVSet)
    End Sub '  ========================================================

    <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)

        info.AddValue("CVSet", Me.m_CVSet)       '           Wersja 1

        info.AddValue("Wersja2", 1)
    End Sub '  =========================================================

    ' -------------------------------------------------------------------------------
    '            X M L   S A V E   &   L O A D
    ' ===============================================================================
    Public Sub XMLSave(ByVal x As XmlWriter)
        ' Writes one Group element per group in list order, with no wrapping element around them.
        For Each i As CVSetGroup In Me
            i.XMLSave(x)
        Next
    End Sub  '  =====================================================

    ' ------------------------------------------------------------------------
    '             A D D I N G   N E W   C V S E T
    ' ========================================================================
    Protected Overrides Sub OnAddingNew(ByVal ee As System.ComponentModel.AddingNewEventArgs)
        ' The new group is named before the base runs: the resource base name, else that name with
        ' 2, 3 and so on, whichever no group already has. With the base name and the base name
        ' followed by 2 present, the new group gets the base name followed by 3. Groups added
        ' through Add keep their own name, because InsertItem does no naming.
        ee.NewObject = New CVSetGroup()

        Dim i As CVSetGroup = CType(ee.NewObject, CVSetGroup)
        Dim basename As String = My.Resources.CVSetGroup_DefaultName
        Dim newname As String
        Dim ok As Boolean
        For n As Integer = 1 To Integer.MaxValue
            If n = 1 Then
                newname = basename
            Else
                newname = basename & CStr(n)
            End If

            ok = True
            For Each t As CVSetGroup In Me
                If newname = t.Nazwa Then ok = False : Exit For
            Next
            If ok Then Exit For
        Next
        i.Nazwa = newname
        MyBase.OnAddingNew(ee)
    End Sub '    =================================================================

    ' ------------------------------------------------------------------------
    '             R E M O V I N G
    ' ========================================================================
    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Dim Item As CVSetGroup = Me(index)

        ' Refuses a group whose back-link names another list.
        If Not (Item.m_Lista Is Nothing) And Not (Item.m_Lista Is Me) Then
            Throw New ApplicationException(String.Format("CVSetGroup '{0}' isn't in this list!", Item.ToString))
        End If

        If Not Me.IsInMoving Then
        End If
        MyBase.RemoveItem(index)

        ' The back-link is kept while IsInMoving and cleared otherwise; dirty marking happens
        ' either way.
        If Not Me.IsInMoving Then Item.m_Lista = Nothing
        Me.UstawDirty()
    End Sub '    =================================================================

    ' ------------------------------------------------------------------------
    '             I N S E R T I N G
    ' ========================================================================
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As CVSetGroup)
        ' Any group is accepted, named or not; its back-link is set after the base insert
        ' succeeds.
        MyBase.InsertItem(index, item)
        item.m_Lista = Me
        Me.UstawDirty()
    End Sub '    =================================================================

    ''' <summary>
    ''' Clear is refused, so groups leave one at a time through RemoveItem.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        Throw New NotSupportedException("ClearItems")
    End Sub '    =================================================================

    ''' <summary>
    ''' Replacing by index is refused; a group is swapped by removing one and inserting the other.
    ''' </summary>
    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As CVSetGroup)
        Throw New NotSupportedException("SetItem")
    End Sub

    ''' <summary>
    ''' Passes dirty marks up to the owning CVSet; without one they end here.
    ''' </summary>
    Public Sub UstawDirty()
        If Not Me.m_CVSet Is Nothing Then
            m_CVSet.UstawDirty()
        End If
    End Sub
End Class  ' ================================================================================

''' <summary>CV def in a Group</summary>
<Serializable()> Public Class CVSetCV
    Implements System.Runtime.Serialization.ISerializable, ICloneable

    ''' <summary>list we belong to</summary>
    Friend m_Lista As CVSetCV_List
    ''' <summary>
    ''' Same move pattern as CVSetGroup.Lista. Removal from the old list must come first, because
    ''' CVSetCV_List.InsertItem refuses a CV whose m_Lista is still set.
    ''' </summary>
    Public Property Lista() As CVSetCV_List
        Get
            Return Me.m_Lista
        End Get
        Set(ByVal value As CVSetCV_List)
            If value Is Me.m_Lista Then Exit Property
            If Not Me.m_Lista Is Nothing Then Me.m_Lista.Remove(Me)
            If Not value Is Nothing Then value.Add(Me)
        End Set
    End Property
    ''' <summary>
    ''' Nothing while the CV is in no list; otherwise the group that owns that list, which is itself
    ''' Nothing for a list built without a group.
    ''' </summary>
    Public ReadOnly Property Group() As CVSetGroup
        Get
            If m_Lista Is Nothing Then Return Nothing
            Return Me.m_Lista.Group
        End Get
    End Property

    ''' <summary>list of value descriptions</summary>
    Private ReadOnly m_Values As New CVSetCVValue_List(Me)
    Public ReadOnly Property Values() As CVSetCVValue_List
        Get
            Return Me.m_Values
        End Get
    End Property
    ''' <summary>CV id number</summary>
    Private m_Numer As Integer
    ''' <summary>CV id number</summary>
    Public Property Numer() As Integer
        Get
            Return Me.m_Numer
        End Get
        Set(ByVal Value As Integer)
            ' A new Numer is not checked against other CVs here; uniqueness is enforced only when
            ' a CV enters a list.
            If Me.m_Numer <> Value Then
                Me.m_Numer = Value
                Me.UstawDirty()
            End If
        End Set
    End Property

    ''' <summary>CV name</summary>
    Private m_Name As String
    ''' <summary>CV name</summary>
    Public Property Name() As String
        Get
            Return Me.m_Name
        End Get
        Set(ByVal Value As String)
            ' As with the other text setters, Nothing and "" compare equal, so that change is
            ' ignored.
            If Me.m_Name <> Value Then
                Me.m_Name = Value
                Me.UstawDirty()
            End If
        End Set
    End Property
    ''' <summary>description</summary>
    Private m_Opis As String
    ''' <summary>description</summary>
    Public Property Opis() As String
        Get
            Return Me.m_Opis
        End Get
        Set(ByVal Value As String)
            If Me.m_Opis <> Value Then
                Me.m_Opis = Value
                Me.UstawDirty()
            End If
        End Set
    End Property
    ' ------------------------------------------------------------------------
    '             N E W
    ' ========================================================================
    Public Sub New()
    End Sub '    ================================================================

    ' ------------------------------------------------------------------------
    '             S E R I A L I Z A T I O N
    ' ========================================================================
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Restores the back-link, the value list and the plain fields from the keys GetObjectData
        ' writes, replacing the empty value list the field initializer made.
        Dim ver As Integer = info.GetInt32("Wersja")

        Me.m_Lista = CType(info.GetValue("Lista", GetType(CVSetCV_List)), CVSetCV_List)

        Me.m_Values = CType(info.GetValue("Values", GetType(CVSetCVValue_List)), CVSetCVValue_List)
        Me.m_Numer = info.GetInt32("Numer")
        Me.m_Name = info.GetString("Name")
        Me.m_Opis = info.GetString("Opis")
    End Sub '  ========================================================

    <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("Lista", Me.m_Lista, GetType(CVSetCV_List))

        info.AddValue("Values", Me.m_Values, GetType(CVSetCVValue_List))
        info.AddValue("Numer", Me.m_Numer)
        info.AddValue("Name", Me.m_Name)
        info.AddValue("Opis", Me.m_Opis)

        info.AddValue("Wersja", 1)
    End Sub '  =========================================================
    ' -------------------------------------------------------------------------------
    '            C L O N E
    ' ===============================================================================
    Public Function Clone() As Object Implements ICloneable.Clone
        ' Numer is copied too, so adding the clone to a group of the same CVSet fails the
        ' uniqueness check in InsertItem while the original is still there; change the number
        ' first.
        Dim ret As New CVSetCV()
        Me.Values.CloneTo(ret.Values)
        ret.Numer = Me.Numer
        ret.Name = Me.Name
        ret.Opis = Me.Opis
        Return ret
    End Function
    ' -------------------------------------------------------------------------------
    '            X M L   S A V E   &   L O A D
    ' ===============================================================================
    Public Sub XMLSave(ByVal x As XmlWriter)
        ' Writes a CV element with Number as an attribute, Name and Description through
        ' CVSet.ExportTextToXML, and a List element only when there are values.
        x.WriteStartElement("CV")
        x.WriteAttributeString("Number", XmlConvert.ToString(Me.Numer))
        CVSet.ExportTextToXML(x, "Name", Me.Name)
        CVSet.ExportTextToXML(x, "Description", Me.Opis)

        If Values.Count > 0 Then Values.XMLSave(x)
        x.WriteEndElement()
    End Sub  '  =====================================================

    Public Shared Function XMLLoad(ByVal x As XmlReader) As CVSetCV

        If x.Name <> "CV" Then Throw New ApplicationException("x.Name isn't 'CV'")

        ' Number is required: a missing or non-numeric attribute throws ApplicationException
        ' before any CV is built.
        Dim pNumer As String = x.GetAttribute("Number")
        If pNumer Is Nothing OrElse Not IsNumeric(pNumer) Then
            Throw New ApplicationException("ListNode: missing 'Number' attribute or isn't numeric")
        End If
        Dim ret As New CVSetCV()
        ' The CV is in no list yet, so this setter marks nothing dirty.
        ret.Numer = XmlConvert.ToInt32(pNumer)

        If Not x.IsEmptyElement Then
            x.ReadStartElement()
            Do While x.NodeType <> XmlNodeType.EndElement
                If x.NodeType = XmlNodeType.Element Then
                    Select Case x.Name
                        Case "Name" : ret.Name = CVSet.ImportTextFromXML(x)
                        Case "Description" : ret.Opis = CVSet.ImportTextFromXML(x)
                        ' Values.XMLLoad consumes the List start tag and stops on its end tag; the
                        ' Skip below then moves past it.
                        Case "List" : ret.Values.XMLLoad(x)
                    End Select
                End If
                x.Skip()
            Loop
        End If
        Return ret
    End Function  '  ======================================================
    ' ------------------------------------------------------------------------
    '             S H O W   T E X T
    ' ========================================================================
    Public Overrides Function ToString() As String
        ' For example, Numer 29 with Name "Speed" & vbCrLf & "max" shows "29: Speed max"; with no
        ' Name it shows just "29".
        If Me.m_Name Is Nothing Then
            Return CStr(Me.m_Numer)
        Else
            Return CStr(Me.m_Numer) & ": " & Me.m_Name.Replace(vbCrLf, " ")
        End If
    End Function

    ' ------------------------------------------------------------------------
    '             D I R T Y
    ' ========================================================================
    Public Sub UstawDirty()
        ' Same order as CVSetGroup.UstawDirty: the list's dirty chain first, then OnItemChanged
        ' for this CV, and nothing at all while the CV is in no list.
        If Not Me.m_Lista Is Nothing Then
            Me.m_Lista.UstawDirty()
            Me.InformujOZmianiach()
        End If
    End Sub
    Public Sub InformujOZmianiach()
        If Not Me.m_Lista Is Nothing Then Me.m_Lista.OnItemChanged(Me)
    End Sub
End Class

''' <summary>description of one value of a CV</summary>
<Serializable()> Public Class CVSetCVValue
    Implements System.Runtime.Serialization.ISerializable, ICloneable

    ''' <summary>list we belong to</summary>
    Friend m_Lista As CVSetCVValue_List
    ''' <summary>
    ''' Same move pattern as the other Lista setters; removal comes first because InsertItem refuses
    ''' an item that is still linked.
    ''' </summary>
    Public Property Lista() As CVSetCVValue_List
        Get
            Return Me.m_Lista
        End Get
        Set(ByVal value As CVSetCVValue_List)
            If value Is Me.m_Lista Then Exit Property
            If Not Me.m_Lista Is Nothing Then Me.m_Lista.Remove(Me)
            If Not value Is Nothing Then value.Add(Me)
        End Set
    End Property
    ''' <summary>value</summary>
    Private m_Wartosc As String = "0"
    ''' <summary>value</summary>
    Public Property Wartosc() As Integer
        Get
            ' The value is kept as text, starting at "0", and CInt converts it on each read.
            Return CInt(Me.m_Wartosc)
        End Get
        Set(ByVal Value As Integer)
            If CDbl(Me.m_Wartosc) <> Value Then
                Me.m_Wartosc = CStr(Value)
                Me.UstawDirty()
            End If
        End Set
    End Property
    ''' <summary>description</summary>
    Private m_Opis As String
    ''' <summary>description</summary>
    Public Property Opis() As String
        Get
            Return Me.m_Opis
        End Get
        Set(ByVal Value As String)
            If Me.m_Opis <> Value Then
                Me.m_Opis = Value
                Me.UstawDirty()
            End If
        End Set
    End Property
    ' ------------------------------------------------------------------------
    '             N E W
    ' ========================================================================
    Friend Sub New()
    End Sub '    ================================================================

    ' ------------------------------------------------------------------------
    '             S E R I A L I Z A T I O N
    ' ========================================================================
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Dim ver As Integer = info.GetInt32("Wersja")

        Me.m_Lista = CType(info.GetValue("Lista", GetType(CVSetCVValue_List)), CVSetCVValue_List)

        Me.m_Wartosc = CStr(info.GetInt32("Wartosc"))
        Me.m_Opis = info.GetString("Opis")
    End Sub '  ========================================================

    <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("Lista", Me.m_Lista, GetType(CVSetCVValue_List))

        info.AddValue("Wartosc", Me.m_Wartosc)
        info.AddValue("Opis", Me.m_Opis)

        info.AddValue("Wersja", 1)
    End Sub '  =========================================================
    ' -------------------------------------------------------------------------------
    '            C L O N E
    ' ===============================================================================
    Public Function Clone() As Object Implements ICloneable.Clone
        ' Copies value and description into an unlinked item; adding that copy to the same list
        ' fails, because InsertItem requires unique values.
        Return New CVSetCVValue() With {.Wartosc = Me.Wartosc, .Opis = Me.Opis}
    End Function
    ' -------------------------------------------------------------------------------
    '            X M L   S A V E   &   L O A D
    ' ===============================================================================
    Public Sub XMLSave(ByVal x As XmlWriter)
        ' Writes one ListNode element with the value as its Number attribute and the description
        ' through CVSet.ExportTextToXML.
        x.WriteStartElement("ListNode")
        x.WriteAttributeString("Number", XmlConvert.ToString(Me.Wartosc))
        CVSet.ExportTextToXML(x, Me.Opis)
        x.WriteEndElement()
    End Sub  '  =====================================================

    Public Shared Function XMLLoad(ByVal x As XmlReader) As CVSetCVValue
        If x.Name <> "ListNode" Then Throw New ApplicationException("x.Name isn't 'ListNode'")

        Dim pNumer As String = x.GetAttribute("Number")
        ' A missing Number throws ApplicationException; after that CInt converts the text, so a
        ' non-numeric Number throws InvalidCastException.
        If pNumer Is Nothing Then
            Throw New ApplicationException("ListNode: missing 'Number' attribute")
        End If
        ' The description is read by CVSet.ImportTextFromXML on the same reader; the new item is
        ' unlinked, so the initializer marks nothing dirty.
        Return New CVSetCVValue() With {.Wartosc = CInt(pNumer), .Opis = CVSet.ImportTextFromXML(x)}
    End Function  '  ======================================================
    ' ------------------------------------------------------------------------
    '             S H O W   T E X T
    ' ========================================================================
    Public Overrides Function ToString() As String
        ' Uses the stored text, so value 3 with description "Off" shows "3 - Off".
        Return Me.m_Wartosc & " - " & Me.m_Opis
    End Function

    ' ------------------------------------------------------------------------
    '             D I R T Y
    ' ========================================================================
    Public Sub UstawDirty()
        If Not Me.m_Lista Is Nothing Then
            Me.m_Lista.UstawDirty()
            Me.InformujOZmianiach()
        End If
    End Sub
    Public Sub InformujOZmianiach()
        If Not Me.m_Lista Is Nothing Then Me.m_Lista.OnItemChanged(Me)
    End Sub
End Class  ' ================================================================================

''' <summary>list of CVSetCVVals</summary>
''' <remarks>can be accessed as CVSet.CV.Values</remarks>
<Serializable()> Public Class CVSetCVValue_List
    Inherits Util_BindingList2(Of CVSetCVValue)

    ''' <summary>CV we belong to</summary>
    Private ReadOnly m_CV As CVSetCV
    ''' <summary>
    ''' Nothing for a list built with the parameterless constructor; then UstawDirty stops at this
    ''' list.
    ''' </summary>
    Public ReadOnly Property CV() As CVSetCV
        Get
            Return Me.m_CV
        End Get
    End Property
    ' ------------------------------------------------------------------------
    '             N E W
    ' ========================================================================
    Public Sub New()
        MyBase.New()
    End Sub '    ================================================================

    Friend Sub New(ByVal Parent As CVSetCV)
        MyBase.New()
        Me.m_CV = Parent
    End Sub '    ================================================================

    ' ------------------------------------------------------------------------
    '             S E R I A L I Z A T I O N
    ' ========================================================================
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)

        Dim Version As Integer = info.GetInt32("Wersja2")

        Me.m_CV = CType(info.GetValue("CV", GetType(CVSetCV)), CVSetCV)
    End Sub '  ========================================================

    <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)

        info.AddValue("CV", Me.m_CV)       '           Wersja 1

        info.AddValue("Wersja2", 1)
    End Sub '  =========================================================

    ' -------------------------------------------------------------------------------
    '            X M L   S A V E   &   L O A D
    ' ===============================================================================
    Public Sub XMLSave(ByVal x As XmlWriter)
        ' Unlike the group and CV lists, the values are wrapped in a List element, which is the
        ' child name CVSetCV.XMLLoad looks for.
        x.WriteStartElement("List")
        For Each i As CVSetCVValue In Me
            i.XMLSave(x)
        Next
        x.WriteEndElement()
    End Sub  '  =====================================================

    Public Sub XMLLoad(ByVal x As XmlReader)
        ' The reader must be on a List start tag or ReadStartElement throws. Each ListNode goes
        ' through Add, so InsertItem's uniqueness rule applies and a repeated value in the file
        ' throws.
        x.ReadStartElement("List")
        Do While x.NodeType <> XmlNodeType.EndElement
            If x.NodeType = XmlNodeType.Element Then
                Select Case x.Name
                    Case "ListNode"
                        Me.Add(CVSetCVValue.XMLLoad(x))
                End Select
            End If
            x.Skip()
        Loop
    End Sub  '  ======================================================

    ' ------------------------------------------------------------------------
    '             A D D I N G   N E W   C V S E T
    ' ========================================================================
    Protected Overrides Sub OnAddingNew(ByVal ee As System.ComponentModel.AddingNewEventArgs)
        ' The new value is one above the largest present and at least 1: values 0, 3 and 7 give 8,
        ' and an empty list gives 1.
        ee.NewObject = New CVSetCVValue()
        Dim nn As CVSetCVValue = CType(ee.NewObject, CVSetCVValue)

        Dim n As Integer = 1

        For Each i As CVSetCVValue In Me
            If i.Wartosc >= n Then n = i.Wartosc + 1
        Next
        nn.Wartosc = n

        MyBase.OnAddingNew(ee)
    End Sub '    =================================================================

    ' ------------------------------------------------------------------------
    '             R E M O V I N G
    ' ========================================================================
    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Dim Item As CVSetCVValue = Me(index)

        ' Refuses an item whose back-link names another list.
        If Not Item.m_Lista Is Nothing And Not Item.m_Lista Is Me Then
            Throw New ApplicationException(String.Format("CVSetCVValue '{0}' isn't in this list!", Item.ToString))
        End If

        If Not Me.IsInMoving Then
        End If
        MyBase.RemoveItem(index)

        ' The back-link is kept while IsInMoving and cleared otherwise.
        If Not Me.IsInMoving Then Item.m_Lista = Nothing
        Me.UstawDirty()
    End Sub '    =================================================================

    ' ------------------------------------------------------------------------
    '             I N S E R T I N G
    ' ========================================================================
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As CVSetCVValue)
        ' Outside a move, an item already linked to a list is refused.
        If Not Me.IsInMoving Then
            If Not item.m_Lista Is Nothing Then
                Throw New ApplicationException("Item already in list!")
            End If
        End If

        ' Values must differ within one list: inserting 3 into a list that holds 3 throws, while
        ' separate CVs may repeat values.
        For Each i As CVSetCVValue In Me
            If i.Wartosc = item.Wartosc Then
                Throw New ApplicationException("Value description: Value must be unique!")
            End If
        Next

        MyBase.InsertItem(index, item)
        item.m_Lista = Me
        Me.UstawDirty()
    End Sub '    =================================================================

    ''' <summary>
    ''' Clear is refused, so values leave one at a time through RemoveItem.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        Throw New NotSupportedException("ClearItems")
    End Sub '    =================================================================

    ''' <summary>
    ''' Replacing by index is refused; remove and insert instead.
    ''' </summary>
    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As CVSetCVValue)
        Throw New NotSupportedException("SetItem")
    End Sub

    ''' <summary>
    ''' Passes dirty marks up to the owning CV, which forwards them only while it is itself in a
    ''' list.
    ''' </summary>
    Public Sub UstawDirty()
        If Not Me.m_CV Is Nothing Then
            m_CV.UstawDirty()
        End If
    End Sub
End Class  ' ================================================================================

''' <summary>collection of CVs</summary>
''' <remarks>Can be accessed as CVSetGroup.CVs</remarks>
<Serializable()> Public Class CVSetCV_List
    Inherits Util_BindingList2(Of CVSetCV)

    ''' <summary>group we belong to</summary>
    Private ReadOnly m_Group As CVSetGroup
    ''' <summary>
    ''' Nothing for a list built with the parameterless constructor; then numbering and the
    ''' uniqueness check cover only this list, and UstawDirty does nothing.
    ''' </summary>
    Public ReadOnly Property Group() As CVSetGroup
        Get
            Return Me.m_Group
        End Get
    End Property
    ' ------------------------------------------------------------------------
    '             N E W
    ' ========================================================================
    Public Sub New()
        MyBase.New()
    End Sub '    ================================================================

    Friend Sub New(ByVal Parent As CVSetGroup)
        MyBase.New()
        Me.m_Group = Parent
    End Sub '    ================================================================

    ' ------------------------------------------------------------------------
    '             S E R I A L I Z A T I O N
    ' ========================================================================
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)

        Dim Version As Integer = info.GetInt32("Wersja2")

        Me.m_Group = CType(info.GetValue("Group", GetType(CVSetGroup)), CVSetGroup)
    End Sub '  ========================================================

    <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)

        info.AddValue("Group", Me.m_Group)       '           Wersja 1

        info.AddValue("Wersja2", 1)
    End Sub '  =========================================================

    ' -------------------------------------------------------------------------------
    '            X M L   S A V E   &   L O A D
    ' ===============================================================================
    Public Sub XMLSave(ByVal x As XmlWriter)
        ' Writes one CV element per entry with no wrapping element, matching the CV children that
        ' CVSetGroup.XMLLoad reads.
        For Each cv As CVSetCV In Me
            cv.XMLSave(x)
        Next
    End Sub  '  =====================================================

    ' ------------------------------------------------------------------------
    '             A D D I N G   N E W   C V S E T
    ' ========================================================================
    ''' <summary>adding new CVSetCV</summary>
    Protected Overrides Sub OnAddingNew(ByVal ee As System.ComponentModel.AddingNewEventArgs)
        ee.NewObject = New CVSetCV()

        Dim i As CVSetCV = CType(ee.NewObject, CVSetCV)
        Dim n As Integer = 1

        ' The new number is one above the highest in every group of the owning CVSet (only this
        ' group while it is in no list) and never below 1. Numbers 2, 5 and 29 give 30, and no
        ' entries give 1. An entry at Integer.MaxValue makes the addition throw OverflowException.
        If Not Me.Group Is Nothing AndAlso Not Me.Group.Lista Is Nothing Then
            For Each gr As CVSetGroup In Me.Group.Lista
                For Each t As CVSetCV In gr.CVs
                    If t.Numer >= n Then n = t.Numer + 1
                Next
            Next
        Else
            For Each t As CVSetCV In Me
                If t.Numer >= n Then n = t.Numer + 1
            Next
        End If
        i.Numer = n

        MyBase.OnAddingNew(ee)
    End Sub '    =================================================================

    ' ------------------------------------------------------------------------
    '             R E M O V I N G
    ' ========================================================================
    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Dim Item As CVSetCV = Me(index)

        ' Refuses a CV whose back-link names another list.
        If Not Item.m_Lista Is Nothing And Not Item.m_Lista Is Me Then
            Throw New ApplicationException(String.Format("CVSetCV '{0}' isn't in this list!", Item.ToString))
        End If

        If Not Me.IsInMoving Then
        End If
        MyBase.RemoveItem(index)

        ' The back-link is kept while IsInMoving and cleared otherwise.
        If Not Me.IsInMoving Then Item.m_Lista = Nothing
        Me.UstawDirty()
    End Sub '    =================================================================

    ' ------------------------------------------------------------------------
    '             I N S E R T I N G
    ' ========================================================================
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As CVSetCV)
        ' Outside a move, a CV already linked to a list is refused.
        If Not Me.IsInMoving Then
            If Not item.m_Lista Is Nothing Then
                Throw New ApplicationException(String.Format("CVSetCV '{0}' can't be in any list!", item.ToString))
            End If
        End If

        ' While the group belongs to a group list, the number must be unique across every group in
        ' it; otherwise only within this list. The item itself is skipped. For example, a CV
        ' numbered 8 cannot join any group while another group of the same list already holds 8.
        If Not Me.Group Is Nothing AndAlso Not Group.Lista Is Nothing Then
            For Each gr As CVSetGroup In Me.Group.Lista
                For Each grcv As CVSetCV In gr.CVs
                    If grcv IsNot item AndAlso grcv.Numer = item.Numer Then
                        Throw New ApplicationException("CV number must be unique!")
                    End If
                Next
            Next
        Else
            For Each grcv As CVSetCV In Me
                If grcv IsNot item AndAlso grcv.Numer = item.Numer Then
                    Throw New ApplicationException("CV number must be unique!")
                End If
            Next
        End If

        ' The back-link is set only after the checks and the base insert have passed.
        MyBase.InsertItem(index, item)
        item.m_Lista = Me
        Me.UstawDirty()
    End Sub '    =================================================================

    ''' <summary>
    ''' Clear is refused, so CVs leave one at a time through RemoveItem.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        Throw New NotSupportedException("ClearItems")
    End Sub '    =================================================================

    ''' <summary>
    ''' Replacing by index is refused; remove and insert instead.
    ''' </summary>
    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As CVSetCV)
        Throw New NotSupportedException("SetItem")
    End Sub

    ''' <summary>
    ''' Passes dirty marks up to the owning group, which forwards them only while it is itself in a
    ''' list.
    ''' </summary>
    Public Sub UstawDirty()
        If Not Me.m_Group Is Nothing Then m_Group.UstawDirty()
    End Sub
End Class  ' ================================================================================
