<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Plansza_cLocSelectPart
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Plansza_cLocSelectPart))
        Me.Previous_Button = New System.Windows.Forms.Button()
        Me.PrevMy_Button = New System.Windows.Forms.Button()
        Me.NextMy_Button = New System.Windows.Forms.Button()
        Me.Next_Button = New System.Windows.Forms.Button()
        Me.Label_Distance = New System.Windows.Forms.Label()
        Me.Oil_ProgressBar = New CydaRioWin.Util_ProgressBar()
        Me.Water_ProgressBar = New CydaRioWin.Util_ProgressBar()
        Me.Coal_ProgressBar = New CydaRioWin.Util_ProgressBar()
        Me.SuspendLayout()
        '
        'Previous_Button
        '
        resources.ApplyResources(Me.Previous_Button, "Previous_Button")
        Me.Previous_Button.Name = "Previous_Button"
        '
        'PrevMy_Button
        '
        resources.ApplyResources(Me.PrevMy_Button, "PrevMy_Button")
        Me.PrevMy_Button.Name = "PrevMy_Button"
        '
        'NextMy_Button
        '
        resources.ApplyResources(Me.NextMy_Button, "NextMy_Button")
        Me.NextMy_Button.Name = "NextMy_Button"
        '
        'Next_Button
        '
        resources.ApplyResources(Me.Next_Button, "Next_Button")
        Me.Next_Button.Name = "Next_Button"
        '
        'Label_Distance
        '
        resources.ApplyResources(Me.Label_Distance, "Label_Distance")
        Me.Label_Distance.Name = "Label_Distance"
        '
        'Oil_ProgressBar
        '
        Me.Oil_ProgressBar.BackColor = System.Drawing.Color.White
        Me.Oil_ProgressBar.DrawingColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        resources.ApplyResources(Me.Oil_ProgressBar, "Oil_ProgressBar")
        Me.Oil_ProgressBar.Maximum = 100
        Me.Oil_ProgressBar.Minimum = 0
        Me.Oil_ProgressBar.Name = "Oil_ProgressBar"
        Me.Oil_ProgressBar.PercentageMode = CydaRioWin.Util_ProgressBar.PercentageDrawingMode.cmOnBackColor
        Me.Oil_ProgressBar.Step = 1
        Me.Oil_ProgressBar.Value = 0
        '
        'Water_ProgressBar
        '
        Me.Water_ProgressBar.BackColor = System.Drawing.Color.White
        Me.Water_ProgressBar.DrawingColor = System.Drawing.Color.Cyan
        resources.ApplyResources(Me.Water_ProgressBar, "Water_ProgressBar")
        Me.Water_ProgressBar.Maximum = 100
        Me.Water_ProgressBar.Minimum = 0
        Me.Water_ProgressBar.Name = "Water_ProgressBar"
        Me.Water_ProgressBar.PercentageMode = CydaRioWin.Util_ProgressBar.PercentageDrawingMode.cmOnBackColor
        Me.Water_ProgressBar.Step = 1
        Me.Water_ProgressBar.Value = 0
        '
        'Coal_ProgressBar
        '
        Me.Coal_ProgressBar.BackColor = System.Drawing.Color.White
        Me.Coal_ProgressBar.DrawingColor = System.Drawing.Color.Silver
        Me.Coal_ProgressBar.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.Coal_ProgressBar, "Coal_ProgressBar")
        Me.Coal_ProgressBar.Maximum = 100
        Me.Coal_ProgressBar.Minimum = 0
        Me.Coal_ProgressBar.Name = "Coal_ProgressBar"
        Me.Coal_ProgressBar.PercentageMode = CydaRioWin.Util_ProgressBar.PercentageDrawingMode.cmOnBackColor
        Me.Coal_ProgressBar.Step = 1
        Me.Coal_ProgressBar.Value = 0
        '
        'Plansza_cLocSelectPart
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.Label_Distance)
        Me.Controls.Add(Me.Oil_ProgressBar)
        Me.Controls.Add(Me.Water_ProgressBar)
        Me.Controls.Add(Me.Coal_ProgressBar)
        Me.Controls.Add(Me.Previous_Button)
        Me.Controls.Add(Me.Next_Button)
        Me.Controls.Add(Me.NextMy_Button)
        Me.Controls.Add(Me.PrevMy_Button)
        Me.Name = "Plansza_cLocSelectPart"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Previous_Button As System.Windows.Forms.Button
    Friend WithEvents PrevMy_Button As System.Windows.Forms.Button
    Friend WithEvents NextMy_Button As System.Windows.Forms.Button
    Friend WithEvents Next_Button As System.Windows.Forms.Button
    Friend WithEvents Oil_ProgressBar As CydaRioWin.Util_ProgressBar
    Friend WithEvents Water_ProgressBar As CydaRioWin.Util_ProgressBar
    Friend WithEvents Coal_ProgressBar As CydaRioWin.Util_ProgressBar
    Friend WithEvents Label_Distance As System.Windows.Forms.Label

End Class
