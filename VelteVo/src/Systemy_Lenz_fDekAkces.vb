' Keeps two equivalent views of one accessory decoder output in sync: decoder address plus output
' index, and turnout number plus turnout output. Address or output index changes refresh the
' turnout fields through LiczAdresZwrotnicy, and turnout field changes run the inverse through
' LiczAdresDekodera. The shared blokada flag stops the two conversions from triggering each other.
' WczytajDane must run before any handler, since every handler uses element.
Imports WelraTix

Public Class Systemy_Lenz_fDekAkces
    Inherits Systemy_fWiezi_ParametryPanel

    Public element As WelraTix.Lenz.LenzDekoderAkcesoriow
    ''' <summary>
    ''' Set while a conversion writes to controls, so the change events those writes raise skip the
    ''' opposite conversion.
    ''' </summary>
    Dim blokada As Boolean = False

    Public Overrides Sub WczytajDane(ByVal elem As SystemElementBaza)
        ' Assigned first because setting the controls below raises handlers that write back into
        ' it.
        element = elem
        TextBox_Nazwa.Text = element.Nazwa
        TextBox_SystemDCC.Text = element.System.ToString
        ComboBox_NrWyjscia.SelectedIndex = element.SubAdres
        TextBox_Adres.Text = element.Adres
    End Sub

    Private Sub ComboBox_NrWyjscia_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_NrWyjscia.SelectedIndexChanged
        Try
            element.SubAdres = ComboBox_NrWyjscia.SelectedIndex
            LiczAdresZwrotnicy()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Adres_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Adres.TextChanged
        Try
            ' Empty text keeps the stored address. Non-numeric text is replaced by it, which
            ' raises this handler again with numeric text.
            If TextBox_Adres.Text.Length > 0 Then
                If Not IsNumeric(TextBox_Adres.Text) Then
                    TextBox_Adres.Text = element.Adres
                Else
                    element.Adres = TextBox_Adres.Text
                End If
                LiczAdresZwrotnicy()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub LiczAdresZwrotnicy()
        If Not blokada Then
            Try
                blokada = True
                If TextBox_Adres.Text.Length > 0 AndAlso ComboBox_NrWyjscia.SelectedIndex >= 0 Then
                    ' Each pair of decoder outputs forms one turnout: index 5 gives pair 5 \ 2 = 2
                    ' and turnout output 5 Mod 2 = 1.
                    Dim nr_zwr As Integer = WelraTix.Lenz.LenzZwrotnica.LiczNrZwrotnicy(CLng(TextBox_Adres.Text), ComboBox_NrWyjscia.SelectedIndex \ 2)
                    TextBox_NrZwrotnicy.Text = nr_zwr
                    ComboBox_NrWyjsciaZwrotnicy.SelectedIndex = ComboBox_NrWyjscia.SelectedIndex Mod 2
                End If
            Finally
                blokada = False
            End Try
        End If
    End Sub

    Private Sub LiczAdresDekodera()
        If Not blokada Then
            Try
                blokada = True
                If TextBox_NrZwrotnicy.Text.Length > 0 Then
                    Dim adres, nr_wyj As Integer
                    WelraTix.Lenz.LenzZwrotnica.LiczAdresNumer(CInt(TextBox_NrZwrotnicy.Text), adres, nr_wyj)
                    ' These assignments raise handlers that store Adres and SubAdres on the
                    ' element. Their calls to LiczAdresZwrotnicy return at once while blokada is
                    ' set.
                    TextBox_Adres.Text = adres
                    ' Pair 2 with turnout output 1 gives index 2 * 2 + 1 = 5.
                    ComboBox_NrWyjscia.SelectedIndex = nr_wyj * 2 + ComboBox_NrWyjsciaZwrotnicy.SelectedIndex
                End If
            Finally
                blokada = False
            End Try
        End If
    End Sub

    Private Sub TextBox_NrZwrotnicy_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_NrZwrotnicy.TextChanged
        Try
            LiczAdresDekodera()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_NrWyjsciaZwrotnicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_NrWyjsciaZwrotnicy.SelectedIndexChanged
        Try
            LiczAdresDekodera()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            ' An empty name is not stored, so the element keeps its previous name.
            If TextBox_Nazwa.Text.Length > 0 Then
                element.Nazwa = TextBox_Nazwa.Text
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
