<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Systemy_ECoS_fSwitch
    Inherits Systemy_fWiezi_ParametryPanel

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox_Adres As NumericUpDown
    Friend WithEvents TextBox_SystemDCC As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBox_Nazwa As TextBox
    Friend WithEvents Label5 As Label

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Systemy_ECoS_fSwitch))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox_Adres = New System.Windows.Forms.NumericUpDown()
        Me.TextBox_SystemDCC = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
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
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Systemy_ECoS_fSwitch
        '
        Me.Controls.Add(Me.TextBox_Nazwa)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBox_SystemDCC)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox_Adres)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Systemy_ECoS_fSwitch"
        resources.ApplyResources(Me, "$this")
        CType(Me.TextBox_Adres, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
