' Stand-in for WF3's System.Workflow.ComponentModel.DependencyObject and DependencyProperty: a
' property store keyed by registered properties. A value may be an ActivityBind: while the
' workflow runs, GetValue reads and SetValue writes the bound member; before it runs (design
' time) GetValue gives the default and SetValue replaces the bind.
Imports System.ComponentModel

Namespace System.Workflow.ComponentModel

    Public NotInheritable Class DependencyProperty
        Private Shared ReadOnly Registered As New List(Of DependencyProperty)

        Private ReadOnly m_Name As String
        Private ReadOnly m_PropertyType As Type
        Private ReadOnly m_OwnerType As Type
        Friend ReadOnly DefaultValue As Object

        Friend Sub New(ByVal name As String, ByVal propertyType As Type, ByVal ownerType As Type, ByVal defaultValue As Object)
            m_Name = name
            m_PropertyType = propertyType
            m_OwnerType = ownerType
            If defaultValue Is Nothing AndAlso propertyType.IsValueType Then defaultValue = Activator.CreateInstance(propertyType)
            Me.DefaultValue = defaultValue
            SyncLock Registered
                For Each dp As DependencyProperty In Registered
                    If dp.m_OwnerType Is ownerType AndAlso dp.m_Name = name Then Throw New ArgumentException("Property " & name & " is already registered on " & ownerType.FullName)
                Next
                Registered.Add(Me)
            End SyncLock
        End Sub

        Public Shared Function Register(ByVal name As String, ByVal propertyType As Type, ByVal ownerType As Type) As DependencyProperty
            Return New DependencyProperty(name, propertyType, ownerType, Nothing)
        End Function

        ''' <summary>The property registered under this name on ownerType or one of its bases.</summary>
        Public Shared Function FromName(ByVal propertyName As String, ByVal ownerType As Type) As DependencyProperty
            Dim t As Type = ownerType
            Do While t IsNot Nothing
                ' Registration happens in the shared field initialisers, so they must have run.
                Global.System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(t.TypeHandle)
                t = t.BaseType
            Loop
            SyncLock Registered
                t = ownerType
                Do While t IsNot Nothing
                    For Each dp As DependencyProperty In Registered
                        If dp.m_OwnerType Is t AndAlso dp.m_Name = propertyName Then Return dp
                    Next
                    t = t.BaseType
                Loop
            End SyncLock
            Return Nothing
        End Function

        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property PropertyType() As Type
            Get
                Return m_PropertyType
            End Get
        End Property

        Public ReadOnly Property OwnerType() As Type
            Get
                Return m_OwnerType
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return m_Name
        End Function
    End Class

    Public MustInherit Class DependencyObject
        Implements IComponent

        ' Insertion order is kept, so the markup writes properties in the order they were set.
        Friend m_Values As New Dictionary(Of DependencyProperty, Object)
        Private m_Site As ISite

        Public Event Disposed As EventHandler Implements IComponent.Disposed

        Public Function GetValue(ByVal dependencyProperty As DependencyProperty) As Object
            Dim v As Object = Nothing
            If Not m_Values.TryGetValue(dependencyProperty, v) Then Return dependencyProperty.DefaultValue
            Dim bind As ActivityBind = TryCast(v, ActivityBind)
            If bind IsNot Nothing AndAlso dependencyProperty.PropertyType IsNot GetType(ActivityBind) Then
                If Not IsRunning() Then Return dependencyProperty.DefaultValue
                Return bind.GetRuntimeValue(DirectCast(Me, Activity))
            End If
            Return v
        End Function

        Public Sub SetValue(ByVal dependencyProperty As DependencyProperty, ByVal value As Object)
            Dim old As ActivityBind = TryCast(GetBinding(dependencyProperty), ActivityBind)
            If old IsNot Nothing AndAlso TypeOf value IsNot ActivityBind AndAlso IsRunning() Then
                old.SetRuntimeValue(DirectCast(Me, Activity), value)
            Else
                m_Values(dependencyProperty) = value
            End If
        End Sub

        Public Function GetBinding(ByVal dependencyProperty As DependencyProperty) As ActivityBind
            Dim v As Object = Nothing
            If dependencyProperty.PropertyType Is GetType(ActivityBind) Then Return Nothing
            m_Values.TryGetValue(dependencyProperty, v)
            Return TryCast(v, ActivityBind)
        End Function

        Public Sub SetBinding(ByVal dependencyProperty As DependencyProperty, ByVal bind As ActivityBind)
            m_Values(dependencyProperty) = bind
        End Sub

        Public Function IsBindingSet(ByVal dependencyProperty As DependencyProperty) As Boolean
            Return GetBinding(dependencyProperty) IsNot Nothing
        End Function

        ''' <summary>Binds are followed only once the workflow holding this object has started.</summary>
        Private Function IsRunning() As Boolean
            Dim a As Activity = TryCast(Me, Activity)
            Return a IsNot Nothing AndAlso a.RootActivity.ExecutionStatus <> ActivityExecutionStatus.Initialized
        End Function

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Site() As ISite Implements IComponent.Site
            Get
                Return m_Site
            End Get
            Set(ByVal value As ISite)
                m_Site = value
            End Set
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            RaiseEvent Disposed(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace
