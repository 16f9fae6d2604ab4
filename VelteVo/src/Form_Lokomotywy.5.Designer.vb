Partial Class Form_Lokomotywy
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_F24 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox_F24 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_F24_OnOff As System.Windows.Forms.CheckBox
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_F23 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox_F23 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_F23_OnOff As System.Windows.Forms.CheckBox
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_F22 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox_F22 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_F22_OnOff As System.Windows.Forms.CheckBox
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_F21 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox_F21 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_F21_OnOff As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_F17 As System.Windows.Forms.CheckBox
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents TextBox_F16 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_F16 As System.Windows.Forms.CheckBox
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents TextBox_F15 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_F15 As System.Windows.Forms.CheckBox
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents TextBox_F14 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_F14 As System.Windows.Forms.CheckBox
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_F19 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_F13 As System.Windows.Forms.CheckBox
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents TextBox_F19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_F13 As System.Windows.Forms.TextBox
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_F20 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox_F20 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_F13_OnOff As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_F14_OnOff As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_F15_OnOff As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_F16_OnOff As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_F17_OnOff As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_F18_OnOff As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_F19_OnOff As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_F20_OnOff As System.Windows.Forms.CheckBox
    Friend WithEvents Label83 As System.Windows.Forms.Label
    Friend WithEvents TextBox_F18 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_F18 As System.Windows.Forms.CheckBox
    Friend WithEvents Label84 As System.Windows.Forms.Label

End Class
