''' <summary>
''' Shows a Train's speed profile as two charts, forward in Util_WykresCtrl0 and backward in
''' Util_WykresCtrl1, and labels the column under the mouse. Assigning myLokomotywa calls myRefresh,
''' which suspends drawing and resets both maxima to 1 while BlokujMaxWartosc is set. It then fills
''' every column with speeds converted by cms2kmh, or with zeros when there is no train, and resumes
''' drawing. Whenever either chart reports a changed maximum, both charts are set to the larger one,
''' except while BlokujMaxWartosc is set during that reset.
''' </summary>
Public Class Ctl_ProfilWykresy
    Private BlokujMaxWartosc As Boolean
    Public Property myLokomotywa() As WelraTix.Train
        Get
            Return m_Lokomotywa
        End Get
        Set(ByVal value As WelraTix.Train)
            ' The control refreshes whenever the new value is not Nothing or differs from the
            ' stored one, so reassigning the same Train still redraws; only assigning Nothing over
            ' Nothing does nothing.
            If (m_Lokomotywa IsNot Nothing And value IsNot Nothing) OrElse _
                m_Lokomotywa IsNot value Then
                m_Lokomotywa = value
                myRefresh()
            End If
        End Set
    End Property
    Private m_Lokomotywa As WelraTix.Train

    Public Sub myRefresh()

        ' KONFIGURACJA
        ' POCIĄG Do przodu
        Util_WykresCtrl0.BlokujRysowanie = True
        Util_WykresCtrl0.MaxX = WelraTix.Train.MaxNumberOfColumns 'Właściwość.value 0-27 jest 28 elementow
        Util_WykresCtrl0.KrokX = 5
        Util_WykresCtrl0.KrokY = 20
        Label_Wykres0.Text = ""
        'POCIĄG do tyłu
        Util_WykresCtrl1.BlokujRysowanie = True
        Util_WykresCtrl1.MaxX = WelraTix.Train.MaxNumberOfColumns
        Util_WykresCtrl1.KrokX = Util_WykresCtrl0.KrokX
        Util_WykresCtrl1.KrokY = Util_WykresCtrl0.KrokY
        Label_Wykres1.Text = ""

        ' Rozpoczecie rysowania
        Me.BlokujMaxWartosc = True
        Util_WykresCtrl0.WartoscMax = 1
        Util_WykresCtrl1.WartoscMax = 1
        Me.BlokujMaxWartosc = False

        'Uzupelnienie danymi
        If Me.myLokomotywa IsNot Nothing Then
            ' Dane
            For i As Integer = 0 To WelraTix.Train.MaxNumberOfColumns
                Util_WykresCtrl0.Wartosci(i) = Me.myLokomotywa.cms2kmh( Me.myLokomotywa.Profile_Speed(i, False))
                Util_WykresCtrl1.Wartosci(i) = Me.myLokomotywa.cms2kmh( Me.myLokomotywa.Profile_Speed(i, True))
            Next
        Else
            For i As Integer = 0 To WelraTix.Train.MaxNumberOfColumns
                Util_WykresCtrl0.Wartosci(i) = 0
                Util_WykresCtrl1.Wartosci(i) = 0
            Next
        End If

        ' Wyswietlanie wykresow
        Util_WykresCtrl0.BlokujRysowanie = False
        Util_WykresCtrl1.BlokujRysowanie = False

    End Sub

    ' pokazywanie wykresu, jesli jeden ma wartosc MAX to rysuj drugi
    Private Sub Util_WykresCtrl0_OnWartoscMaxZmieniono(ByVal caller As Object) Handles Util_WykresCtrl0.OnWartoscMaxZmieniono
        ' Both charts share one equalising handler, so a change on either side brings both to the
        ' same maximum.
        Util_WykresCtrl1_OnWartoscMaxZmieniono(caller)
    End Sub
    Private Sub Util_WykresCtrl1_OnWartoscMaxZmieniono(ByVal caller As Object) Handles Util_WykresCtrl1.OnWartoscMaxZmieniono
        If BlokujMaxWartosc Then Return
        Dim max As Double
        ' For example, maxima of 40 and 55 both become 55, so the two charts use one vertical
        ' range.
        max = Math.Max(Util_WykresCtrl0.WartoscMax, Util_WykresCtrl1.WartoscMax)
        Util_WykresCtrl0.WartoscMax = max
        Util_WykresCtrl1.WartoscMax = max
    End Sub

    Private Sub PokazOpisWykresu(ByVal l As Label, ByVal nr As Integer, ByVal DoTylu As Boolean)
        If Me.myLokomotywa Is Nothing Then
            l.Text = ""
        Else
            ' The column index nr is shown as V, followed by the raw profile speed in cm/s and its
            ' km/h conversion, both in the N number format.
            l.Text = String.Format("V={0} cm/s={1:N} km/h={2:N}", _
                                   nr, _
                                   Me.myLokomotywa.Profile_Speed(nr, DoTylu), _
                                   Me.myLokomotywa.cms2kmh(Me.myLokomotywa.Profile_Speed(nr, DoTylu)))
        End If
    End Sub
    Private Sub Util_WykresCtrl0_OnPokazWartoscMyszka(ByVal sender As Object, ByVal x As Integer, ByVal y As Double) Handles Util_WykresCtrl0.OnPokazWartoscMyszka
        PokazOpisWykresu(Label_Wykres0, x, False)
    End Sub

    Private Sub Util_WykresCtrl1_OnPokazWartoscMyszka(ByVal sender As Object, ByVal x As Integer, ByVal y As Double) Handles Util_WykresCtrl1.OnPokazWartoscMyszka
        PokazOpisWykresu(Label_Wykres1, x, True)
    End Sub

End Class
