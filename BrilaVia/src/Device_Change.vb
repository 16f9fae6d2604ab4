' Workflow activity that sets one device to a requested state. Execute picks the device in
' priority order (the active device, then a non-empty DeviceName, then DeviceOrdinalNo) and throws
' ApplicationException if that choice yields nothing. It then sends ChangeDevice through the
' engine's synchronization context and waits on an end-of-job callback before closing.
Imports WelraTix
Imports System.ApplicationException

Partial Public Class Device_Change

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' These defaults make a new activity target the active device, so DeviceName and
        ' DeviceOrdinalNo are ignored unless UseActiveDevice is cleared.
        Me.UseActiveDevice = True
        Me.State = CType(100, Device.ChangeDeviceInfo.DeviceStates)
    End Sub

    Protected Overrides Function Execute(ByVal ctx As System.Workflow.ComponentModel.ActivityExecutionContext) As System.Workflow.ComponentModel.ActivityExecutionStatus

        Dim wb As WorkflowBase = WFEngine.GetWorkflowBase(Me)

        Dim dev As Device = Nothing
        If Me.UseActiveDevice Then
            If wb.ActiveDevice Is Nothing Then
                Throw New ApplicationException(My.Resources.Device_Change_Err)
            Else
                dev = wb.ActiveDevice
            End If
        ElseIf Me.DeviceName IsNot Nothing AndAlso Me.DeviceName.Length > 0 Then
            dev = wb.Engine.Devices_FindByName(Me.DeviceName)
            If dev Is Nothing Then
                Throw New ApplicationException(String.Format(My.Resources.Device_Change_CantFind, Me.DeviceName))
            End If
        Else
            dev = wb.Engine.Devices_FindByOrdinal(Me.DeviceOrdinalNo)
            If dev Is Nothing Then
                Throw New ApplicationException(String.Format(My.Resources.Device_Change_CantFind2, Me.DeviceOrdinalNo))
            End If
        End If

        Dim para As New Device.ChangeDeviceInfo()
        para.DeviceState = Me.State
        ' The callback is created before Send so that ChangeDevice can signal it, and the wait
        ' below blocks for at most 20000.
        para.callback = New WelraTix.EndOfJobCallback()
        wb.Engine.SynchContx.Send(AddressOf dev.ChangeDevice, para)
        para.callback.WaitForEndOfJob(20000, Nothing)

        Return System.Workflow.ComponentModel.ActivityExecutionStatus.Closed
    End Function
End Class
