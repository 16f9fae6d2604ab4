<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Bob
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Bob))
        Me.Button_Zamknij = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage_Demo = New System.Windows.Forms.TabPage
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button_Licencja = New System.Windows.Forms.Button
        Me.Button_DoZgloszenia = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage_Plik = New System.Windows.Forms.TabPage
        Me.TextBox_Kraj = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.TextBox_Miasto = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.TextBox_Email = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.TextBox_NrLicencji = New System.Windows.Forms.MaskedTextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.TextBox_Owner = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Button_GenerujZgloszenie = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.TabControl1.SuspendLayout()
        Me.TabPage_Demo.SuspendLayout()
        Me.TabPage_Plik.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_Zamknij
        '
        resources.ApplyResources(Me.Button_Zamknij, "Button_Zamknij")
        Me.Button_Zamknij.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button_Zamknij.Name = "Button_Zamknij"
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage_Demo)
        Me.TabControl1.Controls.Add(Me.TabPage_Plik)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage_Demo
        '
        resources.ApplyResources(Me.TabPage_Demo, "TabPage_Demo")
        Me.TabPage_Demo.Controls.Add(Me.LinkLabel1)
        Me.TabPage_Demo.Controls.Add(Me.Label5)
        Me.TabPage_Demo.Controls.Add(Me.GroupBox1)
        Me.TabPage_Demo.Controls.Add(Me.Button_Licencja)
        Me.TabPage_Demo.Controls.Add(Me.Button_DoZgloszenia)
        Me.TabPage_Demo.Controls.Add(Me.Label4)
        Me.TabPage_Demo.Controls.Add(Me.Label3)
        Me.TabPage_Demo.Controls.Add(Me.Label2)
        Me.TabPage_Demo.Controls.Add(Me.Label1)
        Me.TabPage_Demo.Name = "TabPage_Demo"
        Me.TabPage_Demo.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        resources.ApplyResources(Me.LinkLabel1, "LinkLabel1")
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabStop = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Button_Licencja
        '
        resources.ApplyResources(Me.Button_Licencja, "Button_Licencja")
        Me.Button_Licencja.Name = "Button_Licencja"
        Me.Button_Licencja.UseVisualStyleBackColor = True
        '
        'Button_DoZgloszenia
        '
        resources.ApplyResources(Me.Button_DoZgloszenia, "Button_DoZgloszenia")
        Me.Button_DoZgloszenia.Name = "Button_DoZgloszenia"
        Me.Button_DoZgloszenia.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TabPage_Plik
        '
        resources.ApplyResources(Me.TabPage_Plik, "TabPage_Plik")
        Me.TabPage_Plik.Controls.Add(Me.TextBox_Kraj)
        Me.TabPage_Plik.Controls.Add(Me.Label11)
        Me.TabPage_Plik.Controls.Add(Me.TextBox_Miasto)
        Me.TabPage_Plik.Controls.Add(Me.Label10)
        Me.TabPage_Plik.Controls.Add(Me.TextBox_Email)
        Me.TabPage_Plik.Controls.Add(Me.Label9)
        Me.TabPage_Plik.Controls.Add(Me.TextBox_NrLicencji)
        Me.TabPage_Plik.Controls.Add(Me.Label8)
        Me.TabPage_Plik.Controls.Add(Me.TextBox_Owner)
        Me.TabPage_Plik.Controls.Add(Me.Label7)
        Me.TabPage_Plik.Controls.Add(Me.Button_GenerujZgloszenie)
        Me.TabPage_Plik.Controls.Add(Me.Label6)
        Me.TabPage_Plik.Name = "TabPage_Plik"
        Me.TabPage_Plik.UseVisualStyleBackColor = True
        '
        'TextBox_Kraj
        '
        resources.ApplyResources(Me.TextBox_Kraj, "TextBox_Kraj")
        Me.TextBox_Kraj.Name = "TextBox_Kraj"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'TextBox_Miasto
        '
        resources.ApplyResources(Me.TextBox_Miasto, "TextBox_Miasto")
        Me.TextBox_Miasto.Name = "TextBox_Miasto"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'TextBox_Email
        '
        resources.ApplyResources(Me.TextBox_Email, "TextBox_Email")
        Me.TextBox_Email.Name = "TextBox_Email"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'TextBox_NrLicencji
        '
        resources.ApplyResources(Me.TextBox_NrLicencji, "TextBox_NrLicencji")
        Me.TextBox_NrLicencji.Name = "TextBox_NrLicencji"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'TextBox_Owner
        '
        resources.ApplyResources(Me.TextBox_Owner, "TextBox_Owner")
        Me.TextBox_Owner.Name = "TextBox_Owner"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Button_GenerujZgloszenie
        '
        resources.ApplyResources(Me.Button_GenerujZgloszenie, "Button_GenerujZgloszenie")
        Me.Button_GenerujZgloszenie.Name = "Button_GenerujZgloszenie"
        Me.Button_GenerujZgloszenie.UseVisualStyleBackColor = True
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Form_Bob
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Button_Zamknij)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Bob"
        Me.ShowInTaskbar = False
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage_Demo.ResumeLayout(False)
        Me.TabPage_Demo.PerformLayout()
        Me.TabPage_Plik.ResumeLayout(False)
        Me.TabPage_Plik.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button_Zamknij As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage_Demo As System.Windows.Forms.TabPage
    Friend WithEvents TabPage_Plik As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button_Licencja As System.Windows.Forms.Button
    Friend WithEvents Button_DoZgloszenia As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button_GenerujZgloszenie As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Owner As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox_NrLicencji As System.Windows.Forms.MaskedTextBox
    Friend WithEvents TextBox_Email As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBox_Kraj As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Miasto As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class
