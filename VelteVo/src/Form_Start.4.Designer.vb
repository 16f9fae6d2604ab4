Partial Class Form_Start
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripButton_Semafor2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Semafor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Blok As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton_Urzadzenie As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InstrukcjaObslugiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Www_VelteVoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Www_ForumToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LoadInLicenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExportToXMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XMLExport_EnginesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportFromXMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XMLImport_EnginesToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LocContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ListOfEnginesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ListOfCVDekoderDescriptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SRCPServerStartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SRCPServerStopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SRCPSeverLogFromCommunikationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Main_SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents Log_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListaLokomotywPoziomoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListaLokomotywSkroconaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TrybProjektowaniaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutomatycznePrzejazdyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsMenuLine1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolsMenuLine3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CompileAllEventsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LocContextMenuLine1 As ToolStripSeparator
    Friend WithEvents ResourcesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ResetSecondDistanceMilageToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As ToolStripSeparator
    Friend WithEvents LoadCoalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LoadWaterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LoadOilToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MoveWholePanelToolStripMenuItem As ToolStripMenuItem
End Class
