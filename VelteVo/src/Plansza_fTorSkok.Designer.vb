<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Plansza_fTorSkok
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

    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RadioButton_Tunel As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_Przeskok As System.Windows.Forms.RadioButton
    Friend WithEvents ListBox_Drugi As System.Windows.Forms.ListBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Plansza_fTorSkok))
        Me.Button_OK = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButton_Tunel = New System.Windows.Forms.RadioButton
        Me.RadioButton_Przeskok = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.ListBox_Drugi = New System.Windows.Forms.ListBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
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
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = Nothing
        Me.GroupBox1.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.BackgroundImage = Nothing
        Me.GroupBox1.Controls.Add(Me.RadioButton_Tunel)
        Me.GroupBox1.Controls.Add(Me.RadioButton_Przeskok)
        Me.GroupBox1.Font = Nothing
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'RadioButton_Tunel
        '
        Me.RadioButton_Tunel.AccessibleDescription = Nothing
        Me.RadioButton_Tunel.AccessibleName = Nothing
        resources.ApplyResources(Me.RadioButton_Tunel, "RadioButton_Tunel")
        Me.RadioButton_Tunel.BackgroundImage = Nothing
        Me.RadioButton_Tunel.Font = Nothing
        Me.RadioButton_Tunel.Name = "RadioButton_Tunel"
        '
        'RadioButton_Przeskok
        '
        Me.RadioButton_Przeskok.AccessibleDescription = Nothing
        Me.RadioButton_Przeskok.AccessibleName = Nothing
        resources.ApplyResources(Me.RadioButton_Przeskok, "RadioButton_Przeskok")
        Me.RadioButton_Przeskok.BackgroundImage = Nothing
        Me.RadioButton_Przeskok.Font = Nothing
        Me.RadioButton_Przeskok.Name = "RadioButton_Przeskok"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'ListBox_Drugi
        '
        Me.ListBox_Drugi.AccessibleDescription = Nothing
        Me.ListBox_Drugi.AccessibleName = Nothing
        resources.ApplyResources(Me.ListBox_Drugi, "ListBox_Drugi")
        Me.ListBox_Drugi.BackgroundImage = Nothing
        Me.ListBox_Drugi.Font = Nothing
        Me.ListBox_Drugi.Name = "ListBox_Drugi"
        '
        'Plansza_fTorSkok
        '
        Me.AcceptButton = Me.Button_OK
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.ListBox_Drugi)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TextBox_Nazwa)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button_OK)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Plansza_fTorSkok"
        Me.ShowInTaskbar = False
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
