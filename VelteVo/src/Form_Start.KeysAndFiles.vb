' Routes the main form's keyboard input, runs the project lifecycle (new, open from file, open
' from a remote server, save), keeps a periodic state snapshot, chooses the UI language and
' maintains the recent-files menu. Key events from the form overrides and from ProcessDialogKey
' all end in OnKeyDown_Wykonaj, which tries, in order, global shortcuts, the active board control,
' the locomotive control, autoruns, timetables and F1. New, open and remote open first pass
' through ZapiszJezeliTrzeba so unsaved edits can be saved, then replace Engine, set m_NazwaPliku
' and refresh the caption and menus. SaveState and LoadState derive the ".stan" snapshot path from
' m_NazwaPliku, so that field must be set before they run. Per-user registry values keep the last
' board, the last remote server, the language and up to nine recent files.
Imports System.Globalization
Imports System.IO
Imports WelraTix
Imports SolvaVan
Imports CydaRio
Imports Microsoft.Win32
Imports VelteVo.My.Resources

Partial Public Class Form_Start
    Inherits System.Windows.Forms.Form
    Implements ILog

#Region "Shell"

    ''' <summary>
    ''' Keeps one progress line at the end of the log. The first call starts a new timestamped line
    ''' and remembers where its text begins; later calls cut the log back to that point and append
    ''' the new text. The flag is never cleared here, so each later call rewrites the same line.
    ''' </summary>
    Public Sub Log_SendProgress(Message As String, Percentage As Integer)
        Try
            Dim sb As New Text.StringBuilder()
            'jeżeli to 1szy krok to spróbuj utworzyc ostatnia pozycje, potem tylko jĄ zastepuj
            If Not m_Log_InProgress Then 'ZAWSZE DLA EngineState.Ready
                If Log_TextBox.TextLength > 0 Then sb.Append(vbCrLf)
                sb.Append(DateTime.Now.ToString)
                sb.Append(": ")
                ' The offset is taken after the timestamp prefix is counted but before the message
                ' is added. Example: a log of 100 characters plus a 2-character line break and a
                ' 21-character "timestamp: " prefix gives 123, so later calls keep the prefix and
                ' replace only the message and percentage.
                m_Log_LastLineStart = Log_TextBox.TextLength + sb.Length
                m_Log_InProgress = True
            Else
                ' Resetting Text drops everything after the saved offset, which is the previous
                ' message and percentage.
                Log_TextBox.Text = Log_TextBox.Text.Substring(0, m_Log_LastLineStart)
            End If
            ' With no message the line shows only the percentage, for example "45%".
            If Message IsNot Nothing Then
                sb.Append(Message)
                sb.Append(": ")
            End If
            sb.Append(Percentage)
            sb.Append("%")
            Log_TextBox.AppendText(sb.ToString())
        Catch ex2 As Exception
            MessageBox.Show(Me, ex2.Message, "Log")
        End Try
    End Sub

    'Podstawowy handler dla Key Press wykorzystujacy CZESC1
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' The shared routine runs first, and the base handler (and so any KeyDown subscribers)
        ' runs only when no shortcut claimed the key.
        OnKeyDown_Wykonaj(e)
        If Not e.Handled Then MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        OnKeyUp_Wykonaj(e)
        If Not e.Handled Then MyBase.OnKeyUp(e)
    End Sub
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        OnKeyPress_Wykonaj(e)
        If Not e.Handled Then MyBase.OnKeyPress(e)
    End Sub


    'CZESC1 z ProcessDialogKey
    'patrz Help 'ProcessDialogKey Method'
    'albo link http://msdn.microsoft.com/en-us/library/system.windows.forms.control.processdialogkey(d=printer,v=vs.80).aspx
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Runs the same shortcut routine during dialog-key preprocessing, so keys such as Esc or
        ' arrows reach the shortcuts before a focused child control can use them; returning True
        ' ends further processing of the key.
        If ProcessDialogKey_Wykonaj(keyData) Then Return True
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    'Klawisze dla Engine i dla aktywnego OknoPlansza
    Friend Sub OnKeyDown_Wykonaj(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' The steps below are not exclusive: the board control, autoruns and timetables are still
        ' offered the key after an earlier step has set Handled, and only the locomotive step is
        ' skipped then.
        Try
            If Engine Is Nothing Then Exit Sub

            '---------------------------------------------------------------------------------------
            'Handling Keys to move between Railway Boards
            'ALT + 1..0
            If e.Alt And Not e.Control And Not e.Shift AndAlso (e.KeyCode >= System.Windows.Forms.Keys.D0 And e.KeyCode <= System.Windows.Forms.Keys.D9) Then
                ' Maps the digit keys to tab indexes: D1 gives 0 and D9 gives 8, while D0 gives 9
                ' so Alt+0 selects the tenth tab. Example: Alt+3 gives D3 - D1 = 2, the third tab.
                ' An index past the last tab changes nothing, but the key is still marked handled.
                Dim i As Integer
                If e.KeyCode = System.Windows.Forms.Keys.D0 Then
                    i = 9
                Else
                    i = e.KeyCode - System.Windows.Forms.Keys.D1
                End If
                If i < TabControl.TabPages.Count Then TabControl.SelectedIndex = i
                e.Handled = True
            End If

            'Stops all trains and autoruns
            If e.KeyCode = System.Windows.Forms.Keys.Escape Then
                If e.Shift Then
                    Engine.AutoRun_StopAll()
                    Engine.TimeTables.DoPAUSEAll(False)
                Else
                    ' Plain Esc sets the emergency stop of all trains. Shift+Esc instead stops all
                    ' automatic runs and pauses all timetables.
                    Engine.PowerStatus_Set(DccEngine.PowerStatuses.Status_1EmergencyStop, Nothing)
                End If
                e.Handled = True
            ElseIf e.KeyCode = System.Windows.Forms.Keys.F12 Then
                ' F12 sets the power status back to the normal state, which is how the stop set by
                ' plain Esc is released from the keyboard.
                Engine.PowerStatus_Set(DccEngine.PowerStatuses.Status_0Normalny, Nothing)
                e.Handled = True
            End If
            '---------------------------------------------------------------------------------------
            ' API for Plansza Control
            Dim plansza = WezPlanszaCtrl()
            ' The board control gets the key even when a global shortcut above already handled it,
            ' and it can set Handled itself to keep the locomotive control from seeing it.
            If plansza IsNot Nothing Then plansza.OnKeyDown_Wykonaj(e)
            '---------------------------------------------------------------------------------------

            '---------------------------------------------------------------------------------------
            'shortcuts for Locomotives
            If Not e.Handled Then LokomotywyCtrl.OnKeyDown_Wykonaj(e)
            '---------------------------------------------------------------------------------------

            '---------------------------------------------------------------------------------------
            'shortcuts to control AutoRuns
            For Each autorun As AutoRun In Engine.AutoRuns
                ' Key and modifiers must both match exactly, so a shortcut stored as F5 with no
                ' modifiers does not fire on Ctrl+F5. A running autorun reacts only to its stop
                ' key and an idle one only to its start key, so if both keys are the same, that
                ' key toggles the autorun.
                If autorun.isRunning Then
                    'stop
                    If (autorun.Stop_Key = e.KeyCode And autorun.Stop_Modifiers = e.Modifiers) Then
                        autorun.CANCEL(Nothing)
                        e.Handled = True
                    End If
                Else
                    If autorun.Start_Key = e.KeyCode And autorun.Start_Modifiers = e.Modifiers Then
                        autorun.START(Nothing, Nothing)
                        e.Handled = True
                    End If
                End If
            Next
            '---------------------------------------------------------------------------------------

            '---------------------------------------------------------------------------------------
            'shortcuts to Start/Stop TimeTables
            For Each tt In Engine.TimeTables
                ' Every status other than Stopped is treated as running here, so the stop key
                ' applies to it.
                If tt.Status = TimeTable.Statuses.Stopped Then
                    'Start
                    If tt.Start_Key = e.KeyCode And tt.Start_Modifiers = e.Modifiers Then
                        tt.DoSTART(False)
                        e.Handled = True
                    End If
                Else
                    'Stop
                    If tt.Stop_Key = e.KeyCode And tt.Stop_Modifiers = e.Modifiers Then
                        tt.DoSTOP()
                        e.Handled = True
                    End If
                End If
            Next
            '---------------------------------------------------------------------------------------

            '---------------------------------------------------------------------------------------
            ' F1
            If e.KeyCode = Keys.F1 Then
                ' Returns at once after showing help, although the timetable loop above may
                ' already have used the same key.
                Help_Pokaz(ExportIds.HelpTopicIds.HELP__START_EN, ExportIds.HelpTopicIds.HELP__START)
                e.Handled = True
                Return
            End If
            '---------------------------------------------------------------------------------------

        Catch ex As Exception
            ' Any error is shown and the key is marked handled, so the base class does not act on
            ' a half-processed key.
            MessageBox.Show(Me, ex.Message)
            e.Handled = True
            Exit Sub
        End Try
    End Sub

    Friend Sub OnKeyUp_Wykonaj(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            ' Key release only matters to the locomotive control, and only if nothing else has
            ' handled it.
            If e.Handled Then Exit Sub
            LokomotywyCtrl.OnKeyUp_Wykonaj(e)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
            e.Handled = True
            Exit Sub
        End Try
    End Sub
    Friend Sub OnKeyPress_Wykonaj(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            Dim plansza = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                ' Character 27 is Escape. It first cancels an active cursor mode on the current
                ' board, and only when no mode is active does it reach the locomotive control.
                If e.KeyChar = ChrW(27) Then
                    If plansza.TrybKursora <> PlanszaCtrl.TrybyKursora.trybBrak Then
                        plansza.Tryb_Stop(PlanszaCtrl.TrybyKursora.trybBrak)
                        e.Handled = True
                    End If
                End If
            End If
            If e.Handled Then Exit Sub
            LokomotywyCtrl.OnKeyPress_Wykonaj(e)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
            e.Handled = True
            Exit Sub
        End Try
    End Sub

    Friend Function ProcessDialogKey_Wykonaj(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            ' Builds KeyEventArgs from the combined key and modifier value, so the handler sees
            ' the same Alt, Control and Shift flags as a real KeyDown.
            Dim ev = New KeyEventArgs(keyData)
            OnKeyDown_Wykonaj(ev)
            Return ev.Handled
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
            ' On an error the key is reported as consumed, so the base dialog-key handling is
            ' skipped.
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Does nothing when no engine exists; otherwise it throws for a remote engine, and callers
    ''' show the message.
    ''' </summary>
    Private Sub OperationNotForRemoteMode()
        If Engine Is Nothing Then Exit Sub
        If Engine.isRemoteMode Then Throw New ApplicationException("Operation doesn't work in RemoteMode!")
    End Sub

    Public Sub Wykonaj_Nowy()
        ' Cancelling the save prompt leaves the current project open.
        If Not ZapiszJezeliTrzeba() Then Exit Sub
        Engine = New DccEngine()

        ' An empty file name makes the next Save show the dialog and makes SaveState skip the
        ' snapshot.
        m_NazwaPliku = ""
        UpdateWindowCaptionAndMenu()
    End Sub
    ''' <summary>
    ''' Returns False only when the save dialog is cancelled. Errors from Engine.Save propagate to
    ''' the caller after the cursor is restored, and they leave the name and Dirty flag unchanged.
    ''' </summary>
    Public Function Wykonaj_Zapisz(ZapiszJako As Boolean) As Boolean
        OperationNotForRemoteMode()

        Dim NFile As String
        If Len(m_NazwaPliku) = 0 Or ZapiszJako Then
            Dim SaveFileDialog As New SaveFileDialog
            SaveFileDialog.Filter = Form_Start_Wykonaj_Zapisz_Filtr
            SaveFileDialog.AddExtension = True
            SaveFileDialog.CheckPathExists = True
            ' With AddExtension set, a name typed without an extension gets ".plansza" added.
            SaveFileDialog.DefaultExt = "plansza"
            SaveFileDialog.Title = Form_Start_Wykonaj_Zapisz_Title
            SaveFileDialog.DereferenceLinks = True

            If SaveFileDialog.ShowDialog() <> DialogResult.OK Then Return False

            NFile = SaveFileDialog.FileName
        Else
            NFile = m_NazwaPliku
        End If


        Try
            Cursor.Current = Cursors.WaitCursor
            m_Engine.Save(NFile)
            m_NazwaPliku = NFile
            Engine.Dirty = False
            UpdateWindowCaptionAndMenu()

            ' SaveState builds its path from m_NazwaPliku, so it must come after the name is
            ' updated; after Save As the snapshot is written next to the new file.
            SaveState()

            ' Remembers this file as the last opened board for the current user.
            Using reg = WezUserAppDataRegistry()
                reg.SetValue(REG_OSTATNIAPLANSZA, NFile)
            End Using
            MRU_Dodaj(NFile)

            Log_Send(Form_Start_Wykonaj_Zapisz_Wykonano & " " & NFile, ILog.MessageType.Information)

        Finally
            Cursor.Current = Cursors.Arrow
        End Try
        Return True
    End Function


    Public Sub Wykonaj_Otworz()
        Dim FileDialog As New OpenFileDialog
        FileDialog.Filter = Form_Start_Wykonaj_Otworz_Filtr
        FileDialog.CheckFileExists = True
        FileDialog.Title = Form_Start_Wykonaj_Otworz_Title
        FileDialog.DereferenceLinks = True
        ' The dialog starts in the user's Documents folder.
        FileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

        If FileDialog.ShowDialog() <> DialogResult.OK Then Return
        Wykonaj_Otworz(FileDialog.FileName)
    End Sub

    ''' <summary>
    ''' The new engine is loaded into a local first, so if Load throws, the current engine and file
    ''' name stay as they were and the registry and recent list are not touched.
    ''' </summary>
    Public Sub Wykonaj_Otworz(ByVal Plik As String)
        If Not ZapiszJezeliTrzeba() Then Exit Sub

        Cursor.Current = Cursors.WaitCursor
        Try
            Dim newengine = DccEngine.Load(Plik)
            Engine = newengine
            m_NazwaPliku = Plik
            UpdateWindowCaptionAndMenu()
        Finally
            Cursor.Current = Cursors.Arrow
        End Try
        Using reg = WezUserAppDataRegistry()
            reg.SetValue(REG_OSTATNIAPLANSZA, Plik)
        End Using
        MRU_Dodaj(Plik)

        'ASSERT: Engine ready to use and first "SaveState" occured.
        LoadState()

        ' The timer interval is in milliseconds, so SaveStateEverySec = 30 gives 30000. The tick
        ' handler reads the value again on every tick.
        m_WinTimer.Interval = Engine.Parameters.SaveStateEverySec * 1000
        m_WinTimer.Start()

        ' A board with no DCC systems opens in edit mode. Otherwise it opens in run mode and
        ' connects either automatically or after the user agrees.
        If Engine.Systemy.Count = 0 Then
            Engine.EditMode = True
        Else
            Engine.EditMode = False

            Dim DoConnectToDCCSystems = False
            If Engine.Parameters.ConnectToDCCSystemsWithoutAsking Then
                DoConnectToDCCSystems = True
            Else
                Dim Resp = MessageBox.Show(Me, Form_Start_ConnectDCC_UI, "", MessageBoxButtons.YesNo)
                If Resp = Windows.Forms.DialogResult.Yes Then DoConnectToDCCSystems = True
            End If

            If DoConnectToDCCSystems Then
                Try
                    ' Connection runs only when compiling all events succeeds. A failure is shown
                    ' but does not undo the open, and the SRCP server autostart below still runs.
                    If Helpers.compileAll(Engine, Me) Then
                        Engine.ConnectToDCCSystems()
                    End If
                Catch ex As Exception
                    MessageBox.Show(Me, ex.Message)
                End Try
            End If
        End If
        '------------------------------------------------------------

        If Engine.Parameters.SRCPServerAutostart Then Engine.SRCPServer.StartServer()
    End Sub

    Private Sub Wykonaj_OtworzRemote()
        ' Fills in the last server address from the registry and stores the address only when the
        ' dialog is confirmed.
        Using form = New Form_Start_OpenRemote()
            Using reg = WezUserAppDataRegistry()
                form.ServerAddress_TextBox.Text = CStr(reg.GetValue(REG_LASTREMOTESERVER))
            End Using

            If form.ShowDialog() <> DialogResult.OK Then Exit Sub
            Using reg = WezUserAppDataRegistry()
                reg.SetValue(REG_LASTREMOTESERVER, form.ServerAddress_TextBox.Text)
            End Using

            Wykonaj_OtworzRemote(form.ServerAddress_TextBox.Text)
        End Using
    End Sub
    ''' <summary>
    ''' Builds an engine around an SRCP client. m_NazwaPliku then holds the server address, so the
    ''' caption shows it (passed through GetFileNameWithoutExtension), and SaveState skips it
    ''' because the engine is remote.
    ''' </summary>
    Private Sub Wykonaj_OtworzRemote(ByVal ServerAddress As String)
        If Not ZapiszJezeliTrzeba() Then Exit Sub

        Cursor.Current = Cursors.WaitCursor
        Try
            Dim newRemoteClient As IRemoteClient = New SRCP_RemoteClient(ServerAddress)
            Dim newengine = DccEngine.RemoteClient_START(newRemoteClient)
            Engine = newengine
            m_NazwaPliku = ServerAddress
            UpdateWindowCaptionAndMenu()
        Finally
            Cursor.Current = Cursors.Arrow
        End Try

        ' A remote engine never opens in edit mode. No snapshot timer, recent-file entry or DCC
        ' connection step is run for it.
        Engine.EditMode = False
    End Sub

    ''' <summary>
    ''' Jeżeli Engine jest wlaczony w trybie edycji, a Engine ma iena stan "brudny" to pyta i ewentualnie zapisuje.
    ''' </summary>
    ''' <returns>Jezeli proces "Zapisz" wykonał się prawidłowo. To jezeli uzytkownik zrezygnował z prawidłowego zapisania to false</returns>
    ''' <remarks></remarks>
    Public Function ZapiszJezeliTrzeba() As Boolean
        ' Every board's cursor mode is stopped first, even when no save is needed.
        Plansze_Tryb_Stop()
        'checking current state
        If Engine IsNot Nothing Then
            If Not Engine.isRemoteMode Then
                If Engine.Dirty Then
                    ' Yes saves and continues only if the save finished; No skips the design save
                    ' but still writes the state snapshot; Cancel or closing the box returns
                    ' False, and callers then abort.
                    Select Case MessageBox.Show(Me, Form_Start_Wykonaj_Zapisz_UI, "", MessageBoxButtons.YesNoCancel)
                        Case DialogResult.Yes
                            'Zapisz
                            If Not Wykonaj_Zapisz(False) Then Return False
                        Case DialogResult.No
                            SaveState()
                        Case Else
                            Return False
                    End Select
                Else
                    ' A clean local project still gets a final snapshot before it is replaced.
                    ' Remote engines and a missing engine return True without any prompt.
                    SaveState()
                End If
            End If
        End If
        Return True
    End Function

    Private Sub UpdateWindowCaptionAndMenu()
        'Update Window Caption
        Dim S = Me.Text

        ' Cuts the title before the first hyphen, dropping the space in front of it, then rebuilds
        ' it. Example: "Title - yard (123)" has "-" at index 6, Substring(0, 5) gives "Title", and
        ' a new " - name" suffix follows.
        Dim i = S.IndexOf("-")
        If i >= 0 Then
            S = S.Substring(0, i - 1)
        End If
        S &= " - "
        If Len(m_NazwaPliku) > 0 Then S &= System.IO.Path.GetFileNameWithoutExtension(m_NazwaPliku)

        Dim info = BobEngine.Instance().WezInfo()

        ' The suffix is the licence number in brackets, or the localized demo text when no licence
        ' is present.
        If info.JestLicencja Then
            S &= " (" & info.NrLicencji & ")"
        Else
            S &= " " & Form_Start_Demo
        End If

        Me.Text = S

        'update menu's

        Dim allowed As Boolean = (Engine Is Nothing) OrElse Not Engine.isRemoteMode
        ' allowed is True with no engine or a local engine, so every item below is hidden only in
        ' remote mode.
        FileMenuLine1.Visible = allowed
        SaveToolStripMenuItem.Visible = allowed
        SaveAsToolStripMenuItem.Visible = allowed
        ImportFromXMLToolStripMenuItem.Visible = allowed
        XMLImport_EnginesToolStripMenuItem1.Visible = allowed
        ViewMenuLine3.Visible = allowed
        TrybProjektowaniaToolStripMenuItem.Visible = allowed
        LokomotywyToolStripMenuItem.Visible = allowed
        PolaczZSystemamiDCCToolStripMenuItem.Visible = allowed
        OdlaczOdSystemowDCCToolStripMenuItem.Visible = allowed
        DCCSystemsMenuLine1.Visible = allowed
        SwitchOnAllLightOnSignalsToolStripMenuItem.Visible = allowed
        SynchronizujUstawieniaSemaforowToolStripMenuItem.Visible = allowed
        SynchronizujUstawieniaZwrotnicToolStripMenuItem.Visible = allowed
        DCCSystemsMenuLine2.Visible = allowed
        ToolsMenuLine1.Visible = allowed
        SRCPServerStartToolStripMenuItem.Visible = allowed
        SRCPServerStopToolStripMenuItem.Visible = allowed
        SRCPSeverLogFromCommunikationToolStripMenuItem.Visible = allowed
        ToolsMenuLine2.Visible = allowed
        PodgladKomunikacjiZDCCToolStripMenuItem.Visible = allowed
        ToolsMenuLine3.Visible = allowed
        CompileAllEventsToolStripMenuItem.Visible = allowed

        SaveToolStripButton.Visible = allowed
        ToolStripButton_TrybEdycji.Visible = allowed

        ListOfEnginesToolStripMenuItem.Visible = allowed
        LocContextMenuLine1.Visible = allowed
    End Sub


    Public Function WezPlanszaCtrl() As PlanszaCtrl
        '!! to jest Plansza - bo nazwa _Plansza byla już na szczególnym zastosowaniu.
        If TabControl Is Nothing Then Return Nothing
        ' Every tab page is expected to hold a PlanszaCtrl as its first control; DirectCast throws
        ' if it does not. Nothing is returned when there are no tabs or none is selected.
        If TabControl.TabPages.Count = 0 Then Return Nothing
        Dim page = TabControl.SelectedTab
        If page Is Nothing Then Return Nothing
        Return DirectCast(page.Controls(0), PlanszaCtrl)
    End Function

    Public Sub Plansze_Tryb_Stop()
        For Each Page In TabControl.TabPages
            ' Uses the same rule for all pages: the first control of each page is cast to
            ' PlanszaCtrl.
            DirectCast(DirectCast(Page, TabPage).Controls(0), PlanszaCtrl).Tryb_Stop(PlanszaCtrl.TrybyKursora.trybBrak)
        Next
    End Sub

    ''' <summary>
    ''' Opens the per-user key, creating it if needed, from the application's company and product
    ''' names; for company "A" and product "B" the path is "Software\A\B". Callers own the returned
    ''' key and must close or dispose it.
    ''' </summary>
    Public Shared Function WezUserAppDataRegistry() As RegistryKey
        Dim RegistrySubKey = "Software\{0}\{1}"
        Return Registry.CurrentUser.CreateSubKey(String.Format(RegistrySubKey, Application.CompanyName, Application.ProductName))
    End Function

#End Region

#Region "1. SaveState"

    Private Sub m_WinTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_WinTimer.Tick
        Try
            ' The timer stops while saving, so a slow write cannot overlap the next tick. If
            ' SaveState throws, the error is logged and the timer stays stopped because Start is
            ' never reached.
            m_WinTimer.Stop()
            SaveState()
            m_WinTimer.Interval = Engine.Parameters.SaveStateEverySec * 1000
            m_WinTimer.Start()
        Catch ex As Exception
            Log_Send(ex.Message, ILog.MessageType.ErrorCritical)
        End Try
    End Sub

    Private Sub SaveState()
        If Engine Is Nothing Then Exit Sub
        If Engine.isRemoteMode Then Exit Sub

        ' Nothing is written until the project has a file name.
        If String.IsNullOrEmpty(m_NazwaPliku) Then Exit Sub 'project not saved

        ' The snapshot sits next to the project with the ".stan" extension: "boards\yard.plansza"
        ' gives "boards\yard.stan".
        Dim FileMainState = Path.Combine(Path.GetDirectoryName(m_NazwaPliku), Path.GetFileNameWithoutExtension(m_NazwaPliku) & ".stan")

        Dim FileTemp = FileMainState & ".tmp"
        ' Writes to "yard.stan.tmp" first, so a failed write leaves the previous ".stan" file
        ' unchanged.
        Engine.SaveToXML_State(FileTemp)
        If File.Exists(FileMainState) Then
            ' Moving a file onto an existing name throws, so the old backup is deleted before the
            ' current snapshot becomes "yard.stan.bak"; File.Delete does not fail when there is no
            ' backup yet.
            File.Delete(FileMainState & ".bak")
            File.Move(FileMainState, FileMainState & ".bak")
        End If
        ' The temporary file takes the main name only after the old one has moved aside.
        File.Move(FileTemp, FileMainState)
    End Sub

    Private Sub LoadState()
        ' Throws for a remote engine. A missing snapshot is skipped, and a snapshot that fails to
        ' load is reported without stopping the open.
        OperationNotForRemoteMode()

        If String.IsNullOrEmpty(m_NazwaPliku) Then Exit Sub 'project not saved

        Dim FileState = Path.Combine(Path.GetDirectoryName(m_NazwaPliku), Path.GetFileNameWithoutExtension(m_NazwaPliku) & ".stan")
        If File.Exists(FileState) Then
            Try
                Engine.LoadFromXML_State(FileState)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub
#End Region


#Region "Language"
    ''' <summary>
    ''' Shared flag so the UI culture is set at most once per process.
    ''' </summary>
    Private Shared Lang_Inited As Boolean
    Public Shared Sub Lang_Init()
        If Lang_Inited Then Exit Sub
        Lang_Inited = True

        Try
            Dim LangName As String
            Using reg = WezUserAppDataRegistry()
                ' An empty or missing "Language" value keeps the system culture. An invalid
                ' culture name makes ChangeUICulture throw, and that error is shown.
                LangName = CStr(reg.GetValue("Language", ""))
            End Using
            If LangName.Length > 0 Then
                My.Application.ChangeUICulture(LangName)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Zwraca listę obsługiwanych języków.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function Lang_GetList() As List(Of Lang_Info)
        ' Starts with the default entry (empty symbol) and English, then adds one entry for each
        ' subfolder of the program directory that holds a satellite resource assembly named after
        ' this assembly. The folder name is the culture symbol.
        Dim list As New List(Of Lang_Info)
        list.Add(New Lang_Info("", Form_Parametry_LangDefault))
        list.Add(New Lang_Info("en", "English"))

        Try

            Dim folders = Directory.GetDirectories(My.Application.Info.DirectoryPath)
            For Each folder In folders
                If Not File.Exists(Path.Combine(folder, My.Application.Info.AssemblyName & ".resources.dll")) Then
                    Continue For
                End If

                Dim LangSymbol = Path.GetFileName(folder)
                Dim DisplayName = LangSymbol
                Try
                    ' A folder name that is not a valid culture keeps the folder name as its
                    ' display text.
                    DisplayName = (New CultureInfo(LangSymbol)).DisplayName
                Catch ex2 As ArgumentException
                    'do nothing
                End Try

                list.Add(New Lang_Info(LangSymbol, DisplayName))

            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Return list
    End Function

    ''' <summary>
    ''' Na podstawie przekazanej listy, zwraca aktualny ustawiony język.
    ''' </summary>
    ''' <param name="list">lista z której należy wybrać aktualny język.</param>
    ''' <returns></returns>
    Public Shared Function Lang_Get(list As List(Of Lang_Info)) As Lang_Info
        ' Returns the entry whose Symbol equals the stored value, or Nothing when no entry
        ' matches. An empty stored value matches the default entry.
        Dim LangName As String
        Using reg = WezUserAppDataRegistry()
            LangName = CStr(reg.GetValue("Language", ""))
        End Using
        Dim aktualnyLang As Lang_Info = Nothing
        For Each lang In list
            If lang.Symbol = LangName Then Return lang
        Next
        Return aktualnyLang
    End Function

    ''' <summary>
    ''' Ustawia aktualny język.
    ''' </summary>
    ''' <returns>Jezeli zmiana ustawień powoduje reset aplikacji. </returns>
    Public Shared Function Lang_Set(lang As Lang_Info) As Boolean
        ' Writes the registry only when the value changes and returns True only then. The new
        ' culture is not applied here; only Lang_Init applies it, and that runs once per process.
        Dim result = False
        Using reg = WezUserAppDataRegistry()
            Dim LangName = CStr(reg.GetValue("Language", ""))
            If LangName <> lang.Symbol Then
                reg.SetValue("Language", lang.Symbol)
                result = True
            End If
        End Using

        Return result
    End Function


#End Region

#Region "AskToBindNewTrainToBlock"

    Private Sub AskToBindNewTrainToBlock(block As Block, arg As EventArgs)
        Try
            ' One bind window is created on first use and reused. It gets the engine that is
            ' current at creation, and later calls only add blocks to it.
            If OknoBindEngineToBlock Is Nothing Then
                OknoBindEngineToBlock = New Plansza_fBindEngine
                OknoBindEngineToBlock.ourEngine = Engine
                OknoBindEngineToBlock.ourStartForm = Me
            End If

            OknoBindEngineToBlock.OurAddBlock(block)
            ' Shown modeless and owned by this form, so blocks from several calls collect in one
            ' open window.
            If Not OknoBindEngineToBlock.Visible Then
                OknoBindEngineToBlock.Show(Me)
            End If
        Catch ex2 As Exception
            ' Errors go to the engine log instead of a message box.
            Engine.Log_Exception(ex2, "AskToBindNewTrainToBlock")
        End Try
    End Sub


#End Region


#Region "Most Recently Used"

    Private Sub MRU_Dodaj(Plik As String)
        Dim reg = WezUserAppDataRegistry()
        ' Inserts the path at slot 1 and shifts older entries down, carrying each replaced value
        ' to the next slot. It stops when the carried value equals the new path (so the duplicate
        ' is removed) or is empty. Example: A,B,C plus B gives B,A,C; A,B,C plus D gives D,A,B,C.
        ' When all nine slots are full, the old ninth entry is dropped.
        Dim save1 = Plik
        For i = 1 To 9
            Dim key = REG_MRU & i
            Dim save2 = CStr(reg.GetValue(key, ""))
            reg.SetValue(key, save1)
            save1 = save2
            If ((save2 = Plik) Or (save2 = "")) Then Exit For
        Next
        reg.Close()
        MRU_AktualizujMenu()
    End Sub

    Private Sub MRU_AktualizujMenu()
        Dim owner = MRUToolStripMenuItem.Owner
        If owner Is Nothing Then Exit Sub
        ' Removes the old entries between the MRU item and its end separator, then inserts them
        ' again from the registry.
        Dim iFirst = owner.Items.IndexOf(MRUToolStripMenuItem)
        Dim i = iFirst + 1
        Do
            If i >= owner.Items.Count OrElse owner.Items(i) Is toolStripSeparator_MRUEnd Then Exit Do
            owner.Items.RemoveAt(i)
        Loop

        Dim reg = WezUserAppDataRegistry()
        ' Reading stops at the first empty slot. Inserting at iFirst + i puts slot 1 directly
        ' below the MRU item, so the most recent file comes first.
        For i = 1 To 9
            Dim key = REG_MRU & i
            Dim value = CStr(reg.GetValue(key, ""))
            If value = "" Then Exit For
            Dim item = New ToolStripMenuItem(value)
            ' The item text is the full path, and MRU_OnClick opens it unchanged.
            AddHandler item.Click, AddressOf MRU_OnClick

            owner.Items.Insert(iFirst + i, item)
        Next
        reg.Close()
    End Sub

    Private Sub MRU_OnClick(sender As Object, e As EventArgs)
        Try
            Dim item = DirectCast(sender, ToolStripMenuItem)
            ' A file that no longer exists throws while loading, and the message is shown here.
            Wykonaj_Otworz(item.Text)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

#End Region

#Region "File Menu"
    Private Sub NewToolStripMenuItem_Click( _
        ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        Try
            Wykonaj_Nowy()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub OpenToolStripMenuItem_Click( _
        ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        Try
            Wykonaj_Otworz()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ConnectToOtherVelteVoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConnectToOtherVelteVoToolStripMenuItem.Click
        Try
            Wykonaj_OtworzRemote()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub SaveToolStripMenuItem_Click( _
        ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        Try
            ' The remote-mode check throws first, so its message is shown instead of any save
            ' dialog.
            OperationNotForRemoteMode()
            Wykonaj_Zapisz(False)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click( _
        ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        Try
            OperationNotForRemoteMode()
            Wykonaj_Zapisz(True)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    Private Sub XMLExport_EnginesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XMLExport_EnginesToolStripMenuItem.Click
        Try
            Using form = New Form_Lok_XMLEksport
                ' The export dialog gets the current engine directly and runs modal, owned by this
                ' form.
                form.myEngine = m_Engine
                form.ShowDialog(Me)
            End Using
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
#End Region

End Class
