Imports CydaRio
Imports System.Security.Permissions
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Collections.Generic

<Serializable()> _
Public Class TrainGroup_Trains
  Inherits Util_BindingList(Of Train)
  Implements ISerializable


  ''' <summary>
  ''' Group owning this list. Each train inserted gets this group added to its TrainGroups, which
  ''' keeps both sides of the many-to-many link in step.
  ''' </summary>
  Private m_TrainGroup As TrainGroup
  Public ReadOnly Property TrainGroup() As TrainGroup
    Get
      Return m_TrainGroup
    End Get
  End Property

  Public Sub New(ByVal TrainGroup As TrainGroup)
    If TrainGroup Is Nothing Then
      Throw New ArgumentException("TrainGroup can't be null!")
    End If
    m_TrainGroup = TrainGroup
  End Sub

  ' This constructor is used to deserialize values.
  Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

    ' Restores the list contents, then the owning group stored under TrainGroup by GetObjectData.
    LoadFrom(info)
    Dim Wer As Int32 = info.GetInt32("Wersja2")
    m_TrainGroup = DirectCast(info.GetValue("TrainGroup", GetType(TrainGroup)), TrainGroup)
  End Sub

  <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

    SaveTo(info)
    info.AddValue("TrainGroup", m_TrainGroup)
    info.AddValue("Wersja2", 1)
  End Sub


  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Train)
    Dim i As Int32
    ' A train may appear only once in a group, and a repeat insert throws with the resource
    ' message.
    i = IndexOf(item)
    If i >= 0 Then
      Throw New ApplicationException(My.Resources.Train_Group_UniqueTrain)
    End If
    ' The base insert comes before the back-link. When the train's group list mirrors the link
    ' back, the IndexOf check above finds the train already present, so the round trip stops after
    ' one pass.
    MyBase.InsertItem(index, item)

    If item.TrainGroups.IndexOf(Me.TrainGroup) < 0 Then
      item.TrainGroups.Add(Me.TrainGroup)
    End If
  End Sub

  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    Dim xe As Train = Item(index)
    MyBase.RemoveItem(index)

    ' The base removal comes first, so a mirrored removal from the train's side finds nothing left
    ' here. The check also skips trains whose link is already gone.
    If xe.TrainGroups.IndexOf(Me.TrainGroup) >= 0 Then
      xe.TrainGroups.Remove(Me.TrainGroup)
    End If
  End Sub

End Class

<Serializable()> _
Public Class Train_Groups
  Inherits Util_BindingList(Of TrainGroup)
  Implements ISerializable

  ''' <summary>
  ''' Train owning this list. It is the mirror of TrainGroup_Trains.
  ''' </summary>
  Private m_Train As Train
  Public ReadOnly Property Train() As Train
    Get
      Return m_Train
    End Get
  End Property

  Public Sub New(ByVal Train As Train)
    If Train Is Nothing Then
      Throw New ArgumentException("Train can't be null!")
    End If
    m_Train = Train
  End Sub

  ' This constructor is used to deserialize values.
  Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

    LoadFrom(info)
    Dim Wer As Int32 = info.GetInt32("Wersja2")
    m_Train = DirectCast(info.GetValue("Train", GetType(Train)), Train)
  End Sub

  <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

    SaveTo(info)
    info.AddValue("Train", m_Train)
    info.AddValue("Wersja2", 1)
  End Sub


  ''' <summary>
  ''' Same rules as TrainGroup_Trains.InsertItem, seen from the train. A group may be added once,
  ''' and after the base insert the train is added to the group's Trains. That list's own InsertItem
  ''' then finds this group already listed here and does not add it again.
  ''' </summary>
  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As TrainGroup)
    Dim i As Int32
    i = IndexOf(item)
    If i >= 0 Then
      Throw New ApplicationException(My.Resources.Train_Group_UniqueGroup)
    End If
    MyBase.InsertItem(index, item)

    If item.Trains.IndexOf(Me.Train) < 0 Then
      item.Trains.Add(Me.Train)
    End If
  End Sub

  ''' <summary>
  ''' Removes from this list first, then unlinks the train from the group's Trains if it is still
  ''' there.
  ''' </summary>
  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    Dim xe As TrainGroup = Item(index)
    MyBase.RemoveItem(index)

    If xe.Trains.IndexOf(Me.Train) >= 0 Then
      xe.Trains.Remove(Me.Train)
    End If
  End Sub

End Class

''' <summary>
''' Named set of trains. Name and Description raise PropertyChanging and PropertyChanged, and any
''' edit of the train list raises PropertyChanged for Trains.
''' </summary>
<Serializable()> _
Public Class TrainGroup
  Implements ISerializable
  Implements INotifyPropertyChanged, INotifyPropertyChanging

  ''' <summary>
  ''' Default name comes from resources. TrainGroup_List renames it on insert if it clashes.
  ''' </summary>
  Private m_Name As String = My.Resources.Train_Group_DefaultName
  Private m_Description As String
  ''' <summary>
  ''' Created with this group as owner, and this also happens before the deserialization constructor
  ''' body runs.
  ''' </summary>
  Private m_Trains As New TrainGroup_Trains(Me)

  Public Property Name() As String
    Get
      Return m_Name
    End Get
    Set(ByVal value As String)
      ' Nothing is rejected, and setting an equal value raises no events.
      If value Is Nothing Then
        Throw New ArgumentException("Name can't be null!")
      End If
      If m_Name <> value Then
        OnPropertyChanging("Name")
        m_Name = value
        OnPropertyChanged("Name")
      End If
    End Set
  End Property

  Public Property Description() As String
    Get
      Return m_Description
    End Get
    Set(ByVal value As String)
      ' Description accepts Nothing. VB string comparison treats Nothing and an empty string as
      ' equal, so switching between them raises no events.
      If m_Description <> value Then
        OnPropertyChanging("Description")
        m_Description = value
        OnPropertyChanged("Description")
      End If
    End Set
  End Property

  Public ReadOnly Property Trains() As TrainGroup_Trains
    Get
      Return m_Trains
    End Get
  End Property

  Private Sub Trains_ListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
    OnPropertyChanged("Trains")
  End Sub

  ''' <summary>
  ''' Each constructor subscribes to ListChanged, because that handler is what turns list edits into
  ''' a Trains property change.
  ''' </summary>
  Public Sub New()
    AddHandler m_Trains.ListChanged, AddressOf Trains_ListChanged
  End Sub

  Public Sub New(ByVal Name As String)
    ' Uses the name as the description too.
    Me.New(Name, Name)
  End Sub

  Public Sub New(ByVal Name As String, ByVal Desc As String)
    ' Goes through the property setters, so a Nothing name throws here.
    Me.Name = Name
    Description = Desc
    AddHandler m_Trains.ListChanged, AddressOf Trains_ListChanged
  End Sub

  ' This constructor is used to deserialize values.
  Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    Dim Wer As Int32 = info.GetInt32("Wersja")
    m_Name = info.GetString("Name")
    m_Description = info.GetString("Desc")
    ' Trains is stored only from Wersja 2 on. Older data keeps the empty list from the field
    ' initializer.
    If Wer >= 2 Then
      m_Trains = DirectCast(info.GetValue("Trains", GetType(TrainGroup_Trains)), TrainGroup_Trains)
    End If
    ' The handler is attached here too, because the deserialization path does not run the other
    ' constructors.
    AddHandler m_Trains.ListChanged, AddressOf Trains_ListChanged
  End Sub

  <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
    info.AddValue("Name", m_Name)
    info.AddValue("Desc", m_Description)
    ' Written with an explicit type, so the deserialization constructor's GetValue finds a
    ' TrainGroup_Trains.
    info.AddValue("Trains", m_Trains, GetType(TrainGroup_Trains))
    info.AddValue("Wersja", 2)
  End Sub

  Private Event PropertyChangedEvent As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
  Private Event PropertyChangingEvent As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

  ''' <summary>
  ''' The overloads taking a property name build the event arguments. They then call the overridable
  ''' sender-and-arguments versions, which a derived class can override to see every notification.
  ''' </summary>
  Protected Sub OnPropertyChanging(ByVal propName As String)
    OnPropertyChanging(Me, New System.ComponentModel.PropertyChangingEventArgs(propName))
  End Sub
  Public Overridable Sub OnPropertyChanging(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangingEventArgs)
    RaiseEvent PropertyChangingEvent(sender, arg)
  End Sub

  Protected Sub OnPropertyChanged(ByVal propName As String)
    OnPropertyChanged(Me, New PropertyChangedEventArgs(propName))
  End Sub
  Public Overridable Sub OnPropertyChanged(ByVal sender As Object, ByVal arg As PropertyChangedEventArgs)
    RaiseEvent PropertyChangedEvent(sender, arg)
  End Sub

  Public Overrides Function ToString() As String
    Return Name
  End Function
End Class

''' <summary>
''' Engine-level list of groups. Inserting renames clashing names, and removing a group unlinks its
''' trains and drops the AutoRun settings that refer to it.
''' </summary>
<Serializable()> _
Public Class TrainGroup_List
  Inherits Util_BindingList(Of TrainGroup)
  Implements ISerializable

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
  ''' Names are made unique as in RouteList: with Group and Group2 present, a new Group becomes
  ''' Group3. Unlike RouteList, there is no check for the same instance being inserted twice.
  ''' </summary>
  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As TrainGroup)
    If Not IsInMoving Then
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
        For Each xg As TrainGroup In Me
          If NewName = xg.Name Then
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
  End Sub

  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    Dim xe As TrainGroup = Item(index)
    If Not IsInMoving Then
      ' Removing at index 0 until Count is 0 avoids enumerating a list that shrinks. Each removal
      ' also unlinks the train from this group.
      Do While xe.Trains.Count > 0
        xe.Trains.RemoveAt(0)
      Loop
      For Each xa As AutoRun In Engine.AutoRuns
        ' Walks backwards so that removing an entry does not shift the ones still to be checked.
        ' Engine.AutoRuns is reached through m_Engine, so the engine must be set.
        For i As Int32 = xa.TrainGroupProps.Count - 1 To 0 Step -1
          If xa.TrainGroupProps(i).TrainGroup Is xe Then
            xa.TrainGroupProps.Remove(xa.TrainGroupProps(i))
          End If
        Next
      Next
    End If
    ' The group leaves this list only after its trains and AutoRun references are cleared.
    MyBase.RemoveItem(index)
  End Sub

End Class
