<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Plansza_cLocSpeedPart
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
        Me.Next2_Button = New System.Windows.Forms.Button()
        Me.Next_Button = New System.Windows.Forms.Button()
        Me.Previous_Button = New System.Windows.Forms.Button()
        Me.Previous2_Button = New System.Windows.Forms.Button()
        Me.Zero_Button = New System.Windows.Forms.Button()
        Me.Button_WPrzod = New System.Windows.Forms.Button()
        Me.Stop_Button = New System.Windows.Forms.Button()
        Me.Button_WTyl = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Next2_Button
        '
        Me.Next2_Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Next2_Button.Location = New System.Drawing.Point(180, 50)
        Me.Next2_Button.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Next2_Button.Name = "Next2_Button"
        Me.Next2_Button.Size = New System.Drawing.Size(60, 39)
        Me.Next2_Button.TabIndex = 7
        Me.Next2_Button.Text = ">>"
        '
        'Next_Button
        '
        Me.Next_Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Next_Button.Location = New System.Drawing.Point(120, 50)
        Me.Next_Button.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Next_Button.Name = "Next_Button"
        Me.Next_Button.Size = New System.Drawing.Size(60, 39)
        Me.Next_Button.TabIndex = 6
        Me.Next_Button.Text = ">" & Global.Microsoft.VisualBasic.ChrW(13)
        '
        'Previous_Button
        '
        Me.Previous_Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Previous_Button.Location = New System.Drawing.Point(60, 50)
        Me.Previous_Button.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Previous_Button.Name = "Previous_Button"
        Me.Previous_Button.Size = New System.Drawing.Size(60, 39)
        Me.Previous_Button.TabIndex = 5
        Me.Previous_Button.Text = "<" & Global.Microsoft.VisualBasic.ChrW(13)
        '
        'Previous2_Button
        '
        Me.Previous2_Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Previous2_Button.Location = New System.Drawing.Point(0, 50)
        Me.Previous2_Button.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Previous2_Button.Name = "Previous2_Button"
        Me.Previous2_Button.Size = New System.Drawing.Size(60, 39)
        Me.Previous2_Button.TabIndex = 4
        Me.Previous2_Button.Text = "<<"
        '
        'Zero_Button
        '
        Me.Zero_Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Zero_Button.Location = New System.Drawing.Point(60, 2)
        Me.Zero_Button.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Zero_Button.Name = "Zero_Button"
        Me.Zero_Button.Size = New System.Drawing.Size(60, 39)
        Me.Zero_Button.TabIndex = 1
        Me.Zero_Button.Text = "0"
        '
        'Button_WPrzod
        '
        Me.Button_WPrzod.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_WPrzod.Location = New System.Drawing.Point(180, 2)
        Me.Button_WPrzod.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Button_WPrzod.Name = "Button_WPrzod"
        Me.Button_WPrzod.Size = New System.Drawing.Size(60, 39)
        Me.Button_WPrzod.TabIndex = 3
        Me.Button_WPrzod.Text = ">" & Global.Microsoft.VisualBasic.ChrW(13)
        '
        'Stop_Button
        '
        Me.Stop_Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Stop_Button.Location = New System.Drawing.Point(120, 2)
        Me.Stop_Button.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Stop_Button.Name = "Stop_Button"
        Me.Stop_Button.Size = New System.Drawing.Size(60, 39)
        Me.Stop_Button.TabIndex = 2
        Me.Stop_Button.Text = "STOP"
        '
        'Button_WTyl
        '
        Me.Button_WTyl.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_WTyl.Location = New System.Drawing.Point(0, 2)
        Me.Button_WTyl.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Button_WTyl.Name = "Button_WTyl"
        Me.Button_WTyl.Size = New System.Drawing.Size(60, 39)
        Me.Button_WTyl.TabIndex = 0
        Me.Button_WTyl.Text = "<"
        '
        'Plansza_cLocSpeedPart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Button_WPrzod)
        Me.Controls.Add(Me.Stop_Button)
        Me.Controls.Add(Me.Button_WTyl)
        Me.Controls.Add(Me.Zero_Button)
        Me.Controls.Add(Me.Next2_Button)
        Me.Controls.Add(Me.Next_Button)
        Me.Controls.Add(Me.Previous_Button)
        Me.Controls.Add(Me.Previous2_Button)
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Name = "Plansza_cLocSpeedPart"
        Me.Size = New System.Drawing.Size(240, 92)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Next2_Button As System.Windows.Forms.Button
    Friend WithEvents Next_Button As System.Windows.Forms.Button
    Friend WithEvents Previous_Button As System.Windows.Forms.Button
    Friend WithEvents Previous2_Button As System.Windows.Forms.Button
    Friend WithEvents Zero_Button As System.Windows.Forms.Button
    Friend WithEvents Button_WPrzod As System.Windows.Forms.Button
    Friend WithEvents Stop_Button As System.Windows.Forms.Button
    Friend WithEvents Button_WTyl As System.Windows.Forms.Button

End Class
