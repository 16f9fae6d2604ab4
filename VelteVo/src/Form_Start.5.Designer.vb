Partial Class Form_Start
    Inherits System.Windows.Forms.Form
    Implements CydaRio.ILog

    Friend WithEvents MoveLeftToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoveRightToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MoveUpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoveDownToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FastClockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewMenuLine3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FastClock_ToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton_Tor26 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor48 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor03 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor05 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor25 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor27 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor47 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor36 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr15_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr15_6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr51_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr51_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr37_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr73_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr37_6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr73_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr15_46 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr37_60 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr51_02 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Zwr73_24 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor04_26 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Tor26_04 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_TorKoniec0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_TorKoniec2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_TorKoniec4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_TorKoniec6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton_TorSkok0 As System.Windows.Forms.ToolStripMenuItem
End Class
