Option Strict On
Public Class Form_Bob

    ''' <summary>
    ''' Engine that every handler calls. It must be assigned before the form is shown, because Load
    ''' reads it whenever ourInRetypingLicence is False.
    ''' </summary>
    Public bob As WelraTix.BobEngine

    ''' <summary>
    ''' When True, the form opens on TabPage_Plik and Button_DoZgloszenia skips the offer to copy an
    ''' existing file.
    ''' </summary>
    Public ourInRetypingLicence As Boolean

    Private Sub Form_Bob_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If ourInRetypingLicence = True Then
            Me.TabControl1.SelectedTab = Me.TabPage_Plik
        Else
            ' If the engine reports JestPlikRejestracyjny, the file tab is removed entirely, so
            ' any later attempt to select TabPage_Plik has no visible effect.
            If bob.JestPlikRejestracyjny = True Then
                Me.TabControl1.TabPages.Remove(Me.TabPage_Plik)
            End If
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Zamknij.Click

        ' The dialog result is OK even though this only closes the form, so callers cannot tell
        ' closing apart from completing a registration by this value.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button_DoZgloszenia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DoZgloszenia.Click

        Try
            ' VB's And does not short-circuit, so bob.JestPlikRejestracyjny is evaluated even when
            ' ourInRetypingLicence is True, and bob must be non-null here.
            If ourInRetypingLicence = False And bob.JestPlikRejestracyjny = True Then
                If (MessageBox.Show(Me, My.Resources.Form_Bob_Register_Again, "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes) Then
                    Dim saveDlg As New SaveFileDialog
                    saveDlg.Filter = My.Resources.Form_Bob_Register_Save_Filter
                    saveDlg.FileName = Form_Bob.Zgloszenie_NazwaPliku
                    saveDlg.Title = My.Resources.Form_Bob_Register_Save_Title
                    If (saveDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
                        ' The already existing registration file is copied rather than
                        ' regenerated. The form closes only after the copy succeeds. Answering No
                        ' leaves the form open and unchanged.
                        bob.CopyRegFile(saveDlg.FileName)
                        MessageBox.Show(Me, String.Format(My.Resources.Form_Bob_Register_Save_End, saveDlg.FileName))
                        Me.Close()
                    End If
                End If


            Else
                ' In any other case the user is sent to the file tab to fill in details.
                Me.TabControl1.SelectedTab = Me.TabPage_Plik
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub Button_GenerujZgloszenie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_GenerujZgloszenie.Click

        Try
            ' The upper bound is 1, so the array holds two entries, indices 0 and 1.
            Dim stats( 1) As WelraTix.BobEngine.StatParams
            stats( 0).Symbol = "Poznanie"
            stats( 0).Value = "Inne"
            stats( 1).Symbol = "Poznanie_Opis"
            stats( 1).Value = "-"


            Dim saveDlg As New SaveFileDialog
            saveDlg.Filter = My.Resources.Form_Bob_Register_Save_Filter
            saveDlg.FileName = Form_Bob.Zgloszenie_NazwaPliku
            saveDlg.Title = My.Resources.Form_Bob_Register_Save_Title
            If (saveDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
                ' Text box contents are passed as typed. If this throws, the message is shown and
                ' the form stays open.
                bob.CreateRegistrationFile( Me.TextBox_NrLicencji.Text, Me.TextBox_Owner.Text, Me.TextBox_Email.Text, Me.TextBox_Miasto.Text, Me.TextBox_Kraj.Text, saveDlg.FileName, stats)
                MessageBox.Show(Me, String.Format(My.Resources.Form_Bob_Register_Save_End, saveDlg.FileName))
                Me.Close()
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Shared so another window can load a licence file with its own owner. The function returns
    ''' True only when a file was chosen and RegisterFile did not throw. Cancel or an error returns
    ''' False.
    ''' </summary>
    Public Shared Function Button_Licencja_DoLoad( ByVal w As IWin32Window, ByVal bob As WelraTix.BobEngine) As Boolean

        Try
            Dim reader As New OpenFileDialog
            reader.Filter = My.Resources.Form_Bob_Register_Load_Filter
            Dim dr As DialogResult = reader.ShowDialog(w)
            If (dr = DialogResult.OK) Then
                bob.RegisterFile(reader.FileName)
                MessageBox.Show(w, My.Resources.Form_Bob_Register_Load_End)
                Return True
            End If

        Catch ex As Exception
            MessageBox.Show(w, ex.Message)
        End Try
        Return False
    End Function

    Private Sub Button_Licencja_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Licencja.Click

        ' The result is ignored, so the form closes whether or not loading succeeded.
        Button_Licencja_DoLoad(me, bob)
        Me.Close()

    End Sub

    Private Sub LinkLabel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabel1.Click

        Try
            ' On Unix the link is opened through xdg-open. Elsewhere the text is handed straight
            ' to Process.Start.
            If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", LinkLabel1.Text) Else Process.Start(LinkLabel1.Text)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Default file name proposed by both save dialogs.
    ''' </summary>
    Private Const Zgloszenie_NazwaPliku as String = "VelteVo.gbbmsg"

End Class
