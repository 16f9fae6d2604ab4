<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SRCPServer_fPodglad
    Inherits FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Copy_Button As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Button_Czysc As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SRCPServer_fPodglad))
        Me.TextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button_Czysc = New System.Windows.Forms.Button()
        Me.Copy_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TextBox
        '
        Me.TextBox.AcceptsReturn = True
        resources.ApplyResources(Me.TextBox, "TextBox")
        Me.TextBox.Name = "TextBox"
        Me.TextBox.ReadOnly = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Button_Czysc
        '
        resources.ApplyResources(Me.Button_Czysc, "Button_Czysc")
        Me.Button_Czysc.Name = "Button_Czysc"
        '
        'Copy_Button
        '
        resources.ApplyResources(Me.Copy_Button, "Copy_Button")
        Me.Copy_Button.Name = "Copy_Button"
        '
        'SRCPServer_fPodglad
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Copy_Button)
        Me.Controls.Add(Me.Button_Czysc)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox)
        Me.Name = "SRCPServer_fPodglad"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
