' Finds a timetable on the engine by name and asks it to change to the configured state. A
' TimeTableInfo carries the new state and a fresh callback. The timetable's Change method and that
' info are passed to the engine's SynchContx through Send, and the activity then waits up to 20
' seconds before closing. A name that matches nothing throws before any change is requested.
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

Partial Public Class TimeTable_Change
    Inherits Activity

    Public Shared TimeTableNameProperty As DependencyProperty = DependencyProperty.Register("TimeTableName", GetType(String), GetType(TimeTable_Change))
    Public Shared StateProperty As DependencyProperty = DependencyProperty.Register("State", GetType([WelraTix].TimeTable.TimeTableInfo.TimeTableStates), GetType(TimeTable_Change))

#Region "properties"
    <PROPCategory("TimeTable_Change_GROUP_TimeTable")> _
    <PROPDescription("TimeTable_Change_DeviceName_Desc")> _
    <PROPName("TimeTable_Change_DeviceName_Name")> _
    <Browsable(True), [DesignerSerializationVisibility](DesignerSerializationVisibility.Visible)> _
    Public Property TimeTableName() As String
        Get
            Return CType(GetValue(TimeTableNameProperty), String)
        End Get
        Set(ByVal value As String)
            SetValue(TimeTableNameProperty, value)
        End Set
    End Property

    <PROPCategory("TimeTable_Change_GROUP_TimeTable")> _
    <PROPDescription("TimeTable_Change_State_Desc")> _
    <PROPName("TimeTable_Change_State_Name")> _
    <Browsable(True), [DesignerSerializationVisibility](DesignerSerializationVisibility.Visible)> _
    Public Property State() As [WelraTix].TimeTable.TimeTableInfo.TimeTableStates
        Get
            Return CType(GetValue(StateProperty), [WelraTix].TimeTable.TimeTableInfo.TimeTableStates)
        End Get
        Set(ByVal value As [WelraTix].TimeTable.TimeTableInfo.TimeTableStates)
            SetValue(StateProperty, value)
        End Set
    End Property


#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' For an enum, Nothing is the value 0, so the default state is whichever member has the
        ' value 0.
        State = Nothing
    End Sub
    Protected Overrides Function Execute(ByVal ctx As ActivityExecutionContext) As ActivityExecutionStatus
        Dim wf As WorkflowBase = WFEngine.GetWorkflowBase(Me)
        Dim tt As TimeTable = Nothing

        ' Nothing here means that no timetable has this name. The exception message includes the
        ' name that was searched for.
        tt = wf.Engine.TimeTables_FindByName(Me.TimeTableName)
        If tt Is Nothing Then
            Throw (New ApplicationException(String.Format(My.Resources.TimeTable_Change_CantFind, Me.TimeTableName)))
        End If

        Dim ttInfo As New TimeTable.TimeTableInfo
        ttInfo.NewState = Me.State
        ' Each execution creates its own callback, so the wait below is tied to this request only.
        ttInfo.callback = New EndOfJobCallback
        wf.Engine.SynchContx.Send(AddressOf tt.Change, ttInfo)
        ' The result of the wait is not read, so the activity returns Closed after the callback
        ' reports or after the 20 seconds pass.
        ttInfo.callback.WaitForEndOfJob(20000)  'wait for 20 sec
        Return ActivityExecutionStatus.Closed
    End Function

End Class
