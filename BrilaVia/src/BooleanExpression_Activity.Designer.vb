<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class BooleanExpression_Activity
    Inherits System.Workflow.ComponentModel.Activity

#Region "Activity Designer generated code"

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.Name = "BooleanExpression_Activity"
    End Sub

#End Region
End Class
