Imports WelraTix

''' <summary>
''' The timetables at work: each timetable's state, start, running time and current entry, the
''' chosen timetable's entries with their arrival, departure and error, and the start, pause and
''' stop commands (TimeTable.DoSTART/DoPAUSE/DoSTOP, TimeTable_List.DoSTARTAll...). The grids
''' follow the timetables' own change notices. Engine must be set before the form is shown.
''' </summary>
Public Class TimeTables_Form2

    Public Engine As DccEngine
    Public GlowneOkno As Form_Start

    Private WithEvents bsTimeTables As BindingSource
    Private bsNodes As New BindingSource(GetType(TimeTableNode), "")

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        DataGridView_Wpisy.AutoGenerateColumns = False
        DataGridView_Wpisy.DataSource = bsNodes
        bsTimeTables = New BindingSource(Engine.TimeTables, Nothing)
        DataGridView_TimeTables.AutoGenerateColumns = False
        DataGridView_TimeTables.DataSource = bsTimeTables
        bsTimeTables_CurrentChanged(Me, Nothing)
    End Sub

    Private Sub bsTimeTables_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsTimeTables.CurrentChanged, bsTimeTables.PositionChanged
        bsNodes.DataSource = If(Wybrany Is Nothing, GetType(TimeTableNode), CObj(Wybrany.Nodes))
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        If GlowneOkno IsNot Nothing Then GlowneOkno.OknoTimetables2 = Nothing
        MyBase.OnClosed(e)
    End Sub

    Private ReadOnly Property Wybrany() As TimeTable
        Get
            Return TryCast(bsTimeTables.Current, TimeTable)
        End Get
    End Property

    ''' <summary>
    ''' DoSTART starts a stopped timetable and resumes a paused one.
    ''' </summary>
    Private Sub Button_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Start.Click
        If Wybrany IsNot Nothing Then Wybrany.DoSTART(CheckBox_AlsoTrain.Checked)
    End Sub

    Private Sub Button_Pauza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Pauza.Click
        If Wybrany IsNot Nothing Then Wybrany.DoPAUSE(True, CheckBox_AlsoTrain.Checked)
    End Sub

    Private Sub Button_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Stop.Click
        If Wybrany IsNot Nothing Then Wybrany.DoSTOP()
    End Sub

    Private Sub Button_StartAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_StartAll.Click
        Engine.TimeTables.DoSTARTAll()
    End Sub

    Private Sub Button_PauzaAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_PauzaAll.Click
        Engine.TimeTables.DoPAUSEAll(CheckBox_AlsoTrain.Checked)
    End Sub

    Private Sub Button_WznowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_WznowAll.Click
        Engine.TimeTables.DoRESUMEAll(CheckBox_AlsoTrain.Checked)
    End Sub

    Private Sub Button_StopAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_StopAll.Click
        Engine.TimeTables.DoSTOPAll()
    End Sub

    Private Sub Button_Zamknij_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Zamknij.Click
        Me.Close()
    End Sub

End Class
