<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Systemy_HSI88_fSystem
    Inherits VelteVo.Systemy_fSystemy_ParametryPanel

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox_Com As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox_IloscModulow0 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_IloscModulow1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_IloscModulow2 As System.Windows.Forms.NumericUpDown

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Systemy_HSI88_fSystem))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox_Com = New System.Windows.Forms.ComboBox()
        Me.TextBox_IloscModulow0 = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox_IloscModulow1 = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox_IloscModulow2 = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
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
        'TextBox_Nazwa
        '
        Me.TextBox_Nazwa.AccessibleDescription = Nothing
        Me.TextBox_Nazwa.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox_Nazwa, "TextBox_Nazwa")
        Me.TextBox_Nazwa.BackgroundImage = Nothing
        Me.TextBox_Nazwa.Font = Nothing
        Me.TextBox_Nazwa.Name = "TextBox_Nazwa"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'ComboBox_Com
        '
        Me.ComboBox_Com.AccessibleDescription = Nothing
        Me.ComboBox_Com.AccessibleName = Nothing
        resources.ApplyResources(Me.ComboBox_Com, "ComboBox_Com")
        Me.ComboBox_Com.BackgroundImage = Nothing
        Me.ComboBox_Com.Font = Nothing
        Me.ComboBox_Com.Items.AddRange(New Object() {resources.GetString("ComboBox_Com.Items"), resources.GetString("ComboBox_Com.Items1"), resources.GetString("ComboBox_Com.Items2"), resources.GetString("ComboBox_Com.Items3")})
        Me.ComboBox_Com.Name = "ComboBox_Com"
        '
        'TextBox_IloscModulow0
        '
        Me.TextBox_IloscModulow0.AccessibleDescription = Nothing
        Me.TextBox_IloscModulow0.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox_IloscModulow0, "TextBox_IloscModulow0")
        Me.TextBox_IloscModulow0.BackgroundImage = Nothing
        Me.TextBox_IloscModulow0.Font = Nothing
        Me.TextBox_IloscModulow0.Name = "TextBox_IloscModulow0"
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Font = Nothing
        Me.Label3.Name = "Label3"
        '
        'TextBox_IloscModulow1
        '
        Me.TextBox_IloscModulow1.AccessibleDescription = Nothing
        Me.TextBox_IloscModulow1.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox_IloscModulow1, "TextBox_IloscModulow1")
        Me.TextBox_IloscModulow1.BackgroundImage = Nothing
        Me.TextBox_IloscModulow1.Font = Nothing
        Me.TextBox_IloscModulow1.Name = "TextBox_IloscModulow1"
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = Nothing
        Me.Label4.AccessibleName = Nothing
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Font = Nothing
        Me.Label4.Name = "Label4"
        '
        'TextBox_IloscModulow2
        '
        Me.TextBox_IloscModulow2.AccessibleDescription = Nothing
        Me.TextBox_IloscModulow2.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox_IloscModulow2, "TextBox_IloscModulow2")
        Me.TextBox_IloscModulow2.BackgroundImage = Nothing
        Me.TextBox_IloscModulow2.Font = Nothing
        Me.TextBox_IloscModulow2.Name = "TextBox_IloscModulow2"
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = Nothing
        Me.Label5.AccessibleName = Nothing
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Font = Nothing
        Me.Label5.Name = "Label5"
        '
        'Systemy_HSI88_fSystem
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.TextBox_IloscModulow2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBox_IloscModulow1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox_IloscModulow0)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboBox_Com)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox_Nazwa)
        Me.Controls.Add(Me.Label1)
        Me.Font = Nothing
        Me.Name = "Systemy_HSI88_fSystem"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
