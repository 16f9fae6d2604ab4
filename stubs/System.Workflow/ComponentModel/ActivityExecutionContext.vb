' Stand-in for WF3's System.Workflow.ComponentModel.ActivityExecutionContext and
' ActivityExecutionContextManager: what an activity runs with (its scheduler, services) and the
' spawned contexts in which a loop runs a fresh copy of its body on each pass.
Imports System.Workflow.Runtime

Namespace System.Workflow.ComponentModel

    Public NotInheritable Class ActivityExecutionContext
        Implements IServiceProvider

        Friend ReadOnly Instance As WorkflowInstance
        Private ReadOnly m_Activity As Activity

        Friend Sub New(ByVal instance As WorkflowInstance, ByVal activity As Activity)
            Me.Instance = instance
            m_Activity = activity
        End Sub

        ''' <summary>The activity this context runs: the one whose Execute/OnEvent got it, or a spawned copy.</summary>
        Public ReadOnly Property Activity() As Activity
            Get
                Return m_Activity
            End Get
        End Property

        Public ReadOnly Property ExecutionContextManager() As ActivityExecutionContextManager
            Get
                Return New ActivityExecutionContextManager(Me)
            End Get
        End Property

        Public Sub ExecuteActivity(ByVal activity As Activity)
            Instance.ScheduleExecute(activity)
        End Sub

        Public Sub CancelActivity(ByVal activity As Activity)
            Instance.ScheduleCancel(activity)
        End Sub

        Public Sub CloseActivity()
            Instance.CloseActivity(m_Activity)
        End Sub

        ''' <summary>A service added to the WorkflowRuntime with AddService.</summary>
        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            Return Instance.WorkflowRuntime.GetService(serviceType)
        End Function
    End Class

    Public NotInheritable Class ActivityExecutionContextManager
        Private ReadOnly m_Context As ActivityExecutionContext

        Friend Sub New(ByVal context As ActivityExecutionContext)
            m_Context = context
        End Sub

        ''' <summary>A new context running a fresh copy of activity (a child of this context's activity).</summary>
        Public Function CreateExecutionContext(ByVal activity As Activity) As ActivityExecutionContext
            Dim copy As Activity = activity.CloneActivity()
            copy.m_Parent = activity.m_Parent
            Dim ctx As New ActivityExecutionContext(m_Context.Instance, copy)
            m_Context.Activity.m_Spawned.Add(ctx)
            Return ctx
        End Function

        ''' <summary>The spawned context running activity, or its copy (found by name); Nothing if none.</summary>
        Public Function GetExecutionContext(ByVal activity As Activity) As ActivityExecutionContext
            For Each ctx As ActivityExecutionContext In m_Context.Activity.m_Spawned
                If ctx.Activity Is activity OrElse ctx.Activity.Name = activity.Name Then Return ctx
            Next
            Return Nothing
        End Function

        Public Sub CompleteExecutionContext(ByVal childContext As ActivityExecutionContext)
            m_Context.Activity.m_Spawned.Remove(childContext)
        End Sub
    End Class

End Namespace
