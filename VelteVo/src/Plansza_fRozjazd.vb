' A Windows Forms dialog edits a Switch object held in OurRozjazd, with one page set per motor:
' index 0 for the first motor and index 1 for the second. OnLoad copies the switch's values into
' the controls. After that, each control's change handler writes straight back to the switch, so
' edits take effect as they are made rather than on OK. The type combo boxes choose a kind for
' each motor, and that kind fills the list of bind kinds. Picking a bind kind shows a parameter
' panel for the bound element, and the connect buttons create or remove binds in the switch's
' BindList through a separate dialog. The caller must set OurRozjazd, and ListaFabrykSystemow for
' the parameter panels, before the form loads.
Option Explicit On
Option Strict On

Imports WelraTix


Public Class Plansza_fRozjazd

  ''' <summary>
  ''' Source of the per-element configuration panels that the bind list handlers place in Panel_z1
  ''' and Panel_z2. It is read only when a selected bind kind already has a bind.
  ''' </summary>
  Public ListaFabrykSystemow As ListaFabrykSystemow

  ''' <summary>
  ''' The switch being edited, which must be assigned before the form loads. Handlers change it in
  ''' place and keep no copy of the previous values.
  ''' </summary>
  Public OurRozjazd As Switch

  ''' <summary>
  ''' Set to True only around the DataSource assignments in OnLoad. Binding a list raises
  ''' SelectedIndexChanged on the combo, and without this flag the first list item would be written
  ''' into RodzajDCC before the real kind is selected.
  ''' </summary>
  Private mInLoad As Boolean = False

  Public Sub New()
    MyBase.New()

    'Wywołanie wymagane przez Projektanta.
    InitializeComponent()

    'Dodaj wszelkie inicjalizacje po wywołaniu InitializeComponent().
  End Sub

  ''' <summary>
  ''' Fills every control from OurRozjazd; when OurRozjazd is Nothing the whole body is skipped and
  ''' the controls keep their designer values. Setting Text, Checked and Value here fires the change
  ''' handlers below, which write the same values back to the switch.
  ''' </summary>
  Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

    MyBase.OnLoad(e)

    Dim zz As List(Of Switch.RodzajeDCC_Item)

    If Not OurRozjazd Is Nothing Then

      ' The name assignment fires TextBox_Nazwa_TextChanged, so the switch is redrawn once during
      ' load.
      Me.TextBox_Nazwa.Text = OurRozjazd.Name
      Me.TextBox_Klawisz.Key = OurRozjazd.Key_Key
      Me.TextBox_Klawisz.KeyModifiers = OurRozjazd.Key_Modifiers
      ' Aktualizuj is called only after both Key and KeyModifiers are assigned, so it sees the
      ' complete key combination.
      Me.TextBox_Klawisz.Aktualizuj()

      Me.CheckBox_z1_Odwrotnie.Checked = OurRozjazd.ViceVersa(0)
      Me.CheckBox_z2_Odwrotnie.Checked = OurRozjazd.ViceVersa(1)

      Me.CheckBox_z1_DomyslnieWBok.Checked = OurRozjazd.NoStraightIsDefault(0)
      Me.CheckBox_z2_DomyslnieWBok.Checked = OurRozjazd.NoStraightIsDefault(1)

      Me.TextBox_z1_WagaProsto.Text = CStr(OurRozjazd.SearchWeight(0, Switch.Statuses.Straight))
      Me.TextBox_z1_WagaWBok.Text = CStr(OurRozjazd.SearchWeight(0, Switch.Statuses.NotStraight))
      Me.TextBox_z2_WagaProsto.Text = CStr(OurRozjazd.SearchWeight(1, Switch.Statuses.Straight))
      Me.TextBox_z2_WagaWBok.Text = CStr(OurRozjazd.SearchWeight(1, Switch.Statuses.NotStraight))

      ' Value must lie within each control's range: 0..1000 for MaxSpeed1, MaxSpeed2 and MaxSpeed4.
      Me.MaxSpeed1_CheckBox.Checked = OurRozjazd.MaxSpeed_IsPresent(0, Switch.Statuses.Straight)
      Me.MaxSpeed1_NumericUpDown.Value = OurRozjazd.MaxSpeed(0, Switch.Statuses.Straight)
      Me.MaxSpeed2_CheckBox.Checked = OurRozjazd.MaxSpeed_IsPresent(0, Switch.Statuses.NotStraight)
      Me.MaxSpeed2_NumericUpDown.Value = OurRozjazd.MaxSpeed(0, Switch.Statuses.NotStraight)
      Me.MaxSpeed4_CheckBox.Checked = OurRozjazd.MaxSpeed_IsPresent(1, Switch.Statuses.NotStraight)
      Me.MaxSpeed4_NumericUpDown.Value = OurRozjazd.MaxSpeed(1, Switch.Statuses.NotStraight)

      ' The combo lists only the kinds that RodzajeDCC_ListaFiltrowana returns for motor 0, and
      ' the stored kind is then searched for among them.
      zz = OurRozjazd.RodzajeDCC_ListaFiltrowana(0)
      Me.mInLoad = True
      ComboBox_z1_Rodzaj.DataSource = zz
      Me.mInLoad = False
      ' Selecting the matching item fires the handler with mInLoad already False, but its kind
      ' equals RodzajDCC(0), so nothing is written. If no item matches, the first bound item stays
      ' selected while the switch keeps its own kind.
      For Each z In zz
        If z.Rodzaj = OurRozjazd.RodzajDCC(0) Then
          ComboBox_z1_Rodzaj.SelectedItem = z
          Exit For
        End If
      Next
      ' Fills the bind kind list and the two time boxes for motor 0; the switching time box's
      ' handler then sets whether the error time box is enabled.
      Licz_RodzajeWiezi_z1()

      ' A switch without a second motor loses its second-motor pages, so none of the z2 controls
      ' can be reached.
      If OurRozjazd.Type_Is2Motors Then

        zz = OurRozjazd.RodzajeDCC_ListaFiltrowana(1)
        Me.mInLoad = True
        ComboBox_z2_Rodzaj.DataSource = zz
        Me.mInLoad = False
        For Each z In zz
          If z.Rodzaj = OurRozjazd.RodzajDCC(1) Then
            ComboBox_z2_Rodzaj.SelectedItem = z
            Exit For
          End If
        Next
        Licz_RodzajeWiezi_z2()

      Else

        Me.TabControl.TabPages.Remove(Me.TabPage2)
        Me.TabControl.TabPages.Remove(Me.TabPage4)

      End If

      ' The event list control is given the switch's engine and its event list, and it works on
      ' that list directly.
      Me.Ctl_WFEventList1.myEngine = OurRozjazd.Engine
      Me.Ctl_WFEventList1.myEventOwnerList = OurRozjazd.EventList

    End If

  End Sub

  ''' <summary>
  ''' F1 is intercepted here, before the default dialog key handling, so it opens help whichever
  ''' control has focus; returning True marks the key as handled.
  ''' </summary>
  Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
    If keyData = Keys.F1 Then
      Button_Pomoc_Click(Nothing, Nothing)
      Return True
    End If
    Return MyBase.ProcessDialogKey(keyData)
  End Function


  ''' <summary>
  ''' Help is shown only when the start form's default instance already exists. Reading m_Form_Start
  ''' checks the backing field, while referencing Form_Start itself would make My.Forms create a new
  ''' instance.
  ''' </summary>
  Private Sub Button_Pomoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Pomoc.Click

    If My.Forms.m_Form_Start IsNot Nothing Then
      Form_Start.Help_Pokaz(ExportIds.HelpTopicIds.HELP_ZWROTNICA_EN, ExportIds.HelpTopicIds.HELP_ZWROTNICA)
    End If

  End Sub


  ''' <summary>
  ''' Changes the first motor's kind, but only while that motor (sub-item 1 in BindList) has no
  ''' binds, because the list of bind kinds depends on the kind. Any exception is shown in a message
  ''' box and the switch is left as it was.
  ''' </summary>
  Private Sub ComboBox_z1_Rodzaj_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_z1_Rodzaj.SelectedIndexChanged

    Dim zz As Switch.RodzajeDCC_Item
    Try

      If Me.mInLoad Then Exit Sub

      zz = CType(ComboBox_z1_Rodzaj.SelectedItem, Switch.RodzajeDCC_Item)
      ' Re-selecting the current kind is a no-op, and this also ends the re-entrant call raised
      ' when the selection is restored below.
      If zz.Rodzaj <> Me.OurRozjazd.RodzajDCC(0) Then
        ' Any bind on sub-item 1 blocks the change, whatever its bind type.
        For Each Soc As WiezSystemAPulpit In Me.OurRozjazd.BindList
          If Soc.CellSubItemNo_1Base = 1 Then
            System.Windows.Forms.MessageBox.Show(Me, My.Resources.Plansza_f_Bind_NotEmpty)
            ' Puts the combo back on the item whose kind matches the stored one. That assignment
            ' raises this handler again, which returns at the equality check above.
            For Each z In CType(ComboBox_z1_Rodzaj.DataSource, IEnumerable)
              If CType(z, Switch.RodzajeDCC_Item).Rodzaj = Me.OurRozjazd.RodzajDCC(0) Then
                Me.ComboBox_z1_Rodzaj.SelectedItem = z
                Exit Sub
              End If
            Next
            Exit Sub
          End If
        Next
        ' The new kind is stored first, so the refresh below builds its list from the switch's
        ' value and not from the combo.
        Me.OurRozjazd.RodzajDCC(0) = zz.Rodzaj
        Licz_RodzajeWiezi_z1()
      End If
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' Same as the first motor's handler, applied to index 1 of RodzajDCC and to sub-item 2 in
  ''' BindList.
  ''' </summary>
  Private Sub ComboBox_z2_Rodzaj_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_z2_Rodzaj.SelectedIndexChanged

    Dim zz As Switch.RodzajeDCC_Item
    Try

      If Me.mInLoad Then Exit Sub

      zz = CType(ComboBox_z2_Rodzaj.SelectedItem, Switch.RodzajeDCC_Item)
      If zz.Rodzaj <> Me.OurRozjazd.RodzajDCC(1) Then
        For Each Soc As WiezSystemAPulpit In Me.OurRozjazd.BindList
          If Soc.CellSubItemNo_1Base = 2 Then
            System.Windows.Forms.MessageBox.Show(Me, My.Resources.Plansza_f_Bind_NotEmpty)
            For Each z In CType(ComboBox_z2_Rodzaj.DataSource, IEnumerable)
              If CType(z, Switch.RodzajeDCC_Item).Rodzaj = Me.OurRozjazd.RodzajDCC(1) Then
                Me.ComboBox_z2_Rodzaj.SelectedItem = z
                Exit Sub
              End If
            Next
            Exit Sub
          End If
        Next
        Me.OurRozjazd.RodzajDCC(1) = zz.Rodzaj
        Licz_RodzajeWiezi_z2()
      End If
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' Rebuilds the first motor's bind kind list from the shared Switch.RodzajeWiezi_Lista for the
  ''' stored kind. With no combo selection the list is emptied and the time boxes keep their text.
  ''' </summary>
  Private Sub Licz_RodzajeWiezi_z1()
    Dim z() As Switch.RodzajeWiezi_Item
    If ComboBox_z1_Rodzaj.SelectedItem Is Nothing Then
      ListBox_z1_Wiezi.DataSource = Nothing
    Else
      z = Switch.RodzajeWiezi_Lista(Me.OurRozjazd.RodzajDCC(0))
      ListBox_z1_Wiezi.DataSource = z
      ' Writing these texts fires the time handlers, which parse the values back into the switch
      ' and update the enabled state of the error time box.
      Me.TextBox_z1_czasAwarii.Text = CStr(Me.OurRozjazd.ErrorTime(0))
      Me.TextBox_z1_czasPrzelaczania.Text = CStr(Me.OurRozjazd.SwitchingTime(0))
    End If
  End Sub

  ''' <summary>
  ''' Same as Licz_RodzajeWiezi_z1, for index 1 and the second motor's controls.
  ''' </summary>
  Private Sub Licz_RodzajeWiezi_z2()
    Dim z() As Switch.RodzajeWiezi_Item
    If ComboBox_z2_Rodzaj.SelectedItem Is Nothing Then
      ListBox_z2_Wiezi.DataSource = Nothing
    Else
      z = Switch.RodzajeWiezi_Lista(Me.OurRozjazd.RodzajDCC(1))
      ListBox_z2_Wiezi.DataSource = z
      Me.TextBox_z2_czasAwarii.Text = CStr(Me.OurRozjazd.ErrorTime(1))
      Me.TextBox_z2_czasPrzelaczania.Text = CStr(Me.OurRozjazd.SwitchingTime(1))
    End If
  End Sub

  ''' <summary>
  ''' Each keystroke renames the switch and redraws it at once.
  ''' </summary>
  Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
    Try
      Me.OurRozjazd.Name = Me.TextBox_Nazwa.Text
      Me.OurRozjazd.Redraw(Nothing)
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub


  ''' <summary>
  ''' Copies both parts of the key combination whenever the text changes, so the switch always holds
  ''' the pair the control shows.
  ''' </summary>
  Private Sub TextBox_Klawisz_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Klawisz.TextChanged
    Try
      Me.OurRozjazd.Key_Key = Me.TextBox_Klawisz.Key
      Me.OurRozjazd.Key_Modifiers = Me.TextBox_Klawisz.KeyModifiers
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Setting DialogResult closes a modal dialog; the switch is redrawn to show the edits that the
  ''' handlers already applied.
  ''' </summary>
  Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
    Try
      Me.DialogResult = Windows.Forms.DialogResult.OK
      Me.OurRozjazd.Redraw(Nothing)
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Opens the connect dialog for sub-item 1 and the selected bind kind, then applies the choice to
  ''' BindList. The choices are no bind, an existing element or a new element. Nothing happens when
  ''' no bind kind is selected or when the dialog is not closed with OK.
  ''' </summary>
  Private Sub Button_z1_Polacz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_z1_Polacz.Click
    Try
      If ListBox_z1_Wiezi.SelectedItem Is Nothing Then Exit Sub

      Dim sz As Switch.RodzajeWiezi_Item = CType(ListBox_z1_Wiezi.SelectedItem, Switch.RodzajeWiezi_Item)

      ' The Using block disposes the connect dialog on every path, including the early Exit Sub
      ' after a non-OK result.
      Using p As New Plansza_fPolaczZ
      p.Element = Me.OurRozjazd
      p.Engine = Me.OurRozjazd.Engine
      p.NrPodelementu = 1
      p.BindType = CInt(sz.mRodzajWiezi)

      If p.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
        Exit Sub
      End If

      ' Finds an existing bind with the same sub-item and bind type. After the loop, w is
      ' meaningful only when isbind is True, because otherwise it holds the last item scanned.
      Dim w As WiezSystemAPulpit = Nothing
      Dim isbind As Boolean = False
      For Each cc As WiezSystemAPulpit In Me.OurRozjazd.BindList
        w = cc
        If cc.CellSubItemNo_1Base = p.NrPodelementu And cc.BindType = p.BindType Then
          isbind = True
          Exit For
        End If
      Next

      ' No bind: an existing bind is removed only after the user confirms with Yes.
      If p.RadioButton_Zaden.Checked Then
        If isbind AndAlso Windows.Forms.MessageBox.Show(Me, My.Resources.Plansza_f_Bind_Unbind, "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
          w.Odlacz()
        End If
      ElseIf p.RadioButton_Istniejacy.Checked Then
        ' An existing element is bound only if one is chosen and it is not the element already
        ' bound (a reference comparison). Rebinding the same element does nothing, and a different
        ' element first detaches the old bind.
        If p.ComboBox_Istniejace.SelectedItem IsNot Nothing AndAlso (Not isbind OrElse w.ElementSystemu IsNot p.ComboBox_Istniejace.SelectedItem) Then
          If isbind Then
            w.Odlacz()
          End If
          w = New WelraTix.WiezSystemAPulpit(CType(p.ComboBox_Istniejace.SelectedItem, SystemElementBaza), Me.OurRozjazd, p.NrPodelementu, p.BindType)
        End If
      ElseIf p.RadioButton_Nowe.Checked AndAlso p.ComboBox_RodzajNowego.SelectedItem IsNot Nothing Then
        If isbind Then
          w.Odlacz()
        End If
        ' New element: the chosen prototype gets the system picked in the dialog, and any old bind
        ' is detached first. The new bind object in w is not read afterwards.
        Dim nowy As WelraTix.SystemElementBaza = CType(p.ComboBox_RodzajNowego.SelectedItem, SystemElementBaza)
        nowy.System = CType(p.ComboBox_SystemyDCC.SelectedItem, SystemBaza)
        w = New WelraTix.WiezSystemAPulpit(nowy, Me.OurRozjazd, p.NrPodelementu, p.BindType)
      End If
      End Using

      ' Rebuilds the parameter panel so it matches the bind state just changed; the panel code
      ' finds the bind again in BindList.
      ListBox_z1_Wiezi_SelectedIndexChanged(Me, New EventArgs)
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' Shows the parameter panel for the bind on sub-item 1 that has the selected bind kind. Panel_z1
  ''' holds at most one control, at index 0, and it is emptied when that kind has no bind.
  ''' </summary>
  Private Sub ListBox_z1_Wiezi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox_z1_Wiezi.SelectedIndexChanged
    Try
      Dim sz As Switch.RodzajeWiezi_Item = CType(ListBox_z1_Wiezi.SelectedItem, Switch.RodzajeWiezi_Item)
      Dim w As WiezSystemAPulpit = Nothing
      Dim isbind As Boolean = False
      For Each cc As WiezSystemAPulpit In Me.OurRozjazd.BindList
        w = cc
        If cc.CellSubItemNo_1Base = 1 And cc.BindType = sz.mRodzajWiezi Then
          isbind = True
          Exit For
        End If
      Next
      If isbind Then
        ' A fresh panel is requested for the bound element and cast to
        ' Systemy_fWiezi_ParametryPanel, so the factory must return that type or the cast fails
        ' into the message box.
        Dim cc As Systemy_fWiezi_ParametryPanel = CType(ListaFabrykSystemow.WezListe.SzukajPodformuKonfiguracjiElementu(Me.Panel_z1, w.ElementSystemu), Systemy_fWiezi_ParametryPanel)
        isbind = False
        ' If the panel already shows a control of the same type, that control is reused and the
        ' fresh one is left out. A control of another type is disposed, which also removes it from
        ' Panel_z1.
        If Me.Panel_z1.Controls.Count > 0 Then
          If Me.Panel_z1.Controls(0).GetType Is cc.GetType Then
            isbind = True
          Else
            Me.Panel_z1.Controls(0).Dispose()
          End If
        End If
        If Not isbind Then
          Me.Panel_z1.Controls.Add(cc)
        Else
          cc = CType(Me.Panel_z1.Controls(0), Systemy_fWiezi_ParametryPanel)
        End If
        ' Whichever instance ends up in the panel is loaded with the bound element's data.
        cc.WczytajDane(w.ElementSystemu)
      Else
        ' With no bind for this kind, the old panel is disposed and anything left in the
        ' collection is cleared.
        If Me.Panel_z1.Controls.Count > 0 Then Me.Panel_z1.Controls(0).Dispose()
        Me.Panel_z1.Controls.Clear()
      End If
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' Same as Button_z1_Polacz_Click, using the second motor's list and sub-item 2.
  ''' </summary>
  Private Sub Button_z2_Polacz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_z2_Polacz.Click
    Try
      If ListBox_z2_Wiezi.SelectedItem Is Nothing Then Exit Sub

      Dim sz As Switch.RodzajeWiezi_Item = CType(ListBox_z2_Wiezi.SelectedItem, Switch.RodzajeWiezi_Item)

      Using p As New Plansza_fPolaczZ
      p.Element = Me.OurRozjazd
      p.Engine = Me.OurRozjazd.Engine
      p.NrPodelementu = 2
      p.BindType = CInt(sz.mRodzajWiezi)

      If p.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
        Exit Sub
      End If

      Dim w As WiezSystemAPulpit = Nothing
      Dim isbind As Boolean = False
      For Each cc As WiezSystemAPulpit In Me.OurRozjazd.BindList
        w = cc
        If cc.CellSubItemNo_1Base = p.NrPodelementu And cc.BindType = p.BindType Then
          isbind = True
          Exit For
        End If
      Next

      If p.RadioButton_Zaden.Checked Then
        If isbind AndAlso Windows.Forms.MessageBox.Show(Me, My.Resources.Plansza_f_Bind_Unbind, "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
          w.Odlacz()
        End If
      ElseIf p.RadioButton_Istniejacy.Checked Then
        If p.ComboBox_Istniejace.SelectedItem IsNot Nothing AndAlso (Not isbind OrElse w.ElementSystemu IsNot p.ComboBox_Istniejace.SelectedItem) Then
          If isbind Then
            w.Odlacz()
          End If
          w = New WelraTix.WiezSystemAPulpit(CType(p.ComboBox_Istniejace.SelectedItem, SystemElementBaza), Me.OurRozjazd, p.NrPodelementu, p.BindType)
        End If
      ElseIf p.RadioButton_Nowe.Checked AndAlso p.ComboBox_RodzajNowego.SelectedItem IsNot Nothing Then
        If isbind Then
          w.Odlacz()
        End If
        Dim nowy As WelraTix.SystemElementBaza = CType(p.ComboBox_RodzajNowego.SelectedItem, SystemElementBaza)
        nowy.System = CType(p.ComboBox_SystemyDCC.SelectedItem, SystemBaza)
        w = New WelraTix.WiezSystemAPulpit(nowy, Me.OurRozjazd, p.NrPodelementu, p.BindType)
      End If
      End Using

      ListBox_z2_Wiezi_SelectedIndexChanged(Me, New EventArgs)
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' Same as ListBox_z1_Wiezi_SelectedIndexChanged, using sub-item 2 and Panel_z2.
  ''' </summary>
  Private Sub ListBox_z2_Wiezi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox_z2_Wiezi.SelectedIndexChanged
    Try
      Dim sz As Switch.RodzajeWiezi_Item = CType(ListBox_z2_Wiezi.SelectedItem, Switch.RodzajeWiezi_Item)
      Dim w As WiezSystemAPulpit = Nothing
      Dim isbind As Boolean = False
      For Each cc As WiezSystemAPulpit In Me.OurRozjazd.BindList
        w = cc
        If cc.CellSubItemNo_1Base = 2 And cc.BindType = sz.mRodzajWiezi Then
          isbind = True
          Exit For
        End If
      Next
      If isbind Then
        Dim cc As Systemy_fWiezi_ParametryPanel = CType(ListaFabrykSystemow.WezListe.SzukajPodformuKonfiguracjiElementu(Me.Panel_z2, w.ElementSystemu), Systemy_fWiezi_ParametryPanel)
        isbind = False
        If Me.Panel_z2.Controls.Count > 0 Then
          If Me.Panel_z2.Controls(0).GetType Is cc.GetType Then
            isbind = True
          Else
            Me.Panel_z2.Controls(0).Dispose()
          End If
        End If
        If Not isbind Then
          Me.Panel_z2.Controls.Add(cc)
        Else
          cc = CType(Me.Panel_z2.Controls(0), Systemy_fWiezi_ParametryPanel)
        End If
        cc.WczytajDane(w.ElementSystemu)
      Else
        If Me.Panel_z2.Controls.Count > 0 Then Me.Panel_z2.Controls(0).Dispose()
        Me.Panel_z2.Controls.Clear()
      End If
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Parses the first motor's error time. Empty text is ignored so the field can be cleared while
  ''' typing, and any other non-numeric text is replaced with the stored value.
  ''' </summary>
  Private Sub TextBox_z1_czasAwarii_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_z1_czasAwarii.TextChanged
    Try
      If Me.TextBox_z1_czasAwarii.Text.Length > 0 Then
        If Not IsNumeric(Me.TextBox_z1_czasAwarii.Text) Then
          ' Replacing the text fires this handler again; the stored value is numeric, so it is
          ' simply written back.
          Me.TextBox_z1_czasAwarii.Text = CStr(Me.OurRozjazd.ErrorTime(0))
        Else
          ' IsNumeric accepts decimals and CLng rounds them: "2.6" stores 3 and "2.5" stores 2,
          ' since ties round to even. Text too large for Long throws, the message box shows the
          ' error and the stored value is kept.
          Me.OurRozjazd.ErrorTime(0) = CLng(Me.TextBox_z1_czasAwarii.Text)
        End If
      End If
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Like the error time handler, except that a lone "-" is kept so a negative value can be typed.
  ''' </summary>
  Private Sub TextBox_z1_czasPrzelaczania_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_z1_czasPrzelaczania.TextChanged
    Try
      If Me.TextBox_z1_czasPrzelaczania.Text.Length > 0 Then
        If Not IsNumeric(Me.TextBox_z1_czasPrzelaczania.Text) Then
          If Me.TextBox_z1_czasPrzelaczania.Text <> "-" Then
            Me.TextBox_z1_czasPrzelaczania.Text = CStr(Me.OurRozjazd.SwitchingTime(0))
          End If
        Else
          Me.OurRozjazd.SwitchingTime(0) = CLng(Me.TextBox_z1_czasPrzelaczania.Text)
        End If
      End If
      ' The check uses the stored value, so it also runs for empty or "-" text. For example, with
      ' a stored -1 the error time box is enabled, and with 0 or more it is disabled.
      If Me.OurRozjazd.SwitchingTime(0) >= 0 Then
        Me.TextBox_z1_czasAwarii.Enabled = False
      Else
        Me.TextBox_z1_czasAwarii.Enabled = True
      End If
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Same parsing rules as the first motor's error time, for index 1.
  ''' </summary>
  Private Sub TextBox_z2_czasAwarii_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_z2_czasAwarii.TextChanged
    Try
      If Me.TextBox_z2_czasAwarii.Text.Length > 0 Then
        If Not IsNumeric(Me.TextBox_z2_czasAwarii.Text) Then
          Me.TextBox_z2_czasAwarii.Text = CStr(Me.OurRozjazd.ErrorTime(1))
        Else
          Me.OurRozjazd.ErrorTime(1) = CLng(Me.TextBox_z2_czasAwarii.Text)
        End If
      End If
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Same as the first motor's switching time handler, for index 1 and the z2 boxes.
  ''' </summary>
  Private Sub TextBox_z2_czasPrzelaczania_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_z2_czasPrzelaczania.TextChanged
    Try
      If Me.TextBox_z2_czasPrzelaczania.Text.Length > 0 Then
        If Not IsNumeric(Me.TextBox_z2_czasPrzelaczania.Text) Then
          If Me.TextBox_z2_czasPrzelaczania.Text <> "-" Then
            Me.TextBox_z2_czasPrzelaczania.Text = CStr(Me.OurRozjazd.SwitchingTime(1))
          End If
        Else
          Me.OurRozjazd.SwitchingTime(1) = CLng(Me.TextBox_z2_czasPrzelaczania.Text)
        End If
      End If
      ' Same rule as for motor 0.
      If Me.OurRozjazd.SwitchingTime(1) >= 0 Then
        Me.TextBox_z2_czasAwarii.Enabled = False
      Else
        Me.TextBox_z2_czasAwarii.Enabled = True
      End If
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' Each checkbox maps directly to one per-motor flag: the z1 box to index 0 and the z2 box to
  ''' index 1.
  ''' </summary>
  Private Sub CheckBox_z1_Odwrotnie_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_z1_Odwrotnie.CheckedChanged
    Try
      Me.OurRozjazd.ViceVersa(0) = Me.CheckBox_z1_Odwrotnie.Checked
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub CheckBox_z2_Odwrotnie_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_z2_Odwrotnie.CheckedChanged
    Try
      Me.OurRozjazd.ViceVersa(1) = Me.CheckBox_z2_Odwrotnie.Checked
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Same one-to-one mapping for the flag that sets the default position to the side.
  ''' </summary>
  Private Sub CheckBox_z1_DomyslnieWBok_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_z1_DomyslnieWBok.CheckedChanged
    Try
      Me.OurRozjazd.NoStraightIsDefault(0) = Me.CheckBox_z1_DomyslnieWBok.Checked
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub CheckBox_z2_DomyslnieWBok_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_z2_DomyslnieWBok.CheckedChanged
    Try
      Me.OurRozjazd.NoStraightIsDefault(1) = Me.CheckBox_z2_DomyslnieWBok.Checked
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub


  ''' <summary>
  ''' Parses the search weight for motor 0 when straight. Empty text and a lone "-" are left alone
  ''' while typing, and non-numeric text is reverted to the stored weight.
  ''' </summary>
  Private Sub TextBox_z1_WagaProsto_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_z1_WagaProsto.TextChanged
    Try
      If Me.TextBox_z1_WagaProsto.Text.Length > 0 AndAlso Me.TextBox_z1_WagaProsto.Text <> "-" Then
        If Not IsNumeric(Me.TextBox_z1_WagaProsto.Text) Then
          Me.TextBox_z1_WagaProsto.Text = CStr(Me.OurRozjazd.SearchWeight(0, Switch.Statuses.Straight))
        Else
          ' Parsing goes through Long and then Integer, so "3000000000" passes CLng but overflows
          ' in CInt. The message box then reports the error and the weight stays unchanged.
          Me.OurRozjazd.SearchWeight(0, Switch.Statuses.Straight) = CInt(CLng(Me.TextBox_z1_WagaProsto.Text))
        End If
      End If
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Same rules, for motor 0's weight when not straight.
  ''' </summary>
  Private Sub TextBox_z1_WagaWBok_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_z1_WagaWBok.TextChanged
    Try
      If Me.TextBox_z1_WagaWBok.Text.Length > 0 AndAlso Me.TextBox_z1_WagaWBok.Text <> "-" Then
        If Not IsNumeric(Me.TextBox_z1_WagaWBok.Text) Then
          Me.TextBox_z1_WagaWBok.Text = CStr(Me.OurRozjazd.SearchWeight(0, Switch.Statuses.NotStraight))
        Else
          Me.OurRozjazd.SearchWeight(0, Switch.Statuses.NotStraight) = CInt(CLng(Me.TextBox_z1_WagaWBok.Text))
        End If
      End If
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' Same rules, for motor 1's weight when straight.
  ''' </summary>
  Private Sub TextBox_z2_WagaProsto_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_z2_WagaProsto.TextChanged
    Try
      If Me.TextBox_z2_WagaProsto.Text.Length > 0 AndAlso Me.TextBox_z2_WagaProsto.Text <> "-" Then
        If Not IsNumeric(Me.TextBox_z2_WagaProsto.Text) Then
          Me.TextBox_z2_WagaProsto.Text = CStr(Me.OurRozjazd.SearchWeight(1, Switch.Statuses.Straight))
        Else
          Me.OurRozjazd.SearchWeight(1, Switch.Statuses.Straight) = CInt(CLng(Me.TextBox_z2_WagaProsto.Text))
        End If
      End If
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Same rules, for motor 1's weight when not straight.
  ''' </summary>
  Private Sub TextBox_z2_WagaWBok_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_z2_WagaWBok.TextChanged
    Try
      If Me.TextBox_z2_WagaWBok.Text.Length > 0 AndAlso Me.TextBox_z2_WagaWBok.Text <> "-" Then
        If Not IsNumeric(Me.TextBox_z2_WagaWBok.Text) Then
          Me.TextBox_z2_WagaWBok.Text = CStr(Me.OurRozjazd.SearchWeight(1, Switch.Statuses.NotStraight))
        Else
          Me.OurRozjazd.SearchWeight(1, Switch.Statuses.NotStraight) = CInt(CLng(Me.TextBox_z2_WagaWBok.Text))
        End If
      End If
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' The checkbox switches the limit on or off without touching the stored speed, so the value
  ''' survives being unchecked.
  ''' </summary>
  Private Sub MaxSpeed1_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxSpeed1_CheckBox.CheckedChanged
    Try
      Me.OurRozjazd.MaxSpeed_IsPresent(0, Switch.Statuses.Straight) = Me.MaxSpeed1_CheckBox.Checked
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' The Decimal value is converted with CInt, and the control's range keeps it within Integer.
  ''' </summary>
  Private Sub MaxSpeed1_NumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxSpeed1_NumericUpDown.ValueChanged
    Try
      Me.OurRozjazd.MaxSpeed(0, Switch.Statuses.Straight) = CInt(Me.MaxSpeed1_NumericUpDown.Value)
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Presence flag for motor 0's limit when not straight.
  ''' </summary>
  Private Sub MaxSpeed2_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxSpeed2_CheckBox.CheckedChanged
    Try
      Me.OurRozjazd.MaxSpeed_IsPresent(0, Switch.Statuses.NotStraight) = Me.MaxSpeed2_CheckBox.Checked
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub MaxSpeed2_NumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxSpeed2_NumericUpDown.ValueChanged
    Try
      Me.OurRozjazd.MaxSpeed(0, Switch.Statuses.NotStraight) = CInt(Me.MaxSpeed2_NumericUpDown.Value)
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Presence flag for motor 1's limit when not straight.
  ''' </summary>
  Private Sub MaxSpeed4_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxSpeed4_CheckBox.CheckedChanged
    Try
      Me.OurRozjazd.MaxSpeed_IsPresent(1, Switch.Statuses.NotStraight) = Me.MaxSpeed4_CheckBox.Checked
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Speed value for motor 1 when not straight, converted the same way as the others.
  ''' </summary>
  Private Sub MaxSpeed4_NumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxSpeed4_NumericUpDown.ValueChanged
    Try
      Me.OurRozjazd.MaxSpeed(1, Switch.Statuses.NotStraight) = CInt(Me.MaxSpeed4_NumericUpDown.Value)
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

End Class
