' One step of a Route: a cell, plus the corner the path enters by and the corner it leaves by.
' Setting Route moves the node between routes' node lists, clearing Cell first. Setting Cell keeps
' the cell's RouteNodes list and its two highlight slots in step, and it is allowed only once a
' Route is set and the cell belongs to the route's engine. Changes raise
' PropertyChanging/PropertyChanged and mark the owning route dirty. Highlighted_Update claims or
' frees one of the cell's two highlight slots, depending on whether this node's route is the
' engine's highlighted route.
Imports System.ComponentModel
Imports System.Runtime.Serialization

<Serializable()> _
Public Class RouteNode
    Implements ISerializable, INotifyPropertyChanged, INotifyPropertyChanging



    Private m_Route As Route
    Private m_EnterCorner, m_KierunekDo As Corners, m_Cell As CellBase



    Public Property Route As Route
        Get
            Return m_Route
        End Get

        Set(ByVal value As Route)


            ' Reassigning the same route is a no-op, so the node is not removed and re-added.
            If value Is m_Route Then Exit Property

            ' Nothing is allowed so a node can be detached, but a non-null route must already
            ' belong to an engine.
            If value IsNot Nothing AndAlso value.Engine Is Nothing Then
                Throw New NotSupportedException(My.Resources.EnginePassageItem_SetPassage_NoEngine)
            End If

            ' The cell is cleared while the old route is still set, because the Cell setter throws
            ' without a Route and reads Route.IsTemporary to decide whether to unregister.
            If Me.Cell IsNot Nothing Then
                Me.Cell = Nothing 'na pewno bez podswietlenia, wiec nie ma komunikatu
            End If

            ' These calls change the route's inner m_Nodes list directly, and the IndexOf guards
            ' keep the remove and the add from acting twice.
            If m_Route IsNot Nothing AndAlso m_Route.Nodes.IndexOf(Me) >= 0 Then
                m_Route.m_Nodes.Remove(Me)
            End If

            m_Route = value

            If m_Route IsNot Nothing AndAlso m_Route.Nodes.IndexOf(Me) < 0 Then
                m_Route.m_Nodes.Add(Me)
            End If

            ' Runs after the assignment, so it marks the new route dirty, and does nothing when
            ' the route is now Nothing.
            Me.UstawDirty()

        End Set
    End Property

    Public Property EnterCorner As Corners
        Get
            Return m_EnterCorner
        End Get
        Set(ByVal value As Corners)
            ' An unchanged value returns before any events fire or the route is marked dirty.
            If m_EnterCorner = value Then Exit Property
            OnPropertyChanging("EnterCorner")
            m_EnterCorner = value
            OnPropertyChanged("EnterCorner")
        End Set
    End Property
    Public Property LeaveCorner As Corners
        Get
            Return m_KierunekDo
        End Get
        Set(ByVal value As Corners)
            If m_KierunekDo = value Then Exit Property
            OnPropertyChanging("LeaveCorner")
            m_KierunekDo = value
            OnPropertyChanged("LeaveCorner")
        End Set
    End Property

    Public Property Cell As CellBase
        Get
            Return m_Cell
        End Get

        Set(ByVal value As CellBase)

            If Me.Route Is Nothing Then
                Throw New NotSupportedException(My.Resources.EnginePassageItem_SetItem_NoEngine)
            End If

            ' Nothing clears the cell; any other cell must be bound to the same engine as this
            ' node's route.
            If value IsNot Nothing Then
                If value.Engine Is Nothing Then
                    Throw New NotSupportedException(My.Resources.EnginePassageItem_SetItem_NoBindToPanel)
                End If
                If value.Engine IsNot Me.Route.Engine Then
                    Throw New NotSupportedException(My.Resources.EnginePassageItem_SetItem_WrongEngine)
                End If
            End If

            OnPropertyChanging("Cell")


            If m_Cell IsNot Nothing Then
                ' Temporary routes never register their nodes in the cell's RouteNodes, which
                ' keeps this removal matched with the add below. A slot still held by this node is
                ' emptied and the cell refreshed.
                If Me.Route.IsTemporary = False Then m_Cell.RouteNodes.Remove(Me)
                If m_Cell._Podswietlenie_Przebieg(0) Is Me Then
                    m_Cell._Podswietlenie_Przebieg(0) = Nothing
                    m_Cell.Podswietlanie_Aktualizuj()
                ElseIf m_Cell._Podswietlenie_Przebieg(1) Is Me Then
                    m_Cell._Podswietlenie_Przebieg(1) = Nothing
                    m_Cell.Podswietlanie_Aktualizuj()
                End If
            End If

            m_Cell = value
            If m_Cell IsNot Nothing Then
                If Me.Route.IsTemporary = False Then m_Cell.RouteNodes.Add(Me)
                ' Claims a highlight slot right away if this route is the one currently
                ' highlighted.
                Me.Highlighted_Update()
            End If

            OnPropertyChanged("Cell")
        End Set
    End Property


    Public Overridable Sub Zwrotnica_OnZmienionoStan()
        If Me.Route IsNot Nothing Then Me.Route.Zwrotnica_OnZmienionoStan(Me)
    End Sub

#Region " INotifyPropertyChanging, "

    Private Event PropertyChangedEvent As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private Event PropertyChangingEvent As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Protected Sub OnPropertyChanging(ByVal propName As String)
        OnPropertyChanging(Me, New PropertyChangingEventArgs(propName))
    End Sub
    Public Overridable Sub OnPropertyChanging(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangingEventArgs)
        RaiseEvent PropertyChangingEvent(sender, arg)
    End Sub

    ''' <summary>
    ''' Only the Changed side marks the route dirty, so every property routed through here dirties
    ''' it once per change.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal propName As String)
        OnPropertyChanged(Me, New PropertyChangedEventArgs(propName))
        Me.UstawDirty()
    End Sub
    Public Overridable Sub OnPropertyChanged(ByVal sender As Object, ByVal arg As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent PropertyChangedEvent(sender, arg)
    End Sub

#End Region

    Public Sub New()
    End Sub
    Public Sub New(ByVal Przebieg As Route)
        Me.Route = Przebieg
    End Sub

    ''' <summary>
    ''' Kopiowanie
    ''' </summary>
    Public Sub New(ByVal Przebieg As Route, ByVal Element As CellBase, ByVal KierunekZ As Corners, ByVal KierunekDo As Corners)
        ' Route must be set before Cell, because the Cell setter throws without one. The corners
        ' are set first so the cell sees the final directions.
        Me.Route = Przebieg
        EnterCorner = KierunekZ
        LeaveCorner = KierunekDo
        Me.Cell = Element
    End Sub

#Region " Zapisywanie z formatterem "

    ''' <summary>
    ''' Fields are assigned directly, so no node-list, RouteNodes or highlight registration happens
    ''' and no engine checks run.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

        Dim ver As Integer
        ver = info.GetInt32("Wersja")

        m_Route = DirectCast(info.GetValue("Przebieg", GetType(Route)), Route)
        m_EnterCorner = DirectCast(info.GetInt32("KierunekZ"), Corners)
        m_KierunekDo = DirectCast(info.GetInt32("KierunekDo"), Corners)
        m_Cell = DirectCast(info.GetValue("Element", GetType(CellBase)), CellBase)

    End Sub

    <Security.Permissions.SecurityPermission( _
    Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

        info.AddValue("Wersja", 1)
        info.AddValue("Przebieg", m_Route)
        ' Corners are stored as Int32 and cast back from GetInt32 on load.
        info.AddValue("KierunekZ", CInt(m_EnterCorner))
        info.AddValue("KierunekDo", CInt(m_KierunekDo))
        info.AddValue("Element", m_Cell)

    End Sub

#End Region

    ''' <summary>
    ''' Compares the cell by reference and the corners by value. rn must not be Nothing.
    ''' </summary>
    Public Function IsEqualTo(ByVal rn As RouteNode) As Boolean


        Return Me.Cell Is rn.Cell AndAlso Me.EnterCorner = rn.EnterCorner AndAlso Me.LeaveCorner = rn.LeaveCorner


    End Function

    ''' <summary>
    ''' The cell holds up to two highlighting nodes in slots 0 and 1. Example: slot 0 holds another
    ''' route's node and slot 1 is empty, so this node takes slot 1. When both slots hold other
    ''' nodes, slot 1 is overwritten.
    ''' </summary>
    Public Sub Highlighted_Update()


        If Me.Cell IsNot Nothing Then
            'Aktualizuj
            If WezEngine IsNot Nothing AndAlso WezEngine.Routes_Highlighted Is Me.Route Then 'aktualizuj
                If Me.Cell._Podswietlenie_Przebieg(0) Is Me Then
                    Me.Cell.Podswietlanie_Aktualizuj()
                ElseIf Me.Cell._Podswietlenie_Przebieg(1) Is Me Then
                    Me.Cell.Podswietlanie_Aktualizuj()
                ElseIf Me.Cell._Podswietlenie_Przebieg(0) Is Nothing Then
                    Me.Cell._Podswietlenie_Przebieg(0) = Me
                    Me.Cell.Podswietlanie_Aktualizuj()
                Else
                    Me.Cell._Podswietlenie_Przebieg(1) = Me
                    Me.Cell.Podswietlanie_Aktualizuj()
                End If
                'Odznacz
            Else
                If Me.Cell._Podswietlenie_Przebieg(0) Is Me Then
                    Me.Cell._Podswietlenie_Przebieg(0) = Nothing
                    Me.Cell.Podswietlanie_Aktualizuj()
                ElseIf Me.Cell._Podswietlenie_Przebieg(1) Is Me Then
                    Me.Cell._Podswietlenie_Przebieg(1) = Nothing
                    Me.Cell.Podswietlanie_Aktualizuj()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when the node has no route.
    ''' </summary>
    Public Function WezEngine() As DccEngine
        If Me.Route Is Nothing Then Return Nothing
        Return Me.Route.Engine
    End Function

    Public Sub UstawDirty()
        If Me.Route Is Nothing Then Exit Sub
        Me.Route.SetDirty()
    End Sub

End Class
