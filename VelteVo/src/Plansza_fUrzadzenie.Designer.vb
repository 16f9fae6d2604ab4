Partial Class Plansza_fUrzadzenie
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Plansza_fUrzadzenie))
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.TextBox_Klawisz = New CydaRioWin.Util_KeyCtrl()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button_Polacz = New System.Windows.Forms.Button()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.ListBox_Wiezi = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox_Rodzaj = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox_czasAwarii = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox_czasPrzelaczania = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ComboBox_Typ = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.FontSizePerc_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ComboBox_Position = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.FlashingAfterStart_CheckBox = New System.Windows.Forms.CheckBox()
        Me.UserDescription_TextBox = New System.Windows.Forms.TextBox()
        Me.TextBox_Wlacz_Do = New System.Windows.Forms.NumericUpDown()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox_Wlacz_Od = New System.Windows.Forms.NumericUpDown()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBox_Wylacz_Do = New System.Windows.Forms.NumericUpDown()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBox_Wylacz_Od = New System.Windows.Forms.NumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Util_ColorCtrl_Wylaczony = New CydaRioWin.Util_ColorCtrl()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Util_ColorCtrl_Wlaczony = New CydaRioWin.Util_ColorCtrl()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Remove_Button = New System.Windows.Forms.Button()
        Me.Add_Button = New System.Windows.Forms.Button()
        Me.DevicesOther_ListBox = New System.Windows.Forms.ListBox()
        Me.DevicesDep_ListBox = New System.Windows.Forms.ListBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ModeNonButThis_RadioButton = New System.Windows.Forms.RadioButton()
        Me.ModeAny_RadioButton = New System.Windows.Forms.RadioButton()
        Me.ModeAll_RadioButton = New System.Windows.Forms.RadioButton()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Ctl_WFEventList1 = New SolvaVan.Ctl_WFEventList()
        Me.Button_Pomoc = New System.Windows.Forms.Button()
        CType(Me.TextBox_czasAwarii, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_czasPrzelaczania, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.FontSizePerc_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_Wlacz_Do, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_Wlacz_Od, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_Wylacz_Do, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_Wylacz_Od, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_OK
        '
        resources.ApplyResources(Me.Button_OK, "Button_OK")
        Me.Button_OK.Name = "Button_OK"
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
        Me.TextBox_Klawisz.Key = System.Windows.Forms.Keys.None
        Me.TextBox_Klawisz.KeyModifiers = System.Windows.Forms.Keys.None
        Me.TextBox_Klawisz.Name = "TextBox_Klawisz"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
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
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'TextBox_czasAwarii
        '
        resources.ApplyResources(Me.TextBox_czasAwarii, "TextBox_czasAwarii")
        Me.TextBox_czasAwarii.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.TextBox_czasAwarii.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TextBox_czasAwarii.Name = "TextBox_czasAwarii"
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
        'TextBox_czasPrzelaczania
        '
        resources.ApplyResources(Me.TextBox_czasPrzelaczania, "TextBox_czasPrzelaczania")
        Me.TextBox_czasPrzelaczania.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.TextBox_czasPrzelaczania.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TextBox_czasPrzelaczania.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.TextBox_czasPrzelaczania.Name = "TextBox_czasPrzelaczania"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'ComboBox_Typ
        '
        resources.ApplyResources(Me.ComboBox_Typ, "ComboBox_Typ")
        Me.ComboBox_Typ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Typ.Name = "ComboBox_Typ"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Controls.Add(Me.FontSizePerc_NumericUpDown)
        Me.TabPage2.Controls.Add(Me.Label21)
        Me.TabPage2.Controls.Add(Me.Label20)
        Me.TabPage2.Controls.Add(Me.ComboBox_Position)
        Me.TabPage2.Controls.Add(Me.Label19)
        Me.TabPage2.Controls.Add(Me.FlashingAfterStart_CheckBox)
        Me.TabPage2.Controls.Add(Me.UserDescription_TextBox)
        Me.TabPage2.Controls.Add(Me.TextBox_Wlacz_Do)
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.TextBox_Wlacz_Od)
        Me.TabPage2.Controls.Add(Me.Label15)
        Me.TabPage2.Controls.Add(Me.TextBox_Wylacz_Do)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.TextBox_Wylacz_Od)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.Util_ColorCtrl_Wylaczony)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.Util_ColorCtrl_Wlaczony)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Name = "TabPage2"
        '
        'FontSizePerc_NumericUpDown
        '
        resources.ApplyResources(Me.FontSizePerc_NumericUpDown, "FontSizePerc_NumericUpDown")
        Me.FontSizePerc_NumericUpDown.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.FontSizePerc_NumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.FontSizePerc_NumericUpDown.Name = "FontSizePerc_NumericUpDown"
        Me.FontSizePerc_NumericUpDown.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'ComboBox_Position
        '
        resources.ApplyResources(Me.ComboBox_Position, "ComboBox_Position")
        Me.ComboBox_Position.FormattingEnabled = True
        Me.ComboBox_Position.Items.AddRange(New Object() {resources.GetString("ComboBox_Position.Items"), resources.GetString("ComboBox_Position.Items1"), resources.GetString("ComboBox_Position.Items2"), resources.GetString("ComboBox_Position.Items3"), resources.GetString("ComboBox_Position.Items4"), resources.GetString("ComboBox_Position.Items5")})
        Me.ComboBox_Position.Name = "ComboBox_Position"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'FlashingAfterStart_CheckBox
        '
        resources.ApplyResources(Me.FlashingAfterStart_CheckBox, "FlashingAfterStart_CheckBox")
        Me.FlashingAfterStart_CheckBox.Name = "FlashingAfterStart_CheckBox"
        '
        'UserDescription_TextBox
        '
        resources.ApplyResources(Me.UserDescription_TextBox, "UserDescription_TextBox")
        Me.UserDescription_TextBox.Name = "UserDescription_TextBox"
        '
        'TextBox_Wlacz_Do
        '
        resources.ApplyResources(Me.TextBox_Wlacz_Do, "TextBox_Wlacz_Do")
        Me.TextBox_Wlacz_Do.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.TextBox_Wlacz_Do.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TextBox_Wlacz_Do.Name = "TextBox_Wlacz_Do"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'TextBox_Wlacz_Od
        '
        resources.ApplyResources(Me.TextBox_Wlacz_Od, "TextBox_Wlacz_Od")
        Me.TextBox_Wlacz_Od.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.TextBox_Wlacz_Od.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TextBox_Wlacz_Od.Name = "TextBox_Wlacz_Od"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'TextBox_Wylacz_Do
        '
        resources.ApplyResources(Me.TextBox_Wylacz_Do, "TextBox_Wylacz_Do")
        Me.TextBox_Wylacz_Do.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.TextBox_Wylacz_Do.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TextBox_Wylacz_Do.Name = "TextBox_Wylacz_Do"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'TextBox_Wylacz_Od
        '
        resources.ApplyResources(Me.TextBox_Wylacz_Od, "TextBox_Wylacz_Od")
        Me.TextBox_Wylacz_Od.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.TextBox_Wylacz_Od.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TextBox_Wylacz_Od.Name = "TextBox_Wylacz_Od"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Util_ColorCtrl_Wylaczony
        '
        resources.ApplyResources(Me.Util_ColorCtrl_Wylaczony, "Util_ColorCtrl_Wylaczony")
        Me.Util_ColorCtrl_Wylaczony.BackColor = System.Drawing.SystemColors.Control
        Me.Util_ColorCtrl_Wylaczony.Color = System.Drawing.SystemColors.Control
        Me.Util_ColorCtrl_Wylaczony.Name = "Util_ColorCtrl_Wylaczony"
        Me.Util_ColorCtrl_Wylaczony.UseVisualStyleBackColor = False
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Util_ColorCtrl_Wlaczony
        '
        resources.ApplyResources(Me.Util_ColorCtrl_Wlaczony, "Util_ColorCtrl_Wlaczony")
        Me.Util_ColorCtrl_Wlaczony.BackColor = System.Drawing.SystemColors.Control
        Me.Util_ColorCtrl_Wlaczony.Color = System.Drawing.SystemColors.Control
        Me.Util_ColorCtrl_Wlaczony.Name = "Util_ColorCtrl_Wlaczony"
        Me.Util_ColorCtrl_Wlaczony.UseVisualStyleBackColor = False
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'TabPage4
        '
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Controls.Add(Me.GroupBox2)
        Me.TabPage4.Controls.Add(Me.GroupBox1)
        Me.TabPage4.Controls.Add(Me.Label16)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.Remove_Button)
        Me.GroupBox2.Controls.Add(Me.Add_Button)
        Me.GroupBox2.Controls.Add(Me.DevicesOther_ListBox)
        Me.GroupBox2.Controls.Add(Me.DevicesDep_ListBox)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'Remove_Button
        '
        resources.ApplyResources(Me.Remove_Button, "Remove_Button")
        Me.Remove_Button.Name = "Remove_Button"
        Me.Remove_Button.UseVisualStyleBackColor = True
        '
        'Add_Button
        '
        resources.ApplyResources(Me.Add_Button, "Add_Button")
        Me.Add_Button.Name = "Add_Button"
        Me.Add_Button.UseVisualStyleBackColor = True
        '
        'DevicesOther_ListBox
        '
        resources.ApplyResources(Me.DevicesOther_ListBox, "DevicesOther_ListBox")
        Me.DevicesOther_ListBox.FormattingEnabled = True
        Me.DevicesOther_ListBox.Name = "DevicesOther_ListBox"
        '
        'DevicesDep_ListBox
        '
        resources.ApplyResources(Me.DevicesDep_ListBox, "DevicesDep_ListBox")
        Me.DevicesDep_ListBox.FormattingEnabled = True
        Me.DevicesDep_ListBox.Name = "DevicesDep_ListBox"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.ModeNonButThis_RadioButton)
        Me.GroupBox1.Controls.Add(Me.ModeAny_RadioButton)
        Me.GroupBox1.Controls.Add(Me.ModeAll_RadioButton)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'ModeNonButThis_RadioButton
        '
        resources.ApplyResources(Me.ModeNonButThis_RadioButton, "ModeNonButThis_RadioButton")
        Me.ModeNonButThis_RadioButton.Name = "ModeNonButThis_RadioButton"
        Me.ModeNonButThis_RadioButton.TabStop = True
        Me.ModeNonButThis_RadioButton.UseVisualStyleBackColor = True
        '
        'ModeAny_RadioButton
        '
        resources.ApplyResources(Me.ModeAny_RadioButton, "ModeAny_RadioButton")
        Me.ModeAny_RadioButton.Name = "ModeAny_RadioButton"
        Me.ModeAny_RadioButton.TabStop = True
        Me.ModeAny_RadioButton.UseVisualStyleBackColor = True
        '
        'ModeAll_RadioButton
        '
        resources.ApplyResources(Me.ModeAll_RadioButton, "ModeAll_RadioButton")
        Me.ModeAll_RadioButton.Name = "ModeAll_RadioButton"
        Me.ModeAll_RadioButton.TabStop = True
        Me.ModeAll_RadioButton.UseVisualStyleBackColor = True
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.TextBox_czasAwarii)
        Me.TabPage1.Controls.Add(Me.TextBox_czasPrzelaczania)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.ComboBox_Typ)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Button_Polacz)
        Me.TabPage1.Controls.Add(Me.ListBox_Wiezi)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.ComboBox_Rodzaj)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Panel)
        Me.TabPage1.Name = "TabPage1"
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
        'Plansza_fUrzadzenie
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Button_Pomoc)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.TextBox_Nazwa)
        Me.Controls.Add(Me.TextBox_Klawisz)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Button_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Plansza_fUrzadzenie"
        Me.ShowInTaskbar = False
        CType(Me.TextBox_czasAwarii, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_czasPrzelaczania, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.FontSizePerc_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_Wlacz_Do, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_Wlacz_Od, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_Wylacz_Do, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_Wylacz_Od, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Private WithEvents TextBox_Klawisz As CydaRioWin.Util_KeyCtrl
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button_Polacz As System.Windows.Forms.Button
    Friend WithEvents ListBox_Wiezi As System.Windows.Forms.ListBox
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents ComboBox_Rodzaj As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox_czasAwarii As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_czasPrzelaczania As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBox_Typ As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Util_ColorCtrl_Wlaczony As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Util_ColorCtrl_Wylaczony As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Wylacz_Od As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_Wylacz_Do As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Wlacz_Do As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Wlacz_Od As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Button_Pomoc As System.Windows.Forms.Button
    Friend WithEvents FlashingAfterStart_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Ctl_WFEventList1 As SolvaVan.Ctl_WFEventList
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ModeAll_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents ModeNonButThis_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ModeAny_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Remove_Button As System.Windows.Forms.Button
    Friend WithEvents Add_Button As System.Windows.Forms.Button
    Friend WithEvents DevicesOther_ListBox As System.Windows.Forms.ListBox
    Friend WithEvents DevicesDep_ListBox As System.Windows.Forms.ListBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents UserDescription_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Position As System.Windows.Forms.ComboBox
    Friend WithEvents FontSizePerc_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label21 As System.Windows.Forms.Label
End Class
