' Lets the user choose which train groups an AutoRun includes and which it excludes, using three
' list boxes and their buttons. Assigning OurAutoRun rebuilds all three lists from the run's
' TrainGroupProps and its engine's TrainGroups. Each button changes TrainGroupProps directly,
' calls RecalcLists again, then reselects the affected item in the rebuilt list. The selection
' handlers only enable or disable buttons, so RecalcLists also calls them directly. Every handler
' shows exceptions in a message box instead of passing them on.
Imports WelraTix

Public Class AutoPrzejazd_Groups_Ctrl

    Dim m_AutoRun As AutoRun
    ''' <summary>
    ''' Setting the run refreshes the lists at once. Assigning Nothing leaves all three boxes empty.
    ''' </summary>
    Public Property OurAutoRun As AutoRun
        Get
            Return Me.m_AutoRun
        End Get
        Set(value As AutoRun)
            Me.m_AutoRun = value
            Me.RecalcLists()
        End Set
    End Property

    ''' <summary>
    ''' Sorts the run's props by IsExclusion into the included and excluded boxes, and puts every
    ''' engine train group that no prop refers to into the third box. For example, with engine
    ''' groups A, B, C, D and props A (normal) and C (exclusion), the boxes show A, then C, then B
    ''' and D.
    ''' </summary>
    Private Sub RecalcLists()
        Try
            ' Remove the binding
            Me.Groups_ListBox.DataSource = Nothing
            Me.Excluded_ListBox.DataSource = Nothing
            Me.OtherGroups_ListBox.DataSource = Nothing
            If (Not Me.OurAutoRun Is Nothing) Then
                Dim GroupsBindingList As New List(Of AutoRun_TrainGroupProp)
                Dim ExclusionsBindingList As New List(Of AutoRun_TrainGroupProp)
                Dim ExcludedTrainGroup As New List(Of TrainGroup)
                ' Starts from a copy of all engine groups. The loop then removes each prop's
                ' group, whether the prop includes or excludes it, so a group already used by a
                ' prop is not offered again.
                ExcludedTrainGroup.AddRange(Me.OurAutoRun.Engine.TrainGroups)

                For Each TrainGroupProp As AutoRun_TrainGroupProp In Me.OurAutoRun.TrainGroupProps
                    ExcludedTrainGroup.Remove(TrainGroupProp.TrainGroup)
                    If (TrainGroupProp.IsExclusion = True) Then
                        ExclusionsBindingList.Add(TrainGroupProp)
                    Else
                        GroupsBindingList.Add(TrainGroupProp)
                    End If

                Next

                ' Each box keeps the props in their TrainGroupProps order, which is the order that
                ' MoveUp and MoveDown change.
                Me.Groups_ListBox.DataSource = GroupsBindingList
                Me.Excluded_ListBox.DataSource = ExclusionsBindingList

                Me.OtherGroups_ListBox.DataSource = ExcludedTrainGroup

            End If
            ' The handlers ignore their arguments, so calling them directly makes the button
            ' states match the rebuilt lists. This includes the empty case when no run is set.
            Me.Groups_ListBox_SelectedIndexChanged(Nothing, Nothing)
            Me.OtherGroups_ListBox_SelectedIndexChanged(Nothing, Nothing)
            Me.Excluded_ListBox_SelectedIndexChanged(Nothing, Nothing)


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub Add_Button_Click(sender As Object, e As EventArgs) Handles Add_Button.Click
        Try
            ' The cast holds because this box is bound to a List(Of TrainGroup). With nothing
            ' selected it gives Nothing, and the click does nothing.
            Dim SelectedItem As TrainGroup = DirectCast(Me.OtherGroups_ListBox.SelectedItem, TrainGroup)
            If (Not SelectedItem Is Nothing) Then
                If (Not Me.OurAutoRun Is Nothing) Then
                    Dim TrainGroupProp As New AutoRun_TrainGroupProp(SelectedItem)
                    Me.OurAutoRun.TrainGroupProps.Add(TrainGroupProp)
                    Me.RecalcLists()
                    ' The selection can only be set after RecalcLists, because the new prop is in
                    ' the box only once it has been rebound.
                    Me.Groups_ListBox.SelectedItem = TrainGroupProp
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Remove_Button_Click(sender As Object, e As EventArgs) Handles Remove_Button.Click
        Try
            Dim SelectedItem As AutoRun_TrainGroupProp = DirectCast(Me.Groups_ListBox.SelectedItem, AutoRun_TrainGroupProp)
            If (Not SelectedItem Is Nothing) Then
                If (Not Me.OurAutoRun Is Nothing) Then
                    Me.OurAutoRun.TrainGroupProps.Remove(SelectedItem)
                    Me.RecalcLists()
                    ' After the rebuild, the removed group is back in the other-groups box and is
                    ' selected there.
                    Me.OtherGroups_ListBox.SelectedItem = SelectedItem.TrainGroup
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub MoveUp_Button_Click(sender As Object, e As EventArgs) Handles MoveUp_Button.Click
        Try
            Dim SelectedItem As AutoRun_TrainGroupProp = DirectCast(Me.Groups_ListBox.SelectedItem, AutoRun_TrainGroupProp)
            If (Not SelectedItem Is Nothing) Then
                If (Not Me.OurAutoRun Is Nothing) Then
                    ' The reorder happens in TrainGroupProps itself. The rebuilt box shows the new
                    ' order, and the moved prop is selected again by reference.
                    Me.OurAutoRun.TrainGroupProps.MoveUp(SelectedItem)
                    Me.RecalcLists()
                    Me.Groups_ListBox.SelectedItem = SelectedItem
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub MoveDown_Button_Click(sender As Object, e As EventArgs) Handles MoveDown_Button.Click
        Try
            Dim SelectedItem As AutoRun_TrainGroupProp = DirectCast(Me.Groups_ListBox.SelectedItem, AutoRun_TrainGroupProp)
            If (Not SelectedItem Is Nothing) Then
                If (Not Me.OurAutoRun Is Nothing) Then
                    Me.OurAutoRun.TrainGroupProps.MoveDown(SelectedItem)
                    Me.RecalcLists()
                    Me.Groups_ListBox.SelectedItem = SelectedItem
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Groups_ListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Groups_ListBox.SelectedIndexChanged
        Try
            Dim SelectedIndex As Integer = Me.Groups_ListBox.SelectedIndex
            ' Remove and both move buttons need a selected prop. SelectedIndex is -1 when the box
            ' is empty or nothing is selected.
            Me.Remove_Button.Enabled = (SelectedIndex >= 0)
            Me.MoveUp_Button.Enabled = (SelectedIndex >= 0)
            Me.MoveDown_Button.Enabled = (SelectedIndex >= 0)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub OtherGroups_ListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles OtherGroups_ListBox.SelectedIndexChanged
        Try
            Dim SelectedIndex As Integer = Me.OtherGroups_ListBox.SelectedIndex
            Me.Add_Button.Enabled = (SelectedIndex >= 0)
            ' Both add buttons take their group from this box, so both follow its selection.
            Me.Excl_Add_Button.Enabled = (SelectedIndex >= 0)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Excl_Add_Button_Click(sender As Object, e As EventArgs) Handles Excl_Add_Button.Click
        Try
            Dim SelectedItem As TrainGroup = DirectCast(Me.OtherGroups_ListBox.SelectedItem, TrainGroup)
            If (Not SelectedItem Is Nothing) Then
                If (Not Me.OurAutoRun Is Nothing) Then
                    Dim TrainGroupProp As New AutoRun_TrainGroupProp(SelectedItem)
                    ' This is the only difference from Add_Button_Click: the prop is marked as an
                    ' exclusion before it is added, so the rebuild places it in the excluded box.
                    TrainGroupProp.IsExclusion = True
                    Me.OurAutoRun.TrainGroupProps.Add(TrainGroupProp)
                    Me.RecalcLists()
                    Me.Excluded_ListBox.SelectedItem = TrainGroupProp
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Excl_Remove_Button_Click(sender As Object, e As EventArgs) Handles Excl_Remove_Button.Click
        Try
            Dim SelectedItem As AutoRun_TrainGroupProp = DirectCast(Me.Excluded_ListBox.SelectedItem, AutoRun_TrainGroupProp)
            If (Not SelectedItem Is Nothing) Then
                If (Not Me.OurAutoRun Is Nothing) Then
                    ' Drops the exclusion completely, so its group returns to the other-groups box
                    ' and not to the included list.
                    Me.OurAutoRun.TrainGroupProps.Remove(SelectedItem)
                    Me.RecalcLists()
                    Me.OtherGroups_ListBox.SelectedItem = SelectedItem.TrainGroup
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Excluded_ListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Excluded_ListBox.SelectedIndexChanged
        Try
            Dim SelectedIndex As Integer = Me.Excluded_ListBox.SelectedIndex
            ' Only the remove button belongs to this box. The exclusion add button follows the
            ' other-groups selection instead.
            Me.Excl_Remove_Button.Enabled = (SelectedIndex >= 0)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
