Imports System.Reflection
Imports System.Windows.Forms
Imports WelraTix
Imports VelteVo

' The engine list window (Locomotives > Engine list) opened as Form_Start opens it, over an engine
' made as Form_Start makes it; the controls are reached by name and driven as a user would. The
' engine import and profiling windows are opened over the same engine.
<TestFixture>
Public Class Form_LokomotywyTests


    Private m_Engine As DccEngine
    Private m_Form As Form_Lokomotywy

    <SetUp>
    Public Sub SetUp()
        m_Engine = New DccEngine()
        m_Engine.Init(New NoLog, True)
        m_Form = New Form_Lokomotywy
        m_Form.Engine = m_Engine
        m_Form.AktLokomotywa = m_Engine.CurrentTrainUI
        m_Form.Show()
    End Sub

    <TearDown>
    Public Sub TearDown()
        m_Form.Dispose()
        m_Engine.Shutdown()
    End Sub

    Private Function Ctl(Of T As Control)(name As String) As T
        Return CType(m_Form.Controls.Find(name, True)(0), T)
    End Function

    ' What leaving the control does: its Validated event.
    Private Shared Sub Validate(c As Control)
        GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    Private Function Names() As String()
        Return m_Engine.Trains.Select(Function(t) t.Name).ToArray()
    End Function

    <Test>
    Public Sub Add_NameAndAddressTypedAndValidated_AreInTrains()
        Ctl(Of Button)("Button_Dodaj").PerformClick()
        Ctl(Of TextBox)("TextBox_Nazwa").Text = "BR 01"
        Validate(Ctl(Of TextBox)("TextBox_Nazwa"))
        Ctl(Of NumericUpDown)("TextBox_Adres").Value = 17
        Validate(Ctl(Of NumericUpDown)("TextBox_Adres"))

        Assert.That(m_Engine.Trains.Count, [Is].EqualTo(1))
        Assert.That(m_Form.AktLokomotywa, [Is].SameAs(m_Engine.Trains(0)))
        Assert.That(m_Engine.Trains(0).Name, [Is].EqualTo("BR 01"))
        Assert.That(m_Engine.Trains(0).Address, [Is].EqualTo(17))
    End Sub

    <Test>
    Public Sub Up_MovesTheSelectedEngineUp()
        For i = 1 To 3
            Ctl(Of Button)("Button_Dodaj").PerformClick()
        Next
        Dim g As New TrainGroup("Freight")
        m_Engine.TrainGroups.Add(g)
        m_Engine.Trains(2).TrainGroups.Add(g)
        Ctl(Of Button)("Button_WGore").PerformClick()

        Assert.That(Names(), [Is].EqualTo({"New engine", "New engine3", "New engine2"}))
        Assert.That(m_Engine.Trains(1).TrainGroups, [Is].EqualTo({g}))
        Assert.That(Ctl(Of ListBox)("ListBox_Lokomotywy").SelectedItem, [Is].SameAs(m_Engine.Trains(1)))
    End Sub

    <Test>
    Public Sub Delete_RemovesTheSelectedEngine()
        For i = 1 To 3
            Ctl(Of Button)("Button_Dodaj").PerformClick()
        Next
        Ctl(Of ListBox)("ListBox_Lokomotywy").SelectedIndex = 1
        Ctl(Of Button)("Button_Usun").PerformClick()

        Assert.That(Names(), [Is].EqualTo({"New engine", "New engine3"}))
        Assert.That(m_Form.AktLokomotywa, [Is].SameAs(Ctl(Of ListBox)("ListBox_Lokomotywy").SelectedItem))
    End Sub

    <Test>
    Public Sub OnOffBox_ChangesTheFunctionType()
        Ctl(Of Button)("Button_Dodaj").PerformClick()
        Dim t As Train = m_Engine.Trains(0)

        Ctl(Of CheckBox)("CheckBox_F0_OnOff").Checked = False
        Assert.That(t.FunctionType(0), [Is].EqualTo(Train.FunctionTypes.Momentalna))
        Ctl(Of CheckBox)("CheckBox_F0_OnOff").Checked = True
        Assert.That(t.FunctionType(0), [Is].EqualTo(Train.FunctionTypes.OnOff))
        Ctl(Of CheckBox)("CheckBox_F0").Checked = False
        Assert.That(t.FunctionType(0), [Is].EqualTo(Train.FunctionTypes.Brak))
    End Sub

    ' Selecting an engine shows its own values and writes nothing into it or the one left.
    <Test>
    Public Sub Select_LoadsTheEngineWithoutChangingEither()
        Ctl(Of Button)("Button_Dodaj").PerformClick()
        Ctl(Of CheckBox)("CheckBox_F2").Checked = False
        Ctl(Of Button)("Button_Dodaj").PerformClick()
        Dim t1 As Train = m_Engine.Trains(0), t2 As Train = m_Engine.Trains(1)

        Ctl(Of ListBox)("ListBox_Lokomotywy").SelectedItem = t1

        Assert.That(m_Form.AktLokomotywa, [Is].SameAs(t1))
        Assert.That(Ctl(Of NumericUpDown)("TextBox_Adres").Value, [Is].EqualTo(t1.Address))
        Assert.That(Ctl(Of CheckBox)("CheckBox_F2").Checked, [Is].False)
        Assert.That(Ctl(Of CheckBox)("CheckBox_F2_OnOff").Enabled, [Is].False)
        Assert.That(t1.FunctionType(2), [Is].EqualTo(Train.FunctionTypes.Brak))
        Assert.That(t2.FunctionType(2), [Is].EqualTo(Train.FunctionTypes.OnOff))
    End Sub

    ' Tab Groups: the group selected and moved up twice is moved up twice.
    <Test>
    Public Sub GroupUpTwice_MovesTheSameGroupTwice()
        Ctl(Of Button)("Button_Dodaj").PerformClick()
        Dim t As Train = m_Engine.Trains(0)
        For Each n In {"A", "B", "C"}
            Dim g As New TrainGroup(n)
            m_Engine.TrainGroups.Add(g)
            t.TrainGroups.Add(g)
        Next
        Dim page = Ctl(Of TabPage)("TabPage3")
        CType(page.Parent, TabControl).SelectedTab = page
        Ctl(Of ListBox)("Groups_ListBox").SelectedIndex = 2
        Ctl(Of Button)("MoveUp_Button").PerformClick()
        Ctl(Of Button)("MoveUp_Button").PerformClick()

        Assert.That(t.TrainGroups.Select(Function(g) g.Name), [Is].EqualTo({"C", "A", "B"}))
    End Sub

    ' Locomotives > Import: a file exported from an engine with no locomotives lists none (read on
    ' a thread of its own, so that a reading that never ends fails the test).
    <Test>
    Public Sub XMLImport_FileWithNoEngines_ListsNone()
        Dim file = IO.Path.GetTempFileName()
        m_Engine.SaveToXML_Trains(file, Nothing)
        Dim items As Integer = -1
        Dim th As New Threading.Thread(Sub()
                                           Using f As New Form_Lok_XMLImport With {.myEngine = m_Engine}
                                               CType(f.Controls.Find("myFileNameCtrl1", True)(0), CydaRioWin.Util_FileNameCtrl).myFileName = file
                                               items = CType(f.Controls.Find("myCheckedListBox1", True)(0), CheckedListBox).Items.Count
                                           End Using
                                       End Sub) With {.IsBackground = True}
        th.Start()
        Dim ended = th.Join(10000)
        If Not ended Then th.Abort()
        IO.File.Delete(file)

        Assert.That(ended, [Is].True)
        Assert.That(items, [Is].EqualTo(0))
    End Sub

    ' Profiling: choosing a place on another system than the place shown keeps its sensor.
    <Test>
    Public Sub Profiling_SelectPlaceOnOtherSystem_KeepsItsSensor()
        Dim places As New List(Of ProfillingPlace), sensors As New List(Of SystemElementBaza)
        For i = 0 To 1
            Dim s As DDW.DDWSystem = ListaFabrykSystemow.WezListe().OfType(Of DDW.DDWFabryka)().First().Nowy()
            s.Engine = m_Engine
            sensors.Add(New DDW.DDWFeedback With {.System = s, .Adres = 11 + i})
            Dim p As New ProfillingPlace With {.Engine = m_Engine}
            p.System(0) = s
            p.Czujka(0) = sensors(i)
            places.Add(p)
        Next
        Using f As New Form_Profilowanie With {.Engine = m_Engine}
            f.Show()
            CType(f.Controls.Find("ListBox_MiejscaProfilowania", True)(0), ListBox).SelectedIndex = 1
            Assert.That(CType(f.Controls.Find("ComboBox_Czujka0", True)(0), ComboBox).SelectedItem, [Is].SameAs(sensors(1)))
        End Using
        Assert.That(places.Select(Function(p) p.Czujka(0)), [Is].EqualTo(sensors))
    End Sub

End Class
