Imports System.Drawing
Imports System.Windows.Forms
Imports WelraTix
Imports VelteVo

' Job 6: in design mode a double-click on an element of the board opens its dialog; a value the
' user changes there is in the element after OK. Each element is placed as the toolbar places it,
' on a track in cell (1, 1); the track alone, made a block, opens the block's dialog.
<TestFixture>
Public Class ElementDialogsTests


    Private Class Plansza
        Inherits PlanszaCtrl
        Public Sub Klik(clicks As Integer)
            Dim e As New MouseEventArgs(MouseButtons.Left, clicks, 60, 60, 0)
            OnMouseDown(e)
            OnMouseUp(e)
        End Sub
    End Class

    ' The element to place (Nothing: the track made a block), the dialog's control the user
    ' changes, the value given to it, and where the element keeps that value.
    Public Shared ReadOnly Property Elementy As IEnumerable(Of TestCaseData)
        Get
            Dim nazwa As Func(Of CellBase, Object) = Function(c) c.Name
            Return {
                New TestCaseData(Nothing, "TextBox_Nazwa", "B7", New Func(Of CellBase, Object)(Function(c) c.Block.Name)).SetName("Blok"),
                New TestCaseData(New Switch(Corners.Corner1_Top, Corners.Corner5_Bottom, Corners.Corner3_Right), "TextBox_Nazwa", "Z7", nazwa).SetName("Rozjazd"),
                New TestCaseData(New Switch(Corners.Corner1_Top, Corners.Corner5_Bottom, Corners.Corner0_LeftTop, Corners.Corner4_RightBottom, Switch.Types.CrossSwitch_1Motor, Switch.Types2.Normal), "TextBox_Nazwa", "A7", nazwa).SetName("RozjazdAngielski"),
                New TestCaseData(New Semaphore(Corners.Corner1_Top, Corners.Corner5_Bottom, True), "TextBox_Nazwa", "S7", nazwa).SetName("Semafor"),
                New TestCaseData(New Semaphore2(Corners.Corner1_Top, Corners.Corner5_Bottom, True, 0), "TextBox_Nazwa", "S8", nazwa).SetName("Semafor2"),
                New TestCaseData(New SpeedLimitCell(Corners.Corner1_Top, Corners.Corner5_Bottom), "SpeedLimit0_CheckBox", True, New Func(Of CellBase, Object)(Function(c) CType(c, SpeedLimitCell).IsSpeedLimit(Block.BlockEnds.RightTopEnd))).SetName("SpeedLimit"),
                New TestCaseData(New PlanszaTorSkok(Corners.Corner1_Top), "TextBox_Nazwa", "T7", nazwa).SetName("TorSkok"),
                New TestCaseData(New PlanszaTor(Corners.Corner1_Top, Corners.Corner5_Bottom, Corners.Corner3_Right, Corners.Corner7_Left), "RadioButton_Bezkolizyjne", True, New Func(Of CellBase, Object)(Function(c) Not CType(c, PlanszaTor).IsCollision)).SetName("TorSkrzyzowane"),
                New TestCaseData(New Device(), "TextBox_Nazwa", "U7", nazwa).SetName("Urzadzenie")
            }
        End Get
    End Property

    <TestCaseSource(NameOf(Elementy)), Timeout(20000)>
    Public Sub DwuklikWProjekcie_DialogZmieniaElement(wzor As CellBase, kontrolka As String, wartosc As Object, wElemencie As Func(Of CellBase, Object))
        Dim engine As New DccEngine()
        engine.Init(New NoLog, True)
        Dim sheet As Sheet = engine.Sheets(0)
        Dim bledy As New List(Of String)
        Dim dialog As String = Nothing
        Using p As New Plansza With {.Size = New Size(400, 300), .Sheet = sheet}
            p.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, Nothing, New PlanszaTor(Corners.Corner1_Top, Corners.Corner5_Bottom))
            p.Klik(1)
            If wzor Is Nothing Then
                p.Tryb_Start(PlanszaCtrl.TrybyKursora.trybBlok, Nothing, Nothing)
            Else
                p.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, Nothing, wzor)
            End If
            p.Klik(1)
            p.Tryb_Stop(PlanszaCtrl.TrybyKursora.trybBrak)

            ' The user's part, once the modal dialog is up; any other window (a message box) is
            ' an error.
            Dim t As New System.Windows.Forms.Timer With {.Interval = 300}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If Not f.Modal Then Continue For
                                       If TypeOf f Is Plansza_fZakladki OrElse Not f.GetType().Name.StartsWith("Plansza_f") Then
                                           bledy.Add(f.GetType().Name & " " & f.Text)
                                           f.DialogResult = DialogResult.Cancel
                                       Else
                                           dialog = f.GetType().Name
                                           Dim c As Object = f.Controls.Find(kontrolka, True)(0)
                                           If TypeOf wartosc Is String Then c.Text = wartosc Else c.Checked = wartosc
                                           f.ValidateChildren()
                                           CType(f.Controls.Find("Button_OK", True)(0), Button).PerformClick()
                                       End If
                                       Return
                                   Next
                               End Sub
            t.Start()
            p.Klik(2)
            t.Dispose()
        End Using
        Assert.That(bledy, [Is].Empty)
        Assert.That(dialog, [Is].Not.Null)
        Assert.That(wElemencie(sheet.Cells_Get(1, 1)), [Is].EqualTo(wartosc))
    End Sub

    ' A three-way switch whose second motor's limit is above 100 (the speed boxes take 0 to 1000):
    ' its dialog opens and shows that limit.
    <Test, Timeout(20000)>
    Public Sub Rozjazd_Predkosc150_DialogSieOtwiera()
        Dim engine As New DccEngine()
        engine.Init(New NoLog, True)
        engine.Sheets(0).Cells_Set(0, 0, New PlanszaTor(Corners.Corner1_Top, Corners.Corner5_Bottom))
        engine.Sheets(0).Cells_Set(0, 0, New Switch(Corners.Corner1_Top, Corners.Corner5_Bottom, Corners.Corner3_Right, Corners.Corner7_Left))
        Dim sw As Switch = engine.Sheets(0).Cells_Get(0, 0)
        sw.MaxSpeed(1, Switch.Statuses.NotStraight) = 150
        Using f As New Plansza_fRozjazd With {.OurRozjazd = sw}
            Dim n = CType(f.Controls.Find("MaxSpeed4_NumericUpDown", True)(0), NumericUpDown)
            f.Show()
            Assert.That(n.Value, [Is].EqualTo(150))
        End Using
    End Sub

    ' A signal's switching time of -1 (wait for feedback) typed into its dialog is kept when the
    ' field is left, and the failure time can then be edited.
    <Test, Timeout(20000)>
    Public Sub Semafor_CzasPrzelaczaniaMinus1_WlaczaCzasAwarii()
        Dim engine As New DccEngine()
        engine.Init(New NoLog, True)
        engine.Sheets(0).Cells_Set(0, 0, New PlanszaTor(Corners.Corner1_Top, Corners.Corner5_Bottom))
        engine.Sheets(0).Cells_Set(0, 0, New Semaphore(Corners.Corner1_Top, Corners.Corner5_Bottom, True))
        Dim s As Semaphore = engine.Sheets(0).Cells_Get(0, 0)
        Using f As New Plansza_fSemafor With {.OurSemafor = s}
            f.Show()
            Dim czas = CType(f.Controls.Find("TextBox_czasPrzelaczania", True)(0), NumericUpDown)
            czas.Text = "-1"
            ' What the box does when the user leaves it (or presses Enter) after typing.
            GetType(UpDownBase).GetMethod("ValidateEditText", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(czas, Nothing)
            Assert.That(s.SwitchingTime, [Is].EqualTo(-1))
            Assert.That(f.Controls.Find("TextBox_czasAwarii", True)(0).Enabled, [Is].True)
        End Using
    End Sub

    ' A new signal on a track of a new engine's sheet.
    Private Shared Function NowySemafor2() As Semaphore2
        Dim engine As New DccEngine()
        engine.Init(New NoLog, True)
        engine.Sheets(0).Cells_Set(0, 0, New PlanszaTor(Corners.Corner1_Top, Corners.Corner5_Bottom))
        engine.Sheets(0).Cells_Set(0, 0, New Semaphore2(Corners.Corner1_Top, Corners.Corner5_Bottom, True, 0))
        Return engine.Sheets(0).Cells_Get(0, 0)
    End Function

    ' The new signal's matrix: choosing "on" for a light under a signal gives the light that action,
    ' and the matrix is built again when its tab is chosen again.
    <Test, Timeout(20000)>
    Public Sub Semafor2_Macierz_ZapisujeAkcjeSwiatla()
        Dim s = NowySemafor2()
        Dim swiatlo = s.Cfg.Lights.AddNew()
        s.Cfg.Signals.AddNew()
        Using f As New Plansza_fSemafor2 With {.OurSemaphore2 = s}
            f.Show()
            Dim zakladki = CType(f.Controls.Find("TabControl1", True)(0), TabControl)
            Dim macierz = CType(f.Controls.Find("Matrix_DataGridView", True)(0), DataGridView)
            zakladki.SelectedTab = zakladki.TabPages("Matrix_TabPage")
            macierz.CurrentCell = macierz.Rows(0).Cells(1)
            macierz.BeginEdit(True)
            CType(macierz.EditingControl, ComboBox).SelectedIndex = 1
            macierz.EndEdit()
            zakladki.SelectedIndex = 0
            zakladki.SelectedTab = zakladki.TabPages("Matrix_TabPage")
            Assert.That(swiatlo.Speeds.Single().Action, [Is].EqualTo(Semaphore2Matrix.Actions.LightOn))
            Assert.That(macierz.Rows(0).Cells(1).Value, [Is].EqualTo(CType(macierz.Columns(1), DataGridViewComboBoxColumn).Items(1)))
        End Using
    End Sub

    ' The new signal's Signals tab: choosing "Speed limit" for this signal and for the next one
    ' enables each speed box at once, and the speed typed there is the signal's.
    <Test, Timeout(20000)>
    Public Sub Semafor2_OgraniczeniePredkosci_WlaczaPole()
        Dim s = NowySemafor2()
        Dim sygnal = s.Cfg.Signals.AddNew()
        Using f As New Plansza_fSemafor2 With {.OurSemaphore2 = s}
            f.Show()
            Dim zakladki = CType(f.Controls.Find("TabControl1", True)(0), TabControl)
            zakladki.SelectedTab = zakladki.TabPages("Signals_TabPage")
            For Each rp In {({"RadioButton2", "TextBox1"}), ({"RadioButton9", "TextBox2"})}
                CType(f.Controls.Find(rp(0), True)(0), RadioButton).PerformClick()
                Dim pole = f.Controls.Find(rp(1), True)(0)
                Assert.That(pole.Enabled, [Is].True, rp(1))
                pole.Text = "60"
            Next
            f.ValidateChildren()
        End Using
        Assert.That({sygnal.ThisSignalSpeedLimit, sygnal.NextSignalSpeedLimit}, [Is].EqualTo({60, 60}))
    End Sub

    ' Copying another signal's configuration over this signal's lamps, answered No: the lamps stay.
    <Test, Timeout(20000)>
    Public Sub Semafor2_KopiaOdrzucona_ZostawiaKonfiguracje()
        Dim s = NowySemafor2()
        Dim swiatlo = s.Cfg.Lights.AddNew()
        Using f As New Plansza_fSemafor2 With {.OurSemaphore2 = s}
            f.Show()
            Dim t As New System.Windows.Forms.Timer With {.Interval = 300}
            AddHandler t.Tick, Sub()
                                   For Each m As Form In Application.OpenForms
                                       If m.Modal Then m.DialogResult = DialogResult.No : Return
                                   Next
                               End Sub
            t.Start()
            Dim zakladki = CType(f.Controls.Find("TabControl1", True)(0), TabControl)
            zakladki.SelectedTab = zakladki.TabPages("Predefined_TabPage")
            CType(f.Controls.Find("Pred_CopyFromSem_ComboBox", True)(0), ComboBox).DataSource = {New Semaphore2(Corners.Corner1_Top, Corners.Corner5_Bottom, True, 0)}
            CType(f.Controls.Find("Pred_CopyFromSem_Button", True)(0), Button).PerformClick()
            t.Dispose()
        End Using
        Assert.That(s.Cfg.Lights, [Is].EqualTo({swiatlo}))
    End Sub

End Class
