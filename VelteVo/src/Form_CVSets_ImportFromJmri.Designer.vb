<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_CVSets_ImportFromJmri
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_CVSets_ImportFromJmri))
        Me.Label1 = New System.Windows.Forms.Label
        Me.myListBox = New System.Windows.Forms.ListBox
        Me.myButton_Import = New System.Windows.Forms.Button
        Me.myButton_Cancel = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Desc_TextBox = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'myListBox
        '
        resources.ApplyResources(Me.myListBox, "myListBox")
        Me.myListBox.FormattingEnabled = True
        Me.myListBox.Name = "myListBox"
        '
        'myButton_Import
        '
        resources.ApplyResources(Me.myButton_Import, "myButton_Import")
        Me.myButton_Import.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.myButton_Import.Name = "myButton_Import"
        Me.myButton_Import.UseVisualStyleBackColor = True
        '
        'myButton_Cancel
        '
        resources.ApplyResources(Me.myButton_Cancel, "myButton_Cancel")
        Me.myButton_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.myButton_Cancel.Name = "myButton_Cancel"
        Me.myButton_Cancel.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Desc_TextBox
        '
        resources.ApplyResources(Me.Desc_TextBox, "Desc_TextBox")
        Me.Desc_TextBox.Name = "Desc_TextBox"
        Me.Desc_TextBox.ReadOnly = True
        '
        'Form_CVSets_ImportFromJmri
        '
        Me.AcceptButton = Me.myButton_Import
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.myButton_Cancel
        Me.Controls.Add(Me.Desc_TextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.myButton_Cancel)
        Me.Controls.Add(Me.myButton_Import)
        Me.Controls.Add(Me.myListBox)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_CVSets_ImportFromJmri"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents myListBox As System.Windows.Forms.ListBox
    Friend WithEvents myButton_Import As System.Windows.Forms.Button
    Friend WithEvents myButton_Cancel As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Desc_TextBox As System.Windows.Forms.TextBox
End Class
