<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Plansza_fRoutes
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBox_Routes As System.Windows.Forms.ListBox
    Friend WithEvents Button_Usun As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ListBox_Wezly As System.Windows.Forms.ListBox
    Friend WithEvents Button_UsunWezly As System.Windows.Forms.Button
    Friend WithEvents Button_Ustaw As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_BlokZ As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_KoniecZ As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_BlokDo As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_KoniecDo As System.Windows.Forms.ComboBox
    Friend WithEvents Button_Nowy As System.Windows.Forms.Button
    Friend WithEvents Button_Zamknij As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListBox_Routes = New System.Windows.Forms.ListBox()
        Me.Button_Usun = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ListBox_Wezly = New System.Windows.Forms.ListBox()
        Me.Button_UsunWezly = New System.Windows.Forms.Button()
        Me.Button_Ustaw = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox_BlokZ = New System.Windows.Forms.ComboBox()
        Me.ComboBox_KoniecZ = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBox_BlokDo = New System.Windows.Forms.ComboBox()
        Me.ComboBox_KoniecDo = New System.Windows.Forms.ComboBox()
        Me.Button_Nowy = New System.Windows.Forms.Button()
        Me.Button_Zamknij = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Routes:"
        '
        'ListBox_Routes
        '
        Me.ListBox_Routes.IntegralHeight = False
        Me.ListBox_Routes.Location = New System.Drawing.Point(8, 26)
        Me.ListBox_Routes.Name = "ListBox_Routes"
        Me.ListBox_Routes.Size = New System.Drawing.Size(200, 324)
        Me.ListBox_Routes.TabIndex = 1
        '
        'Button_Usun
        '
        Me.Button_Usun.Location = New System.Drawing.Point(8, 358)
        Me.Button_Usun.Name = "Button_Usun"
        Me.Button_Usun.Size = New System.Drawing.Size(100, 24)
        Me.Button_Usun.TabIndex = 2
        Me.Button_Usun.Text = "Delete"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(220, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Name:"
        '
        'TextBox_Nazwa
        '
        Me.TextBox_Nazwa.Location = New System.Drawing.Point(220, 26)
        Me.TextBox_Nazwa.Name = "TextBox_Nazwa"
        Me.TextBox_Nazwa.Size = New System.Drawing.Size(372, 20)
        Me.TextBox_Nazwa.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(220, 54)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Nodes:"
        '
        'ListBox_Wezly
        '
        Me.ListBox_Wezly.IntegralHeight = False
        Me.ListBox_Wezly.Location = New System.Drawing.Point(220, 72)
        Me.ListBox_Wezly.Name = "ListBox_Wezly"
        Me.ListBox_Wezly.Size = New System.Drawing.Size(372, 150)
        Me.ListBox_Wezly.TabIndex = 6
        '
        'Button_UsunWezly
        '
        Me.Button_UsunWezly.Location = New System.Drawing.Point(220, 228)
        Me.Button_UsunWezly.Name = "Button_UsunWezly"
        Me.Button_UsunWezly.Size = New System.Drawing.Size(150, 24)
        Me.Button_UsunWezly.TabIndex = 7
        Me.Button_UsunWezly.Text = "Delete from node"
        '
        'Button_Ustaw
        '
        Me.Button_Ustaw.Location = New System.Drawing.Point(442, 228)
        Me.Button_Ustaw.Name = "Button_Ustaw"
        Me.Button_Ustaw.Size = New System.Drawing.Size(150, 24)
        Me.Button_Ustaw.TabIndex = 8
        Me.Button_Ustaw.Text = "Set route"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(220, 268)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "From block:"
        '
        'ComboBox_BlokZ
        '
        Me.ComboBox_BlokZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_BlokZ.Location = New System.Drawing.Point(300, 264)
        Me.ComboBox_BlokZ.Name = "ComboBox_BlokZ"
        Me.ComboBox_BlokZ.Size = New System.Drawing.Size(180, 21)
        Me.ComboBox_BlokZ.TabIndex = 10
        '
        'ComboBox_KoniecZ
        '
        Me.ComboBox_KoniecZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_KoniecZ.Location = New System.Drawing.Point(486, 264)
        Me.ComboBox_KoniecZ.Name = "ComboBox_KoniecZ"
        Me.ComboBox_KoniecZ.Size = New System.Drawing.Size(106, 21)
        Me.ComboBox_KoniecZ.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(220, 296)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "To block:"
        '
        'ComboBox_BlokDo
        '
        Me.ComboBox_BlokDo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_BlokDo.Location = New System.Drawing.Point(300, 292)
        Me.ComboBox_BlokDo.Name = "ComboBox_BlokDo"
        Me.ComboBox_BlokDo.Size = New System.Drawing.Size(180, 21)
        Me.ComboBox_BlokDo.TabIndex = 13
        '
        'ComboBox_KoniecDo
        '
        Me.ComboBox_KoniecDo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_KoniecDo.Location = New System.Drawing.Point(486, 292)
        Me.ComboBox_KoniecDo.Name = "ComboBox_KoniecDo"
        Me.ComboBox_KoniecDo.Size = New System.Drawing.Size(106, 21)
        Me.ComboBox_KoniecDo.TabIndex = 14
        '
        'Button_Nowy
        '
        Me.Button_Nowy.Location = New System.Drawing.Point(452, 322)
        Me.Button_Nowy.Name = "Button_Nowy"
        Me.Button_Nowy.Size = New System.Drawing.Size(140, 24)
        Me.Button_Nowy.TabIndex = 15
        Me.Button_Nowy.Text = "New route"
        '
        'Button_Zamknij
        '
        Me.Button_Zamknij.Location = New System.Drawing.Point(492, 358)
        Me.Button_Zamknij.Name = "Button_Zamknij"
        Me.Button_Zamknij.Size = New System.Drawing.Size(100, 24)
        Me.Button_Zamknij.TabIndex = 16
        Me.Button_Zamknij.Text = "Close"
        '
        'Plansza_fRoutes
        '
        Me.ClientSize = New System.Drawing.Size(600, 390)
        Me.Controls.Add(Me.Button_Zamknij)
        Me.Controls.Add(Me.Button_Nowy)
        Me.Controls.Add(Me.ComboBox_KoniecDo)
        Me.Controls.Add(Me.ComboBox_BlokDo)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ComboBox_KoniecZ)
        Me.Controls.Add(Me.ComboBox_BlokZ)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button_Ustaw)
        Me.Controls.Add(Me.Button_UsunWezly)
        Me.Controls.Add(Me.ListBox_Wezly)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBox_Nazwa)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button_Usun)
        Me.Controls.Add(Me.ListBox_Routes)
        Me.Controls.Add(Me.Label1)
        Me.CancelButton = Me.Button_Zamknij
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Plansza_fRoutes"
        Me.Text = "Routes"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
