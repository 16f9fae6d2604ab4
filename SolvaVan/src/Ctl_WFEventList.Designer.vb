<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Ctl_WFEventList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Ctl_WFEventList))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.New_Button = New System.Windows.Forms.Button
        Me.Edit_Button = New System.Windows.Forms.Button
        Me.Delete_Button = New System.Windows.Forms.Button
        Me.EventInfos_ListBox = New System.Windows.Forms.ListBox
        Me.Events_ListBox = New System.Windows.Forms.ListBox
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
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'New_Button
        '
        Me.New_Button.AccessibleDescription = Nothing
        Me.New_Button.AccessibleName = Nothing
        resources.ApplyResources(Me.New_Button, "New_Button")
        Me.New_Button.BackgroundImage = Nothing
        Me.New_Button.Font = Nothing
        Me.New_Button.Name = "New_Button"
        Me.New_Button.UseVisualStyleBackColor = True
        '
        'Edit_Button
        '
        Me.Edit_Button.AccessibleDescription = Nothing
        Me.Edit_Button.AccessibleName = Nothing
        resources.ApplyResources(Me.Edit_Button, "Edit_Button")
        Me.Edit_Button.BackgroundImage = Nothing
        Me.Edit_Button.Font = Nothing
        Me.Edit_Button.Name = "Edit_Button"
        Me.Edit_Button.UseVisualStyleBackColor = True
        '
        'Delete_Button
        '
        Me.Delete_Button.AccessibleDescription = Nothing
        Me.Delete_Button.AccessibleName = Nothing
        resources.ApplyResources(Me.Delete_Button, "Delete_Button")
        Me.Delete_Button.BackgroundImage = Nothing
        Me.Delete_Button.Font = Nothing
        Me.Delete_Button.Name = "Delete_Button"
        Me.Delete_Button.UseVisualStyleBackColor = True
        '
        'EventInfos_ListBox
        '
        Me.EventInfos_ListBox.AccessibleDescription = Nothing
        Me.EventInfos_ListBox.AccessibleName = Nothing
        resources.ApplyResources(Me.EventInfos_ListBox, "EventInfos_ListBox")
        Me.EventInfos_ListBox.BackgroundImage = Nothing
        Me.EventInfos_ListBox.Font = Nothing
        Me.EventInfos_ListBox.FormattingEnabled = True
        Me.EventInfos_ListBox.Name = "EventInfos_ListBox"
        '
        'Events_ListBox
        '
        Me.Events_ListBox.AccessibleDescription = Nothing
        Me.Events_ListBox.AccessibleName = Nothing
        resources.ApplyResources(Me.Events_ListBox, "Events_ListBox")
        Me.Events_ListBox.BackgroundImage = Nothing
        Me.Events_ListBox.Font = Nothing
        Me.Events_ListBox.FormattingEnabled = True
        Me.Events_ListBox.Name = "Events_ListBox"
        '
        'Ctl_WFEventList
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.Events_ListBox)
        Me.Controls.Add(Me.EventInfos_ListBox)
        Me.Controls.Add(Me.Delete_Button)
        Me.Controls.Add(Me.Edit_Button)
        Me.Controls.Add(Me.New_Button)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = Nothing
        Me.Name = "Ctl_WFEventList"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents New_Button As System.Windows.Forms.Button
    Friend WithEvents Edit_Button As System.Windows.Forms.Button
    Friend WithEvents Delete_Button As System.Windows.Forms.Button
    Friend WithEvents EventInfos_ListBox As System.Windows.Forms.ListBox
    Friend WithEvents Events_ListBox As System.Windows.Forms.ListBox

End Class
