''' <summary>
''' Parameter panel for a Lenz turnout element. WczytajDane takes the element, keeps it in the
''' shared element field and fills the controls from it. Each change handler then writes the edit
''' straight back into that same object. The address, the sub-address combo and the turnout-number
''' box stay consistent because LiczNrZwrotnicy and LiczAdresNumer convert between them in both
''' directions. WczytajDane must run before the user edits anything, because most handlers use
''' element without checking it.
''' </summary>
Public Class Systemy_Lenz_fZwrotnica
    Inherits Systemy_fWiezi_ParametryPanel

    ''' <summary>
    ''' Set by WczytajDane and read by every handler; it is Nothing until then.
    ''' </summary>
    Public element As WelraTix.Lenz.LenzZwrotnica

    Public Overrides Sub WczytajDane(ByVal elem As WelraTix.SystemElementBaza)
        element = CType(elem, WelraTix.Lenz.LenzZwrotnica)

        Me.TextBox_Nazwa.Text = element.Nazwa
        Me.TextBox_SystemDCC.Text = element.System.ToString
        ' Setting these controls raises their change handlers, which write the same values back
        ' and recompute the turnout number.
        Me.ComboBox_NrZwrotnicy.SelectedIndex = element.SubAdres
        Me.TextBox_Adres.Text = element.Adres
        ' The turnout number is derived from the address and sub-address. Showing it raises the
        ' number handler, which converts it back through LiczAdresNumer.
        Me.TextBox_NrZwrotnicy.Text = WelraTix.Lenz.LenzZwrotnica.LiczNrZwrotnicy(element.Adres, element.SubAdres)
        Me.CheckBox_Odwrotnie.Checked = element.Odwrotnie
    End Sub

    Private Sub ComboBox_Przycisk_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_NrZwrotnicy.SelectedIndexChanged
        ' zmiana strony
        Try
            ' The combo index is the sub-address itself.
            element.SubAdres = Me.ComboBox_NrZwrotnicy.SelectedIndex
            Me.TextBox_NrZwrotnicy.Text = WelraTix.Lenz.LenzZwrotnica.LiczNrZwrotnicy(element.Adres, element.SubAdres)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Adres_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Adres.TextChanged
        ' zmiana adresu
        Try
            ' An empty box is ignored so the user can clear it while typing; the element keeps its
            ' old address.
            If Me.TextBox_Adres.Text.Length > 0 Then
                If Not IsNumeric(Me.TextBox_Adres.Text) Then
                    ' Non-numeric input is replaced by the stored address, which raises this
                    ' handler again with a valid value.
                    Me.TextBox_Adres.Text = element.Adres
                Else
                    element.Adres = CInt(Me.TextBox_Adres.Text)
                    Me.TextBox_NrZwrotnicy.Text = WelraTix.Lenz.LenzZwrotnica.LiczNrZwrotnicy(element.Adres, element.SubAdres)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_NrZwrotnicy_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_NrZwrotnicy.TextChanged
        Try
            ' zmiana numeru zwrotnicy
            If Me.TextBox_NrZwrotnicy.Text.Length > 0 Then
                If Not IsNumeric(Me.TextBox_NrZwrotnicy.Text) Then
                    Me.TextBox_NrZwrotnicy.Text = WelraTix.Lenz.LenzZwrotnica.LiczNrZwrotnicy(element.Adres, element.SubAdres)
                Else
                    If element IsNot Nothing Then
                        Dim x As Integer = CInt(Me.TextBox_NrZwrotnicy.Text)
                        ' The next lines read element.SubAdres and element.Adres back, so they
                        ' rely on this call to set them from x.
                        WelraTix.Lenz.LenzZwrotnica.LiczAdresNumer(x, element.Adres, element.SubAdres)
                        Me.ComboBox_NrZwrotnicy.SelectedIndex = element.SubAdres
                        Me.TextBox_Adres.Text = element.Adres
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub CheckBox_Odwrotnie_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Odwrotnie.CheckedChanged
        Try
            element.Odwrotnie = Me.CheckBox_Odwrotnie.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            ' An empty name is not stored; the element keeps its previous name.
            If Me.TextBox_Nazwa.Text.Length > 0 Then
                element.Nazwa = Me.TextBox_Nazwa.Text
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
