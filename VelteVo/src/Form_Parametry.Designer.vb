<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Parametry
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Parametry))
        Me.Button_OK = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.RestoreSwitchAfterRemoveRoute_CheckBox = New System.Windows.Forms.CheckBox
        Me.FeedbackTime_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label28 = New System.Windows.Forms.Label
        Me.SwitchDelay_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label27 = New System.Windows.Forms.Label
        Me.SelectFirstRoute_CheckBox = New System.Windows.Forms.CheckBox
        Me.CheckBox_HideStopButton = New System.Windows.Forms.CheckBox
        Me.PgUpPgDownReverse_CheckBox = New System.Windows.Forms.CheckBox
        Me.SaveState_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label26 = New System.Windows.Forms.Label
        Me.ManualControlAllEngines_CheckBox = New System.Windows.Forms.CheckBox
        Me.ComboBox_Language = New System.Windows.Forms.ComboBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.CheckBox_ZatrzymajMakiete = New System.Windows.Forms.CheckBox
        Me.CheckBox_WczytajPlansze = New System.Windows.Forms.CheckBox
        Me.CheckBox_AutoKasElemDCC = New System.Windows.Forms.CheckBox
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.SRCPServerAutostart_CheckBox = New System.Windows.Forms.CheckBox
        Me.ConnectToDCCSystemsWithoutAsking_CheckBox = New System.Windows.Forms.CheckBox
        Me.CheckBox_SynchronizujUrzadzenia = New System.Windows.Forms.CheckBox
        Me.CheckBox_SynchronizujSemafory = New System.Windows.Forms.CheckBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Util_Color_Skok_Kreski = New CydaRioWin.Util_ColorCtrl
        Me.Label14 = New System.Windows.Forms.Label
        Me.Util_Color_Blok_Zaznaczony = New CydaRioWin.Util_ColorCtrl
        Me.Label13 = New System.Windows.Forms.Label
        Me.Util_Color_Blok_Ramka = New CydaRioWin.Util_ColorCtrl
        Me.Label12 = New System.Windows.Forms.Label
        Me.Util_Color_Tor_ZwrotnicaProsto = New CydaRioWin.Util_ColorCtrl
        Me.Label11 = New System.Windows.Forms.Label
        Me.Util_Color_Tor_ZajetyPrzezPociag = New CydaRioWin.Util_ColorCtrl
        Me.Label10 = New System.Windows.Forms.Label
        Me.Util_Color_Tor_Zarezerwowany = New CydaRioWin.Util_ColorCtrl
        Me.Label9 = New System.Windows.Forms.Label
        Me.Util_Color_Tor_Zaznaczony = New CydaRioWin.Util_ColorCtrl
        Me.Label8 = New System.Windows.Forms.Label
        Me.Util_Color_Tor_Wolny = New CydaRioWin.Util_ColorCtrl
        Me.Label7 = New System.Windows.Forms.Label
        Me.Util_Color_Tor_Ramka = New CydaRioWin.Util_ColorCtrl
        Me.Label6 = New System.Windows.Forms.Label
        Me.Util_Color_Kwadrat_Awaria = New CydaRioWin.Util_ColorCtrl
        Me.Label5 = New System.Windows.Forms.Label
        Me.Util_Color_Kwadrat_Przelaczanie = New CydaRioWin.Util_ColorCtrl
        Me.Label4 = New System.Windows.Forms.Label
        Me.Util_Color_Kwadrat_Zaznaczenie = New CydaRioWin.Util_ColorCtrl
        Me.Label3 = New System.Windows.Forms.Label
        Me.Util_Color_PlanszaKreski = New CydaRioWin.Util_ColorCtrl
        Me.Label2 = New System.Windows.Forms.Label
        Me.Util_Color_TloAwaria = New CydaRioWin.Util_ColorCtrl
        Me.Label1 = New System.Windows.Forms.Label
        Me.Util_Color_PlanszaTlo = New CydaRioWin.Util_ColorCtrl
        Me.Label_PlanszaTlo = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TransferTable_odcinekColor_Color = New CydaRioWin.Util_ColorCtrl
        Me.Label21 = New System.Windows.Forms.Label
        Me.TransferTable_BudkaEcho_Color = New CydaRioWin.Util_ColorCtrl
        Me.TransferTable_BelkaEcho_Color = New CydaRioWin.Util_ColorCtrl
        Me.Label22 = New System.Windows.Forms.Label
        Me.TransferTable_BudkaColor_Color = New CydaRioWin.Util_ColorCtrl
        Me.TransferTable_BelkaColor_Color = New CydaRioWin.Util_ColorCtrl
        Me.Label23 = New System.Windows.Forms.Label
        Me.TransferTable_BrzegColor2_Color = New CydaRioWin.Util_ColorCtrl
        Me.TransferTable_BrzegColor1_Color = New CydaRioWin.Util_ColorCtrl
        Me.Label24 = New System.Windows.Forms.Label
        Me.Turntable_odcinekColor_Color = New CydaRioWin.Util_ColorCtrl
        Me.Label20 = New System.Windows.Forms.Label
        Me.Turntable_BudkaEcho_Color = New CydaRioWin.Util_ColorCtrl
        Me.Turntable_BelkaEcho_Color = New CydaRioWin.Util_ColorCtrl
        Me.Label19 = New System.Windows.Forms.Label
        Me.Turntable_BudkaColor_Color = New CydaRioWin.Util_ColorCtrl
        Me.Turntable_BelkaColor_Color = New CydaRioWin.Util_ColorCtrl
        Me.Label18 = New System.Windows.Forms.Label
        Me.Turntable_KoloColor2_Color = New CydaRioWin.Util_ColorCtrl
        Me.Turntable_KoloColor1_Color = New CydaRioWin.Util_ColorCtrl
        Me.Label25 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Digital_CheckBox = New System.Windows.Forms.CheckBox
        Me.StopIfEmergencyStop_CheckBox = New System.Windows.Forms.CheckBox
        Me.StopIfDisconnected_CheckBox = New System.Windows.Forms.CheckBox
        Me.Show_CheckBox = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Time_Button = New System.Windows.Forms.Button
        Me.Date_DateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.Date_CheckBox = New System.Windows.Forms.CheckBox
        Me.Time_DateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.Time_CheckBox = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.FXFY_Button = New System.Windows.Forms.Button
        Me.FY_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.FX_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Button_Pomoc = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.FeedbackTime_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SwitchDelay_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SaveState_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.FY_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FX_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.RestoreSwitchAfterRemoveRoute_CheckBox)
        Me.TabPage1.Controls.Add(Me.FeedbackTime_NumericUpDown)
        Me.TabPage1.Controls.Add(Me.Label28)
        Me.TabPage1.Controls.Add(Me.SwitchDelay_NumericUpDown)
        Me.TabPage1.Controls.Add(Me.Label27)
        Me.TabPage1.Controls.Add(Me.SelectFirstRoute_CheckBox)
        Me.TabPage1.Controls.Add(Me.CheckBox_HideStopButton)
        Me.TabPage1.Controls.Add(Me.PgUpPgDownReverse_CheckBox)
        Me.TabPage1.Controls.Add(Me.SaveState_NumericUpDown)
        Me.TabPage1.Controls.Add(Me.Label26)
        Me.TabPage1.Controls.Add(Me.ManualControlAllEngines_CheckBox)
        Me.TabPage1.Controls.Add(Me.ComboBox_Language)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.CheckBox_ZatrzymajMakiete)
        Me.TabPage1.Controls.Add(Me.CheckBox_WczytajPlansze)
        Me.TabPage1.Controls.Add(Me.CheckBox_AutoKasElemDCC)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'RestoreSwitchAfterRemoveRoute_CheckBox
        '
        resources.ApplyResources(Me.RestoreSwitchAfterRemoveRoute_CheckBox, "RestoreSwitchAfterRemoveRoute_CheckBox")
        Me.RestoreSwitchAfterRemoveRoute_CheckBox.Name = "RestoreSwitchAfterRemoveRoute_CheckBox"
        Me.RestoreSwitchAfterRemoveRoute_CheckBox.UseVisualStyleBackColor = True
        '
        'FeedbackTime_NumericUpDown
        '
        Me.FeedbackTime_NumericUpDown.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        resources.ApplyResources(Me.FeedbackTime_NumericUpDown, "FeedbackTime_NumericUpDown")
        Me.FeedbackTime_NumericUpDown.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.FeedbackTime_NumericUpDown.Name = "FeedbackTime_NumericUpDown"
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'SwitchDelay_NumericUpDown
        '
        Me.SwitchDelay_NumericUpDown.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        resources.ApplyResources(Me.SwitchDelay_NumericUpDown, "SwitchDelay_NumericUpDown")
        Me.SwitchDelay_NumericUpDown.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.SwitchDelay_NumericUpDown.Name = "SwitchDelay_NumericUpDown"
        Me.SwitchDelay_NumericUpDown.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        '
        'SelectFirstRoute_CheckBox
        '
        resources.ApplyResources(Me.SelectFirstRoute_CheckBox, "SelectFirstRoute_CheckBox")
        Me.SelectFirstRoute_CheckBox.Name = "SelectFirstRoute_CheckBox"
        Me.SelectFirstRoute_CheckBox.UseVisualStyleBackColor = True
        '
        'CheckBox_HideStopButton
        '
        resources.ApplyResources(Me.CheckBox_HideStopButton, "CheckBox_HideStopButton")
        Me.CheckBox_HideStopButton.Name = "CheckBox_HideStopButton"
        '
        'PgUpPgDownReverse_CheckBox
        '
        resources.ApplyResources(Me.PgUpPgDownReverse_CheckBox, "PgUpPgDownReverse_CheckBox")
        Me.PgUpPgDownReverse_CheckBox.Name = "PgUpPgDownReverse_CheckBox"
        Me.PgUpPgDownReverse_CheckBox.UseVisualStyleBackColor = True
        '
        'SaveState_NumericUpDown
        '
        resources.ApplyResources(Me.SaveState_NumericUpDown, "SaveState_NumericUpDown")
        Me.SaveState_NumericUpDown.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.SaveState_NumericUpDown.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.SaveState_NumericUpDown.Name = "SaveState_NumericUpDown"
        Me.SaveState_NumericUpDown.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'ManualControlAllEngines_CheckBox
        '
        resources.ApplyResources(Me.ManualControlAllEngines_CheckBox, "ManualControlAllEngines_CheckBox")
        Me.ManualControlAllEngines_CheckBox.Name = "ManualControlAllEngines_CheckBox"
        Me.ManualControlAllEngines_CheckBox.UseVisualStyleBackColor = True
        '
        'ComboBox_Language
        '
        Me.ComboBox_Language.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBox_Language, "ComboBox_Language")
        Me.ComboBox_Language.Name = "ComboBox_Language"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'CheckBox_ZatrzymajMakiete
        '
        resources.ApplyResources(Me.CheckBox_ZatrzymajMakiete, "CheckBox_ZatrzymajMakiete")
        Me.CheckBox_ZatrzymajMakiete.Name = "CheckBox_ZatrzymajMakiete"
        '
        'CheckBox_WczytajPlansze
        '
        resources.ApplyResources(Me.CheckBox_WczytajPlansze, "CheckBox_WczytajPlansze")
        Me.CheckBox_WczytajPlansze.Name = "CheckBox_WczytajPlansze"
        '
        'CheckBox_AutoKasElemDCC
        '
        resources.ApplyResources(Me.CheckBox_AutoKasElemDCC, "CheckBox_AutoKasElemDCC")
        Me.CheckBox_AutoKasElemDCC.Name = "CheckBox_AutoKasElemDCC"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.SRCPServerAutostart_CheckBox)
        Me.TabPage5.Controls.Add(Me.ConnectToDCCSystemsWithoutAsking_CheckBox)
        Me.TabPage5.Controls.Add(Me.CheckBox_SynchronizujUrzadzenia)
        Me.TabPage5.Controls.Add(Me.CheckBox_SynchronizujSemafory)
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'SRCPServerAutostart_CheckBox
        '
        resources.ApplyResources(Me.SRCPServerAutostart_CheckBox, "SRCPServerAutostart_CheckBox")
        Me.SRCPServerAutostart_CheckBox.Name = "SRCPServerAutostart_CheckBox"
        '
        'ConnectToDCCSystemsWithoutAsking_CheckBox
        '
        resources.ApplyResources(Me.ConnectToDCCSystemsWithoutAsking_CheckBox, "ConnectToDCCSystemsWithoutAsking_CheckBox")
        Me.ConnectToDCCSystemsWithoutAsking_CheckBox.Name = "ConnectToDCCSystemsWithoutAsking_CheckBox"
        '
        'CheckBox_SynchronizujUrzadzenia
        '
        resources.ApplyResources(Me.CheckBox_SynchronizujUrzadzenia, "CheckBox_SynchronizujUrzadzenia")
        Me.CheckBox_SynchronizujUrzadzenia.Name = "CheckBox_SynchronizujUrzadzenia"
        '
        'CheckBox_SynchronizujSemafory
        '
        resources.ApplyResources(Me.CheckBox_SynchronizujSemafory, "CheckBox_SynchronizujSemafory")
        Me.CheckBox_SynchronizujSemafory.Name = "CheckBox_SynchronizujSemafory"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Util_Color_Skok_Kreski)
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.Util_Color_Blok_Zaznaczony)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.Util_Color_Blok_Ramka)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.Util_Color_Tor_ZwrotnicaProsto)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.Util_Color_Tor_ZajetyPrzezPociag)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.Util_Color_Tor_Zarezerwowany)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.Util_Color_Tor_Zaznaczony)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.Util_Color_Tor_Wolny)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.Util_Color_Tor_Ramka)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.Util_Color_Kwadrat_Awaria)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.Util_Color_Kwadrat_Przelaczanie)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.Util_Color_Kwadrat_Zaznaczenie)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.Util_Color_PlanszaKreski)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.Util_Color_TloAwaria)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.Util_Color_PlanszaTlo)
        Me.TabPage2.Controls.Add(Me.Label_PlanszaTlo)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Util_Color_Skok_Kreski
        '
        Me.Util_Color_Skok_Kreski.BackColor = System.Drawing.SystemColors.Control
        Me.Util_Color_Skok_Kreski.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Util_Color_Skok_Kreski, "Util_Color_Skok_Kreski")
        Me.Util_Color_Skok_Kreski.Name = "Util_Color_Skok_Kreski"
        Me.Util_Color_Skok_Kreski.UseVisualStyleBackColor = False
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Util_Color_Blok_Zaznaczony
        '
        Me.Util_Color_Blok_Zaznaczony.BackColor = System.Drawing.SystemColors.Control
        Me.Util_Color_Blok_Zaznaczony.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Util_Color_Blok_Zaznaczony, "Util_Color_Blok_Zaznaczony")
        Me.Util_Color_Blok_Zaznaczony.Name = "Util_Color_Blok_Zaznaczony"
        Me.Util_Color_Blok_Zaznaczony.UseVisualStyleBackColor = False
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'Util_Color_Blok_Ramka
        '
        Me.Util_Color_Blok_Ramka.BackColor = System.Drawing.SystemColors.Control
        Me.Util_Color_Blok_Ramka.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Util_Color_Blok_Ramka, "Util_Color_Blok_Ramka")
        Me.Util_Color_Blok_Ramka.Name = "Util_Color_Blok_Ramka"
        Me.Util_Color_Blok_Ramka.UseVisualStyleBackColor = False
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Util_Color_Tor_ZwrotnicaProsto
        '
        Me.Util_Color_Tor_ZwrotnicaProsto.BackColor = System.Drawing.SystemColors.Control
        Me.Util_Color_Tor_ZwrotnicaProsto.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Util_Color_Tor_ZwrotnicaProsto, "Util_Color_Tor_ZwrotnicaProsto")
        Me.Util_Color_Tor_ZwrotnicaProsto.Name = "Util_Color_Tor_ZwrotnicaProsto"
        Me.Util_Color_Tor_ZwrotnicaProsto.UseVisualStyleBackColor = False
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Util_Color_Tor_ZajetyPrzezPociag
        '
        Me.Util_Color_Tor_ZajetyPrzezPociag.BackColor = System.Drawing.SystemColors.Control
        Me.Util_Color_Tor_ZajetyPrzezPociag.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Util_Color_Tor_ZajetyPrzezPociag, "Util_Color_Tor_ZajetyPrzezPociag")
        Me.Util_Color_Tor_ZajetyPrzezPociag.Name = "Util_Color_Tor_ZajetyPrzezPociag"
        Me.Util_Color_Tor_ZajetyPrzezPociag.UseVisualStyleBackColor = False
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Util_Color_Tor_Zarezerwowany
        '
        Me.Util_Color_Tor_Zarezerwowany.BackColor = System.Drawing.SystemColors.Control
        Me.Util_Color_Tor_Zarezerwowany.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Util_Color_Tor_Zarezerwowany, "Util_Color_Tor_Zarezerwowany")
        Me.Util_Color_Tor_Zarezerwowany.Name = "Util_Color_Tor_Zarezerwowany"
        Me.Util_Color_Tor_Zarezerwowany.UseVisualStyleBackColor = False
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Util_Color_Tor_Zaznaczony
        '
        Me.Util_Color_Tor_Zaznaczony.BackColor = System.Drawing.SystemColors.Control
        Me.Util_Color_Tor_Zaznaczony.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Util_Color_Tor_Zaznaczony, "Util_Color_Tor_Zaznaczony")
        Me.Util_Color_Tor_Zaznaczony.Name = "Util_Color_Tor_Zaznaczony"
        Me.Util_Color_Tor_Zaznaczony.UseVisualStyleBackColor = False
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Util_Color_Tor_Wolny
        '
        Me.Util_Color_Tor_Wolny.BackColor = System.Drawing.SystemColors.Control
        Me.Util_Color_Tor_Wolny.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Util_Color_Tor_Wolny, "Util_Color_Tor_Wolny")
        Me.Util_Color_Tor_Wolny.Name = "Util_Color_Tor_Wolny"
        Me.Util_Color_Tor_Wolny.UseVisualStyleBackColor = False
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Util_Color_Tor_Ramka
        '
        Me.Util_Color_Tor_Ramka.BackColor = System.Drawing.SystemColors.Control
        Me.Util_Color_Tor_Ramka.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Util_Color_Tor_Ramka, "Util_Color_Tor_Ramka")
        Me.Util_Color_Tor_Ramka.Name = "Util_Color_Tor_Ramka"
        Me.Util_Color_Tor_Ramka.UseVisualStyleBackColor = False
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Util_Color_Kwadrat_Awaria
        '
        Me.Util_Color_Kwadrat_Awaria.BackColor = System.Drawing.SystemColors.Control
        Me.Util_Color_Kwadrat_Awaria.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Util_Color_Kwadrat_Awaria, "Util_Color_Kwadrat_Awaria")
        Me.Util_Color_Kwadrat_Awaria.Name = "Util_Color_Kwadrat_Awaria"
        Me.Util_Color_Kwadrat_Awaria.UseVisualStyleBackColor = False
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Util_Color_Kwadrat_Przelaczanie
        '
        Me.Util_Color_Kwadrat_Przelaczanie.BackColor = System.Drawing.SystemColors.Control
        Me.Util_Color_Kwadrat_Przelaczanie.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Util_Color_Kwadrat_Przelaczanie, "Util_Color_Kwadrat_Przelaczanie")
        Me.Util_Color_Kwadrat_Przelaczanie.Name = "Util_Color_Kwadrat_Przelaczanie"
        Me.Util_Color_Kwadrat_Przelaczanie.UseVisualStyleBackColor = False
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Util_Color_Kwadrat_Zaznaczenie
        '
        Me.Util_Color_Kwadrat_Zaznaczenie.BackColor = System.Drawing.SystemColors.Control
        Me.Util_Color_Kwadrat_Zaznaczenie.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Util_Color_Kwadrat_Zaznaczenie, "Util_Color_Kwadrat_Zaznaczenie")
        Me.Util_Color_Kwadrat_Zaznaczenie.Name = "Util_Color_Kwadrat_Zaznaczenie"
        Me.Util_Color_Kwadrat_Zaznaczenie.UseVisualStyleBackColor = False
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Util_Color_PlanszaKreski
        '
        Me.Util_Color_PlanszaKreski.BackColor = System.Drawing.SystemColors.Control
        Me.Util_Color_PlanszaKreski.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Util_Color_PlanszaKreski, "Util_Color_PlanszaKreski")
        Me.Util_Color_PlanszaKreski.Name = "Util_Color_PlanszaKreski"
        Me.Util_Color_PlanszaKreski.UseVisualStyleBackColor = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Util_Color_TloAwaria
        '
        Me.Util_Color_TloAwaria.BackColor = System.Drawing.SystemColors.Control
        Me.Util_Color_TloAwaria.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Util_Color_TloAwaria, "Util_Color_TloAwaria")
        Me.Util_Color_TloAwaria.Name = "Util_Color_TloAwaria"
        Me.Util_Color_TloAwaria.UseVisualStyleBackColor = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Util_Color_PlanszaTlo
        '
        Me.Util_Color_PlanszaTlo.BackColor = System.Drawing.SystemColors.Control
        Me.Util_Color_PlanszaTlo.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Util_Color_PlanszaTlo, "Util_Color_PlanszaTlo")
        Me.Util_Color_PlanszaTlo.Name = "Util_Color_PlanszaTlo"
        Me.Util_Color_PlanszaTlo.UseVisualStyleBackColor = False
        '
        'Label_PlanszaTlo
        '
        resources.ApplyResources(Me.Label_PlanszaTlo, "Label_PlanszaTlo")
        Me.Label_PlanszaTlo.Name = "Label_PlanszaTlo"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.TransferTable_odcinekColor_Color)
        Me.TabPage4.Controls.Add(Me.Label21)
        Me.TabPage4.Controls.Add(Me.TransferTable_BudkaEcho_Color)
        Me.TabPage4.Controls.Add(Me.TransferTable_BelkaEcho_Color)
        Me.TabPage4.Controls.Add(Me.Label22)
        Me.TabPage4.Controls.Add(Me.TransferTable_BudkaColor_Color)
        Me.TabPage4.Controls.Add(Me.TransferTable_BelkaColor_Color)
        Me.TabPage4.Controls.Add(Me.Label23)
        Me.TabPage4.Controls.Add(Me.TransferTable_BrzegColor2_Color)
        Me.TabPage4.Controls.Add(Me.TransferTable_BrzegColor1_Color)
        Me.TabPage4.Controls.Add(Me.Label24)
        Me.TabPage4.Controls.Add(Me.Turntable_odcinekColor_Color)
        Me.TabPage4.Controls.Add(Me.Label20)
        Me.TabPage4.Controls.Add(Me.Turntable_BudkaEcho_Color)
        Me.TabPage4.Controls.Add(Me.Turntable_BelkaEcho_Color)
        Me.TabPage4.Controls.Add(Me.Label19)
        Me.TabPage4.Controls.Add(Me.Turntable_BudkaColor_Color)
        Me.TabPage4.Controls.Add(Me.Turntable_BelkaColor_Color)
        Me.TabPage4.Controls.Add(Me.Label18)
        Me.TabPage4.Controls.Add(Me.Turntable_KoloColor2_Color)
        Me.TabPage4.Controls.Add(Me.Turntable_KoloColor1_Color)
        Me.TabPage4.Controls.Add(Me.Label25)
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TransferTable_odcinekColor_Color
        '
        Me.TransferTable_odcinekColor_Color.BackColor = System.Drawing.SystemColors.Control
        Me.TransferTable_odcinekColor_Color.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.TransferTable_odcinekColor_Color, "TransferTable_odcinekColor_Color")
        Me.TransferTable_odcinekColor_Color.Name = "TransferTable_odcinekColor_Color"
        Me.TransferTable_odcinekColor_Color.UseVisualStyleBackColor = False
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'TransferTable_BudkaEcho_Color
        '
        Me.TransferTable_BudkaEcho_Color.BackColor = System.Drawing.SystemColors.Control
        Me.TransferTable_BudkaEcho_Color.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.TransferTable_BudkaEcho_Color, "TransferTable_BudkaEcho_Color")
        Me.TransferTable_BudkaEcho_Color.Name = "TransferTable_BudkaEcho_Color"
        Me.TransferTable_BudkaEcho_Color.UseVisualStyleBackColor = False
        '
        'TransferTable_BelkaEcho_Color
        '
        Me.TransferTable_BelkaEcho_Color.BackColor = System.Drawing.SystemColors.Control
        Me.TransferTable_BelkaEcho_Color.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.TransferTable_BelkaEcho_Color, "TransferTable_BelkaEcho_Color")
        Me.TransferTable_BelkaEcho_Color.Name = "TransferTable_BelkaEcho_Color"
        Me.TransferTable_BelkaEcho_Color.UseVisualStyleBackColor = False
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'TransferTable_BudkaColor_Color
        '
        Me.TransferTable_BudkaColor_Color.BackColor = System.Drawing.SystemColors.Control
        Me.TransferTable_BudkaColor_Color.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.TransferTable_BudkaColor_Color, "TransferTable_BudkaColor_Color")
        Me.TransferTable_BudkaColor_Color.Name = "TransferTable_BudkaColor_Color"
        Me.TransferTable_BudkaColor_Color.UseVisualStyleBackColor = False
        '
        'TransferTable_BelkaColor_Color
        '
        Me.TransferTable_BelkaColor_Color.BackColor = System.Drawing.SystemColors.Control
        Me.TransferTable_BelkaColor_Color.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.TransferTable_BelkaColor_Color, "TransferTable_BelkaColor_Color")
        Me.TransferTable_BelkaColor_Color.Name = "TransferTable_BelkaColor_Color"
        Me.TransferTable_BelkaColor_Color.UseVisualStyleBackColor = False
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'TransferTable_BrzegColor2_Color
        '
        Me.TransferTable_BrzegColor2_Color.BackColor = System.Drawing.SystemColors.Control
        Me.TransferTable_BrzegColor2_Color.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.TransferTable_BrzegColor2_Color, "TransferTable_BrzegColor2_Color")
        Me.TransferTable_BrzegColor2_Color.Name = "TransferTable_BrzegColor2_Color"
        Me.TransferTable_BrzegColor2_Color.UseVisualStyleBackColor = False
        '
        'TransferTable_BrzegColor1_Color
        '
        Me.TransferTable_BrzegColor1_Color.BackColor = System.Drawing.SystemColors.Control
        Me.TransferTable_BrzegColor1_Color.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.TransferTable_BrzegColor1_Color, "TransferTable_BrzegColor1_Color")
        Me.TransferTable_BrzegColor1_Color.Name = "TransferTable_BrzegColor1_Color"
        Me.TransferTable_BrzegColor1_Color.UseVisualStyleBackColor = False
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'Turntable_odcinekColor_Color
        '
        Me.Turntable_odcinekColor_Color.BackColor = System.Drawing.SystemColors.Control
        Me.Turntable_odcinekColor_Color.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Turntable_odcinekColor_Color, "Turntable_odcinekColor_Color")
        Me.Turntable_odcinekColor_Color.Name = "Turntable_odcinekColor_Color"
        Me.Turntable_odcinekColor_Color.UseVisualStyleBackColor = False
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'Turntable_BudkaEcho_Color
        '
        Me.Turntable_BudkaEcho_Color.BackColor = System.Drawing.SystemColors.Control
        Me.Turntable_BudkaEcho_Color.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Turntable_BudkaEcho_Color, "Turntable_BudkaEcho_Color")
        Me.Turntable_BudkaEcho_Color.Name = "Turntable_BudkaEcho_Color"
        Me.Turntable_BudkaEcho_Color.UseVisualStyleBackColor = False
        '
        'Turntable_BelkaEcho_Color
        '
        Me.Turntable_BelkaEcho_Color.BackColor = System.Drawing.SystemColors.Control
        Me.Turntable_BelkaEcho_Color.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Turntable_BelkaEcho_Color, "Turntable_BelkaEcho_Color")
        Me.Turntable_BelkaEcho_Color.Name = "Turntable_BelkaEcho_Color"
        Me.Turntable_BelkaEcho_Color.UseVisualStyleBackColor = False
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'Turntable_BudkaColor_Color
        '
        Me.Turntable_BudkaColor_Color.BackColor = System.Drawing.SystemColors.Control
        Me.Turntable_BudkaColor_Color.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Turntable_BudkaColor_Color, "Turntable_BudkaColor_Color")
        Me.Turntable_BudkaColor_Color.Name = "Turntable_BudkaColor_Color"
        Me.Turntable_BudkaColor_Color.UseVisualStyleBackColor = False
        '
        'Turntable_BelkaColor_Color
        '
        Me.Turntable_BelkaColor_Color.BackColor = System.Drawing.SystemColors.Control
        Me.Turntable_BelkaColor_Color.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Turntable_BelkaColor_Color, "Turntable_BelkaColor_Color")
        Me.Turntable_BelkaColor_Color.Name = "Turntable_BelkaColor_Color"
        Me.Turntable_BelkaColor_Color.UseVisualStyleBackColor = False
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'Turntable_KoloColor2_Color
        '
        Me.Turntable_KoloColor2_Color.BackColor = System.Drawing.SystemColors.Control
        Me.Turntable_KoloColor2_Color.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Turntable_KoloColor2_Color, "Turntable_KoloColor2_Color")
        Me.Turntable_KoloColor2_Color.Name = "Turntable_KoloColor2_Color"
        Me.Turntable_KoloColor2_Color.UseVisualStyleBackColor = False
        '
        'Turntable_KoloColor1_Color
        '
        Me.Turntable_KoloColor1_Color.BackColor = System.Drawing.SystemColors.Control
        Me.Turntable_KoloColor1_Color.Color = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Turntable_KoloColor1_Color, "Turntable_KoloColor1_Color")
        Me.Turntable_KoloColor1_Color.Name = "Turntable_KoloColor1_Color"
        Me.Turntable_KoloColor1_Color.UseVisualStyleBackColor = False
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.Digital_CheckBox)
        Me.GroupBox3.Controls.Add(Me.StopIfEmergencyStop_CheckBox)
        Me.GroupBox3.Controls.Add(Me.StopIfDisconnected_CheckBox)
        Me.GroupBox3.Controls.Add(Me.Show_CheckBox)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Digital_CheckBox
        '
        resources.ApplyResources(Me.Digital_CheckBox, "Digital_CheckBox")
        Me.Digital_CheckBox.Name = "Digital_CheckBox"
        Me.Digital_CheckBox.UseVisualStyleBackColor = True
        '
        'StopIfEmergencyStop_CheckBox
        '
        resources.ApplyResources(Me.StopIfEmergencyStop_CheckBox, "StopIfEmergencyStop_CheckBox")
        Me.StopIfEmergencyStop_CheckBox.Name = "StopIfEmergencyStop_CheckBox"
        Me.StopIfEmergencyStop_CheckBox.UseVisualStyleBackColor = True
        '
        'StopIfDisconnected_CheckBox
        '
        resources.ApplyResources(Me.StopIfDisconnected_CheckBox, "StopIfDisconnected_CheckBox")
        Me.StopIfDisconnected_CheckBox.Name = "StopIfDisconnected_CheckBox"
        Me.StopIfDisconnected_CheckBox.UseVisualStyleBackColor = True
        '
        'Show_CheckBox
        '
        resources.ApplyResources(Me.Show_CheckBox, "Show_CheckBox")
        Me.Show_CheckBox.Name = "Show_CheckBox"
        Me.Show_CheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.Time_Button)
        Me.GroupBox2.Controls.Add(Me.Date_DateTimePicker)
        Me.GroupBox2.Controls.Add(Me.Date_CheckBox)
        Me.GroupBox2.Controls.Add(Me.Time_DateTimePicker)
        Me.GroupBox2.Controls.Add(Me.Time_CheckBox)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'Time_Button
        '
        resources.ApplyResources(Me.Time_Button, "Time_Button")
        Me.Time_Button.Name = "Time_Button"
        Me.Time_Button.UseVisualStyleBackColor = True
        '
        'Date_DateTimePicker
        '
        Me.Date_DateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.Date_DateTimePicker, "Date_DateTimePicker")
        Me.Date_DateTimePicker.Name = "Date_DateTimePicker"
        Me.Date_DateTimePicker.Value = New Date(2007, 1, 1, 0, 0, 0, 0)
        '
        'Date_CheckBox
        '
        resources.ApplyResources(Me.Date_CheckBox, "Date_CheckBox")
        Me.Date_CheckBox.Name = "Date_CheckBox"
        Me.Date_CheckBox.UseVisualStyleBackColor = True
        '
        'Time_DateTimePicker
        '
        Me.Time_DateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Time
        resources.ApplyResources(Me.Time_DateTimePicker, "Time_DateTimePicker")
        Me.Time_DateTimePicker.Name = "Time_DateTimePicker"
        Me.Time_DateTimePicker.ShowUpDown = True
        Me.Time_DateTimePicker.Value = New Date(2007, 1, 1, 0, 0, 0, 0)
        '
        'Time_CheckBox
        '
        resources.ApplyResources(Me.Time_CheckBox, "Time_CheckBox")
        Me.Time_CheckBox.Name = "Time_CheckBox"
        Me.Time_CheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.FXFY_Button)
        Me.GroupBox1.Controls.Add(Me.FY_NumericUpDown)
        Me.GroupBox1.Controls.Add(Me.FX_NumericUpDown)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'FXFY_Button
        '
        resources.ApplyResources(Me.FXFY_Button, "FXFY_Button")
        Me.FXFY_Button.Name = "FXFY_Button"
        Me.FXFY_Button.UseVisualStyleBackColor = True
        '
        'FY_NumericUpDown
        '
        resources.ApplyResources(Me.FY_NumericUpDown, "FY_NumericUpDown")
        Me.FY_NumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.FY_NumericUpDown.Name = "FY_NumericUpDown"
        Me.FY_NumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'FX_NumericUpDown
        '
        resources.ApplyResources(Me.FX_NumericUpDown, "FX_NumericUpDown")
        Me.FX_NumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.FX_NumericUpDown.Name = "FX_NumericUpDown"
        Me.FX_NumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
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
        'Button_Pomoc
        '
        resources.ApplyResources(Me.Button_Pomoc, "Button_Pomoc")
        Me.Button_Pomoc.Name = "Button_Pomoc"
        '
        'Form_Parametry
        '
        Me.AcceptButton = Me.Button_OK
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.Button_Pomoc)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Form_Parametry"
        Me.ShowInTaskbar = False
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.FeedbackTime_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SwitchDelay_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SaveState_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.FY_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FX_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button_Pomoc As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Language As System.Windows.Forms.ComboBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents FY_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents FX_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents FXFY_Button As System.Windows.Forms.Button
    Friend WithEvents Time_DateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents Time_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Date_DateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents Date_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Show_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StopIfDisconnected_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StopIfEmergencyStop_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Time_Button As System.Windows.Forms.Button
    Friend WithEvents Digital_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Turntable_KoloColor1_Color As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Turntable_KoloColor2_Color As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Turntable_BudkaColor_Color As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Turntable_BelkaColor_Color As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Turntable_BudkaEcho_Color As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Turntable_BelkaEcho_Color As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TransferTable_odcinekColor_Color As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TransferTable_BudkaEcho_Color As CydaRioWin.Util_ColorCtrl
    Friend WithEvents TransferTable_BelkaEcho_Color As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents TransferTable_BudkaColor_Color As CydaRioWin.Util_ColorCtrl
    Friend WithEvents TransferTable_BelkaColor_Color As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents TransferTable_BrzegColor2_Color As CydaRioWin.Util_ColorCtrl
    Friend WithEvents TransferTable_BrzegColor1_Color As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Turntable_odcinekColor_Color As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents CheckBox_SynchronizujUrzadzenia As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_ZatrzymajMakiete As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_WczytajPlansze As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_AutoKasElemDCC As System.Windows.Forms.CheckBox
    Friend WithEvents Label_PlanszaTlo As System.Windows.Forms.Label
    Friend WithEvents Util_Color_PlanszaTlo As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Util_Color_TloAwaria As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Util_Color_PlanszaKreski As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Util_Color_Kwadrat_Zaznaczenie As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Util_Color_Kwadrat_Przelaczanie As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Util_Color_Kwadrat_Awaria As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Util_Color_Tor_Ramka As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Util_Color_Tor_Wolny As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Util_Color_Tor_Zaznaczony As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Util_Color_Tor_Zarezerwowany As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Util_Color_Tor_ZajetyPrzezPociag As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Util_Color_Tor_ZwrotnicaProsto As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Util_Color_Blok_Ramka As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Util_Color_Blok_Zaznaczony As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Util_Color_Skok_Kreski As CydaRioWin.Util_ColorCtrl
    Friend WithEvents ManualControlAllEngines_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SaveState_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents PgUpPgDownReverse_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_HideStopButton As System.Windows.Forms.CheckBox
    Friend WithEvents SelectFirstRoute_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SwitchDelay_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_SynchronizujSemafory As System.Windows.Forms.CheckBox
    Friend WithEvents FeedbackTime_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents SRCPServerAutostart_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ConnectToDCCSystemsWithoutAsking_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RestoreSwitchAfterRemoveRoute_CheckBox As System.Windows.Forms.CheckBox
End Class
