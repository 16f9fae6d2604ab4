<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Systemy_Loconet_fSystem
    Inherits Systemy_fSystemy_ParametryPanel

    'UserControl overrides dispose to clean up the component list.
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
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox_Com As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Predkosc As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox_czasAwarii As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBox_czasPrzelaczania As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_RodzajUrzadzenia As System.Windows.Forms.ComboBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Systemy_Loconet_fSystem))
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ComboBox_Com = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ComboBox_Predkosc = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.TextBox_czasAwarii = New System.Windows.Forms.NumericUpDown
        Me.Label10 = New System.Windows.Forms.Label
        Me.TextBox_czasPrzelaczania = New System.Windows.Forms.NumericUpDown
        Me.Label11 = New System.Windows.Forms.Label
        Me.ComboBox_RodzajUrzadzenia = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        CType(Me.TextBox_czasAwarii, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_czasPrzelaczania, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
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
        'ComboBox_Com
        '
        Me.ComboBox_Com.Items.AddRange(New Object() {resources.GetString("ComboBox_Com.Items"), resources.GetString("ComboBox_Com.Items1"), resources.GetString("ComboBox_Com.Items2"), resources.GetString("ComboBox_Com.Items3"), resources.GetString("ComboBox_Com.Items4"), resources.GetString("ComboBox_Com.Items5"), resources.GetString("ComboBox_Com.Items6"), resources.GetString("ComboBox_Com.Items7")})
        resources.ApplyResources(Me.ComboBox_Com, "ComboBox_Com")
        Me.ComboBox_Com.Name = "ComboBox_Com"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'ComboBox_Predkosc
        '
        Me.ComboBox_Predkosc.Items.AddRange(New Object() {resources.GetString("ComboBox_Predkosc.Items"), resources.GetString("ComboBox_Predkosc.Items1"), resources.GetString("ComboBox_Predkosc.Items2"), resources.GetString("ComboBox_Predkosc.Items3"), resources.GetString("ComboBox_Predkosc.Items4"), resources.GetString("ComboBox_Predkosc.Items5")})
        resources.ApplyResources(Me.ComboBox_Predkosc, "ComboBox_Predkosc")
        Me.ComboBox_Predkosc.Name = "ComboBox_Predkosc"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'TextBox_czasAwarii
        '
        Me.TextBox_czasAwarii.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        resources.ApplyResources(Me.TextBox_czasAwarii, "TextBox_czasAwarii")
        Me.TextBox_czasAwarii.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TextBox_czasAwarii.Name = "TextBox_czasAwarii"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'TextBox_czasPrzelaczania
        '
        Me.TextBox_czasPrzelaczania.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        resources.ApplyResources(Me.TextBox_czasPrzelaczania, "TextBox_czasPrzelaczania")
        Me.TextBox_czasPrzelaczania.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.TextBox_czasPrzelaczania.Name = "TextBox_czasPrzelaczania"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'ComboBox_RodzajUrzadzenia
        '
        resources.ApplyResources(Me.ComboBox_RodzajUrzadzenia, "ComboBox_RodzajUrzadzenia")
        Me.ComboBox_RodzajUrzadzenia.Name = "ComboBox_RodzajUrzadzenia"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Systemy_Loconet_fSystem
        '
        Me.Controls.Add(Me.ComboBox_RodzajUrzadzenia)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.TextBox_czasAwarii)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TextBox_czasPrzelaczania)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.ComboBox_Predkosc)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboBox_Com)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox_Nazwa)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Systemy_Loconet_fSystem"
        resources.ApplyResources(Me, "$this")
        CType(Me.TextBox_czasAwarii, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_czasPrzelaczania, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
