<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Systemy_ECoS_fFeedback
    Inherits Systemy_fWiezi_ParametryPanel

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Systemy_ECoS_fFeedback))
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox_Adres = New System.Windows.Forms.NumericUpDown
        Me.TextBox_SystemDCC = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.PortNo_ComboBox = New System.Windows.Forms.ComboBox
        CType(Me.TextBox_Adres, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'TextBox_Adres
        '
        Me.TextBox_Adres.AccessibleDescription = Nothing
        Me.TextBox_Adres.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox_Adres, "TextBox_Adres")
        Me.TextBox_Adres.Font = Nothing
        Me.TextBox_Adres.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.TextBox_Adres.Name = "TextBox_Adres"
        '
        'TextBox_SystemDCC
        '
        Me.TextBox_SystemDCC.AccessibleDescription = Nothing
        Me.TextBox_SystemDCC.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox_SystemDCC, "TextBox_SystemDCC")
        Me.TextBox_SystemDCC.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox_SystemDCC.BackgroundImage = Nothing
        Me.TextBox_SystemDCC.Font = Nothing
        Me.TextBox_SystemDCC.Name = "TextBox_SystemDCC"
        Me.TextBox_SystemDCC.ReadOnly = True
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = Nothing
        Me.Label4.AccessibleName = Nothing
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Font = Nothing
        Me.Label4.Name = "Label4"
        '
        'TextBox_Nazwa
        '
        Me.TextBox_Nazwa.AccessibleDescription = Nothing
        Me.TextBox_Nazwa.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox_Nazwa, "TextBox_Nazwa")
        Me.TextBox_Nazwa.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox_Nazwa.BackgroundImage = Nothing
        Me.TextBox_Nazwa.Font = Nothing
        Me.TextBox_Nazwa.Name = "TextBox_Nazwa"
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = Nothing
        Me.Label5.AccessibleName = Nothing
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Font = Nothing
        Me.Label5.Name = "Label5"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'PortNo_ComboBox
        '
        Me.PortNo_ComboBox.AccessibleDescription = Nothing
        Me.PortNo_ComboBox.AccessibleName = Nothing
        resources.ApplyResources(Me.PortNo_ComboBox, "PortNo_ComboBox")
        Me.PortNo_ComboBox.BackgroundImage = Nothing
        Me.PortNo_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PortNo_ComboBox.Font = Nothing
        Me.PortNo_ComboBox.FormattingEnabled = True
        Me.PortNo_ComboBox.Items.AddRange(New Object() {resources.GetString("PortNo_ComboBox.Items"), resources.GetString("PortNo_ComboBox.Items1"), resources.GetString("PortNo_ComboBox.Items2"), resources.GetString("PortNo_ComboBox.Items3"), resources.GetString("PortNo_ComboBox.Items4"), resources.GetString("PortNo_ComboBox.Items5"), resources.GetString("PortNo_ComboBox.Items6"), resources.GetString("PortNo_ComboBox.Items7"), resources.GetString("PortNo_ComboBox.Items8"), resources.GetString("PortNo_ComboBox.Items9"), resources.GetString("PortNo_ComboBox.Items10"), resources.GetString("PortNo_ComboBox.Items11"), resources.GetString("PortNo_ComboBox.Items12"), resources.GetString("PortNo_ComboBox.Items13"), resources.GetString("PortNo_ComboBox.Items14"), resources.GetString("PortNo_ComboBox.Items15")})
        Me.PortNo_ComboBox.Name = "PortNo_ComboBox"
        '
        'Systemy_ECoS_fFeedback
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.PortNo_ComboBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox_Nazwa)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBox_SystemDCC)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox_Adres)
        Me.Controls.Add(Me.Label1)
        Me.Font = Nothing
        Me.Name = "Systemy_ECoS_fFeedback"
        CType(Me.TextBox_Adres, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Adres As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_SystemDCC As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PortNo_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
