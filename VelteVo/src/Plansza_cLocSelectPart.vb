' Shows the fuel state and speed/distance readout of an engine's selected train, and lets the user
' step through that engine's train list. The form subscribes to the engine's selection-changed
' event, and through it to the selected train's own change events, so both layers of subscription
' are rebuilt whenever the engine or its selection changes. Every event path ends in one redraw
' method that fills three progress bars and a distance label. The four navigation buttons act only
' on the engine's CurrentTrainUI, and none of them does anything until OurEngine has been set.
Imports System.Math
Imports WelraTix
Imports System.Text

Public Class Plansza_cLocSelectPart

    Private Sub Plansza_cLocSelectPart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

#Region "CurrentTrainUI_*"
    ''' <summary>
    ''' Backing field. It must always be the object the handler is attached to, which is why the
    ''' setter detaches from it before replacing it.
    ''' </summary>
    Private m_OurEngine As DccEngine

    ''' <summary>
    ''' Widoczni lokomotywę, nad którą się aktualnie pracuje
    ''' </summary>
    Public Property OurEngine() As DccEngine
        Get
            Return m_OurEngine
        End Get
        Set(ByVal value As DccEngine)
            ' Assigning the same engine again returns early, so the handler is never attached
            ' twice (twice would make each event run the refresh twice).
            If value Is m_OurEngine Then
                Return
            End If
            If m_OurEngine IsNot Nothing Then
                RemoveHandler m_OurEngine.CurrentTrainUI_AfterChanged, AddressOf CurrentTrainUI_AfterChanged
            End If
            m_OurEngine = value
            If m_OurEngine IsNot Nothing Then
                AddHandler m_OurEngine.CurrentTrainUI_AfterChanged, AddressOf CurrentTrainUI_AfterChanged
            End If
            ' Refreshes at once, so the form shows the new engine's selected train, or clears
            ' itself when value is Nothing, without waiting for an event.
            CurrentTrainUI_AfterChanged(Nothing, Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Remembers the train whose events are hooked, so unhooking uses this saved reference rather
    ''' than whatever the engine holds by the time this runs.
    ''' </summary>
    Private m_CurrTrain As Train
    ' Tutaj się ustawia - ale nie nad nią pracuje
    Private Sub CurrentTrainUI_AfterChanged(ByVal caller As Object, ByVal arg As System.EventArgs)
        ' Odejmij
        If m_CurrTrain IsNot Nothing Then
            RemoveHandler m_CurrTrain.AfterDistanceFuelCSpeedChangedEvent, AddressOf CurrentTrainUI_UpdateUI
            RemoveHandler m_CurrTrain.AfterTrainParamsChangedEvent, AddressOf AfterSendChangesEvent
        End If
        ' With no engine there is no train, and the redraw below then blanks the controls.
        If OurEngine Is Nothing Then
            m_CurrTrain = Nothing
        Else
            m_CurrTrain = OurEngine.CurrentTrainUI
        End If
        If m_CurrTrain IsNot Nothing Then
            AddHandler m_CurrTrain.AfterDistanceFuelCSpeedChangedEvent, AddressOf CurrentTrainUI_UpdateUI
            AddHandler m_CurrTrain.AfterTrainParamsChangedEvent, AddressOf AfterSendChangesEvent
        End If

        CurrentTrainUI_UpdateUI(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The train-parameters event has a different signature, so this adapter just forwards to the
    ''' common redraw.
    ''' </summary>
    Public Sub AfterSendChangesEvent(ByVal sender As Object, ByVal lok As Train, ByVal flags As Train.SendChanges_Flags)
        CurrentTrainUI_UpdateUI(sender, Nothing)
    End Sub

    Private Sub CurrentTrainUI_UpdateUI(ByVal sender As Object, ByVal arg As EventArgs)
        Dim lok As Train = m_CurrTrain
        ' With no train the bars go to 0 and the label is cleared, but DrawingColor, Prefix and
        ' BackColor keep the previous train's values.
        If lok Is Nothing Then
            Coal_ProgressBar.Value = 0
            Water_ProgressBar.Value = 0
            Oil_ProgressBar.Value = 0
            Label_Distance.Text = ""
            Return
        End If

        Coal_ProgressBar.DrawingColor = lok.CoalColor
        Coal_ProgressBar.Prefix = lok.CoalAltPrefix
        ' A zero start capacity skips the bar entirely, avoiding division by zero and leaving the
        ' previous value and colour. Example: current 30, start 120 gives CInt(25.0) = 25, so
        ' white; current 6 gives 5, so yellow; current above start is clamped to 100.
        If lok.CoalStartCapacity <> 0.0 Then
            If lok.CoalCurrentCapacity > lok.CoalStartCapacity Then
                Coal_ProgressBar.Value = 100
            Else
                Coal_ProgressBar.Value = CInt(lok.CoalCurrentCapacity / lok.CoalStartCapacity * 100.0)
            End If

            If Coal_ProgressBar.Value > 10 Then
                Coal_ProgressBar.BackColor = Color.White
            ElseIf Coal_ProgressBar.Value Then
                Coal_ProgressBar.BackColor = Color.Yellow
            Else
                Coal_ProgressBar.BackColor = Color.Red
            End If

        End If

        Water_ProgressBar.DrawingColor = lok.WaterColor
        Water_ProgressBar.Prefix = lok.WaterAltPrefix
        ' Same percentage, clamping and colour rules as coal, applied to water.
        If lok.WaterStartCapacity <> 0.0 Then
            If lok.WaterCurrentCapacity > lok.WaterStartCapacity Then
                Water_ProgressBar.Value = 100
            Else
                Water_ProgressBar.Value = CInt(lok.WaterCurrentCapacity / lok.WaterStartCapacity * 100.0)
            End If

            If Water_ProgressBar.Value > 10 Then
                Water_ProgressBar.BackColor = Color.White
            ElseIf Water_ProgressBar.Value Then
                Water_ProgressBar.BackColor = Color.Yellow
            Else
                Water_ProgressBar.BackColor = Color.Red
            End If

        End If

        Oil_ProgressBar.DrawingColor = lok.OilColor
        Oil_ProgressBar.Prefix = lok.OilAltPrefix
        ' Same rules again for oil.
        If lok.OilStartCapacity <> 0.0 Then
            If lok.OilCurrentCapacity > lok.OilStartCapacity Then
                Oil_ProgressBar.Value = 100
            Else
                Oil_ProgressBar.Value = CInt(lok.OilCurrentCapacity / lok.OilStartCapacity * 100.0)
            End If

            If Oil_ProgressBar.Value > 10 Then
                Oil_ProgressBar.BackColor = Color.White
            ElseIf Oil_ProgressBar.Value Then
                Oil_ProgressBar.BackColor = Color.Yellow
            Else
                Oil_ProgressBar.BackColor = Color.Red
            End If

        End If
        Dim strBuf As New StringBuilder
        Dim bOneRow As Boolean = False
        ' When both distances are shown, the label is packed without the padding spaces. Example
        ' with speed 45, distance 120.4 and distance2 3.5: one row gives "km/h:45 km:120,
        ' km:3.50". With only the first distance shown it gives "km/h: 45  km: 120" (the trailing
        ' space and the separator space both land).
        If lok.DistanceShow AndAlso lok.Distance2Show Then bOneRow = True
        strBuf.Append("km/h:")
        If Not bOneRow Then strBuf.Append(" ")
        ' The speed is converted from CurrentSpeed28, with the reverse-direction flag passed as
        ' the inverse of DriveForward.
        strBuf.AppendFormat("{0}", lok.Predkosc282PredkoscKmH(lok.CurrentSpeed28, Not lok.DriveForward))
        If Not bOneRow Then strBuf.Append(" ")
        If lok.DistanceShow Then
            If strBuf.Length > 0 Then strBuf.Append(" ")
            strBuf.Append("km:")
            If Not bOneRow Then strBuf.Append(" ")
            ' The first distance is shown with no decimals and the second with two.
            strBuf.AppendFormat("{0:f0}", lok.DistanceRealKm)
        End If
        ' The comma separates the two distances and is only added in the one-row case.
        If bOneRow Then
            strBuf.Append(",")
            If Not bOneRow Then strBuf.Append(" ")
        End If
        If lok.Distance2Show Then
            If strBuf.Length > 0 Then strBuf.Append(" ")
            strBuf.Append("km:")
            If Not bOneRow Then strBuf.Append(" ")
            strBuf.AppendFormat("{0:f2}", lok.Distance2RealKm)
        End If
        Label_Distance.Text = strBuf.ToString()


    End Sub

#End Region

#Region "PrevNext_Button_Click"
    Private Sub Previous_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Previous_Button.Click
        Try

            If OurEngine Is Nothing Then Exit Sub

            ' With nothing selected, Previous jumps to the last train in the list, even if that
            ' train is hidden.
            If OurEngine.CurrentTrainUI Is Nothing Then
                If OurEngine.Trains.Count > 0 Then
                    OurEngine.CurrentTrainUI = OurEngine.Trains(OurEngine.Trains.Count - 1)
                End If
            Else
                ' Na pewno jakaś poprzedzającą (oddaloną może, jak w przypadku LB) 
                Dim idx = OurEngine.Trains.IndexOf(OurEngine.CurrentTrainUI)
                ' If the selected train is not in Trains, IndexOf gives -1 and nothing changes.
                If idx >= 0 Then
                    Dim foundLok As Train
                    ' Walks backwards from the selection and picks the first train that is not
                    ' hidden. If every earlier train is hidden, the walk stops below index 0 and
                    ' the selection stays as it is.
                    Do
                        idx -= 1
                        If idx < 0 Then Exit Do
                        foundLok = OurEngine.Trains(idx)
                        If Not foundLok.Hidden Then
                            OurEngine.CurrentTrainUI = foundLok
                            Exit Do
                        End If
                    Loop Until foundLok Is OurEngine.CurrentTrainUI
                End If
            End If
        Catch ex As Exception
            ' Exceptions are logged through the engine and swallowed, so a failed click never
            ' escapes the handler. The null check matters because the exception may itself come
            ' from a missing engine.
            If OurEngine IsNot Nothing Then OurEngine.Log_Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Przy przechodzeniu walić po MyTrainGroups
    ''' </summary>
    Private Sub PrevMy_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrevMy_Button.Click
        Try
            If OurEngine Is Nothing Then Exit Sub

            ' Unlike Previous, this does nothing when there is no selection, and it also skips
            ' trains marked Zabrana.
            If OurEngine.CurrentTrainUI IsNot Nothing Then
                If OurEngine.Trains.Count > 0 Then
                    ' Na pewno jakaś poprzedzającą (oddaloną na pewno) 
                    Dim idx = OurEngine.Trains.IndexOf(OurEngine.CurrentTrainUI)
                    If idx >= 0 Then
                        Dim foundLok As Train
                        Do
                            idx -= 1
                            If idx < 0 Then Exit Do
                            foundLok = OurEngine.Trains(idx)
                            ' In this Do…Loop Until, Continue Do jumps to the Until test. foundLok
                            ' is a different train from the selection there, so the walk goes on.
                            If foundLok.Hidden OrElse foundLok.Zabrana Then Continue Do
                            OurEngine.CurrentTrainUI = foundLok
                            Exit Do
                        Loop Until foundLok Is OurEngine.CurrentTrainUI
                    End If
                End If
            End If
        Catch ex As Exception
            If OurEngine IsNot Nothing Then OurEngine.Log_Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Przy przechodzeniu walić po MyTrainGroups
    ''' </summary>
    Private Sub NextMy_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextMy_Button.Click
        Try
            If OurEngine Is Nothing Then Exit Sub

            ' Mirrors PrevMy: it needs an existing selection and skips hidden and Zabrana trains.
            If OurEngine.CurrentTrainUI IsNot Nothing Then
                If OurEngine.Trains.Count > 0 Then
                    ' Na pewno jakaś poprzedzającą (oddaloną na pewno) 
                    Dim idx = OurEngine.Trains.IndexOf(OurEngine.CurrentTrainUI)
                    If idx >= 0 Then
                        Dim foundLok As Train
                        Do
                            idx += 1
                            ' Running past the last index ends the walk and leaves the selection
                            ' unchanged.
                            If idx >= OurEngine.Trains.Count Then Exit Do
                            foundLok = OurEngine.Trains(idx)
                            If foundLok.Hidden OrElse foundLok.Zabrana Then Continue Do
                            OurEngine.CurrentTrainUI = foundLok
                            Exit Do
                        Loop Until foundLok Is OurEngine.CurrentTrainUI
                    End If
                End If
            End If
        Catch ex As Exception
            If OurEngine IsNot Nothing Then OurEngine.Log_Exception(ex, Nothing)
        End Try
    End Sub

    Private Sub Next_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Next_Button.Click
        Try

            If OurEngine Is Nothing Then Exit Sub

            ' With nothing selected, Next jumps to the first train, even if that train is hidden.
            If OurEngine.CurrentTrainUI Is Nothing Then
                If OurEngine.Trains.Count > 0 Then
                    OurEngine.CurrentTrainUI = OurEngine.Trains(0)
                End If
            Else
                ' Na pewno jakaś poprzedzającą (że jakaś następna na pewno) 
                Dim idx = OurEngine.Trains.IndexOf(OurEngine.CurrentTrainUI)
                If idx >= 0 Then
                    Dim foundLok As Train
                    Do
                        idx += 1
                        ' Walks forward, skipping only hidden trains, and stops at the end of the
                        ' list without wrapping.
                        If idx >= OurEngine.Trains.Count Then Exit Do
                        foundLok = OurEngine.Trains(idx)
                        If Not foundLok.Hidden Then
                            OurEngine.CurrentTrainUI = foundLok
                            Exit Do
                        End If
                    Loop Until foundLok Is OurEngine.CurrentTrainUI
                End If
            End If
        Catch ex As Exception
            If OurEngine IsNot Nothing Then OurEngine.Log_Exception(ex, Nothing)
        End Try
    End Sub

#End Region

End Class
