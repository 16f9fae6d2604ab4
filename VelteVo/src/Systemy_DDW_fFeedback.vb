' Edits a feedback element. WczytajDane binds the element and shows its name, system and address.
' The handlers write name and address edits back immediately. Non-numeric address text is replaced
' by the stored address, empty text is ignored, and setter errors appear in a message box.
Imports WelraTix.DDW
Imports WelraTix
Public Class Systemy_DDW_fFeedback
    Inherits Systemy_fWiezi_ParametryPanel

    Public element As WelraTix.DDW.DDWFeedback

    Public Overrides Sub WczytajDane(ByVal elem As WelraTix.SystemElementBaza)
        ' The element is assigned before the fields are filled, because filling them fires the
        ' handlers below.
        element = elem

        TextBox_Nazwa.Text = element.Nazwa
        TextBox_SystemDCC.Text = element.System.ToString

        TextBox_Adres.Text = element.Adres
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

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            If (TextBox_Nazwa.Text.Length > 0) Then
                element.Nazwa = TextBox_Nazwa.Text
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
