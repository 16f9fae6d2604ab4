' Edits an ECoSPulse element the same way. WczytajDane binds it and loads the name, system, output
' number and address. The change handlers then copy each edited value back, and a failure is
' reported in a message box while the element stays unchanged.
Imports WelraTix.Helper
Imports CydaRio

Public Class Systemy_ECoS_fPulse
    Inherits Systemy_fWiezi_ParametryPanel

    Public element As WelraTix.ECoS.ECoSPulse

    Public Overrides Sub WczytajDane( ByVal elem As WelraTix.SystemElementBaza )
        element = elem
        Me.TextBox_Nazwa.Text = element.Nazwa
        Me.TextBox_SystemDCC.Text = element.System.ToString()
        ' The combo box index is used directly as SubAdres, so SubAdres 0 selects the first entry;
        ' a SubAdres outside the list's range makes this assignment throw.
        Me.ComboBox_NrWyjscia.SelectedIndex = element.SubAdres
        Me.TextBox_Adres.Value = element.Adres
    End Sub

    Private Sub ComboBox_NrWyjscia_SelectedIndexChanged( ByVal sender As Object, ByVal e As System.EventArgs ) Handles ComboBox_NrWyjscia.SelectedIndexChanged
        Try
            element.SubAdres = Me.ComboBox_NrWyjscia.SelectedIndex
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show( Me, ex.Message )
        End Try
    End Sub

    Private Sub TextBox_Adres_ValueChanged( ByVal sender As Object, ByVal e As System.EventArgs ) Handles TextBox_Adres.ValueChanged
        Try
            element.Adres = Convert.ToInt32( Me.TextBox_Adres.Value )
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show( Me, ex.Message )
        End Try
    End Sub

    Private Sub TextBox_Nazwa_TextChanged( ByVal sender As Object, ByVal e As System.EventArgs ) Handles TextBox_Nazwa.TextChanged
        Try
            ' Clearing the box leaves the element's name unchanged.
            If Me.TextBox_Nazwa.Text.Length > 0 Then
                element.Nazwa = Me.TextBox_Nazwa.Text
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show( Me, ex.Message )
        End Try
    End Sub
End Class
