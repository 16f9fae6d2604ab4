Imports System.Drawing
Imports System.Windows.Forms
Imports CydaRioWin

<TestFixture>
Public Class Util_Controls_Tests

    Public Class Swiatlo
        Public Property Color As Color
        Public Typ As Integer
        Public Property IsA As Boolean
            Get
                Return Typ = 1
            End Get
            Set(ByVal value As Boolean)
                If value Then Typ = 1
            End Set
        End Property
        Public Property IsB As Boolean
            Get
                Return Typ = 2
            End Get
            Set(ByVal value As Boolean)
                If value Then Typ = 2
            End Set
        End Property
    End Class

    ' Form_Parametry and the element dialogs apply a colour on ColorChangedEvent; Plansza_fSemafor2
    ' binds Color with OnPropertyChanged, so a picked colour must reach the light as well.
    <Test>
    Public Sub ColorCtrl_NewColor_RaisesColorChangedEvent_AndReachesTheBoundLight()
        Dim L As New Swiatlo With {.Color = Color.Red}
        Using f As New Form
            Dim ctl As New Util_ColorCtrl
            f.Controls.Add(ctl)
            ctl.DataBindings.Add(New Binding("Color", L, "Color", True, DataSourceUpdateMode.OnPropertyChanged))
            f.Show()
            Assert.AreEqual(Color.Red, ctl.Color)
            Dim Zdarzenia As Integer = 0
            AddHandler ctl.ColorChangedEvent, Sub(caller As Object, arg As EventArgs) Zdarzenia += 1
            ctl.Color = Color.Lime
            Assert.AreEqual(1, Zdarzenia)
            Assert.AreEqual(Color.Lime, L.Color)
        End Using
    End Sub

    ' Plansza_fSemafor2: the signal type option the user clicks is written to the signal at once.
    <Test>
    Public Sub OurRadioButton_Click_WritesTheChosenOption()
        Dim s As New Swiatlo With {.Typ = 1}
        Using f As New Form
            Dim a As New OurRadioButton, b As New OurRadioButton
            f.Controls.Add(a)
            f.Controls.Add(b)
            a.DataBindings.Add(New Binding("Checked", s, "IsA", True))
            b.DataBindings.Add(New Binding("Checked", s, "IsB", True))
            f.Show()
            b.PerformClick()
            Assert.AreEqual(2, s.Typ)
        End Using
    End Sub

    ' Ctl_ProfilWykresy: after the values are filled, releasing the drawing raises WartoscMax to the
    ' largest value and announces it, so the other chart can take the same scale.
    <Test>
    Public Sub WykresCtrl_Unblocking_RaisesWartoscMaxToTheLargestValue()
        Dim w As New Util_WykresCtrl
        w.BlokujRysowanie = True
        w.MaxX = 28
        w.WartoscMax = 1
        Dim Ogloszone As New List(Of Double)
        AddHandler w.OnWartoscMaxZmieniono, Sub(caller As Object) Ogloszone.Add(CType(caller, Util_WykresCtrl).WartoscMax)
        For i As Integer = 0 To 28
            w.Wartosci(i) = i * 2.5
        Next
        w.BlokujRysowanie = False
        Assert.AreEqual(70.0, w.WartoscMax)
        CollectionAssert.AreEqual(New Double() {70.0}, Ogloszone)
    End Sub

End Class
