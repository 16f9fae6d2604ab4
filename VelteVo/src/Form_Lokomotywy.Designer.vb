Partial Class Form_Lokomotywy
    Inherits System.Windows.Forms.Form

    Friend WithEvents CheckBox_F7_OnOff As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_F8_OnOff As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_SystemyDCC As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Zdjecie_Tryb As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Button_WDol As System.Windows.Forms.Button
    Friend WithEvents Button_WGore As System.Windows.Forms.Button
    Friend WithEvents CheckBox_Ukryta As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox_Skala As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents s_Label18 As System.Windows.Forms.Label
    Friend WithEvents s_TextBox_Predkosc_Normalna As System.Windows.Forms.NumericUpDown
    Friend WithEvents s_Label19 As System.Windows.Forms.Label
    Friend WithEvents s_Label20 As System.Windows.Forms.Label
    Friend WithEvents s_TextBox_Predkosc_Stop As System.Windows.Forms.NumericUpDown
    Friend WithEvents s_Label21 As System.Windows.Forms.Label
    Friend WithEvents s_TextBox_DlugoscPociagu As System.Windows.Forms.NumericUpDown
    Friend WithEvents s_Label22 As System.Windows.Forms.Label
    Friend WithEvents s_TextBox_OdlegloscCzujki1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents s_Label23 As System.Windows.Forms.Label
    Friend WithEvents s_TextBox_OdlegloscCzujki0 As System.Windows.Forms.NumericUpDown
    Friend WithEvents s_Label24 As System.Windows.Forms.Label
    Friend WithEvents s_Label25 As System.Windows.Forms.Label
    Friend WithEvents s_Label26 As System.Windows.Forms.Label
    Friend WithEvents s_Label27 As System.Windows.Forms.Label
End Class
