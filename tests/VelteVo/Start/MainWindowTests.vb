Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports VelteVo

' The main window's log pane and its Design > Parameters dialog, driven as a user's clicks would.
' The window is started as My.Application starts it, with no argument and no last layout (the
' registry value that Shown clears is put back afterwards).
<TestFixture>
Public Class MainWindowTests

    Private m_Form As Form_Start
    Private m_LastLayout As Object
    Private m_Watchdog As System.Windows.Forms.Timer
    ' What the user does in the Parameters dialog once it is open.
    Private m_InParameters As Action(Of Form)

    <SetUp>
    Public Sub SetUp()
        Dim reg = Form_Start.WezUserAppDataRegistry()
        m_LastLayout = reg.GetValue(Form_Start.REG_OSTATNIAPLANSZA, "")
        reg.SetValue(Form_Start.REG_OSTATNIAPLANSZA, "")
        Dim proj = GetType(Form_Start).Assembly.GetType("VelteVo.My.MyProject")
        GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(proj.GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), New ReadOnlyCollection(Of String)({}))
        ' The demo notice is closed as the user would; the Parameters dialog gets m_InParameters.
        m_Watchdog = New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler m_Watchdog.Tick, AddressOf AnswerModal
        m_Watchdog.Start()
        m_Form = New Form_Start()
        ' The program's main window is My.Forms.Form_Start, which its dialogs call back.
        Dim forms = proj.GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        forms.GetType().GetField("m_Form_Start").SetValue(forms, m_Form)
        ' Mono raises Shown within Show: it makes the new layout, whose demo notice is closed.
        m_Form.Show()
    End Sub

    <TearDown>
    Public Sub TearDown()
        ShutDownEngine(m_Form.Engine)
        m_Form.Dispose()
        m_Watchdog.Dispose()
        Form_Start.WezUserAppDataRegistry().SetValue(Form_Start.REG_OSTATNIAPLANSZA, m_LastLayout)
    End Sub

    Private Sub AnswerModal(sender As Object, e As EventArgs)
        Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Modal)
        If TypeOf f Is Form_Bob Then
            f.DialogResult = DialogResult.OK
        ElseIf TypeOf f Is Form_Parametry AndAlso m_InParameters IsNot Nothing Then
            Dim act = m_InParameters
            m_InParameters = Nothing
            act(f)
        End If
    End Sub

    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    <Test>
    Public Sub LogPane_RightClick_ShowsLogMenuWhoseItemEmptiesTheLog()
        Dim log = Ctl(Of TextBox)(m_Form, "Log_TextBox")
        m_Form.Log_SendProgress("Loading", 50)
        ' The box's built-in menu (Control.context_menu) would come first, in a loop that holds the
        ' test. A right click reaches the box as WM_CONTEXTMENU, sent on the button's release.
        Assert.That(GetType(Control).GetField("context_menu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(log), [Is].Null)
        Dim wndProc = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
        wndProc.Invoke(log, {Message.Create(log.Handle, &H7B, log.Handle, IntPtr.Zero)})
        Dim menu = log.ContextMenuStrip
        Assert.That(menu.Visible, [Is].True)
        menu.Items(0).PerformClick()
        Assert.That(log.Text, [Is].Empty)
    End Sub

    <Test>
    Public Sub Parameters_TransferTableColours_KeptOnTransferTable()
        Dim par = m_Form.Engine.Parameters
        par.TransferTable_BudkaEcho = Color.Navy
        Dim shown As Color
        ' The dialog shows the transfer table's colour; the user picks two new ones and presses OK.
        m_InParameters = Sub(dlg)
                             shown = Ctl(Of CydaRioWin.Util_ColorCtrl)(dlg, "TransferTable_BudkaEcho_Color").Color
                             Ctl(Of CydaRioWin.Util_ColorCtrl)(dlg, "TransferTable_BudkaEcho_Color").Color = Color.Orange
                             Ctl(Of CydaRioWin.Util_ColorCtrl)(dlg, "TransferTable_odcinekColor_Color").Color = Color.Green
                             Ctl(Of Button)(dlg, "Button_OK").PerformClick()
                         End Sub
        Dim design = CType(m_Form.MainMenuStrip.Items("ProjektowanieToolStripMenuItem"), ToolStripMenuItem)
        design.DropDownItems("ParametryToolStripMenuItem").PerformClick()

        Assert.That(shown, [Is].EqualTo(Color.Navy))
        Assert.That({par.TransferTable_BudkaEcho, par.TransferTable_odcinekColor}, [Is].EqualTo({Color.Orange, Color.Green}))
        Assert.That({par.Turntable_BudkaEcho, par.Turntable_odcinekColor}, [Is].EqualTo({Color.White, Color.Violet}))
    End Sub

End Class
