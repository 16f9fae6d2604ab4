<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Globals_Form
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Globals_Form))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Globals_ListBox = New System.Windows.Forms.ListBox
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Value_TextBox = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.VariableType_GroupBox = New System.Windows.Forms.GroupBox
        Me.TypeTimeSpan_RadioButton = New System.Windows.Forms.RadioButton
        Me.TypeBoolean_RadioButton = New System.Windows.Forms.RadioButton
        Me.TypeDouble_RadioButton = New System.Windows.Forms.RadioButton
        Me.TypeLong_RadioButton = New System.Windows.Forms.RadioButton
        Me.TypeString_RadioButton = New System.Windows.Forms.RadioButton
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Add_Button = New System.Windows.Forms.Button
        Me.Delete_Button = New System.Windows.Forms.Button
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.VariableType_GroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'OK_Button
        '
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.Name = "OK_Button"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Globals_ListBox
        '
        resources.ApplyResources(Me.Globals_ListBox, "Globals_ListBox")
        Me.Globals_ListBox.DataSource = Me.BindingSource1
        Me.Globals_ListBox.FormattingEnabled = True
        Me.Globals_ListBox.Name = "Globals_ListBox"
        '
        'BindingSource1
        '
        Me.BindingSource1.DataSource = GetType(WelraTix.WFGlobalVariable_List)
        ' No Sort = "Name": the list does not sort (a BindingList), and Mono's BindingSource throws on it.
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Value_TextBox)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.VariableType_GroupBox)
        Me.Panel1.Controls.Add(Me.TextBox1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Name = "Panel1"
        '
        'Value_TextBox
        '
        resources.ApplyResources(Me.Value_TextBox, "Value_TextBox")
        Me.Value_TextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource1, "ValueToString", True))
        Me.Value_TextBox.Name = "Value_TextBox"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'VariableType_GroupBox
        '
        resources.ApplyResources(Me.VariableType_GroupBox, "VariableType_GroupBox")
        Me.VariableType_GroupBox.Controls.Add(Me.TypeTimeSpan_RadioButton)
        Me.VariableType_GroupBox.Controls.Add(Me.TypeBoolean_RadioButton)
        Me.VariableType_GroupBox.Controls.Add(Me.TypeDouble_RadioButton)
        Me.VariableType_GroupBox.Controls.Add(Me.TypeLong_RadioButton)
        Me.VariableType_GroupBox.Controls.Add(Me.TypeString_RadioButton)
        Me.VariableType_GroupBox.Name = "VariableType_GroupBox"
        Me.VariableType_GroupBox.TabStop = False
        '
        'TypeTimeSpan_RadioButton
        '
        resources.ApplyResources(Me.TypeTimeSpan_RadioButton, "TypeTimeSpan_RadioButton")
        Me.TypeTimeSpan_RadioButton.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.BindingSource1, "IsTimeSpan", True))
        Me.TypeTimeSpan_RadioButton.Name = "TypeTimeSpan_RadioButton"
        Me.TypeTimeSpan_RadioButton.TabStop = True
        Me.TypeTimeSpan_RadioButton.UseVisualStyleBackColor = True
        '
        'TypeBoolean_RadioButton
        '
        resources.ApplyResources(Me.TypeBoolean_RadioButton, "TypeBoolean_RadioButton")
        Me.TypeBoolean_RadioButton.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.BindingSource1, "IsBoolean", True))
        Me.TypeBoolean_RadioButton.Name = "TypeBoolean_RadioButton"
        Me.TypeBoolean_RadioButton.TabStop = True
        Me.TypeBoolean_RadioButton.UseVisualStyleBackColor = True
        '
        'TypeDouble_RadioButton
        '
        resources.ApplyResources(Me.TypeDouble_RadioButton, "TypeDouble_RadioButton")
        Me.TypeDouble_RadioButton.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.BindingSource1, "IsDouble", True))
        Me.TypeDouble_RadioButton.Name = "TypeDouble_RadioButton"
        Me.TypeDouble_RadioButton.TabStop = True
        Me.TypeDouble_RadioButton.UseVisualStyleBackColor = True
        '
        'TypeLong_RadioButton
        '
        resources.ApplyResources(Me.TypeLong_RadioButton, "TypeLong_RadioButton")
        Me.TypeLong_RadioButton.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.BindingSource1, "IsInteger", True))
        Me.TypeLong_RadioButton.Name = "TypeLong_RadioButton"
        Me.TypeLong_RadioButton.TabStop = True
        Me.TypeLong_RadioButton.UseVisualStyleBackColor = True
        '
        'TypeString_RadioButton
        '
        resources.ApplyResources(Me.TypeString_RadioButton, "TypeString_RadioButton")
        Me.TypeString_RadioButton.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.BindingSource1, "IsString", True))
        Me.TypeString_RadioButton.Name = "TypeString_RadioButton"
        Me.TypeString_RadioButton.TabStop = True
        Me.TypeString_RadioButton.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource1, "Name", True))
        Me.TextBox1.Name = "TextBox1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Add_Button
        '
        resources.ApplyResources(Me.Add_Button, "Add_Button")
        Me.Add_Button.Name = "Add_Button"
        Me.Add_Button.UseVisualStyleBackColor = True
        '
        'Delete_Button
        '
        resources.ApplyResources(Me.Delete_Button, "Delete_Button")
        Me.Delete_Button.Name = "Delete_Button"
        Me.Delete_Button.UseVisualStyleBackColor = True
        '
        'Globals_Form
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Delete_Button)
        Me.Controls.Add(Me.Add_Button)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Globals_ListBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Globals_Form"
        Me.ShowInTaskbar = False
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.VariableType_GroupBox.ResumeLayout(False)
        Me.VariableType_GroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Globals_ListBox As System.Windows.Forms.ListBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents VariableType_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TypeString_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TypeLong_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TypeDouble_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TypeBoolean_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Value_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents Add_Button As System.Windows.Forms.Button
    Friend WithEvents Delete_Button As System.Windows.Forms.Button
    Friend WithEvents TypeTimeSpan_RadioButton As System.Windows.Forms.RadioButton
End Class
