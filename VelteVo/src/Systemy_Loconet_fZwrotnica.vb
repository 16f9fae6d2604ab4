' Edits one switch decoder in a form. WczytajDane binds the form to a DecoderSwitch and copies its
' name, DCC system, address and reversed flag into the controls. Each change handler then writes
' its control's value straight back to that element, does nothing while element is Nothing, and
' reports setter exceptions in a message box.
Imports WelraTix
Imports WelraTix.Loconet
Imports SolvaVan
Imports CydaRio

Public Class Systemy_Loconet_fZwrotnica

    ''' <summary>element zwrotnicy (wyjście z dekodera akcesoryjnego) do którego jest podpięty</summary>
    Public element As DecoderSwitch

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overrides Sub WczytajDane(ByVal elem As SystemElementBaza)
        ' Assigned before the controls are filled, so their change events during loading write the
        ' same values back to this element.
        element = DirectCast(elem, DecoderSwitch)

        With element
            TextBox_Nazwa.Text = .Nazwa
            TextBox_SystemDCC.Text = .System.ToString

            TextBox_NrZwrotnicy.Value = CInt(.Adres)

            CheckBox_Odwrotnie.Checked = element.Odwrotnie
        End With
    End Sub

    Private Sub TextBox_NrZwrotnicy_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_NrZwrotnicy.ValueChanged
        Try
            If element Is Nothing Then Exit Sub
            element.Adres = CInt(TextBox_NrZwrotnicy.Value)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub CheckBox_Odwrotnie_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Odwrotnie.CheckedChanged
        Try
            If element Is Nothing Then Exit Sub
            element.Odwrotnie = CheckBox_Odwrotnie.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            If element Is Nothing Then Exit Sub
            ' Clearing the name box leaves the element's previous name in place.
            If TextBox_Nazwa.Text = "" Then Exit Sub

            element.Nazwa = TextBox_Nazwa.Text
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
