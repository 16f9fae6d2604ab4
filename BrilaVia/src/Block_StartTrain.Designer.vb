<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Block_StartTrain
    'NOTE: The following procedure is required by the workflow designer
    'It can be modified using the workflow designer.  
    'Do not modify it using the code editor.

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub InitializeComponent()
        Me.Name = "Block_StartTrain_Activity"
    End Sub

End Class
