''' <summary>
''' Dialog for editing the engine's list of sheets: it lists every sheet of Engine.Sheets in a list
''' box, shows the selected sheet's name, cell size, grid line and scroll bar settings, and lets the
''' user add, delete and reorder sheets. Engine must be set before the form loads, since OnLoad
''' reads Engine.Sheets. The list box items and Engine.Sheets are kept in the same order, so each
''' handler uses the list box index directly as an array index. Edits in the controls are written
''' straight into the selected sheet. Structural changes also set Engine.Dirty and pass the selected
''' sheet to Engine.Sheet_AfterPropertyChange.
''' </summary>
Public Class Plansza_fZakladki

    '—Owner class
    Public Engine As WelraTix.DccEngine
    '--------------------------------------------------------------------------------
    '—load
    '--------------------------------------------------------------------------------
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' Items are the Sheet objects themselves, not their names, which is why every handler can
        ' cast SelectedItem back to WelraTix.Sheet.
        For Each Sheet In Engine.Sheets
            Me.ListBox.Items.Add(Sheet) ' dla kazdej zakladki dodajemy nazwe
        Next
        ' Selecting index 0 raises SelectedIndexChanged, which fills the editing controls for the
        ' first sheet.
        Me.ListBox.SelectedIndex = 0 ' zaznaczamy pierwszy element listy
    End Sub
    '--------------------------------------------------------------------------------
    ' Change standard behaviour to implement F1 key
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' F1 is caught here, before the default dialog key handling, and shows help; returning
        ' True tells the form the key was handled.
        Select Case keyData
            Case Keys.F1
                Button_Pomoc_Click(Nothing, Nothing)
                Return True
            Case Else
                Return MyBase.ProcessDialogKey(keyData)
        End Select
    End Function
    '--------------------------------------------------------------------------------
    Private Sub Button_Pomoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Pomoc.Click
        ' Help is shown only when Form_Start exists; the call passes two topic ids from
        ' ExportIds.HelpTopicIds.
        If Form_Start IsNot Nothing Then
            Form_Start.Help_Pokaz(ExportIds.HelpTopicIds.HELP_PLANSZE_EN, ExportIds.HelpTopicIds.HELP_PLANSZE)
        End If
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Try
            ' Applies the current settings first; setting DialogResult afterwards closes the form
            ' when it is shown modally.
            Button_Zastosuj_Click(Nothing, Nothing)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_Zastosuj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Zastosuj.Click
        Try
            ' Writes the spin box value into the selected sheet again before the engine is told
            ' that the sheet's properties changed.
            NumericUpDown_Wielkosc_ValueChanged(Nothing, Nothing)

            Engine.Sheet_AfterPropertyChange(CType(ListBox.SelectedItem, WelraTix.Sheet))
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox.SelectedIndexChanged
        Try

            ' Nothing here means no item is selected, for example after the selected sheet was
            ' removed; the editing panel is then hidden.
            Dim CurSheet As WelraTix.Sheet = CType(ListBox.SelectedItem, WelraTix.Sheet)
            If CurSheet Is Nothing Then
                Panel.Visible = False
                Exit Sub  ' jesli zmieniajac plansze usunieto ja to wychodzimy
            Else
                Panel.Visible = True
            End If

            ' Assigning the controls fires their change handlers, which write the same values back
            ' into this sheet, so loading the controls leaves the sheet as it was.
            TextBox_Nazwa.Text = CurSheet.Name
            ' The spin box's range is widened when needed so that this sheet's size always fits.
            NumericUpDown_Wielkosc.Minimum = Math.Min(NumericUpDown_Wielkosc.Minimum, CurSheet.CellSizeInPixels)
            NumericUpDown_Wielkosc.Maximum = Math.Max(NumericUpDown_Wielkosc.Maximum, CurSheet.CellSizeInPixels)
            ' NumericUpDown throws ArgumentOutOfRangeException for a value outside
            ' Minimum..Maximum, so the bounds must be widened before this assignment.
            NumericUpDown_Wielkosc.Value = CurSheet.CellSizeInPixels
            DrawHVLines_CheckBox.Checked = CurSheet.DrawVerHorLines
            ShowScrollBars_CheckBox.Checked = CurSheet.ShowScrollBars

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            Dim CurSheet As WelraTix.Sheet = CType(ListBox.SelectedItem, WelraTix.Sheet)
            If CurSheet Is Nothing Then Exit Sub  ' jesli zmieniajac plansze usunieto ja to wychodzimy

            ' The name is written on every keystroke; the engine is not notified until Zastosuj,
            ' OK or a structural change.
            CurSheet.Name = TextBox_Nazwa.Text

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub NumericUpDown_Wielkosc_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_Wielkosc.ValueChanged
        Try
            Dim CurSheet As WelraTix.Sheet = CType(ListBox.SelectedItem, WelraTix.Sheet)
            If CurSheet Is Nothing Then Exit Sub  ' jesli zmieniajac plansze usunieto ja to wychodzimy

            ' CInt rounds a fractional spin value to the nearest integer, with halves going to the
            ' even number.
            CurSheet.CellSizeInPixels = CInt(NumericUpDown_Wielkosc.Value)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub DrawHVLines_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrawHVLines_CheckBox.CheckedChanged
        Try
            Dim CurSheet As WelraTix.Sheet = CType(ListBox.SelectedItem, WelraTix.Sheet)
            If CurSheet Is Nothing Then Exit Sub  ' jesli zmieniajac plansze usunieto ja to wychodzimy

            CurSheet.DrawVerHorLines = DrawHVLines_CheckBox.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ShowScrollBars_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowScrollBars_CheckBox.CheckedChanged
        Try
            Dim CurSheet As WelraTix.Sheet = CType(ListBox.SelectedItem, WelraTix.Sheet)
            If CurSheet Is Nothing Then Exit Sub  ' jesli zmieniajac plansze usunieto ja to wychodzimy

            CurSheet.ShowScrollBars = ShowScrollBars_CheckBox.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_Dodaj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Dodaj.Click
        Try
            ' ReDim Preserve grows the array by one slot and keeps the existing sheets; the new
            ' sheet takes the last index, matching the position it gets at the end of the list
            ' box.
            Dim newSubscriptIdx As Integer = UBound(Engine.Sheets) + 1
            ReDim Preserve Engine.Sheets(newSubscriptIdx)
            Dim newSheet As New WelraTix.Sheet(Engine)
            Engine.Sheets(newSubscriptIdx) = newSheet

            ListBox.Items.Add(newSheet) ' dla kazdej zakladki dodajemy nazwe
            ' Selecting the new sheet loads its properties into the editing controls through
            ' SelectedIndexChanged.
            ListBox.SelectedItem = newSheet

            Engine.Dirty = True
            Engine.Sheet_AfterPropertyChange(CType(ListBox.SelectedItem, WelraTix.Sheet))
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_Usun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Usun.Click
        Try
            Dim CurSheet As WelraTix.Sheet = CType(ListBox.SelectedItem, WelraTix.Sheet)
            If CurSheet Is Nothing Then Exit Sub  '  nie ma zakladek to wychodzimy
            ' A UBound of 0 means only one sheet is left, and the last sheet is never deleted.
            If UBound(Engine.Sheets) = 0 Then Exit Sub ' jest tylko jedna zakladka zostawiamy

            ' Only a sheet whose Cells_List is empty may be deleted; otherwise a message is shown
            ' and nothing changes.
            If CurSheet.Cells_List.Count <> 0 Then
                MessageBox.Show(Me, My.Resources.Plansza_fZakladki_NoEmpty)
                Exit Sub
            End If

            If MessageBox.Show(Me, My.Resources.Plansza_fZakladki_UI, "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub

            'pobieramy index zaznczonego elementu
            Dim index As Integer = Me.ListBox.SelectedIndex

            ' Example: Sheets A,B,C with B (index 1) selected: the loop copies C into index 1,
            ' giving A,C,C, and the ReDim below trims it to A,C.
            For i As Integer = index To UBound(Engine.Sheets) - 1
                Engine.Sheets(i) = Engine.Sheets(i + 1)
            Next

            ReDim Preserve Engine.Sheets(UBound(Engine.Sheets) - 1)

            'usuwamy zaznaczony element z listy
            ListBox.Items.RemoveAt(index)
            ' Example: deleting C at index 2 from A,B,C leaves 2 items, fewer than 3, so B at
            ' index 1 is selected; otherwise the sheet that moved into the deleted slot is
            ' selected.
            If ListBox.Items.Count < index + 1 Then
                ListBox.SelectedIndex = index - 1  ' poprzedni element usuwany jest ostatnim
            Else
                ListBox.SelectedIndex = index
            End If

            Engine.Dirty = True
            Engine.Sheet_AfterPropertyChange(CType(ListBox.SelectedItem, WelraTix.Sheet))
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
            Exit Sub
        End Try
    End Sub

    Private Sub Button_WGore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_WGore.Click
        Try
            Dim index As Integer = ListBox.SelectedIndex
            ' jesli jest pierwszym elementem to nie przesuwamy go dalej
            If index <= 0 Then Exit Sub

            'przechowuje nazwe elementu na niszym poziomie
            Dim tmp As WelraTix.Sheet = Engine.Sheets(index - 1)
            'przenosimy element wyzej na nizszy
            Engine.Sheets(index - 1) = Engine.Sheets(index)
            ' Example: A,B,C with B at index 1: the array becomes B,A,C; the list box below drops
            ' A at 0 and reinserts it at 1 to match, and index 0 is selected so B stays selected.
            Engine.Sheets(index) = tmp

            'usuwamy element z listboxa
            ListBox.Items.RemoveAt(index - 1)
            'wstawiamy nazwe elementu na nizszy poziom
            ListBox.Items.Insert(index, tmp)
            'zaznaczamy element na nizszym poziome
            ListBox.SelectedIndex = index - 1

            ' Reordering changes only the order of Engine.Sheets, yet it still marks the engine
            ' dirty and passes it the moved sheet.
            Engine.Dirty = True
            Engine.Sheet_AfterPropertyChange(CType(ListBox.SelectedItem, WelraTix.Sheet))
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_WDol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_WDol.Click
        Try
            Dim index As Integer = ListBox.SelectedIndex
            ' jesli jest ostatnim elementem to nie przesuwamy go dalej
            'jesli zaznaczony element nie istnieje to wychodzimy
            If index < 0 Or index + 1 >= ListBox.Items.Count Then Exit Sub

            'przechowuje nazwe elementu na niszym poziomie
            Dim tmp As WelraTix.Sheet = Engine.Sheets(index)
            'przenosimy element nizej na wyzszy
            Engine.Sheets(index) = Engine.Sheets(index + 1)
            ' Example: A,B,C with B at index 1: the array becomes A,C,B; the list box drops B at 1
            ' and inserts it at 2, and index 2 is selected so B stays selected.
            Engine.Sheets(index + 1) = tmp

            'usuwamy element z listboxa
            ListBox.Items.RemoveAt(index)
            'wstawiamy nazwe elementu na wyzszy poziom 
            ListBox.Items.Insert(index + 1, tmp)
            'zaznaczamy element na wyzszym poziomie
            ListBox.SelectedIndex = index + 1

            Engine.Dirty = True
            Engine.Sheet_AfterPropertyChange(CType(ListBox.SelectedItem, WelraTix.Sheet))
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
