<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Systemy_fElementy
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Button_OK As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Systemy_fElementy))
    Me.Button_OK = New System.Windows.Forms.Button()
    Me.Panel = New System.Windows.Forms.Panel()
    Me.ListBox_Wiezi = New System.Windows.Forms.ListBox()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.ComboBox_Systemy = New System.Windows.Forms.ComboBox()
    Me.ListBox_Elementy = New System.Windows.Forms.ListBox()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Button_Skasuj = New System.Windows.Forms.Button()
    Me.Button_Pomoc = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    '
    'Button_OK
    '
    resources.ApplyResources(Me.Button_OK, "Button_OK")
    Me.Button_OK.Name = "Button_OK"
    '
    'Panel
    '
    Me.Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    resources.ApplyResources(Me.Panel, "Panel")
    Me.Panel.Name = "Panel"
    '
    'ListBox_Wiezi
    '
    resources.ApplyResources(Me.ListBox_Wiezi, "ListBox_Wiezi")
    Me.ListBox_Wiezi.Name = "ListBox_Wiezi"
    '
    'Label1
    '
    resources.ApplyResources(Me.Label1, "Label1")
    Me.Label1.Name = "Label1"
    '
    'ComboBox_Systemy
    '
    resources.ApplyResources(Me.ComboBox_Systemy, "ComboBox_Systemy")
    Me.ComboBox_Systemy.Name = "ComboBox_Systemy"
    '
    'ListBox_Elementy
    '
    resources.ApplyResources(Me.ListBox_Elementy, "ListBox_Elementy")
    Me.ListBox_Elementy.Name = "ListBox_Elementy"
    '
    'Label2
    '
    resources.ApplyResources(Me.Label2, "Label2")
    Me.Label2.Name = "Label2"
    '
    'Label3
    '
    resources.ApplyResources(Me.Label3, "Label3")
    Me.Label3.Name = "Label3"
    '
    'Button_Skasuj
    '
    resources.ApplyResources(Me.Button_Skasuj, "Button_Skasuj")
    Me.Button_Skasuj.Name = "Button_Skasuj"
    '
    'Button_Pomoc
    '
    resources.ApplyResources(Me.Button_Pomoc, "Button_Pomoc")
    Me.Button_Pomoc.Name = "Button_Pomoc"
    '
    'Systemy_fElementy
    '
    Me.AcceptButton = Me.Button_OK
    resources.ApplyResources(Me, "$this")
    Me.Controls.Add(Me.Button_Pomoc)
    Me.Controls.Add(Me.Button_Skasuj)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.ListBox_Elementy)
    Me.Controls.Add(Me.ComboBox_Systemy)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.Panel)
    Me.Controls.Add(Me.ListBox_Wiezi)
    Me.Controls.Add(Me.Button_OK)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "Systemy_fElementy"
    Me.ShowInTaskbar = False
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents ListBox_Wiezi As System.Windows.Forms.ListBox
  Friend WithEvents Panel As System.Windows.Forms.Panel
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents ComboBox_Systemy As System.Windows.Forms.ComboBox
  Friend WithEvents ListBox_Elementy As System.Windows.Forms.ListBox
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Button_Pomoc As System.Windows.Forms.Button
  Friend WithEvents Button_Skasuj As System.Windows.Forms.Button
End Class
