Imports System
Imports System.CodeDom
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports System.ComponentModel


''' <summary>
''' Value is read and written under a lock on the instance. The Is* properties work like radio
''' buttons: setting one True switches the type, setting it False does nothing.
''' </summary>
<Serializable()> _
Public Class WFGlobalVariable
  Implements ISerializable

  ''' <summary>
  ''' Keeps the initial name "Variable" and the type's default StringType (enum value 0), so the
  ''' value starts as an empty string.
  ''' </summary>
  Sub New()
    SetDefaultValue()
  End Sub

  ''' <summary>
  ''' Name is set while no list is attached, so no uniqueness check or dirty notification runs; an
  ''' invalid name throws before the type is touched. SetDefaultValue is called explicitly because
  ''' the VariableType setter resets the value only when the type differs from StringType.
  ''' </summary>
  Public Sub New(ByVal Name As String, ByVal VarType As VariableTypes)
    Me.Name = Name
    Me.VariableType = VarType
    Me.SetDefaultValue()
  End Sub


  ''' <summary>
  ''' The numeric value is what GetObjectData stores under "Type" and the deserializing constructor
  ''' casts back, so existing members must keep their numbers.
  ''' </summary>
  Public Enum VariableTypes
    [StringType]
    [LongType]
    [DoubleType]
    [BooleanType]
    [IntegerType]
    [TimeSpanType] = 100
  End Enum


#Region "Serialize"
  ''' <summary>
  ''' Restores the fields under the keys GetObjectData writes. It writes the backing fields
  ''' directly, bypassing the Name and VariableType setters, so loading runs no uniqueness check,
  ''' default reset or dirty notification.
  ''' </summary>
  Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    Dim Wersja2 As Integer = info.GetInt32("Wersja2")

    m_WFGlobalVariableList = CType(info.GetValue("GlobalVariableList", GetType(WFGlobalVariable_List)), WFGlobalVariable_List)

    m_Name = info.GetString("Name")
    m_Value = info.GetValue("Value", GetType(Object))
    m_VariableType = CType(info.GetInt32("Type"), VariableTypes)
  End Sub

  <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
    info.AddValue("GlobalVariableList", m_WFGlobalVariableList, GetType(WFGlobalVariable_List))
    info.AddValue("Name", m_Name)
    ' Nothing has no runtime type to call GetType on, so a null value is written with declared
    ' type Object.
    If m_Value Is Nothing Then
      info.AddValue("Value", Nothing, GetType(Object))
    Else
      info.AddValue("Value", m_Value, m_Value.GetType)
    End If
    info.AddValue("Type", CInt(m_VariableType))

    ' Version marker, read back first by the deserializing constructor.
    info.AddValue("Wersja2", 1)
  End Sub
#End Region


  '-------- Value access
#Region "Value access"
  <Browsable(False)> _
  Public Property Value() As Object
    Get
      ' Writes here do not mark the list dirty: the generated code depends only on names and
      ' types, not on values.
      SyncLock Me
        Return m_Value
      End SyncLock
    End Get
    Set(ByVal Value As Object)
      SyncLock Me
        m_Value = Value
      End SyncLock
    End Set
  End Property
  Private m_Value As Object

  ''' <summary>
  ''' The getter returns Nothing, not "", when Value is null. The setter parses by the current
  ''' VariableType, so the type must be set first; with IntegerType, "42" stores a boxed Integer 42,
  ''' and text the matching Parse rejects throws and leaves Value unchanged.
  ''' </summary>
  Public Property ValueToString() As String
    Get
      If Me.Value Is Nothing Then Return Nothing
      Return Me.Value.ToString
    End Get
    Set(ByVal Value As String)
      ' An empty string clears Value to Nothing for every type, StringType included, so "" cannot
      ' be stored through this setter.
      Select Case Value
        Case ""
          Me.Value = Nothing
          Return
      End Select

      Select Case Me.VariableType
        Case VariableTypes.IntegerType
          Me.Value = Integer.Parse(Value)

        Case VariableTypes.BooleanType
          Me.Value = Boolean.Parse(Value)

        Case VariableTypes.DoubleType
          Me.Value = Double.Parse(Value)

        Case VariableTypes.LongType
          Me.Value = Long.Parse(Value)

        Case VariableTypes.StringType
          Me.Value = Value                      'nothing to do

        Case VariableTypes.TimeSpanType
          Me.Value = System.TimeSpan.Parse(Value)
      End Select
    End Set
  End Property

#End Region


  '-------- List
#Region "List"
  <Browsable(False)> _
  Public ReadOnly Property WFGlobalVariableList() As WFGlobalVariable_List
    Get
      Return m_WFGlobalVariableList
    End Get
  End Property
  ''' <summary>
  ''' Set by the list's InsertItem and cleared by its RemoveItem; Friend so the list can maintain
  ''' the link without going through a setter.
  ''' </summary>
  Friend m_WFGlobalVariableList As WFGlobalVariable_List
#End Region


  '-------- Name
#Region "Name"
  Public Property Name() As String
    Get
      Return m_Name
    End Get
    Set(ByVal Value As String)
      ' Null, empty and any name containing a character invalid in file names are refused;
      ' assigning the current name again is a no-op and marks nothing dirty.
      If Value Is Nothing OrElse Value.Length = 0 OrElse _
                                  (Value.IndexOfAny(System.IO.Path.GetInvalidFileNameChars) >= 0) Then
        Throw New ApplicationException("Invalide name: " + Value)

      ElseIf m_Name <> Value Then
        ' Inside a list the requested name may come back with a suffix: renaming to "Speed" while
        ' another variable is named "Speed" yields "Speed2".
        If Not Me.WFGlobalVariableList Is Nothing Then
          ' The current name is cleared first so it does not count as taken.
          m_Name = Nothing
          m_Name = WFGlobalVariableList.MakeNameUnique(Value)

        Else
          m_Name = Value
        End If
        ' A rename changes a generated property name, so the list's cached code unit must be
        ' dropped.
        UstawDirty()
      End If
    End Set
  End Property
  Private m_Name As String = "Variable"
#End Region


  '-------- Type
#Region "Type"
  Public Property VariableType() As VariableTypes
    Get
      Return m_VariableType
    End Get
    Set(ByVal Value As VariableTypes)
      ' Changing type discards the old value for the new type's default; an Integer 5 becomes
      ' Double 0.0 when switched to DoubleType.
      If Value <> m_VariableType Then
        m_VariableType = Value
        SetDefaultValue()
        UstawDirty()
      End If
    End Set
  End Property


  ''' <summary>
  ''' Setting False is ignored; the type changes only when another Is* property is set True.
  ''' </summary>
  Public Property IsString() As Boolean
    Get
      Return m_VariableType = VariableTypes.StringType
    End Get
    Set(ByVal Value As Boolean)
      If Value = True Then VariableType = VariableTypes.StringType
    End Set
  End Property

  '-------
  Public Property IsInteger() As Boolean
    Get
      Return m_VariableType = VariableTypes.IntegerType
    End Get
    Set(ByVal Value As Boolean)
      If Value = True Then VariableType = VariableTypes.IntegerType
    End Set
  End Property


  Public Property IsBoolean() As Boolean
    Get
      Return m_VariableType = VariableTypes.BooleanType
    End Get
    Set(ByVal Value As Boolean)
      If Value = True Then VariableType = VariableTypes.BooleanType
    End Set
  End Property

  Public Property IsDouble() As Boolean
    Get
      Return m_VariableType = VariableTypes.DoubleType
    End Get
    Set(ByVal Value As Boolean)
      If Value = True Then VariableType = VariableTypes.DoubleType
    End Set
  End Property

  '--------
  Public Property IsLong() As Boolean
    Get
      Return m_VariableType = VariableTypes.LongType
    End Get
    Set(ByVal Value As Boolean)
      If Value = True Then VariableType = VariableTypes.LongType
    End Set
  End Property

  '--------
  Public Property IsTimeSpan() As Boolean
    Get
      Return m_VariableType = VariableTypes.TimeSpanType
    End Get
    Set(ByVal Value As Boolean)
      If Value = True Then VariableType = VariableTypes.TimeSpanType
    End Set
  End Property


  ''' <summary>
  ''' The display text is the name alone, not the value.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Me.Name
  End Function

  Private m_VariableType As VariableTypes
#End Region


  '-------- DefaultValue
#Region "DefaultValue"
  ''' <summary>
  ''' Assigns through the locked Value setter. Any numeric enum value outside the six members
  ''' throws; for example 5 gives "Unknown variable type: 5".
  ''' </summary>
  Public Sub SetDefaultValue()
    Select Case m_VariableType
      Case VariableTypes.DoubleType : Value = 0.0R
      Case VariableTypes.LongType : Value = 0L
      Case VariableTypes.StringType : Value = ""
      Case VariableTypes.BooleanType : Value = CType(False, Boolean)
      Case VariableTypes.IntegerType : Value = CType(0, Integer)
      Case VariableTypes.TimeSpanType : Value = System.TimeSpan.FromSeconds(0.0)
      Case Else : Throw New ApplicationException("Unknown variable type: " & CStr(CInt(m_VariableType)))
    End Select
  End Sub
#End Region

  ''' <summary>
  ''' Does nothing for a variable outside any list; otherwise clears the list's code-unit cache and
  ''' calls the list's OnItemChanged with this variable.
  ''' </summary>
  Public Sub UstawDirty()
    If Not m_WFGlobalVariableList Is Nothing Then
      m_WFGlobalVariableList.UstawDirty()
      m_WFGlobalVariableList.OnItemChanged(Me)
    End If
  End Sub


End Class



''' <summary>
''' Each variable belongs to at most one list at a time, names are kept unique within it, and
''' SetItem and ClearItems are refused, so variables leave only one by one through RemoveItem.
''' </summary>
<Serializable()> _
Public Class WFGlobalVariable_List
  Inherits CydaRio.Util_BindingList(Of WFGlobalVariable)
  Implements ISerializable


  <Browsable(False)> _
  Public ReadOnly Property Engine() As DccEngine
    Get
      Return m_Engine
    End Get
  End Property
  Private m_Engine As DccEngine

  ''' <summary>
  ''' Friend, so only code in this assembly creates lists, each tied to one engine.
  ''' </summary>
  Friend Sub New(ByVal Engine As DccEngine)
    m_Engine = Engine
  End Sub


#Region "Serialize"
  ''' <summary>
  ''' Items are restored through the base LoadFrom, the counterpart of SaveTo in GetObjectData, then
  ''' the engine reference.
  ''' </summary>
  Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    LoadFrom(info)
    Dim Wersja2 As Integer = info.GetInt32("Wersja2")

    m_Engine = CType(info.GetValue("Engine", GetType(DccEngine)), DccEngine)
  End Sub

  <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
    SaveTo(info)

    info.AddValue("Engine", m_Engine)
    info.AddValue("Wersja2", 1)
  End Sub
#End Region


  ''' <summary>
  ''' Supplies a blank variable (name "Variable", StringType, value "") for AddNew; the binding list
  ''' then adds it through InsertItem, which makes the name unique.
  ''' </summary>
  Protected Overrides Sub OnAddingNew(ByVal ee As System.ComponentModel.AddingNewEventArgs)
    Dim obj As New WFGlobalVariable
    ee.NewObject = obj

    MyBase.OnAddingNew(ee)
  End Sub

  ''' <summary>
  ''' The item is fetched before removal because afterwards the index no longer points to it.
  ''' IsInMoving skips both the unlink here and the other-list check and renaming in InsertItem, so
  ''' an item moved within the list keeps its link and its name.
  ''' </summary>
  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    Dim itm As WFGlobalVariable = Me(index)
    MyBase.RemoveItem(index)
    If Not IsInMoving Then itm.m_WFGlobalVariableList = Nothing
    Me.UstawDirty()
  End Sub

  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As WFGlobalVariable)
    ' An item still linked to another list is refused; it has to be removed there first.
    If Not IsInMoving AndAlso Not item.m_WFGlobalVariableList Is Nothing Then Throw New ApplicationException("Item in other list!")

    If Not IsInMoving Then item.Name = MakeNameUnique(item.Name)  '--uniqueness only if not in IsInMoving
    ' The back-reference is set before the base insert so handlers raised by the insert already
    ' see a linked item; if the insert throws, the item is unlinked again and the exception
    ' rethrown.
    Try
      item.m_WFGlobalVariableList = Me
      MyBase.InsertItem(index, item)
    Catch ex As Exception
      item.m_WFGlobalVariableList = Nothing
      Throw
    End Try
    ' A new variable adds a property to the generated code, so the cached unit is dropped.
    Me.UstawDirty()
  End Sub

  Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As WFGlobalVariable)
    Throw New NotSupportedException("SetItem")
  End Sub

  Default Public Shadows Property Item(ByVal index As Integer) As WFGlobalVariable
    Get
      Return MyBase.Item(index)
    End Get
    Set(ByVal Value As WFGlobalVariable)
      MyBase.Item(index) = Value
    End Set
  End Property

  ''' <summary>
  ''' Linear search returning the first match; an unknown name throws ApplicationException instead
  ''' of returning Nothing.
  ''' </summary>
  Default Public Shadows Property Item(ByVal name As String) As WFGlobalVariable
    Get
      For Each el As WFGlobalVariable In Me
        If el.Name = name Then Return el
      Next
      Throw New ApplicationException("Unknown global variable: " & name)
    End Get
    Set(ByVal Value As WFGlobalVariable)
      Dim olditem As WFGlobalVariable = Nothing
      For Each el As WFGlobalVariable In Me
        If el.Name = name Then
          olditem = el
          Exit For
        End If
      Next

      If olditem Is Nothing Then
        Throw New ApplicationException("Unknown global variable: " & name)
      End If
      ' Replacement goes through the index setter and therefore through SetItem.
      Me(Me.IndexOf(olditem)) = Value
    End Set
  End Property


#Region "Generate CCU"
  ''' <summary>
  ''' Builds class VelvatorEnv.Globals, derived from BrilaVia.GlobalsBase, whose constructor passes
  ''' this list to the base. Each variable becomes a typed property. A LongType variable "Speed"
  ''' gets a getter that returns Me.GetLong("Speed") and a setter that calls Me.SetLong("Speed",
  ''' value). The base class must therefore define a Get and a Set method for every type name used
  ''' below.
  ''' </summary>
  Public Function GenerateCCU() As CodeCompileUnit
    Dim ccu As New CodeCompileUnit
    ccu.ReferencedAssemblies.Add("System.Workflow.Activities")

    Dim ns As New CodeNamespace("VelvatorEnv")
    Dim cls As New CodeTypeDeclaration("Globals")
    cls.BaseTypes.Add("BrilaVia.GlobalsBase")
    cls.Attributes = MemberAttributes.Public

    ' constructor
    Dim [cstr] As New CodeConstructor
    [cstr].Attributes = MemberAttributes.Public
    [cstr].Parameters.Add(New CodeParameterDeclarationExpression(New CodeTypeReference(GetType(WFGlobalVariable_List)), "g"))
    [cstr].BaseConstructorArgs.Add(New CodeVariableReferenceExpression("g"))
    cls.Members.Add([cstr])

    For Each i As WFGlobalVariable In Me
      ' generate property
      Dim prop As New CodeMemberProperty
      prop.Attributes = MemberAttributes.Public
      prop.HasSet = True
      prop.HasGet = True
      ' The variable name becomes the property name verbatim, so names must also be valid
      ' identifiers in the generated code.
      prop.Name = i.Name
      ' Suffix that picks the base methods: DoubleType yields calls to GetDouble and SetDouble.
      Dim tipxx As String
      Select Case i.VariableType
        Case WFGlobalVariable.VariableTypes.IntegerType
          prop.Type = New CodeTypeReference(GetType(Integer))
          tipxx = "Integer"
        Case WFGlobalVariable.VariableTypes.DoubleType
          prop.Type = New CodeTypeReference(GetType(Double))
          tipxx = "Double"
        Case WFGlobalVariable.VariableTypes.LongType
          prop.Type = New CodeTypeReference(GetType(Long))
          tipxx = "Long"
        Case WFGlobalVariable.VariableTypes.StringType
          prop.Type = New CodeTypeReference(GetType(String))
          tipxx = "String"
        Case WFGlobalVariable.VariableTypes.BooleanType
          prop.Type = New CodeTypeReference(GetType(Boolean))
          tipxx = "Boolean"
        Case WFGlobalVariable.VariableTypes.TimeSpanType
          prop.Type = New CodeTypeReference(GetType(TimeSpan))
          tipxx = "TimeSpan"
        Case Else
          Throw New ApplicationException("Unknown global variable type: " & CStr(CInt(i.VariableType)))
      End Select

      ' The property name doubles as the lookup key passed to the base Get and Set methods, so
      ' renaming a variable changes both at once.
      prop.GetStatements.Add( _
        New CodeMethodReturnStatement( _
          New CodeMethodInvokeExpression(New CodeThisReferenceExpression, _
                                         "Get" + tipxx, _
                                         New CodeSnippetExpression("""" + i.Name + """"))))
      prop.SetStatements.Add( _
        New CodeMethodInvokeExpression(New CodeThisReferenceExpression, _
                                       "Set" + tipxx, _
                                       New CodeSnippetExpression("""" + i.Name + """"), _
                                       New CodeSnippetExpression("value")))
      cls.Members.Add(prop)
    Next

    ns.Types.Add(cls)
    ccu.Namespaces.Add(ns)
    Return ccu
  End Function

  ''' <summary>
  ''' Built on first read and cached until UstawDirty or Cache_Clear drops it; the next read
  ''' rebuilds it from the current names and types.
  ''' </summary>
  Public ReadOnly Property CodeCompiledUnit() As CodeCompileUnit
    Get
      If m_CodeCompiledUnit Is Nothing Then m_CodeCompiledUnit = GenerateCCU()
      Return m_CodeCompiledUnit
    End Get
  End Property
  Private m_CodeCompiledUnit As CodeCompileUnit


  Public Sub Cache_Clear()
    m_CodeCompiledUnit = Nothing    '.. code MUST regenerate!
  End Sub
#End Region


  ''' <summary>
  ''' Tries n, then n2, n3 and so on (n1 is never produced) until no variable in the list has that
  ''' name; with "Speed" and "Speed2" taken, "Speed" yields "Speed3", and an empty list returns n
  ''' unchanged. Every element's current name counts as taken, which is why the Name setter clears
  ''' its own name before calling this.
  ''' </summary>
  Public Function MakeNameUnique(ByVal n As String) As String
    Dim nowynazwa As String = n
    Dim nn As String
    Dim i As Integer = 1
    While True
      If i <> 1 Then
        nn = nowynazwa & i
      Else
        nn = nowynazwa
      End If
      Dim gotowe As Boolean = True
      For Each el As WFGlobalVariable In Me
        If Not el Is Me Then
          If nn = el.Name Then
            gotowe = False
            Exit For
          End If
        End If
      Next
      If gotowe Then Exit While
      i = i + 1
    End While
    Return nn
  End Function


  ''' <summary>
  ''' Clearing is refused; items have to be removed one by one so RemoveItem unlinks each.
  ''' </summary>
  Protected Overrides Sub ClearItems()
    Throw New NotSupportedException("ClearItems")
  End Sub

  ''' <summary>
  ''' For the list, being dirty only means its cached code unit is dropped so it regenerates on next
  ''' use.
  ''' </summary>
  Public Sub UstawDirty()
    Cache_Clear()
  End Sub

End Class
