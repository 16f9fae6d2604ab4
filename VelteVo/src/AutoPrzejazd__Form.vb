' Runs the dialog for managing the engine's automatic runs. A list view shows each run's status
' and is rebuilt from Engine.AutoRuns every time that list raises ListChanged. A combo box bound
' to the same list shares one currency manager with the data-bound parameter controls, so whatever
' run it selects is what the parameter controls edit. The selected run's blocks fill a list box,
' and per-end block settings are copied into controls on selection and written back one handler
' per control. Engine must be set before the form loads, while GlowneOkno is optional and receives
' key forwarding and help requests.
Imports WelraTix
Imports SolvaVan
Imports CydaRioWin


Public Class AutoPrzejazd__Form

    '---------------- Autorskie
    Public Engine As DccEngine
    ''' <summary>
    ''' Optional owner window; every use checks for Nothing, so without it the form still works but
    ''' forwards no keys and shows no help.
    ''' </summary>
    Public GlowneOkno As Form_Start
    ''' <summary>
    ''' Currency manager for Engine.AutoRuns in this form's BindingContext. The combo box uses the
    ''' same BindingContext and list, so Current always tracks the run shown in the combo, and the
    ''' delete, clone and block-edit buttons act on it.
    ''' </summary>
    Private manAutoPrzejazd As CurrencyManager
    ''' <summary>
    ''' Set once the parameter bindings exist, so AutoPrzejazdy_Binduj never adds the same binding
    ''' twice, which DataBindings rejects with an exception.
    ''' </summary>
    Private AutoPrzejazdy_Wykonano As Boolean


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Key events go to the main window first; the base handling runs only if the main window left
    ''' e.Handled False.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If GlowneOkno IsNot Nothing Then GlowneOkno.OnKeyDown_Wykonaj(e)
        If e.Handled = False Then MyBase.OnKeyDown(e)
    End Sub
    ''' <summary>
    ''' Same forwarding as OnKeyDown, so the main window sees both halves of each key press made
    ''' while this dialog has focus.
    ''' </summary>
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        If GlowneOkno IsNot Nothing Then GlowneOkno.OnKeyUp_Wykonaj(e)
        If e.Handled = False Then MyBase.OnKeyUp(e)
    End Sub
    ''' <summary>
    ''' F1 always opens this dialog's help, before the main window can claim it; every other dialog
    ''' key goes to the main window first and falls back to the standard dialog processing only when
    ''' the main window returns False.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = Keys.F1 Then
            Button_Pomoc_Click(Nothing, Nothing)
            Return True
        Else
            If GlowneOkno IsNot Nothing Then
                If GlowneOkno.ProcessDialogKey_Wykonaj(keyData) Then Return True
            End If
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function
    ''' <summary>
    ''' Does nothing when no main window is set. Both help topic ids are passed and the choice
    ''' between them is left to Help_Pokaz.
    ''' </summary>
    Private Sub Button_Pomoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Pomoc.Click
        If GlowneOkno IsNot Nothing Then GlowneOkno.Help_Pokaz(ExportIds.HelpTopicIds.HELP_AUTOPRZEJAZDY_EN, ExportIds.HelpTopicIds.HELP_AUTOPRZEJAZDY)
    End Sub
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Order matters: the list view and combo are filled first, then list changes are watched, then
    ''' bindings are made on the populated list. Engine must already be assigned, or the first line
    ''' throws.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        TotalRefresh()
        ' Kept in step by OnClosed, which removes this same handler so the engine's list does not
        ' keep calling a closed form.
        AddHandler Engine.AutoRuns.ListChanged, AddressOf ListView_AutoPrzejazdy_ListChanged
        ' In remote mode the second tab page is removed entirely rather than disabled.
        If Engine.isRemoteMode() Then
            TabControl1.TabPages.Remove(TabPage2)
        End If

        ' Same manager the combo box uses, because both bind to Engine.AutoRuns through this
        ' form's BindingContext.
        manAutoPrzejazd = DirectCast(BindingContext(Engine.AutoRuns), CurrencyManager)
        ' When the list is empty at load no bindings can be made yet, so this handler retries them
        ' once an item change is reported.
        AddHandler manAutoPrzejazd.ItemChanged, AddressOf AutoPrzejazdy_DodajBindowanie

        ' Binds at once when runs already exist; otherwise the ItemChanged handler above does it
        ' later.
        AutoPrzejazdy_Binduj()
        ' These handlers are called by hand because their events may not fire during load, and
        ' without the calls the enabled state of buttons, panels and text boxes would not match
        ' the initial selection.
        ComboBox_AutoPrzejazdy_SelectedIndexChanged(Me, Nothing)
        CheckBox_AutoPrzejazd_MoznaZmieniacKierunek_CheckedChanged(Me, Nothing)
        ListBox_Bloki_SelectedIndexChanged(Me, Nothing)
        MyBase.OnLoad(e)
    End Sub
    ''' <summary>
    ''' A full rebuild clears the list view first, because ListViewPrzejazdy_Synchronizuj only
    ''' appends new rows and never reorders the ones it keeps. Resetting DataSource to Nothing first
    ''' makes the combo reread the list even though the same object is assigned again.
    ''' </summary>
    Private Sub TotalRefresh()
        ListView_AutoPrzejazdy.Items.Clear()
        ListViewPrzejazdy_Synchronizuj()

        ComboBox_AutoPrzejazdy.DataSource = Nothing
        ComboBox_AutoPrzejazdy.DataSource = Engine.AutoRuns
    End Sub
    ''' <summary>
    ''' Clears the main window's reference to this form and detaches the list handler added in
    ''' OnLoad.
    ''' </summary>
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        If GlowneOkno IsNot Nothing Then GlowneOkno.OknoAutoPrzejazdy = Nothing
        RemoveHandler Engine.AutoRuns.ListChanged, AddressOf ListView_AutoPrzejazdy_ListChanged
        MyBase.OnClosed(e)
    End Sub




    ''' <summary>
    ''' Mark-and-sweep: every row is marked stale, each run in Engine.AutoRuns either refreshes its
    ''' existing row or gets a new one appended and is marked current, and stale rows are then
    ''' removed. For example, with rows A,B and runs B,C the result is B refreshed, C appended and A
    ''' dropped, giving order B,C.
    ''' </summary>
    Public Sub ListViewPrzejazdy_Synchronizuj()
        For Each przejazd_gui As lv_Przejazdy In ListView_AutoPrzejazdy.Items
            przejazd_gui.OK = False
        Next

        For Each przejazd As AutoRun In Engine.AutoRuns
            Dim przejazd_gui As lv_Przejazdy = Nothing

            ' Rows are matched by reference to the run object, not by name, so two runs with the
            ' same text still get separate rows.
            For Each item As lv_Przejazdy In ListView_AutoPrzejazdy.Items
                If item.AutoPrzejazd Is przejazd Then
                    przejazd_gui = item
                    Exit For
                End If
            Next

            If przejazd_gui Is Nothing Then
                przejazd_gui = New lv_Przejazdy(przejazd)
                przejazd_gui.Update()
                ListView_AutoPrzejazdy.Items.Add(przejazd_gui)
            Else
                przejazd_gui.Update()
            End If
            przejazd_gui.OK = True
        Next

        ' Walks backwards so that removing a row does not shift the indexes still to be visited.
        For i As Integer = ListView_AutoPrzejazdy.Items.Count - 1 To 0 Step -1
            Dim przejazd_gui As lv_Przejazdy = DirectCast(ListView_AutoPrzejazdy.Items(i), lv_Przejazdy)
            If przejazd_gui.OK = False Then ListView_AutoPrzejazdy.Items.Remove(przejazd_gui)
        Next
    End Sub
    ''' <summary>
    ''' Any add, remove, move or item change in Engine.AutoRuns triggers a full resynchronisation of
    ''' the list view.
    ''' </summary>
    Public Sub ListView_AutoPrzejazdy_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        ListViewPrzejazdy_Synchronizuj()
    End Sub


    ''' <summary>
    ''' Acts only on the first selected row; with no selection nothing happens. Any exception thrown
    ''' by START is shown to the user instead of escaping the click.
    ''' </summary>
    Private Sub Button_Uruchom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Uruchom.Click
        Try
            If ListView_AutoPrzejazdy.SelectedItems.Count > 0 Then
                Dim przejazd_gui As lv_Przejazdy = DirectCast(ListView_AutoPrzejazdy.SelectedItems(0), lv_Przejazdy)
                przejazd_gui.AutoPrzejazd.START(Nothing, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Cancels only the first selected run; the other runs keep going.
    ''' </summary>
    Private Sub Button_Zatrzymaj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Zatrzymaj.Click
        Try
            If ListView_AutoPrzejazdy.SelectedItems.Count > 0 Then
                Dim przejazd_gui As lv_Przejazdy = DirectCast(ListView_AutoPrzejazdy.SelectedItems(0), lv_Przejazdy)
                przejazd_gui.AutoPrzejazd.CANCEL(Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub Button_ZatrzymajWszystkie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ZatrzymajWszystkie.Click
        Try
            Engine.AutoRun_StopAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Double-click toggles the run: a running one is cancelled and a stopped one is started.
    ''' </summary>
    Private Sub ListView_AutoPrzejazdy_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView_AutoPrzejazdy.DoubleClick
        Try
            If ListView_AutoPrzejazdy.SelectedItems.Count > 0 Then
                Dim przejazd_gui As lv_Przejazdy = DirectCast(ListView_AutoPrzejazdy.SelectedItems(0), lv_Przejazdy)
                If przejazd_gui.AutoPrzejazd.isRunning = True Then
                    przejazd_gui.AutoPrzejazd.CANCEL(Nothing)
                Else
                    przejazd_gui.AutoPrzejazd.START(Nothing, Nothing)
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Runs on every item change but only binds until the first binding succeeds, after which the
    ''' flag makes it a no-op.
    ''' </summary>
    Private Sub AutoPrzejazdy_DodajBindowanie(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemChangedEventArgs)
        If AutoPrzejazdy_Wykonano = False Then AutoPrzejazdy_Binduj()
    End Sub
    ''' <summary>
    ''' Binds only when the list has at least one run; on an empty list the flag stays False so a
    ''' later call can try again. All bindings use Engine.AutoRuns as the source, so they follow the
    ''' shared currency manager and show the current run's properties.
    ''' </summary>
    Private Sub AutoPrzejazdy_Binduj()
        If Engine.AutoRuns.Count > 0 Then
            AutoPrzejazdy_Wykonano = True

            '---------------- Parametry
            TextBox_AutoPrzejazd_Nazwa.DataBindings.Add("Text", Engine.AutoRuns, "Nazwa")
            ' Checking or clearing this box also raises its CheckedChanged handler, which enables
            ' or disables the two minimum-value boxes bound just below.
            CheckBox_AutoPrzejazd_MoznaZmieniacKierunek.DataBindings.Add("Checked", Engine.AutoRuns, "MoznaZmieniacKierunek")
            TextBox_AutoPrzejazd_MinIlBlokow.DataBindings.Add("Text", Engine.AutoRuns, "ZmianaKierunku_MinIlBlokow")
            TextBox_AutoPrzejazd_MinIlSekund.DataBindings.Add("Text", Engine.AutoRuns, "ZmianaKierunku_MinIlSek")
            CheckBox_AutoPrzejazd_Jednorazowy.DataBindings.Add("Checked", Engine.AutoRuns, "Jednorazowy")

            ' The key boxes expose Key and KeyModifiers as separate bindable properties, so each
            ' shortcut needs two bindings.
            TextBox_Start_Klawisz.DataBindings.Add("Key", Engine.AutoRuns, "Start_Key")
            TextBox_Start_Klawisz.DataBindings.Add("KeyModifiers", Engine.AutoRuns, "Start_Modifiers")
            TextBox_Stop_Klawisz.DataBindings.Add("Key", Engine.AutoRuns, "Stop_Key")
            TextBox_Stop_Klawisz.DataBindings.Add("KeyModifiers", Engine.AutoRuns, "Stop_Modifiers")

            '---------------- Grupy
            AutoPrzejazd_Groups_Ctrl1.DataBindings.Add("OurAutoRun", Engine.AutoRuns, "Self")

            '---------------- Debug
            IgnoreWaitTime_CheckBox.DataBindings.Add("Checked", Engine.AutoRuns, "IgnoreWaitTime")
        End If
    End Sub


    ''' <summary>
    ''' The new run is never added to Engine.AutoRuns by an explicit call here; only its Engine
    ''' property is set before it is selected. The block editor then reads manAutoPrzejazd.Current,
    ''' so it edits the new run only if the selection moved the currency manager to it.
    ''' </summary>
    Private Sub Button_AutoPrzejazd_Nowy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_AutoPrzejazd_Nowy.Click
        Try
            Dim autoprzejazd As AutoRun = New AutoRun()
            autoprzejazd.Engine = Engine
            ComboBox_AutoPrzejazdy.SelectedItem = autoprzejazd

            Button_Bloki_Zmien_Click(Nothing, Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Asks for confirmation using the run's name in the resource message; answering anything but
    ''' Yes leaves the run untouched.
    ''' </summary>
    Private Sub Button_AutoPrzejazd_Usun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_AutoPrzejazd_Usun.Click
        Try
            Dim autoprzejazd As AutoRun = DirectCast(manAutoPrzejazd.Current, AutoRun)
            If autoprzejazd Is Nothing = False Then
                If MessageBox.Show(Me, String.Format(My.Resources.Form_AutoPrzedazd_Delete, autoprzejazd.Nazwa), "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub
                ' Deletion is done only by clearing the run's Engine property; there is no direct
                ' Remove call on Engine.AutoRuns here.
                autoprzejazd.Engine = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The clone is selected in the combo box so that the shared currency manager and all bound
    ''' controls move to it.
    ''' </summary>
    Private Sub Clone_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Clone_Button.Click
        Try
            Dim autoprzejazd As AutoRun = DirectCast(manAutoPrzejazd.Current, AutoRun)

            If autoprzejazd Is Nothing = False Then
                Dim nowy As AutoRun = autoprzejazd.Clone
                ComboBox_AutoPrzejazdy.SelectedItem = nowy
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every selection change and once from OnLoad. With no selection every run-specific
    ''' control is disabled and the block list is unbound.
    ''' </summary>
    Private Sub ComboBox_AutoPrzejazdy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_AutoPrzejazdy.SelectedIndexChanged
        Dim hasItem As Boolean = ComboBox_AutoPrzejazdy.SelectedItem IsNot Nothing
        '---------------- Parametry
        TabControl_AutoPrzejazd.Enabled = hasItem
        Button_AutoPrzejazd_Usun.Enabled = hasItem
        Button_Uruchom.Enabled = hasItem
        Button_Zatrzymaj.Enabled = hasItem
        Button_Bloki_Zmien.Enabled = hasItem
        '---------------- Bloki
        Dim autoprzejazd As AutoRun = DirectCast(ComboBox_AutoPrzejazdy.SelectedItem, AutoRun)

        If autoprzejazd Is Nothing Then
            ListBox_Bloki.DataSource = Nothing
            Panel_Blok.Enabled = False
        Else
            ' Binding the block list to the run's own Bloki collection means the per-block
            ' handlers below always edit blocks of the selected run.
            ListBox_Bloki.DataSource = autoprzejazd.Bloki
            ' A run without blocks leaves the block panel disabled, since there is nothing for it
            ' to edit.
            Panel_Blok.Enabled = (autoprzejazd.Bloki.Count > 0)
        End If
    End Sub
    ''' <summary>
    ''' Enables the minimum-block and minimum-seconds boxes only while direction changes are
    ''' allowed.
    ''' </summary>
    Private Sub CheckBox_AutoPrzejazd_MoznaZmieniacKierunek_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_AutoPrzejazd_MoznaZmieniacKierunek.CheckedChanged
        Dim zmiana_kierunku As Boolean = CheckBox_AutoPrzejazd_MoznaZmieniacKierunek.Checked

        TextBox_AutoPrzejazd_MinIlBlokow.Enabled = zmiana_kierunku
        TextBox_AutoPrzejazd_MinIlSekund.Enabled = zmiana_kierunku
    End Sub
    ''' <summary>
    ''' Blocks cannot be edited while the run is running; the user gets a message instead. Otherwise
    ''' the editor is shown modally and disposed by the Using block when it closes.
    ''' </summary>
    Private Sub Button_Bloki_Zmien_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Bloki_Zmien.Click
        Try
            Dim autoprzejazd As AutoRun = DirectCast(manAutoPrzejazd.Current, AutoRun)
            If autoprzejazd Is Nothing = False Then
                If autoprzejazd.isRunning Then
                    MessageBox.Show(Me, My.Resources.Form_AutoPrzedazd_BloksChangingOnRun)
                Else
                    Using frmABF As New AutoPrzejazd_Bloki_Form()
                        frmABF.Engine = Engine
                        frmABF.AutoPrzejazd = autoprzejazd
                        frmABF.ShowDialog(Me)
                    End Using

                    ' Rechecked after the editor closes because the editor may have added or
                    ' removed every block.
                    Panel_Blok.Enabled = (autoprzejazd.Bloki.Count > 0)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Copies every per-end setting of the selected block into the panel. Setting Checked or Value
    ''' here raises the change handlers below; these write the value straight back to the same
    ''' block, which is already the selected item. With no block selected the panel keeps its
    ''' previous contents and enabled state.
    ''' </summary>
    Private Sub ListBox_Bloki_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox_Bloki.SelectedIndexChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                If Panel_Blok.Enabled = False Then
                    Panel_Blok.Enabled = True
                End If
                ' Column 0 shows end RightTopEnd and column 1 shows end LeftBottomEnd for the
                ' entry settings.
                CheckBox_BlokWjazdowy0.Checked = blok.BlokWjazdowy(WelraTix.Block.BlockEnds.RightTopEnd)
                CheckBox_BlokWjazdowy1.Checked = blok.BlokWjazdowy(WelraTix.Block.BlockEnds.LeftBottomEnd)
                ' The exit settings are crossed: column 0 shows end LeftBottomEnd and column 1
                ' shows end RightTopEnd. The same holds for WymaganaRezerwacjaWyjazdu and PokazWMenu. The save
                ' handlers below use the same crossing, and load and save must stay paired.
                CheckBox_BlokWyjazdowy0.Checked = blok.BlokWyjazdowy(WelraTix.Block.BlockEnds.LeftBottomEnd)
                CheckBox_BlokWyjazdowy1.Checked = blok.BlokWyjazdowy(WelraTix.Block.BlockEnds.RightTopEnd)
                CheckBox_MoznaZmieniacKierunek0.Checked = blok.MoznaZmieniacKierunek(WelraTix.Block.BlockEnds.RightTopEnd)
                CheckBox_MoznaZmieniacKierunek1.Checked = blok.MoznaZmieniacKierunek(WelraTix.Block.BlockEnds.LeftBottomEnd)
                CheckBox_NieZatrzymujSie0.Checked = blok.NieZatrzymujSie(WelraTix.Block.BlockEnds.RightTopEnd)
                CheckBox_NieZatrzymujSie1.Checked = blok.NieZatrzymujSie(WelraTix.Block.BlockEnds.LeftBottomEnd)
                TextBox_CzasCzekania_Min0.Value = blok.CzasCzekania_Min(WelraTix.Block.BlockEnds.RightTopEnd)
                TextBox_CzasCzekania_Min1.Value = blok.CzasCzekania_Min(WelraTix.Block.BlockEnds.LeftBottomEnd)
                TextBox_CzasCzekania_Max0.Value = blok.CzasCzekania_Max(WelraTix.Block.BlockEnds.RightTopEnd)
                TextBox_CzasCzekania_Max1.Value = blok.CzasCzekania_Max(WelraTix.Block.BlockEnds.LeftBottomEnd)
                CheckBox_WymaganaRezerwacjaWyjazdu0.Checked = blok.WymaganaRezerwacjaWyjazdu(WelraTix.Block.BlockEnds.LeftBottomEnd)
                CheckBox_WymaganaRezerwacjaWyjazdu1.Checked = blok.WymaganaRezerwacjaWyjazdu(WelraTix.Block.BlockEnds.RightTopEnd)
                CheckBox_PokazWMenu0.Checked = blok.PokazWMenu(WelraTix.Block.BlockEnds.LeftBottomEnd)
                CheckBox_PokazWMenu1.Checked = blok.PokazWMenu(WelraTix.Block.BlockEnds.RightTopEnd)

                ' Setting NieZatrzymujSie0 above may already have cleared this box through its
                ' handler, and that handler also writes False back to the block before it is read
                ' here.
                CheckBox_ProbujBezZatrzymania0.Checked = blok.ProbujBezZatrzymania(Block.BlockEnds.RightTopEnd)
                CheckBox_ProbujBezZatrzymania1.Checked = blok.ProbujBezZatrzymania(Block.BlockEnds.LeftBottomEnd)

                ' The NumericUpDown limits apply: a stored percentage outside the control's
                ' Minimum and Maximum throws, and the catch below reports it.
                ProbujPrawdopod0_NumericUpDown.Value = blok.ProbujBezZatrzymania_PrawdProc(Block.BlockEnds.RightTopEnd)
                ProbujPrawdopod1_NumericUpDown.Value = blok.ProbujBezZatrzymania_PrawdProc(Block.BlockEnds.LeftBottomEnd)

                ExclusiveToAutoRun_CheckBox.Checked = blok.ExclusiveToAutoRun
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each per-end handler follows one pattern: read the selected block, do nothing without one,
    ''' write the control's value to one end, and report any exception in a message box.
    ''' </summary>
    Private Sub CheckBox_BlokWjazdowy0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_BlokWjazdowy0.CheckedChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.BlokWjazdowy(Block.BlockEnds.RightTopEnd) = CheckBox_BlokWjazdowy0.Checked
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub CheckBox_BlokWjazdowy1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_BlokWjazdowy1.CheckedChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.BlokWjazdowy(Block.BlockEnds.LeftBottomEnd) = CheckBox_BlokWjazdowy1.Checked
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Exit columns are crossed the same way as in the loader: column 0 writes LeftBottomEnd.
    ''' </summary>
    Private Sub CheckBox_BlokWyjazdowy0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_BlokWyjazdowy0.CheckedChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.BlokWyjazdowy(Block.BlockEnds.LeftBottomEnd) = CheckBox_BlokWyjazdowy0.Checked
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Column 1 writes RightTopEnd, pairing with the loader's line for CheckBox_BlokWyjazdowy1.
    ''' </summary>
    Private Sub CheckBox_BlokWyjazdowy1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_BlokWyjazdowy1.CheckedChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.BlokWyjazdowy(Block.BlockEnds.RightTopEnd) = CheckBox_BlokWyjazdowy1.Checked
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub CheckBox_MoznaZmieniacKierunek0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_MoznaZmieniacKierunek0.CheckedChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.MoznaZmieniacKierunek(Block.BlockEnds.RightTopEnd) = CheckBox_MoznaZmieniacKierunek0.Checked
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub CheckBox_MoznaZmieniacKierunek1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_MoznaZmieniacKierunek1.CheckedChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.MoznaZmieniacKierunek(Block.BlockEnds.LeftBottomEnd) = CheckBox_MoznaZmieniacKierunek1.Checked
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Not stopping and trying without a stop exclude each other per end. Checking this box clears
    ''' the other one, and that box's own handler then writes False for it to the block.
    ''' </summary>
    Private Sub CheckBox_NieZatrzymujSie0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_NieZatrzymujSie0.CheckedChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.NieZatrzymujSie(Block.BlockEnds.RightTopEnd) = CheckBox_NieZatrzymujSie0.Checked
                ' Only checking clears the partner; unchecking leaves it as it is, so both may end
                ' up False but never both True through these handlers.
                If CheckBox_NieZatrzymujSie0.Checked = True Then CheckBox_ProbujBezZatrzymania0.Checked = False
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub CheckBox_NieZatrzymujSie1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_NieZatrzymujSie1.CheckedChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.NieZatrzymujSie(Block.BlockEnds.LeftBottomEnd) = CheckBox_NieZatrzymujSie1.Checked
                If CheckBox_NieZatrzymujSie1.Checked = True Then CheckBox_ProbujBezZatrzymania1.Checked = False
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The reverse half of the exclusion with NieZatrzymujSie0, kept on the same end, RightTopEnd.
    ''' </summary>
    Private Sub CheckBox_ProbujBezZatrzymania0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_ProbujBezZatrzymania0.CheckedChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.ProbujBezZatrzymania(Block.BlockEnds.RightTopEnd) = CheckBox_ProbujBezZatrzymania0.Checked
                If CheckBox_ProbujBezZatrzymania0.Checked = True Then CheckBox_NieZatrzymujSie0.Checked = False
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same exclusion for end LeftBottomEnd, paired with CheckBox_NieZatrzymujSie1.
    ''' </summary>
    Private Sub CheckBox_ProbujBezZatrzymania1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_ProbujBezZatrzymania1.CheckedChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.ProbujBezZatrzymania(Block.BlockEnds.LeftBottomEnd) = CheckBox_ProbujBezZatrzymania1.Checked
                If CheckBox_ProbujBezZatrzymania1.Checked = True Then CheckBox_NieZatrzymujSie1.Checked = False
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Crossed like the exit checkboxes: column 0 writes LeftBottomEnd.
    ''' </summary>
    Private Sub CheckBox_WymaganaRezerwacjaWyjazdu0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_WymaganaRezerwacjaWyjazdu0.CheckedChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.WymaganaRezerwacjaWyjazdu(Block.BlockEnds.LeftBottomEnd) = CheckBox_WymaganaRezerwacjaWyjazdu0.Checked
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub CheckBox_WymaganaRezerwacjaWyjazdu1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_WymaganaRezerwacjaWyjazdu1.CheckedChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.WymaganaRezerwacjaWyjazdu(Block.BlockEnds.RightTopEnd) = CheckBox_WymaganaRezerwacjaWyjazdu1.Checked
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Empty text is ignored so the user can clear the box while typing. Non-numeric text is
    ''' replaced by the stored value, which raises this handler again and writes that same value
    ''' back. Numeric text goes through CInt, so "12" stores 12, "2.5" rounds to even and stores 2,
    ''' and a value beyond Integer range overflows, which the catch shows as a message.
    ''' </summary>
    Private Sub TextBox_CzasCzekania_Max0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_CzasCzekania_Max0.TextChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                If TextBox_CzasCzekania_Max0.Text.Length > 0 Then
                    If IsNumeric(TextBox_CzasCzekania_Max0.Text) = False Then
                        TextBox_CzasCzekania_Max0.Text = CStr(blok.CzasCzekania_Max(Block.BlockEnds.RightTopEnd))
                    Else
                        blok.CzasCzekania_Max(Block.BlockEnds.RightTopEnd) = CInt(TextBox_CzasCzekania_Max0.Text)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same validation as the Max0 box, applied to end LeftBottomEnd.
    ''' </summary>
    Private Sub TextBox_CzasCzekania_Max1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_CzasCzekania_Max1.TextChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                If TextBox_CzasCzekania_Max1.Text.Length > 0 Then
                    If IsNumeric(TextBox_CzasCzekania_Max1.Text) = False Then
                        TextBox_CzasCzekania_Max1.Text = CStr(blok.CzasCzekania_Max(Block.BlockEnds.LeftBottomEnd))
                    Else
                        blok.CzasCzekania_Max(Block.BlockEnds.LeftBottomEnd) = CInt(TextBox_CzasCzekania_Max1.Text)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Convert.ToInt32 rounds the decimal value to even, so 50.5 stores 50 and 51.5 stores 52.
    ''' </summary>
    Private Sub ProbujPrawdopod0_NumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProbujPrawdopod0_NumericUpDown.ValueChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.ProbujBezZatrzymania_PrawdProc(Block.BlockEnds.RightTopEnd) = Convert.ToInt32(ProbujPrawdopod0_NumericUpDown.Value)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same conversion for end LeftBottomEnd.
    ''' </summary>
    Private Sub ProbujPrawdopod1_NumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProbujPrawdopod1_NumericUpDown.ValueChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.ProbujBezZatrzymania_PrawdProc(Block.BlockEnds.LeftBottomEnd) = Convert.ToInt32(ProbujPrawdopod1_NumericUpDown.Value)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same empty, non-numeric and numeric handling as the maximum boxes, for the minimum wait at
    ''' end RightTopEnd.
    ''' </summary>
    Private Sub TextBox_CzasCzekania_Min0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_CzasCzekania_Min0.TextChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                If TextBox_CzasCzekania_Min0.Text.Length > 0 Then
                    If IsNumeric(TextBox_CzasCzekania_Min0.Text) = False Then
                        TextBox_CzasCzekania_Min0.Text = CStr(blok.CzasCzekania_Min(Block.BlockEnds.RightTopEnd))
                    Else
                        blok.CzasCzekania_Min(Block.BlockEnds.RightTopEnd) = CInt(TextBox_CzasCzekania_Min0.Text)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Minimum wait for end LeftBottomEnd, with the same text validation.
    ''' </summary>
    Private Sub TextBox_CzasCzekania_Min1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_CzasCzekania_Min1.TextChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                If TextBox_CzasCzekania_Min1.Text.Length > 0 Then
                    If IsNumeric(TextBox_CzasCzekania_Min1.Text) = False Then
                        TextBox_CzasCzekania_Min1.Text = CStr(blok.CzasCzekania_Min(Block.BlockEnds.LeftBottomEnd))
                    Else
                        blok.CzasCzekania_Min(Block.BlockEnds.LeftBottomEnd) = CInt(TextBox_CzasCzekania_Min1.Text)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Crossed like the exit checkboxes: column 0 writes LeftBottomEnd, pairing with the loader.
    ''' </summary>
    Private Sub CheckBox_PokazWMenu0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_PokazWMenu0.CheckedChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.PokazWMenu(Block.BlockEnds.LeftBottomEnd) = CheckBox_PokazWMenu0.Checked
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub CheckBox_PokazWMenu1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_PokazWMenu1.CheckedChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.PokazWMenu(Block.BlockEnds.RightTopEnd) = CheckBox_PokazWMenu1.Checked
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' A single flag for the whole block, not per end.
    ''' </summary>
    Private Sub ExclusiveToAutoRun_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExclusiveToAutoRun_CheckBox.CheckedChanged
        Try
            Dim blok As WelraTix.AutoRun_Block = DirectCast(ListBox_Bloki.SelectedItem, WelraTix.AutoRun_Block)
            If blok Is Nothing = False Then
                blok.ExclusiveToAutoRun = ExclusiveToAutoRun_CheckBox.Checked
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Selecting a row moves the combo box, and so the shared currency manager and every bound
    ''' control, to that row's run.
    ''' </summary>
    Private Sub ListView_AutoPrzejazdy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView_AutoPrzejazdy.SelectedIndexChanged
        Try
            If ListView_AutoPrzejazdy.SelectedItems.Count > 0 Then
                Dim przejazd_gui As lv_Przejazdy = DirectCast(ListView_AutoPrzejazdy.SelectedItems(0), lv_Przejazdy)
                ComboBox_AutoPrzejazdy.SelectedItem = przejazd_gui.AutoPrzejazd
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the run one place earlier in Engine.AutoRuns; the first run, or one not found, stays
    ''' put. For example at index 2 it is removed and reinserted at 1, the list view is rebuilt in
    ''' the new order, and row 1 is selected again.
    ''' </summary>
    Private Sub MoveUp_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveUp_Button.Click
        Try
            If ListView_AutoPrzejazdy.SelectedItems.Count > 0 Then
                Dim przejazd_gui As lv_Przejazdy = DirectCast(ListView_AutoPrzejazdy.SelectedItems(0), lv_Przejazdy)

                Dim index As Integer = Engine.AutoRuns.IndexOf(przejazd_gui.AutoPrzejazd)
                If index > 0 Then
                    Engine.AutoRuns.Remove(przejazd_gui.AutoPrzejazd)
                    Engine.AutoRuns.Insert(index - 1, przejazd_gui.AutoPrzejazd)
                    ' A full rebuild is needed because synchronisation alone would keep the old
                    ' row order.
                    TotalRefresh()

                    ListView_AutoPrzejazdy.Items(index - 1).Selected = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Moves the run one place later; the last run stays put. For example with 4 runs a run at
    ''' index 1 is reinserted at 2 and row 2 is reselected.
    ''' </summary>
    Private Sub MoveDown_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveDown_Button.Click
        Try
            If ListView_AutoPrzejazdy.SelectedItems.Count > 0 Then
                Dim przejazd_gui As lv_Przejazdy = DirectCast(ListView_AutoPrzejazdy.SelectedItems(0), lv_Przejazdy)

                Dim index As Integer = Engine.AutoRuns.IndexOf(przejazd_gui.AutoPrzejazd)
                If index < (Engine.AutoRuns.Count - 1) Then
                    Engine.AutoRuns.Remove(przejazd_gui.AutoPrzejazd)
                    Engine.AutoRuns.Insert(index + 1, przejazd_gui.AutoPrzejazd)
                    TotalRefresh()

                    ListView_AutoPrzejazdy.Items(index + 1).Selected = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Starts all runs through the engine; any exception it throws is shown rather than propagated.
    ''' </summary>
    Private Sub RunAll_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunAll_Button.Click
        Try
            Engine.AutoRun_StartAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub StopAll_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopAll_Button.Click
        Try
            Engine.AutoRun_StopAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' List view row tied to one run by reference. OK is the mark used by
    ''' ListViewPrzejazdy_Synchronizuj to decide which rows survive a sync.
    ''' </summary>
    Private Class lv_Przejazdy
        Inherits ListViewItem

        Public AutoPrzejazd As AutoRun
        Public OK As Boolean
        Public Sub New(ByVal AutoPrzejazd As AutoRun)
            MyBase.New(AutoPrzejazd.ToString)
            Me.AutoPrzejazd = AutoPrzejazd
        End Sub

        ''' <summary>
        ''' Columns are name, running, one-off, last time active and remarks. The item text counts
        ''' as subitem 0, so the first call appends subitems 1 to 4 and later calls only overwrite
        ''' their text.
        ''' </summary>
        Public Sub Update()
            Me.Text = AutoPrzejazd.ToString

            ' IIf evaluates both branches, which is harmless here because both are plain strings;
            ' a false flag gives an empty cell.
            Dim a As String = CStr(IIf(AutoPrzejazd.isRunning, My.Resources.Form_AutoPrzejazd_Yes, ""))
            If Me.SubItems.Count <= 1 Then Me.SubItems.Add(a) Else Me.SubItems(1).Text = a

            a = CStr(IIf(AutoPrzejazd.Jednorazowy, My.Resources.Form_AutoPrzejazd_Yes, ""))
            If Me.SubItems.Count <= 2 Then Me.SubItems.Add(a) Else Me.SubItems(2).Text = a

            ' Zero ticks is DateTime's default value and is shown as an empty cell rather than
            ' midnight of the first day.
            If AutoPrzejazd.Dzialam_OstatniRaz.Ticks = 0 Then
                a = ""
            Else
                a = AutoPrzejazd.Dzialam_OstatniRaz.ToLongTimeString()
            End If
            If Me.SubItems.Count <= 3 Then Me.SubItems.Add(a) Else Me.SubItems(3).Text = a

            a = AutoPrzejazd.Uwagi
            If Me.SubItems.Count <= 4 Then Me.SubItems.Add(a) Else Me.SubItems(4).Text = a
        End Sub
    End Class
End Class
