<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Profilowanie
#Region "Windows Form Designer generated code "

    'This call is required by the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Profilowanie))
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabControl_Obrazki = New System.Windows.Forms.TabControl
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.Panel_Profil = New System.Windows.Forms.Panel
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.TextBox_Opoznienie1 = New System.Windows.Forms.NumericUpDown
        Me.TextBox_Opoznienie0 = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.TextBox_Odleglosc1 = New System.Windows.Forms.NumericUpDown
        Me.TextBox_Odleglosc0 = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.ComboBox_Czujka1 = New System.Windows.Forms.ComboBox
        Me.ComboBox_System1 = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ComboBox_Czujka0 = New System.Windows.Forms.ComboBox
        Me.ComboBox_System0 = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button_Miejsca_Usun = New System.Windows.Forms.Button
        Me.Button_Miejsca_Dodaj = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListBox_MiejscaProfilowania = New System.Windows.Forms.ListBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Button_UsunProfil = New System.Windows.Forms.Button
        Me.Panel_Lokomotywa = New System.Windows.Forms.Panel
        Me.TextBox_Zwalnianie = New System.Windows.Forms.NumericUpDown
        Me.TextBox_Przyspieszanie = New System.Windows.Forms.NumericUpDown
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.CheckedListBox_Lokomotywy = New System.Windows.Forms.CheckedListBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Ctl_ProfilWykresy1 = New SolvaVan.Ctl_ProfilWykresy()
        Me.Button_RecznaEdycja = New System.Windows.Forms.Button
        Me.CheckBox_JedenKrok = New System.Windows.Forms.CheckBox
        Me.Label_Wynik = New System.Windows.Forms.Label
        Me.Label_Czas = New System.Windows.Forms.Label
        Me.Button_LokStoi = New System.Windows.Forms.Button
        Me.Button_CofajLok = New System.Windows.Forms.Button
        Me.Button_Stop = New System.Windows.Forms.Button
        Me.Button_Start = New System.Windows.Forms.Button
        Me.ComboBox_Krok = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Button_Poprz = New System.Windows.Forms.Button
        Me.Button_Nast = New System.Windows.Forms.Button
        Me.Button_OK = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Button_Pomoc = New System.Windows.Forms.Button
        Me.TabControl.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabControl_Obrazki.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Profil.SuspendLayout()
        CType(Me.TextBox_Opoznienie1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_Opoznienie0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_Odleglosc1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_Odleglosc0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.Panel_Lokomotywa.SuspendLayout()
        CType(Me.TextBox_Zwalnianie, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_Przyspieszanie, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl
        '
        resources.ApplyResources(Me.TabControl, "TabControl")
        Me.TabControl.Controls.Add(Me.TabPage1)
        Me.TabControl.Controls.Add(Me.TabPage2)
        Me.TabControl.Controls.Add(Me.TabPage3)
        Me.TabControl.Multiline = True
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TabControl_Obrazki)
        Me.TabPage1.Controls.Add(Me.Panel_Profil)
        Me.TabPage1.Controls.Add(Me.Button_Miejsca_Usun)
        Me.TabPage1.Controls.Add(Me.Button_Miejsca_Dodaj)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.ListBox_MiejscaProfilowania)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        '
        'TabControl_Obrazki
        '
        resources.ApplyResources(Me.TabControl_Obrazki, "TabControl_Obrazki")
        Me.TabControl_Obrazki.Controls.Add(Me.TabPage4)
        Me.TabControl_Obrazki.Controls.Add(Me.TabPage5)
        Me.TabControl_Obrazki.Name = "TabControl_Obrazki"
        Me.TabControl_Obrazki.SelectedIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.PictureBox1)
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Name = "TabPage4"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.PictureBox2)
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Name = "TabPage5"
        '
        'PictureBox2
        '
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        '
        'Panel_Profil
        '
        resources.ApplyResources(Me.Panel_Profil, "Panel_Profil")
        Me.Panel_Profil.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_Profil.Controls.Add(Me.TextBox_Nazwa)
        Me.Panel_Profil.Controls.Add(Me.Label9)
        Me.Panel_Profil.Controls.Add(Me.TextBox_Opoznienie1)
        Me.Panel_Profil.Controls.Add(Me.TextBox_Opoznienie0)
        Me.Panel_Profil.Controls.Add(Me.Label7)
        Me.Panel_Profil.Controls.Add(Me.TextBox_Odleglosc1)
        Me.Panel_Profil.Controls.Add(Me.TextBox_Odleglosc0)
        Me.Panel_Profil.Controls.Add(Me.Label6)
        Me.Panel_Profil.Controls.Add(Me.Label5)
        Me.Panel_Profil.Controls.Add(Me.Label4)
        Me.Panel_Profil.Controls.Add(Me.ComboBox_Czujka1)
        Me.Panel_Profil.Controls.Add(Me.ComboBox_System1)
        Me.Panel_Profil.Controls.Add(Me.Label3)
        Me.Panel_Profil.Controls.Add(Me.ComboBox_Czujka0)
        Me.Panel_Profil.Controls.Add(Me.ComboBox_System0)
        Me.Panel_Profil.Controls.Add(Me.Label2)
        Me.Panel_Profil.Name = "Panel_Profil"
        '
        'TextBox_Nazwa
        '
        resources.ApplyResources(Me.TextBox_Nazwa, "TextBox_Nazwa")
        Me.TextBox_Nazwa.Name = "TextBox_Nazwa"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'TextBox_Opoznienie1
        '
        Me.TextBox_Opoznienie1.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.TextBox_Opoznienie1, "TextBox_Opoznienie1")
        Me.TextBox_Opoznienie1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.TextBox_Opoznienie1.Name = "TextBox_Opoznienie1"
        '
        'TextBox_Opoznienie0
        '
        Me.TextBox_Opoznienie0.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.TextBox_Opoznienie0, "TextBox_Opoznienie0")
        Me.TextBox_Opoznienie0.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.TextBox_Opoznienie0.Name = "TextBox_Opoznienie0"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'TextBox_Odleglosc1
        '
        Me.TextBox_Odleglosc1.DecimalPlaces = 1
        resources.ApplyResources(Me.TextBox_Odleglosc1, "TextBox_Odleglosc1")
        Me.TextBox_Odleglosc1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.TextBox_Odleglosc1.Name = "TextBox_Odleglosc1"
        '
        'TextBox_Odleglosc0
        '
        Me.TextBox_Odleglosc0.DecimalPlaces = 1
        resources.ApplyResources(Me.TextBox_Odleglosc0, "TextBox_Odleglosc0")
        Me.TextBox_Odleglosc0.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.TextBox_Odleglosc0.Name = "TextBox_Odleglosc0"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'ComboBox_Czujka1
        '
        Me.ComboBox_Czujka1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Czujka1.DropDownWidth = 250
        resources.ApplyResources(Me.ComboBox_Czujka1, "ComboBox_Czujka1")
        Me.ComboBox_Czujka1.Name = "ComboBox_Czujka1"
        '
        'ComboBox_System1
        '
        Me.ComboBox_System1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBox_System1, "ComboBox_System1")
        Me.ComboBox_System1.Name = "ComboBox_System1"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'ComboBox_Czujka0
        '
        Me.ComboBox_Czujka0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Czujka0.DropDownWidth = 250
        resources.ApplyResources(Me.ComboBox_Czujka0, "ComboBox_Czujka0")
        Me.ComboBox_Czujka0.Name = "ComboBox_Czujka0"
        '
        'ComboBox_System0
        '
        Me.ComboBox_System0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBox_System0, "ComboBox_System0")
        Me.ComboBox_System0.Name = "ComboBox_System0"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Button_Miejsca_Usun
        '
        resources.ApplyResources(Me.Button_Miejsca_Usun, "Button_Miejsca_Usun")
        Me.Button_Miejsca_Usun.Name = "Button_Miejsca_Usun"
        '
        'Button_Miejsca_Dodaj
        '
        resources.ApplyResources(Me.Button_Miejsca_Dodaj, "Button_Miejsca_Dodaj")
        Me.Button_Miejsca_Dodaj.Name = "Button_Miejsca_Dodaj"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ListBox_MiejscaProfilowania
        '
        resources.ApplyResources(Me.ListBox_MiejscaProfilowania, "ListBox_MiejscaProfilowania")
        Me.ListBox_MiejscaProfilowania.Name = "ListBox_MiejscaProfilowania"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Button_UsunProfil)
        Me.TabPage2.Controls.Add(Me.Panel_Lokomotywa)
        Me.TabPage2.Controls.Add(Me.CheckedListBox_Lokomotywy)
        Me.TabPage2.Controls.Add(Me.Label8)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        '
        'Button_UsunProfil
        '
        resources.ApplyResources(Me.Button_UsunProfil, "Button_UsunProfil")
        Me.Button_UsunProfil.Name = "Button_UsunProfil"
        '
        'Panel_Lokomotywa
        '
        resources.ApplyResources(Me.Panel_Lokomotywa, "Panel_Lokomotywa")
        Me.Panel_Lokomotywa.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_Lokomotywa.Controls.Add(Me.TextBox_Zwalnianie)
        Me.Panel_Lokomotywa.Controls.Add(Me.TextBox_Przyspieszanie)
        Me.Panel_Lokomotywa.Controls.Add(Me.Label15)
        Me.Panel_Lokomotywa.Controls.Add(Me.Label14)
        Me.Panel_Lokomotywa.Name = "Panel_Lokomotywa"
        '
        'TextBox_Zwalnianie
        '
        resources.ApplyResources(Me.TextBox_Zwalnianie, "TextBox_Zwalnianie")
        Me.TextBox_Zwalnianie.Maximum = New Decimal(New Integer() {256, 0, 0, 0})
        Me.TextBox_Zwalnianie.Name = "TextBox_Zwalnianie"
        '
        'TextBox_Przyspieszanie
        '
        resources.ApplyResources(Me.TextBox_Przyspieszanie, "TextBox_Przyspieszanie")
        Me.TextBox_Przyspieszanie.Maximum = New Decimal(New Integer() {256, 0, 0, 0})
        Me.TextBox_Przyspieszanie.Name = "TextBox_Przyspieszanie"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'CheckedListBox_Lokomotywy
        '
        resources.ApplyResources(Me.CheckedListBox_Lokomotywy, "CheckedListBox_Lokomotywy")
        Me.CheckedListBox_Lokomotywy.Name = "CheckedListBox_Lokomotywy"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Ctl_ProfilWykresy1)
        Me.TabPage3.Controls.Add(Me.Button_RecznaEdycja)
        Me.TabPage3.Controls.Add(Me.CheckBox_JedenKrok)
        Me.TabPage3.Controls.Add(Me.Label_Wynik)
        Me.TabPage3.Controls.Add(Me.Label_Czas)
        Me.TabPage3.Controls.Add(Me.Button_LokStoi)
        Me.TabPage3.Controls.Add(Me.Button_CofajLok)
        Me.TabPage3.Controls.Add(Me.Button_Stop)
        Me.TabPage3.Controls.Add(Me.Button_Start)
        Me.TabPage3.Controls.Add(Me.ComboBox_Krok)
        Me.TabPage3.Controls.Add(Me.Label11)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        '
        'Ctl_ProfilWykresy1
        '
        resources.ApplyResources(Me.Ctl_ProfilWykresy1, "Ctl_ProfilWykresy1")
        Me.Ctl_ProfilWykresy1.myLokomotywa = Nothing
        Me.Ctl_ProfilWykresy1.Name = "Ctl_ProfilWykresy1"
        '
        'Button_RecznaEdycja
        '
        resources.ApplyResources(Me.Button_RecznaEdycja, "Button_RecznaEdycja")
        Me.Button_RecznaEdycja.Name = "Button_RecznaEdycja"
        '
        'CheckBox_JedenKrok
        '
        resources.ApplyResources(Me.CheckBox_JedenKrok, "CheckBox_JedenKrok")
        Me.CheckBox_JedenKrok.Name = "CheckBox_JedenKrok"
        '
        'Label_Wynik
        '
        resources.ApplyResources(Me.Label_Wynik, "Label_Wynik")
        Me.Label_Wynik.Name = "Label_Wynik"
        '
        'Label_Czas
        '
        resources.ApplyResources(Me.Label_Czas, "Label_Czas")
        Me.Label_Czas.Name = "Label_Czas"
        '
        'Button_LokStoi
        '
        resources.ApplyResources(Me.Button_LokStoi, "Button_LokStoi")
        Me.Button_LokStoi.Name = "Button_LokStoi"
        '
        'Button_CofajLok
        '
        resources.ApplyResources(Me.Button_CofajLok, "Button_CofajLok")
        Me.Button_CofajLok.Name = "Button_CofajLok"
        '
        'Button_Stop
        '
        resources.ApplyResources(Me.Button_Stop, "Button_Stop")
        Me.Button_Stop.Name = "Button_Stop"
        '
        'Button_Start
        '
        resources.ApplyResources(Me.Button_Start, "Button_Start")
        Me.Button_Start.Name = "Button_Start"
        '
        'ComboBox_Krok
        '
        Me.ComboBox_Krok.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Krok.Items.AddRange(New Object() {resources.GetString("ComboBox_Krok.Items"), resources.GetString("ComboBox_Krok.Items1"), resources.GetString("ComboBox_Krok.Items2"), resources.GetString("ComboBox_Krok.Items3"), resources.GetString("ComboBox_Krok.Items4"), resources.GetString("ComboBox_Krok.Items5"), resources.GetString("ComboBox_Krok.Items6"), resources.GetString("ComboBox_Krok.Items7"), resources.GetString("ComboBox_Krok.Items8"), resources.GetString("ComboBox_Krok.Items9"), resources.GetString("ComboBox_Krok.Items10"), resources.GetString("ComboBox_Krok.Items11"), resources.GetString("ComboBox_Krok.Items12"), resources.GetString("ComboBox_Krok.Items13"), resources.GetString("ComboBox_Krok.Items14"), resources.GetString("ComboBox_Krok.Items15"), resources.GetString("ComboBox_Krok.Items16"), resources.GetString("ComboBox_Krok.Items17"), resources.GetString("ComboBox_Krok.Items18"), resources.GetString("ComboBox_Krok.Items19"), resources.GetString("ComboBox_Krok.Items20"), resources.GetString("ComboBox_Krok.Items21"), resources.GetString("ComboBox_Krok.Items22"), resources.GetString("ComboBox_Krok.Items23"), resources.GetString("ComboBox_Krok.Items24"), resources.GetString("ComboBox_Krok.Items25"), resources.GetString("ComboBox_Krok.Items26"), resources.GetString("ComboBox_Krok.Items27")})
        resources.ApplyResources(Me.ComboBox_Krok, "ComboBox_Krok")
        Me.ComboBox_Krok.Name = "ComboBox_Krok"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Button_Poprz
        '
        resources.ApplyResources(Me.Button_Poprz, "Button_Poprz")
        Me.Button_Poprz.Name = "Button_Poprz"
        '
        'Button_Nast
        '
        resources.ApplyResources(Me.Button_Nast, "Button_Nast")
        Me.Button_Nast.Name = "Button_Nast"
        '
        'Button_OK
        '
        resources.ApplyResources(Me.Button_OK, "Button_OK")
        Me.Button_OK.Name = "Button_OK"
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Button_Pomoc
        '
        resources.ApplyResources(Me.Button_Pomoc, "Button_Pomoc")
        Me.Button_Pomoc.Name = "Button_Pomoc"
        '
        'Form_Profilowanie
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Button_Pomoc)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Button_Nast)
        Me.Controls.Add(Me.Button_Poprz)
        Me.Controls.Add(Me.TabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "Form_Profilowanie"
        Me.TabControl.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabControl_Obrazki.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Profil.ResumeLayout(False)
        Me.Panel_Profil.PerformLayout()
        CType(Me.TextBox_Opoznienie1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_Opoznienie0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_Odleglosc1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_Odleglosc0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.Panel_Lokomotywa.ResumeLayout(False)
        CType(Me.TextBox_Zwalnianie, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_Przyspieszanie, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Button_Poprz As System.Windows.Forms.Button
    Friend WithEvents Button_Nast As System.Windows.Forms.Button
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents ListBox_MiejscaProfilowania As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_Miejsca_Dodaj As System.Windows.Forms.Button
    Friend WithEvents Button_Miejsca_Usun As System.Windows.Forms.Button
    Friend WithEvents Panel_Profil As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CheckedListBox_Lokomotywy As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Button_Start As System.Windows.Forms.Button
    Friend WithEvents Button_Stop As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_System0 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Czujka1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox_Odleglosc0 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_Odleglosc1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_Opoznienie1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_Opoznienie0 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button_UsunProfil As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents Panel_Lokomotywa As System.Windows.Forms.Panel
    Friend WithEvents ComboBox_System1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Czujka0 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox_Zwalnianie As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_Przyspieszanie As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox_Krok As System.Windows.Forms.ComboBox
    Friend WithEvents Button_LokStoi As System.Windows.Forms.Button
    Friend WithEvents Button_CofajLok As System.Windows.Forms.Button
    Friend WithEvents Label_Czas As System.Windows.Forms.Label
    Friend WithEvents Label_Wynik As System.Windows.Forms.Label
    Friend WithEvents CheckBox_JedenKrok As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl_Obrazki As System.Windows.Forms.TabControl
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Button_RecznaEdycja As System.Windows.Forms.Button
    Friend WithEvents Button_Pomoc As System.Windows.Forms.Button
    Friend WithEvents Ctl_ProfilWykresy1 As SolvaVan.Ctl_ProfilWykresy
#End Region
End Class
