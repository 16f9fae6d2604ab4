' Edits an accessory decoder element. WczytajDane binds the element and fills the name, system,
' output-number, address and delay fields. Each change handler then writes the edited value
' straight back into the element. In the numeric fields, non-numeric text is replaced by the
' element's current value, and empty text leaves the element unchanged. Any exception from a
' setter is shown in a message box rather than propagated.
Imports WelraTix.DDW
Imports WelraTix
Public Class Systemy_DDW_fDekAkces
    Inherits Systemy_fWiezi_ParametryPanel

    Public element As WelraTix.DDW.DDWDekoderAkcesoriow

    Public Overrides Sub WczytajDane(ByVal elem As WelraTix.SystemElementBaza)
        ' The element must be assigned first, because setting Text below fires the TextChanged
        ' handlers, which read and write it.
        element = elem

        TextBox_Nazwa.Text = element.Nazwa
        TextBox_SystemDCC.Text = element.System.ToString

        ComboBox_NrWyjscia.Text = element.SubAdres
        TextBox_Adres.Text = element.Adres
        TextBox_Opoznienie.Text = element.Opoznienie
    End Sub

    Private Sub ComboBox_NrWyjscia_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_NrWyjscia.SelectedIndexChanged
        Try
            ' SelectedIndex is zero-based, so picking the first list item stores 0.
            element.SubAdres = ComboBox_NrWyjscia.SelectedIndex
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_NrWyjscia_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_NrWyjscia.TextChanged
        Try
            ' Empty text is skipped so the user can clear the field while typing.
            If (ComboBox_NrWyjscia.Text.Length > 0) Then
                If Not IsNumeric(ComboBox_NrWyjscia.Text) Then
                    ' For example, typing "3a" restores the stored output number. The restore
                    ' re-enters this handler with numeric text and writes the same value back.
                    ComboBox_NrWyjscia.Text = element.SubAdres
                Else
                    ' CInt rounds, so "2.5" stores 2. A number too large for Integer raises an
                    ' overflow, which the catch below shows.
                    element.SubAdres = CInt(ComboBox_NrWyjscia.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Adres_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Adres.TextChanged
        Try
            If (TextBox_Adres.Text.Length > 0) Then
                If Not IsNumeric(TextBox_Adres.Text) Then
                    TextBox_Adres.Text = element.Adres
                Else
                    element.Adres = CInt(TextBox_Adres.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Opoznienie_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Opoznienie.TextChanged
        Try
            If (TextBox_Opoznienie.Text.Length > 0) Then
                If Not IsNumeric(TextBox_Opoznienie.Text) Then
                    TextBox_Opoznienie.Text = element.Opoznienie
                Else
                    element.Opoznienie = CInt(TextBox_Opoznienie.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            ' An empty name is never stored, so the element keeps its last non-empty name.
            If (TextBox_Nazwa.Text.Length > 0) Then
                element.Nazwa = TextBox_Nazwa.Text
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
