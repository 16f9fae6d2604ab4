Imports System.ComponentModel
Imports System.Workflow.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Switch_Change
    Inherits System.Workflow.ComponentModel.Activity

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.Name = "Switch_Change_Activity"

    End Sub

#Region "Workflow Properties"
    Public Shared UseActiveSwitchProperty As DependencyProperty = DependencyProperty.Register("UseActiveSwitch", GetType(System.Boolean), GetType(Switch_Change))
    <PROPCategory("Switch_Change_GROUP_Switch")> _
    <PROPDescription("Switch_Change_UseActiveSwitch_Desc")> _
    <PROPName("Switch_Change_UseActiveSwitch_Name")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property UseActiveSwitch() As Boolean
        Get
            Return CType(Me.GetValue(UseActiveSwitchProperty), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me.SetValue(UseActiveSwitchProperty, value)
        End Set
    End Property

    Public Shared SwitchNameProperty As DependencyProperty = DependencyProperty.Register("SwitchName", GetType(System.String), GetType(Switch_Change))
    <PROPCategory("Switch_Change_GROUP_Switch")> _
    <PROPDescription("Switch_Change_SwitchName_Desc")> _
    <PROPName("Switch_Change_SwitchName_Name")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property SwitchName() As String
        Get
            Return CType(Me.GetValue(SwitchNameProperty), String)
        End Get
        Set(ByVal value As String)
            Me.SetValue(SwitchNameProperty, value)
            If value IsNot Nothing AndAlso value.Length > 0 Then Me.UseActiveSwitch = False
        End Set
    End Property

    Public Shared SwitchOrdinalNoProperty As DependencyProperty = DependencyProperty.Register("SwitchOrdinalNo", GetType(System.Int32), GetType(Switch_Change))
    <PROPCategory("Switch_Change_GROUP_Switch")> _
    <PROPDescription("Switch_Change_SwitchOrdinalNo_Desc")> _
    <PROPName("Switch_Change_SwitchOrdinalNo_Name")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property SwitchOrdinalNo() As Integer
        Get
            Return CType(Me.GetValue(SwitchOrdinalNoProperty), Integer)
        End Get
        Set(ByVal value As Integer)
            Me.SetValue(SwitchOrdinalNoProperty, value)
            If value <> Nothing Then Me.UseActiveSwitch = False
        End Set
    End Property

    Public Shared SwitchSubNumberProperty As DependencyProperty = DependencyProperty.Register("SwitchSubNumber", GetType(System.Int32), GetType(Switch_Change))
    <PROPCategory("Switch_Change_GROUP_3WaySwitch")> _
    <PROPDescription("Switch_Change_SwitchSubNumber_Desc")> _
    <PROPName("Switch_Change_SwitchSubNumber_Name")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property SwitchSubNumber() As Integer
        Get
            Return CType(Me.GetValue(SwitchSubNumberProperty), Integer)
        End Get
        Set(ByVal value As Integer)
            Me.SetValue(SwitchSubNumberProperty, value)
        End Set
    End Property

    Public Shared StateProperty As DependencyProperty = DependencyProperty.Register("State", GetType(WelraTix.Switch.ChangeSwitchInfo.SwitchStates), GetType(Switch_Change))
    <PROPCategory("Switch_Change_GROUP_State")> _
    <PROPDescription("Switch_Change_State_Desc")> _
    <PROPName("Switch_Change_State_Name")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property State() As WelraTix.Switch.ChangeSwitchInfo.SwitchStates
        Get
            Return CType(Me.GetValue(StateProperty), WelraTix.Switch.ChangeSwitchInfo.SwitchStates)
        End Get
        Set(ByVal value As WelraTix.Switch.ChangeSwitchInfo.SwitchStates)
            Me.SetValue(StateProperty, value)
        End Set
    End Property
#End Region

End Class
