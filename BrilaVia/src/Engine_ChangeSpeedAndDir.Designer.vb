<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Engine_ChangeSpeedAndDir

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.Name = "Engine_ChangeSpeedAndDir_Activity"
    End Sub

End Class
