<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Systemy_Lenz_fFeedback
    Inherits Global.VelteVo.Systemy_fWiezi_ParametryPanel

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
    Friend WithEvents TextBox_Adres As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBox_NrWyjscia As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox_SystemDCC As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Systemy_Lenz_fFeedback))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox_Adres = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox_NrWyjscia = New System.Windows.Forms.ComboBox()
        Me.TextBox_SystemDCC = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        CType(Me.TextBox_Adres, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TextBox_Adres
        '
        resources.ApplyResources(Me.TextBox_Adres, "TextBox_Adres")
        Me.TextBox_Adres.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.TextBox_Adres.Name = "TextBox_Adres"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'ComboBox_NrWyjscia
        '
        Me.ComboBox_NrWyjscia.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_NrWyjscia.Items.AddRange(New Object() {resources.GetString("ComboBox_NrWyjscia.Items"), resources.GetString("ComboBox_NrWyjscia.Items1"), resources.GetString("ComboBox_NrWyjscia.Items2"), resources.GetString("ComboBox_NrWyjscia.Items3"), resources.GetString("ComboBox_NrWyjscia.Items4"), resources.GetString("ComboBox_NrWyjscia.Items5"), resources.GetString("ComboBox_NrWyjscia.Items6"), resources.GetString("ComboBox_NrWyjscia.Items7")})
        resources.ApplyResources(Me.ComboBox_NrWyjscia, "ComboBox_NrWyjscia")
        Me.ComboBox_NrWyjscia.Name = "ComboBox_NrWyjscia"
        '
        'TextBox_SystemDCC
        '
        Me.TextBox_SystemDCC.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.TextBox_SystemDCC, "TextBox_SystemDCC")
        Me.TextBox_SystemDCC.Name = "TextBox_SystemDCC"
        Me.TextBox_SystemDCC.ReadOnly = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TextBox_Nazwa
        '
        Me.TextBox_Nazwa.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.TextBox_Nazwa, "TextBox_Nazwa")
        Me.TextBox_Nazwa.Name = "TextBox_Nazwa"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Systemy_Lenz_fFeedback
        '
        Me.Controls.Add(Me.TextBox_Nazwa)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBox_SystemDCC)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ComboBox_NrWyjscia)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox_Adres)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Systemy_Lenz_fFeedback"
        resources.ApplyResources(Me, "$this")
        CType(Me.TextBox_Adres, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
