<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_CVSetCVValue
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_CVSetCVValue))
        Me.TextBox_Name = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.myButton_MoveDown = New System.Windows.Forms.Button
        Me.myButton_MoveUp = New System.Windows.Forms.Button
        Me.myButton_Delete = New System.Windows.Forms.Button
        Me.myButton_NewGroup = New System.Windows.Forms.Button
        Me.TextBox_Decr = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.ListBox = New System.Windows.Forms.ListBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.myButton_OK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'TextBox_Name
        '
        Me.TextBox_Name.AccessibleDescription = Nothing
        Me.TextBox_Name.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox_Name, "TextBox_Name")
        Me.TextBox_Name.BackgroundImage = Nothing
        Me.TextBox_Name.Font = Nothing
        Me.TextBox_Name.Name = "TextBox_Name"
        '
        'Label8
        '
        Me.Label8.AccessibleDescription = Nothing
        Me.Label8.AccessibleName = Nothing
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Font = Nothing
        Me.Label8.Name = "Label8"
        '
        'myButton_MoveDown
        '
        Me.myButton_MoveDown.AccessibleDescription = Nothing
        Me.myButton_MoveDown.AccessibleName = Nothing
        resources.ApplyResources(Me.myButton_MoveDown, "myButton_MoveDown")
        Me.myButton_MoveDown.BackgroundImage = Nothing
        Me.myButton_MoveDown.Font = Nothing
        Me.myButton_MoveDown.Name = "myButton_MoveDown"
        Me.myButton_MoveDown.UseVisualStyleBackColor = True
        '
        'myButton_MoveUp
        '
        Me.myButton_MoveUp.AccessibleDescription = Nothing
        Me.myButton_MoveUp.AccessibleName = Nothing
        resources.ApplyResources(Me.myButton_MoveUp, "myButton_MoveUp")
        Me.myButton_MoveUp.BackgroundImage = Nothing
        Me.myButton_MoveUp.Font = Nothing
        Me.myButton_MoveUp.Name = "myButton_MoveUp"
        Me.myButton_MoveUp.UseVisualStyleBackColor = True
        '
        'myButton_Delete
        '
        Me.myButton_Delete.AccessibleDescription = Nothing
        Me.myButton_Delete.AccessibleName = Nothing
        resources.ApplyResources(Me.myButton_Delete, "myButton_Delete")
        Me.myButton_Delete.BackgroundImage = Nothing
        Me.myButton_Delete.Font = Nothing
        Me.myButton_Delete.Name = "myButton_Delete"
        Me.myButton_Delete.UseVisualStyleBackColor = True
        '
        'myButton_NewGroup
        '
        Me.myButton_NewGroup.AccessibleDescription = Nothing
        Me.myButton_NewGroup.AccessibleName = Nothing
        resources.ApplyResources(Me.myButton_NewGroup, "myButton_NewGroup")
        Me.myButton_NewGroup.BackgroundImage = Nothing
        Me.myButton_NewGroup.Font = Nothing
        Me.myButton_NewGroup.Name = "myButton_NewGroup"
        Me.myButton_NewGroup.UseVisualStyleBackColor = True
        '
        'TextBox_Decr
        '
        Me.TextBox_Decr.AccessibleDescription = Nothing
        Me.TextBox_Decr.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox_Decr, "TextBox_Decr")
        Me.TextBox_Decr.BackgroundImage = Nothing
        Me.TextBox_Decr.Font = Nothing
        Me.TextBox_Decr.Name = "TextBox_Decr"
        '
        'Label7
        '
        Me.Label7.AccessibleDescription = Nothing
        Me.Label7.AccessibleName = Nothing
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Font = Nothing
        Me.Label7.Name = "Label7"
        '
        'ListBox
        '
        Me.ListBox.AccessibleDescription = Nothing
        Me.ListBox.AccessibleName = Nothing
        resources.ApplyResources(Me.ListBox, "ListBox")
        Me.ListBox.BackgroundImage = Nothing
        Me.ListBox.Font = Nothing
        Me.ListBox.Name = "ListBox"
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = Nothing
        Me.Label5.AccessibleName = Nothing
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Font = Nothing
        Me.Label5.Name = "Label5"
        '
        'myButton_OK
        '
        Me.myButton_OK.AccessibleDescription = Nothing
        Me.myButton_OK.AccessibleName = Nothing
        resources.ApplyResources(Me.myButton_OK, "myButton_OK")
        Me.myButton_OK.BackgroundImage = Nothing
        Me.myButton_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.myButton_OK.Font = Nothing
        Me.myButton_OK.Name = "myButton_OK"
        Me.myButton_OK.UseVisualStyleBackColor = True
        '
        'Form_CVSetCVValue
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.TextBox_Name)
        Me.Controls.Add(Me.myButton_OK)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.myButton_MoveDown)
        Me.Controls.Add(Me.myButton_MoveUp)
        Me.Controls.Add(Me.myButton_Delete)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.myButton_NewGroup)
        Me.Controls.Add(Me.ListBox)
        Me.Controls.Add(Me.TextBox_Decr)
        Me.Controls.Add(Me.Label7)
        Me.Font = Nothing
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_CVSetCVValue"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents myButton_OK As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents myButton_NewGroup As System.Windows.Forms.Button
    Friend WithEvents TextBox_Decr As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ListBox As System.Windows.Forms.ListBox
    Friend WithEvents myButton_MoveDown As System.Windows.Forms.Button
    Friend WithEvents myButton_MoveUp As System.Windows.Forms.Button
    Friend WithEvents myButton_Delete As System.Windows.Forms.Button
    Friend WithEvents TextBox_Name As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
