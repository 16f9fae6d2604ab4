''' <summary>
''' Fills its list box from WelraTix.CVSet.WWW_Velvator_ImportList each time ShowDialog is called,
''' just before the form opens. Clicking Import copies the selected entry into myResult, which stays
''' Nothing when nothing is selected.
''' </summary>
Public Class Form_CVSets_ImportFromInternet
    Public myResult As WelraTix.CVSet.WWW_Velvator_FileInfo
    Private myList As List(Of WelraTix.CVSet.WWW_Velvator_FileInfo)
    'Overload dlg
    Public Overloads Function ShowDialog(ByVal wnd As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult
        myList = WelraTix.CVSet.WWW_Velvator_ImportList()
        Me.myListBox.DataSource = myList
        Return MyBase.ShowDialog(wnd)
    End Function

    Private Sub myButton_Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myButton_Import.Click
        myResult = CType(myListBox.SelectedItem, WelraTix.CVSet.WWW_Velvator_FileInfo)
    End Sub
End Class
