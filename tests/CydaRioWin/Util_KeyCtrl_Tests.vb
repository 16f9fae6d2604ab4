Imports System.Windows.Forms
Imports CydaRioWin

<TestFixture>
Public Class Util_KeyCtrl_Tests

    Private Class KeyCtrl
        Inherits Util_KeyCtrl
        Public Sub Nacisnij(ByVal e As KeyEventArgs)
            OnKeyDown(e)
        End Sub
    End Class

    Public Class Element
        Public Property Key_Key As Integer
        Public Property Key_Modifiers As Integer
    End Class

    ' Form_Start matches a shortcut by Key = e.KeyCode and KeyModifiers = e.Modifiers, and
    ' Sheet.Cells_FindByButtonKey by the same pair stored in the element: the pressed Ctrl+Shift+F5
    ' must be stored as exactly that pair, announced once by TextChanged, and shown as text.
    <Test>
    Public Sub PressedKey_IsStoredAsKeyCodeAndModifiers()
        Dim ctl As New KeyCtrl
        Dim Zmiany As Integer = 0
        AddHandler ctl.TextChanged, Sub() Zmiany += 1
        Dim e As New KeyEventArgs(Keys.F5 Or Keys.Control Or Keys.Shift)
        ctl.Nacisnij(New KeyEventArgs(Keys.ControlKey Or Keys.Control))
        ctl.Nacisnij(e)
        Assert.AreEqual(CInt(e.KeyCode), ctl.Key)
        Assert.AreEqual(CInt(e.Modifiers), ctl.KeyModifiers)
        Assert.AreEqual(1, Zmiany)
        StringAssert.Contains("F5", ctl.Text)
    End Sub

    ' Plansza_fSemafor2 binds Key with OnPropertyChanged: a pressed key reaches the signal at once.
    <Test>
    Public Sub PressedKey_ReachesTheBoundElement()
        Dim el As New Element
        Using f As New Form
            Dim ctl As New KeyCtrl
            f.Controls.Add(ctl)
            ctl.DataBindings.Add(New Binding("Key", el, "Key_Key", True, DataSourceUpdateMode.OnPropertyChanged))
            f.Show()
            ctl.Nacisnij(New KeyEventArgs(Keys.G))
            Assert.AreEqual(CInt(Keys.G), el.Key_Key)
        End Using
    End Sub

End Class
