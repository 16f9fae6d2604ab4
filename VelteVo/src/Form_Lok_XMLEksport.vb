' Lets the user pick trains and write them to an XML file. On load it limits the file picker to
' XML files, sets a default path in the user's documents folder and lists every train from
' myEngine, all checked. OK copies the checked trains into an array and passes it to
' myEngine.SaveToXML_Trains.
Imports WelraTix
Imports CydaRioWin

''' <summary>
''' Eksport wybranych lokomotyw do XML
''' </summary>
Public Class Form_Lok_XMLEksport
    ''' <summary>
    ''' Must be set before the form loads, since Load reads its Trains and OK saves through it.
    ''' </summary>
    Public myEngine As DccEngine

    Private Sub Form_Lok_XMLEksport_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim tt As Util_FileNameCtrl.myFileType() = New Util_FileNameCtrl.myFileType(0) {}
        tt(0) = New Util_FileNameCtrl.myFileType(My.Resources.Form_Lok_XMLExport_FileType, "*.xml")
        Me.myFileNameCtrl1.myFileTypes = tt

        'full filename
        Me.myFileNameCtrl1.myFileName = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), My.Resources.Form_Lok_XMLExport_DefFile)

        'fill List, loks checked by default
        For Each xtr As Train In myEngine.Trains
            ' Add returns the new item's index, which is used to check that item.
            Dim i As Integer = myCheckedListBox1.Items.Add(xtr)
            myCheckedListBox1.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            ' check loks
            If myCheckedListBox1.CheckedItems.Count = 0 Then
                ' Thrown so the Catch below shows this message the same way as export errors.
                Throw New ApplicationException(My.Resources.Form_Lok_XMLExport_NoLoks)
            End If
            'confirm
            If MessageBox.Show(Me, My.Resources.Form_Lok_XMLExport_Export, "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                ' Declining leaves the dialog open with the selection unchanged.
                Return
            End If
            'create array of loks
            Dim tt As Train() = New Train(myCheckedListBox1.CheckedItems.Count - 1) {}
            myCheckedListBox1.CheckedItems.CopyTo(tt, 0)
            'exsport
            myEngine.SaveToXML_Trains(Me.myFileNameCtrl1.myFileName, tt)
            MessageBox.Show(Me, My.Resources.Form_Lok_XMLExport_End)
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        Catch ex As Exception
            ' Any failure keeps the dialog open with DialogResult unset.
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

End Class
