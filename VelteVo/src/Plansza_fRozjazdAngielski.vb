' Edits one crossing switch held in OurRozjazd through a dialog with two drive halves, index 0
' behind the z1 controls and index 1 behind the z2 controls. OnLoad copies the switch's properties
' into the controls, and from then on each control's event handler writes its value straight back
' into the switch, so the OK button only sets the dialog result and redraws. OurSetAfterTypeChange
' and OurSetDefaultCheckBoxes keep visibility and radio states consistent with Type, Type2 and
' NoStraightIsDefault. The mInLoad flag is shared with the drive-kind combo handlers so that
' binding a list during load is not taken as a user choice. Bindings to the central controller are
' edited through a Plansza_fPolaczZ dialog and shown in a per-drive parameters panel.
Imports WelraTix

''' <summary>
''' Caller must assign OurRozjazd before showing the form; every handler below reads or writes it,
''' and each wraps its work in Try so failures show as a message box instead of escaping the event.
''' </summary>
Public Class Plansza_fRozjazdAngielski

    ''' <summary>
    ''' True only while a drive-kind combo's DataSource is being assigned, so its
    ''' SelectedIndexChanged handler exits at once.
    ''' </summary>
    Dim mInLoad As Boolean = False

    ' Użyte zmienne.
    Public OurListaFabrykSystemow As ListaFabrykSystemow
    ''' <summary>
    ''' The switch being edited; all changes land in this object as the user makes them.
    ''' </summary>
    Public OurRozjazd As Switch


    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


    End Sub

    ''' <summary>
    ''' Base OnLoad runs first, then the switch is copied into the controls; with no switch assigned
    ''' the controls keep their designer values.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)


        If OurRozjazd IsNot Nothing Then
            With OurRozjazd

                ' Setting Text raises TextBox_Nazwa_TextChanged, which writes the same name back
                ' and redraws; the same round-trip happens for the check boxes below, leaving the
                ' switch unchanged.
                TextBox_Nazwa.Text = .Name
                ' Both Key and KeyModifiers are set before Aktualizuj so it sees the complete key
                ' combination.
                TextBox_Klawisz.Key = .Key_Key
                TextBox_Klawisz.KeyModifiers = .Key_Modifiers
                TextBox_Klawisz.Aktualizuj()


                ' Per-drive flag: index 0 feeds the z1 box, index 1 the z2 box.
                CheckBox_z1_Odwrotnie.Checked = .ViceVersa(0)
                CheckBox_z2_Odwrotnie.Checked = .ViceVersa(1)

                ' Weight mapping used throughout the form: index 1 Straight is 26, index 1
                ' NotStraight is 27, index 0 NotStraight is 36, index 0 Straight is 37. Values
                ' must fit each control's Minimum..Maximum, otherwise NumericUpDown throws
                ' ArgumentOutOfRangeException. Setting Value does not raise Validated, so nothing
                ' is written back here.
                Waga_26_NumericUpDown.Value = .SearchWeight(1, Switch.Statuses.Straight)
                Waga_27_NumericUpDown.Value = .SearchWeight(1, Switch.Statuses.NotStraight)

                Waga_36_NumericUpDown.Value = .SearchWeight(0, Switch.Statuses.NotStraight)
                Waga_37_NumericUpDown.Value = .SearchWeight(0, Switch.Statuses.Straight)

                ' Each speed limit is a pair: the check box says whether a limit is present, the
                ' numeric box holds the limit, using the same index and status mapping as the
                ' weights.
                MaxSpeed_26_CheckBox.Checked = .MaxSpeed_IsPresent(1, Switch.Statuses.Straight)
                MaxSpeed_26_NumericUpDown.Value = .MaxSpeed(1, Switch.Statuses.Straight)
                MaxSpeed_27_CheckBox.Checked = .MaxSpeed_IsPresent(1, Switch.Statuses.NotStraight)
                MaxSpeed_27_NumericUpDown.Value = .MaxSpeed(1, Switch.Statuses.NotStraight)
                MaxSpeed_36_CheckBox.Checked = .MaxSpeed_IsPresent(0, Switch.Statuses.NotStraight)
                MaxSpeed_36_NumericUpDown.Value = .MaxSpeed(0, Switch.Statuses.NotStraight)
                MaxSpeed_37_CheckBox.Checked = .MaxSpeed_IsPresent(0, Switch.Statuses.Straight)
                MaxSpeed_37_NumericUpDown.Value = .MaxSpeed(0, Switch.Statuses.Straight)

            End With
            ' Dodatkowe kontrolki
            OurSetDefaultCheckBoxes()
            ' Run after the values above so visibility and the one-motor state reflect the loaded
            ' Type and Type2.
            OurSetAfterTypeChange()

            ' Drive 0 offers only the kinds in its filtered list, so the stored RodzajDCC(0) may
            ' be absent from it.
            Dim mRodzajeWiezi As List(Of Switch.RodzajeDCC_Item) = OurRozjazd.RodzajeDCC_ListaFiltrowana(0)
            ' Assigning DataSource selects the first item and raises SelectedIndexChanged; the
            ' flag makes the handler ignore that, so the first item is not written as the switch's
            ' drive kind.
            mInLoad = True
            ComboBox_z1_Rodzaj.DataSource = mRodzajeWiezi
            mInLoad = False

            ' Selects the item matching the stored kind; the handler now runs but finds the same
            ' kind and changes nothing. If no item matches, the combo stays on whatever binding
            ' selected.
            For Each mRodzajeWiezi1Item As Switch.RodzajeDCC_Item In mRodzajeWiezi
                If mRodzajeWiezi1Item.Rodzaj = OurRozjazd.RodzajDCC(0) Then
                    ComboBox_z1_Rodzaj.SelectedItem = mRodzajeWiezi1Item
                    Exit For
                End If
            Next
            ' Fills the binding-kind list and the two time boxes for drive 0 from the kind now
            ' stored in the switch.
            Licz_RodzajeWiezi_z1()

            ' Same sequence for drive 1, with the flag again covering the DataSource assignment.
            mRodzajeWiezi = OurRozjazd.RodzajeDCC_ListaFiltrowana(1)
            mInLoad = True
            ComboBox_z2_Rodzaj.DataSource = mRodzajeWiezi
            mInLoad = False
            For Each mRodzajeWiezi1Item As Switch.RodzajeDCC_Item In mRodzajeWiezi
                If mRodzajeWiezi1Item.Rodzaj = OurRozjazd.RodzajDCC(1) Then
                    ComboBox_z2_Rodzaj.SelectedItem = mRodzajeWiezi1Item
                    Exit For
                End If
            Next
            Licz_RodzajeWiezi_z2()

            ' The event list control edits the switch's own EventList against the switch's Engine.
            Ctl_WFEventList1.myEngine = OurRozjazd.Engine
            Ctl_WFEventList1.myEventOwnerList = OurRozjazd.EventList

        End If

    End Sub
    ''' <summary>
    ''' Turns the NoStraightIsDefault flags into the four default radio buttons. With two motors the
    ''' flags select exactly one: (False, False) checks 37, (False, True) checks 36, (True, False)
    ''' checks 27, (True, True) checks 26. With one motor only flag 0 is read.
    ''' </summary>
    Private Sub OurSetDefaultCheckBoxes()
        With OurRozjazd
            ' One-motor case: straight default checks both 37 and 26; otherwise 36 and 27 are
            ' checked according to which slip geometry Type2 reports.
            If .Type = Switch.Types.CrossSwitch_1Motor Then
                If Not .NoStraightIsDefault(0) Then
                    ' Straight
                    Default_37_RadioButton.Checked = True
                    Default_36_RadioButton.Checked = False
                    Default_27_RadioButton.Checked = False
                    Default_26_RadioButton.Checked = True

                Else
                    Default_37_RadioButton.Checked = False
                    If .Type2_IsSlip_RogCB Then
                        Default_36_RadioButton.Checked = True
                    Else
                        Default_36_RadioButton.Checked = False
                    End If
                    If .Type2_IsSlip_RogAD Then
                        Default_27_RadioButton.Checked = True
                    Else
                        Default_27_RadioButton.Checked = False
                    End If
                    Default_26_RadioButton.Checked = False
                End If
            Else
                ' Each line is one row of the two-motor truth table; for flags (True, False) only
                ' 27 comes out True.
                Default_37_RadioButton.Checked = Not .NoStraightIsDefault(0) And Not .NoStraightIsDefault(1)
                Default_36_RadioButton.Checked = Not .NoStraightIsDefault(0) And .NoStraightIsDefault(1)
                Default_27_RadioButton.Checked = .NoStraightIsDefault(0) And Not .NoStraightIsDefault(1)
                Default_26_RadioButton.Checked = .NoStraightIsDefault(0) And .NoStraightIsDefault(1)
            End If
        End With

    End Sub
    ''' <summary>
    ''' Mirrors Type and Type2 into the type controls and hides the 36 and 27 rows when the slip
    ''' variant does not use them. Setting Checked to the value a control already holds raises no
    ''' CheckedChanged, so the handlers that call back into this method stop after one round.
    ''' </summary>
    Private Sub OurSetAfterTypeChange()

        With OurRozjazd
            OneMotor_CheckBox.Checked = .Type = Switch.Types.CrossSwitch_1Motor
            RadioButton_DoubleSlip.Checked = .Type2 = Switch.Types2.Normal
            RadioButton_SingleSlipLeft.Checked = .Type2 = Switch.Types2.SingleSlip_Left
            RadioButton_SingleSlipRight.Checked = .Type2 = Switch.Types2.SingleSlip_Right
            If .Type = Switch.Types.CrossSwitch_1Motor Then
                ' With a single motor the second tab page cannot be edited.
                TabPage2.Enabled = False
            Else
                TabPage2.Enabled = True
            End If

            ' The 36 row (default, weight, speed) is shown for a double slip (Types2.Normal) or
            ' when Type2_IsSlip_RogCB is set; the 27 row below uses Type2_IsSlip_RogAD in the same
            ' way.
            Dim mZaznacz36 As Boolean = .Type2_IsSlip_RogCB OrElse .Type2 = Switch.Types2.Normal
            Default_36_RadioButton.Visible = mZaznacz36
            Waga_36_NumericUpDown.Visible = mZaznacz36
            MaxSpeed_36_CheckBox.Visible = mZaznacz36
            MaxSpeed_36_NumericUpDown.Visible = mZaznacz36

            Dim mZaznacz27 As Boolean = .Type2_IsSlip_RogAD OrElse .Type2 = Switch.Types2.Normal
            Default_27_RadioButton.Visible = mZaznacz27
            Waga_27_NumericUpDown.Visible = mZaznacz27
            MaxSpeed_27_CheckBox.Visible = mZaznacz27
            MaxSpeed_27_NumericUpDown.Visible = mZaznacz27
        End With

    End Sub

    ''' <summary>
    ''' F1 is caught at dialog-key level so help opens whichever control has focus; returning True
    ''' marks the key handled and stops further processing.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        If keyData = System.Windows.Forms.Keys.F1 Then

            ' Called directly with Nothing arguments; the handler does not use them.
            Button_Pomoc_Click(Nothing, Nothing)
            Return True

        End If

        Return MyBase.ProcessDialogKey(keyData)

    End Function

    Private Sub Button_Pomoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Pomoc.Click

        ' Help is shown only when Form_Start exists; both topic ids are passed to Help_Pokaz.
        If Form_Start IsNot Nothing Then
            Form_Start.Help_Pokaz(ExportIds.HelpTopicIds.HELP_ZWROTNICA_EN, ExportIds.HelpTopicIds.HELP_ZWROTNICA)
        End If

    End Sub

    ''' <summary>
    ''' Edits are already in the switch, so OK only sets DialogResult, which closes the modal form,
    ''' and redraws the switch.
    ''' </summary>
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.OK
            OurRozjazd.Redraw(Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every keystroke, so the name and the drawing follow the typing character by
    ''' character.
    ''' </summary>
    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            OurRozjazd.Name = Me.TextBox_Nazwa.Text
            OurRozjazd.Redraw(Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the key and modifiers from the key-capture box each time its text changes.
    ''' </summary>
    Private Sub TextBox_Klawisz_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Klawisz.TextChanged
        Try
            OurRozjazd.Key_Key = Me.TextBox_Klawisz.Key
            OurRozjazd.Key_Modifiers = Me.TextBox_Klawisz.KeyModifiers
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Switches between one and two motors and then refreshes the dependent controls.
    ''' </summary>
    Private Sub OneMotor_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OneMotor_CheckBox.CheckedChanged
        Try

            With OurRozjazd

                If OneMotor_CheckBox.Checked Then
                    ' Type is assigned first because both helpers below read it.
                    .Type = Switch.Types.CrossSwitch_1Motor
                Else
                    .Type = Switch.Types.CrossSwitch_2Motors
                End If
                OurSetAfterTypeChange()
                ' Re-derives the default radios, since one and two motors interpret
                ' NoStraightIsDefault differently.
                OurSetDefaultCheckBoxes()

                .Redraw(Nothing)
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' CheckedChanged fires for the button being unchecked as well; the guard makes only the newly
    ''' checked button write Type2.
    ''' </summary>
    Private Sub RadioButton_DoubleSlip_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_DoubleSlip.CheckedChanged
        Try
            If Not RadioButton_DoubleSlip.Checked Then Exit Sub
            With OurRozjazd
                ' Type2 is written and the switch redrawn before OurSetAfterTypeChange updates
                ' visibility from it.
                .Type2 = Switch.Types2.Normal
                .Redraw(Nothing)
            End With
            OurSetAfterTypeChange()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as the double-slip button, for Types2.SingleSlip_Left.
    ''' </summary>
    Private Sub RadioButton_SingleSlipLeft_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_SingleSlipLeft.CheckedChanged
        Try
            If Not RadioButton_SingleSlipLeft.Checked Then Exit Sub
            With OurRozjazd
                .Type2 = Switch.Types2.SingleSlip_Left
                .Redraw(Nothing)
            End With
            OurSetAfterTypeChange()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern, for Types2.SingleSlip_Right.
    ''' </summary>
    Private Sub RadioButton_SingleSlipRight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_SingleSlipRight.CheckedChanged
        Try
            If Not RadioButton_SingleSlipRight.Checked Then Exit Sub
            With OurRozjazd
                .Type2 = Switch.Types2.SingleSlip_Right
                .Redraw(Nothing)
            End With
            OurSetAfterTypeChange()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Handles CheckedChanged despite its name. Only the newly checked button acts: two motors get
    ''' both flags True; one motor gets flag 0 False, matching OurSetDefaultCheckBoxes, which checks
    ''' 26 together with 37 for a straight default.
    ''' </summary>
    Private Sub Default_26_RadioButton_ChangeUICues(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Default_26_RadioButton.CheckedChanged
        Try

            With OurRozjazd
                If Me.Default_26_RadioButton.Checked Then
                    If .Type = Switch.Types.CrossSwitch_1Motor Then
                        .NoStraightIsDefault(0) = False
                    Else
                        .NoStraightIsDefault(0) = True
                        .NoStraightIsDefault(1) = True
                    End If
                    ' Re-derives all four radios from the new flags; for two motors with (True,
                    ' True) only 26 stays checked.
                    OurSetDefaultCheckBoxes()
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Two motors: flag 0 True and flag 1 False, the combination OurSetDefaultCheckBoxes shows as
    ''' 27. One motor: only flag 0 becomes True.
    ''' </summary>
    Private Sub Default_27_RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Default_27_RadioButton.CheckedChanged
        Try
            With OurRozjazd
                If Me.Default_27_RadioButton.Checked Then
                    If .Type = Switch.Types.CrossSwitch_1Motor Then
                        .NoStraightIsDefault(0) = True
                    Else
                        .NoStraightIsDefault(0) = True
                        .NoStraightIsDefault(1) = False
                    End If
                    OurSetDefaultCheckBoxes()
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Two motors: flag 0 False and flag 1 True, shown as 36. One motor: flag 0 True, as for 27.
    ''' </summary>
    Private Sub Default_36_RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Default_36_RadioButton.CheckedChanged
        Try

            With OurRozjazd
                If Me.Default_36_RadioButton.Checked Then
                    If .Type = Switch.Types.CrossSwitch_1Motor Then
                        .NoStraightIsDefault(0) = True
                    Else
                        .NoStraightIsDefault(0) = False
                        .NoStraightIsDefault(1) = True
                    End If
                    OurSetDefaultCheckBoxes()
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Both flags False for two motors, or flag 0 False for one motor; either way the straight
    ''' default.
    ''' </summary>
    Private Sub Default_37_RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Default_37_RadioButton.CheckedChanged
        Try
            With OurRozjazd
                If Me.Default_37_RadioButton.Checked Then
                    If .Type = Switch.Types.CrossSwitch_1Motor Then
                        .NoStraightIsDefault(0) = False
                    Else
                        .NoStraightIsDefault(0) = False
                        .NoStraightIsDefault(1) = False
                    End If
                    OurSetDefaultCheckBoxes()
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Weights are committed on Validated, that is once focus leaves the box and validation
    ''' succeeds, not on every spin of the arrows.
    ''' </summary>
    Private Sub Waga_26_NumericUpDown_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Waga_26_NumericUpDown.Validated
        Try
            OurRozjazd.SearchWeight(1, Switch.Statuses.Straight) = Me.Waga_26_NumericUpDown.Value
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Index 1, NotStraight.
    ''' </summary>
    Private Sub Waga_27_NumericUpDown_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Waga_27_NumericUpDown.Validated
        Try
            OurRozjazd.SearchWeight(1, Switch.Statuses.NotStraight) = Me.Waga_27_NumericUpDown.Value
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Index 0, NotStraight.
    ''' </summary>
    Private Sub Waga_36_NumericUpDown_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Waga_36_NumericUpDown.Validated
        Try
            OurRozjazd.SearchWeight(0, Switch.Statuses.NotStraight) = Me.Waga_36_NumericUpDown.Value
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Index 0, Straight.
    ''' </summary>
    Private Sub Waga_37_NumericUpDown_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Waga_37_NumericUpDown.Validated
        Try
            OurRozjazd.SearchWeight(0, Switch.Statuses.Straight) = Me.Waga_37_NumericUpDown.Value
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Toggling the box turns the speed limit for index 1, Straight on or off; the numeric value is
    ''' stored separately.
    ''' </summary>
    Private Sub MaxSpeed_26_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxSpeed_26_CheckBox.CheckedChanged
        Try
            OurRozjazd.MaxSpeed_IsPresent(1, Switch.Statuses.Straight) = Me.MaxSpeed_26_CheckBox.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Index 1, NotStraight.
    ''' </summary>
    Private Sub MaxSpeed_27_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxSpeed_27_CheckBox.CheckedChanged
        Try
            OurRozjazd.MaxSpeed_IsPresent(1, Switch.Statuses.NotStraight) = Me.MaxSpeed_27_CheckBox.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Index 0, NotStraight.
    ''' </summary>
    Private Sub MaxSpeed_36_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxSpeed_36_CheckBox.CheckedChanged
        Try
            OurRozjazd.MaxSpeed_IsPresent(0, Switch.Statuses.NotStraight) = Me.MaxSpeed_36_CheckBox.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Index 0, Straight.
    ''' </summary>
    Private Sub MaxSpeed_37_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxSpeed_37_CheckBox.CheckedChanged
        Try
            OurRozjazd.MaxSpeed_IsPresent(0, Switch.Statuses.Straight) = Me.MaxSpeed_37_CheckBox.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The limit value is written on Validated, independently of whether its check box is set.
    ''' </summary>
    Private Sub MaxSpeed_26_NumericUpDown_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaxSpeed_26_NumericUpDown.Validated
        Try
            OurRozjazd.MaxSpeed(1, Switch.Statuses.Straight) = Me.MaxSpeed_26_NumericUpDown.Value
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Index 1, NotStraight.
    ''' </summary>
    Private Sub MaxSpeed_27_NumericUpDown_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaxSpeed_27_NumericUpDown.Validated
        Try
            OurRozjazd.MaxSpeed(1, Switch.Statuses.NotStraight) = Me.MaxSpeed_27_NumericUpDown.Value
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Index 0, NotStraight.
    ''' </summary>
    Private Sub MaxSpeed_36_NumericUpDown_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaxSpeed_36_NumericUpDown.Validated
        Try
            OurRozjazd.MaxSpeed(0, Switch.Statuses.NotStraight) = Me.MaxSpeed_36_NumericUpDown.Value
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Index 0, Straight.
    ''' </summary>
    Private Sub MaxSpeed_37_NumericUpDown_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaxSpeed_37_NumericUpDown.Validated
        Try
            OurRozjazd.MaxSpeed(0, Switch.Statuses.Straight) = Me.MaxSpeed_37_NumericUpDown.Value
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''''''''''' Wiązanie do kontrolera centralnego ''''''''''''
    Private Sub ComboBox_z1_Rodzaj_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_z1_Rodzaj.SelectedIndexChanged
        ' Ignored while OnLoad binds the list.
        Try
            If mInLoad Then Exit Sub
            Dim mRodzaj As Switch.RodzajeDCC_Item = ComboBox_z1_Rodzaj.SelectedItem
            ' Nothing happens when the chosen kind equals the stored one, which also ends the
            ' re-entry caused by restoring the selection below.
            If mRodzaj.Rodzaj <> OurRozjazd.RodzajDCC(0) Then
                ' Trzeba zmienić rodzaj
                For Each mWiez As WiezSystemAPulpit In OurRozjazd.BindList
                    ' Drive index 0 corresponds to CellSubItemNo_1Base 1. While any binding exists
                    ' for that sub-element the kind cannot change: the user is told and the combo
                    ' is put back on the stored kind.
                    If mWiez.CellSubItemNo_1Base = 1 Then
                        MessageBox.Show(Me, My.Resources.Plansza_f_Bind_NotEmpty)
                        For Each mRodzajItem As Switch.RodzajeDCC_Item In Me.ComboBox_z1_Rodzaj.DataSource
                            If mRodzajItem.Rodzaj = OurRozjazd.RodzajDCC(0) Then
                                ComboBox_z1_Rodzaj.SelectedItem = mRodzajItem
                                Exit Sub
                            End If
                        Next
                        Exit Sub

                    End If
                Next

                ' No binding blocks the change, so the kind is stored and the binding-kind list
                ' rebuilt for it.
                OurRozjazd.RodzajDCC(0) = mRodzaj.Rodzaj
                Licz_RodzajeWiezi_z1()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub
    Private Sub ComboBox_z2_Rodzaj_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_z2_Rodzaj.SelectedIndexChanged
        ' Same as the drive 1 handler, for drive index 1 and sub-element 2.
        Try
            If mInLoad Then Exit Sub
            Dim mRodzaj As Switch.RodzajeDCC_Item = ComboBox_z2_Rodzaj.SelectedItem
            If mRodzaj.Rodzaj <> OurRozjazd.RodzajDCC(1) Then
                ' Trzeba zmienić rodzaj
                For Each mWiez As WiezSystemAPulpit In OurRozjazd.BindList
                    ' Drive index 1 corresponds to CellSubItemNo_1Base 2.
                    If mWiez.CellSubItemNo_1Base = 2 Then
                        MessageBox.Show(Me, My.Resources.Plansza_f_Bind_NotEmpty)
                        For Each mRodzajItem As Switch.RodzajeDCC_Item In Me.ComboBox_z2_Rodzaj.DataSource
                            If mRodzajItem.Rodzaj = OurRozjazd.RodzajDCC(1) Then
                                ComboBox_z2_Rodzaj.SelectedItem = mRodzajItem
                                Exit Sub
                            End If
                        Next
                        Exit Sub

                    End If
                Next

                OurRozjazd.RodzajDCC(1) = mRodzaj.Rodzaj
                Licz_RodzajeWiezi_z2()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the binding-kind list for drive 0 from the kind stored in the switch, not from the
    ''' combo item. With no combo selection only the list is cleared and the time boxes keep their
    ''' text.
    ''' </summary>
    Private Sub Licz_RodzajeWiezi_z1()
        If ComboBox_z1_Rodzaj.SelectedItem Is Nothing Then
            Me.ListBox_z1_Wiezi.DataSource = Nothing
        Else
            Dim mRodzajWiezi As Switch.RodzajeWiezi_Item() = Switch.RodzajeWiezi_Lista(OurRozjazd.RodzajDCC(0))
            Me.ListBox_z1_Wiezi.DataSource = mRodzajWiezi
            ' Assigning these texts raises their TextChanged handlers, which write the numeric
            ' values back and set whether the error-time box is enabled.
            Me.TextBox_z1_czasAwarii.Text = OurRozjazd.ErrorTime(0)
            Me.TextBox_z1_czasPrzelaczania.Text = OurRozjazd.SwitchingTime(0)
        End If
    End Sub
    ''' <summary>
    ''' Drive 1 counterpart, reading index 1.
    ''' </summary>
    Private Sub Licz_RodzajeWiezi_z2()
        If ComboBox_z2_Rodzaj.SelectedItem Is Nothing Then
            Me.ListBox_z2_Wiezi.DataSource = Nothing
        Else
            Dim mRodzajWiezi As Switch.RodzajeWiezi_Item() = Switch.RodzajeWiezi_Lista(OurRozjazd.RodzajDCC(1))
            Me.ListBox_z2_Wiezi.DataSource = mRodzajWiezi
            Me.TextBox_z2_czasAwarii.Text = OurRozjazd.ErrorTime(1)
            Me.TextBox_z2_czasPrzelaczania.Text = OurRozjazd.SwitchingTime(1)
        End If
    End Sub
    ''' <summary>
    ''' Changes the binding of sub-element 1 for the binding kind selected in the list; nothing
    ''' happens without a selection.
    ''' </summary>
    Private Sub Button_z1_Polacz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_z1_Polacz.Click
        Try

            If Me.ListBox_z1_Wiezi.SelectedItem Is Nothing Then Exit Sub
            Dim mRodzajeWiezi As Switch.RodzajeWiezi_Item = Me.ListBox_z1_Wiezi.SelectedItem

            ' Using disposes the dialog on every exit, including the early Exit Sub after Cancel.
            Using mForm As New Plansza_fPolaczZ
            mForm.Element = OurRozjazd
            mForm.Engine = OurRozjazd.Engine
            mForm.NrPodelementu = 1
            mForm.BindType = mRodzajeWiezi.mRodzajWiezi

            If mForm.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub

            Dim mWiez As WiezSystemAPulpit = Nothing
            Dim mIstnieje As Boolean = False

            ' The loop variable is the outer mWiez, so with no match it is left on the last
            ' binding examined, or Nothing for an empty list; only mIstnieje says whether a match
            ' was found.
            For Each mWiez In OurRozjazd.BindList
                If (mWiez.CellSubItemNo_1Base = mForm.NrPodelementu) And (mWiez.BindType = mForm.BindType) Then
                    mIstnieje = True
                    Exit For
                End If
            Next

            ' None chosen: an existing binding is removed only after the user confirms.
            If mForm.RadioButton_Zaden.Checked Then

                If mIstnieje Then
                    If MessageBox.Show(Me, My.Resources.Plansza_f_Bind_Unbind, "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                        mWiez.Odlacz()
                    End If
                End If

            ElseIf mForm.RadioButton_Istniejacy.Checked Then

                ' Existing element chosen: rebinding happens only when it differs from the element
                ' already bound, so choosing the same element keeps the current binding.
                If mForm.ComboBox_Istniejace.SelectedItem IsNot Nothing AndAlso (Not mIstnieje OrElse mWiez.ElementSystemu IsNot mForm.ComboBox_Istniejace.SelectedItem) Then
                    If mIstnieje Then
                        mWiez.Odlacz()
                    End If
                    mWiez = New WiezSystemAPulpit(mForm.ComboBox_Istniejace.SelectedItem, OurRozjazd, mForm.NrPodelementu, mForm.BindType)
                End If

            ElseIf mForm.RadioButton_Nowe.Checked Then

                ' New element: the chosen kind object gets the chosen DCC system and is bound to
                ' sub-element 1 after any old binding is removed.
                If mForm.ComboBox_RodzajNowego.SelectedItem IsNot Nothing Then
                    If mIstnieje Then
                        mWiez.Odlacz()
                    End If
                    Dim mSys As SystemElementBaza = mForm.ComboBox_RodzajNowego.SelectedItem
                    mSys.System = mForm.ComboBox_SystemyDCC.SelectedItem
                    mWiez = New WiezSystemAPulpit(mSys, OurRozjazd, mForm.NrPodelementu, mForm.BindType)
                End If

            End If

            ' Refreshes the parameters panel so it reflects the binding just changed.
            Me.ListBox_z1_Wiezi_SelectedIndexChanged(Me, New System.EventArgs)
            End Using

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the configuration panel of the element bound to sub-element 1 for the selected binding
    ''' kind, or empties the panel when there is none.
    ''' </summary>
    Private Sub ListBox_z1_Wiezi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox_z1_Wiezi.SelectedIndexChanged
        Try
            Dim mRodzajeWiezi As Switch.RodzajeWiezi_Item = Me.ListBox_z1_Wiezi.SelectedItem
            Dim mWiez As WiezSystemAPulpit = Nothing
            Dim mIstnieje As Boolean = False
            For Each mWiez In OurRozjazd.BindList
                If (mWiez.CellSubItemNo_1Base = 1) And (mWiez.BindType = mRodzajeWiezi.mRodzajWiezi) Then
                    mIstnieje = True
                    Exit For
                End If
            Next
            If Not mIstnieje Then
                ' Disposing a child control removes it from its parent's Controls; Clear then
                ' empties whatever remains.
                If Panel_z1.Controls.Count > 0 Then Panel_z1.Controls(0).Dispose()
                Panel_z1.Controls.Clear()
            Else
                ' A panel suited to the bound element is obtained from the factory list, with
                ' Panel_z1 as the parent argument.
                Dim mParametryPanel As Systemy_fWiezi_ParametryPanel = ListaFabrykSystemow.WezListe.SzukajPodformuKonfiguracjiElementu(Me.Panel_z1, mWiez.ElementSystemu)
                mIstnieje = False

                If Panel_z1.Controls.Count > 0 Then
                    ' A panel already shown of the same type is reused; one of another type is
                    ' disposed so the new one can take its place.
                    If Panel_z1.Controls(0).GetType Is mParametryPanel.GetType Then
                        mIstnieje = True
                    Else
                        Panel_z1.Controls(0).Dispose()
                    End If
                End If

                If Not mIstnieje Then
                    Panel_z1.Controls.Add(mParametryPanel)
                Else
                    mParametryPanel = Panel_z1.Controls(0)
                End If
                ' Whichever panel ends up in Panel_z1 is filled from the bound element.
                mParametryPanel.WczytajDane(mWiez.ElementSystemu)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Drive 2 counterpart of the connect button, working on sub-element 2 and the z2 list.
    ''' </summary>
    Private Sub Button_z2_Polacz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_z2_Polacz.Click
        Try

            If Me.ListBox_z2_Wiezi.SelectedItem Is Nothing Then Exit Sub
            Dim mRodzajeWiezi As Switch.RodzajeWiezi_Item = Me.ListBox_z2_Wiezi.SelectedItem

            Using mForm As New Plansza_fPolaczZ
            mForm.Element = OurRozjazd
            mForm.Engine = OurRozjazd.Engine
            mForm.NrPodelementu = 2
            mForm.BindType = mRodzajeWiezi.mRodzajWiezi

            If mForm.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub

            Dim mWiez As WiezSystemAPulpit = Nothing
            Dim mIstnieje As Boolean = False

            ' As for drive 1, mWiez may end on a non-matching binding; mIstnieje decides.
            For Each mWiez In OurRozjazd.BindList
                If (mWiez.CellSubItemNo_1Base = mForm.NrPodelementu) And (mWiez.BindType = mForm.BindType) Then
                    mIstnieje = True
                    Exit For
                End If
            Next

            If mForm.RadioButton_Zaden.Checked Then

                If mIstnieje Then
                    If MessageBox.Show(Me, My.Resources.Plansza_f_Bind_Unbind, "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                        mWiez.Odlacz()
                    End If
                End If

            ElseIf mForm.RadioButton_Istniejacy.Checked Then

                If mForm.ComboBox_Istniejace.SelectedItem IsNot Nothing AndAlso (Not mIstnieje OrElse mWiez.ElementSystemu IsNot mForm.ComboBox_Istniejace.SelectedItem) Then
                    If mIstnieje Then
                        mWiez.Odlacz()
                    End If
                    mWiez = New WiezSystemAPulpit(mForm.ComboBox_Istniejace.SelectedItem, OurRozjazd, mForm.NrPodelementu, mForm.BindType)
                End If

            ElseIf mForm.RadioButton_Nowe.Checked Then

                If mForm.ComboBox_RodzajNowego.SelectedItem IsNot Nothing Then
                    If mIstnieje Then
                        mWiez.Odlacz()
                    End If
                    Dim mSys As SystemElementBaza = mForm.ComboBox_RodzajNowego.SelectedItem
                    mSys.System = mForm.ComboBox_SystemyDCC.SelectedItem
                    mWiez = New WiezSystemAPulpit(mSys, OurRozjazd, mForm.NrPodelementu, mForm.BindType)
                End If

            End If

            ' Refreshes the z2 parameters panel after the binding changed.
            Me.ListBox_z2_Wiezi_SelectedIndexChanged(Me, New System.EventArgs)
            End Using

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Drive 2 counterpart of the panel refresh, matching bindings with CellSubItemNo_1Base 2.
    ''' </summary>
    Private Sub ListBox_z2_Wiezi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox_z2_Wiezi.SelectedIndexChanged
        Try
            Dim mRodzajeWiezi As Switch.RodzajeWiezi_Item = Me.ListBox_z2_Wiezi.SelectedItem
            Dim mWiez As WiezSystemAPulpit = Nothing
            Dim mIstnieje As Boolean = False
            For Each mWiez In OurRozjazd.BindList
                If (mWiez.CellSubItemNo_1Base = 2) And (mWiez.BindType = mRodzajeWiezi.mRodzajWiezi) Then
                    mIstnieje = True
                    Exit For
                End If
            Next
            If Not mIstnieje Then
                If Panel_z2.Controls.Count > 0 Then Panel_z2.Controls(0).Dispose()
                Panel_z2.Controls.Clear()
            Else
                Dim mParametryPanel As Systemy_fWiezi_ParametryPanel = ListaFabrykSystemow.WezListe.SzukajPodformuKonfiguracjiElementu(Me.Panel_z2, mWiez.ElementSystemu)
                mIstnieje = False

                If Panel_z2.Controls.Count > 0 Then
                    If Panel_z2.Controls(0).GetType Is mParametryPanel.GetType Then
                        mIstnieje = True
                    Else
                        Panel_z2.Controls(0).Dispose()
                    End If
                End If

                If Not mIstnieje Then
                    Panel_z2.Controls.Add(mParametryPanel)
                Else
                    mParametryPanel = Panel_z2.Controls(0)
                End If
                mParametryPanel.WczytajDane(mWiez.ElementSystemu)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Empty text is left alone so the user can clear the box and retype. Non-numeric text such as
    ''' "12a" is replaced by the stored ErrorTime(0); that assignment raises this handler again with
    ''' numeric text, which is written back.
    ''' </summary>
    Private Sub TextBox_z1_czasAwarii_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_z1_czasAwarii.TextChanged
        Try
            If Me.TextBox_z1_czasAwarii.Text.Length > 0 Then
                If Not IsNumeric(Me.TextBox_z1_czasAwarii.Text) Then
                    Me.TextBox_z1_czasAwarii.Text = OurRozjazd.ErrorTime(0)
                Else
                    OurRozjazd.ErrorTime(0) = Me.TextBox_z1_czasAwarii.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same check for the switching time, except a lone "-" is kept so a negative number can be
    ''' typed. A non-negative switching time disables the error-time box: "-1" leaves it enabled,
    ''' "0" disables it.
    ''' </summary>
    Private Sub TextBox_z1_czasPrzelaczania_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_z1_czasPrzelaczania.TextChanged
        Try
            If Me.TextBox_z1_czasPrzelaczania.Text.Length > 0 Then
                If Not IsNumeric(Me.TextBox_z1_czasPrzelaczania.Text) Then
                    If Me.TextBox_z1_czasPrzelaczania.Text <> "-" Then
                        Me.TextBox_z1_czasPrzelaczania.Text = OurRozjazd.SwitchingTime(0)
                    End If
                Else
                    OurRozjazd.SwitchingTime(0) = Me.TextBox_z1_czasPrzelaczania.Text
                End If
            End If
            ' Checked after every change, including when the text was empty or only "-", so the
            ' box follows the stored value.
            If OurRozjazd.SwitchingTime(0) >= 0 Then
                Me.TextBox_z1_czasAwarii.Enabled = False
            Else
                Me.TextBox_z1_czasAwarii.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Drive 1 counterpart of the error-time check, using index 1.
    ''' </summary>
    Private Sub TextBox_z2_czasAwarii_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_z2_czasAwarii.TextChanged
        Try
            If Me.TextBox_z2_czasAwarii.Text.Length > 0 Then
                If Not IsNumeric(Me.TextBox_z2_czasAwarii.Text) Then
                    Me.TextBox_z2_czasAwarii.Text = OurRozjazd.ErrorTime(1)
                Else
                    OurRozjazd.ErrorTime(1) = Me.TextBox_z2_czasAwarii.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Drive 1 counterpart of the switching-time check: "-" is kept while typing, and a value of 0
    ''' or more disables the z2 error-time box.
    ''' </summary>
    Private Sub TextBox_z2_czasPrzelaczania_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_z2_czasPrzelaczania.TextChanged
        Try
            If Me.TextBox_z2_czasPrzelaczania.Text.Length > 0 Then
                If Not IsNumeric(Me.TextBox_z2_czasPrzelaczania.Text) Then
                    If Me.TextBox_z2_czasPrzelaczania.Text <> "-" Then
                        Me.TextBox_z2_czasPrzelaczania.Text = OurRozjazd.SwitchingTime(1)
                    End If
                Else
                    OurRozjazd.SwitchingTime(1) = Me.TextBox_z2_czasPrzelaczania.Text
                End If
            End If
            If OurRozjazd.SwitchingTime(1) >= 0 Then
                Me.TextBox_z2_czasAwarii.Enabled = False
            Else
                Me.TextBox_z2_czasAwarii.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Flag for drive index 0.
    ''' </summary>
    Private Sub CheckBox_z1_Odwrotnie_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_z1_Odwrotnie.CheckedChanged
        Try
            OurRozjazd.ViceVersa(0) = Me.CheckBox_z1_Odwrotnie.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Flag for drive index 1.
    ''' </summary>
    Private Sub CheckBox_z2_Odwrotnie_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_z2_Odwrotnie.CheckedChanged
        Try
            OurRozjazd.ViceVersa(1) = Me.CheckBox_z2_Odwrotnie.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
