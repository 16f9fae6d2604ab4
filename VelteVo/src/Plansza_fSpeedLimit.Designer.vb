<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Plansza_fSpeedLimit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents SpeedLimit0_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents SpeedLimit0_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SpeedLimit1_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents SpeedLimit1_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Plansza_fSpeedLimit))
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SpeedLimit0_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.SpeedLimit0_CheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.SpeedLimit1_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.SpeedLimit1_CheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SpeedLimit0_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.SpeedLimit1_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'Button_OK
        Me.Button_OK.AccessibleDescription = Nothing
        Me.Button_OK.AccessibleName = Nothing
        resources.ApplyResources(Me.Button_OK, "Button_OK")
        Me.Button_OK.BackgroundImage = Nothing
        Me.Button_OK.Font = Nothing
        Me.Button_OK.Name = "Button_OK"
        'GroupBox1
        Me.GroupBox1.AccessibleDescription = Nothing
        Me.GroupBox1.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.BackgroundImage = Nothing
        Me.GroupBox1.Controls.Add(Me.SpeedLimit0_NumericUpDown)
        Me.GroupBox1.Controls.Add(Me.SpeedLimit0_CheckBox)
        Me.GroupBox1.Font = Nothing
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        'SpeedLimit0_NumericUpDown
        Me.SpeedLimit0_NumericUpDown.AccessibleDescription = Nothing
        Me.SpeedLimit0_NumericUpDown.AccessibleName = Nothing
        resources.ApplyResources(Me.SpeedLimit0_NumericUpDown, "SpeedLimit0_NumericUpDown")
        Me.SpeedLimit0_NumericUpDown.Font = Nothing
        Me.SpeedLimit0_NumericUpDown.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.SpeedLimit0_NumericUpDown.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.SpeedLimit0_NumericUpDown.Name = "SpeedLimit0_NumericUpDown"
        'SpeedLimit0_CheckBox
        Me.SpeedLimit0_CheckBox.AccessibleDescription = Nothing
        Me.SpeedLimit0_CheckBox.AccessibleName = Nothing
        resources.ApplyResources(Me.SpeedLimit0_CheckBox, "SpeedLimit0_CheckBox")
        Me.SpeedLimit0_CheckBox.BackgroundImage = Nothing
        Me.SpeedLimit0_CheckBox.Font = Nothing
        Me.SpeedLimit0_CheckBox.Name = "SpeedLimit0_CheckBox"
        Me.SpeedLimit0_CheckBox.UseVisualStyleBackColor = True
        'GroupBox2
        Me.GroupBox2.AccessibleDescription = Nothing
        Me.GroupBox2.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.BackgroundImage = Nothing
        Me.GroupBox2.Controls.Add(Me.SpeedLimit1_NumericUpDown)
        Me.GroupBox2.Controls.Add(Me.SpeedLimit1_CheckBox)
        Me.GroupBox2.Font = Nothing
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        'SpeedLimit1_NumericUpDown
        Me.SpeedLimit1_NumericUpDown.AccessibleDescription = Nothing
        Me.SpeedLimit1_NumericUpDown.AccessibleName = Nothing
        resources.ApplyResources(Me.SpeedLimit1_NumericUpDown, "SpeedLimit1_NumericUpDown")
        Me.SpeedLimit1_NumericUpDown.Font = Nothing
        Me.SpeedLimit1_NumericUpDown.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.SpeedLimit1_NumericUpDown.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.SpeedLimit1_NumericUpDown.Name = "SpeedLimit1_NumericUpDown"
        'SpeedLimit1_CheckBox
        Me.SpeedLimit1_CheckBox.AccessibleDescription = Nothing
        Me.SpeedLimit1_CheckBox.AccessibleName = Nothing
        resources.ApplyResources(Me.SpeedLimit1_CheckBox, "SpeedLimit1_CheckBox")
        Me.SpeedLimit1_CheckBox.BackgroundImage = Nothing
        Me.SpeedLimit1_CheckBox.Font = Nothing
        Me.SpeedLimit1_CheckBox.Name = "SpeedLimit1_CheckBox"
        Me.SpeedLimit1_CheckBox.UseVisualStyleBackColor = True
        'Plansza_fSpeedLimit
        Me.AcceptButton = Me.Button_OK
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button_OK)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Plansza_fSpeedLimit"
        Me.ShowInTaskbar = False
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.SpeedLimit0_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.SpeedLimit1_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
