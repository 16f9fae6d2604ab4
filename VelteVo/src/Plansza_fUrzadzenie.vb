' Dialog form that edits one WelraTix.Device: OnLoad copies the device's properties into the
' controls, and from then on each control's change handler writes its value straight back to
' Element, so edits take effect as they are made rather than when OK is pressed. The mInLoad flag
' mutes the guarded handlers while OnLoad fills controls, so that loading cannot cascade into
' writes of other fields. Bindings between the device and system elements are chosen in a
' Plansza_fPolaczZ dialog, and the chosen binding's parameters are shown in a subform placed in
' Panel. Dependent devices are edited with two list boxes that move entries between them. The
' caller must set Element and ListaFabrykSystemow before showing the form, and handler errors are
' reported in message boxes.
Imports WelraTix
Public Class Plansza_fUrzadzenie
    ''' <summary>
    ''' True only while OnLoad assigns data sources or initial values; handlers that check it return
    ''' at once, so loading a control does not write back into Element or fire follow-on updates.
    ''' </summary>
    Private mInLoad As Boolean = False

    ''' <summary>
    ''' Factory list that supplies the parameter subform for a bound system element;
    ''' ListBox_Wiezi_SelectedIndexChanged reads it, so it must be set before a binding is shown.
    ''' </summary>
    Public ListaFabrykSystemow As ListaFabrykSystemow

    Public Sub New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' The device being edited, set by the caller before the form loads; OnLoad does nothing when
    ''' it is Nothing.
    ''' </summary>
    Public Element As WelraTix.Device
    ''' <summary>
    ''' Fills every control from Element in a fixed order: combo data sources first, then
    ''' selections, bind kinds, colours, times, events, dependency mode and the two device lists.
    ''' </summary>
    Protected Overloads Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        If Element Is Nothing Then Exit Sub
        With Element
            TextBox_Nazwa.Text = .Name
            TextBox_Klawisz.Key = .Key_Key
            TextBox_Klawisz.KeyModifiers = .Key_Modifiers
            TextBox_Klawisz.Aktualizuj()
            Dim items As WelraTix.Device.Typy_Item() = WelraTix.Device.Typy_Lista()
            ' Assigning a DataSource makes the combo select its first item and raise
            ' SelectedIndexChanged; the flag keeps that transient selection from being written
            ' into Element.Type.
            mInLoad = True
            ComboBox_Typ.DataSource = items
            mInLoad = False
            For Each itemX As WelraTix.Device.Typy_Item In items
                If itemX.Typ = Element.Type Then
                    ' Raised with mInLoad already False, but the handler sees item.Typ equal to
                    ' Element.Type and changes nothing.
                    ComboBox_Typ.SelectedItem = itemX
                    Exit For
                End If
            Next
            ' The DCC kinds come from the device's own filtered list, not a fixed list, so the
            ' choices depend on the current device.
            Dim RodzajeDCC As List(Of WelraTix.Device.RodzajeDCC_Item) = Element.RodzajeDCC_ListaFiltrowana()
            mInLoad = True
            ComboBox_Rodzaj.DataSource = RodzajeDCC
            mInLoad = False
            For Each itemX As WelraTix.Device.RodzajeDCC_Item In RodzajeDCC
                If itemX.Rodzaj = Element.DccType Then
                    ComboBox_Rodzaj.SelectedItem = itemX
                    Exit For
                End If
            Next
            ' Called explicitly because the Rodzaj selection above changes nothing in its handler,
            ' so the bind kinds and time boxes would otherwise stay empty.
            Licz_RodzajeWiezi()
            ' This fires ComboBox_Position_SelectedIndexChanged, which only writes the same
            ' position back.
            ComboBox_Position.SelectedIndex = .Position
            Util_ColorCtrl_Wylaczony.Color = .ColorOff
            Util_ColorCtrl_Wlaczony.Color = .ColorOn
            ' The guard is needed here: without it, setting TextBox_Wylacz_Od would copy
            ' SwitchOff_TimeFrom into TextBox_Wylacz_Do and overwrite the loaded SwitchOff_TimeTo,
            ' and the same holds for the Wlacz pair.
            mInLoad = True
            TextBox_Wylacz_Od.Text = .SwitchOff_TimeFrom
            TextBox_Wylacz_Do.Text = .SwitchOff_TimeTo
            TextBox_Wlacz_Od.Text = .SwitchOn_TimeFrom
            TextBox_Wlacz_Do.Text = .SwitchOn_TimeTo
            FlashingAfterStart_CheckBox.Checked = .FlashingAfterStart
            UserDescription_TextBox.Text = Element.UserDesciption
            FontSizePerc_NumericUpDown.Value = Element.FontSizePercent
            mInLoad = False
            Ctl_WFEventList1.myEngine = Element.Engine
            Ctl_WFEventList1.myEventOwnerList = Element.EventList

            mInLoad = True
            ' Each radio button is set from a comparison, so exactly the one matching
            ' DependentModeT ends up checked, and the guarded handlers do not write the mode back.
            ModeAll_RadioButton.Checked = (WelraTix.Device.DependentModes.All = Element.DependentModeT)
            ModeAny_RadioButton.Checked = (WelraTix.Device.DependentModes.Any = Element.DependentModeT)
            ModeNonButThis_RadioButton.Checked = (WelraTix.Device.DependentModes.NonButThisOne = Element.DependentModeT)
            ' Lists every device cell on every sheet of the engine except Element itself and those
            ' already referenced in DependentDevices, so a device never appears in both lists.
            For Each SheetX In Element.Engine.Sheets
                For Each CellX As WelraTix.CellBase In SheetX.Cells_List
                    If TypeOf CellX Is WelraTix.Device Then
                        If Not Element Is CellX Then
                            'dodaj element oprócz siebie samego i tych, które już są do listy powiązanych
                            Dim ok As Boolean = True
                            ' Linear scan by reference; with n candidate cells and m dependencies
                            ' the fill costs n times m comparisons.
                            For Each itemX In Element.DependentDevices
                                If itemX.DeviceRef Is CellX Then
                                    ok = False
                                    Exit For
                                End If
                            Next
                            If ok Then DevicesOther_ListBox.Items.Add(CellX)
                        End If
                    End If
                Next
            Next
            For Each itemX In Element.DependentDevices
                DevicesDep_ListBox.Items.Add(itemX)
            Next
            mInLoad = False
            ' Called with Nothing to set the Add and Remove buttons' enabled state; the freshly
            ' filled lists have no selection, so both start disabled.
            DevicesDep_ListBox_SelectedIndexChanged(Nothing, Nothing)
            DevicesOther_ListBox_SelectedIndexChanged(Nothing, Nothing)
        End With
    End Sub

    ''' <summary>
    ''' F1 opens help from anywhere in the dialog; returning True marks the key as handled so it
    ''' goes no further.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = Keys.F1 Then
            Button_Pomoc_Click(Nothing, Nothing)
            Return True
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Private Sub Button_Pomoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Pomoc.Click
        ' Help is shown only when Form_Start exists; the two topic ids are passed together and the
        ' receiver chooses between them.
        If Not Form_Start Is Nothing Then
            Form_Start.Help_Pokaz(ExportIds.HelpTopicIds.HELP_URZADZENIA_EN, ExportIds.HelpTopicIds.HELP_URZADZENIA)
        End If
    End Sub

    ''' <summary>
    ''' A type change is refused while the device has any bindings: the user is told, and the combo
    ''' is set back to the current type.
    ''' </summary>
    Private Sub ComboBox_Typ_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Typ.SelectedIndexChanged
        Try
            If mInLoad Then Exit Sub
            Dim item As Device.Typy_Item = ComboBox_Typ.SelectedItem
            If item.Typ <> Element.Type Then
                If Element.BindList.Count > 0 Then
                    MessageBox.Show(Me, My.Resources.Plansza_f_Bind_NotEmpty)
                    For Each objX In ComboBox_Typ.DataSource
                        Dim itemX As Device.Typy_Item = objX
                        If itemX.Typ = Element.Type Then
                            ' Setting SelectedItem raises this handler again, but then item.Typ
                            ' equals Element.Type and it returns without doing anything.
                            ComboBox_Typ.SelectedItem = itemX
                            Exit Sub
                        End If
                    Next
                End If
                Element.Type = item.Typ
                ' Recomputes the bind-kind list after the device's type has changed.
                Licz_RodzajeWiezi()
            End If
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as for the type: the DCC kind cannot change while BindList is non-empty, and the
    ''' selection is put back to Element.DccType.
    ''' </summary>
    Private Sub ComboBox_Rodzaj_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Rodzaj.SelectedIndexChanged
        Try
            If mInLoad Then Exit Sub
            Dim item As Device.RodzajeDCC_Item = ComboBox_Rodzaj.SelectedItem
            If item.Rodzaj <> Element.DccType Then
                If Element.BindList.Count > 0 Then
                    MessageBox.Show(Me, My.Resources.Plansza_f_Bind_NotEmpty)
                    For Each objX In ComboBox_Rodzaj.DataSource
                        Dim itemX As Device.RodzajeDCC_Item = objX
                        If itemX.Rodzaj = Element.DccType Then
                            ComboBox_Rodzaj.SelectedItem = itemX
                            Exit Sub
                        End If
                    Next
                    Exit Sub
                End If
                ' The new DCC kind decides which bind kinds Licz_RodzajeWiezi offers next.
                Element.DccType = item.Rodzaj
                Licz_RodzajeWiezi()
            End If
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the bind-kind list from Element.DccType and reloads the two time boxes; with no DCC
    ''' kind selected it clears the list and leaves the times as they are.
    ''' </summary>
    Private Sub Licz_RodzajeWiezi()
        If ComboBox_Rodzaj.SelectedItem Is Nothing Then
            ListBox_Wiezi.DataSource = Nothing
            Exit Sub
        End If
        Dim item() As Device.RodzajeWiezi_Item = Device.RodzajeWiezi_Lista(Element.DccType)
        ListBox_Wiezi.DataSource = item
        ' Setting these texts fires their TextChanged handlers, which store the same values back
        ' and set the enabled state of TextBox_czasAwarii.
        TextBox_czasAwarii.Text = Element.ErrorTime
        TextBox_czasPrzelaczania.Text = Element.SwitchingTime

    End Sub

    ''' <summary>
    ''' Writes the name on every keystroke and redraws the device so the sheet shows the new name at
    ''' once; not guarded by mInLoad, so loading writes the same name back.
    ''' </summary>
    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            Element.Name = TextBox_Nazwa.Text
            Element.Redraw(Nothing)
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Klawisz_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Klawisz.TextChanged
        Try
            Element.Key_Key = TextBox_Klawisz.Key
            Element.Key_Modifiers = TextBox_Klawisz.KeyModifiers
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Setting DialogResult on a modally shown form closes it; earlier edits are already in
    ''' Element, so OK adds only the final redraw.
    ''' </summary>
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Element.Redraw(Nothing)
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user bind, rebind or unbind the selected bind kind; the dialog always works on
    ''' subelement number 1.
    ''' </summary>
    Private Sub Button_Polacz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Polacz.Click
        Try
            If ListBox_Wiezi.SelectedItem Is Nothing Then Exit Sub
            Dim item As Device.RodzajeWiezi_Item = ListBox_Wiezi.SelectedItem
            Using dialog As New Plansza_fPolaczZ
            dialog.Element = Element
            dialog.Engine = Element.Sheet.Engine
            dialog.NrPodelementu = 1
            dialog.BindType = item.mRodzajWiezi
            If dialog.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub

            Dim Istniejacy As WiezSystemAPulpit = Nothing
            Dim IstniejacyJest As Boolean = False

            ' Finds the existing binding whose BindType matches the kind chosen in the dialog;
            ' IstniejacyJest records whether one was found.
            For Each itemX As WiezSystemAPulpit In Element.BindList
                Istniejacy = itemX
                If itemX.BindType = dialog.BindType Then
                    IstniejacyJest = True
                    Exit For
                End If
            Next

            ' Three outcomes: no binding (unbind after a Yes), an existing system element, or a
            ' new one; the old binding is dropped only when a different target is set.
            If dialog.RadioButton_Zaden.Checked Then
                If IstniejacyJest Then
                    If MessageBox.Show(Me, My.Resources.Plansza_f_Bind_Unbind, "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                        Istniejacy.Odlacz()
                    End If
                End If
            ElseIf dialog.RadioButton_Istniejacy.Checked Then
                ' Example: if the kind is already bound to element X and X is chosen again, the
                ' condition is False and the binding is left untouched instead of being unbound
                ' and recreated.
                If dialog.ComboBox_Istniejace.SelectedItem IsNot Nothing AndAlso Not (IstniejacyJest AndAlso (Istniejacy.ElementSystemu Is dialog.ComboBox_Istniejace.SelectedItem)) Then
                    If IstniejacyJest Then Istniejacy.Odlacz()
                    Istniejacy = New WiezSystemAPulpit(dialog.ComboBox_Istniejace.SelectedItem, Element, dialog.NrPodelementu, dialog.BindType)
                End If

            ElseIf dialog.RadioButton_Nowe.Checked Then
                If dialog.ComboBox_RodzajNowego.SelectedItem IsNot Nothing Then
                    If IstniejacyJest Then Istniejacy.Odlacz()
                    ' The chosen new element gets its DCC system from the dialog before the
                    ' binding to it is made.
                    Dim NowyElementSystemu As SystemElementBaza = dialog.ComboBox_RodzajNowego.SelectedItem
                    NowyElementSystemu.System = dialog.ComboBox_SystemyDCC.SelectedItem

                    Istniejacy = New WiezSystemAPulpit(NowyElementSystemu, Element, dialog.NrPodelementu, dialog.BindType)
                End If
            End If
            End Using
            ' Runs after the dialog is disposed to rebuild the parameter panel for the binding as
            ' it now stands.
            ListBox_Wiezi_SelectedIndexChanged(Me, New EventArgs)
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the parameter subform for the binding of the selected kind, or empties Panel when the
    ''' device has no binding of that kind.
    ''' </summary>
    Private Sub ListBox_Wiezi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox_Wiezi.SelectedIndexChanged
        Try
            Dim itemRodzajWiezi As Device.RodzajeWiezi_Item = ListBox_Wiezi.SelectedItem
            Dim Istniejaca As WiezSystemAPulpit = Nothing
            Dim IstniejacaJest As Boolean = False
            For Each itemX As WiezSystemAPulpit In Element.BindList
                Istniejaca = itemX
                If itemX.BindType = itemRodzajWiezi.mRodzajWiezi Then
                    IstniejacaJest = True
                    Exit For
                End If
            Next
            If IstniejacaJest = False Then
                ' Disposed from the last index down, since disposing a control takes it out of
                ' Panel.Controls and shifts the later ones forward; Clear then empties whatever is
                ' left.
                For i As Integer = Panel.Controls.Count - 1 To 0 Step -1
                    Panel.Controls(i).Dispose()
                Next
                Panel.Controls.Clear()
                Exit Sub
            End If
            With ListaFabrykSystemow.WezListe
                ' The factory returns a subform suited to the bound system element; it is used
                ' only if Panel does not already hold one of the same type.
                Dim Formularz As Systemy_fWiezi_ParametryPanel = .SzukajPodformuKonfiguracjiElementu(Panel, Istniejaca.ElementSystemu)

                IstniejacaJest = False
                If Panel.Controls.Count > 0 Then
                    ' A control of the same type is kept and reused; one of another type is
                    ' removed and disposed before the new one is added.
                    If Panel.Controls(0).GetType Is Formularz.GetType Then
                        IstniejacaJest = True
                    Else
                        Dim Stary As Control = Panel.Controls(0)
                        Panel.Controls.RemoveAt(0)
                        Stary.Dispose()
                    End If
                End If
                If IstniejacaJest = False Then
                    'tworzenie formularza
                    Panel.Controls.Add(Formularz)
                Else
                    'odczytywanie formularza
                    Formularz = Panel.Controls(0)
                End If
                ' Either way the form in Panel is loaded from the currently bound system element.
                Formularz.WczytajDane(Istniejaca.ElementSystemu)
            End With
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Empty text is ignored and Element keeps its value; non-numeric text is replaced by the
    ''' stored ErrorTime, which fires this handler again with numeric text.
    ''' </summary>
    Private Sub TextBox_czasAwarii_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_czasAwarii.TextChanged
        Try
            If TextBox_czasAwarii.Text.Length > 0 Then
                If Not IsNumeric(TextBox_czasAwarii.Text) Then
                    TextBox_czasAwarii.Text = Element.ErrorTime
                Else
                    ' CLng fails on values outside the Long range; the exception is caught and
                    ' shown, and ErrorTime keeps its old value.
                    Element.ErrorTime = CLng(TextBox_czasAwarii.Text)
                End If
            End If
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Like the error time, but a lone "-" is accepted so a negative number can be typed: for "-5",
    ''' the "-" leaves Element unchanged and "-5" then stores -5.
    ''' </summary>
    Private Sub TextBox_czasPrzelaczania_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_czasPrzelaczania.TextChanged
        Try
            If TextBox_czasPrzelaczania.Text.Length > 0 Then
                If Not IsNumeric(TextBox_czasPrzelaczania.Text) Then
                    If TextBox_czasPrzelaczania.Text = "-" Then
                        'wpisuje się minus
                    Else
                        TextBox_czasPrzelaczania.Text = Element.SwitchingTime
                    End If
                Else
                    Element.SwitchingTime = CLng(TextBox_czasPrzelaczania.Text)
                End If
            End If
            ' The error time can be edited only while SwitchingTime is negative: with -5 the box
            ' is enabled, with 0 or 200 it is disabled.
            If Element.SwitchingTime >= 0 Then
                TextBox_czasAwarii.Enabled = False
            Else
                TextBox_czasAwarii.Enabled = True
            End If
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_Position_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Position.SelectedIndexChanged
        Try
            If Element Is Nothing Then Exit Sub
            Element.Position = ComboBox_Position.SelectedIndex
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Util_ColorCtrl_Wlaczony_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_ColorCtrl_Wlaczony.ColorChangedEvent
        Try
            If Element Is Nothing Then Exit Sub
            Element.ColorOn = Util_ColorCtrl_Wlaczony.Color
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Util_ColorCtrl_Wylaczony_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_ColorCtrl_Wylaczony.ColorChangedEvent
        Try
            If Element Is Nothing Then Exit Sub
            Element.ColorOff = Util_ColorCtrl_Wylaczony.Color
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Storing a new switch-off start also copies it into the end box, whose handler stores the
    ''' same value: typing 30 here sets both SwitchOff_TimeFrom and SwitchOff_TimeTo to 30.
    ''' </summary>
    Private Sub TextBox_Wylacz_Od_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Wylacz_Od.TextChanged
        If mInLoad Then Exit Sub
        Try
            If TextBox_Wylacz_Od.Text.Length > 0 Then
                If Not IsNumeric(TextBox_Wylacz_Od.Text) Then
                    TextBox_Wylacz_Od.Text = Element.SwitchOff_TimeFrom
                Else
                    Element.SwitchOff_TimeFrom = CLng(TextBox_Wylacz_Od.Text)
                    TextBox_Wylacz_Do.Text = Element.SwitchOff_TimeFrom
                End If
            End If
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets only the end of the switch-off range; an earlier start value is not changed.
    ''' </summary>
    Private Sub TextBox_Wylacz_Do_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Wylacz_Do.TextChanged
        If mInLoad Then Exit Sub
        Try
            If TextBox_Wylacz_Do.Text.Length > 0 Then
                If Not IsNumeric(TextBox_Wylacz_Do.Text) Then
                    TextBox_Wylacz_Do.Text = Element.SwitchOff_TimeTo
                Else
                    Element.SwitchOff_TimeTo = CLng(TextBox_Wylacz_Do.Text)
                End If
            End If
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same pairing as the switch-off boxes: the new switch-on start is copied into the end box and
    ''' stored there too.
    ''' </summary>
    Private Sub TextBox_Wlacz_Od_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Wlacz_Od.TextChanged
        If mInLoad Then Exit Sub
        Try
            If TextBox_Wlacz_Od.Text.Length > 0 Then
                If Not IsNumeric(TextBox_Wlacz_Od.Text) Then
                    TextBox_Wlacz_Od.Text = Element.SwitchOn_TimeFrom
                Else
                    Element.SwitchOn_TimeFrom = CLng(TextBox_Wlacz_Od.Text)
                    TextBox_Wlacz_Do.Text = Element.SwitchOn_TimeFrom
                End If
            End If
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets only the end of the switch-on range; non-numeric text falls back to the stored value.
    ''' </summary>
    Private Sub TextBox_Wlacz_Do_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Wlacz_Do.TextChanged
        If mInLoad Then Exit Sub
        Try
            If TextBox_Wlacz_Do.Text.Length > 0 Then
                If Not IsNumeric(TextBox_Wlacz_Do.Text) Then
                    TextBox_Wlacz_Do.Text = Element.SwitchOn_TimeTo
                Else
                    Element.SwitchOn_TimeTo = CLng(TextBox_Wlacz_Do.Text)
                End If
            End If
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub FlashingAfterStart_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlashingAfterStart_CheckBox.CheckedChanged
        If mInLoad Then Exit Sub
        Try
            Element.FlashingAfterStart = FlashingAfterStart_CheckBox.Checked
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for the button being unchecked too, so each mode handler writes only
    ''' when its own button becomes checked.
    ''' </summary>
    Private Sub ModeAll_RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModeAll_RadioButton.CheckedChanged
        If mInLoad Then Exit Sub
        Try
            If ModeAll_RadioButton.Checked Then Element.DependentModeT = WelraTix.Device.DependentModes.All
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ModeAny_RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModeAny_RadioButton.CheckedChanged
        If mInLoad Then Exit Sub
        Try
            If ModeAny_RadioButton.Checked Then Element.DependentModeT = WelraTix.Device.DependentModes.Any
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ModeNonButThis_RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModeNonButThis_RadioButton.CheckedChanged
        If mInLoad Then Exit Sub
        Try
            If ModeNonButThis_RadioButton.Checked Then Element.DependentModeT = WelraTix.Device.DependentModes.NonButThisOne
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the chosen device in a new Device_DepRef and moves it from the other list to the
    ''' dependent list, so each device stays in exactly one list.
    ''' </summary>
    Private Sub Add_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Add_Button.Click
        If mInLoad Then Exit Sub
        Try
            If DevicesOther_ListBox.SelectedIndex < 0 Then Exit Sub
            Dim Device As WelraTix.Device = DevicesOther_ListBox.SelectedItem
            Dim Dev As New WelraTix.Device_DepRef(Device)
            Element.DependentDevices.Add(Dev)
            DevicesDep_ListBox.Items.Add(Dev)
            ' Taking the selected item out of the list changes the selection, which updates the
            ' Add button's enabled state.
            DevicesOther_ListBox.Items.Remove(Device)
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reverse of Add: the reference leaves DependentDevices and its DeviceRef goes back into the
    ''' list of other devices.
    ''' </summary>
    Private Sub Remove_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Remove_Button.Click
        If mInLoad Then Exit Sub
        Try
            If DevicesDep_ListBox.SelectedIndex < 0 Then Exit Sub
            Dim Dev As WelraTix.Device_DepRef = DevicesDep_ListBox.SelectedItem
            Element.DependentDevices.Remove(Dev)
            DevicesOther_ListBox.Items.Add(Dev.DeviceRef)
            DevicesDep_ListBox.Items.Remove(Dev)
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The Remove button is enabled only while a dependent device is selected; OnLoad also calls
    ''' this with Nothing.
    ''' </summary>
    Private Sub DevicesDep_ListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DevicesDep_ListBox.SelectedIndexChanged
        Try
            Remove_Button.Enabled = DevicesDep_ListBox.SelectedIndex >= 0
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub DevicesOther_ListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DevicesOther_ListBox.SelectedIndexChanged
        Try
            Add_Button.Enabled = DevicesOther_ListBox.SelectedIndex >= 0
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Not guarded by mInLoad, so loading writes the same description back.
    ''' </summary>
    Private Sub UserDescription_TextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserDescription_TextBox.TextChanged
        Try
            Element.UserDesciption = UserDescription_TextBox.Text
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Guarded against a missing Element because the control can raise ValueChanged before OnLoad
    ''' has run.
    ''' </summary>
    Private Sub FontSizePerc_NumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontSizePerc_NumericUpDown.ValueChanged
        Try
            If Element Is Nothing Then Exit Sub
            Element.FontSizePercent = FontSizePerc_NumericUpDown.Value
        Catch ex As Exception : MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
