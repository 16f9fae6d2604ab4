Partial Class Form_Start
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripButton_Strzalka As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton_ZmianaElem As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton_PowerOff As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton_Stop As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton_Go As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton_TrybEdycji As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton_Delete As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton_Przesuwanie As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton_Tor15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor73 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor35 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor57 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor13_75 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor17_35 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr51_7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr37_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr37_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr51_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr73_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr73_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_TorKoniec1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_TorKoniec3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_TorKoniec5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_TorKoniec7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton_TorSkok1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_TorSkok3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_TorSkok5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_TorSkok7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr15_37 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr37_51 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr51_73 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr73_15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor15_37 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor37_15 As System.Windows.Forms.ToolStripMenuItem

End Class
