<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Ctl_ProfilWykresy
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Ctl_ProfilWykresy))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Util_WykresCtrl0 = New CydaRioWin.Util_WykresCtrl
        Me.Label_Wykres0 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Util_WykresCtrl1 = New CydaRioWin.Util_WykresCtrl
        Me.Label_Wykres1 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = Nothing
        Me.GroupBox1.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.BackgroundImage = Nothing
        Me.GroupBox1.Controls.Add(Me.Util_WykresCtrl0)
        Me.GroupBox1.Controls.Add(Me.Label_Wykres0)
        Me.GroupBox1.Font = Nothing
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Util_WykresCtrl0
        '
        Me.Util_WykresCtrl0.AccessibleDescription = Nothing
        Me.Util_WykresCtrl0.AccessibleName = Nothing
        resources.ApplyResources(Me.Util_WykresCtrl0, "Util_WykresCtrl0")
        Me.Util_WykresCtrl0.BackgroundImage = Nothing
        Me.Util_WykresCtrl0.BlokujRysowanie = False
        Me.Util_WykresCtrl0.Font = Nothing
        Me.Util_WykresCtrl0.KrokX = 0
        Me.Util_WykresCtrl0.KrokY = 0
        Me.Util_WykresCtrl0.MaxX = 28
        Me.Util_WykresCtrl0.Name = "Util_WykresCtrl0"
        Me.Util_WykresCtrl0.WartoscMax = 1
        '
        'Label_Wykres0
        '
        Me.Label_Wykres0.AccessibleDescription = Nothing
        Me.Label_Wykres0.AccessibleName = Nothing
        resources.ApplyResources(Me.Label_Wykres0, "Label_Wykres0")
        Me.Label_Wykres0.Font = Nothing
        Me.Label_Wykres0.Name = "Label_Wykres0"
        '
        'GroupBox2
        '
        Me.GroupBox2.AccessibleDescription = Nothing
        Me.GroupBox2.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.BackgroundImage = Nothing
        Me.GroupBox2.Controls.Add(Me.Util_WykresCtrl1)
        Me.GroupBox2.Controls.Add(Me.Label_Wykres1)
        Me.GroupBox2.Font = Nothing
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'Util_WykresCtrl1
        '
        Me.Util_WykresCtrl1.AccessibleDescription = Nothing
        Me.Util_WykresCtrl1.AccessibleName = Nothing
        resources.ApplyResources(Me.Util_WykresCtrl1, "Util_WykresCtrl1")
        Me.Util_WykresCtrl1.BackgroundImage = Nothing
        Me.Util_WykresCtrl1.BlokujRysowanie = False
        Me.Util_WykresCtrl1.Font = Nothing
        Me.Util_WykresCtrl1.KrokX = 0
        Me.Util_WykresCtrl1.KrokY = 0
        Me.Util_WykresCtrl1.MaxX = 28
        Me.Util_WykresCtrl1.Name = "Util_WykresCtrl1"
        Me.Util_WykresCtrl1.WartoscMax = 1
        '
        'Label_Wykres1
        '
        Me.Label_Wykres1.AccessibleDescription = Nothing
        Me.Label_Wykres1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label_Wykres1, "Label_Wykres1")
        Me.Label_Wykres1.Font = Nothing
        Me.Label_Wykres1.Name = "Label_Wykres1"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AccessibleDescription = Nothing
        Me.TableLayoutPanel1.AccessibleName = Nothing
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.BackgroundImage = Nothing
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox2, 1, 0)
        Me.TableLayoutPanel1.Font = Nothing
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'Ctl_ProfilWykresy
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = Nothing
        Me.Name = "Ctl_ProfilWykresy"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Util_WykresCtrl0 As CydaRioWin.Util_WykresCtrl
    Friend WithEvents Label_Wykres0 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Util_WykresCtrl1 As CydaRioWin.Util_WykresCtrl
    Friend WithEvents Label_Wykres1 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel

End Class
