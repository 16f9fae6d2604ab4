' Shows and edits the settings of one Block held in PlanszaBlok, which the caller must assign,
' together with ListaFabrykSystemow, before the form loads. OnLoad copies the block's properties
' into the controls, and from then on each control's change handler writes its value straight back
' to the block, so edits take effect at once and the OK button only closes the dialog and redraws.
' The DCC type combo and the binding list work as a pair: changing the type is refused while a
' sub-item 1 binding exists, the list of bind names is refreshed from the block, Button_Polacz
' creates, replaces or removes a WiezSystemAPulpit binding through the Plansza_fPolaczZ dialog,
' and selecting a list entry shows the configuration panel supplied by ListaFabrykSystemow. The
' mInLoad flag keeps the DCC type and feedback-time handlers quiet until the form has finished
' filling.
Imports WelraTix
Public Class Plansza_fBlok
    ''' <summary>
    ''' True until OnLoad has filled the controls and bound the DCC type list;
    ''' ComboBox_Rodzaj_SelectedIndexChanged and both feedback-time handlers return early while it
    ''' is set. If PlanszaBlok is Nothing at load, it never turns False.
    ''' </summary>
    Private mInLoad As Boolean = True
    ''' <summary>
    ''' Source of the per-element configuration panels shown beside the binding list; only
    ''' ListBox_z1_Wiezi_SelectedIndexChanged reads it, so it must be assigned before a binding is
    ''' selected.
    ''' </summary>
    Public ListaFabrykSystemow As ListaFabrykSystemow
    ''' <summary>
    ''' The block being edited. Handlers change it in place, so there is no separate copy to roll
    ''' back to.
    ''' </summary>
    Public PlanszaBlok As Block

    ''' <summary>
    ''' Fills the controls from PlanszaBlok. When PlanszaBlok is Nothing nothing is filled and every
    ''' control keeps its designer default.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        If PlanszaBlok IsNot Nothing Then
            'blokowane zdarzenia przy wypełnianiu
            Dim b As Block = PlanszaBlok
            ' Only handlers that test mInLoad are actually silenced; assigning the other controls
            ' raises their change handlers, which write the value just read back to the block (for
            ' the name, that also redraws it).
            TextBox_Nazwa.Text = b.Name
            ' These are NumericUpDown values; a block value outside a control's Minimum to Maximum
            ' range makes the Value assignment throw, and OnLoad has no Try around it.
            TextBox_Odleglosc0.Value = CDec(b.DistanceToStop(Block.BlockEnds.RightTopEnd))
            TextBox_Odleglosc1.Value = CDec(b.DistanceToStop(Block.BlockEnds.LeftBottomEnd))
            OdlegloscTmp0_NumericUpDown.Value = CDec(b.DistanceToStopTmp(Block.BlockEnds.RightTopEnd))
            OdlegloscTmp1_NumericUpDown.Value = CDec(b.DistanceToStopTmp(Block.BlockEnds.LeftBottomEnd))
            TextBox_OdlegloscZwalniania0.Value = CDec(b.DistanceBeforeBreaking(Block.BlockEnds.RightTopEnd))
            TextBox_OdlegloscZwalniania1.Value = CDec(b.DistanceBeforeBreaking(Block.BlockEnds.LeftBottomEnd))
            TextBox_Predkosc_Start.Text = CStr(b.SpeedAfterStart)
            ' The combo index is the numeric value of the limit-type enum, so the combo's item
            ' order must match the enum; the change handler casts the index back the same way.
            ComboBox_Predkosc_Start.SelectedIndex = CInt(b.SpeedAfterStart_LimitType)
            TextBox_Predkosc_Przejazd.Text = CStr(b.SpeedOnPassingBy)
            ComboBox_Predkosc_Przejazd.SelectedIndex = CInt(b.SpeedOnPassingBy_LimitType)
            TextBox_Predkosc_Stop.Text = CStr(b.SpeedBeforeStop)

            TextBox_Predkosc_Start2.Text = CStr(b.SpeedAfterStart_ToLeftBottomEnd)
            ComboBox_Predkosc_Start2.SelectedIndex = CInt(b.SpeedAfterStart_ToLeftBottomEnd_LimitType)
            TextBox_Predkosc_Przejazd2.Text = CStr(b.SpeedOnPassingBy_ToLeftBottomEnd)
            ComboBox_Predkosc_Przejazd2.SelectedIndex = CInt(b.SpeedOnPassingBy_ToLeftBottomEnd_LimitType)
            TextBox_Predkosc_Stop2.Text = CStr(b.SpeedBeforeStop_ToLeftBottomEnd)

            CheckBox_NieZatrzymuj0.Checked = b.DontStopOnEnd(Block.BlockEnds.RightTopEnd)
            CheckBox_NieZatrzymuj1.Checked = b.DontStopOnEnd(Block.BlockEnds.LeftBottomEnd)
            TrainDelayMin_TextBox.Value = CDec(b.TrainStartDelay_Min)
            TrainDelayMax_TextBox.Value = CDec(b.TrainStartDelay_Max)
            SignalRedDelay_Min_NumericUpDown.Value = CDec(b.SignalRedDelay_Min)
            SignalRedDelay_Max_NumericUpDown.Value = CDec(b.SignalRedDelay_Max)
            SignalDelayMin_NumericUpDown.Value = CDec(b.SignalSetDelay_Min)
            SignalDelayMax_NumericUpDown.Value = CDec(b.SignalSetDelay_Max)

            AskUserToBindEngine_CheckBox.Checked = b.AskUserToBindNewTrain
            ' Shifted by one so that enum value -1 lands on index 0: a direction of 0 shows index
            ' 1, and AutoUnbindEngine_ComboBox_SelectedIndexChanged subtracts 1 to undo it.
            AutoUnbindEngine_ComboBox.SelectedIndex = CInt(b.AutoUnBindTrainOnLeaveBlock_Direction) + 1

            ' A missing minimum time unchecks the box and shows 0 in the spinner, since
            ' GetValueOrDefault returns 0 for an empty Integer?. Both assignments reach handlers
            ' that return early because mInLoad is still True.
            FeedbackTime_CheckBox.Checked = b.FeedbackMinTimeMs.HasValue
            FeedbackTimeNumericUpDown.Value = CDec(b.FeedbackMinTimeMs.GetValueOrDefault)

            b = Nothing
            Dim RodzajeDCC_Lista_s As Block.RodzajeDCC_Item() = Block.RodzajeDCC_Lista()
            ' Binding the data source can raise SelectedIndexChanged on ComboBox_Rodzaj; mInLoad
            ' is still True here, so that handler ignores it and the block's DCCType is not
            ' overwritten with the first list entry.
            ComboBox_Rodzaj.DataSource = RodzajeDCC_Lista_s
            ' Cleared before the block's own type is selected, so that selection passes through
            ' the handler, which finds the type unchanged and does nothing.
            mInLoad = False

            ' Picks the list entry whose Rodzaj equals the block's DCCType; if none matches, the
            ' combo keeps whatever the binding selected and the block is left as it is.
            For Each z As Block.RodzajeDCC_Item In RodzajeDCC_Lista_s
                If z.Rodzaj = PlanszaBlok.DCCType Then
                    ComboBox_Rodzaj.SelectedItem = z
                    Exit For
                End If
            Next
            ' The binding list is filled only after the type combo has a selection, because
            ' Licz_RodzajeWiezi empties the list when it has none.
            Licz_RodzajeWiezi()

            ' The events editor works on the block's own engine and event list, so edits made
            ' there land directly on the block.
            Ctl_WFEventList1.myEngine = PlanszaBlok.Engine
            Ctl_WFEventList1.myEventOwnerList = PlanszaBlok.EventList

            ' The checkbox handler was suppressed when the box was set above; calling it now
            ' enables or disables the spinner to match and writes the same feedback time and
            ' AskUserToBindNewTrain back to the block.
            FeedbackTime_CheckBox_CheckedChanged(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Intercepts F1 before normal dialog key handling; returning True marks the key as handled, so
    ''' the base class never sees it.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = Keys.F1 Then
            Button_Pomoc_Click(Nothing, Nothing)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    Private Sub Button_Pomoc_Click(sender As Object, e As EventArgs) Handles Button_Pomoc.Click
        ' When Form_Start is Nothing, both F1 and the help button do nothing.
        If Form_Start IsNot Nothing Then
            Form_Start.Help_Pokaz(ExportIds.HelpTopicIds.HELP_BLOKI_EN, ExportIds.HelpTopicIds.HELP_BLOKI)
        End If
    End Sub

    ''' <summary>
    ''' Changes the block's DCC type when the user picks another entry. The change is refused while
    ''' any binding on sub-item 1 exists: a message is shown and the combo is set back to the entry
    ''' matching the current DCCType. That reset re-enters this handler, but the selected type then
    ''' equals DCCType, so it falls through without change. Bindings on other sub-items do not block
    ''' the change.
    ''' </summary>
    Private Sub ComboBox_Rodzaj_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Rodzaj.SelectedIndexChanged
        Try
            If mInLoad Then Return
            Dim ri As Block.RodzajeDCC_Item = DirectCast(ComboBox_Rodzaj.SelectedItem, Block.RodzajeDCC_Item)
            If ri.Rodzaj <> PlanszaBlok.DCCType Then
                'sprawdzenie czy jakiekolwiek wiązania istnieją
                For Each w As WiezSystemAPulpit In PlanszaBlok.BindList
                    If w.CellSubItemNo_1Base = 1 Then
                        MessageBox.Show(Me, My.Resources.Plansza_f_Bind_NotEmpty)
                        For Each x In CType(ComboBox_Rodzaj.DataSource, IEnumerable)
                            Dim rm As Block.RodzajeDCC_Item = DirectCast(x, Block.RodzajeDCC_Item)
                            If rm.Rodzaj = PlanszaBlok.DCCType Then
                                ComboBox_Rodzaj.SelectedItem = rm
                                Exit Sub
                            End If
                        Next
                    End If
                Next
                ' Written only after the binding check has passed; the binding list is then
                ' rebuilt from the block, so it reflects the new type.
                PlanszaBlok.DCCType = ri.Rodzaj
                Licz_RodzajeWiezi()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Fills ListBox_Wiezi from the block's GetListOfBindNames. The combo selection is only used as
    ''' a guard, so with no type selected the list is emptied.
    ''' </summary>
    Private Sub Licz_RodzajeWiezi()
        If ComboBox_Rodzaj.SelectedItem Is Nothing Then
            ListBox_Wiezi.DataSource = Nothing
        Else
            ListBox_Wiezi.DataSource = PlanszaBlok.GetListOfBindNames()
        End If
    End Sub

    ''' <summary>
    ''' Each keystroke renames the block and redraws it, so the drawing follows the text as it is
    ''' typed.
    ''' </summary>
    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            PlanszaBlok.Name = TextBox_Nazwa.Text
            PlanszaBlok.RedrawWholeBlock(Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' All edits were already written to the block by the change handlers; OK only sets
    ''' DialogResult, which closes a modal dialog, and redraws the block once more.
    ''' </summary>
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.OK
            PlanszaBlok.RedrawWholeBlock(Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Edits the binding for the selected bind type on sub-item 1 through a Plansza_fPolaczZ
    ''' dialog. After OK, the current binding with the same sub-item and type is looked up, then the
    ''' chosen radio button decides the action: none removes it after confirmation, existing rebinds
    ''' to the chosen element only if it differs, and new always replaces it with a binding to a
    ''' freshly configured element.
    ''' </summary>
    Private Sub Button_Polacz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Polacz.Click
        Try
            If ListBox_Wiezi.SelectedItem Is Nothing Then Exit Sub
            Dim zyc As BindNameWithType = CType(ListBox_Wiezi.SelectedItem, BindNameWithType)
            ' The dialog is disposed at End Using, including on the early Exit Sub when the user
            ' does not press OK.
            Using fzy As New Plansza_fPolaczZ
            fzy.Element = PlanszaBlok
            fzy.Engine = PlanszaBlok.Engine
            fzy.NrPodelementu = 1
            fzy.BindType = zyc.BindType
            If fzy.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
            Dim w As WiezSystemAPulpit = Nothing
            Dim czy_jest As Boolean = False
            ' The loop reuses w, so w is the matching binding only when czy_jest is True; without
            ' a match it holds the last binding in the list, or Nothing if the list is empty.
            For Each w In PlanszaBlok.BindList
                If w.CellSubItemNo_1Base = fzy.NrPodelementu And w.BindType = fzy.BindType Then
                    czy_jest = True
                    Exit For
                End If
            Next

            If fzy.RadioButton_Zaden.Checked Then
                'zaden
                If czy_jest Then
                    ' The binding is removed only on a Yes in the confirmation box; on No it stays
                    ' as it was.
                    If MessageBox.Show(Me, My.Resources.Plansza_f_Bind_Unbind, "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                        w.Odlacz()
                    End If
                End If

            ElseIf fzy.RadioButton_Istniejacy.Checked Then
                'wybierz istniejący
                If fzy.ComboBox_Istniejace.SelectedItem IsNot Nothing Then
                    ' OrElse keeps w from being read when no binding was found. Choosing the
                    ' element that is already bound leaves the binding untouched.
                    If czy_jest = False OrElse w.ElementSystemu IsNot fzy.ComboBox_Istniejace.SelectedItem Then
                        If czy_jest Then w.Odlacz()
                        w = New WiezSystemAPulpit(CType(fzy.ComboBox_Istniejace.SelectedItem, SystemElementBaza), PlanszaBlok, fzy.NrPodelementu, fzy.BindType)
                    End If
                End If

            ElseIf fzy.RadioButton_Nowe.Checked Then
                'nowy
                If fzy.ComboBox_RodzajNowego.SelectedItem IsNot Nothing Then
                    If czy_jest Then w.Odlacz()
                    Dim select_item As SystemElementBaza = CType(fzy.ComboBox_RodzajNowego.SelectedItem, SystemElementBaza)
                    ' The chosen element's System is set from the DCC system combo before it is
                    ' bound; with no system selected it becomes Nothing.
                    select_item.System = CType(fzy.ComboBox_SystemyDCC.SelectedItem, SystemBaza)
                    w = New WiezSystemAPulpit(select_item, PlanszaBlok, fzy.NrPodelementu, fzy.BindType)
                End If
            End If
            End Using
            ' Refreshes the configuration panel for the selected list entry so it shows the
            ' binding as it now stands, or clears it if the binding was removed.
            ListBox_z1_Wiezi_SelectedIndexChanged(Me, New System.EventArgs)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Shows the configuration panel for the element bound to sub-item 1 with the selected bind
    ''' type. The panel holds at most one control, at index 0. With no such binding that control is
    ''' disposed and the panel cleared; otherwise a panel is obtained from ListaFabrykSystemow, and
    ''' if one of the same type is already shown, the existing one is kept and reloaded instead.
    ''' </summary>
    Private Sub ListBox_z1_Wiezi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox_Wiezi.SelectedIndexChanged
        Try
            Dim zyc As BindNameWithType = CType(ListBox_Wiezi.SelectedItem, BindNameWithType)
            Dim w As WiezSystemAPulpit = Nothing
            Dim czy_jest As Boolean = False
            For Each w In PlanszaBlok.BindList
                If w.CellSubItemNo_1Base = 1 And w.BindType = zyc.BindType Then
                    czy_jest = True
                    Exit For
                End If
            Next
            If czy_jest = False Then
                ' Disposing a control also removes it from its parent's Controls; Clear then
                ' removes anything left.
                If Panel.Controls.Count > 0 Then Panel.Controls(0).Dispose()
                Panel.Controls.Clear()
                Exit Sub
            End If

            Dim c As Systemy_fWiezi_ParametryPanel = CType(ListaFabrykSystemow.WezListe.SzukajPodformuKonfiguracjiElementu(Panel, w.ElementSystemu), Systemy_fWiezi_ParametryPanel)
            czy_jest = False
            If Panel.Controls.Count > 0 Then
                ' Types are compared, not instances, so switching between two bindings that use
                ' the same panel type keeps the panel on screen and only reloads its data.
                If Panel.Controls(0).GetType Is c.GetType Then
                    czy_jest = True
                Else
                    Panel.Controls(0).Dispose()
                End If
            End If
            If czy_jest = False Then
                Panel.Controls.Add(c)
            Else
                c = CType(Panel.Controls(0), Systemy_fWiezi_ParametryPanel)
            End If
            ' Loads the bound element's data into whichever panel is now shown.
            c.WczytajDane(w.ElementSystemu)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Empty text is ignored so the user can clear the field while typing. Text that IsNumeric
    ''' rejects is replaced with the block's current value; that replacement raises this handler
    ''' again, which then parses the restored text and writes the same value. Accepted text is
    ''' stored as Single.
    ''' </summary>
    Private Sub TextBox_Odleglosc0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Odleglosc0.TextChanged
        Try
            If PlanszaBlok IsNot Nothing AndAlso TextBox_Odleglosc0.Text.Length > 0 Then
                If IsNumeric(TextBox_Odleglosc0.Text) = False Then
                    TextBox_Odleglosc0.Text = CStr(PlanszaBlok.DistanceToStop(Block.BlockEnds.RightTopEnd))
                Else
                    PlanszaBlok.DistanceToStop(Block.BlockEnds.RightTopEnd) = CSng(TextBox_Odleglosc0.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the right-top handler, for the stop distance at the left-bottom end.
    ''' </summary>
    Private Sub TextBox_Odleglosc1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Odleglosc1.TextChanged
        Try
            If PlanszaBlok IsNot Nothing AndAlso TextBox_Odleglosc1.Text.Length > 0 Then
                If IsNumeric(TextBox_Odleglosc1.Text) = False Then
                    TextBox_Odleglosc1.Text = CStr(PlanszaBlok.DistanceToStop(Block.BlockEnds.LeftBottomEnd))
                Else
                    PlanszaBlok.DistanceToStop(Block.BlockEnds.LeftBottomEnd) = CSng(TextBox_Odleglosc1.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads Value rather than Text, converted to Single, so no numeric check is needed; the
    ''' left-bottom handler below does the same.
    ''' </summary>
    Private Sub OdlegloscTmp0_NumericUpDown_TextChanged(sender As Object, e As EventArgs) Handles OdlegloscTmp0_NumericUpDown.TextChanged
        Try
            If PlanszaBlok IsNot Nothing Then
                PlanszaBlok.DistanceToStopTmp(Block.BlockEnds.RightTopEnd) = Convert.ToSingle(OdlegloscTmp0_NumericUpDown.Value)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub OdlegloscTmp1_NumericUpDown_TextChanged(sender As Object, e As EventArgs) Handles OdlegloscTmp1_NumericUpDown.TextChanged
        Try
            If PlanszaBlok IsNot Nothing Then
                PlanszaBlok.DistanceToStopTmp(Block.BlockEnds.LeftBottomEnd) = Convert.ToSingle(OdlegloscTmp1_NumericUpDown.Value)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same parse-or-restore pattern as the stop distances, for DistanceBeforeBreaking at the
    ''' right-top end; the left-bottom handler below mirrors it.
    ''' </summary>
    Private Sub TextBox_OdlegloscZwalniania0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_OdlegloscZwalniania0.TextChanged
        Try
            If PlanszaBlok IsNot Nothing AndAlso TextBox_OdlegloscZwalniania0.Text.Length > 0 Then
                If IsNumeric(TextBox_OdlegloscZwalniania0.Text) = False Then
                    TextBox_OdlegloscZwalniania0.Text = CStr(PlanszaBlok.DistanceBeforeBreaking(Block.BlockEnds.RightTopEnd))
                Else
                    PlanszaBlok.DistanceBeforeBreaking(Block.BlockEnds.RightTopEnd) = CSng(TextBox_OdlegloscZwalniania0.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_OdlegloscZwalniania1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_OdlegloscZwalniania1.TextChanged
        Try
            If PlanszaBlok IsNot Nothing AndAlso TextBox_OdlegloscZwalniania1.Text.Length > 0 Then
                If IsNumeric(TextBox_OdlegloscZwalniania1.Text) = False Then
                    TextBox_OdlegloscZwalniania1.Text = CStr(PlanszaBlok.DistanceBeforeBreaking(Block.BlockEnds.LeftBottomEnd))
                Else
                    PlanszaBlok.DistanceBeforeBreaking(Block.BlockEnds.LeftBottomEnd) = CSng(TextBox_OdlegloscZwalniania1.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Speeds are stored as Integer: CInt rounds half to even, so an accepted "7.5" becomes 8 and
    ''' "6.5" becomes 6 under a culture that uses a point. Text beyond the Integer range throws
    ''' OverflowException, which the Catch shows as a message.
    ''' </summary>
    Private Sub TextBox_Predkosc_Start_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Predkosc_Start.TextChanged
        Try
            If PlanszaBlok IsNot Nothing AndAlso TextBox_Predkosc_Start.Text.Length > 0 Then
                If IsNumeric(TextBox_Predkosc_Start.Text) = False Then
                    TextBox_Predkosc_Start.Text = CStr(PlanszaBlok.SpeedAfterStart)
                Else
                    PlanszaBlok.SpeedAfterStart = CInt(TextBox_Predkosc_Start.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The selected index is cast straight to SpeedLimitTypes, the reverse of the load step; with
    ''' no selection the index is -1 and that value is cast as well.
    ''' </summary>
    Private Sub ComboBox_Predkosc_Start_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Predkosc_Start.SelectedIndexChanged
        Try
            If PlanszaBlok IsNot Nothing Then
                PlanszaBlok.SpeedAfterStart_LimitType = CType(ComboBox_Predkosc_Start.SelectedIndex, Block.SpeedLimitTypes)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same parse, restore and rounding rules as the start speed, for SpeedOnPassingBy.
    ''' </summary>
    Private Sub TextBox_Predkosc_Przejazd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Predkosc_Przejazd.TextChanged
        Try
            If PlanszaBlok IsNot Nothing AndAlso TextBox_Predkosc_Przejazd.Text.Length > 0 Then
                If IsNumeric(TextBox_Predkosc_Przejazd.Text) = False Then
                    TextBox_Predkosc_Przejazd.Text = CStr(PlanszaBlok.SpeedOnPassingBy)
                Else
                    PlanszaBlok.SpeedOnPassingBy = CInt(TextBox_Predkosc_Przejazd.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_Predkosc_Przejazd_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Predkosc_Przejazd.SelectedIndexChanged
        Try
            If PlanszaBlok IsNot Nothing Then
                PlanszaBlok.SpeedOnPassingBy_LimitType = CType(ComboBox_Predkosc_Przejazd.SelectedIndex, Block.SpeedLimitTypes)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same parse, restore and rounding rules, for SpeedBeforeStop.
    ''' </summary>
    Private Sub TextBox_Predkosc_Stop_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Predkosc_Stop.TextChanged
        Try
            If PlanszaBlok IsNot Nothing AndAlso TextBox_Predkosc_Stop.Text.Length > 0 Then
                If IsNumeric(TextBox_Predkosc_Stop.Text) = False Then
                    TextBox_Predkosc_Stop.Text = CStr(PlanszaBlok.SpeedBeforeStop)
                Else
                    PlanszaBlok.SpeedBeforeStop = CInt(TextBox_Predkosc_Stop.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The "2" controls mirror the speed controls above for the _ToLeftBottomEnd properties, with
    ''' the same parse, restore and rounding rules.
    ''' </summary>
    Private Sub TextBox_Predkosc_Start2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Predkosc_Start2.TextChanged
        Try
            If PlanszaBlok IsNot Nothing AndAlso TextBox_Predkosc_Start2.Text.Length > 0 Then
                If IsNumeric(TextBox_Predkosc_Start2.Text) = False Then
                    TextBox_Predkosc_Start2.Text = CStr(PlanszaBlok.SpeedAfterStart_ToLeftBottomEnd)
                Else
                    PlanszaBlok.SpeedAfterStart_ToLeftBottomEnd = CInt(TextBox_Predkosc_Start2.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_Predkosc_Start2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Predkosc_Start2.SelectedIndexChanged
        Try
            If PlanszaBlok IsNot Nothing Then
                PlanszaBlok.SpeedAfterStart_ToLeftBottomEnd_LimitType = CType(ComboBox_Predkosc_Start2.SelectedIndex, Block.SpeedLimitTypes)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Predkosc_Przejazd2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Predkosc_Przejazd2.TextChanged
        Try
            If PlanszaBlok IsNot Nothing AndAlso TextBox_Predkosc_Przejazd2.Text.Length > 0 Then
                If IsNumeric(TextBox_Predkosc_Przejazd2.Text) = False Then
                    TextBox_Predkosc_Przejazd2.Text = CStr(PlanszaBlok.SpeedOnPassingBy_ToLeftBottomEnd)
                Else
                    PlanszaBlok.SpeedOnPassingBy_ToLeftBottomEnd = CInt(TextBox_Predkosc_Przejazd2.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_Predkosc_Przejazd2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Predkosc_Przejazd2.SelectedIndexChanged
        Try
            If PlanszaBlok IsNot Nothing Then
                PlanszaBlok.SpeedOnPassingBy_ToLeftBottomEnd_LimitType = CType(ComboBox_Predkosc_Przejazd2.SelectedIndex, Block.SpeedLimitTypes)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    Private Sub TextBox_Predkosc_Stop2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Predkosc_Stop2.TextChanged
        Try
            If PlanszaBlok IsNot Nothing AndAlso TextBox_Predkosc_Stop2.Text.Length > 0 Then
                If IsNumeric(TextBox_Predkosc_Stop2.Text) = False Then
                    TextBox_Predkosc_Stop2.Text = CStr(PlanszaBlok.SpeedBeforeStop_ToLeftBottomEnd)
                Else
                    PlanszaBlok.SpeedBeforeStop_ToLeftBottomEnd = CInt(TextBox_Predkosc_Stop2.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the checkbox straight into DontStopOnEnd for the right-top end; the next handler does
    ''' the same for the left-bottom end.
    ''' </summary>
    Private Sub CheckBox_NieZatrzymuj0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_NieZatrzymuj0.CheckedChanged
        Try
            If PlanszaBlok IsNot Nothing Then
                PlanszaBlok.DontStopOnEnd(Block.BlockEnds.RightTopEnd) = CheckBox_NieZatrzymuj0.Checked
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub CheckBox_NieZatrzymuj1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_NieZatrzymuj1.CheckedChanged
        Try
            If PlanszaBlok IsNot Nothing Then
                PlanszaBlok.DontStopOnEnd(Block.BlockEnds.LeftBottomEnd) = CheckBox_NieZatrzymuj1.Checked
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Convert.ToInt32 on the Decimal value rounds half to even. Each minimum and maximum is
    ''' written on its own, with no check here that the minimum stays at or below the maximum.
    ''' </summary>
    Private Sub TrainDelayMin_TextBox_ValueChanged(sender As Object, e As EventArgs) Handles TrainDelayMin_TextBox.ValueChanged
        Try
            If PlanszaBlok IsNot Nothing Then
                PlanszaBlok.TrainStartDelay_Min = Convert.ToInt32(TrainDelayMin_TextBox.Value)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TrainDelayMax_TextBox_ValueChanged(sender As Object, e As EventArgs) Handles TrainDelayMax_TextBox.ValueChanged
        Try
            If PlanszaBlok IsNot Nothing Then
                PlanszaBlok.TrainStartDelay_Max = Convert.ToInt32(TrainDelayMax_TextBox.Value)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same conversion and independent writes, for the red-signal delay range.
    ''' </summary>
    Private Sub SignalRedDelay_Min_NumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles SignalRedDelay_Min_NumericUpDown.ValueChanged
        Try
            If PlanszaBlok IsNot Nothing Then
                PlanszaBlok.SignalRedDelay_Min = Convert.ToInt32(SignalRedDelay_Min_NumericUpDown.Value)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub SignalRedDelay_Max_NumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles SignalRedDelay_Max_NumericUpDown.ValueChanged
        Try
            If PlanszaBlok IsNot Nothing Then
                PlanszaBlok.SignalRedDelay_Max = Convert.ToInt32(SignalRedDelay_Max_NumericUpDown.Value)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same conversion and independent writes, for the signal-set delay range.
    ''' </summary>
    Private Sub SignalDelayMin_TextBox_ValueChanged(sender As Object, e As EventArgs) Handles SignalDelayMin_NumericUpDown.ValueChanged
        Try
            If PlanszaBlok IsNot Nothing Then
                PlanszaBlok.SignalSetDelay_Min = Convert.ToInt32(SignalDelayMin_NumericUpDown.Value)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub SignalDelayMax_TextBox_ValueChanged(sender As Object, e As EventArgs) Handles SignalDelayMax_NumericUpDown.ValueChanged
        Try
            If PlanszaBlok IsNot Nothing Then
                PlanszaBlok.SignalSetDelay_Max = Convert.ToInt32(SignalDelayMax_NumericUpDown.Value)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    Private Sub AskUserToBindEngine_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles AskUserToBindEngine_CheckBox.CheckedChanged
        Try
            If PlanszaBlok IsNot Nothing Then
                PlanszaBlok.AskUserToBindNewTrain = AskUserToBindEngine_CheckBox.Checked
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Undoes the +1 offset used at load: index 0 becomes -1, index 1 becomes 0 and index 2 becomes
    ''' 1, cast to BlockEnds.
    ''' </summary>
    Private Sub AutoUnbindEngine_ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AutoUnbindEngine_ComboBox.SelectedIndexChanged
        Try
            If PlanszaBlok IsNot Nothing Then
                PlanszaBlok.AutoUnBindTrainOnLeaveBlock_Direction = CType(CInt(AutoUnbindEngine_ComboBox.SelectedIndex) - 1, Block.BlockEnds)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the spinner only while the box is checked, and stores the spinner value as the
    ''' minimum feedback time when checked, or an empty Integer? when not. It also rewrites
    ''' AskUserToBindNewTrain from its own checkbox. Skipped while mInLoad is set; OnLoad calls it
    ''' once afterwards.
    ''' </summary>
    Private Sub FeedbackTime_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles FeedbackTime_CheckBox.CheckedChanged
        Try
            If mInLoad Then Return
            If PlanszaBlok IsNot Nothing Then
                FeedbackTimeNumericUpDown.Enabled = FeedbackTime_CheckBox.Checked
                If FeedbackTime_CheckBox.Checked Then
                    PlanszaBlok.FeedbackMinTimeMs = Convert.ToInt32(FeedbackTimeNumericUpDown.Value)
                Else
                    PlanszaBlok.FeedbackMinTimeMs = Nothing
                End If
                PlanszaBlok.AskUserToBindNewTrain = AskUserToBindEngine_CheckBox.Checked
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' While the box is unchecked, a spinner change still writes Nothing, so the block's value
    ''' stays empty whatever the spinner shows.
    ''' </summary>
    Private Sub FeedbackTimeNumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles FeedbackTimeNumericUpDown.ValueChanged
        Try
            If mInLoad Then Return
            If PlanszaBlok IsNot Nothing Then
                If FeedbackTime_CheckBox.Checked Then
                    PlanszaBlok.FeedbackMinTimeMs = Convert.ToInt32(FeedbackTimeNumericUpDown.Value)
                Else
                    PlanszaBlok.FeedbackMinTimeMs = Nothing
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
