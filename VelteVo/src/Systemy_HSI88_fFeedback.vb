' Provides the settings panel for a feedback element: WczytajDane stores the element and fills the
' name, system, output-number and address controls, and after that each control's change handler
' writes its edit back to the stored element, with any exception shown in a message box.
Imports WelraTix
Public Class Systemy_HSI88_fFeedback
    Inherits Systemy_fWiezi_ParametryPanel
    Public element As WelraTix.HSI88.HSI88Feedback

    Overrides Sub WczytajDane(ByVal elem As WelraTix.SystemElementBaza)
        ' The change handlers below all work on this field, so WczytajDane must run before edits
        ' can take effect.
        element = elem
        TextBox_Nazwa.Text = element.Nazwa
        TextBox_SystemDCC.Text = element.System.ToString
        ' SubAdres is used directly as the list index, so it must fall within the combo's item
        ' range.
        ComboBox_NrWyjscia.SelectedIndex = element.SubAdres
        TextBox_Adres.Text = element.Adres
    End Sub

    Private Sub ComboBox_NrWyjscia_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_NrWyjscia.SelectedIndexChanged
        Try
            element.SubAdres = ComboBox_NrWyjscia.SelectedIndex
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Adres_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Adres.TextChanged
        Try
            If element Is Nothing Then Exit Sub
            If TextBox_Adres.Text.Length > 0 Then
                ' Input that is not numeric, such as "12a", is replaced by the stored address, and
                ' empty text leaves the address unchanged.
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

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            ' An empty name is ignored, so the element keeps its previous name.
            If TextBox_Nazwa.Text.Length > 0 Then
                element.Nazwa = TextBox_Nazwa.Text
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
