' Lets the user pick which train groups a train uses. The left list is bound to the train's own
' group collection, and the right list shows the engine's groups that the train does not yet have.
' Setting OurTrain rebuilds both lists. Each button changes the train's collection in place,
' rebuilds the lists and reselects the affected group. Button enabled states follow list
' selection, and errors are shown in a message box instead of propagating.
Imports System.Windows.Forms

Imports CydaRio
Imports CydaRioWin
Imports WelraTix
Imports SolvaVan

Public Class Form_Lokomotywy_Groups

    Dim m_Train As Train
    Property OurTrain As Train
        Get
            Return m_Train
        End Get
        Set(value As Train)
            m_Train = value
            ' Rebuilding on every assignment means setting Nothing leaves both lists empty.
            RecalcLists()
        End Set
    End Property


    Private Sub RecalcLists()
        Try
            ' Unbinding first makes the rebind below reread the collection after an edit, because
            ' assigning the same DataSource object again would not refresh the list.
            Groups_ListBox.DataSource = Nothing
            OtherGroups_ListBox.DataSource = Nothing

            'recalculate lists
            If OurTrain IsNot Nothing Then
                'get list of groups
                Dim TheList As New List(Of TrainGroup)
                ' Worked example: the engine has A, B and C, and the train has B, so the right
                ' list shows A and C. Remove drops only the first match, so a group listed twice
                ' by the engine keeps one copy.
                TheList.AddRange(OurTrain.Engine.TrainGroups)
                For Each MB As TrainGroup In OurTrain.TrainGroups
                    TheList.Remove(MB)
                Next
                'assign values
                Groups_ListBox.DataSource = OurTrain.TrainGroups
                OtherGroups_ListBox.DataSource = TheList
            End If

            ' Both handlers ignore their arguments, so calling them directly brings button states
            ' in line with the new bindings.
            Groups_ListBox_SelectedIndexChanged(Nothing, Nothing)
            OtherGroups_ListBox_SelectedIndexChanged(Nothing, Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Add_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Add_Button.Click
        Try
            ' The selected item is converted to TrainGroup, and it is Nothing when nothing is
            ' selected.
            Dim TheGroup As TrainGroup = OtherGroups_ListBox.SelectedItem
            If TheGroup Is Nothing Then Return
            If OurTrain Is Nothing Then Return

            'add group
            OurTrain.TrainGroups.Add(TheGroup)

            RecalcLists()
            ' Rebinding clears the selection, so the added group is selected again in its new
            ' list.
            Groups_ListBox.SelectedItem = TheGroup
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Remove_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Remove_Button.Click
        Try
            Dim TheGroup As TrainGroup = Groups_ListBox.SelectedItem
            If TheGroup Is Nothing Then Return
            If OurTrain Is Nothing Then Return

            'remove group
            OurTrain.TrainGroups.Remove(TheGroup)

            RecalcLists()
            ' The removed group now appears among the other groups, and selecting it there lets
            ' the user add it straight back.
            OtherGroups_ListBox.SelectedItem = TheGroup
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub MoveUp_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveUp_Button.Click
        Try
            Dim TheGroup As TrainGroup = Groups_ListBox.SelectedItem
            If TheGroup Is Nothing Then Return
            If OurTrain Is Nothing Then Return

            'MoveUp group
            OurTrain.TrainGroups.MoveUp(TheGroup)

            ' The new order shows only after the rebind, and the next line keeps the moved group
            ' selected so repeated clicks keep moving it.
            RecalcLists()
            Groups_ListBox.SelectedItem = TheGroup
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub MoveDown_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveDown_Button.Click
        Try
            Dim TheGroup As TrainGroup = Groups_ListBox.SelectedItem
            If TheGroup Is Nothing Then Return
            If OurTrain Is Nothing Then Return

            'MoveDown group
            OurTrain.TrainGroups.MoveDown(TheGroup)

            RecalcLists()
            Groups_ListBox.SelectedItem = TheGroup
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Groups_ListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal a As System.EventArgs) Handles Groups_ListBox.SelectedIndexChanged
        Try
            ' SelectedIndex is -1 when the list is empty, unbound or has no selection, which
            ' disables all three buttons.
            Dim SelectedState As Boolean = Groups_ListBox.SelectedIndex >= 0
            Remove_Button.Enabled = SelectedState
            MoveUp_Button.Enabled = SelectedState
            MoveDown_Button.Enabled = SelectedState
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub OtherGroups_ListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal a As System.EventArgs) Handles OtherGroups_ListBox.SelectedIndexChanged
        Try
            Dim SelectedState As Boolean = OtherGroups_ListBox.SelectedIndex >= 0
            Add_Button.Enabled = SelectedState
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
