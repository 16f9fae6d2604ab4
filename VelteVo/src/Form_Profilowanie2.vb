' Shows the speed and stop-distance profile of AktLokomotywa in text boxes and writes edits back
' to it. FillValues loads every box and attaches its TextChanged handler. The handlers work out
' the profile entry from the box name: the character after the prefix sets IsPrzod, the next
' character chooses the unit, and the rest is the step number. Speed boxes come in pairs whose
' names differ only in that unit letter, and BlokadaRekurencji keeps the pair in step. After the
' wizard rewrites the speeds, FillValues runs again to refresh the boxes.
Partial Public Class Form_Profilowanie2
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        FillValues()

        MyBase.OnLoad(e)
    End Sub

    Private Sub FillValues()
        'wypełnia dane dotyczące lokomotywy
        Me.CheckBox_JestProfil.Checked = Me.AktLokomotywa.ProfilePresent

        ' Names are read by position after the eight-character "TextBox_" prefix. For example,
        ' "TextBox_Pc5" gives IsPrzod False, the "c" unit and step 5.
        For Each ctrl As Control In TabPage1.Controls
            If ctrl.Name.StartsWith("TextBox_") = True Then
                Dim TextBox As TextBox = ctrl
                Dim IsPrzod As Boolean
                Dim NrKrancowki As Integer
                If TextBox.Name.Substring(8, 1) = "P" Then IsPrzod = False Else IsPrzod = True
                NrKrancowki = CInt(TextBox.Name.Substring(10))
                If TextBox.Name.Substring(9, 1) = "c" Then
                    ' A "c" box shows the stored value as it is. Any other letter shows it passed
                    ' through cms2kmh.
                    TextBox.Text = Me.AktLokomotywa.Profile_Speed(NrKrancowki, IsPrzod)
                Else
                    TextBox.Text = Me.AktLokomotywa.cms2kmh(Me.AktLokomotywa.Profile_Speed(NrKrancowki, IsPrzod))
                End If
                ' Removing the handler before adding it means repeated FillValues calls, as after
                ' the wizard, attach it once only.
                RemoveHandler TextBox.TextChanged, AddressOf TextBox_TextChanged
                AddHandler TextBox.TextChanged, AddressOf TextBox_TextChanged
            End If
        Next

        ' "TextBox2_" has nine characters, so the flag is at index 9 and the step number starts at
        ' index 10.
        For Each ctrl As Control In TabPage2.Controls
            If ctrl.Name.StartsWith("TextBox2_") = True Then
                Dim TextBox As TextBox = ctrl
                Dim IsPrzod As Boolean
                Dim NrKrancowki As Integer
                If TextBox.Name.Substring(9, 1) = "P" Then IsPrzod = False Else IsPrzod = True
                NrKrancowki = CInt(TextBox.Name.Substring(10))
                ' When the distance has no value, the box is left empty.
                If Me.AktLokomotywa.Profile_DistanceToStop(NrKrancowki, IsPrzod).HasValue Then
                    TextBox.Text = Me.AktLokomotywa.Profile_DistanceToStop(NrKrancowki, IsPrzod).Value
                Else
                    TextBox.Text = Nothing
                End If
                RemoveHandler TextBox.TextChanged, AddressOf TextBox2_TextChanged
                AddHandler TextBox.TextChanged, AddressOf TextBox2_TextChanged
            End If
        Next
    End Sub

    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Me.AktLokomotywa Is Nothing Then Exit Sub
            ' The flag is set while the paired box is being updated, so that box's own TextChanged
            ' stops here instead of writing the value back again.
            If Me.BlokadaRekurencji = True Then Exit Sub

            Dim TextBox As TextBox = sender
            Dim IsPrzod As Boolean
            Dim NrKrancowki As Integer
            If TextBox.Name.Substring(8, 1) = "P" Then IsPrzod = False Else IsPrzod = True
            NrKrancowki = CInt(TextBox.Name.Substring(10))

            ' Empty text stores nothing, so the profile keeps its last value.
            If TextBox.Text.Length > 0 Then
                If Not IsNumeric(TextBox.Text) Then
                    'przywraca starą wartość
                    If TextBox.Name.Substring(9, 1) = "c" Then
                        TextBox.Text = Me.AktLokomotywa.Profile_Speed(NrKrancowki, IsPrzod)
                    Else
                        TextBox.Text = Me.AktLokomotywa.cms2kmh(Me.AktLokomotywa.Profile_Speed(NrKrancowki, IsPrzod))
                    End If
                Else
                    Dim Wartosc As Double = CDbl(TextBox.Text)
                    ' Values typed in a non-"c" box go through kmh2cms, so the profile always
                    ' holds the "c" form.
                    If TextBox.Name.Substring(9, 1) <> "c" Then Wartosc = Me.AktLokomotywa.kmh2cms(Wartosc)
                    Me.AktLokomotywa.Profile_Speed(NrKrancowki, IsPrzod) = Wartosc
                    'uaktualnia pole aktywnego pola po drugiej stronie
                    Me.BlokadaRekurencji = True
                    Dim DrugieNazwisko As String
                    ' The paired name swaps index 9 between "c" and "b". Editing "TextBox_Pb5"
                    ' updates "TextBox_Pc5" with the converted value. Editing a "c" box gives the
                    ' "b" box the cms2kmh form of what was just stored.
                    If TextBox.Name.Substring(9, 1) <> "c" Then
                        DrugieNazwisko = TextBox.Name.Substring(0, 9) & "c" & TextBox.Name.Substring(10)
                    Else
                        DrugieNazwisko = TextBox.Name.Substring(0, 9) & "b" & TextBox.Name.Substring(10)
                        Wartosc = Me.AktLokomotywa.cms2kmh(Me.AktLokomotywa.Profile_Speed(NrKrancowki, IsPrzod))
                    End If
                    For Each ctrl As Control In TabPage1.Controls
                        If ctrl.Name = DrugieNazwisko Then
                            ctrl.Text = Wartosc
                            Exit For
                        End If
                    Next
                    Me.BlokadaRekurencji = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
            ' The flag is cleared here too; otherwise a failure between setting and clearing it
            ' would make later edits to speed boxes be ignored.
            Me.BlokadaRekurencji = False
        End Try
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Me.AktLokomotywa Is Nothing Then Exit Sub

            Dim TextBox As TextBox = sender
            Dim IsPrzod As Boolean
            Dim NrKrancowki As Integer
            If TextBox.Name.Substring(9, 1) = "P" Then IsPrzod = False Else IsPrzod = True
            NrKrancowki = CInt(TextBox.Name.Substring(10))

            ' Unlike speeds, an empty distance box clears the stored value to Nothing.
            If TextBox.Text.Length > 0 Then
                If Not IsNumeric(TextBox.Text) Then
                    'przywraca starą wartość
                    If Me.AktLokomotywa.Profile_DistanceToStop(NrKrancowki, IsPrzod).HasValue Then
                        TextBox.Text = Me.AktLokomotywa.Profile_DistanceToStop(NrKrancowki, IsPrzod).Value
                    Else
                        TextBox.Text = Nothing
                    End If
                Else
                    Dim Wartosc As Double = CDbl(TextBox.Text)
                    Me.AktLokomotywa.Profile_DistanceToStop(NrKrancowki, IsPrzod) = Wartosc
                End If
            Else
                Me.AktLokomotywa.Profile_DistanceToStop(NrKrancowki, IsPrzod) = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub CheckBox_JestProfil_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_JestProfil.CheckedChanged
        Try
            If Me.AktLokomotywa Is Nothing Then Exit Sub

            ' Setting Checked inside FillValues also raises this event, which writes back the
            ' value just read.
            Me.AktLokomotywa.ProfilePresent = Me.CheckBox_JestProfil.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        ' Setting DialogResult closes the form when it is shown modally.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Calculator_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calculator_Button.Click
        Try
            Using FormWizard As New Form_ProfilowanieWizard
                ' The wizard gets the same AktLokomotywa reference and writes its results onto it.
                FormWizard.OurCurrLoc = Me.AktLokomotywa
                FormWizard.ShowDialog(Me)
            End Using
            ' Reloads the boxes so they show whatever the wizard stored, or the old values if it
            ' was closed without calculating.
            FillValues()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
