''' <summary>
''' Base for engine tasks, which require a non-null DccEngine. In this base, Start adds the task to
''' the engine's m_RunningTasks and sets IsRunning, and StopTask reverses both. Each checks
''' IsRunning first, so repeated calls do nothing. Subclasses report completion through OnFinish,
''' which raises OnFinishEvent with a failure flag.
''' </summary>
Public MustInherit Class TaskBase

    Public ReadOnly Property Engine() As DccEngine
        Get
            Return Me.m_Engine
        End Get
    End Property

    Private m_Engine As DccEngine

    Public Event OnFinishEvent(ByVal caller As WelraTix.TaskBase, ByVal Awaria As Boolean)

    Protected Overridable Sub OnFinish(ByVal Awaria As Boolean)
        RaiseEvent OnFinishEvent(Me, Awaria)
    End Sub

    Public ReadOnly Property IsRunning() As Boolean
        Get
            Return Me.m_IsRunning
        End Get
    End Property

    Private m_IsRunning As Boolean = False

    Public Sub New(ByVal Engine As DccEngine)
        If Engine Is Nothing Then
            Throw New ArgumentNullException("Engine")
        Else
            Me.m_Engine = Engine
        End If
    End Sub

    Public Overridable Sub Start()
        If Not Me.IsRunning Then
            Me.Engine.m_RunningTasks.Add(Me)
            Me.m_IsRunning = True
        End If
    End Sub

    Public Overridable Sub StopTask()
        If Me.IsRunning Then
            Me.m_IsRunning = False
            Me.m_Engine.m_RunningTasks.Remove(Me)
        End If
    End Sub

End Class
