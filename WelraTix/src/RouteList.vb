Imports CydaRio
Imports System.Security.Permissions
Imports System.Runtime.Serialization
Imports System.ComponentModel

<Serializable()> _
Public Class RouteList
  Inherits Util_BindingList(Of Route)
  Implements ISerializable

  ''' <summary>
  ''' Set by every constructor path, and assigned as Engine to each route inserted.
  ''' </summary>
  Private m_Engine As DccEngine
  Public ReadOnly Property Engine() As DccEngine
    Get
      Return m_Engine
    End Get
  End Property

  Public Sub New(ByVal Engine As DccEngine)
    If Engine Is Nothing Then
      Throw New ArgumentException("Engine can't be null!")
    End If
    m_Engine = Engine
  End Sub

  ' This constructor is used to deserialize values.
  Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

    ' Reads back what GetObjectData writes: the list contents through LoadFrom, then Wersja2 and
    ' the shared DccEngine reference.
    LoadFrom(info)
    Dim Wer As Int32 = info.GetInt32("Wersja2")
    m_Engine = DirectCast(info.GetValue("Engine", GetType(DccEngine)), DccEngine)
  End Sub

  <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

    SaveTo(info)
    info.AddValue("Engine", m_Engine)
    info.AddValue("Wersja2", 1)
  End Sub

  ''' <summary>
  ''' BindingList.AddNew raises AddingNew through this method, so AddNew always throws. Routes must
  ''' go in through Add or Insert.
  ''' </summary>
  Protected Overrides Sub OnAddingNew(ByVal e As AddingNewEventArgs)
    Throw New NotSupportedException("AddNew")
  End Sub

  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Route)
    ' While IsInMoving is set, the repeat check and the renaming are skipped.
    If Not IsInMoving Then
      For Each xr As Route In Me
        If xr Is item Then
          Throw New ApplicationException("Route was already added to Engine.Routes!")
        End If
      Next
      ' Appends the first free number from 2 up. With Route and Route2 present, a new Route
      ' becomes Route3. The item is not in the list yet, so it never clashes with itself.
      Dim BaseName As String = item.Name
      Dim NewName As String
      Dim Unique As Boolean
      Dim Nr As Int32 = 1
      Do
        If Nr <> 1 Then
          NewName = BaseName & CStr(Nr)
        Else
          NewName = BaseName
        End If
        Unique = True
        For Each xr As Route In Me
          If NewName = xr.Name Then
            Unique = False
            Exit For
          End If
        Next
        If Unique Then Exit Do
        Nr += 1
      Loop
      item.Name = NewName
    End If
    MyBase.InsertItem(index, item)
    ' Engine is assigned only after the base insert succeeds.
    item.Engine = m_Engine
  End Sub

  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    ' Read before removal, because afterwards the index no longer points at this route. The engine
    ' link is kept while IsInMoving is set.
    Dim xe As Route = Item(index)
    MyBase.RemoveItem(index)
    If Not IsInMoving Then
      xe.Engine = Nothing
    End If
  End Sub

End Class
