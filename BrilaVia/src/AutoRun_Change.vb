' Finds the auto-run object on the engine by the configured name and asks it to change state. It
' builds an AutoRunInfo carrying the requested state and a new completion callback, then passes
' AutoRun.Change and that info to the engine's SynchContx through Send. It then waits up to 20
' seconds on the callback. A name that matches nothing throws before any request is made.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms

Imports WelraTix

Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.Runtime
Imports System.Workflow.Activities
Imports System.Workflow.Activities.Rules

Partial Public Class AutoRun_Change
    Inherits Activity

    ''' <summary>
    ''' Backing store for AutoRunName, registered against this activity type so that GetValue and
    ''' SetValue in the property read and write it.
    ''' </summary>
    Public Shared AutoRunNameProperty As DependencyProperty = DependencyProperty.Register("AutoRunName", GetType(String), GetType(AutoRun_Change))
    Public Shared StateProperty As DependencyProperty = DependencyProperty.Register("State", GetType([WelraTix].AutoRun.AutoRunInfo.AutorunStates), GetType(AutoRun_Change))
#Region "properties"
    <PROPCategory("AutoRun_Change_GROUP_AutoRun")> _
    <PROPDescription("AutoRun_Change_DeviceName_Desc")> _
    <PROPName("AutoRun_Change_DeviceName_Name")> _
    <Browsable(True), [DesignerSerializationVisibility](DesignerSerializationVisibility.Visible)> _
    Public Property AutoRunName() As String
        Get
            Return CType(GetValue(AutoRunNameProperty), String)
        End Get
        Set(ByVal value As String)
            SetValue(AutoRunNameProperty, value)
        End Set
    End Property

    <PROPCategory("AutoRun_Change_GROUP_AutoRun")> _
    <PROPDescription("AutoRun_Change_State_Desc")> _
    <PROPName("AutoRun_Change_State_Name")> _
    <Browsable(True), [DesignerSerializationVisibility](DesignerSerializationVisibility.Visible)> _
    Public Property State() As [WelraTix].AutoRun.AutoRunInfo.AutorunStates
        Get
            Return CType(GetValue(StateProperty), [WelraTix].AutoRun.AutoRunInfo.AutorunStates)
        End Get
        Set(ByVal value As [WelraTix].AutoRun.AutoRunInfo.AutorunStates)
            SetValue(StateProperty, value)
        End Set
    End Property


#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' New instances default to the Stop state, so an activity whose State is never set
        ' requests Stop.
        State = [WelraTix].AutoRun.AutoRunInfo.AutorunStates.Stop
    End Sub
    Protected Overrides Function Execute(ByVal ctx As ActivityExecutionContext) As ActivityExecutionStatus
        Dim wf As WorkflowBase = WFEngine.GetWorkflowBase(Me)
        Dim AutoRun As AutoRun = Nothing

        ' The lookup result decides everything after it: Nothing means no auto-run has this name,
        ' and the message carries the name that was searched for.
        AutoRun = wf.Engine.AutoRun_FindByName(Me.AutoRunName)
        If AutoRun Is Nothing Then
            Throw (New ApplicationException(String.Format(My.Resources.AutoRun_Change_CantFind, Me.AutoRunName)))
        End If

        Dim AutoRunInfo As New AutoRun.AutoRunInfo
        AutoRunInfo.NewState = Me.State
        ' Each run gets its own callback, so a wait here never sees the completion of an earlier
        ' run.
        AutoRunInfo.callback = New EndOfJobCallback
        wf.Engine.SynchContx.Send(AddressOf AutoRun.Change, AutoRunInfo)
        ' A timeout or an exception handed back through the callback is rethrown, so the step
        ' faults instead of closing.
        Dim exProblem As Exception = AutoRunInfo.callback.WaitForEndOfJob(20000, Nothing)  'wait for 20 sec
        If exProblem IsNot Nothing Then Throw exProblem
        ' Closed is returned from Execute itself, so the activity finishes in a single call and
        ' has no later continuation.
        Return ActivityExecutionStatus.Closed
    End Function

End Class
