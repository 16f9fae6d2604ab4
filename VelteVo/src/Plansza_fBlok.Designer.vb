<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Plansza_fBlok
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

    Friend WithEvents Button_Pomoc As System.Windows.Forms.Button
    Friend WithEvents CheckBox_NieZatrzymuj0 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_NieZatrzymuj1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Ctl_WFEventList1 As SolvaVan.Ctl_WFEventList
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TrainDelayMin_TextBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TrainDelayMax_TextBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents AutoUnbindEngine_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents AskUserToBindEngine_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents SignalRedDelay_Max_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents SignalRedDelay_Min_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Predkosc_Stop2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Predkosc_Przejazd2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Predkosc_Start2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Predkosc_Start As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Predkosc_Przejazd As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Predkosc_Przejazd2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Predkosc_Start2 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents FeedbackTime_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FeedbackTimeNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents OdlegloscTmp1_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents OdlegloscTmp0_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents SignalDelayMax_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents SignalDelayMin_NumericUpDown As System.Windows.Forms.NumericUpDown

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Plansza_fBlok))
        Me.Button_OK = New System.Windows.Forms.Button
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Button_Polacz = New System.Windows.Forms.Button
        Me.Panel = New System.Windows.Forms.Panel
        Me.ListBox_Wiezi = New System.Windows.Forms.ListBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ComboBox_Rodzaj = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Label32 = New System.Windows.Forms.Label
        Me.SignalDelayMax_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label33 = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.SignalDelayMin_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.SignalRedDelay_Max_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.SignalRedDelay_Min_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label20 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.CheckBox_NieZatrzymuj1 = New System.Windows.Forms.CheckBox
        Me.CheckBox_NieZatrzymuj0 = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.OdlegloscTmp1_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.OdlegloscTmp0_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.TextBox_OdlegloscZwalniania1 = New System.Windows.Forms.NumericUpDown
        Me.Label16 = New System.Windows.Forms.Label
        Me.TextBox_OdlegloscZwalniania0 = New System.Windows.Forms.NumericUpDown
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.TextBox_Odleglosc1 = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBox_Odleglosc0 = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.TrainDelayMax_TextBox = New System.Windows.Forms.NumericUpDown
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.TrainDelayMin_TextBox = New System.Windows.Forms.NumericUpDown
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.ComboBox_Predkosc_Przejazd2 = New System.Windows.Forms.ComboBox
        Me.ComboBox_Predkosc_Start2 = New System.Windows.Forms.ComboBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.TextBox_Predkosc_Stop2 = New System.Windows.Forms.NumericUpDown
        Me.Label28 = New System.Windows.Forms.Label
        Me.TextBox_Predkosc_Przejazd2 = New System.Windows.Forms.NumericUpDown
        Me.Label29 = New System.Windows.Forms.Label
        Me.TextBox_Predkosc_Start2 = New System.Windows.Forms.NumericUpDown
        Me.Label30 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ComboBox_Predkosc_Przejazd = New System.Windows.Forms.ComboBox
        Me.ComboBox_Predkosc_Start = New System.Windows.Forms.ComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.TextBox_Predkosc_Stop = New System.Windows.Forms.NumericUpDown
        Me.Label8 = New System.Windows.Forms.Label
        Me.TextBox_Predkosc_Przejazd = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.TextBox_Predkosc_Start = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Ctl_WFEventList1 = New SolvaVan.Ctl_WFEventList
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.FeedbackTime_CheckBox = New System.Windows.Forms.CheckBox
        Me.FeedbackTimeNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.AutoUnbindEngine_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.AskUserToBindEngine_CheckBox = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox
        Me.Button_Pomoc = New System.Windows.Forms.Button
        Me.TabPage2.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SignalDelayMax_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SignalDelayMin_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SignalRedDelay_Max_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SignalRedDelay_Min_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.OdlegloscTmp1_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OdlegloscTmp0_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_OdlegloscZwalniania1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_OdlegloscZwalniania0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_Odleglosc1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_Odleglosc0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrainDelayMax_TextBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrainDelayMin_TextBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.TextBox_Predkosc_Stop2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_Predkosc_Przejazd2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_Predkosc_Start2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.TextBox_Predkosc_Stop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_Predkosc_Przejazd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_Predkosc_Start, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.FeedbackTimeNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_OK
        '
        resources.ApplyResources(Me.Button_OK, "Button_OK")
        Me.Button_OK.Name = "Button_OK"
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Controls.Add(Me.Button_Polacz)
        Me.TabPage2.Controls.Add(Me.Panel)
        Me.TabPage2.Controls.Add(Me.ListBox_Wiezi)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.ComboBox_Rodzaj)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Button_Polacz
        '
        resources.ApplyResources(Me.Button_Polacz, "Button_Polacz")
        Me.Button_Polacz.Name = "Button_Polacz"
        '
        'Panel
        '
        resources.ApplyResources(Me.Panel, "Panel")
        Me.Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel.Name = "Panel"
        '
        'ListBox_Wiezi
        '
        resources.ApplyResources(Me.ListBox_Wiezi, "ListBox_Wiezi")
        Me.ListBox_Wiezi.Name = "ListBox_Wiezi"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'ComboBox_Rodzaj
        '
        resources.ApplyResources(Me.ComboBox_Rodzaj, "ComboBox_Rodzaj")
        Me.ComboBox_Rodzaj.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Rodzaj.Name = "ComboBox_Rodzaj"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'TabControl
        '
        resources.ApplyResources(Me.TabControl, "TabControl")
        Me.TabControl.Controls.Add(Me.TabPage1)
        Me.TabControl.Controls.Add(Me.TabPage5)
        Me.TabControl.Controls.Add(Me.TabPage2)
        Me.TabControl.Controls.Add(Me.TabPage3)
        Me.TabControl.Controls.Add(Me.TabPage4)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Controls.Add(Me.Label32)
        Me.TabPage1.Controls.Add(Me.SignalDelayMax_NumericUpDown)
        Me.TabPage1.Controls.Add(Me.Label33)
        Me.TabPage1.Controls.Add(Me.Label34)
        Me.TabPage1.Controls.Add(Me.SignalDelayMin_NumericUpDown)
        Me.TabPage1.Controls.Add(Me.TextBox1)
        Me.TabPage1.Controls.Add(Me.Label22)
        Me.TabPage1.Controls.Add(Me.SignalRedDelay_Max_NumericUpDown)
        Me.TabPage1.Controls.Add(Me.Label23)
        Me.TabPage1.Controls.Add(Me.Label24)
        Me.TabPage1.Controls.Add(Me.SignalRedDelay_Min_NumericUpDown)
        Me.TabPage1.Controls.Add(Me.Label20)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.TrainDelayMax_TextBox)
        Me.TabPage1.Controls.Add(Me.Label18)
        Me.TabPage1.Controls.Add(Me.Label19)
        Me.TabPage1.Controls.Add(Me.TrainDelayMin_TextBox)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label32
        '
        resources.ApplyResources(Me.Label32, "Label32")
        Me.Label32.Name = "Label32"
        '
        'SignalDelayMax_NumericUpDown
        '
        resources.ApplyResources(Me.SignalDelayMax_NumericUpDown, "SignalDelayMax_NumericUpDown")
        Me.SignalDelayMax_NumericUpDown.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.SignalDelayMax_NumericUpDown.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.SignalDelayMax_NumericUpDown.Name = "SignalDelayMax_NumericUpDown"
        '
        'Label33
        '
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.Name = "Label33"
        '
        'Label34
        '
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.Name = "Label34"
        '
        'SignalDelayMin_NumericUpDown
        '
        resources.ApplyResources(Me.SignalDelayMin_NumericUpDown, "SignalDelayMin_NumericUpDown")
        Me.SignalDelayMin_NumericUpDown.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.SignalDelayMin_NumericUpDown.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.SignalDelayMin_NumericUpDown.Name = "SignalDelayMin_NumericUpDown"
        '
        'TextBox1
        '
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'SignalRedDelay_Max_NumericUpDown
        '
        resources.ApplyResources(Me.SignalRedDelay_Max_NumericUpDown, "SignalRedDelay_Max_NumericUpDown")
        Me.SignalRedDelay_Max_NumericUpDown.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.SignalRedDelay_Max_NumericUpDown.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.SignalRedDelay_Max_NumericUpDown.Name = "SignalRedDelay_Max_NumericUpDown"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'SignalRedDelay_Min_NumericUpDown
        '
        resources.ApplyResources(Me.SignalRedDelay_Min_NumericUpDown, "SignalRedDelay_Min_NumericUpDown")
        Me.SignalRedDelay_Min_NumericUpDown.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.SignalRedDelay_Min_NumericUpDown.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.SignalRedDelay_Min_NumericUpDown.Name = "SignalRedDelay_Min_NumericUpDown"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.CheckBox_NieZatrzymuj1)
        Me.GroupBox3.Controls.Add(Me.CheckBox_NieZatrzymuj0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'CheckBox_NieZatrzymuj1
        '
        resources.ApplyResources(Me.CheckBox_NieZatrzymuj1, "CheckBox_NieZatrzymuj1")
        Me.CheckBox_NieZatrzymuj1.Name = "CheckBox_NieZatrzymuj1"
        Me.CheckBox_NieZatrzymuj1.UseVisualStyleBackColor = True
        '
        'CheckBox_NieZatrzymuj0
        '
        resources.ApplyResources(Me.CheckBox_NieZatrzymuj0, "CheckBox_NieZatrzymuj0")
        Me.CheckBox_NieZatrzymuj0.Name = "CheckBox_NieZatrzymuj0"
        Me.CheckBox_NieZatrzymuj0.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.Label31)
        Me.GroupBox1.Controls.Add(Me.OdlegloscTmp1_NumericUpDown)
        Me.GroupBox1.Controls.Add(Me.OdlegloscTmp0_NumericUpDown)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.TextBox_OdlegloscZwalniania1)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.TextBox_OdlegloscZwalniania0)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.TextBox_Odleglosc1)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.TextBox_Odleglosc0)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.Name = "Label31"
        '
        'OdlegloscTmp1_NumericUpDown
        '
        resources.ApplyResources(Me.OdlegloscTmp1_NumericUpDown, "OdlegloscTmp1_NumericUpDown")
        Me.OdlegloscTmp1_NumericUpDown.DecimalPlaces = 1
        Me.OdlegloscTmp1_NumericUpDown.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.OdlegloscTmp1_NumericUpDown.Name = "OdlegloscTmp1_NumericUpDown"
        '
        'OdlegloscTmp0_NumericUpDown
        '
        resources.ApplyResources(Me.OdlegloscTmp0_NumericUpDown, "OdlegloscTmp0_NumericUpDown")
        Me.OdlegloscTmp0_NumericUpDown.DecimalPlaces = 1
        Me.OdlegloscTmp0_NumericUpDown.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.OdlegloscTmp0_NumericUpDown.Name = "OdlegloscTmp0_NumericUpDown"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'TextBox_OdlegloscZwalniania1
        '
        resources.ApplyResources(Me.TextBox_OdlegloscZwalniania1, "TextBox_OdlegloscZwalniania1")
        Me.TextBox_OdlegloscZwalniania1.DecimalPlaces = 1
        Me.TextBox_OdlegloscZwalniania1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.TextBox_OdlegloscZwalniania1.Name = "TextBox_OdlegloscZwalniania1"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'TextBox_OdlegloscZwalniania0
        '
        resources.ApplyResources(Me.TextBox_OdlegloscZwalniania0, "TextBox_OdlegloscZwalniania0")
        Me.TextBox_OdlegloscZwalniania0.DecimalPlaces = 1
        Me.TextBox_OdlegloscZwalniania0.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.TextBox_OdlegloscZwalniania0.Name = "TextBox_OdlegloscZwalniania0"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'TextBox_Odleglosc1
        '
        resources.ApplyResources(Me.TextBox_Odleglosc1, "TextBox_Odleglosc1")
        Me.TextBox_Odleglosc1.DecimalPlaces = 1
        Me.TextBox_Odleglosc1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.TextBox_Odleglosc1.Name = "TextBox_Odleglosc1"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'TextBox_Odleglosc0
        '
        resources.ApplyResources(Me.TextBox_Odleglosc0, "TextBox_Odleglosc0")
        Me.TextBox_Odleglosc0.DecimalPlaces = 1
        Me.TextBox_Odleglosc0.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.TextBox_Odleglosc0.Name = "TextBox_Odleglosc0"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TrainDelayMax_TextBox
        '
        resources.ApplyResources(Me.TrainDelayMax_TextBox, "TrainDelayMax_TextBox")
        Me.TrainDelayMax_TextBox.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.TrainDelayMax_TextBox.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TrainDelayMax_TextBox.Name = "TrainDelayMax_TextBox"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'TrainDelayMin_TextBox
        '
        resources.ApplyResources(Me.TrainDelayMin_TextBox, "TrainDelayMin_TextBox")
        Me.TrainDelayMin_TextBox.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.TrainDelayMin_TextBox.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TrainDelayMin_TextBox.Name = "TrainDelayMin_TextBox"
        '
        'TabPage5
        '
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Controls.Add(Me.GroupBox5)
        Me.TabPage5.Controls.Add(Me.GroupBox2)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Controls.Add(Me.ComboBox_Predkosc_Przejazd2)
        Me.GroupBox5.Controls.Add(Me.ComboBox_Predkosc_Start2)
        Me.GroupBox5.Controls.Add(Me.Label25)
        Me.GroupBox5.Controls.Add(Me.Label26)
        Me.GroupBox5.Controls.Add(Me.Label27)
        Me.GroupBox5.Controls.Add(Me.TextBox_Predkosc_Stop2)
        Me.GroupBox5.Controls.Add(Me.Label28)
        Me.GroupBox5.Controls.Add(Me.TextBox_Predkosc_Przejazd2)
        Me.GroupBox5.Controls.Add(Me.Label29)
        Me.GroupBox5.Controls.Add(Me.TextBox_Predkosc_Start2)
        Me.GroupBox5.Controls.Add(Me.Label30)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'ComboBox_Predkosc_Przejazd2
        '
        resources.ApplyResources(Me.ComboBox_Predkosc_Przejazd2, "ComboBox_Predkosc_Przejazd2")
        Me.ComboBox_Predkosc_Przejazd2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Predkosc_Przejazd2.FormattingEnabled = True
        Me.ComboBox_Predkosc_Przejazd2.Items.AddRange(New Object() {resources.GetString("ComboBox_Predkosc_Przejazd2.Items"), resources.GetString("ComboBox_Predkosc_Przejazd2.Items1"), resources.GetString("ComboBox_Predkosc_Przejazd2.Items2")})
        Me.ComboBox_Predkosc_Przejazd2.Name = "ComboBox_Predkosc_Przejazd2"
        '
        'ComboBox_Predkosc_Start2
        '
        resources.ApplyResources(Me.ComboBox_Predkosc_Start2, "ComboBox_Predkosc_Start2")
        Me.ComboBox_Predkosc_Start2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Predkosc_Start2.FormattingEnabled = True
        Me.ComboBox_Predkosc_Start2.Items.AddRange(New Object() {resources.GetString("ComboBox_Predkosc_Start2.Items"), resources.GetString("ComboBox_Predkosc_Start2.Items1"), resources.GetString("ComboBox_Predkosc_Start2.Items2")})
        Me.ComboBox_Predkosc_Start2.Name = "ComboBox_Predkosc_Start2"
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        '
        'TextBox_Predkosc_Stop2
        '
        resources.ApplyResources(Me.TextBox_Predkosc_Stop2, "TextBox_Predkosc_Stop2")
        Me.TextBox_Predkosc_Stop2.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.TextBox_Predkosc_Stop2.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.TextBox_Predkosc_Stop2.Name = "TextBox_Predkosc_Stop2"
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'TextBox_Predkosc_Przejazd2
        '
        resources.ApplyResources(Me.TextBox_Predkosc_Przejazd2, "TextBox_Predkosc_Przejazd2")
        Me.TextBox_Predkosc_Przejazd2.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.TextBox_Predkosc_Przejazd2.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.TextBox_Predkosc_Przejazd2.Name = "TextBox_Predkosc_Przejazd2"
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        '
        'TextBox_Predkosc_Start2
        '
        resources.ApplyResources(Me.TextBox_Predkosc_Start2, "TextBox_Predkosc_Start2")
        Me.TextBox_Predkosc_Start2.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.TextBox_Predkosc_Start2.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.TextBox_Predkosc_Start2.Name = "TextBox_Predkosc_Start2"
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.ComboBox_Predkosc_Przejazd)
        Me.GroupBox2.Controls.Add(Me.ComboBox_Predkosc_Start)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.TextBox_Predkosc_Stop)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.TextBox_Predkosc_Przejazd)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.TextBox_Predkosc_Start)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'ComboBox_Predkosc_Przejazd
        '
        resources.ApplyResources(Me.ComboBox_Predkosc_Przejazd, "ComboBox_Predkosc_Przejazd")
        Me.ComboBox_Predkosc_Przejazd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Predkosc_Przejazd.FormattingEnabled = True
        Me.ComboBox_Predkosc_Przejazd.Items.AddRange(New Object() {resources.GetString("ComboBox_Predkosc_Przejazd.Items"), resources.GetString("ComboBox_Predkosc_Przejazd.Items1"), resources.GetString("ComboBox_Predkosc_Przejazd.Items2")})
        Me.ComboBox_Predkosc_Przejazd.Name = "ComboBox_Predkosc_Przejazd"
        '
        'ComboBox_Predkosc_Start
        '
        resources.ApplyResources(Me.ComboBox_Predkosc_Start, "ComboBox_Predkosc_Start")
        Me.ComboBox_Predkosc_Start.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Predkosc_Start.FormattingEnabled = True
        Me.ComboBox_Predkosc_Start.Items.AddRange(New Object() {resources.GetString("ComboBox_Predkosc_Start.Items"), resources.GetString("ComboBox_Predkosc_Start.Items1"), resources.GetString("ComboBox_Predkosc_Start.Items2")})
        Me.ComboBox_Predkosc_Start.Name = "ComboBox_Predkosc_Start"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'TextBox_Predkosc_Stop
        '
        resources.ApplyResources(Me.TextBox_Predkosc_Stop, "TextBox_Predkosc_Stop")
        Me.TextBox_Predkosc_Stop.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.TextBox_Predkosc_Stop.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.TextBox_Predkosc_Stop.Name = "TextBox_Predkosc_Stop"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'TextBox_Predkosc_Przejazd
        '
        resources.ApplyResources(Me.TextBox_Predkosc_Przejazd, "TextBox_Predkosc_Przejazd")
        Me.TextBox_Predkosc_Przejazd.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.TextBox_Predkosc_Przejazd.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.TextBox_Predkosc_Przejazd.Name = "TextBox_Predkosc_Przejazd"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'TextBox_Predkosc_Start
        '
        resources.ApplyResources(Me.TextBox_Predkosc_Start, "TextBox_Predkosc_Start")
        Me.TextBox_Predkosc_Start.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.TextBox_Predkosc_Start.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.TextBox_Predkosc_Start.Name = "TextBox_Predkosc_Start"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'TabPage3
        '
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Controls.Add(Me.Ctl_WFEventList1)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Ctl_WFEventList1
        '
        resources.ApplyResources(Me.Ctl_WFEventList1, "Ctl_WFEventList1")
        Me.Ctl_WFEventList1.myEngine = Nothing
        Me.Ctl_WFEventList1.myEventOwnerList = Nothing
        Me.Ctl_WFEventList1.Name = "Ctl_WFEventList1"
        '
        'TabPage4
        '
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Controls.Add(Me.GroupBox6)
        Me.TabPage4.Controls.Add(Me.GroupBox4)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox6.Controls.Add(Me.FeedbackTime_CheckBox)
        Me.GroupBox6.Controls.Add(Me.FeedbackTimeNumericUpDown)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'FeedbackTime_CheckBox
        '
        resources.ApplyResources(Me.FeedbackTime_CheckBox, "FeedbackTime_CheckBox")
        Me.FeedbackTime_CheckBox.Name = "FeedbackTime_CheckBox"
        Me.FeedbackTime_CheckBox.UseVisualStyleBackColor = True
        '
        'FeedbackTimeNumericUpDown
        '
        resources.ApplyResources(Me.FeedbackTimeNumericUpDown, "FeedbackTimeNumericUpDown")
        Me.FeedbackTimeNumericUpDown.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.FeedbackTimeNumericUpDown.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.FeedbackTimeNumericUpDown.Name = "FeedbackTimeNumericUpDown"
        '
        'GroupBox4
        '
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.AutoUnbindEngine_ComboBox)
        Me.GroupBox4.Controls.Add(Me.Label21)
        Me.GroupBox4.Controls.Add(Me.AskUserToBindEngine_CheckBox)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'AutoUnbindEngine_ComboBox
        '
        resources.ApplyResources(Me.AutoUnbindEngine_ComboBox, "AutoUnbindEngine_ComboBox")
        Me.AutoUnbindEngine_ComboBox.FormattingEnabled = True
        Me.AutoUnbindEngine_ComboBox.Items.AddRange(New Object() {resources.GetString("AutoUnbindEngine_ComboBox.Items"), resources.GetString("AutoUnbindEngine_ComboBox.Items1"), resources.GetString("AutoUnbindEngine_ComboBox.Items2")})
        Me.AutoUnbindEngine_ComboBox.Name = "AutoUnbindEngine_ComboBox"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'AskUserToBindEngine_CheckBox
        '
        resources.ApplyResources(Me.AskUserToBindEngine_CheckBox, "AskUserToBindEngine_CheckBox")
        Me.AskUserToBindEngine_CheckBox.Name = "AskUserToBindEngine_CheckBox"
        Me.AskUserToBindEngine_CheckBox.UseVisualStyleBackColor = True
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
        'Button_Pomoc
        '
        resources.ApplyResources(Me.Button_Pomoc, "Button_Pomoc")
        Me.Button_Pomoc.Name = "Button_Pomoc"
        '
        'Plansza_fBlok
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Button_Pomoc)
        Me.Controls.Add(Me.TextBox_Nazwa)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.TabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Plansza_fBlok"
        Me.ShowInTaskbar = False
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabControl.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.SignalDelayMax_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SignalDelayMin_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SignalRedDelay_Max_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SignalRedDelay_Min_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.OdlegloscTmp1_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OdlegloscTmp0_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_OdlegloscZwalniania1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_OdlegloscZwalniania0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_Odleglosc1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_Odleglosc0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrainDelayMax_TextBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrainDelayMin_TextBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.TextBox_Predkosc_Stop2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_Predkosc_Przejazd2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_Predkosc_Start2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.TextBox_Predkosc_Stop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_Predkosc_Przejazd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_Predkosc_Start, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.FeedbackTimeNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Button_Polacz As System.Windows.Forms.Button
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents ListBox_Wiezi As System.Windows.Forms.ListBox
    Friend WithEvents ComboBox_Rodzaj As System.Windows.Forms.ComboBox
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Odleglosc0 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_Odleglosc1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_Predkosc_Start As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Predkosc_Przejazd As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Predkosc_Stop As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextBox_OdlegloscZwalniania1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBox_OdlegloscZwalniania0 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label17 As System.Windows.Forms.Label

End Class
