<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TimeTables_Form
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBox_TimeTables As System.Windows.Forms.ListBox
    Friend WithEvents Button_Nowy As System.Windows.Forms.Button
    Friend WithEvents Button_Usun As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_Restart As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Opis As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Key_Start As CydaRioWin.Util_KeyCtrl
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Key_Stop As CydaRioWin.Util_KeyCtrl
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DataGridView_Wpisy As System.Windows.Forms.DataGridView
    Friend WithEvents Button_WpisNowy As System.Windows.Forms.Button
    Friend WithEvents Button_WpisUsun As System.Windows.Forms.Button
    Friend WithEvents Button_WpisGora As System.Windows.Forms.Button
    Friend WithEvents Button_WpisDol As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents DataGridView_Start As System.Windows.Forms.DataGridView
    Friend WithEvents Button_StartDodaj As System.Windows.Forms.Button
    Friend WithEvents Button_StartUsun As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents DataGridView_Koniec As System.Windows.Forms.DataGridView
    Friend WithEvents Button_KoniecDodaj As System.Windows.Forms.Button
    Friend WithEvents Button_KoniecUsun As System.Windows.Forms.Button
    Friend WithEvents Button_Zamknij As System.Windows.Forms.Button
    Friend WithEvents Col_Typ As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Col_TimeMode As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Col_Czas As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_ErrorMode As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Col_BezPostoju As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Col_CzekajNaWjazd As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Col_TimeTableRef As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Col_Operacja As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Col_Opis As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_StartBlok As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Col_StartKoniec As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Col_KoniecBlok As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Col_KoniecKoniec As System.Windows.Forms.DataGridViewComboBoxColumn

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListBox_TimeTables = New System.Windows.Forms.ListBox()
        Me.Button_Nowy = New System.Windows.Forms.Button()
        Me.Button_Usun = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox_Nazwa = New System.Windows.Forms.TextBox()
        Me.CheckBox_Restart = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox_Opis = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Key_Start = New CydaRioWin.Util_KeyCtrl()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Key_Stop = New CydaRioWin.Util_KeyCtrl()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DataGridView_Wpisy = New System.Windows.Forms.DataGridView()
        Me.Button_WpisNowy = New System.Windows.Forms.Button()
        Me.Button_WpisUsun = New System.Windows.Forms.Button()
        Me.Button_WpisGora = New System.Windows.Forms.Button()
        Me.Button_WpisDol = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DataGridView_Start = New System.Windows.Forms.DataGridView()
        Me.Button_StartDodaj = New System.Windows.Forms.Button()
        Me.Button_StartUsun = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.DataGridView_Koniec = New System.Windows.Forms.DataGridView()
        Me.Button_KoniecDodaj = New System.Windows.Forms.Button()
        Me.Button_KoniecUsun = New System.Windows.Forms.Button()
        Me.Button_Zamknij = New System.Windows.Forms.Button()
        Me.Col_Typ = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Col_TimeMode = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Col_Czas = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_ErrorMode = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Col_BezPostoju = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Col_CzekajNaWjazd = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Col_TimeTableRef = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Col_Operacja = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Col_Opis = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_StartBlok = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Col_StartKoniec = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Col_KoniecBlok = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Col_KoniecKoniec = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Timetables:"
        '
        'ListBox_TimeTables
        '
        Me.ListBox_TimeTables.IntegralHeight = False
        Me.ListBox_TimeTables.Location = New System.Drawing.Point(8, 26)
        Me.ListBox_TimeTables.Name = "ListBox_TimeTables"
        Me.ListBox_TimeTables.Size = New System.Drawing.Size(180, 230)
        Me.ListBox_TimeTables.TabIndex = 1
        '
        'Button_Nowy
        '
        Me.Button_Nowy.Location = New System.Drawing.Point(8, 262)
        Me.Button_Nowy.Name = "Button_Nowy"
        Me.Button_Nowy.Size = New System.Drawing.Size(87, 24)
        Me.Button_Nowy.TabIndex = 2
        Me.Button_Nowy.Text = "New"
        '
        'Button_Usun
        '
        Me.Button_Usun.Location = New System.Drawing.Point(101, 262)
        Me.Button_Usun.Name = "Button_Usun"
        Me.Button_Usun.Size = New System.Drawing.Size(87, 24)
        Me.Button_Usun.TabIndex = 3
        Me.Button_Usun.Text = "Delete"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(200, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Name:"
        '
        'TextBox_Nazwa
        '
        Me.TextBox_Nazwa.Location = New System.Drawing.Point(290, 6)
        Me.TextBox_Nazwa.Name = "TextBox_Nazwa"
        Me.TextBox_Nazwa.Size = New System.Drawing.Size(220, 20)
        Me.TextBox_Nazwa.TabIndex = 5
        '
        'CheckBox_Restart
        '
        Me.CheckBox_Restart.AutoSize = True
        Me.CheckBox_Restart.Location = New System.Drawing.Point(530, 8)
        Me.CheckBox_Restart.Name = "CheckBox_Restart"
        Me.CheckBox_Restart.TabIndex = 6
        Me.CheckBox_Restart.Text = "Restart after finish"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(200, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Description:"
        '
        'TextBox_Opis
        '
        Me.TextBox_Opis.Multiline = True
        Me.TextBox_Opis.Location = New System.Drawing.Point(290, 32)
        Me.TextBox_Opis.Name = "TextBox_Opis"
        Me.TextBox_Opis.Size = New System.Drawing.Size(502, 46)
        Me.TextBox_Opis.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(200, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Start key:"
        '
        'Key_Start
        '
        Me.Key_Start.Location = New System.Drawing.Point(290, 84)
        Me.Key_Start.Name = "Key_Start"
        Me.Key_Start.Size = New System.Drawing.Size(150, 20)
        Me.Key_Start.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(460, 88)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Stop key:"
        '
        'Key_Stop
        '
        Me.Key_Stop.Location = New System.Drawing.Point(530, 84)
        Me.Key_Stop.Name = "Key_Stop"
        Me.Key_Stop.Size = New System.Drawing.Size(150, 20)
        Me.Key_Stop.TabIndex = 12
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(200, 114)
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Entries:"
        '
        'DataGridView_Wpisy
        '
        Me.DataGridView_Wpisy.AllowUserToAddRows = False
        Me.DataGridView_Wpisy.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_Wpisy.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Typ, Me.Col_TimeMode, Me.Col_Czas, Me.Col_ErrorMode, Me.Col_BezPostoju, Me.Col_CzekajNaWjazd, Me.Col_TimeTableRef, Me.Col_Operacja, Me.Col_Opis})
        Me.DataGridView_Wpisy.Location = New System.Drawing.Point(200, 132)
        Me.DataGridView_Wpisy.Name = "DataGridView_Wpisy"
        Me.DataGridView_Wpisy.Size = New System.Drawing.Size(592, 154)
        Me.DataGridView_Wpisy.TabIndex = 14
        '
        'Button_WpisNowy
        '
        Me.Button_WpisNowy.Location = New System.Drawing.Point(200, 292)
        Me.Button_WpisNowy.Name = "Button_WpisNowy"
        Me.Button_WpisNowy.Size = New System.Drawing.Size(100, 24)
        Me.Button_WpisNowy.TabIndex = 15
        Me.Button_WpisNowy.Text = "Add entry"
        '
        'Button_WpisUsun
        '
        Me.Button_WpisUsun.Location = New System.Drawing.Point(306, 292)
        Me.Button_WpisUsun.Name = "Button_WpisUsun"
        Me.Button_WpisUsun.Size = New System.Drawing.Size(100, 24)
        Me.Button_WpisUsun.TabIndex = 16
        Me.Button_WpisUsun.Text = "Delete entry"
        '
        'Button_WpisGora
        '
        Me.Button_WpisGora.Location = New System.Drawing.Point(412, 292)
        Me.Button_WpisGora.Name = "Button_WpisGora"
        Me.Button_WpisGora.Size = New System.Drawing.Size(60, 24)
        Me.Button_WpisGora.TabIndex = 17
        Me.Button_WpisGora.Text = "Up"
        '
        'Button_WpisDol
        '
        Me.Button_WpisDol.Location = New System.Drawing.Point(478, 292)
        Me.Button_WpisDol.Name = "Button_WpisDol"
        Me.Button_WpisDol.Size = New System.Drawing.Size(60, 24)
        Me.Button_WpisDol.TabIndex = 18
        Me.Button_WpisDol.Text = "Down"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 326)
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "Start blocks of the entry:"
        '
        'DataGridView_Start
        '
        Me.DataGridView_Start.AllowUserToAddRows = False
        Me.DataGridView_Start.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_Start.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_StartBlok, Me.Col_StartKoniec})
        Me.DataGridView_Start.Location = New System.Drawing.Point(8, 344)
        Me.DataGridView_Start.Name = "DataGridView_Start"
        Me.DataGridView_Start.Size = New System.Drawing.Size(388, 170)
        Me.DataGridView_Start.TabIndex = 20
        '
        'Button_StartDodaj
        '
        Me.Button_StartDodaj.Location = New System.Drawing.Point(8, 520)
        Me.Button_StartDodaj.Name = "Button_StartDodaj"
        Me.Button_StartDodaj.Size = New System.Drawing.Size(100, 24)
        Me.Button_StartDodaj.TabIndex = 21
        Me.Button_StartDodaj.Text = "Add block"
        '
        'Button_StartUsun
        '
        Me.Button_StartUsun.Location = New System.Drawing.Point(114, 520)
        Me.Button_StartUsun.Name = "Button_StartUsun"
        Me.Button_StartUsun.Size = New System.Drawing.Size(100, 24)
        Me.Button_StartUsun.TabIndex = 22
        Me.Button_StartUsun.Text = "Delete block"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(404, 326)
        Me.Label8.Name = "Label8"
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "End blocks of the entry:"
        '
        'DataGridView_Koniec
        '
        Me.DataGridView_Koniec.AllowUserToAddRows = False
        Me.DataGridView_Koniec.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_Koniec.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_KoniecBlok, Me.Col_KoniecKoniec})
        Me.DataGridView_Koniec.Location = New System.Drawing.Point(404, 344)
        Me.DataGridView_Koniec.Name = "DataGridView_Koniec"
        Me.DataGridView_Koniec.Size = New System.Drawing.Size(388, 170)
        Me.DataGridView_Koniec.TabIndex = 24
        '
        'Button_KoniecDodaj
        '
        Me.Button_KoniecDodaj.Location = New System.Drawing.Point(404, 520)
        Me.Button_KoniecDodaj.Name = "Button_KoniecDodaj"
        Me.Button_KoniecDodaj.Size = New System.Drawing.Size(100, 24)
        Me.Button_KoniecDodaj.TabIndex = 25
        Me.Button_KoniecDodaj.Text = "Add block"
        '
        'Button_KoniecUsun
        '
        Me.Button_KoniecUsun.Location = New System.Drawing.Point(510, 520)
        Me.Button_KoniecUsun.Name = "Button_KoniecUsun"
        Me.Button_KoniecUsun.Size = New System.Drawing.Size(100, 24)
        Me.Button_KoniecUsun.TabIndex = 26
        Me.Button_KoniecUsun.Text = "Delete block"
        '
        'Button_Zamknij
        '
        Me.Button_Zamknij.Location = New System.Drawing.Point(692, 520)
        Me.Button_Zamknij.Name = "Button_Zamknij"
        Me.Button_Zamknij.Size = New System.Drawing.Size(100, 24)
        Me.Button_Zamknij.TabIndex = 27
        Me.Button_Zamknij.Text = "Close"
        '
        'Col_Typ
        '
        Me.Col_Typ.DataPropertyName = "Type"
        Me.Col_Typ.HeaderText = "Type"
        Me.Col_Typ.Name = "Col_Typ"
        Me.Col_Typ.Width = 120
        '
        'Col_TimeMode
        '
        Me.Col_TimeMode.DataPropertyName = "TimeMode"
        Me.Col_TimeMode.HeaderText = "Time mode"
        Me.Col_TimeMode.Name = "Col_TimeMode"
        Me.Col_TimeMode.Width = 100
        '
        'Col_Czas
        '
        Me.Col_Czas.DataPropertyName = "Time"
        Me.Col_Czas.HeaderText = "Time"
        Me.Col_Czas.Name = "Col_Czas"
        Me.Col_Czas.Width = 60
        Me.Col_Czas.DefaultCellStyle.Format = "HH:mm:ss"
        '
        'Col_ErrorMode
        '
        Me.Col_ErrorMode.DataPropertyName = "ErrorMode"
        Me.Col_ErrorMode.HeaderText = "On error"
        Me.Col_ErrorMode.Name = "Col_ErrorMode"
        Me.Col_ErrorMode.Width = 90
        '
        'Col_BezPostoju
        '
        Me.Col_BezPostoju.DataPropertyName = "TryWithoutStop"
        Me.Col_BezPostoju.HeaderText = "Without stop"
        Me.Col_BezPostoju.Name = "Col_BezPostoju"
        Me.Col_BezPostoju.Width = 55
        '
        'Col_CzekajNaWjazd
        '
        Me.Col_CzekajNaWjazd.DataPropertyName = "WaitForTrainEnter"
        Me.Col_CzekajNaWjazd.HeaderText = "Wait for enter"
        Me.Col_CzekajNaWjazd.Name = "Col_CzekajNaWjazd"
        Me.Col_CzekajNaWjazd.Width = 55
        '
        'Col_TimeTableRef
        '
        Me.Col_TimeTableRef.DataPropertyName = "TimeTableRef"
        Me.Col_TimeTableRef.HeaderText = "Timetable"
        Me.Col_TimeTableRef.Name = "Col_TimeTableRef"
        Me.Col_TimeTableRef.Width = 100
        '
        'Col_Operacja
        '
        Me.Col_Operacja.DataPropertyName = "TimeTable_Operation"
        Me.Col_Operacja.HeaderText = "Operation"
        Me.Col_Operacja.Name = "Col_Operacja"
        Me.Col_Operacja.Width = 70
        '
        'Col_Opis
        '
        Me.Col_Opis.DataPropertyName = "Description"
        Me.Col_Opis.HeaderText = "Description"
        Me.Col_Opis.Name = "Col_Opis"
        Me.Col_Opis.Width = 160
        Me.Col_Opis.ReadOnly = True
        '
        'Col_StartBlok
        '
        Me.Col_StartBlok.DataPropertyName = "Block"
        Me.Col_StartBlok.HeaderText = "Block"
        Me.Col_StartBlok.Name = "Col_StartBlok"
        Me.Col_StartBlok.Width = 200
        '
        'Col_StartKoniec
        '
        Me.Col_StartKoniec.DataPropertyName = "BlockEnd"
        Me.Col_StartKoniec.HeaderText = "End"
        Me.Col_StartKoniec.Name = "Col_StartKoniec"
        Me.Col_StartKoniec.Width = 120
        '
        'Col_KoniecBlok
        '
        Me.Col_KoniecBlok.DataPropertyName = "Block"
        Me.Col_KoniecBlok.HeaderText = "Block"
        Me.Col_KoniecBlok.Name = "Col_KoniecBlok"
        Me.Col_KoniecBlok.Width = 200
        '
        'Col_KoniecKoniec
        '
        Me.Col_KoniecKoniec.DataPropertyName = "BlockEnd"
        Me.Col_KoniecKoniec.HeaderText = "End"
        Me.Col_KoniecKoniec.Name = "Col_KoniecKoniec"
        Me.Col_KoniecKoniec.Width = 120
        '
        'TimeTables_Form
        '
        Me.ClientSize = New System.Drawing.Size(800, 552)
        Me.Controls.Add(Me.Button_Zamknij)
        Me.Controls.Add(Me.Button_KoniecUsun)
        Me.Controls.Add(Me.Button_KoniecDodaj)
        Me.Controls.Add(Me.DataGridView_Koniec)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Button_StartUsun)
        Me.Controls.Add(Me.Button_StartDodaj)
        Me.Controls.Add(Me.DataGridView_Start)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Button_WpisDol)
        Me.Controls.Add(Me.Button_WpisGora)
        Me.Controls.Add(Me.Button_WpisUsun)
        Me.Controls.Add(Me.Button_WpisNowy)
        Me.Controls.Add(Me.DataGridView_Wpisy)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Key_Stop)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Key_Start)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox_Opis)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CheckBox_Restart)
        Me.Controls.Add(Me.TextBox_Nazwa)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button_Usun)
        Me.Controls.Add(Me.Button_Nowy)
        Me.Controls.Add(Me.ListBox_TimeTables)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "TimeTables_Form"
        Me.Text = "Timetables"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
