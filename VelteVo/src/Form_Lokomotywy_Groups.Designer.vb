<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Lokomotywy_Groups
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Lokomotywy_Groups))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Groups_ListBox = New System.Windows.Forms.ListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.OtherGroups_ListBox = New System.Windows.Forms.ListBox
        Me.Remove_Button = New System.Windows.Forms.Button
        Me.Add_Button = New System.Windows.Forms.Button
        Me.MoveUp_Button = New System.Windows.Forms.Button
        Me.MoveDown_Button = New System.Windows.Forms.Button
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
        'Groups_ListBox
        '
        Me.Groups_ListBox.AccessibleDescription = Nothing
        Me.Groups_ListBox.AccessibleName = Nothing
        resources.ApplyResources(Me.Groups_ListBox, "Groups_ListBox")
        Me.Groups_ListBox.BackgroundImage = Nothing
        Me.Groups_ListBox.Font = Nothing
        Me.Groups_ListBox.FormattingEnabled = True
        Me.Groups_ListBox.Name = "Groups_ListBox"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'OtherGroups_ListBox
        '
        Me.OtherGroups_ListBox.AccessibleDescription = Nothing
        Me.OtherGroups_ListBox.AccessibleName = Nothing
        resources.ApplyResources(Me.OtherGroups_ListBox, "OtherGroups_ListBox")
        Me.OtherGroups_ListBox.BackgroundImage = Nothing
        Me.OtherGroups_ListBox.Font = Nothing
        Me.OtherGroups_ListBox.FormattingEnabled = True
        Me.OtherGroups_ListBox.Name = "OtherGroups_ListBox"
        '
        'Remove_Button
        '
        Me.Remove_Button.AccessibleDescription = Nothing
        Me.Remove_Button.AccessibleName = Nothing
        resources.ApplyResources(Me.Remove_Button, "Remove_Button")
        Me.Remove_Button.BackgroundImage = Nothing
        Me.Remove_Button.Font = Nothing
        Me.Remove_Button.Name = "Remove_Button"
        Me.Remove_Button.UseVisualStyleBackColor = True
        '
        'Add_Button
        '
        Me.Add_Button.AccessibleDescription = Nothing
        Me.Add_Button.AccessibleName = Nothing
        resources.ApplyResources(Me.Add_Button, "Add_Button")
        Me.Add_Button.BackgroundImage = Nothing
        Me.Add_Button.Font = Nothing
        Me.Add_Button.Name = "Add_Button"
        Me.Add_Button.UseVisualStyleBackColor = True
        '
        'MoveUp_Button
        '
        Me.MoveUp_Button.AccessibleDescription = Nothing
        Me.MoveUp_Button.AccessibleName = Nothing
        resources.ApplyResources(Me.MoveUp_Button, "MoveUp_Button")
        Me.MoveUp_Button.BackgroundImage = Nothing
        Me.MoveUp_Button.Font = Nothing
        Me.MoveUp_Button.Name = "MoveUp_Button"
        Me.MoveUp_Button.UseVisualStyleBackColor = True
        '
        'MoveDown_Button
        '
        Me.MoveDown_Button.AccessibleDescription = Nothing
        Me.MoveDown_Button.AccessibleName = Nothing
        resources.ApplyResources(Me.MoveDown_Button, "MoveDown_Button")
        Me.MoveDown_Button.BackgroundImage = Nothing
        Me.MoveDown_Button.Font = Nothing
        Me.MoveDown_Button.Name = "MoveDown_Button"
        Me.MoveDown_Button.UseVisualStyleBackColor = True
        '
        'Form_Lokomotywy_Groups
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.MoveDown_Button)
        Me.Controls.Add(Me.MoveUp_Button)
        Me.Controls.Add(Me.Add_Button)
        Me.Controls.Add(Me.Remove_Button)
        Me.Controls.Add(Me.OtherGroups_ListBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Groups_ListBox)
        Me.Controls.Add(Me.Label1)
        Me.Font = Nothing
        Me.Name = "Form_Lokomotywy_Groups"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Groups_ListBox As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OtherGroups_ListBox As System.Windows.Forms.ListBox
    Friend WithEvents Remove_Button As System.Windows.Forms.Button
    Friend WithEvents Add_Button As System.Windows.Forms.Button
    Friend WithEvents MoveUp_Button As System.Windows.Forms.Button
    Friend WithEvents MoveDown_Button As System.Windows.Forms.Button

End Class
