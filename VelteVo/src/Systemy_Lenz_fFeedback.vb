' Binds a feedback element to the panel's controls. Values are loaded in WczytajDane and each edit
' is written back from the change handlers, with setter errors shown in a message box. The address
' is displayed one higher than the stored value.
Imports CydaRioWin
Imports WelraTix.Lenz

Public Class Systemy_Lenz_fFeedback
    Inherits Systemy_fWiezi_ParametryPanel
    
    Public element As LenzFeedback

    Public Overrides Sub WczytajDane(ByVal elem As WelraTix.SystemElementBaza)
        element = elem
        TextBox_Nazwa.Text = element.Nazwa
        TextBox_SystemDCC.Text = element.System.ToString
        ' Sub-address 3 selects index 2, and the handler adds 1 back on change.
        ComboBox_NrWyjscia.SelectedIndex = element.SubAdres - 1
        ' Stored address 0 is displayed as 1, and the address handler subtracts 1 again, so typing
        ' 5 stores 4.
        TextBox_Adres.Text = element.Adres + 1
    End Sub

    Private Sub ComboBox_NrWyjscia_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_NrWyjscia.SelectedIndexChanged
        Try
            element.SubAdres = ComboBox_NrWyjscia.SelectedIndex + 1
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Adres_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Adres.TextChanged
        Try
            If TextBox_Adres.Text.Length > 0 Then
                If IsNumeric(TextBox_Adres.Text) = False Then
                    TextBox_Adres.Text = element.Adres + 1
                Else
                    element.Adres = TextBox_Adres.Text - 1
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            ' Empty names are not written, so clearing the box keeps the previous name.
            If TextBox_Nazwa.Text.Length > 0 Then element.Nazwa = TextBox_Nazwa.Text
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
