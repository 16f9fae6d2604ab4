<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_ProfilowanieWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_ProfilowanieWizard))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.MaxSpeed_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.MinSpeed_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FirstSpeedStep_ComboBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CalculateButton = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.MaxSpeed_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinSpeed_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.MaxSpeed_NumericUpDown)
        Me.GroupBox1.Controls.Add(Me.MinSpeed_NumericUpDown)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.FirstSpeedStep_ComboBox)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'MaxSpeed_NumericUpDown
        '
        resources.ApplyResources(Me.MaxSpeed_NumericUpDown, "MaxSpeed_NumericUpDown")
        Me.MaxSpeed_NumericUpDown.DecimalPlaces = 1
        Me.MaxSpeed_NumericUpDown.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.MaxSpeed_NumericUpDown.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.MaxSpeed_NumericUpDown.Name = "MaxSpeed_NumericUpDown"
        '
        'MinSpeed_NumericUpDown
        '
        resources.ApplyResources(Me.MinSpeed_NumericUpDown, "MinSpeed_NumericUpDown")
        Me.MinSpeed_NumericUpDown.DecimalPlaces = 1
        Me.MinSpeed_NumericUpDown.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.MinSpeed_NumericUpDown.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.MinSpeed_NumericUpDown.Name = "MinSpeed_NumericUpDown"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'FirstSpeedStep_ComboBox
        '
        resources.ApplyResources(Me.FirstSpeedStep_ComboBox, "FirstSpeedStep_ComboBox")
        Me.FirstSpeedStep_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FirstSpeedStep_ComboBox.FormattingEnabled = True
        Me.FirstSpeedStep_ComboBox.Items.AddRange(New Object() {resources.GetString("FirstSpeedStep_ComboBox.Items"), resources.GetString("FirstSpeedStep_ComboBox.Items1"), resources.GetString("FirstSpeedStep_ComboBox.Items2"), resources.GetString("FirstSpeedStep_ComboBox.Items3"), resources.GetString("FirstSpeedStep_ComboBox.Items4"), resources.GetString("FirstSpeedStep_ComboBox.Items5"), resources.GetString("FirstSpeedStep_ComboBox.Items6"), resources.GetString("FirstSpeedStep_ComboBox.Items7"), resources.GetString("FirstSpeedStep_ComboBox.Items8"), resources.GetString("FirstSpeedStep_ComboBox.Items9"), resources.GetString("FirstSpeedStep_ComboBox.Items10"), resources.GetString("FirstSpeedStep_ComboBox.Items11"), resources.GetString("FirstSpeedStep_ComboBox.Items12"), resources.GetString("FirstSpeedStep_ComboBox.Items13"), resources.GetString("FirstSpeedStep_ComboBox.Items14"), resources.GetString("FirstSpeedStep_ComboBox.Items15"), resources.GetString("FirstSpeedStep_ComboBox.Items16"), resources.GetString("FirstSpeedStep_ComboBox.Items17"), resources.GetString("FirstSpeedStep_ComboBox.Items18"), resources.GetString("FirstSpeedStep_ComboBox.Items19"), resources.GetString("FirstSpeedStep_ComboBox.Items20"), resources.GetString("FirstSpeedStep_ComboBox.Items21"), resources.GetString("FirstSpeedStep_ComboBox.Items22"), resources.GetString("FirstSpeedStep_ComboBox.Items23"), resources.GetString("FirstSpeedStep_ComboBox.Items24"), resources.GetString("FirstSpeedStep_ComboBox.Items25"), resources.GetString("FirstSpeedStep_ComboBox.Items26"), resources.GetString("FirstSpeedStep_ComboBox.Items27")})
        Me.FirstSpeedStep_ComboBox.Name = "FirstSpeedStep_ComboBox"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'CalculateButton
        '
        resources.ApplyResources(Me.CalculateButton, "CalculateButton")
        Me.CalculateButton.Name = "CalculateButton"
        Me.CalculateButton.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'Form_ProfilowanieWizard
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.CalculateButton)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_ProfilowanieWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.MaxSpeed_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinSpeed_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents FirstSpeedStep_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CalculateButton As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents MinSpeed_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxSpeed_NumericUpDown As System.Windows.Forms.NumericUpDown
End Class
