<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Plansza_fTorSkrzyzowane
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

    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton_Kolizyjne As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_Bezkolizyjne As System.Windows.Forms.RadioButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Plansza_fTorSkrzyzowane))
        Me.Button_OK = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButton_Kolizyjne = New System.Windows.Forms.RadioButton
        Me.RadioButton_Bezkolizyjne = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_OK
        '
        resources.ApplyResources(Me.Button_OK, "Button_OK")
        Me.Button_OK.Name = "Button_OK"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton_Kolizyjne)
        Me.GroupBox1.Controls.Add(Me.RadioButton_Bezkolizyjne)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'RadioButton_Kolizyjne
        '
        resources.ApplyResources(Me.RadioButton_Kolizyjne, "RadioButton_Kolizyjne")
        Me.RadioButton_Kolizyjne.Name = "RadioButton_Kolizyjne"
        '
        'RadioButton_Bezkolizyjne
        '
        resources.ApplyResources(Me.RadioButton_Bezkolizyjne, "RadioButton_Bezkolizyjne")
        Me.RadioButton_Bezkolizyjne.Name = "RadioButton_Bezkolizyjne"
        '
        'Plansza_fTorSkrzyzowane
        '
        Me.AcceptButton = Me.Button_OK
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Plansza_fTorSkrzyzowane"
        Me.ShowInTaskbar = False
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
