''' <summary>
''' Fills the speed profile of the WelraTix.Train set through OurCurrLoc with an evenly rising ramp.
''' The caller must set OurCurrLoc before showing the form. After the user confirms, steps up to the
''' chosen first step are zeroed. Later steps rise from the minimum to the maximum in both
''' directions, ProfilePresent is set and the form closes.
''' </summary>
Public Class Form_ProfilowanieWizard
    Private m_AktLokomotywa As WelraTix.Train
    Public Property OurCurrLoc() As WelraTix.Train
        Get
            Return Me.m_AktLokomotywa
        End Get
        Set(ByVal Value As WelraTix.Train)
            Me.m_AktLokomotywa = Value
        End Set
    End Property

    Private Sub Form_ProfilowanieWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Makes step 0 the default choice.
            Me.FirstSpeedStep_ComboBox.SelectedIndex = 0
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub CalculateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalculateButton.Click
        Try
            ' Choosing No leaves the profile untouched and keeps the wizard open.
            If MessageBox.Show(Me, My.Resources.Form_ProfilowanieWizard_BeforeStart, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                With Me.OurCurrLoc
                    ' Zeroes every step from 0 up to and including the selected index.
                    For i = 0 To Me.FirstSpeedStep_ComboBox.SelectedIndex
                        .Profile_Speed(i, False) = 0.0
                        .Profile_Speed(i, True) = 0.0
                    Next
                    ' The divisor counts gaps, not steps. With item 0, minimum 10 and maximum 37
                    ' there are 27 gaps of 1, so step 1 is 10 and step 28 is 37. With the last
                    ' item selected there are no gaps, so no division is done and only the top step
                    ' is set, to the maximum.
                    Dim LiczbaPrzerw As Integer = 28 - Me.FirstSpeedStep_ComboBox.SelectedIndex - 1
                    Dim RoznicaKrokow As Double = If(LiczbaPrzerw > 0, CDbl((Me.MaxSpeed_NumericUpDown.Value - Me.MinSpeed_NumericUpDown.Value) / LiczbaPrzerw), 0.0)
                    Dim PoprzedniaWartosc As Double = Me.MinSpeed_NumericUpDown.Value
                    ' With index 3, minimum 20 and maximum 44, there are 24 gaps of 1. Steps 0–3
                    ' are 0, step 4 is 20 and step 28 is 44.
                    For i = Me.FirstSpeedStep_ComboBox.SelectedIndex + 1 To 28
                        .Profile_Speed(i, False) = PoprzedniaWartosc
                        .Profile_Speed(i, True) = PoprzedniaWartosc
                        PoprzedniaWartosc += RoznicaKrokow
                    Next
                    ' Step 28 is set straight to the maximum so the top step is exact, whatever
                    ' the running sum has reached.
                    .Profile_Speed(28, False) = Me.MaxSpeed_NumericUpDown.Value
                    .Profile_Speed(28, True) = Me.MaxSpeed_NumericUpDown.Value
                    .ProfilePresent = True
                End With
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
