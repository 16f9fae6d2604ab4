<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Systemy_Lenz_fSystem
    Inherits Systemy_fSystemy_ParametryPanel

    'Wymagane przez Projektanta formularzy systemu Windows
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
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
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents WaitTimeAfterNoRespondCommand_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents DontReadInitState_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents NetPort_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents NetAddress_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents AltDriver_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents F13ByRoco_CheckBox As System.Windows.Forms.CheckBox

    'Wymagane przez Projektanta formularzy systemu Windows
    'To podprogram można modyfikować przy użyciu Projektanta formularzy systemu Windows.  
    'Nie należy go modyfikować przy użyciu edytora kodu.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Systemy_Lenz_fSystem))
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
        Me.Label5 = New System.Windows.Forms.Label
        Me.WaitTimeAfterNoRespondCommand_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.NetPort_TextBox = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.NetAddress_TextBox = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.F13ByRoco_CheckBox = New System.Windows.Forms.CheckBox
        Me.AltDriver_CheckBox = New System.Windows.Forms.CheckBox
        Me.DontReadInitState_CheckBox = New System.Windows.Forms.CheckBox
        CType(Me.TextBox_czasAwarii, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox_czasPrzelaczania, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WaitTimeAfterNoRespondCommand_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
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
        Me.ComboBox_Com.Items.AddRange(New Object() {resources.GetString("ComboBox_Com.Items"), resources.GetString("ComboBox_Com.Items1"), resources.GetString("ComboBox_Com.Items2"), resources.GetString("ComboBox_Com.Items3"), resources.GetString("ComboBox_Com.Items4"), resources.GetString("ComboBox_Com.Items5"), resources.GetString("ComboBox_Com.Items6"), resources.GetString("ComboBox_Com.Items7"), resources.GetString("ComboBox_Com.Items8")})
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
        Me.ComboBox_Predkosc.Items.AddRange(New Object() {resources.GetString("ComboBox_Predkosc.Items"), resources.GetString("ComboBox_Predkosc.Items1"), resources.GetString("ComboBox_Predkosc.Items2"), resources.GetString("ComboBox_Predkosc.Items3"), resources.GetString("ComboBox_Predkosc.Items4")})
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
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'WaitTimeAfterNoRespondCommand_NumericUpDown
        '
        Me.WaitTimeAfterNoRespondCommand_NumericUpDown.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.WaitTimeAfterNoRespondCommand_NumericUpDown, "WaitTimeAfterNoRespondCommand_NumericUpDown")
        Me.WaitTimeAfterNoRespondCommand_NumericUpDown.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.WaitTimeAfterNoRespondCommand_NumericUpDown.Name = "WaitTimeAfterNoRespondCommand_NumericUpDown"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.NetPort_TextBox)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.NetAddress_TextBox)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.ComboBox_RodzajUrzadzenia)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.ComboBox_Predkosc)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.ComboBox_Com)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.TextBox_Nazwa)
        Me.TabPage1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'NetPort_TextBox
        '
        resources.ApplyResources(Me.NetPort_TextBox, "NetPort_TextBox")
        Me.NetPort_TextBox.Name = "NetPort_TextBox"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'NetAddress_TextBox
        '
        resources.ApplyResources(Me.NetAddress_TextBox, "NetAddress_TextBox")
        Me.NetAddress_TextBox.Name = "NetAddress_TextBox"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.F13ByRoco_CheckBox)
        Me.TabPage2.Controls.Add(Me.AltDriver_CheckBox)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.TextBox_czasPrzelaczania)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.TextBox_czasAwarii)
        Me.TabPage2.Controls.Add(Me.DontReadInitState_CheckBox)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.WaitTimeAfterNoRespondCommand_NumericUpDown)
        Me.TabPage2.Controls.Add(Me.Label6)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'F13ByRoco_CheckBox
        '
        resources.ApplyResources(Me.F13ByRoco_CheckBox, "F13ByRoco_CheckBox")
        Me.F13ByRoco_CheckBox.Name = "F13ByRoco_CheckBox"
        Me.F13ByRoco_CheckBox.UseVisualStyleBackColor = True
        '
        'AltDriver_CheckBox
        '
        resources.ApplyResources(Me.AltDriver_CheckBox, "AltDriver_CheckBox")
        Me.AltDriver_CheckBox.Name = "AltDriver_CheckBox"
        Me.AltDriver_CheckBox.UseVisualStyleBackColor = True
        '
        'DontReadInitState_CheckBox
        '
        resources.ApplyResources(Me.DontReadInitState_CheckBox, "DontReadInitState_CheckBox")
        Me.DontReadInitState_CheckBox.Name = "DontReadInitState_CheckBox"
        Me.DontReadInitState_CheckBox.UseVisualStyleBackColor = True
        '
        'Systemy_Lenz_fSystem
        '
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "Systemy_Lenz_fSystem"
        resources.ApplyResources(Me, "$this")
        CType(Me.TextBox_czasAwarii, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox_czasPrzelaczania, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WaitTimeAfterNoRespondCommand_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
