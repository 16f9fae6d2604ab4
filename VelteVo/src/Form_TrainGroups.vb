''' <summary>
''' Lets the user edit a list of train groups that the caller hands in through OurTrainGroups. The
''' list is held as the BindingSource's data source. The item selected in ListBox is what the
''' delete, move-up and move-down buttons act on, and the add button selects the group it creates.
''' Whether the name text boxes are enabled follows whether BindingSource has a current item. F1 and
''' the help button open the same help topics, and OK closes the dialog with an OK result.
''' </summary>
Public Class Form_TrainGroups

    ''' <summary>
    ''' The list lives only in BindingSource.DataSource, so the getter returns whatever was last
    ''' bound.
    ''' </summary>
    Public Property OurTrainGroups() As WelraTix.TrainGroup_List
        Get
            Return BindingSource.DataSource
        End Get
        Set(ByVal value As WelraTix.TrainGroup_List)
            BindingSource.DataSource = value
            ' Re-evaluates the text boxes right after rebinding instead of waiting for a
            ' CurrentChanged event.
            BindingSource_CurrentChanged(Nothing, Nothing)
        End Set
    End Property

    ' enable/disable stuff
    Private InLoad As Boolean = False
    Private Sub BindingSource_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BindingSource.CurrentChanged
        Try
            ' An empty list leaves Current as Nothing, so both text boxes are disabled until a
            ' group exists.
            Dim enabled As Boolean = (BindingSource.Current IsNot Nothing)
            TextBox_Nazwa.Enabled = enabled
            TextBox1.Enabled = enabled
        Catch exception As System.Exception
            Windows.Forms.MessageBox.Show(Me, exception.Message)
        End Try
    End Sub


    ' help start 
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Catches F1 before the default dialog key handling, and returning True marks the key as
        ' handled.
        If keyData = System.Windows.Forms.Keys.F1 Then
            Button_Pomoc_Click(Nothing, Nothing)
            Return True
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Private Sub Button_Pomoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Pomoc.Click
        ' Checking the backing field keeps My.Forms from creating a new start form just to show
        ' help.
        If (My.Forms.m_Form_Start IsNot Nothing) Then My.Forms.Form_Start.Help_Pokaz(ExportIds.HelpTopicIds.HELP_SKALE_EN, ExportIds.HelpTopicIds.HELP_SKALE)
    End Sub

    ' Usuniecie zaznaczonego obszaru
    Private Sub Button_Usun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Usun.Click
        Try
            Dim trainGroupToDelete As WelraTix.TrainGroup = ListBox.SelectedItem
            If trainGroupToDelete Is Nothing Then Return
            ' Any answer other than Yes leaves the list unchanged.
            If Windows.Forms.MessageBox.Show(Me, My.Resources.Form_TrainGroups_Delete, _
                                             "", System.Windows.Forms.MessageBoxButtons.YesNo) <> _
                                             System.Windows.Forms.DialogResult.Yes Then Return
            OurTrainGroups.Remove(trainGroupToDelete)
        Catch exception As System.Exception
            Windows.Forms.MessageBox.Show(Me, exception.Message)
        End Try
    End Sub

    ' Dodanie nowego obszaru
    Private Sub Button_Dodaj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Dodaj.Click
        ' AddNew appends a new group, and selecting it puts it straight into editing.
        ListBox.SelectedItem = OurTrainGroups.AddNew()
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Try
            ' Setting DialogResult closes the modal form and reports OK to the caller.
            DialogResult = Windows.Forms.DialogResult.OK
        Catch exception As System.Exception
            Windows.Forms.MessageBox.Show(Me, exception.Message)
        End Try
    End Sub

    Private Sub Button_WGore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_WGore.Click
        Try
            ' przesuniecie w gore
            Dim idx As WelraTix.TrainGroup = ListBox.SelectedItem
            ' idx holds the selected group itself, not its position, and MoveUp receives that
            ' object.
            If idx IsNot Nothing Then Me.OurTrainGroups.MoveUp(idx)
        Catch exception As System.Exception
            Windows.Forms.MessageBox.Show(Me, exception.Message)
        End Try
    End Sub

    Private Sub Button_WDol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_WDol.Click
        Try
            ' przesuniecie w dol
            Dim idx As WelraTix.TrainGroup = ListBox.SelectedItem
            ' Same as moving up: the selected group object is passed to MoveDown.
            If idx IsNot Nothing Then Me.OurTrainGroups.MoveDown(idx)
        Catch exception As System.Exception
            Windows.Forms.MessageBox.Show(Me, exception.Message)
        End Try
    End Sub


End Class
