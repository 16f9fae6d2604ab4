<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Systemy_fSystemy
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
    Friend WithEvents ListBox_Systemy As System.Windows.Forms.ListBox
    Friend WithEvents Button_Dodaj As System.Windows.Forms.Button
    Friend WithEvents Button_Usun As System.Windows.Forms.Button
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button_Pomoc As System.Windows.Forms.Button
    Friend WithEvents Panel As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Systemy_fSystemy))
        Me.Panel = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListBox_Systemy = New System.Windows.Forms.ListBox
        Me.Button_Dodaj = New System.Windows.Forms.Button
        Me.Button_Usun = New System.Windows.Forms.Button
        Me.Button_OK = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button_Pomoc = New System.Windows.Forms.Button
        Me.SuspendLayout()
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
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'ListBox_Systemy
        '
        Me.ListBox_Systemy.AccessibleDescription = Nothing
        Me.ListBox_Systemy.AccessibleName = Nothing
        resources.ApplyResources(Me.ListBox_Systemy, "ListBox_Systemy")
        Me.ListBox_Systemy.BackgroundImage = Nothing
        Me.ListBox_Systemy.Font = Nothing
        Me.ListBox_Systemy.Name = "ListBox_Systemy"
        '
        'Button_Dodaj
        '
        Me.Button_Dodaj.AccessibleDescription = Nothing
        Me.Button_Dodaj.AccessibleName = Nothing
        resources.ApplyResources(Me.Button_Dodaj, "Button_Dodaj")
        Me.Button_Dodaj.BackgroundImage = Nothing
        Me.Button_Dodaj.Font = Nothing
        Me.Button_Dodaj.Name = "Button_Dodaj"
        '
        'Button_Usun
        '
        Me.Button_Usun.AccessibleDescription = Nothing
        Me.Button_Usun.AccessibleName = Nothing
        resources.ApplyResources(Me.Button_Usun, "Button_Usun")
        Me.Button_Usun.BackgroundImage = Nothing
        Me.Button_Usun.Font = Nothing
        Me.Button_Usun.Name = "Button_Usun"
        '
        'Button_OK
        '
        Me.Button_OK.AccessibleDescription = Nothing
        Me.Button_OK.AccessibleName = Nothing
        resources.ApplyResources(Me.Button_OK, "Button_OK")
        Me.Button_OK.BackgroundImage = Nothing
        Me.Button_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button_OK.Font = Nothing
        Me.Button_OK.Name = "Button_OK"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'Button_Pomoc
        '
        Me.Button_Pomoc.AccessibleDescription = Nothing
        Me.Button_Pomoc.AccessibleName = Nothing
        resources.ApplyResources(Me.Button_Pomoc, "Button_Pomoc")
        Me.Button_Pomoc.BackgroundImage = Nothing
        Me.Button_Pomoc.Font = Nothing
        Me.Button_Pomoc.Name = "Button_Pomoc"
        '
        'Systemy_fSystemy
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.Button_Pomoc)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Button_Usun)
        Me.Controls.Add(Me.Button_Dodaj)
        Me.Controls.Add(Me.ListBox_Systemy)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Systemy_fSystemy"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub

End Class
