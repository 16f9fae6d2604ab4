<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_CVSet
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_CVSet))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TextBox_CV_Name = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.myButton_ValueDesc = New System.Windows.Forms.Button
        Me.myButton_MoveDown = New System.Windows.Forms.Button
        Me.myButton_MoveUp = New System.Windows.Forms.Button
        Me.myButton_Delete = New System.Windows.Forms.Button
        Me.myButton_NewCV = New System.Windows.Forms.Button
        Me.myButton_NewGroup = New System.Windows.Forms.Button
        Me.CheckBox_CV_Rozwin = New System.Windows.Forms.CheckBox
        Me.TextBox_CV_Decr = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.NumericUpDown_CV_Number = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.TreeView = New SolvaVan.Ctl_CVSet_CVTree()
        Me.Label5 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.NumericUpDown_CVSet_Version = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBox_CVSet_Author = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox_CVSet_Desc = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox_CVSet_Name = New System.Windows.Forms.TextBox
        Me.myButton_Cancel = New System.Windows.Forms.Button
        Me.myButton_OK = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.NumericUpDown_CV_Number, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.NumericUpDown_CVSet_Version, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.AccessibleDescription = Nothing
        Me.TabControl1.AccessibleName = Nothing
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.BackgroundImage = Nothing
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Font = Nothing
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AccessibleDescription = Nothing
        Me.TabPage1.AccessibleName = Nothing
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.BackgroundImage = Nothing
        Me.TabPage1.Controls.Add(Me.TextBox_CV_Name)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.myButton_ValueDesc)
        Me.TabPage1.Controls.Add(Me.myButton_MoveDown)
        Me.TabPage1.Controls.Add(Me.myButton_MoveUp)
        Me.TabPage1.Controls.Add(Me.myButton_Delete)
        Me.TabPage1.Controls.Add(Me.myButton_NewCV)
        Me.TabPage1.Controls.Add(Me.myButton_NewGroup)
        Me.TabPage1.Controls.Add(Me.CheckBox_CV_Rozwin)
        Me.TabPage1.Controls.Add(Me.TextBox_CV_Decr)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.NumericUpDown_CV_Number)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.TreeView)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Font = Nothing
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TextBox_CV_Name
        '
        Me.TextBox_CV_Name.AccessibleDescription = Nothing
        Me.TextBox_CV_Name.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox_CV_Name, "TextBox_CV_Name")
        Me.TextBox_CV_Name.BackgroundImage = Nothing
        Me.TextBox_CV_Name.Font = Nothing
        Me.TextBox_CV_Name.Name = "TextBox_CV_Name"
        '
        'Label8
        '
        Me.Label8.AccessibleDescription = Nothing
        Me.Label8.AccessibleName = Nothing
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Font = Nothing
        Me.Label8.Name = "Label8"
        '
        'myButton_ValueDesc
        '
        Me.myButton_ValueDesc.AccessibleDescription = Nothing
        Me.myButton_ValueDesc.AccessibleName = Nothing
        resources.ApplyResources(Me.myButton_ValueDesc, "myButton_ValueDesc")
        Me.myButton_ValueDesc.BackgroundImage = Nothing
        Me.myButton_ValueDesc.Font = Nothing
        Me.myButton_ValueDesc.Name = "myButton_ValueDesc"
        Me.myButton_ValueDesc.UseVisualStyleBackColor = True
        '
        'myButton_MoveDown
        '
        Me.myButton_MoveDown.AccessibleDescription = Nothing
        Me.myButton_MoveDown.AccessibleName = Nothing
        resources.ApplyResources(Me.myButton_MoveDown, "myButton_MoveDown")
        Me.myButton_MoveDown.BackgroundImage = Nothing
        Me.myButton_MoveDown.Font = Nothing
        Me.myButton_MoveDown.Name = "myButton_MoveDown"
        Me.myButton_MoveDown.UseVisualStyleBackColor = True
        '
        'myButton_MoveUp
        '
        Me.myButton_MoveUp.AccessibleDescription = Nothing
        Me.myButton_MoveUp.AccessibleName = Nothing
        resources.ApplyResources(Me.myButton_MoveUp, "myButton_MoveUp")
        Me.myButton_MoveUp.BackgroundImage = Nothing
        Me.myButton_MoveUp.Font = Nothing
        Me.myButton_MoveUp.Name = "myButton_MoveUp"
        Me.myButton_MoveUp.UseVisualStyleBackColor = True
        '
        'myButton_Delete
        '
        Me.myButton_Delete.AccessibleDescription = Nothing
        Me.myButton_Delete.AccessibleName = Nothing
        resources.ApplyResources(Me.myButton_Delete, "myButton_Delete")
        Me.myButton_Delete.BackgroundImage = Nothing
        Me.myButton_Delete.Font = Nothing
        Me.myButton_Delete.Name = "myButton_Delete"
        Me.myButton_Delete.UseVisualStyleBackColor = True
        '
        'myButton_NewCV
        '
        Me.myButton_NewCV.AccessibleDescription = Nothing
        Me.myButton_NewCV.AccessibleName = Nothing
        resources.ApplyResources(Me.myButton_NewCV, "myButton_NewCV")
        Me.myButton_NewCV.BackgroundImage = Nothing
        Me.myButton_NewCV.Font = Nothing
        Me.myButton_NewCV.Name = "myButton_NewCV"
        Me.myButton_NewCV.UseVisualStyleBackColor = True
        '
        'myButton_NewGroup
        '
        Me.myButton_NewGroup.AccessibleDescription = Nothing
        Me.myButton_NewGroup.AccessibleName = Nothing
        resources.ApplyResources(Me.myButton_NewGroup, "myButton_NewGroup")
        Me.myButton_NewGroup.BackgroundImage = Nothing
        Me.myButton_NewGroup.Font = Nothing
        Me.myButton_NewGroup.Name = "myButton_NewGroup"
        Me.myButton_NewGroup.UseVisualStyleBackColor = True
        '
        'CheckBox_CV_Rozwin
        '
        Me.CheckBox_CV_Rozwin.AccessibleDescription = Nothing
        Me.CheckBox_CV_Rozwin.AccessibleName = Nothing
        resources.ApplyResources(Me.CheckBox_CV_Rozwin, "CheckBox_CV_Rozwin")
        Me.CheckBox_CV_Rozwin.BackgroundImage = Nothing
        Me.CheckBox_CV_Rozwin.Font = Nothing
        Me.CheckBox_CV_Rozwin.Name = "CheckBox_CV_Rozwin"
        Me.CheckBox_CV_Rozwin.UseVisualStyleBackColor = True
        '
        'TextBox_CV_Decr
        '
        Me.TextBox_CV_Decr.AcceptsReturn = True
        Me.TextBox_CV_Decr.AccessibleDescription = Nothing
        Me.TextBox_CV_Decr.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox_CV_Decr, "TextBox_CV_Decr")
        Me.TextBox_CV_Decr.BackgroundImage = Nothing
        Me.TextBox_CV_Decr.Font = Nothing
        Me.TextBox_CV_Decr.Name = "TextBox_CV_Decr"
        '
        'Label7
        '
        Me.Label7.AccessibleDescription = Nothing
        Me.Label7.AccessibleName = Nothing
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Font = Nothing
        Me.Label7.Name = "Label7"
        '
        'NumericUpDown_CV_Number
        '
        Me.NumericUpDown_CV_Number.AccessibleDescription = Nothing
        Me.NumericUpDown_CV_Number.AccessibleName = Nothing
        resources.ApplyResources(Me.NumericUpDown_CV_Number, "NumericUpDown_CV_Number")
        Me.NumericUpDown_CV_Number.Font = Nothing
        Me.NumericUpDown_CV_Number.Maximum = New Decimal(New Integer() {1024, 0, 0, 0})
        Me.NumericUpDown_CV_Number.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_CV_Number.Name = "NumericUpDown_CV_Number"
        Me.NumericUpDown_CV_Number.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AccessibleDescription = Nothing
        Me.Label6.AccessibleName = Nothing
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Font = Nothing
        Me.Label6.Name = "Label6"
        '
        'TreeView
        '
        Me.TreeView.AccessibleDescription = Nothing
        Me.TreeView.AccessibleName = Nothing
        resources.ApplyResources(Me.TreeView, "TreeView")
        Me.TreeView.BackgroundImage = Nothing
        Me.TreeView.Font = Nothing
        Me.TreeView.HideSelection = False
        Me.TreeView.mySelectedCV = Nothing
        Me.TreeView.mySelectedGroup = Nothing
        Me.TreeView.Name = "TreeView"
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = Nothing
        Me.Label5.AccessibleName = Nothing
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Font = Nothing
        Me.Label5.Name = "Label5"
        '
        'TabPage2
        '
        Me.TabPage2.AccessibleDescription = Nothing
        Me.TabPage2.AccessibleName = Nothing
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.BackgroundImage = Nothing
        Me.TabPage2.Controls.Add(Me.NumericUpDown_CVSet_Version)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.TextBox_CVSet_Author)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.TextBox_CVSet_Desc)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Font = Nothing
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'NumericUpDown_CVSet_Version
        '
        Me.NumericUpDown_CVSet_Version.AccessibleDescription = Nothing
        Me.NumericUpDown_CVSet_Version.AccessibleName = Nothing
        resources.ApplyResources(Me.NumericUpDown_CVSet_Version, "NumericUpDown_CVSet_Version")
        Me.NumericUpDown_CVSet_Version.Font = Nothing
        Me.NumericUpDown_CVSet_Version.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_CVSet_Version.Name = "NumericUpDown_CVSet_Version"
        Me.NumericUpDown_CVSet_Version.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = Nothing
        Me.Label4.AccessibleName = Nothing
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Font = Nothing
        Me.Label4.Name = "Label4"
        '
        'TextBox_CVSet_Author
        '
        Me.TextBox_CVSet_Author.AccessibleDescription = Nothing
        Me.TextBox_CVSet_Author.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox_CVSet_Author, "TextBox_CVSet_Author")
        Me.TextBox_CVSet_Author.BackgroundImage = Nothing
        Me.TextBox_CVSet_Author.Font = Nothing
        Me.TextBox_CVSet_Author.Name = "TextBox_CVSet_Author"
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Font = Nothing
        Me.Label3.Name = "Label3"
        '
        'TextBox_CVSet_Desc
        '
        Me.TextBox_CVSet_Desc.AccessibleDescription = Nothing
        Me.TextBox_CVSet_Desc.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox_CVSet_Desc, "TextBox_CVSet_Desc")
        Me.TextBox_CVSet_Desc.BackgroundImage = Nothing
        Me.TextBox_CVSet_Desc.Font = Nothing
        Me.TextBox_CVSet_Desc.Name = "TextBox_CVSet_Desc"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'TextBox_CVSet_Name
        '
        Me.TextBox_CVSet_Name.AccessibleDescription = Nothing
        Me.TextBox_CVSet_Name.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox_CVSet_Name, "TextBox_CVSet_Name")
        Me.TextBox_CVSet_Name.BackgroundImage = Nothing
        Me.TextBox_CVSet_Name.Font = Nothing
        Me.TextBox_CVSet_Name.Name = "TextBox_CVSet_Name"
        '
        'myButton_Cancel
        '
        Me.myButton_Cancel.AccessibleDescription = Nothing
        Me.myButton_Cancel.AccessibleName = Nothing
        resources.ApplyResources(Me.myButton_Cancel, "myButton_Cancel")
        Me.myButton_Cancel.BackgroundImage = Nothing
        Me.myButton_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.myButton_Cancel.Font = Nothing
        Me.myButton_Cancel.Name = "myButton_Cancel"
        Me.myButton_Cancel.UseVisualStyleBackColor = True
        '
        'myButton_OK
        '
        Me.myButton_OK.AccessibleDescription = Nothing
        Me.myButton_OK.AccessibleName = Nothing
        resources.ApplyResources(Me.myButton_OK, "myButton_OK")
        Me.myButton_OK.BackgroundImage = Nothing
        Me.myButton_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.myButton_OK.Font = Nothing
        Me.myButton_OK.Name = "myButton_OK"
        Me.myButton_OK.UseVisualStyleBackColor = True
        '
        'Form_CVSet
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.myButton_OK)
        Me.Controls.Add(Me.myButton_Cancel)
        Me.Controls.Add(Me.TextBox_CVSet_Name)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = Nothing
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_CVSet"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.NumericUpDown_CV_Number, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.NumericUpDown_CVSet_Version, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_CVSet_Name As System.Windows.Forms.TextBox
    Friend WithEvents myButton_Cancel As System.Windows.Forms.Button
    Friend WithEvents myButton_OK As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_CVSet_Version As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox_CVSet_Author As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox_CVSet_Desc As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents myButton_NewGroup As System.Windows.Forms.Button
    Friend WithEvents CheckBox_CV_Rozwin As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox_CV_Decr As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_CV_Number As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TreeView As SolvaVan.Ctl_CVSet_CVTree
    Friend WithEvents myButton_MoveDown As System.Windows.Forms.Button
    Friend WithEvents myButton_MoveUp As System.Windows.Forms.Button
    Friend WithEvents myButton_Delete As System.Windows.Forms.Button
    Friend WithEvents myButton_NewCV As System.Windows.Forms.Button
    Friend WithEvents myButton_ValueDesc As System.Windows.Forms.Button
    Friend WithEvents TextBox_CV_Name As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
