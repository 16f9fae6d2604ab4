' Binds an accessory decoder element to the panel's controls. WczytajDane copies its name, DCC
' system, sub-address, address and reversed flag into the controls, and each change handler writes
' the edited value straight back to the element. Errors thrown by the element's setters are shown
' in a message box rather than propagated.
Imports CydaRioWin
Imports WelraTix.Lenz

Public Class Systemy_Lenz_fDekAkcesF1
    Inherits Systemy_fWiezi_ParametryPanel

    Public element As LenzDekoderAkcesoriowF1


    Public Overrides Sub WczytajDane(ByVal elem As WelraTix.SystemElementBaza)
        ' Assigned before any control is set, because setting the controls raises their change
        ' handlers, which write through this field.
        element = elem
        TextBox_Nazwa.Text = element.Nazwa
        TextBox_SystemDCC.Text = element.System.ToString
        ' SubAdres is 1-based and the combo index is 0-based, so sub-address 1 selects the first
        ' item; the handler below adds the 1 back.
        ComboBox_Przycisk.SelectedIndex = element.SubAdres - 1
        TextBox_Adres.Text = element.Adres
        CheckBox_Odwrotnie.Checked = element.Odwrotnie
    End Sub

    Private Sub ComboBox_Przycisk_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Przycisk.SelectedIndexChanged
        Try
            element.SubAdres = ComboBox_Przycisk.SelectedIndex + 1
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Adres_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Adres.TextChanged
        Try
            If TextBox_Adres.Text.Length > 0 Then
                ' Non-numeric text is replaced with the element's current address, while an empty
                ' box is left alone and the element keeps its old address.
                If IsNumeric(TextBox_Adres.Text) = False Then
                    TextBox_Adres.Text = element.Adres
                Else
                    element.Adres = TextBox_Adres.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub CheckBox_Odwrotnie_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_Odwrotnie.CheckedChanged
        Try
            element.Odwrotnie = CheckBox_Odwrotnie.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            If TextBox_Nazwa.Text.Length > 0 Then element.Nazwa = TextBox_Nazwa.Text
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
