Imports System.Windows.Forms
Imports WelraTix
Imports VelteVo

' Every window and user control of the program that no other test opens, made as its caller
' makes it (a new engine given the way the caller gives it), shown once and closed. A missing
' resource, a broken layout or a binding error fails the test, whether it is thrown or shown in a
' message box.
' Not here: the windows other tests open (Form_Start, Form_About, Form_Lokomotywy, the element
' dialogs, the routes, timetables and CV sets windows, Plansza_cLokOld, PlanszaCtrl), the parts of a window
' shown with it (Form_Lokomotywy_Groups, AutoPrzejazd_Groups_Ctrl, Plansza_Lokomotywy,
' Plansza_cLoc*Part and SolvaVan's controls inside the dialogs), and ElnoTra's windows (its own
' tests show them).
<TestFixture>
Public Class FormsTests


    ' Signals are placed on a track and replace it with a new cell, so the cell is read back.
    Private Shared Function Tor(e As DccEngine, el As CellBase) As CellBase
        e.Sheets(0).Cells_Set(0, 0, New PlanszaTor(Corners.Corner1_Top, Corners.Corner5_Bottom))
        e.Sheets(0).Cells_Set(0, 0, el)
        Return e.Sheets(0).Cells_Get(0, 0)
    End Function

    ' Binding dialogs list the DCC systems of the engine: one Lenz system.
    Private Shared Function ZSystemem(e As DccEngine) As DccEngine
        CType(ListaFabrykSystemow.WezListe()(0), FabrykaSystemu).Nowy().Engine = e
        Return e
    End Function

    Private Shared Function Blok(e As DccEngine) As Block
        Dim b As New Block With {.Engine = e}
        Tor(e, New PlanszaTor(Corners.Corner1_Top, Corners.Corner5_Bottom)).Block = b
        Return b
    End Function

    Private Shared Function Zwrotnica(e As DccEngine) As Switch
        Return Tor(e, New Switch(Corners.Corner7_Left, Corners.Corner3_Right, Corners.Corner2_RightTop))
    End Function

    Private Shared ReadOnly Okna As New Dictionary(Of String, Func(Of DccEngine, Control)) From {
        {"AutoPrzejazd__Form", Function(e) New AutoPrzejazd__Form With {.Engine = e}},
        {"AutoPrzejazd_Bloki_Form", Function(e) New AutoPrzejazd_Bloki_Form With {.Engine = e, .AutoPrzejazd = New AutoRun With {.Engine = e}}},
        {"Ctl_DCCBindings", Function(e) New Ctl_DCCBindings With {.OurEngine = e, .OurPolaczenieZDCC = Blok(e), .OurCellSubItemNo = 1}},
        {"Ctl_DCCBindongs_PolaczZ", Function(e) New Ctl_DCCBindongs_PolaczZ With {.Engine = ZSystemem(e), .Element = Zwrotnica(e), .NrPodelementu = 1}},
        {"Form_Bob", Function(e) New Form_Bob With {.bob = e.Bob}},
        {"Form_CVSet", Function(e) New Form_CVSet With {.myCVSet = e.CVSets.AddNew()}},
        {"Form_CVSetCVValue", Function(e) New Form_CVSetCVValue With {.myList = New CVSetCV().Values}},
        {"Form_CVSets_ImportFromInternet", Function(e) New Form_CVSets_ImportFromInternet},
        {"Form_CVSets_ImportFromJmri", Function(e) New Form_CVSets_ImportFromJmri},
        {"Form_Clock", Function(e) New Form_Clock With {.ourEngine = e}},
        {"Form_EdytorCV", Function(e) New Form_EdytorCV With {.Engine = e}},
        {"Form_Gauges", Function(e) New Form_Gauges With {.Engine = e}},
        {"Form_Lok_XMLEksport", Function(e) New Form_Lok_XMLEksport With {.myEngine = e}},
        {"Form_Lok_XMLImport", Function(e) New Form_Lok_XMLImport With {.myEngine = e}},
        {"Form_Parametry", Function(e) New Form_Parametry With {.DccEngine = e}},
        {"Form_Profilowanie", Function(e) New Form_Profilowanie With {.Engine = e}},
        {"Form_Profilowanie2", Function(e) New Form_Profilowanie2 With {.AktLokomotywa = e.Trains.AddNew()}},
        {"Form_ProfilowanieWizard", Function(e) New Form_ProfilowanieWizard With {.OurCurrLoc = e.Trains.AddNew()}},
        {"Form_Start_OpenRemote", Function(e) New Form_Start_OpenRemote},
        {"Form_TrainGroups", Function(e) New Form_TrainGroups With {.OurTrainGroups = e.TrainGroups}},
        {"Form_TrainTabs", Function(e) New Form_TrainTabs With {.OurTrainTabs = e.TrainTabs}},
        {"ListaLokomotywDlg", Function(e) New ListaLokomotywDlg With {.Engine = e}},
        {"Plansza_cLocTouchPanel", Function(e) New Plansza_cLocTouchPanel With {.OurEngine = e}},
        {"Plansza_fBindEngine", Function(e) New Plansza_fBindEngine With {.ourEngine = e, .ourStartForm = New Form_Start}},
        {"Plansza_fPolaczZ", Function(e) New Plansza_fPolaczZ With {.Element = Zwrotnica(e), .Engine = ZSystemem(e), .NrPodelementu = 1}},
        {"Plansza_fZakladki", Function(e) New Plansza_fZakladki With {.Engine = e}},
        {"SRCPServer_fPodglad", Function(e) New SRCPServer_fPodglad With {.Engine = e}},
        {"Systemy_fDodaj", Function(e) New Systemy_fDodaj},
        {"Systemy_fElementy", Function(e) New Systemy_fElementy With {.Engine = e}},
        {"Systemy_fPodglad", Function(e) New Systemy_fPodglad With {.Engine = e}},
        {"Systemy_fSystemy", Function(e) New Systemy_fSystemy With {.Engine = e}}
    }

    Public Shared ReadOnly Property Nazwy As IEnumerable(Of String)
        Get
            Return Okna.Keys
        End Get
    End Property

    Private m_Bledy As List(Of String)

    Private Sub Blad(sender As Object, e As Threading.ThreadExceptionEventArgs)
        m_Bledy.Add(e.Exception.ToString())
    End Sub

    ''' <summary>
    ''' Shows c (in a window of its own if it is a control) and closes it; every message box or
    ''' other modal window it opens is closed and counted as an error with its text.
    ''' </summary>
    Private Function Pokaz(c As Control, Optional poPokazaniu As Action = Nothing) As List(Of String)
        m_Bledy = New List(Of String)
        Dim f As Form = TryCast(c, Form)
        If f Is Nothing Then
            f = New Form With {.Size = New Drawing.Size(800, 600)}
            c.Dock = DockStyle.Fill
            f.Controls.Add(c)
        End If
        Dim t As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each m As Form In Application.OpenForms
                                   If m.Modal Then
                                       Dim tekst = m.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                       m_Bledy.Add(m.Text & ": " & If(tekst Is Nothing, "", CStr(tekst.GetValue(m))))
                                       m.DialogResult = DialogResult.Cancel
                                       Return
                                   End If
                               Next
                           End Sub
        AddHandler Application.ThreadException, AddressOf Blad
        t.Start()
        Try
            f.Show()
            Application.DoEvents()
            If poPokazaniu IsNot Nothing Then poPokazaniu()
            f.Refresh()
            f.Close()
            Application.DoEvents()
        Catch ex As Exception
            m_Bledy.Add(ex.ToString())
        Finally
            t.Dispose()
            RemoveHandler Application.ThreadException, AddressOf Blad
            f.Dispose()
        End Try
        Return m_Bledy
    End Function

    Private Shared Function NowyEngine() As DccEngine
        Dim e As New DccEngine()
        e.Init(New NoLog, True)
        Return e
    End Function

    <Test, Timeout(20000)>
    Public Sub Okno_OtwieraSieBezBledu(<ValueSource(NameOf(Nazwy))> nazwa As String)
        Assert.That(Pokaz(Okna(nazwa)(NowyEngine())), [Is].Empty)
    End Sub

    ' The trains panel of the main window, given the engine once shown: the first train is
    ' hidden, so the second becomes the current one; a train moved to a new tab is shown there
    ' once its change is reported.
    <Test, Timeout(20000)>
    Public Sub Lokomotywy_WybieraWidocznyIPrzenosiNaKarte()
        Dim e = NowyEngine()
        e.Trains.AddNew().Hidden = True
        Dim lok As Train = e.Trains.AddNew()
        Dim p As New Plansza_Lokomotywy
        Dim aktualny As Train = Nothing
        Dim naKarcie As IEnumerable(Of Train) = Nothing
        Assert.That(Pokaz(p, Sub()
                                 p.Engine = e
                                 aktualny = e.CurrentTrainUI
                                 lok.TrainTab = e.TrainTabs.AddNew()
                                 e.Trains.OnItemChanged(lok)
                                 Dim karty = CType(p.Controls.Find("TabControl", True)(0), TabControl)
                                 naKarcie = karty.TabPages(1).Controls(0).Controls.Cast(Of Plansza_cLokOld).Select(Function(c) c.OurTrain).ToList()
                             End Sub), [Is].Empty)
        Assert.That(aktualny, [Is].SameAs(lok))
        Assert.That(naKarcie, [Is].EqualTo({lok}))
    End Sub

    ' A sheet whose cell size is outside the spin box's designed range keeps that size after OK.
    <Test, Timeout(20000)>
    Public Sub Zakladki_RozmiarPoza100_ZostajePoOK()
        Dim e = NowyEngine()
        e.Sheets(0).CellSizeInPixels = 150
        Dim f As New Plansza_fZakladki With {.Engine = e}
        Assert.That(Pokaz(f, Sub() CType(f.Controls.Find("Button_OK", True)(0), Button).PerformClick()), [Is].Empty)
        Assert.That(e.Sheets(0).CellSizeInPixels, [Is].EqualTo(150))
    End Sub

    ' The settings panel of each DCC system and of each element it can make, as Systemy_fSystemy
    ' and the element dialogs get them from the factories.
    <Test, Timeout(60000)>
    Public Sub PanelSystemu_OtwieraSieBezBledu()
        Dim bledy As New List(Of String)
        Dim e = NowyEngine()
        For Each fab As FabrykaSystemu In ListaFabrykSystemow.WezListe()
            Dim s As SystemBaza = fab.Nowy()
            Dim p As Systemy_fSystemy_ParametryPanel = fab.WezPodformuKonfiguracji(New Systemy_fSystemy With {.Engine = e}, s)
            bledy.AddRange(Pokaz(p, Sub() p.WczytajDane(s)).Select(Function(b) s.Nazwa & ": " & b))
            For Each rodzaj As SystemBaza.DccItemTypes In [Enum].GetValues(GetType(SystemBaza.DccItemTypes))
                For Each el As SystemElementBaza In s.PodajListeNowychElementow(rodzaj)
                    el.System = s
                    Dim pe As Systemy_fWiezi_ParametryPanel = fab.WezPodformuKonfiguracjiElementu(Nothing, el)
                    If pe Is Nothing Then Continue For
                    bledy.AddRange(Pokaz(pe, Sub() pe.WczytajDane(el)).Select(Function(b) el.ToString() & ": " & b))
                Next
            Next
        Next
        ShutDownEngine(e)
        Assert.That(bledy, [Is].Empty)
    End Sub

End Class
