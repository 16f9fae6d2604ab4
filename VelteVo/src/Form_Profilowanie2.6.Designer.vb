Partial Class Form_Profilowanie2
    Inherits System.Windows.Forms.Form

    'UWAGA: następująca procedura jest wymagana przez Projektanta formularzy systemu Windows
    'Możesz to modyfikować, używając Projektanta formularzy systemu Windows.  
    'Nie należy modyfikować za pomocą edytora kodu.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Profilowanie2))
      Me.Label1 = New System.Windows.Forms.Label
      Me.CheckBox_JestProfil = New System.Windows.Forms.CheckBox
      Me.Label2 = New System.Windows.Forms.Label
      Me.Label3 = New System.Windows.Forms.Label
      Me.Label4 = New System.Windows.Forms.Label
      Me.Label5 = New System.Windows.Forms.Label
      Me.Label6 = New System.Windows.Forms.Label
      Me.Label7 = New System.Windows.Forms.Label
      Me.TextBox_Pc28 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb28 = New System.Windows.Forms.TextBox
      Me.TextBox_Tb28 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc28 = New System.Windows.Forms.TextBox
      Me.GroupBox1 = New System.Windows.Forms.GroupBox
      Me.GroupBox2 = New System.Windows.Forms.GroupBox
      Me.TextBox_Tb27 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc27 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb27 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc27 = New System.Windows.Forms.TextBox
      Me.Label8 = New System.Windows.Forms.Label
      Me.TextBox_Tb26 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc26 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb26 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc26 = New System.Windows.Forms.TextBox
      Me.Label9 = New System.Windows.Forms.Label
      Me.TextBox_Tb25 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc25 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb25 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc25 = New System.Windows.Forms.TextBox
      Me.Label10 = New System.Windows.Forms.Label
      Me.TextBox_Tb24 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc24 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb24 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc24 = New System.Windows.Forms.TextBox
      Me.Label11 = New System.Windows.Forms.Label
      Me.TextBox_Tb23 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc23 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb23 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc23 = New System.Windows.Forms.TextBox
      Me.Label12 = New System.Windows.Forms.Label
      Me.TextBox_Tb22 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc22 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb22 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc22 = New System.Windows.Forms.TextBox
      Me.Label13 = New System.Windows.Forms.Label
      Me.TextBox_Tb21 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc21 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb21 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc21 = New System.Windows.Forms.TextBox
      Me.Label14 = New System.Windows.Forms.Label
      Me.TextBox_Tb20 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc20 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb20 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc20 = New System.Windows.Forms.TextBox
      Me.Label15 = New System.Windows.Forms.Label
      Me.TextBox_Tb19 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc19 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb19 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc19 = New System.Windows.Forms.TextBox
      Me.Label16 = New System.Windows.Forms.Label
      Me.TextBox_Tb15 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc15 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb15 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc15 = New System.Windows.Forms.TextBox
      Me.Label17 = New System.Windows.Forms.Label
      Me.TextBox_Tb16 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc16 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb16 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc16 = New System.Windows.Forms.TextBox
      Me.Label18 = New System.Windows.Forms.Label
      Me.TextBox_Tb17 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc17 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb17 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc17 = New System.Windows.Forms.TextBox
      Me.Label19 = New System.Windows.Forms.Label
      Me.TextBox_Tb18 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc18 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb18 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc18 = New System.Windows.Forms.TextBox
      Me.Label20 = New System.Windows.Forms.Label
      Me.TextBox_Tb1 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc1 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb1 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc1 = New System.Windows.Forms.TextBox
      Me.Label21 = New System.Windows.Forms.Label
      Me.TextBox_Tb2 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc2 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb2 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc2 = New System.Windows.Forms.TextBox
      Me.Label22 = New System.Windows.Forms.Label
      Me.TextBox_Tb3 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc3 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb3 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc3 = New System.Windows.Forms.TextBox
      Me.Label23 = New System.Windows.Forms.Label
      Me.TextBox_Tb4 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc4 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb4 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc4 = New System.Windows.Forms.TextBox
      Me.Label24 = New System.Windows.Forms.Label
      Me.TextBox_Tb5 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc5 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb5 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc5 = New System.Windows.Forms.TextBox
      Me.Label25 = New System.Windows.Forms.Label
      Me.TextBox_Tb6 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc6 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb6 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc6 = New System.Windows.Forms.TextBox
      Me.Label26 = New System.Windows.Forms.Label
      Me.TextBox_Tb7 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc7 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb7 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc7 = New System.Windows.Forms.TextBox
      Me.Label27 = New System.Windows.Forms.Label
      Me.TextBox_Tb8 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc8 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb8 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc8 = New System.Windows.Forms.TextBox
      Me.Label28 = New System.Windows.Forms.Label
      Me.TextBox_Tb9 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc9 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb9 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc9 = New System.Windows.Forms.TextBox
      Me.Label29 = New System.Windows.Forms.Label
      Me.TextBox_Tb10 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc10 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb10 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc10 = New System.Windows.Forms.TextBox
      Me.Label30 = New System.Windows.Forms.Label
      Me.TextBox_Tb11 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc11 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb11 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc11 = New System.Windows.Forms.TextBox
      Me.Label31 = New System.Windows.Forms.Label
      Me.TextBox_Tb12 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc12 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb12 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc12 = New System.Windows.Forms.TextBox
      Me.Label32 = New System.Windows.Forms.Label
      Me.TextBox_Tb13 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc13 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb13 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc13 = New System.Windows.Forms.TextBox
      Me.Label33 = New System.Windows.Forms.Label
      Me.TextBox_Tb14 = New System.Windows.Forms.TextBox
      Me.TextBox_Tc14 = New System.Windows.Forms.TextBox
      Me.TextBox_Pb14 = New System.Windows.Forms.TextBox
      Me.TextBox_Pc14 = New System.Windows.Forms.TextBox
      Me.Label34 = New System.Windows.Forms.Label
      Me.Label35 = New System.Windows.Forms.Label
      Me.Label36 = New System.Windows.Forms.Label
      Me.Label37 = New System.Windows.Forms.Label
      Me.Label38 = New System.Windows.Forms.Label
      Me.Label39 = New System.Windows.Forms.Label
      Me.Label40 = New System.Windows.Forms.Label
      Me.Button_OK = New System.Windows.Forms.Button
      Me.GroupBox3 = New System.Windows.Forms.GroupBox
      Me.GroupBox4 = New System.Windows.Forms.GroupBox
      Me.Calculator_Button = New System.Windows.Forms.Button
      Me.TabControl1 = New System.Windows.Forms.TabControl
      Me.TabPage1 = New System.Windows.Forms.TabPage
      Me.TabPage2 = New System.Windows.Forms.TabPage
      Me.Label42 = New System.Windows.Forms.Label
      Me.Label43 = New System.Windows.Forms.Label
      Me.TextBox2_T1 = New System.Windows.Forms.TextBox
      Me.Label45 = New System.Windows.Forms.Label
      Me.TextBox2_P1 = New System.Windows.Forms.TextBox
      Me.Label46 = New System.Windows.Forms.Label
      Me.Label47 = New System.Windows.Forms.Label
      Me.Label49 = New System.Windows.Forms.Label
      Me.TextBox2_T2 = New System.Windows.Forms.TextBox
      Me.Label51 = New System.Windows.Forms.Label
      Me.TextBox2_P2 = New System.Windows.Forms.TextBox
      Me.TextBox2_P28 = New System.Windows.Forms.TextBox
      Me.Label52 = New System.Windows.Forms.Label
      Me.TextBox2_T28 = New System.Windows.Forms.TextBox
      Me.TextBox2_T3 = New System.Windows.Forms.TextBox
      Me.Label53 = New System.Windows.Forms.Label
      Me.TextBox2_P3 = New System.Windows.Forms.TextBox
      Me.TextBox2_P27 = New System.Windows.Forms.TextBox
      Me.Label54 = New System.Windows.Forms.Label
      Me.TextBox2_T27 = New System.Windows.Forms.TextBox
      Me.TextBox2_T4 = New System.Windows.Forms.TextBox
      Me.Label55 = New System.Windows.Forms.Label
      Me.TextBox2_P4 = New System.Windows.Forms.TextBox
      Me.TextBox2_P26 = New System.Windows.Forms.TextBox
      Me.Label56 = New System.Windows.Forms.Label
      Me.TextBox2_T26 = New System.Windows.Forms.TextBox
      Me.TextBox2_T5 = New System.Windows.Forms.TextBox
      Me.Label57 = New System.Windows.Forms.Label
      Me.TextBox2_P5 = New System.Windows.Forms.TextBox
      Me.TextBox2_P25 = New System.Windows.Forms.TextBox
      Me.Label58 = New System.Windows.Forms.Label
      Me.TextBox2_T25 = New System.Windows.Forms.TextBox
      Me.TextBox2_T6 = New System.Windows.Forms.TextBox
      Me.Label59 = New System.Windows.Forms.Label
      Me.TextBox2_P6 = New System.Windows.Forms.TextBox
      Me.TextBox2_P24 = New System.Windows.Forms.TextBox
      Me.Label60 = New System.Windows.Forms.Label
      Me.TextBox2_T24 = New System.Windows.Forms.TextBox
      Me.TextBox2_T7 = New System.Windows.Forms.TextBox
      Me.Label61 = New System.Windows.Forms.Label
      Me.TextBox2_P7 = New System.Windows.Forms.TextBox
      Me.TextBox2_P23 = New System.Windows.Forms.TextBox
      Me.Label62 = New System.Windows.Forms.Label
      Me.TextBox2_T23 = New System.Windows.Forms.TextBox
      Me.TextBox2_T8 = New System.Windows.Forms.TextBox
      Me.Label63 = New System.Windows.Forms.Label
      Me.TextBox2_P22 = New System.Windows.Forms.TextBox
      Me.TextBox2_P8 = New System.Windows.Forms.TextBox
      Me.Label64 = New System.Windows.Forms.Label
      Me.TextBox2_T22 = New System.Windows.Forms.TextBox
      Me.TextBox2_T9 = New System.Windows.Forms.TextBox
      Me.Label65 = New System.Windows.Forms.Label
      Me.TextBox2_P21 = New System.Windows.Forms.TextBox
      Me.TextBox2_P9 = New System.Windows.Forms.TextBox
      Me.Label66 = New System.Windows.Forms.Label
      Me.TextBox2_T21 = New System.Windows.Forms.TextBox
      Me.TextBox2_T10 = New System.Windows.Forms.TextBox
      Me.Label67 = New System.Windows.Forms.Label
      Me.TextBox2_P20 = New System.Windows.Forms.TextBox
      Me.TextBox2_P10 = New System.Windows.Forms.TextBox
      Me.Label68 = New System.Windows.Forms.Label
      Me.TextBox2_T20 = New System.Windows.Forms.TextBox
      Me.TextBox2_T11 = New System.Windows.Forms.TextBox
      Me.Label69 = New System.Windows.Forms.Label
      Me.TextBox2_P19 = New System.Windows.Forms.TextBox
      Me.TextBox2_P11 = New System.Windows.Forms.TextBox
      Me.Label70 = New System.Windows.Forms.Label
      Me.TextBox2_T19 = New System.Windows.Forms.TextBox
      Me.TextBox2_T12 = New System.Windows.Forms.TextBox
      Me.Label71 = New System.Windows.Forms.Label
      Me.TextBox2_P18 = New System.Windows.Forms.TextBox
      Me.TextBox2_P12 = New System.Windows.Forms.TextBox
      Me.Label72 = New System.Windows.Forms.Label
      Me.TextBox2_T18 = New System.Windows.Forms.TextBox
      Me.TextBox2_T13 = New System.Windows.Forms.TextBox
      Me.Label73 = New System.Windows.Forms.Label
      Me.TextBox2_P17 = New System.Windows.Forms.TextBox
      Me.TextBox2_P13 = New System.Windows.Forms.TextBox
      Me.Label74 = New System.Windows.Forms.Label
      Me.TextBox2_T17 = New System.Windows.Forms.TextBox
      Me.TextBox2_T14 = New System.Windows.Forms.TextBox
      Me.Label75 = New System.Windows.Forms.Label
      Me.TextBox2_P16 = New System.Windows.Forms.TextBox
      Me.TextBox2_P14 = New System.Windows.Forms.TextBox
      Me.Label76 = New System.Windows.Forms.Label
      Me.TextBox2_T16 = New System.Windows.Forms.TextBox
      Me.Label78 = New System.Windows.Forms.Label
      Me.Label79 = New System.Windows.Forms.Label
      Me.TextBox2_P15 = New System.Windows.Forms.TextBox
      Me.Label81 = New System.Windows.Forms.Label
      Me.TextBox2_T15 = New System.Windows.Forms.TextBox
      Me.GroupBox5 = New System.Windows.Forms.GroupBox
      Me.Label44 = New System.Windows.Forms.Label
      Me.GroupBox6 = New System.Windows.Forms.GroupBox
      Me.GroupBox7 = New System.Windows.Forms.GroupBox
      Me.GroupBox8 = New System.Windows.Forms.GroupBox
      Me.Label41 = New System.Windows.Forms.Label
      Me.TabControl1.SuspendLayout()
      Me.TabPage1.SuspendLayout()
      Me.TabPage2.SuspendLayout()
      Me.GroupBox5.SuspendLayout()
      Me.SuspendLayout()
      '
      'Label1
      '
      resources.ApplyResources(Me.Label1, "Label1")
      Me.Label1.Name = "Label1"
      '
      'CheckBox_JestProfil
      '
      resources.ApplyResources(Me.CheckBox_JestProfil, "CheckBox_JestProfil")
      Me.CheckBox_JestProfil.Name = "CheckBox_JestProfil"
      '
      'Label2
      '
      resources.ApplyResources(Me.Label2, "Label2")
      Me.Label2.Name = "Label2"
      '
      'Label3
      '
      resources.ApplyResources(Me.Label3, "Label3")
      Me.Label3.Name = "Label3"
      '
      'Label4
      '
      resources.ApplyResources(Me.Label4, "Label4")
      Me.Label4.Name = "Label4"
      '
      'Label5
      '
      resources.ApplyResources(Me.Label5, "Label5")
      Me.Label5.Name = "Label5"
      '
      'Label6
      '
      resources.ApplyResources(Me.Label6, "Label6")
      Me.Label6.Name = "Label6"
      '
      'Label7
      '
      resources.ApplyResources(Me.Label7, "Label7")
      Me.Label7.Name = "Label7"
      '
      'TextBox_Pc28
      '
      resources.ApplyResources(Me.TextBox_Pc28, "TextBox_Pc28")
      Me.TextBox_Pc28.Name = "TextBox_Pc28"
      '
      'TextBox_Pb28
      '
      resources.ApplyResources(Me.TextBox_Pb28, "TextBox_Pb28")
      Me.TextBox_Pb28.Name = "TextBox_Pb28"
      '
      'TextBox_Tb28
      '
      resources.ApplyResources(Me.TextBox_Tb28, "TextBox_Tb28")
      Me.TextBox_Tb28.Name = "TextBox_Tb28"
      '
      'TextBox_Tc28
      '
      resources.ApplyResources(Me.TextBox_Tc28, "TextBox_Tc28")
      Me.TextBox_Tc28.Name = "TextBox_Tc28"
      '
      'GroupBox1
      '
      resources.ApplyResources(Me.GroupBox1, "GroupBox1")
      Me.GroupBox1.Name = "GroupBox1"
      Me.GroupBox1.TabStop = False
      '
      'GroupBox2
      '
      resources.ApplyResources(Me.GroupBox2, "GroupBox2")
      Me.GroupBox2.Name = "GroupBox2"
      Me.GroupBox2.TabStop = False
      '
      'TextBox_Tb27
      '
      resources.ApplyResources(Me.TextBox_Tb27, "TextBox_Tb27")
      Me.TextBox_Tb27.Name = "TextBox_Tb27"
      '
      'TextBox_Tc27
      '
      resources.ApplyResources(Me.TextBox_Tc27, "TextBox_Tc27")
      Me.TextBox_Tc27.Name = "TextBox_Tc27"
      '
      'TextBox_Pb27
      '
      resources.ApplyResources(Me.TextBox_Pb27, "TextBox_Pb27")
      Me.TextBox_Pb27.Name = "TextBox_Pb27"
      '
      'TextBox_Pc27
      '
      resources.ApplyResources(Me.TextBox_Pc27, "TextBox_Pc27")
      Me.TextBox_Pc27.Name = "TextBox_Pc27"
      '
      'Label8
      '
      resources.ApplyResources(Me.Label8, "Label8")
      Me.Label8.Name = "Label8"
      '
      'TextBox_Tb26
      '
      resources.ApplyResources(Me.TextBox_Tb26, "TextBox_Tb26")
      Me.TextBox_Tb26.Name = "TextBox_Tb26"
      '
      'TextBox_Tc26
      '
      resources.ApplyResources(Me.TextBox_Tc26, "TextBox_Tc26")
      Me.TextBox_Tc26.Name = "TextBox_Tc26"
      '
      'TextBox_Pb26
      '
      resources.ApplyResources(Me.TextBox_Pb26, "TextBox_Pb26")
      Me.TextBox_Pb26.Name = "TextBox_Pb26"
      '
      'TextBox_Pc26
      '
      resources.ApplyResources(Me.TextBox_Pc26, "TextBox_Pc26")
      Me.TextBox_Pc26.Name = "TextBox_Pc26"
      '
      'Label9
      '
      resources.ApplyResources(Me.Label9, "Label9")
      Me.Label9.Name = "Label9"
      '
      'TextBox_Tb25
      '
      resources.ApplyResources(Me.TextBox_Tb25, "TextBox_Tb25")
      Me.TextBox_Tb25.Name = "TextBox_Tb25"
      '
      'TextBox_Tc25
      '
      resources.ApplyResources(Me.TextBox_Tc25, "TextBox_Tc25")
      Me.TextBox_Tc25.Name = "TextBox_Tc25"
      '
      'TextBox_Pb25
      '
      resources.ApplyResources(Me.TextBox_Pb25, "TextBox_Pb25")
      Me.TextBox_Pb25.Name = "TextBox_Pb25"
      '
      'TextBox_Pc25
      '
      resources.ApplyResources(Me.TextBox_Pc25, "TextBox_Pc25")
      Me.TextBox_Pc25.Name = "TextBox_Pc25"
      '
      'Label10
      '
      resources.ApplyResources(Me.Label10, "Label10")
      Me.Label10.Name = "Label10"
      '
      'TextBox_Tb24
      '
      resources.ApplyResources(Me.TextBox_Tb24, "TextBox_Tb24")
      Me.TextBox_Tb24.Name = "TextBox_Tb24"
      '
      'TextBox_Tc24
      '
      resources.ApplyResources(Me.TextBox_Tc24, "TextBox_Tc24")
      Me.TextBox_Tc24.Name = "TextBox_Tc24"
      '
      'TextBox_Pb24
      '
      resources.ApplyResources(Me.TextBox_Pb24, "TextBox_Pb24")
      Me.TextBox_Pb24.Name = "TextBox_Pb24"
      '
      'TextBox_Pc24
      '
      resources.ApplyResources(Me.TextBox_Pc24, "TextBox_Pc24")
      Me.TextBox_Pc24.Name = "TextBox_Pc24"
      '
      'Label11
      '
      resources.ApplyResources(Me.Label11, "Label11")
      Me.Label11.Name = "Label11"
      '
      'TextBox_Tb23
      '
      resources.ApplyResources(Me.TextBox_Tb23, "TextBox_Tb23")
      Me.TextBox_Tb23.Name = "TextBox_Tb23"
      '
      'TextBox_Tc23
      '
      resources.ApplyResources(Me.TextBox_Tc23, "TextBox_Tc23")
      Me.TextBox_Tc23.Name = "TextBox_Tc23"
      '
      'TextBox_Pb23
      '
      resources.ApplyResources(Me.TextBox_Pb23, "TextBox_Pb23")
      Me.TextBox_Pb23.Name = "TextBox_Pb23"
      '
      'TextBox_Pc23
      '
      resources.ApplyResources(Me.TextBox_Pc23, "TextBox_Pc23")
      Me.TextBox_Pc23.Name = "TextBox_Pc23"
      '
      'Label12
      '
      resources.ApplyResources(Me.Label12, "Label12")
      Me.Label12.Name = "Label12"
      '
      'TextBox_Tb22
      '
      resources.ApplyResources(Me.TextBox_Tb22, "TextBox_Tb22")
      Me.TextBox_Tb22.Name = "TextBox_Tb22"
      '
      'TextBox_Tc22
      '
      resources.ApplyResources(Me.TextBox_Tc22, "TextBox_Tc22")
      Me.TextBox_Tc22.Name = "TextBox_Tc22"
      '
      'TextBox_Pb22
      '
      resources.ApplyResources(Me.TextBox_Pb22, "TextBox_Pb22")
      Me.TextBox_Pb22.Name = "TextBox_Pb22"
      '
      'TextBox_Pc22
      '
      resources.ApplyResources(Me.TextBox_Pc22, "TextBox_Pc22")
      Me.TextBox_Pc22.Name = "TextBox_Pc22"
      '
      'Label13
      '
      resources.ApplyResources(Me.Label13, "Label13")
      Me.Label13.Name = "Label13"
      '
      'TextBox_Tb21
      '
      resources.ApplyResources(Me.TextBox_Tb21, "TextBox_Tb21")
      Me.TextBox_Tb21.Name = "TextBox_Tb21"
      '
      'TextBox_Tc21
      '
      resources.ApplyResources(Me.TextBox_Tc21, "TextBox_Tc21")
      Me.TextBox_Tc21.Name = "TextBox_Tc21"
      '
      'TextBox_Pb21
      '
      resources.ApplyResources(Me.TextBox_Pb21, "TextBox_Pb21")
      Me.TextBox_Pb21.Name = "TextBox_Pb21"
      '
      'TextBox_Pc21
      '
      resources.ApplyResources(Me.TextBox_Pc21, "TextBox_Pc21")
      Me.TextBox_Pc21.Name = "TextBox_Pc21"
      '
      'Label14
      '
      resources.ApplyResources(Me.Label14, "Label14")
      Me.Label14.Name = "Label14"
      '
      'TextBox_Tb20
      '
      resources.ApplyResources(Me.TextBox_Tb20, "TextBox_Tb20")
      Me.TextBox_Tb20.Name = "TextBox_Tb20"
      '
      'TextBox_Tc20
      '
      resources.ApplyResources(Me.TextBox_Tc20, "TextBox_Tc20")
      Me.TextBox_Tc20.Name = "TextBox_Tc20"
      '
      'TextBox_Pb20
      '
      resources.ApplyResources(Me.TextBox_Pb20, "TextBox_Pb20")
      Me.TextBox_Pb20.Name = "TextBox_Pb20"
      '
      'TextBox_Pc20
      '
      resources.ApplyResources(Me.TextBox_Pc20, "TextBox_Pc20")
      Me.TextBox_Pc20.Name = "TextBox_Pc20"
      '
      'Label15
      '
      resources.ApplyResources(Me.Label15, "Label15")
      Me.Label15.Name = "Label15"
      '
      'TextBox_Tb19
      '
      resources.ApplyResources(Me.TextBox_Tb19, "TextBox_Tb19")
      Me.TextBox_Tb19.Name = "TextBox_Tb19"
      '
      'TextBox_Tc19
      '
      resources.ApplyResources(Me.TextBox_Tc19, "TextBox_Tc19")
      Me.TextBox_Tc19.Name = "TextBox_Tc19"
      '
      'TextBox_Pb19
      '
      resources.ApplyResources(Me.TextBox_Pb19, "TextBox_Pb19")
      Me.TextBox_Pb19.Name = "TextBox_Pb19"
      '
      'TextBox_Pc19
      '
      resources.ApplyResources(Me.TextBox_Pc19, "TextBox_Pc19")
      Me.TextBox_Pc19.Name = "TextBox_Pc19"
      '
      'Label16
      '
      resources.ApplyResources(Me.Label16, "Label16")
      Me.Label16.Name = "Label16"
      '
      'TextBox_Tb15
      '
      resources.ApplyResources(Me.TextBox_Tb15, "TextBox_Tb15")
      Me.TextBox_Tb15.Name = "TextBox_Tb15"
      '
      'TextBox_Tc15
      '
      resources.ApplyResources(Me.TextBox_Tc15, "TextBox_Tc15")
      Me.TextBox_Tc15.Name = "TextBox_Tc15"
      '
      'TextBox_Pb15
      '
      resources.ApplyResources(Me.TextBox_Pb15, "TextBox_Pb15")
      Me.TextBox_Pb15.Name = "TextBox_Pb15"
      '
      'TextBox_Pc15
      '
      resources.ApplyResources(Me.TextBox_Pc15, "TextBox_Pc15")
      Me.TextBox_Pc15.Name = "TextBox_Pc15"
      '
      'Label17
      '
      resources.ApplyResources(Me.Label17, "Label17")
      Me.Label17.Name = "Label17"
      '
      'TextBox_Tb16
      '
      resources.ApplyResources(Me.TextBox_Tb16, "TextBox_Tb16")
      Me.TextBox_Tb16.Name = "TextBox_Tb16"
      '
      'TextBox_Tc16
      '
      resources.ApplyResources(Me.TextBox_Tc16, "TextBox_Tc16")
      Me.TextBox_Tc16.Name = "TextBox_Tc16"
      '
      'TextBox_Pb16
      '
      resources.ApplyResources(Me.TextBox_Pb16, "TextBox_Pb16")
      Me.TextBox_Pb16.Name = "TextBox_Pb16"
      '
      'TextBox_Pc16
      '
      resources.ApplyResources(Me.TextBox_Pc16, "TextBox_Pc16")
      Me.TextBox_Pc16.Name = "TextBox_Pc16"
      '
      'Label18
      '
      resources.ApplyResources(Me.Label18, "Label18")
      Me.Label18.Name = "Label18"
      '
      'TextBox_Tb17
      '
      resources.ApplyResources(Me.TextBox_Tb17, "TextBox_Tb17")
      Me.TextBox_Tb17.Name = "TextBox_Tb17"
      '
      'TextBox_Tc17
      '
      resources.ApplyResources(Me.TextBox_Tc17, "TextBox_Tc17")
      Me.TextBox_Tc17.Name = "TextBox_Tc17"
      '
      'TextBox_Pb17
      '
      resources.ApplyResources(Me.TextBox_Pb17, "TextBox_Pb17")
      Me.TextBox_Pb17.Name = "TextBox_Pb17"
      '
      'TextBox_Pc17
      '
      resources.ApplyResources(Me.TextBox_Pc17, "TextBox_Pc17")
      Me.TextBox_Pc17.Name = "TextBox_Pc17"
      '
      'Label19
      '
      resources.ApplyResources(Me.Label19, "Label19")
      Me.Label19.Name = "Label19"
      '
      'TextBox_Tb18
      '
      resources.ApplyResources(Me.TextBox_Tb18, "TextBox_Tb18")
      Me.TextBox_Tb18.Name = "TextBox_Tb18"
      '
      'TextBox_Tc18
      '
      resources.ApplyResources(Me.TextBox_Tc18, "TextBox_Tc18")
      Me.TextBox_Tc18.Name = "TextBox_Tc18"
      '
      'TextBox_Pb18
      '
      resources.ApplyResources(Me.TextBox_Pb18, "TextBox_Pb18")
      Me.TextBox_Pb18.Name = "TextBox_Pb18"
      '
      'TextBox_Pc18
      '
      resources.ApplyResources(Me.TextBox_Pc18, "TextBox_Pc18")
      Me.TextBox_Pc18.Name = "TextBox_Pc18"
      '
      'Label20
      '
      resources.ApplyResources(Me.Label20, "Label20")
      Me.Label20.Name = "Label20"
      '
      'TextBox_Tb1
      '
      resources.ApplyResources(Me.TextBox_Tb1, "TextBox_Tb1")
      Me.TextBox_Tb1.Name = "TextBox_Tb1"
      '
      'TextBox_Tc1
      '
      resources.ApplyResources(Me.TextBox_Tc1, "TextBox_Tc1")
      Me.TextBox_Tc1.Name = "TextBox_Tc1"
      '
      'TextBox_Pb1
      '
      resources.ApplyResources(Me.TextBox_Pb1, "TextBox_Pb1")
      Me.TextBox_Pb1.Name = "TextBox_Pb1"
      '
      'TextBox_Pc1
      '
      resources.ApplyResources(Me.TextBox_Pc1, "TextBox_Pc1")
      Me.TextBox_Pc1.Name = "TextBox_Pc1"
      '
      'Label21
      '
      resources.ApplyResources(Me.Label21, "Label21")
      Me.Label21.Name = "Label21"
      '
      'TextBox_Tb2
      '
      resources.ApplyResources(Me.TextBox_Tb2, "TextBox_Tb2")
      Me.TextBox_Tb2.Name = "TextBox_Tb2"
      '
      'TextBox_Tc2
      '
      resources.ApplyResources(Me.TextBox_Tc2, "TextBox_Tc2")
      Me.TextBox_Tc2.Name = "TextBox_Tc2"
      '
      'TextBox_Pb2
      '
      resources.ApplyResources(Me.TextBox_Pb2, "TextBox_Pb2")
      Me.TextBox_Pb2.Name = "TextBox_Pb2"
      '
      'TextBox_Pc2
      '
      resources.ApplyResources(Me.TextBox_Pc2, "TextBox_Pc2")
      Me.TextBox_Pc2.Name = "TextBox_Pc2"
      '
      'Label22
      '
      resources.ApplyResources(Me.Label22, "Label22")
      Me.Label22.Name = "Label22"
      '
      'TextBox_Tb3
      '
      resources.ApplyResources(Me.TextBox_Tb3, "TextBox_Tb3")
      Me.TextBox_Tb3.Name = "TextBox_Tb3"
      '
      'TextBox_Tc3
      '
      resources.ApplyResources(Me.TextBox_Tc3, "TextBox_Tc3")
      Me.TextBox_Tc3.Name = "TextBox_Tc3"
      '
      'TextBox_Pb3
      '
      resources.ApplyResources(Me.TextBox_Pb3, "TextBox_Pb3")
      Me.TextBox_Pb3.Name = "TextBox_Pb3"
      '
      'TextBox_Pc3
      '
      resources.ApplyResources(Me.TextBox_Pc3, "TextBox_Pc3")
      Me.TextBox_Pc3.Name = "TextBox_Pc3"
      '
      'Label23
      '
      resources.ApplyResources(Me.Label23, "Label23")
      Me.Label23.Name = "Label23"
      '
      'TextBox_Tb4
      '
      resources.ApplyResources(Me.TextBox_Tb4, "TextBox_Tb4")
      Me.TextBox_Tb4.Name = "TextBox_Tb4"
      '
      'TextBox_Tc4
      '
      resources.ApplyResources(Me.TextBox_Tc4, "TextBox_Tc4")
      Me.TextBox_Tc4.Name = "TextBox_Tc4"
      '
      'TextBox_Pb4
      '
      resources.ApplyResources(Me.TextBox_Pb4, "TextBox_Pb4")
      Me.TextBox_Pb4.Name = "TextBox_Pb4"
      '
      'TextBox_Pc4
      '
      resources.ApplyResources(Me.TextBox_Pc4, "TextBox_Pc4")
      Me.TextBox_Pc4.Name = "TextBox_Pc4"
      '
      'Label24
      '
      resources.ApplyResources(Me.Label24, "Label24")
      Me.Label24.Name = "Label24"
      '
      'TextBox_Tb5
      '
      resources.ApplyResources(Me.TextBox_Tb5, "TextBox_Tb5")
      Me.TextBox_Tb5.Name = "TextBox_Tb5"
      '
      'TextBox_Tc5
      '
      resources.ApplyResources(Me.TextBox_Tc5, "TextBox_Tc5")
      Me.TextBox_Tc5.Name = "TextBox_Tc5"
      '
      'TextBox_Pb5
      '
      resources.ApplyResources(Me.TextBox_Pb5, "TextBox_Pb5")
      Me.TextBox_Pb5.Name = "TextBox_Pb5"
      '
      'TextBox_Pc5
      '
      resources.ApplyResources(Me.TextBox_Pc5, "TextBox_Pc5")
      Me.TextBox_Pc5.Name = "TextBox_Pc5"
      '
      'Label25
      '
      resources.ApplyResources(Me.Label25, "Label25")
      Me.Label25.Name = "Label25"
      '
      'TextBox_Tb6
      '
      resources.ApplyResources(Me.TextBox_Tb6, "TextBox_Tb6")
      Me.TextBox_Tb6.Name = "TextBox_Tb6"
      '
      'TextBox_Tc6
      '
      resources.ApplyResources(Me.TextBox_Tc6, "TextBox_Tc6")
      Me.TextBox_Tc6.Name = "TextBox_Tc6"
      '
      'TextBox_Pb6
      '
      resources.ApplyResources(Me.TextBox_Pb6, "TextBox_Pb6")
      Me.TextBox_Pb6.Name = "TextBox_Pb6"
      '
      'TextBox_Pc6
      '
      resources.ApplyResources(Me.TextBox_Pc6, "TextBox_Pc6")
      Me.TextBox_Pc6.Name = "TextBox_Pc6"
      '
      'Label26
      '
      resources.ApplyResources(Me.Label26, "Label26")
      Me.Label26.Name = "Label26"
      '
      'TextBox_Tb7
      '
      resources.ApplyResources(Me.TextBox_Tb7, "TextBox_Tb7")
      Me.TextBox_Tb7.Name = "TextBox_Tb7"
      '
      'TextBox_Tc7
      '
      resources.ApplyResources(Me.TextBox_Tc7, "TextBox_Tc7")
      Me.TextBox_Tc7.Name = "TextBox_Tc7"
      '
      'TextBox_Pb7
      '
      resources.ApplyResources(Me.TextBox_Pb7, "TextBox_Pb7")
      Me.TextBox_Pb7.Name = "TextBox_Pb7"
      '
      'TextBox_Pc7
      '
      resources.ApplyResources(Me.TextBox_Pc7, "TextBox_Pc7")
      Me.TextBox_Pc7.Name = "TextBox_Pc7"
      '
      'Label27
      '
      resources.ApplyResources(Me.Label27, "Label27")
      Me.Label27.Name = "Label27"
      '
      'TextBox_Tb8
      '
      resources.ApplyResources(Me.TextBox_Tb8, "TextBox_Tb8")
      Me.TextBox_Tb8.Name = "TextBox_Tb8"
      '
      'TextBox_Tc8
      '
      resources.ApplyResources(Me.TextBox_Tc8, "TextBox_Tc8")
      Me.TextBox_Tc8.Name = "TextBox_Tc8"
      '
      'TextBox_Pb8
      '
      resources.ApplyResources(Me.TextBox_Pb8, "TextBox_Pb8")
      Me.TextBox_Pb8.Name = "TextBox_Pb8"
      '
      'TextBox_Pc8
      '
      resources.ApplyResources(Me.TextBox_Pc8, "TextBox_Pc8")
      Me.TextBox_Pc8.Name = "TextBox_Pc8"
      '
      'Label28
      '
      resources.ApplyResources(Me.Label28, "Label28")
      Me.Label28.Name = "Label28"
      '
      'TextBox_Tb9
      '
      resources.ApplyResources(Me.TextBox_Tb9, "TextBox_Tb9")
      Me.TextBox_Tb9.Name = "TextBox_Tb9"
      '
      'TextBox_Tc9
      '
      resources.ApplyResources(Me.TextBox_Tc9, "TextBox_Tc9")
      Me.TextBox_Tc9.Name = "TextBox_Tc9"
      '
      'TextBox_Pb9
      '
      resources.ApplyResources(Me.TextBox_Pb9, "TextBox_Pb9")
      Me.TextBox_Pb9.Name = "TextBox_Pb9"
      '
      'TextBox_Pc9
      '
      resources.ApplyResources(Me.TextBox_Pc9, "TextBox_Pc9")
      Me.TextBox_Pc9.Name = "TextBox_Pc9"
      '
      'Label29
      '
      resources.ApplyResources(Me.Label29, "Label29")
      Me.Label29.Name = "Label29"
      '
      'TextBox_Tb10
      '
      resources.ApplyResources(Me.TextBox_Tb10, "TextBox_Tb10")
      Me.TextBox_Tb10.Name = "TextBox_Tb10"
      '
      'TextBox_Tc10
      '
      resources.ApplyResources(Me.TextBox_Tc10, "TextBox_Tc10")
      Me.TextBox_Tc10.Name = "TextBox_Tc10"
      '
      'TextBox_Pb10
      '
      resources.ApplyResources(Me.TextBox_Pb10, "TextBox_Pb10")
      Me.TextBox_Pb10.Name = "TextBox_Pb10"
      '
      'TextBox_Pc10
      '
      resources.ApplyResources(Me.TextBox_Pc10, "TextBox_Pc10")
      Me.TextBox_Pc10.Name = "TextBox_Pc10"
      '
      'Label30
      '
      resources.ApplyResources(Me.Label30, "Label30")
      Me.Label30.Name = "Label30"
      '
      'TextBox_Tb11
      '
      resources.ApplyResources(Me.TextBox_Tb11, "TextBox_Tb11")
      Me.TextBox_Tb11.Name = "TextBox_Tb11"
      '
      'TextBox_Tc11
      '
      resources.ApplyResources(Me.TextBox_Tc11, "TextBox_Tc11")
      Me.TextBox_Tc11.Name = "TextBox_Tc11"
      '
      'TextBox_Pb11
      '
      resources.ApplyResources(Me.TextBox_Pb11, "TextBox_Pb11")
      Me.TextBox_Pb11.Name = "TextBox_Pb11"
      '
      'TextBox_Pc11
      '
      resources.ApplyResources(Me.TextBox_Pc11, "TextBox_Pc11")
      Me.TextBox_Pc11.Name = "TextBox_Pc11"
      '
      'Label31
      '
      resources.ApplyResources(Me.Label31, "Label31")
      Me.Label31.Name = "Label31"
      '
      'TextBox_Tb12
      '
      resources.ApplyResources(Me.TextBox_Tb12, "TextBox_Tb12")
      Me.TextBox_Tb12.Name = "TextBox_Tb12"
      '
      'TextBox_Tc12
      '
      resources.ApplyResources(Me.TextBox_Tc12, "TextBox_Tc12")
      Me.TextBox_Tc12.Name = "TextBox_Tc12"
      '
      'TextBox_Pb12
      '
      resources.ApplyResources(Me.TextBox_Pb12, "TextBox_Pb12")
      Me.TextBox_Pb12.Name = "TextBox_Pb12"
      '
      'TextBox_Pc12
      '
      resources.ApplyResources(Me.TextBox_Pc12, "TextBox_Pc12")
      Me.TextBox_Pc12.Name = "TextBox_Pc12"
      '
      'Label32
      '
      resources.ApplyResources(Me.Label32, "Label32")
      Me.Label32.Name = "Label32"
      '
      'TextBox_Tb13
      '
      resources.ApplyResources(Me.TextBox_Tb13, "TextBox_Tb13")
      Me.TextBox_Tb13.Name = "TextBox_Tb13"
      '
      'TextBox_Tc13
      '
      resources.ApplyResources(Me.TextBox_Tc13, "TextBox_Tc13")
      Me.TextBox_Tc13.Name = "TextBox_Tc13"
      '
      'TextBox_Pb13
      '
      resources.ApplyResources(Me.TextBox_Pb13, "TextBox_Pb13")
      Me.TextBox_Pb13.Name = "TextBox_Pb13"
      '
      'TextBox_Pc13
      '
      resources.ApplyResources(Me.TextBox_Pc13, "TextBox_Pc13")
      Me.TextBox_Pc13.Name = "TextBox_Pc13"
      '
      'Label33
      '
      resources.ApplyResources(Me.Label33, "Label33")
      Me.Label33.Name = "Label33"
      '
      'TextBox_Tb14
      '
      resources.ApplyResources(Me.TextBox_Tb14, "TextBox_Tb14")
      Me.TextBox_Tb14.Name = "TextBox_Tb14"
      '
      'TextBox_Tc14
      '
      resources.ApplyResources(Me.TextBox_Tc14, "TextBox_Tc14")
      Me.TextBox_Tc14.Name = "TextBox_Tc14"
      '
      'TextBox_Pb14
      '
      resources.ApplyResources(Me.TextBox_Pb14, "TextBox_Pb14")
      Me.TextBox_Pb14.Name = "TextBox_Pb14"
      '
      'TextBox_Pc14
      '
      resources.ApplyResources(Me.TextBox_Pc14, "TextBox_Pc14")
      Me.TextBox_Pc14.Name = "TextBox_Pc14"
      '
      'Label34
      '
      resources.ApplyResources(Me.Label34, "Label34")
      Me.Label34.Name = "Label34"
      '
      'Label35
      '
      resources.ApplyResources(Me.Label35, "Label35")
      Me.Label35.Name = "Label35"
      '
      'Label36
      '
      resources.ApplyResources(Me.Label36, "Label36")
      Me.Label36.Name = "Label36"
      '
      'Label37
      '
      resources.ApplyResources(Me.Label37, "Label37")
      Me.Label37.Name = "Label37"
      '
      'Label38
      '
      resources.ApplyResources(Me.Label38, "Label38")
      Me.Label38.Name = "Label38"
      '
      'Label39
      '
      resources.ApplyResources(Me.Label39, "Label39")
      Me.Label39.Name = "Label39"
      '
      'Label40
      '
      resources.ApplyResources(Me.Label40, "Label40")
      Me.Label40.Name = "Label40"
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
      'GroupBox4
      '
      resources.ApplyResources(Me.GroupBox4, "GroupBox4")
      Me.GroupBox4.Name = "GroupBox4"
      Me.GroupBox4.TabStop = False
      '
      'Calculator_Button
      '
      resources.ApplyResources(Me.Calculator_Button, "Calculator_Button")
      Me.Calculator_Button.Name = "Calculator_Button"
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
      resources.ApplyResources(Me.TabPage1, "TabPage1")
      Me.TabPage1.Controls.Add(Me.TextBox_Pb23)
      Me.TabPage1.Controls.Add(Me.Calculator_Button)
      Me.TabPage1.Controls.Add(Me.Label39)
      Me.TabPage1.Controls.Add(Me.Label40)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb1)
      Me.TabPage1.Controls.Add(Me.Label1)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc1)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb1)
      Me.TabPage1.Controls.Add(Me.Label2)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc1)
      Me.TabPage1.Controls.Add(Me.Label3)
      Me.TabPage1.Controls.Add(Me.Label21)
      Me.TabPage1.Controls.Add(Me.Label4)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb2)
      Me.TabPage1.Controls.Add(Me.Label6)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc2)
      Me.TabPage1.Controls.Add(Me.Label5)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb2)
      Me.TabPage1.Controls.Add(Me.Label7)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc2)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc28)
      Me.TabPage1.Controls.Add(Me.Label22)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb28)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb3)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc28)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc3)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb28)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb3)
      Me.TabPage1.Controls.Add(Me.Label8)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc3)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc27)
      Me.TabPage1.Controls.Add(Me.Label23)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb27)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb4)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc27)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc4)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb27)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb4)
      Me.TabPage1.Controls.Add(Me.Label9)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc4)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc26)
      Me.TabPage1.Controls.Add(Me.Label24)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb26)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb5)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc26)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc5)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb26)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb5)
      Me.TabPage1.Controls.Add(Me.Label10)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc5)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc25)
      Me.TabPage1.Controls.Add(Me.Label25)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb25)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb6)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc25)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc6)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb25)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb6)
      Me.TabPage1.Controls.Add(Me.Label11)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc6)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc24)
      Me.TabPage1.Controls.Add(Me.Label26)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb24)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb7)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc24)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc7)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb24)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb7)
      Me.TabPage1.Controls.Add(Me.Label12)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc7)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc23)
      Me.TabPage1.Controls.Add(Me.Label27)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc23)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb8)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb23)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc8)
      Me.TabPage1.Controls.Add(Me.Label13)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb8)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc22)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc8)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb22)
      Me.TabPage1.Controls.Add(Me.Label28)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc22)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb9)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb22)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc9)
      Me.TabPage1.Controls.Add(Me.Label14)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb9)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc21)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc9)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb21)
      Me.TabPage1.Controls.Add(Me.Label29)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc21)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb10)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb21)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc10)
      Me.TabPage1.Controls.Add(Me.Label15)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb10)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc20)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc10)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb20)
      Me.TabPage1.Controls.Add(Me.Label30)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc20)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb11)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb20)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc11)
      Me.TabPage1.Controls.Add(Me.Label16)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb11)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc19)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc11)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb19)
      Me.TabPage1.Controls.Add(Me.Label31)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc19)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb12)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb19)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc12)
      Me.TabPage1.Controls.Add(Me.Label20)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb12)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc18)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc12)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb18)
      Me.TabPage1.Controls.Add(Me.Label32)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc18)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb13)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb18)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc13)
      Me.TabPage1.Controls.Add(Me.Label19)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb13)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc17)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc13)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb17)
      Me.TabPage1.Controls.Add(Me.Label33)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc17)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb14)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb17)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc14)
      Me.TabPage1.Controls.Add(Me.Label18)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb14)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc16)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc14)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb16)
      Me.TabPage1.Controls.Add(Me.Label34)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc16)
      Me.TabPage1.Controls.Add(Me.Label35)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb16)
      Me.TabPage1.Controls.Add(Me.Label36)
      Me.TabPage1.Controls.Add(Me.Label17)
      Me.TabPage1.Controls.Add(Me.Label37)
      Me.TabPage1.Controls.Add(Me.TextBox_Pc15)
      Me.TabPage1.Controls.Add(Me.Label38)
      Me.TabPage1.Controls.Add(Me.TextBox_Pb15)
      Me.TabPage1.Controls.Add(Me.TextBox_Tb15)
      Me.TabPage1.Controls.Add(Me.TextBox_Tc15)
      Me.TabPage1.Controls.Add(Me.GroupBox1)
      Me.TabPage1.Controls.Add(Me.GroupBox2)
      Me.TabPage1.Controls.Add(Me.GroupBox3)
      Me.TabPage1.Controls.Add(Me.GroupBox4)
      Me.TabPage1.Name = "TabPage1"
      Me.TabPage1.UseVisualStyleBackColor = True
      '
      'TabPage2
      '
      resources.ApplyResources(Me.TabPage2, "TabPage2")
      Me.TabPage2.Controls.Add(Me.Label42)
      Me.TabPage2.Controls.Add(Me.Label43)
      Me.TabPage2.Controls.Add(Me.TextBox2_T1)
      Me.TabPage2.Controls.Add(Me.Label45)
      Me.TabPage2.Controls.Add(Me.TextBox2_P1)
      Me.TabPage2.Controls.Add(Me.Label46)
      Me.TabPage2.Controls.Add(Me.Label47)
      Me.TabPage2.Controls.Add(Me.Label49)
      Me.TabPage2.Controls.Add(Me.TextBox2_T2)
      Me.TabPage2.Controls.Add(Me.Label51)
      Me.TabPage2.Controls.Add(Me.TextBox2_P2)
      Me.TabPage2.Controls.Add(Me.TextBox2_P28)
      Me.TabPage2.Controls.Add(Me.Label52)
      Me.TabPage2.Controls.Add(Me.TextBox2_T28)
      Me.TabPage2.Controls.Add(Me.TextBox2_T3)
      Me.TabPage2.Controls.Add(Me.Label53)
      Me.TabPage2.Controls.Add(Me.TextBox2_P3)
      Me.TabPage2.Controls.Add(Me.TextBox2_P27)
      Me.TabPage2.Controls.Add(Me.Label54)
      Me.TabPage2.Controls.Add(Me.TextBox2_T27)
      Me.TabPage2.Controls.Add(Me.TextBox2_T4)
      Me.TabPage2.Controls.Add(Me.Label55)
      Me.TabPage2.Controls.Add(Me.TextBox2_P4)
      Me.TabPage2.Controls.Add(Me.TextBox2_P26)
      Me.TabPage2.Controls.Add(Me.Label56)
      Me.TabPage2.Controls.Add(Me.TextBox2_T26)
      Me.TabPage2.Controls.Add(Me.TextBox2_T5)
      Me.TabPage2.Controls.Add(Me.Label57)
      Me.TabPage2.Controls.Add(Me.TextBox2_P5)
      Me.TabPage2.Controls.Add(Me.TextBox2_P25)
      Me.TabPage2.Controls.Add(Me.Label58)
      Me.TabPage2.Controls.Add(Me.TextBox2_T25)
      Me.TabPage2.Controls.Add(Me.TextBox2_T6)
      Me.TabPage2.Controls.Add(Me.Label59)
      Me.TabPage2.Controls.Add(Me.TextBox2_P6)
      Me.TabPage2.Controls.Add(Me.TextBox2_P24)
      Me.TabPage2.Controls.Add(Me.Label60)
      Me.TabPage2.Controls.Add(Me.TextBox2_T24)
      Me.TabPage2.Controls.Add(Me.TextBox2_T7)
      Me.TabPage2.Controls.Add(Me.Label61)
      Me.TabPage2.Controls.Add(Me.TextBox2_P7)
      Me.TabPage2.Controls.Add(Me.TextBox2_P23)
      Me.TabPage2.Controls.Add(Me.Label62)
      Me.TabPage2.Controls.Add(Me.TextBox2_T23)
      Me.TabPage2.Controls.Add(Me.TextBox2_T8)
      Me.TabPage2.Controls.Add(Me.Label63)
      Me.TabPage2.Controls.Add(Me.TextBox2_P22)
      Me.TabPage2.Controls.Add(Me.TextBox2_P8)
      Me.TabPage2.Controls.Add(Me.Label64)
      Me.TabPage2.Controls.Add(Me.TextBox2_T22)
      Me.TabPage2.Controls.Add(Me.TextBox2_T9)
      Me.TabPage2.Controls.Add(Me.Label65)
      Me.TabPage2.Controls.Add(Me.TextBox2_P21)
      Me.TabPage2.Controls.Add(Me.TextBox2_P9)
      Me.TabPage2.Controls.Add(Me.Label66)
      Me.TabPage2.Controls.Add(Me.TextBox2_T21)
      Me.TabPage2.Controls.Add(Me.TextBox2_T10)
      Me.TabPage2.Controls.Add(Me.Label67)
      Me.TabPage2.Controls.Add(Me.TextBox2_P20)
      Me.TabPage2.Controls.Add(Me.TextBox2_P10)
      Me.TabPage2.Controls.Add(Me.Label68)
      Me.TabPage2.Controls.Add(Me.TextBox2_T20)
      Me.TabPage2.Controls.Add(Me.TextBox2_T11)
      Me.TabPage2.Controls.Add(Me.Label69)
      Me.TabPage2.Controls.Add(Me.TextBox2_P19)
      Me.TabPage2.Controls.Add(Me.TextBox2_P11)
      Me.TabPage2.Controls.Add(Me.Label70)
      Me.TabPage2.Controls.Add(Me.TextBox2_T19)
      Me.TabPage2.Controls.Add(Me.TextBox2_T12)
      Me.TabPage2.Controls.Add(Me.Label71)
      Me.TabPage2.Controls.Add(Me.TextBox2_P18)
      Me.TabPage2.Controls.Add(Me.TextBox2_P12)
      Me.TabPage2.Controls.Add(Me.Label72)
      Me.TabPage2.Controls.Add(Me.TextBox2_T18)
      Me.TabPage2.Controls.Add(Me.TextBox2_T13)
      Me.TabPage2.Controls.Add(Me.Label73)
      Me.TabPage2.Controls.Add(Me.TextBox2_P17)
      Me.TabPage2.Controls.Add(Me.TextBox2_P13)
      Me.TabPage2.Controls.Add(Me.Label74)
      Me.TabPage2.Controls.Add(Me.TextBox2_T17)
      Me.TabPage2.Controls.Add(Me.TextBox2_T14)
      Me.TabPage2.Controls.Add(Me.Label75)
      Me.TabPage2.Controls.Add(Me.TextBox2_P16)
      Me.TabPage2.Controls.Add(Me.TextBox2_P14)
      Me.TabPage2.Controls.Add(Me.Label76)
      Me.TabPage2.Controls.Add(Me.TextBox2_T16)
      Me.TabPage2.Controls.Add(Me.Label78)
      Me.TabPage2.Controls.Add(Me.Label79)
      Me.TabPage2.Controls.Add(Me.TextBox2_P15)
      Me.TabPage2.Controls.Add(Me.Label81)
      Me.TabPage2.Controls.Add(Me.TextBox2_T15)
      Me.TabPage2.Controls.Add(Me.GroupBox5)
      Me.TabPage2.Controls.Add(Me.GroupBox6)
      Me.TabPage2.Controls.Add(Me.GroupBox7)
      Me.TabPage2.Controls.Add(Me.GroupBox8)
      Me.TabPage2.Controls.Add(Me.Label41)
      Me.TabPage2.Name = "TabPage2"
      Me.TabPage2.UseVisualStyleBackColor = True
      '
      'Label42
      '
      resources.ApplyResources(Me.Label42, "Label42")
      Me.Label42.Name = "Label42"
      '
      'Label43
      '
      resources.ApplyResources(Me.Label43, "Label43")
      Me.Label43.Name = "Label43"
      '
      'TextBox2_T1
      '
      resources.ApplyResources(Me.TextBox2_T1, "TextBox2_T1")
      Me.TextBox2_T1.Name = "TextBox2_T1"
      '
      'Label45
      '
      resources.ApplyResources(Me.Label45, "Label45")
      Me.Label45.Name = "Label45"
      '
      'TextBox2_P1
      '
      resources.ApplyResources(Me.TextBox2_P1, "TextBox2_P1")
      Me.TextBox2_P1.Name = "TextBox2_P1"
      '
      'Label46
      '
      resources.ApplyResources(Me.Label46, "Label46")
      Me.Label46.Name = "Label46"
      '
      'Label47
      '
      resources.ApplyResources(Me.Label47, "Label47")
      Me.Label47.Name = "Label47"
      '
      'Label49
      '
      resources.ApplyResources(Me.Label49, "Label49")
      Me.Label49.Name = "Label49"
      '
      'TextBox2_T2
      '
      resources.ApplyResources(Me.TextBox2_T2, "TextBox2_T2")
      Me.TextBox2_T2.Name = "TextBox2_T2"
      '
      'Label51
      '
      resources.ApplyResources(Me.Label51, "Label51")
      Me.Label51.Name = "Label51"
      '
      'TextBox2_P2
      '
      resources.ApplyResources(Me.TextBox2_P2, "TextBox2_P2")
      Me.TextBox2_P2.Name = "TextBox2_P2"
      '
      'TextBox2_P28
      '
      resources.ApplyResources(Me.TextBox2_P28, "TextBox2_P28")
      Me.TextBox2_P28.Name = "TextBox2_P28"
      '
      'Label52
      '
      resources.ApplyResources(Me.Label52, "Label52")
      Me.Label52.Name = "Label52"
      '
      'TextBox2_T28
      '
      resources.ApplyResources(Me.TextBox2_T28, "TextBox2_T28")
      Me.TextBox2_T28.Name = "TextBox2_T28"
      '
      'TextBox2_T3
      '
      resources.ApplyResources(Me.TextBox2_T3, "TextBox2_T3")
      Me.TextBox2_T3.Name = "TextBox2_T3"
      '
      'Label53
      '
      resources.ApplyResources(Me.Label53, "Label53")
      Me.Label53.Name = "Label53"
      '
      'TextBox2_P3
      '
      resources.ApplyResources(Me.TextBox2_P3, "TextBox2_P3")
      Me.TextBox2_P3.Name = "TextBox2_P3"
      '
      'TextBox2_P27
      '
      resources.ApplyResources(Me.TextBox2_P27, "TextBox2_P27")
      Me.TextBox2_P27.Name = "TextBox2_P27"
      '
      'Label54
      '
      resources.ApplyResources(Me.Label54, "Label54")
      Me.Label54.Name = "Label54"
      '
      'TextBox2_T27
      '
      resources.ApplyResources(Me.TextBox2_T27, "TextBox2_T27")
      Me.TextBox2_T27.Name = "TextBox2_T27"
      '
      'TextBox2_T4
      '
      resources.ApplyResources(Me.TextBox2_T4, "TextBox2_T4")
      Me.TextBox2_T4.Name = "TextBox2_T4"
      '
      'Label55
      '
      resources.ApplyResources(Me.Label55, "Label55")
      Me.Label55.Name = "Label55"
      '
      'TextBox2_P4
      '
      resources.ApplyResources(Me.TextBox2_P4, "TextBox2_P4")
      Me.TextBox2_P4.Name = "TextBox2_P4"
      '
      'TextBox2_P26
      '
      resources.ApplyResources(Me.TextBox2_P26, "TextBox2_P26")
      Me.TextBox2_P26.Name = "TextBox2_P26"
      '
      'Label56
      '
      resources.ApplyResources(Me.Label56, "Label56")
      Me.Label56.Name = "Label56"
      '
      'TextBox2_T26
      '
      resources.ApplyResources(Me.TextBox2_T26, "TextBox2_T26")
      Me.TextBox2_T26.Name = "TextBox2_T26"
      '
      'TextBox2_T5
      '
      resources.ApplyResources(Me.TextBox2_T5, "TextBox2_T5")
      Me.TextBox2_T5.Name = "TextBox2_T5"
      '
      'Label57
      '
      resources.ApplyResources(Me.Label57, "Label57")
      Me.Label57.Name = "Label57"
      '
      'TextBox2_P5
      '
      resources.ApplyResources(Me.TextBox2_P5, "TextBox2_P5")
      Me.TextBox2_P5.Name = "TextBox2_P5"
      '
      'TextBox2_P25
      '
      resources.ApplyResources(Me.TextBox2_P25, "TextBox2_P25")
      Me.TextBox2_P25.Name = "TextBox2_P25"
      '
      'Label58
      '
      resources.ApplyResources(Me.Label58, "Label58")
      Me.Label58.Name = "Label58"
      '
      'TextBox2_T25
      '
      resources.ApplyResources(Me.TextBox2_T25, "TextBox2_T25")
      Me.TextBox2_T25.Name = "TextBox2_T25"
      '
      'TextBox2_T6
      '
      resources.ApplyResources(Me.TextBox2_T6, "TextBox2_T6")
      Me.TextBox2_T6.Name = "TextBox2_T6"
      '
      'Label59
      '
      resources.ApplyResources(Me.Label59, "Label59")
      Me.Label59.Name = "Label59"
      '
      'TextBox2_P6
      '
      resources.ApplyResources(Me.TextBox2_P6, "TextBox2_P6")
      Me.TextBox2_P6.Name = "TextBox2_P6"
      '
      'TextBox2_P24
      '
      resources.ApplyResources(Me.TextBox2_P24, "TextBox2_P24")
      Me.TextBox2_P24.Name = "TextBox2_P24"
      '
      'Label60
      '
      resources.ApplyResources(Me.Label60, "Label60")
      Me.Label60.Name = "Label60"
      '
      'TextBox2_T24
      '
      resources.ApplyResources(Me.TextBox2_T24, "TextBox2_T24")
      Me.TextBox2_T24.Name = "TextBox2_T24"
      '
      'TextBox2_T7
      '
      resources.ApplyResources(Me.TextBox2_T7, "TextBox2_T7")
      Me.TextBox2_T7.Name = "TextBox2_T7"
      '
      'Label61
      '
      resources.ApplyResources(Me.Label61, "Label61")
      Me.Label61.Name = "Label61"
      '
      'TextBox2_P7
      '
      resources.ApplyResources(Me.TextBox2_P7, "TextBox2_P7")
      Me.TextBox2_P7.Name = "TextBox2_P7"
      '
      'TextBox2_P23
      '
      resources.ApplyResources(Me.TextBox2_P23, "TextBox2_P23")
      Me.TextBox2_P23.Name = "TextBox2_P23"
      '
      'Label62
      '
      resources.ApplyResources(Me.Label62, "Label62")
      Me.Label62.Name = "Label62"
      '
      'TextBox2_T23
      '
      resources.ApplyResources(Me.TextBox2_T23, "TextBox2_T23")
      Me.TextBox2_T23.Name = "TextBox2_T23"
      '
      'TextBox2_T8
      '
      resources.ApplyResources(Me.TextBox2_T8, "TextBox2_T8")
      Me.TextBox2_T8.Name = "TextBox2_T8"
      '
      'Label63
      '
      resources.ApplyResources(Me.Label63, "Label63")
      Me.Label63.Name = "Label63"
      '
      'TextBox2_P22
      '
      resources.ApplyResources(Me.TextBox2_P22, "TextBox2_P22")
      Me.TextBox2_P22.Name = "TextBox2_P22"
      '
      'TextBox2_P8
      '
      resources.ApplyResources(Me.TextBox2_P8, "TextBox2_P8")
      Me.TextBox2_P8.Name = "TextBox2_P8"
      '
      'Label64
      '
      resources.ApplyResources(Me.Label64, "Label64")
      Me.Label64.Name = "Label64"
      '
      'TextBox2_T22
      '
      resources.ApplyResources(Me.TextBox2_T22, "TextBox2_T22")
      Me.TextBox2_T22.Name = "TextBox2_T22"
      '
      'TextBox2_T9
      '
      resources.ApplyResources(Me.TextBox2_T9, "TextBox2_T9")
      Me.TextBox2_T9.Name = "TextBox2_T9"
      '
      'Label65
      '
      resources.ApplyResources(Me.Label65, "Label65")
      Me.Label65.Name = "Label65"
      '
      'TextBox2_P21
      '
      resources.ApplyResources(Me.TextBox2_P21, "TextBox2_P21")
      Me.TextBox2_P21.Name = "TextBox2_P21"
      '
      'TextBox2_P9
      '
      resources.ApplyResources(Me.TextBox2_P9, "TextBox2_P9")
      Me.TextBox2_P9.Name = "TextBox2_P9"
      '
      'Label66
      '
      resources.ApplyResources(Me.Label66, "Label66")
      Me.Label66.Name = "Label66"
      '
      'TextBox2_T21
      '
      resources.ApplyResources(Me.TextBox2_T21, "TextBox2_T21")
      Me.TextBox2_T21.Name = "TextBox2_T21"
      '
      'TextBox2_T10
      '
      resources.ApplyResources(Me.TextBox2_T10, "TextBox2_T10")
      Me.TextBox2_T10.Name = "TextBox2_T10"
      '
      'Label67
      '
      resources.ApplyResources(Me.Label67, "Label67")
      Me.Label67.Name = "Label67"
      '
      'TextBox2_P20
      '
      resources.ApplyResources(Me.TextBox2_P20, "TextBox2_P20")
      Me.TextBox2_P20.Name = "TextBox2_P20"
      '
      'TextBox2_P10
      '
      resources.ApplyResources(Me.TextBox2_P10, "TextBox2_P10")
      Me.TextBox2_P10.Name = "TextBox2_P10"
      '
      'Label68
      '
      resources.ApplyResources(Me.Label68, "Label68")
      Me.Label68.Name = "Label68"
      '
      'TextBox2_T20
      '
      resources.ApplyResources(Me.TextBox2_T20, "TextBox2_T20")
      Me.TextBox2_T20.Name = "TextBox2_T20"
      '
      'TextBox2_T11
      '
      resources.ApplyResources(Me.TextBox2_T11, "TextBox2_T11")
      Me.TextBox2_T11.Name = "TextBox2_T11"
      '
      'Label69
      '
      resources.ApplyResources(Me.Label69, "Label69")
      Me.Label69.Name = "Label69"
      '
      'TextBox2_P19
      '
      resources.ApplyResources(Me.TextBox2_P19, "TextBox2_P19")
      Me.TextBox2_P19.Name = "TextBox2_P19"
      '
      'TextBox2_P11
      '
      resources.ApplyResources(Me.TextBox2_P11, "TextBox2_P11")
      Me.TextBox2_P11.Name = "TextBox2_P11"
      '
      'Label70
      '
      resources.ApplyResources(Me.Label70, "Label70")
      Me.Label70.Name = "Label70"
      '
      'TextBox2_T19
      '
      resources.ApplyResources(Me.TextBox2_T19, "TextBox2_T19")
      Me.TextBox2_T19.Name = "TextBox2_T19"
      '
      'TextBox2_T12
      '
      resources.ApplyResources(Me.TextBox2_T12, "TextBox2_T12")
      Me.TextBox2_T12.Name = "TextBox2_T12"
      '
      'Label71
      '
      resources.ApplyResources(Me.Label71, "Label71")
      Me.Label71.Name = "Label71"
      '
      'TextBox2_P18
      '
      resources.ApplyResources(Me.TextBox2_P18, "TextBox2_P18")
      Me.TextBox2_P18.Name = "TextBox2_P18"
      '
      'TextBox2_P12
      '
      resources.ApplyResources(Me.TextBox2_P12, "TextBox2_P12")
      Me.TextBox2_P12.Name = "TextBox2_P12"
      '
      'Label72
      '
      resources.ApplyResources(Me.Label72, "Label72")
      Me.Label72.Name = "Label72"
      '
      'TextBox2_T18
      '
      resources.ApplyResources(Me.TextBox2_T18, "TextBox2_T18")
      Me.TextBox2_T18.Name = "TextBox2_T18"
      '
      'TextBox2_T13
      '
      resources.ApplyResources(Me.TextBox2_T13, "TextBox2_T13")
      Me.TextBox2_T13.Name = "TextBox2_T13"
      '
      'Label73
      '
      resources.ApplyResources(Me.Label73, "Label73")
      Me.Label73.Name = "Label73"
      '
      'TextBox2_P17
      '
      resources.ApplyResources(Me.TextBox2_P17, "TextBox2_P17")
      Me.TextBox2_P17.Name = "TextBox2_P17"
      '
      'TextBox2_P13
      '
      resources.ApplyResources(Me.TextBox2_P13, "TextBox2_P13")
      Me.TextBox2_P13.Name = "TextBox2_P13"
      '
      'Label74
      '
      resources.ApplyResources(Me.Label74, "Label74")
      Me.Label74.Name = "Label74"
      '
      'TextBox2_T17
      '
      resources.ApplyResources(Me.TextBox2_T17, "TextBox2_T17")
      Me.TextBox2_T17.Name = "TextBox2_T17"
      '
      'TextBox2_T14
      '
      resources.ApplyResources(Me.TextBox2_T14, "TextBox2_T14")
      Me.TextBox2_T14.Name = "TextBox2_T14"
      '
      'Label75
      '
      resources.ApplyResources(Me.Label75, "Label75")
      Me.Label75.Name = "Label75"
      '
      'TextBox2_P16
      '
      resources.ApplyResources(Me.TextBox2_P16, "TextBox2_P16")
      Me.TextBox2_P16.Name = "TextBox2_P16"
      '
      'TextBox2_P14
      '
      resources.ApplyResources(Me.TextBox2_P14, "TextBox2_P14")
      Me.TextBox2_P14.Name = "TextBox2_P14"
      '
      'Label76
      '
      resources.ApplyResources(Me.Label76, "Label76")
      Me.Label76.Name = "Label76"
      '
      'TextBox2_T16
      '
      resources.ApplyResources(Me.TextBox2_T16, "TextBox2_T16")
      Me.TextBox2_T16.Name = "TextBox2_T16"
      '
      'Label78
      '
      resources.ApplyResources(Me.Label78, "Label78")
      Me.Label78.Name = "Label78"
      '
      'Label79
      '
      resources.ApplyResources(Me.Label79, "Label79")
      Me.Label79.Name = "Label79"
      '
      'TextBox2_P15
      '
      resources.ApplyResources(Me.TextBox2_P15, "TextBox2_P15")
      Me.TextBox2_P15.Name = "TextBox2_P15"
      '
      'Label81
      '
      resources.ApplyResources(Me.Label81, "Label81")
      Me.Label81.Name = "Label81"
      '
      'TextBox2_T15
      '
      resources.ApplyResources(Me.TextBox2_T15, "TextBox2_T15")
      Me.TextBox2_T15.Name = "TextBox2_T15"
      '
      'GroupBox5
      '
      resources.ApplyResources(Me.GroupBox5, "GroupBox5")
      Me.GroupBox5.Controls.Add(Me.Label44)
      Me.GroupBox5.Name = "GroupBox5"
      Me.GroupBox5.TabStop = False
      '
      'Label44
      '
      resources.ApplyResources(Me.Label44, "Label44")
      Me.Label44.Name = "Label44"
      '
      'GroupBox6
      '
      resources.ApplyResources(Me.GroupBox6, "GroupBox6")
      Me.GroupBox6.Name = "GroupBox6"
      Me.GroupBox6.TabStop = False
      '
      'GroupBox7
      '
      resources.ApplyResources(Me.GroupBox7, "GroupBox7")
      Me.GroupBox7.Name = "GroupBox7"
      Me.GroupBox7.TabStop = False
      '
      'GroupBox8
      '
      resources.ApplyResources(Me.GroupBox8, "GroupBox8")
      Me.GroupBox8.Name = "GroupBox8"
      Me.GroupBox8.TabStop = False
      '
      'Label41
      '
      resources.ApplyResources(Me.Label41, "Label41")
      Me.Label41.Name = "Label41"
      '
      'Form_Profilowanie2
      '
      resources.ApplyResources(Me, "$this")
      Me.Controls.Add(Me.TabControl1)
      Me.Controls.Add(Me.Button_OK)
      Me.Controls.Add(Me.CheckBox_JestProfil)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.KeyPreview = True
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "Form_Profilowanie2"
      Me.ShowInTaskbar = False
      Me.TabControl1.ResumeLayout(False)
      Me.TabPage1.ResumeLayout(False)
      Me.TabPage1.PerformLayout()
      Me.TabPage2.ResumeLayout(False)
      Me.TabPage2.PerformLayout()
      Me.GroupBox5.ResumeLayout(False)
      Me.ResumeLayout(False)
      Me.PerformLayout()

    End Sub

  End Class
