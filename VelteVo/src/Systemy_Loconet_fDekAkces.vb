' Edits one accessory-decoder output in a form. WczytajDane binds the form to an element and
' copies its name, DCC system, address and sub-address into the controls. Each change handler then
' writes its control's value straight back to that element, returns early while element is
' Nothing, and shows any exception from a setter in a message box.
Imports WelraTix
Imports WelraTix.Loconet
Imports SolvaVan
Imports CydaRio

Public Class Systemy_Loconet_fDekAkces

    ''' <summary>element zwrotnicy (wyjście z dekodera akcesoryjnego) do którego jest podpięty</summary>
    Public element As DecoderAccessory

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overrides Sub WczytajDane(ByVal elem As SystemElementBaza)
        ' DirectCast throws if elem is not a DecoderAccessory. Element is set before the controls
        ' are filled, so the change events raised while loading already write the loaded values
        ' back.
        element = DirectCast(elem, DecoderAccessory)

        With element
            TextBox_Nazwa.Text = .Nazwa
            TextBox_SystemDCC.Text = .System.ToString

            TextBox_NrZwrotnicy.Value = CInt(.Adres)

            ComboBox_NrWyjsciaZwrotnicy.SelectedIndex = .SubAdres
        End With
    End Sub

    Private Sub TextBox_NrZwrotnicy_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_NrZwrotnicy.TextChanged
        Try
            If element Is Nothing Then Exit Sub
            element.Adres = CInt(TextBox_NrZwrotnicy.Value)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_NrWyjsciaZwrotnicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_NrWyjsciaZwrotnicy.SelectedIndexChanged
        Try
            If element Is Nothing Then Exit Sub
            element.SubAdres = ComboBox_NrWyjsciaZwrotnicy.SelectedIndex
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            If element Is Nothing Then Exit Sub
            ' An emptied name box is ignored, so the element keeps its last non-empty name.
            If TextBox_Nazwa.Text = "" Then Exit Sub

            element.Nazwa = TextBox_Nazwa.Text
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
