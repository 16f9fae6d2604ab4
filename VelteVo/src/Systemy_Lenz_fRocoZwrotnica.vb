' Shows a Lenz Roco turnout element in the panel's controls and writes each edit straight back to
' it. WczytajDane stores the element in a shared field and fills the controls; each change handler
' then updates that field's element and shows any exception in a message box.
Option Explicit On
Option Compare Binary
Option Strict On

Imports WelraTix
Public Class Systemy_Lenz_fRocoZwrotnica
    Inherits Systemy_fWiezi_ParametryPanel

    Public element As WelraTix.Lenz.LenzZwrotnicaRoco
    Public Overrides Sub WczytajDane(ByVal elem As SystemElementBaza)
        ' Set before filling the controls, since doing so raises the change handlers, which write
        ' through this field.
        element = CType(elem, WelraTix.Lenz.LenzZwrotnicaRoco)

        'wczytanie nazwy
        TextBox_Nazwa.Text = element.Nazwa
        TextBox_SystemDCC.Text = element.System.ToString

        ' SubAdres is 1-based and the list index 0-based, so SubAdres 2 selects index 1.
        ComboBox_Przycisk.SelectedIndex = element.SubAdres - 1
        TextBox_Adres.Text = CStr(element.Adres)

        CheckBox_Odwrotnie.Checked = element.Odwrotnie

    End Sub

    Private Sub ComboBox_Przycisk_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Przycisk.SelectedIndexChanged
        Try
            element.SubAdres = ComboBox_Przycisk.SelectedIndex + 1
        Catch exc As Exception
            Windows.Forms.MessageBox.Show(Me, exc.Message)
        End Try
    End Sub

    Private Sub TextBox_Adres_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Adres.TextChanged
        Try
            If TextBox_Adres.Text.Length > 0 Then
                ' Non-numeric text is replaced by the stored address; empty text is left alone so
                ' the box can be cleared while typing.
                If IsNumeric(TextBox_Adres.Text) = False Then
                    TextBox_Adres.Text = CStr(element.Adres)
                Else
                    element.Adres = CInt(TextBox_Adres.Text)
                End If
            End If
        Catch exc As Exception
            Windows.Forms.MessageBox.Show(Me, exc.Message)
        End Try
    End Sub

    Private Sub CheckBox_Odwrotnie_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_Odwrotnie.CheckedChanged
        Try
            element.Odwrotnie = CheckBox_Odwrotnie.Checked
        Catch exc As Exception
            Windows.Forms.MessageBox.Show(Me, exc.Message)
        End Try
    End Sub

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            ' Clearing the box keeps the last non-empty name.
            If TextBox_Nazwa.Text.Length > 0 Then
                element.Nazwa = TextBox_Nazwa.Text
            End If
        Catch exc As Exception
            Windows.Forms.MessageBox.Show(Me, exc.Message)
        End Try
    End Sub

End Class
