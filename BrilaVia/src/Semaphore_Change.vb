' Sets the signal of a named semaphore. Execute looks up the semaphore and bundles it with the
' signal number and a new callback into an Args object. It then passes Excecute2 to the engine's
' SynchContx through Send, and Excecute2 calls SetSignal with the SignalFromList type. Execute
' then waits up to 20 seconds on the callback.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Threading

Imports WelraTix

Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.Runtime
Imports System.Workflow.Activities
Imports System.Workflow.Activities.Rules

Partial Public Class Semaphore_Change
    Inherits Activity
    Private WaitHandle As AutoResetEvent = New AutoResetEvent(False)

    Public Shared SemaphoreNameProperty As DependencyProperty = DependencyProperty.Register("SemaphoreName", GetType(String), GetType(Semaphore_Change))
    Public Shared SignalNoProperty As DependencyProperty = DependencyProperty.Register("SignalNo", GetType(Integer), GetType(Semaphore_Change))
#Region "properties"
    <PROPCategory("Semaphore_Change_GROUP_Semaphore")> _
    <PROPDescription("Semaphore_Change_SemaphoreName_Desc")> _
    <PROPName("Semaphore_Change_SemaphoreName_Name")> _
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SemaphoreName() As String
        Get
            Return CType(GetValue(SemaphoreNameProperty), String)
        End Get
        Set(ByVal value As String)
            SetValue(SemaphoreNameProperty, value)
        End Set
    End Property

    <PROPCategory("Semaphore_Change_GROUP_Signal")> _
    <PROPDescription("Semaphore_Change_SignalNo_Desc")> _
    <PROPName("Semaphore_Change_SignalNo_Name")> _
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SignalNo() As Integer
        Get
            Return CType(GetValue(SignalNoProperty), Integer)
        End Get
        Set(ByVal value As Integer)
            SetValue(SignalNoProperty, value)
        End Set
    End Property

#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The signal number defaults to 0 and is passed to SetSignal unchanged.
        SignalNo = 0
    End Sub
    Protected Overrides Function Execute(ByVal ctx As ActivityExecutionContext) As ActivityExecutionStatus
        Dim wf As WorkflowBase = WFEngine.GetWorkflowBase(Me)
        Dim Semaphore As ISemaphore = Nothing

        Semaphore = wf.Engine.Semaphores_FindByName(Me.SemaphoreName)
        ' A name that matches no semaphore throws before anything is sent, and the message carries
        ' the searched name.
        If Semaphore Is Nothing Then
            Throw (New ApplicationException(String.Format(My.Resources.Semaphore_Change_CantFind, Me.SemaphoreName)))
        End If

        Dim cb As WelraTix.EndOfJobCallback = New EndOfJobCallback

        ' Send passes only one state object, so the semaphore, signal number and callback travel
        ' together in Args.
        Dim a As New Args
        a.l = Semaphore
        a.SignalNo = SignalNo
        a.cb = cb
        wf.Engine.SynchContx.Send(AddressOf Excecute2, a)

        ' The value returned by the wait is not read, so Execute returns Closed whether the
        ' callback reports an error, reports success or times out.
        cb.WaitForEndOfJob(20000)

        Return ActivityExecutionStatus.Closed
    End Function
    Private Class Args
        Public l As ISemaphore
        Public SignalNo As Integer
        Public cb As WelraTix.EndOfJobCallback
    End Class
    ''' <summary>
    ''' Runs where SynchContx dispatches it and casts the state back to Args. SetSignal receives the
    ''' callback that Execute waits on.
    ''' </summary>
    Private Sub Excecute2(ByVal _args As Object)
        Dim a As Args = CType(_args, Args)
        a.l.SetSignal(WelraTix.ISemaphore.UISignalTypes.SignalFromList, a.cb, a.SignalNo)
    End Sub
End Class
