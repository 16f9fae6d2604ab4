<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ListaLokomotywDlg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Plansza_Lokomotywy1 = New Plansza_Lokomotywy()
        Me.SuspendLayout()
        '
        'Plansza_Lokomotywy1
        '
        Me.Plansza_Lokomotywy1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Plansza_Lokomotywy1.Engine = Nothing
        Me.Plansza_Lokomotywy1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.Plansza_Lokomotywy1.Location = New System.Drawing.Point(12, 12)
        Me.Plansza_Lokomotywy1.Name = "Plansza_Lokomotywy1"
        Me.Plansza_Lokomotywy1.Size = New System.Drawing.Size(610, 461)
        Me.Plansza_Lokomotywy1.TabIndex = 0
        '
        'ListaLokomotywDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(634, 485)
        Me.Controls.Add(Me.Plansza_Lokomotywy1)
        Me.Name = "ListaLokomotywDlg"
        Me.Text = "List of Engines"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Plansza_Lokomotywy1 As VelteVo.Plansza_Lokomotywy

End Class
