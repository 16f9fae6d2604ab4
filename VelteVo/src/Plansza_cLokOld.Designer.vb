<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Plansza_cLokOld
    Inherits System.Windows.Forms.UserControl

    'Control overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        OnUnload()
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents Label_Nazwa As System.Windows.Forms.Label
    Friend WithEvents Button_WTyl As System.Windows.Forms.Button
    Friend WithEvents Button_WPrzod As System.Windows.Forms.Button
    Friend WithEvents TrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents Button_F0 As System.Windows.Forms.Button
    Friend WithEvents Button_F1 As System.Windows.Forms.Button
    Friend WithEvents Button_F2 As System.Windows.Forms.Button
    Friend WithEvents Button_F3 As System.Windows.Forms.Button
    Friend WithEvents Button_F4 As System.Windows.Forms.Button
    Friend WithEvents Button_F5 As System.Windows.Forms.Button
    Friend WithEvents Button_F6 As System.Windows.Forms.Button
    Friend WithEvents Button_F7 As System.Windows.Forms.Button
    Friend WithEvents Button_F8 As System.Windows.Forms.Button
    Friend WithEvents Label_Predkosc As System.Windows.Forms.Label
    Friend WithEvents Button_Stop As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Plansza_cLokOld))
        Me.PictureBox = New System.Windows.Forms.PictureBox()
        Me.Label_Nazwa = New System.Windows.Forms.Label()
        Me.Button_WTyl = New System.Windows.Forms.Button()
        Me.Button_WPrzod = New System.Windows.Forms.Button()
        Me.TrackBar = New System.Windows.Forms.TrackBar()
        Me.Button_F0 = New System.Windows.Forms.Button()
        Me.Button_F1 = New System.Windows.Forms.Button()
        Me.Button_F2 = New System.Windows.Forms.Button()
        Me.Button_F3 = New System.Windows.Forms.Button()
        Me.Button_F4 = New System.Windows.Forms.Button()
        Me.Button_F5 = New System.Windows.Forms.Button()
        Me.Button_F6 = New System.Windows.Forms.Button()
        Me.Button_F7 = New System.Windows.Forms.Button()
        Me.Button_F8 = New System.Windows.Forms.Button()
        Me.Label_Predkosc = New System.Windows.Forms.Label()
        Me.Button_Stop = New System.Windows.Forms.Button()
        Me.Button_Zero = New System.Windows.Forms.Button()
        Me.Label_NazwaGorna = New System.Windows.Forms.Label()
        Me.Button_F12 = New System.Windows.Forms.Button()
        Me.Button_F11 = New System.Windows.Forms.Button()
        Me.Button_F10 = New System.Windows.Forms.Button()
        Me.Button_F9 = New System.Windows.Forms.Button()
        Me.Label_Distance = New System.Windows.Forms.Label()
        Me.Label_Throttle = New System.Windows.Forms.Label()
        Me.Oil_ProgressBar = New CydaRioWin.Util_ProgressBar()
        Me.Water_ProgressBar = New CydaRioWin.Util_ProgressBar()
        Me.Coal_ProgressBar = New CydaRioWin.Util_ProgressBar()
        Me.Label_Nazwa2 = New System.Windows.Forms.Label()
        Me.Button_F13 = New System.Windows.Forms.Button()
        Me.Button_F14 = New System.Windows.Forms.Button()
        Me.Button_F15 = New System.Windows.Forms.Button()
        Me.Button_F16 = New System.Windows.Forms.Button()
        Me.Button_F24 = New System.Windows.Forms.Button()
        Me.Button_F23 = New System.Windows.Forms.Button()
        Me.Button_F22 = New System.Windows.Forms.Button()
        Me.Button_F21 = New System.Windows.Forms.Button()
        Me.Button_F20 = New System.Windows.Forms.Button()
        Me.Button_F19 = New System.Windows.Forms.Button()
        Me.Button_F18 = New System.Windows.Forms.Button()
        Me.Button_F17 = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button_F28 = New System.Windows.Forms.Button()
        Me.Button_F27 = New System.Windows.Forms.Button()
        Me.Button_F26 = New System.Windows.Forms.Button()
        Me.Button_F25 = New System.Windows.Forms.Button()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox
        '
        resources.ApplyResources(Me.PictureBox, "PictureBox")
        Me.PictureBox.Name = "PictureBox"
        Me.PictureBox.TabStop = False
        '
        'Label_Nazwa
        '
        resources.ApplyResources(Me.Label_Nazwa, "Label_Nazwa")
        Me.Label_Nazwa.Name = "Label_Nazwa"
        '
        'Button_WTyl
        '
        resources.ApplyResources(Me.Button_WTyl, "Button_WTyl")
        Me.Button_WTyl.Name = "Button_WTyl"
        '
        'Button_WPrzod
        '
        resources.ApplyResources(Me.Button_WPrzod, "Button_WPrzod")
        Me.Button_WPrzod.Name = "Button_WPrzod"
        '
        'TrackBar
        '
        resources.ApplyResources(Me.TrackBar, "TrackBar")
        Me.TrackBar.LargeChange = 8
        Me.TrackBar.Maximum = 28
        Me.TrackBar.Name = "TrackBar"
        '
        'Button_F0
        '
        resources.ApplyResources(Me.Button_F0, "Button_F0")
        Me.Button_F0.Name = "Button_F0"
        '
        'Button_F1
        '
        resources.ApplyResources(Me.Button_F1, "Button_F1")
        Me.Button_F1.Name = "Button_F1"
        '
        'Button_F2
        '
        resources.ApplyResources(Me.Button_F2, "Button_F2")
        Me.Button_F2.Name = "Button_F2"
        '
        'Button_F3
        '
        resources.ApplyResources(Me.Button_F3, "Button_F3")
        Me.Button_F3.Name = "Button_F3"
        '
        'Button_F4
        '
        resources.ApplyResources(Me.Button_F4, "Button_F4")
        Me.Button_F4.Name = "Button_F4"
        '
        'Button_F5
        '
        resources.ApplyResources(Me.Button_F5, "Button_F5")
        Me.Button_F5.Name = "Button_F5"
        '
        'Button_F6
        '
        resources.ApplyResources(Me.Button_F6, "Button_F6")
        Me.Button_F6.Name = "Button_F6"
        '
        'Button_F7
        '
        resources.ApplyResources(Me.Button_F7, "Button_F7")
        Me.Button_F7.Name = "Button_F7"
        '
        'Button_F8
        '
        resources.ApplyResources(Me.Button_F8, "Button_F8")
        Me.Button_F8.Name = "Button_F8"
        '
        'Label_Predkosc
        '
        resources.ApplyResources(Me.Label_Predkosc, "Label_Predkosc")
        Me.Label_Predkosc.Name = "Label_Predkosc"
        '
        'Button_Stop
        '
        resources.ApplyResources(Me.Button_Stop, "Button_Stop")
        Me.Button_Stop.Name = "Button_Stop"
        '
        'Button_Zero
        '
        resources.ApplyResources(Me.Button_Zero, "Button_Zero")
        Me.Button_Zero.Name = "Button_Zero"
        '
        'Label_NazwaGorna
        '
        resources.ApplyResources(Me.Label_NazwaGorna, "Label_NazwaGorna")
        Me.Label_NazwaGorna.Name = "Label_NazwaGorna"
        '
        'Button_F12
        '
        resources.ApplyResources(Me.Button_F12, "Button_F12")
        Me.Button_F12.Name = "Button_F12"
        '
        'Button_F11
        '
        resources.ApplyResources(Me.Button_F11, "Button_F11")
        Me.Button_F11.Name = "Button_F11"
        '
        'Button_F10
        '
        resources.ApplyResources(Me.Button_F10, "Button_F10")
        Me.Button_F10.Name = "Button_F10"
        '
        'Button_F9
        '
        resources.ApplyResources(Me.Button_F9, "Button_F9")
        Me.Button_F9.Name = "Button_F9"
        '
        'Label_Distance
        '
        resources.ApplyResources(Me.Label_Distance, "Label_Distance")
        Me.Label_Distance.Name = "Label_Distance"
        '
        'Label_Throttle
        '
        resources.ApplyResources(Me.Label_Throttle, "Label_Throttle")
        Me.Label_Throttle.Name = "Label_Throttle"
        '
        'Oil_ProgressBar
        '
        Me.Oil_ProgressBar.BackColor = System.Drawing.Color.White
        Me.Oil_ProgressBar.DrawingColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        resources.ApplyResources(Me.Oil_ProgressBar, "Oil_ProgressBar")
        Me.Oil_ProgressBar.Maximum = 100
        Me.Oil_ProgressBar.Minimum = 0
        Me.Oil_ProgressBar.Name = "Oil_ProgressBar"
        Me.Oil_ProgressBar.PercentageMode = CydaRioWin.Util_ProgressBar.PercentageDrawingMode.None
        Me.Oil_ProgressBar.Step = 1
        Me.Oil_ProgressBar.Value = 0
        '
        'Water_ProgressBar
        '
        Me.Water_ProgressBar.BackColor = System.Drawing.Color.White
        Me.Water_ProgressBar.DrawingColor = System.Drawing.Color.Cyan
        resources.ApplyResources(Me.Water_ProgressBar, "Water_ProgressBar")
        Me.Water_ProgressBar.Maximum = 100
        Me.Water_ProgressBar.Minimum = 0
        Me.Water_ProgressBar.Name = "Water_ProgressBar"
        Me.Water_ProgressBar.PercentageMode = CydaRioWin.Util_ProgressBar.PercentageDrawingMode.None
        Me.Water_ProgressBar.Step = 1
        Me.Water_ProgressBar.Value = 0
        '
        'Coal_ProgressBar
        '
        Me.Coal_ProgressBar.BackColor = System.Drawing.Color.White
        Me.Coal_ProgressBar.DrawingColor = System.Drawing.Color.Silver
        Me.Coal_ProgressBar.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.Coal_ProgressBar, "Coal_ProgressBar")
        Me.Coal_ProgressBar.Maximum = 100
        Me.Coal_ProgressBar.Minimum = 0
        Me.Coal_ProgressBar.Name = "Coal_ProgressBar"
        Me.Coal_ProgressBar.PercentageMode = CydaRioWin.Util_ProgressBar.PercentageDrawingMode.None
        Me.Coal_ProgressBar.Step = 1
        Me.Coal_ProgressBar.Value = 0
        '
        'Label_Nazwa2
        '
        resources.ApplyResources(Me.Label_Nazwa2, "Label_Nazwa2")
        Me.Label_Nazwa2.Name = "Label_Nazwa2"
        '
        'Button_F13
        '
        resources.ApplyResources(Me.Button_F13, "Button_F13")
        Me.Button_F13.Name = "Button_F13"
        '
        'Button_F14
        '
        resources.ApplyResources(Me.Button_F14, "Button_F14")
        Me.Button_F14.Name = "Button_F14"
        '
        'Button_F15
        '
        resources.ApplyResources(Me.Button_F15, "Button_F15")
        Me.Button_F15.Name = "Button_F15"
        '
        'Button_F16
        '
        resources.ApplyResources(Me.Button_F16, "Button_F16")
        Me.Button_F16.Name = "Button_F16"
        '
        'Button_F24
        '
        resources.ApplyResources(Me.Button_F24, "Button_F24")
        Me.Button_F24.Name = "Button_F24"
        '
        'Button_F23
        '
        resources.ApplyResources(Me.Button_F23, "Button_F23")
        Me.Button_F23.Name = "Button_F23"
        '
        'Button_F22
        '
        resources.ApplyResources(Me.Button_F22, "Button_F22")
        Me.Button_F22.Name = "Button_F22"
        '
        'Button_F21
        '
        resources.ApplyResources(Me.Button_F21, "Button_F21")
        Me.Button_F21.Name = "Button_F21"
        '
        'Button_F20
        '
        resources.ApplyResources(Me.Button_F20, "Button_F20")
        Me.Button_F20.Name = "Button_F20"
        '
        'Button_F19
        '
        resources.ApplyResources(Me.Button_F19, "Button_F19")
        Me.Button_F19.Name = "Button_F19"
        '
        'Button_F18
        '
        resources.ApplyResources(Me.Button_F18, "Button_F18")
        Me.Button_F18.Name = "Button_F18"
        '
        'Button_F17
        '
        resources.ApplyResources(Me.Button_F17, "Button_F17")
        Me.Button_F17.Name = "Button_F17"
        '
        'Button_F28
        '
        resources.ApplyResources(Me.Button_F28, "Button_F28")
        Me.Button_F28.Name = "Button_F28"
        '
        'Button_F27
        '
        resources.ApplyResources(Me.Button_F27, "Button_F27")
        Me.Button_F27.Name = "Button_F27"
        '
        'Button_F26
        '
        resources.ApplyResources(Me.Button_F26, "Button_F26")
        Me.Button_F26.Name = "Button_F26"
        '
        'Button_F25
        '
        resources.ApplyResources(Me.Button_F25, "Button_F25")
        Me.Button_F25.Name = "Button_F25"
        '
        'Plansza_cLokOld
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Controls.Add(Me.Button_F28)
        Me.Controls.Add(Me.Button_F27)
        Me.Controls.Add(Me.Button_F26)
        Me.Controls.Add(Me.Button_F25)
        Me.Controls.Add(Me.Button_F24)
        Me.Controls.Add(Me.Button_F23)
        Me.Controls.Add(Me.Button_F22)
        Me.Controls.Add(Me.Button_F21)
        Me.Controls.Add(Me.Button_F20)
        Me.Controls.Add(Me.Button_F19)
        Me.Controls.Add(Me.Button_F18)
        Me.Controls.Add(Me.Button_F17)
        Me.Controls.Add(Me.Button_F16)
        Me.Controls.Add(Me.Button_F15)
        Me.Controls.Add(Me.Button_F14)
        Me.Controls.Add(Me.Button_F13)
        Me.Controls.Add(Me.Label_Nazwa2)
        Me.Controls.Add(Me.Label_Throttle)
        Me.Controls.Add(Me.Oil_ProgressBar)
        Me.Controls.Add(Me.Water_ProgressBar)
        Me.Controls.Add(Me.Coal_ProgressBar)
        Me.Controls.Add(Me.Label_Distance)
        Me.Controls.Add(Me.Button_F12)
        Me.Controls.Add(Me.Button_F11)
        Me.Controls.Add(Me.Button_F10)
        Me.Controls.Add(Me.Button_F9)
        Me.Controls.Add(Me.Label_NazwaGorna)
        Me.Controls.Add(Me.Button_Zero)
        Me.Controls.Add(Me.Button_Stop)
        Me.Controls.Add(Me.Label_Predkosc)
        Me.Controls.Add(Me.Button_F8)
        Me.Controls.Add(Me.Button_F7)
        Me.Controls.Add(Me.Button_F6)
        Me.Controls.Add(Me.Button_F5)
        Me.Controls.Add(Me.Button_F4)
        Me.Controls.Add(Me.Button_F3)
        Me.Controls.Add(Me.Button_F2)
        Me.Controls.Add(Me.Button_F1)
        Me.Controls.Add(Me.Button_F0)
        Me.Controls.Add(Me.TrackBar)
        Me.Controls.Add(Me.Button_WPrzod)
        Me.Controls.Add(Me.Button_WTyl)
        Me.Controls.Add(Me.Label_Nazwa)
        Me.Controls.Add(Me.PictureBox)
        Me.Name = "Plansza_cLokOld"
        resources.ApplyResources(Me, "$this")
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_Zero As System.Windows.Forms.Button
    Friend WithEvents Label_NazwaGorna As System.Windows.Forms.Label
    Friend WithEvents Button_F12 As System.Windows.Forms.Button
    Friend WithEvents Button_F11 As System.Windows.Forms.Button
    Friend WithEvents Button_F10 As System.Windows.Forms.Button
    Friend WithEvents Button_F9 As System.Windows.Forms.Button
    Friend WithEvents Label_Distance As System.Windows.Forms.Label
    Friend WithEvents Coal_ProgressBar As CydaRioWin.Util_ProgressBar
    Friend WithEvents Water_ProgressBar As CydaRioWin.Util_ProgressBar
    Friend WithEvents Oil_ProgressBar As CydaRioWin.Util_ProgressBar
    Friend WithEvents Label_Throttle As System.Windows.Forms.Label
    Friend WithEvents Label_Nazwa2 As System.Windows.Forms.Label
    Friend WithEvents Button_F13 As System.Windows.Forms.Button
    Friend WithEvents Button_F14 As System.Windows.Forms.Button
    Friend WithEvents Button_F15 As System.Windows.Forms.Button
    Friend WithEvents Button_F16 As System.Windows.Forms.Button
    Friend WithEvents Button_F24 As System.Windows.Forms.Button
    Friend WithEvents Button_F23 As System.Windows.Forms.Button
    Friend WithEvents Button_F22 As System.Windows.Forms.Button
    Friend WithEvents Button_F21 As System.Windows.Forms.Button
    Friend WithEvents Button_F20 As System.Windows.Forms.Button
    Friend WithEvents Button_F19 As System.Windows.Forms.Button
    Friend WithEvents Button_F18 As System.Windows.Forms.Button
    Friend WithEvents Button_F17 As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button_F28 As System.Windows.Forms.Button
    Friend WithEvents Button_F27 As System.Windows.Forms.Button
    Friend WithEvents Button_F26 As System.Windows.Forms.Button
    Friend WithEvents Button_F25 As System.Windows.Forms.Button

End Class
