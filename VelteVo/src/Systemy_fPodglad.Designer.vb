Partial Class Systemy_fPodglad
    Inherits FormBase

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_System As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Button_Czysc As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Systemy_fPodglad))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox_System = New System.Windows.Forms.ComboBox()
        Me.TextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button_Czysc = New System.Windows.Forms.Button()
        Me.Copy_Button = New System.Windows.Forms.Button()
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
        'ComboBox_System
        '
        Me.ComboBox_System.AccessibleDescription = Nothing
        Me.ComboBox_System.AccessibleName = Nothing
        resources.ApplyResources(Me.ComboBox_System, "ComboBox_System")
        Me.ComboBox_System.BackgroundImage = Nothing
        Me.ComboBox_System.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_System.Font = Nothing
        Me.ComboBox_System.Name = "ComboBox_System"
        '
        'TextBox
        '
        Me.TextBox.AcceptsReturn = True
        Me.TextBox.AccessibleDescription = Nothing
        Me.TextBox.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox, "TextBox")
        Me.TextBox.BackgroundImage = Nothing
        Me.TextBox.Font = Nothing
        Me.TextBox.Name = "TextBox"
        Me.TextBox.ReadOnly = True
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'Button_Czysc
        '
        Me.Button_Czysc.AccessibleDescription = Nothing
        Me.Button_Czysc.AccessibleName = Nothing
        resources.ApplyResources(Me.Button_Czysc, "Button_Czysc")
        Me.Button_Czysc.BackgroundImage = Nothing
        Me.Button_Czysc.Font = Nothing
        Me.Button_Czysc.Name = "Button_Czysc"
        '
        'Copy_Button
        '
        Me.Copy_Button.AccessibleDescription = Nothing
        Me.Copy_Button.AccessibleName = Nothing
        resources.ApplyResources(Me.Copy_Button, "Copy_Button")
        Me.Copy_Button.BackgroundImage = Nothing
        Me.Copy_Button.Font = Nothing
        Me.Copy_Button.Name = "Copy_Button"
        '
        'Systemy_fPodglad
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.Copy_Button)
        Me.Controls.Add(Me.Button_Czysc)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox)
        Me.Controls.Add(Me.ComboBox_System)
        Me.Controls.Add(Me.Label1)
        Me.Font = Nothing
        Me.Icon = Nothing
        Me.Name = "Systemy_fPodglad"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Copy_Button As System.Windows.Forms.Button

End Class
