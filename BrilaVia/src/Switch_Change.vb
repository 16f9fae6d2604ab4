' Workflow activity that sets one switch to a requested state for a given sub-number. Execute
' resolves the switch by priority (the active switch, then a non-empty SwitchName, then
' SwitchOrdinalNo) and throws ApplicationException when nothing matches. It then packs
' SwitchSubNumber and State into a ChangeSwitchInfo, sends ChangeSwitch through the engine's
' synchronization context, and waits on its end-of-job callback.
Imports WelraTix
Imports System.ApplicationException
Imports System.Threading

Partial Public Class Switch_Change

    Private WaitHandle As New AutoResetEvent(False)

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.UseActiveSwitch = True
        Me.State = CType(100, WelraTix.Switch.ChangeSwitchInfo.SwitchStates)
    End Sub

    Protected Overrides Function Execute(ByVal ctx As System.Workflow.ComponentModel.ActivityExecutionContext) As System.Workflow.ComponentModel.ActivityExecutionStatus

        Dim wb As WorkflowBase = WFEngine.GetWorkflowBase(Me)

        Dim dev As WelraTix.Switch = Nothing
        If Me.UseActiveSwitch Then
            If wb.ActiveSwitch Is Nothing Then
                Throw New ApplicationException(My.Resources.Switch_Change_Err)
            Else
                dev = wb.ActiveSwitch
            End If
        ElseIf Me.SwitchName IsNot Nothing AndAlso Me.SwitchName.Length > 0 Then
            dev = wb.Engine.Switches_FindByName(Me.SwitchName)
            If dev Is Nothing Then
                Throw New ApplicationException(String.Format(My.Resources.Switch_Change_CantFind, Me.SwitchName))
            End If
        Else
            dev = wb.Engine.Switches_FindByOrdinal(Me.SwitchOrdinalNo)
            If dev Is Nothing Then
                Throw New ApplicationException(String.Format(My.Resources.Switch_Change_CantFind2, Me.SwitchOrdinalNo))
            End If
        End If

        Dim para As New WelraTix.Switch.ChangeSwitchInfo()
        para.SwitchSubNo = Me.SwitchSubNumber
        para.SwitchState = Me.State
        para.Callback = New WelraTix.EndOfJobCallback()
        wb.Engine.SynchContx.Send(AddressOf dev.ChangeSwitch, para)
        ' Execute returns Closed only after this wait, so the workflow does not move on until
        ' ChangeSwitch signals the callback or 20000 elapses.
        para.Callback.WaitForEndOfJob(20000, Nothing)

        Return System.Workflow.ComponentModel.ActivityExecutionStatus.Closed
    End Function

End Class
