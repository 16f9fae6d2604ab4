''' <summary>
''' Drives a row of thirteen function buttons for the train that a DCC engine currently has
''' selected. The twelve numbered buttons map either to functions 1 to 12 or to 13 to 24, depending
''' on a page switch. Setting OurEngine subscribes to the engine's current-train change event and
''' hands the same engine to three child parts. Each change of train moves this panel's event
''' subscriptions to the new train and repaints every button from that train's function type, status
''' and name. Clicks toggle OnOff functions, while mouse presses and Space key presses drive
''' Momentalna functions; both paths write the new status to the train and send the change group
''' that holds the real function number.
''' </summary>
Public Class Plansza_cLocTouchPanel
    ''' <summary>
    ''' Engine whose CurrentTrainUI_AfterChanged event this panel listens to. It is replaced only
    ''' through the OurEngine setter, which moves the handler along with it.
    ''' </summary>
    Private m_OurEngine As WelraTix.DccEngine
    ''' <summary>
    ''' Train whose change events are currently subscribed. It is kept apart from
    ''' OurEngine.CurrentTrainUI because, once the engine has switched to a new train, the handlers
    ''' must still be removed from the old one.
    ''' </summary>
    Private m_CurrTrain As WelraTix.Train

    ''' <summary>
    ''' Caption shown on Button_Switch while the low page (F1..F12) is active, offering to move to
    ''' the high page. SWITCH_TEXT2 is the caption for the opposite state.
    ''' </summary>
    Private Const SWITCH_TEXT1 As String = "-> F13..F24"
    Private Const SWITCH_TEXT2 As String = "-> F1..F12"

    ''' <summary>
    ''' Page state read by GetDD and by both labelling branches of CurrentTrainUI_UpdateUI. False
    ''' maps buttons F1..F12 to functions 1..12, and True maps them to 13..24. Only DoSwitch changes
    ''' it.
    ''' </summary>
    Private m_SwitchIsOn As Boolean = False

    Private Sub Plansza_cLocTouchPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Saves the designer caption of F0 in its Tag. CurrentTrainUI_UpdateUI falls back to this
        ' caption when there is no train or function 0 has no name.
        Button_F0.Tag = Button_F0.Text
    End Sub

    ''' <summary>
    ''' Passes straight through to the inner FlowLayoutPanel1, so the host decides in which
    ''' direction the buttons flow.
    ''' </summary>
    Public Property FlowDirection() As System.Windows.Forms.FlowDirection
        Get
            Return Me.FlowLayoutPanel1.FlowDirection
        End Get
        Set(ByVal value As System.Windows.Forms.FlowDirection)
            Me.FlowLayoutPanel1.FlowDirection = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored engine. The setter does nothing when the same instance is
    ''' assigned again, so the handler is never attached twice to one engine.
    ''' </summary>
    Public Property OurEngine() As WelraTix.DccEngine
        Get
            Return Me.m_OurEngine
        End Get
        Set(ByVal value As WelraTix.DccEngine)
            If Not (value Is Me.m_OurEngine) Then
                If Not (Me.m_OurEngine Is Nothing) Then
                    ' The handler is detached from the previous engine first; otherwise that
                    ' engine would keep repainting this panel after the switch.
                    RemoveHandler Me.m_OurEngine.CurrentTrainUI_AfterChanged, AddressOf CurrentTrainUI_AfterChanged
                End If
                ' The engine is stored before the new subscription and before the refresh below,
                ' because CurrentTrainUI_AfterChanged reads the train through OurEngine.
                Me.m_OurEngine = value
                If Not (Me.m_OurEngine Is Nothing) Then
                    AddHandler Me.m_OurEngine.CurrentTrainUI_AfterChanged, AddressOf CurrentTrainUI_AfterChanged
                End If
                ' The three child parts receive the same engine, Nothing included, so every part
                ' of the panel follows one engine.
                Me.Plansza_cLocInfoPart.OurEngine = value
                Me.Plansza_cLocSelectPart.OurEngine = value
                Me.Plansza_cLocSpeedPart.OurEngine = value
                ' Runs the train-change logic once by hand, with Nothing arguments. The buttons
                ' then show the new engine's current train, or go disabled for Nothing, without
                ' waiting for the engine to raise its event.
                CurrentTrainUI_AfterChanged(Nothing, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Handles the engine's current-train change and is also called directly by the OurEngine
    ''' setter; it does not use its arguments. It detaches both handlers from the train tracked so
    ''' far and picks up OurEngine.CurrentTrainUI, or Nothing when no engine is set. It then
    ''' attaches the same two handlers to that train and repaints.
    ''' </summary>
    Private Sub CurrentTrainUI_AfterChanged(ByVal caller As Object, ByVal arg As System.EventArgs)
        ' Removal goes through m_CurrTrain rather than the engine's current train, because by now
        ' the engine may already point at the new one.
        If Not Me.m_CurrTrain Is Nothing Then
            RemoveHandler Me.m_CurrTrain.AfterDistanceFuelCSpeedChangedEvent, AddressOf CurrentTrainUI_UpdateUI
            RemoveHandler Me.m_CurrTrain.AfterTrainParamsChangedEvent, AddressOf AfterSendChangesEvent
        End If

        ' With no engine the tracked train becomes Nothing, which makes the repaint below disable
        ' all buttons.
        If Me.OurEngine Is Nothing Then
            Me.m_CurrTrain = Nothing
        Else
            Me.m_CurrTrain = Me.OurEngine.CurrentTrainUI
        End If

        ' Both the distance/fuel/speed event and the train-params event lead to a repaint. The
        ' second goes through AfterSendChangesEvent, which adapts its signature.
        If Not Me.m_CurrTrain Is Nothing Then
            AddHandler Me.m_CurrTrain.AfterDistanceFuelCSpeedChangedEvent, AddressOf CurrentTrainUI_UpdateUI
            AddHandler Me.m_CurrTrain.AfterTrainParamsChangedEvent, AddressOf AfterSendChangesEvent
        End If

        ' Repaints unconditionally, so a change to Nothing also disables and relabels the buttons.
        CurrentTrainUI_UpdateUI(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Exposes the tracked train. It is Nothing whenever no engine is set or the engine has no
    ''' current train.
    ''' </summary>
    Public ReadOnly Property OurTrain() As WelraTix.Train
        Get
            Return Me.m_CurrTrain
        End Get
    End Property

    ''' <summary>
    ''' Adapts the three-argument AfterTrainParamsChangedEvent to the repaint routine. The train and
    ''' flags are ignored, so any parameter change refreshes all thirteen buttons.
    ''' </summary>
    Sub AfterSendChangesEvent(ByVal sender As Object, ByVal lok As WelraTix.Train, ByVal flags As WelraTix.Train.SendChanges_Flags)
        CurrentTrainUI_UpdateUI(sender, Nothing)
    End Sub

    ''' <summary>
    ''' Rebuilds the enabled state, colour and caption of every button, so it can run any number of
    ''' times after any change. Button_F0 always maps to function 0. Buttons F1..F12 map to their
    ''' own number plus the GetDD offset.
    ''' </summary>
    Private Sub CurrentTrainUI_UpdateUI(ByVal sender As Object, ByVal arg As System.EventArgs)
        ' With no train every button is disabled and given the default caption for the current
        ' page; colours are left as they were.
        If Me.OurTrain Is Nothing Then
            Me.Button_F0.Enabled = False

            Me.Button_F1.Enabled = False
            Me.Button_F2.Enabled = False
            Me.Button_F3.Enabled = False
            Me.Button_F4.Enabled = False
            Me.Button_F5.Enabled = False
            Me.Button_F6.Enabled = False
            Me.Button_F7.Enabled = False
            Me.Button_F8.Enabled = False
            Me.Button_F9.Enabled = False
            Me.Button_F10.Enabled = False
            Me.Button_F11.Enabled = False
            Me.Button_F12.Enabled = False

            ' Restores the caption saved in Tag by the Load handler.
            Me.Button_F0.Text = Me.Button_F0.Tag

            ' Captions follow the page even without a train, so pressing the switch still visibly
            ' changes the labels.
            If Not Me.m_SwitchIsOn Then
                Me.Button_F1.Text = "F1"
                Me.Button_F2.Text = "F2"
                Me.Button_F3.Text = "F3"
                Me.Button_F4.Text = "F4"
                Me.Button_F5.Text = "F5"
                Me.Button_F6.Text = "F6"
                Me.Button_F7.Text = "F7"
                Me.Button_F8.Text = "F8"
                Me.Button_F9.Text = "F9"
                Me.Button_F10.Text = "F10"
                Me.Button_F11.Text = "F11"
                Me.Button_F12.Text = "F12"
            Else
                Me.Button_F1.Text = "F13"
                Me.Button_F2.Text = "F14"
                Me.Button_F3.Text = "F15"
                Me.Button_F4.Text = "F16"
                Me.Button_F5.Text = "F17"
                Me.Button_F6.Text = "F18"
                Me.Button_F7.Text = "F19"
                Me.Button_F8.Text = "F20"
                Me.Button_F9.Text = "F21"
                Me.Button_F10.Text = "F22"
                Me.Button_F11.Text = "F23"
                Me.Button_F12.Text = "F24"
            End If

            ' This early return keeps the train-dependent code below from running against Nothing.
            Return
        End If

        ' The offset is read once so all twelve buttons use the same page: 0 on the low page and
        ' 12 on the high page. For example, Button_F3 reads function 15 while the switch is on.
        Dim DD As Integer = GetDD()

        Dim tmpTrain As WelraTix.Train = Me.OurTrain

        ' A button is enabled only when its function's type is something other than Brak. F0 never
        ' takes the offset.
        Me.Button_F0.Enabled = (tmpTrain.FunctionType(0) <> WelraTix.Train.FunctionTypes.Brak)

        Me.Button_F1.Enabled = (tmpTrain.FunctionType(1 + DD) <> WelraTix.Train.FunctionTypes.Brak)
        Me.Button_F2.Enabled = (tmpTrain.FunctionType(2 + DD) <> WelraTix.Train.FunctionTypes.Brak)
        Me.Button_F3.Enabled = (tmpTrain.FunctionType(3 + DD) <> WelraTix.Train.FunctionTypes.Brak)
        Me.Button_F4.Enabled = (tmpTrain.FunctionType(4 + DD) <> WelraTix.Train.FunctionTypes.Brak)
        Me.Button_F5.Enabled = (tmpTrain.FunctionType(5 + DD) <> WelraTix.Train.FunctionTypes.Brak)
        Me.Button_F6.Enabled = (tmpTrain.FunctionType(6 + DD) <> WelraTix.Train.FunctionTypes.Brak)
        Me.Button_F7.Enabled = (tmpTrain.FunctionType(7 + DD) <> WelraTix.Train.FunctionTypes.Brak)
        Me.Button_F8.Enabled = (tmpTrain.FunctionType(8 + DD) <> WelraTix.Train.FunctionTypes.Brak)
        Me.Button_F9.Enabled = (tmpTrain.FunctionType(9 + DD) <> WelraTix.Train.FunctionTypes.Brak)
        Me.Button_F10.Enabled = (tmpTrain.FunctionType(10 + DD) <> WelraTix.Train.FunctionTypes.Brak)
        Me.Button_F11.Enabled = (tmpTrain.FunctionType(11 + DD) <> WelraTix.Train.FunctionTypes.Brak)
        Me.Button_F12.Enabled = (tmpTrain.FunctionType(12 + DD) <> WelraTix.Train.FunctionTypes.Brak)

        ' Colouring is delegated to Plansza_cLokOld.KolorFunkcji. It gets the button plus the
        ' status and type of the function the button now maps to, so colours move with the page.
        Plansza_cLokOld.KolorFunkcji(Me.Button_F0, tmpTrain.FunctionStatus(0), tmpTrain.FunctionType(0))

        Plansza_cLokOld.KolorFunkcji(Me.Button_F1, tmpTrain.FunctionStatus(1 + DD), tmpTrain.FunctionType(1 + DD))
        Plansza_cLokOld.KolorFunkcji(Me.Button_F2, tmpTrain.FunctionStatus(2 + DD), tmpTrain.FunctionType(2 + DD))
        Plansza_cLokOld.KolorFunkcji(Me.Button_F3, tmpTrain.FunctionStatus(3 + DD), tmpTrain.FunctionType(3 + DD))
        Plansza_cLokOld.KolorFunkcji(Me.Button_F4, tmpTrain.FunctionStatus(4 + DD), tmpTrain.FunctionType(4 + DD))
        Plansza_cLokOld.KolorFunkcji(Me.Button_F5, tmpTrain.FunctionStatus(5 + DD), tmpTrain.FunctionType(5 + DD))
        Plansza_cLokOld.KolorFunkcji(Me.Button_F6, tmpTrain.FunctionStatus(6 + DD), tmpTrain.FunctionType(6 + DD))
        Plansza_cLokOld.KolorFunkcji(Me.Button_F7, tmpTrain.FunctionStatus(7 + DD), tmpTrain.FunctionType(7 + DD))
        Plansza_cLokOld.KolorFunkcji(Me.Button_F8, tmpTrain.FunctionStatus(8 + DD), tmpTrain.FunctionType(8 + DD))
        Plansza_cLokOld.KolorFunkcji(Me.Button_F9, tmpTrain.FunctionStatus(9 + DD), tmpTrain.FunctionType(9 + DD))
        Plansza_cLokOld.KolorFunkcji(Me.Button_F10, tmpTrain.FunctionStatus(10 + DD), tmpTrain.FunctionType(10 + DD))
        Plansza_cLokOld.KolorFunkcji(Me.Button_F11, tmpTrain.FunctionStatus(11 + DD), tmpTrain.FunctionType(11 + DD))
        Plansza_cLokOld.KolorFunkcji(Me.Button_F12, tmpTrain.FunctionStatus(12 + DD), tmpTrain.FunctionType(12 + DD))

        ' A non-empty function name from the train replaces the default caption. A null or empty
        ' name for function 0 falls back to the Tag text.
        Me.Button_F0.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(0)), Me.Button_F0.Tag, tmpTrain.FunctionName(0))

        ' Default captions are F1..F12 on the low page and F13..F24 on the high page, matching the
        ' button number plus the offset. For example, an unnamed function behind Button_F4 shows
        ' F16 while the switch is on.
        If Not Me.m_SwitchIsOn Then
            Me.Button_F1.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(1 + DD)), "F1", tmpTrain.FunctionName(1 + DD))
            Me.Button_F2.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(2 + DD)), "F2", tmpTrain.FunctionName(2 + DD))
            Me.Button_F3.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(3 + DD)), "F3", tmpTrain.FunctionName(3 + DD))
            Me.Button_F4.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(4 + DD)), "F4", tmpTrain.FunctionName(4 + DD))
            Me.Button_F5.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(5 + DD)), "F5", tmpTrain.FunctionName(5 + DD))
            Me.Button_F6.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(6 + DD)), "F6", tmpTrain.FunctionName(6 + DD))
            Me.Button_F7.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(7 + DD)), "F7", tmpTrain.FunctionName(7 + DD))
            Me.Button_F8.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(8 + DD)), "F8", tmpTrain.FunctionName(8 + DD))
            Me.Button_F9.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(9 + DD)), "F9", tmpTrain.FunctionName(9 + DD))
            Me.Button_F10.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(10 + DD)), "F10", tmpTrain.FunctionName(10 + DD))
            Me.Button_F11.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(11 + DD)), "F11", tmpTrain.FunctionName(11 + DD))
            Me.Button_F12.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(12 + DD)), "F12", tmpTrain.FunctionName(12 + DD))
        Else
            ' High page: the default caption is the button number plus 12, so Button_F1 falls back
            ' to F13 and Button_F12 to F24.
            Me.Button_F1.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(1 + DD)), "F13", tmpTrain.FunctionName(1 + DD))
            Me.Button_F2.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(2 + DD)), "F14", tmpTrain.FunctionName(2 + DD))
            Me.Button_F3.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(3 + DD)), "F15", tmpTrain.FunctionName(3 + DD))
            Me.Button_F4.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(4 + DD)), "F16", tmpTrain.FunctionName(4 + DD))
            Me.Button_F5.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(5 + DD)), "F17", tmpTrain.FunctionName(5 + DD))
            Me.Button_F6.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(6 + DD)), "F18", tmpTrain.FunctionName(6 + DD))
            Me.Button_F7.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(7 + DD)), "F19", tmpTrain.FunctionName(7 + DD))
            Me.Button_F8.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(8 + DD)), "F20", tmpTrain.FunctionName(8 + DD))
            Me.Button_F9.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(9 + DD)), "F21", tmpTrain.FunctionName(9 + DD))
            Me.Button_F10.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(10 + DD)), "F22", tmpTrain.FunctionName(10 + DD))
            Me.Button_F11.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(11 + DD)), "F23", tmpTrain.FunctionName(11 + DD))
            Me.Button_F12.Text = IIf(String.IsNullOrEmpty(tmpTrain.FunctionName(12 + DD)), "F24", tmpTrain.FunctionName(12 + DD))
        End If
    End Sub

    ''' <summary>
    ''' Each click handler passes its button number and the change group for the low page.
    ''' Funkcja_Click recomputes the group itself when the high page pushes the real number past 12.
    ''' </summary>
    Private Sub Button_F0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_F0.Click
        Funkcja_Click(0, WelraTix.Train.SendChanges_Flags.Func0to4)
    End Sub
    Private Sub Button_F1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_F1.Click
        Funkcja_Click(1, WelraTix.Train.SendChanges_Flags.Func0to4)
    End Sub

    Private Sub Button_F2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_F2.Click
        Funkcja_Click(2, WelraTix.Train.SendChanges_Flags.Func0to4)
    End Sub

    Private Sub Button_F3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_F3.Click
        Funkcja_Click(3, WelraTix.Train.SendChanges_Flags.Func0to4)
    End Sub

    Private Sub Button_F4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_F4.Click
        Funkcja_Click(4, WelraTix.Train.SendChanges_Flags.Func0to4)
    End Sub

    ''' <summary>
    ''' Buttons F5..F8 pass Func5to8. With the switch on, Funkcja_Click replaces it, because 5+12 =
    ''' 17 falls in Func13to20.
    ''' </summary>
    Private Sub Button_F5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_F5.Click
        Funkcja_Click(5, WelraTix.Train.SendChanges_Flags.Func5to8)
    End Sub

    Private Sub Button_F6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_F6.Click
        Funkcja_Click(6, WelraTix.Train.SendChanges_Flags.Func5to8)
    End Sub

    Private Sub Button_F7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_F7.Click
        Funkcja_Click(7, WelraTix.Train.SendChanges_Flags.Func5to8)
    End Sub

    Private Sub Button_F8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_F8.Click
        Funkcja_Click(8, WelraTix.Train.SendChanges_Flags.Func5to8)
    End Sub

    Private Sub Button_F9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_F9.Click
        ' Buttons F9..F12 pass Func9to12. With the switch on this becomes Func21to28, since 9+12 =
        ' 21 is above 20.
        Funkcja_Click(9, WelraTix.Train.SendChanges_Flags.Func9to12)
    End Sub

    Private Sub Button_F10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_F10.Click
        Funkcja_Click(10, WelraTix.Train.SendChanges_Flags.Func9to12)
    End Sub

    Private Sub Button_F11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_F11.Click
        Funkcja_Click(11, WelraTix.Train.SendChanges_Flags.Func9to12)
    End Sub

    Private Sub Button_F12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_F12.Click
        Funkcja_Click(12, WelraTix.Train.SendChanges_Flags.Func9to12)
    End Sub

    ''' <summary>
    ''' Toggles a latching function for button number Nr. Only functions of type OnOff are flipped
    ''' and sent here; momentary functions go through the press and release path in
    ''' Funkcja_WlaczWylacz. Errors are shown in a message box and not passed on to the caller.
    ''' </summary>
    Public Sub Funkcja_Click(ByVal Nr As Integer, ByVal Grupa As WelraTix.Train.SendChanges_Flags)
#Disable Warning BC42105, BC42106

        Try
            ' F0 never takes the page offset, so Nr = 0 addresses function 0 on both pages.
            Dim DD As Integer = 0

            If Nr <> 0 Then
                DD = Me.GetDD()
            End If

            ' Replaces the caller's group when the real function number leaves 1..12: numbers
            ' 13..20 go to Func13to20, and 21 and up go to Func21to28. For example, Nr 5 with the
            ' switch on gives 17, so Func13to20; Nr 10 gives 22, so Func21to28.
            If Nr + DD > 12 Then
                Grupa = WelraTix.Train.SendChanges_Flags.Func13to20
                If Nr + DD > 20 Then
                    Grupa = WelraTix.Train.SendChanges_Flags.Func21to28
                End If
            End If

            ' Nothing is sent without a train, or without a DCC system attached to that train.
            If Me.OurTrain Is Nothing Then Exit Sub

            If Me.OurTrain.SystemDCC Is Nothing Then Exit Sub

            'Update(bool RefeshView, bool Wait, EndOfJobCallback Action, object CtxCookie) //* nie czekamy na akcjê Update
            With Me.OurTrain
                ' Called with RefreshView True and Wait False, in the parameter order noted above.
                ' The toggle below works on whatever status the train holds at this point.
                .Update(True, False, Nothing, Nothing)

                ' Only OnOff functions are toggled. The new status is written to the train first;
                ' SendLocChanges then sends the group chosen above, with no completion callback.
                If (.FunctionType(Nr + DD) = WelraTix.Train.FunctionTypes.OnOff) AndAlso (.FunctionStatus(Nr + DD) <> Not .FunctionStatus(Nr + DD)) Then
                    .FunctionStatus(Nr + DD) = Not .FunctionStatus(Nr + DD)
                    .SendLocChanges(Grupa, Nothing, Nothing)
                End If
            End With

        Catch ex As Exception
            ' Any exception from the refresh, the reads or the send is shown with this control as
            ' owner and then swallowed, so a click never escapes as an unhandled error.
            MessageBox.Show(Me, ex.Message)
        End Try
#Enable Warning BC42105, BC42106

    End Sub

    ''' <summary>
    ''' Sets a momentary function to the state in Wlacz, which is True on press and False on
    ''' release. It returns True when the function is Momentalna, which tells the key handler the
    ''' key was used. Other function types, a missing train or DCC system, and exceptions all return
    ''' False.
    ''' </summary>
    Public Function Funkcja_WlaczWylacz(ByVal Nr As Integer, ByVal Grupa As WelraTix.Train.SendChanges_Flags, ByVal Wlacz As Boolean) As Boolean
#Disable Warning BC42105, BC42106

        ' Stays False on every early exit and on any exception, since it is set to True only after
        ' the send call has returned.
        Dim ret As Boolean = False

        Try
            Dim DD As Integer = 0

            If Nr <> 0 Then
                DD = Me.GetDD()
            End If

            ' Same group selection as in Funkcja_Click. For example, Nr 12 with the switch on
            ' gives 24, so Func21to28; Nr 8 gives 20, which stays in Func13to20.
            If Nr + DD > 12 Then
                Grupa = WelraTix.Train.SendChanges_Flags.Func13to20
                If Nr + DD > 20 Then
                    Grupa = WelraTix.Train.SendChanges_Flags.Func21to28
                End If
            End If

            If Me.OurTrain Is Nothing Then
                Return False
            End If

            If Me.OurTrain.SystemDCC Is Nothing Then
                Return False
            End If

            'Update(bool RefeshView, bool Wait, EndOfJobCallback Action, object CtxCookie) //* nie czekamy na akcjê Update
            With Me.OurTrain
                ' The same non-waiting refresh as in Funkcja_Click, done before the type and
                ' status are read.
                .Update(True, False, Nothing, Nothing)

                ' Only Momentalna functions follow press and release; OnOff functions are left to
                ' the Click path.
                If (.FunctionType(Nr + DD) = WelraTix.Train.FunctionTypes.Momentalna) Then
                    ' Sends only when the state actually changes, so a KeyDown repeated by key
                    ' auto-repeat while Space is held does not send the same state again.
                    If (.FunctionStatus(Nr + DD) <> Wlacz) Then
                        .FunctionStatus(Nr + DD) = Wlacz
                        ' This send carries a callback tied to the train engine's SynchContx,
                        ' which lets CheckCallback report a failed send that this method's Try
                        ' cannot catch.
                        .SendLocChanges(Grupa, New WelraTix.EndOfJobCallback(AddressOf Me.CheckCallback, Me.OurTrain.Engine.SynchContx), Nothing)
                    End If
                    ' True even when no send was needed, because the function already matches the
                    ' requested state.
                    ret = True
                End If
            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
#Enable Warning BC42105, BC42106

        ' The single return point, reached after the Try whether or not an exception was shown.
        Return ret
    End Function
    ''' <summary>
    ''' Completion callback for momentary sends. It shows the exception recorded in
    ''' callback.WasException, if there is one, and ignores ret.
    ''' </summary>
    Private Sub CheckCallback(ByVal ret As Object, ByVal callback As WelraTix.EndOfJobCallback)
        If Not (callback Is Nothing) Then
            If Not (callback.WasException Is Nothing) Then
                MessageBox.Show(Me, callback.WasException.Message)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mouse press and release both map onto Funkcja_WlaczWylacz. The mouse button and position in
    ''' e are not read, so any mouse button drives the function.
    ''' </summary>
    Private Sub Button_OnMouse(ByVal Nr As Integer, ByVal Grupa As WelraTix.Train.SendChanges_Flags, ByVal Down As Boolean, ByVal e As System.Windows.Forms.MouseEventArgs)
        Funkcja_WlaczWylacz(Nr, Grupa, Down)
    End Sub
    ''' <summary>
    ''' Only the Space key drives the function. e.Handled is set only when Funkcja_WlaczWylacz
    ''' reports a Momentalna function; otherwise the key is left unhandled.
    ''' </summary>
    Private Sub Button_OnKey(ByVal nr As Integer, ByVal Grupa As WelraTix.Train.SendChanges_Flags, ByVal Down As Boolean, ByVal e As System.Windows.Forms.KeyEventArgs)
        If (e.KeyCode = Keys.Space) Then
            If Funkcja_WlaczWylacz(nr, Grupa, Down) Then e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Each numbered button wires MouseDown, MouseUp, KeyDown and KeyUp with its number and
    ''' low-page group. The press passes True and the release passes False.
    ''' </summary>
    Private Sub Button_F1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F1.MouseDown
        Button_OnMouse(1, WelraTix.Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F1.MouseUp
        Button_OnMouse(1, WelraTix.Train.SendChanges_Flags.Func0to4, False, e)
    End Sub
    Private Sub Button_F1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F1.KeyDown
        Button_OnKey(1, WelraTix.Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F1.KeyUp
        Button_OnKey(1, WelraTix.Train.SendChanges_Flags.Func0to4, False, e)
    End Sub

    ''' <summary>
    ''' F0 uses the same press and release wiring. Because Nr is 0, no offset is applied and it
    ''' always addresses function 0.
    ''' </summary>
    Private Sub Button_F0_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F0.MouseDown
        Button_OnMouse(0, WelraTix.Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F0_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F0.MouseUp
        Button_OnMouse(0, WelraTix.Train.SendChanges_Flags.Func0to4, False, e)
    End Sub
    Private Sub Button_F0_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F0.KeyDown
        Button_OnKey(0, WelraTix.Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F0_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F0.KeyUp
        Button_OnKey(0, WelraTix.Train.SendChanges_Flags.Func0to4, False, e)
    End Sub

    Private Sub Button_F2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F2.MouseDown
        Button_OnMouse(2, WelraTix.Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F2.MouseUp
        Button_OnMouse(2, WelraTix.Train.SendChanges_Flags.Func0to4, False, e)
    End Sub
    Private Sub Button_F2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F2.KeyDown
        Button_OnKey(2, WelraTix.Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F2.KeyUp
        Button_OnKey(2, WelraTix.Train.SendChanges_Flags.Func0to4, False, e)
    End Sub

    Private Sub Button_F3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F3.MouseDown
        Button_OnMouse(3, WelraTix.Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F3.MouseUp
        Button_OnMouse(3, WelraTix.Train.SendChanges_Flags.Func0to4, False, e)
    End Sub
    Private Sub Button_F3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F3.KeyDown
        Button_OnKey(3, WelraTix.Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F3_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F3.KeyUp
        Button_OnKey(3, WelraTix.Train.SendChanges_Flags.Func0to4, False, e)
    End Sub

    Private Sub Button_F4_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F4.MouseDown
        Button_OnMouse(4, WelraTix.Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F4.MouseUp
        Button_OnMouse(4, WelraTix.Train.SendChanges_Flags.Func0to4, False, e)
    End Sub
    Private Sub Button_F4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F4.KeyDown
        Button_OnKey(4, WelraTix.Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F4_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F4.KeyUp
        Button_OnKey(4, WelraTix.Train.SendChanges_Flags.Func0to4, False, e)
    End Sub


    Private Sub Button_F5_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F5.MouseDown
        Button_OnMouse(5, WelraTix.Train.SendChanges_Flags.Func5to8, True, e)
    End Sub
    Private Sub Button_F5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F5.MouseUp
        Button_OnMouse(5, WelraTix.Train.SendChanges_Flags.Func5to8, False, e)
    End Sub
    Private Sub Button_F5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F5.KeyDown
        Button_OnKey(5, WelraTix.Train.SendChanges_Flags.Func5to8, True, e)
    End Sub
    Private Sub Button_F5_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F5.KeyUp
        Button_OnKey(5, WelraTix.Train.SendChanges_Flags.Func5to8, False, e)
    End Sub

    Private Sub Button_F6_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F6.MouseDown
        Button_OnMouse(6, WelraTix.Train.SendChanges_Flags.Func5to8, True, e)
    End Sub
    Private Sub Button_F6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F6.MouseUp
        Button_OnMouse(6, WelraTix.Train.SendChanges_Flags.Func5to8, False, e)
    End Sub
    Private Sub Button_F6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F6.KeyDown
        Button_OnKey(6, WelraTix.Train.SendChanges_Flags.Func5to8, True, e)
    End Sub
    Private Sub Button_F6_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F6.KeyUp
        Button_OnKey(6, WelraTix.Train.SendChanges_Flags.Func5to8, False, e)
    End Sub


    Private Sub Button_F7_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F7.MouseDown
        Button_OnMouse(7, WelraTix.Train.SendChanges_Flags.Func5to8, True, e)
    End Sub
    Private Sub Button_F7_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F7.MouseUp
        Button_OnMouse(7, WelraTix.Train.SendChanges_Flags.Func5to8, False, e)
    End Sub
    Private Sub Button_F7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F7.KeyDown
        Button_OnKey(7, WelraTix.Train.SendChanges_Flags.Func5to8, True, e)
    End Sub
    Private Sub Button_F7_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F7.KeyUp
        Button_OnKey(7, WelraTix.Train.SendChanges_Flags.Func5to8, False, e)
    End Sub

    Private Sub Button_F8_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F8.MouseDown
        Button_OnMouse(8, WelraTix.Train.SendChanges_Flags.Func5to8, True, e)
    End Sub
    Private Sub Button_F8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F8.MouseUp
        Button_OnMouse(8, WelraTix.Train.SendChanges_Flags.Func5to8, False, e)
    End Sub
    Private Sub Button_F8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F8.KeyDown
        Button_OnKey(8, WelraTix.Train.SendChanges_Flags.Func5to8, True, e)
    End Sub
    Private Sub Button_F8_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F8.KeyUp
        Button_OnKey(8, WelraTix.Train.SendChanges_Flags.Func5to8, False, e)
    End Sub

    Private Sub Button_F9_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F9.MouseDown
        Button_OnMouse(9, WelraTix.Train.SendChanges_Flags.Func9to12, True, e)
    End Sub
    Private Sub Button_F9_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F9.MouseUp
        Button_OnMouse(9, WelraTix.Train.SendChanges_Flags.Func9to12, False, e)
    End Sub
    Private Sub Button_F9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F9.KeyDown
        Button_OnKey(9, WelraTix.Train.SendChanges_Flags.Func9to12, True, e)
    End Sub
    Private Sub Button_F9_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F9.KeyUp
        Button_OnKey(9, WelraTix.Train.SendChanges_Flags.Func9to12, False, e)
    End Sub


    Private Sub Button_F10_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F10.MouseDown
        Button_OnMouse(10, WelraTix.Train.SendChanges_Flags.Func9to12, True, e)
    End Sub
    Private Sub Button_F10_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F10.MouseUp
        Button_OnMouse(10, WelraTix.Train.SendChanges_Flags.Func9to12, False, e)
    End Sub
    Private Sub Button_F10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F10.KeyDown
        Button_OnKey(10, WelraTix.Train.SendChanges_Flags.Func9to12, True, e)
    End Sub
    Private Sub Button_F10_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F10.KeyUp
        Button_OnKey(10, WelraTix.Train.SendChanges_Flags.Func9to12, False, e)
    End Sub

    Private Sub Button_F11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F11.MouseDown
        Button_OnMouse(11, WelraTix.Train.SendChanges_Flags.Func9to12, True, e)
    End Sub
    Private Sub Button_F11_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F11.MouseUp
        Button_OnMouse(11, WelraTix.Train.SendChanges_Flags.Func9to12, False, e)
    End Sub
    Private Sub Button_F11_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F11.KeyDown
        Button_OnKey(11, WelraTix.Train.SendChanges_Flags.Func9to12, True, e)
    End Sub
    Private Sub Button_F11_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F11.KeyUp
        Button_OnKey(11, WelraTix.Train.SendChanges_Flags.Func9to12, False, e)
    End Sub

    Private Sub Button_F12_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F12.MouseDown
        Button_OnMouse(12, WelraTix.Train.SendChanges_Flags.Func9to12, True, e)
    End Sub
    Private Sub Button_F12_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_F12.MouseUp
        Button_OnMouse(12, WelraTix.Train.SendChanges_Flags.Func9to12, False, e)
    End Sub
    Private Sub Button_F12_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F12.KeyDown
        Button_OnKey(12, WelraTix.Train.SendChanges_Flags.Func9to12, True, e)
    End Sub
    Private Sub Button_F12_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_F12.KeyUp
        Button_OnKey(12, WelraTix.Train.SendChanges_Flags.Func9to12, False, e)
    End Sub

    ''' <summary>
    ''' The page switch can be toggled either by a click or by the Space key.
    ''' </summary>
    Private Sub Button_Switch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Switch.Click
        DoSwitch()
    End Sub
    ''' <summary>
    ''' Space toggles the page here and marks the key as handled by this handler.
    ''' </summary>
    Private Sub Button_Switch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_Switch.KeyDown
        If (e.KeyCode = Keys.Space) Then
            DoSwitch()
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Flips the page, sets the switch caption to offer the other page, and repaints. GetDD then
    ''' reads the new state, so the captions, enabled state and colours of buttons F1..F12 all move
    ''' to the other twelve functions.
    ''' </summary>
    Private Sub DoSwitch()
        Me.m_SwitchIsOn = Not Me.m_SwitchIsOn

        If (Not Me.m_SwitchIsOn) Then
            Me.Button_Switch.Text = SWITCH_TEXT1
        Else
            Me.Button_Switch.Text = SWITCH_TEXT2
        End If

        ' The repaint also covers the case with no train, where only the default captions change.
        CurrentTrainUI_UpdateUI(Nothing, Nothing)        'odswiezenie przyciskow
    End Sub

    ''' <summary>
    ''' Offset added to button numbers 1..12 to get the function number: 0 on the low page and 12 on
    ''' the high page, giving functions 1..12 or 13..24.
    ''' </summary>
    Private Function GetDD() As Integer
        If Not Me.m_SwitchIsOn Then
            Return 0
        Else
            Return +12
        End If
    End Function
End Class
