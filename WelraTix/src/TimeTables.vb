' Models a timetable's steps. TimeTableNode items sit in a TimeTableNode_List owned by a
' TimeTable, and each node has a start list and an end list of TimeTableBlock entries that point
' at layout blocks. Every property setter runs the same sequence: OnPropertyChanging, the field
' write, OnPropertyChanged, then SetDirty. SetDirty sets the engine's Dirty flag and asks the
' owning binding list to raise an item-changed notification. Parents are fixed at construction,
' and the lists create new items through AddNewCore. All four classes serialize by hand with
' integer version keys, so newer fields can be read conditionally.
Imports System.Runtime.Serialization
Imports CydaRio

''' <summary>
''' One entry in a node's start or end list, tying the node to a Block and to the end of that block
''' given by BlockEnd; the Block setter keeps the block's own TimeTableBlocks list in step with this
''' link.
''' </summary>
<Serializable()> _
Public Class TimeTableBlock
    Inherits Util_BindingList_ItemBase
    Implements ISerializable
'===========================================================================
' -== Funkcje składowe ==-

    '==========================================================
    ' -=== Konstruktory ===-


    Public Sub New(ByVal Parent As TimeTableNode, ByVal type As BlockTypes)
        MyBase.New()
        ' Parent is required because the engine reference and the list this entry joins both come
        ' from it.
        If Parent Is Nothing Then Throw New ArgumentException("Parent can't be null!")

        _TimeTableNode = Parent
        _Engine = Parent.Engine
        m_BlockType = type

        ' The entry adds itself to the node's list for its type, so callers must not Add it again;
        ' TimeTableBlock_List.AddNewCore relies on this and only returns the new object.
        If type = BlockTypes.StartBlock Then
            TimeTableNode.StartBlocks.Add(Me)
        Else
            TimeTableNode.EndBlocks.Add(Me)
        End If
    End Sub
    ' Deserializuje z info
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' The version number is read but not acted on; GetObjectData always writes version 1 under
        ' the same keys read here.
        info.GetInt32("Wersja")
        _TimeTableNode = info.GetValue("TimeTableNode", GetType(TimeTableNode))
        _Engine = info.GetValue("Engine", GetType(DccEngine))
        ' The stored integers are converted back to the enum types implicitly.
        m_BlockType = info.GetInt32("BlockType")
        m_Block = info.GetValue("Block", GetType(Block))
        m_BlockEnd = info.GetInt32("BlockEnd")

    End Sub

    ' Serializuje do info
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Const Wersja As Integer = 1
        info.AddValue("TimeTableNode", TimeTableNode)
        info.AddValue("Engine", Engine)
        info.AddValue("BlockType", m_BlockType)
        info.AddValue("Block", m_Block)
        info.AddValue("BlockEnd", m_BlockEnd)
        info.AddValue("Wersja", Wersja)

    End Sub
    '==========================================================

    <System.ComponentModel.Browsable(False)> _
    Public Sub SetDirty()
        ' Marks the engine as having unsaved changes, then refreshes the bound list; an entry
        ' without an engine still gets the refresh.
        If Engine IsNot Nothing Then Engine.Dirty = True
        OnListItemChanged()
    End Sub

    <System.ComponentModel.Browsable(False)> _
    Public Sub OnListItemChanged()
        ' Routes the notification to the list the constructor placed this entry in, chosen again
        ' from BlockType; an entry with no node is skipped.
        If TimeTableNode Is Nothing Then Return
        If BlockType = BlockTypes.StartBlock Then
            TimeTableNode.StartBlocks.OnItemChanged(Me)
        Else
            TimeTableNode.EndBlocks.OnItemChanged(Me)
        End If
    End Sub


'===========================================================================
' -== Właściwości ==-
    Public Enum BlockTypes
        StartBlock = 0
        EndBlock = 1
    End Enum

    Private _TimeTableNode As TimeTableNode
    Public ReadOnly Property TimeTableNode As TimeTableNode
        Get
            Return _TimeTableNode
        End Get
    End Property
    Private _Engine As DccEngine
    Public ReadOnly Property Engine As DccEngine
        Get
            Return _Engine
        End Get
    End Property

    Private m_BlockType As BlockTypes
    Public ReadOnly Property BlockType As BlockTypes
        Get
            Return m_BlockType
        End Get
    End Property
    Private m_Block As Block
    Public Property Block As Block
        Get
            Return m_Block
        End Get
        Set(ByVal value As Block)
            ' Both tests reduce to a reference check: the setter acts only when the new block is a
            ' different object, so assigning the same block raises no events and does not mark the
            ' engine dirty.
            If (m_Block Is Nothing) <> (value Is Nothing) OrElse value IsNot m_Block Then
                OnPropertyChanging("Block")
                If Not m_Block Is Nothing Then
                    ' With keeps the old block while the field is cleared first, so a call back
                    ' into this setter during Remove finds no current block and does nothing;
                    ' afterwards the old block's TimeTableBlocks no longer holds this entry.
                    With m_Block
                        m_Block = Nothing
                        .TimeTableBlocks.Remove(Me)
                    End With
                End If
                ' The new block learns of this entry through its TimeTableBlocks list, keeping the
                ' link on both sides; assigning Nothing only detaches.
                m_Block = value
                If Not value Is Nothing Then
                    value.TimeTableBlocks.Add(Me)
                End If
                OnPropertyChanged("Block")
                SetDirty()
            End If
        End Set
    End Property

    Private m_BlockEnd As Block.BlockEnds
    Public Property BlockEnd As Block.BlockEnds
        Get
            Return m_BlockEnd
        End Get
        Set(ByVal value As Block.BlockEnds)
            ' Equal values are ignored, so reassigning the current end raises no change events.
            If value <> m_BlockEnd Then
                OnPropertyChanging("BlockEnd")
                m_BlockEnd = value
                OnPropertyChanged("BlockEnd")
                SetDirty()
            End If
        End Set
    End Property
End Class
''' <summary>
''' Binding list of block entries for one node, fixed to either the start or the end role so that
''' rows created through data binding get that role.
''' </summary>
<Serializable()> _
Public Class TimeTableBlock_List
    Inherits Util_BindingList(Of TimeTableBlock)
    Implements ISerializable
'===========================================================================
' -== Funkcje składowe ==-

    '==========================================================
    ' -=== Konstruktory ===-
    Public Sub New(ByVal Parent As TimeTableNode, ByVal Type As TimeTableBlock.BlockTypes)
        MyBase.New()
        ' The owning node is mandatory; AddNewCore passes it to every new entry.
        If Parent Is Nothing Then Throw New ArgumentException("Parent can't be null!")

        _TimeTableNode = Parent
        _BlockType = Type
    End Sub
    ' Deserializuje z info
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        ' The base list restores its items from the same info before the node reference is read.
        LoadFrom(info)

        ' The version is read but not acted on.
        info.GetInt32("Wersja2")
        _TimeTableNode = info.GetValue("TimeTableNode", GetType(TimeTableNode))

    End Sub
    ' The type is not stored: the owning node holds this list as its start or end list.
    Protected Overrides Sub OnItemsLoaded()
        ' After deserialization the field holds its default StartBlock, so only the list the node
        ' holds as EndBlocks needs correcting; a list with no node keeps StartBlock.
        If TimeTableNode IsNot Nothing AndAlso TimeTableNode.EndBlocks Is Me Then _BlockType = TimeTableBlock.BlockTypes.EndBlock
    End Sub

    ' Serializuje do info
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Const Wersja2 As Integer = 1

        ' The base list writes its items first, mirroring LoadFrom in the deserializing
        ' constructor.
        SaveTo(info)

        info.AddValue("TimeTableNode", TimeTableNode)
        info.AddValue("Wersja2", Wersja2)

    End Sub
    Protected Overrides Function AddNewCore() As Object
        ' No Add here: the TimeTableBlock constructor already places the entry in the node's list
        ' for this role, which is this list whenever _BlockType matches.
        Return New TimeTableBlock(TimeTableNode, _BlockType)
    End Function
    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        ' An index at or beyond Count is ignored rather than raising an error.
        If index < Count Then
            ' The entry is held across the removal and unlinked from its block afterwards, so the
            ' block's TimeTableBlocks loses it too; if a block was set, the unlinking also marks
            ' the engine dirty.
            With Items(index)
                MyBase.RemoveItem(index)
                .Block = Nothing
            End With
        End If
    End Sub

    '==========================================================

'===========================================================================
' -== Właściwości ==-
    Private _TimeTableNode As TimeTableNode
    Public ReadOnly Property TimeTableNode As TimeTableNode
        Get
            Return _TimeTableNode
        End Get
    End Property
    ''' <summary>
    ''' Kept in memory only; OnItemsLoaded rebuilds it after loading.
    ''' </summary>
    Private _BlockType As TimeTableBlock.BlockTypes
    Public ReadOnly Property BlockType As TimeTableBlock.BlockTypes
        Get
            Return _BlockType
        End Get
    End Property
End Class

<Serializable()> _
Partial Public Class TimeTableNode
    Inherits Util_BindingList_ItemBase
    Implements ISerializable

    Friend NextStartBlockNo As Integer
'===========================================================================
' -== Funkcje składowe ==-

    '==========================================================
    ' -=== Konstruktory ===-
    Public Sub New(ByVal Parent As TimeTable)
        MyBase.New()
        ' Parent is required: the node keeps its timetable and copies the engine reference from
        ' it.
        If Parent Is Nothing Then Throw New ArgumentException("Parent can't be null!")

        _TimeTable = Parent
        _Engine = Parent.Engine

        Type = Type

    End Sub
    ' Deserializuje z info
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Fields added after the first format are read only when the stored version reaches the
        ' one that introduced them; for older streams they keep their field initializers, e.g. a
        ' version 1 stream leaves Type as FromBlockToBlock, TryWithoutStop and WaitForTrainEnter
        ' False and TimeTable_Operation as Operation_Start.
        Dim Wersja As Integer = info.GetInt32("Wersja")
        _TimeTable = info.GetValue("TimeTable", GetType(TimeTable))
        _Engine = info.GetValue("Engine", GetType(DccEngine))
        m_TimeMode = info.GetInt32("TimeMode")
        m_Time = info.GetDateTime("Time")
        m_ErrorMode = info.GetInt32("ErrorMode")
        ' m_StartBlocks and m_EndBlocks are WithEvents, so these assignments replace the lists
        ' built by the field initializers and move the ListChanged handlers onto the deserialized
        ' lists.
        m_StartBlocks = info.GetValue("StartBlocks", GetType(TimeTableBlock_List))
        m_EndBlocks = info.GetValue("EndBlocks", GetType(TimeTableBlock_List))
        If Wersja >= 2 Then m_TryWithoutStop = info.GetBoolean("TryWithoutStop")
        If Wersja >= 3 Then
            m_Type = info.GetInt32("Type")
            m_TimeTableRef = info.GetValue("TimeTableRef", GetType(TimeTable))
            m_TimeTable_Operation = info.GetInt32("TimeTable_Operation")
        End If
        If Wersja >= 4 Then
            m_WaitForTrainEnter = info.GetBoolean("WaitForTrainEnter")
        End If
    End Sub

    ' Serializuje do info
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        ' Version 4 is the newest format the constructor above reads; every field is written
        ' regardless of its value.
        Const Wersja As Integer = 4

        info.AddValue("TimeTable", TimeTable)
        info.AddValue("Engine", Engine)
        info.AddValue("Name", m_TimeMode)
        info.AddValue("TimeMode", m_TimeMode)
        info.AddValue("Time", m_Time)
        info.AddValue("ErrorMode", m_ErrorMode)
        info.AddValue("StartBlocks", m_StartBlocks)
        info.AddValue("EndBlocks", m_EndBlocks)
        info.AddValue("TryWithoutStop", m_TryWithoutStop)
        info.AddValue("Type", m_Type)
        info.AddValue("TimeTableRef", m_TimeTableRef)
        info.AddValue("TimeTable_Operation", m_TimeTable_Operation)
        info.AddValue("WaitForTrainEnter", m_WaitForTrainEnter)
        info.AddValue("Wersja", Wersja)

    End Sub
    '==========================================================

    <System.ComponentModel.Browsable(False)> _
    Public Sub SetDirty()
        ' Same dirty-then-refresh sequence as TimeTableBlock.SetDirty, but the refresh goes to the
        ' timetable's Nodes list.
        If Engine IsNot Nothing Then Engine.Dirty = True
        OnListItemChanged()
    End Sub

    <System.ComponentModel.Browsable(False)> _
    Public Sub OnListItemChanged()
        ' A node without a timetable has no list to notify.
        If TimeTable IsNot Nothing Then
            TimeTable.Nodes.OnItemChanged(Me)
        End If
    End Sub

End Class

''' <summary>
''' Binding list of nodes for one timetable.
''' </summary>
<Serializable()> _
Public Class TimeTableNode_List
    Inherits Util_BindingList(Of TimeTableNode)
    Implements ISerializable
'===========================================================================
' -== Funkcje składowe ==-

    '==========================================================
    ' -=== Konstruktory ===-
    Public Sub New(ByVal Parent As TimeTable)
        MyBase.New()
        If Parent Is Nothing Then Throw New ArgumentException("Parent can't be null!")

        _TimeTable = Parent
    End Sub
    ' Deserializuje z info
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        ' The base list restores its items before the timetable reference and the version key are
        ' read.
        LoadFrom(info)

        info.GetInt32("Wersja2")
        _TimeTable = info.GetValue("TimeTable", GetType(TimeTable))

    End Sub

    ' Serializuje do info
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Const Wersja2 As Integer = 1

        SaveTo(info)

        info.AddValue("TimeTable", TimeTable)
        info.AddValue("Wersja2", Wersja2)

    End Sub
    Protected Overrides Function AddNewCore() As Object
        ' Unlike the block list, a new node does not add itself, so it is added here before being
        ' returned to the binding machinery.
        Dim n As New TimeTableNode(TimeTable)
        Add(n)
        Return n
    End Function

    '==========================================================

'===========================================================================
' -== Właściwości ==-
    Private _TimeTable As TimeTable
    Public ReadOnly Property TimeTable As TimeTable
        Get
            Return _TimeTable
        End Get
    End Property
End Class

Partial Public Class TimeTableNode
    ''' <summary>
    ''' The kind of step a node performs; it selects which fields Description uses.
    ''' </summary>
    Public Enum Types
        FromBlockToBlock = 0
        StartTimeTable = 1
        WaitForTrainInBlock = 2
    End Enum

    Private m_Type As Types = Types.FromBlockToBlock
    Public Property Type As Types
        Get
            Return m_Type
        End Get
        Set(value As Types)
            If value <> m_Type Then
                OnPropertyChanging("Type")
                m_Type = value
                OnPropertyChanged("Type")
                SetDirty()
            End If
        End Set
    End Property

    Public Enum TimeModes
        StartTime = 0
        ClockTime = 1
        WaitTime = 100
    End Enum
    Public Class TimeModes_ListItem
        Public Property Value As TimeModes
        Public Property Text As String
    End Class
    ''' <summary>
    ''' Value and text pairs for binding a selector, with texts taken from the application's
    ''' resources.
    ''' </summary>
    Public Shared Function TimeModes_GetList() As List(Of TimeModes_ListItem)
        Return New List(Of TimeModes_ListItem) From {
            New TimeModes_ListItem With {.Value = TimeModes.StartTime, .Text = My.Resources.TimeTableNode_TimeModes_000StartTime},
            New TimeModes_ListItem With {.Value = TimeModes.ClockTime, .Text = My.Resources.TimeTableNode_TimeModes_001ClockTime},
            New TimeModes_ListItem With {.Value = TimeModes.WaitTime, .Text = My.Resources.TimeTableNode_TimeModes_100WaitTime}
        }
    End Function
    ''' <summary>
    ''' A new node defaults to WaitTime with 30 seconds; m_Time holds only a time of day on the
    ''' first day of year 1.
    ''' </summary>
    Private m_TimeMode As TimeModes = TimeModes.WaitTime
    Private m_Time As Date = #1/1/0001 00:00:30#
    Public Property TimeMode As TimeModes
        Get
            Return m_TimeMode
        End Get
        Set(value As TimeModes)
            If value <> m_TimeMode Then
                OnPropertyChanging("TimeMode")
                m_TimeMode = value
                OnPropertyChanged("TimeMode")
                SetDirty()
            End If
        End Set
    End Property

    Public Property Time As Date
        Get
            Return m_Time
        End Get
        Set(value As Date)
            ' The comparison uses the raw value, so a value that differs only in date or
            ' milliseconds still passes and is trimmed afterwards.
            If value <> m_Time Then
                ' Only the time of day is kept: a value of 14:05:07.250 on any day becomes
                ' 14:05:07 on January 1 of year 1, the same form as the default.
                If value.Year <> 1 OrElse value.Month <> 1 OrElse value.Day <> 1 OrElse
                   value.Millisecond <> 0 Then
                    value = New Date(1, 1, 1, value.Hour, value.Minute, value.Second)
                End If
                OnPropertyChanging("Time")
                m_Time = value
                OnPropertyChanged("Time")
                SetDirty()
            End If
        End Set
    End Property

    Public Enum ErrorModes
        Wait = 0
        StopOnError = 1
        SkipOnError = 2
    End Enum
    Public Class ErrorModes_ListItem
        Public Property Value As ErrorModes
        Public Property Text As String
    End Class
    ''' <summary>
    ''' Same pattern as TimeModes_GetList, for the error handling choice.
    ''' </summary>
    Public Shared Function ErrorModes_GetList() As List(Of ErrorModes_ListItem)
        Return New List(Of ErrorModes_ListItem) From {
            New ErrorModes_ListItem With {.Value = ErrorModes.Wait, .Text = My.Resources.TimeTableNode_ErrorModes_0Wait},
            New ErrorModes_ListItem With {.Value = ErrorModes.StopOnError, .Text = My.Resources.TimeTableNode_ErrorModes_1StopOnError},
            New ErrorModes_ListItem With {.Value = ErrorModes.SkipOnError, .Text = My.Resources.TimeTableNode_ErrorModes_2SkipOnError}
        }
    End Function
    Private m_ErrorMode As ErrorModes = ErrorModes.Wait
    Public Property ErrorMode As ErrorModes
        Get
            Return m_ErrorMode
        End Get
        Set(value As ErrorModes)
            If value <> m_ErrorMode Then
                OnPropertyChanging("ErrorMode")
                m_ErrorMode = value
                OnPropertyChanged("ErrorMode")
                SetDirty()
            End If
        End Set
    End Property


    Private m_TryWithoutStop As Boolean
    Public Property TryWithoutStop As Boolean
        Get
            Return m_TryWithoutStop
        End Get
        Set(value As Boolean)
            If value <> m_TryWithoutStop Then
                OnPropertyChanging("TryWithoutStop")
                m_TryWithoutStop = value
                OnPropertyChanged("TryWithoutStop")
                SetDirty()
            End If
        End Set
    End Property
    Private m_WaitForTrainEnter As Boolean
    Public Property WaitForTrainEnter As Boolean
        Get
            Return m_WaitForTrainEnter
        End Get
        Set(value As Boolean)
            If value <> m_WaitForTrainEnter Then
                OnPropertyChanging("WaitForTrainEnter")
                m_WaitForTrainEnter = value
                OnPropertyChanged("WaitForTrainEnter")
                SetDirty()
            End If
        End Set
    End Property


    Private m_TimeTableRef As TimeTable
    Public Property TimeTableRef As TimeTable
        Get
            Return m_TimeTableRef
        End Get
        Set(value As TimeTable)
            ' Nothing is ignored, so once a timetable is referenced it can only be replaced by
            ' another one; the inner test then acts only on a different object.
            If value IsNot Nothing Then
                If (m_TimeTableRef Is Nothing) <> (value Is Nothing) OrElse value IsNot m_TimeTableRef Then
                    OnPropertyChanging("TimeTableRef")
                    m_TimeTableRef = value
                    OnPropertyChanged("TimeTableRef")
                    SetDirty()
                    ' The notification goes to the timetable that owns this node, not to the
                    ' referenced one.
                    TimeTable.OnDescriptionChanged()
                End If
            End If
        End Set
    End Property

    Public Enum TimeTable_Operations
        Operation_Start = 0
        Operation_Pause = 1
        Operation_Stop = 2
    End Enum
    Public Class TimeTable_Operations_ListItem
        Public Property Value As TimeTable_Operations
        Public Property Text As String
    End Class
    ''' <summary>
    ''' Unlike the other lists, these texts are fixed strings rather than resources.
    ''' </summary>
    Public Shared Function TimeTable_Operations_GetList() As List(Of TimeTable_Operations_ListItem)
        Return New List(Of TimeTable_Operations_ListItem) From {
            New TimeTable_Operations_ListItem With {.Value = TimeTable_Operations.Operation_Start, .Text = "Start"},
            New TimeTable_Operations_ListItem With {.Value = TimeTable_Operations.Operation_Pause, .Text = "Pause"},
            New TimeTable_Operations_ListItem With {.Value = TimeTable_Operations.Operation_Stop, .Text = "Stop"}
        }
    End Function
    Private m_TimeTable_Operation As TimeTable_Operations
    Public Property TimeTable_Operation As TimeTable_Operations
        Get
            Return m_TimeTable_Operation
        End Get
        Set(value As TimeTable_Operations)
            If value <> m_TimeTable_Operation Then
                OnPropertyChanging("TimeTable_Operation")
                m_TimeTable_Operation = value
                OnPropertyChanged("TimeTable_Operation")
                SetDirty()
                TimeTable.OnDescriptionChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Created with this node as parent, so entries added through the list get the start role.
    ''' </summary>
    Private WithEvents m_StartBlocks As TimeTableBlock_List = New TimeTableBlock_List(Me, TimeTableBlock.BlockTypes.StartBlock)
    Public ReadOnly Property StartBlocks As TimeTableBlock_List
        Get
            Return m_StartBlocks
        End Get
    End Property
    Private Sub StartBlocks_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles m_StartBlocks.ListChanged
        OnPropertyChanged("Description") 'Zmienili ciem listę blokow wtejazdu to zaktualizuj opis tego węzła....
    End Sub
    Private WithEvents m_EndBlocks As TimeTableBlock_List = New TimeTableBlock_List(Me, TimeTableBlock.BlockTypes.EndBlock)
    Public ReadOnly Property EndBlocks As TimeTableBlock_List
        Get
            Return m_EndBlocks
        End Get
    End Property
    Private Sub EndBlocks_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles m_EndBlocks.ListChanged
        OnPropertyChanged("Description") 'Zmienili ciem listę blokow wtejazdu to zaktualizuj opis tego węzła....
    End Sub

    ''' <summary>
    ''' Arrival time, departure time and error text are neither serialized nor passed to SetDirty;
    ''' they refresh the display without marking the engine dirty.
    ''' </summary>
    Private m_ArrivalTime As Date?
    Public Property ArrivalTime As Date?
        Get
            Return m_ArrivalTime
        End Get
        Set(value As Date?)
            ' Comparing two Date? values gives Nothing when either side is Nothing, and If treats
            ' that as False, so the HasValue test is what catches a change between Nothing and a
            ' value.
            If m_ArrivalTime.HasValue <> value.HasValue OrElse m_ArrivalTime <> value Then
                OnPropertyChanging("ArrivalTime")
                m_ArrivalTime = value
                OnPropertyChanged("ArrivalTime")
                OnListItemChanged()
            End If
            ' The value is pushed to the nodes directly after this one while they are
            ' StartTimeTable steps, even when this node's value did not change; e.g. with nodes A,
            ' S1, S2, B, setting A also sets S1 and S2 and stops at B. Each of those setters
            ' repeats the walk and stops at the same node.
            Dim idx As Integer = TimeTable.Nodes.IndexOf(Me) 'Czy takie samo przydzielenie do kolejnych....
            If idx >= 0 Then
                For a = idx + 1 To TimeTable.Nodes.Count - 1
                    With TimeTable.Nodes(a)
                        If .Type <> Types.StartTimeTable Then Exit For

                        .ArrivalTime = value
                    End With
                Next
            End If
        End Set
    End Property
    Private m_DepartureTime As Date?
    Public Property DepartureTime As Date?
        Get
            Return m_DepartureTime
        End Get
        Set(value As Date?)
            If m_DepartureTime.HasValue <> value.HasValue OrElse m_DepartureTime <> value Then
                OnPropertyChanging("DepartureTime")
                m_DepartureTime = value
                OnPropertyChanged("DepartureTime")
                OnListItemChanged()
            End If
        End Set
    End Property
    Private m_ErrorDesc As String
    Public Property ErrorDesc As String
        Get
            Return m_ErrorDesc
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so switching
            ' between them is not a change.
            If m_ErrorDesc <> value Then
                ' The current item's error text gets a leading arrow marker; Nothing becomes the
                ' marker alone, and text that already starts with it is left as is.
                If TimeTable.CurrItem Is Me Then
                    If value Is Nothing OrElse Not value.StartsWith("<= ") Then
                        value = "<= " & value
                    End If
                End If
                OnPropertyChanging("ErrorDesc")
                m_ErrorDesc = value
                OnPropertyChanged("ErrorDesc")
                OnListItemChanged()
                ' The owning timetable is notified as well.
                TimeTable.OnDescriptionChanged()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Built on each read from Type and the related fields; entries without a block are skipped.
    ''' </summary>
    Public ReadOnly Property Description As String
        Get
            Dim s As New System.Text.StringBuilder
            Select Case Type
                ' Start names, comma-separated, then an arrow, then end names: start entries for
                ' blocks A and B and an end entry for C give A,B=>C.
                Case Types.FromBlockToBlock
                    Dim first As Boolean = True
                    For Each item In StartBlocks
                        If item.Block IsNot Nothing Then
                            If Not first Then s.Append(",") Else first = False
                            s.Append(item.Block.Name)
                        End If
                    Next
                    s.Append("=>")
                    first = True
                    For Each item In EndBlocks
                        If item.Block IsNot Nothing Then
                            If Not first Then s.Append(",") Else first = False
                            s.Append(item.Block.Name)
                        End If
                    Next
                ' The operation prefix followed by the referenced timetable's name; with no
                ' reference only the prefix remains.
                Case Types.StartTimeTable
                    Select Case TimeTable_Operation
                        Case TimeTable_Operations.Operation_Start
                            s.Append("Start: ")
                        Case TimeTable_Operations.Operation_Stop
                            s.Append("Stop: ")
                        Case TimeTable_Operations.Operation_Pause
                            s.Append("Pause: ")
                        Case Else
                            s.Append("???: ")
                    End Select
                    If TimeTableRef IsNot Nothing Then s.Append(TimeTableRef.Name)
                ' Only the start list is used for this type.
                Case Types.WaitForTrainInBlock
                    s.Append("Wait: ")
                    Dim first As Boolean = True
                    For Each item In StartBlocks
                        If item.Block IsNot Nothing Then
                            If Not first Then s.Append(",") Else first = False
                            s.Append(item.Block.Name)
                        End If
                    Next
                ' Reached only for numeric values outside the enum, which the text shows as a
                ' number.
                Case Else
                    s.Append("Unknown type: ")
                    s.Append(CInt(Type))
            End Select
            Return s.ToString()
        End Get
    End Property
'===========================================================================
' -== Właściwości ==-
    Private _TimeTable As TimeTable
    Public ReadOnly Property TimeTable As TimeTable
        Get
            Return _TimeTable
        End Get
    End Property
    Private _Engine As DccEngine
    Public ReadOnly Property Engine As DccEngine
        Get
            Return _Engine
        End Get
    End Property

End Class
