<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Systemy_Loconet_fFeedback
    Inherits VelteVo.Systemy_fWiezi_ParametryPanel

    'UserControl zastępuje metodę Dispose, aby wyczyścić listę składników.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'jest wymagane przez Projektanta formularzy systemów Windows
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Systemy_Loconet_fFeedback))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox_Adres = New System.Windows.Forms.NumericUpDown()
        Me.TextBox_SystemDCC = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BDL16_Port = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BDL16_Address = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.DS5_Type = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.DS5_Pair = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DS5_Address = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        CType(Me.TextBox_Adres, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.BDL16_Address, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DS5_Address, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TextBox_Adres
        '
        resources.ApplyResources(Me.TextBox_Adres, "TextBox_Adres")
        Me.TextBox_Adres.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.TextBox_Adres.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TextBox_Adres.Name = "TextBox_Adres"
        Me.TextBox_Adres.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TextBox_SystemDCC
        '
        Me.TextBox_SystemDCC.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.TextBox_SystemDCC, "TextBox_SystemDCC")
        Me.TextBox_SystemDCC.Name = "TextBox_SystemDCC"
        Me.TextBox_SystemDCC.ReadOnly = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TextBox_Nazwa
        '
        Me.TextBox_Nazwa.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.TextBox_Nazwa, "TextBox_Nazwa")
        Me.TextBox_Nazwa.Name = "TextBox_Nazwa"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BDL16_Port)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.BDL16_Address)
        Me.GroupBox1.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'BDL16_Port
        '
        Me.BDL16_Port.FormattingEnabled = True
        Me.BDL16_Port.Items.AddRange(New Object() {resources.GetString("BDL16_Port.Items"), resources.GetString("BDL16_Port.Items1"), resources.GetString("BDL16_Port.Items2"), resources.GetString("BDL16_Port.Items3"), resources.GetString("BDL16_Port.Items4"), resources.GetString("BDL16_Port.Items5"), resources.GetString("BDL16_Port.Items6"), resources.GetString("BDL16_Port.Items7"), resources.GetString("BDL16_Port.Items8"), resources.GetString("BDL16_Port.Items9"), resources.GetString("BDL16_Port.Items10"), resources.GetString("BDL16_Port.Items11"), resources.GetString("BDL16_Port.Items12"), resources.GetString("BDL16_Port.Items13"), resources.GetString("BDL16_Port.Items14"), resources.GetString("BDL16_Port.Items15")})
        resources.ApplyResources(Me.BDL16_Port, "BDL16_Port")
        Me.BDL16_Port.Name = "BDL16_Port"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'BDL16_Address
        '
        resources.ApplyResources(Me.BDL16_Address, "BDL16_Address")
        Me.BDL16_Address.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.BDL16_Address.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.BDL16_Address.Name = "BDL16_Address"
        Me.BDL16_Address.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.DS5_Type)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.DS5_Pair)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.DS5_Address)
        Me.GroupBox2.Controls.Add(Me.Label7)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'DS5_Type
        '
        Me.DS5_Type.FormattingEnabled = True
        Me.DS5_Type.Items.AddRange(New Object() {resources.GetString("DS5_Type.Items"), resources.GetString("DS5_Type.Items1")})
        resources.ApplyResources(Me.DS5_Type, "DS5_Type")
        Me.DS5_Type.Name = "DS5_Type"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'DS5_Pair
        '
        Me.DS5_Pair.FormattingEnabled = True
        Me.DS5_Pair.Items.AddRange(New Object() {resources.GetString("DS5_Pair.Items"), resources.GetString("DS5_Pair.Items1"), resources.GetString("DS5_Pair.Items2"), resources.GetString("DS5_Pair.Items3")})
        resources.ApplyResources(Me.DS5_Pair, "DS5_Pair")
        Me.DS5_Pair.Name = "DS5_Pair"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'DS5_Adress
        '
        resources.ApplyResources(Me.DS5_Address, "DS5_Adress")
        Me.DS5_Address.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.DS5_Address.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.DS5_Address.Name = "DS5_Adress"
        Me.DS5_Address.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Systemy_Loconet_fFeedback
        '
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TextBox_Nazwa)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBox_SystemDCC)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox_Adres)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Systemy_Loconet_fFeedback"
        resources.ApplyResources(Me, "$this")
        CType(Me.TextBox_Adres, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.BDL16_Address, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.DS5_Address, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Adres As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_SystemDCC As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BDL16_Port As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BDL16_Address As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents DS5_Pair As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DS5_Address As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents DS5_Type As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
