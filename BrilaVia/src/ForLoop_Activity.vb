' Defines a composite workflow activity that runs its first enabled child again and again while an
' integer counter moves from a start value toward an end value by a step. Execute seeds the
' counter and starts the first pass. Each pass runs in a fresh execution context whose Closed
' event comes back to OnEvent, which retires that context, advances the counter and then starts
' the next pass or closes the loop. TryNextLoop alone decides whether another pass runs. Cancel
' relies on it returning False while canceling, so that the pending child's closing ends the loop.
Imports System.Workflow.ComponentModel
Imports System.ComponentModel
Imports System.Workflow.ComponentModel.Design

'''<summary>
'''Activity ForLoop_Activity
'''</summary>
<Serializable()> _
<System.ComponentModel.Designer(GetType(ForLoopDesigner), GetType(System.ComponentModel.Design.IDesigner))> _
Public Class ForLoop_Activity
    Inherits CompositeActivity
    Implements IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs)

#Region "Designer generated Code"

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub InitializeComponent()
        Me.Name = "ForLoop_Activity"
    End Sub

#End Region

#Region "Dependency Properties"

    ''' <summary>
    ''' Each value is stored as a workflow dependency property typed Int32, read and written through
    ''' GetValue and SetValue in the properties below.
    ''' </summary>
    Public Shared StartValueProperty As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("StartValue", GetType(System.Int32), GetType(ForLoop_Activity))
    Public Shared EndValueProperty As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("EndValue", GetType(System.Int32), GetType(ForLoop_Activity))
    Public Shared StepValueProperty As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("StepValue", GetType(System.Int32), GetType(ForLoop_Activity))
    Public Shared CurrentValueProperty As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("CurrentValue", GetType(System.Int32), GetType(ForLoop_Activity))

    <Browsable(True)> _
    <PROPCategory("ForLoop_Activity_GROUP_Values")> _
    <PROPDescription("ForLoop_Activity_StartValue_Desc")> _
    <PROPName("ForLoop_Activity_StartValue_Name")> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property StartValue() As System.Int32
        Get
            Return CType(MyBase.GetValue(StartValueProperty), System.Int32)
        End Get
        Set(ByVal value As System.Int32)
            MyBase.SetValue(StartValueProperty, value)
        End Set
    End Property

    <Browsable(True)> _
    <PROPCategory("ForLoop_Activity_GROUP_Values")> _
    <PROPDescription("ForLoop_Activity_EndValue_Desc")> _
    <PROPName("ForLoop_Activity_EndValue_Name")> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property EndValue() As System.Int32
        Get
            Return CType(MyBase.GetValue(EndValueProperty), System.Int32)
        End Get
        Set(ByVal value As System.Int32)
            MyBase.SetValue(EndValueProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The DefaultValue attribute only tells the designer which value need not be serialized; the
    ''' constructors are what actually set the step to 1.
    ''' </summary>
    <Browsable(True)> _
    <PROPCategory("ForLoop_Activity_GROUP_Values")> _
    <PROPDescription("ForLoop_Activity_StepValue_Desc")> _
    <PROPName("ForLoop_Activity_StepValue_Name")> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    <DefaultValue(1)> _
    Public Property StepValue() As System.Int32
        Get
            Return CType(MyBase.GetValue(StepValueProperty), System.Int32)
        End Get
        Set(ByVal value As System.Int32)
            MyBase.SetValue(StepValueProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' CurrentValue holds the counter for the pass now running; Execute overwrites it with
    ''' StartValue, so a value set beforehand does not survive.
    ''' </summary>
    <Browsable(True)> _
    <PROPCategory("ForLoop_Activity_GROUP_SaveTo")> _
    <PROPDescription("ForLoop_Activity_CurrentValue_Desc")> _
    <PROPName("ForLoop_Activity_CurrentValue_Name")> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property CurrentValue() As System.Int32
        Get
            Return CType(MyBase.GetValue(CurrentValueProperty), System.Int32)
        End Get
        Set(ByVal value As System.Int32)
            MyBase.SetValue(CurrentValueProperty, value)
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Both constructors set StepValue to 1, so an unconfigured loop counts upward one at a time.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.StepValue = 1
    End Sub

    Public Sub New(ByVal Name As String)
        MyBase.New(Name)
        InitializeComponent()
        Me.StepValue = 1
    End Sub

    Protected Overrides Function Cancel(ByVal executionContext As ActivityExecutionContext) As ActivityExecutionStatus
        If executionContext Is Nothing Then
            Throw New ArgumentNullException("executionContext")
        End If
        If Me.EnabledActivities.Count = 0 Then
            Return ActivityExecutionStatus.Closed
        End If
        Dim child As Activity = Me.EnabledActivities(0)
        ' Nothing means no pass is in progress, so there is nothing to wait for and cancellation
        ' ends at once.
        Dim context As ActivityExecutionContext = executionContext.ExecutionContextManager.GetExecutionContext(child)
        If context Is Nothing Then
            Return ActivityExecutionStatus.Closed
        End If
        ' Returning Canceling keeps the loop open until the child's Closed event reaches OnEvent.
        ' There TryNextLoop refuses another pass while canceling, and the activity is closed.
        If (context.Activity.ExecutionStatus = ActivityExecutionStatus.Executing) Then
            context.CancelActivity(context.Activity)
        End If
        Return ActivityExecutionStatus.Canceling
    End Function

    Protected Overrides Function Execute(ByVal executionContext As ActivityExecutionContext) As ActivityExecutionStatus
        If executionContext Is Nothing Then
            Throw New ArgumentNullException("executionContext")
        End If
        Me.CurrentValue = Me.StartValue
        ' False means no first pass is due, for example StartValue 5 with EndValue 3 and step 1,
        ' or there is no enabled child; the activity then closes having run nothing.
        If Not TryNextLoop(executionContext) Then
            Return ActivityExecutionStatus.Closed
        End If
        Return ActivityExecutionStatus.Executing
    End Function

    Public Sub OnEvent(ByVal sender As System.Object, ByVal e As ActivityExecutionStatusChangedEventArgs) Implements IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs).OnEvent
        If e Is Nothing Then
            Throw New ArgumentNullException("e")
        End If
        If sender Is Nothing Then
            Throw New ArgumentNullException("sender")
        End If
        Dim context As ActivityExecutionContext = TryCast(sender, ActivityExecutionContext)
        If context Is Nothing Then
            Throw New ArgumentException("Sender must be ActivityExecutionContext", "sender")
        End If
        ' The Closed registration is made per pass in TryNextLoop, so it is removed here. The next
        ' pass registers on its own new context.
        e.Activity.UnregisterForStatusChange(Activity.ClosedEvent, Me)
        Dim evaluationContextManager As ActivityExecutionContextManager = context.ExecutionContextManager
        ' Completing the finished pass's context removes it from the manager; TryNextLoop creates
        ' a new one for the following pass.
        evaluationContextManager.CompleteExecutionContext(evaluationContextManager.GetExecutionContext(e.Activity))
        ' Example: StartValue 1, EndValue 3, StepValue 1 runs passes with 1, 2 and 3. After the
        ' third pass the counter becomes 4, TryNextLoop returns False and the loop closes.
        Me.CurrentValue = (Me.CurrentValue + Me.StepValue)
        If Not TryNextLoop(context) Then
            context.CloseActivity()
        End If
    End Sub

    Private Function TryNextLoop(ByVal context As ActivityExecutionContext) As Boolean
        ' While canceling or faulting no new pass starts, so the caller closes the activity
        ' instead.
        If ((Me.ExecutionStatus = ActivityExecutionStatus.Canceling) OrElse (Me.ExecutionStatus = ActivityExecutionStatus.Faulting)) Then
            Return False
        ElseIf ((Me.StepValue >= 0) AndAlso (Me.CurrentValue > Me.EndValue)) OrElse ((Me.StepValue < 0) AndAlso (Me.CurrentValue < Me.EndValue)) Then
            Return False
        Else
            If (Me.EnabledActivities.Count > 0) Then
                ' Only the first enabled child is run, and each pass gets a new context holding
                ' its own instance of it.
                Dim childContext As ActivityExecutionContext = context.ExecutionContextManager.CreateExecutionContext(Me.EnabledActivities(0))
                childContext.Activity.RegisterForStatusChange(Activity.ClosedEvent, DirectCast(Me, IActivityEventListener(Of ActivityExecutionStatusChangedEventArgs)))
                childContext.ExecuteActivity(childContext.Activity)
                Return True
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the instance of the body running in the current pass, taken from the dynamic
    ''' activities of the first enabled child. It is Nothing when no pass is active or there is no
    ''' child.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property DynamicActivity() As System.Workflow.ComponentModel.Activity
        Get
            If (Me.EnabledActivities.Count > 0) Then
                Dim dynamicActivities As Activity() = GetDynamicActivities(Me.EnabledActivities(0))
                If (dynamicActivities.Length <> 0) Then
                    Return dynamicActivities(0)
                End If
            End If
            Return Nothing
        End Get
    End Property

End Class
