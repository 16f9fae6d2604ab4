''' <summary>
''' A control panel that follows the current UI train of a DccEngine, changes that train's speed,
''' direction and emergency stop from buttons, and colors itself to show the train's state. Setting
''' OurEngine moves the subscription to the engine's current-train event and rebinds at once.
''' Rebinding moves the train event subscriptions onto the new train and repaints. Each speed button
''' reads a value, steps it and clamps it, then writes it back. In true-throttle mode it sets
''' TrueThrottle_Value; otherwise it sets Speed and calls SendLocChanges only when the value
''' differs. Exceptions in the button handlers go to the engine's log.
''' </summary>
Public Class Plansza_cLocSpeedPart
    Private m_OurEngine As WelraTix.DccEngine
    ''' <summary>
    ''' The train whose events this panel is subscribed to. It is kept here so the handlers can be
    ''' removed from that same object after the engine's CurrentTrainUI has moved to another train.
    ''' </summary>
    Private m_CurrTrain As WelraTix.Train = Nothing

    Public Property OurEngine As WelraTix.DccEngine
        Get
            Return m_OurEngine
        End Get
        Set(ByVal value As WelraTix.DccEngine)
            ' Assigning the same engine again does nothing, so its handler is never attached
            ' twice.
            If value IsNot m_OurEngine Then
                If m_OurEngine IsNot Nothing Then
                    ' Detach from the old engine first so its train changes stop driving this
                    ' panel.
                    RemoveHandler m_OurEngine.CurrentTrainUI_AfterChanged, AddressOf CurrentTrainUI_AfterChanged
                End If
                m_OurEngine = value
                If m_OurEngine IsNot Nothing Then
                    AddHandler m_OurEngine.CurrentTrainUI_AfterChanged, AddressOf CurrentTrainUI_AfterChanged
                End If
                ' Rebind right away so the panel shows the new engine's train, or clears when
                ' value is Nothing, without waiting for an event.
                CurrentTrainUI_AfterChanged(Nothing, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' This runs both as the engine's event handler and as a direct call with Nothing arguments,
    ''' and it ignores both arguments. The order is detach from the old train, fetch the new one,
    ''' attach, then repaint. Detaching first means that reselecting the same train does not leave
    ''' it with two subscriptions.
    ''' </summary>
    Private Sub CurrentTrainUI_AfterChanged(ByVal caller As Object, ByVal arg As EventArgs)
        If m_CurrTrain IsNot Nothing Then
            RemoveHandler m_CurrTrain.AfterDistanceFuelCSpeedChangedEvent, AddressOf CurrentTrainUI_UpdateUI
            RemoveHandler m_CurrTrain.AfterTrainParamsChangedEvent, AddressOf AfterSendChangesEvent
        End If
        ' With no engine there is no train, so the repaint below falls back to default colors.
        If OurEngine Is Nothing Then
            m_CurrTrain = Nothing
        Else
            m_CurrTrain = OurEngine.CurrentTrainUI
        End If
        If m_CurrTrain IsNot Nothing Then
            AddHandler m_CurrTrain.AfterDistanceFuelCSpeedChangedEvent, AddressOf CurrentTrainUI_UpdateUI
            AddHandler m_CurrTrain.AfterTrainParamsChangedEvent, AddressOf AfterSendChangesEvent
        End If
        ' Repaint now so the colors match the newly bound train before any of its events fire.
        CurrentTrainUI_UpdateUI(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Adapts the AfterTrainParamsChangedEvent signature to the repaint. It ignores lok and flags
    ''' and always redraws from m_CurrTrain.
    ''' </summary>
    Public Sub AfterSendChangesEvent(ByVal sender As Object, ByVal lok As WelraTix.Train, ByVal flags As WelraTix.Train.SendChanges_Flags)
        CurrentTrainUI_UpdateUI(sender, Nothing)
    End Sub

    Private Sub CurrentTrainUI_UpdateUI(ByVal sender As Object, ByVal arg As EventArgs)
        ' The repaint uses the bound train rather than sender, so any caller gets the current
        ' train's state.
        Dim loco As WelraTix.Train = m_CurrTrain
        If loco Is Nothing Then
            ' With no train, the panel and its three colored buttons go back to the system control
            ' color.
            Dim c As Color = System.Drawing.SystemColors.Control
            Me.BackColor = c
            Me.Button_WPrzod.BackColor = c
            Me.Button_WTyl.BackColor = c
            Me.Stop_Button.BackColor = c

        Else
            With loco
                Dim Col1 As Color
                ' In throttle mode the background comes from TrueThrottle_Value: above 0 is green,
                ' -1 to 0 is default, -5 to -2 is yellow, and below -5 is red. For example, -3
                ' gives yellow and -6 gives red.
                If .TrueThrottle_IsOn Then
                    If .TrueThrottle_Value > 0 Then
                        Col1 = Color.FromArgb(0, 255, 0)
                    ElseIf .TrueThrottle_Value >= -1 Then
                        Col1 = System.Drawing.SystemColors.Control
                    ElseIf .TrueThrottle_Value >= -5 Then
                        Col1 = Color.Yellow
                    Else
                        Col1 = Color.Red
                    End If
                Else
                    ' Without throttle mode, a stopped train always shows default color, even when
                    ' Zabrana is set. A moving train shows red with Zabrana and gold without it.
                    If .Speed = 0 Then
                        Col1 = System.Drawing.SystemColors.Control
                    ElseIf .Zabrana Then
                        Col1 = Color.Red
                    Else
                        Col1 = Color.Gold
                    End If
                End If

                Me.BackColor = Col1

                ' The button for the current direction is lit GreenYellow and the other is reset,
                ' so exactly one direction button is highlighted.
                If .DriveForward Then
                    Col1 = System.Drawing.SystemColors.Control
                    Dim Col2 As Color = Color.GreenYellow
                    Button_WTyl.BackColor = Col1
                    Button_WPrzod.BackColor = Col2

                Else
                    Col1 = Color.GreenYellow
                    Dim Col2 As Color = System.Drawing.SystemColors.Control
                    Button_WTyl.BackColor = Col1
                    Button_WPrzod.BackColor = Col2

                End If

                ' The stop button stays red for as long as the train's EmergencyStop flag is set.
                If .EmergencyStop Then
                    Col1 = Color.Red
                Else
                    Col1 = System.Drawing.SystemColors.Control
                End If
                Me.Stop_Button.BackColor = Col1
            End With

        End If
    End Sub

    ''' <summary>
    ''' Large step down. The current value is TrueThrottle_Value in throttle mode; otherwise it is
    ''' Speed read after Update.
    ''' </summary>
    Private Sub Previous2_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Previous2_Button.Click
        Try
            If m_CurrTrain IsNot Nothing Then
                With m_CurrTrain
                    Dim speed As Integer
                    If .TrueThrottle_IsOn Then
                        speed = .TrueThrottle_Value
                    Else
                        .Update(True, False, Nothing, Nothing)
                        speed = .Speed
                    End If

                    Dim oldspeed As Integer = speed
                    If .TrueThrottle_IsOn Then
                        ' The step size depends on the mode: 4 throttle units, 16 for a 128-step
                        ' train, or 8 otherwise.
                        speed -= 4
                    ElseIf .SpeedStepsType = WelraTix.Train.SpeedStepsTypes.SpeedSteps128 Then
                        speed -= 16
                    Else
                        speed -= 8
                    End If
                    ' A step that crosses zero stops at zero. For example, a throttle value of 2
                    ' minus 4 gives -2, the sign product is 1 * -1 < 0, so the result is 0.
                    ' Starting from 0 the product is 0, so a second press continues to -4.
                    If Math.Sign(oldspeed) * Math.Sign(speed) < 0 Then
                        speed = 0
                    End If

                    If .TrueThrottle_IsOn Then
                        ' In throttle mode the value is kept at or above TrueThrottle_ValueMin and
                        ' assigned without calling SendLocChanges.
                        If speed < .TrueThrottle_ValueMin Then
                            speed = .TrueThrottle_ValueMin
                        End If
                        .TrueThrottle_Value = speed
                    Else
                        ' Speed never goes below 0 outside throttle mode. For example, 10 - 16 =
                        ' -6 is already caught by the sign check, and this line covers any other
                        ' negative result.
                        If speed < 0 Then
                            speed = 0
                        End If
                        ' A command is sent only when the speed actually changes, so pressing at 0
                        ' sends nothing.
                        If .Speed <> speed Then
                            .Speed = speed
                            .SendLocChanges(WelraTix.Train.SendChanges_Flags.Speed, Nothing, Nothing)
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            If OurEngine IsNot Nothing Then
                OurEngine.Log_Exception(ex, Nothing)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Single step down. There is no zero-crossing stop, so a throttle value moves straight from 0
    ''' to -1 and on down to TrueThrottle_ValueMin.
    ''' </summary>
    Private Sub Previous_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Previous_Button.Click
        Try
            If m_CurrTrain IsNot Nothing Then
                With m_CurrTrain
                    Dim speed As Integer
                    If .TrueThrottle_IsOn Then
                        speed = .TrueThrottle_Value
                    Else
                        .Update(True, False, Nothing, Nothing)
                        speed = .Speed
                    End If

                    speed -= 1

                    If .TrueThrottle_IsOn Then
                        If speed < .TrueThrottle_ValueMin Then
                            speed = .TrueThrottle_ValueMin
                        End If
                        .TrueThrottle_Value = speed
                    Else
                        If speed < 0 Then
                            speed = 0
                        End If
                        If .Speed <> speed Then
                            .Speed = speed
                            .SendLocChanges(WelraTix.Train.SendChanges_Flags.Speed, Nothing, Nothing)
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            If OurEngine IsNot Nothing Then
                OurEngine.Log_Exception(ex, Nothing)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Single step up. The result is capped by TrueThrottle_ValueMax in throttle mode, or by the
    ''' direction-dependent SpeedMax otherwise.
    ''' </summary>
    Private Sub Next_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Next_Button.Click
        Try
            If m_CurrTrain IsNot Nothing Then
                With m_CurrTrain
                    Dim speed As Integer
                    If .TrueThrottle_IsOn Then
                        speed = .TrueThrottle_Value
                    Else
                        .Update(True, False, Nothing, Nothing)
                        speed = .Speed
                    End If

                    speed += 1

                    If .TrueThrottle_IsOn Then
                        If speed > .TrueThrottle_ValueMax Then
                            speed = .TrueThrottle_ValueMax
                        End If
                        .TrueThrottle_Value = speed
                    Else
                        ' SpeedMax takes the current direction, so the ceiling can differ between
                        ' forward and reverse.
                        If speed > .SpeedMax(.DriveForward) Then
                            speed = .SpeedMax(.DriveForward)
                        End If
                        If .Speed <> speed Then
                            .Speed = speed
                            .SendLocChanges(WelraTix.Train.SendChanges_Flags.Speed, Nothing, Nothing)
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            If OurEngine IsNot Nothing Then
                OurEngine.Log_Exception(ex, Nothing)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Large step up, using the same step sizes as the large step down.
    ''' </summary>
    Private Sub Next2_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Next2_Button.Click
        Try
            If m_CurrTrain IsNot Nothing Then
                With m_CurrTrain
                    Dim speed As Integer
                    If .TrueThrottle_IsOn Then
                        speed = .TrueThrottle_Value
                    Else
                        .Update(True, False, Nothing, Nothing)
                        speed = .Speed
                    End If

                    Dim oldspeed As Integer = speed
                    If .TrueThrottle_IsOn Then
                        speed += 4
                    ElseIf .SpeedStepsType = WelraTix.Train.SpeedStepsTypes.SpeedSteps128 Then
                        speed += 16
                    Else
                        speed += 8
                    End If
                    ' A negative throttle value stops at zero before it can turn positive. For
                    ' example, -2 + 4 = 2 gives a sign product of -1, so the result becomes 0.
                    If Math.Sign(oldspeed) * Math.Sign(speed) < 0 Then
                        speed = 0
                    End If

                    If .TrueThrottle_IsOn Then
                        If speed > .TrueThrottle_ValueMax Then
                            speed = .TrueThrottle_ValueMax
                        End If
                        .TrueThrottle_Value = speed
                    Else
                        If speed > .SpeedMax(.DriveForward) Then
                            speed = .SpeedMax(.DriveForward)
                        End If
                        If .Speed <> speed Then
                            .Speed = speed
                            .SendLocChanges(WelraTix.Train.SendChanges_Flags.Speed, Nothing, Nothing)
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            If OurEngine IsNot Nothing Then
                OurEngine.Log_Exception(ex, Nothing)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' In throttle mode this goes to TrueThrottle_ValueMin rather than to 0. Otherwise it sends a
    ''' speed change only if the train was moving.
    ''' </summary>
    Private Sub Zero_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Zero_Button.Click
        Try
            If m_CurrTrain IsNot Nothing Then
                With m_CurrTrain
                    If .TrueThrottle_IsOn Then
                        .TrueThrottle_Value = .TrueThrottle_ValueMin
                    Else
                        If .Speed <> 0 Then
                            .Speed = 0
                            .SendLocChanges(WelraTix.Train.SendChanges_Flags.Speed, Nothing, Nothing)
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            ' With no engine set there is nowhere to log, so the exception is dropped.
            If OurEngine IsNot Nothing Then
                OurEngine.Log_Exception(ex, Nothing)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reverse only sends a Direction change when the train is currently heading forward; otherwise
    ''' it does nothing.
    ''' </summary>
    Private Sub Button_WTyl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_WTyl.Click
        Try
            If m_CurrTrain IsNot Nothing Then
                With m_CurrTrain
                    .Update(True, False, Nothing, Nothing)
                    If .DriveForward Then
                        .DriveForward = False
                        .SendLocChanges(WelraTix.Train.SendChanges_Flags.Direction, Nothing, Nothing)
                    End If
                End With
            End If
        Catch ex As Exception
            If OurEngine IsNot Nothing Then
                OurEngine.Log_Exception(ex, Nothing)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each press flips EmergencyStop and always sends it, even if the state read by Update was
    ''' unchanged.
    ''' </summary>
    Private Sub Stop_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Stop_Button.Click
        Try
            If m_CurrTrain IsNot Nothing Then
                With m_CurrTrain
                    .Update(True, False, Nothing, Nothing)
                    .EmergencyStop = Not .EmergencyStop
                    .SendLocChanges(WelraTix.Train.SendChanges_Flags.EmergencyStop, Nothing, Nothing)
                End With
            End If
        Catch ex As Exception
            If OurEngine IsNot Nothing Then
                OurEngine.Log_Exception(ex, Nothing)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Forward only sends a Direction change when the train is currently in reverse.
    ''' </summary>
    Private Sub Button_WPrzod_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_WPrzod.Click
        Try
            If m_CurrTrain IsNot Nothing Then
                With m_CurrTrain
                    .Update(True, False, Nothing, Nothing)
                    If Not .DriveForward Then
                        .DriveForward = True
                        .SendLocChanges(WelraTix.Train.SendChanges_Flags.Direction, Nothing, Nothing)
                    End If
                End With
            End If
        Catch ex As Exception
            If OurEngine IsNot Nothing Then
                OurEngine.Log_Exception(ex, Nothing)
            End If
        End Try
    End Sub
End Class
