''' <summary>
''' Edits a Loconet feedback element's settings through a panel of controls. WczytajDane copies the
''' element's name, system, address, BDL16 address and port, and DS5 address, pair and type into the
''' controls while InInit is raised. Each change handler writes one control's value back to the
''' shared element. It then reloads the whole panel, so the controls show what the element holds
''' after the write, even when the write throws. Handlers do nothing until WczytajDane has supplied
''' an element.
''' </summary>
Public Class Systemy_Loconet_fFeedback : Inherits Systemy_fWiezi_ParametryPanel

    Public element As WelraTix.Loconet.f
    ''' <summary>
    ''' Raised while WczytajDane fills the controls, so the change events fired by those assignments
    ''' are ignored instead of writing back and reloading again.
    ''' </summary>
    Dim InInit As Boolean


    Public Overrides Sub WczytajDane(elem As WelraTix.SystemElementBaza)
        Try
            InInit = True
            element = elem
            With element
                TextBox_Nazwa.Text = .Nazwa
                TextBox_SystemDCC.Text = .System.ToString

                TextBox_Adres.Text = .Adres
                BDL16_Address.Value = .BDL16_Address
                ' Port is stored 1-based while the list index is 0-based, so port 1 selects index
                ' 0.
                BDL16_Port.SelectedIndex = .BDL16_Port - 1

                DS5_Address.Value = .DS5_Address
                DS5_Pair.SelectedIndex = .DS5_Pair - 1
                ' Index 1 means switch and index 0 means anything else;
                ' DS5_Type_SelectedIndexChanged maps back the same way.
                DS5_Type.SelectedIndex = IIf(.DS5_TypeIsSwitch, 1, 0)
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            ' Cleared in Finally so a load that throws does not leave every handler disabled.
            InInit = False
        End Try
    End Sub

    Private Sub TextBox_Adres_ValueChanged(sender As Object, e As EventArgs) Handles TextBox_Adres.ValueChanged
        If Not InInit AndAlso element IsNot Nothing Then
            Try
                element.Adres = Convert.ToInt32(TextBox_Adres.Value)
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message)
            Finally
                ' Reloading after the write puts back whatever the element kept, replacing a value
                ' it rejected or changed.
                WczytajDane(element)
            End Try
        End If
    End Sub

    Private Sub TextBox_Nazwa_TextChanged(sender As Object, e As EventArgs) Handles TextBox_Nazwa.TextChanged
        If Not InInit AndAlso element IsNot Nothing Then
            Try
                ' An empty name is not written; the reload in Finally restores the old name into
                ' the box.
                If TextBox_Nazwa.Text.Length > 0 Then
                    element.Nazwa = TextBox_Nazwa.Text
                End If
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message)
            Finally
                WczytajDane(element)
            End Try
        End If
    End Sub

    Private Sub BDL16_Address_ValueChanged(sender As Object, e As EventArgs) Handles BDL16_Address.ValueChanged
        If Not InInit AndAlso element IsNot Nothing Then
            Try
                element.BDL16_Address = Convert.ToInt32(BDL16_Address.Value)
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message)
            Finally
                WczytajDane(element)
            End Try
        End If
    End Sub

    Private Sub BDL16_Port_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BDL16_Port.SelectedIndexChanged
        If Not InInit AndAlso element IsNot Nothing Then
            Try
                ' The inverse of the load mapping, so index 2 is stored as port 3.
                element.BDL16_Port = BDL16_Port.SelectedIndex + 1
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message)
            Finally
                WczytajDane(element)
            End Try
        End If
    End Sub

    Private Sub DS5_Address_ValueChanged(sender As Object, e As EventArgs) Handles DS5_Address.ValueChanged
        If Not InInit AndAlso element IsNot Nothing Then
            Try
                element.DS5_Address = Convert.ToInt32(DS5_Address.Value)
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message)
            Finally
                WczytajDane(element)
            End Try
        End If
    End Sub

    Private Sub DS5_Pair_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DS5_Pair.SelectedIndexChanged
        If Not InInit AndAlso element IsNot Nothing Then
            Try
                element.DS5_Pair = DS5_Pair.SelectedIndex + 1
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message)
            Finally
                WczytajDane(element)
            End Try
        End If
    End Sub

    Private Sub DS5_Type_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DS5_Type.SelectedIndexChanged
        If Not InInit AndAlso element IsNot Nothing Then
            Try
                element.DS5_TypeIsSwitch = (DS5_Type.SelectedIndex <> 0)
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message)
            Finally
                WczytajDane(element)
            End Try
        End If
    End Sub
End Class
