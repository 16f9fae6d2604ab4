Imports System.ComponentModel
Imports System.Workflow.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Device_Change
    Inherits System.Workflow.ComponentModel.Activity

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.Name = "Device_Change_Activity"
    End Sub

#Region "Workflow Properties"
    Public Shared UseActiveDeviceProperty As DependencyProperty = DependencyProperty.Register("UseActiveDevice", GetType(System.Boolean), GetType(Device_Change))
    <PROPCategory("Device_Change_GROUP_Device")> _
    <PROPDescription("Device_Change_UseActiveDevice_Desc")> _
    <PROPName("Device_Change_UseActiveDevice_Name")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property UseActiveDevice() As Boolean
        Get
            Return CType(Me.GetValue(UseActiveDeviceProperty), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me.SetValue(UseActiveDeviceProperty, value)
        End Set
    End Property

    Public Shared DeviceNameProperty As DependencyProperty = DependencyProperty.Register("DeviceName", GetType(System.String), GetType(Device_Change))
    <PROPCategory("Device_Change_GROUP_Device")> _
    <PROPDescription("Device_Change_DeviceName_Desc")> _
    <PROPName("Device_Change_DeviceName_Name")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property DeviceName() As String
        Get
            Return CType(Me.GetValue(DeviceNameProperty), String)
        End Get
        Set(ByVal value As String)
            Me.SetValue(DeviceNameProperty, value)
            If value IsNot Nothing AndAlso value.Length > 0 Then Me.UseActiveDevice = False
        End Set
    End Property

    Public Shared DeviceOrdinalNoProperty As DependencyProperty = DependencyProperty.Register("DeviceOrdinalNo", GetType(System.Int32), GetType(Device_Change))
    <PROPCategory("Device_Change_GROUP_Device")> _
    <PROPDescription("Device_Change_DeviceOrdinalNo_Desc")> _
    <PROPName("Device_Change_DeviceOrdinalNo_Name")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property DeviceOrdinalNo() As Integer
        Get
            Return CType(Me.GetValue(DeviceOrdinalNoProperty), Integer)
        End Get
        Set(ByVal value As Integer)
            Me.SetValue(DeviceOrdinalNoProperty, value)
            If value <> Nothing Then Me.UseActiveDevice = False
        End Set
    End Property

    Public Shared StateProperty As DependencyProperty = DependencyProperty.Register("State", GetType(WelraTix.Device.ChangeDeviceInfo.DeviceStates), GetType(Device_Change))
    <PROPCategory("Device_Change_GROUP_State")> _
    <PROPDescription("Device_Change_State_Desc")> _
    <PROPName("Device_Change_State_Name")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property State() As WelraTix.Device.ChangeDeviceInfo.DeviceStates
        Get
            Return CType(Me.GetValue(StateProperty), WelraTix.Device.ChangeDeviceInfo.DeviceStates)
        End Get
        Set(ByVal value As WelraTix.Device.ChangeDeviceInfo.DeviceStates)
            Me.SetValue(StateProperty, value)
        End Set
    End Property
#End Region

End Class
