<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Plansza_fSemafor2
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Plansza_fSemafor2))
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.Semaphore2_BindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.TextBox_Klawisz = New CydaRioWin.Util_KeyCtrl()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button_Polacz = New System.Windows.Forms.Button()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.ListBox_Wiezi = New System.Windows.Forms.ListBox()
        Me.Lights_BindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button_Pomoc = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.Properties_TabPage = New System.Windows.Forms.TabPage()
        Me.LookVersion_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Predefined_TabPage = New System.Windows.Forms.TabPage()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Predef_LoadFromXML_Button = New System.Windows.Forms.Button()
        Me.Predef_SaveToXML_Button = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Pred_CopyFromSem_Button = New System.Windows.Forms.Button()
        Me.Pred_CopyFromSem_ComboBox = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Prefed_Load_Button = New System.Windows.Forms.Button()
        Me.Predef_TreeView = New System.Windows.Forms.TreeView()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Lights_TabPage = New System.Windows.Forms.TabPage()
        Me.Lights_BindingNavigator = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.Lights_BindingNavigatorAddNewItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.BindingNavigatorDeleteItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveFirstItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMovePreviousItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorPositionItem = New System.Windows.Forms.ToolStripTextBox()
        Me.BindingNavigatorSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorMoveNextItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveLastItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.Lights_BindingNavigatorMoveUpItem = New System.Windows.Forms.ToolStripButton()
        Me.Lights_BindingNavigatorMoveDownItem = New System.Windows.Forms.ToolStripButton()
        Me.Lights_Panel = New System.Windows.Forms.Panel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.LightType_ComboBox = New System.Windows.Forms.ComboBox()
        Me.Light_Color_Ctrl = New CydaRioWin.Util_ColorCtrl()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Light_Name_TextBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Lights_ListBox = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Signals_TabPage = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.SlowDownToSpeed_TextBox = New System.Windows.Forms.TextBox()
        Me.Speeds_BindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.SlowDownToSpeed_Label = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButton6 = New CydaRioWin.OurRadioButton()
        Me.RadioButton7 = New CydaRioWin.OurRadioButton()
        Me.RadioButton8 = New CydaRioWin.OurRadioButton()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.RadioButton9 = New CydaRioWin.OurRadioButton()
        Me.RadioButton10 = New CydaRioWin.OurRadioButton()
        Me.This_GroupBox = New System.Windows.Forms.GroupBox()
        Me.OurRadioButton1 = New CydaRioWin.OurRadioButton()
        Me.RadioButton4 = New CydaRioWin.OurRadioButton()
        Me.RadioButton3 = New CydaRioWin.OurRadioButton()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.RadioButton2 = New CydaRioWin.OurRadioButton()
        Me.This_Stop_RadioButton = New CydaRioWin.OurRadioButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Speeds_BindingNavigator = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.BindingNavigatorAddNewItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorCountItem1 = New System.Windows.Forms.ToolStripLabel()
        Me.BindingNavigatorDeleteItem1 = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveFirstItem1 = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMovePreviousItem1 = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorPositionItem1 = New System.Windows.Forms.ToolStripTextBox()
        Me.BindingNavigatorSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorMoveNextItem1 = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveLastItem1 = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Signals_BindingNavigatorMoveUpItem = New System.Windows.Forms.ToolStripButton()
        Me.Signals_BindingNavigatorMoveDownItem = New System.Windows.Forms.ToolStripButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Signals_ListBox = New System.Windows.Forms.ListBox()
        Me.Matrix_TabPage = New System.Windows.Forms.TabPage()
        Me.Matrix_DataGridView = New System.Windows.Forms.DataGridView()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.DCCBindings_TabPage = New System.Windows.Forms.TabPage()
        Me.RodzajDCC_ComboBox = New System.Windows.Forms.ComboBox()
        Me.RodzajeDCCItemBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label18 = New System.Windows.Forms.Label()
        CType(Me.Semaphore2_BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Lights_BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.Properties_TabPage.SuspendLayout()
        Me.Predefined_TabPage.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Lights_TabPage.SuspendLayout()
        CType(Me.Lights_BindingNavigator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Lights_BindingNavigator.SuspendLayout()
        Me.Lights_Panel.SuspendLayout()
        Me.Signals_TabPage.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.Speeds_BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.This_GroupBox.SuspendLayout()
        CType(Me.Speeds_BindingNavigator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Speeds_BindingNavigator.SuspendLayout()
        Me.Matrix_TabPage.SuspendLayout()
        CType(Me.Matrix_DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DCCBindings_TabPage.SuspendLayout()
        CType(Me.RodzajeDCCItemBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button_OK
        '
        resources.ApplyResources(Me.Button_OK, "Button_OK")
        Me.Button_OK.Name = "Button_OK"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TextBox_Nazwa
        '
        resources.ApplyResources(Me.TextBox_Nazwa, "TextBox_Nazwa")
        Me.TextBox_Nazwa.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.Semaphore2_BindingSource, "Name", True))
        Me.TextBox_Nazwa.Name = "TextBox_Nazwa"
        '
        'Semaphore2_BindingSource
        '
        Me.Semaphore2_BindingSource.DataSource = GetType(WelraTix.Semaphore2)
        '
        'TextBox_Klawisz
        '
        resources.ApplyResources(Me.TextBox_Klawisz, "TextBox_Klawisz")
        Me.TextBox_Klawisz.DataBindings.Add(New System.Windows.Forms.Binding("Key", Me.Semaphore2_BindingSource, "Key_Key", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TextBox_Klawisz.DataBindings.Add(New System.Windows.Forms.Binding("KeyModifiers", Me.Semaphore2_BindingSource, "Key_Modifiers", True))
        Me.TextBox_Klawisz.Key = 0
        Me.TextBox_Klawisz.KeyModifiers = 0
        Me.TextBox_Klawisz.Name = "TextBox_Klawisz"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Button_Polacz
        '
        resources.ApplyResources(Me.Button_Polacz, "Button_Polacz")
        Me.Button_Polacz.Name = "Button_Polacz"
        '
        'Panel
        '
        resources.ApplyResources(Me.Panel, "Panel")
        Me.Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel.Name = "Panel"
        '
        'ListBox_Wiezi
        '
        resources.ApplyResources(Me.ListBox_Wiezi, "ListBox_Wiezi")
        Me.ListBox_Wiezi.Name = "ListBox_Wiezi"
        '
        'Lights_BindingSource
        '
        Me.Lights_BindingSource.AllowNew = True
        Me.Lights_BindingSource.DataMember = "Lights"
        Me.Lights_BindingSource.DataSource = Me.Semaphore2_BindingSource
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Button_Pomoc
        '
        resources.ApplyResources(Me.Button_Pomoc, "Button_Pomoc")
        Me.Button_Pomoc.Name = "Button_Pomoc"
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.Properties_TabPage)
        Me.TabControl1.Controls.Add(Me.Predefined_TabPage)
        Me.TabControl1.Controls.Add(Me.Lights_TabPage)
        Me.TabControl1.Controls.Add(Me.Signals_TabPage)
        Me.TabControl1.Controls.Add(Me.Matrix_TabPage)
        Me.TabControl1.Controls.Add(Me.DCCBindings_TabPage)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'Properties_TabPage
        '
        resources.ApplyResources(Me.Properties_TabPage, "Properties_TabPage")
        Me.Properties_TabPage.Controls.Add(Me.LookVersion_CheckBox)
        Me.Properties_TabPage.Controls.Add(Me.TextBox_Klawisz)
        Me.Properties_TabPage.Controls.Add(Me.Label1)
        Me.Properties_TabPage.Controls.Add(Me.TextBox_Nazwa)
        Me.Properties_TabPage.Controls.Add(Me.Label6)
        Me.Properties_TabPage.Name = "Properties_TabPage"
        Me.Properties_TabPage.UseVisualStyleBackColor = True
        '
        'LookVersion_CheckBox
        '
        resources.ApplyResources(Me.LookVersion_CheckBox, "LookVersion_CheckBox")
        Me.LookVersion_CheckBox.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.Semaphore2_BindingSource, "LookVersionV2", True))
        Me.LookVersion_CheckBox.Name = "LookVersion_CheckBox"
        Me.LookVersion_CheckBox.UseVisualStyleBackColor = True
        '
        'Predefined_TabPage
        '
        resources.ApplyResources(Me.Predefined_TabPage, "Predefined_TabPage")
        Me.Predefined_TabPage.Controls.Add(Me.Panel4)
        Me.Predefined_TabPage.Controls.Add(Me.Panel3)
        Me.Predefined_TabPage.Controls.Add(Me.Panel2)
        Me.Predefined_TabPage.Name = "Predefined_TabPage"
        Me.Predefined_TabPage.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel4.Controls.Add(Me.Predef_LoadFromXML_Button)
        Me.Panel4.Controls.Add(Me.Predef_SaveToXML_Button)
        Me.Panel4.Controls.Add(Me.Label16)
        Me.Panel4.Name = "Panel4"
        '
        'Predef_LoadFromXML_Button
        '
        resources.ApplyResources(Me.Predef_LoadFromXML_Button, "Predef_LoadFromXML_Button")
        Me.Predef_LoadFromXML_Button.Name = "Predef_LoadFromXML_Button"
        Me.Predef_LoadFromXML_Button.UseVisualStyleBackColor = True
        '
        'Predef_SaveToXML_Button
        '
        resources.ApplyResources(Me.Predef_SaveToXML_Button, "Predef_SaveToXML_Button")
        Me.Predef_SaveToXML_Button.Name = "Predef_SaveToXML_Button"
        Me.Predef_SaveToXML_Button.UseVisualStyleBackColor = True
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'Panel3
        '
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.Pred_CopyFromSem_Button)
        Me.Panel3.Controls.Add(Me.Pred_CopyFromSem_ComboBox)
        Me.Panel3.Controls.Add(Me.Label15)
        Me.Panel3.Name = "Panel3"
        '
        'Pred_CopyFromSem_Button
        '
        resources.ApplyResources(Me.Pred_CopyFromSem_Button, "Pred_CopyFromSem_Button")
        Me.Pred_CopyFromSem_Button.Name = "Pred_CopyFromSem_Button"
        Me.Pred_CopyFromSem_Button.UseVisualStyleBackColor = True
        '
        'Pred_CopyFromSem_ComboBox
        '
        resources.ApplyResources(Me.Pred_CopyFromSem_ComboBox, "Pred_CopyFromSem_ComboBox")
        Me.Pred_CopyFromSem_ComboBox.FormattingEnabled = True
        Me.Pred_CopyFromSem_ComboBox.Name = "Pred_CopyFromSem_ComboBox"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.Prefed_Load_Button)
        Me.Panel2.Controls.Add(Me.Predef_TreeView)
        Me.Panel2.Controls.Add(Me.Label14)
        Me.Panel2.Name = "Panel2"
        '
        'Prefed_Load_Button
        '
        resources.ApplyResources(Me.Prefed_Load_Button, "Prefed_Load_Button")
        Me.Prefed_Load_Button.Name = "Prefed_Load_Button"
        Me.Prefed_Load_Button.UseVisualStyleBackColor = True
        '
        'Predef_TreeView
        '
        resources.ApplyResources(Me.Predef_TreeView, "Predef_TreeView")
        Me.Predef_TreeView.Name = "Predef_TreeView"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Lights_TabPage
        '
        resources.ApplyResources(Me.Lights_TabPage, "Lights_TabPage")
        Me.Lights_TabPage.Controls.Add(Me.Lights_BindingNavigator)
        Me.Lights_TabPage.Controls.Add(Me.Lights_Panel)
        Me.Lights_TabPage.Controls.Add(Me.Lights_ListBox)
        Me.Lights_TabPage.Controls.Add(Me.Label2)
        Me.Lights_TabPage.Name = "Lights_TabPage"
        Me.Lights_TabPage.UseVisualStyleBackColor = True
        '
        'Lights_BindingNavigator
        '
        resources.ApplyResources(Me.Lights_BindingNavigator, "Lights_BindingNavigator")
        Me.Lights_BindingNavigator.AddNewItem = Me.Lights_BindingNavigatorAddNewItem
        Me.Lights_BindingNavigator.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Lights_BindingNavigator.BindingSource = Me.Lights_BindingSource
        Me.Lights_BindingNavigator.CountItem = Me.BindingNavigatorCountItem
        Me.Lights_BindingNavigator.DeleteItem = Me.BindingNavigatorDeleteItem
        Me.Lights_BindingNavigator.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.Lights_BindingNavigatorAddNewItem, Me.BindingNavigatorDeleteItem, Me.ToolStripSeparator3, Me.Lights_BindingNavigatorMoveUpItem, Me.Lights_BindingNavigatorMoveDownItem})
        Me.Lights_BindingNavigator.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
        Me.Lights_BindingNavigator.MoveLastItem = Me.BindingNavigatorMoveLastItem
        Me.Lights_BindingNavigator.MoveNextItem = Me.BindingNavigatorMoveNextItem
        Me.Lights_BindingNavigator.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
        Me.Lights_BindingNavigator.Name = "Lights_BindingNavigator"
        Me.Lights_BindingNavigator.PositionItem = Me.BindingNavigatorPositionItem
        '
        'Lights_BindingNavigatorAddNewItem
        '
        resources.ApplyResources(Me.Lights_BindingNavigatorAddNewItem, "Lights_BindingNavigatorAddNewItem")
        Me.Lights_BindingNavigatorAddNewItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Lights_BindingNavigatorAddNewItem.Name = "Lights_BindingNavigatorAddNewItem"
        '
        'BindingNavigatorCountItem
        '
        resources.ApplyResources(Me.BindingNavigatorCountItem, "BindingNavigatorCountItem")
        Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        '
        'BindingNavigatorDeleteItem
        '
        resources.ApplyResources(Me.BindingNavigatorDeleteItem, "BindingNavigatorDeleteItem")
        Me.BindingNavigatorDeleteItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorDeleteItem.Name = "BindingNavigatorDeleteItem"
        '
        'BindingNavigatorMoveFirstItem
        '
        resources.ApplyResources(Me.BindingNavigatorMoveFirstItem, "BindingNavigatorMoveFirstItem")
        Me.BindingNavigatorMoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveFirstItem.Name = "BindingNavigatorMoveFirstItem"
        '
        'BindingNavigatorMovePreviousItem
        '
        resources.ApplyResources(Me.BindingNavigatorMovePreviousItem, "BindingNavigatorMovePreviousItem")
        Me.BindingNavigatorMovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMovePreviousItem.Name = "BindingNavigatorMovePreviousItem"
        '
        'BindingNavigatorSeparator
        '
        resources.ApplyResources(Me.BindingNavigatorSeparator, "BindingNavigatorSeparator")
        Me.BindingNavigatorSeparator.Name = "BindingNavigatorSeparator"
        '
        'BindingNavigatorPositionItem
        '
        resources.ApplyResources(Me.BindingNavigatorPositionItem, "BindingNavigatorPositionItem")
        Me.BindingNavigatorPositionItem.Name = "BindingNavigatorPositionItem"
        '
        'BindingNavigatorSeparator1
        '
        resources.ApplyResources(Me.BindingNavigatorSeparator1, "BindingNavigatorSeparator1")
        Me.BindingNavigatorSeparator1.Name = "BindingNavigatorSeparator1"
        '
        'BindingNavigatorMoveNextItem
        '
        resources.ApplyResources(Me.BindingNavigatorMoveNextItem, "BindingNavigatorMoveNextItem")
        Me.BindingNavigatorMoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveNextItem.Name = "BindingNavigatorMoveNextItem"
        '
        'BindingNavigatorMoveLastItem
        '
        resources.ApplyResources(Me.BindingNavigatorMoveLastItem, "BindingNavigatorMoveLastItem")
        Me.BindingNavigatorMoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveLastItem.Name = "BindingNavigatorMoveLastItem"
        '
        'BindingNavigatorSeparator2
        '
        resources.ApplyResources(Me.BindingNavigatorSeparator2, "BindingNavigatorSeparator2")
        Me.BindingNavigatorSeparator2.Name = "BindingNavigatorSeparator2"
        '
        'ToolStripSeparator3
        '
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'Lights_BindingNavigatorMoveUpItem
        '
        resources.ApplyResources(Me.Lights_BindingNavigatorMoveUpItem, "Lights_BindingNavigatorMoveUpItem")
        Me.Lights_BindingNavigatorMoveUpItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Lights_BindingNavigatorMoveUpItem.Image = My.Resources.BuilderDialog_moveup
        Me.Lights_BindingNavigatorMoveUpItem.Name = "Lights_BindingNavigatorMoveUpItem"
        '
        'Lights_BindingNavigatorMoveDownItem
        '
        resources.ApplyResources(Me.Lights_BindingNavigatorMoveDownItem, "Lights_BindingNavigatorMoveDownItem")
        Me.Lights_BindingNavigatorMoveDownItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Lights_BindingNavigatorMoveDownItem.Image = My.Resources.BuilderDialog_movedown
        Me.Lights_BindingNavigatorMoveDownItem.Name = "Lights_BindingNavigatorMoveDownItem"
        '
        'Lights_Panel
        '
        resources.ApplyResources(Me.Lights_Panel, "Lights_Panel")
        Me.Lights_Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lights_Panel.Controls.Add(Me.Label17)
        Me.Lights_Panel.Controls.Add(Me.LightType_ComboBox)
        Me.Lights_Panel.Controls.Add(Me.Light_Color_Ctrl)
        Me.Lights_Panel.Controls.Add(Me.Label7)
        Me.Lights_Panel.Controls.Add(Me.Light_Name_TextBox)
        Me.Lights_Panel.Controls.Add(Me.Label5)
        Me.Lights_Panel.Controls.Add(Me.Label4)
        Me.Lights_Panel.Name = "Lights_Panel"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'LightType_ComboBox
        '
        resources.ApplyResources(Me.LightType_ComboBox, "LightType_ComboBox")
        Me.LightType_ComboBox.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.Lights_BindingSource, "LightType2", True))
        Me.LightType_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LightType_ComboBox.Name = "LightType_ComboBox"
        '
        'Light_Color_Ctrl
        '
        resources.ApplyResources(Me.Light_Color_Ctrl, "Light_Color_Ctrl")
        Me.Light_Color_Ctrl.BackColor = System.Drawing.Color.Transparent
        Me.Light_Color_Ctrl.Color = System.Drawing.Color.Transparent
        Me.Light_Color_Ctrl.DataBindings.Add(New System.Windows.Forms.Binding("Color", Me.Lights_BindingSource, "Color", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Light_Color_Ctrl.Name = "Light_Color_Ctrl"
        Me.Light_Color_Ctrl.UseVisualStyleBackColor = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Light_Name_TextBox
        '
        resources.ApplyResources(Me.Light_Name_TextBox, "Light_Name_TextBox")
        Me.Light_Name_TextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.Lights_BindingSource, "Name", True))
        Me.Light_Name_TextBox.Name = "Light_Name_TextBox"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Lights_ListBox
        '
        resources.ApplyResources(Me.Lights_ListBox, "Lights_ListBox")
        Me.Lights_ListBox.DataSource = Me.Lights_BindingSource
        Me.Lights_ListBox.DisplayMember = "Name"
        Me.Lights_ListBox.FormattingEnabled = True
        Me.Lights_ListBox.Name = "Lights_ListBox"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Signals_TabPage
        '
        resources.ApplyResources(Me.Signals_TabPage, "Signals_TabPage")
        Me.Signals_TabPage.Controls.Add(Me.Panel1)
        Me.Signals_TabPage.Controls.Add(Me.Speeds_BindingNavigator)
        Me.Signals_TabPage.Controls.Add(Me.Label8)
        Me.Signals_TabPage.Controls.Add(Me.Signals_ListBox)
        Me.Signals_TabPage.Name = "Signals_TabPage"
        Me.Signals_TabPage.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label13)
        Me.Panel1.Controls.Add(Me.SlowDownToSpeed_TextBox)
        Me.Panel1.Controls.Add(Me.SlowDownToSpeed_Label)
        Me.Panel1.Controls.Add(Me.NumericUpDown1)
        Me.Panel1.Controls.Add(Me.TextBox3)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.This_GroupBox)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Name = "Panel1"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'SlowDownToSpeed_TextBox
        '
        resources.ApplyResources(Me.SlowDownToSpeed_TextBox, "SlowDownToSpeed_TextBox")
        Me.SlowDownToSpeed_TextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.Speeds_BindingSource, "SlowDownToSpeed", True))
        Me.SlowDownToSpeed_TextBox.Name = "SlowDownToSpeed_TextBox"
        '
        'Speeds_BindingSource
        '
        Me.Speeds_BindingSource.AllowNew = True
        Me.Speeds_BindingSource.DataMember = "Signals"
        Me.Speeds_BindingSource.DataSource = Me.Semaphore2_BindingSource
        '
        'SlowDownToSpeed_Label
        '
        resources.ApplyResources(Me.SlowDownToSpeed_Label, "SlowDownToSpeed_Label")
        Me.SlowDownToSpeed_Label.Name = "SlowDownToSpeed_Label"
        '
        'NumericUpDown1
        '
        resources.ApplyResources(Me.NumericUpDown1, "NumericUpDown1")
        Me.NumericUpDown1.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.Speeds_BindingSource, "BlinkingHz", True))
        Me.NumericUpDown1.DecimalPlaces = 2
        Me.NumericUpDown1.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        '
        'TextBox3
        '
        resources.ApplyResources(Me.TextBox3, "TextBox3")
        Me.TextBox3.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.Speeds_BindingSource, "Name", True))
        Me.TextBox3.Name = "TextBox3"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.RadioButton6)
        Me.GroupBox2.Controls.Add(Me.RadioButton7)
        Me.GroupBox2.Controls.Add(Me.RadioButton8)
        Me.GroupBox2.Controls.Add(Me.TextBox2)
        Me.GroupBox2.Controls.Add(Me.RadioButton9)
        Me.GroupBox2.Controls.Add(Me.RadioButton10)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'RadioButton6
        '
        resources.ApplyResources(Me.RadioButton6, "RadioButton6")
        Me.RadioButton6.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.Speeds_BindingSource, "NextSignalType_IsDoesntMatter", True))
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.TabStop = True
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'RadioButton7
        '
        resources.ApplyResources(Me.RadioButton7, "RadioButton7")
        Me.RadioButton7.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.Speeds_BindingSource, "NextSignalType_IsShunting", True))
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.TabStop = True
        Me.RadioButton7.UseVisualStyleBackColor = True
        '
        'RadioButton8
        '
        resources.ApplyResources(Me.RadioButton8, "RadioButton8")
        Me.RadioButton8.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.Speeds_BindingSource, "NextSignalType_IsNoSpeedLimit", True))
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.TabStop = True
        Me.RadioButton8.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        resources.ApplyResources(Me.TextBox2, "TextBox2")
        Me.TextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.Speeds_BindingSource, "NextSignalSpeedLimit", True))
        Me.TextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Enabled", Me.Speeds_BindingSource, "NextSignalType_IsSpeedLimit", True))
        Me.TextBox2.Name = "TextBox2"
        '
        'RadioButton9
        '
        resources.ApplyResources(Me.RadioButton9, "RadioButton9")
        Me.RadioButton9.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.Speeds_BindingSource, "NextSignalType_IsSpeedLimit", True))
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.TabStop = True
        Me.RadioButton9.UseVisualStyleBackColor = True
        '
        'RadioButton10
        '
        resources.ApplyResources(Me.RadioButton10, "RadioButton10")
        Me.RadioButton10.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.Speeds_BindingSource, "NextSignalType_IsSignalStop", True))
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.TabStop = True
        Me.RadioButton10.UseVisualStyleBackColor = True
        '
        'This_GroupBox
        '
        resources.ApplyResources(Me.This_GroupBox, "This_GroupBox")
        Me.This_GroupBox.Controls.Add(Me.OurRadioButton1)
        Me.This_GroupBox.Controls.Add(Me.RadioButton4)
        Me.This_GroupBox.Controls.Add(Me.RadioButton3)
        Me.This_GroupBox.Controls.Add(Me.TextBox1)
        Me.This_GroupBox.Controls.Add(Me.RadioButton2)
        Me.This_GroupBox.Controls.Add(Me.This_Stop_RadioButton)
        Me.This_GroupBox.Name = "This_GroupBox"
        Me.This_GroupBox.TabStop = False
        '
        'OurRadioButton1
        '
        resources.ApplyResources(Me.OurRadioButton1, "OurRadioButton1")
        Me.OurRadioButton1.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.Speeds_BindingSource, "ThisSignalType_IsSubstitute", True))
        Me.OurRadioButton1.Name = "OurRadioButton1"
        Me.OurRadioButton1.TabStop = True
        Me.OurRadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        resources.ApplyResources(Me.RadioButton4, "RadioButton4")
        Me.RadioButton4.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.Speeds_BindingSource, "ThisSignalType_IsShunting", True))
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        resources.ApplyResources(Me.RadioButton3, "RadioButton3")
        Me.RadioButton3.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.Speeds_BindingSource, "ThisSignalType_IsNoSpeedLimit", True))
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.Speeds_BindingSource, "ThisSignalSpeedLimit", True))
        Me.TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Enabled", Me.Speeds_BindingSource, "ThisSignalType_IsSpeedLimit", True))
        Me.TextBox1.Name = "TextBox1"
        '
        'RadioButton2
        '
        resources.ApplyResources(Me.RadioButton2, "RadioButton2")
        Me.RadioButton2.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.Speeds_BindingSource, "ThisSignalType_IsSpeedLimit", True))
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'This_Stop_RadioButton
        '
        resources.ApplyResources(Me.This_Stop_RadioButton, "This_Stop_RadioButton")
        Me.This_Stop_RadioButton.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.Speeds_BindingSource, "ThisSignalType_IsSignalStop", True))
        Me.This_Stop_RadioButton.Name = "This_Stop_RadioButton"
        Me.This_Stop_RadioButton.TabStop = True
        Me.This_Stop_RadioButton.UseVisualStyleBackColor = True
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Speeds_BindingNavigator
        '
        resources.ApplyResources(Me.Speeds_BindingNavigator, "Speeds_BindingNavigator")
        Me.Speeds_BindingNavigator.AddNewItem = Me.BindingNavigatorAddNewItem
        Me.Speeds_BindingNavigator.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Speeds_BindingNavigator.BindingSource = Me.Speeds_BindingSource
        Me.Speeds_BindingNavigator.CountItem = Me.BindingNavigatorCountItem1
        Me.Speeds_BindingNavigator.DeleteItem = Me.BindingNavigatorDeleteItem1
        Me.Speeds_BindingNavigator.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BindingNavigatorMoveFirstItem1, Me.BindingNavigatorMovePreviousItem1, Me.BindingNavigatorSeparator3, Me.BindingNavigatorPositionItem1, Me.BindingNavigatorCountItem1, Me.BindingNavigatorSeparator4, Me.BindingNavigatorMoveNextItem1, Me.BindingNavigatorMoveLastItem1, Me.BindingNavigatorSeparator5, Me.BindingNavigatorAddNewItem, Me.BindingNavigatorDeleteItem1, Me.ToolStripSeparator1, Me.Signals_BindingNavigatorMoveUpItem, Me.Signals_BindingNavigatorMoveDownItem})
        Me.Speeds_BindingNavigator.MoveFirstItem = Me.BindingNavigatorMoveFirstItem1
        Me.Speeds_BindingNavigator.MoveLastItem = Me.BindingNavigatorMoveLastItem1
        Me.Speeds_BindingNavigator.MoveNextItem = Me.BindingNavigatorMoveNextItem1
        Me.Speeds_BindingNavigator.MovePreviousItem = Me.BindingNavigatorMovePreviousItem1
        Me.Speeds_BindingNavigator.Name = "Speeds_BindingNavigator"
        Me.Speeds_BindingNavigator.PositionItem = Me.BindingNavigatorPositionItem1
        '
        'BindingNavigatorAddNewItem
        '
        resources.ApplyResources(Me.BindingNavigatorAddNewItem, "BindingNavigatorAddNewItem")
        Me.BindingNavigatorAddNewItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorAddNewItem.Name = "BindingNavigatorAddNewItem"
        '
        'BindingNavigatorCountItem1
        '
        resources.ApplyResources(Me.BindingNavigatorCountItem1, "BindingNavigatorCountItem1")
        Me.BindingNavigatorCountItem1.Name = "BindingNavigatorCountItem1"
        '
        'BindingNavigatorDeleteItem1
        '
        resources.ApplyResources(Me.BindingNavigatorDeleteItem1, "BindingNavigatorDeleteItem1")
        Me.BindingNavigatorDeleteItem1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorDeleteItem1.Name = "BindingNavigatorDeleteItem1"
        '
        'BindingNavigatorMoveFirstItem1
        '
        resources.ApplyResources(Me.BindingNavigatorMoveFirstItem1, "BindingNavigatorMoveFirstItem1")
        Me.BindingNavigatorMoveFirstItem1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveFirstItem1.Name = "BindingNavigatorMoveFirstItem1"
        '
        'BindingNavigatorMovePreviousItem1
        '
        resources.ApplyResources(Me.BindingNavigatorMovePreviousItem1, "BindingNavigatorMovePreviousItem1")
        Me.BindingNavigatorMovePreviousItem1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMovePreviousItem1.Name = "BindingNavigatorMovePreviousItem1"
        '
        'BindingNavigatorSeparator3
        '
        resources.ApplyResources(Me.BindingNavigatorSeparator3, "BindingNavigatorSeparator3")
        Me.BindingNavigatorSeparator3.Name = "BindingNavigatorSeparator3"
        '
        'BindingNavigatorPositionItem1
        '
        resources.ApplyResources(Me.BindingNavigatorPositionItem1, "BindingNavigatorPositionItem1")
        Me.BindingNavigatorPositionItem1.Name = "BindingNavigatorPositionItem1"
        '
        'BindingNavigatorSeparator4
        '
        resources.ApplyResources(Me.BindingNavigatorSeparator4, "BindingNavigatorSeparator4")
        Me.BindingNavigatorSeparator4.Name = "BindingNavigatorSeparator4"
        '
        'BindingNavigatorMoveNextItem1
        '
        resources.ApplyResources(Me.BindingNavigatorMoveNextItem1, "BindingNavigatorMoveNextItem1")
        Me.BindingNavigatorMoveNextItem1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveNextItem1.Name = "BindingNavigatorMoveNextItem1"
        '
        'BindingNavigatorMoveLastItem1
        '
        resources.ApplyResources(Me.BindingNavigatorMoveLastItem1, "BindingNavigatorMoveLastItem1")
        Me.BindingNavigatorMoveLastItem1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveLastItem1.Name = "BindingNavigatorMoveLastItem1"
        '
        'BindingNavigatorSeparator5
        '
        resources.ApplyResources(Me.BindingNavigatorSeparator5, "BindingNavigatorSeparator5")
        Me.BindingNavigatorSeparator5.Name = "BindingNavigatorSeparator5"
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'Signals_BindingNavigatorMoveUpItem
        '
        resources.ApplyResources(Me.Signals_BindingNavigatorMoveUpItem, "Signals_BindingNavigatorMoveUpItem")
        Me.Signals_BindingNavigatorMoveUpItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Signals_BindingNavigatorMoveUpItem.Image = My.Resources.BuilderDialog_moveup
        Me.Signals_BindingNavigatorMoveUpItem.Name = "Signals_BindingNavigatorMoveUpItem"
        '
        'Signals_BindingNavigatorMoveDownItem
        '
        resources.ApplyResources(Me.Signals_BindingNavigatorMoveDownItem, "Signals_BindingNavigatorMoveDownItem")
        Me.Signals_BindingNavigatorMoveDownItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Signals_BindingNavigatorMoveDownItem.Image = My.Resources.BuilderDialog_movedown
        Me.Signals_BindingNavigatorMoveDownItem.Name = "Signals_BindingNavigatorMoveDownItem"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Signals_ListBox
        '
        resources.ApplyResources(Me.Signals_ListBox, "Signals_ListBox")
        Me.Signals_ListBox.DataSource = Me.Speeds_BindingSource
        Me.Signals_ListBox.DisplayMember = "FullName"
        Me.Signals_ListBox.FormattingEnabled = True
        Me.Signals_ListBox.Name = "Signals_ListBox"
        '
        'Matrix_TabPage
        '
        resources.ApplyResources(Me.Matrix_TabPage, "Matrix_TabPage")
        Me.Matrix_TabPage.Controls.Add(Me.Matrix_DataGridView)
        Me.Matrix_TabPage.Controls.Add(Me.Label10)
        Me.Matrix_TabPage.Name = "Matrix_TabPage"
        Me.Matrix_TabPage.UseVisualStyleBackColor = True
        '
        'Matrix_DataGridView
        '
        resources.ApplyResources(Me.Matrix_DataGridView, "Matrix_DataGridView")
        Me.Matrix_DataGridView.AllowUserToAddRows = False
        Me.Matrix_DataGridView.AllowUserToDeleteRows = False
        Me.Matrix_DataGridView.AllowUserToOrderColumns = True
        Me.Matrix_DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Matrix_DataGridView.Name = "Matrix_DataGridView"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'DCCBindings_TabPage
        '
        resources.ApplyResources(Me.DCCBindings_TabPage, "DCCBindings_TabPage")
        Me.DCCBindings_TabPage.Controls.Add(Me.RodzajDCC_ComboBox)
        Me.DCCBindings_TabPage.Controls.Add(Me.Label18)
        Me.DCCBindings_TabPage.Controls.Add(Me.Label3)
        Me.DCCBindings_TabPage.Controls.Add(Me.ListBox_Wiezi)
        Me.DCCBindings_TabPage.Controls.Add(Me.Button_Polacz)
        Me.DCCBindings_TabPage.Controls.Add(Me.Panel)
        Me.DCCBindings_TabPage.Name = "DCCBindings_TabPage"
        Me.DCCBindings_TabPage.UseVisualStyleBackColor = True
        '
        'RodzajDCC_ComboBox
        '
        resources.ApplyResources(Me.RodzajDCC_ComboBox, "RodzajDCC_ComboBox")
        Me.RodzajDCC_ComboBox.DataSource = Me.RodzajeDCCItemBindingSource
        Me.RodzajDCC_ComboBox.DisplayMember = "Nazwa"
        Me.RodzajDCC_ComboBox.FormattingEnabled = True
        Me.RodzajDCC_ComboBox.Name = "RodzajDCC_ComboBox"
        Me.RodzajDCC_ComboBox.ValueMember = "Rodzaj"
        '
        'RodzajeDCCItemBindingSource
        '
        Me.RodzajeDCCItemBindingSource.DataSource = GetType(WelraTix.Semaphore2.RodzajeDCC_Item)
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'Plansza_fSemafor2
        '
        Me.AcceptButton = Me.Button_OK
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button_Pomoc)
        Me.Controls.Add(Me.Button_OK)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Plansza_fSemafor2"
        Me.ShowInTaskbar = False
        CType(Me.Semaphore2_BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Lights_BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.Properties_TabPage.ResumeLayout(False)
        Me.Properties_TabPage.PerformLayout()
        Me.Predefined_TabPage.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Lights_TabPage.ResumeLayout(False)
        Me.Lights_TabPage.PerformLayout()
        CType(Me.Lights_BindingNavigator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Lights_BindingNavigator.ResumeLayout(False)
        Me.Lights_BindingNavigator.PerformLayout()
        Me.Lights_Panel.ResumeLayout(False)
        Me.Lights_Panel.PerformLayout()
        Me.Signals_TabPage.ResumeLayout(False)
        Me.Signals_TabPage.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.Speeds_BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.This_GroupBox.ResumeLayout(False)
        Me.This_GroupBox.PerformLayout()
        CType(Me.Speeds_BindingNavigator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Speeds_BindingNavigator.ResumeLayout(False)
        Me.Speeds_BindingNavigator.PerformLayout()
        Me.Matrix_TabPage.ResumeLayout(False)
        Me.Matrix_TabPage.PerformLayout()
        CType(Me.Matrix_DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DCCBindings_TabPage.ResumeLayout(False)
        Me.DCCBindings_TabPage.PerformLayout()
        CType(Me.RodzajeDCCItemBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Private WithEvents TextBox_Klawisz As CydaRioWin.Util_KeyCtrl
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button_Polacz As System.Windows.Forms.Button
    Friend WithEvents ListBox_Wiezi As System.Windows.Forms.ListBox
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents Button_Pomoc As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Properties_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents DCCBindings_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents Lights_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Semaphore2_BindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents Lights_ListBox As System.Windows.Forms.ListBox
    Friend WithEvents Lights_Panel As System.Windows.Forms.Panel
    Friend WithEvents Light_Color_Ctrl As CydaRioWin.Util_ColorCtrl
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Light_Name_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Lights_BindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Lights_BindingNavigator As System.Windows.Forms.BindingNavigator
    Friend WithEvents Lights_BindingNavigatorAddNewItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorCountItem As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BindingNavigatorDeleteItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveFirstItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMovePreviousItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorPositionItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents BindingNavigatorSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveNextItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveLastItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Lights_BindingNavigatorMoveUpItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents Lights_BindingNavigatorMoveDownItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents Signals_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents Speeds_BindingNavigator As System.Windows.Forms.BindingNavigator
    Friend WithEvents BindingNavigatorAddNewItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorCountItem1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BindingNavigatorDeleteItem1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveFirstItem1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMovePreviousItem1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorPositionItem1 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents BindingNavigatorSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveNextItem1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveLastItem1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Signals_ListBox As System.Windows.Forms.ListBox
    Friend WithEvents Speeds_BindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Signals_BindingNavigatorMoveUpItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents Signals_BindingNavigatorMoveDownItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents This_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton4 As CydaRioWin.OurRadioButton
    Friend WithEvents RadioButton3 As CydaRioWin.OurRadioButton
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton2 As CydaRioWin.OurRadioButton
    Friend WithEvents This_Stop_RadioButton As CydaRioWin.OurRadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton6 As CydaRioWin.OurRadioButton
    Friend WithEvents RadioButton7 As CydaRioWin.OurRadioButton
    Friend WithEvents RadioButton8 As CydaRioWin.OurRadioButton
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton9 As CydaRioWin.OurRadioButton
    Friend WithEvents RadioButton10 As CydaRioWin.OurRadioButton
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Matrix_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Matrix_DataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Predefined_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Predef_LoadFromXML_Button As System.Windows.Forms.Button
    Friend WithEvents Predef_SaveToXML_Button As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Pred_CopyFromSem_Button As System.Windows.Forms.Button
    Friend WithEvents Pred_CopyFromSem_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Prefed_Load_Button As System.Windows.Forms.Button
    Friend WithEvents Predef_TreeView As System.Windows.Forms.TreeView
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents SlowDownToSpeed_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents SlowDownToSpeed_Label As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents LightType_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents RodzajDCC_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents RodzajeDCCItemBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents OurRadioButton1 As CydaRioWin.OurRadioButton
    Friend WithEvents LookVersion_CheckBox As System.Windows.Forms.CheckBox
End Class
