' Edits a CVSet in a form. The myCVSet setter hands the set to the TreeView control and fills the
' header boxes, and each header control then writes its edits straight back into the set.
' Selecting a group or CV in the tree refills the lower editing boxes, and edits there go to
' whichever of TreeView.mySelectedCV or mySelectedGroup is set, so the tree selection is the state
' most handlers share. Typing into the CV boxes while the number box shows an unused number first
' creates that CV, placed in number order within the current group. Buttons add, delete, reorder
' and open value descriptions, reselecting an item afterwards, and most handlers show exceptions
' in a message box.
Imports WelraTix

Public Class Form_CVSet

    ''' <summary>
    ''' Backing field of myCVSet; Nothing until a set is assigned, which the handlers check before
    ''' writing to it.
    ''' </summary>
    Private m_CVSet As CVSet

    Public Property myCVSet() As CVSet
        Set(ByVal value As CVSet)
            ' The field is assigned before the boxes are filled, so the TextChanged handlers those
            ' assignments trigger write the same values back into this set instead of returning
            ' early on Nothing.
            m_CVSet = value
            ' The tree receives the value even when it is Nothing, while the boxes below keep
            ' their old text in that case.
            TreeView.myCVSet = value
            If Not value Is Nothing Then
                TextBox_CVSet_Name.Text = value.Nazwa
                TextBox_CVSet_Desc.Text = value.Opis
                TextBox_CVSet_Author.Text = value.Autor
                ' Setting NumericUpDown.Value throws ArgumentOutOfRangeException when Wersja lies
                ' outside the control's Minimum to Maximum range.
                NumericUpDown_CVSet_Version.Value = value.Wersja
            End If
        End Set
        Get
            Return m_CVSet
        End Get
    End Property

    Private Sub Form_CVSet_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        With TextBox_CVSet_Name
            ' Focus goes to the name box only when it is empty, as for a set whose Nazwa is empty
            ' or when no set was assigned.
            If .Text Is Nothing OrElse .Text.Length = 0 Then .Focus()
        End With
    End Sub

    Private Sub Form_CVSet_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Detaches the set from the tree once the form has closed.
        TreeView.myCVSet = Nothing
    End Sub

    ''' <summary>
    ''' Puts the lower boxes into CV mode (number and description editable, Rozwin unchecked and
    ''' disabled), then copies the CV's values in.
    ''' </summary>
    Private Sub myTreeView_AfterSelect_CV(ByVal sender As Object, ByVal e As WelraTix.CVSetCV) Handles TreeView.AfterSelect_CV
        Try
            CheckBox_CV_Rozwin.Enabled = False
            CheckBox_CV_Rozwin.Checked = False
            NumericUpDown_CV_Number.Enabled = True
            TextBox_CV_Decr.Enabled = True
            If e Is Nothing Then Return
            NumericUpDown_CV_Number.Value = e.Numer
            ' While CheckToCreateNewCV selects a CV it has just made, InCreateCV is True, so the
            ' name and description being typed stay in the boxes instead of being replaced by the
            ' new CV's empty values.
            If Not InCreateCV Then
                TextBox_CV_Name.Text = e.Name
                TextBox_CV_Decr.Text = e.Opis
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Group mode: Rozwin becomes editable, while the number and description boxes are disabled and
    ''' the description cleared.
    ''' </summary>
    Private Sub myTreeView_AfterSelect_Group(ByVal sender As Object, ByVal e As WelraTix.CVSetGroup) Handles TreeView.AfterSelect_Group
        Try
            CheckBox_CV_Rozwin.Enabled = True
            NumericUpDown_CV_Number.Enabled = False
            TextBox_CV_Decr.Enabled = False
            TextBox_CV_Decr.Text = Nothing
            If e Is Nothing Then Return
            CheckBox_CV_Rozwin.Checked = e.Rozwin
            TextBox_CV_Name.Text = e.Nazwa
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_CVSet_Name_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_CVSet_Name.TextChanged
        Try
            If myCVSet Is Nothing Then Return
            myCVSet.Nazwa = TextBox_CVSet_Name.Text
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_CVSet_Desc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_CVSet_Desc.TextChanged
        Try
            If myCVSet Is Nothing Then Return
            myCVSet.Opis = TextBox_CVSet_Desc.Text
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_CVSet_Author_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_CVSet_Author.TextChanged
        Try
            If myCVSet Is Nothing Then Return
            myCVSet.Autor = TextBox_CVSet_Author.Text
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub CheckBox_CV_Rozwin_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_CV_Rozwin.CheckedChanged
        Try
            ' Nothing when a CV rather than a group is selected; the check box is disabled in that
            ' mode by myTreeView_AfterSelect_CV.
            If TreeView.mySelectedGroup Is Nothing Then Return
            TreeView.mySelectedGroup.Rozwin = CheckBox_CV_Rozwin.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub NumericUpDown_CVSet_Version_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown_CVSet_Version.ValueChanged
        Try
            If myCVSet Is Nothing Then Return
            ' The control holds a Decimal, so CInt rounds any fraction before it is stored in
            ' Wersja.
            myCVSet.Wersja = CInt(NumericUpDown_CVSet_Version.Value)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    'Set Curr CVs NR
    Private Sub NumericUpDown_CV_Number_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown_CV_Number.ValueChanged
        Try
            If myCVSet Is Nothing Then Return
            Dim flag As Boolean = False 'sygnalizator rzeczywistego wyszukania pozyji
            ' Selects the first CV, across the groups in order, whose Numer equals the box value.
            ' If none matches, the selection stays as it was, and the next edit of the name or
            ' description box creates a CV with this number through CheckToCreateNewCV.
            For Each group As CVSetGroup In myCVSet.Grupy
                For Each cv As CVSetCV In group.CVs
                    If Not NumericUpDown_CV_Number.Value = cv.Numer Then Continue For
                    TreeView.mySelectedCV = cv
                    flag = True
                    Exit For
                Next
                If flag Then Exit For 'przerwij peltelie
            Next
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_CV_Name_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_CV_Name.TextChanged
        Try
            If Not TreeView.mySelectedCV Is Nothing Then
                ' The typed text is saved first and written to whichever CV is selected after
                ' CheckToCreateNewCV, so when the box number has no CV yet, the text lands on the
                ' newly created one.
                Dim str As String = TextBox_CV_Name.Text
                CheckToCreateNewCV()
                TreeView.mySelectedCV.Name = str
            ElseIf Not TreeView.mySelectedGroup Is Nothing Then
                TreeView.mySelectedGroup.Nazwa = TextBox_CV_Name.Text
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_CV_Decr_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_CV_Decr.TextChanged
        Try
            If Not TreeView.mySelectedCV Is Nothing Then
                Dim str As String = TextBox_CV_Decr.Text
                CheckToCreateNewCV()
                TreeView.mySelectedCV.Opis = str
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub myButton_NewGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles myButton_NewGroup.Click
        Try
            If myCVSet Is Nothing Then Return
            ' The group returned by Grupy.AddNew becomes the selection, putting the boxes into
            ' group mode so it can be named.
            TreeView.mySelectedGroup = myCVSet.Grupy.AddNew
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub myButton_NewCV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles myButton_NewCV.Click
        Try
            ' A group must be reachable through the selection, since the new CV is placed in it.
            If GetCurrGroup() Is Nothing Then Return
            Dim a As String = InputBox(My.Resources.Form_CVSet_NewCV)
            ' InputBox returns an empty string when cancelled, which ends here; non-numeric input
            ' makes Integer.Parse throw, and the Catch below shows the message.
            If a.Length = 0 Then Return
            Dim nr As Integer = Integer.Parse(a)
            ' The number must fit the number box's range so that selecting the CV can display it
            ' there.
            If nr < NumericUpDown_CV_Number.Minimum OrElse nr > NumericUpDown_CV_Number.Maximum Then Throw New ArgumentOutOfRangeException("nr")
            ' An existing CV with this number, in any group, is selected instead of adding a
            ' duplicate.
            For Each group As CVSetGroup In myCVSet.Grupy
                For Each cv As CVSetCV In group.CVs
                    If Not cv.Numer = nr Then Continue For
                    TreeView.mySelectedCV = cv
                    Return
                Next
            Next
            Dim cvNew As CVSetCV = CreateNewCV(nr)
            TreeView.mySelectedCV = cvNew
            TextBox_CV_Name.Focus()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' True only while CheckToCreateNewCV selects a CV it has created; read by
    ''' myTreeView_AfterSelect_CV.
    ''' </summary>
    Private InCreateCV As Boolean = False
    ''' <summary>
    ''' Returns False when some CV already has the number shown in NumericUpDown_CV_Number;
    ''' otherwise creates one with that number, selects it and returns True. Example: with CVs 1 and
    ''' 3 and the box at 2, CV 2 is created and selected.
    ''' </summary>
    Private Function CheckToCreateNewCV() As Boolean
        For Each group As CVSetGroup In myCVSet.Grupy
            For Each cv As CVSetCV In group.CVs
                If Not cv.Numer = NumericUpDown_CV_Number.Value Then Continue For
                Return False
            Next
        Next
        Dim cv2 As CVSetCV = CreateNewCV(CInt(NumericUpDown_CV_Number.Value))
        Try
            InCreateCV = True
            TreeView.mySelectedCV = cv2
        Finally
            InCreateCV = False
        End Try
        Return True
    End Function

    Private Function CreateNewCV(ByVal nr As Integer) As CVSetCV
        Dim group As CVSetGroup = GetCurrGroup()
        ' Falls back to a newly added group when nothing is selected, so the CV always has a list
        ' to join.
        If group Is Nothing Then group = myCVSet.Grupy.AddNew
        Dim cv As New CVSetCV
        cv.Numer = nr

        ' Finds the first position whose Numer exceeds nr, keeping a number-sorted list sorted.
        ' Example: numbers 1, 3, 7 with nr 5 stop the loop at i = 2, giving 1, 3, 5, 7. If no
        ' number is larger, the completed loop leaves i equal to Count and the CV is appended; an
        ' empty list gives 0.
        Dim i As Integer = 0
        For i = 0 To group.CVs.Count - 1
            If group.CVs.Item(i).Numer > nr Then Exit For
        Next
        group.CVs.Insert(i, cv)

        Return cv
    End Function

    Private Function GetCurrGroup() As CVSetGroup
        ' A selected group wins; otherwise the group owning the selected CV is used, and Nothing
        ' comes back when neither is selected.
        Dim group As CVSetGroup = TreeView.mySelectedGroup
        If group Is Nothing Then
            Dim cv As CVSetCV = TreeView.mySelectedCV
            If Not cv Is Nothing Then group = cv.Group
        End If
        Return group
    End Function

    Private Sub myButton_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles myButton_Delete.Click
        Try
            Dim cv As CVSetCV = TreeView.mySelectedCV
            If Not cv Is Nothing Then
                If MessageBox.Show(Me, String.Format(My.Resources.Form_CVSet_Detele, cv.ToString), "", MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return
                Dim group As CVSetGroup = cv.Group
                ' The previous neighbour's index is taken before removal, while the CV is still in
                ' the list; -1 means it was first.
                Dim i As Integer = group.CVs.IndexOf(cv) - 1
                cv.Lista.Remove(cv)
                ' After removal the previous neighbour is selected, else the CV that moved into
                ' first place, else the now empty group. Example: removing index 0 of A, B gives i
                ' = -1 and selects B.
                If i >= 0 Then
                    TreeView.mySelectedCV = group.CVs(i)
                ElseIf group.CVs.Count > 0 Then
                    TreeView.mySelectedCV = group.CVs(0)
                Else
                    TreeView.mySelectedGroup = group
                End If
            Else
                Dim group As CVSetGroup = TreeView.mySelectedGroup
                If Not group Is Nothing Then
                    If MessageBox.Show(Me, String.Format(My.Resources.Form_CVSet_Detele, group.ToString), "", MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return
                    ' Likewise for groups: the group before the removed one is selected, through
                    ' its last CV if it has any; if the first group was removed, the new first
                    ' group is selected, and with none left the selection is untouched.
                    Dim i As Integer = myCVSet.Grupy.IndexOf(group) - 1

                    myCVSet.Grupy.Remove(group)
                    If i >= 0 Then
                        group = myCVSet.Grupy.Item(i)
                        If group.CVs.Count > 0 Then
                            TreeView.mySelectedCV = group.CVs(group.CVs.Count - 1)
                        Else
                            TreeView.mySelectedGroup = group
                        End If
                    ElseIf myCVSet.Grupy.Count > 0 Then
                        TreeView.mySelectedGroup = myCVSet.Grupy(0)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub myButton_MoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles myButton_MoveUp.Click
        Try
            Dim cv As CVSetCV = TreeView.mySelectedCV
            If Not cv Is Nothing Then
                Dim group As CVSetGroup = cv.Group
                Dim i As Integer = group.CVs.IndexOf(cv)
                ' A CV not at the top moves up one place in its group; the top CV moves to the end
                ' of the previous group, and the top CV of the first group stays where it is.
                If i >= 1 Then
                    group.CVs.MoveItem(i, i - 1, Nothing)
                Else
                    Dim grpIndex As Integer = myCVSet.Grupy.IndexOf(group)
                    If grpIndex > 0 Then
                        Dim grpPrev As CVSetGroup = myCVSet.Grupy.Item(grpIndex - 1)
                        group.CVs.MoveItem(i, grpPrev.CVs.Count, grpPrev.CVs)
                    End If
                End If
                ' Reselecting the moved CV keeps it highlighted at its new place.
                TreeView.mySelectedCV = cv
            Else
                Dim group As CVSetGroup = TreeView.mySelectedGroup
                If Not group Is Nothing Then
                    Dim i As Integer = myCVSet.Grupy.IndexOf(group)
                    If i >= 1 Then
                        myCVSet.Grupy.MoveItem(i, i - 1, Nothing)
                        TreeView.mySelectedGroup = group
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub myButton_MoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles myButton_MoveDown.Click
        Try
            Dim cv As CVSetCV = TreeView.mySelectedCV
            If Not cv Is Nothing Then
                Dim group As CVSetGroup = cv.Group
                Dim i As Integer = group.CVs.IndexOf(cv)
                ' The last CV of a group moves to the start of the next group; in the last group
                ' it stays where it is.
                If i < group.CVs.Count - 1 Then
                    group.CVs.MoveItem(i, i + 2, Nothing)
                Else
                    Dim grpIndex As Integer = myCVSet.Grupy.IndexOf(group)
                    If grpIndex < myCVSet.Grupy.Count - 1 Then
                        Dim grpNext As CVSetGroup = myCVSet.Grupy.Item(grpIndex + 1)
                        group.CVs.MoveItem(i, 0, grpNext.CVs)
                    End If
                End If
                TreeView.mySelectedCV = cv
            Else
                Dim group As CVSetGroup = TreeView.mySelectedGroup
                If Not group Is Nothing Then
                    Dim i As Integer = myCVSet.Grupy.IndexOf(group)
                    ' A group that is already last is not moved and the selection is not
                    ' refreshed.
                    If i < myCVSet.Grupy.Count - 1 Then
                        myCVSet.Grupy.MoveItem(i, i + 2, Nothing)
                        TreeView.mySelectedGroup = group
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub myButton_ValueDesc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles myButton_ValueDesc.Click
        Try
            Dim cv As CVSetCV = TreeView.mySelectedCV
            If Not cv Is Nothing Then
                ' The dialog edits cv.Values through its myList property, and Using disposes it
                ' once ShowDialog returns.
                Using f As New Form_CVSetCVValue
                    f.myList = cv.Values
                    f.ShowDialog(Me)
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
