' Editor for a bound list of value and description pairs. The list box is bound to the collection,
' and selecting an entry copies its two fields into the text boxes. Edits in those boxes flow back
' into the selected entry. The buttons add, delete and reorder entries, and after each change the
' code sets the selection so the text boxes follow it. Add does nothing while myList is Nothing.
Imports WelraTix

Partial Public Class Form_CVSetCVValue
    Private m_List As CVSetCVValue_List

    Private Sub ListBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox.SelectedValueChanged
        Try
            ' Writing TextBox_Name raises its TextChanged handler, which writes the same value
            ' back into the newly selected item, so the stored value stays unchanged.
            Dim obj As CVSetCVValue = ListBox.SelectedItem
            If obj Is Nothing Then
                TextBox_Name.Text = Nothing
                TextBox_Decr.Text = Nothing
            Else
                TextBox_Name.Text = obj.Wartosc
                TextBox_Decr.Text = obj.Opis
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The value is copied on every keystroke, whereas the description is copied only when its box
    ''' is validated on losing focus.
    ''' </summary>
    Private Sub TextBox_Name_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Name.TextChanged
        Try
            Dim obj As CVSetCVValue = ListBox.SelectedItem
            If obj IsNot Nothing Then
                obj.Wartosc = TextBox_Name.Text
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_Decr_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Decr.Validated
        Try
            Dim obj As CVSetCVValue = ListBox.SelectedItem
            If obj IsNot Nothing Then
                obj.Opis = TextBox_Decr.Text
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Setting the list also rebinds the list box, so both always show the same collection.
    ''' </summary>
    Public Property myList() As CVSetCVValue_List
        Get
            Return m_List
        End Get
        Set(ByVal value As CVSetCVValue_List)
            m_List = value
            ListBox.DataSource = value
        End Set
    End Property

    Private Sub myButton_NewGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myButton_NewGroup.Click
        Try
            If myList IsNot Nothing Then
                ' The new entry is selected and the name box focused so the user can type its
                ' value straight away.
                Dim obj As CVSetCVValue = myList.AddNew
                ListBox.SelectedItem = obj
                TextBox_Name.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    Private Sub myButton_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myButton_Delete.Click
        Try
            Dim obj As CVSetCVValue = ListBox.SelectedItem
            If obj IsNot Nothing Then
                Dim index As Integer = myList.IndexOf(obj)
                If index >= 0 Then
                    myList.RemoveAt(index)
                    ' SelectedItem znika
                    If myList.Count > 0 Then
                        ' Selection moves to the previous entry, e.g. deleting index 2 of 5
                        ' selects index 1 of the remaining four.
                        If index > 0 Then
                            ListBox.SelectedIndex = index - 1
                        Else
                            ' When the first entry was removed the index stays 0, so the change
                            ' event may not fire; the handler is called directly to show the new
                            ' first entry.
                            ListBox.SelectedIndex = 0
                            ListBox_SelectedValueChanged(Nothing, Nothing)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub myButton_MoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myButton_MoveUp.Click
        Try
            Dim obj As CVSetCVValue = ListBox.SelectedItem
            If obj IsNot Nothing Then
                Dim idx As Integer = myList.IndexOf(obj)
                ' BeginUpdate suspends list box repainting while the item moves; the Finally block
                ' ends it.
                If idx > 0 Then
                    ' ListBox jest, przy MoveItem wywołuje QueueReLoad
                    ' czyli konsument przesuwa. więc będzie niewydajne
                    ListBox.BeginUpdate()
                    myList.MoveItem(idx, idx - 1, Nothing)
                    ListBox.SelectedIndex = idx - 1
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            ListBox.EndUpdate()
        End Try
    End Sub

    Private Sub myButton_MoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myButton_MoveDown.Click
        Try
            Dim obj As CVSetCVValue = ListBox.SelectedItem
            If obj IsNot Nothing Then
                Dim idx As Integer = myList.IndexOf(obj)
                If idx >= 0 AndAlso idx < myList.Count - 1 Then
                    ' ListBox jest, przy MoveItem wywołuje QueueReLoad
                    ' czyli konsument przesuwa. więc będzie niewydajne
                    ListBox.BeginUpdate()
                    ' For an entry at index 3, MoveItem receives 3 and 5 and the selection then
                    ' goes to index 4, one below its old place; the guard above keeps the last
                    ' entry from moving.
                    myList.MoveItem(idx, idx + 2, Nothing)
                    ListBox.SelectedIndex = idx + 1
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            ListBox.EndUpdate()
        End Try
    End Sub

End Class
