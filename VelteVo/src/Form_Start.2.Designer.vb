Partial Class Form_Start
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileMenuLine1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator_MRUEnd As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip_Main As System.Windows.Forms.ToolStrip
    Friend WithEvents NewToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents OpenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Panel_SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MRUToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LokomotywyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlanszaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProjektowanieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PomocToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListaLokomotywToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ProfilowanieLokomotywToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProgramowanieDekoderowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PolaczZSystemamiDCCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OdlaczOdSystemowDCCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SynchronizujUstawieniaZwrotnicToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DCCSystemsMenuLine2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OdlaczPradOdTorowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZatrzymajWszystkoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PowrotDoDzialaniaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SystemyDCCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElementySystemowDCCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ListaPlanszToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SkaleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParametryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PodgladKomunikacjiZDCCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsMenuLine2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OProgramieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
