' Stand-in for WF3's built-in activities in System.Workflow.Activities that the event designer
' offers: SequenceActivity, SequentialWorkflowActivity (the root), IfElseActivity with its
' IfElseBranchActivity branches, WhileActivity, DelayActivity and TerminateActivity. Conditions
' are ActivityConditions, in the events a RuleConditionReference (Activities/Rules/Rules.vb).
Imports System.Workflow.ComponentModel

Namespace System.Workflow.Activities

    ''' <summary>Runs its enabled children one after another.</summary>
    Public Class SequenceActivity
        Inherits CompositeActivity
        Implements IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub

        Protected Friend Overrides Function Execute(ByVal executionContext As ActivityExecutionContext) As ActivityExecutionStatus
            Return RunFrom(0, executionContext)
        End Function

        Private Function RunFrom(ByVal index As Integer, ByVal executionContext As ActivityExecutionContext) As ActivityExecutionStatus
            Dim children As IList(Of Activity) = EnabledActivities
            If index >= children.Count OrElse ExecutionStatus = ActivityExecutionStatus.Canceling Then Return ActivityExecutionStatus.Closed
            children(index).RegisterForStatusChange(ClosedEvent, Me)
            executionContext.ExecuteActivity(children(index))
            Return ActivityExecutionStatus.Executing
        End Function

        Private Sub OnChildClosed(ByVal sender As Object, ByVal e As ActivityExecutionStatusChangedEventArgs) Implements IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs).OnEvent
            Dim context As ActivityExecutionContext = DirectCast(sender, ActivityExecutionContext)
            e.Activity.UnregisterForStatusChange(ClosedEvent, Me)
            If RunFrom(EnabledActivities.IndexOf(e.Activity) + 1, context) = ActivityExecutionStatus.Closed Then context.CloseActivity()
        End Sub
    End Class

    ''' <summary>The root of a sequential workflow.</summary>
    <Global.System.ComponentModel.Designer(GetType(ComponentModel.Design.SequentialActivityDesigner), GetType(Global.System.ComponentModel.Design.IRootDesigner))>
    Public Class SequentialWorkflowActivity
        Inherits SequenceActivity

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub
    End Class

    ''' <summary>Runs the first enabled branch whose condition holds (a branch without one always does).</summary>
    <Global.System.ComponentModel.Designer(GetType(IfElseDesigner), GetType(Global.System.ComponentModel.Design.IDesigner))>
    <Global.System.ComponentModel.ToolboxItem(GetType(IfElseToolboxItem))>
    Public Class IfElseActivity
        Inherits CompositeActivity
        Implements IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub

        Protected Friend Overrides Function Execute(ByVal executionContext As ActivityExecutionContext) As ActivityExecutionStatus
            For Each branch As IfElseBranchActivity In EnabledActivities
                If branch.Condition Is Nothing OrElse branch.Condition.Evaluate(branch, executionContext) Then
                    branch.RegisterForStatusChange(ClosedEvent, Me)
                    executionContext.ExecuteActivity(branch)
                    Return ActivityExecutionStatus.Executing
                End If
            Next
            Return ActivityExecutionStatus.Closed
        End Function

        Private Sub OnBranchClosed(ByVal sender As Object, ByVal e As ActivityExecutionStatusChangedEventArgs) Implements IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs).OnEvent
            e.Activity.UnregisterForStatusChange(ClosedEvent, Me)
            DirectCast(sender, ActivityExecutionContext).CloseActivity()
        End Sub
    End Class

    Public Class IfElseBranchActivity
        Inherits SequenceActivity

        Public Shared ReadOnly ConditionProperty As DependencyProperty = DependencyProperty.Register("Condition", GetType(ActivityCondition), GetType(IfElseBranchActivity))

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub

        Public Property Condition() As ActivityCondition
            Get
                Return DirectCast(GetValue(ConditionProperty), ActivityCondition)
            End Get
            Set(ByVal value As ActivityCondition)
                SetValue(ConditionProperty, value)
            End Set
        End Property
    End Class

    ''' <summary>Runs a fresh copy of its first enabled child, in a spawned context, while the condition holds.</summary>
    <Global.System.ComponentModel.Designer(GetType(WhileDesigner), GetType(Global.System.ComponentModel.Design.IDesigner))>
    Public Class WhileActivity
        Inherits CompositeActivity
        Implements IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs)

        Public Shared ReadOnly ConditionProperty As DependencyProperty = DependencyProperty.Register("Condition", GetType(ActivityCondition), GetType(WhileActivity))

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub

        Public Property Condition() As ActivityCondition
            Get
                Return DirectCast(GetValue(ConditionProperty), ActivityCondition)
            End Get
            Set(ByVal value As ActivityCondition)
                SetValue(ConditionProperty, value)
            End Set
        End Property

        Protected Friend Overrides Function Execute(ByVal executionContext As ActivityExecutionContext) As ActivityExecutionStatus
            If TryNextPass(executionContext) Then Return ActivityExecutionStatus.Executing
            Return ActivityExecutionStatus.Closed
        End Function

        Private Function TryNextPass(ByVal context As ActivityExecutionContext) As Boolean
            If Condition Is Nothing Then Throw New InvalidOperationException(Name & ": the While condition is not set")
            If ExecutionStatus = ActivityExecutionStatus.Canceling OrElse EnabledActivities.Count = 0 OrElse Not Condition.Evaluate(Me, context) Then Return False
            Dim pass As ActivityExecutionContext = context.ExecutionContextManager.CreateExecutionContext(EnabledActivities(0))
            pass.Activity.RegisterForStatusChange(ClosedEvent, Me)
            pass.ExecuteActivity(pass.Activity)
            Return True
        End Function

        Private Sub OnPassClosed(ByVal sender As Object, ByVal e As ActivityExecutionStatusChangedEventArgs) Implements IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs).OnEvent
            Dim context As ActivityExecutionContext = DirectCast(sender, ActivityExecutionContext)
            e.Activity.UnregisterForStatusChange(ClosedEvent, Me)
            context.ExecutionContextManager.CompleteExecutionContext(context.ExecutionContextManager.GetExecutionContext(e.Activity))
            If Not TryNextPass(context) Then context.CloseActivity()
        End Sub
    End Class

    ''' <summary>Closes when TimeoutDuration has passed; the workflow thread waits meanwhile.</summary>
    Public Class DelayActivity
        Inherits Activity

        Public Shared ReadOnly TimeoutDurationProperty As DependencyProperty = DependencyProperty.Register("TimeoutDuration", GetType(TimeSpan), GetType(DelayActivity))

        Private m_Timer As Threading.Timer

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub

        Public Property TimeoutDuration() As TimeSpan
            Get
                Return DirectCast(GetValue(TimeoutDurationProperty), TimeSpan)
            End Get
            Set(ByVal value As TimeSpan)
                SetValue(TimeoutDurationProperty, value)
            End Set
        End Property

        Protected Friend Overrides Function Execute(ByVal executionContext As ActivityExecutionContext) As ActivityExecutionStatus
            Dim instance As Runtime.WorkflowInstance = executionContext.Instance
            ' The timer is kept in a field so that it is not collected before it fires.
            m_Timer = New Threading.Timer(Sub(state) instance.Enqueue(Sub()
                                                                          m_Timer.Dispose()
                                                                          instance.CloseActivity(Me)
                                                                      End Sub), Nothing, TimeoutDuration, Threading.Timeout.InfiniteTimeSpan)
            Return ActivityExecutionStatus.Executing
        End Function
    End Class

    ''' <summary>Ends the workflow: it is terminated with Error as the message.</summary>
    Public Class TerminateActivity
        Inherits Activity

        Public Shared ReadOnly ErrorProperty As DependencyProperty = DependencyProperty.Register("Error", GetType(String), GetType(TerminateActivity))

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub

        Public Property [Error]() As String
            Get
                Return CStr(GetValue(ErrorProperty))
            End Get
            Set(ByVal value As String)
                SetValue(ErrorProperty, value)
            End Set
        End Property

        Protected Friend Overrides Function Execute(ByVal executionContext As ActivityExecutionContext) As ActivityExecutionStatus
            Throw New WorkflowTerminatedException(If([Error], "Terminated by " & Name))
        End Function
    End Class

End Namespace
