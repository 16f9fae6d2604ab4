Partial Class Systemy_ECoS_fSystem
    Inherits Systemy_fSystemy_ParametryPanel

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_AdresSerwera As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox_PortSerwera As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Systemy_ECoS_fSystem))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.TextBox_AdresSerwera = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox_PortSerwera = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBox_czasAwarii = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBox_czasPrzelaczania = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.TextBox_czasAwarii, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_czasPrzelaczania, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TextBox_Nazwa
        '
        resources.ApplyResources(Me.TextBox_Nazwa, "TextBox_Nazwa")
        Me.TextBox_Nazwa.Name = "TextBox_Nazwa"
        '
        'TextBox_AdresSerwera
        '
        resources.ApplyResources(Me.TextBox_AdresSerwera, "TextBox_AdresSerwera")
        Me.TextBox_AdresSerwera.Name = "TextBox_AdresSerwera"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'TextBox_PortSerwera
        '
        resources.ApplyResources(Me.TextBox_PortSerwera, "TextBox_PortSerwera")
        Me.TextBox_PortSerwera.Name = "TextBox_PortSerwera"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TextBox_PortSerwera)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.TextBox_AdresSerwera)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.TextBox_Nazwa)
        Me.TabPage1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.TextBox_czasAwarii)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.TextBox_czasPrzelaczania)
        Me.TabPage2.Controls.Add(Me.Label11)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'TextBox_czasAwarii
        '
        Me.TextBox_czasAwarii.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        resources.ApplyResources(Me.TextBox_czasAwarii, "TextBox_czasAwarii")
        Me.TextBox_czasAwarii.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TextBox_czasAwarii.Name = "TextBox_czasAwarii"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'TextBox_czasPrzelaczania
        '
        Me.TextBox_czasPrzelaczania.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        resources.ApplyResources(Me.TextBox_czasPrzelaczania, "TextBox_czasPrzelaczania")
        Me.TextBox_czasPrzelaczania.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TextBox_czasPrzelaczania.Name = "TextBox_czasPrzelaczania"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Systemy_ECoS_fSystem
        '
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "Systemy_ECoS_fSystem"
        resources.ApplyResources(Me, "$this")
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.TextBox_czasAwarii, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_czasPrzelaczania, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents TextBox_czasAwarii As NumericUpDown
    Friend WithEvents Label10 As Label
    Friend WithEvents TextBox_czasPrzelaczania As NumericUpDown
    Friend WithEvents Label11 As Label
End Class
