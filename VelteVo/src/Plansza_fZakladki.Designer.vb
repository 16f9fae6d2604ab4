<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Plansza_fZakladki
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Plansza_fZakladki))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListBox = New System.Windows.Forms.ListBox()
        Me.Button_Dodaj = New System.Windows.Forms.Button()
        Me.Button_Usun = New System.Windows.Forms.Button()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.ShowScrollBars_CheckBox = New System.Windows.Forms.CheckBox()
        Me.DrawHVLines_CheckBox = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown_Wielkosc = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_WDol = New System.Windows.Forms.Button()
        Me.Button_WGore = New System.Windows.Forms.Button()
        Me.Button_Zastosuj = New System.Windows.Forms.Button()
        Me.Button_Pomoc = New System.Windows.Forms.Button()
        Me.Panel.SuspendLayout()
        CType(Me.NumericUpDown_Wielkosc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ListBox
        '
        resources.ApplyResources(Me.ListBox, "ListBox")
        Me.ListBox.Name = "ListBox"
        '
        'Button_Dodaj
        '
        resources.ApplyResources(Me.Button_Dodaj, "Button_Dodaj")
        Me.Button_Dodaj.Name = "Button_Dodaj"
        '
        'Button_Usun
        '
        resources.ApplyResources(Me.Button_Usun, "Button_Usun")
        Me.Button_Usun.Name = "Button_Usun"
        '
        'Panel
        '
        resources.ApplyResources(Me.Panel, "Panel")
        Me.Panel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel.Controls.Add(Me.ShowScrollBars_CheckBox)
        Me.Panel.Controls.Add(Me.DrawHVLines_CheckBox)
        Me.Panel.Controls.Add(Me.NumericUpDown_Wielkosc)
        Me.Panel.Controls.Add(Me.Label3)
        Me.Panel.Controls.Add(Me.TextBox_Nazwa)
        Me.Panel.Controls.Add(Me.Label2)
        Me.Panel.Name = "Panel"
        '
        'ShowScrollBars_CheckBox
        '
        resources.ApplyResources(Me.ShowScrollBars_CheckBox, "ShowScrollBars_CheckBox")
        Me.ShowScrollBars_CheckBox.Name = "ShowScrollBars_CheckBox"
        Me.ShowScrollBars_CheckBox.UseVisualStyleBackColor = True
        '
        'DrawHVLines_CheckBox
        '
        resources.ApplyResources(Me.DrawHVLines_CheckBox, "DrawHVLines_CheckBox")
        Me.DrawHVLines_CheckBox.Name = "DrawHVLines_CheckBox"
        Me.DrawHVLines_CheckBox.UseVisualStyleBackColor = True
        '
        'NumericUpDown_Wielkosc
        '
        resources.ApplyResources(Me.NumericUpDown_Wielkosc, "NumericUpDown_Wielkosc")
        Me.NumericUpDown_Wielkosc.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown_Wielkosc.Name = "NumericUpDown_Wielkosc"
        Me.NumericUpDown_Wielkosc.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'TextBox_Nazwa
        '
        resources.ApplyResources(Me.TextBox_Nazwa, "TextBox_Nazwa")
        Me.TextBox_Nazwa.Name = "TextBox_Nazwa"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Button_OK
        '
        resources.ApplyResources(Me.Button_OK, "Button_OK")
        Me.Button_OK.Name = "Button_OK"
        '
        'Button_WDol
        '
        resources.ApplyResources(Me.Button_WDol, "Button_WDol")
        Me.Button_WDol.Name = "Button_WDol"
        '
        'Button_WGore
        '
        resources.ApplyResources(Me.Button_WGore, "Button_WGore")
        Me.Button_WGore.Name = "Button_WGore"
        '
        'Button_Zastosuj
        '
        resources.ApplyResources(Me.Button_Zastosuj, "Button_Zastosuj")
        Me.Button_Zastosuj.Name = "Button_Zastosuj"
        '
        'Button_Pomoc
        '
        resources.ApplyResources(Me.Button_Pomoc, "Button_Pomoc")
        Me.Button_Pomoc.Name = "Button_Pomoc"
        '
        'Plansza_fZakladki
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Button_Pomoc)
        Me.Controls.Add(Me.Button_Zastosuj)
        Me.Controls.Add(Me.Button_WDol)
        Me.Controls.Add(Me.Button_WGore)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.Button_Usun)
        Me.Controls.Add(Me.Button_Dodaj)
        Me.Controls.Add(Me.ListBox)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Plansza_fZakladki"
        Me.ShowInTaskbar = False
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        CType(Me.NumericUpDown_Wielkosc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ListBox As System.Windows.Forms.ListBox
    Friend WithEvents Button_Dodaj As System.Windows.Forms.Button
    Friend WithEvents Button_Usun As System.Windows.Forms.Button
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents NumericUpDown_Wielkosc As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_WDol As System.Windows.Forms.Button
    Friend WithEvents Button_WGore As System.Windows.Forms.Button
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents Button_Pomoc As System.Windows.Forms.Button
    Friend WithEvents DrawHVLines_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShowScrollBars_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Button_Zastosuj As System.Windows.Forms.Button
End Class
