' Shows the name, picture, address and speed of the engine's current UI train, and keeps two
' layers of event subscriptions in step. The OurEngine setter moves the
' CurrentTrainUI_AfterChanged handler between engines, and that handler moves the train-level
' handlers onto the new current train. Every path ends in CurrentTrainUI_UpdateUI, which fills the
' controls from m_CurrTrain or blanks them when there is none.
Partial Public Class Plansza_cLocInfoPart

#Region " -- Our engine"

  Private m_OurEngine As WelraTix.DccEngine
  Public Property OurEngine() As WelraTix.DccEngine
    Get
      Return Me.m_OurEngine
    End Get
    Set(ByVal value As WelraTix.DccEngine)
      ' Assigning the same instance exits early, so the handler is not attached twice.
      If value Is m_OurEngine Then Exit Property

      If Not m_OurEngine Is Nothing Then RemoveHandler m_OurEngine.CurrentTrainUI_AfterChanged, AddressOf Me.CurrentTrainUI_AfterChanged
      m_OurEngine = value
      If Not m_OurEngine Is Nothing Then AddHandler m_OurEngine.CurrentTrainUI_AfterChanged, AddressOf Me.CurrentTrainUI_AfterChanged
      ' Called directly so the display follows the new engine, or blanks when it is set to
      ' Nothing, without waiting for an event.
      CurrentTrainUI_AfterChanged(Nothing, Nothing)
    End Set
  End Property


  Private Sub CurrentTrainUI_AfterChanged(ByVal caller As Object, ByVal arg As System.EventArgs)


    ' Detach from the old train first; otherwise a replaced train would keep updating this
    ' control.
    If Not Me.m_CurrTrain Is Nothing Then
      RemoveHandler m_CurrTrain.AfterDistanceFuelCSpeedChangedEvent, AddressOf CurrentTrainUI_UpdateUI
      RemoveHandler m_CurrTrain.AfterTrainParamsChangedEvent, AddressOf AfterSendChangesEvent
    End If

    If Me.OurEngine Is Nothing Then
      m_CurrTrain = Nothing
    Else
      m_CurrTrain = Me.OurEngine.CurrentTrainUI
    End If
    If Not Me.m_CurrTrain Is Nothing Then
      AddHandler m_CurrTrain.AfterDistanceFuelCSpeedChangedEvent, AddressOf CurrentTrainUI_UpdateUI
      AddHandler m_CurrTrain.AfterTrainParamsChangedEvent, AddressOf AfterSendChangesEvent
    End If
    CurrentTrainUI_UpdateUI(Nothing, Nothing)
  End Sub


  Private m_CurrTrain As WelraTix.Train
  Public Sub AfterSendChangesEvent(ByVal sender As Object, ByVal lok As WelraTix.Train, ByVal flags As WelraTix.Train.SendChanges_Flags)
    Me.CurrentTrainUI_UpdateUI(sender, Nothing)
  End Sub

  Private Sub CurrentTrainUI_UpdateUI(ByVal sender As Object, ByVal arg As System.EventArgs)
    With Me.m_CurrTrain

      If Me.m_CurrTrain Is Nothing Then
        Me.Name_Label.Text = ""
        Me.PictureBox.Image = Nothing
        Me.Address_Label.Text = "-"
        Me.Label_Predkosc.Text = ""
      Else
        Me.Name_Label.Text = .Name
        ' Reassign only when the reference differs, so frequent speed updates don't reset an
        ' unchanged picture.
        If Not Me.PictureBox.Image Is .Picture Then
          Me.PictureBox.Image = .Picture
        End If
        Me.PictureBox.SizeMode = .Picture_Mode
        Me.Address_Label.Text = "A: " & .Address
        Dim Speed As String
        ' With a profile, the text shows the raw Speed followed by Speed_Km without decimals, e.g.
        ' 40 and 71.6 give "40 (72)".
        If .ProfilePresent Then
          Speed = String.Format("{0} ({1:N0})", .Speed, .Speed_Km)
        Else
          Speed = .Speed
        End If
        If .TrueThrottle_IsOn Then
          Speed &= " ["
          ' Positive throttle values show the percentage from TrueThrottle_AccMaxSpeedPercent.
          ' Zero or negative values are appended raw inside the brackets.
          If .TrueThrottle_Value > 0 Then Speed &= .TrueThrottle_AccMaxSpeedPercent(.TrueThrottle_Value) & "%" Else Speed &= .TrueThrottle_Value
          Speed &= "]"
        End If
        Me.Label_Predkosc.Text = Speed
      End If
    End With

  End Sub

#End Region
End Class
