<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimeTable_Change
    'NOTE: The following procedure is required by the workflow designer
    'It can be modified using the workflow designer.  
    'Do not modify it using the code editor.

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub InitializeComponent()
        Me.Name = "TimeTable_Change"
    End Sub

End Class
