<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_TrainGroups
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
    Friend WithEvents Button_Dodaj As System.Windows.Forms.Button
    Friend WithEvents Button_Usun As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents Button_WDol As System.Windows.Forms.Button
    Friend WithEvents Button_WGore As System.Windows.Forms.Button
    Friend WithEvents ListBox As System.Windows.Forms.ListBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_TrainGroups))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListBox = New System.Windows.Forms.ListBox()
        Me.BindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Button_Dodaj = New System.Windows.Forms.Button()
        Me.Button_Usun = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_WDol = New System.Windows.Forms.Button()
        Me.Button_WGore = New System.Windows.Forms.Button()
        Me.Button_Pomoc = New System.Windows.Forms.Button()
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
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
        'ListBox
        '
        Me.ListBox.AccessibleDescription = Nothing
        Me.ListBox.AccessibleName = Nothing
        resources.ApplyResources(Me.ListBox, "ListBox")
        Me.ListBox.BackgroundImage = Nothing
        Me.ListBox.DataSource = Me.BindingSource
        Me.ListBox.DisplayMember = "Name"
        Me.ListBox.Font = Nothing
        Me.ListBox.Name = "ListBox"
        '
        'BindingSource
        '
        Me.BindingSource.DataSource = GetType(WelraTix.TrainGroup_List)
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
        'Panel1
        '
        Me.Panel1.AccessibleDescription = Nothing
        Me.Panel1.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackgroundImage = Nothing
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.TextBox1)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.TextBox_Nazwa)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Font = Nothing
        Me.Panel1.Name = "Panel1"
        '
        'TextBox1
        '
        Me.TextBox1.AccessibleDescription = Nothing
        Me.TextBox1.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.BackgroundImage = Nothing
        Me.TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource, "Description", True))
        Me.TextBox1.Font = Nothing
        Me.TextBox1.Name = "TextBox1"
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Font = Nothing
        Me.Label3.Name = "Label3"
        '
        'TextBox_Nazwa
        '
        Me.TextBox_Nazwa.AccessibleDescription = Nothing
        Me.TextBox_Nazwa.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox_Nazwa, "TextBox_Nazwa")
        Me.TextBox_Nazwa.BackgroundImage = Nothing
        Me.TextBox_Nazwa.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource, "Name", True))
        Me.TextBox_Nazwa.Font = Nothing
        Me.TextBox_Nazwa.Name = "TextBox_Nazwa"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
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
        'Button_WDol
        '
        Me.Button_WDol.AccessibleDescription = Nothing
        Me.Button_WDol.AccessibleName = Nothing
        resources.ApplyResources(Me.Button_WDol, "Button_WDol")
        Me.Button_WDol.BackgroundImage = Nothing
        Me.Button_WDol.Font = Nothing
        Me.Button_WDol.Name = "Button_WDol"
        '
        'Button_WGore
        '
        Me.Button_WGore.AccessibleDescription = Nothing
        Me.Button_WGore.AccessibleName = Nothing
        resources.ApplyResources(Me.Button_WGore, "Button_WGore")
        Me.Button_WGore.BackgroundImage = Nothing
        Me.Button_WGore.Font = Nothing
        Me.Button_WGore.Name = "Button_WGore"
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
        'Form_TrainGroups
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.Button_Pomoc)
        Me.Controls.Add(Me.Button_WDol)
        Me.Controls.Add(Me.Button_WGore)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Button_Usun)
        Me.Controls.Add(Me.Button_Dodaj)
        Me.Controls.Add(Me.ListBox)
        Me.Controls.Add(Me.Label1)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_TrainGroups"
        Me.ShowInTaskbar = False
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button_Pomoc As System.Windows.Forms.Button
    Friend WithEvents BindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
