''' <summary>
''' Dialog for choosing which of the engine's blocks belong to an automatic run. On load it lists
''' every block in Engine.Blocks and checks those that already have an entry in AutoPrzejazd.Bloki.
''' The close button makes the run's entries match the checked set and then returns OK. Cancel
''' returns without changing the run, and two other buttons check or uncheck every item.
''' </summary>
Public Class AutoPrzejazd_Bloki_Form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Engine and AutoPrzejazd must be assigned before the form loads, because OnLoad reads both.
    ''' </summary>
    Public Engine As WelraTix.DccEngine
    Public AutoPrzejazd As WelraTix.AutoRun

    Protected Overloads Overrides Sub OnLoad(ByVal e As System.EventArgs)
        For Each b As WelraTix.Block In Engine.Blocks
            CheckedListBox_Bloki.Items.Add(b)
        Next
        For Each b As WelraTix.AutoRun_Block In AutoPrzejazd.Bloki
            ' An entry whose block is not in Engine.Blocks gets -1 here and stays unchecked, so
            ' the close button will detach it.
            Dim n As Integer = CheckedListBox_Bloki.Items.IndexOf(b.Blok)
            If (n >= 0) Then CheckedListBox_Bloki.SetItemChecked(n, True)
        Next
        MyBase.OnLoad(e)
    End Sub

    Private Sub Button_Zamknij_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Zamknij.Click
        Try
            Dim items As System.Windows.Forms.CheckedListBox.CheckedItemCollection = CheckedListBox_Bloki.CheckedItems
            ' In the first pass, each checked block with no entry pointing to that same object
            ' gets a new AutoRun_Block built on AutoPrzejazd.
            For Each b As WelraTix.Block In items
                Dim z As Boolean = False
                For Each p As WelraTix.AutoRun_Block In AutoPrzejazd.Bloki
                    If p.Blok Is b Then
                        z = True : Exit For
                    End If
                Next
                If (Not z) Then
                    Dim ab As New WelraTix.AutoRun_Block(AutoPrzejazd, b)
                End If
            Next
            items = CheckedListBox_Bloki.CheckedItems
            ' This pass runs after the additions, so new entries match checked blocks and are
            ' kept. Counting down keeps the unvisited indices valid if detaching drops an entry
            ' from Bloki.
            For i As Integer = AutoPrzejazd.Bloki.Count - 1 To 0 Step -1
                Dim b As WelraTix.AutoRun_Block = AutoPrzejazd.Bloki(i)
                Dim z As Boolean = False
                For Each ab As WelraTix.Block In items
                    If (b.Blok Is ab) Then
                        z = True : Exit For
                    End If
                Next
                If (Not z) Then
                    b.AutoPrzejazd = Nothing
                End If
            Next
            ' OK is set only when both passes finish. On an exception the message is shown, the
            ' dialog stays open, and any changes already made remain.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_Anuluj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Anuluj.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button_Zaznacz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Zaznacz.Click
        Try
            For i As Integer = 0 To CheckedListBox_Bloki.Items.Count - 1
                CheckedListBox_Bloki.SetItemChecked(i, True)
            Next
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_Odznacz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Odznacz.Click
        Try
            For i As Integer = 0 To CheckedListBox_Bloki.Items.Count - 1
                CheckedListBox_Bloki.SetItemChecked(i, False)
            Next
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
