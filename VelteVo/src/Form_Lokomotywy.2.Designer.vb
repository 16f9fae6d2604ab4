Partial Class Form_Lokomotywy
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Lokomotywy))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListBox_Lokomotywy = New System.Windows.Forms.ListBox()
        Me.Button_Dodaj = New System.Windows.Forms.Button()
        Me.Button_Usun = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TrainTabs_Button = New System.Windows.Forms.Button()
        Me.TrainTab_ComboBox = New System.Windows.Forms.ComboBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.ComboBox_PredkoscMax = New System.Windows.Forms.ComboBox()
        Me.PictureBox = New System.Windows.Forms.PictureBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox_Adres = New System.Windows.Forms.NumericUpDown()
        Me.ComboBox_Skala = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ComboBox_Zdjecie_Tryb = New System.Windows.Forms.ComboBox()
        Me.CheckBox_Ukryta = New System.Windows.Forms.CheckBox()
        Me.Button_Wczytaj = New System.Windows.Forms.Button()
        Me.ComboBox_SystemyDCC = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.s_TextBox_Predkosc_Manewrowa = New System.Windows.Forms.NumericUpDown()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.s_Label28 = New System.Windows.Forms.Label()
        Me.s_Label27 = New System.Windows.Forms.Label()
        Me.s_Label26 = New System.Windows.Forms.Label()
        Me.s_Label25 = New System.Windows.Forms.Label()
        Me.s_Label20 = New System.Windows.Forms.Label()
        Me.s_Label19 = New System.Windows.Forms.Label()
        Me.s_TextBox_Predkosc_Maksymalna = New System.Windows.Forms.NumericUpDown()
        Me.s_Label29 = New System.Windows.Forms.Label()
        Me.s_TextBox_OdlegloscCzujki0 = New System.Windows.Forms.NumericUpDown()
        Me.s_Label24 = New System.Windows.Forms.Label()
        Me.s_TextBox_OdlegloscCzujki1 = New System.Windows.Forms.NumericUpDown()
        Me.s_Label23 = New System.Windows.Forms.Label()
        Me.s_TextBox_DlugoscPociagu = New System.Windows.Forms.NumericUpDown()
        Me.s_Label22 = New System.Windows.Forms.Label()
        Me.s_TextBox_Predkosc_Stop = New System.Windows.Forms.NumericUpDown()
        Me.s_Label21 = New System.Windows.Forms.Label()
        Me.s_TextBox_Predkosc_Normalna = New System.Windows.Forms.NumericUpDown()
        Me.s_Label18 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.CheckBox_F28 = New System.Windows.Forms.CheckBox()
        Me.TextBox_F28 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F28_OnOff = New System.Windows.Forms.CheckBox()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.CheckBox_F27 = New System.Windows.Forms.CheckBox()
        Me.TextBox_F27 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F27_OnOff = New System.Windows.Forms.CheckBox()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.CheckBox_F26 = New System.Windows.Forms.CheckBox()
        Me.TextBox_F26 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F26_OnOff = New System.Windows.Forms.CheckBox()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.CheckBox_F25 = New System.Windows.Forms.CheckBox()
        Me.TextBox_F25 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F25_OnOff = New System.Windows.Forms.CheckBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.CheckBox_F24 = New System.Windows.Forms.CheckBox()
        Me.TextBox_F24 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F24_OnOff = New System.Windows.Forms.CheckBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.CheckBox_F23 = New System.Windows.Forms.CheckBox()
        Me.TextBox_F23 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F23_OnOff = New System.Windows.Forms.CheckBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.CheckBox_F22 = New System.Windows.Forms.CheckBox()
        Me.TextBox_F22 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F22_OnOff = New System.Windows.Forms.CheckBox()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.CheckBox_F21 = New System.Windows.Forms.CheckBox()
        Me.TextBox_F21 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F21_OnOff = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F17 = New System.Windows.Forms.CheckBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.TextBox_F16 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F16 = New System.Windows.Forms.CheckBox()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.TextBox_F15 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F15 = New System.Windows.Forms.CheckBox()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.TextBox_F14 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F14 = New System.Windows.Forms.CheckBox()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.CheckBox_F19 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F13 = New System.Windows.Forms.CheckBox()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.TextBox_F19 = New System.Windows.Forms.TextBox()
        Me.TextBox_F13 = New System.Windows.Forms.TextBox()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.CheckBox_F20 = New System.Windows.Forms.CheckBox()
        Me.TextBox_F20 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F13_OnOff = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F14_OnOff = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F15_OnOff = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F16_OnOff = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F17_OnOff = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F18_OnOff = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F19_OnOff = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F20_OnOff = New System.Windows.Forms.CheckBox()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.TextBox_F18 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F18 = New System.Windows.Forms.CheckBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.TextBox_F17 = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.CheckBox_F12 = New System.Windows.Forms.CheckBox()
        Me.TextBox_F12 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F12_OnOff = New System.Windows.Forms.CheckBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.CheckBox_F11 = New System.Windows.Forms.CheckBox()
        Me.TextBox_F11 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F11_OnOff = New System.Windows.Forms.CheckBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.CheckBox_F10 = New System.Windows.Forms.CheckBox()
        Me.TextBox_F10 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F10_OnOff = New System.Windows.Forms.CheckBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.CheckBox_F9 = New System.Windows.Forms.CheckBox()
        Me.TextBox_F9 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F9_OnOff = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F5 = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBox_F4 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F4 = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBox_F3 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F3 = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox_F2 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F2 = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.CheckBox_F7 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F1 = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox_F7 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F0 = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox_F1 = New System.Windows.Forms.TextBox()
        Me.TextBox_F0 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.CheckBox_F8 = New System.Windows.Forms.CheckBox()
        Me.TextBox_F8 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F0_OnOff = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F1_OnOff = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F2_OnOff = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F3_OnOff = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F4_OnOff = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F5_OnOff = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F6_OnOff = New System.Windows.Forms.CheckBox()
        Me.CheckBox_F7_OnOff = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.CheckBox_F8_OnOff = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBox_F6 = New System.Windows.Forms.TextBox()
        Me.CheckBox_F6 = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBox_F5 = New System.Windows.Forms.TextBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.NotForBlock_CheckBox = New System.Windows.Forms.CheckBox()
        Me.SystemDCC_Address_TextBox = New System.Windows.Forms.TextBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Form_Lokomotywy_Groups = New Form_Lokomotywy_Groups()
        Me.GroupBox_PokazUI = New System.Windows.Forms.GroupBox()
        Me.CheckBox_PokazUI_Funkcje4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_PokazUI_Funkcje3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_PokazUI_Suwak = New System.Windows.Forms.CheckBox()
        Me.CheckBox_PokazUI_Funkcje2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_PokazUI_Funkcje = New System.Windows.Forms.CheckBox()
        Me.CheckBox_PokazUI_Zdjecie = New System.Windows.Forms.CheckBox()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.Oil_GroupBox = New System.Windows.Forms.GroupBox()
        Me.Oil_ColorCtrl = New CydaRioWin.Util_ColorCtrl()
        Me.Oil_Prefix_TextBox = New System.Windows.Forms.TextBox()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.Oil_Distance_TextBox = New System.Windows.Forms.TextBox()
        Me.Oil_Name_TextBox = New System.Windows.Forms.TextBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.Oil_Start_TextBox = New System.Windows.Forms.TextBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Oil_Consum_TextBox = New System.Windows.Forms.TextBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Oil_Show_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Water_GroupBox = New System.Windows.Forms.GroupBox()
        Me.Water_ColorCtrl = New CydaRioWin.Util_ColorCtrl()
        Me.Water_Prefix_TextBox = New System.Windows.Forms.TextBox()
        Me.Label91 = New System.Windows.Forms.Label()
        Me.Water_Distance_TextBox = New System.Windows.Forms.TextBox()
        Me.Water_Name_TextBox = New System.Windows.Forms.TextBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.Water_Start_TextBox = New System.Windows.Forms.TextBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Water_Consum_TextBox = New System.Windows.Forms.TextBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Water_Show_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Coal_GroupBox = New System.Windows.Forms.GroupBox()
        Me.Coal_ColorCtrl = New CydaRioWin.Util_ColorCtrl()
        Me.Coal_Prefix_TextBox = New System.Windows.Forms.TextBox()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.Coal_Name_TextBox = New System.Windows.Forms.TextBox()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.Coal_Distance_TextBox = New System.Windows.Forms.TextBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Coal_Start_TextBox = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Coal_Consum_TextBox = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Coal_Show_CheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Distance2_Reset_Button = New System.Windows.Forms.Button()
        Me.Distance2_TextBox = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Distance2_Show_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Distance2_Enable_CheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Distance_TextBox = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Distance_Show_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Distance_Enable_CheckBox = New System.Windows.Forms.CheckBox()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.Ctl_WFEventList1 = New SolvaVan.Ctl_WFEventList()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.ComboBox_CVSet = New SolvaVan.Ctl_CVSet_ComboBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ComboBox_Znaczenie = New System.Windows.Forms.ComboBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.CheckBox_Bit0 = New System.Windows.Forms.CheckBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.CheckBox_Bit1 = New System.Windows.Forms.CheckBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.CheckBox_Bit2 = New System.Windows.Forms.CheckBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.CheckBox_Bit3 = New System.Windows.Forms.CheckBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.CheckBox_Bit4 = New System.Windows.Forms.CheckBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.CheckBox_Bit5 = New System.Windows.Forms.CheckBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.CheckBox_Bit6 = New System.Windows.Forms.CheckBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.CheckBox_Bit7 = New System.Windows.Forms.CheckBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.TextBox_WartoscHex = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.TextBox_Wartosc = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.TextBox_Opis = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.TextBox_CV = New System.Windows.Forms.NumericUpDown()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TreeView = New SolvaVan.Ctl_CVTree()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Button_ProfilEdit = New System.Windows.Forms.Button()
        Me.Ctl_ProfilWykresy1 = New SolvaVan.Ctl_ProfilWykresy()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.TrueThrottle_Reset_Button = New System.Windows.Forms.Button()
        Me.TT_AccSpeed_NumericUpDown7 = New System.Windows.Forms.NumericUpDown()
        Me.TT_AccSpeed_NumericUpDown6 = New System.Windows.Forms.NumericUpDown()
        Me.TT_AccSpeed_NumericUpDown5 = New System.Windows.Forms.NumericUpDown()
        Me.TT_AccSpeed_NumericUpDown4 = New System.Windows.Forms.NumericUpDown()
        Me.TT_AccSpeed_NumericUpDown3 = New System.Windows.Forms.NumericUpDown()
        Me.TT_AccSpeed_NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.TT_AccSpeed_NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TT_AccSec_NumericUpDown7 = New System.Windows.Forms.NumericUpDown()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.TT_AccSec_NumericUpDown6 = New System.Windows.Forms.NumericUpDown()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.TT_AccSec_NumericUpDown5 = New System.Windows.Forms.NumericUpDown()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.TT_AccSec_NumericUpDown4 = New System.Windows.Forms.NumericUpDown()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.TT_AccSec_NumericUpDown3 = New System.Windows.Forms.NumericUpDown()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.TT_AccSec_NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.TT_AccSec_NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.TT_IsOn_CheckBox = New System.Windows.Forms.CheckBox()
        Me.TT_DescSec_NumericUpDown0 = New System.Windows.Forms.NumericUpDown()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.TT_DescSec_NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.TT_DescSec_NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.TT_DescSec_NumericUpDown3 = New System.Windows.Forms.NumericUpDown()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.TT_DescSec_NumericUpDown4 = New System.Windows.Forms.NumericUpDown()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TT_DescSec_NumericUpDown5 = New System.Windows.Forms.NumericUpDown()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TT_DescSec_NumericUpDown6 = New System.Windows.Forms.NumericUpDown()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TT_DescSec_NumericUpDown7 = New System.Windows.Forms.NumericUpDown()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape2 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_WDol = New System.Windows.Forms.Button()
        Me.Button_WGore = New System.Windows.Forms.Button()
        Me.Button_Pomoc = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_Adres, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage8.SuspendLayout()
        CType(Me.s_TextBox_Predkosc_Manewrowa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.s_TextBox_Predkosc_Maksymalna, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.s_TextBox_OdlegloscCzujki0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.s_TextBox_OdlegloscCzujki1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.s_TextBox_DlugoscPociagu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.s_TextBox_Predkosc_Stop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.s_TextBox_Predkosc_Normalna, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox_PokazUI.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.Oil_GroupBox.SuspendLayout()
        Me.Water_GroupBox.SuspendLayout()
        Me.Coal_GroupBox.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.TextBox_CV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        CType(Me.TT_AccSpeed_NumericUpDown7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_AccSpeed_NumericUpDown6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_AccSpeed_NumericUpDown5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_AccSpeed_NumericUpDown4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_AccSpeed_NumericUpDown3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_AccSpeed_NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_AccSpeed_NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_AccSec_NumericUpDown7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_AccSec_NumericUpDown6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_AccSec_NumericUpDown5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_AccSec_NumericUpDown4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_AccSec_NumericUpDown3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_AccSec_NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_AccSec_NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_DescSec_NumericUpDown0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_DescSec_NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_DescSec_NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_DescSec_NumericUpDown3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_DescSec_NumericUpDown4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_DescSec_NumericUpDown5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_DescSec_NumericUpDown6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TT_DescSec_NumericUpDown7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ListBox_Lokomotywy
        '
        resources.ApplyResources(Me.ListBox_Lokomotywy, "ListBox_Lokomotywy")
        Me.ListBox_Lokomotywy.Name = "ListBox_Lokomotywy"
        '
        'Button_Dodaj
        '
        resources.ApplyResources(Me.Button_Dodaj, "Button_Dodaj")
        Me.Button_Dodaj.Name = "Button_Dodaj"
        '
        'Button_Usun
        '
        resources.ApplyResources(Me.Button_Usun, "Button_Usun")
        Me.Button_Usun.Name = "Button_Usun"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.TabControl1)
        Me.Panel1.Name = "Panel1"
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage9)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Controls.Add(Me.TrainTabs_Button)
        Me.TabPage1.Controls.Add(Me.TrainTab_ComboBox)
        Me.TabPage1.Controls.Add(Me.Label61)
        Me.TabPage1.Controls.Add(Me.ComboBox_PredkoscMax)
        Me.TabPage1.Controls.Add(Me.PictureBox)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.TextBox_Nazwa)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.TextBox_Adres)
        Me.TabPage1.Controls.Add(Me.ComboBox_Skala)
        Me.TabPage1.Controls.Add(Me.Label17)
        Me.TabPage1.Controls.Add(Me.ComboBox_Zdjecie_Tryb)
        Me.TabPage1.Controls.Add(Me.CheckBox_Ukryta)
        Me.TabPage1.Controls.Add(Me.Button_Wczytaj)
        Me.TabPage1.Controls.Add(Me.ComboBox_SystemyDCC)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TrainTabs_Button
        '
        resources.ApplyResources(Me.TrainTabs_Button, "TrainTabs_Button")
        Me.TrainTabs_Button.Name = "TrainTabs_Button"
        Me.TrainTabs_Button.UseVisualStyleBackColor = True
        '
        'TrainTab_ComboBox
        '
        resources.ApplyResources(Me.TrainTab_ComboBox, "TrainTab_ComboBox")
        Me.TrainTab_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TrainTab_ComboBox.Name = "TrainTab_ComboBox"
        '
        'Label61
        '
        resources.ApplyResources(Me.Label61, "Label61")
        Me.Label61.Name = "Label61"
        '
        'ComboBox_PredkoscMax
        '
        resources.ApplyResources(Me.ComboBox_PredkoscMax, "ComboBox_PredkoscMax")
        Me.ComboBox_PredkoscMax.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_PredkoscMax.Items.AddRange(New Object() {resources.GetString("ComboBox_PredkoscMax.Items"), resources.GetString("ComboBox_PredkoscMax.Items1"), resources.GetString("ComboBox_PredkoscMax.Items2"), resources.GetString("ComboBox_PredkoscMax.Items3")})
        Me.ComboBox_PredkoscMax.Name = "ComboBox_PredkoscMax"
        '
        'PictureBox
        '
        resources.ApplyResources(Me.PictureBox, "PictureBox")
        Me.PictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox.Name = "PictureBox"
        Me.PictureBox.TabStop = False
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'TextBox_Nazwa
        '
        resources.ApplyResources(Me.TextBox_Nazwa, "TextBox_Nazwa")
        Me.TextBox_Nazwa.Name = "TextBox_Nazwa"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TextBox_Adres
        '
        resources.ApplyResources(Me.TextBox_Adres, "TextBox_Adres")
        Me.TextBox_Adres.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.TextBox_Adres.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TextBox_Adres.Name = "TextBox_Adres"
        Me.TextBox_Adres.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ComboBox_Skala
        '
        resources.ApplyResources(Me.ComboBox_Skala, "ComboBox_Skala")
        Me.ComboBox_Skala.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Skala.Name = "ComboBox_Skala"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'ComboBox_Zdjecie_Tryb
        '
        resources.ApplyResources(Me.ComboBox_Zdjecie_Tryb, "ComboBox_Zdjecie_Tryb")
        Me.ComboBox_Zdjecie_Tryb.Items.AddRange(New Object() {resources.GetString("ComboBox_Zdjecie_Tryb.Items"), resources.GetString("ComboBox_Zdjecie_Tryb.Items1")})
        Me.ComboBox_Zdjecie_Tryb.Name = "ComboBox_Zdjecie_Tryb"
        '
        'CheckBox_Ukryta
        '
        resources.ApplyResources(Me.CheckBox_Ukryta, "CheckBox_Ukryta")
        Me.CheckBox_Ukryta.Name = "CheckBox_Ukryta"
        '
        'Button_Wczytaj
        '
        resources.ApplyResources(Me.Button_Wczytaj, "Button_Wczytaj")
        Me.Button_Wczytaj.Name = "Button_Wczytaj"
        '
        'ComboBox_SystemyDCC
        '
        resources.ApplyResources(Me.ComboBox_SystemyDCC, "ComboBox_SystemyDCC")
        Me.ComboBox_SystemyDCC.Name = "ComboBox_SystemyDCC"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'TabPage8
        '
        resources.ApplyResources(Me.TabPage8, "TabPage8")
        Me.TabPage8.Controls.Add(Me.Label18)
        Me.TabPage8.Controls.Add(Me.s_TextBox_Predkosc_Manewrowa)
        Me.TabPage8.Controls.Add(Me.Label19)
        Me.TabPage8.Controls.Add(Me.s_Label28)
        Me.TabPage8.Controls.Add(Me.s_Label27)
        Me.TabPage8.Controls.Add(Me.s_Label26)
        Me.TabPage8.Controls.Add(Me.s_Label25)
        Me.TabPage8.Controls.Add(Me.s_Label20)
        Me.TabPage8.Controls.Add(Me.s_Label19)
        Me.TabPage8.Controls.Add(Me.s_TextBox_Predkosc_Maksymalna)
        Me.TabPage8.Controls.Add(Me.s_Label29)
        Me.TabPage8.Controls.Add(Me.s_TextBox_OdlegloscCzujki0)
        Me.TabPage8.Controls.Add(Me.s_Label24)
        Me.TabPage8.Controls.Add(Me.s_TextBox_OdlegloscCzujki1)
        Me.TabPage8.Controls.Add(Me.s_Label23)
        Me.TabPage8.Controls.Add(Me.s_TextBox_DlugoscPociagu)
        Me.TabPage8.Controls.Add(Me.s_Label22)
        Me.TabPage8.Controls.Add(Me.s_TextBox_Predkosc_Stop)
        Me.TabPage8.Controls.Add(Me.s_Label21)
        Me.TabPage8.Controls.Add(Me.s_TextBox_Predkosc_Normalna)
        Me.TabPage8.Controls.Add(Me.s_Label18)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        's_TextBox_Predkosc_Manewrowa
        '
        resources.ApplyResources(Me.s_TextBox_Predkosc_Manewrowa, "s_TextBox_Predkosc_Manewrowa")
        Me.s_TextBox_Predkosc_Manewrowa.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.s_TextBox_Predkosc_Manewrowa.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.s_TextBox_Predkosc_Manewrowa.Name = "s_TextBox_Predkosc_Manewrowa"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        's_Label28
        '
        resources.ApplyResources(Me.s_Label28, "s_Label28")
        Me.s_Label28.Name = "s_Label28"
        '
        's_Label27
        '
        resources.ApplyResources(Me.s_Label27, "s_Label27")
        Me.s_Label27.Name = "s_Label27"
        '
        's_Label26
        '
        resources.ApplyResources(Me.s_Label26, "s_Label26")
        Me.s_Label26.Name = "s_Label26"
        '
        's_Label25
        '
        resources.ApplyResources(Me.s_Label25, "s_Label25")
        Me.s_Label25.Name = "s_Label25"
        '
        's_Label20
        '
        resources.ApplyResources(Me.s_Label20, "s_Label20")
        Me.s_Label20.Name = "s_Label20"
        '
        's_Label19
        '
        resources.ApplyResources(Me.s_Label19, "s_Label19")
        Me.s_Label19.Name = "s_Label19"
        '
        's_TextBox_Predkosc_Maksymalna
        '
        resources.ApplyResources(Me.s_TextBox_Predkosc_Maksymalna, "s_TextBox_Predkosc_Maksymalna")
        Me.s_TextBox_Predkosc_Maksymalna.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.s_TextBox_Predkosc_Maksymalna.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.s_TextBox_Predkosc_Maksymalna.Name = "s_TextBox_Predkosc_Maksymalna"
        '
        's_Label29
        '
        resources.ApplyResources(Me.s_Label29, "s_Label29")
        Me.s_Label29.Name = "s_Label29"
        '
        's_TextBox_OdlegloscCzujki0
        '
        resources.ApplyResources(Me.s_TextBox_OdlegloscCzujki0, "s_TextBox_OdlegloscCzujki0")
        Me.s_TextBox_OdlegloscCzujki0.DecimalPlaces = 1
        Me.s_TextBox_OdlegloscCzujki0.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.s_TextBox_OdlegloscCzujki0.Name = "s_TextBox_OdlegloscCzujki0"
        '
        's_Label24
        '
        resources.ApplyResources(Me.s_Label24, "s_Label24")
        Me.s_Label24.Name = "s_Label24"
        '
        's_TextBox_OdlegloscCzujki1
        '
        resources.ApplyResources(Me.s_TextBox_OdlegloscCzujki1, "s_TextBox_OdlegloscCzujki1")
        Me.s_TextBox_OdlegloscCzujki1.DecimalPlaces = 1
        Me.s_TextBox_OdlegloscCzujki1.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.s_TextBox_OdlegloscCzujki1.Name = "s_TextBox_OdlegloscCzujki1"
        '
        's_Label23
        '
        resources.ApplyResources(Me.s_Label23, "s_Label23")
        Me.s_Label23.Name = "s_Label23"
        '
        's_TextBox_DlugoscPociagu
        '
        resources.ApplyResources(Me.s_TextBox_DlugoscPociagu, "s_TextBox_DlugoscPociagu")
        Me.s_TextBox_DlugoscPociagu.DecimalPlaces = 1
        Me.s_TextBox_DlugoscPociagu.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.s_TextBox_DlugoscPociagu.Name = "s_TextBox_DlugoscPociagu"
        '
        's_Label22
        '
        resources.ApplyResources(Me.s_Label22, "s_Label22")
        Me.s_Label22.Name = "s_Label22"
        '
        's_TextBox_Predkosc_Stop
        '
        resources.ApplyResources(Me.s_TextBox_Predkosc_Stop, "s_TextBox_Predkosc_Stop")
        Me.s_TextBox_Predkosc_Stop.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.s_TextBox_Predkosc_Stop.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.s_TextBox_Predkosc_Stop.Name = "s_TextBox_Predkosc_Stop"
        '
        's_Label21
        '
        resources.ApplyResources(Me.s_Label21, "s_Label21")
        Me.s_Label21.Name = "s_Label21"
        '
        's_TextBox_Predkosc_Normalna
        '
        resources.ApplyResources(Me.s_TextBox_Predkosc_Normalna, "s_TextBox_Predkosc_Normalna")
        Me.s_TextBox_Predkosc_Normalna.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.s_TextBox_Predkosc_Normalna.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.s_TextBox_Predkosc_Normalna.Name = "s_TextBox_Predkosc_Normalna"
        '
        's_Label18
        '
        resources.ApplyResources(Me.s_Label18, "s_Label18")
        Me.s_Label18.Name = "s_Label18"
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Controls.Add(Me.Label88)
        Me.TabPage2.Controls.Add(Me.CheckBox_F28)
        Me.TabPage2.Controls.Add(Me.TextBox_F28)
        Me.TabPage2.Controls.Add(Me.CheckBox_F28_OnOff)
        Me.TabPage2.Controls.Add(Me.Label87)
        Me.TabPage2.Controls.Add(Me.CheckBox_F27)
        Me.TabPage2.Controls.Add(Me.TextBox_F27)
        Me.TabPage2.Controls.Add(Me.CheckBox_F27_OnOff)
        Me.TabPage2.Controls.Add(Me.Label86)
        Me.TabPage2.Controls.Add(Me.CheckBox_F26)
        Me.TabPage2.Controls.Add(Me.TextBox_F26)
        Me.TabPage2.Controls.Add(Me.CheckBox_F26_OnOff)
        Me.TabPage2.Controls.Add(Me.Label85)
        Me.TabPage2.Controls.Add(Me.CheckBox_F25)
        Me.TabPage2.Controls.Add(Me.TextBox_F25)
        Me.TabPage2.Controls.Add(Me.CheckBox_F25_OnOff)
        Me.TabPage2.Controls.Add(Me.Label73)
        Me.TabPage2.Controls.Add(Me.CheckBox_F24)
        Me.TabPage2.Controls.Add(Me.TextBox_F24)
        Me.TabPage2.Controls.Add(Me.CheckBox_F24_OnOff)
        Me.TabPage2.Controls.Add(Me.Label74)
        Me.TabPage2.Controls.Add(Me.CheckBox_F23)
        Me.TabPage2.Controls.Add(Me.TextBox_F23)
        Me.TabPage2.Controls.Add(Me.CheckBox_F23_OnOff)
        Me.TabPage2.Controls.Add(Me.Label75)
        Me.TabPage2.Controls.Add(Me.CheckBox_F22)
        Me.TabPage2.Controls.Add(Me.TextBox_F22)
        Me.TabPage2.Controls.Add(Me.CheckBox_F22_OnOff)
        Me.TabPage2.Controls.Add(Me.Label76)
        Me.TabPage2.Controls.Add(Me.CheckBox_F21)
        Me.TabPage2.Controls.Add(Me.TextBox_F21)
        Me.TabPage2.Controls.Add(Me.CheckBox_F21_OnOff)
        Me.TabPage2.Controls.Add(Me.CheckBox_F17)
        Me.TabPage2.Controls.Add(Me.Label77)
        Me.TabPage2.Controls.Add(Me.TextBox_F16)
        Me.TabPage2.Controls.Add(Me.CheckBox_F16)
        Me.TabPage2.Controls.Add(Me.Label78)
        Me.TabPage2.Controls.Add(Me.TextBox_F15)
        Me.TabPage2.Controls.Add(Me.CheckBox_F15)
        Me.TabPage2.Controls.Add(Me.Label79)
        Me.TabPage2.Controls.Add(Me.TextBox_F14)
        Me.TabPage2.Controls.Add(Me.CheckBox_F14)
        Me.TabPage2.Controls.Add(Me.Label80)
        Me.TabPage2.Controls.Add(Me.CheckBox_F19)
        Me.TabPage2.Controls.Add(Me.CheckBox_F13)
        Me.TabPage2.Controls.Add(Me.Label81)
        Me.TabPage2.Controls.Add(Me.TextBox_F19)
        Me.TabPage2.Controls.Add(Me.TextBox_F13)
        Me.TabPage2.Controls.Add(Me.Label82)
        Me.TabPage2.Controls.Add(Me.CheckBox_F20)
        Me.TabPage2.Controls.Add(Me.TextBox_F20)
        Me.TabPage2.Controls.Add(Me.CheckBox_F13_OnOff)
        Me.TabPage2.Controls.Add(Me.CheckBox_F14_OnOff)
        Me.TabPage2.Controls.Add(Me.CheckBox_F15_OnOff)
        Me.TabPage2.Controls.Add(Me.CheckBox_F16_OnOff)
        Me.TabPage2.Controls.Add(Me.CheckBox_F17_OnOff)
        Me.TabPage2.Controls.Add(Me.CheckBox_F18_OnOff)
        Me.TabPage2.Controls.Add(Me.CheckBox_F19_OnOff)
        Me.TabPage2.Controls.Add(Me.CheckBox_F20_OnOff)
        Me.TabPage2.Controls.Add(Me.Label83)
        Me.TabPage2.Controls.Add(Me.TextBox_F18)
        Me.TabPage2.Controls.Add(Me.CheckBox_F18)
        Me.TabPage2.Controls.Add(Me.Label84)
        Me.TabPage2.Controls.Add(Me.TextBox_F17)
        Me.TabPage2.Controls.Add(Me.Label33)
        Me.TabPage2.Controls.Add(Me.CheckBox_F12)
        Me.TabPage2.Controls.Add(Me.TextBox_F12)
        Me.TabPage2.Controls.Add(Me.CheckBox_F12_OnOff)
        Me.TabPage2.Controls.Add(Me.Label32)
        Me.TabPage2.Controls.Add(Me.CheckBox_F11)
        Me.TabPage2.Controls.Add(Me.TextBox_F11)
        Me.TabPage2.Controls.Add(Me.CheckBox_F11_OnOff)
        Me.TabPage2.Controls.Add(Me.Label31)
        Me.TabPage2.Controls.Add(Me.CheckBox_F10)
        Me.TabPage2.Controls.Add(Me.TextBox_F10)
        Me.TabPage2.Controls.Add(Me.CheckBox_F10_OnOff)
        Me.TabPage2.Controls.Add(Me.Label30)
        Me.TabPage2.Controls.Add(Me.CheckBox_F9)
        Me.TabPage2.Controls.Add(Me.TextBox_F9)
        Me.TabPage2.Controls.Add(Me.CheckBox_F9_OnOff)
        Me.TabPage2.Controls.Add(Me.CheckBox_F5)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.TextBox_F4)
        Me.TabPage2.Controls.Add(Me.CheckBox_F4)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.TextBox_F3)
        Me.TabPage2.Controls.Add(Me.CheckBox_F3)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.TextBox_F2)
        Me.TabPage2.Controls.Add(Me.CheckBox_F2)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.CheckBox_F7)
        Me.TabPage2.Controls.Add(Me.CheckBox_F1)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.TextBox_F7)
        Me.TabPage2.Controls.Add(Me.CheckBox_F0)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.TextBox_F1)
        Me.TabPage2.Controls.Add(Me.TextBox_F0)
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.CheckBox_F8)
        Me.TabPage2.Controls.Add(Me.TextBox_F8)
        Me.TabPage2.Controls.Add(Me.CheckBox_F0_OnOff)
        Me.TabPage2.Controls.Add(Me.CheckBox_F1_OnOff)
        Me.TabPage2.Controls.Add(Me.CheckBox_F2_OnOff)
        Me.TabPage2.Controls.Add(Me.CheckBox_F3_OnOff)
        Me.TabPage2.Controls.Add(Me.CheckBox_F4_OnOff)
        Me.TabPage2.Controls.Add(Me.CheckBox_F5_OnOff)
        Me.TabPage2.Controls.Add(Me.CheckBox_F6_OnOff)
        Me.TabPage2.Controls.Add(Me.CheckBox_F7_OnOff)
        Me.TabPage2.Controls.Add(Me.Label16)
        Me.TabPage2.Controls.Add(Me.CheckBox_F8_OnOff)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.TextBox_F6)
        Me.TabPage2.Controls.Add(Me.CheckBox_F6)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.TextBox_F5)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label88
        '
        resources.ApplyResources(Me.Label88, "Label88")
        Me.Label88.Name = "Label88"
        '
        'CheckBox_F28
        '
        resources.ApplyResources(Me.CheckBox_F28, "CheckBox_F28")
        Me.CheckBox_F28.Name = "CheckBox_F28"
        '
        'TextBox_F28
        '
        resources.ApplyResources(Me.TextBox_F28, "TextBox_F28")
        Me.TextBox_F28.Name = "TextBox_F28"
        '
        'CheckBox_F28_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F28_OnOff, "CheckBox_F28_OnOff")
        Me.CheckBox_F28_OnOff.Name = "CheckBox_F28_OnOff"
        '
        'Label87
        '
        resources.ApplyResources(Me.Label87, "Label87")
        Me.Label87.Name = "Label87"
        '
        'CheckBox_F27
        '
        resources.ApplyResources(Me.CheckBox_F27, "CheckBox_F27")
        Me.CheckBox_F27.Name = "CheckBox_F27"
        '
        'TextBox_F27
        '
        resources.ApplyResources(Me.TextBox_F27, "TextBox_F27")
        Me.TextBox_F27.Name = "TextBox_F27"
        '
        'CheckBox_F27_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F27_OnOff, "CheckBox_F27_OnOff")
        Me.CheckBox_F27_OnOff.Name = "CheckBox_F27_OnOff"
        '
        'Label86
        '
        resources.ApplyResources(Me.Label86, "Label86")
        Me.Label86.Name = "Label86"
        '
        'CheckBox_F26
        '
        resources.ApplyResources(Me.CheckBox_F26, "CheckBox_F26")
        Me.CheckBox_F26.Name = "CheckBox_F26"
        '
        'TextBox_F26
        '
        resources.ApplyResources(Me.TextBox_F26, "TextBox_F26")
        Me.TextBox_F26.Name = "TextBox_F26"
        '
        'CheckBox_F26_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F26_OnOff, "CheckBox_F26_OnOff")
        Me.CheckBox_F26_OnOff.Name = "CheckBox_F26_OnOff"
        '
        'Label85
        '
        resources.ApplyResources(Me.Label85, "Label85")
        Me.Label85.Name = "Label85"
        '
        'CheckBox_F25
        '
        resources.ApplyResources(Me.CheckBox_F25, "CheckBox_F25")
        Me.CheckBox_F25.Name = "CheckBox_F25"
        '
        'TextBox_F25
        '
        resources.ApplyResources(Me.TextBox_F25, "TextBox_F25")
        Me.TextBox_F25.Name = "TextBox_F25"
        '
        'CheckBox_F25_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F25_OnOff, "CheckBox_F25_OnOff")
        Me.CheckBox_F25_OnOff.Name = "CheckBox_F25_OnOff"
        '
        'Label73
        '
        resources.ApplyResources(Me.Label73, "Label73")
        Me.Label73.Name = "Label73"
        '
        'CheckBox_F24
        '
        resources.ApplyResources(Me.CheckBox_F24, "CheckBox_F24")
        Me.CheckBox_F24.Name = "CheckBox_F24"
        '
        'TextBox_F24
        '
        resources.ApplyResources(Me.TextBox_F24, "TextBox_F24")
        Me.TextBox_F24.Name = "TextBox_F24"
        '
        'CheckBox_F24_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F24_OnOff, "CheckBox_F24_OnOff")
        Me.CheckBox_F24_OnOff.Name = "CheckBox_F24_OnOff"
        '
        'Label74
        '
        resources.ApplyResources(Me.Label74, "Label74")
        Me.Label74.Name = "Label74"
        '
        'CheckBox_F23
        '
        resources.ApplyResources(Me.CheckBox_F23, "CheckBox_F23")
        Me.CheckBox_F23.Name = "CheckBox_F23"
        '
        'TextBox_F23
        '
        resources.ApplyResources(Me.TextBox_F23, "TextBox_F23")
        Me.TextBox_F23.Name = "TextBox_F23"
        '
        'CheckBox_F23_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F23_OnOff, "CheckBox_F23_OnOff")
        Me.CheckBox_F23_OnOff.Name = "CheckBox_F23_OnOff"
        '
        'Label75
        '
        resources.ApplyResources(Me.Label75, "Label75")
        Me.Label75.Name = "Label75"
        '
        'CheckBox_F22
        '
        resources.ApplyResources(Me.CheckBox_F22, "CheckBox_F22")
        Me.CheckBox_F22.Name = "CheckBox_F22"
        '
        'TextBox_F22
        '
        resources.ApplyResources(Me.TextBox_F22, "TextBox_F22")
        Me.TextBox_F22.Name = "TextBox_F22"
        '
        'CheckBox_F22_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F22_OnOff, "CheckBox_F22_OnOff")
        Me.CheckBox_F22_OnOff.Name = "CheckBox_F22_OnOff"
        '
        'Label76
        '
        resources.ApplyResources(Me.Label76, "Label76")
        Me.Label76.Name = "Label76"
        '
        'CheckBox_F21
        '
        resources.ApplyResources(Me.CheckBox_F21, "CheckBox_F21")
        Me.CheckBox_F21.Name = "CheckBox_F21"
        '
        'TextBox_F21
        '
        resources.ApplyResources(Me.TextBox_F21, "TextBox_F21")
        Me.TextBox_F21.Name = "TextBox_F21"
        '
        'CheckBox_F21_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F21_OnOff, "CheckBox_F21_OnOff")
        Me.CheckBox_F21_OnOff.Name = "CheckBox_F21_OnOff"
        '
        'CheckBox_F17
        '
        resources.ApplyResources(Me.CheckBox_F17, "CheckBox_F17")
        Me.CheckBox_F17.Name = "CheckBox_F17"
        '
        'Label77
        '
        resources.ApplyResources(Me.Label77, "Label77")
        Me.Label77.Name = "Label77"
        '
        'TextBox_F16
        '
        resources.ApplyResources(Me.TextBox_F16, "TextBox_F16")
        Me.TextBox_F16.Name = "TextBox_F16"
        '
        'CheckBox_F16
        '
        resources.ApplyResources(Me.CheckBox_F16, "CheckBox_F16")
        Me.CheckBox_F16.Name = "CheckBox_F16"
        '
        'Label78
        '
        resources.ApplyResources(Me.Label78, "Label78")
        Me.Label78.Name = "Label78"
        '
        'TextBox_F15
        '
        resources.ApplyResources(Me.TextBox_F15, "TextBox_F15")
        Me.TextBox_F15.Name = "TextBox_F15"
        '
        'CheckBox_F15
        '
        resources.ApplyResources(Me.CheckBox_F15, "CheckBox_F15")
        Me.CheckBox_F15.Name = "CheckBox_F15"
        '
        'Label79
        '
        resources.ApplyResources(Me.Label79, "Label79")
        Me.Label79.Name = "Label79"
        '
        'TextBox_F14
        '
        resources.ApplyResources(Me.TextBox_F14, "TextBox_F14")
        Me.TextBox_F14.Name = "TextBox_F14"
        '
        'CheckBox_F14
        '
        resources.ApplyResources(Me.CheckBox_F14, "CheckBox_F14")
        Me.CheckBox_F14.Name = "CheckBox_F14"
        '
        'Label80
        '
        resources.ApplyResources(Me.Label80, "Label80")
        Me.Label80.Name = "Label80"
        '
        'CheckBox_F19
        '
        resources.ApplyResources(Me.CheckBox_F19, "CheckBox_F19")
        Me.CheckBox_F19.Name = "CheckBox_F19"
        '
        'CheckBox_F13
        '
        resources.ApplyResources(Me.CheckBox_F13, "CheckBox_F13")
        Me.CheckBox_F13.Name = "CheckBox_F13"
        '
        'Label81
        '
        resources.ApplyResources(Me.Label81, "Label81")
        Me.Label81.Name = "Label81"
        '
        'TextBox_F19
        '
        resources.ApplyResources(Me.TextBox_F19, "TextBox_F19")
        Me.TextBox_F19.Name = "TextBox_F19"
        '
        'TextBox_F13
        '
        resources.ApplyResources(Me.TextBox_F13, "TextBox_F13")
        Me.TextBox_F13.Name = "TextBox_F13"
        '
        'Label82
        '
        resources.ApplyResources(Me.Label82, "Label82")
        Me.Label82.Name = "Label82"
        '
        'CheckBox_F20
        '
        resources.ApplyResources(Me.CheckBox_F20, "CheckBox_F20")
        Me.CheckBox_F20.Name = "CheckBox_F20"
        '
        'TextBox_F20
        '
        resources.ApplyResources(Me.TextBox_F20, "TextBox_F20")
        Me.TextBox_F20.Name = "TextBox_F20"
        '
        'CheckBox_F13_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F13_OnOff, "CheckBox_F13_OnOff")
        Me.CheckBox_F13_OnOff.Name = "CheckBox_F13_OnOff"
        '
        'CheckBox_F14_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F14_OnOff, "CheckBox_F14_OnOff")
        Me.CheckBox_F14_OnOff.Name = "CheckBox_F14_OnOff"
        '
        'CheckBox_F15_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F15_OnOff, "CheckBox_F15_OnOff")
        Me.CheckBox_F15_OnOff.Name = "CheckBox_F15_OnOff"
        '
        'CheckBox_F16_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F16_OnOff, "CheckBox_F16_OnOff")
        Me.CheckBox_F16_OnOff.Name = "CheckBox_F16_OnOff"
        '
        'CheckBox_F17_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F17_OnOff, "CheckBox_F17_OnOff")
        Me.CheckBox_F17_OnOff.Name = "CheckBox_F17_OnOff"
        '
        'CheckBox_F18_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F18_OnOff, "CheckBox_F18_OnOff")
        Me.CheckBox_F18_OnOff.Name = "CheckBox_F18_OnOff"
        '
        'CheckBox_F19_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F19_OnOff, "CheckBox_F19_OnOff")
        Me.CheckBox_F19_OnOff.Name = "CheckBox_F19_OnOff"
        '
        'CheckBox_F20_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F20_OnOff, "CheckBox_F20_OnOff")
        Me.CheckBox_F20_OnOff.Name = "CheckBox_F20_OnOff"
        '
        'Label83
        '
        resources.ApplyResources(Me.Label83, "Label83")
        Me.Label83.Name = "Label83"
        '
        'TextBox_F18
        '
        resources.ApplyResources(Me.TextBox_F18, "TextBox_F18")
        Me.TextBox_F18.Name = "TextBox_F18"
        '
        'CheckBox_F18
        '
        resources.ApplyResources(Me.CheckBox_F18, "CheckBox_F18")
        Me.CheckBox_F18.Name = "CheckBox_F18"
        '
        'Label84
        '
        resources.ApplyResources(Me.Label84, "Label84")
        Me.Label84.Name = "Label84"
        '
        'TextBox_F17
        '
        resources.ApplyResources(Me.TextBox_F17, "TextBox_F17")
        Me.TextBox_F17.Name = "TextBox_F17"
        '
        'Label33
        '
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.Name = "Label33"
        '
        'CheckBox_F12
        '
        resources.ApplyResources(Me.CheckBox_F12, "CheckBox_F12")
        Me.CheckBox_F12.Name = "CheckBox_F12"
        '
        'TextBox_F12
        '
        resources.ApplyResources(Me.TextBox_F12, "TextBox_F12")
        Me.TextBox_F12.Name = "TextBox_F12"
        '
        'CheckBox_F12_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F12_OnOff, "CheckBox_F12_OnOff")
        Me.CheckBox_F12_OnOff.Name = "CheckBox_F12_OnOff"
        '
        'Label32
        '
        resources.ApplyResources(Me.Label32, "Label32")
        Me.Label32.Name = "Label32"
        '
        'CheckBox_F11
        '
        resources.ApplyResources(Me.CheckBox_F11, "CheckBox_F11")
        Me.CheckBox_F11.Name = "CheckBox_F11"
        '
        'TextBox_F11
        '
        resources.ApplyResources(Me.TextBox_F11, "TextBox_F11")
        Me.TextBox_F11.Name = "TextBox_F11"
        '
        'CheckBox_F11_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F11_OnOff, "CheckBox_F11_OnOff")
        Me.CheckBox_F11_OnOff.Name = "CheckBox_F11_OnOff"
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.Name = "Label31"
        '
        'CheckBox_F10
        '
        resources.ApplyResources(Me.CheckBox_F10, "CheckBox_F10")
        Me.CheckBox_F10.Name = "CheckBox_F10"
        '
        'TextBox_F10
        '
        resources.ApplyResources(Me.TextBox_F10, "TextBox_F10")
        Me.TextBox_F10.Name = "TextBox_F10"
        '
        'CheckBox_F10_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F10_OnOff, "CheckBox_F10_OnOff")
        Me.CheckBox_F10_OnOff.Name = "CheckBox_F10_OnOff"
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        '
        'CheckBox_F9
        '
        resources.ApplyResources(Me.CheckBox_F9, "CheckBox_F9")
        Me.CheckBox_F9.Name = "CheckBox_F9"
        '
        'TextBox_F9
        '
        resources.ApplyResources(Me.TextBox_F9, "TextBox_F9")
        Me.TextBox_F9.Name = "TextBox_F9"
        '
        'CheckBox_F9_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F9_OnOff, "CheckBox_F9_OnOff")
        Me.CheckBox_F9_OnOff.Name = "CheckBox_F9_OnOff"
        '
        'CheckBox_F5
        '
        resources.ApplyResources(Me.CheckBox_F5, "CheckBox_F5")
        Me.CheckBox_F5.Name = "CheckBox_F5"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'TextBox_F4
        '
        resources.ApplyResources(Me.TextBox_F4, "TextBox_F4")
        Me.TextBox_F4.Name = "TextBox_F4"
        '
        'CheckBox_F4
        '
        resources.ApplyResources(Me.CheckBox_F4, "CheckBox_F4")
        Me.CheckBox_F4.Name = "CheckBox_F4"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'TextBox_F3
        '
        resources.ApplyResources(Me.TextBox_F3, "TextBox_F3")
        Me.TextBox_F3.Name = "TextBox_F3"
        '
        'CheckBox_F3
        '
        resources.ApplyResources(Me.CheckBox_F3, "CheckBox_F3")
        Me.CheckBox_F3.Name = "CheckBox_F3"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'TextBox_F2
        '
        resources.ApplyResources(Me.TextBox_F2, "TextBox_F2")
        Me.TextBox_F2.Name = "TextBox_F2"
        '
        'CheckBox_F2
        '
        resources.ApplyResources(Me.CheckBox_F2, "CheckBox_F2")
        Me.CheckBox_F2.Name = "CheckBox_F2"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'CheckBox_F7
        '
        resources.ApplyResources(Me.CheckBox_F7, "CheckBox_F7")
        Me.CheckBox_F7.Name = "CheckBox_F7"
        '
        'CheckBox_F1
        '
        resources.ApplyResources(Me.CheckBox_F1, "CheckBox_F1")
        Me.CheckBox_F1.Name = "CheckBox_F1"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'TextBox_F7
        '
        resources.ApplyResources(Me.TextBox_F7, "TextBox_F7")
        Me.TextBox_F7.Name = "TextBox_F7"
        '
        'CheckBox_F0
        '
        resources.ApplyResources(Me.CheckBox_F0, "CheckBox_F0")
        Me.CheckBox_F0.Name = "CheckBox_F0"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'TextBox_F1
        '
        resources.ApplyResources(Me.TextBox_F1, "TextBox_F1")
        Me.TextBox_F1.Name = "TextBox_F1"
        '
        'TextBox_F0
        '
        resources.ApplyResources(Me.TextBox_F0, "TextBox_F0")
        Me.TextBox_F0.Name = "TextBox_F0"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'CheckBox_F8
        '
        resources.ApplyResources(Me.CheckBox_F8, "CheckBox_F8")
        Me.CheckBox_F8.Name = "CheckBox_F8"
        '
        'TextBox_F8
        '
        resources.ApplyResources(Me.TextBox_F8, "TextBox_F8")
        Me.TextBox_F8.Name = "TextBox_F8"
        '
        'CheckBox_F0_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F0_OnOff, "CheckBox_F0_OnOff")
        Me.CheckBox_F0_OnOff.Name = "CheckBox_F0_OnOff"
        '
        'CheckBox_F1_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F1_OnOff, "CheckBox_F1_OnOff")
        Me.CheckBox_F1_OnOff.Name = "CheckBox_F1_OnOff"
        '
        'CheckBox_F2_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F2_OnOff, "CheckBox_F2_OnOff")
        Me.CheckBox_F2_OnOff.Name = "CheckBox_F2_OnOff"
        '
        'CheckBox_F3_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F3_OnOff, "CheckBox_F3_OnOff")
        Me.CheckBox_F3_OnOff.Name = "CheckBox_F3_OnOff"
        '
        'CheckBox_F4_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F4_OnOff, "CheckBox_F4_OnOff")
        Me.CheckBox_F4_OnOff.Name = "CheckBox_F4_OnOff"
        '
        'CheckBox_F5_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F5_OnOff, "CheckBox_F5_OnOff")
        Me.CheckBox_F5_OnOff.Name = "CheckBox_F5_OnOff"
        '
        'CheckBox_F6_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F6_OnOff, "CheckBox_F6_OnOff")
        Me.CheckBox_F6_OnOff.Name = "CheckBox_F6_OnOff"
        '
        'CheckBox_F7_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F7_OnOff, "CheckBox_F7_OnOff")
        Me.CheckBox_F7_OnOff.Name = "CheckBox_F7_OnOff"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'CheckBox_F8_OnOff
        '
        resources.ApplyResources(Me.CheckBox_F8_OnOff, "CheckBox_F8_OnOff")
        Me.CheckBox_F8_OnOff.Name = "CheckBox_F8_OnOff"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'TextBox_F6
        '
        resources.ApplyResources(Me.TextBox_F6, "TextBox_F6")
        Me.TextBox_F6.Name = "TextBox_F6"
        '
        'CheckBox_F6
        '
        resources.ApplyResources(Me.CheckBox_F6, "CheckBox_F6")
        Me.CheckBox_F6.Name = "CheckBox_F6"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'TextBox_F5
        '
        resources.ApplyResources(Me.TextBox_F5, "TextBox_F5")
        Me.TextBox_F5.Name = "TextBox_F5"
        '
        'TabPage3
        '
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Controls.Add(Me.NotForBlock_CheckBox)
        Me.TabPage3.Controls.Add(Me.SystemDCC_Address_TextBox)
        Me.TabPage3.Controls.Add(Me.Label72)
        Me.TabPage3.Controls.Add(Me.GroupBox6)
        Me.TabPage3.Controls.Add(Me.GroupBox_PokazUI)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'NotForBlock_CheckBox
        '
        resources.ApplyResources(Me.NotForBlock_CheckBox, "NotForBlock_CheckBox")
        Me.NotForBlock_CheckBox.Name = "NotForBlock_CheckBox"
        Me.NotForBlock_CheckBox.UseVisualStyleBackColor = True
        '
        'SystemDCC_Address_TextBox
        '
        resources.ApplyResources(Me.SystemDCC_Address_TextBox, "SystemDCC_Address_TextBox")
        Me.SystemDCC_Address_TextBox.Name = "SystemDCC_Address_TextBox"
        '
        'Label72
        '
        resources.ApplyResources(Me.Label72, "Label72")
        Me.Label72.Name = "Label72"
        '
        'GroupBox6
        '
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Controls.Add(Me.Form_Lokomotywy_Groups)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'Form_Lokomotywy_Groups
        '
        resources.ApplyResources(Me.Form_Lokomotywy_Groups, "Form_Lokomotywy_Groups")
        Me.Form_Lokomotywy_Groups.Name = "Form_Lokomotywy_Groups"
        Me.Form_Lokomotywy_Groups.OurTrain = Nothing
        '
        'GroupBox_PokazUI
        '
        resources.ApplyResources(Me.GroupBox_PokazUI, "GroupBox_PokazUI")
        Me.GroupBox_PokazUI.Controls.Add(Me.CheckBox_PokazUI_Funkcje4)
        Me.GroupBox_PokazUI.Controls.Add(Me.CheckBox_PokazUI_Funkcje3)
        Me.GroupBox_PokazUI.Controls.Add(Me.CheckBox_PokazUI_Suwak)
        Me.GroupBox_PokazUI.Controls.Add(Me.CheckBox_PokazUI_Funkcje2)
        Me.GroupBox_PokazUI.Controls.Add(Me.CheckBox_PokazUI_Funkcje)
        Me.GroupBox_PokazUI.Controls.Add(Me.CheckBox_PokazUI_Zdjecie)
        Me.GroupBox_PokazUI.Name = "GroupBox_PokazUI"
        Me.GroupBox_PokazUI.TabStop = False
        '
        'CheckBox_PokazUI_Funkcje4
        '
        resources.ApplyResources(Me.CheckBox_PokazUI_Funkcje4, "CheckBox_PokazUI_Funkcje4")
        Me.CheckBox_PokazUI_Funkcje4.Name = "CheckBox_PokazUI_Funkcje4"
        Me.CheckBox_PokazUI_Funkcje4.UseVisualStyleBackColor = True
        '
        'CheckBox_PokazUI_Funkcje3
        '
        resources.ApplyResources(Me.CheckBox_PokazUI_Funkcje3, "CheckBox_PokazUI_Funkcje3")
        Me.CheckBox_PokazUI_Funkcje3.Name = "CheckBox_PokazUI_Funkcje3"
        Me.CheckBox_PokazUI_Funkcje3.UseVisualStyleBackColor = True
        '
        'CheckBox_PokazUI_Suwak
        '
        resources.ApplyResources(Me.CheckBox_PokazUI_Suwak, "CheckBox_PokazUI_Suwak")
        Me.CheckBox_PokazUI_Suwak.Name = "CheckBox_PokazUI_Suwak"
        Me.CheckBox_PokazUI_Suwak.UseVisualStyleBackColor = True
        '
        'CheckBox_PokazUI_Funkcje2
        '
        resources.ApplyResources(Me.CheckBox_PokazUI_Funkcje2, "CheckBox_PokazUI_Funkcje2")
        Me.CheckBox_PokazUI_Funkcje2.Name = "CheckBox_PokazUI_Funkcje2"
        Me.CheckBox_PokazUI_Funkcje2.UseVisualStyleBackColor = True
        '
        'CheckBox_PokazUI_Funkcje
        '
        resources.ApplyResources(Me.CheckBox_PokazUI_Funkcje, "CheckBox_PokazUI_Funkcje")
        Me.CheckBox_PokazUI_Funkcje.Name = "CheckBox_PokazUI_Funkcje"
        Me.CheckBox_PokazUI_Funkcje.UseVisualStyleBackColor = True
        '
        'CheckBox_PokazUI_Zdjecie
        '
        resources.ApplyResources(Me.CheckBox_PokazUI_Zdjecie, "CheckBox_PokazUI_Zdjecie")
        Me.CheckBox_PokazUI_Zdjecie.Name = "CheckBox_PokazUI_Zdjecie"
        Me.CheckBox_PokazUI_Zdjecie.UseVisualStyleBackColor = True
        '
        'TabPage7
        '
        resources.ApplyResources(Me.TabPage7, "TabPage7")
        Me.TabPage7.Controls.Add(Me.Oil_GroupBox)
        Me.TabPage7.Controls.Add(Me.Water_GroupBox)
        Me.TabPage7.Controls.Add(Me.Coal_GroupBox)
        Me.TabPage7.Controls.Add(Me.GroupBox2)
        Me.TabPage7.Controls.Add(Me.GroupBox1)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'Oil_GroupBox
        '
        resources.ApplyResources(Me.Oil_GroupBox, "Oil_GroupBox")
        Me.Oil_GroupBox.Controls.Add(Me.Oil_ColorCtrl)
        Me.Oil_GroupBox.Controls.Add(Me.Oil_Prefix_TextBox)
        Me.Oil_GroupBox.Controls.Add(Me.Label93)
        Me.Oil_GroupBox.Controls.Add(Me.Oil_Distance_TextBox)
        Me.Oil_GroupBox.Controls.Add(Me.Oil_Name_TextBox)
        Me.Oil_GroupBox.Controls.Add(Me.Label58)
        Me.Oil_GroupBox.Controls.Add(Me.Label94)
        Me.Oil_GroupBox.Controls.Add(Me.Oil_Start_TextBox)
        Me.Oil_GroupBox.Controls.Add(Me.Label59)
        Me.Oil_GroupBox.Controls.Add(Me.Oil_Consum_TextBox)
        Me.Oil_GroupBox.Controls.Add(Me.Label60)
        Me.Oil_GroupBox.Controls.Add(Me.Oil_Show_CheckBox)
        Me.Oil_GroupBox.Name = "Oil_GroupBox"
        Me.Oil_GroupBox.TabStop = False
        '
        'Oil_ColorCtrl
        '
        resources.ApplyResources(Me.Oil_ColorCtrl, "Oil_ColorCtrl")
        Me.Oil_ColorCtrl.BackColor = System.Drawing.SystemColors.Control
        Me.Oil_ColorCtrl.Color = System.Drawing.SystemColors.Control
        Me.Oil_ColorCtrl.Name = "Oil_ColorCtrl"
        Me.Oil_ColorCtrl.UseVisualStyleBackColor = False
        '
        'Oil_Prefix_TextBox
        '
        resources.ApplyResources(Me.Oil_Prefix_TextBox, "Oil_Prefix_TextBox")
        Me.Oil_Prefix_TextBox.Name = "Oil_Prefix_TextBox"
        '
        'Label93
        '
        resources.ApplyResources(Me.Label93, "Label93")
        Me.Label93.Name = "Label93"
        '
        'Oil_Distance_TextBox
        '
        resources.ApplyResources(Me.Oil_Distance_TextBox, "Oil_Distance_TextBox")
        Me.Oil_Distance_TextBox.Name = "Oil_Distance_TextBox"
        '
        'Oil_Name_TextBox
        '
        resources.ApplyResources(Me.Oil_Name_TextBox, "Oil_Name_TextBox")
        Me.Oil_Name_TextBox.Name = "Oil_Name_TextBox"
        '
        'Label58
        '
        resources.ApplyResources(Me.Label58, "Label58")
        Me.Label58.Name = "Label58"
        '
        'Label94
        '
        resources.ApplyResources(Me.Label94, "Label94")
        Me.Label94.Name = "Label94"
        '
        'Oil_Start_TextBox
        '
        resources.ApplyResources(Me.Oil_Start_TextBox, "Oil_Start_TextBox")
        Me.Oil_Start_TextBox.Name = "Oil_Start_TextBox"
        '
        'Label59
        '
        resources.ApplyResources(Me.Label59, "Label59")
        Me.Label59.Name = "Label59"
        '
        'Oil_Consum_TextBox
        '
        resources.ApplyResources(Me.Oil_Consum_TextBox, "Oil_Consum_TextBox")
        Me.Oil_Consum_TextBox.Name = "Oil_Consum_TextBox"
        '
        'Label60
        '
        resources.ApplyResources(Me.Label60, "Label60")
        Me.Label60.Name = "Label60"
        '
        'Oil_Show_CheckBox
        '
        resources.ApplyResources(Me.Oil_Show_CheckBox, "Oil_Show_CheckBox")
        Me.Oil_Show_CheckBox.Name = "Oil_Show_CheckBox"
        Me.Oil_Show_CheckBox.UseVisualStyleBackColor = True
        '
        'Water_GroupBox
        '
        resources.ApplyResources(Me.Water_GroupBox, "Water_GroupBox")
        Me.Water_GroupBox.Controls.Add(Me.Water_ColorCtrl)
        Me.Water_GroupBox.Controls.Add(Me.Water_Prefix_TextBox)
        Me.Water_GroupBox.Controls.Add(Me.Label91)
        Me.Water_GroupBox.Controls.Add(Me.Water_Distance_TextBox)
        Me.Water_GroupBox.Controls.Add(Me.Water_Name_TextBox)
        Me.Water_GroupBox.Controls.Add(Me.Label55)
        Me.Water_GroupBox.Controls.Add(Me.Label92)
        Me.Water_GroupBox.Controls.Add(Me.Water_Start_TextBox)
        Me.Water_GroupBox.Controls.Add(Me.Label56)
        Me.Water_GroupBox.Controls.Add(Me.Water_Consum_TextBox)
        Me.Water_GroupBox.Controls.Add(Me.Label57)
        Me.Water_GroupBox.Controls.Add(Me.Water_Show_CheckBox)
        Me.Water_GroupBox.Name = "Water_GroupBox"
        Me.Water_GroupBox.TabStop = False
        '
        'Water_ColorCtrl
        '
        resources.ApplyResources(Me.Water_ColorCtrl, "Water_ColorCtrl")
        Me.Water_ColorCtrl.BackColor = System.Drawing.SystemColors.Control
        Me.Water_ColorCtrl.Color = System.Drawing.SystemColors.Control
        Me.Water_ColorCtrl.Name = "Water_ColorCtrl"
        Me.Water_ColorCtrl.UseVisualStyleBackColor = False
        '
        'Water_Prefix_TextBox
        '
        resources.ApplyResources(Me.Water_Prefix_TextBox, "Water_Prefix_TextBox")
        Me.Water_Prefix_TextBox.Name = "Water_Prefix_TextBox"
        '
        'Label91
        '
        resources.ApplyResources(Me.Label91, "Label91")
        Me.Label91.Name = "Label91"
        '
        'Water_Distance_TextBox
        '
        resources.ApplyResources(Me.Water_Distance_TextBox, "Water_Distance_TextBox")
        Me.Water_Distance_TextBox.Name = "Water_Distance_TextBox"
        '
        'Water_Name_TextBox
        '
        resources.ApplyResources(Me.Water_Name_TextBox, "Water_Name_TextBox")
        Me.Water_Name_TextBox.Name = "Water_Name_TextBox"
        '
        'Label55
        '
        resources.ApplyResources(Me.Label55, "Label55")
        Me.Label55.Name = "Label55"
        '
        'Label92
        '
        resources.ApplyResources(Me.Label92, "Label92")
        Me.Label92.Name = "Label92"
        '
        'Water_Start_TextBox
        '
        resources.ApplyResources(Me.Water_Start_TextBox, "Water_Start_TextBox")
        Me.Water_Start_TextBox.Name = "Water_Start_TextBox"
        '
        'Label56
        '
        resources.ApplyResources(Me.Label56, "Label56")
        Me.Label56.Name = "Label56"
        '
        'Water_Consum_TextBox
        '
        resources.ApplyResources(Me.Water_Consum_TextBox, "Water_Consum_TextBox")
        Me.Water_Consum_TextBox.Name = "Water_Consum_TextBox"
        '
        'Label57
        '
        resources.ApplyResources(Me.Label57, "Label57")
        Me.Label57.Name = "Label57"
        '
        'Water_Show_CheckBox
        '
        resources.ApplyResources(Me.Water_Show_CheckBox, "Water_Show_CheckBox")
        Me.Water_Show_CheckBox.Name = "Water_Show_CheckBox"
        Me.Water_Show_CheckBox.UseVisualStyleBackColor = True
        '
        'Coal_GroupBox
        '
        resources.ApplyResources(Me.Coal_GroupBox, "Coal_GroupBox")
        Me.Coal_GroupBox.Controls.Add(Me.Coal_ColorCtrl)
        Me.Coal_GroupBox.Controls.Add(Me.Coal_Prefix_TextBox)
        Me.Coal_GroupBox.Controls.Add(Me.Label90)
        Me.Coal_GroupBox.Controls.Add(Me.Coal_Name_TextBox)
        Me.Coal_GroupBox.Controls.Add(Me.Label89)
        Me.Coal_GroupBox.Controls.Add(Me.Coal_Distance_TextBox)
        Me.Coal_GroupBox.Controls.Add(Me.Label54)
        Me.Coal_GroupBox.Controls.Add(Me.Coal_Start_TextBox)
        Me.Coal_GroupBox.Controls.Add(Me.Label53)
        Me.Coal_GroupBox.Controls.Add(Me.Coal_Consum_TextBox)
        Me.Coal_GroupBox.Controls.Add(Me.Label52)
        Me.Coal_GroupBox.Controls.Add(Me.Coal_Show_CheckBox)
        Me.Coal_GroupBox.Name = "Coal_GroupBox"
        Me.Coal_GroupBox.TabStop = False
        '
        'Coal_ColorCtrl
        '
        resources.ApplyResources(Me.Coal_ColorCtrl, "Coal_ColorCtrl")
        Me.Coal_ColorCtrl.BackColor = System.Drawing.SystemColors.Control
        Me.Coal_ColorCtrl.Color = System.Drawing.SystemColors.Control
        Me.Coal_ColorCtrl.Name = "Coal_ColorCtrl"
        Me.Coal_ColorCtrl.UseVisualStyleBackColor = False
        '
        'Coal_Prefix_TextBox
        '
        resources.ApplyResources(Me.Coal_Prefix_TextBox, "Coal_Prefix_TextBox")
        Me.Coal_Prefix_TextBox.Name = "Coal_Prefix_TextBox"
        '
        'Label90
        '
        resources.ApplyResources(Me.Label90, "Label90")
        Me.Label90.Name = "Label90"
        '
        'Coal_Name_TextBox
        '
        resources.ApplyResources(Me.Coal_Name_TextBox, "Coal_Name_TextBox")
        Me.Coal_Name_TextBox.Name = "Coal_Name_TextBox"
        '
        'Label89
        '
        resources.ApplyResources(Me.Label89, "Label89")
        Me.Label89.Name = "Label89"
        '
        'Coal_Distance_TextBox
        '
        resources.ApplyResources(Me.Coal_Distance_TextBox, "Coal_Distance_TextBox")
        Me.Coal_Distance_TextBox.Name = "Coal_Distance_TextBox"
        '
        'Label54
        '
        resources.ApplyResources(Me.Label54, "Label54")
        Me.Label54.Name = "Label54"
        '
        'Coal_Start_TextBox
        '
        resources.ApplyResources(Me.Coal_Start_TextBox, "Coal_Start_TextBox")
        Me.Coal_Start_TextBox.Name = "Coal_Start_TextBox"
        '
        'Label53
        '
        resources.ApplyResources(Me.Label53, "Label53")
        Me.Label53.Name = "Label53"
        '
        'Coal_Consum_TextBox
        '
        resources.ApplyResources(Me.Coal_Consum_TextBox, "Coal_Consum_TextBox")
        Me.Coal_Consum_TextBox.Name = "Coal_Consum_TextBox"
        '
        'Label52
        '
        resources.ApplyResources(Me.Label52, "Label52")
        Me.Label52.Name = "Label52"
        '
        'Coal_Show_CheckBox
        '
        resources.ApplyResources(Me.Coal_Show_CheckBox, "Coal_Show_CheckBox")
        Me.Coal_Show_CheckBox.Name = "Coal_Show_CheckBox"
        Me.Coal_Show_CheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.Distance2_Reset_Button)
        Me.GroupBox2.Controls.Add(Me.Distance2_TextBox)
        Me.GroupBox2.Controls.Add(Me.Label51)
        Me.GroupBox2.Controls.Add(Me.Distance2_Show_CheckBox)
        Me.GroupBox2.Controls.Add(Me.Distance2_Enable_CheckBox)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'Distance2_Reset_Button
        '
        resources.ApplyResources(Me.Distance2_Reset_Button, "Distance2_Reset_Button")
        Me.Distance2_Reset_Button.Name = "Distance2_Reset_Button"
        Me.Distance2_Reset_Button.UseVisualStyleBackColor = True
        '
        'Distance2_TextBox
        '
        resources.ApplyResources(Me.Distance2_TextBox, "Distance2_TextBox")
        Me.Distance2_TextBox.Name = "Distance2_TextBox"
        '
        'Label51
        '
        resources.ApplyResources(Me.Label51, "Label51")
        Me.Label51.Name = "Label51"
        '
        'Distance2_Show_CheckBox
        '
        resources.ApplyResources(Me.Distance2_Show_CheckBox, "Distance2_Show_CheckBox")
        Me.Distance2_Show_CheckBox.Name = "Distance2_Show_CheckBox"
        Me.Distance2_Show_CheckBox.UseVisualStyleBackColor = True
        '
        'Distance2_Enable_CheckBox
        '
        resources.ApplyResources(Me.Distance2_Enable_CheckBox, "Distance2_Enable_CheckBox")
        Me.Distance2_Enable_CheckBox.Name = "Distance2_Enable_CheckBox"
        Me.Distance2_Enable_CheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.Distance_TextBox)
        Me.GroupBox1.Controls.Add(Me.Label50)
        Me.GroupBox1.Controls.Add(Me.Distance_Show_CheckBox)
        Me.GroupBox1.Controls.Add(Me.Distance_Enable_CheckBox)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Distance_TextBox
        '
        resources.ApplyResources(Me.Distance_TextBox, "Distance_TextBox")
        Me.Distance_TextBox.Name = "Distance_TextBox"
        '
        'Label50
        '
        resources.ApplyResources(Me.Label50, "Label50")
        Me.Label50.Name = "Label50"
        '
        'Distance_Show_CheckBox
        '
        resources.ApplyResources(Me.Distance_Show_CheckBox, "Distance_Show_CheckBox")
        Me.Distance_Show_CheckBox.Name = "Distance_Show_CheckBox"
        Me.Distance_Show_CheckBox.UseVisualStyleBackColor = True
        '
        'Distance_Enable_CheckBox
        '
        resources.ApplyResources(Me.Distance_Enable_CheckBox, "Distance_Enable_CheckBox")
        Me.Distance_Enable_CheckBox.Name = "Distance_Enable_CheckBox"
        Me.Distance_Enable_CheckBox.UseVisualStyleBackColor = True
        '
        'TabPage6
        '
        resources.ApplyResources(Me.TabPage6, "TabPage6")
        Me.TabPage6.Controls.Add(Me.Ctl_WFEventList1)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.UseVisualStyleBackColor = True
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
        Me.TabPage4.Controls.Add(Me.ComboBox_CVSet)
        Me.TabPage4.Controls.Add(Me.Label49)
        Me.TabPage4.Controls.Add(Me.Panel2)
        Me.TabPage4.Controls.Add(Me.TextBox_Opis)
        Me.TabPage4.Controls.Add(Me.Label48)
        Me.TabPage4.Controls.Add(Me.TextBox_CV)
        Me.TabPage4.Controls.Add(Me.Label35)
        Me.TabPage4.Controls.Add(Me.Label34)
        Me.TabPage4.Controls.Add(Me.TreeView)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'ComboBox_CVSet
        '
        resources.ApplyResources(Me.ComboBox_CVSet, "ComboBox_CVSet")
        Me.ComboBox_CVSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_CVSet.DropDownWidth = 250
        Me.ComboBox_CVSet.FormattingEnabled = True
        Me.ComboBox_CVSet.Items.AddRange(New Object() {resources.GetString("ComboBox_CVSet.Items")})
        Me.ComboBox_CVSet.myDataSource = Nothing
        Me.ComboBox_CVSet.mySelectedItem = Nothing
        Me.ComboBox_CVSet.Name = "ComboBox_CVSet"
        '
        'Label49
        '
        resources.ApplyResources(Me.Label49, "Label49")
        Me.Label49.Name = "Label49"
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.ComboBox_Znaczenie)
        Me.Panel2.Controls.Add(Me.Label47)
        Me.Panel2.Controls.Add(Me.Label38)
        Me.Panel2.Controls.Add(Me.CheckBox_Bit0)
        Me.Panel2.Controls.Add(Me.Label39)
        Me.Panel2.Controls.Add(Me.CheckBox_Bit1)
        Me.Panel2.Controls.Add(Me.Label40)
        Me.Panel2.Controls.Add(Me.CheckBox_Bit2)
        Me.Panel2.Controls.Add(Me.Label41)
        Me.Panel2.Controls.Add(Me.CheckBox_Bit3)
        Me.Panel2.Controls.Add(Me.Label42)
        Me.Panel2.Controls.Add(Me.CheckBox_Bit4)
        Me.Panel2.Controls.Add(Me.Label43)
        Me.Panel2.Controls.Add(Me.CheckBox_Bit5)
        Me.Panel2.Controls.Add(Me.Label44)
        Me.Panel2.Controls.Add(Me.CheckBox_Bit6)
        Me.Panel2.Controls.Add(Me.Label45)
        Me.Panel2.Controls.Add(Me.CheckBox_Bit7)
        Me.Panel2.Controls.Add(Me.Label46)
        Me.Panel2.Controls.Add(Me.TextBox_WartoscHex)
        Me.Panel2.Controls.Add(Me.Label37)
        Me.Panel2.Controls.Add(Me.TextBox_Wartosc)
        Me.Panel2.Controls.Add(Me.Label36)
        Me.Panel2.Name = "Panel2"
        '
        'ComboBox_Znaczenie
        '
        resources.ApplyResources(Me.ComboBox_Znaczenie, "ComboBox_Znaczenie")
        Me.ComboBox_Znaczenie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Znaczenie.Name = "ComboBox_Znaczenie"
        '
        'Label47
        '
        resources.ApplyResources(Me.Label47, "Label47")
        Me.Label47.Name = "Label47"
        '
        'Label38
        '
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.Name = "Label38"
        '
        'CheckBox_Bit0
        '
        resources.ApplyResources(Me.CheckBox_Bit0, "CheckBox_Bit0")
        Me.CheckBox_Bit0.Name = "CheckBox_Bit0"
        '
        'Label39
        '
        resources.ApplyResources(Me.Label39, "Label39")
        Me.Label39.Name = "Label39"
        '
        'CheckBox_Bit1
        '
        resources.ApplyResources(Me.CheckBox_Bit1, "CheckBox_Bit1")
        Me.CheckBox_Bit1.Name = "CheckBox_Bit1"
        '
        'Label40
        '
        resources.ApplyResources(Me.Label40, "Label40")
        Me.Label40.Name = "Label40"
        '
        'CheckBox_Bit2
        '
        resources.ApplyResources(Me.CheckBox_Bit2, "CheckBox_Bit2")
        Me.CheckBox_Bit2.Name = "CheckBox_Bit2"
        '
        'Label41
        '
        resources.ApplyResources(Me.Label41, "Label41")
        Me.Label41.Name = "Label41"
        '
        'CheckBox_Bit3
        '
        resources.ApplyResources(Me.CheckBox_Bit3, "CheckBox_Bit3")
        Me.CheckBox_Bit3.Name = "CheckBox_Bit3"
        '
        'Label42
        '
        resources.ApplyResources(Me.Label42, "Label42")
        Me.Label42.Name = "Label42"
        '
        'CheckBox_Bit4
        '
        resources.ApplyResources(Me.CheckBox_Bit4, "CheckBox_Bit4")
        Me.CheckBox_Bit4.Name = "CheckBox_Bit4"
        '
        'Label43
        '
        resources.ApplyResources(Me.Label43, "Label43")
        Me.Label43.Name = "Label43"
        '
        'CheckBox_Bit5
        '
        resources.ApplyResources(Me.CheckBox_Bit5, "CheckBox_Bit5")
        Me.CheckBox_Bit5.Name = "CheckBox_Bit5"
        '
        'Label44
        '
        resources.ApplyResources(Me.Label44, "Label44")
        Me.Label44.Name = "Label44"
        '
        'CheckBox_Bit6
        '
        resources.ApplyResources(Me.CheckBox_Bit6, "CheckBox_Bit6")
        Me.CheckBox_Bit6.Name = "CheckBox_Bit6"
        '
        'Label45
        '
        resources.ApplyResources(Me.Label45, "Label45")
        Me.Label45.Name = "Label45"
        '
        'CheckBox_Bit7
        '
        resources.ApplyResources(Me.CheckBox_Bit7, "CheckBox_Bit7")
        Me.CheckBox_Bit7.Name = "CheckBox_Bit7"
        '
        'Label46
        '
        resources.ApplyResources(Me.Label46, "Label46")
        Me.Label46.Name = "Label46"
        '
        'TextBox_WartoscHex
        '
        resources.ApplyResources(Me.TextBox_WartoscHex, "TextBox_WartoscHex")
        Me.TextBox_WartoscHex.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox_WartoscHex.Name = "TextBox_WartoscHex"
        Me.TextBox_WartoscHex.ReadOnly = True
        '
        'Label37
        '
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.Name = "Label37"
        '
        'TextBox_Wartosc
        '
        resources.ApplyResources(Me.TextBox_Wartosc, "TextBox_Wartosc")
        Me.TextBox_Wartosc.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox_Wartosc.Name = "TextBox_Wartosc"
        Me.TextBox_Wartosc.ReadOnly = True
        '
        'Label36
        '
        resources.ApplyResources(Me.Label36, "Label36")
        Me.Label36.Name = "Label36"
        '
        'TextBox_Opis
        '
        resources.ApplyResources(Me.TextBox_Opis, "TextBox_Opis")
        Me.TextBox_Opis.Name = "TextBox_Opis"
        Me.TextBox_Opis.ReadOnly = True
        '
        'Label48
        '
        resources.ApplyResources(Me.Label48, "Label48")
        Me.Label48.Name = "Label48"
        '
        'TextBox_CV
        '
        resources.ApplyResources(Me.TextBox_CV, "TextBox_CV")
        Me.TextBox_CV.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.TextBox_CV.Name = "TextBox_CV"
        Me.TextBox_CV.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label35
        '
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.Name = "Label35"
        '
        'Label34
        '
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.Name = "Label34"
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
        'TabPage5
        '
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Controls.Add(Me.Button_ProfilEdit)
        Me.TabPage5.Controls.Add(Me.Ctl_ProfilWykresy1)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Button_ProfilEdit
        '
        resources.ApplyResources(Me.Button_ProfilEdit, "Button_ProfilEdit")
        Me.Button_ProfilEdit.Name = "Button_ProfilEdit"
        Me.Button_ProfilEdit.UseVisualStyleBackColor = True
        '
        'Ctl_ProfilWykresy1
        '
        resources.ApplyResources(Me.Ctl_ProfilWykresy1, "Ctl_ProfilWykresy1")
        Me.Ctl_ProfilWykresy1.myLokomotywa = Nothing
        Me.Ctl_ProfilWykresy1.Name = "Ctl_ProfilWykresy1"
        '
        'TabPage9
        '
        resources.ApplyResources(Me.TabPage9, "TabPage9")
        Me.TabPage9.Controls.Add(Me.TrueThrottle_Reset_Button)
        Me.TabPage9.Controls.Add(Me.TT_AccSpeed_NumericUpDown7)
        Me.TabPage9.Controls.Add(Me.TT_AccSpeed_NumericUpDown6)
        Me.TabPage9.Controls.Add(Me.TT_AccSpeed_NumericUpDown5)
        Me.TabPage9.Controls.Add(Me.TT_AccSpeed_NumericUpDown4)
        Me.TabPage9.Controls.Add(Me.TT_AccSpeed_NumericUpDown3)
        Me.TabPage9.Controls.Add(Me.TT_AccSpeed_NumericUpDown2)
        Me.TabPage9.Controls.Add(Me.TT_AccSpeed_NumericUpDown1)
        Me.TabPage9.Controls.Add(Me.Label62)
        Me.TabPage9.Controls.Add(Me.Label70)
        Me.TabPage9.Controls.Add(Me.Label71)
        Me.TabPage9.Controls.Add(Me.Label21)
        Me.TabPage9.Controls.Add(Me.TT_AccSec_NumericUpDown7)
        Me.TabPage9.Controls.Add(Me.Label63)
        Me.TabPage9.Controls.Add(Me.TT_AccSec_NumericUpDown6)
        Me.TabPage9.Controls.Add(Me.Label64)
        Me.TabPage9.Controls.Add(Me.TT_AccSec_NumericUpDown5)
        Me.TabPage9.Controls.Add(Me.Label65)
        Me.TabPage9.Controls.Add(Me.TT_AccSec_NumericUpDown4)
        Me.TabPage9.Controls.Add(Me.Label66)
        Me.TabPage9.Controls.Add(Me.TT_AccSec_NumericUpDown3)
        Me.TabPage9.Controls.Add(Me.Label67)
        Me.TabPage9.Controls.Add(Me.TT_AccSec_NumericUpDown2)
        Me.TabPage9.Controls.Add(Me.Label68)
        Me.TabPage9.Controls.Add(Me.TT_AccSec_NumericUpDown1)
        Me.TabPage9.Controls.Add(Me.Label69)
        Me.TabPage9.Controls.Add(Me.TT_IsOn_CheckBox)
        Me.TabPage9.Controls.Add(Me.TT_DescSec_NumericUpDown0)
        Me.TabPage9.Controls.Add(Me.Label29)
        Me.TabPage9.Controls.Add(Me.TT_DescSec_NumericUpDown1)
        Me.TabPage9.Controls.Add(Me.Label28)
        Me.TabPage9.Controls.Add(Me.TT_DescSec_NumericUpDown2)
        Me.TabPage9.Controls.Add(Me.Label27)
        Me.TabPage9.Controls.Add(Me.TT_DescSec_NumericUpDown3)
        Me.TabPage9.Controls.Add(Me.Label26)
        Me.TabPage9.Controls.Add(Me.TT_DescSec_NumericUpDown4)
        Me.TabPage9.Controls.Add(Me.Label25)
        Me.TabPage9.Controls.Add(Me.TT_DescSec_NumericUpDown5)
        Me.TabPage9.Controls.Add(Me.Label24)
        Me.TabPage9.Controls.Add(Me.TT_DescSec_NumericUpDown6)
        Me.TabPage9.Controls.Add(Me.Label23)
        Me.TabPage9.Controls.Add(Me.TT_DescSec_NumericUpDown7)
        Me.TabPage9.Controls.Add(Me.Label22)
        Me.TabPage9.Controls.Add(Me.Label20)
        Me.TabPage9.Controls.Add(Me.ShapeContainer1)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'TrueThrottle_Reset_Button
        '
        resources.ApplyResources(Me.TrueThrottle_Reset_Button, "TrueThrottle_Reset_Button")
        Me.TrueThrottle_Reset_Button.Name = "TrueThrottle_Reset_Button"
        Me.TrueThrottle_Reset_Button.UseVisualStyleBackColor = True
        '
        'TT_AccSpeed_NumericUpDown7
        '
        resources.ApplyResources(Me.TT_AccSpeed_NumericUpDown7, "TT_AccSpeed_NumericUpDown7")
        Me.TT_AccSpeed_NumericUpDown7.DecimalPlaces = 1
        Me.TT_AccSpeed_NumericUpDown7.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_AccSpeed_NumericUpDown7.Name = "TT_AccSpeed_NumericUpDown7"
        Me.TT_AccSpeed_NumericUpDown7.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TT_AccSpeed_NumericUpDown6
        '
        resources.ApplyResources(Me.TT_AccSpeed_NumericUpDown6, "TT_AccSpeed_NumericUpDown6")
        Me.TT_AccSpeed_NumericUpDown6.DecimalPlaces = 1
        Me.TT_AccSpeed_NumericUpDown6.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_AccSpeed_NumericUpDown6.Name = "TT_AccSpeed_NumericUpDown6"
        Me.TT_AccSpeed_NumericUpDown6.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TT_AccSpeed_NumericUpDown5
        '
        resources.ApplyResources(Me.TT_AccSpeed_NumericUpDown5, "TT_AccSpeed_NumericUpDown5")
        Me.TT_AccSpeed_NumericUpDown5.DecimalPlaces = 1
        Me.TT_AccSpeed_NumericUpDown5.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_AccSpeed_NumericUpDown5.Name = "TT_AccSpeed_NumericUpDown5"
        Me.TT_AccSpeed_NumericUpDown5.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TT_AccSpeed_NumericUpDown4
        '
        resources.ApplyResources(Me.TT_AccSpeed_NumericUpDown4, "TT_AccSpeed_NumericUpDown4")
        Me.TT_AccSpeed_NumericUpDown4.DecimalPlaces = 1
        Me.TT_AccSpeed_NumericUpDown4.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_AccSpeed_NumericUpDown4.Name = "TT_AccSpeed_NumericUpDown4"
        Me.TT_AccSpeed_NumericUpDown4.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TT_AccSpeed_NumericUpDown3
        '
        resources.ApplyResources(Me.TT_AccSpeed_NumericUpDown3, "TT_AccSpeed_NumericUpDown3")
        Me.TT_AccSpeed_NumericUpDown3.DecimalPlaces = 1
        Me.TT_AccSpeed_NumericUpDown3.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_AccSpeed_NumericUpDown3.Name = "TT_AccSpeed_NumericUpDown3"
        Me.TT_AccSpeed_NumericUpDown3.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TT_AccSpeed_NumericUpDown2
        '
        resources.ApplyResources(Me.TT_AccSpeed_NumericUpDown2, "TT_AccSpeed_NumericUpDown2")
        Me.TT_AccSpeed_NumericUpDown2.DecimalPlaces = 1
        Me.TT_AccSpeed_NumericUpDown2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_AccSpeed_NumericUpDown2.Name = "TT_AccSpeed_NumericUpDown2"
        Me.TT_AccSpeed_NumericUpDown2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TT_AccSpeed_NumericUpDown1
        '
        resources.ApplyResources(Me.TT_AccSpeed_NumericUpDown1, "TT_AccSpeed_NumericUpDown1")
        Me.TT_AccSpeed_NumericUpDown1.DecimalPlaces = 1
        Me.TT_AccSpeed_NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_AccSpeed_NumericUpDown1.Name = "TT_AccSpeed_NumericUpDown1"
        Me.TT_AccSpeed_NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label62
        '
        resources.ApplyResources(Me.Label62, "Label62")
        Me.Label62.Name = "Label62"
        '
        'Label70
        '
        resources.ApplyResources(Me.Label70, "Label70")
        Me.Label70.Name = "Label70"
        '
        'Label71
        '
        resources.ApplyResources(Me.Label71, "Label71")
        Me.Label71.Name = "Label71"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'TT_AccSec_NumericUpDown7
        '
        resources.ApplyResources(Me.TT_AccSec_NumericUpDown7, "TT_AccSec_NumericUpDown7")
        Me.TT_AccSec_NumericUpDown7.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TT_AccSec_NumericUpDown7.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_AccSec_NumericUpDown7.Name = "TT_AccSec_NumericUpDown7"
        Me.TT_AccSec_NumericUpDown7.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label63
        '
        resources.ApplyResources(Me.Label63, "Label63")
        Me.Label63.Name = "Label63"
        '
        'TT_AccSec_NumericUpDown6
        '
        resources.ApplyResources(Me.TT_AccSec_NumericUpDown6, "TT_AccSec_NumericUpDown6")
        Me.TT_AccSec_NumericUpDown6.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TT_AccSec_NumericUpDown6.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_AccSec_NumericUpDown6.Name = "TT_AccSec_NumericUpDown6"
        Me.TT_AccSec_NumericUpDown6.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label64
        '
        resources.ApplyResources(Me.Label64, "Label64")
        Me.Label64.Name = "Label64"
        '
        'TT_AccSec_NumericUpDown5
        '
        resources.ApplyResources(Me.TT_AccSec_NumericUpDown5, "TT_AccSec_NumericUpDown5")
        Me.TT_AccSec_NumericUpDown5.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TT_AccSec_NumericUpDown5.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_AccSec_NumericUpDown5.Name = "TT_AccSec_NumericUpDown5"
        Me.TT_AccSec_NumericUpDown5.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label65
        '
        resources.ApplyResources(Me.Label65, "Label65")
        Me.Label65.Name = "Label65"
        '
        'TT_AccSec_NumericUpDown4
        '
        resources.ApplyResources(Me.TT_AccSec_NumericUpDown4, "TT_AccSec_NumericUpDown4")
        Me.TT_AccSec_NumericUpDown4.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TT_AccSec_NumericUpDown4.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_AccSec_NumericUpDown4.Name = "TT_AccSec_NumericUpDown4"
        Me.TT_AccSec_NumericUpDown4.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label66
        '
        resources.ApplyResources(Me.Label66, "Label66")
        Me.Label66.Name = "Label66"
        '
        'TT_AccSec_NumericUpDown3
        '
        resources.ApplyResources(Me.TT_AccSec_NumericUpDown3, "TT_AccSec_NumericUpDown3")
        Me.TT_AccSec_NumericUpDown3.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TT_AccSec_NumericUpDown3.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_AccSec_NumericUpDown3.Name = "TT_AccSec_NumericUpDown3"
        Me.TT_AccSec_NumericUpDown3.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label67
        '
        resources.ApplyResources(Me.Label67, "Label67")
        Me.Label67.Name = "Label67"
        '
        'TT_AccSec_NumericUpDown2
        '
        resources.ApplyResources(Me.TT_AccSec_NumericUpDown2, "TT_AccSec_NumericUpDown2")
        Me.TT_AccSec_NumericUpDown2.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TT_AccSec_NumericUpDown2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_AccSec_NumericUpDown2.Name = "TT_AccSec_NumericUpDown2"
        Me.TT_AccSec_NumericUpDown2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label68
        '
        resources.ApplyResources(Me.Label68, "Label68")
        Me.Label68.Name = "Label68"
        '
        'TT_AccSec_NumericUpDown1
        '
        resources.ApplyResources(Me.TT_AccSec_NumericUpDown1, "TT_AccSec_NumericUpDown1")
        Me.TT_AccSec_NumericUpDown1.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TT_AccSec_NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_AccSec_NumericUpDown1.Name = "TT_AccSec_NumericUpDown1"
        Me.TT_AccSec_NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label69
        '
        resources.ApplyResources(Me.Label69, "Label69")
        Me.Label69.Name = "Label69"
        '
        'TT_IsOn_CheckBox
        '
        resources.ApplyResources(Me.TT_IsOn_CheckBox, "TT_IsOn_CheckBox")
        Me.TT_IsOn_CheckBox.Name = "TT_IsOn_CheckBox"
        Me.TT_IsOn_CheckBox.UseVisualStyleBackColor = True
        '
        'TT_DescSec_NumericUpDown0
        '
        resources.ApplyResources(Me.TT_DescSec_NumericUpDown0, "TT_DescSec_NumericUpDown0")
        Me.TT_DescSec_NumericUpDown0.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TT_DescSec_NumericUpDown0.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_DescSec_NumericUpDown0.Name = "TT_DescSec_NumericUpDown0"
        Me.TT_DescSec_NumericUpDown0.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        '
        'TT_DescSec_NumericUpDown1
        '
        resources.ApplyResources(Me.TT_DescSec_NumericUpDown1, "TT_DescSec_NumericUpDown1")
        Me.TT_DescSec_NumericUpDown1.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TT_DescSec_NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_DescSec_NumericUpDown1.Name = "TT_DescSec_NumericUpDown1"
        Me.TT_DescSec_NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'TT_DescSec_NumericUpDown2
        '
        resources.ApplyResources(Me.TT_DescSec_NumericUpDown2, "TT_DescSec_NumericUpDown2")
        Me.TT_DescSec_NumericUpDown2.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TT_DescSec_NumericUpDown2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_DescSec_NumericUpDown2.Name = "TT_DescSec_NumericUpDown2"
        Me.TT_DescSec_NumericUpDown2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        '
        'TT_DescSec_NumericUpDown3
        '
        resources.ApplyResources(Me.TT_DescSec_NumericUpDown3, "TT_DescSec_NumericUpDown3")
        Me.TT_DescSec_NumericUpDown3.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TT_DescSec_NumericUpDown3.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_DescSec_NumericUpDown3.Name = "TT_DescSec_NumericUpDown3"
        Me.TT_DescSec_NumericUpDown3.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'TT_DescSec_NumericUpDown4
        '
        resources.ApplyResources(Me.TT_DescSec_NumericUpDown4, "TT_DescSec_NumericUpDown4")
        Me.TT_DescSec_NumericUpDown4.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TT_DescSec_NumericUpDown4.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_DescSec_NumericUpDown4.Name = "TT_DescSec_NumericUpDown4"
        Me.TT_DescSec_NumericUpDown4.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'TT_DescSec_NumericUpDown5
        '
        resources.ApplyResources(Me.TT_DescSec_NumericUpDown5, "TT_DescSec_NumericUpDown5")
        Me.TT_DescSec_NumericUpDown5.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TT_DescSec_NumericUpDown5.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_DescSec_NumericUpDown5.Name = "TT_DescSec_NumericUpDown5"
        Me.TT_DescSec_NumericUpDown5.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'TT_DescSec_NumericUpDown6
        '
        resources.ApplyResources(Me.TT_DescSec_NumericUpDown6, "TT_DescSec_NumericUpDown6")
        Me.TT_DescSec_NumericUpDown6.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TT_DescSec_NumericUpDown6.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_DescSec_NumericUpDown6.Name = "TT_DescSec_NumericUpDown6"
        Me.TT_DescSec_NumericUpDown6.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'TT_DescSec_NumericUpDown7
        '
        resources.ApplyResources(Me.TT_DescSec_NumericUpDown7, "TT_DescSec_NumericUpDown7")
        Me.TT_DescSec_NumericUpDown7.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TT_DescSec_NumericUpDown7.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TT_DescSec_NumericUpDown7.Name = "TT_DescSec_NumericUpDown7"
        Me.TT_DescSec_NumericUpDown7.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'ShapeContainer1
        '
        resources.ApplyResources(Me.ShapeContainer1, "ShapeContainer1")
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape2, Me.LineShape1})
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape2
        '
        resources.ApplyResources(Me.LineShape2, "LineShape2")
        Me.LineShape2.Name = "LineShape2"
        '
        'LineShape1
        '
        resources.ApplyResources(Me.LineShape1, "LineShape1")
        Me.LineShape1.Name = "LineShape1"
        '
        'Button_OK
        '
        resources.ApplyResources(Me.Button_OK, "Button_OK")
        Me.Button_OK.Name = "Button_OK"
        '
        'Button_WDol
        '
        resources.ApplyResources(Me.Button_WDol, "Button_WDol")
        Me.Button_WDol.Name = "Button_WDol"
        '
        'Button_WGore
        '
        resources.ApplyResources(Me.Button_WGore, "Button_WGore")
        Me.Button_WGore.Name = "Button_WGore"
        '
        'Button_Pomoc
        '
        resources.ApplyResources(Me.Button_Pomoc, "Button_Pomoc")
        Me.Button_Pomoc.Name = "Button_Pomoc"
        '
        'Form_Lokomotywy
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Button_Pomoc)
        Me.Controls.Add(Me.Button_WDol)
        Me.Controls.Add(Me.Button_WGore)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Button_Usun)
        Me.Controls.Add(Me.Button_Dodaj)
        Me.Controls.Add(Me.ListBox_Lokomotywy)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Lokomotywy"
        Me.ShowInTaskbar = False
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_Adres, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage8.ResumeLayout(False)
        CType(Me.s_TextBox_Predkosc_Manewrowa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.s_TextBox_Predkosc_Maksymalna, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.s_TextBox_OdlegloscCzujki0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.s_TextBox_OdlegloscCzujki1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.s_TextBox_DlugoscPociagu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.s_TextBox_Predkosc_Stop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.s_TextBox_Predkosc_Normalna, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox_PokazUI.ResumeLayout(False)
        Me.GroupBox_PokazUI.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.Oil_GroupBox.ResumeLayout(False)
        Me.Oil_GroupBox.PerformLayout()
        Me.Water_GroupBox.ResumeLayout(False)
        Me.Water_GroupBox.PerformLayout()
        Me.Coal_GroupBox.ResumeLayout(False)
        Me.Coal_GroupBox.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.TextBox_CV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage9.ResumeLayout(False)
        Me.TabPage9.PerformLayout()
        CType(Me.TT_AccSpeed_NumericUpDown7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_AccSpeed_NumericUpDown6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_AccSpeed_NumericUpDown5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_AccSpeed_NumericUpDown4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_AccSpeed_NumericUpDown3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_AccSpeed_NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_AccSpeed_NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_AccSec_NumericUpDown7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_AccSec_NumericUpDown6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_AccSec_NumericUpDown5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_AccSec_NumericUpDown4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_AccSec_NumericUpDown3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_AccSec_NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_AccSec_NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_DescSec_NumericUpDown0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_DescSec_NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_DescSec_NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_DescSec_NumericUpDown3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_DescSec_NumericUpDown4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_DescSec_NumericUpDown5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_DescSec_NumericUpDown6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TT_DescSec_NumericUpDown7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

End Sub

End Class
