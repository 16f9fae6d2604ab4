<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoPrzejazd__Form
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListView_AutoPrzejazdy As System.Windows.Forms.ListView
    Friend WithEvents Button_Uruchom As System.Windows.Forms.Button
    Friend WithEvents Button_Zatrzymaj As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button_AutoPrzejazd_Nowy As System.Windows.Forms.Button
    Friend WithEvents Button_AutoPrzejazd_Usun As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox_AutoPrzejazd_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_AutoPrzejazd_MoznaZmieniacKierunek As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ListBox_Bloki As System.Windows.Forms.ListBox
    Friend WithEvents Button_Bloki_Zmien As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Panel_Blok As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_BlokWjazdowy0 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_BlokWjazdowy1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_BlokWyjazdowy1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_BlokWyjazdowy0 As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_MoznaZmieniacKierunek1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_MoznaZmieniacKierunek0 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_NieZatrzymujSie1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_NieZatrzymujSie0 As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextBox_CzasCzekania_Min0 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_CzasCzekania_Min1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_CzasCzekania_Max1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_CzasCzekania_Max0 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_WymaganaRezerwacjaWyjazdu1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_WymaganaRezerwacjaWyjazdu0 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox_AutoPrzejazdy As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox_AutoPrzejazd_MinIlSekund As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_AutoPrzejazd_MinIlBlokow As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox_AutoPrzejazd_Jednorazowy As System.Windows.Forms.CheckBox
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_PokazWMenu0 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_PokazWMenu1 As System.Windows.Forms.CheckBox
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button_ZatrzymajWszystkie As System.Windows.Forms.Button
    Friend WithEvents TabControl_AutoPrzejazd As System.Windows.Forms.TabControl
    Friend WithEvents TabPage_Bloki As System.Windows.Forms.TabPage
    Friend WithEvents TabPage_Parametry As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Private WithEvents TextBox_Stop_Klawisz As CydaRioWin.Util_KeyCtrl
    Friend WithEvents Button_Pomoc As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents AutoPrzejazd_Groups_Ctrl1 As AutoPrzejazd_Groups_Ctrl
    Friend WithEvents CheckBox_ProbujBezZatrzymania1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_ProbujBezZatrzymania0 As System.Windows.Forms.CheckBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Clone_Button As System.Windows.Forms.Button
    Friend WithEvents ProbujPrawdopod0_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents ProbujPrawdopod1_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ExclusiveToAutoRun_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MoveUp_Button As System.Windows.Forms.Button
    Friend WithEvents MoveDown_Button As System.Windows.Forms.Button
    Friend WithEvents IgnoreWaitTime_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RunAll_Button As System.Windows.Forms.Button
    Friend WithEvents StopAll_Button As System.Windows.Forms.Button
    Private WithEvents TextBox_Start_Klawisz As CydaRioWin.Util_KeyCtrl

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoPrzejazd__Form))
        Me.Button_OK = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.MoveUp_Button = New System.Windows.Forms.Button
        Me.MoveDown_Button = New System.Windows.Forms.Button
        Me.Button_ZatrzymajWszystkie = New System.Windows.Forms.Button
        Me.Button_Zatrzymaj = New System.Windows.Forms.Button
        Me.Button_Uruchom = New System.Windows.Forms.Button
        Me.ListView_AutoPrzejazdy = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Clone_Button = New System.Windows.Forms.Button
        Me.TextBox_AutoPrzejazd_Nazwa = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TabControl_AutoPrzejazd = New System.Windows.Forms.TabControl
        Me.TabPage_Bloki = New System.Windows.Forms.TabPage
        Me.Button_Bloki_Zmien = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.ListBox_Bloki = New System.Windows.Forms.ListBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Panel_Blok = New System.Windows.Forms.Panel
        Me.ExclusiveToAutoRun_CheckBox = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.ProbujPrawdopod0_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label22 = New System.Windows.Forms.Label
        Me.ProbujPrawdopod1_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.CheckBox_ProbujBezZatrzymania1 = New System.Windows.Forms.CheckBox
        Me.CheckBox_ProbujBezZatrzymania0 = New System.Windows.Forms.CheckBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.TextBox_CzasCzekania_Min1 = New System.Windows.Forms.NumericUpDown
        Me.Label15 = New System.Windows.Forms.Label
        Me.CheckBox_PokazWMenu0 = New System.Windows.Forms.CheckBox
        Me.TextBox_CzasCzekania_Min0 = New System.Windows.Forms.NumericUpDown
        Me.CheckBox_PokazWMenu1 = New System.Windows.Forms.CheckBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.TextBox_CzasCzekania_Max0 = New System.Windows.Forms.NumericUpDown
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TextBox_CzasCzekania_Max1 = New System.Windows.Forms.NumericUpDown
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CheckBox_WymaganaRezerwacjaWyjazdu1 = New System.Windows.Forms.CheckBox
        Me.CheckBox_WymaganaRezerwacjaWyjazdu0 = New System.Windows.Forms.CheckBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.CheckBox_NieZatrzymujSie1 = New System.Windows.Forms.CheckBox
        Me.CheckBox_NieZatrzymujSie0 = New System.Windows.Forms.CheckBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.CheckBox_MoznaZmieniacKierunek1 = New System.Windows.Forms.CheckBox
        Me.CheckBox_MoznaZmieniacKierunek0 = New System.Windows.Forms.CheckBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.CheckBox_BlokWyjazdowy1 = New System.Windows.Forms.CheckBox
        Me.CheckBox_BlokWyjazdowy0 = New System.Windows.Forms.CheckBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.CheckBox_BlokWjazdowy1 = New System.Windows.Forms.CheckBox
        Me.CheckBox_BlokWjazdowy0 = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.TabPage_Parametry = New System.Windows.Forms.TabPage
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.IgnoreWaitTime_CheckBox = New System.Windows.Forms.CheckBox
        Me.TextBox_Stop_Klawisz = New CydaRioWin.Util_KeyCtrl
        Me.Label20 = New System.Windows.Forms.Label
        Me.TextBox_Start_Klawisz = New CydaRioWin.Util_KeyCtrl
        Me.Label19 = New System.Windows.Forms.Label
        Me.CheckBox_AutoPrzejazd_Jednorazowy = New System.Windows.Forms.CheckBox
        Me.TextBox_AutoPrzejazd_MinIlSekund = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.TextBox_AutoPrzejazd_MinIlBlokow = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.CheckBox_AutoPrzejazd_MoznaZmieniacKierunek = New System.Windows.Forms.CheckBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.AutoPrzejazd_Groups_Ctrl1 = New AutoPrzejazd_Groups_Ctrl
        Me.Button_AutoPrzejazd_Usun = New System.Windows.Forms.Button
        Me.Button_AutoPrzejazd_Nowy = New System.Windows.Forms.Button
        Me.ComboBox_AutoPrzejazdy = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button_Pomoc = New System.Windows.Forms.Button
        Me.RunAll_Button = New System.Windows.Forms.Button
        Me.StopAll_Button = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabControl_AutoPrzejazd.SuspendLayout()
        Me.TabPage_Bloki.SuspendLayout()
        Me.Panel_Blok.SuspendLayout()
        CType(Me.ProbujPrawdopod0_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProbujPrawdopod1_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_CzasCzekania_Min1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_CzasCzekania_Min0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_CzasCzekania_Max0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_CzasCzekania_Max1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_Parametry.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.TextBox_AutoPrzejazd_MinIlSekund, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_AutoPrzejazd_MinIlBlokow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_OK
        '
        resources.ApplyResources(Me.Button_OK, "Button_OK")
        Me.Button_OK.Name = "Button_OK"
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.MoveUp_Button)
        Me.TabPage1.Controls.Add(Me.MoveDown_Button)
        Me.TabPage1.Controls.Add(Me.Button_ZatrzymajWszystkie)
        Me.TabPage1.Controls.Add(Me.Button_Zatrzymaj)
        Me.TabPage1.Controls.Add(Me.Button_Uruchom)
        Me.TabPage1.Controls.Add(Me.ListView_AutoPrzejazdy)
        Me.TabPage1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        '
        'MoveUp_Button
        '
        resources.ApplyResources(Me.MoveUp_Button, "MoveUp_Button")
        Me.MoveUp_Button.Name = "MoveUp_Button"
        '
        'MoveDown_Button
        '
        resources.ApplyResources(Me.MoveDown_Button, "MoveDown_Button")
        Me.MoveDown_Button.Name = "MoveDown_Button"
        '
        'Button_ZatrzymajWszystkie
        '
        resources.ApplyResources(Me.Button_ZatrzymajWszystkie, "Button_ZatrzymajWszystkie")
        Me.Button_ZatrzymajWszystkie.Name = "Button_ZatrzymajWszystkie"
        '
        'Button_Zatrzymaj
        '
        resources.ApplyResources(Me.Button_Zatrzymaj, "Button_Zatrzymaj")
        Me.Button_Zatrzymaj.Name = "Button_Zatrzymaj"
        '
        'Button_Uruchom
        '
        resources.ApplyResources(Me.Button_Uruchom, "Button_Uruchom")
        Me.Button_Uruchom.Name = "Button_Uruchom"
        '
        'ListView_AutoPrzejazdy
        '
        resources.ApplyResources(Me.ListView_AutoPrzejazdy, "ListView_AutoPrzejazdy")
        Me.ListView_AutoPrzejazdy.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5})
        Me.ListView_AutoPrzejazdy.FullRowSelect = True
        Me.ListView_AutoPrzejazdy.GridLines = True
        Me.ListView_AutoPrzejazdy.HideSelection = False
        Me.ListView_AutoPrzejazdy.Name = "ListView_AutoPrzejazdy"
        Me.ListView_AutoPrzejazdy.UseCompatibleStateImageBehavior = False
        Me.ListView_AutoPrzejazdy.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        '
        'ColumnHeader3
        '
        resources.ApplyResources(Me.ColumnHeader3, "ColumnHeader3")
        '
        'ColumnHeader4
        '
        resources.ApplyResources(Me.ColumnHeader4, "ColumnHeader4")
        '
        'ColumnHeader5
        '
        resources.ApplyResources(Me.ColumnHeader5, "ColumnHeader5")
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Clone_Button)
        Me.TabPage2.Controls.Add(Me.TextBox_AutoPrzejazd_Nazwa)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.TabControl_AutoPrzejazd)
        Me.TabPage2.Controls.Add(Me.Button_AutoPrzejazd_Usun)
        Me.TabPage2.Controls.Add(Me.Button_AutoPrzejazd_Nowy)
        Me.TabPage2.Controls.Add(Me.ComboBox_AutoPrzejazdy)
        Me.TabPage2.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        '
        'Clone_Button
        '
        resources.ApplyResources(Me.Clone_Button, "Clone_Button")
        Me.Clone_Button.Name = "Clone_Button"
        '
        'TextBox_AutoPrzejazd_Nazwa
        '
        resources.ApplyResources(Me.TextBox_AutoPrzejazd_Nazwa, "TextBox_AutoPrzejazd_Nazwa")
        Me.TextBox_AutoPrzejazd_Nazwa.Name = "TextBox_AutoPrzejazd_Nazwa"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TabControl_AutoPrzejazd
        '
        resources.ApplyResources(Me.TabControl_AutoPrzejazd, "TabControl_AutoPrzejazd")
        Me.TabControl_AutoPrzejazd.Controls.Add(Me.TabPage_Bloki)
        Me.TabControl_AutoPrzejazd.Controls.Add(Me.TabPage_Parametry)
        Me.TabControl_AutoPrzejazd.Controls.Add(Me.TabPage3)
        Me.TabControl_AutoPrzejazd.Name = "TabControl_AutoPrzejazd"
        Me.TabControl_AutoPrzejazd.SelectedIndex = 0
        '
        'TabPage_Bloki
        '
        Me.TabPage_Bloki.Controls.Add(Me.Button_Bloki_Zmien)
        Me.TabPage_Bloki.Controls.Add(Me.Label8)
        Me.TabPage_Bloki.Controls.Add(Me.ListBox_Bloki)
        Me.TabPage_Bloki.Controls.Add(Me.Label7)
        Me.TabPage_Bloki.Controls.Add(Me.Panel_Blok)
        resources.ApplyResources(Me.TabPage_Bloki, "TabPage_Bloki")
        Me.TabPage_Bloki.Name = "TabPage_Bloki"
        Me.TabPage_Bloki.UseVisualStyleBackColor = True
        '
        'Button_Bloki_Zmien
        '
        resources.ApplyResources(Me.Button_Bloki_Zmien, "Button_Bloki_Zmien")
        Me.Button_Bloki_Zmien.Name = "Button_Bloki_Zmien"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'ListBox_Bloki
        '
        resources.ApplyResources(Me.ListBox_Bloki, "ListBox_Bloki")
        Me.ListBox_Bloki.Name = "ListBox_Bloki"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Panel_Blok
        '
        resources.ApplyResources(Me.Panel_Blok, "Panel_Blok")
        Me.Panel_Blok.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_Blok.Controls.Add(Me.ExclusiveToAutoRun_CheckBox)
        Me.Panel_Blok.Controls.Add(Me.GroupBox3)
        Me.Panel_Blok.Controls.Add(Me.ProbujPrawdopod0_NumericUpDown)
        Me.Panel_Blok.Controls.Add(Me.Label22)
        Me.Panel_Blok.Controls.Add(Me.ProbujPrawdopod1_NumericUpDown)
        Me.Panel_Blok.Controls.Add(Me.CheckBox_ProbujBezZatrzymania1)
        Me.Panel_Blok.Controls.Add(Me.CheckBox_ProbujBezZatrzymania0)
        Me.Panel_Blok.Controls.Add(Me.Label21)
        Me.Panel_Blok.Controls.Add(Me.TextBox_CzasCzekania_Min1)
        Me.Panel_Blok.Controls.Add(Me.Label15)
        Me.Panel_Blok.Controls.Add(Me.CheckBox_PokazWMenu0)
        Me.Panel_Blok.Controls.Add(Me.TextBox_CzasCzekania_Min0)
        Me.Panel_Blok.Controls.Add(Me.CheckBox_PokazWMenu1)
        Me.Panel_Blok.Controls.Add(Me.Label16)
        Me.Panel_Blok.Controls.Add(Me.Label18)
        Me.Panel_Blok.Controls.Add(Me.TextBox_CzasCzekania_Max0)
        Me.Panel_Blok.Controls.Add(Me.GroupBox2)
        Me.Panel_Blok.Controls.Add(Me.TextBox_CzasCzekania_Max1)
        Me.Panel_Blok.Controls.Add(Me.GroupBox1)
        Me.Panel_Blok.Controls.Add(Me.CheckBox_WymaganaRezerwacjaWyjazdu1)
        Me.Panel_Blok.Controls.Add(Me.CheckBox_WymaganaRezerwacjaWyjazdu0)
        Me.Panel_Blok.Controls.Add(Me.Label17)
        Me.Panel_Blok.Controls.Add(Me.CheckBox_NieZatrzymujSie1)
        Me.Panel_Blok.Controls.Add(Me.CheckBox_NieZatrzymujSie0)
        Me.Panel_Blok.Controls.Add(Me.Label14)
        Me.Panel_Blok.Controls.Add(Me.CheckBox_MoznaZmieniacKierunek1)
        Me.Panel_Blok.Controls.Add(Me.CheckBox_MoznaZmieniacKierunek0)
        Me.Panel_Blok.Controls.Add(Me.Label13)
        Me.Panel_Blok.Controls.Add(Me.CheckBox_BlokWyjazdowy1)
        Me.Panel_Blok.Controls.Add(Me.CheckBox_BlokWyjazdowy0)
        Me.Panel_Blok.Controls.Add(Me.Label12)
        Me.Panel_Blok.Controls.Add(Me.CheckBox_BlokWjazdowy1)
        Me.Panel_Blok.Controls.Add(Me.CheckBox_BlokWjazdowy0)
        Me.Panel_Blok.Controls.Add(Me.Label11)
        Me.Panel_Blok.Controls.Add(Me.Label10)
        Me.Panel_Blok.Controls.Add(Me.Label9)
        Me.Panel_Blok.Name = "Panel_Blok"
        '
        'ExclusiveToAutoRun_CheckBox
        '
        resources.ApplyResources(Me.ExclusiveToAutoRun_CheckBox, "ExclusiveToAutoRun_CheckBox")
        Me.ExclusiveToAutoRun_CheckBox.Name = "ExclusiveToAutoRun_CheckBox"
        Me.ExclusiveToAutoRun_CheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'ProbujPrawdopod0_NumericUpDown
        '
        Me.ProbujPrawdopod0_NumericUpDown.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        resources.ApplyResources(Me.ProbujPrawdopod0_NumericUpDown, "ProbujPrawdopod0_NumericUpDown")
        Me.ProbujPrawdopod0_NumericUpDown.Name = "ProbujPrawdopod0_NumericUpDown"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'ProbujPrawdopod1_NumericUpDown
        '
        Me.ProbujPrawdopod1_NumericUpDown.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        resources.ApplyResources(Me.ProbujPrawdopod1_NumericUpDown, "ProbujPrawdopod1_NumericUpDown")
        Me.ProbujPrawdopod1_NumericUpDown.Name = "ProbujPrawdopod1_NumericUpDown"
        '
        'CheckBox_ProbujBezZatrzymania1
        '
        resources.ApplyResources(Me.CheckBox_ProbujBezZatrzymania1, "CheckBox_ProbujBezZatrzymania1")
        Me.CheckBox_ProbujBezZatrzymania1.Name = "CheckBox_ProbujBezZatrzymania1"
        '
        'CheckBox_ProbujBezZatrzymania0
        '
        resources.ApplyResources(Me.CheckBox_ProbujBezZatrzymania0, "CheckBox_ProbujBezZatrzymania0")
        Me.CheckBox_ProbujBezZatrzymania0.Name = "CheckBox_ProbujBezZatrzymania0"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'TextBox_CzasCzekania_Min1
        '
        Me.TextBox_CzasCzekania_Min1.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.TextBox_CzasCzekania_Min1, "TextBox_CzasCzekania_Min1")
        Me.TextBox_CzasCzekania_Min1.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.TextBox_CzasCzekania_Min1.Name = "TextBox_CzasCzekania_Min1"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'CheckBox_PokazWMenu0
        '
        resources.ApplyResources(Me.CheckBox_PokazWMenu0, "CheckBox_PokazWMenu0")
        Me.CheckBox_PokazWMenu0.Name = "CheckBox_PokazWMenu0"
        '
        'TextBox_CzasCzekania_Min0
        '
        Me.TextBox_CzasCzekania_Min0.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.TextBox_CzasCzekania_Min0, "TextBox_CzasCzekania_Min0")
        Me.TextBox_CzasCzekania_Min0.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.TextBox_CzasCzekania_Min0.Name = "TextBox_CzasCzekania_Min0"
        '
        'CheckBox_PokazWMenu1
        '
        resources.ApplyResources(Me.CheckBox_PokazWMenu1, "CheckBox_PokazWMenu1")
        Me.CheckBox_PokazWMenu1.Name = "CheckBox_PokazWMenu1"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'TextBox_CzasCzekania_Max0
        '
        Me.TextBox_CzasCzekania_Max0.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.TextBox_CzasCzekania_Max0, "TextBox_CzasCzekania_Max0")
        Me.TextBox_CzasCzekania_Max0.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.TextBox_CzasCzekania_Max0.Name = "TextBox_CzasCzekania_Max0"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'TextBox_CzasCzekania_Max1
        '
        Me.TextBox_CzasCzekania_Max1.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.TextBox_CzasCzekania_Max1, "TextBox_CzasCzekania_Max1")
        Me.TextBox_CzasCzekania_Max1.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.TextBox_CzasCzekania_Max1.Name = "TextBox_CzasCzekania_Max1"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'CheckBox_WymaganaRezerwacjaWyjazdu1
        '
        resources.ApplyResources(Me.CheckBox_WymaganaRezerwacjaWyjazdu1, "CheckBox_WymaganaRezerwacjaWyjazdu1")
        Me.CheckBox_WymaganaRezerwacjaWyjazdu1.Name = "CheckBox_WymaganaRezerwacjaWyjazdu1"
        '
        'CheckBox_WymaganaRezerwacjaWyjazdu0
        '
        resources.ApplyResources(Me.CheckBox_WymaganaRezerwacjaWyjazdu0, "CheckBox_WymaganaRezerwacjaWyjazdu0")
        Me.CheckBox_WymaganaRezerwacjaWyjazdu0.Name = "CheckBox_WymaganaRezerwacjaWyjazdu0"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'CheckBox_NieZatrzymujSie1
        '
        resources.ApplyResources(Me.CheckBox_NieZatrzymujSie1, "CheckBox_NieZatrzymujSie1")
        Me.CheckBox_NieZatrzymujSie1.Name = "CheckBox_NieZatrzymujSie1"
        '
        'CheckBox_NieZatrzymujSie0
        '
        resources.ApplyResources(Me.CheckBox_NieZatrzymujSie0, "CheckBox_NieZatrzymujSie0")
        Me.CheckBox_NieZatrzymujSie0.Name = "CheckBox_NieZatrzymujSie0"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'CheckBox_MoznaZmieniacKierunek1
        '
        resources.ApplyResources(Me.CheckBox_MoznaZmieniacKierunek1, "CheckBox_MoznaZmieniacKierunek1")
        Me.CheckBox_MoznaZmieniacKierunek1.Name = "CheckBox_MoznaZmieniacKierunek1"
        '
        'CheckBox_MoznaZmieniacKierunek0
        '
        resources.ApplyResources(Me.CheckBox_MoznaZmieniacKierunek0, "CheckBox_MoznaZmieniacKierunek0")
        Me.CheckBox_MoznaZmieniacKierunek0.Name = "CheckBox_MoznaZmieniacKierunek0"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'CheckBox_BlokWyjazdowy1
        '
        resources.ApplyResources(Me.CheckBox_BlokWyjazdowy1, "CheckBox_BlokWyjazdowy1")
        Me.CheckBox_BlokWyjazdowy1.Name = "CheckBox_BlokWyjazdowy1"
        '
        'CheckBox_BlokWyjazdowy0
        '
        resources.ApplyResources(Me.CheckBox_BlokWyjazdowy0, "CheckBox_BlokWyjazdowy0")
        Me.CheckBox_BlokWyjazdowy0.Name = "CheckBox_BlokWyjazdowy0"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'CheckBox_BlokWjazdowy1
        '
        resources.ApplyResources(Me.CheckBox_BlokWjazdowy1, "CheckBox_BlokWjazdowy1")
        Me.CheckBox_BlokWjazdowy1.Name = "CheckBox_BlokWjazdowy1"
        '
        'CheckBox_BlokWjazdowy0
        '
        resources.ApplyResources(Me.CheckBox_BlokWjazdowy0, "CheckBox_BlokWjazdowy0")
        Me.CheckBox_BlokWjazdowy0.Name = "CheckBox_BlokWjazdowy0"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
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
        'TabPage_Parametry
        '
        Me.TabPage_Parametry.Controls.Add(Me.Label2)
        Me.TabPage_Parametry.Controls.Add(Me.Panel1)
        resources.ApplyResources(Me.TabPage_Parametry, "TabPage_Parametry")
        Me.TabPage_Parametry.Name = "TabPage_Parametry"
        Me.TabPage_Parametry.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.IgnoreWaitTime_CheckBox)
        Me.Panel1.Controls.Add(Me.TextBox_Stop_Klawisz)
        Me.Panel1.Controls.Add(Me.Label20)
        Me.Panel1.Controls.Add(Me.TextBox_Start_Klawisz)
        Me.Panel1.Controls.Add(Me.Label19)
        Me.Panel1.Controls.Add(Me.CheckBox_AutoPrzejazd_Jednorazowy)
        Me.Panel1.Controls.Add(Me.TextBox_AutoPrzejazd_MinIlSekund)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.TextBox_AutoPrzejazd_MinIlBlokow)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.CheckBox_AutoPrzejazd_MoznaZmieniacKierunek)
        Me.Panel1.Name = "Panel1"
        '
        'IgnoreWaitTime_CheckBox
        '
        resources.ApplyResources(Me.IgnoreWaitTime_CheckBox, "IgnoreWaitTime_CheckBox")
        Me.IgnoreWaitTime_CheckBox.Name = "IgnoreWaitTime_CheckBox"
        '
        'TextBox_Stop_Klawisz
        '
        Me.TextBox_Stop_Klawisz.Key = 0
        Me.TextBox_Stop_Klawisz.KeyModifiers = 0
        resources.ApplyResources(Me.TextBox_Stop_Klawisz, "TextBox_Stop_Klawisz")
        Me.TextBox_Stop_Klawisz.Name = "TextBox_Stop_Klawisz"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'TextBox_Start_Klawisz
        '
        Me.TextBox_Start_Klawisz.Key = 0
        Me.TextBox_Start_Klawisz.KeyModifiers = 0
        resources.ApplyResources(Me.TextBox_Start_Klawisz, "TextBox_Start_Klawisz")
        Me.TextBox_Start_Klawisz.Name = "TextBox_Start_Klawisz"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'CheckBox_AutoPrzejazd_Jednorazowy
        '
        resources.ApplyResources(Me.CheckBox_AutoPrzejazd_Jednorazowy, "CheckBox_AutoPrzejazd_Jednorazowy")
        Me.CheckBox_AutoPrzejazd_Jednorazowy.Name = "CheckBox_AutoPrzejazd_Jednorazowy"
        '
        'TextBox_AutoPrzejazd_MinIlSekund
        '
        Me.TextBox_AutoPrzejazd_MinIlSekund.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.TextBox_AutoPrzejazd_MinIlSekund, "TextBox_AutoPrzejazd_MinIlSekund")
        Me.TextBox_AutoPrzejazd_MinIlSekund.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.TextBox_AutoPrzejazd_MinIlSekund.Name = "TextBox_AutoPrzejazd_MinIlSekund"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'TextBox_AutoPrzejazd_MinIlBlokow
        '
        resources.ApplyResources(Me.TextBox_AutoPrzejazd_MinIlBlokow, "TextBox_AutoPrzejazd_MinIlBlokow")
        Me.TextBox_AutoPrzejazd_MinIlBlokow.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TextBox_AutoPrzejazd_MinIlBlokow.Name = "TextBox_AutoPrzejazd_MinIlBlokow"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'CheckBox_AutoPrzejazd_MoznaZmieniacKierunek
        '
        resources.ApplyResources(Me.CheckBox_AutoPrzejazd_MoznaZmieniacKierunek, "CheckBox_AutoPrzejazd_MoznaZmieniacKierunek")
        Me.CheckBox_AutoPrzejazd_MoznaZmieniacKierunek.Name = "CheckBox_AutoPrzejazd_MoznaZmieniacKierunek"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.AutoPrzejazd_Groups_Ctrl1)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'AutoPrzejazd_Groups_Ctrl1
        '
        resources.ApplyResources(Me.AutoPrzejazd_Groups_Ctrl1, "AutoPrzejazd_Groups_Ctrl1")
        Me.AutoPrzejazd_Groups_Ctrl1.Name = "AutoPrzejazd_Groups_Ctrl1"
        Me.AutoPrzejazd_Groups_Ctrl1.OurAutoRun = Nothing
        '
        'Button_AutoPrzejazd_Usun
        '
        resources.ApplyResources(Me.Button_AutoPrzejazd_Usun, "Button_AutoPrzejazd_Usun")
        Me.Button_AutoPrzejazd_Usun.Name = "Button_AutoPrzejazd_Usun"
        '
        'Button_AutoPrzejazd_Nowy
        '
        resources.ApplyResources(Me.Button_AutoPrzejazd_Nowy, "Button_AutoPrzejazd_Nowy")
        Me.Button_AutoPrzejazd_Nowy.Name = "Button_AutoPrzejazd_Nowy"
        '
        'ComboBox_AutoPrzejazdy
        '
        Me.ComboBox_AutoPrzejazdy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBox_AutoPrzejazdy, "ComboBox_AutoPrzejazdy")
        Me.ComboBox_AutoPrzejazdy.Name = "ComboBox_AutoPrzejazdy"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Button_Pomoc
        '
        resources.ApplyResources(Me.Button_Pomoc, "Button_Pomoc")
        Me.Button_Pomoc.Name = "Button_Pomoc"
        '
        'RunAll_Button
        '
        resources.ApplyResources(Me.RunAll_Button, "RunAll_Button")
        Me.RunAll_Button.Name = "RunAll_Button"
        Me.RunAll_Button.UseVisualStyleBackColor = True
        '
        'StopAll_Button
        '
        resources.ApplyResources(Me.StopAll_Button, "StopAll_Button")
        Me.StopAll_Button.Name = "StopAll_Button"
        Me.StopAll_Button.UseVisualStyleBackColor = True
        '
        'AutoPrzejazd__Form
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.StopAll_Button)
        Me.Controls.Add(Me.RunAll_Button)
        Me.Controls.Add(Me.Button_Pomoc)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button_OK)
        Me.KeyPreview = True
        Me.Name = "AutoPrzejazd__Form"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabControl_AutoPrzejazd.ResumeLayout(False)
        Me.TabPage_Bloki.ResumeLayout(False)
        Me.Panel_Blok.ResumeLayout(False)
        Me.Panel_Blok.PerformLayout()
        CType(Me.ProbujPrawdopod0_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProbujPrawdopod1_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_CzasCzekania_Min1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_CzasCzekania_Min0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_CzasCzekania_Max0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_CzasCzekania_Max1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_Parametry.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.TextBox_AutoPrzejazd_MinIlSekund, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_AutoPrzejazd_MinIlBlokow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
