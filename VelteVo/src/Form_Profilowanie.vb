' Edits measuring places and per-locomotive profile settings, and runs an automatic speed
' measurement that drives the selected Train back and forth between a place's two feedback
' elements. A run is a state machine held in Etap. Button_Start validates the setup and sends the
' first speed. The two feedback handlers start and stop timing as the elements report a non-zero
' Stan. Wykonaj_LiczCzas stores Odleglosc divided by the elapsed seconds as the profile speed for
' the current step, and MinalCzas, fired by a WelraTix timer entry after a computed delay,
' reverses the train or moves to the next lower step. Czysc returns everything to idle and is what
' the run's error paths call.
Imports WelraTix
Imports WelraTix.Timer
Public Class Form_Profilowanie
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Must be set by the creator before the form loads, because OnLoad and OnClosed use it without
    ''' a null check.
    ''' </summary>
    Public Engine As WelraTix.DccEngine
    ''' <summary>
    ''' Optional owner window; Escape, help and closing are routed to it only when it is set.
    ''' </summary>
    Public GlowneOkno As Form_Start

    ''' <summary>
    ''' Run phases. The forward leg waits in DoPrzodu for Czujka(0), times in DoPrzodu_Liczymy until
    ''' Czujka(1), then waits out a delay in DoPrzodu_Hamujemy. The reverse leg mirrors this with
    ''' the elements swapped. Niedzialamy means no run is active, and Czysc treats it as "nothing to
    ''' undo".
    ''' </summary>
    Private Enum Etapy
        Niedzialamy
        DoPrzodu
        DoPrzodu_Liczymy
        DoPrzodu_Hamujemy
        DoTylu
        DoTylu_Liczymy
        DoTylu_Hamujemy
    End Enum

    ''' <summary>
    ''' Place shown in the place editor; every place field handler writes straight into it, so it
    ''' must track the list box selection.
    ''' </summary>
    Private AktMiejsce As ProfillingPlace
    Private AktLokomotywa As Train
    Private NieBlokujCheckListy As Boolean
    Private Etap As Etapy = Etapy.Niedzialamy
    ''' <summary>
    ''' Indexed by speed step 1..28, with index 0 unused by the run logic. An entry is True once
    ''' that step has been measured in both directions, so an interrupted descending run can resume.
    ''' </summary>
    Private PredkosciZrobione(28) As Boolean
    Private PredkosciZrobione_Lok As Train

    Private CzasPocz As Date
    ''' <summary>
    ''' Timer is the one-shot delay entry that fires MinalCzas. TimerCzas is the half-second entry
    ''' that refreshes Label_Czas while a leg is being timed. Each is Nothing when not registered.
    ''' </summary>
    Private Timer As TimerWpis
    Private TimerCzas As TimerWpis

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Only Escape is forwarded to the main window, so it can act on it; any other key goes
        ' straight to the base handling.
        If GlowneOkno Is Nothing = False And e.KeyCode = Keys.Escape Then
            GlowneOkno.OnKeyDown_Wykonaj(e)
        End If
        If e.Handled = False Then MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        If GlowneOkno Is Nothing = False And e.KeyCode = Keys.Escape Then
            GlowneOkno.OnKeyUp_Wykonaj(e)
        End If
        If e.Handled = False Then MyBase.OnKeyUp(e)
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' F1 is caught here, before the focused control sees it, and opens the profiling help
        ' topic.
        If keyData = Keys.F1 Then
            Button_Pomoc_Click(Nothing, Nothing)
            Return True
        End If

        ' Escape counts as handled only if the main window reports that it consumed it; otherwise
        ' normal dialog processing, such as a cancel button, still applies.
        If GlowneOkno IsNot Nothing AndAlso keyData = Keys.Escape Then
            If GlowneOkno.ProcessDialogKey_Wykonaj(keyData) = True Then Return True
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Private Sub Button_Pomoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Pomoc.Click
        If GlowneOkno IsNot Nothing Then
            GlowneOkno.Help_Pokaz(ExportIds.HelpTopicIds.HELP_PROFILOWANIE_EN, ExportIds.HelpTopicIds.HELP_PROFILOWANIE)
        End If
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Items are the engine's own objects, so edits made through the controls change the engine
        ' data directly.
        For Each MP As ProfillingPlace In Engine.MiejscaProfilowania
            ListBox_MiejscaProfilowania.Items.Add(MP)
        Next

        ' Both system combos share the same list; each one then filters its own element combo to
        ' feedback-type elements.
        For Each Sys As SystemBaza In Engine.Systemy
            ComboBox_System0.Items.Add(Sys)
            ComboBox_System1.Items.Add(Sys)
        Next

        Dim LpLoc As Integer = 0
        ' Each locomotive's check box mirrors ProfilePresent. The first locomotive without a
        ' profile is preselected, so opening the form lands on one that still needs measuring. For
        ' example, with A (profiled), B (not), C (not), index 1 (B) is selected and C leaves it
        ' unchanged.
        For Each Lok As Train In Engine.Trains
            CheckedListBox_Lokomotywy.Items.Add(Lok, Lok.ProfilePresent)
            If Lok.ProfilePresent = False AndAlso CheckedListBox_Lokomotywy.SelectedIndex < 0 Then
                CheckedListBox_Lokomotywy.SelectedIndex = LpLoc
            End If
            LpLoc += 1
        Next

        ' Index 0 of ComboBox_Krok is speed step 28; throughout the form the step is 28 minus the
        ' selected index.
        ComboBox_Krok.SelectedIndex = 0

        If Engine.MiejscaProfilowania.Count > 0 Then
            ListBox_MiejscaProfilowania.SelectedIndex = 0
        End If

        ' The flag stays set for the form's whole lifetime and is cleared in OnClosed.
        Engine.JestProfilowanie = True
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As EventArgs)
        ' Stops any run in progress before the form goes away, so no feedback handler or timer
        ' entry still points at a closed form.
        Me.Czysc()
        If GlowneOkno IsNot Nothing Then GlowneOkno.OknoProfilowania = Nothing
        Engine.JestProfilowanie = False
        MyBase.OnClosed(e)
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Me.Close()
    End Sub

    Private Sub Button_Poprz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Poprz.Click
        If TabControl.SelectedIndex > 0 Then TabControl.SelectedIndex -= 1
    End Sub

    Private Sub Button_Nast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Nast.Click
        If TabControl.SelectedIndex < TabControl.TabPages.Count - 1 Then TabControl.SelectedIndex += 1
    End Sub

    Private Sub TabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl.SelectedIndexChanged
        Button_Poprz.Enabled = TabControl.SelectedIndex <> 0
        Button_Nast.Enabled = TabControl.SelectedIndex < TabControl.TabPages.Count - 1
    End Sub

    Private Sub ListBox_MiejscaProfilowania_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox_MiejscaProfilowania.SelectedIndexChanged
        Try
            AktMiejsce = DirectCast(ListBox_MiejscaProfilowania.SelectedItem, ProfillingPlace)
            ' Visibility is changed only when it differs from whether a place is selected.
            If (AktMiejsce Is Nothing) <> (Not Panel_Profil.Visible) Then Panel_Profil.Visible = AktMiejsce IsNot Nothing
            If AktMiejsce IsNot Nothing Then
                TextBox_Nazwa.Text = AktMiejsce.Nazwa
                ' Both elements are read before the system combos are set, because setting a
                ' system combo clears and refills its element combo. That fires the element
                ' handler with Nothing, which overwrites AktMiejsce.Czujka; the saved values are
                ' then put back.
                Dim Czujka0 As SystemElementBaza = AktMiejsce.Czujka(0)
                Dim Czujka1 As SystemElementBaza = AktMiejsce.Czujka(1)
                ComboBox_System0.SelectedItem = AktMiejsce.System(0)
                ComboBox_System1.SelectedItem = AktMiejsce.System(1)
                ComboBox_Czujka0.SelectedItem = Czujka0
                ComboBox_Czujka1.SelectedItem = Czujka1
                ' Setting these texts fires the TextChanged handlers, which write the same values
                ' back into the place.
                TextBox_Odleglosc0.Text = AktMiejsce.Odleglosc(0)
                TextBox_Odleglosc1.Text = AktMiejsce.Odleglosc(1)
                TextBox_Opoznienie0.Text = AktMiejsce.OpoznienieZatrzymania(0)
                TextBox_Opoznienie1.Text = AktMiejsce.OpoznienieZatrzymania(1)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_Miejsca_Dodaj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Miejsca_Dodaj.Click
        Try
            ' A local shadows the field here; the field is updated through the
            ' SelectedIndexChanged raised by selecting the new item.
            Dim AktMiejsce As New ProfillingPlace()
            AktMiejsce.Engine = Me.Engine

            ListBox_MiejscaProfilowania.Items.Add(AktMiejsce)
            ListBox_MiejscaProfilowania.SelectedItem = AktMiejsce
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_Miejsca_Usun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Miejsca_Usun.Click
        Try
            If ListBox_MiejscaProfilowania.SelectedItem Is Nothing = False AndAlso MessageBox.Show(Me, My.Resources.Form_Profilowanie_ProfPlace_Delete, "", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                Dim i As Integer = ListBox_MiejscaProfilowania.SelectedIndex
                Dim AktMiejsce As ProfillingPlace = DirectCast(ListBox_MiejscaProfilowania.SelectedItem, ProfillingPlace)
                ' The place is detached from the engine before it leaves the list.
                AktMiejsce.Engine = Nothing
                ListBox_MiejscaProfilowania.Items.Remove(AktMiejsce)

                ' Keeps the selection at the same position, or on the new last item. With 3
                ' places, removing index 2 leaves 2 items, so index 1 is selected. Removing the
                ' only place gives -1, which clears the selection and hides the panel.
                If i >= ListBox_MiejscaProfilowania.Items.Count Then i -= 1
                ListBox_MiejscaProfilowania.SelectedIndex = i
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_System0_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_System0.SelectedIndexChanged
        Try
            Dim Sys As SystemBaza = DirectCast(ComboBox_System0.SelectedItem, SystemBaza)
            If AktMiejsce IsNot Nothing Then AktMiejsce.System(0) = Sys

            ' The selection is cleared before the items, so the element handler stores Nothing in
            ' the place rather than an element that is no longer listed.
            ComboBox_Czujka0.SelectedItem = Nothing
            ComboBox_Czujka0.Items.Clear()

            If Sys Is Nothing = False Then

                ' Only elements addressed as feedback (InformacjaZwrotna) are offered, since the
                ' run reacts to their state-change events.
                For Each Elem As SystemElementBaza In Sys.WezListeElementowRO()
                    If Elem.RodzajAdresowania = SystemElementBaza.RodzajeAdresowania.InformacjaZwrotna Then
                        ComboBox_Czujka0.Items.Add(Elem)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_System1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_System1.SelectedIndexChanged
        Try
            Dim Sys As SystemBaza = DirectCast(ComboBox_System1.SelectedItem, SystemBaza)
            ' Same as the system 0 handler, for the second system and element.
            If AktMiejsce IsNot Nothing Then AktMiejsce.System(1) = Sys

            ComboBox_Czujka1.SelectedItem = Nothing
            ComboBox_Czujka1.Items.Clear()

            If Sys Is Nothing = False Then

                For Each Elem As SystemElementBaza In Sys.WezListeElementowRO()
                    If Elem.RodzajAdresowania = SystemElementBaza.RodzajeAdresowania.InformacjaZwrotna Then
                        ComboBox_Czujka1.Items.Add(Elem)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            If AktMiejsce IsNot Nothing Then AktMiejsce.Nazwa = TextBox_Nazwa.Text
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_Czujka0_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Czujka0.SelectedIndexChanged
        Try
            ' A cleared combo passes Nothing here, which Button_Start later rejects as an
            ' incomplete place.
            If AktMiejsce IsNot Nothing Then AktMiejsce.Czujka(0) = DirectCast(ComboBox_Czujka0.SelectedItem, SystemElementBaza)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_Czujka1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Czujka1.SelectedIndexChanged
        Try
            If AktMiejsce IsNot Nothing Then AktMiejsce.Czujka(1) = DirectCast(ComboBox_Czujka1.SelectedItem, SystemElementBaza)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Odleglosc0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Odleglosc0.TextChanged
        Try
            ' Empty text is ignored so the field can be cleared while typing. Non-numeric text is
            ' replaced by the stored value, which re-raises this event with valid text. Numeric
            ' text is converted with CSng and stored.
            If AktMiejsce IsNot Nothing AndAlso TextBox_Odleglosc0.Text.Length > 0 Then
                If IsNumeric(TextBox_Odleglosc0.Text) = False Then
                    TextBox_Odleglosc0.Text = AktMiejsce.Odleglosc(0)
                Else
                    ' A place is accepted by Button_Start only when both Odleglosc values are
                    ' above zero.
                    AktMiejsce.Odleglosc(0) = CSng(TextBox_Odleglosc0.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Odleglosc1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Odleglosc1.TextChanged
        Try
            ' Same rule as Odleglosc(0), for the reverse leg's value.
            If AktMiejsce IsNot Nothing AndAlso TextBox_Odleglosc1.Text.Length > 0 Then
                If IsNumeric(TextBox_Odleglosc1.Text) = False Then
                    TextBox_Odleglosc1.Text = AktMiejsce.Odleglosc(1)
                Else
                    AktMiejsce.Odleglosc(1) = CSng(TextBox_Odleglosc1.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Opoznienie0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Opoznienie0.TextChanged
        Try
            ' Same empty/invalid/valid handling, but converted with CInt, so fractions are rounded
            ' (for example "2.5" becomes 2) and out-of-range numbers raise an exception that is
            ' shown as a message.
            If AktMiejsce IsNot Nothing AndAlso TextBox_Opoznienie0.Text.Length > 0 Then
                If IsNumeric(TextBox_Opoznienie0.Text) = False Then
                    TextBox_Opoznienie0.Text = AktMiejsce.OpoznienieZatrzymania(0)
                Else
                    AktMiejsce.OpoznienieZatrzymania(0) = CInt(TextBox_Opoznienie0.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Opoznienie1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Opoznienie1.TextChanged
        Try
            ' Same handling for the reverse leg's stop value.
            If AktMiejsce IsNot Nothing AndAlso TextBox_Opoznienie1.Text.Length > 0 Then
                If IsNumeric(TextBox_Opoznienie1.Text) = False Then
                    TextBox_Opoznienie1.Text = AktMiejsce.OpoznienieZatrzymania(1)
                Else
                    AktMiejsce.OpoznienieZatrzymania(1) = CInt(TextBox_Opoznienie1.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub CheckedListBox_Lokomotywy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox_Lokomotywy.SelectedIndexChanged
        Try
            ' Also called directly with Nothing arguments to refresh the panel, the chart and the
            ' single-step option after the profile changes.
            AktLokomotywa = DirectCast(CheckedListBox_Lokomotywy.SelectedItem, Train)
            If (AktLokomotywa Is Nothing) <> (Not Panel_Lokomotywa.Visible) Then Panel_Lokomotywa.Visible = AktLokomotywa IsNot Nothing
            ' The chart control always shows the selected locomotive, or nothing.
            Ctl_ProfilWykresy1.myLokomotywa = AktLokomotywa
            If AktLokomotywa Is Nothing = False Then
                TextBox_Przyspieszanie.Text = AktLokomotywa.Profile_AccelerationCV3
                TextBox_Zwalnianie.Text = AktLokomotywa.Profile_DecelerationCV4
            End If
            ' Done-step marks belong to one locomotive. They are cleared when another
            ' locomotive, or none, is selected, or when its profile is deleted, so refreshing the
            ' same locomotive keeps the progress.
            If PredkosciZrobione_Lok Is Nothing OrElse AktLokomotywa IsNot PredkosciZrobione_Lok Then
                PredkosciZrobione_Lok = AktLokomotywa
                For i As Integer = 0 To 28
                    PredkosciZrobione(i) = False
                Next
            End If

            ' Single-step mode is offered only for a locomotive that already has a profile.
            ' Otherwise it is forced off, so a first measurement always descends through the
            ' steps.
            If AktLokomotywa Is Nothing = False AndAlso AktLokomotywa.ProfilePresent Then
                Me.CheckBox_JedenKrok.Enabled = True
            Else
                Me.CheckBox_JedenKrok.Enabled = False
                Me.CheckBox_JedenKrok.Checked = False
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub CheckedListBox_Lokomotywy_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedListBox_Lokomotywy.ItemCheck
        Try
            ' Users cannot toggle the boxes: any requested change that disagrees with
            ' ProfilePresent is turned back. Code that changes a box therefore has to update
            ' ProfilePresent first.
            Dim Lok As Train = DirectCast(CheckedListBox_Lokomotywy.Items(e.Index), Train)
            If Lok.ProfilePresent <> (e.NewValue = System.Windows.Forms.CheckState.Checked) Then
                If Lok.ProfilePresent Then
                    e.NewValue = System.Windows.Forms.CheckState.Checked
                Else
                    e.NewValue = System.Windows.Forms.CheckState.Unchecked
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Przyspieszanie_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Przyspieszanie.TextChanged
        Try
            ' Same empty/invalid/valid pattern as the place fields, writing the integer to
            ' Profile_AccelerationCV3.
            If AktLokomotywa IsNot Nothing AndAlso TextBox_Przyspieszanie.Text.Length > 0 Then
                If IsNumeric(TextBox_Przyspieszanie.Text) = False Then
                    TextBox_Przyspieszanie.Text = AktLokomotywa.Profile_AccelerationCV3
                Else
                    AktLokomotywa.Profile_AccelerationCV3 = CInt(TextBox_Przyspieszanie.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Zwalnianie_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Zwalnianie.TextChanged
        Try
            ' Same pattern for Profile_DecelerationCV4.
            If AktLokomotywa IsNot Nothing AndAlso TextBox_Zwalnianie.Text.Length > 0 Then
                If IsNumeric(TextBox_Zwalnianie.Text) = False Then
                    TextBox_Zwalnianie.Text = AktLokomotywa.Profile_DecelerationCV4
                Else
                    AktLokomotywa.Profile_DecelerationCV4 = CInt(TextBox_Zwalnianie.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_UsunProfil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_UsunProfil.Click
        If MessageBox.Show(Me, My.Resources.Form_Profilowanie_Prof_Delete, "", MessageBoxButtons.YesNo) = DialogResult.Yes Then
            Try
                If AktLokomotywa IsNot Nothing Then
                    AktLokomotywa.Profile_Clear()
                    ' SetItemChecked passes through the ItemCheck handler, which keeps the box
                    ' equal to ProfilePresent.
                    CheckedListBox_Lokomotywy.SetItemChecked(CheckedListBox_Lokomotywy.SelectedIndex, False)
                    ' Dropping the owner makes the refresh below clear all done-step marks, even
                    ' though the same locomotive stays selected.
                    PredkosciZrobione_Lok = Nothing
                    Me.CheckedListBox_Lokomotywy_SelectedIndexChanged(Me, Nothing)
                End If
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message)
            End Try
        End If
    End Sub

    Private Sub Button_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Start.Click
        Try
            ' Every check below runs before Etap leaves Niedzialamy, so a failed check makes the
            ' Czysc call in the catch do nothing.
            If MessageBox.Show(Me, My.Resources.Form_Profilowanie_Start_UI, "", MessageBoxButtons.YesNo) <> DialogResult.Yes Then Exit Sub
            If Engine.PowerStatus = DccEngine.PowerStatuses.Status_9Rozlaczony Then
                Throw New ApplicationException(My.Resources.Form_Profilowanie_Start_NoConnection)
            End If
            If AktMiejsce Is Nothing Then Throw New ApplicationException(My.Resources.Form_Profilowanie_Start_NoPlace)
            If AktMiejsce.Czujka(0) Is Nothing OrElse AktMiejsce.Czujka(1) Is Nothing OrElse AktMiejsce.Odleglosc(0) <= 0 OrElse AktMiejsce.Odleglosc(1) <= 0 Then Throw New ApplicationException(My.Resources.Form_Profilowanie_Start_PlaceWrong)
            If AktLokomotywa Is Nothing Then Throw New ApplicationException(My.Resources.Form_Profilowanie_Start_NoLoc)
            If AktLokomotywa.CurrentBlock IsNot Nothing Then Throw New ApplicationException(My.Resources.Form_Profilowanie_Start_LocOnBlock)
            If AktLokomotywa.Scale Is Nothing Then Throw New ApplicationException(My.Resources.Form_Profilowanie_Start_NoScale)
            ' Both elements must report a state of 0 or less at the start; otherwise the first
            ' event could not be told apart from the train arriving.
            If AktMiejsce.Czujka(0).Stan > 0 Then Throw New ApplicationException(My.Resources.Form_Profilowanie_Start_BadSensor1)
            If AktMiejsce.Czujka(1).Stan > 0 Then Throw New ApplicationException(My.Resources.Form_Profilowanie_Start_BadSensor2)

            Etap = Etapy.DoPrzodu

            ' Unless in single-step mode, the run resumes at the highest step not yet done,
            ' counting down from 28. If steps 28, 27 and 26 are marked, the loop stops at 25,
            ' leaving nowyKrok 25. It becomes index 3 (step 25), and a lower chosen step is raised
            ' to it. If all 28 are marked, the marks are reset and the run restarts at step 28.
            If CheckBox_JedenKrok.Checked = False Then
                Dim nowyKrok As Integer = 28
                For i As Integer = 28 To 1 Step -1
                    If PredkosciZrobione(i) = False Then Exit For
                    nowyKrok -= 1
                Next
                If nowyKrok = 0 Then
                    For i As Integer = 1 To 28
                        PredkosciZrobione(i) = False
                    Next
                    nowyKrok = 28
                End If
                nowyKrok = 28 - nowyKrok
                If Me.ComboBox_Krok.SelectedIndex > nowyKrok Then
                    Me.ComboBox_Krok.SelectedIndex = nowyKrok
                End If
            End If

            ' The handlers stay attached for the whole run and are detached only in Czysc.
            AddHandler AktMiejsce.Czujka(0).OnZmianaStanu_Feedback, AddressOf OnZmianaStanu_Feedback0
            AddHandler AktMiejsce.Czujka(1).OnZmianaStanu_Feedback, AddressOf OnZmianaStanu_Feedback1

            With AktLokomotywa
                ' The run starts forward at the chosen step; the step 1..28 is translated into the
                ' locomotive's own speed value by Predkosc28ToPredkosc.
                .Update(True)
                .DriveForward = True
                .Speed = .Predkosc28ToPredkosc(28 - ComboBox_Krok.SelectedIndex)
                .SendLocChanges(Train.SendChanges_Flags.Direction Or Train.SendChanges_Flags.Speed, Nothing, Nothing)
            End With

            ' Everything that could change the place, the locomotive or the step is locked while a
            ' run is active; only the stop buttons stay usable.
            TabPage1.Enabled = False
            TabPage2.Enabled = False
            Button_Start.Enabled = False
            Button_CofajLok.Enabled = False
            ComboBox_Krok.Enabled = False
            Button_RecznaEdycja.Enabled = False
            Button_LokStoi.Enabled = True
            Button_Stop.Enabled = True

        Catch ex As Exception
            Me.Czysc()
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns from any run phase to idle; it does nothing when already idle, so it can be called
    ''' repeatedly. Failures while stopping the train are logged, not thrown, because this runs
    ''' inside catch blocks and from OnClosed.
    ''' </summary>
    Private Sub Czysc()
        If Etap <> Etapy.Niedzialamy Then
            RemoveHandler AktMiejsce.Czujka(0).OnZmianaStanu_Feedback, AddressOf OnZmianaStanu_Feedback0
            RemoveHandler AktMiejsce.Czujka(1).OnZmianaStanu_Feedback, AddressOf OnZmianaStanu_Feedback1

            TabPage1.Enabled = True
            TabPage2.Enabled = True
            Button_Start.Enabled = True
            Button_CofajLok.Enabled = True
            ComboBox_Krok.Enabled = True
            Button_RecznaEdycja.Enabled = True
            Button_LokStoi.Enabled = False
            Button_Stop.Enabled = False

            If Timer IsNot Nothing Then
                Engine.Timer.Usun(Timer)
                Timer = Nothing
            End If
            If TimerCzas IsNot Nothing Then
                Engine.Timer.Usun(TimerCzas)
                TimerCzas = Nothing
                ' The time label is cleared only if timing was still in progress; after a
                ' completed measurement it keeps the last shown time.
                Label_Czas.Text = ""
            End If

            Etap = Etapy.Niedzialamy
            Try
                With AktLokomotywa
                    .Update(True)
                    .Speed = 0
                    .SendLocChanges(Train.SendChanges_Flags.Speed, Nothing, Nothing)
                End With
            Catch ex As Exception
                Engine.Log_Exception(ex, "Profiling: ")
            End Try
        End If
    End Sub

    Private Sub Button_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Stop.Click
        ' The stop command is sent again after Czysc, so it goes out whether or not Czysc found an
        ' active run.
        Me.Czysc()
        Try
            With AktLokomotywa
                .Update(True)
                .Speed = 0
                .SendLocChanges(Train.SendChanges_Flags.Speed, Nothing, Nothing)
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles reverse movement for repositioning: a stopped train reverses at half of
    ''' Kroki2PredkoscMax for its speed-step type, and a moving one is stopped. For example, a
    ''' maximum of 126 gives 63.
    ''' </summary>
    Private Sub Button_CofajLok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_CofajLok.Click
        Try
            If AktLokomotywa Is Nothing Then Exit Sub
            With AktLokomotywa
                .Update(True)
                .DriveForward = False
                If .Speed = 0 Then
                    .Speed = CInt(Train.Kroki2PredkoscMax(.SpeedStepsType) / 2)
                Else
                    .Speed = 0
                End If
                .SendLocChanges(Train.SendChanges_Flags.Direction Or Train.SendChanges_Flags.Speed, Nothing, Nothing)
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_LokStoi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LokStoi.Click
        If MessageBox.Show(Me, My.Resources.Form_Profilowanie_NoMove_UI, "", MessageBoxButtons.YesNo) = DialogResult.Yes Then
            Try
                ' After the user confirms the train does not move at the current step, that step
                ' and every lower one are recorded as 0 in both directions and marked done. For
                ' example, index 10 is step 18, which zeroes steps 1..18 before finishing.
                Dim predkosc As Integer = 28 - ComboBox_Krok.SelectedIndex
                For i As Integer = 1 To predkosc
                    AktLokomotywa.Profile_Speed(i, False) = 0
                    AktLokomotywa.Profile_Speed(i, True) = 0
                    PredkosciZrobione(i) = True
                Next

                Me.Wykonaj_Zakonczenie()
            Catch ex As Exception
                Me.Czysc()
                MessageBox.Show(Me, ex.Message)
            End Try
        End If
    End Sub

    Private Sub OnZmianaStanu_Feedback0(ByVal caller As SystemElementBaza, ByVal powod As IBindToDCCItem.FeedbackReason)
        Try
            ' In Czujka(0)'s events, the forward leg starts timing when the element turns on. The
            ' reverse leg must reach Czujka(1) first, so turning on during DoTylu is an error, and
            ' turning on during DoTylu_Liczymy ends reverse timing. Events in other phases, and
            ' events reporting state 0, are ignored.
            Select Case Etap
                Case Etapy.DoPrzodu
                    If caller.Stan <> 0 Then
                        Me.Wykonaj_StartCzas(Etapy.DoPrzodu_Liczymy)
                    End If
                Case Etapy.DoTylu
                    If caller.Stan <> 0 Then
                        Throw New ApplicationException(My.Resources.Form_Profilowanie_Run_Err1)
                    End If
                Case Etapy.DoTylu_Liczymy
                    If caller.Stan <> 0 Then
                        Me.Wykonaj_LiczCzas(1, Etapy.DoTylu_Hamujemy)
                    End If
            End Select
        Catch ex As Exception
            Me.Czysc()
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub OnZmianaStanu_Feedback1(ByVal caller As SystemElementBaza, ByVal powod As IBindToDCCItem.FeedbackReason)
        Try
            ' Mirror of the Czujka(0) handler: during the forward leg this element must not
            ' trigger before timing has started, it ends forward timing, and it starts reverse
            ' timing.
            Select Case Etap
                Case Etapy.DoPrzodu
                    If caller.Stan <> 0 Then
                        Throw New ApplicationException(My.Resources.Form_Profilowanie_Run_Err2)
                    End If
                Case Etapy.DoPrzodu_Liczymy
                    If caller.Stan <> 0 Then
                        Me.Wykonaj_LiczCzas(0, Etapy.DoPrzodu_Hamujemy)
                    End If
                Case Etapy.DoTylu
                    If caller.Stan <> 0 Then
                        Me.Wykonaj_StartCzas(Etapy.DoTylu_Liczymy)
                    End If
            End Select
        Catch ex As Exception
            Me.Czysc()
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Wykonaj_StartCzas(ByVal nastetap As Etapy)
        ' Wall-clock time is the reference; the elapsed time is later taken as Now minus CzasPocz.
        Me.CzasPocz = System.DateTime.Now

        Etap = nastetap
        ' Registered for half a second; MinalCzas_Sekundnik re-registers it each time so the label
        ' keeps updating until the stop element is reached.
        TimerCzas = New TimerWpis(0, New TimerWpis.MinalCzasEventHandler(AddressOf Me.MinalCzas_Sekundnik))
        Engine.Timer.Dodaj(TimerCzas, TimeSpan.FromSeconds(0.5))
        Label_Czas.Text = My.Resources.Form_Profilowanie_Run_Time & "0.00 s"
    End Sub

    Private Sub Wykonaj_LiczCzas(ByVal nr As Integer, ByVal NastEtap As Etapy)
        If TimerCzas IsNot Nothing Then
            Engine.Timer.Usun(TimerCzas)
            TimerCzas = Nothing
        End If

        Dim czas As Double
        Dim predkosc As Double
        ' Speed is Odleglosc for this leg divided by the elapsed seconds. For example, 100 over
        ' 4.0 s stores 25 at step 28 minus the selected index. nr 0 is stored as the forward value
        ' and nr 1 as the reverse value.
        czas = Now.Subtract(Me.CzasPocz).TotalSeconds
        Label_Czas.Text = My.Resources.Form_Profilowanie_Run_Time & czas.ToString("N") & " s"
        If czas <= 0 Then Throw New ApplicationException(My.Resources.Form_Profilowanie_Run_WrongTime)
        predkosc = AktMiejsce.Odleglosc(nr) / czas

        AktLokomotywa.Profile_Speed(28 - Me.ComboBox_Krok.SelectedIndex, nr <> 0) = predkosc
        Label_Wynik.Text = String.Format(My.Resources.Form_Profilowanie_Run_LastTime, predkosc, AktLokomotywa.cms2kmh(predkosc))

        ' Refreshes the chart with the new value; the same locomotive is still selected, so its
        ' done marks are kept.
        Me.CheckedListBox_Lokomotywy_SelectedIndexChanged(Me, Nothing)

        Etap = NastEtap

        ' Below step 14, the train is sped up to step 14 for the wait, and the stored speed for
        ' step 14 in the same direction is used to compute the delay instead of the speed just
        ' measured.
        Dim minSpeed As Integer = 28 \ 2
        If 28 - Me.ComboBox_Krok.SelectedIndex < minSpeed Then
            With AktLokomotywa
                .Update(True)
                .Speed = .Predkosc28ToPredkosc(minSpeed)
                .SendLocChanges(Train.SendChanges_Flags.Speed, Nothing, Nothing)
            End With

            predkosc = AktLokomotywa.Profile_Speed(minSpeed, nr <> 0)
        End If

        Dim Delay As Double
        ' The delay is OpoznienieZatrzymania for this leg divided by the speed, in seconds. For
        ' example, 50 at speed 25 gives 2 s. A speed of 0, such as a step 14 that has not been
        ' measured yet, falls back to 1 s.
        If predkosc = 0 Then
            Delay = 1
        Else
            Delay = AktMiejsce.OpoznienieZatrzymania(nr) / predkosc
        End If

        Timer = New TimerWpis(0, New TimerWpis.MinalCzasEventHandler(AddressOf Me.MinalCzas))
        Engine.Timer.Dodaj(Timer, TimeSpan.FromSeconds(Delay))
    End Sub

    Private Sub MinalCzas(ByVal Wpis As TimerWpis, ByVal WasException As Exception)
        ' The entry has fired, so the reference is dropped to keep Czysc from removing it again.
        Me.Timer = Nothing
        If WasException IsNot Nothing Then
            Me.Czysc()
            Exit Sub
        End If

        Try
            Select Case Etap
                ' At the end of the forward delay the train reverses at the same step without
                ' stopping first, and the reverse leg begins.
                Case Etapy.DoPrzodu_Hamujemy
                    With AktLokomotywa
                        .Update(True)
                        .DriveForward = False
                        .Speed = .Predkosc28ToPredkosc(28 - Me.ComboBox_Krok.SelectedIndex)
                        .SendLocChanges(Train.SendChanges_Flags.Direction Or Train.SendChanges_Flags.Speed, Nothing, Nothing)
                    End With

                    Etap = Etapy.DoTylu

                Case Etapy.DoTylu_Hamujemy
                    Dim Predkosc As Integer = 28 - Me.ComboBox_Krok.SelectedIndex
                    ' A step is marked done only after both legs are measured. Unless in
                    ' single-step mode, the run then moves one step lower and starts a new forward
                    ' leg. Step 1, or single-step mode, ends the run.
                    PredkosciZrobione(Predkosc) = True
                    If Me.CheckBox_JedenKrok.Checked = False AndAlso Predkosc > 1 Then
                        Predkosc -= 1
                        ' Updating the combo keeps it as the single source of the current step for
                        ' the next measurement and for resuming.
                        ComboBox_Krok.SelectedIndex = 28 - Predkosc

                        With AktLokomotywa
                            .Update(True)
                            .DriveForward = True
                            .Speed = .Predkosc28ToPredkosc(Predkosc)
                            .SendLocChanges(Train.SendChanges_Flags.Direction Or Train.SendChanges_Flags.Speed, Nothing, Nothing)
                        End With

                        Etap = Etapy.DoPrzodu
                    Else
                        Me.Wykonaj_Zakonczenie()
                    End If

            End Select

        Catch ex As Exception
            Me.Czysc()
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub MinalCzas_Sekundnik(ByVal Wpis As TimerWpis, ByVal WasException As Exception)
        If WasException IsNot Nothing Then
            Me.Czysc()
            Exit Sub
        End If

        ' The same entry is re-registered on every tick; it stops only when Wykonaj_LiczCzas or
        ' Czysc removes it.
        Engine.Timer.Dodaj(Wpis, System.TimeSpan.FromSeconds(0.5))
        Label_Czas.Text = My.Resources.Form_Profilowanie_Run_Time & System.DateTime.Now.Subtract(Me.CzasPocz).TotalSeconds.ToString("N") & " s"
    End Sub

    Private Sub Wykonaj_Zakonczenie()
        ' ProfilePresent is set before checking the box, because the ItemCheck handler would
        ' otherwise reject the change.
        Me.AktLokomotywa.ProfilePresent = True
        Me.CheckedListBox_Lokomotywy.SetItemChecked(Me.CheckedListBox_Lokomotywy.SelectedIndex, True)
        ' Czysc stops the train and unlocks the form, and the refresh that follows enables
        ' single-step mode now that a profile exists.
        Me.Czysc()
        Me.CheckedListBox_Lokomotywy_SelectedIndexChanged(Me, Nothing)
        MessageBox.Show(Me, My.Resources.Form_Profilowanie_Run_End)
    End Sub

    Private Sub Button_RecznaEdycja_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_RecznaEdycja.Click
        Try
            If AktLokomotywa IsNot Nothing Then
                ' The editor works on the locomotive object itself, so the refresh after it closes
                ' shows any changes made there.
                Using frm As New Form_Profilowanie2()
                    frm.AktLokomotywa = AktLokomotywa
                    frm.ShowDialog(Me)
                End Using

                Me.CheckedListBox_Lokomotywy_SelectedIndexChanged(Me, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
