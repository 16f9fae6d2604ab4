<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form_CVSets
    Inherits FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ListBox_CVSets As System.Windows.Forms.ListBox
    Friend WithEvents TextBox_Opis As System.Windows.Forms.TextBox
    Friend WithEvents Button_Nowy As System.Windows.Forms.Button
    Friend WithEvents Button_Zmien As System.Windows.Forms.Button
    Friend WithEvents Button_Usun As System.Windows.Forms.Button
    Friend WithEvents Button_ImportJmri As System.Windows.Forms.Button
    Friend WithEvents Button_ImportInternet As System.Windows.Forms.Button
    Friend WithEvents Button_Zamknij As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ListBox_CVSets = New System.Windows.Forms.ListBox()
        Me.TextBox_Opis = New System.Windows.Forms.TextBox()
        Me.Button_Nowy = New System.Windows.Forms.Button()
        Me.Button_Zmien = New System.Windows.Forms.Button()
        Me.Button_Usun = New System.Windows.Forms.Button()
        Me.Button_ImportJmri = New System.Windows.Forms.Button()
        Me.Button_ImportInternet = New System.Windows.Forms.Button()
        Me.Button_Zamknij = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ListBox_CVSets
        '
        Me.ListBox_CVSets.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListBox_CVSets.IntegralHeight = False
        Me.ListBox_CVSets.Location = New System.Drawing.Point(8, 8)
        Me.ListBox_CVSets.Name = "ListBox_CVSets"
        Me.ListBox_CVSets.Size = New System.Drawing.Size(260, 199)
        Me.ListBox_CVSets.TabIndex = 0
        '
        'TextBox_Opis
        '
        Me.TextBox_Opis.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TextBox_Opis.Multiline = True
        Me.TextBox_Opis.ReadOnly = True
        Me.TextBox_Opis.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox_Opis.Location = New System.Drawing.Point(8, 213)
        Me.TextBox_Opis.Name = "TextBox_Opis"
        Me.TextBox_Opis.Size = New System.Drawing.Size(260, 79)
        Me.TextBox_Opis.TabIndex = 1
        '
        'Button_Nowy
        '
        Me.Button_Nowy.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Button_Nowy.Location = New System.Drawing.Point(276, 8)
        Me.Button_Nowy.Name = "Button_Nowy"
        Me.Button_Nowy.Size = New System.Drawing.Size(136, 24)
        Me.Button_Nowy.TabIndex = 2
        Me.Button_Nowy.Text = "New..."
        '
        'Button_Zmien
        '
        Me.Button_Zmien.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Button_Zmien.Location = New System.Drawing.Point(276, 38)
        Me.Button_Zmien.Name = "Button_Zmien"
        Me.Button_Zmien.Size = New System.Drawing.Size(136, 24)
        Me.Button_Zmien.TabIndex = 3
        Me.Button_Zmien.Text = "Edit..."
        '
        'Button_Usun
        '
        Me.Button_Usun.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Button_Usun.Location = New System.Drawing.Point(276, 68)
        Me.Button_Usun.Name = "Button_Usun"
        Me.Button_Usun.Size = New System.Drawing.Size(136, 24)
        Me.Button_Usun.TabIndex = 4
        Me.Button_Usun.Text = "Delete"
        '
        'Button_ImportJmri
        '
        Me.Button_ImportJmri.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Button_ImportJmri.Location = New System.Drawing.Point(276, 110)
        Me.Button_ImportJmri.Name = "Button_ImportJmri"
        Me.Button_ImportJmri.Size = New System.Drawing.Size(136, 24)
        Me.Button_ImportJmri.TabIndex = 5
        Me.Button_ImportJmri.Text = "Import from JMRI..."
        '
        'Button_ImportInternet
        '
        Me.Button_ImportInternet.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Button_ImportInternet.Location = New System.Drawing.Point(276, 140)
        Me.Button_ImportInternet.Name = "Button_ImportInternet"
        Me.Button_ImportInternet.Size = New System.Drawing.Size(136, 24)
        Me.Button_ImportInternet.TabIndex = 6
        Me.Button_ImportInternet.Text = "Import from Internet..."
        '
        'Button_Zamknij
        '
        Me.Button_Zamknij.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Button_Zamknij.Location = New System.Drawing.Point(276, 268)
        Me.Button_Zamknij.Name = "Button_Zamknij"
        Me.Button_Zamknij.Size = New System.Drawing.Size(136, 24)
        Me.Button_Zamknij.TabIndex = 7
        Me.Button_Zamknij.Text = "Close"
        '
        'Form_CVSets
        '
        Me.ClientSize = New System.Drawing.Size(420, 300)
        Me.Controls.Add(Me.Button_Zamknij)
        Me.Controls.Add(Me.Button_ImportInternet)
        Me.Controls.Add(Me.Button_ImportJmri)
        Me.Controls.Add(Me.Button_Usun)
        Me.Controls.Add(Me.Button_Zmien)
        Me.Controls.Add(Me.Button_Nowy)
        Me.Controls.Add(Me.TextBox_Opis)
        Me.Controls.Add(Me.ListBox_CVSets)
        Me.CancelButton = Me.Button_Zamknij
        Me.MinimumSize = New System.Drawing.Size(360, 240)
        Me.Name = "Form_CVSets"
        Me.Text = "CV descriptions"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
