<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Plansza_fBindEngine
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

    Friend WithEvents Label1 As Label
    Friend WithEvents Blocks_ListBox As ListBox
    Friend WithEvents Button_Bind As Button
    Friend WithEvents Button_Close As Button
    Friend WithEvents Trains_ListBox As ListBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Button_Skip As Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Plansza_fBindEngine))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Blocks_ListBox = New System.Windows.Forms.ListBox()
        Me.Button_Bind = New System.Windows.Forms.Button()
        Me.Button_Skip = New System.Windows.Forms.Button()
        Me.Button_Close = New System.Windows.Forms.Button()
        Me.Trains_ListBox = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Blocks_ListBox
        '
        resources.ApplyResources(Me.Blocks_ListBox, "Blocks_ListBox")
        Me.Blocks_ListBox.Name = "Blocks_ListBox"
        '
        'Button_Bind
        '
        resources.ApplyResources(Me.Button_Bind, "Button_Bind")
        Me.Button_Bind.Name = "Button_Bind"
        '
        'Button_Skip
        '
        resources.ApplyResources(Me.Button_Skip, "Button_Skip")
        Me.Button_Skip.Name = "Button_Skip"
        '
        'Button_Close
        '
        resources.ApplyResources(Me.Button_Close, "Button_Close")
        Me.Button_Close.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Close.Name = "Button_Close"
        '
        'Trains_ListBox
        '
        resources.ApplyResources(Me.Trains_ListBox, "Trains_ListBox")
        Me.Trains_ListBox.Name = "Trains_ListBox"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Plansza_fBindEngine
        '
        Me.AcceptButton = Me.Button_Bind
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.Button_Close
        Me.Controls.Add(Me.Trains_ListBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button_Close)
        Me.Controls.Add(Me.Button_Skip)
        Me.Controls.Add(Me.Button_Bind)
        Me.Controls.Add(Me.Blocks_ListBox)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Plansza_fBindEngine"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub

End Class
