' Edits the speed limits at the two ends of a SpeedLimitCell. The caller sets OurSpeedLimit before
' showing the form. OnLoad copies the cell's flags and limits into the controls, and each checkbox
' or numeric change writes straight back to the cell, so edits apply at once rather than on OK.
' Controls numbered 0 map to RightTopEnd and controls numbered 1 map to LeftBottomEnd.
Option Explicit On

Imports WelraTix

Public Class Plansza_fSpeedLimit

    ''' <summary>
    ''' When this is Nothing, the controls keep their default values and no handler writes anything.
    ''' </summary>
    Public OurSpeedLimit As SpeedLimitCell

    Protected Overloads Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Filling the controls below raises their change handlers, which write the same values
        ' back to the cell because OurSpeedLimit is already set.
        If (OurSpeedLimit Is Nothing) Then Exit Sub

        With OurSpeedLimit
            SpeedLimit0_CheckBox.Checked = .IsSpeedLimit(Block.BlockEnds.RightTopEnd)
            SpeedLimit1_CheckBox.Checked = .IsSpeedLimit(Block.BlockEnds.LeftBottomEnd)
            ' The stored limit must lie within the control's Minimum and Maximum, or this
            ' assignment throws.
            SpeedLimit0_NumericUpDown.Value = .SpeedLimit(Block.BlockEnds.RightTopEnd)
            SpeedLimit1_NumericUpDown.Value = .SpeedLimit(Block.BlockEnds.LeftBottomEnd)
        End With
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Try
            ' Setting DialogResult closes a form shown with ShowDialog and returns OK to the
            ' caller.
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub SpeedLimit0_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpeedLimit0_CheckBox.CheckedChanged
        Try
            If (OurSpeedLimit Is Nothing) Then Exit Sub

            OurSpeedLimit.IsSpeedLimit(Block.BlockEnds.RightTopEnd) = SpeedLimit0_CheckBox.Checked

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub SpeedLimit1_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpeedLimit1_CheckBox.CheckedChanged
        Try
            If (OurSpeedLimit Is Nothing) Then Exit Sub

            OurSpeedLimit.IsSpeedLimit(Block.BlockEnds.LeftBottomEnd) = SpeedLimit1_CheckBox.Checked

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub SpeedLimit0_NumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpeedLimit0_NumericUpDown.ValueChanged
        Try
            If (OurSpeedLimit Is Nothing) Then Exit Sub

            ' Convert.ToInt32 rounds a Decimal to the nearest integer, with halves going to even,
            ' so 2.5 stores 2.
            OurSpeedLimit.SpeedLimit(Block.BlockEnds.RightTopEnd) = Convert.ToInt32(SpeedLimit0_NumericUpDown.Value)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub SpeedLimit1_NumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpeedLimit1_NumericUpDown.ValueChanged
        Try
            If (OurSpeedLimit Is Nothing) Then Exit Sub

            OurSpeedLimit.SpeedLimit(Block.BlockEnds.LeftBottomEnd) = Convert.ToInt32(SpeedLimit1_NumericUpDown.Value)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
