<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Plansza_cLocTouchPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Plansza_cLocTouchPanel))
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Plansza_cLocInfoPart = New VelteVo.Plansza_cLocInfoPart()
        Me.Plansza_cLocSelectPart = New VelteVo.Plansza_cLocSelectPart()
        Me.Plansza_cLocSpeedPart = New VelteVo.Plansza_cLocSpeedPart()
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Button_F0 = New System.Windows.Forms.Button()
        Me.Button_F1 = New System.Windows.Forms.Button()
        Me.Button_F2 = New System.Windows.Forms.Button()
        Me.Button_F3 = New System.Windows.Forms.Button()
        Me.Button_F4 = New System.Windows.Forms.Button()
        Me.Button_F5 = New System.Windows.Forms.Button()
        Me.Button_F6 = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel3 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Button_F7 = New System.Windows.Forms.Button()
        Me.Button_F8 = New System.Windows.Forms.Button()
        Me.Button_F9 = New System.Windows.Forms.Button()
        Me.Button_F10 = New System.Windows.Forms.Button()
        Me.Button_F11 = New System.Windows.Forms.Button()
        Me.Button_F12 = New System.Windows.Forms.Button()
        Me.Button_Switch = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.FlowLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.Plansza_cLocInfoPart)
        Me.FlowLayoutPanel1.Controls.Add(Me.Plansza_cLocSelectPart)
        Me.FlowLayoutPanel1.Controls.Add(Me.Plansza_cLocSpeedPart)
        Me.FlowLayoutPanel1.Controls.Add(Me.FlowLayoutPanel2)
        Me.FlowLayoutPanel1.Controls.Add(Me.FlowLayoutPanel3)
        resources.ApplyResources(Me.FlowLayoutPanel1, "FlowLayoutPanel1")
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        '
        'Plansza_cLocInfoPart
        '
        Me.Plansza_cLocInfoPart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Plansza_cLocInfoPart, "Plansza_cLocInfoPart")
        Me.Plansza_cLocInfoPart.Name = "Plansza_cLocInfoPart"
        Me.Plansza_cLocInfoPart.OurEngine = Nothing
        '
        'Plansza_cLocSelectPart
        '
        Me.Plansza_cLocSelectPart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Plansza_cLocSelectPart, "Plansza_cLocSelectPart")
        Me.Plansza_cLocSelectPart.Name = "Plansza_cLocSelectPart"
        Me.Plansza_cLocSelectPart.OurEngine = Nothing
        '
        'Plansza_cLocSpeedPart
        '
        resources.ApplyResources(Me.Plansza_cLocSpeedPart, "Plansza_cLocSpeedPart")
        Me.Plansza_cLocSpeedPart.Name = "Plansza_cLocSpeedPart"
        Me.Plansza_cLocSpeedPart.OurEngine = Nothing
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Controls.Add(Me.Button_F0)
        Me.FlowLayoutPanel2.Controls.Add(Me.Button_Switch)
        Me.FlowLayoutPanel2.Controls.Add(Me.Button_F1)
        Me.FlowLayoutPanel2.Controls.Add(Me.Button_F2)
        Me.FlowLayoutPanel2.Controls.Add(Me.Button_F3)
        Me.FlowLayoutPanel2.Controls.Add(Me.Button_F4)
        resources.ApplyResources(Me.FlowLayoutPanel2, "FlowLayoutPanel2")
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        '
        'Button_F0
        '
        resources.ApplyResources(Me.Button_F0, "Button_F0")
        Me.Button_F0.Name = "Button_F0"
        '
        'Button_F1
        '
        resources.ApplyResources(Me.Button_F1, "Button_F1")
        Me.Button_F1.Name = "Button_F1"
        '
        'Button_F2
        '
        resources.ApplyResources(Me.Button_F2, "Button_F2")
        Me.Button_F2.Name = "Button_F2"
        '
        'Button_F3
        '
        resources.ApplyResources(Me.Button_F3, "Button_F3")
        Me.Button_F3.Name = "Button_F3"
        '
        'Button_F4
        '
        resources.ApplyResources(Me.Button_F4, "Button_F4")
        Me.Button_F4.Name = "Button_F4"
        '
        'Button_F5
        '
        resources.ApplyResources(Me.Button_F5, "Button_F5")
        Me.Button_F5.Name = "Button_F5"
        '
        'Button_F6
        '
        resources.ApplyResources(Me.Button_F6, "Button_F6")
        Me.Button_F6.Name = "Button_F6"
        '
        'FlowLayoutPanel3
        '
        Me.FlowLayoutPanel3.Controls.Add(Me.Button_F5)
        Me.FlowLayoutPanel3.Controls.Add(Me.Button_F6)
        Me.FlowLayoutPanel3.Controls.Add(Me.Button_F7)
        Me.FlowLayoutPanel3.Controls.Add(Me.Button_F8)
        Me.FlowLayoutPanel3.Controls.Add(Me.Button_F9)
        Me.FlowLayoutPanel3.Controls.Add(Me.Button_F10)
        Me.FlowLayoutPanel3.Controls.Add(Me.Button_F11)
        Me.FlowLayoutPanel3.Controls.Add(Me.Button_F12)
        resources.ApplyResources(Me.FlowLayoutPanel3, "FlowLayoutPanel3")
        Me.FlowLayoutPanel3.Name = "FlowLayoutPanel3"
        '
        'Button_F7
        '
        resources.ApplyResources(Me.Button_F7, "Button_F7")
        Me.Button_F7.Name = "Button_F7"
        '
        'Button_F8
        '
        resources.ApplyResources(Me.Button_F8, "Button_F8")
        Me.Button_F8.Name = "Button_F8"
        '
        'Button_F9
        '
        resources.ApplyResources(Me.Button_F9, "Button_F9")
        Me.Button_F9.Name = "Button_F9"
        '
        'Button_F10
        '
        resources.ApplyResources(Me.Button_F10, "Button_F10")
        Me.Button_F10.Name = "Button_F10"
        '
        'Button_F11
        '
        resources.ApplyResources(Me.Button_F11, "Button_F11")
        Me.Button_F11.Name = "Button_F11"
        '
        'Button_F12
        '
        resources.ApplyResources(Me.Button_F12, "Button_F12")
        Me.Button_F12.Name = "Button_F12"
        '
        'Button_Switch
        '
        resources.ApplyResources(Me.Button_Switch, "Button_Switch")
        Me.Button_Switch.Name = "Button_Switch"
        '
        'Plansza_cLocTouchPanel
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Name = "Plansza_cLocTouchPanel"
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutPanel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Plansza_cLocSelectPart As VelteVo.Plansza_cLocSelectPart
    Friend WithEvents Plansza_cLocSpeedPart As VelteVo.Plansza_cLocSpeedPart
    Friend WithEvents Button_F0 As System.Windows.Forms.Button
    Friend WithEvents Button_F1 As System.Windows.Forms.Button
    Friend WithEvents Button_F2 As System.Windows.Forms.Button
    Friend WithEvents Button_F3 As System.Windows.Forms.Button
    Friend WithEvents Button_F4 As System.Windows.Forms.Button
    Friend WithEvents Button_F5 As System.Windows.Forms.Button
    Friend WithEvents Button_F6 As System.Windows.Forms.Button
    Friend WithEvents Button_F7 As System.Windows.Forms.Button
    Friend WithEvents Button_F8 As System.Windows.Forms.Button
    Friend WithEvents Button_F9 As System.Windows.Forms.Button
    Friend WithEvents Button_F10 As System.Windows.Forms.Button
    Friend WithEvents Button_F11 As System.Windows.Forms.Button
    Friend WithEvents Button_F12 As System.Windows.Forms.Button
    Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel3 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Plansza_cLocInfoPart As VelteVo.Plansza_cLocInfoPart
    Friend WithEvents Button_Switch As System.Windows.Forms.Button

End Class
