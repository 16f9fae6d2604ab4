<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_EdytorCV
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_EdytorCV))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ComboBox_CVSet = New SolvaVan.Ctl_CVSet_ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.GroupBox_RodzajLok = New System.Windows.Forms.GroupBox()
        Me.ComboBox_Lokomotywa = New System.Windows.Forms.ComboBox()
        Me.RadioButton_RodzajLok_ZListy = New System.Windows.Forms.RadioButton()
        Me.RadioButton_RodzajLok_Inna = New System.Windows.Forms.RadioButton()
        Me.GroupBox_Metoda = New System.Windows.Forms.GroupBox()
        Me.TextBox_Adres = New System.Windows.Forms.NumericUpDown()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.RadioButton_Metoda_PoM = New System.Windows.Forms.RadioButton()
        Me.RadioButton_Metoda_Paged = New System.Windows.Forms.RadioButton()
        Me.RadioButton_Metoda_Direct = New System.Windows.Forms.RadioButton()
        Me.ComboBox_SystemDCC = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TextBox_CV = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox_Porownaj = New System.Windows.Forms.CheckBox()
        Me.Button_ZapisWszystko = New System.Windows.Forms.Button()
        Me.Button_ZapisGrupa = New System.Windows.Forms.Button()
        Me.Button_OdczytWszystko = New System.Windows.Forms.Button()
        Me.Button_OdczytGrupa = New System.Windows.Forms.Button()
        Me.Button_Zapis = New System.Windows.Forms.Button()
        Me.Button_Odczyt = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TextBox_Wartosc = New System.Windows.Forms.NumericUpDown()
        Me.TextBox_PoprzednioHex = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TextBox_Poprzednio = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ComboBox_Znaczenie = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBox_Opis = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.CheckBox_Bit0 = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CheckBox_Bit1 = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.CheckBox_Bit2 = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.CheckBox_Bit3 = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CheckBox_Bit4 = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.CheckBox_Bit5 = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CheckBox_Bit6 = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CheckBox_Bit7 = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox_WartoscHex = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TreeView = New SolvaVan.Ctl_CVTree()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_KoniecProg = New System.Windows.Forms.Button()
        Me.Button_Pomoc = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox_RodzajLok.SuspendLayout()
        Me.GroupBox_Metoda.SuspendLayout()
        CType(Me.TextBox_Adres, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.TextBox_CV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.TextBox_Wartosc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.TabPage1.Controls.Add(Me.ComboBox_CVSet)
        Me.TabPage1.Controls.Add(Me.Label20)
        Me.TabPage1.Controls.Add(Me.GroupBox_RodzajLok)
        Me.TabPage1.Controls.Add(Me.GroupBox_Metoda)
        Me.TabPage1.Controls.Add(Me.ComboBox_SystemDCC)
        Me.TabPage1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        '
        'ComboBox_CVSet
        '
        Me.ComboBox_CVSet.FormattingEnabled = True
        Me.ComboBox_CVSet.Items.AddRange(New Object() {resources.GetString("ComboBox_CVSet.Items")})
        resources.ApplyResources(Me.ComboBox_CVSet, "ComboBox_CVSet")
        Me.ComboBox_CVSet.myDataSource = Nothing
        Me.ComboBox_CVSet.mySelectedItem = Nothing
        Me.ComboBox_CVSet.Name = "ComboBox_CVSet"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'GroupBox_RodzajLok
        '
        Me.GroupBox_RodzajLok.Controls.Add(Me.ComboBox_Lokomotywa)
        Me.GroupBox_RodzajLok.Controls.Add(Me.RadioButton_RodzajLok_ZListy)
        Me.GroupBox_RodzajLok.Controls.Add(Me.RadioButton_RodzajLok_Inna)
        resources.ApplyResources(Me.GroupBox_RodzajLok, "GroupBox_RodzajLok")
        Me.GroupBox_RodzajLok.Name = "GroupBox_RodzajLok"
        Me.GroupBox_RodzajLok.TabStop = False
        '
        'ComboBox_Lokomotywa
        '
        Me.ComboBox_Lokomotywa.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBox_Lokomotywa, "ComboBox_Lokomotywa")
        Me.ComboBox_Lokomotywa.Name = "ComboBox_Lokomotywa"
        '
        'RadioButton_RodzajLok_ZListy
        '
        resources.ApplyResources(Me.RadioButton_RodzajLok_ZListy, "RadioButton_RodzajLok_ZListy")
        Me.RadioButton_RodzajLok_ZListy.Name = "RadioButton_RodzajLok_ZListy"
        '
        'RadioButton_RodzajLok_Inna
        '
        Me.RadioButton_RodzajLok_Inna.Checked = True
        resources.ApplyResources(Me.RadioButton_RodzajLok_Inna, "RadioButton_RodzajLok_Inna")
        Me.RadioButton_RodzajLok_Inna.Name = "RadioButton_RodzajLok_Inna"
        Me.RadioButton_RodzajLok_Inna.TabStop = True
        '
        'GroupBox_Metoda
        '
        Me.GroupBox_Metoda.Controls.Add(Me.TextBox_Adres)
        Me.GroupBox_Metoda.Controls.Add(Me.Label16)
        Me.GroupBox_Metoda.Controls.Add(Me.RadioButton_Metoda_PoM)
        Me.GroupBox_Metoda.Controls.Add(Me.RadioButton_Metoda_Paged)
        Me.GroupBox_Metoda.Controls.Add(Me.RadioButton_Metoda_Direct)
        resources.ApplyResources(Me.GroupBox_Metoda, "GroupBox_Metoda")
        Me.GroupBox_Metoda.Name = "GroupBox_Metoda"
        Me.GroupBox_Metoda.TabStop = False
        '
        'TextBox_Adres
        '
        resources.ApplyResources(Me.TextBox_Adres, "TextBox_Adres")
        Me.TextBox_Adres.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.TextBox_Adres.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TextBox_Adres.Name = "TextBox_Adres"
        Me.TextBox_Adres.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'RadioButton_Metoda_PoM
        '
        resources.ApplyResources(Me.RadioButton_Metoda_PoM, "RadioButton_Metoda_PoM")
        Me.RadioButton_Metoda_PoM.Name = "RadioButton_Metoda_PoM"
        '
        'RadioButton_Metoda_Paged
        '
        resources.ApplyResources(Me.RadioButton_Metoda_Paged, "RadioButton_Metoda_Paged")
        Me.RadioButton_Metoda_Paged.Name = "RadioButton_Metoda_Paged"
        '
        'RadioButton_Metoda_Direct
        '
        Me.RadioButton_Metoda_Direct.Checked = True
        resources.ApplyResources(Me.RadioButton_Metoda_Direct, "RadioButton_Metoda_Direct")
        Me.RadioButton_Metoda_Direct.Name = "RadioButton_Metoda_Direct"
        Me.RadioButton_Metoda_Direct.TabStop = True
        '
        'ComboBox_SystemDCC
        '
        Me.ComboBox_SystemDCC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBox_SystemDCC, "ComboBox_SystemDCC")
        Me.ComboBox_SystemDCC.Name = "ComboBox_SystemDCC"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.TextBox_CV)
        Me.TabPage2.Controls.Add(Me.CheckBox_Porownaj)
        Me.TabPage2.Controls.Add(Me.Button_ZapisWszystko)
        Me.TabPage2.Controls.Add(Me.Button_ZapisGrupa)
        Me.TabPage2.Controls.Add(Me.Button_OdczytWszystko)
        Me.TabPage2.Controls.Add(Me.Button_OdczytGrupa)
        Me.TabPage2.Controls.Add(Me.Button_Zapis)
        Me.TabPage2.Controls.Add(Me.Button_Odczyt)
        Me.TabPage2.Controls.Add(Me.Panel1)
        Me.TabPage2.Controls.Add(Me.TreeView)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.Label17)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        '
        'TextBox_CV
        '
        resources.ApplyResources(Me.TextBox_CV, "TextBox_CV")
        Me.TextBox_CV.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.TextBox_CV.Name = "TextBox_CV"
        Me.TextBox_CV.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'CheckBox_Porownaj
        '
        resources.ApplyResources(Me.CheckBox_Porownaj, "CheckBox_Porownaj")
        Me.CheckBox_Porownaj.Name = "CheckBox_Porownaj"
        '
        'Button_ZapisWszystko
        '
        resources.ApplyResources(Me.Button_ZapisWszystko, "Button_ZapisWszystko")
        Me.Button_ZapisWszystko.Name = "Button_ZapisWszystko"
        '
        'Button_ZapisGrupa
        '
        resources.ApplyResources(Me.Button_ZapisGrupa, "Button_ZapisGrupa")
        Me.Button_ZapisGrupa.Name = "Button_ZapisGrupa"
        '
        'Button_OdczytWszystko
        '
        resources.ApplyResources(Me.Button_OdczytWszystko, "Button_OdczytWszystko")
        Me.Button_OdczytWszystko.Name = "Button_OdczytWszystko"
        '
        'Button_OdczytGrupa
        '
        resources.ApplyResources(Me.Button_OdczytGrupa, "Button_OdczytGrupa")
        Me.Button_OdczytGrupa.Name = "Button_OdczytGrupa"
        '
        'Button_Zapis
        '
        resources.ApplyResources(Me.Button_Zapis, "Button_Zapis")
        Me.Button_Zapis.Name = "Button_Zapis"
        '
        'Button_Odczyt
        '
        resources.ApplyResources(Me.Button_Odczyt, "Button_Odczyt")
        Me.Button_Odczyt.Name = "Button_Odczyt"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.TextBox_Wartosc)
        Me.Panel1.Controls.Add(Me.TextBox_PoprzednioHex)
        Me.Panel1.Controls.Add(Me.Label19)
        Me.Panel1.Controls.Add(Me.TextBox_Poprzednio)
        Me.Panel1.Controls.Add(Me.Label18)
        Me.Panel1.Controls.Add(Me.ComboBox_Znaczenie)
        Me.Panel1.Controls.Add(Me.Label15)
        Me.Panel1.Controls.Add(Me.TextBox_Opis)
        Me.Panel1.Controls.Add(Me.Label14)
        Me.Panel1.Controls.Add(Me.Label13)
        Me.Panel1.Controls.Add(Me.CheckBox_Bit0)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.CheckBox_Bit1)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.CheckBox_Bit2)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.CheckBox_Bit3)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.CheckBox_Bit4)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.CheckBox_Bit5)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.CheckBox_Bit6)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.CheckBox_Bit7)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.TextBox_WartoscHex)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Name = "Panel1"
        '
        'TextBox_Wartosc
        '
        resources.ApplyResources(Me.TextBox_Wartosc, "TextBox_Wartosc")
        Me.TextBox_Wartosc.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.TextBox_Wartosc.Name = "TextBox_Wartosc"
        '
        'TextBox_PoprzednioHex
        '
        resources.ApplyResources(Me.TextBox_PoprzednioHex, "TextBox_PoprzednioHex")
        Me.TextBox_PoprzednioHex.Name = "TextBox_PoprzednioHex"
        Me.TextBox_PoprzednioHex.ReadOnly = True
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'TextBox_Poprzednio
        '
        resources.ApplyResources(Me.TextBox_Poprzednio, "TextBox_Poprzednio")
        Me.TextBox_Poprzednio.Name = "TextBox_Poprzednio"
        Me.TextBox_Poprzednio.ReadOnly = True
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'ComboBox_Znaczenie
        '
        Me.ComboBox_Znaczenie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBox_Znaczenie, "ComboBox_Znaczenie")
        Me.ComboBox_Znaczenie.Name = "ComboBox_Znaczenie"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'TextBox_Opis
        '
        resources.ApplyResources(Me.TextBox_Opis, "TextBox_Opis")
        Me.TextBox_Opis.Name = "TextBox_Opis"
        Me.TextBox_Opis.ReadOnly = True
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'CheckBox_Bit0
        '
        resources.ApplyResources(Me.CheckBox_Bit0, "CheckBox_Bit0")
        Me.CheckBox_Bit0.Name = "CheckBox_Bit0"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'CheckBox_Bit1
        '
        resources.ApplyResources(Me.CheckBox_Bit1, "CheckBox_Bit1")
        Me.CheckBox_Bit1.Name = "CheckBox_Bit1"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'CheckBox_Bit2
        '
        resources.ApplyResources(Me.CheckBox_Bit2, "CheckBox_Bit2")
        Me.CheckBox_Bit2.Name = "CheckBox_Bit2"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'CheckBox_Bit3
        '
        resources.ApplyResources(Me.CheckBox_Bit3, "CheckBox_Bit3")
        Me.CheckBox_Bit3.Name = "CheckBox_Bit3"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'CheckBox_Bit4
        '
        resources.ApplyResources(Me.CheckBox_Bit4, "CheckBox_Bit4")
        Me.CheckBox_Bit4.Name = "CheckBox_Bit4"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'CheckBox_Bit5
        '
        resources.ApplyResources(Me.CheckBox_Bit5, "CheckBox_Bit5")
        Me.CheckBox_Bit5.Name = "CheckBox_Bit5"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'CheckBox_Bit6
        '
        resources.ApplyResources(Me.CheckBox_Bit6, "CheckBox_Bit6")
        Me.CheckBox_Bit6.Name = "CheckBox_Bit6"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'CheckBox_Bit7
        '
        resources.ApplyResources(Me.CheckBox_Bit7, "CheckBox_Bit7")
        Me.CheckBox_Bit7.Name = "CheckBox_Bit7"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'TextBox_WartoscHex
        '
        resources.ApplyResources(Me.TextBox_WartoscHex, "TextBox_WartoscHex")
        Me.TextBox_WartoscHex.Name = "TextBox_WartoscHex"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'TreeView
        '
        resources.ApplyResources(Me.TreeView, "TreeView")
        Me.TreeView.FullRowSelect = True
        Me.TreeView.HideSelection = False
        Me.TreeView.myCVSet = Nothing
        Me.TreeView.Name = "TreeView"
        Me.TreeView.ShowLines = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'Button_OK
        '
        resources.ApplyResources(Me.Button_OK, "Button_OK")
        Me.Button_OK.Name = "Button_OK"
        '
        'Button_KoniecProg
        '
        resources.ApplyResources(Me.Button_KoniecProg, "Button_KoniecProg")
        Me.Button_KoniecProg.Name = "Button_KoniecProg"
        '
        'Button_Pomoc
        '
        resources.ApplyResources(Me.Button_Pomoc, "Button_Pomoc")
        Me.Button_Pomoc.Name = "Button_Pomoc"
        '
        'Form_EdytorCV
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Button_Pomoc)
        Me.Controls.Add(Me.Button_KoniecProg)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.TabControl1)
        Me.KeyPreview = True
        Me.Name = "Form_EdytorCV"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox_RodzajLok.ResumeLayout(False)
        Me.GroupBox_Metoda.ResumeLayout(False)
        CType(Me.TextBox_Adres, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.TextBox_CV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.TextBox_Wartosc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_SystemDCC As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox_Metoda As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton_Metoda_Direct As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_Metoda_Paged As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_Metoda_PoM As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox_RodzajLok As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton_RodzajLok_Inna As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_RodzajLok_ZListy As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox_Lokomotywa As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox_WartoscHex As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_Bit7 As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_Bit6 As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_Bit5 As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_Bit4 As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_Bit3 As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_Bit2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_Bit1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_Bit0 As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Opis As System.Windows.Forms.TextBox
    Friend WithEvents Button_Odczyt As System.Windows.Forms.Button
    Friend WithEvents Button_Zapis As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Znaczenie As System.Windows.Forms.ComboBox
    Friend WithEvents TreeView As SolvaVan.Ctl_CVTree
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Poprzednio As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox_PoprzednioHex As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_Porownaj As System.Windows.Forms.CheckBox
    Friend WithEvents Button_KoniecProg As System.Windows.Forms.Button
    Friend WithEvents Button_ZapisWszystko As System.Windows.Forms.Button
    Friend WithEvents Button_ZapisGrupa As System.Windows.Forms.Button
    Friend WithEvents Button_OdczytWszystko As System.Windows.Forms.Button
    Friend WithEvents Button_OdczytGrupa As System.Windows.Forms.Button
    Friend WithEvents Button_Pomoc As System.Windows.Forms.Button
    Friend WithEvents TextBox_Adres As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_CV As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_CVSet As SolvaVan.Ctl_CVSet_ComboBox
    Friend WithEvents TextBox_Wartosc As System.Windows.Forms.NumericUpDown
End Class
