Partial Class Systemy_Loconet_fZwrotnica
    Inherits Systemy_fWiezi_ParametryPanel

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents TextBox_NrZwrotnicy As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_Odwrotnie As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox_SystemDCC As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Systemy_Loconet_fZwrotnica))
        Me.TextBox_NrZwrotnicy = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CheckBox_Odwrotnie = New System.Windows.Forms.CheckBox()
        Me.TextBox_SystemDCC = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        CType(Me.TextBox_NrZwrotnicy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextBox_NrZwrotnicy
        '
        resources.ApplyResources(Me.TextBox_NrZwrotnicy, "TextBox_NrZwrotnicy")
        Me.TextBox_NrZwrotnicy.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.TextBox_NrZwrotnicy.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TextBox_NrZwrotnicy.Name = "TextBox_NrZwrotnicy"
        Me.TextBox_NrZwrotnicy.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'CheckBox_Odwrotnie
        '
        resources.ApplyResources(Me.CheckBox_Odwrotnie, "CheckBox_Odwrotnie")
        Me.CheckBox_Odwrotnie.Name = "CheckBox_Odwrotnie"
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
        'Systemy_Loconet_fZwrotnica
        '
        Me.Controls.Add(Me.TextBox_Nazwa)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBox_SystemDCC)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.CheckBox_Odwrotnie)
        Me.Controls.Add(Me.TextBox_NrZwrotnicy)
        Me.Controls.Add(Me.Label3)
        Me.Name = "Systemy_Loconet_fZwrotnica"
        resources.ApplyResources(Me, "$this")
        CType(Me.TextBox_NrZwrotnicy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
