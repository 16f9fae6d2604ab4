' Stand-in for WF3's System.Workflow.Runtime.WorkflowRuntime, WorkflowInstance and the event args
' of WorkflowCompleted, WorkflowTerminated and ServicesExceptionNotHandled: creates a workflow
' from its compiled type, sets the root's properties by name and runs each instance on a worker
' thread of its own, one scheduled step at a time. An activity that throws (or a
' TerminateActivity, or Terminate) ends the instance with WorkflowTerminated; an exception from
' the runtime's own work (e.g. a WorkflowCompleted handler) comes as ServicesExceptionNotHandled.
Imports System.Collections.ObjectModel
Imports System.Threading
Imports System.Workflow.ComponentModel

Namespace System.Workflow.Runtime

    Public Class WorkflowRuntime
        Private ReadOnly m_Services As New List(Of Object)
        Private ReadOnly m_Loaded As New List(Of WorkflowInstance)
        Private m_Started As Boolean

        Public Event WorkflowCompleted As EventHandler(Of WorkflowCompletedEventArgs)
        Public Event WorkflowTerminated As EventHandler(Of WorkflowTerminatedEventArgs)
        Public Event ServicesExceptionNotHandled As EventHandler(Of ServicesExceptionNotHandledEventArgs)

        Public Sub AddService(ByVal service As Object)
            SyncLock m_Services
                m_Services.Add(service)
            End SyncLock
        End Sub

        ''' <summary>The first added service that is of serviceType; Nothing if none.</summary>
        Public Function GetService(ByVal serviceType As Type) As Object
            SyncLock m_Services
                For Each s As Object In m_Services
                    If serviceType.IsInstanceOfType(s) Then Return s
                Next
            End SyncLock
            Return Nothing
        End Function

        Public Sub StartRuntime()
            m_Started = True
        End Sub

        Public ReadOnly Property IsStarted() As Boolean
            Get
                Return m_Started
            End Get
        End Property

        ''' <summary>The instances created and not yet completed or terminated.</summary>
        Public Function GetLoadedWorkflows() As ReadOnlyCollection(Of WorkflowInstance)
            SyncLock m_Loaded
                Return New List(Of WorkflowInstance)(m_Loaded).AsReadOnly
            End SyncLock
        End Function

        ''' <summary>A new instance of workflowType whose public properties named in namedArgumentValues are set; starts the runtime if needed.</summary>
        Public Function CreateWorkflow(ByVal workflowType As Type, ByVal namedArgumentValues As Dictionary(Of String, Object)) As WorkflowInstance
            If Not m_Started Then StartRuntime()
            Dim root As Activity = DirectCast(Activator.CreateInstance(workflowType), Activity)
            If namedArgumentValues IsNot Nothing Then
                For Each kv As KeyValuePair(Of String, Object) In namedArgumentValues
                    Dim p As Reflection.PropertyInfo = workflowType.GetProperty(kv.Key)
                    If p Is Nothing OrElse Not p.CanWrite Then Throw New ArgumentException("Workflow " & workflowType.FullName & " has no settable property " & kv.Key)
                    p.SetValue(root, kv.Value, Nothing)
                Next
            End If
            Dim inst As New WorkflowInstance(Me, root)
            SyncLock m_Loaded
                m_Loaded.Add(inst)
            End SyncLock
            Return inst
        End Function

        Friend Sub Finished(ByVal inst As WorkflowInstance, ByVal terminatedBy As Exception)
            SyncLock m_Loaded
                m_Loaded.Remove(inst)
            End SyncLock
            If terminatedBy Is Nothing Then
                RaiseEvent WorkflowCompleted(Me, New WorkflowCompletedEventArgs(inst))
            Else
                RaiseEvent WorkflowTerminated(Me, New WorkflowTerminatedEventArgs(inst, terminatedBy))
            End If
        End Sub

        Friend Sub ServiceFailed(ByVal inst As WorkflowInstance, ByVal ex As Exception)
            RaiseEvent ServicesExceptionNotHandled(Me, New ServicesExceptionNotHandledEventArgs(ex, inst.InstanceId))
        End Sub
    End Class

    Public NotInheritable Class WorkflowInstance
        Private ReadOnly m_Runtime As WorkflowRuntime
        Private ReadOnly m_Root As Activity
        Private ReadOnly m_Id As Guid = Guid.NewGuid
        ' The scheduler's work; m_Queue is also the lock for the fields below.
        Private ReadOnly m_Queue As New Queue(Of Action)
        Private m_Thread As Thread
        Private m_Terminated As Exception
        Private m_Done As Boolean

        Friend Sub New(ByVal runtime As WorkflowRuntime, ByVal root As Activity)
            m_Runtime = runtime
            m_Root = root
        End Sub

        Public ReadOnly Property InstanceId() As Guid
            Get
                Return m_Id
            End Get
        End Property

        Public ReadOnly Property WorkflowRuntime() As WorkflowRuntime
            Get
                Return m_Runtime
            End Get
        End Property

        ''' <summary>Runs the workflow on a new worker thread.</summary>
        Public Sub Start()
            SyncLock m_Queue
                If m_Thread IsNot Nothing Then Throw New InvalidOperationException("Workflow instance already started")
                m_Thread = New Thread(AddressOf Run)
            End SyncLock
            m_Thread.IsBackground = True
            m_Thread.Name = "Workflow " & m_Id.ToString
            ScheduleExecute(m_Root)
            m_Thread.Start()
        End Sub

        ''' <summary>Ends the instance before its next step; WorkflowTerminated follows on its thread.</summary>
        Public Sub Terminate(ByVal [error] As String)
            Dim notStarted As Boolean
            SyncLock m_Queue
                If m_Terminated Is Nothing AndAlso Not m_Done Then m_Terminated = New WorkflowTerminatedException([error])
                notStarted = m_Thread Is Nothing
                Monitor.Pulse(m_Queue)
            End SyncLock
            If notStarted Then Start()
        End Sub

        Private Sub Run()
            Try
                Do
                    Dim work As Action
                    SyncLock m_Queue
                        Do While m_Queue.Count = 0 AndAlso m_Terminated Is Nothing AndAlso Not m_Done
                            Monitor.Wait(m_Queue)
                        Loop
                        If m_Terminated IsNot Nothing OrElse m_Done Then Exit Do
                        work = m_Queue.Dequeue()
                    End SyncLock
                    Try
                        work()
                    Catch ex As Exception
                        SyncLock m_Queue
                            If m_Terminated Is Nothing Then m_Terminated = ex
                        End SyncLock
                    End Try
                Loop
                m_Runtime.Finished(Me, m_Terminated)
            Catch ex As Exception
                m_Runtime.ServiceFailed(Me, ex)
            End Try
        End Sub

        Friend Sub Enqueue(ByVal work As Action)
            SyncLock m_Queue
                m_Queue.Enqueue(work)
                Monitor.Pulse(m_Queue)
            End SyncLock
        End Sub

        Friend Sub ScheduleExecute(ByVal a As Activity)
            Enqueue(Sub()
                        a.m_Status = ActivityExecutionStatus.Executing
                        If a.Execute(New ActivityExecutionContext(Me, a)) = ActivityExecutionStatus.Closed Then CloseActivity(a)
                    End Sub)
        End Sub

        Friend Sub ScheduleCancel(ByVal a As Activity)
            Enqueue(Sub()
                        If a.m_Status <> ActivityExecutionStatus.Executing Then Return
                        a.m_Status = ActivityExecutionStatus.Canceling
                        If a.Cancel(New ActivityExecutionContext(Me, a)) = ActivityExecutionStatus.Closed Then CloseActivity(a)
                    End Sub)
        End Sub

        ''' <summary>Closes a (on the worker thread) and schedules the OnEvent of its Closed listeners.</summary>
        Friend Sub CloseActivity(ByVal a As Activity)
            If a.m_Status = ActivityExecutionStatus.Closed Then Return
            a.m_Status = ActivityExecutionStatus.Closed
            Dim listeners() As IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs)
            SyncLock a.m_ClosedListeners
                listeners = a.m_ClosedListeners.ToArray
            End SyncLock
            For Each l As IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs) In listeners
                Dim listener As IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs) = l
                Enqueue(Sub() listener.OnEvent(New ActivityExecutionContext(Me, If(TryCast(listener, Activity), m_Root)), New ActivityExecutionStatusChangedEventArgs(a, ActivityExecutionStatus.Closed)))
            Next
            If a Is m_Root Then
                SyncLock m_Queue
                    m_Done = True
                    Monitor.Pulse(m_Queue)
                End SyncLock
            End If
        End Sub
    End Class

    Public Class WorkflowEventArgs
        Inherits EventArgs

        Private ReadOnly m_Instance As WorkflowInstance

        Friend Sub New(ByVal instance As WorkflowInstance)
            m_Instance = instance
        End Sub

        Public ReadOnly Property WorkflowInstance() As WorkflowInstance
            Get
                Return m_Instance
            End Get
        End Property
    End Class

    Public Class WorkflowCompletedEventArgs
        Inherits WorkflowEventArgs

        Friend Sub New(ByVal instance As WorkflowInstance)
            MyBase.New(instance)
        End Sub
    End Class

    Public Class WorkflowTerminatedEventArgs
        Inherits WorkflowEventArgs

        Private ReadOnly m_Exception As Exception

        Friend Sub New(ByVal instance As WorkflowInstance, ByVal exception As Exception)
            MyBase.New(instance)
            m_Exception = exception
        End Sub

        Public ReadOnly Property Exception() As Exception
            Get
                Return m_Exception
            End Get
        End Property
    End Class

    Public Class ServicesExceptionNotHandledEventArgs
        Inherits EventArgs

        Private ReadOnly m_Exception As Exception
        Private ReadOnly m_InstanceId As Guid

        Friend Sub New(ByVal exception As Exception, ByVal instanceId As Guid)
            m_Exception = exception
            m_InstanceId = instanceId
        End Sub

        Public ReadOnly Property Exception() As Exception
            Get
                Return m_Exception
            End Get
        End Property

        Public ReadOnly Property WorkflowInstanceId() As Guid
            Get
                Return m_InstanceId
            End Get
        End Property
    End Class

End Namespace
