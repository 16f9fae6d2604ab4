Partial Class Form_Start
    Inherits System.Windows.Forms.Form

    Friend WithEvents EllipseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ArcToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TextToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Drawings_SelectToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As ToolStripSeparator
    Friend WithEvents Border_ToolStripSeparator As ToolStripSeparator
    Friend WithEvents BorderPen_ToolStripColorPicker As OfficePickers.ColorPicker.ToolStripColorPicker
    Friend WithEvents Border_ToolStripLabel As ToolStripLabel
    Friend WithEvents Fill_ToolStripLabel As ToolStripLabel
    Friend WithEvents Fill_ToolStripButton As ToolStripButton
    Friend WithEvents FillColor1_ToolStripColorPicker As OfficePickers.ColorPicker.ToolStripColorPicker
    Friend WithEvents FillColor2_ToolStripColorPicker2 As OfficePickers.ColorPicker.ToolStripColorPicker
    Friend WithEvents Fill_ToolStripSeparator As ToolStripSeparator
    Friend WithEvents Fill2_ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents FillDirection_ToolStripDropDownButton1 As ToolStripDropDownButton
    Friend WithEvents Fill_HorizontalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Fill_VerticalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Fill_ForwardDiagonalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Fill_BackwardDiagonalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteShapeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EngineParametersToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EngineTabsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ShuntingModeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem19 As ToolStripSeparator
    Friend WithEvents RoutesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem20 As ToolStripSeparator
    Friend WithEvents TrueThrotleModeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EngineGroupsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TouchEnginePanelToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TouchLocPanel_SplitContainer As SplitContainer
    Friend WithEvents Plansza_cLocTouchPanel1 As Plansza_cLocTouchPanel
    Friend WithEvents Stop_Button As Button
    Friend WithEvents ToolStripMenuItem21 As ToolStripSeparator
    Friend WithEvents TouchEnginePanelSelectEngineSubpanelToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SynchronizujUstawieniaSemaforowToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DCCSystemsMenuLine1 As ToolStripSeparator
    Friend WithEvents SwitchOnAllLightOnSignalsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ConnectToOtherVelteVoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripSeparator
    Friend WithEvents PanelsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AutoRuns_ToolStripButton As ToolStripButton
End Class
