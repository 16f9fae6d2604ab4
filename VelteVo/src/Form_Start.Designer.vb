Partial Class Form_Start
    Inherits System.Windows.Forms.Form
    Implements CydaRio.ILog

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Start))
        Me.Main_SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.Panel_SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.LocContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ListOfEnginesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LocContextMenuLine1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShuntingModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResourcesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetSecondDistanceMilageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripSeparator()
        Me.LoadCoalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadWaterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadOilToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripSeparator()
        Me.TrueThrotleModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TouchLocPanel_SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.Plansza_cLocTouchPanel1 = New Plansza_cLocTouchPanel()
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Log_TextBox = New System.Windows.Forms.TextBox()
        Me.LogContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LogClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.Stop_Button = New System.Windows.Forms.Button()
        Me.ToolStripButton_Delete = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_Przesuwanie = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_Tor35 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor57 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor13_75 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor17_35 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor73 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr51_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr37_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr37_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr73_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr73_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr51_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Rozjazdy1_ToolStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripButton_Zwr15_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr15_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator23 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton_Zwr15_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr15_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr51_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr51_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator24 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton_Zwr37_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr37_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr73_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr73_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Semafor2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Semafor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_SemaforNew_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_SemaforNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Blok = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton_Urzadzenie = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_TorKoniec5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_TorKoniec1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_TorKoniec3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_TorKoniec7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton_TorSkok5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_TorSkok1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_TorSkok3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_TorSkok7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor15_37 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor37_15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr15_37 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr37_51 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr51_73 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr73_15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor27 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor47 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor03 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor36 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor05 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor25 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor26 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor48 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_SpeedLimit15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_SpeedLimit37 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_TorKoniec4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_TorKoniec2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_TorKoniec6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_TorKoniec0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton_TorSkok4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_TorSkok2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_TorSkok6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_TorSkok0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor04_26 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Tor26_04 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr15_46 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr37_60 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr51_02 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Zwr73_24 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip_Main = New System.Windows.Forms.ToolStrip()
        Me.NewToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.OpenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton_PowerOff = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_Stop = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_Go = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.FastClock_ToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.AutoRuns_ToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton_Strzalka = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_ZmianaElem = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton_TrybEdycji = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.Proste1_ToolStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator26 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator27 = New System.Windows.Forms.ToolStripSeparator()
        Me.Luki1_ToolStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.Rozjazdy2_ToolStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripSeparator25 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripDropDownButton_Ang = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripButton_Ang_15_04 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Ang_15_26 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Ang_37_40 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_Ang_37_26 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Koniec1_ToolStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripSeparator28 = New System.Windows.Forms.ToolStripSeparator()
        Me.Blok1_ToolStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripSeparator32 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator30 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator31 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripSeparator()
        Me.TurntableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TransferTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Border_ToolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.Drawings_ToolStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.Drawings_SelectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteShapeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripSeparator()
        Me.Drawings_Line_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Drawings_Lines_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RectangleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CircleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EllipseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArcToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.Border_ToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.BorderPen_ToolStripColorPicker = New OfficePickers.ColorPicker.ToolStripColorPicker()
        Me.Fill_ToolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.Fill_ToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.Fill_ToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.FillColor1_ToolStripColorPicker = New OfficePickers.ColorPicker.ToolStripColorPicker()
        Me.FillColor2_ToolStripColorPicker2 = New OfficePickers.ColorPicker.ToolStripColorPicker()
        Me.FillDirection_ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.Fill_HorizontalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Fill_VerticalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Fill_ForwardDiagonalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Fill_BackwardDiagonalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Fill2_ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConnectToOtherVelteVoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileMenuLine1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExportToXMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XMLExport_EnginesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.PanelsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportFromXMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XMLImport_EnginesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MRUToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator_MRUEnd = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListaLokomotywPoziomoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListaLokomotywSkroconaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SeparateListOfEnginesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripSeparator()
        Me.TouchEnginePanelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TouchEnginePanelSelectEngineSubpanelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator()
        Me.FastClockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewMenuLine3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TrybProjektowaniaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LokomotywyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListaLokomotywToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EngineParametersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EngineTabsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EngineGroupsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ProfilowanieLokomotywToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripSeparator()
        Me.ProgramowanieDekoderowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListOfCVDekoderDescriptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlanszaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PolaczZSystemamiDCCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OdlaczOdSystemowDCCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DCCSystemsMenuLine1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SwitchOnAllLightOnSignalsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SynchronizujUstawieniaSemaforowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SynchronizujUstawieniaZwrotnicToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DCCSystemsMenuLine2 = New System.Windows.Forms.ToolStripSeparator()
        Me.OdlaczPradOdTorowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZatrzymajWszystkoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PowrotDoDzialaniaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjektowanieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SystemyDCCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElementySystemowDCCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripSeparator()
        Me.RoutesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ListaPlanszToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveWholePanelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveLeftToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveRightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripSeparator()
        Me.MoveUpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveDownToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.SkaleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ParametryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutomatycznePrzejazdyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimetablesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RunningTimetablesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsMenuLine1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SRCPServerStartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SRCPServerStopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SRCPSeverLogFromCommunikationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsMenuLine2 = New System.Windows.Forms.ToolStripSeparator()
        Me.PodgladKomunikacjiZDCCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsMenuLine3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CompileAllEventsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PomocToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InstrukcjaObslugiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Www_VelteVoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Www_ForumToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator()
        Me.TypeInLicenceNumberToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadInLicenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OProgramieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.Main_SplitContainer.Panel1.SuspendLayout()
        Me.Main_SplitContainer.Panel2.SuspendLayout()
        Me.Main_SplitContainer.SuspendLayout()
        Me.Panel_SplitContainer.Panel1.SuspendLayout()
        Me.Panel_SplitContainer.Panel2.SuspendLayout()
        Me.Panel_SplitContainer.SuspendLayout()
        Me.LocContextMenuStrip.SuspendLayout()
        Me.TouchLocPanel_SplitContainer.Panel1.SuspendLayout()
        Me.TouchLocPanel_SplitContainer.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.LogContextMenuStrip.SuspendLayout()
        Me.ToolStrip_Main.SuspendLayout()
        Me.MenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'Main_SplitContainer
        '
        resources.ApplyResources(Me.Main_SplitContainer, "Main_SplitContainer")
        Me.Main_SplitContainer.BackColor = System.Drawing.SystemColors.Control
        Me.Main_SplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.Main_SplitContainer.Name = "Main_SplitContainer"
        '
        'Main_SplitContainer.Panel1
        '
        resources.ApplyResources(Me.Main_SplitContainer.Panel1, "Main_SplitContainer.Panel1")
        Me.Main_SplitContainer.Panel1.Controls.Add(Me.Panel_SplitContainer)
        '
        'Main_SplitContainer.Panel2
        '
        resources.ApplyResources(Me.Main_SplitContainer.Panel2, "Main_SplitContainer.Panel2")
        Me.Main_SplitContainer.Panel2.Controls.Add(Me.Panel1)
        '
        'Panel_SplitContainer
        '
        resources.ApplyResources(Me.Panel_SplitContainer, "Panel_SplitContainer")
        Me.Panel_SplitContainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_SplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.Panel_SplitContainer.Name = "Panel_SplitContainer"
        '
        'Panel_SplitContainer.Panel1
        '
        resources.ApplyResources(Me.Panel_SplitContainer.Panel1, "Panel_SplitContainer.Panel1")
        Me.Panel_SplitContainer.Panel1.ContextMenuStrip = Me.LocContextMenuStrip
        Me.Panel_SplitContainer.Panel1.Controls.Add(Me.TouchLocPanel_SplitContainer)
        '
        'Panel_SplitContainer.Panel2
        '
        resources.ApplyResources(Me.Panel_SplitContainer.Panel2, "Panel_SplitContainer.Panel2")
        Me.Panel_SplitContainer.Panel2.Controls.Add(Me.TabControl)
        Me.Panel_SplitContainer.TabStop = False
        '
        'LocContextMenuStrip
        '
        resources.ApplyResources(Me.LocContextMenuStrip, "LocContextMenuStrip")
        Me.LocContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ListOfEnginesToolStripMenuItem, Me.LocContextMenuLine1, Me.ShuntingModeToolStripMenuItem, Me.ResourcesToolStripMenuItem, Me.ToolStripMenuItem20, Me.TrueThrotleModeToolStripMenuItem})
        Me.LocContextMenuStrip.Name = "ContextMenuStrip1"
        '
        'ListOfEnginesToolStripMenuItem
        '
        resources.ApplyResources(Me.ListOfEnginesToolStripMenuItem, "ListOfEnginesToolStripMenuItem")
        Me.ListOfEnginesToolStripMenuItem.Name = "ListOfEnginesToolStripMenuItem"
        '
        'LocContextMenuLine1
        '
        resources.ApplyResources(Me.LocContextMenuLine1, "LocContextMenuLine1")
        Me.LocContextMenuLine1.Name = "LocContextMenuLine1"
        '
        'ShuntingModeToolStripMenuItem
        '
        resources.ApplyResources(Me.ShuntingModeToolStripMenuItem, "ShuntingModeToolStripMenuItem")
        Me.ShuntingModeToolStripMenuItem.Name = "ShuntingModeToolStripMenuItem"
        '
        'ResourcesToolStripMenuItem
        '
        resources.ApplyResources(Me.ResourcesToolStripMenuItem, "ResourcesToolStripMenuItem")
        Me.ResourcesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ResetSecondDistanceMilageToolStripMenuItem, Me.ToolStripMenuItem14, Me.LoadCoalToolStripMenuItem, Me.LoadWaterToolStripMenuItem, Me.LoadOilToolStripMenuItem})
        Me.ResourcesToolStripMenuItem.Name = "ResourcesToolStripMenuItem"
        '
        'ResetSecondDistanceMilageToolStripMenuItem
        '
        resources.ApplyResources(Me.ResetSecondDistanceMilageToolStripMenuItem, "ResetSecondDistanceMilageToolStripMenuItem")
        Me.ResetSecondDistanceMilageToolStripMenuItem.Name = "ResetSecondDistanceMilageToolStripMenuItem"
        '
        'ToolStripMenuItem14
        '
        resources.ApplyResources(Me.ToolStripMenuItem14, "ToolStripMenuItem14")
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        '
        'LoadCoalToolStripMenuItem
        '
        resources.ApplyResources(Me.LoadCoalToolStripMenuItem, "LoadCoalToolStripMenuItem")
        Me.LoadCoalToolStripMenuItem.Name = "LoadCoalToolStripMenuItem"
        '
        'LoadWaterToolStripMenuItem
        '
        resources.ApplyResources(Me.LoadWaterToolStripMenuItem, "LoadWaterToolStripMenuItem")
        Me.LoadWaterToolStripMenuItem.Name = "LoadWaterToolStripMenuItem"
        '
        'LoadOilToolStripMenuItem
        '
        resources.ApplyResources(Me.LoadOilToolStripMenuItem, "LoadOilToolStripMenuItem")
        Me.LoadOilToolStripMenuItem.Name = "LoadOilToolStripMenuItem"
        '
        'ToolStripMenuItem20
        '
        resources.ApplyResources(Me.ToolStripMenuItem20, "ToolStripMenuItem20")
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        '
        'TrueThrotleModeToolStripMenuItem
        '
        resources.ApplyResources(Me.TrueThrotleModeToolStripMenuItem, "TrueThrotleModeToolStripMenuItem")
        Me.TrueThrotleModeToolStripMenuItem.Name = "TrueThrotleModeToolStripMenuItem"
        '
        'TouchLocPanel_SplitContainer
        '
        resources.ApplyResources(Me.TouchLocPanel_SplitContainer, "TouchLocPanel_SplitContainer")
        Me.TouchLocPanel_SplitContainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TouchLocPanel_SplitContainer.Name = "TouchLocPanel_SplitContainer"
        '
        'TouchLocPanel_SplitContainer.Panel1
        '
        resources.ApplyResources(Me.TouchLocPanel_SplitContainer.Panel1, "TouchLocPanel_SplitContainer.Panel1")
        Me.TouchLocPanel_SplitContainer.Panel1.Controls.Add(Me.Plansza_cLocTouchPanel1)
        '
        'TouchLocPanel_SplitContainer.Panel2
        '
        resources.ApplyResources(Me.TouchLocPanel_SplitContainer.Panel2, "TouchLocPanel_SplitContainer.Panel2")
        '
        'Plansza_cLocTouchPanel1
        '
        resources.ApplyResources(Me.Plansza_cLocTouchPanel1, "Plansza_cLocTouchPanel1")
        Me.Plansza_cLocTouchPanel1.FlowDirection = System.Windows.Forms.FlowDirection.LeftToRight
        Me.Plansza_cLocTouchPanel1.Name = "Plansza_cLocTouchPanel1"
        Me.Plansza_cLocTouchPanel1.OurEngine = Nothing
        '
        'TabControl
        '
        resources.ApplyResources(Me.TabControl, "TabControl")
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.Log_TextBox)
        Me.Panel1.Name = "Panel1"
        '
        'Log_TextBox
        '
        resources.ApplyResources(Me.Log_TextBox, "Log_TextBox")
        Me.Log_TextBox.ContextMenuStrip = Me.LogContextMenuStrip
        Me.Log_TextBox.Name = "Log_TextBox"
        Me.Log_TextBox.ReadOnly = True
        Me.Log_TextBox.ShortcutsEnabled = False
        Me.Log_TextBox.TabStop = False
        '
        'LogContextMenuStrip
        '
        resources.ApplyResources(Me.LogContextMenuStrip, "LogContextMenuStrip")
        Me.LogContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LogClear})
        Me.LogContextMenuStrip.Name = "LogMenuStrip"
        '
        'LogClear
        '
        resources.ApplyResources(Me.LogClear, "LogClear")
        Me.LogClear.Name = "LogClear"
        '
        'Stop_Button
        '
        resources.ApplyResources(Me.Stop_Button, "Stop_Button")
        Me.Stop_Button.Name = "Stop_Button"
        Me.Stop_Button.UseVisualStyleBackColor = True
        '
        'ToolStripButton_Delete
        '
        resources.ApplyResources(Me.ToolStripButton_Delete, "ToolStripButton_Delete")
        Me.ToolStripButton_Delete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_Delete.Image = My.Resources.Resources.DELETE
        Me.ToolStripButton_Delete.Name = "ToolStripButton_Delete"
        '
        'ToolStripButton_Przesuwanie
        '
        resources.ApplyResources(Me.ToolStripButton_Przesuwanie, "ToolStripButton_Przesuwanie")
        Me.ToolStripButton_Przesuwanie.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_Przesuwanie.Image = My.Resources.Resources.Przesuwanie
        Me.ToolStripButton_Przesuwanie.Name = "ToolStripButton_Przesuwanie"
        '
        'ToolStripButton_Tor35
        '
        resources.ApplyResources(Me.ToolStripButton_Tor35, "ToolStripButton_Tor35")
        Me.ToolStripButton_Tor35.Image = My.Resources.Resources.tor_35
        Me.ToolStripButton_Tor35.Name = "ToolStripButton_Tor35"
        '
        'ToolStripButton_Tor57
        '
        resources.ApplyResources(Me.ToolStripButton_Tor57, "ToolStripButton_Tor57")
        Me.ToolStripButton_Tor57.Image = My.Resources.Resources.tor_57
        Me.ToolStripButton_Tor57.Name = "ToolStripButton_Tor57"
        '
        'ToolStripButton_Tor17
        '
        resources.ApplyResources(Me.ToolStripButton_Tor17, "ToolStripButton_Tor17")
        Me.ToolStripButton_Tor17.Image = My.Resources.Resources.tor_17
        Me.ToolStripButton_Tor17.Name = "ToolStripButton_Tor17"
        '
        'ToolStripButton_Tor13
        '
        resources.ApplyResources(Me.ToolStripButton_Tor13, "ToolStripButton_Tor13")
        Me.ToolStripButton_Tor13.Image = My.Resources.Resources.tor_13
        Me.ToolStripButton_Tor13.Name = "ToolStripButton_Tor13"
        '
        'ToolStripButton_Tor13_75
        '
        resources.ApplyResources(Me.ToolStripButton_Tor13_75, "ToolStripButton_Tor13_75")
        Me.ToolStripButton_Tor13_75.Image = My.Resources.Resources.tor_13_75
        Me.ToolStripButton_Tor13_75.Name = "ToolStripButton_Tor13_75"
        '
        'ToolStripButton_Tor17_35
        '
        resources.ApplyResources(Me.ToolStripButton_Tor17_35, "ToolStripButton_Tor17_35")
        Me.ToolStripButton_Tor17_35.Image = My.Resources.Resources.tor_17_35
        Me.ToolStripButton_Tor17_35.Name = "ToolStripButton_Tor17_35"
        '
        'ToolStripButton_Tor15
        '
        resources.ApplyResources(Me.ToolStripButton_Tor15, "ToolStripButton_Tor15")
        Me.ToolStripButton_Tor15.Image = My.Resources.Resources.tor_15
        Me.ToolStripButton_Tor15.Name = "ToolStripButton_Tor15"
        '
        'ToolStripButton_Tor73
        '
        resources.ApplyResources(Me.ToolStripButton_Tor73, "ToolStripButton_Tor73")
        Me.ToolStripButton_Tor73.Image = My.Resources.Resources.tor_37
        Me.ToolStripButton_Tor73.Name = "ToolStripButton_Tor73"
        '
        'ToolStripButton_Zwr51_7
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr51_7, "ToolStripButton_Zwr51_7")
        Me.ToolStripButton_Zwr51_7.Image = My.Resources.Resources.zwrotnica_51_7
        Me.ToolStripButton_Zwr51_7.Name = "ToolStripButton_Zwr51_7"
        '
        'ToolStripButton_Zwr37_1
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr37_1, "ToolStripButton_Zwr37_1")
        Me.ToolStripButton_Zwr37_1.Image = My.Resources.Resources.zwrotnica_37_1
        Me.ToolStripButton_Zwr37_1.Name = "ToolStripButton_Zwr37_1"
        '
        'ToolStripButton_Zwr37_5
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr37_5, "ToolStripButton_Zwr37_5")
        Me.ToolStripButton_Zwr37_5.Image = My.Resources.Resources.zwrotnica_37_5
        Me.ToolStripButton_Zwr37_5.Name = "ToolStripButton_Zwr37_5"
        '
        'ToolStripButton_Zwr73_1
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr73_1, "ToolStripButton_Zwr73_1")
        Me.ToolStripButton_Zwr73_1.Image = My.Resources.Resources.zwrotnica_73_1
        Me.ToolStripButton_Zwr73_1.Name = "ToolStripButton_Zwr73_1"
        '
        'ToolStripButton_Zwr73_5
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr73_5, "ToolStripButton_Zwr73_5")
        Me.ToolStripButton_Zwr73_5.Image = My.Resources.Resources.zwrotnica_73_5
        Me.ToolStripButton_Zwr73_5.Name = "ToolStripButton_Zwr73_5"
        '
        'ToolStripButton_Zwr51_3
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr51_3, "ToolStripButton_Zwr51_3")
        Me.ToolStripButton_Zwr51_3.Image = My.Resources.Resources.zwrotnica_51_3
        Me.ToolStripButton_Zwr51_3.Name = "ToolStripButton_Zwr51_3"
        '
        'Rozjazdy1_ToolStripDropDownButton
        '
        resources.ApplyResources(Me.Rozjazdy1_ToolStripDropDownButton, "Rozjazdy1_ToolStripDropDownButton")
        Me.Rozjazdy1_ToolStripDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Rozjazdy1_ToolStripDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton_Zwr51_3, Me.ToolStripButton_Zwr15_3, Me.ToolStripButton_Zwr15_7, Me.ToolStripButton_Zwr51_7, Me.ToolStripSeparator23, Me.ToolStripButton_Zwr37_1, Me.ToolStripButton_Zwr37_5, Me.ToolStripButton_Zwr73_1, Me.ToolStripButton_Zwr73_5, Me.ToolStripSeparator19, Me.ToolStripButton_Zwr15_4, Me.ToolStripButton_Zwr15_6, Me.ToolStripButton_Zwr51_0, Me.ToolStripButton_Zwr51_2, Me.ToolStripSeparator24, Me.ToolStripButton_Zwr37_0, Me.ToolStripButton_Zwr37_6, Me.ToolStripButton_Zwr73_2, Me.ToolStripButton_Zwr73_4})
        Me.Rozjazdy1_ToolStripDropDownButton.Image = My.Resources.Resources.zwrotnica_51_3
        Me.Rozjazdy1_ToolStripDropDownButton.Name = "Rozjazdy1_ToolStripDropDownButton"
        Me.Rozjazdy1_ToolStripDropDownButton.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        '
        'ToolStripButton_Zwr15_3
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr15_3, "ToolStripButton_Zwr15_3")
        Me.ToolStripButton_Zwr15_3.Image = My.Resources.Resources.zwrotnica_15_3
        Me.ToolStripButton_Zwr15_3.Name = "ToolStripButton_Zwr15_3"
        '
        'ToolStripButton_Zwr15_7
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr15_7, "ToolStripButton_Zwr15_7")
        Me.ToolStripButton_Zwr15_7.Image = My.Resources.Resources.zwrotnica_15_7
        Me.ToolStripButton_Zwr15_7.Name = "ToolStripButton_Zwr15_7"
        '
        'ToolStripSeparator23
        '
        resources.ApplyResources(Me.ToolStripSeparator23, "ToolStripSeparator23")
        Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
        '
        'ToolStripSeparator19
        '
        resources.ApplyResources(Me.ToolStripSeparator19, "ToolStripSeparator19")
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        '
        'ToolStripButton_Zwr15_4
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr15_4, "ToolStripButton_Zwr15_4")
        Me.ToolStripButton_Zwr15_4.Image = My.Resources.Resources.zwrotnica_15_4
        Me.ToolStripButton_Zwr15_4.Name = "ToolStripButton_Zwr15_4"
        '
        'ToolStripButton_Zwr15_6
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr15_6, "ToolStripButton_Zwr15_6")
        Me.ToolStripButton_Zwr15_6.Image = My.Resources.Resources.zwrotnica_15_6
        Me.ToolStripButton_Zwr15_6.Name = "ToolStripButton_Zwr15_6"
        '
        'ToolStripButton_Zwr51_0
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr51_0, "ToolStripButton_Zwr51_0")
        Me.ToolStripButton_Zwr51_0.Image = My.Resources.Resources.zwrotnica_51_0
        Me.ToolStripButton_Zwr51_0.Name = "ToolStripButton_Zwr51_0"
        '
        'ToolStripButton_Zwr51_2
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr51_2, "ToolStripButton_Zwr51_2")
        Me.ToolStripButton_Zwr51_2.Image = My.Resources.Resources.zwrotnica_51_2
        Me.ToolStripButton_Zwr51_2.Name = "ToolStripButton_Zwr51_2"
        '
        'ToolStripSeparator24
        '
        resources.ApplyResources(Me.ToolStripSeparator24, "ToolStripSeparator24")
        Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
        '
        'ToolStripButton_Zwr37_0
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr37_0, "ToolStripButton_Zwr37_0")
        Me.ToolStripButton_Zwr37_0.Image = My.Resources.Resources.zwrotnica_37_0
        Me.ToolStripButton_Zwr37_0.Name = "ToolStripButton_Zwr37_0"
        '
        'ToolStripButton_Zwr37_6
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr37_6, "ToolStripButton_Zwr37_6")
        Me.ToolStripButton_Zwr37_6.Image = My.Resources.Resources.zwrotnica_37_6
        Me.ToolStripButton_Zwr37_6.Name = "ToolStripButton_Zwr37_6"
        '
        'ToolStripButton_Zwr73_2
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr73_2, "ToolStripButton_Zwr73_2")
        Me.ToolStripButton_Zwr73_2.Image = My.Resources.Resources.zwrotnica_73_2
        Me.ToolStripButton_Zwr73_2.Name = "ToolStripButton_Zwr73_2"
        '
        'ToolStripButton_Zwr73_4
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr73_4, "ToolStripButton_Zwr73_4")
        Me.ToolStripButton_Zwr73_4.Image = My.Resources.Resources.zwrotnica_73_4
        Me.ToolStripButton_Zwr73_4.Name = "ToolStripButton_Zwr73_4"
        '
        'ToolStripButton_Semafor2
        '
        resources.ApplyResources(Me.ToolStripButton_Semafor2, "ToolStripButton_Semafor2")
        Me.ToolStripButton_Semafor2.Image = My.Resources.Resources.semafor
        Me.ToolStripButton_Semafor2.Name = "ToolStripButton_Semafor2"
        '
        'ToolStripButton_Semafor
        '
        resources.ApplyResources(Me.ToolStripButton_Semafor, "ToolStripButton_Semafor")
        Me.ToolStripButton_Semafor.Image = My.Resources.Resources.semafor2
        Me.ToolStripButton_Semafor.Name = "ToolStripButton_Semafor"
        '
        'ToolStripButton_SemaforNew_2
        '
        resources.ApplyResources(Me.ToolStripButton_SemaforNew_2, "ToolStripButton_SemaforNew_2")
        Me.ToolStripButton_SemaforNew_2.Image = My.Resources.Resources.semafor_new
        Me.ToolStripButton_SemaforNew_2.Name = "ToolStripButton_SemaforNew_2"
        '
        'ToolStripButton_SemaforNew
        '
        resources.ApplyResources(Me.ToolStripButton_SemaforNew, "ToolStripButton_SemaforNew")
        Me.ToolStripButton_SemaforNew.Image = My.Resources.Resources.semafor2_new
        Me.ToolStripButton_SemaforNew.Name = "ToolStripButton_SemaforNew"
        '
        'ToolStripButton_Blok
        '
        resources.ApplyResources(Me.ToolStripButton_Blok, "ToolStripButton_Blok")
        Me.ToolStripButton_Blok.Image = My.Resources.Resources.blok
        Me.ToolStripButton_Blok.Name = "ToolStripButton_Blok"
        '
        'ToolStripSeparator10
        '
        resources.ApplyResources(Me.ToolStripSeparator10, "ToolStripSeparator10")
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        '
        'ToolStripButton_Urzadzenie
        '
        resources.ApplyResources(Me.ToolStripButton_Urzadzenie, "ToolStripButton_Urzadzenie")
        Me.ToolStripButton_Urzadzenie.Image = My.Resources.Resources.WlaczWylacz
        Me.ToolStripButton_Urzadzenie.Name = "ToolStripButton_Urzadzenie"
        '
        'ToolStripButton_TorKoniec5
        '
        resources.ApplyResources(Me.ToolStripButton_TorKoniec5, "ToolStripButton_TorKoniec5")
        Me.ToolStripButton_TorKoniec5.Image = My.Resources.Resources.torKoniec_5
        Me.ToolStripButton_TorKoniec5.Name = "ToolStripButton_TorKoniec5"
        '
        'ToolStripButton_TorKoniec1
        '
        resources.ApplyResources(Me.ToolStripButton_TorKoniec1, "ToolStripButton_TorKoniec1")
        Me.ToolStripButton_TorKoniec1.Image = My.Resources.Resources.torKoniec_1
        Me.ToolStripButton_TorKoniec1.Name = "ToolStripButton_TorKoniec1"
        '
        'ToolStripButton_TorKoniec3
        '
        resources.ApplyResources(Me.ToolStripButton_TorKoniec3, "ToolStripButton_TorKoniec3")
        Me.ToolStripButton_TorKoniec3.Image = My.Resources.Resources.torKoniec_3
        Me.ToolStripButton_TorKoniec3.Name = "ToolStripButton_TorKoniec3"
        '
        'ToolStripButton_TorKoniec7
        '
        resources.ApplyResources(Me.ToolStripButton_TorKoniec7, "ToolStripButton_TorKoniec7")
        Me.ToolStripButton_TorKoniec7.Image = My.Resources.Resources.torKoniec_7
        Me.ToolStripButton_TorKoniec7.Name = "ToolStripButton_TorKoniec7"
        '
        'ToolStripSeparator6
        '
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        '
        'ToolStripButton_TorSkok5
        '
        resources.ApplyResources(Me.ToolStripButton_TorSkok5, "ToolStripButton_TorSkok5")
        Me.ToolStripButton_TorSkok5.Image = My.Resources.Resources.torSkok_5
        Me.ToolStripButton_TorSkok5.Name = "ToolStripButton_TorSkok5"
        '
        'ToolStripButton_TorSkok1
        '
        resources.ApplyResources(Me.ToolStripButton_TorSkok1, "ToolStripButton_TorSkok1")
        Me.ToolStripButton_TorSkok1.Image = My.Resources.Resources.torSkok_1
        Me.ToolStripButton_TorSkok1.Name = "ToolStripButton_TorSkok1"
        '
        'ToolStripButton_TorSkok3
        '
        resources.ApplyResources(Me.ToolStripButton_TorSkok3, "ToolStripButton_TorSkok3")
        Me.ToolStripButton_TorSkok3.Image = My.Resources.Resources.torSkok_3
        Me.ToolStripButton_TorSkok3.Name = "ToolStripButton_TorSkok3"
        '
        'ToolStripButton_TorSkok7
        '
        resources.ApplyResources(Me.ToolStripButton_TorSkok7, "ToolStripButton_TorSkok7")
        Me.ToolStripButton_TorSkok7.Image = My.Resources.Resources.torSkok_7
        Me.ToolStripButton_TorSkok7.Name = "ToolStripButton_TorSkok7"
        '
        'ToolStripButton_Tor15_37
        '
        resources.ApplyResources(Me.ToolStripButton_Tor15_37, "ToolStripButton_Tor15_37")
        Me.ToolStripButton_Tor15_37.Image = My.Resources.Resources.tor_15_37
        Me.ToolStripButton_Tor15_37.Name = "ToolStripButton_Tor15_37"
        '
        'ToolStripButton_Tor37_15
        '
        resources.ApplyResources(Me.ToolStripButton_Tor37_15, "ToolStripButton_Tor37_15")
        Me.ToolStripButton_Tor37_15.Image = My.Resources.Resources.tor_37_15
        Me.ToolStripButton_Tor37_15.Name = "ToolStripButton_Tor37_15"
        '
        'ToolStripButton_Zwr15_37
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr15_37, "ToolStripButton_Zwr15_37")
        Me.ToolStripButton_Zwr15_37.Image = My.Resources.Resources.zwrotnica_15_37
        Me.ToolStripButton_Zwr15_37.Name = "ToolStripButton_Zwr15_37"
        '
        'ToolStripButton_Zwr37_51
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr37_51, "ToolStripButton_Zwr37_51")
        Me.ToolStripButton_Zwr37_51.Image = My.Resources.Resources.zwrotnica_37_51
        Me.ToolStripButton_Zwr37_51.Name = "ToolStripButton_Zwr37_51"
        '
        'ToolStripButton_Zwr51_73
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr51_73, "ToolStripButton_Zwr51_73")
        Me.ToolStripButton_Zwr51_73.Image = My.Resources.Resources.zwrotnica_51_73
        Me.ToolStripButton_Zwr51_73.Name = "ToolStripButton_Zwr51_73"
        '
        'ToolStripButton_Zwr73_15
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr73_15, "ToolStripButton_Zwr73_15")
        Me.ToolStripButton_Zwr73_15.Image = My.Resources.Resources.zwrotnica_73_15
        Me.ToolStripButton_Zwr73_15.Name = "ToolStripButton_Zwr73_15"
        '
        'ToolStripButton_Tor27
        '
        resources.ApplyResources(Me.ToolStripButton_Tor27, "ToolStripButton_Tor27")
        Me.ToolStripButton_Tor27.Image = My.Resources.Resources.tor_27
        Me.ToolStripButton_Tor27.Name = "ToolStripButton_Tor27"
        '
        'ToolStripButton_Tor47
        '
        resources.ApplyResources(Me.ToolStripButton_Tor47, "ToolStripButton_Tor47")
        Me.ToolStripButton_Tor47.Image = My.Resources.Resources.tor_47
        Me.ToolStripButton_Tor47.Name = "ToolStripButton_Tor47"
        '
        'ToolStripButton_Tor03
        '
        resources.ApplyResources(Me.ToolStripButton_Tor03, "ToolStripButton_Tor03")
        Me.ToolStripButton_Tor03.Image = My.Resources.Resources.tor_03
        Me.ToolStripButton_Tor03.Name = "ToolStripButton_Tor03"
        '
        'ToolStripButton_Tor36
        '
        resources.ApplyResources(Me.ToolStripButton_Tor36, "ToolStripButton_Tor36")
        Me.ToolStripButton_Tor36.Image = My.Resources.Resources.tor_36
        Me.ToolStripButton_Tor36.Name = "ToolStripButton_Tor36"
        '
        'ToolStripButton_Tor05
        '
        resources.ApplyResources(Me.ToolStripButton_Tor05, "ToolStripButton_Tor05")
        Me.ToolStripButton_Tor05.Image = My.Resources.Resources.tor_05
        Me.ToolStripButton_Tor05.Name = "ToolStripButton_Tor05"
        '
        'ToolStripButton_Tor25
        '
        resources.ApplyResources(Me.ToolStripButton_Tor25, "ToolStripButton_Tor25")
        Me.ToolStripButton_Tor25.Image = My.Resources.Resources.tor_25
        Me.ToolStripButton_Tor25.Name = "ToolStripButton_Tor25"
        '
        'ToolStripButton_Tor14
        '
        resources.ApplyResources(Me.ToolStripButton_Tor14, "ToolStripButton_Tor14")
        Me.ToolStripButton_Tor14.Image = My.Resources.Resources.tor_14
        Me.ToolStripButton_Tor14.Name = "ToolStripButton_Tor14"
        '
        'ToolStripButton_Tor16
        '
        resources.ApplyResources(Me.ToolStripButton_Tor16, "ToolStripButton_Tor16")
        Me.ToolStripButton_Tor16.Image = My.Resources.Resources.tor_16
        Me.ToolStripButton_Tor16.Name = "ToolStripButton_Tor16"
        '
        'ToolStripButton_Tor26
        '
        resources.ApplyResources(Me.ToolStripButton_Tor26, "ToolStripButton_Tor26")
        Me.ToolStripButton_Tor26.Image = My.Resources.Resources.tor_26
        Me.ToolStripButton_Tor26.Name = "ToolStripButton_Tor26"
        '
        'ToolStripButton_Tor48
        '
        resources.ApplyResources(Me.ToolStripButton_Tor48, "ToolStripButton_Tor48")
        Me.ToolStripButton_Tor48.Image = My.Resources.Resources.tor_48
        Me.ToolStripButton_Tor48.Name = "ToolStripButton_Tor48"
        '
        'ToolStripButton_SpeedLimit15
        '
        resources.ApplyResources(Me.ToolStripButton_SpeedLimit15, "ToolStripButton_SpeedLimit15")
        Me.ToolStripButton_SpeedLimit15.Image = My.Resources.Resources.speedlimit_15
        Me.ToolStripButton_SpeedLimit15.Name = "ToolStripButton_SpeedLimit15"
        '
        'ToolStripButton_SpeedLimit37
        '
        resources.ApplyResources(Me.ToolStripButton_SpeedLimit37, "ToolStripButton_SpeedLimit37")
        Me.ToolStripButton_SpeedLimit37.Image = My.Resources.Resources.speedlimit_37
        Me.ToolStripButton_SpeedLimit37.Name = "ToolStripButton_SpeedLimit37"
        '
        'ToolStripButton_TorKoniec4
        '
        resources.ApplyResources(Me.ToolStripButton_TorKoniec4, "ToolStripButton_TorKoniec4")
        Me.ToolStripButton_TorKoniec4.Image = My.Resources.Resources.torKoniec_4
        Me.ToolStripButton_TorKoniec4.Name = "ToolStripButton_TorKoniec4"
        '
        'ToolStripButton_TorKoniec2
        '
        resources.ApplyResources(Me.ToolStripButton_TorKoniec2, "ToolStripButton_TorKoniec2")
        Me.ToolStripButton_TorKoniec2.Image = My.Resources.Resources.torKoniec_2
        Me.ToolStripButton_TorKoniec2.Name = "ToolStripButton_TorKoniec2"
        '
        'ToolStripButton_TorKoniec6
        '
        resources.ApplyResources(Me.ToolStripButton_TorKoniec6, "ToolStripButton_TorKoniec6")
        Me.ToolStripButton_TorKoniec6.Image = My.Resources.Resources.torKoniec_6
        Me.ToolStripButton_TorKoniec6.Name = "ToolStripButton_TorKoniec6"
        '
        'ToolStripButton_TorKoniec0
        '
        resources.ApplyResources(Me.ToolStripButton_TorKoniec0, "ToolStripButton_TorKoniec0")
        Me.ToolStripButton_TorKoniec0.Image = My.Resources.Resources.torKoniec_0
        Me.ToolStripButton_TorKoniec0.Name = "ToolStripButton_TorKoniec0"
        '
        'ToolStripSeparator16
        '
        resources.ApplyResources(Me.ToolStripSeparator16, "ToolStripSeparator16")
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        '
        'ToolStripButton_TorSkok4
        '
        resources.ApplyResources(Me.ToolStripButton_TorSkok4, "ToolStripButton_TorSkok4")
        Me.ToolStripButton_TorSkok4.Image = My.Resources.Resources.torSkok_4
        Me.ToolStripButton_TorSkok4.Name = "ToolStripButton_TorSkok4"
        '
        'ToolStripButton_TorSkok2
        '
        resources.ApplyResources(Me.ToolStripButton_TorSkok2, "ToolStripButton_TorSkok2")
        Me.ToolStripButton_TorSkok2.Image = My.Resources.Resources.torSkok_2
        Me.ToolStripButton_TorSkok2.Name = "ToolStripButton_TorSkok2"
        '
        'ToolStripButton_TorSkok6
        '
        resources.ApplyResources(Me.ToolStripButton_TorSkok6, "ToolStripButton_TorSkok6")
        Me.ToolStripButton_TorSkok6.Image = My.Resources.Resources.torSkok_6
        Me.ToolStripButton_TorSkok6.Name = "ToolStripButton_TorSkok6"
        '
        'ToolStripButton_TorSkok0
        '
        resources.ApplyResources(Me.ToolStripButton_TorSkok0, "ToolStripButton_TorSkok0")
        Me.ToolStripButton_TorSkok0.Image = My.Resources.Resources.torSkok_0
        Me.ToolStripButton_TorSkok0.Name = "ToolStripButton_TorSkok0"
        '
        'ToolStripButton_Tor04_26
        '
        resources.ApplyResources(Me.ToolStripButton_Tor04_26, "ToolStripButton_Tor04_26")
        Me.ToolStripButton_Tor04_26.Image = My.Resources.Resources.tor_04_26
        Me.ToolStripButton_Tor04_26.Name = "ToolStripButton_Tor04_26"
        '
        'ToolStripButton_Tor26_04
        '
        resources.ApplyResources(Me.ToolStripButton_Tor26_04, "ToolStripButton_Tor26_04")
        Me.ToolStripButton_Tor26_04.Image = My.Resources.Resources.tor_26_04
        Me.ToolStripButton_Tor26_04.Name = "ToolStripButton_Tor26_04"
        '
        'ToolStripButton_Zwr15_46
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr15_46, "ToolStripButton_Zwr15_46")
        Me.ToolStripButton_Zwr15_46.Image = My.Resources.Resources.zwrotnica_15_46
        Me.ToolStripButton_Zwr15_46.Name = "ToolStripButton_Zwr15_46"
        '
        'ToolStripButton_Zwr37_60
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr37_60, "ToolStripButton_Zwr37_60")
        Me.ToolStripButton_Zwr37_60.Image = My.Resources.Resources.zwrotnica_37_60
        Me.ToolStripButton_Zwr37_60.Name = "ToolStripButton_Zwr37_60"
        '
        'ToolStripButton_Zwr51_02
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr51_02, "ToolStripButton_Zwr51_02")
        Me.ToolStripButton_Zwr51_02.Image = My.Resources.Resources.zwrotnica_51_02
        Me.ToolStripButton_Zwr51_02.Name = "ToolStripButton_Zwr51_02"
        '
        'ToolStripButton_Zwr73_24
        '
        resources.ApplyResources(Me.ToolStripButton_Zwr73_24, "ToolStripButton_Zwr73_24")
        Me.ToolStripButton_Zwr73_24.Image = My.Resources.Resources.zwrotnica_73_24
        Me.ToolStripButton_Zwr73_24.Name = "ToolStripButton_Zwr73_24"
        '
        'ToolStrip_Main
        '
        resources.ApplyResources(Me.ToolStrip_Main, "ToolStrip_Main")
        Me.ToolStrip_Main.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip_Main.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripButton, Me.OpenToolStripButton, Me.SaveToolStripButton, Me.toolStripSeparator2, Me.ToolStripButton_PowerOff, Me.ToolStripButton_Stop, Me.ToolStripButton_Go, Me.ToolStripSeparator3, Me.FastClock_ToolStripButton, Me.AutoRuns_ToolStripButton, Me.ToolStripSeparator11, Me.ToolStripButton_Strzalka, Me.ToolStripButton_ZmianaElem, Me.ToolStripSeparator18, Me.ToolStripButton_TrybEdycji, Me.ToolStripSeparator1, Me.ToolStripButton_Delete, Me.ToolStripButton_Przesuwanie, Me.ToolStripSeparator7, Me.Proste1_ToolStripDropDownButton, Me.Luki1_ToolStripDropDownButton, Me.Rozjazdy1_ToolStripDropDownButton, Me.Rozjazdy2_ToolStripDropDownButton, Me.ToolStripDropDownButton_Ang, Me.Koniec1_ToolStripDropDownButton, Me.Blok1_ToolStripDropDownButton, Me.Border_ToolStripSeparator, Me.Drawings_ToolStripDropDownButton, Me.ToolStripSeparator8, Me.Border_ToolStripLabel, Me.BorderPen_ToolStripColorPicker, Me.Fill_ToolStripSeparator, Me.Fill_ToolStripLabel, Me.Fill_ToolStripButton, Me.FillColor1_ToolStripColorPicker, Me.FillColor2_ToolStripColorPicker2, Me.FillDirection_ToolStripDropDownButton1, Me.Fill2_ToolStripSeparator8})
        Me.ToolStrip_Main.Name = "ToolStrip_Main"
        '
        'NewToolStripButton
        '
        resources.ApplyResources(Me.NewToolStripButton, "NewToolStripButton")
        Me.NewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewToolStripButton.Name = "NewToolStripButton"
        '
        'OpenToolStripButton
        '
        resources.ApplyResources(Me.OpenToolStripButton, "OpenToolStripButton")
        Me.OpenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenToolStripButton.Name = "OpenToolStripButton"
        '
        'SaveToolStripButton
        '
        resources.ApplyResources(Me.SaveToolStripButton, "SaveToolStripButton")
        Me.SaveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveToolStripButton.Name = "SaveToolStripButton"
        '
        'toolStripSeparator2
        '
        resources.ApplyResources(Me.toolStripSeparator2, "toolStripSeparator2")
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        '
        'ToolStripButton_PowerOff
        '
        resources.ApplyResources(Me.ToolStripButton_PowerOff, "ToolStripButton_PowerOff")
        Me.ToolStripButton_PowerOff.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_PowerOff.Image = My.Resources.Resources.poweroff
        Me.ToolStripButton_PowerOff.Name = "ToolStripButton_PowerOff"
        '
        'ToolStripButton_Stop
        '
        resources.ApplyResources(Me.ToolStripButton_Stop, "ToolStripButton_Stop")
        Me.ToolStripButton_Stop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_Stop.Image = My.Resources.Resources.stop2
        Me.ToolStripButton_Stop.Name = "ToolStripButton_Stop"
        '
        'ToolStripButton_Go
        '
        resources.ApplyResources(Me.ToolStripButton_Go, "ToolStripButton_Go")
        Me.ToolStripButton_Go.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_Go.Image = My.Resources.Resources.go
        Me.ToolStripButton_Go.Name = "ToolStripButton_Go"
        '
        'ToolStripSeparator3
        '
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'FastClock_ToolStripButton
        '
        resources.ApplyResources(Me.FastClock_ToolStripButton, "FastClock_ToolStripButton")
        Me.FastClock_ToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FastClock_ToolStripButton.Name = "FastClock_ToolStripButton"
        '
        'AutoRuns_ToolStripButton
        '
        resources.ApplyResources(Me.AutoRuns_ToolStripButton, "AutoRuns_ToolStripButton")
        Me.AutoRuns_ToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AutoRuns_ToolStripButton.Image = My.Resources.Resources.AutoRuns
        Me.AutoRuns_ToolStripButton.Name = "AutoRuns_ToolStripButton"
        '
        'ToolStripSeparator11
        '
        resources.ApplyResources(Me.ToolStripSeparator11, "ToolStripSeparator11")
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        '
        'ToolStripButton_Strzalka
        '
        resources.ApplyResources(Me.ToolStripButton_Strzalka, "ToolStripButton_Strzalka")
        Me.ToolStripButton_Strzalka.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_Strzalka.Image = My.Resources.Resources.Strzalka
        Me.ToolStripButton_Strzalka.Name = "ToolStripButton_Strzalka"
        '
        'ToolStripButton_ZmianaElem
        '
        resources.ApplyResources(Me.ToolStripButton_ZmianaElem, "ToolStripButton_ZmianaElem")
        Me.ToolStripButton_ZmianaElem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_ZmianaElem.Image = My.Resources.Resources.ZmianaElementu
        Me.ToolStripButton_ZmianaElem.Name = "ToolStripButton_ZmianaElem"
        '
        'ToolStripSeparator18
        '
        resources.ApplyResources(Me.ToolStripSeparator18, "ToolStripSeparator18")
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        '
        'ToolStripButton_TrybEdycji
        '
        resources.ApplyResources(Me.ToolStripButton_TrybEdycji, "ToolStripButton_TrybEdycji")
        Me.ToolStripButton_TrybEdycji.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_TrybEdycji.Image = My.Resources.Resources.edycja
        Me.ToolStripButton_TrybEdycji.Name = "ToolStripButton_TrybEdycji"
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'ToolStripSeparator7
        '
        resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        '
        'Proste1_ToolStripDropDownButton
        '
        resources.ApplyResources(Me.Proste1_ToolStripDropDownButton, "Proste1_ToolStripDropDownButton")
        Me.Proste1_ToolStripDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Proste1_ToolStripDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton_Tor15, Me.ToolStripButton_Tor73, Me.ToolStripSeparator20, Me.ToolStripButton_Tor48, Me.ToolStripButton_Tor26, Me.ToolStripSeparator26, Me.ToolStripButton_Tor15_37, Me.ToolStripButton_Tor37_15, Me.ToolStripSeparator27, Me.ToolStripButton_Tor04_26, Me.ToolStripButton_Tor26_04})
        Me.Proste1_ToolStripDropDownButton.Image = My.Resources.Resources.tor_15
        Me.Proste1_ToolStripDropDownButton.Name = "Proste1_ToolStripDropDownButton"
        '
        'ToolStripSeparator20
        '
        resources.ApplyResources(Me.ToolStripSeparator20, "ToolStripSeparator20")
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        '
        'ToolStripSeparator26
        '
        resources.ApplyResources(Me.ToolStripSeparator26, "ToolStripSeparator26")
        Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
        '
        'ToolStripSeparator27
        '
        resources.ApplyResources(Me.ToolStripSeparator27, "ToolStripSeparator27")
        Me.ToolStripSeparator27.Name = "ToolStripSeparator27"
        '
        'Luki1_ToolStripDropDownButton
        '
        resources.ApplyResources(Me.Luki1_ToolStripDropDownButton, "Luki1_ToolStripDropDownButton")
        Me.Luki1_ToolStripDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Luki1_ToolStripDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton_Tor35, Me.ToolStripButton_Tor57, Me.ToolStripButton_Tor17, Me.ToolStripButton_Tor13, Me.ToolStripSeparator22, Me.ToolStripButton_Tor13_75, Me.ToolStripButton_Tor17_35, Me.ToolStripSeparator21, Me.ToolStripButton_Tor27, Me.ToolStripButton_Tor47, Me.ToolStripButton_Tor03, Me.ToolStripButton_Tor36, Me.ToolStripSeparator5, Me.ToolStripButton_Tor05, Me.ToolStripButton_Tor25, Me.ToolStripButton_Tor14, Me.ToolStripButton_Tor16})
        Me.Luki1_ToolStripDropDownButton.Image = My.Resources.Resources.tor_25
        Me.Luki1_ToolStripDropDownButton.Name = "Luki1_ToolStripDropDownButton"
        '
        'ToolStripSeparator22
        '
        resources.ApplyResources(Me.ToolStripSeparator22, "ToolStripSeparator22")
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        '
        'ToolStripSeparator21
        '
        resources.ApplyResources(Me.ToolStripSeparator21, "ToolStripSeparator21")
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        '
        'ToolStripSeparator5
        '
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        '
        'Rozjazdy2_ToolStripDropDownButton
        '
        resources.ApplyResources(Me.Rozjazdy2_ToolStripDropDownButton, "Rozjazdy2_ToolStripDropDownButton")
        Me.Rozjazdy2_ToolStripDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Rozjazdy2_ToolStripDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton_Zwr15_37, Me.ToolStripButton_Zwr37_51, Me.ToolStripButton_Zwr51_73, Me.ToolStripButton_Zwr73_15, Me.ToolStripSeparator25, Me.ToolStripButton_Zwr15_46, Me.ToolStripButton_Zwr37_60, Me.ToolStripButton_Zwr51_02, Me.ToolStripButton_Zwr73_24})
        Me.Rozjazdy2_ToolStripDropDownButton.Image = My.Resources.Resources.zwrotnica_51_73
        Me.Rozjazdy2_ToolStripDropDownButton.Name = "Rozjazdy2_ToolStripDropDownButton"
        '
        'ToolStripSeparator25
        '
        resources.ApplyResources(Me.ToolStripSeparator25, "ToolStripSeparator25")
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        '
        'ToolStripDropDownButton_Ang
        '
        resources.ApplyResources(Me.ToolStripDropDownButton_Ang, "ToolStripDropDownButton_Ang")
        Me.ToolStripDropDownButton_Ang.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton_Ang.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton_Ang_15_04, Me.ToolStripButton_Ang_15_26, Me.ToolStripButton_Ang_37_40, Me.ToolStripButton_Ang_37_26, Me.ToolStripSeparator4})
        Me.ToolStripDropDownButton_Ang.Image = My.Resources.Resources.angielski_37_26
        Me.ToolStripDropDownButton_Ang.Name = "ToolStripDropDownButton_Ang"
        '
        'ToolStripButton_Ang_15_04
        '
        resources.ApplyResources(Me.ToolStripButton_Ang_15_04, "ToolStripButton_Ang_15_04")
        Me.ToolStripButton_Ang_15_04.Image = My.Resources.Resources.angielski_15_04
        Me.ToolStripButton_Ang_15_04.Name = "ToolStripButton_Ang_15_04"
        '
        'ToolStripButton_Ang_15_26
        '
        resources.ApplyResources(Me.ToolStripButton_Ang_15_26, "ToolStripButton_Ang_15_26")
        Me.ToolStripButton_Ang_15_26.Image = My.Resources.Resources.angielski_15_26
        Me.ToolStripButton_Ang_15_26.Name = "ToolStripButton_Ang_15_26"
        '
        'ToolStripButton_Ang_37_40
        '
        resources.ApplyResources(Me.ToolStripButton_Ang_37_40, "ToolStripButton_Ang_37_40")
        Me.ToolStripButton_Ang_37_40.Image = My.Resources.Resources.angielski_37_40
        Me.ToolStripButton_Ang_37_40.Name = "ToolStripButton_Ang_37_40"
        '
        'ToolStripButton_Ang_37_26
        '
        resources.ApplyResources(Me.ToolStripButton_Ang_37_26, "ToolStripButton_Ang_37_26")
        Me.ToolStripButton_Ang_37_26.Image = My.Resources.Resources.angielski_37_26
        Me.ToolStripButton_Ang_37_26.Name = "ToolStripButton_Ang_37_26"
        '
        'ToolStripSeparator4
        '
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        '
        'Koniec1_ToolStripDropDownButton
        '
        resources.ApplyResources(Me.Koniec1_ToolStripDropDownButton, "Koniec1_ToolStripDropDownButton")
        Me.Koniec1_ToolStripDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Koniec1_ToolStripDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton_TorKoniec5, Me.ToolStripButton_TorKoniec1, Me.ToolStripButton_TorKoniec3, Me.ToolStripButton_TorKoniec7, Me.ToolStripSeparator6, Me.ToolStripButton_TorKoniec4, Me.ToolStripButton_TorKoniec2, Me.ToolStripButton_TorKoniec0, Me.ToolStripButton_TorKoniec6, Me.ToolStripSeparator28, Me.ToolStripButton_TorSkok5, Me.ToolStripButton_TorSkok1, Me.ToolStripButton_TorSkok3, Me.ToolStripButton_TorSkok7, Me.ToolStripSeparator16, Me.ToolStripButton_TorSkok4, Me.ToolStripButton_TorSkok2, Me.ToolStripButton_TorSkok0, Me.ToolStripButton_TorSkok6})
        Me.Koniec1_ToolStripDropDownButton.Image = My.Resources.Resources.torKoniec_5
        Me.Koniec1_ToolStripDropDownButton.Name = "Koniec1_ToolStripDropDownButton"
        '
        'ToolStripSeparator28
        '
        resources.ApplyResources(Me.ToolStripSeparator28, "ToolStripSeparator28")
        Me.ToolStripSeparator28.Name = "ToolStripSeparator28"
        '
        'Blok1_ToolStripDropDownButton
        '
        resources.ApplyResources(Me.Blok1_ToolStripDropDownButton, "Blok1_ToolStripDropDownButton")
        Me.Blok1_ToolStripDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Blok1_ToolStripDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton_Semafor2, Me.ToolStripButton_Semafor, Me.ToolStripSeparator32, Me.ToolStripButton_SemaforNew_2, Me.ToolStripButton_SemaforNew, Me.ToolStripSeparator10, Me.ToolStripButton_Blok, Me.ToolStripSeparator30, Me.ToolStripButton_SpeedLimit15, Me.ToolStripButton_SpeedLimit37, Me.ToolStripSeparator31, Me.ToolStripButton_Urzadzenie, Me.ToolStripMenuItem17, Me.TurntableToolStripMenuItem, Me.TransferTableToolStripMenuItem})
        Me.Blok1_ToolStripDropDownButton.Image = My.Resources.Resources.blok
        Me.Blok1_ToolStripDropDownButton.Name = "Blok1_ToolStripDropDownButton"
        '
        'ToolStripSeparator32
        '
        resources.ApplyResources(Me.ToolStripSeparator32, "ToolStripSeparator32")
        Me.ToolStripSeparator32.Name = "ToolStripSeparator32"
        '
        'ToolStripSeparator30
        '
        resources.ApplyResources(Me.ToolStripSeparator30, "ToolStripSeparator30")
        Me.ToolStripSeparator30.Name = "ToolStripSeparator30"
        '
        'ToolStripSeparator31
        '
        resources.ApplyResources(Me.ToolStripSeparator31, "ToolStripSeparator31")
        Me.ToolStripSeparator31.Name = "ToolStripSeparator31"
        '
        'ToolStripMenuItem17
        '
        resources.ApplyResources(Me.ToolStripMenuItem17, "ToolStripMenuItem17")
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        '
        'TurntableToolStripMenuItem
        '
        resources.ApplyResources(Me.TurntableToolStripMenuItem, "TurntableToolStripMenuItem")
        Me.TurntableToolStripMenuItem.Image = My.Resources.Resources.turntable
        Me.TurntableToolStripMenuItem.Name = "TurntableToolStripMenuItem"
        '
        'TransferTableToolStripMenuItem
        '
        resources.ApplyResources(Me.TransferTableToolStripMenuItem, "TransferTableToolStripMenuItem")
        Me.TransferTableToolStripMenuItem.Image = My.Resources.Resources.turntable2
        Me.TransferTableToolStripMenuItem.Name = "TransferTableToolStripMenuItem"
        '
        'Border_ToolStripSeparator
        '
        resources.ApplyResources(Me.Border_ToolStripSeparator, "Border_ToolStripSeparator")
        Me.Border_ToolStripSeparator.Name = "Border_ToolStripSeparator"
        '
        'Drawings_ToolStripDropDownButton
        '
        resources.ApplyResources(Me.Drawings_ToolStripDropDownButton, "Drawings_ToolStripDropDownButton")
        Me.Drawings_ToolStripDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Drawings_ToolStripDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Drawings_SelectToolStripMenuItem, Me.DeleteShapeToolStripMenuItem, Me.ToolStripMenuItem18, Me.Drawings_Line_ToolStripMenuItem, Me.Drawings_Lines_ToolStripMenuItem, Me.RectangleToolStripMenuItem, Me.CircleToolStripMenuItem, Me.EllipseToolStripMenuItem, Me.ArcToolStripMenuItem, Me.TextToolStripMenuItem, Me.PictureToolStripMenuItem})
        Me.Drawings_ToolStripDropDownButton.Image = My.Resources.Resources.Drawings
        Me.Drawings_ToolStripDropDownButton.Name = "Drawings_ToolStripDropDownButton"
        '
        'Drawings_SelectToolStripMenuItem
        '
        resources.ApplyResources(Me.Drawings_SelectToolStripMenuItem, "Drawings_SelectToolStripMenuItem")
        Me.Drawings_SelectToolStripMenuItem.Image = My.Resources.Resources.Drawings_Strzalka
        Me.Drawings_SelectToolStripMenuItem.Name = "Drawings_SelectToolStripMenuItem"
        '
        'DeleteShapeToolStripMenuItem
        '
        resources.ApplyResources(Me.DeleteShapeToolStripMenuItem, "DeleteShapeToolStripMenuItem")
        Me.DeleteShapeToolStripMenuItem.Image = My.Resources.Resources.Drawings_Delete
        Me.DeleteShapeToolStripMenuItem.Name = "DeleteShapeToolStripMenuItem"
        '
        'ToolStripMenuItem18
        '
        resources.ApplyResources(Me.ToolStripMenuItem18, "ToolStripMenuItem18")
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        '
        'Drawings_Line_ToolStripMenuItem
        '
        resources.ApplyResources(Me.Drawings_Line_ToolStripMenuItem, "Drawings_Line_ToolStripMenuItem")
        Me.Drawings_Line_ToolStripMenuItem.Image = My.Resources.Resources.Drawings_Line
        Me.Drawings_Line_ToolStripMenuItem.Name = "Drawings_Line_ToolStripMenuItem"
        '
        'Drawings_Lines_ToolStripMenuItem
        '
        resources.ApplyResources(Me.Drawings_Lines_ToolStripMenuItem, "Drawings_Lines_ToolStripMenuItem")
        Me.Drawings_Lines_ToolStripMenuItem.Image = My.Resources.Resources.Drawings_Lines
        Me.Drawings_Lines_ToolStripMenuItem.Name = "Drawings_Lines_ToolStripMenuItem"
        '
        'RectangleToolStripMenuItem
        '
        resources.ApplyResources(Me.RectangleToolStripMenuItem, "RectangleToolStripMenuItem")
        Me.RectangleToolStripMenuItem.Image = My.Resources.Resources.Drawings_Rect
        Me.RectangleToolStripMenuItem.Name = "RectangleToolStripMenuItem"
        '
        'CircleToolStripMenuItem
        '
        resources.ApplyResources(Me.CircleToolStripMenuItem, "CircleToolStripMenuItem")
        Me.CircleToolStripMenuItem.Image = My.Resources.Resources.Drawings_Circle
        Me.CircleToolStripMenuItem.Name = "CircleToolStripMenuItem"
        '
        'EllipseToolStripMenuItem
        '
        resources.ApplyResources(Me.EllipseToolStripMenuItem, "EllipseToolStripMenuItem")
        Me.EllipseToolStripMenuItem.Image = My.Resources.Resources.Drawings_Ellipse
        Me.EllipseToolStripMenuItem.Name = "EllipseToolStripMenuItem"
        '
        'ArcToolStripMenuItem
        '
        resources.ApplyResources(Me.ArcToolStripMenuItem, "ArcToolStripMenuItem")
        Me.ArcToolStripMenuItem.Image = My.Resources.Resources.Drawings_Arc
        Me.ArcToolStripMenuItem.Name = "ArcToolStripMenuItem"
        '
        'TextToolStripMenuItem
        '
        resources.ApplyResources(Me.TextToolStripMenuItem, "TextToolStripMenuItem")
        Me.TextToolStripMenuItem.Image = My.Resources.Resources.Drawings_Text
        Me.TextToolStripMenuItem.Name = "TextToolStripMenuItem"
        '
        'PictureToolStripMenuItem
        '
        resources.ApplyResources(Me.PictureToolStripMenuItem, "PictureToolStripMenuItem")
        Me.PictureToolStripMenuItem.Image = My.Resources.Resources.Drawings_Picture
        Me.PictureToolStripMenuItem.Name = "PictureToolStripMenuItem"
        '
        'ToolStripSeparator8
        '
        resources.ApplyResources(Me.ToolStripSeparator8, "ToolStripSeparator8")
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        '
        'Border_ToolStripLabel
        '
        resources.ApplyResources(Me.Border_ToolStripLabel, "Border_ToolStripLabel")
        Me.Border_ToolStripLabel.Name = "Border_ToolStripLabel"
        '
        'BorderPen_ToolStripColorPicker
        '
        resources.ApplyResources(Me.BorderPen_ToolStripColorPicker, "BorderPen_ToolStripColorPicker")
        Me.BorderPen_ToolStripColorPicker.ButtonDisplayStyle = OfficePickers.ColorPicker.ToolStripColorPickerDisplayType.IconColorBar
        Me.BorderPen_ToolStripColorPicker.Color = System.Drawing.Color.Black
        Me.BorderPen_ToolStripColorPicker.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BorderPen_ToolStripColorPicker.Image = My.Resources.Resources.Drawings_BorderColor
        Me.BorderPen_ToolStripColorPicker.Name = "BorderPen_ToolStripColorPicker"
        '
        'Fill_ToolStripSeparator
        '
        resources.ApplyResources(Me.Fill_ToolStripSeparator, "Fill_ToolStripSeparator")
        Me.Fill_ToolStripSeparator.Name = "Fill_ToolStripSeparator"
        '
        'Fill_ToolStripLabel
        '
        resources.ApplyResources(Me.Fill_ToolStripLabel, "Fill_ToolStripLabel")
        Me.Fill_ToolStripLabel.Name = "Fill_ToolStripLabel"
        '
        'Fill_ToolStripButton
        '
        resources.ApplyResources(Me.Fill_ToolStripButton, "Fill_ToolStripButton")
        Me.Fill_ToolStripButton.CheckOnClick = True
        Me.Fill_ToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Fill_ToolStripButton.Image = My.Resources.Resources.Drawings_CheckBox
        Me.Fill_ToolStripButton.Name = "Fill_ToolStripButton"
        '
        'FillColor1_ToolStripColorPicker
        '
        resources.ApplyResources(Me.FillColor1_ToolStripColorPicker, "FillColor1_ToolStripColorPicker")
        Me.FillColor1_ToolStripColorPicker.ButtonDisplayStyle = OfficePickers.ColorPicker.ToolStripColorPickerDisplayType.IconColorBar
        Me.FillColor1_ToolStripColorPicker.Color = System.Drawing.Color.Black
        Me.FillColor1_ToolStripColorPicker.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FillColor1_ToolStripColorPicker.Image = My.Resources.Resources.Drawings_FillColor
        Me.FillColor1_ToolStripColorPicker.Name = "FillColor1_ToolStripColorPicker"
        '
        'FillColor2_ToolStripColorPicker2
        '
        resources.ApplyResources(Me.FillColor2_ToolStripColorPicker2, "FillColor2_ToolStripColorPicker2")
        Me.FillColor2_ToolStripColorPicker2.ButtonDisplayStyle = OfficePickers.ColorPicker.ToolStripColorPickerDisplayType.IconColorBar
        Me.FillColor2_ToolStripColorPicker2.Color = System.Drawing.Color.Black
        Me.FillColor2_ToolStripColorPicker2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FillColor2_ToolStripColorPicker2.Image = My.Resources.Resources.Drawings_FillColor
        Me.FillColor2_ToolStripColorPicker2.Name = "FillColor2_ToolStripColorPicker2"
        '
        'FillDirection_ToolStripDropDownButton1
        '
        resources.ApplyResources(Me.FillDirection_ToolStripDropDownButton1, "FillDirection_ToolStripDropDownButton1")
        Me.FillDirection_ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FillDirection_ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Fill_HorizontalToolStripMenuItem, Me.Fill_VerticalToolStripMenuItem, Me.Fill_ForwardDiagonalToolStripMenuItem, Me.Fill_BackwardDiagonalToolStripMenuItem})
        Me.FillDirection_ToolStripDropDownButton1.Image = My.Resources.Resources.Drawings_Fill_H
        Me.FillDirection_ToolStripDropDownButton1.Name = "FillDirection_ToolStripDropDownButton1"
        '
        'Fill_HorizontalToolStripMenuItem
        '
        resources.ApplyResources(Me.Fill_HorizontalToolStripMenuItem, "Fill_HorizontalToolStripMenuItem")
        Me.Fill_HorizontalToolStripMenuItem.Image = My.Resources.Resources.Drawings_Fill_H
        Me.Fill_HorizontalToolStripMenuItem.Name = "Fill_HorizontalToolStripMenuItem"
        '
        'Fill_VerticalToolStripMenuItem
        '
        resources.ApplyResources(Me.Fill_VerticalToolStripMenuItem, "Fill_VerticalToolStripMenuItem")
        Me.Fill_VerticalToolStripMenuItem.Image = My.Resources.Resources.Drawings_Fill_V
        Me.Fill_VerticalToolStripMenuItem.Name = "Fill_VerticalToolStripMenuItem"
        '
        'Fill_ForwardDiagonalToolStripMenuItem
        '
        resources.ApplyResources(Me.Fill_ForwardDiagonalToolStripMenuItem, "Fill_ForwardDiagonalToolStripMenuItem")
        Me.Fill_ForwardDiagonalToolStripMenuItem.Image = My.Resources.Resources.Drawings_Fill_FD
        Me.Fill_ForwardDiagonalToolStripMenuItem.Name = "Fill_ForwardDiagonalToolStripMenuItem"
        '
        'Fill_BackwardDiagonalToolStripMenuItem
        '
        resources.ApplyResources(Me.Fill_BackwardDiagonalToolStripMenuItem, "Fill_BackwardDiagonalToolStripMenuItem")
        Me.Fill_BackwardDiagonalToolStripMenuItem.Image = My.Resources.Resources.Drawings_Fill_BD
        Me.Fill_BackwardDiagonalToolStripMenuItem.Name = "Fill_BackwardDiagonalToolStripMenuItem"
        '
        'Fill2_ToolStripSeparator8
        '
        resources.ApplyResources(Me.Fill2_ToolStripSeparator8, "Fill2_ToolStripSeparator8")
        Me.Fill2_ToolStripSeparator8.Name = "Fill2_ToolStripSeparator8"
        '
        'MenuStrip
        '
        resources.ApplyResources(Me.MenuStrip, "MenuStrip")
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ViewToolStripMenuItem, Me.LokomotywyToolStripMenuItem, Me.PlanszaToolStripMenuItem, Me.ProjektowanieToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.PomocToolStripMenuItem})
        Me.MenuStrip.Name = "MenuStrip"
        '
        'FileToolStripMenuItem
        '
        resources.ApplyResources(Me.FileToolStripMenuItem, "FileToolStripMenuItem")
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.ConnectToOtherVelteVoToolStripMenuItem, Me.FileMenuLine1, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.ToolStripMenuItem11, Me.ExportToXMLToolStripMenuItem, Me.ImportFromXMLToolStripMenuItem, Me.ToolStripMenuItem1, Me.MRUToolStripMenuItem, Me.toolStripSeparator_MRUEnd, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        '
        'NewToolStripMenuItem
        '
        resources.ApplyResources(Me.NewToolStripMenuItem, "NewToolStripMenuItem")
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        '
        'OpenToolStripMenuItem
        '
        resources.ApplyResources(Me.OpenToolStripMenuItem, "OpenToolStripMenuItem")
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        '
        'ConnectToOtherVelteVoToolStripMenuItem
        '
        resources.ApplyResources(Me.ConnectToOtherVelteVoToolStripMenuItem, "ConnectToOtherVelteVoToolStripMenuItem")
        Me.ConnectToOtherVelteVoToolStripMenuItem.Name = "ConnectToOtherVelteVoToolStripMenuItem"
        '
        'FileMenuLine1
        '
        resources.ApplyResources(Me.FileMenuLine1, "FileMenuLine1")
        Me.FileMenuLine1.Name = "FileMenuLine1"
        '
        'SaveToolStripMenuItem
        '
        resources.ApplyResources(Me.SaveToolStripMenuItem, "SaveToolStripMenuItem")
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        '
        'SaveAsToolStripMenuItem
        '
        resources.ApplyResources(Me.SaveAsToolStripMenuItem, "SaveAsToolStripMenuItem")
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        '
        'ToolStripMenuItem11
        '
        resources.ApplyResources(Me.ToolStripMenuItem11, "ToolStripMenuItem11")
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        '
        'ExportToXMLToolStripMenuItem
        '
        resources.ApplyResources(Me.ExportToXMLToolStripMenuItem, "ExportToXMLToolStripMenuItem")
        Me.ExportToXMLToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.XMLExport_EnginesToolStripMenuItem, Me.ToolStripMenuItem3, Me.PanelsToolStripMenuItem})
        Me.ExportToXMLToolStripMenuItem.Name = "ExportToXMLToolStripMenuItem"
        '
        'XMLExport_EnginesToolStripMenuItem
        '
        resources.ApplyResources(Me.XMLExport_EnginesToolStripMenuItem, "XMLExport_EnginesToolStripMenuItem")
        Me.XMLExport_EnginesToolStripMenuItem.Name = "XMLExport_EnginesToolStripMenuItem"
        '
        'ToolStripMenuItem3
        '
        resources.ApplyResources(Me.ToolStripMenuItem3, "ToolStripMenuItem3")
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        '
        'PanelsToolStripMenuItem
        '
        resources.ApplyResources(Me.PanelsToolStripMenuItem, "PanelsToolStripMenuItem")
        Me.PanelsToolStripMenuItem.Name = "PanelsToolStripMenuItem"
        '
        'ImportFromXMLToolStripMenuItem
        '
        resources.ApplyResources(Me.ImportFromXMLToolStripMenuItem, "ImportFromXMLToolStripMenuItem")
        Me.ImportFromXMLToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.XMLImport_EnginesToolStripMenuItem1})
        Me.ImportFromXMLToolStripMenuItem.Name = "ImportFromXMLToolStripMenuItem"
        '
        'XMLImport_EnginesToolStripMenuItem1
        '
        resources.ApplyResources(Me.XMLImport_EnginesToolStripMenuItem1, "XMLImport_EnginesToolStripMenuItem1")
        Me.XMLImport_EnginesToolStripMenuItem1.Name = "XMLImport_EnginesToolStripMenuItem1"
        '
        'ToolStripMenuItem1
        '
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        '
        'MRUToolStripMenuItem
        '
        resources.ApplyResources(Me.MRUToolStripMenuItem, "MRUToolStripMenuItem")
        Me.MRUToolStripMenuItem.Name = "MRUToolStripMenuItem"
        '
        'toolStripSeparator_MRUEnd
        '
        resources.ApplyResources(Me.toolStripSeparator_MRUEnd, "toolStripSeparator_MRUEnd")
        Me.toolStripSeparator_MRUEnd.Name = "toolStripSeparator_MRUEnd"
        '
        'ExitToolStripMenuItem
        '
        resources.ApplyResources(Me.ExitToolStripMenuItem, "ExitToolStripMenuItem")
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        '
        'ViewToolStripMenuItem
        '
        resources.ApplyResources(Me.ViewToolStripMenuItem, "ViewToolStripMenuItem")
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ListaLokomotywPoziomoToolStripMenuItem, Me.ListaLokomotywSkroconaToolStripMenuItem, Me.SeparateListOfEnginesToolStripMenuItem, Me.ToolStripMenuItem21, Me.TouchEnginePanelToolStripMenuItem, Me.TouchEnginePanelSelectEngineSubpanelToolStripMenuItem, Me.ToolStripMenuItem13, Me.FastClockToolStripMenuItem, Me.ViewMenuLine3, Me.TrybProjektowaniaToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        '
        'ListaLokomotywPoziomoToolStripMenuItem
        '
        resources.ApplyResources(Me.ListaLokomotywPoziomoToolStripMenuItem, "ListaLokomotywPoziomoToolStripMenuItem")
        Me.ListaLokomotywPoziomoToolStripMenuItem.Name = "ListaLokomotywPoziomoToolStripMenuItem"
        '
        'ListaLokomotywSkroconaToolStripMenuItem
        '
        resources.ApplyResources(Me.ListaLokomotywSkroconaToolStripMenuItem, "ListaLokomotywSkroconaToolStripMenuItem")
        Me.ListaLokomotywSkroconaToolStripMenuItem.Name = "ListaLokomotywSkroconaToolStripMenuItem"
        '
        'SeparateListOfEnginesToolStripMenuItem
        '
        resources.ApplyResources(Me.SeparateListOfEnginesToolStripMenuItem, "SeparateListOfEnginesToolStripMenuItem")
        Me.SeparateListOfEnginesToolStripMenuItem.Name = "SeparateListOfEnginesToolStripMenuItem"
        '
        'ToolStripMenuItem21
        '
        resources.ApplyResources(Me.ToolStripMenuItem21, "ToolStripMenuItem21")
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        '
        'TouchEnginePanelToolStripMenuItem
        '
        resources.ApplyResources(Me.TouchEnginePanelToolStripMenuItem, "TouchEnginePanelToolStripMenuItem")
        Me.TouchEnginePanelToolStripMenuItem.Name = "TouchEnginePanelToolStripMenuItem"
        '
        'TouchEnginePanelSelectEngineSubpanelToolStripMenuItem
        '
        resources.ApplyResources(Me.TouchEnginePanelSelectEngineSubpanelToolStripMenuItem, "TouchEnginePanelSelectEngineSubpanelToolStripMenuItem")
        Me.TouchEnginePanelSelectEngineSubpanelToolStripMenuItem.Name = "TouchEnginePanelSelectEngineSubpanelToolStripMenuItem"
        '
        'ToolStripMenuItem13
        '
        resources.ApplyResources(Me.ToolStripMenuItem13, "ToolStripMenuItem13")
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        '
        'FastClockToolStripMenuItem
        '
        resources.ApplyResources(Me.FastClockToolStripMenuItem, "FastClockToolStripMenuItem")
        Me.FastClockToolStripMenuItem.Name = "FastClockToolStripMenuItem"
        '
        'ViewMenuLine3
        '
        resources.ApplyResources(Me.ViewMenuLine3, "ViewMenuLine3")
        Me.ViewMenuLine3.Name = "ViewMenuLine3"
        '
        'TrybProjektowaniaToolStripMenuItem
        '
        resources.ApplyResources(Me.TrybProjektowaniaToolStripMenuItem, "TrybProjektowaniaToolStripMenuItem")
        Me.TrybProjektowaniaToolStripMenuItem.Name = "TrybProjektowaniaToolStripMenuItem"
        '
        'LokomotywyToolStripMenuItem
        '
        resources.ApplyResources(Me.LokomotywyToolStripMenuItem, "LokomotywyToolStripMenuItem")
        Me.LokomotywyToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ListaLokomotywToolStripMenuItem, Me.EngineParametersToolStripMenuItem, Me.ToolStripMenuItem2, Me.ProfilowanieLokomotywToolStripMenuItem, Me.ToolStripMenuItem12, Me.ProgramowanieDekoderowToolStripMenuItem, Me.ListOfCVDekoderDescriptionsToolStripMenuItem})
        Me.LokomotywyToolStripMenuItem.Name = "LokomotywyToolStripMenuItem"
        '
        'ListaLokomotywToolStripMenuItem
        '
        resources.ApplyResources(Me.ListaLokomotywToolStripMenuItem, "ListaLokomotywToolStripMenuItem")
        Me.ListaLokomotywToolStripMenuItem.Name = "ListaLokomotywToolStripMenuItem"
        '
        'EngineParametersToolStripMenuItem
        '
        resources.ApplyResources(Me.EngineParametersToolStripMenuItem, "EngineParametersToolStripMenuItem")
        Me.EngineParametersToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EngineTabsToolStripMenuItem, Me.EngineGroupsToolStripMenuItem})
        Me.EngineParametersToolStripMenuItem.Name = "EngineParametersToolStripMenuItem"
        '
        'EngineTabsToolStripMenuItem
        '
        resources.ApplyResources(Me.EngineTabsToolStripMenuItem, "EngineTabsToolStripMenuItem")
        Me.EngineTabsToolStripMenuItem.Name = "EngineTabsToolStripMenuItem"
        '
        'EngineGroupsToolStripMenuItem
        '
        resources.ApplyResources(Me.EngineGroupsToolStripMenuItem, "EngineGroupsToolStripMenuItem")
        Me.EngineGroupsToolStripMenuItem.Name = "EngineGroupsToolStripMenuItem"
        '
        'ToolStripMenuItem2
        '
        resources.ApplyResources(Me.ToolStripMenuItem2, "ToolStripMenuItem2")
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        '
        'ProfilowanieLokomotywToolStripMenuItem
        '
        resources.ApplyResources(Me.ProfilowanieLokomotywToolStripMenuItem, "ProfilowanieLokomotywToolStripMenuItem")
        Me.ProfilowanieLokomotywToolStripMenuItem.Name = "ProfilowanieLokomotywToolStripMenuItem"
        '
        'ToolStripMenuItem12
        '
        resources.ApplyResources(Me.ToolStripMenuItem12, "ToolStripMenuItem12")
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        '
        'ProgramowanieDekoderowToolStripMenuItem
        '
        resources.ApplyResources(Me.ProgramowanieDekoderowToolStripMenuItem, "ProgramowanieDekoderowToolStripMenuItem")
        Me.ProgramowanieDekoderowToolStripMenuItem.Name = "ProgramowanieDekoderowToolStripMenuItem"
        '
        'ListOfCVDekoderDescriptionsToolStripMenuItem
        '
        resources.ApplyResources(Me.ListOfCVDekoderDescriptionsToolStripMenuItem, "ListOfCVDekoderDescriptionsToolStripMenuItem")
        Me.ListOfCVDekoderDescriptionsToolStripMenuItem.Name = "ListOfCVDekoderDescriptionsToolStripMenuItem"
        '
        'PlanszaToolStripMenuItem
        '
        resources.ApplyResources(Me.PlanszaToolStripMenuItem, "PlanszaToolStripMenuItem")
        Me.PlanszaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PolaczZSystemamiDCCToolStripMenuItem, Me.OdlaczOdSystemowDCCToolStripMenuItem, Me.DCCSystemsMenuLine1, Me.SwitchOnAllLightOnSignalsToolStripMenuItem, Me.SynchronizujUstawieniaSemaforowToolStripMenuItem, Me.SynchronizujUstawieniaZwrotnicToolStripMenuItem, Me.DCCSystemsMenuLine2, Me.OdlaczPradOdTorowToolStripMenuItem, Me.ZatrzymajWszystkoToolStripMenuItem, Me.PowrotDoDzialaniaToolStripMenuItem})
        Me.PlanszaToolStripMenuItem.Name = "PlanszaToolStripMenuItem"
        '
        'PolaczZSystemamiDCCToolStripMenuItem
        '
        resources.ApplyResources(Me.PolaczZSystemamiDCCToolStripMenuItem, "PolaczZSystemamiDCCToolStripMenuItem")
        Me.PolaczZSystemamiDCCToolStripMenuItem.Name = "PolaczZSystemamiDCCToolStripMenuItem"
        '
        'OdlaczOdSystemowDCCToolStripMenuItem
        '
        resources.ApplyResources(Me.OdlaczOdSystemowDCCToolStripMenuItem, "OdlaczOdSystemowDCCToolStripMenuItem")
        Me.OdlaczOdSystemowDCCToolStripMenuItem.Name = "OdlaczOdSystemowDCCToolStripMenuItem"
        '
        'DCCSystemsMenuLine1
        '
        resources.ApplyResources(Me.DCCSystemsMenuLine1, "DCCSystemsMenuLine1")
        Me.DCCSystemsMenuLine1.Name = "DCCSystemsMenuLine1"
        '
        'SwitchOnAllLightOnSignalsToolStripMenuItem
        '
        resources.ApplyResources(Me.SwitchOnAllLightOnSignalsToolStripMenuItem, "SwitchOnAllLightOnSignalsToolStripMenuItem")
        Me.SwitchOnAllLightOnSignalsToolStripMenuItem.Name = "SwitchOnAllLightOnSignalsToolStripMenuItem"
        '
        'SynchronizujUstawieniaSemaforowToolStripMenuItem
        '
        resources.ApplyResources(Me.SynchronizujUstawieniaSemaforowToolStripMenuItem, "SynchronizujUstawieniaSemaforowToolStripMenuItem")
        Me.SynchronizujUstawieniaSemaforowToolStripMenuItem.Name = "SynchronizujUstawieniaSemaforowToolStripMenuItem"
        '
        'SynchronizujUstawieniaZwrotnicToolStripMenuItem
        '
        resources.ApplyResources(Me.SynchronizujUstawieniaZwrotnicToolStripMenuItem, "SynchronizujUstawieniaZwrotnicToolStripMenuItem")
        Me.SynchronizujUstawieniaZwrotnicToolStripMenuItem.Name = "SynchronizujUstawieniaZwrotnicToolStripMenuItem"
        '
        'DCCSystemsMenuLine2
        '
        resources.ApplyResources(Me.DCCSystemsMenuLine2, "DCCSystemsMenuLine2")
        Me.DCCSystemsMenuLine2.Name = "DCCSystemsMenuLine2"
        '
        'OdlaczPradOdTorowToolStripMenuItem
        '
        resources.ApplyResources(Me.OdlaczPradOdTorowToolStripMenuItem, "OdlaczPradOdTorowToolStripMenuItem")
        Me.OdlaczPradOdTorowToolStripMenuItem.Name = "OdlaczPradOdTorowToolStripMenuItem"
        '
        'ZatrzymajWszystkoToolStripMenuItem
        '
        resources.ApplyResources(Me.ZatrzymajWszystkoToolStripMenuItem, "ZatrzymajWszystkoToolStripMenuItem")
        Me.ZatrzymajWszystkoToolStripMenuItem.Name = "ZatrzymajWszystkoToolStripMenuItem"
        '
        'PowrotDoDzialaniaToolStripMenuItem
        '
        resources.ApplyResources(Me.PowrotDoDzialaniaToolStripMenuItem, "PowrotDoDzialaniaToolStripMenuItem")
        Me.PowrotDoDzialaniaToolStripMenuItem.Name = "PowrotDoDzialaniaToolStripMenuItem"
        '
        'ProjektowanieToolStripMenuItem
        '
        resources.ApplyResources(Me.ProjektowanieToolStripMenuItem, "ProjektowanieToolStripMenuItem")
        Me.ProjektowanieToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SystemyDCCToolStripMenuItem, Me.ElementySystemowDCCToolStripMenuItem, Me.ToolStripMenuItem19, Me.RoutesToolStripMenuItem, Me.ToolStripMenuItem5, Me.ListaPlanszToolStripMenuItem, Me.MoveWholePanelToolStripMenuItem, Me.ToolStripMenuItem7, Me.SkaleToolStripMenuItem, Me.ParametryToolStripMenuItem})
        Me.ProjektowanieToolStripMenuItem.Name = "ProjektowanieToolStripMenuItem"
        '
        'SystemyDCCToolStripMenuItem
        '
        resources.ApplyResources(Me.SystemyDCCToolStripMenuItem, "SystemyDCCToolStripMenuItem")
        Me.SystemyDCCToolStripMenuItem.Name = "SystemyDCCToolStripMenuItem"
        '
        'ElementySystemowDCCToolStripMenuItem
        '
        resources.ApplyResources(Me.ElementySystemowDCCToolStripMenuItem, "ElementySystemowDCCToolStripMenuItem")
        Me.ElementySystemowDCCToolStripMenuItem.Name = "ElementySystemowDCCToolStripMenuItem"
        '
        'ToolStripMenuItem19
        '
        resources.ApplyResources(Me.ToolStripMenuItem19, "ToolStripMenuItem19")
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        '
        'RoutesToolStripMenuItem
        '
        resources.ApplyResources(Me.RoutesToolStripMenuItem, "RoutesToolStripMenuItem")
        Me.RoutesToolStripMenuItem.Name = "RoutesToolStripMenuItem"
        '
        'ToolStripMenuItem5
        '
        resources.ApplyResources(Me.ToolStripMenuItem5, "ToolStripMenuItem5")
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        '
        'ListaPlanszToolStripMenuItem
        '
        resources.ApplyResources(Me.ListaPlanszToolStripMenuItem, "ListaPlanszToolStripMenuItem")
        Me.ListaPlanszToolStripMenuItem.Name = "ListaPlanszToolStripMenuItem"
        '
        'MoveWholePanelToolStripMenuItem
        '
        resources.ApplyResources(Me.MoveWholePanelToolStripMenuItem, "MoveWholePanelToolStripMenuItem")
        Me.MoveWholePanelToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MoveLeftToolStripMenuItem, Me.MoveRightToolStripMenuItem, Me.ToolStripMenuItem15, Me.MoveUpToolStripMenuItem, Me.MoveDownToolStripMenuItem})
        Me.MoveWholePanelToolStripMenuItem.Name = "MoveWholePanelToolStripMenuItem"
        '
        'MoveLeftToolStripMenuItem
        '
        resources.ApplyResources(Me.MoveLeftToolStripMenuItem, "MoveLeftToolStripMenuItem")
        Me.MoveLeftToolStripMenuItem.Name = "MoveLeftToolStripMenuItem"
        '
        'MoveRightToolStripMenuItem
        '
        resources.ApplyResources(Me.MoveRightToolStripMenuItem, "MoveRightToolStripMenuItem")
        Me.MoveRightToolStripMenuItem.Name = "MoveRightToolStripMenuItem"
        '
        'ToolStripMenuItem15
        '
        resources.ApplyResources(Me.ToolStripMenuItem15, "ToolStripMenuItem15")
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        '
        'MoveUpToolStripMenuItem
        '
        resources.ApplyResources(Me.MoveUpToolStripMenuItem, "MoveUpToolStripMenuItem")
        Me.MoveUpToolStripMenuItem.Name = "MoveUpToolStripMenuItem"
        '
        'MoveDownToolStripMenuItem
        '
        resources.ApplyResources(Me.MoveDownToolStripMenuItem, "MoveDownToolStripMenuItem")
        Me.MoveDownToolStripMenuItem.Name = "MoveDownToolStripMenuItem"
        '
        'ToolStripMenuItem7
        '
        resources.ApplyResources(Me.ToolStripMenuItem7, "ToolStripMenuItem7")
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        '
        'SkaleToolStripMenuItem
        '
        resources.ApplyResources(Me.SkaleToolStripMenuItem, "SkaleToolStripMenuItem")
        Me.SkaleToolStripMenuItem.Name = "SkaleToolStripMenuItem"
        '
        'ParametryToolStripMenuItem
        '
        resources.ApplyResources(Me.ParametryToolStripMenuItem, "ParametryToolStripMenuItem")
        Me.ParametryToolStripMenuItem.Name = "ParametryToolStripMenuItem"
        '
        'ToolsToolStripMenuItem
        '
        resources.ApplyResources(Me.ToolsToolStripMenuItem, "ToolsToolStripMenuItem")
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AutomatycznePrzejazdyToolStripMenuItem, Me.TimetablesToolStripMenuItem, Me.RunningTimetablesToolStripMenuItem, Me.ToolsMenuLine1, Me.SRCPServerStartToolStripMenuItem, Me.SRCPServerStopToolStripMenuItem, Me.SRCPSeverLogFromCommunikationToolStripMenuItem, Me.ToolsMenuLine2, Me.PodgladKomunikacjiZDCCToolStripMenuItem, Me.ToolsMenuLine3, Me.CompileAllEventsToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        '
        'AutomatycznePrzejazdyToolStripMenuItem
        '
        resources.ApplyResources(Me.AutomatycznePrzejazdyToolStripMenuItem, "AutomatycznePrzejazdyToolStripMenuItem")
        Me.AutomatycznePrzejazdyToolStripMenuItem.Name = "AutomatycznePrzejazdyToolStripMenuItem"
        '
        'TimetablesToolStripMenuItem
        '
        resources.ApplyResources(Me.TimetablesToolStripMenuItem, "TimetablesToolStripMenuItem")
        Me.TimetablesToolStripMenuItem.Name = "TimetablesToolStripMenuItem"
        '
        'RunningTimetablesToolStripMenuItem
        '
        resources.ApplyResources(Me.RunningTimetablesToolStripMenuItem, "RunningTimetablesToolStripMenuItem")
        Me.RunningTimetablesToolStripMenuItem.Name = "RunningTimetablesToolStripMenuItem"
        '
        'ToolsMenuLine1
        '
        resources.ApplyResources(Me.ToolsMenuLine1, "ToolsMenuLine1")
        Me.ToolsMenuLine1.Name = "ToolsMenuLine1"
        '
        'SRCPServerStartToolStripMenuItem
        '
        resources.ApplyResources(Me.SRCPServerStartToolStripMenuItem, "SRCPServerStartToolStripMenuItem")
        Me.SRCPServerStartToolStripMenuItem.Name = "SRCPServerStartToolStripMenuItem"
        '
        'SRCPServerStopToolStripMenuItem
        '
        resources.ApplyResources(Me.SRCPServerStopToolStripMenuItem, "SRCPServerStopToolStripMenuItem")
        Me.SRCPServerStopToolStripMenuItem.Name = "SRCPServerStopToolStripMenuItem"
        '
        'SRCPSeverLogFromCommunikationToolStripMenuItem
        '
        resources.ApplyResources(Me.SRCPSeverLogFromCommunikationToolStripMenuItem, "SRCPSeverLogFromCommunikationToolStripMenuItem")
        Me.SRCPSeverLogFromCommunikationToolStripMenuItem.Name = "SRCPSeverLogFromCommunikationToolStripMenuItem"
        '
        'ToolsMenuLine2
        '
        resources.ApplyResources(Me.ToolsMenuLine2, "ToolsMenuLine2")
        Me.ToolsMenuLine2.Name = "ToolsMenuLine2"
        '
        'PodgladKomunikacjiZDCCToolStripMenuItem
        '
        resources.ApplyResources(Me.PodgladKomunikacjiZDCCToolStripMenuItem, "PodgladKomunikacjiZDCCToolStripMenuItem")
        Me.PodgladKomunikacjiZDCCToolStripMenuItem.Name = "PodgladKomunikacjiZDCCToolStripMenuItem"
        '
        'ToolsMenuLine3
        '
        resources.ApplyResources(Me.ToolsMenuLine3, "ToolsMenuLine3")
        Me.ToolsMenuLine3.Name = "ToolsMenuLine3"
        '
        'CompileAllEventsToolStripMenuItem
        '
        resources.ApplyResources(Me.CompileAllEventsToolStripMenuItem, "CompileAllEventsToolStripMenuItem")
        Me.CompileAllEventsToolStripMenuItem.Name = "CompileAllEventsToolStripMenuItem"
        '
        'PomocToolStripMenuItem
        '
        resources.ApplyResources(Me.PomocToolStripMenuItem, "PomocToolStripMenuItem")
        Me.PomocToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InstrukcjaObslugiToolStripMenuItem, Me.Www_VelteVoToolStripMenuItem, Me.Www_ForumToolStripMenuItem, Me.ToolStripMenuItem10, Me.TypeInLicenceNumberToolStripMenuItem, Me.LoadInLicenceToolStripMenuItem, Me.OProgramieToolStripMenuItem})
        Me.PomocToolStripMenuItem.Name = "PomocToolStripMenuItem"
        '
        'InstrukcjaObslugiToolStripMenuItem
        '
        resources.ApplyResources(Me.InstrukcjaObslugiToolStripMenuItem, "InstrukcjaObslugiToolStripMenuItem")
        Me.InstrukcjaObslugiToolStripMenuItem.Name = "InstrukcjaObslugiToolStripMenuItem"
        '
        'Www_VelteVoToolStripMenuItem
        '
        resources.ApplyResources(Me.Www_VelteVoToolStripMenuItem, "Www_VelteVoToolStripMenuItem")
        Me.Www_VelteVoToolStripMenuItem.Name = "Www_VelteVoToolStripMenuItem"
        '
        'Www_ForumToolStripMenuItem
        '
        resources.ApplyResources(Me.Www_ForumToolStripMenuItem, "Www_ForumToolStripMenuItem")
        Me.Www_ForumToolStripMenuItem.Name = "Www_ForumToolStripMenuItem"
        '
        'ToolStripMenuItem10
        '
        resources.ApplyResources(Me.ToolStripMenuItem10, "ToolStripMenuItem10")
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        '
        'TypeInLicenceNumberToolStripMenuItem
        '
        resources.ApplyResources(Me.TypeInLicenceNumberToolStripMenuItem, "TypeInLicenceNumberToolStripMenuItem")
        Me.TypeInLicenceNumberToolStripMenuItem.Name = "TypeInLicenceNumberToolStripMenuItem"
        '
        'LoadInLicenceToolStripMenuItem
        '
        resources.ApplyResources(Me.LoadInLicenceToolStripMenuItem, "LoadInLicenceToolStripMenuItem")
        Me.LoadInLicenceToolStripMenuItem.Name = "LoadInLicenceToolStripMenuItem"
        '
        'OProgramieToolStripMenuItem
        '
        resources.ApplyResources(Me.OProgramieToolStripMenuItem, "OProgramieToolStripMenuItem")
        Me.OProgramieToolStripMenuItem.Name = "OProgramieToolStripMenuItem"
        '
        'ToolStripButton1
        '
        resources.ApplyResources(Me.ToolStripButton1, "ToolStripButton1")
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Name = "ToolStripButton1"
        '
        'Form_Start
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Stop_Button)
        Me.Controls.Add(Me.Main_SplitContainer)
        Me.Controls.Add(Me.ToolStrip_Main)
        Me.Controls.Add(Me.MenuStrip)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "Form_Start"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Main_SplitContainer.Panel1.ResumeLayout(False)
        Me.Main_SplitContainer.Panel2.ResumeLayout(False)
        Me.Main_SplitContainer.ResumeLayout(False)
        Me.Panel_SplitContainer.Panel1.ResumeLayout(False)
        Me.Panel_SplitContainer.Panel2.ResumeLayout(False)
        Me.Panel_SplitContainer.ResumeLayout(False)
        Me.LocContextMenuStrip.ResumeLayout(False)
        Me.TouchLocPanel_SplitContainer.Panel1.ResumeLayout(False)
        Me.TouchLocPanel_SplitContainer.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.LogContextMenuStrip.ResumeLayout(False)
        Me.ToolStrip_Main.ResumeLayout(False)
        Me.ToolStrip_Main.PerformLayout()
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
