' Parameter panel for an ECoS switch: WczytajDane loads the element into the controls, and later
' edits to name or address are written straight back to it.
Imports System.Windows.Forms
Imports WelraTix

Public Class Systemy_ECoS_fSwitch
    Inherits Systemy_fWiezi_ParametryPanel

    Public element As WelraTix.ECoS.ECoSSwitch
    Public Sub New()
        ' To jest wymagane przez projektanta.
        InitializeComponent()
        ' Dodaj funkcje inicjacji po wywołaniu polecenia InitializeComponent().

    End Sub

    Public Overrides Sub WczytajDane(elem As SystemElementBaza)
        ' Throws InvalidCastException for other element types. Assigned before filling the
        ' controls because setting them raises the change handlers, which write to element.
        element = DirectCast(elem, WelraTix.ECoS.ECoSSwitch)

        TextBox_Nazwa.Text = element.Nazwa
        TextBox_SystemDCC.Text = element.System.ToString
        TextBox_Adres.Value = element.Adres


    End Sub

    Private Sub TextBox_Adres_ValueChanged(sender As Object, e As EventArgs) Handles TextBox_Adres.ValueChanged
        Try
            element.Adres = CInt(TextBox_Adres.Value)
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Nazwa_TextChanged(sender As Object, e As EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            ' An empty name is ignored, so clearing the box keeps the previous name.
            If TextBox_Nazwa.Text.Length > 0 Then
                element.Nazwa = TextBox_Nazwa.Text
            End If

        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message)
        End Try
    End Sub
End Class
