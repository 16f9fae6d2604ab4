' Owns the DCC engine instance and keeps the main window in step with it. Assigning Engine closes
' the dependent windows, shuts down and unhooks the old engine, then initialises and hooks the new
' one, rebuilds one tab per sheet and applies the layout parameters to the two split containers.
' OnLoad assigns a blank engine, Shown tries to open a layout from the command line or the last
' remembered one and assigns another blank engine only if neither opened, and OnClosing saves if
' needed, drops the engine and stores the window bounds that the constructor reads back. Log
' messages are marshalled to the UI thread with BeginInvoke and written both to the log box and to
' a temp file.
Imports System.Text
Imports System.Threading
Imports VB = Microsoft.VisualBasic
Imports VS = Microsoft.VisualBasic.PowerPacks.Vs
Imports System.ComponentModel

Partial Public Class Form_Start
    Inherits System.Windows.Forms.Form
    Implements CydaRio.ILog

    ''' <summary>
    ''' Stopped at the start of every engine swap, before the old engine is torn down.
    ''' </summary>
    Private WithEvents m_WinTimer As New System.Windows.Forms.Timer

#Region " Property Engine "
    ''' <summary>
    ''' Silnik DCC.
    ''' </summary>
    Public Property Engine() As WelraTix.DccEngine
        Get
            Return m_Engine
        End Get
        Set(ByVal NewEngine As WelraTix.DccEngine)

            'Zamknięcie formularzy.
            If Not OknoPodgladDcc Is Nothing Then OknoPodgladDcc.Close()
            If Not OknoPodgladSRCP Is Nothing Then OknoPodgladSRCP.Close()
            If Not OknoProfilowania Is Nothing Then OknoProfilowania.Close()
            If Not OknoEdytorCV Is Nothing Then OknoEdytorCV.Close()
            If Not OknoCVSets Is Nothing Then OknoCVSets.Close()
            If Not OknoAutoPrzejazdy Is Nothing Then OknoAutoPrzejazdy.Close()
            If Not OknoTimetables Is Nothing Then OknoTimetables.Close()
            If Not OknoTimetables2 Is Nothing Then OknoTimetables2.Close()
            If Not OknoClock Is Nothing Then OknoClock.Close()
            If Not OknoRoutes Is Nothing Then OknoRoutes.Close()
            If Not OknoBindEngineToBlock Is Nothing Then OknoBindEngineToBlock.Close()
            If Not OknoLokomotywyLista Is Nothing Then OknoLokomotywyLista.Close()

            'Jezeli istniejacy silnik to rozlaczenie
            m_WinTimer.Stop()
            ' Teardown runs in a fixed order: designer closed, remote client stopped, engine shut
            ' down, and only then are the handlers removed, so events raised during Shutdown still
            ' reach this form's handlers.
            If Me.m_Engine IsNot Nothing Then
                If Not m_Engine.IsWorkflowAbsent Then
                    ' Without ElnoTra.dll this throws once (logged, IsWorkflowAbsent set); the
                    ' engine is still replaced, as the other workflow calls do.
                    Try
                        m_Engine.LoadWFEngineDesigner().CloseDesigner()
                    Catch ex As Exception
                    End Try
                End If
                If m_Engine.isRemoteMode Then
                    m_Engine.RemoteClient_STOP()
                End If
                m_Engine.Shutdown()
                RemoveHandler m_Engine.AfterPowerStatusChangedEvent, AddressOf Status_DCC_PoZmianie 'Informacja PADLA/PALI
                RemoveHandler m_Engine.Status_WEdycji_PoZmianieEvent, AddressOf Status_WEdycji_PoZmianie 'Informacja Wlaczony/Wylaczony tryb edycji
                RemoveHandler m_Engine.Sheet_AfterPropertyChangeEvent, AddressOf Matryce_ZmienionoEvent
                RemoveHandler m_Engine.AskToBindNewTrainToBlock, AddressOf AskToBindNewTrainToBlock
            End If
            ' The list control and touch panel are detached even when the new value is Nothing, as
            ' it is from OnClosing, so neither keeps the old engine.
            LokomotywyCtrl.Engine = Nothing
            'Panele
            Plansza_cLocTouchPanel1.OurEngine = Nothing

            'Nowy silnik
            m_Engine = NewEngine
            ' If anything below throws, the catch clears the field, the list control and the
            ' shared DccEngine.CurrentEngine and rethrows, so the caller sees the error and the
            ' form is left with no engine rather than a half-initialised one.
            Try

                If Me.m_Engine IsNot Nothing Then
                    'Init of new engine
                    m_Engine.Init(Me, True)
                    AddHandler m_Engine.AfterPowerStatusChangedEvent, AddressOf Status_DCC_PoZmianie 'Informacja PADLA/PALI
                    AddHandler m_Engine.Status_WEdycji_PoZmianieEvent, AddressOf Status_WEdycji_PoZmianie 'Informacja Wlaczony/Wylaczony tryb edycji
                    AddHandler m_Engine.Sheet_AfterPropertyChangeEvent, AddressOf Matryce_ZmienionoEvent
                    AddHandler m_Engine.AskToBindNewTrainToBlock, AddressOf AskToBindNewTrainToBlock
                    ' True makes the splitter distances come from the engine's stored parameters;
                    ' this call sits inside the null check because ZmienionoParametry reads
                    ' Engine.Parameters without one.
                    Me.ZmienionoParametry(True)
                    LokomotywyCtrl.Engine = m_Engine
                End If

                'Panele
                Plansza_cLocTouchPanel1.OurEngine = m_Engine

                'Efekt
                Status_WEdycji_PoZmianie(Nothing, Nothing)
                ' Called with no current sheet, so no tab is selected explicitly; with a Nothing
                ' engine this only empties the tab control.
                StworzZakladki()
                Engine_Parameters_Changed()
                ' The clock window is opened through the same handler as its menu item.
                If Not m_Engine Is Nothing AndAlso m_Engine.Clock_OnStart_Show Then
                    FastClockToolStripMenuItem_Click(Nothing, Nothing)
                End If

                'Bob
                If Not m_Engine Is Nothing AndAlso m_Engine.Bob.CheckLevel(0) AndAlso Not m_DontShowBob Then
                    ' Shown modally, so the setter does not return until the dialog closes; OnLoad
                    ' raises m_DontShowBob around its own first assignment to keep this dialog
                    ' from appearing then.
                    Dim Form As New Form_Bob With {.bob = Me.m_Engine.Bob}
                    Form.ShowDialog(Me)
                End If

            Catch ex As Exception
                ' The shared DccEngine.CurrentEngine is cleared too before the exception is
                ' rethrown.
                m_Engine = Nothing
                LokomotywyCtrl.Engine = Nothing

                WelraTix.DccEngine.CurrentEngine = Nothing
                Throw
            End Try
        End Set
    End Property
#End Region
#Region " New() "
    ''' <summary>
    ''' Window bounds are restored from the registry here, before the form is first shown.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Mono's TextBox holds a built-in ContextMenu, which it shows instead of LogContextMenuStrip.
        Log_TextBox.ContextMenu = Nothing
        'Aktualny rozmiar i pozycja okna.
        Me.OnLoad_UstawRozmiarOkna()
    End Sub
#End Region

#Region " Status_DCC_PoZmianie, Status_WEdycji_PoZmianie - obsługa Engine. "
    ''' <summary>
    ''' The power state is read from m_Engine rather than from the arguments, and m_Engine is used
    ''' without a null check, so this is only valid while an engine is attached, which is when the
    ''' setter has hooked it. Exactly one of the three toolbar buttons and one of the three menu
    ''' items ends up checked for a known state.
    ''' </summary>
    Public Sub Status_DCC_PoZmianie(ByVal caller As Object, ByVal ServerCtx As WelraTix.IRemoteClient.ServerClientCtx)
        Dim Stan As WelraTix.DccEngine.PowerStatuses
        Stan = CType(m_Engine.PowerStatus, WelraTix.DccEngine.PowerStatuses)
        ToolStripButton_PowerOff.Checked = (Stan = WelraTix.DccEngine.PowerStatuses.Status_2PowerOff)
        ToolStripButton_Stop.Checked = (Stan = WelraTix.DccEngine.PowerStatuses.Status_1EmergencyStop)
        ToolStripButton_Go.Checked = (Stan = WelraTix.DccEngine.PowerStatuses.Status_0Normalny)
        ' In the normal state the big button offers STOP in red; in emergency stop or power off it
        ' offers GO in green.
        If Stan = WelraTix.DccEngine.PowerStatuses.Status_0Normalny Then
            With Me.Stop_Button
                .Text = "STOP"
                .BackColor = Color.Red
            End With
        Else
            With Me.Stop_Button
                .Text = "GO"
                .BackColor = Color.LightGreen
            End With
        End If
        OdlaczPradOdTorowToolStripMenuItem.Checked = (Stan = WelraTix.DccEngine.PowerStatuses.Status_2PowerOff)
        ZatrzymajWszystkoToolStripMenuItem.Checked = (Stan = WelraTix.DccEngine.PowerStatuses.Status_1EmergencyStop)
        PowrotDoDzialaniaToolStripMenuItem.Checked = (Stan = WelraTix.DccEngine.PowerStatuses.Status_0Normalny)
    End Sub

    ''' <summary>
    ''' Falls back to not-editing when no engine is attached, which lets the setter call it with
    ''' Nothing arguments after clearing the engine. Every drawing tool, separator and colour picker
    ''' below is shown only in edit mode, then Plansze_Tryb_Stop is called.
    ''' </summary>
    Public Sub Status_WEdycji_PoZmianie(ByVal caller As Object, ByVal arg As System.EventArgs)
        Dim WEdycji As Boolean = False
        If Not Engine Is Nothing Then WEdycji = Engine.EditMode

        ToolStripButton_TrybEdycji.Checked = WEdycji
        ProjektowanieToolStripMenuItem.Visible = WEdycji
        Proste1_ToolStripDropDownButton.Visible = WEdycji
        Luki1_ToolStripDropDownButton.Visible = WEdycji
        Rozjazdy1_ToolStripDropDownButton.Visible = WEdycji
        Rozjazdy2_ToolStripDropDownButton.Visible = WEdycji
        ToolStripDropDownButton_Ang.Visible = WEdycji
        Koniec1_ToolStripDropDownButton.Visible = WEdycji
        Blok1_ToolStripDropDownButton.Visible = WEdycji
        Drawings_ToolStripDropDownButton.Visible = WEdycji
        ToolStripSeparator7.Visible = WEdycji
        ToolStripSeparator1.Visible = WEdycji
        ToolStripButton_Delete.Visible = WEdycji
        ToolStripButton_Przesuwanie.Visible = WEdycji

        Border_ToolStripSeparator.Visible = WEdycji
        Border_ToolStripLabel.Visible = WEdycji
        BorderPen_ToolStripColorPicker.Visible = WEdycji
        Fill_ToolStripSeparator.Visible = WEdycji
        Fill_ToolStripLabel.Visible = WEdycji
        Fill_ToolStripButton.Visible = WEdycji
        FillColor1_ToolStripColorPicker.Visible = WEdycji
        FillColor2_ToolStripColorPicker2.Visible = WEdycji
        FillDirection_ToolStripDropDownButton1.Visible = WEdycji
        Fill2_ToolStripSeparator8.Visible = WEdycji
        Plansze_Tryb_Stop()

    End Sub
#End Region

#Region " Matryce_ZmienionoEvent,  StworzZakladki() "
    ''' <summary>
    ''' Raised by the engine when a sheet property changes; all tabs are rebuilt and the changed
    ''' sheet's tab is reselected.
    ''' </summary>
    Public Sub Matryce_ZmienionoEvent(ByVal Engine As WelraTix.DccEngine, ByVal aktualny As WelraTix.Sheet)
        StworzZakladki(aktualny)
    End Sub

    ''' <summary>
    ''' Tabs are numbered from 1: sheet index 0 named "Yard" gives tab text "1 - Yard", page name
    ''' TabPage1 and board name PlanszaCtrl1.
    ''' </summary>
    Private Sub StworzZakladki(Optional ByVal aktualny As WelraTix.Sheet = Nothing)

        'Usunięcie zakładek
        ' Under Mono, removing the page whose board holds the focus moves the focus to the tab
        ' control while its selection still points at that page, which throws; so the tab control
        ' takes the focus first.
        TabControl.Select()
        TabControl.TabPages.Clear()
        ' The tabs are cleared before this check, so with no engine the tab control ends up empty.
        If Me.Engine Is Nothing Then Exit Sub

        Dim TabPage_Aktualny As TabPage = Nothing
        TabControl.SuspendLayout()

        Dim I, L As Integer
        ' For an empty Sheets array UBound returns -1 and the loop makes no tab.
        L = UBound(Me.m_Engine.Sheets)
        For I = 0 To L
            Dim Sheet_Obiekt As WelraTix.Sheet = Me.m_Engine.Sheets(I)

            'Powstanie zakładki
            Dim P As New TabPage()
            P.Name = "TabPage" & CStr(I + 1)
            P.Text = CStr(I + 1) & " - " & Sheet_Obiekt.Name
            P.TabIndex = I
            ' The match is by reference, so only the very sheet object passed in selects its tab;
            ' with aktualny Nothing no tab matches and the tab control keeps its default
            ' selection.
            If Me.m_Engine.Sheets(I) Is aktualny Then TabPage_Aktualny = P

            Dim C As New PlanszaCtrl()
            C.Dock = DockStyle.Fill
            C.BackColor = Color.White
            C.Location = New Point(0, 0)
            C.Name = "PlanszaCtrl" & (I + 1)
            P.Controls.Add(C)
            Sheet_Obiekt = Nothing

            C.Sheet = Me.m_Engine.Sheets(I)
            TabControl.TabPages.Add(P)
        Next

        'Efekt 
        TabControl.ResumeLayout(True)
        ' Selection is applied after layout resumes and all pages are added.
        If TabPage_Aktualny IsNot Nothing Then TabControl.SelectedTab = TabPage_Aktualny
    End Sub
#End Region

#Region " ZmienionoParametry() "
    ''' <summary>
    ''' With True, each splitter takes its stored distance when that is above zero, otherwise a
    ''' default; with False both splitters are reset to the defaults and the defaults are written
    ''' back into the parameters. The argument is copied to SplitContainer_NiePamietajSzerokosci for
    ''' the duration, so with True the SplitterMoved handlers do not record the distances set here.
    ''' Example, horizontal list: stored width 0 gives 200, stored 350 gives 350, and a touch-panel
    ''' width of 0 gives 520.
    ''' </summary>
    Private Sub ZmienionoParametry(ByVal SzerokoscZParametrow As Boolean)
        SplitContainer_NiePamietajSzerokosci = SzerokoscZParametrow
        Dim lsz As Integer = Engine.Parameters.ListaLokomotywSzerokosc
        Dim touchw As Integer = Engine.Parameters.TouchLockPanel_Width
        Panel_SplitContainer.SuspendLayout()
        ListaLokomotywPoziomoToolStripMenuItem.Checked = Engine.Parameters.ListaLokomotywPoziomo
        ListaLokomotywSkroconaToolStripMenuItem.Checked = Engine.Parameters.ListaLokomotywSkrocona
        TouchEnginePanelToolStripMenuItem.Checked() = Engine.Parameters.TouchLockPanel_Show
        TouchEnginePanelSelectEngineSubpanelToolStripMenuItem.Checked = Engine.Parameters.TouchLockPanel_SelectLockSubpanel
        ' Collapsing Panel1 hides the touch panel when it is switched off.
        TouchLocPanel_SplitContainer.Panel1Collapsed = Not Engine.Parameters.TouchLockPanel_Show
        Plansza_cLocTouchPanel1.Plansza_cLocSelectPart.Visible = Engine.Parameters.TouchLockPanel_SelectLockSubpanel

        'Poziomo
        If Engine.Parameters.ListaLokomotywPoziomo Then
            ' A horizontal locomotive list turns the main splitter horizontal and the touch-panel
            ' splitter vertical, with controls flowing top-down.
            Panel_SplitContainer.Orientation = Orientation.Horizontal
            TouchLocPanel_SplitContainer.Orientation = Orientation.Vertical
            Plansza_cLocTouchPanel1.FlowDirection = FlowDirection.TopDown
            Dim SzerKolumna As Integer 'Szerokość z samymi guzikami.
            If Engine.Parameters.TouchLockPanel_Show Then
                SzerKolumna = 200
            Else
                SzerKolumna = 200
            End If

            'Pierwszy Pane - Splitter przesuwa się z lewej strony. Drugi - Split jest traktowany jako prosty podział 
            '   ekranu i po przesunięciu jest on tylko zapamiętywany. Zatem przesunięcie splittera pomiędzy ekranami
            '   nie wpływa na pierwopoczątkową pozycję.
            Try
                If SzerokoscZParametrow Then
                    If Engine.Parameters.ListaLokomotywSzerokosc > 0 Then
                        Panel_SplitContainer.SplitterDistance = Engine.Parameters.ListaLokomotywSzerokosc
                    Else
                        Panel_SplitContainer.SplitterDistance = SzerKolumna
                    End If
                Else
                    Panel_SplitContainer.SplitterDistance = SzerKolumna 'znalazlo sie bo opcje programu pokazywaly zmiane.
                    Engine.Parameters.ListaLokomotywSzerokosc = Panel_SplitContainer.SplitterDistance
                End If
            Catch ex As InvalidOperationException
                Panel_SplitContainer.SplitterDistance = SzerKolumna
            End Try
            ' Default touch-panel width for the horizontal list layout.
            Dim SzerKolumna2 As Integer = 520
            Try
                If SzerokoscZParametrow Then
                    If Engine.Parameters.TouchLockPanel_Width > 0 Then
                        TouchLocPanel_SplitContainer.SplitterDistance = Engine.Parameters.TouchLockPanel_Width
                    Else
                        TouchLocPanel_SplitContainer.SplitterDistance = SzerKolumna2
                    End If
                Else
                    TouchLocPanel_SplitContainer.SplitterDistance = SzerKolumna2
                    Engine.Parameters.TouchLockPanel_Width = TouchLocPanel_SplitContainer.SplitterDistance
                End If
            Catch ex As InvalidOperationException
                TouchLocPanel_SplitContainer.SplitterDistance = SzerKolumna2
            End Try
            LokomotywyCtrl.FlowDirection = FlowDirection.TopDown
            If OknoLokomotywyLista IsNot Nothing Then OknoLokomotywyLista.Plansza_Lokomotywy1.FlowDirection = FlowDirection.TopDown

            'Pionowo
        Else
            ' The vertical list layout mirrors the branch above with the orientations swapped,
            ' left-to-right flow and a default list width of 260.
            Panel_SplitContainer.Orientation = Orientation.Vertical
            TouchLocPanel_SplitContainer.Orientation = Orientation.Horizontal
            Plansza_cLocTouchPanel1.FlowDirection = FlowDirection.LeftToRight
            Dim SzerKolumna As Integer
            If Engine.Parameters.TouchLockPanel_Show Then
                SzerKolumna = 260
            Else
                SzerKolumna = 260
            End If
            Try
                If SzerokoscZParametrow Then
                    If Engine.Parameters.ListaLokomotywSzerokosc > 0 Then
                        Panel_SplitContainer.SplitterDistance = Engine.Parameters.ListaLokomotywSzerokosc
                    Else
                        Panel_SplitContainer.SplitterDistance = SzerKolumna
                    End If
                Else
                    Panel_SplitContainer.SplitterDistance = SzerKolumna
                    Engine.Parameters.ListaLokomotywSzerokosc = Panel_SplitContainer.SplitterDistance
                End If
            Catch ex As InvalidOperationException
                Panel_SplitContainer.SplitterDistance = SzerKolumna
            End Try
            ' Default touch-panel width for the vertical list layout, 470 against 520 in the other
            ' branch.
            Dim SzerKolumna2 As Integer = 470
            Try
                If SzerokoscZParametrow Then
                    If Engine.Parameters.TouchLockPanel_Width > 0 Then
                        TouchLocPanel_SplitContainer.SplitterDistance = Engine.Parameters.TouchLockPanel_Width
                    Else
                        TouchLocPanel_SplitContainer.SplitterDistance = SzerKolumna2
                    End If
                Else
                    TouchLocPanel_SplitContainer.SplitterDistance = SzerKolumna2
                    Engine.Parameters.TouchLockPanel_Width = TouchLocPanel_SplitContainer.SplitterDistance
                End If
            Catch ex As InvalidOperationException
                TouchLocPanel_SplitContainer.SplitterDistance = SzerKolumna2
            End Try
            LokomotywyCtrl.FlowDirection = FlowDirection.LeftToRight
            If OknoLokomotywyLista IsNot Nothing Then OknoLokomotywyLista.Plansza_Lokomotywy1.FlowDirection = FlowDirection.LeftToRight
        End If
        ' Both lists are refreshed after their flow direction may have changed.
        LokomotywyCtrl.OdswierzListe()
        If OknoLokomotywyLista IsNot Nothing Then OknoLokomotywyLista.Plansza_Lokomotywy1.OdswierzListe()
        Panel_SplitContainer.ResumeLayout(True)
        ' Cleared so that later splitter drags by the user are stored again.
        SplitContainer_NiePamietajSzerokosci = False
    End Sub
#End Region

#Region " Parametry "
    ''' <summary>
    ''' Applies the parameters shown in the main window, currently only whether the Stop button is
    ''' visible; errors are shown in a message box rather than propagated.
    ''' </summary>
    Friend Sub Engine_Parameters_Changed()
        Try
            If Not Me.m_Engine Is Nothing Then
                Stop_Button.Visible = Not Engine.Parameters.HideStopButton
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
#End Region

#Region " PanelSplitContainer - strzezenie rozmiaru kolumny z lokomotywami.  "
    ''' <summary>
    ''' Records a user drag: when the distance differs from the stored width, e.g. a drag from 200
    ''' to 240, ListaLokomotywSzerokosc becomes 240 and the engine is marked Dirty; an unchanged
    ''' distance, or a move made while ZmienionoParametry holds the flag, marks nothing.
    ''' </summary>
    Private Sub Panel_SplitContainer_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Panel_SplitContainer.SplitterMoved
        Try
            If Engine IsNot Nothing Then
                If Not SplitContainer_NiePamietajSzerokosci Then
                    If Engine.Parameters.ListaLokomotywSzerokosc <> Panel_SplitContainer.SplitterDistance Then
                        Engine.Parameters.ListaLokomotywSzerokosc = Panel_SplitContainer.SplitterDistance
                        Engine.Dirty = True
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
#End Region

#Region " TouchLocPanel_SplitContainer - strzezenie szerokosci panelu dotykowego.  "
    ''' <summary>
    ''' Same rule as the locomotive-list splitter, applied to TouchLockPanel_Width.
    ''' </summary>
    Private Sub TouchLocPanel_SplitContainer_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles TouchLocPanel_SplitContainer.SplitterMoved
        Try
            If Engine IsNot Nothing Then
                If Not SplitContainer_NiePamietajSzerokosci Then
                    If Engine.Parameters.TouchLockPanel_Width <> TouchLocPanel_SplitContainer.SplitterDistance Then
                        Engine.Parameters.TouchLockPanel_Width = TouchLocPanel_SplitContainer.SplitterDistance
                        Engine.Dirty = True
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
#End Region

#Region " Open, Close "
    ''' <summary>
    ''' Otwarcie formularza.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        'Tworzę właściwe okno plansze robocze
        LokomotywyCtrl = New Plansza_Lokomotywy
        ' The list control is built here, before MyBase.OnLoad and before the first Engine
        ' assignment, because the Engine setter and ZmienionoParametry both use it.
        LokomotywyCtrl.Dock = DockStyle.Fill
        LokomotywyCtrl.Location = New Point(0, 0)
        LokomotywyCtrl.Name = "LokomotywyCtrl"
        LokomotywyCtrl.Size = New Size(138, 289)
        LokomotywyCtrl.TabIndex = 0
        LokomotywyCtrl.Visible = True
        TouchLocPanel_SplitContainer.Panel2.Controls.Add(LokomotywyCtrl)

        ''''''''''''''''''''''''''''''''''''''''''
        MyBase.OnLoad(e)
        MRU_AktualizujMenu()
        UpdateWindowCaptionAndMenu()

        ''''''''''''''''''''''''''''''''''''''''''
        m_DontShowBob = True
        ' This first blank engine is created with the dialog suppressed; Shown may replace it
        ' afterwards.
        Engine = New WelraTix.DccEngine 'Wczytanie Nowe()
        UpdateWindowCaptionAndMenu()
        m_DontShowBob = False
    End Sub

    ''' <summary>
    ''' Formularz wyświetlony - otwarcie pliku z planszą.
    ''' </summary>
    Private Sub Form_Start_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        'Wczytuję plik z planszą.
        Dim Otwarty As Boolean = False
        ' DodajeInit stays True unless an open succeeds, so a failed open is reported and falls
        ' through to a fresh blank engine.
        Dim DodajeInit As Boolean = True


        'Otwarcie pliku z parametrów startu.
        If My.Application.CommandLineArgs.Count > 0 Then
            Dim NazwaPliku As String = My.Application.CommandLineArgs(0)
            If NazwaPliku IsNot Nothing AndAlso NazwaPliku.Length > 0 Then
                ' Set as soon as a name is given, even if opening then fails, so a failed
                ' command-line open skips the last-layout fallback below.
                Otwarty = True
                Try
                    Wykonaj_Otworz(NazwaPliku)
                    DodajeInit = False
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If
        End If

        If Not Otwarty Then
            Dim KluczUsera As Microsoft.Win32.RegistryKey = WezUserAppDataRegistry()
            ' A missing reopen setting defaults to 1, so reopening the last layout is on unless it
            ' was explicitly stored as 0.
            If KluczUsera.GetValue(REG_OSTATNIAPLANSZA_OTWORZ, 1) <> 0 Then
                Dim NazwaOstatniejPlanszy As String = CStr(KluczUsera.GetValue(REG_OSTATNIAPLANSZA, ""))
                ' The stored name is blanked before the attempt, and this code does not write it
                ' back.
                KluczUsera.SetValue(REG_OSTATNIAPLANSZA, "")
                If NazwaOstatniejPlanszy <> "" Then
                    Otwarty = True
                    Try
                        Wykonaj_Otworz(NazwaOstatniejPlanszy)
                        DodajeInit = False
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try
                End If
            End If
        End If

        'Jeżeli nic nie otwarto - nowa plansza.
        If DodajeInit Then
            Engine = New WelraTix.DccEngine 'Wczytanie Nowe()
            UpdateWindowCaptionAndMenu()
        End If

    End Sub

    ''' <summary>
    ''' Ustawienie okna.
    ''' </summary>
    Public Sub OnLoad_UstawRozmiarOkna()
        ' A missing Window_State reads as -1 and leaves the designer's size and position
        ' untouched.
        Dim KluczUsera As Microsoft.Win32.RegistryKey = WezUserAppDataRegistry()
        Try
            Dim WinState As FormWindowState = CInt(KluczUsera.GetValue("Window_State", -1))
            If WinState <> -1 Then
                Me.SuspendLayout()
                ' For a maximised window only the state is restored; the stored bounds apply to
                ' any other state, with Manual start position so that Left and Top are honoured.
                If WinState <> FormWindowState.Maximized Then
                    Me.StartPosition = FormStartPosition.Manual
                    Me.Left = KluczUsera.GetValue("Window_X", 0)
                    Me.Top = KluczUsera.GetValue("Window_Y", 0)
                    Me.Width = CInt(KluczUsera.GetValue("Window_W", 500))
                    Me.Height = CInt(KluczUsera.GetValue("Window_H", 500))
                End If
                Me.WindowState = WinState
                Me.ResumeLayout(False)
            End If
        Catch ex As Exception
            ' Registry or conversion errors are reported and the window keeps its designer bounds.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Zamknięcie formularza.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Returning False from ZapiszJezeliTrzeba cancels the close.
        If Not Me.ZapiszJezeliTrzeba() Then
            e.Cancel = True
        End If
        If Not e.Cancel AndAlso Not Me.Engine Is Nothing Then
            Me.Engine.DisconnectFromDCCSystems()
            ' Assigning Nothing runs the setter's teardown, closing the dependent windows and
            ' shutting the engine down.
            Me.Engine = Nothing 'Zamknięcie silnika.
        End If
        If Not e.Cancel Then
            MyBase.OnClosing(e)
        End If
        'Zapisanie pozycji.
        Dim KluczUsera As Microsoft.Win32.RegistryKey = WezUserAppDataRegistry()
        ' The bounds are written even when the close was cancelled, and never for a minimised
        ' window, so the last non-minimised bounds stay in the registry. A maximised window's
        ' bounds are saved too but ignored on restore.
        Dim WinState As FormWindowState = Me.WindowState
        If WinState <> FormWindowState.Minimized Then
            KluczUsera.SetValue("Window_X", Me.Left)
            KluczUsera.SetValue("Window_Y", Me.Top)
            KluczUsera.SetValue("Window_W", Me.Width)
            KluczUsera.SetValue("Window_H", Me.Height)
            KluczUsera.SetValue("Window_State", CInt(WinState))
        End If
    End Sub

#Region " TabControl "
    Private Sub TabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl.SelectedIndexChanged
        Try
            ' Each tab switch calls Plansze_Tryb_Stop; errors are shown instead of escaping the
            ' event.
            Plansze_Tryb_Stop()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
#End Region

#End Region

#Region " Obsługa Messages "
    Private m_Log_InProgress As Boolean = False

    ''' <summary>
    ''' BeginInvoke queues Log_Send on the UI thread and returns at once, so callers on other
    ''' threads never touch the controls; it needs the window handle to exist.
    ''' </summary>
    Public Sub Send(ByVal Message As String, ByVal MsgType As CydaRio.ILog.MessageType) Implements CydaRio.ILog.Send
        Dim Log_Send As New Log_Send_Delegate(AddressOf Me.Log_Send)
        Me.BeginInvoke(Log_Send, New Object() {Message, MsgType})
    End Sub
    ''' <summary>
    ''' Each entry is the current time in the default DateTime format, ": " and the message,
    ''' preceded by a line break unless the box is empty, and the same text is appended to the log
    ''' file.
    ''' </summary>
    Private Sub Log_Send(ByVal Message As String, ByVal MsgType As CydaRio.ILog.MessageType)
        Try
            m_Log_InProgress = False

            If Not Message Is Nothing Then
                Dim str As New System.Text.StringBuilder
                If Log_TextBox.TextLength > 0 Then
                    str.Append(vbCrLf)
                End If
                str.Append(System.DateTime.Now.ToString)
                str.Append(": ")
                str.Append(Message)
                Dim msg As String = str.ToString

                Log_TextBox.AppendText(msg)

                Dim NazwaPliku As String
                ' The log file is named after the open layout, e.g. layout "Station.xml" logs to
                ' %Temp%\VelteVoLog_Station.txt. With no layout it logs to VelteVoLog.txt.
                If Len(Me.m_NazwaPliku) > 0 Then
                    NazwaPliku = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "VelteVoLog_" & System.IO.Path.GetFileNameWithoutExtension(Me.m_NazwaPliku) & ".txt")
                Else
                    NazwaPliku = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "VelteVoLog.txt")
                End If
                ' The log file is deleted only on the first message logged during this form's
                ' lifetime; every later message is appended, including after a different layout is
                ' opened.
                If Not Me.m_Log_FileKilled Then
                    Me.m_Log_FileKilled = True
                    System.IO.File.Delete(NazwaPliku)
                End If
                My.Computer.FileSystem.WriteAllText(NazwaPliku, msg, True)
            End If

            ' Messages of type Exclamation or higher expand a collapsed log panel, even when
            ' Message is Nothing.
            If MsgType >= CydaRio.ILog.MessageType.Exclamation Then
                If Main_SplitContainer.Panel2Collapsed Then
                    Main_SplitContainer.Panel2Collapsed = False
                End If
            End If

        Catch ex As System.Exception
            ' Any failure while logging, such as a file error, is shown in a message box titled
            ' Log.
            MessageBox.Show(Me, ex.Message, "Log")
        End Try
    End Sub
    Private m_FillDirection As Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Horizontal
    ''' <summary>
    ''' Marshalled to the UI thread the same way as Send, through Log_SendProgress.
    ''' </summary>
    Public Sub SendProgress(ByVal Message As String, ByVal Percentage As Integer) Implements CydaRio.ILog.SendProgress
        Dim Log_SendProgress As New Log_SendProgress_Delegate(AddressOf Me.Log_SendProgress)
        Me.BeginInvoke(Log_SendProgress, New Object() {Message, Percentage})
    End Sub

#End Region

End Class
