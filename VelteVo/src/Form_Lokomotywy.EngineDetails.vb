' Pushes edits from the locomotive form's controls into AktLokomotywa, the train being edited,
' with one handler per control. It also shows a decoder CV as a number, a meaning and eight bits.
' Most handlers do nothing when no train is selected, and those that check InLoad also skip
' writing while the form fills its controls from a train, so loading does not echo values back.
' Every handler catches its own exceptions and shows the message over the form, so a bad entry
' leaves the stored value as it was. In the CV part the tree, the CV number box and the value box
' drive each other, and the flags Blokada_CV and Blokada_Wartosc stop that chain from recursing.
Imports CydaRio
Imports WelraTix
Imports CydaRioWin
Imports SolvaVan

Partial Public Class Form_Lokomotywy
  Inherits System.Windows.Forms.Form

#Region "DekodowanieWartoci"

  ''' <summary>
  ''' Mirrors the decimal value typed into the box as hex, as eight bit boxes and as the matching
  ''' meaning. For 200 the hex box shows C8 and bits 3, 6 and 7 are ticked (8 + 64 + 128). Bits
  ''' above 7 are not shown, so 256 gives 100 in hex and no ticks.
  ''' </summary>
  Private Sub TextBox_Wartosc_TextChanged(sender As Object, e As EventArgs) Handles TextBox_Wartosc.TextChanged

    ' Any nested call made while this one runs returns at once. Finally clears the flag even after
    ' an error, so the box is not left locked.
    If Blokada_Wartosc Then Exit Sub

    Try
      Blokada_Wartosc = True

      Dim val As Integer
      If TextBox_Wartosc.Text.Length > 0 Then
        ' CInt accepts numeric text and rounds halves to even, so 12.5 gives 12. Text that is not
        ' a number throws, and the Catch shows the message while the hex, bit and meaning controls
        ' keep their old state.
        val = CInt(TextBox_Wartosc.Text)
        TextBox_WartoscHex.Text = val.ToString("X")
      Else
        ' An empty box counts as 0, so every bit is cleared and a meaning numbered 0 is selected
        ' if the list has one.
        val = 0
        TextBox_WartoscHex.Text = ""
      End If

      ' Bit n is ticked when the value AND 2^n is not zero. A negative value has every low bit
      ' set, so -1 ticks all eight boxes and shows FFFFFFFF.
      CheckBox_Bit0.Checked = (val And 1) <> 0
      CheckBox_Bit1.Checked = (val And 2) <> 0
      CheckBox_Bit2.Checked = (val And 4) <> 0
      CheckBox_Bit3.Checked = (val And 8) <> 0

      CheckBox_Bit4.Checked = (val And 16) <> 0
      CheckBox_Bit5.Checked = (val And 32) <> 0
      CheckBox_Bit6.Checked = (val And 64) <> 0
      CheckBox_Bit7.Checked = (val And 128) <> 0

      Dim Found As Boolean = False
      ' The first item whose number equals the value wins. With no match the selection is cleared,
      ' so a meaning left from an earlier value does not stay showing.
      For Each t As Form_EdytorCV.ElementListy In ComboBox_Znaczenie.Items
        If t.Numer = val Then
          ComboBox_Znaczenie.SelectedItem = t
          Found = True
          Exit For
        End If
      Next t

      If Not Found Then
        ComboBox_Znaczenie.SelectedIndex = -1
      End If

    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    Finally
      Blokada_Wartosc = False
    End Try

  End Sub

#End Region

#Region "ProfilowanieToru"

  Private Sub Button_ProfilEdit_Click(sender As Object, e As EventArgs) Handles Button_ProfilEdit.Click

    Try
      ' Without a train there is nothing to profile, so the dialog does not open.
      If AktLokomotywa Is Nothing Then Exit Sub

      ' The profile dialog gets the same train object and runs modally, and Using disposes it once
      ' it closes.
      Using W As New Form_Profilowanie2
        W.AktLokomotywa = AktLokomotywa
        W.ShowDialog(Me)
      End Using

      ' The charts are redrawn only after the dialog returns, so they show whatever the dialog
      ' left in the train.
      Ctl_ProfilWykresy1.myRefresh()

    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try

  End Sub

#End Region

#Region "SelectedCVSet"
  Private Sub ComboBox_CVSet_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_CVSet.SelectedIndexChanged
    Try
      ' The tree gets the new set even when no train is selected, so the CV list follows the combo
      ' box, while the train takes the set only when one is selected.
      Dim x As CVSet = ComboBox_CVSet.mySelectedItem
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.CVSet = x
      TreeView.myCVSet = x
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub
#End Region

#Region "Distance"

  ''' <summary>
  ''' The distance handlers write straight through to the train. Checkbox changes are saved at once,
  ''' and text boxes save on Validated, when focus leaves after validation succeeds.
  ''' </summary>
  Private Sub Distance_Enable_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Distance_Enable_CheckBox.CheckedChanged
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.DistanceEnable = Distance_Enable_CheckBox.Checked
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Distance_Show_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Distance_Show_CheckBox.CheckedChanged
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.DistanceShow = Distance_Show_CheckBox.Checked
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Distance_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Distance_TextBox.Validated
    Try
      ' CDec throws on empty or non-numeric text, so the message is shown and the stored distance
      ' stays as it was.
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.DistanceRealKm = CDec(Distance_TextBox.Text)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Distance2_Enable_CheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Distance2_Enable_CheckBox.CheckedChanged
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.Distance2Enable = Distance2_Enable_CheckBox.Checked
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Distance2_Show_CheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Distance2_Show_CheckBox.CheckedChanged
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.Distance2Show = Distance2_Show_CheckBox.Checked
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Distance2_TextBox_Validated(sender As System.Object, e As System.EventArgs) Handles Distance2_TextBox.Validated
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.Distance2RealKm = CDec(Distance2_TextBox.Text)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Distance2_Reset_Button_Click(sender As System.Object, e As System.EventArgs) Handles Distance2_Reset_Button.Click
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.Distance2RealKm = 0D
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

#End Region

#Region "ColorMono"

#Region "Coal"

  ''' <summary>
  ''' Coal, water and oil each have an alternative name and prefix. These handlers do not check the
  ''' length, so empty text is stored as it stands.
  ''' </summary>
  Private Sub Coal_Name_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Coal_Name_TextBox.Validated
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.CoalAltName = Coal_Name_TextBox.Text
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Coal_Prefix_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Coal_Prefix_TextBox.Validated
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.CoalAltPrefix = Coal_Prefix_TextBox.Text
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

#End Region

#Region "Water"

  Private Sub Water_Name_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Water_Name_TextBox.Validated
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.WaterAltName = Water_Name_TextBox.Text
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Water_Prefix_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Water_Prefix_TextBox.Validated
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.WaterAltPrefix = Water_Prefix_TextBox.Text
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

#End Region

#Region "Oil"

  Private Sub Oil_Name_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Oil_Name_TextBox.Validated
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.OilAltName = Oil_Name_TextBox.Text
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Oil_Prefix_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Oil_Prefix_TextBox.Validated
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.OilAltPrefix = Oil_Prefix_TextBox.Text
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

#End Region

#Region "ColorCtrl"

  ''' <summary>
  ''' ColorChangedEvent comes from the colour control, and its current Color is copied into the
  ''' train on every change.
  ''' </summary>
  Private Sub Coal_ColorCtrl_ColorChangedEvent(ByVal caller As Object, ByVal arg As EventArgs) Handles Coal_ColorCtrl.ColorChangedEvent
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.CoalColor = Coal_ColorCtrl.Color
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Water_ColorCtrl_ColorChangedEvent(ByVal caller As Object, ByVal arg As EventArgs) Handles Water_ColorCtrl.ColorChangedEvent
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.WaterColor = Water_ColorCtrl.Color
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Oil_ColorCtrl_ColorChangedEvent(ByVal caller As Object, ByVal arg As EventArgs) Handles Oil_ColorCtrl.ColorChangedEvent
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.OilColor = Oil_ColorCtrl.Color
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

#End Region

#End Region

#Region "CoalStart"

  Private Sub Coal_Show_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Coal_Show_CheckBox.CheckedChanged
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.CoalShow = Coal_Show_CheckBox.Checked
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' The consumption, start and distance boxes for coal, water and oil all follow this pattern.
  ''' Empty text leaves the train alone, text that IsNumeric rejects is replaced by the stored
  ''' value, and anything else is converted and stored.
  ''' </summary>
  Private Sub Coal_Consum_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Coal_Consum_TextBox.Validated
    Try
      If AktLokomotywa IsNot Nothing AndAlso Coal_Consum_TextBox.Text.Length > 0 Then
        If Not IsNumeric(Coal_Consum_TextBox.Text) Then
          ' Example: with 12.5 stored, typing abc puts 12.5 back in the box, so the box returns to
          ' what the train holds.
          Coal_Consum_TextBox.Text = CStr(AktLokomotywa.CoalConsumptionPer100km)
        Else
          AktLokomotywa.CoalConsumptionPer100km = CDbl(Coal_Consum_TextBox.Text)
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Coal_Start_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Coal_Start_TextBox.Validated
    Try
      If AktLokomotywa IsNot Nothing AndAlso Coal_Start_TextBox.Text.Length > 0 Then
        If Not IsNumeric(Coal_Start_TextBox.Text) Then
          Coal_Start_TextBox.Text = CStr(AktLokomotywa.CoalStartCapacity)
        Else
          AktLokomotywa.CoalStartCapacity = CDbl(Coal_Start_TextBox.Text)
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Coal_Distance_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Coal_Distance_TextBox.Validated
    Try
      If AktLokomotywa IsNot Nothing AndAlso Coal_Distance_TextBox.Text.Length > 0 Then
        If Not IsNumeric(Coal_Distance_TextBox.Text) Then
          ' The box shows real kilometres while the train stores centimetres. On the way out the
          ' stored Decimal goes through cm2kmReal, and on the way in the typed value goes through
          ' kmReal2cm.
          Coal_Distance_TextBox.Text = CStr(AktLokomotywa.cm2kmReal(CDbl(AktLokomotywa.CoalStartDistance)))
        Else
          ' New Decimal turns the Double from kmReal2cm back into the stored type. It throws
          ' OverflowException for a result outside Decimal's range, and the Catch reports that.
          AktLokomotywa.CoalStartDistance = New Decimal(AktLokomotywa.kmReal2cm(CDbl(Coal_Distance_TextBox.Text)))
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

#End Region

#Region "WaterStart"

  Private Sub Water_Show_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Water_Show_CheckBox.CheckedChanged
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.WaterShow = Water_Show_CheckBox.Checked
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Same pattern as coal consumption, applied to WaterConsumptionPer100km.
  ''' </summary>
  Private Sub Water_Consum_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Water_Consum_TextBox.Validated
    Try
      If AktLokomotywa IsNot Nothing AndAlso Water_Consum_TextBox.Text.Length > 0 Then
        If Not IsNumeric(Water_Consum_TextBox.Text) Then
          Water_Consum_TextBox.Text = CStr(AktLokomotywa.WaterConsumptionPer100km)
        Else
          AktLokomotywa.WaterConsumptionPer100km = CDbl(Water_Consum_TextBox.Text)
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Water_Start_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Water_Start_TextBox.Validated
    Try
      If AktLokomotywa IsNot Nothing AndAlso Water_Start_TextBox.Text.Length > 0 Then
        If Not IsNumeric(Water_Start_TextBox.Text) Then
          Water_Start_TextBox.Text = CStr(AktLokomotywa.WaterStartCapacity)
        Else
          AktLokomotywa.WaterStartCapacity = CDbl(Water_Start_TextBox.Text)
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Same km-to-cm round trip as the coal distance, applied to WaterStartDistance.
  ''' </summary>
  Private Sub Water_Distance_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Water_Distance_TextBox.Validated
    Try
      If AktLokomotywa IsNot Nothing AndAlso Water_Distance_TextBox.Text.Length > 0 Then
        If Not IsNumeric(Water_Distance_TextBox.Text) Then
          Water_Distance_TextBox.Text = CStr(AktLokomotywa.cm2kmReal(CDbl(AktLokomotywa.WaterStartDistance)))
        Else
          AktLokomotywa.WaterStartDistance = New Decimal(AktLokomotywa.kmReal2cm(CDbl(Water_Distance_TextBox.Text)))
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

#End Region

#Region "OilStart"

  Private Sub Oil_Show_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Oil_Show_CheckBox.CheckedChanged
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.OilShow = Oil_Show_CheckBox.Checked
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Oil repeats the coal pattern, so each box keeps empty input out and restores non-numeric input
  ''' from the train.
  ''' </summary>
  Private Sub Oil_Consum_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Oil_Consum_TextBox.Validated
    Try
      If AktLokomotywa IsNot Nothing AndAlso Oil_Consum_TextBox.Text.Length > 0 Then
        If Not IsNumeric(Oil_Consum_TextBox.Text) Then
          Oil_Consum_TextBox.Text = CStr(AktLokomotywa.OilConsumptionPer100km)
        Else
          AktLokomotywa.OilConsumptionPer100km = CDbl(Oil_Consum_TextBox.Text)
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Oil_Start_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Oil_Start_TextBox.Validated
    Try
      If AktLokomotywa IsNot Nothing AndAlso Oil_Start_TextBox.Text.Length > 0 Then
        If Not IsNumeric(Oil_Start_TextBox.Text) Then
          Oil_Start_TextBox.Text = CStr(AktLokomotywa.OilStartCapacity)
        Else
          AktLokomotywa.OilStartCapacity = CDbl(Oil_Start_TextBox.Text)
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Same km-to-cm round trip as the coal distance, applied to OilStartDistance.
  ''' </summary>
  Private Sub Oil_Distance_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Oil_Distance_TextBox.Validated
    Try
      If AktLokomotywa IsNot Nothing AndAlso Oil_Distance_TextBox.Text.Length > 0 Then
        If Not IsNumeric(Oil_Distance_TextBox.Text) Then
          Oil_Distance_TextBox.Text = CStr(AktLokomotywa.cm2kmReal(CDbl(AktLokomotywa.OilStartDistance)))
        Else
          AktLokomotywa.OilStartDistance = New Decimal(AktLokomotywa.kmReal2cm(CDbl(Oil_Distance_TextBox.Text)))
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

#End Region

#Region "TrainTabs"

  Private Sub TrainTabs_Button_Click(sender As System.Object, e As System.EventArgs) Handles TrainTabs_Button.Click
    Try
      Using f As New Form_TrainTabs
        ' The tabs belong to Engine, not to a train, so this dialog opens even when no train is
        ' selected.
        f.OurTrainTabs = Engine.TrainTabs
        f.ShowDialog(Me)
      End Using
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub TT_IsOn_CheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles TT_IsOn_CheckBox.CheckedChanged
    Try
      ' The TrueThrottle switch is written to the train on each check change.
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.TrueThrottle_IsOn = TT_IsOn_CheckBox.Checked
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Shared by the eight descent time controls, slots 0 to 7. No picks the slot of
  ''' TrueThrottle_DescSec, so each control's handler must pass its own slot.
  ''' </summary>
  Private Sub Desc_AfterValueChanged(value As Integer, No As Integer)
    Try
      If AktLokomotywa IsNot Nothing Then
        AktLokomotywa.TrueThrottle_DescSec(No) = value
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub TT_DescSec_NumericUpDown0_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_DescSec_NumericUpDown0.ValueChanged
    ' CInt rounds a fractional Value to the nearest whole number with halves to even, so 2.5 would
    ' store 2.
    Desc_AfterValueChanged(CInt(TT_DescSec_NumericUpDown0.Value), 0)
  End Sub

  Private Sub TT_DescSec_NumericUpDown1_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_DescSec_NumericUpDown1.ValueChanged
    Desc_AfterValueChanged(CInt(TT_DescSec_NumericUpDown1.Value), 1)
  End Sub

  Private Sub TT_DescSec_NumericUpDown2_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_DescSec_NumericUpDown2.ValueChanged
    Desc_AfterValueChanged(CInt(TT_DescSec_NumericUpDown2.Value), 2)
  End Sub

  Private Sub TT_DescSec_NumericUpDown3_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_DescSec_NumericUpDown3.ValueChanged
    Desc_AfterValueChanged(CInt(TT_DescSec_NumericUpDown3.Value), 3)
  End Sub

  Private Sub TT_DescSec_NumericUpDown4_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_DescSec_NumericUpDown4.ValueChanged
    Desc_AfterValueChanged(CInt(TT_DescSec_NumericUpDown4.Value), 4)
  End Sub

  Private Sub TT_DescSec_NumericUpDown5_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_DescSec_NumericUpDown5.ValueChanged
    Desc_AfterValueChanged(CInt(TT_DescSec_NumericUpDown5.Value), 5)
  End Sub

  Private Sub TT_DescSec_NumericUpDown6_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_DescSec_NumericUpDown6.ValueChanged
    Desc_AfterValueChanged(CInt(TT_DescSec_NumericUpDown6.Value), 6)
  End Sub

  Private Sub TT_DescSec_NumericUpDown7_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_DescSec_NumericUpDown7.ValueChanged
    Desc_AfterValueChanged(CInt(TT_DescSec_NumericUpDown7.Value), 7)
  End Sub

  ''' <summary>
  ''' Shared by the acceleration time controls. Their handlers start at slot 1, so slot 0 of
  ''' TrueThrottle_AccSec is not written from this form.
  ''' </summary>
  Private Sub Acc_AfterValueChanged(value As Integer, No As Integer)
    Try
      If AktLokomotywa IsNot Nothing Then
        AktLokomotywa.TrueThrottle_AccSec(No) = value
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub TT_AccSec_NumericUpDown1_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_AccSec_NumericUpDown1.ValueChanged
    Acc_AfterValueChanged(CInt(TT_AccSec_NumericUpDown1.Value), 1)
  End Sub

  Private Sub TT_AccSec_NumericUpDown2_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_AccSec_NumericUpDown2.ValueChanged
    Acc_AfterValueChanged(CInt(TT_AccSec_NumericUpDown2.Value), 2)
  End Sub

  Private Sub TT_AccSec_NumericUpDown3_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_AccSec_NumericUpDown3.ValueChanged
    Acc_AfterValueChanged(CInt(TT_AccSec_NumericUpDown3.Value), 3)
  End Sub

  Private Sub TT_AccSec_NumericUpDown4_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_AccSec_NumericUpDown4.ValueChanged
    Acc_AfterValueChanged(CInt(TT_AccSec_NumericUpDown4.Value), 4)
  End Sub

  Private Sub TT_AccSec_NumericUpDown5_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_AccSec_NumericUpDown5.ValueChanged
    Acc_AfterValueChanged(CInt(TT_AccSec_NumericUpDown5.Value), 5)
  End Sub

  Private Sub TT_AccSec_NumericUpDown6_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_AccSec_NumericUpDown6.ValueChanged
    Acc_AfterValueChanged(CInt(TT_AccSec_NumericUpDown6.Value), 6)
  End Sub

  Private Sub TT_AccSec_NumericUpDown7_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_AccSec_NumericUpDown7.ValueChanged
    Acc_AfterValueChanged(CInt(TT_AccSec_NumericUpDown7.Value), 7)
  End Sub

  ''' <summary>
  ''' Shared by the acceleration speed controls, slots 1 to 7. The value is passed as a Double
  ''' without rounding.
  ''' </summary>
  Private Sub Speed_AfterValueChanged(value As Double, No As Integer)
    Try
      If AktLokomotywa IsNot Nothing Then
        AktLokomotywa.TrueThrottle_AccMaxSpeedPercent(No) = value
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub TT_AccSpeed_NumericUpDown1_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_AccSpeed_NumericUpDown1.ValueChanged
    Speed_AfterValueChanged(CDbl(TT_AccSpeed_NumericUpDown1.Value), 1)
  End Sub

  Private Sub TT_AccSpeed_NumericUpDown2_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_AccSpeed_NumericUpDown2.ValueChanged
    Speed_AfterValueChanged(CDbl(TT_AccSpeed_NumericUpDown2.Value), 2)
  End Sub

  Private Sub TT_AccSpeed_NumericUpDown3_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_AccSpeed_NumericUpDown3.ValueChanged
    Speed_AfterValueChanged(CDbl(TT_AccSpeed_NumericUpDown3.Value), 3)
  End Sub


  Private Sub TT_AccSpeed_NumericUpDown4_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_AccSpeed_NumericUpDown4.ValueChanged
    Speed_AfterValueChanged(CDbl(TT_AccSpeed_NumericUpDown4.Value), 4)
  End Sub

  Private Sub TT_AccSpeed_NumericUpDown5_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_AccSpeed_NumericUpDown5.ValueChanged
    Speed_AfterValueChanged(CDbl(TT_AccSpeed_NumericUpDown5.Value), 5)
  End Sub

  Private Sub TT_AccSpeed_NumericUpDown6_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_AccSpeed_NumericUpDown6.ValueChanged
    Speed_AfterValueChanged(CDbl(TT_AccSpeed_NumericUpDown6.Value), 6)
  End Sub

  Private Sub TT_AccSpeed_NumericUpDown7_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TT_AccSpeed_NumericUpDown7.ValueChanged
    Speed_AfterValueChanged(CDbl(TT_AccSpeed_NumericUpDown7.Value), 7)
  End Sub

  ''' <summary>
  ''' Puts back the default times and speeds, then shows them.
  ''' </summary>
  Private Sub TrueThrottle_Reset_Button_Click(sender As System.Object, e As System.EventArgs) Handles TrueThrottle_Reset_Button.Click
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.TrueThrottle_ResetToDefault()
      ' The list's selection handler is reused to refill every control from the train. It is
      ' called with Nothing for sender and args, and even when no train is selected, so it must
      ' not depend on either.
      ListBox_Lokomotywy_SelectedValueChanged(Nothing, Nothing)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

#End Region

#Region "Ogolne"

  ''' <summary>
  ''' The list shows the name, so it is told that the train changed.
  ''' </summary>
  Private Sub TextBox_Nazwa_Validated(sender As Object, e As EventArgs) Handles TextBox_Nazwa.Validated
    Try
      If AktLokomotywa IsNot Nothing Then
        AktLokomotywa.Name = TextBox_Nazwa.Text
        ' The name is set first, so the list redraws with the new name when told of the change.
        Engine.Trains.OnItemChanged(AktLokomotywa)
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub TextBox_Adres_Validated(sender As Object, e As EventArgs) Handles TextBox_Adres.Validated
    Try
      ' CInt converts whatever Value holds, and a value it cannot convert throws and is reported.
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.Address = CInt(TextBox_Adres.Value)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' The items follow Train.SpeedStepsTypes: 14, 27, 28 and 128 steps.
  ''' </summary>
  Private Sub ComboBox_PredkoscMax_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_PredkoscMax.SelectedIndexChanged
    Try
      ' SelectedIndex is cast straight to the enum, so the item order must match the enum order.
      ' The value -1, which the box has after its list is cleared, is skipped.
      If AktLokomotywa IsNot Nothing AndAlso Not InLoad AndAlso ComboBox_PredkoscMax.SelectedIndex >= 0 Then
        AktLokomotywa.SpeedStepsType = CType(ComboBox_PredkoscMax.SelectedIndex, Train.SpeedStepsTypes)
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub ComboBox_Skala_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Skala.SelectedIndexChanged
    Try
      ' SelectedItem goes to the train as it stands, including Nothing if the box loses its
      ' selection outside loading.
      If AktLokomotywa IsNot Nothing AndAlso Not InLoad Then AktLokomotywa.Scale = ComboBox_Skala.SelectedItem
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub ComboBox_SystemyDCC_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_SystemyDCC.SelectedIndexChanged
    Try
      If AktLokomotywa IsNot Nothing AndAlso Not InLoad Then AktLokomotywa.SystemDCC = ComboBox_SystemyDCC.SelectedItem
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' A train always has a tab, so an empty selection is not written.
  ''' </summary>
  Private Sub TrainTab_ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TrainTab_ComboBox.SelectedIndexChanged
    Try
      ' A cleared selection is skipped, so the train keeps its last tab.
      If AktLokomotywa IsNot Nothing AndAlso Not InLoad AndAlso TrainTab_ComboBox.SelectedItem IsNot Nothing Then
        AktLokomotywa.TrainTab = TrainTab_ComboBox.SelectedItem
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' The index is the PictureBoxSizeMode the engine panels use: 0 Normal, 1 StretchImage.
  ''' </summary>
  Private Sub ComboBox_Zdjecie_Tryb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Zdjecie_Tryb.SelectedIndexChanged
    Try
      If AktLokomotywa IsNot Nothing AndAlso Not InLoad AndAlso ComboBox_Zdjecie_Tryb.SelectedIndex >= 0 Then
        AktLokomotywa.Picture_Mode = ComboBox_Zdjecie_Tryb.SelectedIndex
        ' The mode is stored first and the picture box then takes it from the train, so the
        ' preview matches what is saved; the integer becomes a PictureBoxSizeMode value.
        PictureBox.SizeMode = AktLokomotywa.Picture_Mode
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Button_Wczytaj_Click(sender As Object, e As EventArgs) Handles Button_Wczytaj.Click
    Try
      If AktLokomotywa Is Nothing Then Exit Sub
      ' CheckFileExists stops the dialog from returning a name that does not exist. Image.FromFile
      ' can still throw on a file it cannot read as an image, and the Catch reports that.
      Dim dialog As New OpenFileDialog()
      dialog.CheckFileExists = True
      dialog.Filter = My.Resources.Systemy_fLokomotywy_Picture_Filter
      If dialog.ShowDialog(Me) = DialogResult.OK Then
        ' Image.FromFile keeps the file open for as long as the image is alive.
        AktLokomotywa.Picture = Image.FromFile(dialog.FileName)
        PictureBox.Image = AktLokomotywa.Picture
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub CheckBox_Ukryta_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_Ukryta.CheckedChanged
    Try
      ' Hidden is written only outside loading, like the other list and flag handlers in this part
      ' of the form.
      If AktLokomotywa IsNot Nothing AndAlso Not InLoad Then AktLokomotywa.Hidden = CheckBox_Ukryta.Checked
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

#End Region

#Region "Predkosci"

  Private Sub s_TextBox_Predkosc_Normalna_Validated(sender As Object, e As EventArgs) Handles s_TextBox_Predkosc_Normalna.Validated
    Try
      ' The speeds are whole numbers, so CInt rounds a fractional Value before it is stored.
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.Speed_NormalKmH = CInt(s_TextBox_Predkosc_Normalna.Value)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub s_TextBox_Predkosc_Stop_Validated(sender As Object, e As EventArgs) Handles s_TextBox_Predkosc_Stop.Validated
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.Speed_SlowKmH = CInt(s_TextBox_Predkosc_Stop.Value)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub s_TextBox_Predkosc_Maksymalna_Validated(sender As Object, e As EventArgs) Handles s_TextBox_Predkosc_Maksymalna.Validated
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.Speed_MaximumKmH = CInt(s_TextBox_Predkosc_Maksymalna.Value)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub s_TextBox_Predkosc_Manewrowa_Validated(sender As Object, e As EventArgs) Handles s_TextBox_Predkosc_Manewrowa.Validated
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.Speed_MaximumShuntingKmH = CInt(s_TextBox_Predkosc_Manewrowa.Value)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub s_TextBox_DlugoscPociagu_Validated(sender As Object, e As EventArgs) Handles s_TextBox_DlugoscPociagu.Validated
    Try
      ' Length takes the value as a Double, with no rounding.
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.Length = CDbl(s_TextBox_DlugoscPociagu.Value)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Czujki0 is the last detected point (DetectedPointDistanceCm(False)), Czujki1 the first.
  ''' </summary>
  Private Sub s_TextBox_OdlegloscCzujki0_Validated(sender As Object, e As EventArgs) Handles s_TextBox_OdlegloscCzujki0.Validated
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.DetectedPointDistanceCm(False) = CDbl(s_TextBox_OdlegloscCzujki0.Value)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub s_TextBox_OdlegloscCzujki1_Validated(sender As Object, e As EventArgs) Handles s_TextBox_OdlegloscCzujki1.Validated
    Try
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.DetectedPointDistanceCm(True) = CDbl(s_TextBox_OdlegloscCzujki1.Value)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

#End Region

#Region "Funkcje"

  ''' <summary>
  ''' F0..F28 each have CheckBox_Fn (the function exists), CheckBox_Fn_OnOff (it toggles rather
  ''' than acts while pressed) and TextBox_Fn (its name), all on TabPage2; one handler per kind.
  ''' </summary>
  Private Sub Funkcje_Init()
    ' The loop includes Train.Function_MaxNumber itself. All three controls must exist on TabPage2
    ' under exactly these names, or the lookup returns Nothing and AddHandler throws. Calling this
    ' twice attaches each handler twice.
    For i As Integer = 0 To Train.Function_MaxNumber
      AddHandler CType(TabPage2.Controls("CheckBox_F" & i), CheckBox).CheckedChanged, AddressOf CheckBox_F_CheckedChanged
      ' Both checkboxes of a function share one handler, which rereads both, so it does not matter
      ' which one changed.
      AddHandler CType(TabPage2.Controls("CheckBox_F" & i & "_OnOff"), CheckBox).CheckedChanged, AddressOf CheckBox_F_CheckedChanged
      AddHandler TabPage2.Controls("TextBox_F" & i).Validated, AddressOf TextBox_F_Validated
    Next
  End Sub

  ''' <summary>
  ''' The number is read from the control's name: CheckBox_F12_OnOff and TextBox_F12 give 12.
  ''' </summary>
  Private Function NumerFunkcji(sender As Object) As Integer
    ' Splitting at underscores gives F12 as the second part, and Substring(1) drops the F. A name
    ' with no underscore, or with no number after the F, throws.
    Return CInt(CType(sender, Control).Name.Split("_"c)(1).Substring(1))
  End Function

  ''' <summary>
  ''' Not active is Brak; active is OnOff with the On/off box checked, else Momentalna.
  ''' </summary>
  Private Sub CheckBox_F_CheckedChanged(sender As Object, e As EventArgs)
    Try
      Dim i As Integer = NumerFunkcji(sender)
      Dim Aktywna As CheckBox = TabPage2.Controls("CheckBox_F" & i)
      Dim OnOff As CheckBox = TabPage2.Controls("CheckBox_F" & i & "_OnOff")
      ' Enabled follows the active box even while loading, so the On/off box is greyed whenever
      ' the function is off.
      OnOff.Enabled = Aktywna.Checked
      If AktLokomotywa Is Nothing OrElse InLoad Then Exit Sub
      ' Example: F5 active with On/off ticked is stored as OnOff. Unticking the active box stores
      ' Brak and greys On/off but keeps its tick, so ticking active again brings back OnOff.
      If Not Aktywna.Checked Then
        AktLokomotywa.FunctionType(i) = Train.FunctionTypes.Brak
      ElseIf OnOff.Checked Then
        AktLokomotywa.FunctionType(i) = Train.FunctionTypes.OnOff
      Else
        AktLokomotywa.FunctionType(i) = Train.FunctionTypes.Momentalna
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub TextBox_F_Validated(sender As Object, e As EventArgs)
    Try
      ' The number comes from the box's own name, so one handler serves every function name box.
      If AktLokomotywa IsNot Nothing Then AktLokomotywa.FunctionName(NumerFunkcji(sender)) = CType(sender, TextBox).Text
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

#End Region

#Region "Opcje"

  Private Sub CheckBox_PokazUI_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_PokazUI_Zdjecie.CheckedChanged, CheckBox_PokazUI_Funkcje.CheckedChanged, CheckBox_PokazUI_Funkcje2.CheckedChanged, CheckBox_PokazUI_Funkcje3.CheckedChanged, CheckBox_PokazUI_Funkcje4.CheckedChanged, CheckBox_PokazUI_Suwak.CheckedChanged
    Try
      ' One handler serves all six boxes. Whichever one changed, all six flags are written
      ' together from the boxes, so the train holds the state of every box.
      If AktLokomotywa Is Nothing OrElse InLoad Then Exit Sub
      AktLokomotywa.ShowUI(Train.ShowUIType.ShowUI_Picture) = CheckBox_PokazUI_Zdjecie.Checked
      AktLokomotywa.ShowUI(Train.ShowUIType.ShowUI_Functions) = CheckBox_PokazUI_Funkcje.Checked
      AktLokomotywa.ShowUI(Train.ShowUIType.ShowUI_Functions2) = CheckBox_PokazUI_Funkcje2.Checked
      AktLokomotywa.ShowUI(Train.ShowUIType.ShowUI_Functions3) = CheckBox_PokazUI_Funkcje3.Checked
      AktLokomotywa.ShowUI(Train.ShowUIType.ShowUI_Functions4) = CheckBox_PokazUI_Funkcje4.Checked
      AktLokomotywa.ShowUI(Train.ShowUIType.ShowUI_TrackBar) = CheckBox_PokazUI_Suwak.Checked
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub NotForBlock_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles NotForBlock_CheckBox.CheckedChanged
    Try
      If AktLokomotywa IsNot Nothing AndAlso Not InLoad Then AktLokomotywa.NotForBlock = NotForBlock_CheckBox.Checked
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' The number the DCC system gives the engine (SystemDCC_Id); an empty box clears it.
  ''' </summary>
  Private Sub SystemDCC_Address_TextBox_Validated(sender As Object, e As EventArgs) Handles SystemDCC_Address_TextBox.Validated
    Try
      If AktLokomotywa Is Nothing Then Exit Sub
      If SystemDCC_Address_TextBox.Text.Length = 0 Then
        ' Nothing stands for no id. Non-numeric text makes CInt throw, and the message is shown
        ' with the id unchanged.
        AktLokomotywa.SystemDCC_Id = Nothing
      Else
        AktLokomotywa.SystemDCC_Id = CInt(SystemDCC_Address_TextBox.Text)
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

#End Region

#Region "CV"

  ''' <summary>
  ''' Shows the selected CV: its number, description, meanings and the locomotive's value. No node,
  ''' or a group, clears them.
  ''' </summary>
  Private Sub TreeView_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterSelect
    Try
      Dim Node As Ctl_CVTree.Element = TreeView.SelectedNode
      ' The meaning list is emptied first so no meaning from the previous CV remains. It is filled
      ' before the value box is set, because setting that box runs TextBox_Wartosc_TextChanged,
      ' which looks the value up in this list.
      ComboBox_Znaczenie.Items.Clear()
      If Node Is Nothing OrElse Node.myToGrupa Then
        TextBox_Opis.Text = ""
        TextBox_Wartosc.Text = ""
      Else
        ' Writing the number box runs TextBox_CV_TextChanged. When the selection came from that
        ' handler, Blokada_CV makes the nested call return at once.
        TextBox_CV.Text = Node.myNumer
        If Node.myCV IsNot Nothing Then
          TextBox_Opis.Text = Node.myCV.Opis
          For Each Wartosc As CVSetCVValue In Node.myCV.Values
            ' Each allowed value of the CV becomes a list item holding its number and description,
            ' which the value box is matched against.
            ComboBox_Znaczenie.Items.Add(New Form_EdytorCV.ElementListy(Wartosc.Wartosc, Wartosc.Opis))
          Next
        Else
          TextBox_Opis.Text = ""
        End If
        ' myJestWartosc tells whether the train has a value for this CV. Without one the box is
        ' emptied, which the value handler reads as 0.
        TextBox_Wartosc.Text = If(Node.myJestWartosc, Node.myWartosc, "")
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Selects the typed CV in the tree (AfterSelect writes this box again, hence Blokada_CV).
  ''' </summary>
  Private Sub TextBox_CV_TextChanged(sender As Object, e As EventArgs) Handles TextBox_CV.TextChanged
    If Blokada_CV Then Exit Sub
    Try
      Blokada_CV = True
      Dim ZnCV As Boolean = False
      If TextBox_CV.Text.Length > 0 Then
        ' CVs sit one level under their groups, so only the second level is compared with the
        ' typed number.
        For Each GrupaElem As Ctl_CVTree.Element In TreeView.Nodes
          For Each SubElem As Ctl_CVTree.Element In GrupaElem.Nodes
            If SubElem.myNumer = TextBox_CV.Text Then
              ' Setting SelectedNode raises AfterSelect, which fills the description, meanings and
              ' value and writes this box again. The flag keeps that write from starting another
              ' search.
              TreeView.SelectedNode = SubElem
              ZnCV = True
              Exit For
            End If
          Next
        Next
      End If
      If Not ZnCV Then
        ' With no match the selection is cleared and AfterSelect is called directly, so the
        ' description and value boxes are emptied while the typed number stays.
        TreeView.SelectedNode = Nothing
        TreeView_AfterSelect(Nothing, Nothing)
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    Finally
      Blokada_CV = False
    End Try
  End Sub

#End Region

End Class
