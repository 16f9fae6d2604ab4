<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Systemy_fDodaj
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Systemy_fDodaj))
    Me.Label1 = New System.Windows.Forms.Label()
    Me.ListBox_Systemy = New System.Windows.Forms.ListBox()
    Me.Button_OK = New System.Windows.Forms.Button()
    Me.Button_Anuluj = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    '
    'Label1
    '
    resources.ApplyResources(Me.Label1, "Label1")
    Me.Label1.Name = "Label1"
    '
    'ListBox_Systemy
    '
    resources.ApplyResources(Me.ListBox_Systemy, "ListBox_Systemy")
    Me.ListBox_Systemy.Name = "ListBox_Systemy"
    '
    'Button_OK
    '
    Me.Button_OK.DialogResult = System.Windows.Forms.DialogResult.OK
    resources.ApplyResources(Me.Button_OK, "Button_OK")
    Me.Button_OK.Name = "Button_OK"
    '
    'Button_Anuluj
    '
    Me.Button_Anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
    resources.ApplyResources(Me.Button_Anuluj, "Button_Anuluj")
    Me.Button_Anuluj.Name = "Button_Anuluj"
    '
    'Systemy_fDodaj
    '
    Me.AcceptButton = Me.Button_OK
    resources.ApplyResources(Me, "$this")
    Me.CancelButton = Me.Button_Anuluj
    Me.Controls.Add(Me.Button_Anuluj)
    Me.Controls.Add(Me.Button_OK)
    Me.Controls.Add(Me.ListBox_Systemy)
    Me.Controls.Add(Me.Label1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "Systemy_fDodaj"
    Me.ShowInTaskbar = False
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents ListBox_Systemy As System.Windows.Forms.ListBox
  Friend WithEvents Button_OK As System.Windows.Forms.Button
  Friend WithEvents Button_Anuluj As System.Windows.Forms.Button
End Class
