Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports WelraTix
Imports VelteVo

' The main window as My.Application starts it: Form_Start made and shown (OnLoad makes a new
' engine, Shown opens the layout given as the first argument, else the last one from the
' registry, else a new one), and the File menu's own actions (Save as, New, Open).
' The registry key is the program's own (the test domain has no entry assembly, so
' Application.CompanyName/ProductName come from VelteVo): its values are put back after each test.
<TestFixture>
Public Class Form_StartTests

    Private m_Form As Form_Start
    Private m_Dir As String
    Private m_Registry As Dictionary(Of String, Object)
    Private m_Watchdog As System.Windows.Forms.Timer
    ' Modal windows other than the demo notice (Form_Bob), e.g. error message boxes.
    Private m_Boxes As List(Of String)
    ' The file name the next file dialog gets, as typed by the user.
    Private m_FileAnswer As String

    <SetUp>
    Public Sub SetUp()
        m_Dir = Path.Combine(Path.GetTempPath(), "VelteVoStart_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(m_Dir)
        Dim reg = Form_Start.WezUserAppDataRegistry()
        m_Registry = reg.GetValueNames().ToDictionary(Function(n) n, Function(n) reg.GetValue(n))
        reg.SetValue(Form_Start.REG_OSTATNIAPLANSZA, "")
        m_Boxes = New List(Of String)
        m_Watchdog = New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler m_Watchdog.Tick, AddressOf AnswerModal
        m_Watchdog.Start()
    End Sub

    <TearDown>
    Public Sub TearDown()
        If m_Form IsNot Nothing AndAlso Not m_Form.IsDisposed Then m_Form.Close() : m_Form.Dispose()
        m_Watchdog.Dispose()
        Dim reg = Form_Start.WezUserAppDataRegistry()
        For Each n In reg.GetValueNames()
            reg.DeleteValue(n)
        Next
        For Each kv In m_Registry
            reg.SetValue(kv.Key, kv.Value)
        Next
        Directory.Delete(m_Dir, True)
    End Sub

    ' Closes the demo notice as the user would; a file dialog gets m_FileAnswer typed in and is
    ' accepted; any other modal window is noted and cancelled.
    Private Sub AnswerModal(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms
            If Not f.Modal Then Continue For
            If TypeOf f Is Form_Bob Then
                f.DialogResult = DialogResult.OK
            ElseIf m_FileAnswer IsNot Nothing AndAlso TypeOf f.AcceptButton Is Button Then
                Dim name = AllControls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                name.Text = m_FileAnswer
                m_FileAnswer = Nothing
                CType(f.AcceptButton, Button).PerformClick()
            Else
                Dim msg = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                m_Boxes.Add(f.Text & ": " & If(msg Is Nothing, f.GetType().Name, CStr(msg.GetValue(f))))
                f.DialogResult = DialogResult.Cancel
            End If
            Return
        Next
    End Sub

    Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ' Starts the main window as the program does, with args as its command line, and waits until
    ' its Shown handler has run.
    Private Sub Start(ParamArray args() As String)
        Dim app = GetType(Form_Start).Assembly.GetType("VelteVo.My.MyProject").GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(app, New ReadOnlyCollection(Of String)(args))
        m_Form = New Form_Start()
        Dim shown As Boolean
        AddHandler m_Form.Shown, Sub() shown = True
        m_Form.Show()
        Dim until = Date.Now.AddSeconds(20)
        Do Until shown OrElse Date.Now > until
            Application.DoEvents()
        Loop
        Assert.That(shown, [Is].True)
    End Sub

    ' A layout with a track on sheet 1, a renamed sheet 2 and two trains.
    Private Shared Sub FillLayout(e As DccEngine)
        e.Sheets(0).Cells_Set(1, 2, New PlanszaTor(Corners.Corner7_Left, Corners.Corner3_Right))
        e.Sheets(1).Name = "Yard"
        For Each t In {"BR 52", "ET 22"}
            e.Trains.AddNew().Name = t
        Next
    End Sub

    Private Sub AssertFilledLayout()
        Dim e = m_Form.Engine
        Assert.That(e.Sheets.Select(Function(s) s.Name), [Is].EqualTo({"Sheet", "Yard"}))
        Assert.That(e.Sheets(0).Cells_Get(1, 2), [Is].TypeOf(Of PlanszaTor)())
        Assert.That(e.Trains.Select(Function(t) t.Name), [Is].EqualTo({"BR 52", "ET 22"}))
        Assert.That(Tabs().Select(Function(p) p.Text), [Is].EqualTo({"1 - Sheet", "2 - Yard"}))
    End Sub

    Private Function Tabs() As TabPage()
        Return CType(m_Form.Controls.Find("TabControl", True)(0), TabControl).TabPages.Cast(Of TabPage)().ToArray()
    End Function

    Private Function SaveAs(file As String) As Boolean
        m_FileAnswer = file
        Return m_Form.Wykonaj_Zapisz(True)
    End Function

    <Test>
    Public Sub Start_NoLayout_ShowsNewEmptyLayoutWithSheetTabsAndEngineList()
        Start()

        Assert.That(m_Boxes, [Is].Empty)
        Dim e = m_Form.Engine
        Assert.That(e.Trains, [Is].Empty)
        Assert.That(Tabs().Select(Function(p) CType(p.Controls(0), PlanszaCtrl).Sheet), [Is].EqualTo(e.Sheets))
        Dim list = CType(m_Form.Controls.Find("LokomotywyCtrl", True)(0), Plansza_Lokomotywy)
        Assert.That(list.Engine, [Is].SameAs(e))
        Assert.That(m_Form.Text, Does.EndWith(" (demo)"))
    End Sub

    <Test>
    Public Sub SaveAs_New_Open_ReadsTheSameSheetsAndTrainsBack()
        Start()
        FillLayout(m_Form.Engine)
        Dim file = Path.Combine(m_Dir, "layout.plansza")

        Assert.That(SaveAs(file), [Is].True)
        Assert.That(System.IO.File.Exists(Path.Combine(m_Dir, "layout.stan")), [Is].True)
        m_Form.Wykonaj_Nowy()
        Assert.That(m_Form.Engine.Trains, [Is].Empty)
        m_Form.Wykonaj_Otworz(file)

        AssertFilledLayout()
        Assert.That(Form_Start.WezUserAppDataRegistry().GetValue(Form_Start.REG_MRU & "1"), [Is].EqualTo(file))
        Assert.That(m_Boxes, [Is].Empty)
    End Sub

    ' The board last clicked (drawn on) holds the focus while its tab goes away.
    <Test>
    Public Sub New_WhileABoardHasTheFocus_MakesTheNewLayout()
        Start()
        Dim board = Tabs()(0).Controls(0)
        board.Select()

        m_Form.Wykonaj_Nowy()

        Assert.That(Tabs().Select(Function(p) CType(p.Controls(0), PlanszaCtrl).Sheet), [Is].EqualTo(m_Form.Engine.Sheets))
    End Sub

    <Test>
    Public Sub NextStart_ReopensTheLayoutSavedInTheLast()
        Start()
        FillLayout(m_Form.Engine)
        SaveAs(Path.Combine(m_Dir, "layout.plansza"))
        m_Form.Close()

        Start()

        AssertFilledLayout()
        Assert.That(m_Boxes, [Is].Empty)
    End Sub

    ' Help > About: with no licence the box says DEMO, and no licence-engine error.
    <Test>
    Public Sub About_ShowsDemoWithoutLicenceError()
        Dim about As New Form_About With {.MoznaZamknac = True}
        about.Show()
        Dim text = CType(about.Controls.Find("TextBox_Licencja", True)(0), TextBox).Text
        about.Dispose()

        Assert.That(text.Trim(), [Is].EqualTo("DEMO"))
    End Sub

    <Test>
    Public Sub Start_WithLayoutArgument_OpensIt()
        Dim e As New DccEngine()
        FillLayout(e)
        Dim file = Path.Combine(m_Dir, "given.plansza")
        e.Save(file)

        Start(file)

        AssertFilledLayout()
        Assert.That(m_Form.Text, Does.Contain("given"))
        Assert.That(m_Boxes, [Is].Empty)
    End Sub

End Class
