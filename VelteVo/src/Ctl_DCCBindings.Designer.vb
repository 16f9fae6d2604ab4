Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Ctl_DCCBindings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Ctl_DCCBindings))
        Me.Label3 = New System.Windows.Forms.Label
        Me.ListBox_Wiezi = New System.Windows.Forms.ListBox
        Me.Button_Polacz = New System.Windows.Forms.Button
        Me.Panel = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Font = Nothing
        Me.Label3.Name = "Label3"
        '
        'ListBox_Wiezi
        '
        Me.ListBox_Wiezi.AccessibleDescription = Nothing
        Me.ListBox_Wiezi.AccessibleName = Nothing
        resources.ApplyResources(Me.ListBox_Wiezi, "ListBox_Wiezi")
        Me.ListBox_Wiezi.BackgroundImage = Nothing
        Me.ListBox_Wiezi.Font = Nothing
        Me.ListBox_Wiezi.Name = "ListBox_Wiezi"
        '
        'Button_Polacz
        '
        Me.Button_Polacz.AccessibleDescription = Nothing
        Me.Button_Polacz.AccessibleName = Nothing
        resources.ApplyResources(Me.Button_Polacz, "Button_Polacz")
        Me.Button_Polacz.BackgroundImage = Nothing
        Me.Button_Polacz.Font = Nothing
        Me.Button_Polacz.Name = "Button_Polacz"
        '
        'Panel
        '
        Me.Panel.AccessibleDescription = Nothing
        Me.Panel.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel, "Panel")
        Me.Panel.BackgroundImage = Nothing
        Me.Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel.Font = Nothing
        Me.Panel.Name = "Panel"
        '
        'Ctl_DCCBindings
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ListBox_Wiezi)
        Me.Controls.Add(Me.Button_Polacz)
        Me.Controls.Add(Me.Panel)
        Me.Font = Nothing
        Me.Name = "Ctl_DCCBindings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ListBox_Wiezi As System.Windows.Forms.ListBox
    Friend WithEvents Button_Polacz As System.Windows.Forms.Button
    Friend WithEvents Panel As System.Windows.Forms.Panel

End Class
