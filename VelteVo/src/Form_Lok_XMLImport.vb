' Lets the user choose an XML file, lists the Name attribute of each Engine element under the root
' Engines, and imports the checked names through myEngine.LoadFromXML_Trains. ShowDialog asks for
' the file before the form opens and passes it to myFileNameCtrl1. Whenever that control raises
' myFileNameChanged, the checked list is rebuilt from the file. The caller must set myEngine
' before OK is clicked.
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports CydaRioWin


Public Class Form_Lok_XMLImport

    Public myEngine As WelraTix.DccEngine

    Public Overloads Function ShowDialog(ByVal owner As IWin32Window) As DialogResult
        Try
            'ask for the file name
            Dim dlg As New OpenFileDialog
            dlg.AddExtension = True
            dlg.CheckFileExists = True
            dlg.DefaultExt = "xml"
            dlg.Filter = My.Resources.Form_Lok_XMLExport_FileType & " (*.xml)|*.xml|" & Util_FileNameCtrl.myGetAllFilesFilter
            ' Cancelling the file picker returns Cancel without ever opening this form.
            If dlg.ShowDialog(owner) <> DialogResult.OK Then Return DialogResult.Cancel
            myFileNameCtrl1.myFileName = dlg.FileName
            Return MyBase.ShowDialog(owner)
        Catch ex As Exception
            MessageBox.Show(owner, ex.Message)
            Return DialogResult.Cancel
        End Try
    End Function

    Private Sub Form_Lok_XMLImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The upper bound is 0, so this is a one-element array.
        Dim a(0) As Util_FileNameCtrl.myFileType
        a(0) = New Util_FileNameCtrl.myFileType(My.Resources.Form_Lok_XMLExport_FileType, "*.xml")
        myFileNameCtrl1.myFileTypes = a
    End Sub

    Private Sub myFileNameCtrl1_myFileNameChanged(ByVal caller As Object, ByVal arg As EventArgs) Handles myFileNameCtrl1.myFileNameChanged
        'ak sa zmenil file name, skúsim načítať elementy do listboxu
        Try
            myCheckedListBox1.BeginUpdate()
            myCheckedListBox1.Items.Clear()
            If myFileNameCtrl1.myFileName.Length > 0 Then
                Using reader As XmlReader = XmlReader.Create(myFileNameCtrl1.myFileName)
                    ' If the root is not Engines this throws. The Catch shows the message and the
                    ' list stays empty.
                    reader.ReadStartElement("Engines")
                    ' Skip moves past each whole child node, so elements nested inside an Engine
                    ' are never visited. Engine elements without a Name attribute are ignored.
                    While reader.NodeType <> XmlNodeType.EndElement AndAlso Not reader.EOF
                        If (reader.NodeType = XmlNodeType.Element) AndAlso (reader.Name = "Engine") Then
                            Dim myName As String = reader.GetAttribute("Name")
                            If Not myName Is Nothing Then
                                myCheckedListBox1.Items.Add(myName)
                            End If
                        End If
                        reader.Skip()
                    End While
                    reader.Close()
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            ' Running EndUpdate in Finally keeps it paired with BeginUpdate even when reading
            ' fails.
            myCheckedListBox1.EndUpdate()
        End Try
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try

            ' Throwing here sends the message through the same Catch as import errors, so it is
            ' shown and the form stays open.
            If myCheckedListBox1.CheckedItems.Count = 0 Then Throw New ApplicationException(My.Resources.Form_Lok_XMLExport_NoLoks)
            If MessageBox.Show(Me, My.Resources.Form_Lok_XMLImport_Import, "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then Return
            'Convert list of checked Items to String Array
            Dim myList(myCheckedListBox1.CheckedItems.Count - 1) As String
            myCheckedListBox1.CheckedItems.CopyTo(myList, 0)
            myEngine.LoadFromXML_Trains(myFileNameCtrl1.myFileName, myList)
            MessageBox.Show(Me, My.Resources.Form_Lok_XMLImport_End)
            ' This is reached only after a successful import. On any exception the form stays
            ' open.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
