' Adds TrueThrottle, a timer-driven throttle in which TrueThrottle_Value from -7 to 7 picks how
' Speed moves: zero and negative positions brake toward 0, positive ones accelerate toward a share
' of the maximum. TT_Next records the start time and speed and arms an Engine.Timer entry for one
' step. When that entry fires, TT_Wykonaj applies the steps that elapsed and sends the speed. Once
' the send completes, TT_ZmienionoPredkosc arms the next step. TT_Clear removes the pending entry
' before each step and when the mode is switched off.
Option Strict Off
Option Explicit On

Partial Public Class Train

    Public Event AfterTrainParamsChangedEvent(ByVal sender As Object, ByVal lok As Train, ByVal flags As Train.SendChanges_Flags)

    ''' <summary>
    ''' Raises AfterTrainParamsChangedEvent, sends the flagged state through
    ''' Engine.SRCPSever_SendToInfos, then runs SendChanges_FireEvents so event lists and distance
    ''' follow the change.
    ''' </summary>
    Protected Friend Sub AfterTrainParamsChanged(ByVal sender As Object, ByVal flags As Train.SendChanges_Flags, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        RaiseEvent AfterTrainParamsChangedEvent(sender, Me, flags)

        If Me.Engine IsNot Nothing Then
            Me.Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.TrainSpeed, Me, (New Train.ChangeSpeedAndDirInfo).GetDataFromTrain(Me, flags), Me.SpeedStepsType, Nothing), ServerCtx)
        End If

        Me.SendChanges_FireEvents()
    End Sub

#Region " REGION - TrueThrottle - Deklaracje"

    ''' <summary>
    ''' Highest braking and accelerating positions; TrueThrottle_Value runs from -TT_DESCMAX to
    ''' TT_ASCMAX.
    ''' </summary>
    Private TT_DESCMAX As Integer = 7
    Private TT_ASCMAX As Integer = 7

    ''' <summary>
    ''' Seconds to brake across the direction's full step range, per braking position 0-7; the index
    ''' is the absolute throttle value.
    ''' </summary>
    Public m_TT_DescSec(TT_DESCMAX) As Integer
    ''' <summary>
    ''' Seconds to accelerate across the full step range, per accelerating position; the accessors
    ''' refuse index 0.
    ''' </summary>
    Private m_TT_AccSec(TT_ASCMAX) As Integer
    ''' <summary>
    ''' Speed ceiling as a fraction of the maximum, per accelerating position.
    ''' </summary>
    Private m_TT_AccMaxSpeedPercent(TT_ASCMAX) As Double

    Private m_TT_IsOn As Boolean

    Private m_TrueThrottle_Value As Integer = -TT_DESCMAX

    ''' <summary>
    ''' Pending timer entry; Nothing when no step is scheduled.
    ''' </summary>
    Private m_TT_Timer As Timer.TimerWpis
    ''' <summary>
    ''' Start of the current step interval, the start speed, the step time, the braking flag and the
    ''' accelerating ceiling, all set by TT_Next.
    ''' </summary>
    Private m_TT_Start_LastTime As Date
    Private m_TT_Start_LastSpeed As Integer
    Private m_TT_Start_LastStepTimeInSec As Double
    Private m_TT_Start_Desc As Boolean
    Private m_TT_Start_VMax As Integer

#End Region

#Region " REGION - TrueThrottle - Ustawienia"

    ''' <summary>
    ''' Default curve. Stronger braking positions stop faster (7 → 2 s, 0 → 540 s), and higher
    ''' accelerating positions reach a larger share of the maximum (1 → 10 %, 7 → 100 %).
    ''' </summary>
    Public Sub TrueThrottle_ResetToDefault()
        Me.m_TT_DescSec(7) = 2
        Me.m_TT_DescSec(6) = 5
        Me.m_TT_DescSec(5) = 10
        Me.m_TT_DescSec(4) = 20
        Me.m_TT_DescSec(3) = 30
        Me.m_TT_DescSec(2) = 60
        Me.m_TT_DescSec(1) = 120
        Me.m_TT_DescSec(0) = 540
        Me.m_TT_AccSec(1) = 15
        Me.m_TT_AccMaxSpeedPercent(1) = 0.1
        Me.m_TT_AccSec(2) = 25
        Me.m_TT_AccMaxSpeedPercent(2) = 0.2
        Me.m_TT_AccSec(3) = 35
        Me.m_TT_AccMaxSpeedPercent(3) = 0.33
        Me.m_TT_AccSec(4) = 50
        Me.m_TT_AccMaxSpeedPercent(4) = 0.4
        Me.m_TT_AccSec(5) = 60
        Me.m_TT_AccMaxSpeedPercent(5) = 0.5
        Me.m_TT_AccSec(6) = 70
        Me.m_TT_AccMaxSpeedPercent(6) = 0.8
        Me.m_TT_AccSec(7) = 80
        Me.m_TT_AccMaxSpeedPercent(7) = 1

        Me.SetDirty()
    End Sub

    ''' <summary>
    ''' The absolute value lets a negative throttle position be passed directly: -3 reads index 3.
    ''' </summary>
    Public Property TrueThrottle_DescSec(ByVal stepNo As Integer) As Integer
        Get
            Return Me.m_TT_DescSec(Math.Abs(stepNo))
        End Get
        Set(ByVal value As Integer)
            If value <= 0 Then Throw New ArgumentException("Value must be greater than 0!")

            If value <> Me.m_TT_DescSec(Math.Abs(stepNo)) Then
                Me.m_TT_DescSec(Math.Abs(stepNo)) = value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public Property TrueThrottle_AccSec(ByVal stepNo As Integer) As Integer
        Get
            If stepNo = 0 Then Throw New ArgumentException("stepNo is from 1 !")

            Return Me.m_TT_AccSec(stepNo)
        End Get
        Set(ByVal value As Integer)
            If stepNo = 0 Then Throw New ArgumentException("stepNo is from 1 !")
            If value <= 0 Then Throw New ArgumentException("Value must be greater than 0!")

            If value <> Me.m_TT_AccSec(stepNo) Then
                Me.m_TT_AccSec(stepNo) = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exposed in percent but stored as a fraction: writing 33 stores 0.33.
    ''' </summary>
    Public Property TrueThrottle_AccMaxSpeedPercent(ByVal stepNo As Integer) As Double
        Get
            If stepNo = 0 Then Throw New ArgumentException("stepNo is from 1 !")

            Return Me.m_TT_AccMaxSpeedPercent(stepNo) * 100
        End Get
        Set(ByVal value As Double)
            If stepNo = 0 Then Throw New ArgumentException("stepNo is from 1 !")
            If value <= 0 Or value > 100 Then Throw New ArgumentException("Value must be from 0 (exclusive) to 100!")
            value /= 100

            If value <> Me.m_TT_AccMaxSpeedPercent(stepNo) Then
                Me.m_TT_AccMaxSpeedPercent(stepNo) = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Switching on starts stepping immediately; switching off removes the pending step.
    ''' </summary>
    Public Property TrueThrottle_IsOn() As Boolean
        Get
            Return Me.m_TT_IsOn
        End Get
        Set(ByVal value As Boolean)
            If value <> Me.m_TT_IsOn Then
                Me.m_TT_IsOn = value
                Me.AfterTrainParamsChanged(Me, SendChanges_Flags.TrueThrottleMode, Nothing)

                If Me.m_TT_IsOn Then
                    Me.TT_Start()
                Else
                    Me.TT_Clear()
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property TrueThrottle_ValueMin() As Integer
        Get
            Return -Me.TT_DESCMAX
        End Get
    End Property

    Public ReadOnly Property TrueThrottle_ValueMax() As Integer
        Get
            Return Me.TT_ASCMAX
        End Get
    End Property

    ''' <summary>
    ''' Out-of-range positions are refused. When the mode is on, a change restarts timing at once.
    ''' </summary>
    Public Property TrueThrottle_Value() As Integer
        Get
            Return Me.m_TrueThrottle_Value
        End Get
        Set(ByVal value As Integer)
            If value < Me.TrueThrottle_ValueMin OrElse _
                value > Me.TrueThrottle_ValueMax Then
                Throw New ArgumentException("TrueThrottle_Value must be in range!")
            End If

            If value <> Me.m_TrueThrottle_Value Then
                Me.m_TrueThrottle_Value = value
                If Me.m_TT_IsOn Then Me.TT_Start()
                Me.AfterTrainParamsChanged(Me, SendChanges_Flags.TrueThrottle_Value, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Safe to call with no entry pending; the field is cleared either way.
    ''' </summary>
    Private Sub TT_Clear()
        If (Me.m_TT_Timer IsNot Nothing) AndAlso (Me.Engine IsNot Nothing) AndAlso (Me.Engine.Timer IsNot Nothing) Then
            Me.Engine.Timer.Usun(Me.m_TT_Timer)
        End If
        Me.m_TT_Timer = Nothing
    End Sub

    ''' <summary>
    ''' With a step pending, the elapsed part is applied now through TT_Wykonaj, which then re-arms;
    ''' otherwise timing starts fresh.
    ''' </summary>
    Private Sub TT_Start()
        If Me.Engine Is Nothing Then Exit Sub

        If Me.m_TT_Timer IsNot Nothing Then
            Me.TT_Wykonaj()
        Else
            Me.TT_Next()
        End If
    End Sub

    ''' <summary>
    ''' Step time is the position's seconds divided by the direction's maximum steps; position -2
    ''' with 60 s and 28 steps gives about 2.14 s. When accelerating, the ceiling is that maximum
    ''' times the position's fraction, and the step time is divided by 1 − Speed / ceiling. For
    ''' position 3: 35 / 28 = 1.25 s, ceiling CInt(28 × 0.33) = 9, and at Speed 3 this becomes 1.875
    ''' s, so stepping slows as speed nears the ceiling.
    ''' </summary>
    Private Sub TT_Next()
        If Me.Engine Is Nothing Then Exit Sub

        ' Liczony jest odstep czasowy dla kazdego kroku.

        Me.m_TT_Start_LastTime = Now
        Me.m_TT_Start_LastSpeed = Me.Speed

        Dim ile As Integer = 0
        Dim maks As Double = 0.0

        If Me.m_TrueThrottle_Value <= 0 Then
            ile = Me.m_TT_DescSec(-Me.m_TrueThrottle_Value)
            Me.m_TT_Start_Desc = True
        Else
            ile = Me.m_TT_AccSec(Me.m_TrueThrottle_Value)
            maks = Me.m_TT_AccMaxSpeedPercent(Me.m_TrueThrottle_Value)
            Me.m_TT_Start_Desc = False
        End If

        Dim kroki As Integer = Me.SpeedMax(Me.DriveForward)

        If Me.m_TT_Start_Desc Then
            Me.m_TT_Start_LastStepTimeInSec = ile / kroki
        Else
            Me.m_TT_Start_VMax = CInt(kroki * maks)
            Me.m_TT_Start_LastStepTimeInSec = ile / kroki

            If Me.Speed < Me.m_TT_Start_VMax Then
                Me.m_TT_Start_LastStepTimeInSec /= 1 - (Me.Speed / Me.m_TT_Start_VMax)
            End If
        End If

        ' The entry carries the StopOnPowerOffOrDisconnect flag and calls TT_WykonajZwalnianie
        ' when it is due.
        Me.m_TT_Timer = New Timer.TimerWpis(Timer.TimerWpis.FlagList.StopOnPowerOffOrDisconnect, AddressOf TT_WykonajZwalnianie)
        If Me.Engine IsNot Nothing AndAlso Me.Engine.Timer IsNot Nothing Then Me.Engine.Timer.Dodaj(Me.m_TT_Timer, TimeSpan.FromSeconds(Me.m_TT_Start_LastStepTimeInSec))

    End Sub

    ''' <summary>
    ''' Timer callback. After a timer error the next step is simply re-armed; otherwise the step is
    ''' applied. Errors here are logged, not thrown.
    ''' </summary>
    Private Sub TT_WykonajZwalnianie(ByVal Wpis As Timer.TimerWpis, ByVal WasException As System.Exception)
        Try
            If WasException IsNot Nothing Then
                Me.Engine.Log_Exception(WasException, Me.Name)
                Me.TT_Next()
            Else
                ' Wykonanie zmiany predkosci
                Me.TT_Wykonaj()
            End If
        Catch ex As Exception
            If Me.Engine IsNot Nothing Then
                Me.Engine.Log_Exception(ex, Me.Name)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Removes the pending entry, then counts how many step times have passed; for example, 2.5 s
    ''' over 1.25 s gives 2 steps. It moves Speed by that many, no lower than 0 when braking and no
    ''' higher than the ceiling when accelerating, and sends it with TT_ZmienionoPredkosc as
    ''' completion. Fractional counts are rounded by CInt. With nothing to move, it re-arms through
    ''' TT_Next.
    ''' </summary>
    Private Function TT_Wykonaj() As Boolean
        Me.TT_Clear()

        ' Liczba krokow od ostatniej zmiany
        Dim LiczbaKrokow As Double = (Date.Now - Me.m_TT_Start_LastTime).TotalSeconds / Me.m_TT_Start_LastStepTimeInSec

        ' Speed is stepped only when the engine is not connected or PowerStatus2 is 0; otherwise
        ' timing restarts without a change.
        If Not Me.Engine.IsConnected OrElse _
           CInt(Me.Engine.PowerStatus2) = 0 Then

            Me.Update(True)

            If Me.m_TT_Start_Desc Then
                ' vDesc

                If Me.Speed > 0 And LiczbaKrokow > 0 Then
                    If Me.Speed - LiczbaKrokow < 0 Then
                        Me.Speed = 0
                    Else
                        Me.Speed = CInt(Me.Speed - LiczbaKrokow)
                    End If

                    Me.SendLocChanges(Train.SendChanges_Flags.Speed, New EndOfJobCallback(AddressOf TT_ZmienionoPredkosc, Me.Engine.SynchContx), Nothing)
                Else
                    Me.TT_Next()
                End If
            Else
                ' vAcc

                If Me.Speed < Me.m_TT_Start_VMax And LiczbaKrokow > 0 Then
                    If Me.Speed + LiczbaKrokow > Me.m_TT_Start_VMax Then
                        Me.Speed = Me.m_TT_Start_VMax
                    Else
                        Me.Speed = CInt(Me.Speed + LiczbaKrokow)
                    End If

                    Me.SendLocChanges(Train.SendChanges_Flags.Speed, New EndOfJobCallback(AddressOf TT_ZmienionoPredkosc, Me.Engine.SynchContx), Nothing)
                Else
                    Me.TT_Next()
                End If
            End If
        Else
            Me.TT_Next()
        End If
    End Function

    ''' <summary>
    ''' Completion of the speed send: schedule the next step.
    ''' </summary>
    Private Sub TT_ZmienionoPredkosc(ByVal RetParam As Object, ByVal arg As EndOfJobCallback)
        Me.TT_Next()
    End Sub

#End Region
End Class
