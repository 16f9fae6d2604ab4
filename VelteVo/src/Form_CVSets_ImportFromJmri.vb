' A modal picker that lists CVSet.WWW_JMRI_FileInfo entries from CVSet.WWW_JMRI_ImportList, shows
' the selected entry's description, and stores the chosen entry in myResult when Import is
' clicked.
Imports WelraTix

Public Class Form_CVSets_ImportFromJmri

    Public myResult As CVSet.WWW_JMRI_FileInfo
    Private myList As List(Of CVSet.WWW_JMRI_FileInfo)

    Public Overloads Function ShowDialog(ByVal wnd As IWin32Window) As System.Windows.Forms.DialogResult

        ' The list is bound before the base dialog opens, so it is already filled when the form
        ' appears.
        myList = CVSet.WWW_JMRI_ImportList()
        myListBox.DataSource = myList

        Return MyBase.ShowDialog(wnd)

    End Function

    Private Sub myButton_Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myButton_Import.Click
        ' With no selection, CType yields Nothing.
        myResult = CType(myListBox.SelectedItem, CVSet.WWW_JMRI_FileInfo)
    End Sub

    Private Sub myListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myListBox.SelectedIndexChanged
        Try

            Dim item As CVSet.WWW_JMRI_FileInfo = CType(myListBox.SelectedItem, CVSet.WWW_JMRI_FileInfo)
            ' Selection can be empty, so the description box is cleared.
            If item Is Nothing Then
                Desc_TextBox.Text = ""
            Else
                Desc_TextBox.Text = item.Description
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub
End Class
