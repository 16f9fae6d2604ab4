<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Plansza_cLocInfoPart
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Plansza_cLocInfoPart))
        Me.Name_Label = New System.Windows.Forms.Label()
        Me.PictureBox = New System.Windows.Forms.PictureBox()
        Me.Address_Label = New System.Windows.Forms.Label()
        Me.Label_Predkosc = New System.Windows.Forms.Label()
        CType(Me.PictureBox,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'Name_Label
        '
        resources.ApplyResources(Me.Name_Label, "Name_Label")
        Me.Name_Label.Name = "Name_Label"
        '
        'PictureBox
        '
        resources.ApplyResources(Me.PictureBox, "PictureBox")
        Me.PictureBox.Name = "PictureBox"
        Me.PictureBox.TabStop = false
        '
        'Address_Label
        '
        resources.ApplyResources(Me.Address_Label, "Address_Label")
        Me.Address_Label.Name = "Address_Label"
        '
        'Label_Predkosc
        '
        resources.ApplyResources(Me.Label_Predkosc, "Label_Predkosc")
        Me.Label_Predkosc.Name = "Label_Predkosc"
        '
        'Plansza_cLocInfoPart
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.Label_Predkosc)
        Me.Controls.Add(Me.Address_Label)
        Me.Controls.Add(Me.PictureBox)
        Me.Controls.Add(Me.Name_Label)
        Me.Name = "Plansza_cLocInfoPart"
        CType(Me.PictureBox,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents Name_Label As System.Windows.Forms.Label
    Friend WithEvents PictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents Address_Label As System.Windows.Forms.Label
    Friend WithEvents Label_Predkosc As System.Windows.Forms.Label
End Class
