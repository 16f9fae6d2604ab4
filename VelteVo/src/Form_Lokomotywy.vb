' Declares the controls and instance state of a Windows Forms dialog. Its controls cover a list
' with add, remove and OK buttons; name, address and maximum-speed inputs; a picture with a load
' button; rows of function settings; a CV editor with decimal, hex and per-bit views; and name,
' prefix and colour inputs for coal, water and oil. Every control field is declared WithEvents, so
' a handler written with a Handles clause is attached and detached whenever the field is assigned.
' The public Engine and AktLokomotywa fields let code outside the form reach the objects it works
' with.
Imports CydaRio
Imports CydaRioWin

Partial Public Class Form_Lokomotywy
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	''' <summary>
	''' Designer container for non-visual components, kept apart from the Controls collection so the
	''' designer pattern can dispose those components along with the form.
	''' </summary>
	Private components As System.ComponentModel.IContainer
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents ListBox_Lokomotywy As System.Windows.Forms.ListBox
	Friend WithEvents Button_Dodaj As System.Windows.Forms.Button
	Friend WithEvents Button_Usun As System.Windows.Forms.Button
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Button_OK As System.Windows.Forms.Button
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
	''' <summary>
	''' Despite its name this is a NumericUpDown, so the address comes back as a Decimal clamped to
	''' the control's Minimum and Maximum rather than as free text.
	''' </summary>
	Friend WithEvents TextBox_Adres As System.Windows.Forms.NumericUpDown
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	''' <summary>
	''' The maximum speed has a ComboBox here and a NumericUpDown in s_TextBox_Predkosc_Maksymalna;
	''' the two are separate controls with separate values.
	''' </summary>
	Friend WithEvents ComboBox_PredkoscMax As System.Windows.Forms.ComboBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents PictureBox As System.Windows.Forms.PictureBox
	Friend WithEvents Button_Wczytaj As System.Windows.Forms.Button
	Friend WithEvents Label6 As System.Windows.Forms.Label
	''' <summary>
	''' Function rows run F0 to F8 here, then F9 to F12 and F25 to F28 below. The OnOff checkbox
	''' exists only for F0 to F6, F9 to F12 and F25 to F28, so code that loops over rows by name
	''' cannot assume every row has all three controls.
	''' </summary>
	Friend WithEvents CheckBox_F0 As System.Windows.Forms.CheckBox
	Friend WithEvents TextBox_F0 As System.Windows.Forms.TextBox
	Friend WithEvents TextBox_F1 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_F1 As System.Windows.Forms.CheckBox
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents TextBox_F2 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_F2 As System.Windows.Forms.CheckBox
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents TextBox_F3 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_F3 As System.Windows.Forms.CheckBox
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents TextBox_F4 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_F4 As System.Windows.Forms.CheckBox
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents TextBox_F5 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_F5 As System.Windows.Forms.CheckBox
	Friend WithEvents Label11 As System.Windows.Forms.Label
	Friend WithEvents TextBox_F6 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_F6 As System.Windows.Forms.CheckBox
	Friend WithEvents Label12 As System.Windows.Forms.Label
	Friend WithEvents TextBox_F7 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_F7 As System.Windows.Forms.CheckBox
	Friend WithEvents Label13 As System.Windows.Forms.Label
	Friend WithEvents TextBox_F8 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_F8 As System.Windows.Forms.CheckBox
	Friend WithEvents Label14 As System.Windows.Forms.Label
	''' <summary>
	''' The OnOff checkboxes for F0 to F6 are declared apart from their rows, so the declaration
	''' order does not follow the row layout.
	''' </summary>
	Friend WithEvents CheckBox_F0_OnOff As System.Windows.Forms.CheckBox
	Friend WithEvents CheckBox_F1_OnOff As System.Windows.Forms.CheckBox
	Friend WithEvents CheckBox_F2_OnOff As System.Windows.Forms.CheckBox
	Friend WithEvents CheckBox_F3_OnOff As System.Windows.Forms.CheckBox
	Friend WithEvents CheckBox_F4_OnOff As System.Windows.Forms.CheckBox
	Friend WithEvents CheckBox_F5_OnOff As System.Windows.Forms.CheckBox
	Friend WithEvents CheckBox_F6_OnOff As System.Windows.Forms.CheckBox
	Friend WithEvents s_Label28 As System.Windows.Forms.Label
	''' <summary>
	''' The s_ prefix is part of the name as declared; like TextBox_Adres, this field is a
	''' NumericUpDown, not a TextBox.
	''' </summary>
	Friend WithEvents s_TextBox_Predkosc_Maksymalna As System.Windows.Forms.NumericUpDown
	Friend WithEvents s_Label29 As System.Windows.Forms.Label
	Friend WithEvents Button_Pomoc As System.Windows.Forms.Button
	Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
	Friend WithEvents GroupBox_PokazUI As System.Windows.Forms.GroupBox
	Friend WithEvents CheckBox_PokazUI_Suwak As System.Windows.Forms.CheckBox
	Friend WithEvents CheckBox_PokazUI_Funkcje2 As System.Windows.Forms.CheckBox
	Friend WithEvents CheckBox_PokazUI_Funkcje As System.Windows.Forms.CheckBox
	Friend WithEvents CheckBox_PokazUI_Zdjecie As System.Windows.Forms.CheckBox
	Friend WithEvents Label33 As System.Windows.Forms.Label
	Friend WithEvents CheckBox_F12 As System.Windows.Forms.CheckBox
	Friend WithEvents TextBox_F12 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_F12_OnOff As System.Windows.Forms.CheckBox
	Friend WithEvents Label32 As System.Windows.Forms.Label
	Friend WithEvents CheckBox_F11 As System.Windows.Forms.CheckBox
	Friend WithEvents TextBox_F11 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_F11_OnOff As System.Windows.Forms.CheckBox
	Friend WithEvents Label31 As System.Windows.Forms.Label
	Friend WithEvents CheckBox_F10 As System.Windows.Forms.CheckBox
	Friend WithEvents TextBox_F10 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_F10_OnOff As System.Windows.Forms.CheckBox
	Friend WithEvents Label30 As System.Windows.Forms.Label
	Friend WithEvents CheckBox_F9 As System.Windows.Forms.CheckBox
	Friend WithEvents TextBox_F9 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_F9_OnOff As System.Windows.Forms.CheckBox
	Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
	''' <summary>
	''' The field named TreeView has the type SolvaVan.Ctl_CVTree, not the standard Windows Forms
	''' TreeView, so only members of that custom control apply to it.
	''' </summary>
	Friend WithEvents TreeView As SolvaVan.Ctl_CVTree
	Friend WithEvents Label34 As System.Windows.Forms.Label
	''' <summary>
	''' The CV number is a NumericUpDown, so its Value is a Decimal limited to the control's range.
	''' </summary>
	Friend WithEvents TextBox_CV As System.Windows.Forms.NumericUpDown
	Friend WithEvents Label35 As System.Windows.Forms.Label
	Friend WithEvents TextBox_Wartosc As System.Windows.Forms.TextBox
	Friend WithEvents Label36 As System.Windows.Forms.Label
	''' <summary>
	''' The hex value is a plain TextBox, so nothing in the control restricts input to hex digits;
	''' any text can reach code that reads it.
	''' </summary>
	Friend WithEvents TextBox_WartoscHex As System.Windows.Forms.TextBox
	Friend WithEvents Label37 As System.Windows.Forms.Label
	Friend WithEvents Label38 As System.Windows.Forms.Label
	''' <summary>
	''' CheckBox_Bit0 through CheckBox_Bit7 give eight separate checkboxes, each interleaved with
	''' its own label field.
	''' </summary>
	Friend WithEvents CheckBox_Bit0 As System.Windows.Forms.CheckBox
	Friend WithEvents Label39 As System.Windows.Forms.Label
	Friend WithEvents CheckBox_Bit1 As System.Windows.Forms.CheckBox
	Friend WithEvents Label40 As System.Windows.Forms.Label
	Friend WithEvents CheckBox_Bit2 As System.Windows.Forms.CheckBox
	Friend WithEvents Label41 As System.Windows.Forms.Label
	Friend WithEvents CheckBox_Bit3 As System.Windows.Forms.CheckBox
	Friend WithEvents Label42 As System.Windows.Forms.Label
	Friend WithEvents CheckBox_Bit4 As System.Windows.Forms.CheckBox
	Friend WithEvents Label43 As System.Windows.Forms.Label
	Friend WithEvents CheckBox_Bit5 As System.Windows.Forms.CheckBox
	Friend WithEvents Label44 As System.Windows.Forms.Label
	Friend WithEvents CheckBox_Bit6 As System.Windows.Forms.CheckBox
	Friend WithEvents Label45 As System.Windows.Forms.Label
	Friend WithEvents CheckBox_Bit7 As System.Windows.Forms.CheckBox
	Friend WithEvents Label46 As System.Windows.Forms.Label
	Friend WithEvents ComboBox_Znaczenie As System.Windows.Forms.ComboBox
	Friend WithEvents Label47 As System.Windows.Forms.Label
	Friend WithEvents TextBox_Opis As System.Windows.Forms.TextBox
	Friend WithEvents Label48 As System.Windows.Forms.Label
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	''' <summary>
	''' TextBox_F17 is the only control declared for F17; it has no matching CheckBox_F17 or
	''' CheckBox_F17_OnOff field.
	''' </summary>
	Friend WithEvents TextBox_F17 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_PokazUI_Funkcje4 As System.Windows.Forms.CheckBox
	Friend WithEvents Label88 As System.Windows.Forms.Label
	Friend WithEvents CheckBox_F28 As System.Windows.Forms.CheckBox
	Friend WithEvents TextBox_F28 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_F28_OnOff As System.Windows.Forms.CheckBox
	Friend WithEvents Label87 As System.Windows.Forms.Label
	Friend WithEvents CheckBox_F27 As System.Windows.Forms.CheckBox
	Friend WithEvents TextBox_F27 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_F27_OnOff As System.Windows.Forms.CheckBox
	Friend WithEvents Label86 As System.Windows.Forms.Label
	Friend WithEvents CheckBox_F26 As System.Windows.Forms.CheckBox
	Friend WithEvents TextBox_F26 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_F26_OnOff As System.Windows.Forms.CheckBox
	Friend WithEvents Label85 As System.Windows.Forms.Label
	Friend WithEvents CheckBox_F25 As System.Windows.Forms.CheckBox
	Friend WithEvents TextBox_F25 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox_F25_OnOff As System.Windows.Forms.CheckBox
	''' <summary>
	''' The types here are written without the System.Windows.Forms qualifier. The file imports only
	''' CydaRio and CydaRioWin, so these names resolve only through project-level imports.
	''' </summary>
	Friend WithEvents Oil_Prefix_TextBox As TextBox
	Friend WithEvents Label93 As Label
	Friend WithEvents Oil_Name_TextBox As TextBox
	Friend WithEvents Label94 As Label
	Friend WithEvents Water_Prefix_TextBox As TextBox
	Friend WithEvents Label91 As Label
	Friend WithEvents Water_Name_TextBox As TextBox
	Friend WithEvents Label92 As Label
	Friend WithEvents Coal_Prefix_TextBox As TextBox
	Friend WithEvents Label90 As Label
	Friend WithEvents Coal_Name_TextBox As TextBox
	Friend WithEvents Label89 As Label
	''' <summary>
	''' Util_ColorCtrl is written fully qualified even though CydaRioWin is imported at the top, so
	''' either form resolves to the same type.
	''' </summary>
	Friend WithEvents Oil_ColorCtrl As CydaRioWin.Util_ColorCtrl
	Friend WithEvents Water_ColorCtrl As CydaRioWin.Util_ColorCtrl
	Friend WithEvents Coal_ColorCtrl As CydaRioWin.Util_ColorCtrl
#End Region

	''' <summary>
	''' A public field, not a property, so outside code can assign it at any time and no
	''' notification fires when it changes. WelraTix is not imported, so the type is written fully
	''' qualified.
	''' </summary>
	Public Engine As WelraTix.DccEngine
	''' <summary>
	''' Also a public field of a WelraTix type, so it shares the Engine field's lack of change
	''' notification when reassigned from outside the form.
	''' </summary>
	Public AktLokomotywa As WelraTix.Train
	''' <summary>
	''' One private string per material group, matching the Coal, Water and Oil control sets
	''' declared above. Each is Nothing until something assigns it.
	''' </summary>
	Private CoalGroup_OrgText As String
	Private WaterGroup_OrgText As String
	Private OilGroup_OrgText As String

	''' <summary>
	''' Private instance flags that start as False when the form is constructed and change only when
	''' form code sets them.
	''' </summary>
	Private Blokada_CV As Boolean
	Private Blokada_Wartosc As Boolean
End Class
