' Holds two serializable types: an entry that pairs a TrainGroup with an exclusion flag, and a
' binding list of such entries owned by an AutoRun. The entry raises a changing event before a
' real change to either property and a changed event after it. Both types write a version integer
' next to their fields through ISerializable. The list lets its base store and restore the items,
' then adds its owner, and it refuses to insert an entry that IndexOf already finds.
Imports System.Runtime.Serialization

<Serializable()> _
Public Class AutoRun_TrainGroupProp
    Implements ISerializable, System.ComponentModel.INotifyPropertyChanged, System.ComponentModel.INotifyPropertyChanging
    'Serializable;
    Private m_TrainGroup As TrainGroup
    Private m_Exclusion As Boolean

    'Properties
    'Common
    Public Property TrainGroup() As TrainGroup
        Get
            Return m_TrainGroup
        End Get

        Set(ByVal value As TrainGroup)
            ' This compares references, so assigning the group already held, or Nothing over
            ' Nothing, raises no events.
            If Not (value Is m_TrainGroup) Then
                OnPropertyChanging("TrainGroup")
                m_TrainGroup = value
                OnPropertyChanged("TrainGroup")
            End If
        End Set
    End Property

    Public Property IsExclusion() As Boolean
        Get
            Return m_Exclusion
        End Get
        Set(ByVal value As Boolean)
            If m_Exclusion <> value Then
                ' The notifications carry the name "Exclusion", not "IsExclusion", so listeners
                ' that match on the property name must use this string.
                OnPropertyChanging("Exclusion")
                m_Exclusion = value
                OnPropertyChanged("Exclusion")
            End If
        End Set
    End Property

    Public Sub New(ByVal Group As TrainGroup)
        ' The exclusion flag starts as False, and Group is stored as given, even if it is Nothing.
        m_TrainGroup = Group
    End Sub
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' The version is read but not used, and every key written by GetObjectData must exist,
        ' because a missing key makes these getters throw.
        Dim Wer As Integer = info.GetInt32("Wersja")
        m_TrainGroup = DirectCast(info.GetValue("TrainGroup", GetType(TrainGroup)), TrainGroup)
        m_Exclusion = info.GetBoolean("Exclusion")
    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) _
        Implements ISerializable.GetObjectData
        ' These key names must match the ones read in the deserializing constructor.
        info.AddValue("TrainGroup", m_TrainGroup, GetType(TrainGroup))
        info.AddValue("Exclusion", m_Exclusion)
        'Versja
        info.AddValue("Wersja", 1)
    End Sub

    Public Function Clone() As AutoRun_TrainGroupProp
        ' The copy shares the same TrainGroup instance and copies only the flag.
        Dim res As New AutoRun_TrainGroupProp(Me.TrainGroup)
        With res
            .IsExclusion = IsExclusion
        End With
        Return res
    End Function


    ''' <summary>
    ''' Because the events are Private, outside code can only subscribe through the
    ''' INotifyPropertyChanged and INotifyPropertyChanging interfaces.
    ''' </summary>
    Private Event PropertyChanged(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Private Event PropertyChanging(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangingEventArgs) Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    Protected Sub OnPropertyChanging(ByVal propName As String)
        OnPropertyChanging(Me, New System.ComponentModel.PropertyChangingEventArgs(propName))
    End Sub

    ''' <summary>
    ''' This is public and overridable, so callers can raise the event with a sender other than this
    ''' entry.
    ''' </summary>
    Public Overridable Sub OnPropertyChanging(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangingEventArgs)
        RaiseEvent PropertyChanging(sender, arg)
    End Sub


    Protected Sub OnPropertyChanged(ByVal propName As String)
        OnPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Public Overridable Sub OnPropertyChanged(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, arg)
    End Sub

    Public Overrides Function ToString() As String
        If TrainGroup IsNot Nothing Then
            Return TrainGroup.Name
        Else
            ' With no group, the result is Nothing rather than an empty string.
            Return Nothing
        End If
    End Function
End Class


<Serializable()> _
Public Class AutoRun_TrainGroupProp_List
    Inherits CydaRio.Util_BindingList(Of AutoRun_TrainGroupProp)
    Implements ISerializable
    'Serializable;
    Private m_AutoRun As AutoRun
    ''' <summary>
    ''' Section containing this TrainGroup_List
    '''  Always != Nothing, cannot be changed.
    ''' </summary>
    Public ReadOnly Property AutoRun() As AutoRun
        Get
            Return m_AutoRun
        End Get
    End Property

    Public Sub New(ByVal Parent As AutoRun)
        MyBase.New()
        ' This guard keeps the owner always set, as the AutoRun property promises.
        If Parent Is Nothing Then
            Throw New ArgumentException("Parent can't be null!")
        End If
        m_AutoRun = Parent
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' The base restores its items from the same info before the owner is read.
        MyBase.LoadFrom(info)
        Dim ver As Integer = info.GetInt32("Wersja2")
        m_AutoRun = DirectCast(info.GetValue("AutoRun", GetType(AutoRun)), AutoRun)
    End Sub
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        MyBase.SaveTo(info)
        ' The owner is written as part of the object graph, so AutoRun itself must be
        ' serializable.
        info.AddValue("AutoRun", m_AutoRun)
        'Versja
        info.AddValue("Wersja2", 1)
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As AutoRun_TrainGroupProp)
        Dim present As Integer = MyBase.IndexOf(item)
        ' A duplicate throws before the base inserts anything, so the list is left unchanged.
        If present >= 0 Then
            Throw New ApplicationException("AutoRun_TrainGroupProp_List: item on list must be unique")
        End If
        MyBase.InsertItem(index, item)
    End Sub
End Class
