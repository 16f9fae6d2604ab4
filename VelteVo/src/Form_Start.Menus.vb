' Handlers for the start form's menus and toolbar: they open tool windows, show modal editors,
' flip display parameters and drive DCC connection, track power and device-synchronization tasks
' on the shared Engine. Modeless windows are held in form fields (OknoClock, OknoRoutes and the
' like): a field that is Nothing means a new window is built, wired to this form and Engine, owned
' by Me and shown, and otherwise the existing one is restored or closed. Many handlers call
' OperationNotForRemoteMode first, so whatever it throws lands in the handler's Catch and the
' action is skipped. DropDownOpening handlers recompute item check and enabled states from Engine
' state each time a menu opens. Most handlers report any exception as a message box instead of
' letting it escape.
Imports System.Xml
Imports System.Windows.Forms
Imports CydaRio
Imports System.Security.Permissions
Imports WelraTix

Imports SolvaVan


Partial Public Class Form_Start
    Inherits System.Windows.Forms.Form
    Implements ILog

    ''' <summary>
    ''' Asks for a target file and writes the Engine's XML to it; Cancel leaves everything
    ''' untouched.
    ''' </summary>
    Private Sub PanelsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelsToolStripMenuItem.Click

        Try

            Dim myDialog As New SaveFileDialog()

            myDialog.DefaultExt = "xml"
            myDialog.OverwritePrompt = True
            ' Filter entries come in description|pattern pairs: the first pair selects .xml files,
            ' the second shows every file.
            myDialog.Filter = "XML (*.xml)|*.xml|*.*|*.*"

            If (myDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then

                Dim settings = New System.Xml.XmlWriterSettings()
                settings.Indent = True
                settings.IndentChars = "  "

                ' FileMode.Create truncates an existing file, which the dialog's OverwritePrompt
                ' has already confirmed. The Using block disposes the stream even if SaveToXML
                ' throws; the exception then reaches the Catch and the confirmation below is not
                ' shown.
                Using w As New System.IO.FileStream(myDialog.FileName, IO.FileMode.Create, IO.FileAccess.Write)
                    Engine.SaveToXML(w)
                    w.Close()
                End Using

                ' The confirmation shows the full path only after the stream has been closed.
                MessageBox.Show(Me, myDialog.FileName)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the import dialog modally on m_Engine. ZmienionoParametry(True) follows whatever the
    ''' dialog's result, so the form refreshes even after a cancel; the view toggles below pass
    ''' False instead.
    ''' </summary>
    Private Sub XMLImport_EnginesToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XMLImport_EnginesToolStripMenuItem1.Click
        Try
            OperationNotForRemoteMode()

            Dim form As New Form_Lok_XMLImport
            form.myEngine = m_Engine

            form.ShowDialog(Me)

            ZmienionoParametry(True)

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Closing goes through the normal Form.Close path, so any closing handlers on this form still
    ''' run.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click

        Try

            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    '    View

    Private Sub ViewToolStripMenuItem_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewToolStripMenuItem.DropDownOpening

        Try

            ' Keeps the menu's check mark in line with whether a clock window is currently held in
            ' OknoClock.
            If Not OknoClock Is Nothing Then

                FastClockToolStripMenuItem.Checked = True

            Else

                FastClockToolStripMenuItem.Checked = False

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Each display toggle follows the same three steps: invert a Boolean in Engine.Parameters, set
    ''' Engine.Dirty, then call ZmienionoParametry(False). These toggles do not call
    ''' OperationNotForRemoteMode.
    ''' </summary>
    Private Sub ListaLokomotywPoziomoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListaLokomotywPoziomoToolStripMenuItem.Click

        Try

            Engine.Parameters.ListaLokomotywPoziomo = Not Engine.Parameters.ListaLokomotywPoziomo

            Engine.Dirty = True

            ZmienionoParametry(False)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub ListaLokomotywSkroconaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListaLokomotywSkroconaToolStripMenuItem.Click

        Try

            Engine.Parameters.ListaLokomotywSkrocona = Not Engine.Parameters.ListaLokomotywSkrocona

            Engine.Dirty = True

            ZmienionoParametry(False)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Works as an open/close toggle: an existing window is closed rather than restored, unlike the
    ''' other tool windows in this file.
    ''' </summary>
    Private Sub SeparateListOfEnginesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SeparateListOfEnginesToolStripMenuItem.Click

        Try

            If OknoLokomotywyLista Is Nothing Then

                ' The new window gets this form, the Engine and Me as Owner before Show, so it
                ' stays above the start form.
                OknoLokomotywyLista = New ListaLokomotywDlg

                OknoLokomotywyLista.GlowneOkno = Me
                OknoLokomotywyLista.Engine = Engine
                OknoLokomotywyLista.Owner = Me

                OknoLokomotywyLista.Show()

            Else
                OknoLokomotywyLista.Close()

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same invert, set-Dirty and ZmienionoParametry(False) pattern, applied to
    ''' TouchLockPanel_Show.
    ''' </summary>
    Private Sub TouchEnginePanelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TouchEnginePanelToolStripMenuItem.Click

        Try

            Engine.Parameters.TouchLockPanel_Show = Not Engine.Parameters.TouchLockPanel_Show

            Engine.Dirty = True

            ZmienionoParametry(False)

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Same pattern, applied to TouchLockPanel_SelectLockSubpanel.
    ''' </summary>
    Private Sub TouchEnginePanelSelectEngineSubpanelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TouchEnginePanelSelectEngineSubpanelToolStripMenuItem.Click

        Try

            Engine.Parameters.TouchLockPanel_SelectLockSubpanel = Not Engine.Parameters.TouchLockPanel_SelectLockSubpanel

            Engine.Dirty = True

            ZmienionoParametry(False)

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Open/close toggle for the clock window; the menu item's check is refreshed separately in
    ''' ViewToolStripMenuItem_DropDownOpening.
    ''' </summary>
    Private Sub FastClockToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FastClockToolStripMenuItem.Click

        Try

            If Not OknoClock Is Nothing Then
                OknoClock.Close()
            Else
                OknoClock = New Form_Clock
                OknoClock.ourEngine = Engine
                OknoClock.ourStartForm = Me
                OknoClock.Owner = Me

                OknoClock.Show()
            End If

            ' The toolbar button's check is derived from the field after the open-or-close step,
            ' not simply flipped.
            FastClock_ToolStripButton.Checked = Not OknoClock Is Nothing

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Serves two menu items. The locomotive editor opens modally with Engine.CurrentTrainUI
    ''' preselected.
    ''' </summary>
    Private Sub ListaLokomotywToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListaLokomotywToolStripMenuItem.Click, ListOfEnginesToolStripMenuItem.Click

        Try
            OperationNotForRemoteMode()

            Dim form As New Form_Lokomotywy
            form.Engine = Engine

            form.AktLokomotywa = Engine.CurrentTrainUI

            form.ShowDialog(Me)

            ' WezPlanszaCtrl can return Nothing; when a panel exists it is invalidated so it
            ' repaints with any edits made in the dialog.
            Dim Panel As PlanszaCtrl = WezPlanszaCtrl()

            If Not Panel Is Nothing Then
                Panel.Invalidate()
            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message)

        End Try

    End Sub

    Private Sub EngineTabsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EngineTabsToolStripMenuItem.Click

        Try

            OperationNotForRemoteMode()

            ' Edits Engine.TrainTabs in a modal dialog, then repaints the current panel the same
            ' way as the locomotive list does.
            Dim form As New VelteVo.Form_TrainTabs
            form.OurTrainTabs = Engine.TrainTabs

            form.ShowDialog(Me)

            Dim Panel As PlanszaCtrl = WezPlanszaCtrl()

            If Not Panel Is Nothing Then
                Panel.Invalidate()
            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message)

        End Try

    End Sub

    Private Sub EngineGroupsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EngineGroupsToolStripMenuItem.Click

        Try

            OperationNotForRemoteMode()

            ' Edits Engine.TrainGroups modally; unlike the two handlers above, no panel repaint
            ' follows.
            Dim form As New VelteVo.Form_TrainGroups
            form.OurTrainGroups = Engine.TrainGroups

            form.ShowDialog(Me)

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message)

        End Try

    End Sub

    Private Sub AutoRuns_ToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoRuns_ToolStripButton.Click

        ' The toolbar button reuses the menu handler; sender and e are passed as Nothing because
        ' that handler never reads them.
        AutomatycznePrzejazdyToolStripMenuItem_Click(Nothing, Nothing)

    End Sub

    Private Sub AutomatycznePrzejazdyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutomatycznePrzejazdyToolStripMenuItem.Click

        Try

            ' Open-or-restore pattern: a new window is wired and shown, while an existing one gets
            ' WindowState Normal (undoing a minimize) and Show to make it visible again.
            If OknoAutoPrzejazdy Is Nothing Then

                OknoAutoPrzejazdy = New AutoPrzejazd__Form

                OknoAutoPrzejazdy.GlowneOkno = Me
                OknoAutoPrzejazdy.Engine = Engine
                OknoAutoPrzejazdy.Owner = Me

                OknoAutoPrzejazdy.Show()

            Else
                OknoAutoPrzejazdy.WindowState = FormWindowState.Normal
                OknoAutoPrzejazdy.Show()

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub TimetablesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimetablesToolStripMenuItem.Click

        Try

            ' Same open-or-restore pattern for the timetables window.
            If OknoTimetables Is Nothing Then

                OknoTimetables = New VelteVo.TimeTables_Form

                OknoTimetables.GlowneOkno = Me
                OknoTimetables.Engine = Engine
                OknoTimetables.Owner = Me

                OknoTimetables.Show()

            Else
                OknoTimetables.WindowState = FormWindowState.Normal
                OknoTimetables.Show()

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub RunningTimetablesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunningTimetablesToolStripMenuItem.Click
        Try

            ' Same pattern, with a separate field, so this window and the one above can be open at
            ' once.
            If OknoTimetables2 Is Nothing Then

                OknoTimetables2 = New VelteVo.TimeTables_Form2

                OknoTimetables2.GlowneOkno = Me
                OknoTimetables2.Engine = Engine
                OknoTimetables2.Owner = Me

                OknoTimetables2.Show()

            Else
                OknoTimetables2.WindowState = FormWindowState.Normal
                OknoTimetables2.Show()

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ProfilowanieLokomotywToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfilowanieLokomotywToolStripMenuItem.Click

        Try

            ' The remote-mode check runs before the window lookup, so in remote mode even an
            ' already open profiling window is not restored.
            OperationNotForRemoteMode()

            If OknoProfilowania Is Nothing Then

                OknoProfilowania = New Form_Profilowanie

                OknoProfilowania.GlowneOkno = Me
                OknoProfilowania.Engine = Engine
                OknoProfilowania.Owner = Me

                OknoProfilowania.Show()

            Else
                OknoProfilowania.WindowState = FormWindowState.Normal
                OknoProfilowania.Show()

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub ProgramowanieDekoderowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProgramowanieDekoderowToolStripMenuItem.Click
        Try
            OperationNotForRemoteMode()

            ' Same remote check, then the open-or-restore pattern for the CV editor.
            If OknoEdytorCV Is Nothing Then

                OknoEdytorCV = New Form_EdytorCV

                OknoEdytorCV.GlowneOkno = Me

                OknoEdytorCV.Engine = Engine
                OknoEdytorCV.Owner = Me

                OknoEdytorCV.Show()
            Else

                OknoEdytorCV.WindowState = FormWindowState.Normal
                OknoEdytorCV.Show()

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub ListOfCVDekoderDescriptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListOfCVDekoderDescriptionsToolStripMenuItem.Click

        Try
            OperationNotForRemoteMode()

            If OknoCVSets Is Nothing Then

                OknoCVSets = New Form_CVSets

                ' This window exposes ourStartForm and ourEngine instead of GlowneOkno and Engine,
                ' but receives the same wiring.
                OknoCVSets.ourStartForm = Me
                OknoCVSets.ourEngine = Engine
                OknoCVSets.Owner = Me

                OknoCVSets.Show()

            Else
                OknoCVSets.WindowState = FormWindowState.Normal
                OknoCVSets.Show()

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    '    System DCC Menu

    Private Sub PlanszaToolStripMenuItem_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlanszaToolStripMenuItem.DropDownOpening

        ' The connect item is enabled only while disconnected; disconnect and both sync items only
        ' while connected.
        PolaczZSystemamiDCCToolStripMenuItem.Enabled = Not Engine.IsConnected

        OdlaczOdSystemowDCCToolStripMenuItem.Enabled = Engine.IsConnected

        SynchronizujUstawieniaZwrotnicToolStripMenuItem.Enabled = Engine.IsConnected

        SynchronizujUstawieniaSemaforowToolStripMenuItem.Enabled = Engine.IsConnected

        ' Checks are cleared first and then set only from a running task, so a finished task
        ' leaves no stale check.
        SynchronizujUstawieniaZwrotnicToolStripMenuItem.Checked = False
        SynchronizujUstawieniaSemaforowToolStripMenuItem.Checked = False

        If Engine.IsConnected Then
            ' Example: a running sync task with SynchSwitchesAndDevices True and SynchSignals
            ' False checks the switches item and disables the signals item. Both click handlers
            ' look up this same task type and stop it, so the disable keeps the signals item from
            ' stopping a switch synchronization.
            Dim task As TaskOne_SynchUrzadzen = DirectCast(Engine.RunningTask_Find(Of TaskOne_SynchUrzadzen)(), TaskOne_SynchUrzadzen)

            If Not task Is Nothing Then

                If task.SynchSwitchesAndDevices Then
                    SynchronizujUstawieniaZwrotnicToolStripMenuItem.Checked = True
                Else
                    SynchronizujUstawieniaZwrotnicToolStripMenuItem.Enabled = False
                End If

                If task.SynchSignals Then
                    SynchronizujUstawieniaSemaforowToolStripMenuItem.Checked = True
                Else
                    SynchronizujUstawieniaSemaforowToolStripMenuItem.Enabled = False
                End If

            End If

        End If

        ' The all-lights item is checked whenever a task of that type is running; clicking it then
        ' stops the task.
        SwitchOnAllLightOnSignalsToolStripMenuItem.Enabled = Engine.IsConnected
        SwitchOnAllLightOnSignalsToolStripMenuItem.Checked = False

        If Engine.IsConnected Then
            Dim task As TaskOne_AllLightsOnSignals = DirectCast(Engine.RunningTask_Find(Of TaskOne_AllLightsOnSignals)(), TaskOne_AllLightsOnSignals)
            If Not task Is Nothing Then
                SwitchOnAllLightOnSignalsToolStripMenuItem.Checked = True
            End If
        End If

        ' Mirrors Engine.EditMode, which TrybProjektowaniaToolStripMenuItem_Click inverts.
        TrybProjektowaniaToolStripMenuItem.Checked = Engine.EditMode

    End Sub

    Private Sub PolaczZSystemamiDCCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PolaczZSystemamiDCCToolStripMenuItem.Click

        Try
            OperationNotForRemoteMode()
            ' A connection is attempted only when compileAll returns True; on False this handler
            ' does nothing more.
            If SolvaVan.Helpers.compileAll(Engine, Me) Then
                Engine.ConnectToDCCSystems()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub OdlaczOdSystemowDCCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OdlaczOdSystemowDCCToolStripMenuItem.Click
        Try

            OperationNotForRemoteMode()
            ' A wait cursor is shown while the synchronous disconnect runs, then a confirmation
            ' appears.
            Cursor.Current = Cursors.WaitCursor

            Engine.DisconnectFromDCCSystems()

            Cursor.Current = Cursors.Default
            MessageBox.Show(Me, My.Resources.Resources.Form_Start_Disconnect_UI)


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub SwitchOnAllLightOnSignalsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SwitchOnAllLightOnSignalsToolStripMenuItem.Click
        Try
            OperationNotForRemoteMode()

            ' Toggle: a running lights task is stopped; otherwise a new one is started.
            Dim task_a As TaskBase = Engine.RunningTask_Find(Of TaskOne_AllLightsOnSignals)()
            If Not task_a Is Nothing Then
                task_a.StopTask()
            Else
                Dim task As New TaskOne_AllLightsOnSignals(Engine)
                ' The finish handler is attached before Start, so a finish raised during or right
                ' after Start still reaches it.
                AddHandler task.OnFinishEvent, AddressOf SynchUrzedzen_Koniec
                task.Start()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Starts a signals-only sync, or stops any running sync task, including one started for
    ''' switches.
    ''' </summary>
    Private Sub SynchronizujUstawieniaSemaforowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SynchronizujUstawieniaSemaforowToolStripMenuItem.Click
        Try
            OperationNotForRemoteMode()
            Dim task_a As TaskBase = Engine.RunningTask_Find(Of TaskOne_SynchUrzadzen)()
            If Not task_a Is Nothing Then
                task_a.StopTask()
            Else
                Dim task As New TaskOne_SynchUrzadzen(Engine)
                AddHandler task.OnFinishEvent, AddressOf SynchUrzedzen_Koniec
                ' The two flags select what the task synchronizes; the Plansza menu's
                ' DropDownOpening later reads them to set the check and enabled states.
                task.SynchSwitchesAndDevices = False
                task.SynchSignals = True
                task.Start()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of the signals handler with the flags reversed: switches and devices only.
    ''' </summary>
    Private Sub SynchronizujUstawieniaZwrotnicToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SynchronizujUstawieniaZwrotnicToolStripMenuItem.Click
        Try
            OperationNotForRemoteMode()

            Dim task_a As TaskBase = Engine.RunningTask_Find(Of TaskOne_SynchUrzadzen)()
            If Not task_a Is Nothing Then
                task_a.StopTask()
            Else
                Dim task As New TaskOne_SynchUrzadzen(Engine)
                AddHandler task.OnFinishEvent, AddressOf SynchUrzedzen_Koniec
                task.SynchSwitchesAndDevices = True
                task.SynchSignals = False
                task.Start()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shared finish handler for the sync tasks and the all-lights task, so both report with the
    ''' synchronization messages.
    ''' </summary>
    Private Sub SynchUrzedzen_Koniec(ByVal caller As WelraTix.TaskBase, ByVal Awaria As Boolean)

        ' Detaching itself means each subscription is reported exactly once and the finished task
        ' no longer references this form.
        RemoveHandler caller.OnFinishEvent, AddressOf SynchUrzedzen_Koniec
        ' Awaria True selects the error message; False selects the success message.
        If Awaria Then
            MessageBox.Show(Me, My.Resources.Resources.Form_Start_Synch_Err)
        Else
            MessageBox.Show(Me, My.Resources.Resources.Form_Start_Synch_OK)
        End If

    End Sub

    ''' <summary>
    ''' Sets power status 2 (off); with 1 and 0 below, these three set states without a remote-mode
    ''' check.
    ''' </summary>
    Private Sub OdlaczPradOdTorowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OdlaczPradOdTorowToolStripMenuItem.Click

        Try

            Engine.PowerStatus_Set(DccEngine.PowerStatuses.Status_2PowerOff, Nothing)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Emergency stop uses power status 1.
    ''' </summary>
    Private Sub ZatrzymajWszystkoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZatrzymajWszystkoToolStripMenuItem.Click

        Try

            Engine.PowerStatus_Set(DccEngine.PowerStatuses.Status_1EmergencyStop, Nothing)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Status 0 returns to normal operation.
    ''' </summary>
    Private Sub PowrotDoDzialaniaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PowrotDoDzialaniaToolStripMenuItem.Click
        Try

            Engine.PowerStatus_Set(DccEngine.PowerStatuses.Status_0Normalny, Nothing)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    '    Projektowanie Menu

    Private Sub TrybProjektowaniaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrybProjektowaniaToolStripMenuItem.Click

        ' Flips Engine.EditMode; the new state appears as a check the next time the Plansza menu
        ' opens.
        Try

            OperationNotForRemoteMode()

            Engine.EditMode = Not Engine.EditMode

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub ProjektowanieToolStripMenuItem_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjektowanieToolStripMenuItem.DropDownOpening
        ' The Routes item is checked while a routes window is held in OknoRoutes.
        RoutesToolStripMenuItem.Checked = Not OknoRoutes Is Nothing
    End Sub

    ''' <summary>
    ''' The DCC systems editor is opened only after disconnecting, whether or not a connection
    ''' exists.
    ''' </summary>
    Private Sub SystemyDCCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SystemyDCCToolStripMenuItem.Click

        Try

            OperationNotForRemoteMode()
            Dim form As New Systemy_fSystemy
            form.Engine = Engine

            Cursor.Current = Cursors.WaitCursor
            Engine.DisconnectFromDCCSystems()
            Cursor.Current = Cursors.Default


            form.ShowDialog(Me)

            ' After the editor closes, the user is asked about reconnecting; Yes follows the same
            ' compile-then-connect path as the connect item.
            If MessageBox.Show(Me, My.Resources.Resources.Form_Start_ConnectDCC_UI, "", MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
                If SolvaVan.Helpers.compileAll(Engine, Me) Then
                    Engine.ConnectToDCCSystems()
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Edits DCC system elements in a modal dialog without touching the connection.
    ''' </summary>
    Private Sub ElementySystemowDCCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ElementySystemowDCCToolStripMenuItem.Click

        Try

            OperationNotForRemoteMode()

            Dim form As New Systemy_fElementy
            form.Engine = Engine
            form.ShowDialog(Me)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Wraps Show_RoutesForm so its exceptions are shown as messages; the remote check runs first.
    ''' </summary>
    Private Sub RoutesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RoutesToolStripMenuItem.Click
        Try

            OperationNotForRemoteMode()
            Show_RoutesForm()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Public open-or-restore for the routes window that returns the instance, so other code can
    ''' reach it. It has no Try of its own, so exceptions reach the caller.
    ''' </summary>
    Public Function Show_RoutesForm() As Plansza_fRoutes

        If OknoRoutes Is Nothing Then

            OknoRoutes = New Plansza_fRoutes

            OknoRoutes.OurStartForm = Me
            OknoRoutes.OurEngine = Engine
            OknoRoutes.Owner = Me

            OknoRoutes.Show()

        Else
            OknoRoutes.WindowState = FormWindowState.Normal
            OknoRoutes.Show()

        End If
        Return OknoRoutes
    End Function

    Private Sub ListaPlanszToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListaPlanszToolStripMenuItem.Click
        Try
            OperationNotForRemoteMode()
            ' Opens the panel-tab editor modally, handing it the Engine.
            Dim f As Plansza_fZakladki = New VelteVo.Plansza_fZakladki
            f.Engine = Engine
            f.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub



    ''' <summary>
    ''' Arrow handlers map directions to unit deltas, with y growing downward: down is (0, 1) and up
    ''' is (0, -1).
    ''' </summary>
    Private Sub MoveDownToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveDownToolStripMenuItem.Click
        MoveSheet(0, 1)
    End Sub

    Private Sub MoveLeftToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveLeftToolStripMenuItem.Click
        MoveSheet(-1, 0)
    End Sub

    Private Sub MoveRightToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveRightToolStripMenuItem.Click
        MoveSheet(1, 0)
    End Sub

    Private Sub MoveUpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveUpToolStripMenuItem.Click
        MoveSheet(0, -1)
    End Sub

    ''' <summary>
    ''' Shifts the current panel's sheet by dx and dy after the remote check; with no current panel
    ''' nothing happens.
    ''' </summary>
    Private Sub MoveSheet(ByVal dx As Integer, ByVal dy As Integer)
        Try
            OperationNotForRemoteMode()
            Dim Panel As PlanszaCtrl
            Panel = WezPlanszaCtrl()
            If Not Panel Is Nothing Then
                Panel.MoveSheet(dx, dy)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Toggles the panel's element-change cursor mode: when trybZmianaElementu is active it is
    ''' stopped back to trybBrak; otherwise it starts with the ZmianaElementu resource text. No
    ''' Handles clause is declared here.
    ''' </summary>
    Private Sub PrzelaczanieElementowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            Dim Panel As PlanszaCtrl
            Panel = WezPlanszaCtrl()
            ' Without a current panel there is no cursor mode to switch, so the handler returns
            ' early.
            If Panel Is Nothing Then
                Exit Sub
            End If

            If Panel.TrybKursora = PlanszaCtrl.TrybyKursora.trybZmianaElementu Then
                Panel.Tryb_Stop(PlanszaCtrl.TrybyKursora.trybBrak)
            Else

                Panel.Tryb_Start(PlanszaCtrl.TrybyKursora.trybZmianaElementu, My.Resources.Resources.ZmianaElementu, Nothing)

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

End Class
