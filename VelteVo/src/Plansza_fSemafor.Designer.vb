Partial Class Plansza_fSemafor
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button_Pomoc As System.Windows.Forms.Button
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Private WithEvents TextBox_Klawisz As CydaRioWin.Util_KeyCtrl
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button_Polacz As System.Windows.Forms.Button
    Friend WithEvents ListBox_Wiezi As System.Windows.Forms.ListBox
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents ComboBox_Typ As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Rodzaj As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox_czasAwarii As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_czasPrzelaczania As System.Windows.Forms.NumericUpDown

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Plansza_fSemafor))
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.TextBox_Klawisz = New CydaRioWin.Util_KeyCtrl()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button_Polacz = New System.Windows.Forms.Button()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.ListBox_Wiezi = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox_Rodzaj = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox_Typ = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox_czasAwarii = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox_czasPrzelaczania = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button_Pomoc = New System.Windows.Forms.Button()
        CType(Me.TextBox_czasAwarii, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_czasPrzelaczania, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        resources.ApplyResources(Me.Button_OK, "Button_OK")
        Me.Button_OK.Name = "Button_OK"
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        resources.ApplyResources(Me.TextBox_Nazwa, "TextBox_Nazwa")
        Me.TextBox_Nazwa.Name = "TextBox_Nazwa"
        Me.TextBox_Klawisz.Key = CType(0, Short)
        resources.ApplyResources(Me.TextBox_Klawisz, "TextBox_Klawisz")
        Me.TextBox_Klawisz.KeyModifiers = CType(0, Short)
        Me.TextBox_Klawisz.Name = "TextBox_Klawisz"
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        resources.ApplyResources(Me.Button_Polacz, "Button_Polacz")
        Me.Button_Polacz.Name = "Button_Polacz"
        Me.Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Panel, "Panel")
        Me.Panel.Name = "Panel"
        resources.ApplyResources(Me.ListBox_Wiezi, "ListBox_Wiezi")
        Me.ListBox_Wiezi.Name = "ListBox_Wiezi"
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        Me.ComboBox_Rodzaj.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBox_Rodzaj, "ComboBox_Rodzaj")
        Me.ComboBox_Rodzaj.Name = "ComboBox_Rodzaj"
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.ComboBox_Typ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBox_Typ, "ComboBox_Typ")
        Me.ComboBox_Typ.Name = "ComboBox_Typ"
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        Me.TextBox_czasAwarii.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        resources.ApplyResources(Me.TextBox_czasAwarii, "TextBox_czasAwarii")
        Me.TextBox_czasAwarii.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TextBox_czasAwarii.Name = "TextBox_czasAwarii"
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        Me.TextBox_czasPrzelaczania.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        resources.ApplyResources(Me.TextBox_czasPrzelaczania, "TextBox_czasPrzelaczania")
        Me.TextBox_czasPrzelaczania.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TextBox_czasPrzelaczania.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.TextBox_czasPrzelaczania.Name = "TextBox_czasPrzelaczania"
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        resources.ApplyResources(Me.Button_Pomoc, "Button_Pomoc")
        Me.Button_Pomoc.Name = "Button_Pomoc"
        Me.AcceptButton = Me.Button_OK
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Button_Pomoc)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextBox_czasAwarii)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TextBox_czasPrzelaczania)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.ComboBox_Typ)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button_Polacz)
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.ListBox_Wiezi)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboBox_Rodzaj)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox_Klawisz)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBox_Nazwa)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Plansza_fSemafor"
        Me.ShowInTaskbar = False
        CType(Me.TextBox_czasAwarii, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_czasPrzelaczania, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
