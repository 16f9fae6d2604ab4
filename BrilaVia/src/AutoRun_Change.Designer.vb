<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoRun_Change
    'NOTE: The following procedure is required by the workflow designer
    'It can be modified using the workflow designer.  
    'Do not modify it using the code editor.

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub InitializeComponent()
        Me.Name = "AutoRun_Change"
    End Sub

End Class
