''' <summary>
''' Lets the user edit a list of workflow global variables bound to the dialog through
''' BindingSource1. OurGlobals reads and writes that binding source's data source, so Add and Delete
''' change the same list object the bound controls show. OK closes the dialog with an OK result.
''' Errors thrown while adding or removing are shown in a message box instead of escaping the click
''' handler.
''' </summary>
Public Class Globals_Form

    Public Property OurGlobals As WelraTix.WFGlobalVariable_List
        Get
            Return BindingSource1.DataSource
        End Get
        Set(value As WelraTix.WFGlobalVariable_List)
            BindingSource1.DataSource = value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Add_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Add_Button.Click
        Try
            Dim ourList As WelraTix.WFGlobalVariable_List = OurGlobals
            ' With no list assigned yet, Add does nothing.
            If Not ourList Is Nothing Then
                ourList.AddNew()
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Delete_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Delete_Button.Click
        Try
            Dim ourList As WelraTix.WFGlobalVariable_List = OurGlobals
            ' SelectedItem is Nothing when no row is selected, so the removal below is skipped.
            Dim ourRecord As WelraTix.WFGlobalVariable = Globals_ListBox.SelectedItem
            If Not ourRecord Is Nothing AndAlso Not ourList Is Nothing Then
                ourList.Remove(ourRecord)
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
