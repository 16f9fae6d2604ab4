<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TimeTables_Form2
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
    Friend WithEvents DataGridView_TimeTables As System.Windows.Forms.DataGridView
    Friend WithEvents Button_Start As System.Windows.Forms.Button
    Friend WithEvents Button_Pauza As System.Windows.Forms.Button
    Friend WithEvents Button_Stop As System.Windows.Forms.Button
    Friend WithEvents CheckBox_AlsoTrain As System.Windows.Forms.CheckBox
    Friend WithEvents Button_StartAll As System.Windows.Forms.Button
    Friend WithEvents Button_PauzaAll As System.Windows.Forms.Button
    Friend WithEvents Button_WznowAll As System.Windows.Forms.Button
    Friend WithEvents Button_StopAll As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DataGridView_Wpisy As System.Windows.Forms.DataGridView
    Friend WithEvents Button_Zamknij As System.Windows.Forms.Button
    Friend WithEvents Col_Nazwa As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Status As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_StartTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_RunningTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Opis As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_WpisOpis As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Przyjazd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Odjazd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Blad As System.Windows.Forms.DataGridViewTextBoxColumn

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DataGridView_TimeTables = New System.Windows.Forms.DataGridView()
        Me.Button_Start = New System.Windows.Forms.Button()
        Me.Button_Pauza = New System.Windows.Forms.Button()
        Me.Button_Stop = New System.Windows.Forms.Button()
        Me.CheckBox_AlsoTrain = New System.Windows.Forms.CheckBox()
        Me.Button_StartAll = New System.Windows.Forms.Button()
        Me.Button_PauzaAll = New System.Windows.Forms.Button()
        Me.Button_WznowAll = New System.Windows.Forms.Button()
        Me.Button_StopAll = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DataGridView_Wpisy = New System.Windows.Forms.DataGridView()
        Me.Button_Zamknij = New System.Windows.Forms.Button()
        Me.Col_Nazwa = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Status = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_StartTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_RunningTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Opis = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_WpisOpis = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Przyjazd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Odjazd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Blad = New System.Windows.Forms.DataGridViewTextBoxColumn()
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
        'DataGridView_TimeTables
        '
        Me.DataGridView_TimeTables.AllowUserToAddRows = False
        Me.DataGridView_TimeTables.AllowUserToDeleteRows = False
        Me.DataGridView_TimeTables.ReadOnly = True
        Me.DataGridView_TimeTables.MultiSelect = False
        Me.DataGridView_TimeTables.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView_TimeTables.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_TimeTables.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Nazwa, Me.Col_Status, Me.Col_StartTime, Me.Col_RunningTime, Me.Col_Opis})
        Me.DataGridView_TimeTables.Location = New System.Drawing.Point(8, 26)
        Me.DataGridView_TimeTables.Name = "DataGridView_TimeTables"
        Me.DataGridView_TimeTables.Size = New System.Drawing.Size(624, 170)
        Me.DataGridView_TimeTables.TabIndex = 1
        '
        'Button_Start
        '
        Me.Button_Start.Location = New System.Drawing.Point(8, 202)
        Me.Button_Start.Name = "Button_Start"
        Me.Button_Start.Size = New System.Drawing.Size(100, 24)
        Me.Button_Start.TabIndex = 2
        Me.Button_Start.Text = "Start / resume"
        '
        'Button_Pauza
        '
        Me.Button_Pauza.Location = New System.Drawing.Point(114, 202)
        Me.Button_Pauza.Name = "Button_Pauza"
        Me.Button_Pauza.Size = New System.Drawing.Size(100, 24)
        Me.Button_Pauza.TabIndex = 3
        Me.Button_Pauza.Text = "Pause"
        '
        'Button_Stop
        '
        Me.Button_Stop.Location = New System.Drawing.Point(220, 202)
        Me.Button_Stop.Name = "Button_Stop"
        Me.Button_Stop.Size = New System.Drawing.Size(100, 24)
        Me.Button_Stop.TabIndex = 4
        Me.Button_Stop.Text = "Stop"
        '
        'CheckBox_AlsoTrain
        '
        Me.CheckBox_AlsoTrain.AutoSize = True
        Me.CheckBox_AlsoTrain.Location = New System.Drawing.Point(336, 206)
        Me.CheckBox_AlsoTrain.Name = "CheckBox_AlsoTrain"
        Me.CheckBox_AlsoTrain.TabIndex = 5
        Me.CheckBox_AlsoTrain.Text = "Pause and resume the last train too"
        '
        'Button_StartAll
        '
        Me.Button_StartAll.Location = New System.Drawing.Point(8, 232)
        Me.Button_StartAll.Name = "Button_StartAll"
        Me.Button_StartAll.Size = New System.Drawing.Size(100, 24)
        Me.Button_StartAll.TabIndex = 6
        Me.Button_StartAll.Text = "Start all"
        '
        'Button_PauzaAll
        '
        Me.Button_PauzaAll.Location = New System.Drawing.Point(114, 232)
        Me.Button_PauzaAll.Name = "Button_PauzaAll"
        Me.Button_PauzaAll.Size = New System.Drawing.Size(100, 24)
        Me.Button_PauzaAll.TabIndex = 7
        Me.Button_PauzaAll.Text = "Pause all"
        '
        'Button_WznowAll
        '
        Me.Button_WznowAll.Location = New System.Drawing.Point(220, 232)
        Me.Button_WznowAll.Name = "Button_WznowAll"
        Me.Button_WznowAll.Size = New System.Drawing.Size(100, 24)
        Me.Button_WznowAll.TabIndex = 8
        Me.Button_WznowAll.Text = "Resume all"
        '
        'Button_StopAll
        '
        Me.Button_StopAll.Location = New System.Drawing.Point(326, 232)
        Me.Button_StopAll.Name = "Button_StopAll"
        Me.Button_StopAll.Size = New System.Drawing.Size(100, 24)
        Me.Button_StopAll.TabIndex = 9
        Me.Button_StopAll.Text = "Stop all"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 266)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Entries of the timetable:"
        '
        'DataGridView_Wpisy
        '
        Me.DataGridView_Wpisy.AllowUserToAddRows = False
        Me.DataGridView_Wpisy.AllowUserToDeleteRows = False
        Me.DataGridView_Wpisy.ReadOnly = True
        Me.DataGridView_Wpisy.MultiSelect = False
        Me.DataGridView_Wpisy.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView_Wpisy.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_Wpisy.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_WpisOpis, Me.Col_Przyjazd, Me.Col_Odjazd, Me.Col_Blad})
        Me.DataGridView_Wpisy.Location = New System.Drawing.Point(8, 284)
        Me.DataGridView_Wpisy.Name = "DataGridView_Wpisy"
        Me.DataGridView_Wpisy.Size = New System.Drawing.Size(624, 120)
        Me.DataGridView_Wpisy.TabIndex = 11
        '
        'Button_Zamknij
        '
        Me.Button_Zamknij.Location = New System.Drawing.Point(532, 410)
        Me.Button_Zamknij.Name = "Button_Zamknij"
        Me.Button_Zamknij.Size = New System.Drawing.Size(100, 24)
        Me.Button_Zamknij.TabIndex = 12
        Me.Button_Zamknij.Text = "Close"
        '
        'Col_Nazwa
        '
        Me.Col_Nazwa.DataPropertyName = "Name"
        Me.Col_Nazwa.HeaderText = "Timetable"
        Me.Col_Nazwa.Name = "Col_Nazwa"
        Me.Col_Nazwa.Width = 130
        '
        'Col_Status
        '
        Me.Col_Status.DataPropertyName = "Status"
        Me.Col_Status.HeaderText = "State"
        Me.Col_Status.Name = "Col_Status"
        Me.Col_Status.Width = 80
        '
        'Col_StartTime
        '
        Me.Col_StartTime.DataPropertyName = "StartTime"
        Me.Col_StartTime.HeaderText = "Started"
        Me.Col_StartTime.Name = "Col_StartTime"
        Me.Col_StartTime.Width = 70
        Me.Col_StartTime.DefaultCellStyle.Format = "HH:mm:ss"
        '
        'Col_RunningTime
        '
        Me.Col_RunningTime.DataPropertyName = "RunningTime"
        Me.Col_RunningTime.HeaderText = "Running"
        Me.Col_RunningTime.Name = "Col_RunningTime"
        Me.Col_RunningTime.Width = 70
        Me.Col_RunningTime.DefaultCellStyle.Format = "hh\:mm\:ss"
        '
        'Col_Opis
        '
        Me.Col_Opis.DataPropertyName = "Description"
        Me.Col_Opis.HeaderText = "Current entry"
        Me.Col_Opis.Name = "Col_Opis"
        Me.Col_Opis.Width = 230
        '
        'Col_WpisOpis
        '
        Me.Col_WpisOpis.DataPropertyName = "Description"
        Me.Col_WpisOpis.HeaderText = "Entry"
        Me.Col_WpisOpis.Name = "Col_WpisOpis"
        Me.Col_WpisOpis.Width = 230
        '
        'Col_Przyjazd
        '
        Me.Col_Przyjazd.DataPropertyName = "ArrivalTime"
        Me.Col_Przyjazd.HeaderText = "Arrival"
        Me.Col_Przyjazd.Name = "Col_Przyjazd"
        Me.Col_Przyjazd.Width = 70
        Me.Col_Przyjazd.DefaultCellStyle.Format = "HH:mm:ss"
        '
        'Col_Odjazd
        '
        Me.Col_Odjazd.DataPropertyName = "DepartureTime"
        Me.Col_Odjazd.HeaderText = "Departure"
        Me.Col_Odjazd.Name = "Col_Odjazd"
        Me.Col_Odjazd.Width = 70
        Me.Col_Odjazd.DefaultCellStyle.Format = "HH:mm:ss"
        '
        'Col_Blad
        '
        Me.Col_Blad.DataPropertyName = "ErrorDesc"
        Me.Col_Blad.HeaderText = "Error"
        Me.Col_Blad.Name = "Col_Blad"
        Me.Col_Blad.Width = 210
        '
        'TimeTables_Form2
        '
        Me.ClientSize = New System.Drawing.Size(640, 442)
        Me.Controls.Add(Me.Button_Zamknij)
        Me.Controls.Add(Me.DataGridView_Wpisy)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button_StopAll)
        Me.Controls.Add(Me.Button_WznowAll)
        Me.Controls.Add(Me.Button_PauzaAll)
        Me.Controls.Add(Me.Button_StartAll)
        Me.Controls.Add(Me.CheckBox_AlsoTrain)
        Me.Controls.Add(Me.Button_Stop)
        Me.Controls.Add(Me.Button_Pauza)
        Me.Controls.Add(Me.Button_Start)
        Me.Controls.Add(Me.DataGridView_TimeTables)
        Me.Controls.Add(Me.Label1)
        Me.CancelButton = Me.Button_Zamknij
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "TimeTables_Form2"
        Me.Text = "Running timetables"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
