' Handlers behind the main form's Tools and Help menus and its toolbar buttons, nearly all wrapped
' in Try/Catch so any exception ends up as a message box owned by this form. Many handlers call
' OperationNotForRemoteMode before doing anything, so an exception raised there aborts the action
' before any work is done. Track and switch buttons build a prototype cell (PlanszaTor, Switch or
' PlanszaTorKoniec) from Corners values and pass it with a cursor bitmap to the active board
' control's Tryb_Start in new-element mode. Power buttons drive Engine.PowerStatus_Set. The two
' viewer windows are kept in the OknoPodgladDcc and OknoPodgladSRCP fields: their click handlers
' create or close them, and the Tools drop-down reads the same fields to set its check marks.
Imports WelraTix
Imports SolvaVan
Imports CydaRio
Imports CydaRioWin

Partial Public Class Form_Start
    Inherits System.Windows.Forms.Form
    Implements ILog

    ''' <summary>
    ''' Opens the gauges dialog modally for the current engine, so the main form is blocked until it
    ''' is closed.
    ''' </summary>
    Private Sub SkaleToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SkaleToolStripMenuItem.Click
        Try
            OperationNotForRemoteMode()
            Dim frm As New Form_Gauges
            frm.Engine = Engine
            frm.ShowDialog(Me)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ParametryToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParametryToolStripMenuItem.Click
        Try
            OperationNotForRemoteMode()
            Dim frm As New Form_Parametry
            frm.DccEngine = Engine
            frm.ShowDialog(Me)
            ' Runs after the modal dialog returns, whatever the user did in it, so the project is
            ' always flagged as modified after the parameters dialog has been opened.
            Engine.Dirty = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputed each time the Tools menu opens, so item states come from the current engine and
    ''' window fields rather than being kept in sync elsewhere. Without an engine all three SRCP
    ''' items are disabled; with one, Start and Stop are mutually exclusive, e.g. a running server
    ''' gives Start disabled and Stop enabled.
    ''' </summary>
    Private Sub ToolsToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolsToolStripMenuItem.DropDownOpening
        Try
            If Engine Is Nothing Then
                SRCPServerStartToolStripMenuItem.Enabled = False
                SRCPServerStopToolStripMenuItem.Enabled = False
                SRCPSeverLogFromCommunikationToolStripMenuItem.Enabled = False
            Else
                SRCPSeverLogFromCommunikationToolStripMenuItem.Enabled = True
                If Not Engine.SRCPServer.IsRunning Then
                    SRCPServerStartToolStripMenuItem.Enabled = True
                    SRCPServerStopToolStripMenuItem.Enabled = False
                Else
                    SRCPServerStartToolStripMenuItem.Enabled = False
                    SRCPServerStopToolStripMenuItem.Enabled = True
                End If
            End If

            ' The check mark only reflects whether the field currently holds a window, so it is
            ' correct only while the field is Nothing exactly when no viewer is open.
            If OknoPodgladDcc Is Nothing Then
                PodgladKomunikacjiZDCCToolStripMenuItem.Checked = False
            Else
                PodgladKomunikacjiZDCCToolStripMenuItem.Checked = True
            End If

            If OknoPodgladSRCP Is Nothing Then
                SRCPSeverLogFromCommunikationToolStripMenuItem.Checked = False
            Else
                SRCPSeverLogFromCommunikationToolStripMenuItem.Checked = True
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the engine's SRCP server, then tells the user the host name and every local address a
    ''' client could connect to.
    ''' </summary>
    Private Sub SRCPServerStartToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SRCPServerStartToolStripMenuItem.Click
        Try
            OperationNotForRemoteMode()
            ' Without an engine the click does nothing, and no message is shown.
            If Engine Is Nothing Then
                Exit Sub
            End If

            Engine.SRCPServer.StartServer()
            ' Resolves the local host name through DNS; the returned list can mix IPv4 and IPv6
            ' addresses.
            Dim computerProperties As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName())
            Dim ipList As New List(Of String)
            For Each address As System.Net.IPAddress In computerProperties.AddressList
                ipList.Add(address.ToString())
            Next

            ipList.Sort(Function(a, b) (a.Length - b.Length))

            ' One address per line; the resource format string receives the host name as argument
            ' 0 and this block as argument 1.
            Dim s As String = String.Join(vbCrLf, ipList.ToArray)
            MessageBox.Show(Me, String.Format(My.Resources.Form_Start_SRCPServer_Info, computerProperties.HostName, s))
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub SRCPServerStopToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SRCPServerStopToolStripMenuItem.Click
        Try
            OperationNotForRemoteMode()
            If Engine Is Nothing Then
                Exit Sub
            End If

            ' Reached only when an engine exists; the menu states computed in the drop-down
            ' handler decide whether Stop is offered at all.
            Engine.SRCPServer.StopServer()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the SRCP viewer. A new window gets a back-reference to this form and the engine, and
    ''' Owner is set so the window stays above the main form and is minimized and closed with it.
    ''' Show is modeless, so the main form stays usable; a second click closes the open window
    ''' instead of creating another.
    ''' </summary>
    Private Sub SRCPSeverLogFromCommunikationToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SRCPSeverLogFromCommunikationToolStripMenuItem.Click
        Try
            OperationNotForRemoteMode()
            If OknoPodgladSRCP Is Nothing Then
                OknoPodgladSRCP = New SRCPServer_fPodglad()
                OknoPodgladSRCP.ourStartForm = Me
                OknoPodgladSRCP.Engine = Engine
                OknoPodgladSRCP.Owner = Me
                OknoPodgladSRCP.Show()
            Else
                OknoPodgladSRCP.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same toggle pattern as the SRCP viewer, applied to the DCC communication viewer held in
    ''' OknoPodgladDcc.
    ''' </summary>
    Private Sub PodgladKomunikacjiZDCCToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PodgladKomunikacjiZDCCToolStripMenuItem.Click
        Try
            OperationNotForRemoteMode()

            If OknoPodgladDcc Is Nothing Then
                OknoPodgladDcc = New Systemy_fPodglad()
                OknoPodgladDcc.ourStartForm = Me
                OknoPodgladDcc.Engine = Engine
                OknoPodgladDcc.Owner = Me
                OknoPodgladDcc.Show()
            Else
                OknoPodgladDcc.Close()
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub CompileAllEventsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CompileAllEventsToolStripMenuItem.Click
        Try
            OperationNotForRemoteMode()
            ' Hands the engine and this form to Helpers.compileAll; any failure it throws is
            ' reported here.
            Helpers.compileAll(Engine, Me)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub InstrukcjaObslugiToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InstrukcjaObslugiToolStripMenuItem.Click
        Try
            ' Passes both the English and the Polish topic IDs; Help_Pokaz picks one from the UI
            ' culture.
            Help_Pokaz(ExportIds.HelpTopicIds.HELP__START_EN, ExportIds.HelpTopicIds.HELP__START)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Public so other code can open a help topic. The Polish ID is used when the UI culture name
    ''' starts with "pl" (e.g. "pl-PL"); any other culture, e.g. "en-US" or "de-DE", gets the
    ''' English ID.
    ''' </summary>
    Public Sub Help_Pokaz(ByVal idEN As ExportIds.HelpTopicIds, ByVal idPL As ExportIds.HelpTopicIds)
        Try
            Dim id As ExportIds.HelpTopicIds

            If My.Application.UICulture.Name.StartsWith("pl") Then
                id = idPL
            Else
                id = idEN
            End If

            ' The CHM file is expected next to the executable. The topic is sent as the decimal
            ' text of the enum's integer value, e.g. a value of 12 becomes "12".
            Help.ShowHelp(Me, System.Windows.Forms.Application.StartupPath + "/veltevo.chm", HelpNavigator.TopicId, CStr(CInt(id)))
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Www_VelteVoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Www_VelteVoToolStripMenuItem.Click
        Try
            ' On Unix the address is given to xdg-open as its argument; on other platforms the
            ' address itself is started, leaving it to the shell to open it with its associated
            ' handler.
            If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", WWW_PROGRAM) Else Process.Start(WWW_PROGRAM)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Www_ForumToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Www_ForumToolStripMenuItem.Click
        Try
            ' Same platform split as the program web site link, applied to the forum address.
            If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", WWW_FORUM) Else Process.Start(WWW_FORUM)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub TypeInLicenceNumberToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypeInLicenceNumberToolStripMenuItem.Click
        Try
            ' Reads the m_Engine field directly. When no engine is loaded the click does nothing.
            If Not m_Engine Is Nothing Then
                Dim frm As New Form_Bob
                frm.bob = m_Engine.Bob
                ' The flag is set before ShowDialog so the dialog opens in its licence re-entry
                ' mode from the start.
                frm.ourInRetypingLicence = True
                frm.ShowDialog(Me)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub LoadInLicenceToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadInLicenceToolStripMenuItem.Click
        ' Unlike the other handlers there is no Try/Catch here, so an exception from
        ' Button_Licencja_DoLoad propagates out of this handler. The engine comes from
        ' BobEngine.Instance() rather than from this form's engine field.
        Form_Bob.Button_Licencja_DoLoad(Me, BobEngine.Instance())
    End Sub

    Private Sub OProgramieToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OProgramieToolStripMenuItem.Click
        Try
            Dim frm As New Form_About
            ' Set before the modal dialog is shown.
            frm.MoznaZamknac = True
            frm.ShowDialog(Me)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub NewToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripButton.Click
        Try
            ' New and Open make no remote-mode check here, unlike Save.
            Wykonaj_Nowy()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub OpenToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripButton.Click
        Try
            Wykonaj_Otworz()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub SaveToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripButton.Click
        Try
            OperationNotForRemoteMode()
            ' The remote-mode guard runs first, so a refusal happens before Wykonaj_Zapisz is
            ' reached.
            Wykonaj_Zapisz(False)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_Strzalka_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Strzalka.Click
        Try
            ' The arrow button leaves whatever cursor mode the boards are in.
            Plansze_Tryb_Stop()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_ZmianaElem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_ZmianaElem.Click
        Try
            ' WezPlanszaCtrl returns Nothing when there is no board to act on; the click then does
            ' nothing. This mode starts without a remote-mode check, unlike delete and move.
            Dim pw As PlanszaCtrl = WezPlanszaCtrl()
            If Not pw Is Nothing Then
                ' No prototype cell is needed for changing an element, so the third argument is
                ' Nothing; the resource image serves as the cursor picture.
                pw.Tryb_Start(PlanszaCtrl.TrybyKursora.trybZmianaElementu, My.Resources.ZmianaElementu, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles power. From normal it switches power off; from any other status, including emergency
    ''' stop, it returns to normal. For example, pressing it after an emergency stop restores normal
    ''' operation rather than turning power off.
    ''' </summary>
    Private Sub Stop_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Stop_Button.Click
        Try
            If Engine.PowerStatus = DccEngine.PowerStatuses.Status_0Normalny Then
                Engine.PowerStatus_Set(DccEngine.PowerStatuses.Status_2PowerOff, Nothing)
            Else
                Engine.PowerStatus_Set(DccEngine.PowerStatuses.Status_0Normalny, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Stop.Click
        Try
            ' Sets emergency stop directly, whatever the current status; the dedicated power
            ' buttons never read the status first.
            Engine.PowerStatus_Set(DccEngine.PowerStatuses.Status_1EmergencyStop, Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_PowerOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_PowerOff.Click
        Try
            Engine.PowerStatus_Set(DccEngine.PowerStatuses.Status_2PowerOff, Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_Go_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Go.Click
        Try
            Engine.PowerStatus_Set(DccEngine.PowerStatuses.Status_0Normalny, Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub FastClock_ToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FastClock_ToolStripButton.Click
        ' Reuses the fast clock menu handler, passing Nothing for both sender and event arguments,
        ' so that handler must not depend on them.
        FastClockToolStripMenuItem_Click(Nothing, Nothing)
    End Sub


    Private Sub ToolStripButton_TrybEdycji_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_TrybEdycji.Click
        Try
            OperationNotForRemoteMode()
            ' Flips the engine's edit mode; repeated clicks alternate between on and off.
            Engine.EditMode = Not Engine.EditMode
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Delete.Click
        Try
            OperationNotForRemoteMode()
            Dim pw As PlanszaCtrl = WezPlanszaCtrl()
            If Not pw Is Nothing Then
                ' Delete mode needs no prototype cell; the board control receives only the mode
                ' and its cursor image.
                pw.Tryb_Start(PlanszaCtrl.TrybyKursora.trybDelete, My.Resources.DELETE, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_Przesuwanie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Przesuwanie.Click
        Try
            OperationNotForRemoteMode()
            Dim pw As PlanszaCtrl = WezPlanszaCtrl()
            If Not pw Is Nothing Then
                pw.Tryb_Start(PlanszaCtrl.TrybyKursora.trybPrzesuwanieElementu, My.Resources.Przesuwanie, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shared helper for two-ended track pieces. A fresh PlanszaTor is built from the two corners
    ''' on every click, and the board enters new-element mode carrying it together with the given
    ''' image. Without a board it exits silently.
    ''' </summary>
    Private Sub ToolBar_Tory_Start(ByVal img As Bitmap, ByVal poz1 As Corners, ByVal poz2 As Corners)
        Try
            OperationNotForRemoteMode()

            Dim pw As PlanszaCtrl = WezPlanszaCtrl()
            If pw Is Nothing Then
                Exit Sub
            End If
            Dim tmp As CellBase = New PlanszaTor(poz1, poz2)
            pw.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, img, tmp)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    Private Sub ToolStripButton_Tor13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor13.Click
        ' Corner names give top (1), right (3), bottom (5) and left (7); each button name lists
        ' its pair, e.g. Tor13 joins top to right.
        ToolBar_Tory_Start(My.Resources.tor_13, Corners.Corner1_Top, Corners.Corner3_Right)
    End Sub

    Private Sub ToolStripButton_Tor15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor15.Click
        ToolBar_Tory_Start(My.Resources.tor_15, Corners.Corner1_Top, Corners.Corner5_Bottom)
    End Sub

    Private Sub ToolStripButton_Tor17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor17.Click
        ToolBar_Tory_Start(My.Resources.tor_17, Corners.Corner1_Top, Corners.Corner7_Left)
    End Sub

    Private Sub ToolStripButton_Tor35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor35.Click
        ToolBar_Tory_Start(My.Resources.tor_35, Corners.Corner3_Right, Corners.Corner5_Bottom)
    End Sub

    Private Sub ToolStripButton_Tor57_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor57.Click
        ToolBar_Tory_Start(My.Resources.tor_57, Corners.Corner5_Bottom, Corners.Corner7_Left)
    End Sub

    Private Sub ToolStripButton_Tor73_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor73.Click
        ' Uses the tor_37 image, with the corners given in left-then-right order.
        ToolBar_Tory_Start(My.Resources.tor_37, Corners.Corner7_Left, Corners.Corner3_Right)
    End Sub

    ''' <summary>
    ''' Four-corner crossing built inline rather than through ToolBar_Tory_Start, so no remote-mode
    ''' check runs. Corners are passed in the order of the name, top and right, then left and
    ''' bottom.
    ''' </summary>
    Private Sub ToolStripButton_Tor13_75_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor13_75.Click
        Try
            Dim pw As PlanszaCtrl = WezPlanszaCtrl()
            If Not pw Is Nothing Then
                pw.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.tor_13_75, New PlanszaTor(Corners.Corner1_Top, Corners.Corner3_Right, Corners.Corner7_Left, Corners.Corner5_Bottom))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_Tor17_35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor17_35.Click
        Try
            Dim pw As PlanszaCtrl = WezPlanszaCtrl()
            If Not pw Is Nothing Then
                ' Corners follow the button name: top and left, then right and bottom.
                pw.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.tor_17_35, New PlanszaTor(Corners.Corner1_Top, Corners.Corner7_Left, Corners.Corner3_Right, Corners.Corner5_Bottom))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Switches take three corners. The two digits before the underscore give the first two
    ''' arguments and the digit after it gives the third, e.g. Zwr15_3 passes top, bottom, right.
    ''' </summary>
    Private Sub ToolStripButton_Zwr15_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr15_3.Click
        Try
            Dim pw As PlanszaCtrl = WezPlanszaCtrl()
            If Not pw Is Nothing Then
                pw.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.zwrotnica_15_3, New Switch(Corners.Corner1_Top, Corners.Corner5_Bottom, Corners.Corner3_Right))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_Zwr37_5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr37_5.Click
        Try
            Dim pw As PlanszaCtrl = WezPlanszaCtrl()
            If Not pw Is Nothing Then
                ' Following the same naming rule: right, left, then bottom.
                pw.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.zwrotnica_37_5, New Switch(Corners.Corner3_Right, Corners.Corner7_Left, Corners.Corner5_Bottom))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_Zwr51_7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr51_7.Click
        Try
            Dim pw As PlanszaCtrl = WezPlanszaCtrl()
            If Not pw Is Nothing Then
                ' Bottom, top, then left, matching the name 51_7.
                pw.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.zwrotnica_51_7, New Switch(Corners.Corner5_Bottom, Corners.Corner1_Top, Corners.Corner7_Left))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub ToolStripButton_Zwr73_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr73_1.Click
        Try
            Dim pw As PlanszaCtrl = WezPlanszaCtrl()
            If Not pw Is Nothing Then
                ' Left, right, then top, matching the name 73_1.
                pw.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.zwrotnica_73_1, New Switch(Corners.Corner7_Left, Corners.Corner3_Right, Corners.Corner1_Top))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_Zwr15_7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr15_7.Click
        Try
            Dim pw As PlanszaCtrl = WezPlanszaCtrl()
            If Not pw Is Nothing Then
                ' Shares its first two corners with Zwr15_3; only the third differs, left instead
                ' of right.
                pw.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.zwrotnica_15_7, New Switch(Corners.Corner1_Top, Corners.Corner5_Bottom, Corners.Corner7_Left))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_Zwr37_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr37_1.Click
        Try
            Dim pw As PlanszaCtrl = WezPlanszaCtrl()
            If Not pw Is Nothing Then
                ' Same first pair as Zwr37_5, with top as the third corner.
                pw.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.zwrotnica_37_1, New Switch(Corners.Corner3_Right, Corners.Corner7_Left, Corners.Corner1_Top))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_Zwr51_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr51_3.Click
        Try
            Dim pw As PlanszaCtrl = WezPlanszaCtrl()
            If Not pw Is Nothing Then
                ' Same first pair as Zwr51_7, with right as the third corner.
                pw.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.zwrotnica_51_3, New Switch(Corners.Corner5_Bottom, Corners.Corner1_Top, Corners.Corner3_Right))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_Zwr73_5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr73_5.Click
        Try
            Dim pw As PlanszaCtrl = WezPlanszaCtrl()
            If Not pw Is Nothing Then
                ' Same first pair as Zwr73_1, with bottom as the third corner.
                pw.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.zwrotnica_73_5, New Switch(Corners.Corner7_Left, Corners.Corner3_Right, Corners.Corner5_Bottom))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_TorKoniec1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_TorKoniec1.Click
        Try
            Dim pw As PlanszaCtrl = WezPlanszaCtrl()
            If Not pw Is Nothing Then
                ' A track end takes a single corner; this button only offers the end that opens at
                ' the top.
                pw.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.torKoniec_1, New PlanszaTorKoniec(Corners.Corner1_Top))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
