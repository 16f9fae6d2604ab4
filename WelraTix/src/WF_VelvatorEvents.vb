' Keeps workflow events on a three-level structure. An owner list per object holds one event list
' per event type, each list holds WFEvent items, and the engine's master list (Engine.Events)
' holds the events of all lists. The InsertItem and RemoveItem overrides of the per-type list and
' the master list mirror each change into the other list, and undo the change if an insert throws.
' Names are cleaned and made unique, and a separate identifier-safe TypeName is derived for
' compiled code. RunEvents passes a list and a WFEventContext of active objects to the engine's
' workflow loader. Every type saves a "Wersja2" marker, and any change marks the engine dirty.
Option Strict On

Imports System.CodeDom.Compiler
Imports System.Xml.Serialization
Imports System.CodeDom
Imports System.IO
Imports System.ComponentModel
Imports System.Threading
Imports CydaRio


<Serializable()> _
Public Class WFEvent : Implements System.Runtime.Serialization.ISerializable

  Private DEFAULT_NAME As String = "Workflow"
  Public Const NameSpace_Name As String = "VelvatorEvents"

  Private ReadOnly m_Engine As DccEngine
  Private ReadOnly m_List As WFEvent_List
  Private m_Name As String = DEFAULT_NAME
  Private m_TypeName As String = DEFAULT_NAME
  Private m_WorkflowXoml As String
  Private m_CodeBesideUnit As CodeDom.CodeCompileUnit
  Private m_RulesData As String
  ''' <summary>
  ''' Nothing means NeedCompile reports True; Cache_Clear resets both cached types.
  ''' </summary>
  Public Cache_CompiledType As Type
  Public Cache_CompiledGlobals As Type

  Public ReadOnly Property Engine() As DccEngine
    Get
      Return m_Engine
    End Get
  End Property

  Public ReadOnly Property List() As WFEvent_List
    Get
      Return m_List
    End Get
  End Property

  Public Property Name() As String
    Get
      Return m_Name
    End Get
    Set(ByVal value As String)
      ' The name is cleaned step by step before being compared with the current one.
      If value Is Nothing OrElse value.Length = 0 Then Throw New ApplicationException("Invalide name")
      'Work Flow name should be always in Windows-1252 charset, so we shouldn't have problems with Unicode name, 
      'when we can't saved to resource file in this form ... But I don'e know why it was like this :-( but lets leave it this way :-)
      Dim wes As Text.Encoding = Text.Encoding.GetEncoding("Windows-1252")
      Dim nazwazbitu() As Byte = wes.GetBytes(value)
      value = wes.GetString(nazwazbitu)
      'check if all characters could be used in path
      For Each c As Char In Path.GetInvalidFileNameChars()
        value = value.Replace(c, " "c)
      Next
      ' A name not starting with a letter gets "e" in front, e.g. "1 Blok" becomes "e1 Blok".
      If Not Char.IsLetter(value.Chars(0)) Then value = "e" & value
      'done

      If m_Name = value Then Return
      m_Name = Me.Engine.Events.MakeNameUnique(value)
      ' TypeName is built from the unique name. Every character other than an ASCII letter or
      ' digit becomes "_", so "e1 Blok.Start" gives "e1_Blok_Start". If another event already uses
      ' it, 2, 3, … is appended, giving "e1_Blok_Start2".
      Dim sb As New Text.StringBuilder(Me.Name)
      Dim t As Char
      For a As Integer = 0 To sb.Length - 1
        t = sb.Chars(a)
        If (t >= "A"c AndAlso t <= "Z"c) _
          OrElse (t >= "a"c AndAlso t <= "z"c) _
          OrElse (t >= "0"c AndAlso t <= "9"c) _
        Then
        Else
          sb.Chars(a) = "_"c
        End If
      Next
      Dim baseType As String = sb.ToString
      Dim tn As String = baseType
      Dim cnt As Integer = 1
      While TypeNameTaken(tn)
        cnt += 1
        tn = baseType & CStr(cnt)
      End While
      m_TypeName = tn

      Name_SynchWithFiles()
      UstawDirty()
    End Set
  End Property

  Public ReadOnly Property TypeName() As String
    Get
      Return m_TypeName
    End Get
  End Property

  Private Function TypeNameTaken(ByVal n As String) As Boolean
    For Each wf As WFEvent In Me.Engine.Events
      ' The event itself is skipped, so it never conflicts with its own TypeName.
      If wf IsNot Me AndAlso wf.TypeName = n Then Return True
    Next
    Return False
  End Function

  Public Property WorkflowXoml() As String
    Get
      Return m_WorkflowXoml
    End Get
    Set(ByVal value As String)
      If m_WorkflowXoml = value Then Return
      m_WorkflowXoml = value
      UstawDirty()
    End Set
  End Property

  Public Property CodeBesideUnit() As CodeDom.CodeCompileUnit
    Get
      Return m_CodeBesideUnit
    End Get
    Set(ByVal value As CodeDom.CodeCompileUnit)
      ' Compared by reference, so a different unit with the same content still marks the event
      ' dirty.
      If value Is m_CodeBesideUnit Then Return
      m_CodeBesideUnit = value
      UstawDirty()
    End Set
  End Property

  Public Property RulesData() As String
    Get
      Return m_RulesData
    End Get
    Set(ByVal value As String)
      If m_RulesData = value Then Return
      m_RulesData = value
      UstawDirty()
    End Set
  End Property

  'w tym miejscu można dodać inne właściwości i zdarzenia, 
  'które będą dostępne z poziomu Reguł - podobnie jak te z ResourceDeclaration udostępnionej przez DccEngine

  Public Sub New(ByVal List As WFEvent_List)
    ' Engine must be known before the Name setter below runs, because that setter uses
    ' Engine.Events.
    If List Is Nothing Then Throw New ArgumentNullException("OwnerList")
    If List.Engine Is Nothing Then Throw New ApplicationException("WFEvent_List not connected to Engine!")
    m_Engine = List.Engine
    m_List = List

    ' The first name is "<owner>.<event type>" and goes through the full Name setter.
    Me.Name = List.OwnerList.Owner.ToString & "." & List.EventTypeName

    m_Engine.LoadWFEngine.InitNewEvent(Me)

    ' Adding to the master list already mirrors the event into m_List through its InsertItem, so
    ' the second check prevents a duplicate.
    If m_Engine.Events.IndexOf(Me) < 0 Then m_Engine.Events.Add(Me)
    If m_List.IndexOf(Me) < 0 Then m_List.Add(Me)
  End Sub

  Public Sub New(ByVal Engine As DccEngine)
    ' This event belongs to no per-type list, so List stays Nothing.
    If Engine Is Nothing Then Throw New ArgumentNullException("Wf")
    m_Engine = Engine
    m_Engine.LoadWFEngine.InitNewEvent(Me)
    If m_Engine.Events.IndexOf(Me) < 0 Then m_Engine.Events.Add(Me)
  End Sub

  'required by ISerializable
  Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
    'v2
    Dim wersionNumber As Integer = info.GetInt32("Wersja2")

    ' Fields are read directly, skipping the Name setter's cleaning, uniqueness and dirty marking.
    m_Name = info.GetString("Name")
    m_TypeName = info.GetString("TypeName")
    m_Engine = DirectCast(info.GetValue("Engine", GetType(DccEngine)), DccEngine)
    m_List = DirectCast(info.GetValue("List", GetType(WFEvent_List)), WFEvent_List)
    m_CodeBesideUnit = DirectCast(info.GetValue("CodeBesideUnit", GetType(CodeDom.CodeCompileUnit)), CodeDom.CodeCompileUnit)
    m_RulesData = info.GetString("RulesData")
    m_WorkflowXoml = info.GetString("WorkflowXoml")

  End Sub

  'required by ISerializable
  <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializable.GetObjectData
    info.AddValue("Name", m_Name)
    info.AddValue("TypeName", m_TypeName)
    info.AddValue("Engine", m_Engine)
    info.AddValue("List", m_List)
    info.AddValue("CodeBesideUnit", m_CodeBesideUnit, GetType(CodeDom.CodeCompileUnit))
    info.AddValue("RulesData", m_RulesData)
    info.AddValue("WorkflowXoml", m_WorkflowXoml)
    'v2
    info.AddValue("Wersja2", 1)
  End Sub

  ''' <summary>
  ''' For example "VelvatorEvents.e1_Blok_Start".
  ''' </summary>
  Public Function TypeFullName() As String
    Return NameSpace_Name & "." & TypeName
  End Function

  Public Overrides Function ToString() As String
    Return Name
  End Function

  Public Sub UstawDirty()
    ' Marks the engine dirty through the master list and raises change notices on both lists
    ' holding this event.
    If m_Engine IsNot Nothing Then
      m_Engine.Events.UstawDirty()
      m_Engine.Events.OnItemChanged(Me)
    End If
    If m_List IsNot Nothing Then m_List.OnItemChanged(Me)
  End Sub

  Public Sub Name_SynchWithFiles()
    If Engine Is Nothing Then Return
    Engine.LoadWFEngine.AfterNameChanges(Me)
  End Sub

  Public Sub Cache_Clear()
    Cache_CompiledType = Nothing
    Cache_CompiledGlobals = Nothing
  End Sub

  Public Function NeedCompile() As Boolean
    Return Cache_CompiledType Is Nothing
  End Function


End Class


Public Class WFEventContext

  ''' <summary>
  ''' Constructor overloads set only their own fields; the rest stay Nothing.
  ''' </summary>
  Public ReadOnly Engine As DccEngine
  Public ReadOnly ActiveTrain As Train
  Public ReadOnly ActiveBlock As Block
  Public ReadOnly ActiveSwitch As Switch
  Public ReadOnly ActiveSemaphore As Semaphore
  Public ReadOnly ActiveSemaphore2 As Semaphore2
  Public ReadOnly ActiveDevice As Device
  Public DoneCallback_Param As Object

  Public Sub New(ByVal Engine As DccEngine, ByVal ActiveTrain As Train, ByVal ActiveBlock As Block, _
                  ByVal ActiveSwitch As Switch, ByVal ActiveSemaphore As Semaphore, _
                  ByVal ActiveSemaphore2 As Semaphore2, ByVal ActiveDevice As Device)
    Me.Engine = Engine
    Me.ActiveTrain = ActiveTrain
    Me.ActiveBlock = ActiveBlock
    Me.ActiveSwitch = ActiveSwitch
    Me.ActiveSemaphore = ActiveSemaphore
    Me.ActiveSemaphore2 = ActiveSemaphore2
    Me.ActiveDevice = ActiveDevice
  End Sub

  Public Sub New(ByVal Engine As DccEngine, ByVal ActiveTrain As Train, ByVal ActiveBlock As Block)
    Me.Engine = Engine
    Me.ActiveTrain = ActiveTrain
    Me.ActiveBlock = ActiveBlock
  End Sub

  Public Sub New(ByVal Engine As DccEngine, ByVal ActiveDevice As Device)
    Me.Engine = Engine
    Me.ActiveDevice = ActiveDevice
  End Sub

  Public Sub New(ByVal Engine As DccEngine, ByVal switch As Switch)
    Me.Engine = Engine
    Me.ActiveSwitch = switch
  End Sub
End Class

<Serializable()> _
Public Class WFEvent_List : Inherits Util_BindingList(Of WFEvent)
  'dependency: m_Engine - OwnerList.Engine
  Implements Runtime.Serialization.ISerializable

  Private m_OwnerList As WFEventOwner_List
  ''' <summary>
  ''' Writing this public field directly bypasses the dirty marking of EventTypeName.
  ''' </summary>
  Public m_EventTypeName As String
  Private m_Engine As DccEngine

  Public Property EventTypeName() As String
    Get
      Return m_EventTypeName
    End Get
    Set(ByVal value As String)
      If m_EventTypeName = value Then Return
      m_EventTypeName = value
      UstawDirty()
    End Set
  End Property


  Public Property OwnerList() As WFEventOwner_List
    Get
      Return m_OwnerList
    End Get
    Friend Set(ByVal value As WFEventOwner_List)
      ' Moves the list: it leaves its old owner list and joins the new one without a duplicate.
      If m_OwnerList IsNot Nothing AndAlso m_OwnerList IsNot value Then m_OwnerList.Remove(Me)
      m_OwnerList = value
      If m_OwnerList IsNot Nothing AndAlso m_OwnerList.IndexOf(Me) < 0 Then m_OwnerList.Add(Me)
    End Set
  End Property

  Public Property Engine() As DccEngine
    Get
      Return m_Engine
    End Get
    Set(ByVal value As DccEngine)
      If m_Engine Is value Then Return
      ' Changing the engine does not mark anything dirty; WFEventOwner_List allows it only while
      ' no list holds events.
      m_Engine = value
    End Set
  End Property

  Friend Sub New(ByVal ownerList As WFEventOwner_List, ByVal EventTypeName As String)
    m_OwnerList = ownerList
    m_EventTypeName = EventTypeName
    ' The new list registers itself with its owner list at once.
    m_OwnerList.Add(Me)
  End Sub

  Friend Sub New(ByVal Engine As DccEngine, ByVal ownerList As WFEventOwner_List, ByVal EventTypeName As String)
    Me.New(ownerList, EventTypeName)
    Me.Engine = Engine
  End Sub

  Friend Sub Close()
    ' Removing the event from the master list also removes it from this list through the master
    ' RemoveItem, so Count drops on each pass and the loop ends.
    While Me.Count > 0
      Dim wf As WFEvent = Me.Item(0)
      wf.Engine.Events.Remove(wf)
    End While
    m_OwnerList.Remove(Me)
    m_OwnerList = Nothing
    m_Engine = Nothing
  End Sub

  Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
    ' Base items are loaded before the list's own fields.
    LoadFrom(info)
    'm_Items v2
    Dim wersionNumber As Integer = info.GetInt32("Wersja2")

    m_Engine = DirectCast(info.GetValue("Engine", GetType(DccEngine)), DccEngine)
    m_OwnerList = DirectCast(info.GetValue("OwnerList", GetType(WFEventOwner_List)), WFEventOwner_List)
    m_EventTypeName = info.GetString("Name")
  End Sub

  'required by ISerializable
  <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializable.GetObjectData
    SaveTo(info)
    info.AddValue("Engine", m_Engine)
    info.AddValue("OwnerList", m_OwnerList, GetType(WFEventOwner_List))
    info.AddValue("Name", m_EventTypeName)
    'v2
    info.AddValue("Wersja2", 1)
  End Sub

  Protected Overrides Sub OnAddingNew(ByVal ee As System.ComponentModel.AddingNewEventArgs)
    ' The WFEvent constructor already adds the new event to this list and to the master list.
    ee.NewObject = New WFEvent(Me)
    MyBase.OnAddingNew(ee)
  End Sub

  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    Dim wf As WFEvent = Me(index)
    MyBase.RemoveItem(index)

    'tu powinna być tylko operacja na typie, a nie na drzewku,
    'ale przy starej implementacji WF nie ma to sensu,
    'bo od razu destroy, a nie po zapisaniu i przeładowaniu
    If wf.Engine.Events.IndexOf(wf) >= 0 Then wf.Engine.Events.Remove(wf)

    UstawDirty()
  End Sub

  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As WFEvent)
    ' An item may be inserted only into the list it was created for, and both must share one
    ' engine.
    If item.List IsNot Me Then Throw New ApplicationException("Item is for other OwnerList then me!")
    If item.List.Engine IsNot item.Engine Then Throw New ApplicationException("OwnerList is from other WF then item!")
    ' A duplicate insert is ignored without an error.
    If IndexOf(item) < 0 Then
      Try
        MyBase.InsertItem(index, item)
        ' Adding to the master list comes back here through item.List.Add, where the IndexOf check
        ' stops a second insert.
        If item.Engine.Events.IndexOf(item) < 0 Then item.Engine.Events.Add(item)
      Catch ex As Exception
        ' Rollback keeps the two lists in step before rethrowing.
        MyBase.RemoveItem(index)
        If item.Engine.Events.IndexOf(item) >= 0 Then item.Engine.Events.Remove(item)
        Throw
      End Try
      UstawDirty()
    End If
  End Sub

  Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As WFEvent)
    ' Replacing and clearing are refused; items must be added and removed one at a time so the
    ' master list stays in step.
    Throw New NotSupportedException("SetItem")
  End Sub

  Public Sub RunEvents(ByVal ctx As WFEventContext)
    RunEvents(Nothing, ctx)
  End Sub

  Public Sub RunEvents(ByVal DoneCallback As Threading.SendOrPostCallback, ByVal ctx As WFEventContext)
    ' With no events, no engine or no workflow support, DoneCallback runs at once on the caller's
    ' thread with ctx.
    If Count = 0 OrElse Me.Engine Is Nothing OrElse Me.Engine.IsWorkflowAbsent Then
      If DoneCallback IsNot Nothing Then DoneCallback(ctx)
    Else
      Me.Engine.LoadWFEngine.RunEventList(Me, DoneCallback, ctx)
    End If
  End Sub

  Protected Overrides Sub ClearItems()
    Throw New NotSupportedException("ClearItems") 'do not use this method
  End Sub

  Public Sub UstawDirty()
    If Me.Engine IsNot Nothing Then Me.Engine.Dirty = True
  End Sub

  Public Overrides Function ToString() As String
    Return EventTypeName
  End Function

End Class

<Serializable()> _
Public Class WFEvent_MasterList : Inherits Util_BindingList(Of WFEvent)

  Implements Runtime.Serialization.ISerializable

  Private m_Engine As DccEngine
  Public ReadOnly Property Engine() As DccEngine
    Get
      Return m_Engine
    End Get
  End Property

  ''' <summary>
  ''' A non-null engine is required, so UstawDirty can use it without a check.
  ''' </summary>
  Friend Sub New(ByVal Engine As DccEngine)
    If Engine Is Nothing Then Throw New ArgumentNullException("wf")
    m_Engine = Engine
  End Sub

  'required by ISerializable
  Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
    LoadFrom(info)

    'm_Items v2
    Dim wersionNumber As Integer = info.GetInt32("Wersja2")
    m_Engine = DirectCast(info.GetValue("Engine", GetType(DccEngine)), DccEngine)
  End Sub

  'required by ISerializable
  <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializable.GetObjectData
    SaveTo(info)
    info.AddValue("Engine", m_Engine)
    'v2
    info.AddValue("Wersja2", 1)
  End Sub

  Protected Overrides Sub OnAddingNew(ByVal ee As System.ComponentModel.AddingNewEventArgs)
    ee.NewObject = New WFEvent(m_Engine)
    MyBase.OnAddingNew(ee)
  End Sub

  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    Dim wf As WFEvent = Me(index)

    ' Only the base list change is locked; syncing with the per-type list happens outside the
    ' lock.
    SyncLock Me
      MyBase.RemoveItem(index)
    End SyncLock

    'usuwamy z list
    If wf.List IsNot Nothing AndAlso wf.List.IndexOf(wf) >= 0 Then wf.List.Remove(wf)

    UstawDirty()
  End Sub

  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As WFEvent)
    ' The event must share this engine, as must its list if it has one.
    If item.Engine IsNot m_Engine Then Throw New ApplicationException("Item is from other DccEngine then thie EventList!")
    If item.List IsNot Nothing AndAlso item.List.Engine IsNot item.Engine Then Throw New ApplicationException("OwnerList is from other DccEngine then item!")
    If IndexOf(item) < 0 Then
      ' The name is made unique only when not moving items; the Name setter runs again and also
      ' updates TypeName.
      If Not Me.IsInMoving Then item.Name = MakeNameUnique(item.Name)
      Try
        SyncLock Me
          MyBase.InsertItem(index, item)
        End SyncLock
        ' Mirrors the event into its per-type list; that InsertItem finds it already here and does
        ' not add it again.
        If item.List IsNot Nothing AndAlso item.List.IndexOf(item) < 0 Then item.List.Add(item)
      Catch ex As Exception
        ' Both lists are rolled back before rethrowing, so a failed insert leaves neither holding
        ' the event.
        If IndexOf(item) >= 0 Then
          SyncLock Me
            MyBase.RemoveItem(index)
          End SyncLock
        End If
        If item.List IsNot Nothing AndAlso item.List.IndexOf(item) >= 0 Then item.List.Remove(item)
        Throw
      End Try
      ' Files are synced only after a successful insert.
      item.Name_SynchWithFiles()
      UstawDirty()
    End If
  End Sub

  Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As WFEvent)
    Throw New NotSupportedException("SetItem")
  End Sub

  ''' <summary>
  ''' Tries n, then n2, n3, … until no event has that name. With "Workflow" and "Workflow2" taken,
  ''' it returns "Workflow3".
  ''' </summary>
  Public Function MakeNameUnique(ByVal n As String) As String
    Dim baza As String = n
    Dim cnt As Integer = 1
    Do
      Dim n0 As String
      If cnt = 1 Then n0 = baza Else n0 = baza + CStr(cnt)
      Dim ok As Boolean = True
      For Each wf As WFEvent In Me
        If wf IsNot Me AndAlso n0 = wf.Name Then
          ok = False
          Exit For
        End If
      Next
      If ok Then Return n0
      cnt += 1
    Loop
  End Function

  Protected Overrides Sub ClearItems()
    Throw New NotSupportedException("ClearItems") 'do not use this method
  End Sub

  Public Sub UstawDirty()
    Me.Engine.Dirty = True
  End Sub

  ''' <summary>
  ''' True if any event lacks a compiled type; an empty list returns False.
  ''' </summary>
  Public Function NeedCompile() As Boolean
    For Each wf As WFEvent In Me
      If wf.NeedCompile() Then Return True
    Next
    Return False
  End Function

End Class

<Serializable()> _
Public Class WFEventOwner_List : Inherits Util_BindingList(Of WFEvent_List)
  Implements Runtime.Serialization.ISerializable

  ''' <summary>
  ''' Any object can own event lists; its ToString becomes part of new event names.
  ''' </summary>
  Private m_Owner As Object
  Public Property Owner() As Object
    Get
      Return m_Owner
    End Get
    Friend Set(ByVal value As Object)
      m_Owner = value
    End Set
  End Property

  Friend Sub New(ByVal owner As Object)
    If owner Is Nothing Then Throw New ArgumentNullException("owner")
    m_Owner = owner
  End Sub

  Public Sub Close()
    While Me.Count > 0
      ' Each Close removes that list from this owner list, so the loop ends.
      Me.Item(0).Close()
    End While
    m_Owner = Nothing
  End Sub

  'required by ISerializable
  Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
    LoadFrom(info)
    'm_Items v2
    Dim wersionNumber As Integer = info.GetInt32("Wersja2")

    m_Owner = info.GetValue("WF", GetType(Object))
  End Sub

  'required by ISerializable
  <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializable.GetObjectData
    SaveTo(info)

    info.AddValue("WF", m_Owner)
    'v2
    info.AddValue("Wersja2", 1)
  End Sub

  Protected Overrides Sub OnAddingNew(ByVal ee As System.ComponentModel.AddingNewEventArgs)
    ' Event lists are created only through the WFEvent_List constructors, which add themselves
    ' here.
    Throw New NotSupportedException("AddNew not supported!")
  End Sub

  Public Function IsAnyEvent() As Boolean
    For Each el As WFEvent_List In Me
      If el.Count > 0 Then Return True
    Next
    Return False
  End Function

  Friend Sub SetEngineInEventLists(ByVal Engine As DccEngine)
    ' Refused while events exist, because each event's engine is read-only and inserts require the
    ' list engine to match the event's.
    If IsAnyEvent() Then Throw New ApplicationException("Can't change Engine, because there is any Event connected to this object!")
    For Each el As WFEvent_List In Me
      el.Engine = Engine
    Next
  End Sub
End Class
