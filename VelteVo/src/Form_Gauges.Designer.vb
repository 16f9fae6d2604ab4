<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Gauges
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_Dodaj As System.Windows.Forms.Button
    Friend WithEvents Button_Usun As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button_WDol As System.Windows.Forms.Button
    Friend WithEvents Button_WGore As System.Windows.Forms.Button
    Friend WithEvents ListBox As System.Windows.Forms.ListBox
    Friend WithEvents TextBox_Dzielnik As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox_Domyslna As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button_Pomoc As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Gauges))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListBox = New System.Windows.Forms.ListBox()
        Me.Button_Dodaj = New System.Windows.Forms.Button()
        Me.Button_Usun = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CheckBox_Domyslna = New System.Windows.Forms.CheckBox()
        Me.TextBox_Dzielnik = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_WDol = New System.Windows.Forms.Button()
        Me.Button_WGore = New System.Windows.Forms.Button()
        Me.Button_Pomoc = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        CType(Me.TextBox_Dzielnik, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.CheckBox_Domyslna)
        Me.Panel1.Controls.Add(Me.TextBox_Dzielnik)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.TextBox_Nazwa)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Name = "Panel1"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'CheckBox_Domyslna
        '
        resources.ApplyResources(Me.CheckBox_Domyslna, "CheckBox_Domyslna")
        Me.CheckBox_Domyslna.Name = "CheckBox_Domyslna"
        '
        'TextBox_Dzielnik
        '
        resources.ApplyResources(Me.TextBox_Dzielnik, "TextBox_Dzielnik")
        Me.TextBox_Dzielnik.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TextBox_Dzielnik.Name = "TextBox_Dzielnik"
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
        'Button_Pomoc
        '
        resources.ApplyResources(Me.Button_Pomoc, "Button_Pomoc")
        Me.Button_Pomoc.Name = "Button_Pomoc"
        '
        '$this
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Button_Pomoc)
        Me.Controls.Add(Me.Button_WDol)
        Me.Controls.Add(Me.Button_WGore)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Button_Usun)
        Me.Controls.Add(Me.Button_Dodaj)
        Me.Controls.Add(Me.ListBox)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Systemy_fSkale"
        Me.ShowInTaskbar = False
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.TextBox_Dzielnik, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
