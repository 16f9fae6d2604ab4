<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Ctl_DCCBindongs_PolaczZ
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_Anuluj As System.Windows.Forms.Button
    Friend WithEvents RadioButton_Nowe As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox_SystemyDCC As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_RodzajNowego As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton_Istniejacy As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox_Istniejace As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton_Zaden As System.Windows.Forms.RadioButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Ctl_DCCBindongs_PolaczZ))
        Me.GroupBox = New System.Windows.Forms.GroupBox()
        Me.RadioButton_Zaden = New System.Windows.Forms.RadioButton()
        Me.ComboBox_Istniejace = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.RadioButton_Istniejacy = New System.Windows.Forms.RadioButton()
        Me.ComboBox_RodzajNowego = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RadioButton_Nowe = New System.Windows.Forms.RadioButton()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_Anuluj = New System.Windows.Forms.Button()
        Me.ComboBox_SystemyDCC = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox
        '
        Me.GroupBox.AccessibleDescription = Nothing
        Me.GroupBox.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox, "GroupBox")
        Me.GroupBox.BackgroundImage = Nothing
        Me.GroupBox.Controls.Add(Me.RadioButton_Zaden)
        Me.GroupBox.Controls.Add(Me.ComboBox_Istniejace)
        Me.GroupBox.Controls.Add(Me.Label3)
        Me.GroupBox.Controls.Add(Me.RadioButton_Istniejacy)
        Me.GroupBox.Controls.Add(Me.ComboBox_RodzajNowego)
        Me.GroupBox.Controls.Add(Me.Label2)
        Me.GroupBox.Controls.Add(Me.RadioButton_Nowe)
        Me.GroupBox.Font = Nothing
        Me.GroupBox.Name = "GroupBox"
        Me.GroupBox.TabStop = False
        '
        'RadioButton_Zaden
        '
        Me.RadioButton_Zaden.AccessibleDescription = Nothing
        Me.RadioButton_Zaden.AccessibleName = Nothing
        resources.ApplyResources(Me.RadioButton_Zaden, "RadioButton_Zaden")
        Me.RadioButton_Zaden.BackgroundImage = Nothing
        Me.RadioButton_Zaden.Font = Nothing
        Me.RadioButton_Zaden.Name = "RadioButton_Zaden"
        '
        'ComboBox_Istniejace
        '
        Me.ComboBox_Istniejace.AccessibleDescription = Nothing
        Me.ComboBox_Istniejace.AccessibleName = Nothing
        resources.ApplyResources(Me.ComboBox_Istniejace, "ComboBox_Istniejace")
        Me.ComboBox_Istniejace.BackgroundImage = Nothing
        Me.ComboBox_Istniejace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Istniejace.Font = Nothing
        Me.ComboBox_Istniejace.Name = "ComboBox_Istniejace"
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Font = Nothing
        Me.Label3.Name = "Label3"
        '
        'RadioButton_Istniejacy
        '
        Me.RadioButton_Istniejacy.AccessibleDescription = Nothing
        Me.RadioButton_Istniejacy.AccessibleName = Nothing
        resources.ApplyResources(Me.RadioButton_Istniejacy, "RadioButton_Istniejacy")
        Me.RadioButton_Istniejacy.BackgroundImage = Nothing
        Me.RadioButton_Istniejacy.Font = Nothing
        Me.RadioButton_Istniejacy.Name = "RadioButton_Istniejacy"
        '
        'ComboBox_RodzajNowego
        '
        Me.ComboBox_RodzajNowego.AccessibleDescription = Nothing
        Me.ComboBox_RodzajNowego.AccessibleName = Nothing
        resources.ApplyResources(Me.ComboBox_RodzajNowego, "ComboBox_RodzajNowego")
        Me.ComboBox_RodzajNowego.BackgroundImage = Nothing
        Me.ComboBox_RodzajNowego.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_RodzajNowego.Font = Nothing
        Me.ComboBox_RodzajNowego.Name = "ComboBox_RodzajNowego"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'RadioButton_Nowe
        '
        Me.RadioButton_Nowe.AccessibleDescription = Nothing
        Me.RadioButton_Nowe.AccessibleName = Nothing
        resources.ApplyResources(Me.RadioButton_Nowe, "RadioButton_Nowe")
        Me.RadioButton_Nowe.BackgroundImage = Nothing
        Me.RadioButton_Nowe.Checked = True
        Me.RadioButton_Nowe.Font = Nothing
        Me.RadioButton_Nowe.Name = "RadioButton_Nowe"
        Me.RadioButton_Nowe.TabStop = True
        '
        'Button_OK
        '
        Me.Button_OK.AccessibleDescription = Nothing
        Me.Button_OK.AccessibleName = Nothing
        resources.ApplyResources(Me.Button_OK, "Button_OK")
        Me.Button_OK.BackgroundImage = Nothing
        Me.Button_OK.Font = Nothing
        Me.Button_OK.Name = "Button_OK"
        '
        'Button_Anuluj
        '
        Me.Button_Anuluj.AccessibleDescription = Nothing
        Me.Button_Anuluj.AccessibleName = Nothing
        resources.ApplyResources(Me.Button_Anuluj, "Button_Anuluj")
        Me.Button_Anuluj.BackgroundImage = Nothing
        Me.Button_Anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Anuluj.Font = Nothing
        Me.Button_Anuluj.Name = "Button_Anuluj"
        '
        'ComboBox_SystemyDCC
        '
        Me.ComboBox_SystemyDCC.AccessibleDescription = Nothing
        Me.ComboBox_SystemyDCC.AccessibleName = Nothing
        resources.ApplyResources(Me.ComboBox_SystemyDCC, "ComboBox_SystemyDCC")
        Me.ComboBox_SystemyDCC.BackgroundImage = Nothing
        Me.ComboBox_SystemyDCC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_SystemyDCC.Font = Nothing
        Me.ComboBox_SystemyDCC.Name = "ComboBox_SystemyDCC"
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'Ctl_DCCBindongs_PolaczZ
        '
        Me.AcceptButton = Me.Button_OK
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.CancelButton = Me.Button_Anuluj
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox_SystemyDCC)
        Me.Controls.Add(Me.Button_Anuluj)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.GroupBox)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Ctl_DCCBindongs_PolaczZ"
        Me.ShowInTaskbar = False
        Me.GroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
