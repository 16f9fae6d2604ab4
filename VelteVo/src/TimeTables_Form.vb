Imports WelraTix

''' <summary>
''' Editor of the engine's timetables (Engine.TimeTables): the list, the chosen timetable's
''' settings and entries (TimeTableNode), and the start and end blocks of the chosen entry, all
''' bound to the WelraTix lists. Engine must be set before the form is shown.
''' </summary>
Public Class TimeTables_Form

    Public Engine As DccEngine
    Public GlowneOkno As Form_Start

    Private WithEvents bsTimeTables As BindingSource
    Private WithEvents bsNodes As New BindingSource(GetType(TimeTableNode), "")
    Private bsStartBlocks As New BindingSource(GetType(TimeTableBlock), "")
    Private bsEndBlocks As New BindingSource(GetType(TimeTableBlock), "")

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        bsTimeTables = New BindingSource(Engine.TimeTables, Nothing)

        ListBox_TimeTables.DisplayMember = "Name"
        ListBox_TimeTables.DataSource = bsTimeTables
        TextBox_Nazwa.DataBindings.Add("Text", bsTimeTables, "Name")
        TextBox_Opis.DataBindings.Add("Text", bsTimeTables, "UserDesciption")
        CheckBox_Restart.DataBindings.Add("Checked", bsTimeTables, "RestartAfterFinish")
        Key_Start.DataBindings.Add("Key", bsTimeTables, "Start_Key")
        Key_Start.DataBindings.Add("KeyModifiers", bsTimeTables, "Start_Modifiers")
        Key_Stop.DataBindings.Add("Key", bsTimeTables, "Stop_Key")
        Key_Stop.DataBindings.Add("KeyModifiers", bsTimeTables, "Stop_Modifiers")

        Col_Typ.DataSource = [Enum].GetValues(GetType(TimeTableNode.Types))
        Lista(Col_TimeMode, TimeTableNode.TimeModes_GetList(), "Text", "Value")
        Lista(Col_ErrorMode, TimeTableNode.ErrorModes_GetList(), "Text", "Value")
        Lista(Col_Operacja, TimeTableNode.TimeTable_Operations_GetList(), "Text", "Value")
        Lista(Col_TimeTableRef, Engine.TimeTables, "Name", "Self")
        DataGridView_Wpisy.AutoGenerateColumns = False
        DataGridView_Wpisy.DataSource = bsNodes

        For Each col As DataGridViewComboBoxColumn In New DataGridViewComboBoxColumn() {Col_StartBlok, Col_KoniecBlok}
            Lista(col, New ArrayList(Engine.Blocks), "Name", "Self")
        Next
        Col_StartKoniec.DataSource = New Block.BlockEnds() {Block.BlockEnds.RightTopEnd, Block.BlockEnds.LeftBottomEnd}
        Col_KoniecKoniec.DataSource = Col_StartKoniec.DataSource
        DataGridView_Start.AutoGenerateColumns = False
        DataGridView_Start.DataSource = bsStartBlocks
        DataGridView_Koniec.AutoGenerateColumns = False
        DataGridView_Koniec.DataSource = bsEndBlocks
        bsTimeTables_CurrentChanged(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Each list follows the current item of the one before. (In Mono a BindingSource made on
    ''' another's member, as New BindingSource(bsTimeTables, "Nodes"), fails while the list is empty;
    ''' a first item raises only PositionChanged, which for bsNodes comes before its new list is in
    ''' place, so adding an entry calls bsNodes_CurrentChanged itself.)
    ''' </summary>
    Private Sub bsTimeTables_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsTimeTables.CurrentChanged, bsTimeTables.PositionChanged
        Dim tt As TimeTable = TryCast(bsTimeTables.Current, TimeTable)
        bsNodes.DataSource = If(tt Is Nothing, GetType(TimeTableNode), CObj(tt.Nodes))
    End Sub

    Private Sub bsNodes_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsNodes.CurrentChanged
        Dim n As TimeTableNode = TryCast(bsNodes.Current, TimeTableNode)
        bsStartBlocks.DataSource = If(n Is Nothing, GetType(TimeTableBlock), CObj(n.StartBlocks))
        bsEndBlocks.DataSource = If(n Is Nothing, GetType(TimeTableBlock), CObj(n.EndBlocks))
    End Sub

    Private Shared Sub Lista(ByVal col As DataGridViewComboBoxColumn, ByVal zrodlo As Object, ByVal Wyswietl As String, ByVal Wartosc As String)
        col.CellTemplate = New KomorkaListy
        col.DisplayMember = Wyswietl
        col.ValueMember = Wartosc
        col.DataSource = zrodlo
    End Sub

    ''' <summary>
    ''' A drop-down cell that shows, selects and takes its item by DisplayMember and gives the entry
    ''' the item's ValueMember, as .NET's own cell does. Mono's cell shows the value's own text,
    ''' selects no item and hands back the shown text, which the entry's property refuses (the same
    ''' Mono behaviour that Plansza_fSemafor2's matrix meets: here too the item is found by its
    ''' shown name).
    ''' </summary>
    Private Class KomorkaListy
        Inherits DataGridViewComboBoxCell

        Private Function Znajdz(ByVal Pole As String, ByVal Szukane As Object, ByVal Zwroc As String) As Object
            For Each o As Object In CType(DataSource, IEnumerable)
                If Object.Equals(CallByName(o, Pole, CallType.Get), Szukane) Then Return CallByName(o, Zwroc, CallType.Get)
            Next
            Return Nothing
        End Function

        Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, ByVal valueTypeConverter As System.ComponentModel.TypeConverter, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal context As DataGridViewDataErrorContexts) As Object
            Return CStr(Znajdz(ValueMember, value, DisplayMember))
        End Function

        Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As DataGridViewCellStyle, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal valueTypeConverter As System.ComponentModel.TypeConverter) As Object
            Return Znajdz(DisplayMember, formattedValue, ValueMember)
        End Function

        Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
            MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
            Dim cb As ComboBox = CType(DataGridView.EditingControl, ComboBox)
            cb.SelectedIndex = cb.FindStringExact(CStr(initialFormattedValue))
        End Sub
    End Class

    ''' <summary>
    ''' Clears the main window's reference so it does not keep using a closed form.
    ''' </summary>
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        If GlowneOkno IsNot Nothing Then GlowneOkno.OknoTimetables = Nothing
        MyBase.OnClosed(e)
    End Sub

    Private Sub Button_Nowy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Nowy.Click
        Try
            ' AddNew only makes and names the timetable; it is added here.
            Dim tt As TimeTable = Engine.TimeTables.AddNew()
            Engine.TimeTables.Add(tt)
            bsTimeTables.Position = bsTimeTables.IndexOf(tt)
            TextBox_Nazwa.Focus()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_Usun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Usun.Click
        Try
            Dim tt As TimeTable = TryCast(bsTimeTables.Current, TimeTable)
            If tt Is Nothing Then Return
            If MessageBox.Show(Me, String.Format("Delete timetable '{0}'?", tt.Name), "", MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return
            ' The list clears every entry of other timetables that starts or stops this one.
            Engine.TimeTables.Remove(tt)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_WpisNowy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_WpisNowy.Click
        Try
            Dim tt As TimeTable = TryCast(bsTimeTables.Current, TimeTable)
            If tt Is Nothing Then Return
            tt.Nodes.Add(New TimeTableNode(tt))
            bsNodes.Position = tt.Nodes.Count - 1
            bsNodes_CurrentChanged(Me, Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_WpisUsun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_WpisUsun.Click
        Try
            If bsNodes.Current IsNot Nothing Then bsNodes.RemoveCurrent()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_WpisGoraDol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_WpisGora.Click, Button_WpisDol.Click
        Try
            Dim n As TimeTableNode = TryCast(bsNodes.Current, TimeTableNode)
            If n Is Nothing Then Return
            If sender Is Button_WpisGora Then n.TimeTable.Nodes.MoveUp(n) Else n.TimeTable.Nodes.MoveDown(n)
            bsNodes.Position = n.TimeTable.Nodes.IndexOf(n)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A new TimeTableBlock puts itself in its entry's start or end list.
    ''' </summary>
    Private Sub Button_BlokDodaj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_StartDodaj.Click, Button_KoniecDodaj.Click
        Try
            Dim n As TimeTableNode = TryCast(bsNodes.Current, TimeTableNode)
            If n Is Nothing Then Return
            If sender Is Button_StartDodaj Then
                Dim b As New TimeTableBlock(n, TimeTableBlock.BlockTypes.StartBlock)
            Else
                Dim b As New TimeTableBlock(n, TimeTableBlock.BlockTypes.EndBlock)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_BlokUsun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_StartUsun.Click, Button_KoniecUsun.Click
        Try
            Dim bs As BindingSource = If(sender Is Button_StartUsun, bsStartBlocks, bsEndBlocks)
            If bs.Current IsNot Nothing Then bs.RemoveCurrent()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A value the grid cannot take (a time that is no time) is told and the cell keeps editing.
    ''' </summary>
    Private Sub DataGridView_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles DataGridView_Wpisy.DataError, DataGridView_Start.DataError, DataGridView_Koniec.DataError
        MessageBox.Show(Me, e.Exception.Message)
    End Sub

    Private Sub Button_Zamknij_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Zamknij.Click
        Me.Close()
    End Sub

End Class
