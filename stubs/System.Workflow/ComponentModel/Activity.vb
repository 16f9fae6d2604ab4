' Stand-in for WF3's System.Workflow.ComponentModel.Activity, CompositeActivity, ActivityCollection,
' ActivityExecutionStatus, IActivityEventListener, ActivityExecutionStatusChangedEventArgs,
' ActivityCondition and WorkflowTerminatedException: the activity tree and what its activities
' run with. The run itself is WorkflowInstance's scheduler (Runtime/WorkflowRuntime.vb).
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace System.Workflow.ComponentModel

    Public Enum ActivityExecutionStatus
        Initialized
        Executing
        Canceling
        Closed
        Compensating
        Faulting
    End Enum

    Public Interface IActivityEventListener(Of T As EventArgs)
        Sub OnEvent(ByVal sender As Object, ByVal e As T)
    End Interface

    Public Class ActivityExecutionStatusChangedEventArgs
        Inherits EventArgs

        Private ReadOnly m_Activity As Activity
        Private ReadOnly m_Status As ActivityExecutionStatus

        Friend Sub New(ByVal activity As Activity, ByVal status As ActivityExecutionStatus)
            m_Activity = activity
            m_Status = status
        End Sub

        Public ReadOnly Property Activity() As Activity
            Get
                Return m_Activity
            End Get
        End Property

        Public ReadOnly Property ExecutionStatus() As ActivityExecutionStatus
            Get
                Return m_Status
            End Get
        End Property
    End Class

    Public Class WorkflowTerminatedException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>A condition of IfElseBranchActivity or WhileActivity.</summary>
    Public MustInherit Class ActivityCondition
        Inherits DependencyObject

        Public MustOverride Function Evaluate(ByVal activity As Activity, ByVal provider As IServiceProvider) As Boolean
    End Class

    <Designer(GetType(Design.ActivityDesigner), GetType(Global.System.ComponentModel.Design.IDesigner))>
    Public Class Activity
        Inherits DependencyObject

        Public Shared ReadOnly NameProperty As DependencyProperty = DependencyProperty.Register("Name", GetType(String), GetType(Activity))
        Public Shared ReadOnly EnabledProperty As New DependencyProperty("Enabled", GetType(Boolean), GetType(Activity), True)
        Public Shared ReadOnly DescriptionProperty As DependencyProperty = DependencyProperty.Register("Description", GetType(String), GetType(Activity))
        ''' <summary>Passed to RegisterForStatusChange to hear when an activity closes.</summary>
        Public Shared ReadOnly ClosedEvent As DependencyProperty = DependencyProperty.Register("Closed", GetType(EventHandler(Of ActivityExecutionStatusChangedEventArgs)), GetType(Activity))

        Friend m_Parent As CompositeActivity
        Friend m_Status As ActivityExecutionStatus
        Friend m_ClosedListeners As New List(Of IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs))
        ' Contexts this activity spawned through its ActivityExecutionContextManager.
        Friend m_Spawned As New List(Of ActivityExecutionContext)

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public Property Name() As String
            Get
                Return CStr(GetValue(NameProperty))
            End Get
            Set(ByVal value As String)
                SetValue(NameProperty, value)
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return CBool(GetValue(EnabledProperty))
            End Get
            Set(ByVal value As Boolean)
                SetValue(EnabledProperty, value)
            End Set
        End Property

        Public Property Description() As String
            Get
                Return CStr(GetValue(DescriptionProperty))
            End Get
            Set(ByVal value As String)
                SetValue(DescriptionProperty, value)
            End Set
        End Property

        <Browsable(False)>
        Public ReadOnly Property Parent() As CompositeActivity
            Get
                Return m_Parent
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property ExecutionStatus() As ActivityExecutionStatus
            Get
                Return m_Status
            End Get
        End Property

        ''' <summary>Runs the activity; Closed means done, Executing means it closes later through its context.</summary>
        Protected Friend Overridable Function Execute(ByVal executionContext As ActivityExecutionContext) As ActivityExecutionStatus
            Return ActivityExecutionStatus.Closed
        End Function

        Protected Friend Overridable Function Cancel(ByVal executionContext As ActivityExecutionContext) As ActivityExecutionStatus
            Return ActivityExecutionStatus.Closed
        End Function

        Public Sub RegisterForStatusChange(ByVal dependencyProp As DependencyProperty, ByVal activityStatusChangeListener As IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs))
            If dependencyProp IsNot ClosedEvent Then Throw New ArgumentException("Only Activity.ClosedEvent is supported")
            SyncLock m_ClosedListeners
                m_ClosedListeners.Add(activityStatusChangeListener)
            End SyncLock
        End Sub

        Public Sub UnregisterForStatusChange(ByVal dependencyProp As DependencyProperty, ByVal activityStatusChangeListener As IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs))
            SyncLock m_ClosedListeners
                m_ClosedListeners.Remove(activityStatusChangeListener)
            End SyncLock
        End Sub

        Friend ReadOnly Property RootActivity() As Activity
            Get
                Dim a As Activity = Me
                Do While a.m_Parent IsNot Nothing
                    a = a.m_Parent
                Loop
                Return a
            End Get
        End Property

        ''' <summary>This activity or the first one below it with the name.</summary>
        Friend Overridable Function GetActivityByName(ByVal activityName As String) As Activity
            If Name = activityName Then Return Me
            Return Nothing
        End Function

        ''' <summary>A fresh copy for one run in a spawned context: same values and children, no run state.</summary>
        Friend Overridable Function CloneActivity() As Activity
            Dim c As Activity = DirectCast(MemberwiseClone(), Activity)
            c.m_Values = New Dictionary(Of DependencyProperty, Object)(m_Values)
            c.m_Parent = Nothing
            c.m_Status = ActivityExecutionStatus.Initialized
            c.m_ClosedListeners = New List(Of IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs))
            c.m_Spawned = New List(Of ActivityExecutionContext)
            c.Site = Nothing
            Return c
        End Function

        Public Overrides Function ToString() As String
            Return Name & " [" & [GetType]().FullName & "]"
        End Function
    End Class

    <Designer(GetType(Design.SequentialActivityDesigner), GetType(Global.System.ComponentModel.Design.IDesigner))>
    Public Class CompositeActivity
        Inherits Activity

        Private m_Activities As ActivityCollection

        Public Sub New()
            m_Activities = New ActivityCollection(Me)
        End Sub

        Public Sub New(ByVal name As String)
            MyBase.New(name)
            m_Activities = New ActivityCollection(Me)
        End Sub

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property Activities() As ActivityCollection
            Get
                Return m_Activities
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property EnabledActivities() As ReadOnlyCollection(Of Activity)
            Get
                Dim l As New List(Of Activity)
                For Each a As Activity In m_Activities
                    If a.Enabled Then l.Add(a)
                Next
                Return l.AsReadOnly
            End Get
        End Property

        ''' <summary>The copies of the child that run in contexts this activity spawned.</summary>
        Public Function GetDynamicActivities(ByVal activity As Activity) As Activity()
            Dim l As New List(Of Activity)
            For Each ctx As ActivityExecutionContext In m_Spawned
                If ctx.Activity.Name = activity.Name Then l.Add(ctx.Activity)
            Next
            Return l.ToArray
        End Function

        Friend Overrides Function GetActivityByName(ByVal activityName As String) As Activity
            If Name = activityName Then Return Me
            For Each a As Activity In m_Activities
                Dim f As Activity = a.GetActivityByName(activityName)
                If f IsNot Nothing Then Return f
            Next
            Return Nothing
        End Function

        Friend Overrides Function CloneActivity() As Activity
            Dim c As CompositeActivity = DirectCast(MyBase.CloneActivity(), CompositeActivity)
            c.m_Activities = New ActivityCollection(c)
            For Each a As Activity In m_Activities
                c.m_Activities.Add(a.CloneActivity())
            Next
            Return c
        End Function
    End Class

    ''' <summary>The children of a CompositeActivity; adding one makes the composite its Parent.</summary>
    Public NotInheritable Class ActivityCollection
        Inherits Collection(Of Activity)

        Private ReadOnly m_Owner As CompositeActivity

        Friend Sub New(ByVal owner As CompositeActivity)
            m_Owner = owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Activity)
            MyBase.InsertItem(index, item)
            item.m_Parent = m_Owner
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As Activity)
            Me(index).m_Parent = Nothing
            MyBase.SetItem(index, item)
            item.m_Parent = m_Owner
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Me(index).m_Parent = Nothing
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each a As Activity In Me
                a.m_Parent = Nothing
            Next
            MyBase.ClearItems()
        End Sub
    End Class

End Namespace
