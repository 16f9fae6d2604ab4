' Edits an ECoSFeedback element. WczytajDane binds the element and fills the name, system, address
' and port controls. After that, each control's change handler writes the edited value straight
' back to the element and shows any exception in a message box.
Imports WelraTix.Helper
Imports CydaRio

Public Class Systemy_ECoS_fFeedback
    Inherits Systemy_fWiezi_ParametryPanel

    Public element As WelraTix.ECoS.ECoSFeedback

    Public Overrides Sub WczytajDane( ByVal elem As WelraTix.SystemElementBaza )
        ' The element is stored before the controls are filled because setting them raises the
        ' change handlers, which write through element.
        element = elem

        Me.TextBox_Nazwa.Text = element.Nazwa
        Me.TextBox_SystemDCC.Text = element.System.ToString()
        Me.TextBox_Adres.Value = element.Adres
        Me.PortNo_ComboBox.SelectedIndex = element.SubAdres
    End Sub

    Private Sub TextBox_Adres_TextChanged( ByVal sender As Object, ByVal e As System.EventArgs ) Handles TextBox_Adres.TextChanged
        Try
            element.Adres = Convert.ToInt32( Me.TextBox_Adres.Value )
        Catch ex As Exception
            Windows.Forms.MessageBox.Show( Me, ex.Message )
        End Try
    End Sub

    Private Sub TextBox_Nazwa_TextChanged( ByVal sender As Object, ByVal e As System.EventArgs ) Handles TextBox_Nazwa.TextChanged
        Try
            ' An empty name is not written, so the element keeps its last non-empty name.
            If Me.TextBox_Nazwa.Text.Length > 0 Then
                element.Nazwa = Me.TextBox_Nazwa.Text
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show( Me, ex.Message )
        End Try
    End Sub

    Private Sub PortNo_ComboBox_SelectedIndexChanged( ByVal sender As Object, ByVal e As System.EventArgs ) Handles PortNo_ComboBox.SelectedIndexChanged
        Try
            element.SubAdres = Me.PortNo_ComboBox.SelectedIndex
        Catch ex As Exception
            Windows.Forms.MessageBox.Show( Me, ex.Message )
        End Try
    End Sub
End Class
