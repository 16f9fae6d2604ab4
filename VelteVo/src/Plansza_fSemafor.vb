' A form that edits the Semaphore held in OurSemafor, which the caller assigns before showing the
' form. OnLoad copies the name, key, type and DCC kind into the controls. The type combo then
' drives the kind list, and the kind drives the list of bind kinds. Choosing a bind kind shows a
' parameter panel for the element bound to it, and the connect button adds, replaces or removes
' that bind through a second dialog. Every edit is written to OurSemafor at once, and mInLoad
' mutes the combo handlers while their lists are assigned.
Imports VelteVo.ExportIds.HelpTopicIds

Imports WelraTix


Public Class Plansza_fSemafor
    ''' <summary>
    ''' Assigning a combo DataSource raises SelectedIndexChanged. While this flag is True, both
    ''' combo handlers exit at once, so filling a list neither writes to OurSemafor nor shows
    ''' messages.
    ''' </summary>
    Private mInLoad As Boolean = False

    ''' <summary>
    ''' Read only in ListBox_Wiezi_SelectedIndexChanged, to get the parameter panel for a bound
    ''' element. It must be set before a bind kind that already has a bind is selected.
    ''' </summary>
    Public ListaFabrykSystemow As ListaFabrykSystemow

    ''' <summary>
    ''' The object being edited. Every handler dereferences it, and the form keeps no copy to
    ''' restore from, so changes stay even if the dialog is not confirmed.
    ''' </summary>
    Public OurSemafor As Semaphore


    Public Sub New()

        InitializeComponent()

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)

        ' With no object assigned, the controls keep their designer defaults.
        If OurSemafor IsNot Nothing Then
            With OurSemafor
                TextBox_Nazwa.Text = .Name

                TextBox_Klawisz.Key = .Key_Key
                TextBox_Klawisz.KeyModifiers = .Key_Modifiers
                TextBox_Klawisz.Aktualizuj()

                Dim typyListe As Semaphore.Typy_Item() = Semaphore.Typy_Lista
                mInLoad = True
                ComboBox_Typ.DataSource = typyListe
                mInLoad = False
                For Each typ In typyListe
                    ' Setting SelectedItem here runs the type handler with mInLoad False, but it
                    ' finds Typ equal to Type and changes nothing. If no item matches, the first
                    ' item stays shown.
                    If typ.Typ = OurSemafor.Type Then
                        ComboBox_Typ.SelectedItem = typ
                        Exit For
                    End If
                Next

                ' The kind list is filtered by Type2, not Type. The selection loop below behaves
                ' like the type loop above.
                Dim rodzajeListe As List(Of Semaphore.RodzajeDCC_Item) = OurSemafor.RodzajeDCC_ListaFiltrowana(OurSemafor.Type2)
                mInLoad = True
                ComboBox_Rodzaj.DataSource = rodzajeListe
                mInLoad = False
                For Each rodzaj In rodzajeListe
                    If rodzaj.Rodzaj = OurSemafor.DccType Then
                        ComboBox_Rodzaj.SelectedItem = rodzaj
                        Exit For
                    End If
                Next

                ' Runs last because it reads the kind combo's selection, which is settled only
                ' now.
                Licz_RodzajeWiezi()

            End With
        End If
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' F1 opens help whatever control has focus, and returning True stops further key
        ' processing.
        If keyData = Keys.F1 Then
            Button_Pomoc_Click(Nothing, Nothing)
            Return True
        End If

        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Private Sub Button_Pomoc_Click(sender As Object, e As EventArgs) Handles Button_Pomoc.Click
        ' Help is shown only when the start form instance exists.
        If My.Forms.m_Form_Start IsNot Nothing Then
            Form_Start.Help_Pokaz(HELP_SEMAFOR_EN, HELP_SEMAFOR)
        End If
    End Sub

    Private Sub ComboBox_Typ_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Typ.SelectedIndexChanged
        Try
            If mInLoad Then Exit Sub
            Dim nowy As Semaphore.Typy_Item = CType(ComboBox_Typ.SelectedItem, Semaphore.Typy_Item)
            If nowy.Typ <> OurSemafor.Type Then
                ' A type change is refused while any bind exists: the combo is set back to the
                ' item matching the current Type. That re-enters this handler, which then sees no
                ' difference.
                If OurSemafor.BindList.Count > 0 Then
                    MessageBox.Show(Me, My.Resources.Plansza_f_Bind_NotEmpty)
                    For Each typ In CType(ComboBox_Typ.DataSource, IEnumerable)
                        Dim typ_item As Semaphore.Typy_Item = CType(typ, Semaphore.Typy_Item)
                        If typ_item.Typ = OurSemafor.Type Then
                            ComboBox_Typ.SelectedItem = typ_item
                            Exit Sub
                        End If
                    Next
                End If
                OurSemafor.Type = nowy.Typ
                ' The kind list is reassigned without mInLoad, so the kind handler runs for the
                ' new list's first item. With BindList empty, it stores that item's Rodzaj as
                ' DccType when it differs.
                ComboBox_Rodzaj.DataSource = OurSemafor.RodzajeDCC_ListaFiltrowana(OurSemafor.Type2)
                Licz_RodzajeWiezi()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_Rodzaj_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Rodzaj.SelectedIndexChanged
        Try
            If mInLoad Then Exit Sub
            Dim nowy As Semaphore.RodzajeDCC_Item = CType(ComboBox_Rodzaj.SelectedItem, Semaphore.RodzajeDCC_Item)
            If nowy.Rodzaj <> OurSemafor.DccType Then
                If OurSemafor.BindList.Count > 0 Then
                    MessageBox.Show(Me, My.Resources.Plansza_f_Bind_NotEmpty)
                    For Each rodzaj In CType(ComboBox_Rodzaj.DataSource, IEnumerable)
                        Dim rodzaj_item As Semaphore.RodzajeDCC_Item = CType(rodzaj, Semaphore.RodzajeDCC_Item)
                        If rodzaj_item.Rodzaj = OurSemafor.DccType Then
                            ComboBox_Rodzaj.SelectedItem = rodzaj_item
                            Exit Sub
                        End If
                    Next
                    ' Leaves DccType unchanged even when no item in the list matches it.
                    Exit Sub
                End If
                OurSemafor.DccType = nowy.Rodzaj
                Licz_RodzajeWiezi()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The bind kinds depend on both DccType and Type. With no kind selected, the list is cleared
    ''' and the time boxes are left as they were.
    ''' </summary>
    Private Sub Licz_RodzajeWiezi()
        If ComboBox_Rodzaj.SelectedItem Is Nothing Then
            ListBox_Wiezi.DataSource = Nothing
        Else
            Dim l As Semaphore.RodzajeWiezi_Item() = Semaphore.RodzajeWiezi_Lista(OurSemafor.DccType, OurSemafor.Type)

            ListBox_Wiezi.DataSource = l
            ' Setting these texts fires their TextChanged handlers, which write the values back
            ' and refresh the enabled state of the failure-time box.
            TextBox_czasAwarii.Text = OurSemafor.ErrorTime
            TextBox_czasPrzelaczania.Text = OurSemafor.SwitchingTime
        End If
    End Sub

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            ' The name is stored and the element redrawn on every keystroke.
            OurSemafor.Name = TextBox_Nazwa.Text
            OurSemafor.Redraw(Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Klawisz_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Klawisz.TextChanged
        Try
            OurSemafor.Key_Key = TextBox_Klawisz.Key
            OurSemafor.Key_Modifiers = TextBox_Klawisz.KeyModifiers
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Try
            ' Values were already written by the other handlers, so OK only closes the dialog and
            ' redraws.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            OurSemafor.Redraw(Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the connect dialog for the selected bind kind, always with sub-element number 1. On
    ''' OK, it finds the first existing bind of that kind and applies the chosen option.
    ''' </summary>
    Private Sub Button_Polacz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Polacz.Click
        Try
            If ListBox_Wiezi.SelectedItem Is Nothing Then Exit Sub
            Dim selected As Semaphore.RodzajeWiezi_Item = CType(ListBox_Wiezi.SelectedItem, Semaphore.RodzajeWiezi_Item)
            Dim bind As WiezSystemAPulpit

            Using f As New Plansza_fPolaczZ
            f.Element = OurSemafor
            f.Engine = OurSemafor.Engine
            f.NrPodelementu = 1
            f.BindType = selected.mRodzajWiezi

            If f.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub

            ' --- search for bind with the choosen BinddType
            bind = Nothing
            Dim isWiez As Boolean = False
            For Each w In OurSemafor.BindList
                bind = CType(w, WiezSystemAPulpit)
                If bind.BindType = f.BindType Then
                    isWiez = True
                    Exit For
                End If
            Next

            ' The "none" option removes an existing bind only after the user answers Yes.
            If f.RadioButton_Zaden.Checked Then
                If isWiez Then
                    If MessageBox.Show(Me, My.Resources.Plansza_f_Bind_Unbind, "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                        bind.Odlacz()
                    End If
                End If
            ElseIf f.RadioButton_Istniejacy.Checked Then
                If f.ComboBox_Istniejace.SelectedItem IsNot Nothing Then
                    ' An existing element is bound only when there is no bind yet or the current
                    ' bind points to a different element. Re-choosing the same element leaves it
                    ' untouched.
                    If (Not isWiez) OrElse (bind.ElementSystemu IsNot f.ComboBox_Istniejace.SelectedItem) Then
                        If isWiez Then
                            bind.Odlacz()
                        End If
                        bind = New WiezSystemAPulpit(CType(f.ComboBox_Istniejace.SelectedItem, SystemElementBaza), OurSemafor, f.NrPodelementu, f.BindType)
                    End If
                End If
            ElseIf f.RadioButton_Nowe.Checked Then
                ' The "new" option always drops any existing bind of this kind and binds the
                ' chosen element, after giving it the DCC system selected in the dialog.
                If f.ComboBox_RodzajNowego.SelectedItem IsNot Nothing Then
                    If isWiez Then
                        bind.Odlacz()
                    End If

                    Dim x As SystemElementBaza = CType(f.ComboBox_RodzajNowego.SelectedItem, SystemElementBaza)
                    x.System = CType(f.ComboBox_SystemyDCC.SelectedItem, SystemBaza)
                    bind = New WiezSystemAPulpit(x, OurSemafor, f.NrPodelementu, f.BindType)
                End If

            End If
            End Using

            ' Refreshes the parameter panel so it reflects the changed bind.
            ListBox_Wiezi_SelectedIndexChanged(Me, New EventArgs)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the parameters of the first bind whose BindType matches the selected bind kind, or
    ''' empties the panel when there is none.
    ''' </summary>
    Private Sub ListBox_Wiezi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox_Wiezi.SelectedIndexChanged
        Try
            Dim bits_item As Semaphore.RodzajeWiezi_Item = CType(ListBox_Wiezi.SelectedItem, Semaphore.RodzajeWiezi_Item)
            Dim bind As WiezSystemAPulpit = Nothing

            Dim isWiez As Boolean = False
            For Each w In OurSemafor.BindList
                bind = CType(w, WiezSystemAPulpit)
                If bind.BindType = bits_item.mRodzajWiezi Then
                    isWiez = True
                    Exit For
                End If
            Next
            If Not isWiez Then
                ' Disposing a control removes it from its parent, so the count falls each pass and
                ' the loop ends.
                While Panel.Controls.Count > 0
                    Panel.Controls(0).Dispose()
                End While
                Panel.Controls.Clear()
            Else
                ' When the hosted panel already has the returned panel's type, it is kept. The
                ' returned instance is disposed unless it is the same object. Otherwise the old
                ' panel is removed and disposed, and the new one added. In every case the bound
                ' element's data is loaded into the hosted panel.
                Dim panel_item As Systemy_fWiezi_ParametryPanel = CType(ListaFabrykSystemow.WezListe.SzukajPodformuKonfiguracjiElementu(Panel, bind.ElementSystemu), Systemy_fWiezi_ParametryPanel)
                Dim already As Boolean = False
                If Panel.Controls.Count > 0 Then
                    If Panel.Controls(0).GetType Is panel_item.GetType Then
                        already = True
                    Else
                        Dim oldPanel As Control = Panel.Controls(0)
                        Panel.Controls.RemoveAt(0)
                        oldPanel.Dispose()
                    End If
                End If
                If Not already Then
                    Panel.Controls.Add(panel_item)
                Else
                    If panel_item IsNot Panel.Controls.Item(0) Then
                        panel_item.Dispose()
                    End If
                    panel_item = CType(Panel.Controls.Item(0), Systemy_fWiezi_ParametryPanel)
                End If
                panel_item.WczytajDane(bind.ElementSystemu)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_czasAwarii_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_czasAwarii.TextChanged
        Try
            ' Empty text is ignored so the box can be cleared while typing. Non-numeric text is
            ' replaced by the stored ErrorTime, which re-fires this handler with a valid number.
            ' CLng rounds decimals, so "2.6" is stored as 3. A value outside Long range throws and
            ' is reported.
            If TextBox_czasAwarii.Text.Length > 0 Then
                If Not IsNumeric(TextBox_czasAwarii.Text) Then
                    TextBox_czasAwarii.Text = OurSemafor.ErrorTime
                Else
                    OurSemafor.ErrorTime = CLng(TextBox_czasAwarii.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_czasPrzelaczania_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_czasPrzelaczania.TextChanged
        Try
            If TextBox_czasPrzelaczania.Text.Length > 0 Then
                If Not IsNumeric(TextBox_czasPrzelaczania.Text) Then
                    ' A lone "-" is accepted so a negative number can be typed. Other non-numeric
                    ' text is reverted.
                    If Not TextBox_czasPrzelaczania.Text = "-" Then
                        TextBox_czasPrzelaczania.Text = OurSemafor.SwitchingTime
                    End If
                Else
                    OurSemafor.SwitchingTime = CLng(TextBox_czasPrzelaczania.Text)
                End If
            End If
            ' Uses the stored value even when the text is empty or "-". For example, -1 enables
            ' the failure-time box, while 0 or 5 disables it.
            If OurSemafor.SwitchingTime >= 0 Then
                TextBox_czasAwarii.Enabled = False
            Else
                TextBox_czasAwarii.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
