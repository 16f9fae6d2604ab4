Partial Class AutoPrzejazd_Bloki_Form
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_Zamknij As System.Windows.Forms.Button
    Friend WithEvents CheckedListBox_Bloki As System.Windows.Forms.CheckedListBox
    Friend WithEvents Button_Zaznacz As System.Windows.Forms.Button
    Friend WithEvents Button_Odznacz As System.Windows.Forms.Button
    Friend WithEvents Button_Anuluj As System.Windows.Forms.Button


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoPrzejazd_Bloki_Form))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button_Zamknij = New System.Windows.Forms.Button
        Me.CheckedListBox_Bloki = New System.Windows.Forms.CheckedListBox
        Me.Button_Zaznacz = New System.Windows.Forms.Button
        Me.Button_Odznacz = New System.Windows.Forms.Button
        Me.Button_Anuluj = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'Button_Zamknij
        '
        Me.Button_Zamknij.AccessibleDescription = Nothing
        Me.Button_Zamknij.AccessibleName = Nothing
        resources.ApplyResources(Me.Button_Zamknij, "Button_Zamknij")
        Me.Button_Zamknij.BackgroundImage = Nothing
        Me.Button_Zamknij.Font = Nothing
        Me.Button_Zamknij.Name = "Button_Zamknij"
        '
        'CheckedListBox_Bloki
        '
        Me.CheckedListBox_Bloki.AccessibleDescription = Nothing
        Me.CheckedListBox_Bloki.AccessibleName = Nothing
        resources.ApplyResources(Me.CheckedListBox_Bloki, "CheckedListBox_Bloki")
        Me.CheckedListBox_Bloki.BackgroundImage = Nothing
        Me.CheckedListBox_Bloki.CheckOnClick = True
        Me.CheckedListBox_Bloki.Font = Nothing
        Me.CheckedListBox_Bloki.Name = "CheckedListBox_Bloki"
        '
        'Button_Zaznacz
        '
        Me.Button_Zaznacz.AccessibleDescription = Nothing
        Me.Button_Zaznacz.AccessibleName = Nothing
        resources.ApplyResources(Me.Button_Zaznacz, "Button_Zaznacz")
        Me.Button_Zaznacz.BackgroundImage = Nothing
        Me.Button_Zaznacz.Font = Nothing
        Me.Button_Zaznacz.Name = "Button_Zaznacz"
        '
        'Button_Odznacz
        '
        Me.Button_Odznacz.AccessibleDescription = Nothing
        Me.Button_Odznacz.AccessibleName = Nothing
        resources.ApplyResources(Me.Button_Odznacz, "Button_Odznacz")
        Me.Button_Odznacz.BackgroundImage = Nothing
        Me.Button_Odznacz.Font = Nothing
        Me.Button_Odznacz.Name = "Button_Odznacz"
        '
        'Button_Anuluj
        '
        Me.Button_Anuluj.AccessibleDescription = Nothing
        Me.Button_Anuluj.AccessibleName = Nothing
        resources.ApplyResources(Me.Button_Anuluj, "Button_Anuluj")
        Me.Button_Anuluj.BackgroundImage = Nothing
        Me.Button_Anuluj.Font = Nothing
        Me.Button_Anuluj.Name = "Button_Anuluj"
        '
        'Form_AutoPrzejazd_Bloki
        '
        Me.AcceptButton = Me.Button_Zamknij
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.Button_Anuluj)
        Me.Controls.Add(Me.Button_Odznacz)
        Me.Controls.Add(Me.Button_Zaznacz)
        Me.Controls.Add(Me.CheckedListBox_Bloki)
        Me.Controls.Add(Me.Button_Zamknij)
        Me.Controls.Add(Me.Label1)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_AutoPrzejazd_Bloki"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub
End Class
