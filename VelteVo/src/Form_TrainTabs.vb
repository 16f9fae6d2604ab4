Public Class Form_TrainTabs
    ''' <summary>
    ''' Reads and writes the list through BindingSource.DataSource, so assigning a list rebinds the
    ''' form and reading casts the current data source back to a Train_Tab_List.
    ''' </summary>
    Public Property OurTrainTabs As WelraTix.Train_Tab_List
        Get
            Return CType(Me.BindingSource.DataSource, WelraTix.Train_Tab_List)
        End Get
        Set(ByVal value As WelraTix.Train_Tab_List)
            Me.BindingSource.DataSource = value
        End Set
    End Property
    ''' <summary>
    ''' Catches F1 before normal dialog key handling and sends it to the Help button's handler;
    ''' returning True marks the key as handled so the base class never sees it.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = Keys.F1 Then
            ' Passing Nothing for sender and e is harmless because the handler reads neither.
            Button_Pomoc_Click(Nothing, Nothing)
            Return True
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Private Sub Button_Pomoc_Click(sender As System.Object, e As System.EventArgs) Handles Button_Pomoc.Click
        ' Help opens only when Form_Start is set; otherwise both F1 and the button do nothing.
        If Form_Start IsNot Nothing Then
            Form_Start.Help_Pokaz(ExportIds.HelpTopicIds.HELP_SKALE_EN, ExportIds.HelpTopicIds.HELP_SKALE)
        End If
    End Sub

    Private Sub Button_Usun_Click(sender As System.Object, e As System.EventArgs) Handles Button_Usun.Click
        Try
            Dim ZaisTT As WelraTix.Train_Tab
            ZaisTT = ListBox.SelectedItem
            ' With no selection ZaisTT is Nothing and the click does nothing.
            If ZaisTT IsNot Nothing Then
                ' The entry is removed only after the user answers Yes.
                If MessageBox.Show(Me, My.Resources.Form_TrainTabs_Delete,
                                       "", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    Me.OurTrainTabs.Remove(ZaisTT)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_Dodaj_Click(sender As System.Object, e As System.EventArgs) Handles Button_Dodaj.Click
        ' Appends an entry through the list's AddNew and selects the returned item so it can be
        ' edited at once.
        ListBox.SelectedItem = OurTrainTabs.AddNew
    End Sub

    Private Sub Button_OK_Click(sender As System.Object, e As System.EventArgs) Handles Button_OK.Click
        Try
            ' Setting DialogResult closes a modally shown form and returns OK to the caller.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_WGore_Click(sender As System.Object, e As System.EventArgs) Handles Button_WGore.Click
        Try
            Dim ZaisTT As WelraTix.Train_Tab
            ZaisTT = ListBox.SelectedItem
            If ZaisTT IsNot Nothing Then
                ' Reordering is left to the list, and it only acts on the selected entry.
                OurTrainTabs.MoveUp(ZaisTT)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_WDol_Click(sender As System.Object, e As System.EventArgs) Handles Button_WDol.Click
        Try
            Dim ZaisTT As WelraTix.Train_Tab
            ZaisTT = ListBox.SelectedItem
            If ZaisTT IsNot Nothing Then
                OurTrainTabs.MoveDown(ZaisTT)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private InLoad As Boolean = False
End Class
