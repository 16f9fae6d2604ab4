' Defines named tabs that group trains and a bindable list of them tied to a DccEngine. Each tab
' raises PropertyChanging before and PropertyChanged after a real change to Name or Description.
' When the list is not moving items, it gives each inserted tab a unique name by appending a
' counter. It refuses to remove the last tab or any tab that one of the engine's trains still
' refers to. Both types serialize through ISerializable with a version entry that is read back
' without checking its value.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports System.Security.Permissions
Imports CydaRio

<Serializable> Public Class Train_Tab
    Implements ISerializable, INotifyPropertyChanged, INotifyPropertyChanging
    Private m_Name As String = My.Resources.Train_Tab_DefaultName
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal v As String)
            ' A null Name is rejected, but Description accepts null.
            If v Is Nothing Then
                Throw New ArgumentException("Name can't be null!")
            End If
            ' Assigning an equal value returns early, so no change events fire.
            If m_Name = v Then Return
            OnPropertyChanging("Name")
            m_Name = v
            OnPropertyChanged("Name")
        End Set
    End Property
    Private m_Description As String
    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal v As String)
            If m_Description = v Then Return
            OnPropertyChanging("Description")
            m_Description = v
            OnPropertyChanged("Description")
        End Set
    End Property
    Public Sub New()

    End Sub
    ''' <summary>
    ''' With only a name given, the description starts as a copy of it.
    ''' </summary>
    Public Sub New(ByVal Name As String)
        Me.Name = Name
        Description = Name
    End Sub
    Public Sub New(ByVal Name As String, ByVal Desc As String)
        Me.Name = Name
        Description = Desc
    End Sub

    ''' <summary>
    ''' Fields are assigned directly, so the null check and change events are bypassed on load.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        info.GetInt32("Wersja")
        m_Name = info.GetString("Name")
        m_Description = info.GetString("Desc")
    End Sub

    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)>
    Public Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("Name", m_Name)
        info.AddValue("Desc", m_Description)
        info.AddValue("Wersja", 1)
    End Sub

    ''' <summary>
    ''' The events are private but implement the interface members, so handlers attach through
    ''' INotifyPropertyChanged and INotifyPropertyChanging.
    ''' </summary>
    Private Event PropertyChangedEvent(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Private Event PropertyChangingEvent(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangingEventArgs) Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    Protected Sub OnPropertyChanging(ByVal propName As String)
        OnPropertyChanging(Me, New System.ComponentModel.PropertyChangingEventArgs(propName))
    End Sub
    ''' <summary>
    ''' Both string overloads route through these overridable methods, so a derived class can change
    ''' how each event is raised.
    ''' </summary>
    Overridable Sub OnPropertyChanging(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangingEventArgs)
        RaiseEvent PropertyChangingEvent(sender, arg)
    End Sub
    Protected Sub OnPropertyChanged(ByVal propName As String)
        OnPropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Overridable Sub OnPropertyChanged(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent PropertyChangedEvent(sender, arg)
    End Sub
    ''' <summary>
    ''' Returning Name makes bound controls display the tab's name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
<Serializable> Public Class Train_Tab_List
    Inherits Util_BindingList(Of Train_Tab)
    Implements ISerializable
    Private m_Engine As DccEngine
    Public ReadOnly Property Engine() As DccEngine
        Get
            Return m_Engine
        End Get
    End Property

    ''' <summary>
    ''' A null engine is rejected here because RemoveItem scans m_Engine.Trains.
    ''' </summary>
    Public Sub New(ByVal Engine As DccEngine)
        If Engine Is Nothing Then
            Throw New ArgumentException("Engine can't be null!")
        End If
        m_Engine = Engine

    End Sub
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        LoadFrom(info)
        info.GetInt32("Wersja2")
        m_Engine = CType(info.GetValue("Engine", GetType(DccEngine)), DccEngine)
    End Sub

    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        SaveTo(info)
        info.AddValue("Engine", m_Engine)
        info.AddValue("Wersja2", 1)
    End Sub

    ''' <summary>
    ''' When IsInMoving is true, the tab keeps its current name and is inserted unchanged.
    ''' </summary>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Train_Tab)
        If Not IsInMoving Then
            Dim BaseName As String = item.Name
            Dim NewName As String
            Dim NewNameOK As Boolean
            Dim Cnt As Integer = 1
            ' Candidates are BaseName, then BaseName2, BaseName3, and so on. For example, with
            ' "Tab" and "Tab2" present, inserting "Tab" ends as "Tab3".
            Do
                If Cnt = 1 Then
                    NewName = BaseName
                Else
                    NewName = BaseName & Cnt
                End If
                NewNameOK = True
                ' Every existing tab is compared, so each insert costs one pass per candidate
                ' name.
                For Each T As Train_Tab In Me
                    If NewName = T.Name Then
                        NewNameOK = False
                        Exit For
                    End If
                Next
                If NewNameOK Then Exit Do
                Cnt = Cnt + 1
            Loop
            ' Renaming goes through the Name property, so the tab raises its change events if the
            ' name differs.
            item.Name = NewName
        End If
        MyBase.InsertItem(index, item)
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Dim Tab As Train_Tab = Item(index)
        ' The last remaining tab can never be removed. This check runs before the train scan.
        If Count <= 1 Then
            Throw New ApplicationException(My.Resources.Train_Tab_List_DeleteLast)
        End If
        ' Matching is by reference, so a tab is in use only if a train holds this exact object.
        For Each tr As Train In m_Engine.Trains
            If tr.TrainTab Is Tab Then
                Throw New ApplicationException(My.Resources.Train_Tab_List_DeleteNotEmpty)
            End If
        Next
        MyBase.RemoveItem(index)
    End Sub
End Class
