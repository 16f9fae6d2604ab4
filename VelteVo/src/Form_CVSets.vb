Imports WelraTix

''' <summary>
''' The engine's CV descriptions (Engine.CVSets). A set is edited on a copy in Form_CVSet; OK puts
''' the copy in its place, so the list repoints the trains that used it. Imports come from the JMRI
''' decoder index or the download folder.
''' </summary>
Public Class Form_CVSets

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ListBox_CVSets.DataSource = ourEngine.CVSets
        TextBox_Opis.DataBindings.Add("Text", ourEngine.CVSets, "Opis", False, DataSourceUpdateMode.Never)
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        If ourStartForm IsNot Nothing Then ourStartForm.OknoCVSets = Nothing
        MyBase.OnClosed(e)
    End Sub

    Private Sub Button_Nowy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Nowy.Click
        Try
            Dim cvs As New CVSet
            If Edytuj(cvs) Then Dodaj(cvs)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_Zmien_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Zmien.Click, ListBox_CVSets.DoubleClick
        Try
            Dim cvs As CVSet = TryCast(ListBox_CVSets.SelectedItem, CVSet)
            If cvs Is Nothing Then Return
            Dim kopia As CVSet = CType(cvs.Clone, CVSet)
            If Edytuj(kopia) Then
                ourEngine.CVSets(ourEngine.CVSets.IndexOf(cvs)) = kopia
                kopia.Nazwa_ZmienNaUnikalna()
                ListBox_CVSets.SelectedItem = kopia
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_Usun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Usun.Click
        Try
            Dim cvs As CVSet = TryCast(ListBox_CVSets.SelectedItem, CVSet)
            If cvs Is Nothing Then Return
            If MessageBox.Show(Me, String.Format(My.Resources.Form_CVSet_Detele, cvs.ToString), "", MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return
            ' The list refuses a set that a train still uses.
            ourEngine.CVSets.Remove(cvs)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_ImportJmri_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_ImportJmri.Click
        Try
            Using f As New Form_CVSets_ImportFromJmri
                ' The ShowDialog(owner) overload fetches the list first.
                If f.ShowDialog(Me) = DialogResult.OK AndAlso f.myResult IsNot Nothing Then
                    Cursor.Current = Cursors.WaitCursor
                    Dodaj(CVSet.WWW_JMRI_Import(f.myResult))
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub Button_ImportInternet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_ImportInternet.Click
        Try
            Using f As New Form_CVSets_ImportFromInternet
                If f.ShowDialog(Me) = DialogResult.OK AndAlso f.myResult IsNot Nothing Then
                    Cursor.Current = Cursors.WaitCursor
                    Dodaj(CVSet.WWW_Velvator_Import(f.myResult))
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub Button_Zamknij_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Zamknij.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' True when the set was confirmed with OK. Form_CVSet writes every change straight into it.
    ''' </summary>
    Private Function Edytuj(ByVal cvs As CVSet) As Boolean
        Using f As New Form_CVSet
            f.myCVSet = cvs
            Return f.ShowDialog(Me) = DialogResult.OK
        End Using
    End Function

    ''' <summary>
    ''' A blank name gets the list's default name, a taken one a number.
    ''' </summary>
    Private Sub Dodaj(ByVal cvs As CVSet)
        ourEngine.CVSets.Add(cvs)
        cvs.Nazwa_ZmienNaUnikalna()
        ListBox_CVSets.SelectedItem = cvs
    End Sub

End Class
