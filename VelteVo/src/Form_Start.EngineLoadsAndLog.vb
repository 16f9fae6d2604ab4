' Handles the train menu commands and clearing of the log for the start form. Each train command
' acts on Engine.CurrentTrainUI: the coal, water and oil resets ask for Yes first, and the
' throttle command flips a flag. Every handler does nothing when no train is current and shows any
' exception in a message box. It also declares Lang_Info and two delegate signatures for log
' messages.
Partial Public Class Form_Start
    Inherits System.Windows.Forms.Form
    Implements CydaRio.ILog

    ''' <summary>
    ''' Pairs a symbol with a display name; ToString returns Name, so list controls show Name.
    ''' </summary>
    Public Class Lang_Info
        Public Symbol As String
        Public Name As String
        ''' <summary>
        ''' Leaves Symbol and Name as Nothing.
        ''' </summary>
        Public Sub New()
        End Sub
        Public Sub New(ByVal Symbol As String, ByVal Name As String)
            Me.Symbol = Symbol
            Me.Name = Name
        End Sub
        Public Overrides Function ToString() As String
            Return Me.Name
        End Function
    End Class
    ''' <summary>
    ''' Signatures for sending a log message with its type and a progress message with a percentage.
    ''' </summary>
    Private Delegate Sub Log_Send_Delegate(ByVal Message As String, ByVal MsgType As CydaRio.ILog.MessageType)
    Private Delegate Sub Log_SendProgress_Delegate(ByVal Message As String, ByVal Percentage As Integer)


#Region "Actions - Trains"

    Private Sub LoadCoalToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LoadCoalToolStripMenuItem.Click
        Try
            ' No current train means the command is silently ignored.
            If Engine.CurrentTrainUI IsNot Nothing Then
                ' The prompt is formatted with the train's name, and the reset runs only on Yes;
                ' CoalReset, WaterReset and OilReset follow the same pattern below.
                If MessageBox.Show(Me, String.Format(My.Resources.Resources.Form_Start_ResetCoal, Engine.CurrentTrainUI.Name), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Engine.CurrentTrainUI.CoalReset()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub LoadWaterToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LoadWaterToolStripMenuItem.Click
        Try
            If Engine.CurrentTrainUI IsNot Nothing Then
                If MessageBox.Show(Me, String.Format(My.Resources.Resources.Form_Start_ResetWater, Engine.CurrentTrainUI.Name), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Engine.CurrentTrainUI.WaterReset()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub LoadOilToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LoadOilToolStripMenuItem.Click
        Try
            If Engine.CurrentTrainUI IsNot Nothing Then
                If MessageBox.Show(Me, String.Format(My.Resources.Resources.Form_Start_ResetOil, Engine.CurrentTrainUI.Name), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Engine.CurrentTrainUI.OilReset()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TrueThrotleModeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TrueThrotleModeToolStripMenuItem.Click
        Try
            If Engine.CurrentTrainUI IsNot Nothing Then
                With Engine.CurrentTrainUI
                    ' Toggles the flag without confirmation: on becomes off and off becomes on.
                    .TrueThrottle_IsOn = Not .TrueThrottle_IsOn
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Has no Handles clause; its body matches LogClear_Click and empties Log_TextBox.
    ''' </summary>
    Private Sub LogClear_Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Log_TextBox.Text = ""
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub LogClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LogClear.Click
        Try
            ' Clears every logged line at once; nothing is kept.
            Log_TextBox.Text = ""
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
