<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Plansza_fRozjazd
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_z1_WagaWBok As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox_z1_WagaProsto As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_z2_WagaWBok As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TextBox_z2_WagaProsto As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Button_Pomoc As System.Windows.Forms.Button
    Friend WithEvents CheckBox_z1_DomyslnieWBok As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_z2_DomyslnieWBok As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents MaxSpeed2_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxSpeed1_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxSpeed2_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MaxSpeed1_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents MaxSpeed4_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MaxSpeed4_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents Ctl_WFEventList1 As SolvaVan.Ctl_WFEventList
    Friend WithEvents Label22 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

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

    'UWAGA: Następująca procedura jest wymagana przez Projektanta formularzy systemu Windows
    'Może być modyfikowana za pomocą Projektanta formularzy systemu Windows. 
    'Nie należy modyfikować za pomocą edytora kodu.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Plansza_fRozjazd))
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
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.MaxSpeed2_CheckBox = New System.Windows.Forms.CheckBox()
        Me.MaxSpeed1_CheckBox = New System.Windows.Forms.CheckBox()
        Me.MaxSpeed2_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.MaxSpeed1_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox_z1_DomyslnieWBok = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextBox_z1_WagaWBok = New System.Windows.Forms.NumericUpDown()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBox_z1_WagaProsto = New System.Windows.Forms.NumericUpDown()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.MaxSpeed4_CheckBox = New System.Windows.Forms.CheckBox()
        Me.MaxSpeed4_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox_z2_DomyslnieWBok = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TextBox_z2_WagaWBok = New System.Windows.Forms.NumericUpDown()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TextBox_z2_WagaProsto = New System.Windows.Forms.NumericUpDown()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Ctl_WFEventList1 = New SolvaVan.Ctl_WFEventList()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.TextBox_Klawisz = New CydaRioWin.Util_KeyCtrl()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button_Pomoc = New System.Windows.Forms.Button()
        Me.TabPage1.SuspendLayout()
        CType(Me.TextBox_z1_czasAwarii, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_z1_czasPrzelaczania, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.TextBox_z2_czasAwarii, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_z2_czasPrzelaczania, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.MaxSpeed2_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxSpeed1_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.TextBox_z1_WagaWBok, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_z1_WagaProsto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.MaxSpeed4_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.TextBox_z2_WagaWBok, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_z2_WagaProsto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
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
        Me.TabControl.Controls.Add(Me.TabPage1)
        Me.TabControl.Controls.Add(Me.TabPage3)
        Me.TabControl.Controls.Add(Me.TabPage2)
        Me.TabControl.Controls.Add(Me.TabPage4)
        Me.TabControl.Controls.Add(Me.TabPage5)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        '
        'TabPage3
        '
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Controls.Add(Me.CheckBox_z1_DomyslnieWBok)
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Controls.Add(Me.CheckBox_z1_Odwrotnie)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.MaxSpeed2_CheckBox)
        Me.GroupBox3.Controls.Add(Me.MaxSpeed1_CheckBox)
        Me.GroupBox3.Controls.Add(Me.MaxSpeed2_NumericUpDown)
        Me.GroupBox3.Controls.Add(Me.MaxSpeed1_NumericUpDown)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'MaxSpeed2_CheckBox
        '
        resources.ApplyResources(Me.MaxSpeed2_CheckBox, "MaxSpeed2_CheckBox")
        Me.MaxSpeed2_CheckBox.Name = "MaxSpeed2_CheckBox"
        Me.MaxSpeed2_CheckBox.UseVisualStyleBackColor = True
        '
        'MaxSpeed1_CheckBox
        '
        resources.ApplyResources(Me.MaxSpeed1_CheckBox, "MaxSpeed1_CheckBox")
        Me.MaxSpeed1_CheckBox.Name = "MaxSpeed1_CheckBox"
        Me.MaxSpeed1_CheckBox.UseVisualStyleBackColor = True
        '
        'MaxSpeed2_NumericUpDown
        '
        resources.ApplyResources(Me.MaxSpeed2_NumericUpDown, "MaxSpeed2_NumericUpDown")
        Me.MaxSpeed2_NumericUpDown.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.MaxSpeed2_NumericUpDown.Name = "MaxSpeed2_NumericUpDown"
        '
        'MaxSpeed1_NumericUpDown
        '
        resources.ApplyResources(Me.MaxSpeed1_NumericUpDown, "MaxSpeed1_NumericUpDown")
        Me.MaxSpeed1_NumericUpDown.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.MaxSpeed1_NumericUpDown.Name = "MaxSpeed1_NumericUpDown"
        '
        'CheckBox_z1_DomyslnieWBok
        '
        resources.ApplyResources(Me.CheckBox_z1_DomyslnieWBok, "CheckBox_z1_DomyslnieWBok")
        Me.CheckBox_z1_DomyslnieWBok.Name = "CheckBox_z1_DomyslnieWBok"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.TextBox_z1_WagaWBok)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.TextBox_z1_WagaProsto)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'TextBox_z1_WagaWBok
        '
        resources.ApplyResources(Me.TextBox_z1_WagaWBok, "TextBox_z1_WagaWBok")
        Me.TextBox_z1_WagaWBok.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.TextBox_z1_WagaWBok.Name = "TextBox_z1_WagaWBok"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'TextBox_z1_WagaProsto
        '
        resources.ApplyResources(Me.TextBox_z1_WagaProsto, "TextBox_z1_WagaProsto")
        Me.TextBox_z1_WagaProsto.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.TextBox_z1_WagaProsto.Name = "TextBox_z1_WagaProsto"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'TabPage4
        '
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Controls.Add(Me.GroupBox4)
        Me.TabPage4.Controls.Add(Me.CheckBox_z2_DomyslnieWBok)
        Me.TabPage4.Controls.Add(Me.GroupBox2)
        Me.TabPage4.Controls.Add(Me.CheckBox_z2_Odwrotnie)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Controls.Add(Me.MaxSpeed4_CheckBox)
        Me.GroupBox4.Controls.Add(Me.MaxSpeed4_NumericUpDown)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'MaxSpeed4_CheckBox
        '
        resources.ApplyResources(Me.MaxSpeed4_CheckBox, "MaxSpeed4_CheckBox")
        Me.MaxSpeed4_CheckBox.Name = "MaxSpeed4_CheckBox"
        Me.MaxSpeed4_CheckBox.UseVisualStyleBackColor = True
        '
        'MaxSpeed4_NumericUpDown
        '
        resources.ApplyResources(Me.MaxSpeed4_NumericUpDown, "MaxSpeed4_NumericUpDown")
        Me.MaxSpeed4_NumericUpDown.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.MaxSpeed4_NumericUpDown.Name = "MaxSpeed4_NumericUpDown"
        '
        'CheckBox_z2_DomyslnieWBok
        '
        resources.ApplyResources(Me.CheckBox_z2_DomyslnieWBok, "CheckBox_z2_DomyslnieWBok")
        Me.CheckBox_z2_DomyslnieWBok.Name = "CheckBox_z2_DomyslnieWBok"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.TextBox_z2_WagaWBok)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.TextBox_z2_WagaProsto)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'TextBox_z2_WagaWBok
        '
        resources.ApplyResources(Me.TextBox_z2_WagaWBok, "TextBox_z2_WagaWBok")
        Me.TextBox_z2_WagaWBok.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.TextBox_z2_WagaWBok.Name = "TextBox_z2_WagaWBok"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'TextBox_z2_WagaProsto
        '
        resources.ApplyResources(Me.TextBox_z2_WagaProsto, "TextBox_z2_WagaProsto")
        Me.TextBox_z2_WagaProsto.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.TextBox_z2_WagaProsto.Name = "TextBox_z2_WagaProsto"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'TabPage5
        '
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Controls.Add(Me.Ctl_WFEventList1)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Ctl_WFEventList1
        '
        resources.ApplyResources(Me.Ctl_WFEventList1, "Ctl_WFEventList1")
        Me.Ctl_WFEventList1.myEngine = Nothing
        Me.Ctl_WFEventList1.myEventOwnerList = Nothing
        Me.Ctl_WFEventList1.Name = "Ctl_WFEventList1"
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
        'TextBox_Klawisz
        '
        resources.ApplyResources(Me.TextBox_Klawisz, "TextBox_Klawisz")
        Me.TextBox_Klawisz.Key = CType(0, Short)
        Me.TextBox_Klawisz.KeyModifiers = CType(0, Short)
        Me.TextBox_Klawisz.Name = "TextBox_Klawisz"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Button_Pomoc
        '
        resources.ApplyResources(Me.Button_Pomoc, "Button_Pomoc")
        Me.Button_Pomoc.Name = "Button_Pomoc"
        '
        'Plansza_fRozjazd
        '
        Me.AcceptButton = Me.Button_OK
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Button_Pomoc)
        Me.Controls.Add(Me.TextBox_Klawisz)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBox_Nazwa)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.TabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Plansza_fRozjazd"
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
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.MaxSpeed2_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxSpeed1_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.TextBox_z1_WagaWBok, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_z1_WagaProsto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.MaxSpeed4_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.TextBox_z2_WagaWBok, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_z2_WagaProsto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
