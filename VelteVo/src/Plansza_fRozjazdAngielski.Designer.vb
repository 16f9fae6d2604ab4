<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Plansza_fRozjazdAngielski
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Plansza_fRozjazdAngielski))
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox_z1_czasAwarii = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox_z1_czasPrzelaczania = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button_z1_Polacz = New System.Windows.Forms.Button()
        Me.Panel_z1 = New System.Windows.Forms.Panel()
        Me.ListBox_z1_Wiezi = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox_z1_Rodzaj = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBox_z1_Odwrotnie = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBox_z2_czasAwarii = New System.Windows.Forms.NumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBox_z2_czasPrzelaczania = New System.Windows.Forms.NumericUpDown()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Button_z2_Polacz = New System.Windows.Forms.Button()
        Me.Panel_z2 = New System.Windows.Forms.Panel()
        Me.ListBox_z2_Wiezi = New System.Windows.Forms.ListBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox_z2_Rodzaj = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CheckBox_z2_Odwrotnie = New System.Windows.Forms.CheckBox()
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.RadioButton_SingleSlipRight = New System.Windows.Forms.RadioButton()
        Me.RadioButton_SingleSlipLeft = New System.Windows.Forms.RadioButton()
        Me.RadioButton_DoubleSlip = New System.Windows.Forms.RadioButton()
        Me.OneMotor_CheckBox = New System.Windows.Forms.CheckBox()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.TextBox_Klawisz = New CydaRioWin.Util_KeyCtrl()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.MaxSpeed_26_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.MaxSpeed_26_CheckBox = New System.Windows.Forms.CheckBox()
        Me.MaxSpeed_36_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.MaxSpeed_36_CheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Waga_26_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Waga_36_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Default_26_RadioButton = New System.Windows.Forms.CheckBox()
        Me.Default_36_RadioButton = New System.Windows.Forms.CheckBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.MaxSpeed_27_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.MaxSpeed_27_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Waga_27_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Default_27_RadioButton = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.MaxSpeed_37_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.MaxSpeed_37_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Waga_37_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Default_37_RadioButton = New System.Windows.Forms.CheckBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Ctl_WFEventList1 = New SolvaVan.Ctl_WFEventList()
        Me.Button_Pomoc = New System.Windows.Forms.Button()
        Me.TabPage1.SuspendLayout()
        CType(Me.TextBox_z1_czasAwarii, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_z1_czasPrzelaczania, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.TextBox_z2_czasAwarii, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_z2_czasPrzelaczania, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.MaxSpeed_26_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxSpeed_36_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Waga_26_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Waga_36_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        CType(Me.MaxSpeed_27_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Waga_27_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        CType(Me.MaxSpeed_37_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Waga_37_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_OK
        '
        resources.ApplyResources(Me.Button_OK, "Button_OK")
        Me.Button_OK.Name = "Button_OK"
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.TextBox_z1_czasAwarii)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.TextBox_z1_czasPrzelaczania)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Button_z1_Polacz)
        Me.TabPage1.Controls.Add(Me.Panel_z1)
        Me.TabPage1.Controls.Add(Me.ListBox_z1_Wiezi)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.ComboBox_z1_Rodzaj)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.CheckBox_z1_Odwrotnie)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'TextBox_z1_czasAwarii
        '
        resources.ApplyResources(Me.TextBox_z1_czasAwarii, "TextBox_z1_czasAwarii")
        Me.TextBox_z1_czasAwarii.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.TextBox_z1_czasAwarii.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TextBox_z1_czasAwarii.Name = "TextBox_z1_czasAwarii"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'TextBox_z1_czasPrzelaczania
        '
        resources.ApplyResources(Me.TextBox_z1_czasPrzelaczania, "TextBox_z1_czasPrzelaczania")
        Me.TextBox_z1_czasPrzelaczania.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.TextBox_z1_czasPrzelaczania.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TextBox_z1_czasPrzelaczania.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.TextBox_z1_czasPrzelaczania.Name = "TextBox_z1_czasPrzelaczania"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Button_z1_Polacz
        '
        resources.ApplyResources(Me.Button_z1_Polacz, "Button_z1_Polacz")
        Me.Button_z1_Polacz.Name = "Button_z1_Polacz"
        '
        'Panel_z1
        '
        resources.ApplyResources(Me.Panel_z1, "Panel_z1")
        Me.Panel_z1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_z1.Name = "Panel_z1"
        '
        'ListBox_z1_Wiezi
        '
        resources.ApplyResources(Me.ListBox_z1_Wiezi, "ListBox_z1_Wiezi")
        Me.ListBox_z1_Wiezi.Name = "ListBox_z1_Wiezi"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'ComboBox_z1_Rodzaj
        '
        resources.ApplyResources(Me.ComboBox_z1_Rodzaj, "ComboBox_z1_Rodzaj")
        Me.ComboBox_z1_Rodzaj.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_z1_Rodzaj.Name = "ComboBox_z1_Rodzaj"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'CheckBox_z1_Odwrotnie
        '
        resources.ApplyResources(Me.CheckBox_z1_Odwrotnie, "CheckBox_z1_Odwrotnie")
        Me.CheckBox_z1_Odwrotnie.Name = "CheckBox_z1_Odwrotnie"
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.TextBox_z2_czasAwarii)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.TextBox_z2_czasPrzelaczania)
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.Button_z2_Polacz)
        Me.TabPage2.Controls.Add(Me.Panel_z2)
        Me.TabPage2.Controls.Add(Me.ListBox_z2_Wiezi)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.ComboBox_z2_Rodzaj)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.CheckBox_z2_Odwrotnie)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'TextBox_z2_czasAwarii
        '
        resources.ApplyResources(Me.TextBox_z2_czasAwarii, "TextBox_z2_czasAwarii")
        Me.TextBox_z2_czasAwarii.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.TextBox_z2_czasAwarii.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TextBox_z2_czasAwarii.Name = "TextBox_z2_czasAwarii"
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
        'TextBox_z2_czasPrzelaczania
        '
        resources.ApplyResources(Me.TextBox_z2_czasPrzelaczania, "TextBox_z2_czasPrzelaczania")
        Me.TextBox_z2_czasPrzelaczania.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.TextBox_z2_czasPrzelaczania.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TextBox_z2_czasPrzelaczania.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.TextBox_z2_czasPrzelaczania.Name = "TextBox_z2_czasPrzelaczania"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Button_z2_Polacz
        '
        resources.ApplyResources(Me.Button_z2_Polacz, "Button_z2_Polacz")
        Me.Button_z2_Polacz.Name = "Button_z2_Polacz"
        '
        'Panel_z2
        '
        resources.ApplyResources(Me.Panel_z2, "Panel_z2")
        Me.Panel_z2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_z2.Name = "Panel_z2"
        '
        'ListBox_z2_Wiezi
        '
        resources.ApplyResources(Me.ListBox_z2_Wiezi, "ListBox_z2_Wiezi")
        Me.ListBox_z2_Wiezi.Name = "ListBox_z2_Wiezi"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'ComboBox_z2_Rodzaj
        '
        resources.ApplyResources(Me.ComboBox_z2_Rodzaj, "ComboBox_z2_Rodzaj")
        Me.ComboBox_z2_Rodzaj.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_z2_Rodzaj.Name = "ComboBox_z2_Rodzaj"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'CheckBox_z2_Odwrotnie
        '
        resources.ApplyResources(Me.CheckBox_z2_Odwrotnie, "CheckBox_z2_Odwrotnie")
        Me.CheckBox_z2_Odwrotnie.Name = "CheckBox_z2_Odwrotnie"
        '
        'TabControl
        '
        resources.ApplyResources(Me.TabControl, "TabControl")
        Me.TabControl.Controls.Add(Me.TabPage5)
        Me.TabControl.Controls.Add(Me.TabPage6)
        Me.TabControl.Controls.Add(Me.TabPage1)
        Me.TabControl.Controls.Add(Me.TabPage2)
        Me.TabControl.Controls.Add(Me.TabPage3)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        '
        'TabPage5
        '
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Controls.Add(Me.GroupBox5)
        Me.TabPage5.Controls.Add(Me.TextBox_Nazwa)
        Me.TabPage5.Controls.Add(Me.TextBox_Klawisz)
        Me.TabPage5.Controls.Add(Me.Label1)
        Me.TabPage5.Controls.Add(Me.Label6)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Controls.Add(Me.RadioButton_SingleSlipRight)
        Me.GroupBox5.Controls.Add(Me.RadioButton_SingleSlipLeft)
        Me.GroupBox5.Controls.Add(Me.RadioButton_DoubleSlip)
        Me.GroupBox5.Controls.Add(Me.OneMotor_CheckBox)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'RadioButton_SingleSlipRight
        '
        resources.ApplyResources(Me.RadioButton_SingleSlipRight, "RadioButton_SingleSlipRight")
        Me.RadioButton_SingleSlipRight.Name = "RadioButton_SingleSlipRight"
        Me.RadioButton_SingleSlipRight.TabStop = True
        Me.RadioButton_SingleSlipRight.UseVisualStyleBackColor = True
        '
        'RadioButton_SingleSlipLeft
        '
        resources.ApplyResources(Me.RadioButton_SingleSlipLeft, "RadioButton_SingleSlipLeft")
        Me.RadioButton_SingleSlipLeft.Name = "RadioButton_SingleSlipLeft"
        Me.RadioButton_SingleSlipLeft.TabStop = True
        Me.RadioButton_SingleSlipLeft.UseVisualStyleBackColor = True
        '
        'RadioButton_DoubleSlip
        '
        resources.ApplyResources(Me.RadioButton_DoubleSlip, "RadioButton_DoubleSlip")
        Me.RadioButton_DoubleSlip.Name = "RadioButton_DoubleSlip"
        Me.RadioButton_DoubleSlip.TabStop = True
        Me.RadioButton_DoubleSlip.UseVisualStyleBackColor = True
        '
        'OneMotor_CheckBox
        '
        resources.ApplyResources(Me.OneMotor_CheckBox, "OneMotor_CheckBox")
        Me.OneMotor_CheckBox.Name = "OneMotor_CheckBox"
        Me.OneMotor_CheckBox.UseVisualStyleBackColor = True
        '
        'TextBox_Nazwa
        '
        resources.ApplyResources(Me.TextBox_Nazwa, "TextBox_Nazwa")
        Me.TextBox_Nazwa.Name = "TextBox_Nazwa"
        '
        'TextBox_Klawisz
        '
        resources.ApplyResources(Me.TextBox_Klawisz, "TextBox_Klawisz")
        Me.TextBox_Klawisz.Key = Nothing
        Me.TextBox_Klawisz.KeyModifiers = Nothing
        Me.TextBox_Klawisz.Name = "TextBox_Klawisz"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'TabPage6
        '
        resources.ApplyResources(Me.TabPage6, "TabPage6")
        Me.TabPage6.Controls.Add(Me.GroupBox6)
        Me.TabPage6.Controls.Add(Me.Label26)
        Me.TabPage6.Controls.Add(Me.Label25)
        Me.TabPage6.Controls.Add(Me.Label24)
        Me.TabPage6.Controls.Add(Me.Label23)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Controls.Add(Me.MaxSpeed_26_NumericUpDown)
        Me.GroupBox6.Controls.Add(Me.MaxSpeed_26_CheckBox)
        Me.GroupBox6.Controls.Add(Me.MaxSpeed_36_NumericUpDown)
        Me.GroupBox6.Controls.Add(Me.MaxSpeed_36_CheckBox)
        Me.GroupBox6.Controls.Add(Me.GroupBox10)
        Me.GroupBox6.Controls.Add(Me.Label31)
        Me.GroupBox6.Controls.Add(Me.Waga_26_NumericUpDown)
        Me.GroupBox6.Controls.Add(Me.Waga_36_NumericUpDown)
        Me.GroupBox6.Controls.Add(Me.Label29)
        Me.GroupBox6.Controls.Add(Me.Label30)
        Me.GroupBox6.Controls.Add(Me.Label28)
        Me.GroupBox6.Controls.Add(Me.Default_26_RadioButton)
        Me.GroupBox6.Controls.Add(Me.Default_36_RadioButton)
        Me.GroupBox6.Controls.Add(Me.Label27)
        Me.GroupBox6.Controls.Add(Me.GroupBox9)
        Me.GroupBox6.Controls.Add(Me.GroupBox8)
        Me.GroupBox6.Controls.Add(Me.GroupBox7)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'MaxSpeed_26_NumericUpDown
        '
        resources.ApplyResources(Me.MaxSpeed_26_NumericUpDown, "MaxSpeed_26_NumericUpDown")
        Me.MaxSpeed_26_NumericUpDown.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.MaxSpeed_26_NumericUpDown.Name = "MaxSpeed_26_NumericUpDown"
        '
        'MaxSpeed_26_CheckBox
        '
        resources.ApplyResources(Me.MaxSpeed_26_CheckBox, "MaxSpeed_26_CheckBox")
        Me.MaxSpeed_26_CheckBox.Name = "MaxSpeed_26_CheckBox"
        Me.MaxSpeed_26_CheckBox.UseVisualStyleBackColor = True
        '
        'MaxSpeed_36_NumericUpDown
        '
        resources.ApplyResources(Me.MaxSpeed_36_NumericUpDown, "MaxSpeed_36_NumericUpDown")
        Me.MaxSpeed_36_NumericUpDown.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.MaxSpeed_36_NumericUpDown.Name = "MaxSpeed_36_NumericUpDown"
        '
        'MaxSpeed_36_CheckBox
        '
        resources.ApplyResources(Me.MaxSpeed_36_CheckBox, "MaxSpeed_36_CheckBox")
        Me.MaxSpeed_36_CheckBox.Name = "MaxSpeed_36_CheckBox"
        Me.MaxSpeed_36_CheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        resources.ApplyResources(Me.GroupBox10, "GroupBox10")
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.TabStop = False
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.Name = "Label31"
        '
        'Waga_26_NumericUpDown
        '
        resources.ApplyResources(Me.Waga_26_NumericUpDown, "Waga_26_NumericUpDown")
        Me.Waga_26_NumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.Waga_26_NumericUpDown.Name = "Waga_26_NumericUpDown"
        '
        'Waga_36_NumericUpDown
        '
        resources.ApplyResources(Me.Waga_36_NumericUpDown, "Waga_36_NumericUpDown")
        Me.Waga_36_NumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.Waga_36_NumericUpDown.Name = "Waga_36_NumericUpDown"
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'Default_26_RadioButton
        '
        resources.ApplyResources(Me.Default_26_RadioButton, "Default_26_RadioButton")
        Me.Default_26_RadioButton.Name = "Default_26_RadioButton"
        Me.Default_26_RadioButton.UseVisualStyleBackColor = True
        '
        'Default_36_RadioButton
        '
        resources.ApplyResources(Me.Default_36_RadioButton, "Default_36_RadioButton")
        Me.Default_36_RadioButton.Name = "Default_36_RadioButton"
        Me.Default_36_RadioButton.UseVisualStyleBackColor = True
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        '
        'GroupBox9
        '
        resources.ApplyResources(Me.GroupBox9, "GroupBox9")
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.TabStop = False
        '
        'GroupBox8
        '
        resources.ApplyResources(Me.GroupBox8, "GroupBox8")
        Me.GroupBox8.Controls.Add(Me.MaxSpeed_27_NumericUpDown)
        Me.GroupBox8.Controls.Add(Me.MaxSpeed_27_CheckBox)
        Me.GroupBox8.Controls.Add(Me.Waga_27_NumericUpDown)
        Me.GroupBox8.Controls.Add(Me.Default_27_RadioButton)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.TabStop = False
        '
        'MaxSpeed_27_NumericUpDown
        '
        resources.ApplyResources(Me.MaxSpeed_27_NumericUpDown, "MaxSpeed_27_NumericUpDown")
        Me.MaxSpeed_27_NumericUpDown.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.MaxSpeed_27_NumericUpDown.Name = "MaxSpeed_27_NumericUpDown"
        '
        'MaxSpeed_27_CheckBox
        '
        resources.ApplyResources(Me.MaxSpeed_27_CheckBox, "MaxSpeed_27_CheckBox")
        Me.MaxSpeed_27_CheckBox.Name = "MaxSpeed_27_CheckBox"
        Me.MaxSpeed_27_CheckBox.UseVisualStyleBackColor = True
        '
        'Waga_27_NumericUpDown
        '
        resources.ApplyResources(Me.Waga_27_NumericUpDown, "Waga_27_NumericUpDown")
        Me.Waga_27_NumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.Waga_27_NumericUpDown.Name = "Waga_27_NumericUpDown"
        '
        'Default_27_RadioButton
        '
        resources.ApplyResources(Me.Default_27_RadioButton, "Default_27_RadioButton")
        Me.Default_27_RadioButton.Name = "Default_27_RadioButton"
        Me.Default_27_RadioButton.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Controls.Add(Me.MaxSpeed_37_NumericUpDown)
        Me.GroupBox7.Controls.Add(Me.MaxSpeed_37_CheckBox)
        Me.GroupBox7.Controls.Add(Me.Waga_37_NumericUpDown)
        Me.GroupBox7.Controls.Add(Me.Default_37_RadioButton)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
        '
        'MaxSpeed_37_NumericUpDown
        '
        resources.ApplyResources(Me.MaxSpeed_37_NumericUpDown, "MaxSpeed_37_NumericUpDown")
        Me.MaxSpeed_37_NumericUpDown.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.MaxSpeed_37_NumericUpDown.Name = "MaxSpeed_37_NumericUpDown"
        '
        'MaxSpeed_37_CheckBox
        '
        resources.ApplyResources(Me.MaxSpeed_37_CheckBox, "MaxSpeed_37_CheckBox")
        Me.MaxSpeed_37_CheckBox.Name = "MaxSpeed_37_CheckBox"
        Me.MaxSpeed_37_CheckBox.UseVisualStyleBackColor = True
        '
        'Waga_37_NumericUpDown
        '
        resources.ApplyResources(Me.Waga_37_NumericUpDown, "Waga_37_NumericUpDown")
        Me.Waga_37_NumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.Waga_37_NumericUpDown.Name = "Waga_37_NumericUpDown"
        '
        'Default_37_RadioButton
        '
        resources.ApplyResources(Me.Default_37_RadioButton, "Default_37_RadioButton")
        Me.Default_37_RadioButton.Name = "Default_37_RadioButton"
        Me.Default_37_RadioButton.UseVisualStyleBackColor = True
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Image = My.Resources.ang_36
        Me.Label26.Name = "Label26"
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Image = My.Resources.ang_27
        Me.Label25.Name = "Label25"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Image = My.Resources.ang_26
        Me.Label24.Name = "Label24"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Image = My.Resources.ang_37
        Me.Label23.Name = "Label23"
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
        'Button_Pomoc
        '
        resources.ApplyResources(Me.Button_Pomoc, "Button_Pomoc")
        Me.Button_Pomoc.Name = "Button_Pomoc"
        '
        'Plansza_fRozjazdAngielski
        '
        Me.AcceptButton = Me.Button_OK
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Button_Pomoc)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.TabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Plansza_fRozjazdAngielski"
        Me.ShowInTaskbar = False
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.TextBox_z1_czasAwarii, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_z1_czasPrzelaczania, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.TextBox_z2_czasAwarii, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_z2_czasPrzelaczania, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.MaxSpeed_26_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxSpeed_36_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Waga_26_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Waga_36_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.MaxSpeed_27_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Waga_27_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.MaxSpeed_37_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Waga_37_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_z1_Rodzaj As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ListBox_z1_Wiezi As System.Windows.Forms.ListBox
    Friend WithEvents Panel_z1 As System.Windows.Forms.Panel
    Friend WithEvents Panel_z2 As System.Windows.Forms.Panel
    Friend WithEvents ListBox_z2_Wiezi As System.Windows.Forms.ListBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_z2_Rodzaj As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button_z2_Polacz As System.Windows.Forms.Button
    Friend WithEvents Button_z1_Polacz As System.Windows.Forms.Button
    Private WithEvents TextBox_Klawisz As CydaRioWin.Util_KeyCtrl
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox_z1_czasPrzelaczania As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox_z1_czasAwarii As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBox_z2_czasAwarii As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox_z2_czasPrzelaczania As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_z1_Odwrotnie As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_z2_Odwrotnie As System.Windows.Forms.CheckBox
    Friend WithEvents Button_Pomoc As System.Windows.Forms.Button
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton_DoubleSlip As System.Windows.Forms.RadioButton
    Friend WithEvents OneMotor_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton_SingleSlipRight As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_SingleSlipLeft As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents MaxSpeed_37_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MaxSpeed_37_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Waga_26_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Waga_36_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Default_26_RadioButton As System.Windows.Forms.CheckBox
    Friend WithEvents Default_36_RadioButton As System.Windows.Forms.CheckBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Waga_27_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Default_27_RadioButton As System.Windows.Forms.CheckBox
    Friend WithEvents Waga_37_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Default_37_RadioButton As System.Windows.Forms.CheckBox
    Friend WithEvents MaxSpeed_26_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxSpeed_26_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MaxSpeed_36_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxSpeed_36_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MaxSpeed_27_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxSpeed_27_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Ctl_WFEventList1 As SolvaVan.Ctl_WFEventList
End Class
