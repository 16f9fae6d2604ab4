' Models one locomotive for a DCC layout controller: its address and command station, speed-step
' mode, functions, decoder CVs, measured speed profile, two distance counters and coal, water and
' oil reserves, plus the commands that push changes to the station. Setters mark the owning
' DccEngine dirty through SetDirty, and some also notify the engine's train list through
' OnItemChanged. Update asks SystemDCC.UpdateLoc for fresh state and then, directly or from
' Update_Finished, calls SendChanges_FireEvents. That method runs the workflow event lists for
' whatever differs from the last snapshot and calls Dist_CalcCurrent to integrate the distance
' travelled from the profile. Commands such as ChangeSpeedAndDir change Speed, DriveForward,
' EmergencyStop or FunctionStatus and then call SendLocChanges with flags naming what changed.
' State is persisted through versioned ISerializable data and is also exported to and imported
' from XML; the CV list is guarded by locking the Train itself.
Option Strict Off
Option Explicit On

Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports System.ComponentModel
Imports System.Threading
Imports System.Xml
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging

<Serializable()> _
Partial Public Class Train
    Implements ISerializable, ICloneable

    ''' <summary>
    ''' One decoder CV value, owned by at most one Train. Setting Lokomotywa keeps the owner's m_CVs
    ''' list and this back-reference in step, and a real change to Wartosc marks the owner's engine
    ''' dirty.
    ''' </summary>
    <Serializable()> _
    Public Class CVItem
        Implements ISerializable

        Public OK As Boolean
        ''' <summary>
        ''' Back-reference maintained by the Lokomotywa setter together with the owner's m_CVs list.
        ''' </summary>
        Private mLokomotywa As Train
        ''' <summary>
        ''' CV number. It is readonly, so an item cannot change identity while it sits in a list,
        ''' and the duplicate check in Lokomotywa can compare numbers safely.
        ''' </summary>
        Public ReadOnly Numer As Integer
        Private mWartosc As Byte

        ''' <summary>
        ''' Moves the item between trains. The duplicate check runs first, so a rejected move leaves
        ''' the item attached to its old owner. After that the item is removed from the old owner's
        ''' list and added to the new one, each under that owner's lock. Assigning Nothing only
        ''' detaches the item.
        ''' </summary>
        Public Property Lokomotywa() As Train
            Get
                Return Me.mLokomotywa
            End Get
            Set(ByVal value As Train)
                If value IsNot Nothing Then
                    SyncLock value
                        For Each cv As Train.CVItem In value.m_CVs
                            ' Another item with the same number on the target train is refused.
                            ' The item itself is allowed, so reassigning it to its current owner
                            ' does not throw.
                            If cv.Numer = Me.Numer AndAlso cv IsNot Me Then
                                Throw New ApplicationException(My.Resources.EngineLoc_CV_CantRepeat)
                            End If
                        Next
                    End SyncLock
                End If

                ' Reassigning to the current owner also passes through here: the item is removed
                ' and then re-added, which moves it to the end of the list.
                If Me.mLokomotywa IsNot Nothing Then
                    SyncLock Me.mLokomotywa
                        Me.mLokomotywa.m_CVs.Remove(Me)
                    End SyncLock
                    Me.mLokomotywa = Nothing
                End If

                If value IsNot Nothing Then
                    SyncLock value
                        value.m_CVs.Add(Me)
                        Me.mLokomotywa = value
                    End SyncLock
                End If
            End Set
        End Property

        ''' <summary>
        ''' Only a real change marks the owner dirty, so writing the same value repeatedly never
        ''' flags the engine.
        ''' </summary>
        Public Property Wartosc() As Byte
            Get
                Return Me.mWartosc
            End Get
            Set(ByVal value As Byte)
                If Me.mWartosc <> value Then
                    Me.mWartosc = value
                    Me.UstawDirty()
                End If
            End Set
        End Property

        ''' <summary>
        ''' The new item is not attached to any train until Lokomotywa is set.
        ''' </summary>
        Public Sub New(ByVal Numer As Integer)
            Me.Numer = Numer
        End Sub

        ''' <summary>
        ''' Without an owner, a value change is recorded but nothing is marked dirty.
        ''' </summary>
        Private Sub UstawDirty()
            If Lokomotywa IsNot Nothing Then
                Lokomotywa.SetDirty()
            End If
        End Sub

#Region " REGION - Serializacja "
        ''' <summary>
        ''' Restores a CV from serialized data. GetObjectData always writes version 1, so Wersja
        ''' does not change which fields are read here. The owner comes back through the formatter's
        ''' object graph rather than through the Lokomotywa setter, so no duplicate check runs.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            Dim wersja As Integer = info.GetInt32("Wersja")

            Me.mLokomotywa = CType(info.GetValue("Lokomotywa", GetType(Train)), Train)
            Me.Numer = info.GetInt32("Numer")
            Me.mWartosc = CType(info.GetInt16("Wartosc"), Byte)
        End Sub

        ''' <summary>
        ''' Writes the owner, number and value plus format version 1, which the deserializing
        ''' constructor reads first.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("Lokomotywa", Me.mLokomotywa, GetType(Train))
            info.AddValue("Numer", Me.Numer)
            info.AddValue("Wartosc", mWartosc)

            info.AddValue("Wersja", 1)
        End Sub
#End Region
    End Class

#Region " REGION - Propertisy deklaracje pomocnicze"

    ''' <summary>
    ''' Decoder speed-step modes. Kroki2PredkoscMax maps each one to its highest usable step: 14,
    ''' 27, 28 or 126.
    ''' </summary>
    Public Enum SpeedStepsTypes
        SpeedSteps14
        SpeedSteps27
        SpeedSteps28
        SpeedSteps128
    End Enum

    ''' <summary>
    ''' How a function is configured. SaveToXML skips Brak entries, and Momentalna is the type that
    ''' the XML Momentary flag maps to; otherwise OnOff is used.
    ''' </summary>
    Public Enum FunctionTypes
        Brak
        OnOff
        Momentalna
    End Enum

    ''' <summary>
    ''' Bit flags passed to SendLocChanges and AfterTrainParamsChanged to name which parts of the
    ''' train state changed. They combine with Or, and All sets every bit up to 32768.
    ''' GetDataFromTrain turns them back into explicit states for remote messages.
    ''' </summary>
    Public Enum SendChanges_Flags
        Zabrana = 1
        Speed = 2
        Direction = 4
        EmergencyStop = 8
        ''' <summary>
        ''' The function flags group function numbers the same way ChangeSpeedAndDir and
        ''' GetDataFromTrain do: 0-4, 5-8, 9-12, 13-20 and 21-28.
        ''' </summary>
        Func0to4 = 16
        Func5to8 = 32
        Func9to12 = 64
        Name = 128
        AddressProtocol = 256
        Func13to20 = 512
        Func21to28 = 1024
        TrueThrottle_Value = 16384
        TrueThrottleMode = 32768
        All = 65535
    End Enum

#End Region

#Region " REGION - Dystans"

    ''' <summary>
    ''' Two independent odometers in model centimetres. The first is also the reference for coal,
    ''' water and oil consumption through the Start distances. The second can be zeroed on its own
    ''' with Distance2Reset.
    ''' </summary>
    Private m_DistanceCm As Decimal
    Private m_DistanceEnable As Boolean = True
    Private m_DistanceShow As Boolean
    Private m_Distance2Cm As Decimal
    Private m_Distance2Enable As Boolean = True
    Private m_Distance2Show As Boolean
    ''' <summary>
    ''' Speed on the 28-step scale that Dist_CalcCurrent estimates the locomotive has actually
    ''' reached while ramping with CV3 and CV4. This can differ from the commanded Speed while a
    ''' ramp is still running.
    ''' </summary>
    Private m_CurrentSpeed28 As Integer

    ''' <summary>
    ''' Integration state for Dist_CalcCurrent: the segment's start time and baseline distances, the
    ''' speed it started from (Dist_PrevSpeed28) and is heading to (Dist_NewSpeed28), its direction,
    ''' whether it started stopped, and the uncommitted distance in the delta fields. Dist_Reset
    ''' rebuilds all of it from the current state.
    ''' </summary>
    Private Dist_WasInit As Boolean = False
    Private Dist_PrevStop As Boolean
    Private Dist_PrevSpeed28 As Integer
    Private Dist_PrevForward As Boolean
    Private Dist_NewSpeed28 As Integer
    Private Dist_StartTime As Date
    Private Dist_PrevDistance As Decimal
    Private Dist_deltaDistance As Decimal
    Private Dist_PrevDistance2 As Decimal
    Private Dist_deltaDistance2 As Decimal

    ''' <summary>
    ''' Writing the counter directly restarts integration from the new value through Dist_Reset.
    ''' Distance accrued in the current segment is therefore dropped instead of added on top.
    ''' Listeners are told after the engine has been marked dirty.
    ''' </summary>
    <Browsable(False)> _
    Public Property DistanceCm() As Decimal
        Get
            Return Me.m_DistanceCm
        End Get
        Set(ByVal value As Decimal)
            If Me.m_DistanceCm <> value Then
                Me.m_DistanceCm = value
                Me.Dist_Reset()
                Me.SetDirty()
                Me.AfterDistanceChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Real-world kilometres derived from the model counter through the scale divisor; for example,
    ''' 100000 cm at divisor 87 reads as 87 km. Writing converts back and goes through DistanceCm,
    ''' so the same rebaseline and event apply.
    ''' </summary>
    Public Property DistanceRealKm() As Decimal
        Get
            Return CDec(Me.cm2kmReal(CDbl(Me.DistanceCm)))
        End Get
        Set(ByVal value As Decimal)
            Me.DistanceCm = CDec(Me.kmReal2cm(CDbl(value)))
        End Set
    End Property

    Public Event AfterDistanceChangedEvent(ByVal sender As Object, ByVal arg As EventArgs)

    ''' <summary>
    ''' Overridable hook that raises AfterDistanceChangedEvent. It is called both from the
    ''' DistanceCm setter and from Dist_CalcCurrent.
    ''' </summary>
    Protected Overridable Sub AfterDistanceChanged()
        RaiseEvent AfterDistanceChangedEvent(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' Before the flag flips, Dist_CalcCurrent is forced to commit (fixuj = True) under the old
    ''' setting. Enabling therefore starts counting from now and does not count the time the counter
    ''' was off. Disabling keeps the distance driven up to this moment.
    ''' </summary>
    Public Property DistanceEnable() As Boolean
        Get
            Return Me.m_DistanceEnable
        End Get
        Set(ByVal value As Boolean)
            If Me.m_DistanceEnable <> value Then
                Me.Dist_CalcCurrent(True, False)
                Me.m_DistanceEnable = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only stored, persisted, cloned and exported; the distance calculation does not read it.
    ''' </summary>
    Public Property DistanceShow() As Boolean
        Get
            Return Me.m_DistanceShow
        End Get
        Set(ByVal value As Boolean)
            If Me.m_DistanceShow <> value Then
                Me.m_DistanceShow = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as DistanceCm. A direct write rebaselines both counters, because Dist_Reset
    ''' reloads both baselines from their stored values.
    ''' </summary>
    <Browsable(False)> _
    Public Property Distance2Cm() As Decimal
        Get
            Return Me.m_Distance2Cm
        End Get
        Set(ByVal value As Decimal)
            If Me.m_Distance2Cm <> value Then
                Me.m_Distance2Cm = value
                Me.Dist_Reset()
                Me.SetDirty()
                Me.AfterDistance2Changed()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Real-kilometre view of Distance2Cm, converted the same way as DistanceRealKm.
    ''' </summary>
    Public Property Distance2RealKm() As Decimal
        Get
            Return CDec(Me.cm2kmReal(CDbl(Me.Distance2Cm)))
        End Get
        Set(ByVal value As Decimal)
            Me.Distance2Cm = CDec(Me.kmReal2cm(CDbl(value)))
        End Set
    End Property

    Public Event AfterDistance2ChangedEvent(ByVal sender As Object, ByVal arg As EventArgs)

    Protected Overridable Sub AfterDistance2Changed()
        RaiseEvent AfterDistance2ChangedEvent(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' Commits pending distance before the flag changes, as DistanceEnable does.
    ''' </summary>
    Public Property Distance2Enable() As Boolean
        Get
            Return Me.m_Distance2Enable
        End Get
        Set(ByVal value As Boolean)
            If Me.m_Distance2Enable <> value Then
                Me.Dist_CalcCurrent(True, False)
                Me.m_Distance2Enable = value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public Property Distance2Show() As Boolean
        Get
            Return Me.m_Distance2Show
        End Get
        Set(ByVal value As Boolean)
            If Me.m_Distance2Show <> value Then
                Me.m_Distance2Show = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Zeroing goes through Distance2Cm, so integration is rebaselined and
    ''' AfterDistance2ChangedEvent fires. The first counter keeps its value and only gets a new
    ''' baseline.
    ''' </summary>
    Public Sub Distance2Reset()
        Me.Distance2Cm = 0
    End Sub

    ''' <summary>
    ''' Read-only. It is updated only by Dist_CalcCurrent, which raises
    ''' AfterCurrentSpeed28ChangedEvent when the value moves.
    ''' </summary>
    Public ReadOnly Property CurrentSpeed28() As Integer
        Get
            Return Me.m_CurrentSpeed28
        End Get
    End Property

    Public Event AfterCurrentSpeed28ChangedEvent(ByVal sender As Object, ByVal arg As EventArgs)

    Protected Overridable Sub AfterCurrentSpeed28Changed()
        RaiseEvent AfterCurrentSpeed28ChangedEvent(Me, New EventArgs())
    End Sub

    Public Event AfterDistanceFuelCSpeedChangedEvent(ByVal sender As Object, ByVal arg As EventArgs)

    ''' <summary>
    ''' Raised at most once per Dist_CalcCurrent pass when either counter or the estimated speed
    ''' changed, so one handler can refresh distance, fuel and speed together.
    ''' </summary>
    Protected Overridable Sub afterDistanceFuelCSpeedChanged()
        RaiseEvent AfterDistanceFuelCSpeedChangedEvent(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' Integrates the distance covered since Dist_StartTime from the speed profile. A pending ramp
    ''' between Dist_PrevSpeed28 and Dist_NewSpeed28 is walked one 28-scale step at a time. Each
    ''' step lasts CV3 (accelerating) or CV4 (braking) × 0.893 / 28 seconds and adds the trapezoid
    ''' of its two profile speeds; leftover time runs at the step reached. The commanded state is
    ''' then compared with the segment, and when fixuj ends up True the delta is committed and a new
    ''' segment starts now. Exceptions are logged, not rethrown.
    ''' </summary>
    Friend Sub Dist_CalcCurrent(ByVal fixuj As Boolean, ByVal StopIfOutOfCoalWaterOil As Boolean)
        Try
            Dim distChanged As Boolean = False
            Dim dist2Changed As Boolean = False
            Dim speedChanged As Boolean = False

            ' The very first call only builds the baseline, so time before it is never counted.
            If Not Me.Dist_WasInit Then
                Me.Dist_WasInit = True
                Me.Dist_Reset()
            End If

            ' Without a profile there is no cm/s speed to integrate, so the counters are left
            ' unchanged.
            If Not Me.ProfilePresent Then
                Exit Sub
            End If

            ' One timestamp serves the whole pass, so the elapsed time and the start of the next
            ' segment agree.
            Dim teraz As Date = Date.Now
            Dim reset As Boolean = False
            ' Commanded speed mapped to the 28-step scale, so the profile table can be indexed
            ' whatever the decoder mode is.
            Dim newSpeed28 As Integer = Me.PredkoscToPredkosc28(Me.Speed)
            Dim czas As Double = teraz.Subtract(Me.Dist_StartTime).TotalSeconds
            ' A clock set backwards gives negative elapsed time. reset = True rebaselines at the
            ' end of the pass instead of integrating it.
            If czas < 0 Then
                reset = True
            End If

            Dim currSpeed As Integer = 0
            Dim delta As Decimal = 0
            Dim delta2 As Decimal = 0

            ' A ramp is pending. Example with CV4 = 4: stepTime = 4 × 0.893 / 28 ≈ 0.128 s. Going
            ' from step 10 to step 7 with czas = 0.3 s, steps 9 and 8 complete and czas falls to
            ' about 0.045 s. The loop then stops at 7, because 0.128 > 0.045, and the remainder
            ' runs at step 7's speed.
            If Me.Dist_PrevSpeed28 <> Me.Dist_NewSpeed28 Then
                Dim stepTime As Double
                ' Braking walks downward starting one step below the start speed; acceleration in
                ' the Else branch walks upward the same way.
                If Me.Dist_PrevSpeed28 > Me.Dist_NewSpeed28 Then
                    stepTime = Me.Profile_DecelerationCV4 * 0.893 / 28
                    For s As Integer = Me.Dist_PrevSpeed28 - 1 To Me.Dist_NewSpeed28 Step -1
                        currSpeed = s
                        ' Not enough time to finish this step. currSpeed is left at the step being
                        ' entered, and the leftover time is handled after the loop.
                        If stepTime > czas Then
                            Exit For
                        End If
                        czas -= stepTime
                        ' One step's distance is its duration times the mean of the speeds at both
                        ' ends. The start uses the segment's recorded direction and the end uses
                        ' the current one. Profile_Speed's second argument is True for reverse,
                        ' hence the Not.
                        Dim piece As Decimal = CDec(stepTime * (Me.Profile_Speed(s + 1, Not Me.Dist_PrevForward) + Me.Profile_Speed(s, Not Me.DriveForward)) / 2)
                        delta += piece
                        delta2 += piece
                    Next
                Else
                    ' Acceleration uses CV3 with the same per-step formula; for example, CV3 = 14
                    ' gives about 0.45 s per step.
                    stepTime = Me.Profile_AccelerationCV3 * 0.893 / 28
                    For s As Integer = Me.Dist_PrevSpeed28 + 1 To Me.Dist_NewSpeed28
                        currSpeed = s
                        If stepTime > czas Then
                            Exit For
                        End If
                        czas -= stepTime
                        Dim piece As Decimal = CDec(stepTime * (Me.Profile_Speed(s - 1, Not Me.Dist_PrevForward) + Me.Profile_Speed(s, Not Me.DriveForward)) / 2)
                        delta += piece
                        delta2 += piece
                    Next
                End If
            Else
                ' No ramp pending, so the train is taken to run at the segment's speed for the
                ' whole elapsed time.
                currSpeed = Me.Dist_PrevSpeed28
            End If

            ' Sanity check that currSpeed lies between the ramp's start and target, in either
            ' order. Anything else means the segment state is inconsistent, and the pass ends in
            ' the catch block.
            If currSpeed < Me.Dist_PrevSpeed28 OrElse currSpeed > Me.Dist_NewSpeed28 Then
                If currSpeed < Me.Dist_NewSpeed28 OrElse currSpeed > Me.Dist_PrevSpeed28 Then
                    Throw New ApplicationException("INTERNAL: wrong currSpeed value!")
                End If
            End If

            ' Remaining time at constant speed; for example, 0.045 s at 20 cm/s adds 0.9 cm.
            If czas > 0 Then
                Dim rest As Decimal = CDec(czas * Me.Profile_Speed(currSpeed, Not Me.Dist_PrevForward))
                delta += rest
                delta2 += rest
            End If

            Me.Dist_deltaDistance = delta
            Me.Dist_deltaDistance2 = delta2

            ' An emergency stop or a nonzero PowerStatus2 commits what was driven and rebaselines
            ' from the stopped state, so nothing is counted while stopped.
            Dim isStop As Boolean = Me.EmergencyStop Or CInt(Me.Engine.PowerStatus2) <> 0
            If isStop Then
                fixuj = True
                reset = True
            ElseIf Me.Dist_PrevStop Then
                fixuj = True
                currSpeed = 0
                Me.Dist_PrevStop = isStop
                Me.Dist_PrevForward = Me.DriveForward
                Me.Dist_NewSpeed28 = newSpeed28
            ElseIf Me.DriveForward <> Me.Dist_PrevForward Then
                If currSpeed <> 0 Then
                    ' The target is set to 0 only once. Later passes during the braking leave
                    ' fixuj False, so the same ramp keeps being walked from its start.
                    If Me.Dist_NewSpeed28 <> 0 Then
                        fixuj = True
                        Me.Dist_NewSpeed28 = 0
                    End If
                Else
                    fixuj = True
                    Me.Dist_PrevForward = Me.DriveForward
                    Me.Dist_NewSpeed28 = newSpeed28
                End If
            ElseIf Me.Dist_NewSpeed28 <> newSpeed28 Then
                fixuj = True
                Me.Dist_NewSpeed28 = newSpeed28
            ElseIf currSpeed = newSpeed28 Then
                fixuj = True
            End If

            Dim wasZero As Boolean = False
            ' Fuel is sampled before the counters move, so only the transition to empty triggers
            ' the stop below.
            If StopIfOutOfCoalWaterOil Then
                wasZero = Me.CoalWaterOil_IsZero()
            End If

            ' A disabled counter adopts whatever is stored, so external writes are kept, and it
            ' accrues nothing.
            If Not Me.DistanceEnable Then
                Me.Dist_PrevDistance = Me.m_DistanceCm
                Me.Dist_deltaDistance = 0
            ElseIf fixuj Then
                Me.Dist_PrevDistance += Me.Dist_deltaDistance
                Me.Dist_deltaDistance = 0
            End If

            ' The next segment starts now, at the speed actually reached.
            If fixuj Then
                Me.Dist_StartTime = teraz
                Me.Dist_PrevSpeed28 = currSpeed
            End If

            If Not Me.Distance2Enable Then
                Me.Dist_PrevDistance2 = Me.m_Distance2Cm
                Me.Dist_deltaDistance2 = 0
            ElseIf fixuj Then
                Me.Dist_PrevDistance2 += Me.Dist_deltaDistance2
                Me.Dist_deltaDistance2 = 0
            End If

            If fixuj Then
                Me.Dist_StartTime = teraz
                Me.Dist_PrevSpeed28 = currSpeed
            End If

            ' The shown value is the baseline plus the uncommitted delta of a ramp still in
            ' progress. The field is written directly so that the DistanceCm setter, which would
            ' call Dist_Reset, is bypassed.
            If Me.DistanceEnable Then
                Dim nowyDystans As Decimal = Me.Dist_PrevDistance + Me.Dist_deltaDistance
                If Me.m_DistanceCm <> nowyDystans Then
                    Me.m_DistanceCm = nowyDystans
                    Me.SetDirty()
                    distChanged = True
                End If
            End If

            If Me.Distance2Enable Then
                Dim nowyDystans2 As Decimal = Me.Dist_PrevDistance2 + Me.Dist_deltaDistance2
                If Me.m_Distance2Cm <> nowyDystans2 Then
                    Me.m_Distance2Cm = nowyDystans2
                    Me.SetDirty()
                    dist2Changed = True
                End If
            End If

            If Me.m_CurrentSpeed28 <> currSpeed Then
                Me.m_CurrentSpeed28 = currSpeed
                speedChanged = True
            End If

            ' Rebaseline after a stop or a clock jump. This runs after the counters were updated,
            ' so the committed distance becomes the new baseline.
            If reset Then
                Me.Dist_Reset()
            End If

            ' Events are raised only once all state is final, so handlers that read DistanceCm,
            ' Distance2Cm or CurrentSpeed28 see consistent values.
            If distChanged Then
                Me.AfterDistanceChanged()
            End If
            If dist2Changed Then
                Me.AfterDistance2Changed()
            End If
            If speedChanged Then
                Me.AfterCurrentSpeed28Changed()
            End If
            If distChanged OrElse dist2Changed OrElse speedChanged Then
                Me.afterDistanceFuelCSpeedChanged()
            End If

            ' The train ran dry during this pass: refresh from the station, then command speed 0
            ' if it is still moving.
            If StopIfOutOfCoalWaterOil AndAlso Not wasZero AndAlso Me.CoalWaterOil_IsZero() Then
                Me.Update(False)
                If Me.Speed > 0 Then
                    Me.Speed = 0
                    Me.SendLocChanges(SendChanges_Flags.Speed, Nothing, Nothing)
                End If
            End If
        Catch ex As Exception
            ' Errors, including the internal consistency check, are logged through the engine when
            ' there is one and are otherwise dropped.
            If Me.Engine IsNot Nothing Then
                Me.Engine.Log_Exception(ex, "CalcTrainDist: ")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Starts a fresh integration segment from the current state. A stopped train starts at step 0;
    ''' otherwise it starts at the commanded speed with no ramp pending. The segment begins at the
    ''' current time and stored distances, with nothing accrued. Called on first use, on direct
    ''' counter writes and after stops.
    ''' </summary>
    Private Sub Dist_Reset()
        Me.Dist_PrevStop = Me.EmergencyStop Or CInt(Me.Engine.PowerStatus2) <> 0
        If Me.Dist_PrevStop Then
            Me.Dist_PrevSpeed28 = 0
        Else
            Me.Dist_PrevSpeed28 = Me.PredkoscToPredkosc28(Me.Speed)
        End If
        Me.Dist_PrevForward = Me.DriveForward
        Me.Dist_NewSpeed28 = Me.Dist_PrevSpeed28
        Me.Dist_StartTime = Now
        ' Baselines are read from the stored counters, so everything already committed stays.
        Me.Dist_PrevDistance = Me.DistanceCm
        Me.Dist_PrevDistance2 = Me.Distance2Cm
        Me.Dist_deltaDistance = 0
        Me.Dist_deltaDistance2 = 0
    End Sub

#End Region

#Region " REGION - Wegiel, woda, olej"

    ''' <summary>
    ''' Consumable reserves, one set of fields per kind. The current level is never stored but
    ''' derived: start capacity minus real kilometres driven since the start distance, times the
    ''' consumption per 100 km. The alternative name, prefix and colour are only stored, persisted,
    ''' cloned and exported here.
    ''' </summary>
    Private m_CoalAltName As String
    Private m_CoalAltPrefix As String = "C:"
    Private m_CoalColor As Color = Color.Silver
    Private m_CoalShow As Boolean
    Private m_CoalConsumptionPer100km As Double
    Private m_CoalStartCapacity As Double
    Private m_CoalStartDistance As Decimal

    Private m_WaterAltName As String
    Private m_WaterAltPrefix As String = "W:"
    Private m_WaterColor As Color = Color.Cyan
    Private m_WaterShow As Boolean
    Private m_WaterConsumptionPer100km As Double
    Private m_WaterStartCapacity As Double
    Private m_WaterStartDistance As Decimal

    Private m_OilAltName As String
    Private m_OilAltPrefix As String = "O:"
    Private m_OilColor As Color = Color.FromArgb(0, 192, 0)
    Private m_OilShow As Boolean
    Private m_OilConsumptionPer100km As Double
    Private m_OilStartCapacity As Double
    Private m_OilStartDistance As Decimal

    ''' <summary>
    ''' Like every reserve setter, only a real change marks the engine dirty.
    ''' </summary>
    Public Property CoalAltName() As String
        Get
            Return Me.m_CoalAltName
        End Get
        Set(ByVal value As String)
            If Me.m_CoalAltName <> value Then
                Me.m_CoalAltName = value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public Property CoalAltPrefix() As String
        Get
            Return Me.m_CoalAltPrefix
        End Get
        Set(ByVal value As String)
            If Me.m_CoalAltPrefix <> value Then
                Me.m_CoalAltPrefix = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Color equality also compares whether a colour is a named one. A colour rebuilt with FromArgb
    ''' therefore differs from Color.Silver with the same ARGB and counts as a change.
    ''' </summary>
    Public Property CoalColor() As Color
        Get
            Return Me.m_CoalColor
        End Get
        Set(ByVal value As Color)
            If Me.m_CoalColor <> value Then
                Me.m_CoalColor = value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public Property CoalShow() As Boolean
        Get
            Return Me.m_CoalShow
        End Get
        Set(ByVal value As Boolean)
            If Me.m_CoalShow <> value Then
                Me.m_CoalShow = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Consumption per 100 real kilometres. A value of 0 excludes coal from CoalWaterOil_IsZero.
    ''' </summary>
    Public Property CoalConsumptionPer100km() As Double
        Get
            Return Me.m_CoalConsumptionPer100km
        End Get
        Set(ByVal value As Double)
            If Me.m_CoalConsumptionPer100km <> value Then
                Me.m_CoalConsumptionPer100km = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The level at CoalStartDistance; CoalCurrentCapacity counts down from it.
    ''' </summary>
    Public Property CoalStartCapacity() As Double
        Get
            Return Me.m_CoalStartCapacity
        End Get
        Set(ByVal value As Double)
            If Me.m_CoalStartCapacity <> value Then
                Me.m_CoalStartCapacity = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Point on the DistanceCm odometer from which consumption is counted. Unlike the other reserve
    ''' setters, this one also notifies the train list (SetDirty(True)), since moving it changes the
    ''' derived level at once.
    ''' </summary>
    Public Property CoalStartDistance() As Decimal
        Get
            Return Me.m_CoalStartDistance
        End Get
        Set(ByVal value As Decimal)
            If Me.m_CoalStartDistance <> value Then
                Me.m_CoalStartDistance = value
                Me.SetDirty(True)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Marks a refill: consumption restarts from the current odometer, so CoalCurrentCapacity
    ''' returns CoalStartCapacity again.
    ''' </summary>
    Public Sub CoalReset()
        Me.CoalStartDistance = Me.DistanceCm
    End Sub

    Public Property WaterAltName() As String
        Get
            Return Me.m_WaterAltName
        End Get
        Set(ByVal value As String)
            If Me.m_WaterAltName <> value Then
                Me.m_WaterAltName = value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public Property WaterAltPrefix() As String
        Get
            Return Me.m_WaterAltPrefix
        End Get
        Set(ByVal value As String)
            If Me.m_WaterAltPrefix <> value Then
                Me.m_WaterAltPrefix = value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public Property WaterColor() As Color
        Get
            Return Me.m_WaterColor
        End Get
        Set(ByVal value As Color)
            If Me.m_WaterColor <> value Then
                Me.m_WaterColor = value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public Property WaterShow() As Boolean
        Get
            Return Me.m_WaterShow
        End Get
        Set(ByVal value As Boolean)
            If Me.m_WaterShow <> value Then
                Me.m_WaterShow = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Water counterpart of CoalConsumptionPer100km; 0 excludes water from the empty check.
    ''' </summary>
    Public Property WaterConsumptionPer100km() As Double
        Get
            Return Me.m_WaterConsumptionPer100km
        End Get
        Set(ByVal value As Double)
            If Me.m_WaterConsumptionPer100km <> value Then
                Me.m_WaterConsumptionPer100km = value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public Property WaterStartCapacity() As Double
        Get
            Return Me.m_WaterStartCapacity
        End Get
        Set(ByVal value As Double)
            If Me.m_WaterStartCapacity <> value Then
                Me.m_WaterStartCapacity = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Water counterpart of CoalStartDistance, also notifying the train list.
    ''' </summary>
    Public Property WaterStartDistance() As Decimal
        Get
            Return Me.m_WaterStartDistance
        End Get
        Set(ByVal value As Decimal)
            If Me.m_WaterStartDistance <> value Then
                Me.m_WaterStartDistance = value
                Me.SetDirty(True)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Refill for water, as CoalReset does for coal.
    ''' </summary>
    Public Sub WaterReset()
        Me.WaterStartDistance = Me.DistanceCm
    End Sub

    Public Property OilAltName() As String
        Get
            Return Me.m_OilAltName
        End Get
        Set(ByVal value As String)
            If Me.m_OilAltName <> value Then
                Me.m_OilAltName = value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public Property OilAltPrefix() As String
        Get
            Return Me.m_OilAltPrefix
        End Get
        Set(ByVal value As String)
            If Me.m_OilAltPrefix <> value Then
                Me.m_OilAltPrefix = value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public Property OilColor() As Color
        Get
            Return Me.m_OilColor
        End Get
        Set(ByVal value As Color)
            If Me.m_OilColor <> value Then
                Me.m_OilColor = value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public Property OilShow() As Boolean
        Get
            Return Me.m_OilShow
        End Get
        Set(ByVal value As Boolean)
            If Me.m_OilShow <> value Then
                Me.m_OilShow = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Oil counterpart of CoalConsumptionPer100km; 0 excludes oil from the empty check.
    ''' </summary>
    Public Property OilConsumptionPer100km() As Double
        Get
            Return Me.m_OilConsumptionPer100km
        End Get
        Set(ByVal value As Double)
            If Me.m_OilConsumptionPer100km <> value Then
                Me.m_OilConsumptionPer100km = value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public Property OilStartCapacity() As Double
        Get
            Return Me.m_OilStartCapacity
        End Get
        Set(ByVal value As Double)
            If Me.m_OilStartCapacity <> value Then
                Me.m_OilStartCapacity = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Oil counterpart of CoalStartDistance, also notifying the train list.
    ''' </summary>
    Public Property OilStartDistance() As Decimal
        Get
            Return Me.m_OilStartDistance
        End Get
        Set(ByVal value As Decimal)
            If Me.m_OilStartDistance <> value Then
                Me.m_OilStartDistance = value
                Me.SetDirty(True)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Refill for oil, as CoalReset does for coal.
    ''' </summary>
    Public Sub OilReset()
        Me.OilStartDistance = Me.DistanceCm
    End Sub

    ''' <summary>
    ''' Example at scale divisor 87: start 500, consumption 50 per 100 km and 1,000,000 model cm
    ''' since the start distance give 870 real km, so 500 − 8.7 × 50 = 65. Levels below zero are
    ''' reported as 0, which is exactly what CoalWaterOil_IsZero tests.
    ''' </summary>
    Public Function CoalCurrentCapacity() As Double
        Dim wart As Double = Me.CoalStartCapacity - Me.cm2kmReal(CDbl(Me.DistanceCm - Me.CoalStartDistance)) / 100 * Me.CoalConsumptionPer100km
        If wart < 0 Then
            Return 0
        Else
            Return wart
        End If
    End Function

    ''' <summary>
    ''' Same formula as CoalCurrentCapacity, using the water settings.
    ''' </summary>
    Public Function WaterCurrentCapacity() As Double
        Dim wart As Double = Me.WaterStartCapacity - Me.cm2kmReal(CDbl(Me.DistanceCm - Me.WaterStartDistance)) / 100 * Me.WaterConsumptionPer100km
        If wart < 0 Then
            Return 0
        Else
            Return wart
        End If
    End Function

    ''' <summary>
    ''' Same formula as CoalCurrentCapacity, using the oil settings.
    ''' </summary>
    Public Function OilCurrentCapacity() As Double
        Dim wart As Double = Me.OilStartCapacity - Me.cm2kmReal(CDbl(Me.DistanceCm - Me.OilStartDistance)) / 100 * Me.OilConsumptionPer100km
        If wart < 0 Then
            Return 0
        Else
            Return wart
        End If
    End Function

    ''' <summary>
    ''' True when any reserve that is actually consumed (consumption above 0) has reached 0. Kinds
    ''' with zero consumption never count as empty, so a train with no consumption configured is
    ''' never stopped for fuel.
    ''' </summary>
    Public Function CoalWaterOil_IsZero() As Boolean
        If Me.CoalConsumptionPer100km > 0 AndAlso Me.CoalCurrentCapacity() = 0 Then
            Return True
        ElseIf Me.WaterConsumptionPer100km > 0 AndAlso Me.WaterCurrentCapacity() = 0 Then
            Return True
        ElseIf Me.OilConsumptionPer100km > 0 AndAlso Me.OilCurrentCapacity() = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region " REGION - AutoRun"

    <Browsable(False)> _
    Public AutoRun_PassedBlocks As Integer = 0
    <Browsable(False)> _
    Public AutoRun_LastDirectionChangeTime As Date = Date.Now
    <Browsable(False)> _
    Public AutoRun_LastStopTime As Date
    <Browsable(False)> _
    Public AutoRun_LastStartTime As Date
    <Browsable(False)> _
    Public AutoRun_IsLastStartTime As Boolean

    ''' <summary>
    ''' Resets the passed-block count and restarts the direction-change clock.
    ''' </summary>
    Public Sub AutoRun_Clear()
        Me.AutoRun_PassedBlocks = 0
        Me.AutoRun_LastDirectionChangeTime = Date.Now
    End Sub

#End Region

#Region " REGION - Propertisy: Parametry komunikacyjne (adresy)"

    ''' <summary>
    ''' Owning engine, fixed by the constructors. SetDirty and OnItemChanged test it for Nothing, so
    ''' a Train without an engine can still hold settings.
    ''' </summary>
    Private ReadOnly m_Engine As DccEngine
    Private m_Hidden As Boolean
    Private m_NotForBlock As Boolean
    Private m_Address As Integer = 3
    Private m_SystemDCC_Id As Integer?
    Private m_System As SystemBaza

    <Browsable(False)> _
    Public ReadOnly Property Engine() As DccEngine
        Get
            Return Me.m_Engine
        End Get
    End Property
    ''' <summary>
    ''' Flaga czy lokomotywa jest ukryta. Ukryte lokomotywy są traktowane
    ''' tak, jakby ich nie było. Np. nie wyświetla się ich na listach.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Hidden() As Boolean
        Get
            Return Me.m_Hidden
        End Get
        Set(ByVal value As Boolean)
            ' Besides marking the engine dirty, the engine's train list is notified so views of
            ' the list can refresh.
            If Me.m_Hidden <> value Then
                Me.m_Hidden = value
                Me.SetDirty()
                If Me.m_Engine IsNot Nothing Then
                    Me.m_Engine.Trains.OnItemChanged(Me)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Persisted flag. SaveToXML writes it only when True, and LoadFromXML only ever sets it to
    ''' True, so an import never clears it on an existing train.
    ''' </summary>
    Public Property NotForBlock() As Boolean
        Get
            Return Me.m_NotForBlock
        End Get
        Set(ByVal value As Boolean)
            If Me.m_NotForBlock <> value Then
                Me.m_NotForBlock = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adres lokomotywy na sterowniku kolejowym.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Address() As Integer
        Get
            Return Me.m_Address
        End Get
        Set(ByVal value As Integer)
            If Me.m_Address <> value Then
                Me.m_Address = value
                SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ID interfejsu SystemDCC, jaki obsługuje ta lokomotywa. 
    ''' Jest to ID przydzielone przez ten interfejs.<br/>
    ''' 
    ''' UWAGA: Nie należy bezpośrednio przypisywać tej WŁASNOŚCI, 
    ''' lecz jej WŁAŚCIWOŚCI 'SystemDCC'.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property SystemDCC_Id() As Integer?
        Get
            Return Me.m_SystemDCC_Id
        End Get
        Set(ByVal value As Integer?)
            ' HasValue is compared first because in VB comparing Nothing with a value yields
            ' Nothing rather than True. Two Nothings compare as equal and leave the engine clean.
            If Me.m_SystemDCC_Id.HasValue <> value.HasValue OrElse Me.m_SystemDCC_Id <> value Then
                Me.m_SystemDCC_Id = value
                SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' System DCC obsługujący tą lokomotywą.<br/>
    ''' 
    ''' UWAGA: Nie należy bezpośrednio przypisywać 'SystemDCC' 
    ''' przez 'SystemDCC_Id'!
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Public Property SystemDCC() As SystemBaza
        Get
            Return Me.m_System
        End Get
        Set(ByVal value As SystemBaza)
            ' A station can only be attached when this train has an engine and the station belongs
            ' to that same engine. The engine is marked dirty when either the old or the new value
            ' is set, so clearing an already empty station changes nothing. There is no equality
            ' check, so reassigning the same station still marks dirty.
            If value IsNot Nothing Then
                If Me.Engine Is Nothing Then
                    Throw New ApplicationException(My.Resources.EngineLoc_SetSystem_NoEngine)
                End If

                If value.Engine IsNot Me.Engine Then
                    Throw New ApplicationException(My.Resources.EngineLoc_SetSystem_DiffEngine)
                End If
            End If

            If Me.m_System IsNot Nothing Then
                SetDirty()
            End If

            Me.m_System = value

            If Me.m_System IsNot Nothing Then
                SetDirty()
            End If
        End Set
    End Property
#End Region

#Region " REGION - Propertisy: Interfejs związany jednostkami wyświetlania"

    Private m_Name As String = My.Resources.EngineLoc_Name_Default
    Private m_TrainTab As Train_Tab
    ''' <summary>
    ''' Group list created with this train as its owner; BeforeDelete empties it.
    ''' </summary>
    Private m_TrainGroups As Train_Groups = New Train_Groups(Me)
    Private m_Picture As Image
    Private m_PictureStream As Stream
    Private m_Zdjecie_Tryb As Integer = 1

    Public Property Name() As String
        Get
            Return Me.m_Name
        End Get
        Set(ByVal value As String)
            If Not Me.m_Name = value Then
                Me.m_Name = value
                SetDirty()
            End If
        End Set
    End Property

    Public Property TrainTab() As Train_Tab
        Get
            Return Me.m_TrainTab
        End Get
        Set(ByVal value As Train_Tab)
            ' Nothing is refused. The constructor picks the engine's first tab when there is one,
            ' so a train is left without a tab only if its engine had none at creation.
            If value Is Nothing Then
                Throw New ArgumentException("TrainTab can't be null!")
            End If

            If value IsNot Me.m_TrainTab Then
                Me.m_TrainTab = value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public ReadOnly Property TrainGroups() As Train_Groups
        Get
            Return Me.m_TrainGroups
        End Get
    End Property

    <Browsable(False)> _
    Public Property Picture() As Image
        Get
            Return Me.m_Picture
        End Get
        Set(ByVal value As Image)
            ' Assigning always marks the engine dirty, even when the same image is set again.
            Me.m_Picture = value
            SetDirty()
        End Set
    End Property

    <Browsable(False)> _
    Public Property Picture_Mode() As Integer
        Get
            Return Me.m_Zdjecie_Tryb
        End Get
        Set(ByVal Value As Integer)
            If Not Me.m_Zdjecie_Tryb = Value Then
                Me.m_Zdjecie_Tryb = Value
                SetDirty()
            End If
        End Set
    End Property

#End Region

#Region " REGION - Konwersja pomiędzy km/h a prędkością"

    ''' <summary>
    ''' Format version written by GetObjectData and SaveToXML. The deserializing constructor reads
    ''' fields conditionally on the stored version, so a new persisted field needs a bump here and a
    ''' matching version test there.
    ''' </summary>
    Private Const AKT_WERSJA As Integer = 28

    ''' <summary>
    ''' Milliseconds within which a repeated Update to the station is skipped.
    ''' </summary>
    Private Const MINIMAL_UPDATE_TIME As Integer = 500

    ''' <summary>
    ''' Time of the last Update that actually reached the station; Update compares against it.
    ''' </summary>
    Friend LastUpdateLoc_Time As Date

    Private m_SpeedType As SpeedStepsTypes = SpeedStepsTypes.SpeedSteps28

    ''' <summary>
    ''' After a mode change, Speed is clamped to the new maximum; for example, dropping from 128
    ''' steps at Speed 100 to 28 steps sets Speed to 28. The clamp runs on every assignment, even
    ''' when the mode is unchanged, and it only changes the stored value without sending anything to
    ''' the station.
    ''' </summary>
    <Browsable(False)> _
    Public Property SpeedStepsType() As SpeedStepsTypes
        Get
            Return Me.m_SpeedType
        End Get
        Set(ByVal Value As SpeedStepsTypes)
            If Not Me.m_SpeedType = Value Then
                Me.m_SpeedType = Value
                SetDirty()
            End If

            Dim maks As Integer = Train.Kroki2PredkoscMax(Me.m_SpeedType)

            If Me.Speed > maks Then
                Me.Speed = maks
            End If

        End Set
    End Property

    ''' <summary>
    ''' Writing a step count picks the smallest mode that holds it: 20 selects SpeedSteps27, and
    ''' anything above 28 selects SpeedSteps128.
    ''' </summary>
    Public Property SpeedMaxSteps() As Integer
        Get
            Return Kroki2PredkoscMax(Me.SpeedStepsType)
        End Get
        Set(ByVal Value As Integer)
            Me.SpeedStepsType = PredkoscMax2Kroki(Value)
        End Set
    End Property

    ''' <summary>
    ''' Highest allowed forward speed, in decoder steps. It is the shunting limit while ShuntingMode
    ''' is on and that limit is set, otherwise the km/h maximum if that is set, otherwise the mode's
    ''' full range. km/h limits are converted with the forward profile column.
    ''' </summary>
    Public ReadOnly Property SpeedMaxForward() As Integer
        Get
            If Me.ShuntingMode And Me.Speed_MaximumShuntingKmH > 0 Then
                Return PredkoscKmH2Predkosc(Me.Speed_MaximumShuntingKmH, False)
            ElseIf Me.Speed_MaximumKmH > 0 Then
                Return PredkoscKmH2Predkosc(Me.Speed_MaximumKmH, False)
            Else
                Return SpeedMaxSteps
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same choice as SpeedMaxForward, but km/h limits are converted with the reverse profile
    ''' column.
    ''' </summary>
    Public ReadOnly Property SpeedMaxBackward() As Integer
        Get
            If Me.ShuntingMode AndAlso Me.Speed_MaximumShuntingKmH > 0 Then
                Return PredkoscKmH2Predkosc(Me.Speed_MaximumShuntingKmH, True)
            ElseIf Me.Speed_MaximumKmH > 0 Then
                Return PredkoscKmH2Predkosc(Me.Speed_MaximumKmH, True)
            Else
                Return SpeedMaxSteps
            End If
        End Get
    End Property

    ''' <summary>
    ''' Default indexer, so train(True) gives the forward limit and train(False) the reverse one.
    ''' </summary>
    Default Public ReadOnly Property SpeedMax(ByVal Forward As Boolean) As Integer
        Get
            If Forward Then
                Return SpeedMaxForward
            Else
                Return SpeedMaxBackward
            End If
        End Get
    End Property

    ''' <summary>
    ''' Enforces the limit for the current direction after limits or direction changed: refreshes
    ''' from the station, lowers Speed and sends it. The callback runs in both branches, either
    ''' after the send or directly.
    ''' </summary>
    Public Sub SpeedCheckAndCorrect(ByVal callback As EndOfJobCallback)
        If Me.Speed > Me.SpeedMax(Me.DriveForward) Then
            Me.Update(False)
            Me.Speed = Me.SpeedMax(Me.DriveForward)
            Me.SendLocChanges(SendChanges_Flags.Speed, callback, Nothing)
        Else
            If callback IsNot Nothing Then
                callback.CallCallback()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The 128-step mode yields 126 usable speed steps; an unrecognised value falls back to 28.
    ''' </summary>
    Public Shared Function Kroki2PredkoscMax(ByVal pred As SpeedStepsTypes) As Integer
        Select Case pred
            Case SpeedStepsTypes.SpeedSteps14
                Return 14
            Case SpeedStepsTypes.SpeedSteps27
                Return 27
            Case SpeedStepsTypes.SpeedSteps28
                Return 28
            Case SpeedStepsTypes.SpeedSteps128
                Return 126
            Case Else
                Return 28
        End Select
    End Function

    ''' <summary>
    ''' Inverse of Kroki2PredkoscMax by thresholds; for example, 10 gives SpeedSteps14 and 126 gives
    ''' SpeedSteps128.
    ''' </summary>
    Public Shared Function PredkoscMax2Kroki(ByVal pred As Integer) As SpeedStepsTypes
        If pred <= 14 Then
            Return SpeedStepsTypes.SpeedSteps14
        ElseIf pred <= 27 Then
            Return SpeedStepsTypes.SpeedSteps27
        ElseIf pred <= 28 Then
            Return SpeedStepsTypes.SpeedSteps28
        Else
            Return SpeedStepsTypes.SpeedSteps128
        End If
    End Function

    ''' <summary>
    ''' Converts model cm/s to real km/h: multiplying by 3600 gives cm/h, the scale divisor gives
    ''' real cm/h, and dividing by 100000 gives km/h. Without a Scale a divisor of 87 is used, so 10
    ''' cm/s becomes 31.32 km/h.
    ''' </summary>
    Public Function cms2kmh(ByVal predkosc As Double) As Double
        If Me.Scale Is Nothing Then
            Return predkosc * 3600 * 87 / 100000
        Else
            Return predkosc * 3600 * Me.Scale.Dzielnik / 100000
        End If
    End Function

    ''' <summary>
    ''' Decimal overload with the same formula, computed in Decimal before the result is converted
    ''' to Double.
    ''' </summary>
    Public Function cms2kmh(ByVal predkosc As Decimal) As Double
        If Me.Scale Is Nothing Then
            Return CDbl(predkosc * 3600 * 87 / 100000)
        Else
            Return CDbl(predkosc * 3600 * Me.Scale.Dzielnik / 100000)
        End If
    End Function

    ''' <summary>
    ''' Inverse of cms2kmh. 313200 equals 3600 × 87, so without a Scale 31.32 km/h becomes 10 cm/s.
    ''' </summary>
    Public Function kmh2cms(ByVal predkosc As Double) As Double
        If Me.Scale Is Nothing Then
            Return predkosc * 100000 / 313200
        Else
            Return predkosc * 100000 / (3600 * Me.Scale.Dzielnik)
        End If
    End Function

    ''' <summary>
    ''' Decimal overload of kmh2cms; PredkoscKmH2Predkosc28 and PredkoscKmH2Predkosc call this one.
    ''' </summary>
    Public Function kmh2cms(ByVal predkosc As Decimal) As Double
        If Me.Scale Is Nothing Then
            Return CDbl(predkosc * 100000 / 313200)
        Else
            Return CDbl(predkosc * 100000 / (3600 * Me.Scale.Dzielnik))
        End If
    End Function

    ''' <summary>
    ''' Converts model centimetres to real kilometres as × divisor / 100000; for example, 100000 cm
    ''' at divisor 87 is 87 km.
    ''' </summary>
    Public Function cm2kmReal(ByVal cmModelarskie As Double) As Double
        If Me.Scale Is Nothing Then
            Return cmModelarskie * 87 / 100000
        Else
            Return cmModelarskie * Me.Scale.Dzielnik / 100000
        End If
    End Function

    ''' <summary>
    ''' Inverse of cm2kmReal; for example, 87 km at divisor 87 gives 100000 model cm.
    ''' </summary>
    Public Function kmReal2cm(ByVal km1do1 As Double) As Double
        If Me.Scale Is Nothing Then
            Return km1do1 / 87 * 100000
        Else
            Return km1do1 / Me.Scale.Dzielnik * 100000
        End If
    End Function

    ''' <summary>
    ''' Maps a step in the current mode onto the 28-step scale that the profile and the distance
    ''' code use. In 14-step mode it doubles (7 → 14). In 27-step mode only the top step moves to
    ''' 28. In 128-step mode it scales by 28/126 and rounds up, so any motion is at least step 1 (1
    ''' → 1, 63 → 14, 126 → 28). Zero stays zero in every mode.
    ''' </summary>
    Public Function PredkoscToPredkosc28(ByVal pred As Integer) As Integer
        Dim wynik As Integer = pred
        Select Case Me.SpeedStepsType
            Case SpeedStepsTypes.SpeedSteps14
                wynik = pred * 2
            Case SpeedStepsTypes.SpeedSteps27
                If pred = 27 Then
                    wynik = 28
                End If
            Case SpeedStepsTypes.SpeedSteps128
                If pred > 0 Then
                    wynik = CInt(Math.Ceiling(pred / 126 * 28))
                    If wynik <= 0 Then
                        wynik = 1
                    ElseIf wynik > 28 Then
                        wynik = 28
                    End If
                End If
        End Select
        Return wynik
    End Function

    ''' <summary>
    ''' Reverse mapping. In 14-step mode it rounds halves up ((28 + 1) \ 2 = 14, 1 → 1). In 27-step
    ''' mode only 28 becomes 27. In 128-step mode it scales by 126/28, rounds down, and gives at
    ''' least 1 (1 → 4, 14 → 63, 28 → 126).
    ''' </summary>
    Public Function Predkosc28ToPredkosc(ByVal pred As Integer) As Integer
        Dim wynik As Integer = pred
        Select Case Me.SpeedStepsType
            Case SpeedStepsTypes.SpeedSteps14
                wynik = (pred + 1) \ 2
            Case SpeedStepsTypes.SpeedSteps27
                If pred = 28 Then
                    wynik = 27
                End If
            Case SpeedStepsTypes.SpeedSteps128
                If pred > 0 Then
                    wynik = CInt(Math.Floor(pred / 28 * 126))
                    If wynik <= 0 Then
                        wynik = 1
                    ElseIf wynik > 126 Then
                        wynik = 126
                    End If
                End If
        End Select
        Return wynik
    End Function

    ''' <summary>
    ''' Without a profile, speed is taken as linear with 100 km/h at step 28: 50 km/h gives 14, and
    ''' any nonzero request lands between 1 and 28. With a profile, it returns the step whose
    ''' measured speed is nearest the target, choosing between the first step faster than the target
    ''' and the step below it. Steps of 9 and 11 cm/s with a 10.5 cm/s target give the faster one.
    ''' Anything faster than step 28 returns 28.
    ''' </summary>
    Public Function PredkoscKmH2Predkosc28(ByVal pred As Integer, ByVal DoTylu As Boolean) As Integer
        If Not Me.ProfilePresent Then
            Dim wynik As Integer
            If pred = 0 Then
                wynik = 0
            Else
                wynik = CInt(pred * 28 / 100)
                If wynik < 1 Then
                    wynik = 1
                ElseIf wynik > 28 Then
                    wynik = 28
                End If
            End If
            Return wynik
        Else
            Dim cms As Double = Me.kmh2cms(CDec(pred))
            For i As Integer = 1 To 28
                If Me.Profile_Speed(i, DoTylu) > cms Then
                    ' When i = 1, slot 0 serves as the lower neighbour; its speed is 0 for a new
                    ' train, because Profile_Speed refuses writes to step 0.
                    If Me.Profile_Speed(i, DoTylu) - cms < Math.Abs(Me.Profile_Speed(i - 1, DoTylu) - cms) Then
                        Return i
                    End If
                    Return i - 1
                End If
            Next
            Return 28
        End If
    End Function

    ''' <summary>
    ''' Inverse estimate. Without a profile it uses the linear 100 km/h at step 28 (14 → 50). With a
    ''' profile it takes the measured cm/s of that step for the given direction and converts it with
    ''' the scale. Steps above 28 are capped.
    ''' </summary>
    Public Function Predkosc282PredkoscKmH(ByVal pred As Integer, ByVal dotylu As Boolean) As Integer
        If Not Me.ProfilePresent Then
            Return CInt(pred * 100 / 28)
        ElseIf pred <= 0 Then
            Return 0
        Else
            If pred > 28 Then
                pred = 28
            End If
            Return CInt(Me.cms2kmh(Me.Profile_Speed(pred, dotylu)))
        End If
    End Function

    ''' <summary>
    ''' Converts km/h to a step in the current mode. In 128-step mode with a profile it interpolates
    ''' between neighbouring profile steps for a finer result: with steps 3 and 4 at 6 and 8 cm/s, a
    ''' 7 cm/s target sits at 3.5 on the 28 scale and becomes CInt(3.5 / 28 × 126) = CInt(15.75) =
    ''' 16. Otherwise it takes the nearest 28-step match and maps it back with Predkosc28ToPredkosc.
    ''' </summary>
    Public Function PredkoscKmH2Predkosc(ByVal pred As Integer, ByVal DoTylu As Boolean) As Integer
        If Me.ProfilePresent AndAlso Me.SpeedStepsType = SpeedStepsTypes.SpeedSteps128 Then
            Dim cms As Double = Me.kmh2cms(CDec(pred))
            For i As Integer = 1 To 28
                If Me.Profile_Speed(i, DoTylu) > cms Then
                    If i = 1 Then
                        Return i
                    End If
                    Dim v1 As Double = Me.Profile_Speed(i - 1, DoTylu)
                    Dim v2 As Double = Me.Profile_Speed(i, DoTylu)
                    Return CInt(((cms - v1) / (v2 - v1) + (i - 1)) / 28 * 126)
                End If
            Next
            Return 126
        Else
            Return Me.Predkosc28ToPredkosc(Me.PredkoscKmH2Predkosc28(pred, DoTylu))
        End If
    End Function

#End Region

#Region " REGION - Funkcje lokomotywy"

    ''' <summary>
    ''' Functions are numbered 0 to 28. Arrays declared with this upper bound have 29 slots, and
    ''' every loop over functions in this class runs 0 to 28.
    ''' </summary>
    Public Const Function_MaxNumber As Integer = 28
    Public Const Function_MaxForDim As Integer = 28

    Private m_FunctionType(Function_MaxForDim) As FunctionTypes
    Private m_FunctionName(Function_MaxForDim) As String
    ''' <summary>
    ''' Six visibility flags indexed by ShowUIType.
    ''' </summary>
    Private m_PokazUI(5) As Boolean

    ''' <summary>
    ''' Valid indices are 0 to 28; any other index fails in the array access.
    ''' </summary>
    Public Property FunctionType(ByVal i As Integer) As FunctionTypes
        Get
            Return Me.m_FunctionType(i)
        End Get
        Set(ByVal Value As FunctionTypes)
            If Not Me.m_FunctionType(i) = Value Then
                m_FunctionType(i) = Value
                SetDirty()
            End If

        End Set
    End Property

    Public Property FunctionName(ByVal i As Integer) As String
        Get
            Return Me.m_FunctionName(i)
        End Get
        Set(ByVal Value As String)
            If Not m_FunctionName(i) = Value Then
                Me.m_FunctionName(i) = Value
                SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The values are indices into m_PokazUI. The XML export covers only the first four, while
    ''' serialization and Clone cover all six.
    ''' </summary>
    Public Enum ShowUIType
        ShowUI_Picture = 0
        ShowUI_Functions = 1
        ShowUI_Functions2 = 2
        ShowUI_TrackBar = 3
        ShowUI_Functions3 = 4
        ShowUI_Functions4 = 5
    End Enum

    ''' <summary>
    ''' The enum's numeric value is used directly as the array index.
    ''' </summary>
    Public Property ShowUI(ByVal rodzaj As ShowUIType) As Boolean
        Get
            Return Me.m_PokazUI(rodzaj)
        End Get
        Set(ByVal value As Boolean)
            If Me.m_PokazUI(rodzaj) <> value Then
                Me.m_PokazUI(rodzaj) = value
                SetDirty()
            End If
        End Set
    End Property

#End Region

#Region " REGION - Profil lokomotywy"

    ''' <summary>
    ''' Scale used by every cm/km conversion; Nothing means a divisor of 87.
    ''' </summary>
    Private m_Skala As Scale
    Private m_ProfilePresent As Boolean
    ''' <summary>Index of the last profile step: the profile arrays run 0 to MaxNumberOfColumns.</summary>
    Public Const MaxNumberOfColumns As Integer = 28
    ''' <summary>
    ''' Measured speed in cm/s per 28-scale step (0-28) and direction: column 0 is forward, column 1
    ''' is reverse.
    ''' </summary>
    Private m_Profile_Speed(28, 1) As Double
    ''' <summary>
    ''' Same layout as the speed table; -1 marks a step with no measured stopping distance.
    ''' </summary>
    Private m_Profile_DistanceToStop(28, 1) As Double

    ''' <summary>
    ''' A scale from another engine, or any scale on a train without an engine, is refused. Nothing
    ''' is always accepted and falls back to divisor 87.
    ''' </summary>
    <Browsable(False)> _
    Public Property Scale() As Scale
        Get
            Return Me.m_Skala
        End Get
        Set(ByVal value As Scale)
            If Not Me.m_Skala Is value Then

                If value IsNot Nothing Then
                    If m_Engine Is Nothing Then
                        Throw New ApplicationException(My.Resources.EngineLoc_SetScale_NoEngine)
                    End If

                    If value.Engine IsNot m_Engine Then
                        Throw New ApplicationException(My.Resources.EngineLoc_SetScale_WrongEngine)
                    End If
                End If

                Me.m_Skala = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gate for every profile-based calculation. Without it, km/h conversions are linear and
    ''' Dist_CalcCurrent does not count. LoadFromXML turns it on as soon as any profile value is
    ''' read.
    ''' </summary>
    Public Property ProfilePresent() As Boolean
        Get
            Return Me.m_ProfilePresent
        End Get
        Set(ByVal value As Boolean)
            If Me.m_ProfilePresent <> value Then
                Me.m_ProfilePresent = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Forward column of Profile_Speed (DoTylu = False).
    ''' </summary>
    Public Property Profile_SpeedForwardCmS(ByVal i As Integer) As Double
        Get
            Return Me.Profile_Speed(i, False)
        End Get
        Set(ByVal Value As Double)
            Me.Profile_Speed(i, False) = Value
        End Set
    End Property

    ''' <summary>
    ''' Reverse column of Profile_Speed (DoTylu = True).
    ''' </summary>
    Public Property Profile_SpeedBackwardCmS(ByVal i As Integer) As Double
        Get
            Return Me.Profile_Speed(i, True)
        End Get
        Set(ByVal value As Double)
            Me.Profile_Speed(i, True) = value
        End Set
    End Property

    ''' <summary>
    ''' DoTylu selects the reverse column. Checks run only when the value actually changes: negative
    ''' speeds are refused, and step 0 can never be changed through here, so it keeps its initial or
    ''' deserialized value.
    ''' </summary>
    Public Property Profile_Speed(ByVal i As Integer, ByVal DoTylu As Boolean) As Double
        Get
            Return Me.m_Profile_Speed(i, CInt(IIf(DoTylu, 1, 0)))
        End Get
        Set(ByVal Value As Double)
            If Me.m_Profile_Speed(i, CInt(IIf(DoTylu, 1, 0))) <> Value Then
                If Value < 0 Then
                    Throw New ApplicationException(My.Resources.EngineLoc_SetProfileSpeed_NoLessZero)
                ElseIf i = 0 Then
                    Throw New ArgumentOutOfRangeException("Parameter 'i' can't be equal to zero!")
                End If

                Me.m_Profile_Speed(i, CInt(IIf(DoTylu, 1, 0))) = Value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored values below 0 read back as Nothing.
    ''' </summary>
    Public Property Profile_DistanceToStop(ByVal i As Integer, ByVal DoTylu As Boolean) As Double?
        Get
            Dim wart As Double = Me.m_Profile_DistanceToStop(i, CInt(IIf(DoTylu, 1, 0)))

            If wart < 0 Then
                Return Nothing
            Else
                Return wart
            End If
        End Get
        Set(ByVal Value As Double?)
            ' Nothing is compared as -1, so clearing an already unknown value does nothing. A
            ' Nothing value also passes the negative test, because a comparison with Nothing is
            ' not True in VB.
            If Me.m_Profile_DistanceToStop(i, CInt(IIf(DoTylu, 1, 0))) <> Value.GetValueOrDefault(-1) Then
                If Value < 0 Then
                    Throw New ApplicationException(My.Resources.EngineLoc_SetProfileSpeed_NoLessZero)
                ElseIf i = 0 Then
                    Throw New ArgumentOutOfRangeException("Parameter 'i' can't be equal to zero!")
                End If

                If Value.HasValue Then
                    Me.m_Profile_DistanceToStop(i, CInt(IIf(DoTylu, 1, 0))) = Value.Value
                Else
                    Me.m_Profile_DistanceToStop(i, CInt(IIf(DoTylu, 1, 0))) = -1
                End If

                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as decoder CV 4, so it travels with the CV list. Dist_CalcCurrent uses it to time
    ''' each braking step.
    ''' </summary>
    Public Property Profile_DecelerationCV4() As Integer
        Get
            Return Me.CV(4)
        End Get
        Set(ByVal Value As Integer)
            Me.CV(4) = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as decoder CV 3; Dist_CalcCurrent uses it to time each accelerating step.
    ''' </summary>
    Public Property Profile_AccelerationCV3() As Integer
        Get
            Return Me.CV(3)
        End Get
        Set(ByVal Value As Integer)
            Me.CV(3) = Value
        End Set
    End Property

    ''' <summary>
    ''' Discards the profile: steps 1-28 go back to 0 cm/s in both directions, stop distances become
    ''' unknown, and CV3 and CV4 are reset to 4, the same values a new train gets. Slot 0 is left as
    ''' it is.
    ''' </summary>
    Public Sub Profile_Clear()
        Me.ProfilePresent = False

        For i As Integer = 1 To 28
            Me.Profile_Speed(i, True) = 0
            Me.Profile_Speed(i, False) = 0
        Next

        For i As Integer = 1 To 28
            Me.Profile_DistanceToStop(i, True) = Nothing
            Me.Profile_DistanceToStop(i, False) = Nothing
        Next

        Me.Profile_AccelerationCV3 = 4
        Me.Profile_DecelerationCV4 = 4
    End Sub

#End Region

#Region " REGION - Predkosc lokomotywy (ObjectType=Pociag)"

    ''' <summary>
    ''' Speed settings in real km/h, where 0 means not set. SpeedMaxForward and SpeedMaxBackward
    ''' then fall back to the step range, and ChangeSpeedAndDir uses SpeedMax as its 100 %
    ''' reference.
    ''' </summary>
    Private m_Speed_MaximumShuntingKmH As Integer
    Private m_Speed_MaximumKmH As Integer
    Private m_Speed_NormalKmH As Integer
    Private m_Speed_SlowKmH As Integer

    ''' <summary>
    ''' Negative values are refused before the change check, in this and the three setters below.
    ''' </summary>
    Public Property Speed_MaximumShuntingKmH() As Integer
        Get
            Return Me.m_Speed_MaximumShuntingKmH
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then
                Throw New ArgumentException(My.Resources.EngineLoc_SetMaxSpeed_NoLessZero)
            End If

            If Me.m_Speed_MaximumShuntingKmH <> Value Then
                Me.m_Speed_MaximumShuntingKmH = Value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public Property Speed_MaximumKmH() As Integer
        Get
            Return Me.m_Speed_MaximumKmH
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then
                Throw New ArgumentException(My.Resources.EngineLoc_SetMaxSpeed_NoLessZero)
            End If

            If Me.m_Speed_MaximumKmH <> Value Then
                Me.m_Speed_MaximumKmH = Value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public Property Speed_NormalKmH() As Integer
        Get
            Return Me.m_Speed_NormalKmH
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then
                Throw New ArgumentException(My.Resources.EngineLoc_SetNormSpeed_NoLessZero)
            End If

            If Me.m_Speed_NormalKmH <> Value Then
                Me.m_Speed_NormalKmH = Value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public Property Speed_SlowKmH() As Integer
        Get
            Return Me.m_Speed_SlowKmH
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then
                Throw New ArgumentException(My.Resources.EngineLoc_SetStopSpeed_NoLessZero)
            End If

            If Me.m_Speed_SlowKmH <> Value Then
                Me.m_Speed_SlowKmH = Value
                Me.SetDirty()
            End If
        End Set
    End Property

#End Region

#Region " REGION - Odległości czujników / pociągu"

    ''' <summary>
    ''' Two distances in cm: index 1 when OdPrzoduPociagu is True, index 0 otherwise.
    ''' </summary>
    Private m_DetectedPointDistanceCm(1) As Double
    Private m_Length As Double

    ''' <summary>
    ''' Index 1 of m_DetectedPointDistanceCm.
    ''' </summary>
    Public Property FirstDetectedPointFromBeginningCm() As Double
        Get
            Return Me.DetectedPointDistanceCm(True)
        End Get
        Set(ByVal Value As Double)
            Me.DetectedPointDistanceCm(True) = Value
        End Set
    End Property

    ''' <summary>
    ''' Index 0 of m_DetectedPointDistanceCm.
    ''' </summary>
    Public Property LastDetectedPointFromBeginningCm() As Double
        Get
            Return Me.DetectedPointDistanceCm(False)
        End Get
        Set(ByVal Value As Double)
            Me.DetectedPointDistanceCm(False) = Value
        End Set
    End Property

    ''' <summary>
    ''' Negative values are refused, and only a real change marks the engine dirty.
    ''' </summary>
    Public Property DetectedPointDistanceCm(ByVal OdPrzoduPociagu As Boolean) As Double
        Get
            Return Me.m_DetectedPointDistanceCm(CInt(IIf(OdPrzoduPociagu, 1, 0)))
        End Get
        Set(ByVal Value As Double)
            If Value < 0 Then
                Throw New ArgumentException(My.Resources.EngineLoc_SetGaugeDistance_NoLessZero)
            End If

            If Value <> Me.m_DetectedPointDistanceCm(CInt(IIf(OdPrzoduPociagu, 1, 0))) Then
                Me.m_DetectedPointDistanceCm(CInt(IIf(OdPrzoduPociagu, 1, 0))) = Value
                Me.SetDirty()
            End If
        End Set
    End Property

    Public Property Length() As Double
        Get
            Return Me.m_Length
        End Get
        Set(ByVal Value As Double)
            If Value < 0 Then
                Throw New ArgumentException(My.Resources.EngineLoc_TrainLen_NoLessZero)
            End If

            If Not Value = Me.m_Length Then
                Me.m_Length = Value
                Me.SetDirty()
            End If
        End Set
    End Property

#End Region

#Region " REGION - Typy CV"

    ''' <summary>
    ''' Holds CVItem objects. Accessors lock the Train itself, and new items enter the list through
    ''' CVItem.Lokomotywa.
    ''' </summary>
    Private m_CVs As ArrayList = New ArrayList()

    ''' <summary>
    ''' Returns a read-only wrapper over the live list, so it reflects later changes rather than a
    ''' copy.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property CVLista() As ArrayList
        Get
            SyncLock Me
                Return ArrayList.ReadOnly(Me.m_CVs)
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Reads return 0 for a CV that was never set. Writes accept 0-255. An existing item is updated
    ''' in place; otherwise a new CVItem is created and attached, which adds it to m_CVs. Lokomotywa
    ''' locks this Train again on the same thread, which Monitor allows.
    ''' </summary>
    Public Property CV(ByVal Numer As Integer) As Integer
        Get
            SyncLock Me
                For Each item As CVItem In Me.m_CVs
                    If item.Numer = Numer Then
                        Return item.Wartosc
                    End If
                Next
            End SyncLock

            ' Zwracana jest wartosc domyslna.
            Return 0
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Or Value > 255 Then Throw New ArgumentException("Value")

            SyncLock Me
                Dim ZnalezionoDotychczasowe As Boolean = False

                For Each item As CVItem In Me.m_CVs
                    If item.Numer = Numer Then
                        If item.Wartosc <> Value Then
                            item.Wartosc = CByte(Value)
                            Me.SetDirty()
                        End If
                        ZnalezionoDotychczasowe = True
                    End If
                Next

                If Not ZnalezionoDotychczasowe Then
                    ' Nie znaleziono, więc trzeba dodać
                    Dim nowy As New CVItem(Numer)
                    nowy.Wartosc = CByte(Value)
                    ' Attaching adds the item to m_CVs while the lock is already held.
                    nowy.Lokomotywa = Me
                    Me.SetDirty()
                End If
            End SyncLock

        End Set
    End Property

#End Region

#Region " REGION - Set CV dla dekodera"

    Private m_CVSet As CVSet

    ''' <summary>
    ''' CVSet dla tej lokomotywy.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Public Property CVSet() As CVSet
        Get
            Return Me.m_CVSet
        End Get
        Set(ByVal value As CVSet)
            ' A set from another engine is refused; Nothing clears the set.
            If value IsNot Me.m_CVSet Then
                If value IsNot Nothing AndAlso Not value.Engine Is Me.Engine Then
                    Throw New ApplicationException("CVSet from other Engine then this locomotion!")
                End If

                Me.m_CVSet = value
                Me.SetDirty()
            End If
        End Set
    End Property

#End Region

#Region " REGION - Zdarzenia"

    ''' <summary>
    ''' Owner list that every event list below is registered with. The constructors create or
    ''' restore these readonly fields, and AfterEngineLoad rewires them after loading.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly EventList As WFEventOwner_List
    <Browsable(False)> _
    Public ReadOnly Event_BeforeBlockEnter As WFEvent_List
    <Browsable(False)> _
    Public ReadOnly Event_OnBlockEnter As WFEvent_List
    <Browsable(False)> _
    Public ReadOnly Event_OnBlockPass As WFEvent_List
    <Browsable(False)> _
    Public ReadOnly Event_AfterStopOnBlock As WFEvent_List
    <Browsable(False)> _
    Public ReadOnly Event_BeforeStartOnBlock As WFEvent_List
    <Browsable(False)> _
    Public ReadOnly Event_AfterStartOnBlock As WFEvent_List
    <Browsable(False)> _
    Public ReadOnly Event_AfterDirectionChanged As WFEvent_List
    <Browsable(False)> _
    Public ReadOnly Event_AfterSpeedChanged As WFEvent_List
    ''' <summary>
    ''' One list per function 0-28. SendChanges_FireEvents runs a list when that function's state
    ''' has changed.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Event_AfterFunctionChanged(Function_MaxNumber) As WFEvent_List

#End Region

#Region " REGION - Związek z blokami"

    ''' <summary>
    ''' Nothing when the train is not in a block, which IsBindToBlock tests.
    ''' </summary>
    Friend m_CurrentBlock As Block

    Public ReadOnly Property CurrentBlock() As Block
        Get
            Return Me.m_CurrentBlock
        End Get
    End Property

    Public Function IsBindToBlock() As Boolean
        Return Not Me.m_CurrentBlock Is Nothing
    End Function

    <Browsable(False)> _
    Public Zabrana As Boolean = False

    Private m_ControledByUser As Boolean

    ''' <summary>
    ''' Runtime flag. The setter neither marks the engine dirty nor notifies, and the flag is not
    ''' persisted.
    ''' </summary>
    <Browsable(False)> _
    Public Property ControledByUser() As Boolean
        Get
            Return Me.m_ControledByUser
        End Get
        Set(ByVal value As Boolean)
            Me.m_ControledByUser = value
        End Set
    End Property
#End Region

#Region " REGION - Stan lokomotywy"

    ''' <summary>
    ''' Live state as last set by commands or read from the station. The _Prev copies are the
    ''' snapshot that SendChanges_FireEvents compares against. m_FunctionStatus_PrevOK stays False
    ''' until the first snapshot, so the first update fires no events.
    ''' </summary>
    Private m_FunctionStatus(Function_MaxForDim) As Boolean
    Private m_FunctionStatus_Prev(Function_MaxForDim) As Boolean
    Private m_FunctionStatus_PrevOK As Boolean
    Private m_Speed As Integer
    Private m_SpeedPrev As Integer
    Private m_ShuntingMode As Boolean
    Private m_DriveForward As Boolean = True
    Private m_DriveForwardPrev As Boolean = True
    Private m_EmergencyStop As Boolean = False

    ''' <summary>
    ''' Plain setters, here and for Speed, DriveForward and EmergencyStop. These live values do not
    ''' mark the engine dirty, are not persisted, and reach the station only through SendLocChanges.
    ''' </summary>
    Public Property FunctionStatus(ByVal i As Integer) As Boolean
        Get
            Return Me.m_FunctionStatus(i)
        End Get
        Set(ByVal value As Boolean)
            Me.m_FunctionStatus(i) = value
        End Set
    End Property

    Public Property Speed() As Integer
        Get
            Return Me.m_Speed
        End Get
        Set(ByVal value As Integer)
            Me.m_Speed = value
        End Set
    End Property

    ''' <summary>
    ''' Zwraca aktualna predkosc lokomotywy [km/h].
    ''' Nie sprawdza parametru PowerStatus2 (lub PowerStatus) dla pociągu.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Speed_Km() As Integer
        ' Maps the commanded speed to the 28 scale, reads the measured cm/s for the direction, and
        ' converts it to km/h. IIf yields 0 for forward, which CBool turns into DoTylu = False. A
        ' train whose profile table was never filled reads 0.
        Return CInt(Me.cms2kmh(Me.Profile_Speed(Me.PredkoscToPredkosc28(Me.Speed), CBool(IIf(Me.DriveForward, 0, 1)))))
    End Function

    ''' <summary>
    ''' Not persisted and does not mark the engine dirty. The train list is notified, and
    ''' SpeedMaxForward and SpeedMaxBackward depend on this flag.
    ''' </summary>
    Public Property ShuntingMode() As Boolean
        Get
            Return Me.m_ShuntingMode
        End Get
        Set(ByVal value As Boolean)
            If value <> Me.m_ShuntingMode Then
                Me.m_ShuntingMode = value
                OnItemChanged()
            End If
        End Set
    End Property

    Public Property DriveForward() As Boolean
        Get
            Return Me.m_DriveForward
        End Get
        Set(ByVal value As Boolean)
            Me.m_DriveForward = value
        End Set
    End Property

    Public Property EmergencyStop() As Boolean
        Get
            Return Me.m_EmergencyStop
        End Get
        Set(ByVal value As Boolean)
            Me.m_EmergencyStop = value
        End Set
    End Property

    Public Const Loconet_NOSLOT As Byte = 0

    Private m_Loconet_Slot As Byte = 0

    ''' <summary>
    ''' Runtime only: not persisted, and a change notifies the train list instead of marking the
    ''' engine dirty.
    ''' </summary>
    Public Property Loconet_Slot() As Byte
        Get
            Return Me.m_Loconet_Slot
        End Get
        Set(ByVal Value As Byte)
            If Me.m_Loconet_Slot <> Value Then
                Me.m_Loconet_Slot = Value
                Me.OnItemChanged()
            End If
        End Set
    End Property

    Friend SystemDCC_OK As Boolean
    Friend SystemDCC_Connected As Boolean

#End Region

#Region " REGION - Konstruktor i cykl zycia"

    ''' <summary>
    ''' Builds a train for an engine. CV3 and CV4 are created at 4 through the CV setter, functions
    ''' 0-4 become on/off, the UI flags get their defaults, and TrueThrottle gets its default curve.
    ''' All event lists are created on a fresh owner list. The first station that IsLocSupported is
    ''' attached, the first tab is chosen, and every stop distance is marked unknown. Engine must
    ''' not be Nothing, because Engine.Systemy and Engine.TrainTabs are read.
    ''' </summary>
    Public Sub New(ByVal Engine As DccEngine)
        Me.m_Engine = Engine

        Me.Profile_AccelerationCV3 = 4
        Me.Profile_DecelerationCV4 = 4

        Me.m_FunctionType(0) = FunctionTypes.OnOff
        Me.m_FunctionType(1) = FunctionTypes.OnOff
        Me.m_FunctionType(2) = FunctionTypes.OnOff
        Me.m_FunctionType(3) = FunctionTypes.OnOff
        Me.m_FunctionType(4) = FunctionTypes.OnOff

        Me.m_PokazUI(0) = True
        Me.m_PokazUI(1) = True
        Me.m_PokazUI(2) = False
        Me.m_PokazUI(3) = True
        Me.m_PokazUI(4) = False
        Me.m_PokazUI(5) = False

        Me.TrueThrottle_ResetToDefault()

        Me.EventList = New WFEventOwner_List(Me)
        Me.Event_BeforeStartOnBlock = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_BeforeStartOnBlock_Name)
        Me.Event_AfterStartOnBlock = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_AfterStartOnBlock_Name)
        Me.Event_BeforeBlockEnter = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_BeforeBlockEnter_Name)
        Me.Event_OnBlockEnter = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_OnBlockEnter_Name)
        Me.Event_AfterStopOnBlock = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_AfterStopOnBlock_Name)
        Me.Event_AfterSpeedChanged = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_AfterSpeedChanged_Name)
        Me.Event_AfterDirectionChanged = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_AfterDirectionChanged_Name)
        For i As Integer = 0 To 28
            Me.Event_AfterFunctionChanged(i) = New WFEvent_List(Me.m_Engine, Me.EventList, String.Format(My.Resources.EngineLoc_Event_AfterFunctionChange_Name, i))
        Next
        Me.Event_OnBlockPass = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_OnBlockPass_Name)

        ' The first station supporting locomotives becomes the default. The SystemDCC setter
        ' checks that it belongs to this engine.
        For Each sys As SystemBaza In Engine.Systemy
            If sys.IsLocSupported() Then
                Me.SystemDCC = sys
                Exit For
            End If
        Next

        If Engine.TrainTabs.Count > 0 Then
            Me.m_TrainTab = Engine.TrainTabs(0)
        End If

        ' -1 is the "unknown" marker that Profile_DistanceToStop turns into Nothing.
        For i As Integer = 0 To 28
            For k As Integer = 0 To 1
                Me.m_Profile_DistanceToStop(i, k) = -1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Runs after deserialization. It clears the owner list and re-registers every event list with
    ''' it and with this train's engine, so each list points at this train regardless of what the
    ''' formatter restored.
    ''' </summary>
    Friend Sub AfterEngineLoad()
        Me.EventList.Clear()
        Me.Event_BeforeStartOnBlock.OwnerList = Me.EventList
        Me.Event_AfterStartOnBlock.OwnerList = Me.EventList
        Me.Event_BeforeBlockEnter.OwnerList = Me.EventList
        Me.Event_OnBlockEnter.OwnerList = Me.EventList
        Me.Event_OnBlockPass.OwnerList = Me.EventList
        Me.Event_AfterStopOnBlock.OwnerList = Me.EventList
        Me.Event_AfterSpeedChanged.OwnerList = Me.EventList
        Me.Event_AfterDirectionChanged.OwnerList = Me.EventList
        For i As Integer = 0 To 28
            Me.Event_AfterFunctionChanged(i).OwnerList = Me.EventList
        Next
        Me.EventList.Owner = Me

        Me.Event_BeforeStartOnBlock.Engine = Me.Engine
        Me.Event_AfterStartOnBlock.Engine = Me.Engine
        Me.Event_BeforeBlockEnter.Engine = Me.Engine
        Me.Event_OnBlockEnter.Engine = Me.Engine
        Me.Event_OnBlockPass.Engine = Me.Engine
        Me.Event_AfterStopOnBlock.Engine = Me.Engine
        Me.Event_AfterSpeedChanged.Engine = Me.Engine
        Me.Event_AfterDirectionChanged.Engine = Me.Engine
        For i As Integer = 0 To 28
            Me.Event_AfterFunctionChanged(i).Engine = Me.Engine
        Next
    End Sub

    ''' <summary>
    ''' Restarts the TrueThrottle timer for a train saved with TrueThrottle on; the timer itself is
    ''' not persisted.
    ''' </summary>
    Public Sub OnInit()
        If Me.TrueThrottle_IsOn Then
            Me.TT_Start()
        End If
    End Sub

    ''' <summary>
    ''' Stops the TrueThrottle timer before the owner list is closed.
    ''' </summary>
    Public Sub BeforeShutdown()
        Me.TT_Clear()
        Me.EventList.Close()
    End Sub

    ''' <summary>
    ''' Does the same as BeforeShutdown, then removes the train from every group by removing index 0
    ''' until the list is empty.
    ''' </summary>
    Public Sub BeforeDelete()
        Me.TT_Clear()
        Me.EventList.Close()

        While Me.TrainGroups.Count > 0
            Me.TrainGroups.RemoveAt(0)
        End While
    End Sub

#End Region

#Region " REGION - Serializacja"

    ''' <summary>
    ''' Restores a train from any stored format version up to AKT_WERSJA. Each block reads only the
    ''' keys that version wrote and otherwise falls back to the defaults the normal constructor
    ''' would set. Field initializers still run first, so fields with no block here keep those
    ''' values. The keys must stay in step with GetObjectData.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim wersja As Integer = info.GetInt32("Wersja")
        Dim przyspieszanie As Integer = 4
        Dim zwalnianie As Integer = 4

        Me.m_Address = info.GetInt32("Adres")
        Me.m_System = CType(info.GetValue("System", GetType(SystemBaza)), SystemBaza)
        Me.m_Name = info.GetString("Nazwa")
        Me.m_Picture = CType(info.GetValue("Zdjecie", GetType(Image)), Image)
        Me.m_Zdjecie_Tryb = info.GetInt32("ZdjecieTryb")
        Me.m_SpeedType = CType(info.GetInt32("PredkoscMax"), SpeedStepsTypes)
        ' Arrays from older versions may be shorter; ReDim Preserve widens them to 29 entries and
        ' leaves the new slots at their defaults.
        Me.m_FunctionType = CType(info.GetValue("FunkcjeRodzaj", GetType(FunctionTypes())), FunctionTypes())
        ReDim Preserve Me.m_FunctionType(Function_MaxForDim)
        Me.m_FunctionName = CType(info.GetValue("FunkcjeNazwy", GetType(String())), String())
        ReDim Preserve Me.m_FunctionName(Function_MaxForDim)
        ' Engine is restored before anything that needs it, such as DefaultScale for old versions
        ' and the fallback event lists.
        Me.m_Engine = CType(info.GetValue("Engine", GetType(DccEngine)), DccEngine)

        If wersja < 2 Then
            Me.m_Hidden = False
        Else
            Me.m_Hidden = info.GetBoolean("Ukryta")
        End If

        ' Versions before 3 had no scale and take the engine's default.
        If wersja < 3 Then
            Me.m_Skala = Me.m_Engine.DefaultScale
        Else
            Me.m_Skala = CType(info.GetValue("Skala", GetType(Scale)), Scale)
        End If

        ' From version 4 both profile columns are stored, including slot 0.
        If wersja >= 4 Then
            Me.m_ProfilePresent = info.GetBoolean("JestProfil")
            For i As Integer = 0 To 28
                Me.m_Profile_Speed(i, 0) = info.GetDouble("ProfilSzybkosc" & i)
            Next
            For i As Integer = 0 To 28
                Me.m_Profile_Speed(i, 1) = info.GetDouble("ProfilSzybkosc" & i & "B")
            Next
        End If

        ' Versions 4-6 stored acceleration and deceleration under their own keys; they are moved
        ' into CV3 and CV4 below.
        If wersja >= 4 And wersja < 7 Then
            przyspieszanie = info.GetInt32("Profil_SzybkoscPrzyspieszania")
            zwalnianie = info.GetInt32("Profil_SzybkoscZwalniania")
        End If

        If wersja >= 5 Then
            Me.m_Speed_NormalKmH = info.GetInt32("Predkosc_Normalna")
            Me.m_Speed_SlowKmH = info.GetInt32("Predkosc_Stop")
        End If

        If wersja >= 6 Then
            Me.m_DetectedPointDistanceCm(0) = info.GetDouble("OdlegloscCzujnika0")
            Me.m_DetectedPointDistanceCm(1) = info.GetDouble("OdlegloscCzujnika1")
            Me.m_Length = info.GetDouble("DlugoscPociagu")
        End If

        ' From version 7 the CV list is restored whole. Older data recreates CV3 and CV4 from the
        ' values above, or from 4 when those keys are absent.
        If wersja < 7 Then
            Me.Profile_AccelerationCV3 = przyspieszanie
            Me.Profile_DecelerationCV4 = zwalnianie
        Else
            Me.m_CVs = CType(info.GetValue("CVs", GetType(ArrayList)), ArrayList)
        End If

        If wersja >= 8 Then
            Me.m_Speed_MaximumKmH = info.GetInt32("Predkosc_Maksymalna")
        End If

        ' Versions before 9 get the same UI defaults as a new train.
        If wersja >= 9 Then
            Me.m_PokazUI(0) = CBool(info.GetUInt32("PokazUI0"))
            Me.m_PokazUI(1) = CBool(info.GetUInt32("PokazUI1"))
            Me.m_PokazUI(2) = CBool(info.GetUInt32("PokazUI2"))
            Me.m_PokazUI(3) = CBool(info.GetUInt32("PokazUI3"))
        Else
            Me.m_PokazUI(0) = True
            Me.m_PokazUI(1) = True
            Me.m_PokazUI(2) = False
            Me.m_PokazUI(3) = True
        End If

        If wersja >= 10 Then
            Me.m_CVSet = CType(info.GetValue("CVSet", GetType(CVSet)), CVSet)
        End If

        ' From version 11 the event lists are restored. A missing list is recreated, and a
        ' restored one gets its name refreshed from the resources.
        If wersja >= 11 Then
            Me.EventList = CType(info.GetValue("EventList", GetType(WFEventOwner_List)), WFEventOwner_List)
            If Me.EventList Is Nothing Then
                Me.EventList = New WFEventOwner_List(Me)
            End If

            Me.Event_BeforeStartOnBlock = CType(info.GetValue("Event_BeforeStartOnBlock", GetType(WFEvent_List)), WFEvent_List)
            If Me.Event_BeforeStartOnBlock Is Nothing Then
                Me.Event_BeforeStartOnBlock = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_BeforeStartOnBlock_Name)
            Else
                Me.Event_BeforeStartOnBlock.EventTypeName = My.Resources.EngineLoc_Event_BeforeStartOnBlock_Name
            End If

            Me.Event_AfterStartOnBlock = CType(info.GetValue("Event_AfterStartOnBlock", GetType(WFEvent_List)), WFEvent_List)
            If Me.Event_AfterStartOnBlock Is Nothing Then
                Me.Event_AfterStartOnBlock = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_AfterStartOnBlock_Name)
            Else
                Me.Event_AfterStartOnBlock.EventTypeName = My.Resources.EngineLoc_Event_AfterStartOnBlock_Name
            End If

            Me.Event_OnBlockEnter = CType(info.GetValue("Event_OnBlockEnter", GetType(WFEvent_List)), WFEvent_List)
            If Me.Event_OnBlockEnter Is Nothing Then
                Me.Event_OnBlockEnter = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_OnBlockEnter_Name)
            Else
                Me.Event_OnBlockEnter.EventTypeName = My.Resources.EngineLoc_Event_OnBlockEnter_Name
            End If

            Me.Event_AfterStopOnBlock = CType(info.GetValue("Event_AfterStopOnBlock", GetType(WFEvent_List)), WFEvent_List)
            If Me.Event_AfterStopOnBlock Is Nothing Then
                Me.Event_AfterStopOnBlock = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_AfterStopOnBlock_Name)
            Else
                Me.Event_AfterStopOnBlock.EventTypeName = My.Resources.EngineLoc_Event_AfterStopOnBlock_Name
            End If
        Else
            Me.EventList = New WFEventOwner_List(Me)
            Me.Event_BeforeStartOnBlock = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_BeforeStartOnBlock_Name)
            Me.Event_AfterStartOnBlock = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_AfterStartOnBlock_Name)
            Me.Event_OnBlockEnter = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_OnBlockEnter_Name)
            Me.Event_AfterStopOnBlock = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_AfterStopOnBlock_Name)
        End If

        If wersja >= 12 Then
            Me.Event_AfterSpeedChanged = CType(info.GetValue("Event_AfterSpeedChanged", GetType(WFEvent_List)), WFEvent_List)
            If Me.Event_AfterSpeedChanged Is Nothing Then
                Me.Event_AfterSpeedChanged = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_AfterSpeedChanged_Name)
            Else
                Me.Event_AfterSpeedChanged.EventTypeName = My.Resources.EngineLoc_Event_AfterSpeedChanged_Name
            End If

            Me.Event_AfterDirectionChanged = CType(info.GetValue("Event_AfterDirectionChanged", GetType(WFEvent_List)), WFEvent_List)
            If Me.Event_AfterDirectionChanged Is Nothing Then
                Me.Event_AfterDirectionChanged = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_AfterDirectionChanged_Name)
            Else
                Me.Event_AfterDirectionChanged.EventTypeName = My.Resources.EngineLoc_Event_AfterDirectionChanged_Name
            End If

            ' Version 12 stored the function event lists 0-16; lists 17-28 arrived with version 23
            ' and are handled below.
            For i As Integer = 0 To 16
                Me.Event_AfterFunctionChanged(i) = CType(info.GetValue("Event_AfterFunctionChanged" & i, GetType(WFEvent_List)), WFEvent_List)
                If Me.Event_AfterFunctionChanged(i) Is Nothing Then
                    Me.Event_AfterFunctionChanged(i) = New WFEvent_List(Me.m_Engine, Me.EventList, String.Format(My.Resources.EngineLoc_Event_AfterFunctionChange_Name, i))
                Else
                    Me.Event_AfterFunctionChanged(i).EventTypeName = String.Format(My.Resources.EngineLoc_Event_AfterFunctionChange_Name, i)
                End If
            Next
        Else
            Me.Event_AfterSpeedChanged = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_AfterSpeedChanged_Name)
            Me.Event_AfterDirectionChanged = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_AfterDirectionChanged_Name)
            For i As Integer = 0 To 16
                Me.Event_AfterFunctionChanged(i) = New WFEvent_List(Me.m_Engine, Me.EventList, String.Format(My.Resources.EngineLoc_Event_AfterFunctionChange_Name, i))
            Next
        End If

        ' Distance counters exist from version 13, the second counter from 14, and the reserves
        ' from 15.
        If wersja >= 13 Then
            Me.m_DistanceCm = info.GetDecimal("DistanceCm")
            Me.m_DistanceEnable = info.GetBoolean("DistanceEnable")
            Me.m_DistanceShow = info.GetBoolean("DistanceShow")
        End If

        If wersja >= 14 Then
            Me.m_Distance2Cm = info.GetDecimal("Distance2Cm")
            Me.m_Distance2Enable = info.GetBoolean("Distance2Enable")
            Me.m_Distance2Show = info.GetBoolean("Distance2Show")
        End If

        If wersja >= 15 Then
            Me.m_CoalShow = info.GetBoolean("CoalShow")
            Me.m_CoalConsumptionPer100km = info.GetDouble("CoalConsumptionPer100km")
            Me.m_CoalStartCapacity = info.GetDouble("CoalStartCapacity")
            Me.m_CoalStartDistance = CDec(info.GetDouble("CoalStartDistance"))
            Me.m_WaterShow = info.GetBoolean("WaterShow")
            Me.m_WaterConsumptionPer100km = info.GetDouble("WaterConsumptionPer100km")
            Me.m_WaterStartCapacity = info.GetDouble("WaterStartCapacity")
            Me.m_WaterStartDistance = CDec(info.GetDouble("WaterStartDistance"))
            Me.m_OilShow = info.GetBoolean("OilShow")
            Me.m_OilConsumptionPer100km = info.GetDouble("OilConsumptionPer100km")
            Me.m_OilStartCapacity = info.GetDouble("OilStartCapacity")
            Me.m_OilStartDistance = CDec(info.GetDouble("OilStartDistance"))
        End If

        If wersja >= 16 Then
            Me.m_TrainTab = CType(info.GetValue("TrainTab", GetType(Train_Tab)), Train_Tab)
        End If

        If wersja >= 17 Then
            Me.m_Speed_MaximumShuntingKmH = info.GetInt32("Speed_MaximumShuntingKmH")
        End If

        ' TrueThrottle tables hold eight entries each, positions 0-7; older versions get the
        ' default curve.
        If wersja >= 18 Then
            For i As Integer = 0 To 7
                Me.m_TT_DescSec(i) = info.GetInt32("TT_DescSec" & i)
            Next
            For i As Integer = 0 To 7
                Me.m_TT_AccSec(i) = info.GetInt32("TT_AccSec" & i)
            Next
            For i As Integer = 0 To 7
                Me.m_TT_AccMaxSpeedPercent(i) = info.GetDouble("TT_AccMaxSpeedPercent" & i)
            Next
            Me.m_TT_IsOn = info.GetBoolean("TT_IsOn")
        Else
            Me.TrueThrottle_ResetToDefault()
        End If

        If wersja >= 19 Then
            Me.m_TrainGroups = CType(info.GetValue("TrainGroups", GetType(Train_Groups)), Train_Groups)
        End If

        ' The Id key exists only when its HasValue flag was True.
        If wersja >= 20 AndAlso info.GetBoolean("SystemDCC_Address-HasValue") Then
            Me.m_SystemDCC_Id = info.GetInt32("SystemDCC_Address")
        End If

        If wersja >= 21 Then
            Me.Event_OnBlockPass = CType(info.GetValue("Event_OnBlockPass", GetType(WFEvent_List)), WFEvent_List)
            If Me.Event_OnBlockPass Is Nothing Then
                Me.Event_OnBlockPass = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_OnBlockPass_Name)
            Else
                Me.Event_OnBlockPass.EventTypeName = My.Resources.EngineLoc_Event_OnBlockPass_Name
            End If
        Else
            Me.Event_OnBlockPass = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_OnBlockPass_Name)
        End If

        If wersja >= 22 Then
            Me.m_NotForBlock = info.GetBoolean("NotForBlock")
        End If

        If wersja >= 23 Then
            Me.m_PokazUI(4) = CBool(info.GetUInt32("PokazUI4"))
        Else
            Me.m_PokazUI(4) = False
        End If

        ' Function event lists 17-28, added with version 23.
        If wersja >= 23 Then
            For i As Integer = 17 To 28
                Me.Event_AfterFunctionChanged(i) = CType(info.GetValue("Event_AfterFunctionChanged" & i, GetType(WFEvent_List)), WFEvent_List)
                If Me.Event_AfterFunctionChanged(i) Is Nothing Then
                    Me.Event_AfterFunctionChanged(i) = New WFEvent_List(Me.m_Engine, Me.EventList, String.Format(My.Resources.EngineLoc_Event_AfterFunctionChange_Name, i))
                Else
                    Me.Event_AfterFunctionChanged(i).EventTypeName = String.Format(My.Resources.EngineLoc_Event_AfterFunctionChange_Name, i)
                End If
            Next
        Else
            For i As Integer = 17 To 28
                Me.Event_AfterFunctionChanged(i) = New WFEvent_List(Me.m_Engine, Me.EventList, String.Format(My.Resources.EngineLoc_Event_AfterFunctionChange_Name, i))
            Next
        End If

        If wersja >= 24 Then
            For i As Integer = 0 To 28
                Me.m_Profile_DistanceToStop(i, 0) = info.GetDouble("Profile_DistanceToStop" & i)
            Next
            For i As Integer = 0 To 28
                Me.m_Profile_DistanceToStop(i, 1) = info.GetDouble("Profile_DistanceToStop" & i & "B")
            Next
        Else
            For i As Integer = 0 To 28
                For k As Integer = 0 To 1
                    Me.m_Profile_DistanceToStop(i, k) = -1
                Next
            Next
        End If

        If wersja >= 25 Then
            Me.Event_BeforeBlockEnter = CType(info.GetValue("Event_BeforeBlockEnter", GetType(WFEvent_List)), WFEvent_List)
            If Me.Event_BeforeBlockEnter Is Nothing Then
                Me.Event_BeforeBlockEnter = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_BeforeBlockEnter_Name)
            Else
                Me.Event_BeforeBlockEnter.EventTypeName = My.Resources.EngineLoc_Event_BeforeBlockEnter_Name
            End If
        Else
            Me.Event_BeforeBlockEnter = New WFEvent_List(Me.m_Engine, Me.EventList, My.Resources.EngineLoc_Event_BeforeBlockEnter_Name)
        End If

        If wersja >= 26 Then
            Me.m_PokazUI(5) = CBool(info.GetUInt32("PokazUI5"))
        Else
            Me.m_PokazUI(5) = False
        End If

        ' Versions 27 and 28 assign through the property setters, which mark the engine dirty
        ' whenever a value differs from the field initializer.
        If wersja >= 27 Then
            Me.CoalAltName = info.GetString("CoalAltName")
            Me.CoalAltPrefix = info.GetString("CoalAltPrefix")
            Me.WaterAltName = info.GetString("WaterAltName")
            Me.WaterAltPrefix = info.GetString("WaterAltPrefix")
            Me.OilAltName = info.GetString("OilAltName")
            Me.OilAltPrefix = info.GetString("OilAltPrefix")
        Else
            Me.CoalAltPrefix = "C:"
            Me.WaterAltPrefix = "W:"
            Me.OilAltPrefix = "O:"
        End If

        If wersja >= 28 Then
            ' Colours are stored as ARGB integers.
            Me.CoalColor = Color.FromArgb(info.GetInt32("CoalColor"))
            Me.WaterColor = Color.FromArgb(info.GetInt32("WaterColor"))
            Me.OilColor = Color.FromArgb(info.GetInt32("OilColor"))
        Else
            Me.CoalColor = Color.Silver
            Me.WaterColor = Color.Cyan
            Me.OilColor = Color.FromArgb(0, 192, 0)
        End If
    End Sub

    ''' <summary>
    ''' Writes every persisted field in the newest layout and stamps AKT_WERSJA last. The keys must
    ''' match what the deserializing constructor reads.
    ''' </summary>
    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("Adres", Me.m_Address)
        info.AddValue("System", Me.m_System, GetType(SystemBaza))
        info.AddValue("Nazwa", Me.m_Name)
        info.AddValue("Zdjecie", Me.m_Picture, GetType(Image))
        info.AddValue("ZdjecieTryb", Me.m_Zdjecie_Tryb)
        info.AddValue("PredkoscMax", CInt(Me.m_SpeedType))
        info.AddValue("FunkcjeRodzaj", Me.m_FunctionType, GetType(FunctionTypes()))
        info.AddValue("FunkcjeNazwy", Me.m_FunctionName, GetType(String()))
        info.AddValue("Engine", Me.m_Engine, GetType(DccEngine))
        info.AddValue("Ukryta", Me.m_Hidden)
        info.AddValue("Skala", Me.m_Skala, GetType(Scale))

        info.AddValue("JestProfil", Me.m_ProfilePresent)
        For i As Integer = 0 To 28
            info.AddValue("ProfilSzybkosc" & i, Me.m_Profile_Speed(i, 0))
        Next
        For i As Integer = 0 To 28
            info.AddValue("ProfilSzybkosc" & i & "B", Me.m_Profile_Speed(i, 1))
        Next

        info.AddValue("Predkosc_Normalna", Me.m_Speed_NormalKmH)
        info.AddValue("Predkosc_Stop", Me.m_Speed_SlowKmH)
        info.AddValue("OdlegloscCzujnika0", Me.m_DetectedPointDistanceCm(0))
        info.AddValue("OdlegloscCzujnika1", Me.m_DetectedPointDistanceCm(1))
        info.AddValue("DlugoscPociagu", Me.m_Length)
        ' CVs travel as the ArrayList of CVItem; each item serializes its owner reference through
        ' the same object graph.
        info.AddValue("CVs", Me.m_CVs, GetType(ArrayList))
        info.AddValue("Predkosc_Maksymalna", Me.m_Speed_MaximumKmH)
        info.AddValue("PokazUI0", Me.m_PokazUI(0))
        info.AddValue("PokazUI1", Me.m_PokazUI(1))
        info.AddValue("PokazUI2", Me.m_PokazUI(2))
        info.AddValue("PokazUI3", Me.m_PokazUI(3))
        info.AddValue("CVSet", Me.m_CVSet, GetType(CVSet))

        info.AddValue("EventList", Me.EventList, GetType(WFEventOwner_List))
        info.AddValue("Event_OnBlockEnter", Me.Event_OnBlockEnter, GetType(WFEvent_List))
        info.AddValue("Event_AfterStopOnBlock", Me.Event_AfterStopOnBlock, GetType(WFEvent_List))
        info.AddValue("Event_BeforeStartOnBlock", Me.Event_BeforeStartOnBlock, GetType(WFEvent_List))
        info.AddValue("Event_AfterStartOnBlock", Me.Event_AfterStartOnBlock, GetType(WFEvent_List))
        info.AddValue("Event_AfterSpeedChanged", Me.Event_AfterSpeedChanged, GetType(WFEvent_List))
        info.AddValue("Event_AfterDirectionChanged", Me.Event_AfterDirectionChanged, GetType(WFEvent_List))
        For i As Integer = 0 To 28
            info.AddValue("Event_AfterFunctionChanged" & i, Me.Event_AfterFunctionChanged(i), GetType(WFEvent_List))
        Next

        info.AddValue("DistanceCm", Me.m_DistanceCm)
        info.AddValue("DistanceEnable", Me.m_DistanceEnable)
        info.AddValue("DistanceShow", Me.m_DistanceShow)
        info.AddValue("Distance2Cm", Me.m_Distance2Cm)
        info.AddValue("Distance2Enable", Me.m_Distance2Enable)
        info.AddValue("Distance2Show", Me.m_Distance2Show)

        info.AddValue("CoalShow", Me.m_CoalShow)
        info.AddValue("CoalConsumptionPer100km", Me.m_CoalConsumptionPer100km)
        info.AddValue("CoalStartCapacity", Me.m_CoalStartCapacity)
        info.AddValue("CoalStartDistance", Me.m_CoalStartDistance)
        info.AddValue("WaterShow", Me.m_WaterShow)
        info.AddValue("WaterConsumptionPer100km", Me.m_WaterConsumptionPer100km)
        info.AddValue("WaterStartCapacity", Me.m_WaterStartCapacity)
        info.AddValue("WaterStartDistance", Me.m_WaterStartDistance)
        info.AddValue("OilShow", Me.m_OilShow)
        info.AddValue("OilConsumptionPer100km", Me.m_OilConsumptionPer100km)
        info.AddValue("OilStartCapacity", Me.m_OilStartCapacity)
        info.AddValue("OilStartDistance", Me.m_OilStartDistance)

        info.AddValue("TrainTab", Me.m_TrainTab)
        info.AddValue("Speed_MaximumShuntingKmH", Me.m_Speed_MaximumShuntingKmH)

        info.AddValue("TT_DescSize", Me.TT_DESCMAX)
        info.AddValue("TT_AscSize", Me.TT_ASCMAX)
        For i As Integer = 0 To 7
            info.AddValue("TT_DescSec" & i, Me.m_TT_DescSec(i))
        Next
        For i As Integer = 0 To 7
            info.AddValue("TT_AccSec" & i, Me.m_TT_AccSec(i))
        Next
        For i As Integer = 0 To 7
            info.AddValue("TT_AccMaxSpeedPercent" & i, Me.m_TT_AccMaxSpeedPercent(i))
        Next
        info.AddValue("TT_IsOn", Me.m_TT_IsOn)

        info.AddValue("TrainGroups", Me.m_TrainGroups)

        ' The nullable Id is split into a HasValue flag and, only when it is set, the value
        ' itself.
        info.AddValue("SystemDCC_Address-HasValue", Me.m_SystemDCC_Id.HasValue)
        If Me.m_SystemDCC_Id.HasValue Then
            info.AddValue("SystemDCC_Address", Me.m_SystemDCC_Id)
        End If

        info.AddValue("Event_OnBlockPass", Me.Event_OnBlockPass, GetType(WFEvent_List))
        info.AddValue("NotForBlock", Me.NotForBlock)
        info.AddValue("PokazUI4", Me.m_PokazUI(4))

        For i As Integer = 0 To 28
            info.AddValue("Profile_DistanceToStop" & i, Me.m_Profile_DistanceToStop(i, 0))
        Next
        For i As Integer = 0 To 28
            info.AddValue("Profile_DistanceToStop" & i & "B", Me.m_Profile_DistanceToStop(i, 1))
        Next

        info.AddValue("Event_BeforeBlockEnter", Me.Event_BeforeBlockEnter, GetType(WFEvent_List))
        info.AddValue("PokazUI5", Me.m_PokazUI(5))

        info.AddValue("CoalAltName", Me.CoalAltName)
        info.AddValue("CoalAltPrefix", Me.CoalAltPrefix)
        info.AddValue("WaterAltName", Me.WaterAltName)
        info.AddValue("WaterAltPrefix", Me.WaterAltPrefix)
        info.AddValue("OilAltName", Me.OilAltName)
        info.AddValue("OilAltPrefix", Me.OilAltPrefix)
        info.AddValue("CoalColor", Me.CoalColor.ToArgb())
        info.AddValue("WaterColor", Me.WaterColor.ToArgb())
        info.AddValue("OilColor", Me.OilColor.ToArgb())

        info.AddValue("Wersja", AKT_WERSJA)
    End Sub

    ''' <summary>
    ''' Copies settings into a new train built by the normal constructor. Fields not assigned here,
    ''' such as event lists, TrueThrottle settings, groups and runtime state, keep the values the
    ''' constructor gave the copy. Arrays and the picture are cloned, while station, scale, tab and
    ''' CVSet are shared references. The CV list is read under the same lock the CV accessors use.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        SyncLock Me
            Dim kopia As New Train(Me.Engine)

            kopia.m_Address = Me.m_Address
            kopia.m_System = Me.m_System
            kopia.m_Name = Me.m_Name
            If Me.m_Picture IsNot Nothing Then
                kopia.m_Picture = CType(Me.m_Picture.Clone(), Image)
            End If
            kopia.m_Zdjecie_Tryb = Me.m_Zdjecie_Tryb
            kopia.m_SpeedType = Me.m_SpeedType
            kopia.m_FunctionType = CType(Me.m_FunctionType.Clone(), FunctionTypes())
            kopia.m_FunctionName = CType(Me.m_FunctionName.Clone(), String())
            kopia.m_Hidden = Me.m_Hidden
            kopia.m_Skala = Me.m_Skala
            kopia.m_ProfilePresent = Me.m_ProfilePresent
            kopia.m_Profile_Speed = CType(Me.m_Profile_Speed.Clone(), Double(,))
            kopia.m_Speed_NormalKmH = Me.m_Speed_NormalKmH
            kopia.m_Speed_SlowKmH = Me.m_Speed_SlowKmH
            kopia.m_DetectedPointDistanceCm = CType(Me.m_DetectedPointDistanceCm.Clone(), Double())
            kopia.m_Length = Me.m_Length
            ' CVs are recreated and attached to the copy, replacing the CV3 and CV4 items its
            ' constructor had created.
            kopia.m_CVs = New ArrayList()
            For Each item As CVItem In Me.m_CVs
                Dim nowyCV As New CVItem(item.Numer)
                nowyCV.Wartosc = item.Wartosc
                nowyCV.Lokomotywa = kopia
            Next
            kopia.m_Speed_MaximumKmH = Me.m_Speed_MaximumKmH
            kopia.m_PokazUI = CType(Me.m_PokazUI.Clone(), Boolean())
            kopia.m_CVSet = Me.m_CVSet
            kopia.m_DistanceCm = Me.m_DistanceCm
            kopia.m_DistanceEnable = Me.m_DistanceEnable
            kopia.m_DistanceShow = Me.m_DistanceShow
            kopia.m_Distance2Cm = Me.m_Distance2Cm
            kopia.m_Distance2Enable = Me.m_Distance2Enable
            kopia.m_Distance2Show = Me.m_Distance2Show
            kopia.m_CoalShow = Me.m_CoalShow
            kopia.m_CoalConsumptionPer100km = Me.m_CoalConsumptionPer100km
            kopia.m_CoalStartCapacity = Me.m_CoalStartCapacity
            kopia.m_CoalStartDistance = Me.m_CoalStartDistance
            kopia.m_WaterShow = Me.m_WaterShow
            kopia.m_WaterConsumptionPer100km = Me.m_WaterConsumptionPer100km
            kopia.m_WaterStartCapacity = Me.m_WaterStartCapacity
            kopia.m_WaterStartDistance = Me.m_WaterStartDistance
            kopia.m_OilShow = Me.m_OilShow
            kopia.m_OilConsumptionPer100km = Me.m_OilConsumptionPer100km
            kopia.m_OilStartCapacity = Me.m_OilStartCapacity
            kopia.m_OilStartDistance = Me.m_OilStartDistance
            kopia.m_TrainTab = Me.m_TrainTab
            kopia.m_Speed_MaximumShuntingKmH = Me.m_Speed_MaximumShuntingKmH
            kopia.m_NotForBlock = Me.m_NotForBlock
            kopia.m_Profile_DistanceToStop = CType(Me.m_Profile_DistanceToStop.Clone(), Double(,))
            kopia.m_CoalAltName = Me.CoalAltName
            kopia.m_CoalAltPrefix = Me.CoalAltPrefix
            kopia.m_WaterAltName = Me.WaterAltName
            kopia.m_WaterAltPrefix = Me.WaterAltPrefix
            kopia.m_OilAltName = Me.OilAltName
            kopia.m_OilAltPrefix = Me.OilAltPrefix
            kopia.m_CoalColor = Me.CoalColor
            kopia.m_WaterColor = Me.WaterColor
            kopia.m_OilColor = Me.OilColor

            Return kopia
        End SyncLock
    End Function

#End Region

#Region " REGION - XML"

    ''' <summary>
    ''' Writes one Engine element: attributes for identity, plus child elements for the picture,
    ''' speeds, scale, dimensions, configured functions, CVs, profile, UI flags, both counters and
    ''' the three reserves. LoadFromXML reads the same names back. m_TrainTab must be set, because
    ''' its Name is written.
    ''' </summary>
    Public Sub SaveToXML(ByVal x As XmlWriter)
        x.WriteStartElement("Engine")
        x.WriteAttributeString("Name", Me.m_Name)
        x.WriteAttributeString("Address", CStr(Me.m_Address))
        x.WriteAttributeString("Steps", CStr(Kroki2PredkoscMax(Me.m_SpeedType)))
        x.WriteAttributeString("InternalVersion", CStr(AKT_WERSJA))
        x.WriteAttributeString("TrainTab", Me.m_TrainTab.Name)
        If Me.m_NotForBlock Then
            x.WriteAttributeString("NotForBlock", "1")
        End If

        If Me.m_Picture IsNot Nothing Then
            x.WriteStartElement("Picture")
            x.WriteAttributeString("DisplayMode", CStr(Me.m_Zdjecie_Tryb))

            ' RawFormat is matched against the known formats, so an unknown format is refused
            ' before any image bytes are written. The matched name goes into the RowFormat
            ' attribute.
            Dim fmt As ImageFormat = Me.m_Picture.RawFormat
            If fmt.Equals(ImageFormat.Bmp) Then
                fmt = ImageFormat.Bmp
            ElseIf fmt.Equals(ImageFormat.Emf) Then
                fmt = ImageFormat.Emf
            ElseIf fmt.Equals(ImageFormat.Exif) Then
                fmt = ImageFormat.Exif
            ElseIf fmt.Equals(ImageFormat.Gif) Then
                fmt = ImageFormat.Gif
            ElseIf fmt.Equals(ImageFormat.Icon) Then
                fmt = ImageFormat.Icon
            ElseIf fmt.Equals(ImageFormat.Jpeg) Then
                fmt = ImageFormat.Jpeg
            ElseIf fmt.Equals(ImageFormat.MemoryBmp) Then
                fmt = ImageFormat.MemoryBmp
            ElseIf fmt.Equals(ImageFormat.Png) Then
                fmt = ImageFormat.Png
            ElseIf fmt.Equals(ImageFormat.Tiff) Then
                fmt = ImageFormat.Tiff
            ElseIf fmt.Equals(ImageFormat.Wmf) Then
                fmt = ImageFormat.Wmf
            Else
                Throw New ApplicationException("Unknown picture format: " & fmt.ToString())
            End If
            x.WriteAttributeString("RowFormat", fmt.ToString())

            ' GetBuffer can be longer than the data, so only ms.Length bytes are encoded.
            Using ms As New MemoryStream()
                Me.m_Picture.Save(ms, Me.m_Picture.RawFormat)
                x.WriteBase64(ms.GetBuffer(), 0, CInt(ms.Length))
                ms.Close()
            End Using

            x.WriteEndElement()
        End If

        x.WriteStartElement("Speed")
        x.WriteAttributeString("Max", CStr(Me.m_Speed_MaximumKmH))
        x.WriteAttributeString("MaxShunting", CStr(Me.m_Speed_MaximumShuntingKmH))
        x.WriteAttributeString("Normal", CStr(Me.m_Speed_NormalKmH))
        x.WriteAttributeString("BeforeStop", CStr(Me.m_Speed_SlowKmH))
        x.WriteEndElement()

        If Me.m_Skala IsNot Nothing Then
            x.WriteStartElement("Scale")
            x.WriteAttributeString("Name", Me.m_Skala.Nazwa)
            x.WriteAttributeString("Div", XmlConvert.ToString(Me.m_Skala.Dzielnik))
            x.WriteEndElement()
        End If

        ' DistanceToFirstSensor holds index 0 and DistanceToLastSensor holds index 1; LoadFromXML
        ' maps them back the same way.
        x.WriteStartElement("Dimensions")
        x.WriteAttributeString("TrainLenght", XmlConvert.ToString(Me.m_Length))
        x.WriteAttributeString("DistanceToFirstSensor", XmlConvert.ToString(Me.m_DetectedPointDistanceCm(0)))
        x.WriteAttributeString("DistanceToLastSensor", XmlConvert.ToString(Me.DetectedPointDistanceCm(True)))
        x.WriteEndElement()

        ' Only configured functions, with a type other than Brak, are written.
        For i As Integer = 0 To Me.m_FunctionType.GetUpperBound(0)
            If Me.m_FunctionType(i) <> FunctionTypes.Brak Then
                x.WriteStartElement("Function")
                x.WriteAttributeString("Number", CStr(i))
                x.WriteAttributeString("Name", Me.m_FunctionName(i))
                x.WriteAttributeString("Momentary", XmlConvert.ToString(Me.m_FunctionType(i) = FunctionTypes.Momentalna))
                x.WriteEndElement()
            End If
        Next

        ' CVs are written under the train lock, like every other CV access.
        SyncLock Me
            For Each item As CVItem In Me.m_CVs
                x.WriteStartElement("CV")
                x.WriteAttributeString("Number", CStr(item.Numer))
                x.WriteAttributeString("Value", XmlConvert.ToString(item.Wartosc))
                x.WriteEndElement()
            Next
        End SyncLock

        ' Profile steps 1-28 are written only when a profile exists; slot 0 is never exported.
        If Me.m_ProfilePresent Then
            For i As Integer = 1 To 28
                x.WriteStartElement("Profile")
                x.WriteAttributeString("Number", CStr(i))
                x.WriteAttributeString("SpeedForward", XmlConvert.ToString(Me.m_Profile_Speed(i, 0)))
                x.WriteAttributeString("SpeedBackward", XmlConvert.ToString(Me.m_Profile_Speed(i, 1)))
                x.WriteEndElement()
            Next

            For i As Integer = 1 To 28
                x.WriteStartElement("Profile_DistanceToStop")
                x.WriteAttributeString("Number", CStr(i))
                ' Unknown stop distances are written as -1, which LoadFromXML turns back into
                ' Nothing.
                x.WriteAttributeString("Forward", XmlConvert.ToString(Me.m_Profile_DistanceToStop(i, 0)))
                x.WriteAttributeString("Backward", XmlConvert.ToString(Me.m_Profile_DistanceToStop(i, 1)))
                x.WriteEndElement()
            Next
        End If

        ' Only the first four UI flags are exported.
        x.WriteStartElement("UI")
        x.WriteAttributeString("ShowPicture", XmlConvert.ToString(Me.ShowUI(ShowUIType.ShowUI_Picture)))
        x.WriteAttributeString("ShowFunctions1", XmlConvert.ToString(Me.ShowUI(ShowUIType.ShowUI_Functions)))
        x.WriteAttributeString("ShowFunctions2", XmlConvert.ToString(Me.ShowUI(ShowUIType.ShowUI_Functions2)))
        x.WriteAttributeString("ShowSpeedBar", XmlConvert.ToString(Me.ShowUI(ShowUIType.ShowUI_TrackBar)))
        x.WriteEndElement()

        x.WriteStartElement("Distance")
        ' Both cm and km are written, and the reader prefers Cm.
        x.WriteAttributeString("Cm", XmlConvert.ToString(Me.DistanceCm))
        x.WriteAttributeString("Km", XmlConvert.ToString(Me.DistanceRealKm))
        x.WriteAttributeString("Enable", XmlConvert.ToString(Me.DistanceEnable))
        x.WriteAttributeString("Show", XmlConvert.ToString(Me.DistanceShow))
        x.WriteEndElement()

        x.WriteStartElement("Distance2")
        x.WriteAttributeString("Cm", XmlConvert.ToString(Me.Distance2Cm))
        x.WriteAttributeString("Km", XmlConvert.ToString(Me.Distance2RealKm))
        x.WriteAttributeString("Enable", XmlConvert.ToString(Me.Distance2Enable))
        x.WriteAttributeString("Show", XmlConvert.ToString(Me.Distance2Show))
        x.WriteEndElement()

        x.WriteStartElement("Coal")
        x.WriteAttributeString("CoalShow", XmlConvert.ToString(Me.m_CoalShow))
        x.WriteAttributeString("CoalConsumptionPer100km", XmlConvert.ToString(Me.m_CoalConsumptionPer100km))
        x.WriteAttributeString("CoalStartCapacity", XmlConvert.ToString(Me.m_CoalStartCapacity))
        x.WriteAttributeString("CoalStartDistance", XmlConvert.ToString(Me.m_CoalStartDistance))
        x.WriteAttributeString("CoalAltName", Me.CoalAltName)
        x.WriteAttributeString("CoalAltPrefix", Me.CoalAltPrefix)
        x.WriteAttributeString("CoalColor", CStr(Me.CoalColor.ToArgb()))
        x.WriteEndElement()

        x.WriteStartElement("Water")
        x.WriteAttributeString("WaterShow", XmlConvert.ToString(Me.m_WaterShow))
        x.WriteAttributeString("WaterConsumptionPer100km", XmlConvert.ToString(Me.m_WaterConsumptionPer100km))
        x.WriteAttributeString("WaterStartCapacity", XmlConvert.ToString(Me.m_WaterStartCapacity))
        x.WriteAttributeString("WaterStartDistance", XmlConvert.ToString(Me.m_WaterStartDistance))
        x.WriteAttributeString("WaterAltName", Me.WaterAltName)
        x.WriteAttributeString("WaterAltPrefix", Me.WaterAltPrefix)
        x.WriteAttributeString("WaterColor", CStr(Me.WaterColor.ToArgb()))
        x.WriteEndElement()

        x.WriteStartElement("Oil")
        x.WriteAttributeString("OilShow", XmlConvert.ToString(Me.m_OilShow))
        x.WriteAttributeString("OilConsumptionPer100km", XmlConvert.ToString(Me.m_OilConsumptionPer100km))
        x.WriteAttributeString("OilStartCapacity", XmlConvert.ToString(Me.m_OilStartCapacity))
        x.WriteAttributeString("OilStartDistance", XmlConvert.ToString(Me.m_OilStartDistance))
        x.WriteAttributeString("OilAltName", Me.OilAltName)
        x.WriteAttributeString("OilAltPrefix", Me.OilAltPrefix)
        x.WriteAttributeString("OilColor", CStr(Me.OilColor.ToArgb()))
        x.WriteEndElement()

        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reads an Engine element written by SaveToXML into CurrEng, or into a new train added to
    ''' Engine.Trains when CurrEng is Nothing. Absent attributes leave the current value, so
    ''' importing into an existing train only overwrites what the file contains. Values go through
    ''' the property setters, so their range checks apply and the engine is marked dirty. The reader
    ''' must be positioned on the Engine element.
    ''' </summary>
    Public Shared Function LoadFromXML(ByVal x As XmlReader, ByVal Engine As DccEngine, ByVal CurrEng As Train, ByVal SystemDcc As SystemBaza) As Train
        If x.Name <> "Engine" Then
            Throw New ApplicationException("Current node in XML isn't 'Engine'")
        End If

        ' When Engine.Bob.CheckLevel(0) is True, loading is refused once more than five trains
        ' exist.
        If Engine.Bob.CheckLevel(0) AndAlso Engine.Trains.Count > 5 Then
            Throw New ApplicationException(String.Format(My.Resources.Engine_DemoLimit2, 5))
        End If

        Dim lok As Train
        If CurrEng Is Nothing Then
            lok = Engine.Trains.AddNew()
        Else
            lok = CurrEng
        End If

        Dim s As String = x.GetAttribute("InternalVersion")
        If s IsNot Nothing Then
            XmlConvert.ToInt32(s)
        End If

        s = x.GetAttribute("Name")
        If s IsNot Nothing Then
            lok.Name = s
        End If

        s = x.GetAttribute("Address")
        If s IsNot Nothing Then
            lok.Address = XmlConvert.ToInt32(s)
        End If

        s = x.GetAttribute("Steps")
        If s IsNot Nothing Then
            ' The stored step count is turned back into a mode, which also clamps Speed.
            lok.SpeedStepsType = PredkoscMax2Kroki(XmlConvert.ToInt32(s))
        End If

        s = x.GetAttribute("NotForBlock")
        If s IsNot Nothing AndAlso s = "1" Then
            lok.NotForBlock = True
        End If

        ' Child elements may come in any order. Unknown ones, and the children of known ones, are
        ' passed over by x.Skip at the bottom of the loop.
        If Not x.IsEmptyElement Then
            x.ReadStartElement()

            While x.NodeType <> XmlNodeType.EndElement
                If x.NodeType = XmlNodeType.Element Then
                    Select Case x.Name
                        Case "Picture"
                            s = x.GetAttribute("DisplayMode")
                            If s IsNot Nothing Then
                                lok.m_Zdjecie_Tryb = XmlConvert.ToInt32(s)
                            End If

                            ' The base64 content is read in 1 KB chunks until ReadContentAsBase64
                            ' returns 0.
                            x.ReadStartElement()
                            Dim ms As New MemoryStream()
                            Dim bufor(1023) As Byte
                            Dim ile As Integer
                            Do
                                ile = x.ReadContentAsBase64(bufor, 0, 1024)
                                If ile = 0 Then
                                    Exit Do
                                End If
                                ms.Write(bufor, 0, ile)
                            Loop
                            ms.Seek(0, SeekOrigin.Begin)
                            ' The stream is kept in m_PictureStream because an Image from
                            ' Image.FromStream needs its stream for the image's lifetime.
                            lok.Picture = Image.FromStream(ms)
                            lok.m_PictureStream = ms
                            ' Skip moves past the Picture end tag. Continue While avoids the
                            ' second Skip at the bottom, which would drop the next element.
                            x.Skip()
                            Continue While

                        Case "Speed"
                            s = x.GetAttribute("Max")
                            If s IsNot Nothing Then
                                lok.Speed_MaximumKmH = XmlConvert.ToInt32(s)
                            End If
                            s = x.GetAttribute("MaxShunting")
                            If s IsNot Nothing Then
                                lok.Speed_MaximumShuntingKmH = XmlConvert.ToInt32(s)
                            End If
                            s = x.GetAttribute("Normal")
                            If s IsNot Nothing Then
                                lok.Speed_NormalKmH = XmlConvert.ToInt32(s)
                            End If
                            s = x.GetAttribute("BeforeStop")
                            If s IsNot Nothing Then
                                lok.Speed_SlowKmH = XmlConvert.ToInt32(s)
                            End If

                        ' The scale is matched by its divisor among the engine's scales; with no
                        ' match the current scale stays.
                        Case "Scale"
                            s = x.GetAttribute("Div")
                            If s IsNot Nothing Then
                                Dim dzielnik As Integer = XmlConvert.ToInt32(s)
                                For Each sc As Scale In Engine.Scales
                                    If sc.Dzielnik = dzielnik Then
                                        lok.Scale = sc
                                        Exit For
                                    End If
                                Next
                            End If

                        Case "Dimensions"
                            s = x.GetAttribute("TrainLenght")
                            If s IsNot Nothing Then
                                lok.Length = XmlConvert.ToDouble(s)
                            End If
                            s = x.GetAttribute("DistanceToFirstSensor")
                            If s IsNot Nothing Then
                                lok.DetectedPointDistanceCm(False) = XmlConvert.ToDouble(s)
                            End If
                            s = x.GetAttribute("DistanceToLastSensor")
                            If s IsNot Nothing Then
                                lok.DetectedPointDistanceCm(True) = XmlConvert.ToDouble(s)
                            End If

                        Case "Function"
                            s = x.GetAttribute("Number")
                            If s Is Nothing Then
                                Throw New ApplicationException("Missing 'Number' attribute in 'Function'!")
                            End If
                            ' The number indexes the function arrays, so it must lie between 0 and
                            ' 28.
                            Dim nrFunkcji As Integer = XmlConvert.ToInt32(s)
                            s = x.GetAttribute("Name")
                            If s IsNot Nothing Then
                                lok.FunctionName(nrFunkcji) = s
                            End If
                            s = x.GetAttribute("Momentary")
                            If s IsNot Nothing Then
                                If XmlConvert.ToBoolean(s) Then
                                    lok.FunctionType(nrFunkcji) = FunctionTypes.Momentalna
                                Else
                                    lok.FunctionType(nrFunkcji) = FunctionTypes.OnOff
                                End If
                            End If

                        Case "CV"
                            s = x.GetAttribute("Number")
                            If s Is Nothing Then
                                Throw New ApplicationException("Missing 'Number' attribute in 'CV'!")
                            End If
                            Dim nrCV As Integer = XmlConvert.ToInt32(s)
                            s = x.GetAttribute("Value")
                            If s IsNot Nothing Then
                                ' XmlConvert.ToByte already limits the value to 0-255 before the
                                ' CV setter sees it.
                                lok.CV(nrCV) = XmlConvert.ToByte(s)
                            End If

                        Case "Profile"
                            s = x.GetAttribute("Number")
                            If s Is Nothing Then
                                Throw New ApplicationException("Missing 'Number' attribute in 'Profile'!")
                            End If
                            Dim nrKroku As Integer = XmlConvert.ToInt32(s)
                            s = x.GetAttribute("SpeedForward")
                            If s IsNot Nothing Then
                                ' Any profile value switches ProfilePresent on.
                                lok.ProfilePresent = True
                                lok.Profile_Speed(nrKroku, False) = XmlConvert.ToDouble(s)
                            End If
                            s = x.GetAttribute("SpeedBackward")
                            If s IsNot Nothing Then
                                lok.ProfilePresent = True
                                lok.Profile_Speed(nrKroku, True) = XmlConvert.ToDouble(s)
                            End If

                        Case "Profile_DistanceToStop"
                            s = x.GetAttribute("Number")
                            If s Is Nothing Then
                                Throw New ApplicationException("Missing 'Number' attribute in 'Profile_DistanceToStop'!")
                            End If
                            Dim nrKroku As Integer = XmlConvert.ToInt32(s)
                            s = x.GetAttribute("Forward")
                            If s IsNot Nothing Then
                                Dim wartPrzod As Double = XmlConvert.ToDouble(s)
                                lok.ProfilePresent = True
                                ' Negative stop distances mean unknown and are stored through
                                ' Nothing.
                                If wartPrzod < 0 Then
                                    lok.Profile_DistanceToStop(nrKroku, False) = Nothing
                                Else
                                    lok.Profile_DistanceToStop(nrKroku, False) = wartPrzod
                                End If
                            End If
                            s = x.GetAttribute("Backward")
                            If s IsNot Nothing Then
                                Dim wartTyl As Double = XmlConvert.ToDouble(s)
                                lok.ProfilePresent = True
                                If wartTyl < 0 Then
                                    lok.Profile_DistanceToStop(nrKroku, True) = Nothing
                                Else
                                    lok.Profile_DistanceToStop(nrKroku, True) = XmlConvert.ToDouble(s)
                                End If
                            End If

                        Case "UI"
                            s = x.GetAttribute("ShowPicture")
                            If s IsNot Nothing Then
                                lok.ShowUI(ShowUIType.ShowUI_Picture) = XmlConvert.ToBoolean(s)
                            End If
                            s = x.GetAttribute("ShowFunctions1")
                            If s IsNot Nothing Then
                                lok.ShowUI(ShowUIType.ShowUI_Functions) = XmlConvert.ToBoolean(s)
                            End If
                            s = x.GetAttribute("ShowFunctions2")
                            If s IsNot Nothing Then
                                lok.ShowUI(ShowUIType.ShowUI_Functions2) = XmlConvert.ToBoolean(s)
                            End If
                            s = x.GetAttribute("ShowSpeedBar")
                            If s IsNot Nothing Then
                                lok.ShowUI(ShowUIType.ShowUI_TrackBar) = XmlConvert.ToBoolean(s)
                            End If

                        ' Cm wins. Km is used only when Cm is missing, and it is converted with
                        ' whatever scale is set at that point, so a Scale element later in the
                        ' file does not affect it.
                        Case "Distance"
                            s = x.GetAttribute("Cm")
                            If s IsNot Nothing Then
                                lok.DistanceCm = XmlConvert.ToDecimal(s)
                            Else
                                s = x.GetAttribute("Km")
                                If s IsNot Nothing Then
                                    lok.DistanceRealKm = XmlConvert.ToDecimal(s)
                                End If
                            End If
                            s = x.GetAttribute("Enable")
                            If s IsNot Nothing Then
                                lok.DistanceEnable = XmlConvert.ToBoolean(s)
                            End If
                            s = x.GetAttribute("Show")
                            If s IsNot Nothing Then
                                lok.DistanceShow = XmlConvert.ToBoolean(s)
                            End If

                        Case "Distance2"
                            s = x.GetAttribute("Cm")
                            If s IsNot Nothing Then
                                lok.Distance2Cm = XmlConvert.ToDecimal(s)
                            Else
                                s = x.GetAttribute("Km")
                                If s IsNot Nothing Then
                                    lok.Distance2RealKm = XmlConvert.ToDecimal(s)
                                End If
                            End If
                            s = x.GetAttribute("Enable")
                            If s IsNot Nothing Then
                                lok.Distance2Enable = XmlConvert.ToBoolean(s)
                            End If
                            s = x.GetAttribute("Show")
                            If s IsNot Nothing Then
                                lok.Distance2Show = XmlConvert.ToBoolean(s)
                            End If

                        Case "Coal"
                            s = x.GetAttribute("CoalShow")
                            If s IsNot Nothing Then
                                lok.CoalShow = XmlConvert.ToBoolean(s)
                            End If
                            s = x.GetAttribute("CoalConsumptionPer100km")
                            If s IsNot Nothing Then
                                lok.CoalConsumptionPer100km = XmlConvert.ToDouble(s)
                            End If
                            s = x.GetAttribute("CoalStartCapacity")
                            If s IsNot Nothing Then
                                lok.CoalStartCapacity = XmlConvert.ToDouble(s)
                            End If
                            s = x.GetAttribute("CoalStartDistance")
                            If s IsNot Nothing Then
                                lok.CoalStartDistance = XmlConvert.ToDecimal(s)
                            End If
                            s = x.GetAttribute("CoalAltName")
                            If s IsNot Nothing Then
                                lok.CoalAltName = s
                            End If
                            s = x.GetAttribute("CoalAltPrefix")
                            If s IsNot Nothing Then
                                lok.CoalAltPrefix = s
                            End If
                            s = x.GetAttribute("CoalColor")
                            If s IsNot Nothing Then
                                lok.CoalColor = Color.FromArgb(XmlConvert.ToInt32(s))
                            End If

                        Case "Water"
                            s = x.GetAttribute("WaterShow")
                            If s IsNot Nothing Then
                                lok.WaterShow = XmlConvert.ToBoolean(s)
                            End If
                            s = x.GetAttribute("WaterConsumptionPer100km")
                            If s IsNot Nothing Then
                                lok.WaterConsumptionPer100km = XmlConvert.ToDouble(s)
                            End If
                            s = x.GetAttribute("WaterStartCapacity")
                            If s IsNot Nothing Then
                                lok.WaterStartCapacity = XmlConvert.ToDouble(s)
                            End If
                            s = x.GetAttribute("WaterStartDistance")
                            If s IsNot Nothing Then
                                lok.WaterStartDistance = XmlConvert.ToDecimal(s)
                            End If
                            s = x.GetAttribute("WaterAltName")
                            If s IsNot Nothing Then
                                lok.WaterAltName = s
                            End If
                            s = x.GetAttribute("WaterAltPrefix")
                            If s IsNot Nothing Then
                                lok.WaterAltPrefix = s
                            End If
                            s = x.GetAttribute("WaterColor")
                            If s IsNot Nothing Then
                                lok.WaterColor = Color.FromArgb(XmlConvert.ToInt32(s))
                            End If

                        Case "Oil"
                            s = x.GetAttribute("OilShow")
                            If s IsNot Nothing Then
                                lok.OilShow = XmlConvert.ToBoolean(s)
                            End If
                            s = x.GetAttribute("OilConsumptionPer100km")
                            If s IsNot Nothing Then
                                lok.OilConsumptionPer100km = XmlConvert.ToDouble(s)
                            End If
                            s = x.GetAttribute("OilStartCapacity")
                            If s IsNot Nothing Then
                                lok.OilStartCapacity = XmlConvert.ToDouble(s)
                            End If
                            s = x.GetAttribute("OilStartDistance")
                            If s IsNot Nothing Then
                                lok.OilStartDistance = XmlConvert.ToDecimal(s)
                            End If
                            s = x.GetAttribute("OilAltName")
                            If s IsNot Nothing Then
                                lok.OilAltName = s
                            End If
                            s = x.GetAttribute("OilAltPrefix")
                            If s IsNot Nothing Then
                                lok.OilAltPrefix = s
                            End If
                            s = x.GetAttribute("OilColor")
                            If s IsNot Nothing Then
                                lok.OilColor = Color.FromArgb(XmlConvert.ToInt32(s))
                            End If
                    End Select
                End If

                ' Moves past the current node and its children, and also steps over whitespace and
                ' other non-element nodes.
                x.Skip()
            End While
        End If

        Return lok
    End Function

#End Region

#Region " REGION - Sterowanie"

    Public Overrides Function ToString() As String
        Return Me.Name
    End Function

    ''' <summary>
    ''' Refreshes the train from its station; in remote mode nothing happens here. Without a station
    ''' only events and distance are processed. A call within MINIMAL_UPDATE_TIME of the last one is
    ''' skipped, but a clock that went backwards lets it through. Synchronous calls process events
    ''' right after UpdateLoc. Asynchronous calls do so in Update_Finished, which then runs the
    ''' caller's callback.
    ''' </summary>
    Public Sub Update(ByVal TylkoGdyZabrana As Boolean, Optional ByVal Asynch As Boolean = False, Optional ByVal callback As EndOfJobCallback = Nothing, Optional ByVal ServerCtx As IRemoteClient.ServerClientCtx = Nothing)
        If Me.Engine Is Nothing OrElse Not Me.Engine.isRemoteMode() Then
            If Not Asynch AndAlso callback IsNot Nothing Then
                Throw New ArgumentException("If not asynch then callback can't be set!")
            End If

            If Me.SystemDCC Is Nothing Then
                Me.SendChanges_FireEvents()
                If callback IsNot Nothing Then
                    callback.CallCallback()
                End If
            Else
                Dim teraz As Date = Date.Now
                If teraz >= Me.LastUpdateLoc_Time AndAlso teraz.Subtract(Me.LastUpdateLoc_Time).TotalMilliseconds < MINIMAL_UPDATE_TIME Then
                    ' Skipped calls still run the callback, so a caller waiting on it is not left
                    ' hanging.
                    If callback IsNot Nothing Then
                        callback.CallCallback()
                    End If
                    Exit Sub
                End If

                Me.LastUpdateLoc_Time = teraz

                If Asynch Then
                    ' The wrapper routes completion through Update_Finished on the engine's
                    ' synchronization context and keeps the caller's callback as its PrevCallback.
                    Dim cb As New EndOfJobCallback(callback, AddressOf Update_Finished, Me.Engine.SynchContx)
                    Me.SystemDCC.UpdateLoc(Me, TylkoGdyZabrana, Asynch, cb, ServerCtx)
                Else
                    Me.SystemDCC.UpdateLoc(Me, TylkoGdyZabrana, Asynch, callback, ServerCtx)
                    Me.SendChanges_FireEvents()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Completion of an asynchronous Update. It logs any station error, still fires events for the
    ''' state now held, and then chains to the caller's callback.
    ''' </summary>
    Public Sub Update_Finished(ByVal RetParam As Object, ByVal arg As EndOfJobCallback)
        If arg.WasException IsNot Nothing Then
            Me.Engine.Log_Exception(arg.WasException, Me.Name)
        End If

        Me.SendChanges_FireEvents()

        If arg.PrevCallback IsNot Nothing Then
            arg.PrevCallback.CallCallback()
        End If
    End Sub

    ''' <summary>
    ''' In remote mode, a change made locally is forwarded to the server as a TrainSpeed message
    ''' carrying the flagged state, and nothing goes to a station. A change that arrived from the
    ''' remote server is passed on to the local station instead. Without a station the callback runs
    ''' at once.
    ''' </summary>
    Public Sub SendLocChanges(ByVal flags As SendChanges_Flags, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        If Me.Engine IsNot Nothing AndAlso Me.Engine.isRemoteMode() Then
            If ServerCtx Is Nothing OrElse Not ServerCtx.isFromRemoteServer Then
                Me.Engine.RemoteClient_SendOperationToServer(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.TrainSpeed, Me, (New Train.ChangeSpeedAndDirInfo).GetDataFromTrain(Me, flags), Me.SpeedStepsType, callback))
                Exit Sub
            End If
        End If

        If Me.SystemDCC IsNot Nothing Then
            Me.SystemDCC.SendLocChanges(Me, flags, callback, ServerCtx)
        ElseIf callback IsNot Nothing Then
            callback.CallCallback()
        End If
    End Sub

    ''' <summary>
    ''' Compares speed, direction and every function with the last snapshot and runs the matching
    ''' workflow event lists. The snapshot is retaken before the handlers run, so a change a handler
    ''' makes is measured against the new state the next time this runs. The first call only takes
    ''' the snapshot. Distance integration follows every call, with the out-of-fuel stop enabled.
    ''' </summary>
    Private Sub SendChanges_FireEvents()
        If Me.m_FunctionStatus_PrevOK Then
            Dim lista As New List(Of WFEvent_List)

            If Me.m_SpeedPrev <> Me.m_Speed Then
                lista.Add(Me.Event_AfterSpeedChanged)
            End If

            If Me.m_DriveForwardPrev <> Me.m_DriveForward Then
                lista.Add(Me.Event_AfterDirectionChanged)
            End If

            For i As Integer = 0 To 28
                If Me.m_FunctionStatus_Prev(i) <> Me.m_FunctionStatus(i) Then
                    lista.Add(Me.Event_AfterFunctionChanged(i))
                End If
            Next

            Me.SendChanges_CopyToPrev()

            Dim ctx As New WFEventContext(Me.Engine, Me, Nothing)
            For Each ev As WFEvent_List In lista
                ev.RunEvents(ctx)
            Next
        Else
            Me.SendChanges_CopyToPrev()
        End If

        ' Distance runs on every pass, whether or not any event fired.
        Me.Dist_CalcCurrent(False, True)
    End Sub

    ''' <summary>
    ''' Copies the live state to the _Prev fields and marks the snapshot valid.
    ''' </summary>
    Private Sub SendChanges_CopyToPrev()
        For i As Integer = 0 To Me.m_FunctionStatus.GetUpperBound(0)
            Me.m_FunctionStatus_Prev(i) = Me.m_FunctionStatus(i)
        Next
        Me.m_SpeedPrev = Me.m_Speed
        Me.m_DriveForwardPrev = Me.m_DriveForward
        Me.m_FunctionStatus_PrevOK = True
    End Sub

    ''' <summary>
    ''' Object overload that casts to ChangeSpeedAndDirInfo; any other type fails the cast.
    ''' </summary>
    Public Sub ChangeSpeedAndDir(ByVal info As Object)
        Me.ChangeSpeedAndDir(CType(info, ChangeSpeedAndDirInfo))
    End Sub

    ''' <summary>
    ''' Applies a ChangeSpeedAndDirInfo. It refreshes state first, then applies direction, emergency
    ''' stop, speed and functions, collecting a flag for each part touched, and sends them in one
    ''' SendLocChanges. With nothing touched the callback runs directly.
    ''' </summary>
    Public Sub ChangeSpeedAndDir(ByVal info As ChangeSpeedAndDirInfo)
        Me.Update(True)

        Dim flags As SendChanges_Flags = 0

        ' Each Select adds its flag at most once, so += cannot carry into another bit.
        Select Case info.Direction
            Case ChangeSpeedAndDirInfo.DirectionTypes.Forward
                Me.DriveForward = True
                flags += SendChanges_Flags.Direction
            Case ChangeSpeedAndDirInfo.DirectionTypes.Backward
                Me.DriveForward = False
                flags += SendChanges_Flags.Direction
            Case ChangeSpeedAndDirInfo.DirectionTypes.Change
                Me.DriveForward = Not Me.DriveForward
                flags += SendChanges_Flags.Direction
        End Select

        Select Case info.EmergencyStop
            Case ChangeSpeedAndDirInfo.EmergencyStopTypes.StopOff
                Me.EmergencyStop = False
                flags += SendChanges_Flags.EmergencyStop
            Case ChangeSpeedAndDirInfo.EmergencyStopTypes.StopOn
                Me.EmergencyStop = True
                flags += SendChanges_Flags.EmergencyStop
            Case ChangeSpeedAndDirInfo.EmergencyStopTypes.Change
                Me.EmergencyStop = Not Me.EmergencyStop
                flags += SendChanges_Flags.EmergencyStop
        End Select

        ' Percent changes are relative to the normal speed in steps, or to the direction's maximum
        ' when no normal speed is set.
        Dim normalna As Integer
        If Me.Speed_NormalKmH = 0 Then
            normalna = Me.SpeedMax(Me.DriveForward)
        Else
            normalna = Me.Speed_NormalKmH
            normalna = Me.PredkoscKmH2Predkosc(normalna, Not Me.DriveForward)
        End If

        Dim zmiana As Boolean = False
        Dim nowa As Integer
        ' Example SetPercent with normalna = 20 steps and SpeedValue 50: 20 × 50 \ 100 = 10.
        ' Example IncreaseKmH without a profile in 28-step mode: Speed 14 reads as CInt(14 × 100 /
        ' 28) = 50 km/h, +10 gives 60, and that maps to CInt(60 × 28 / 100) = 17.
        Select Case info.SpeedChangeType
            Case ChangeSpeedAndDirInfo.SpeedChangeTypes.DecreaseKmH
                nowa = Me.Predkosc282PredkoscKmH(Me.PredkoscToPredkosc28(Me.Speed), Not Me.DriveForward)
                nowa -= info.SpeedValue
                nowa = Me.PredkoscKmH2Predkosc(nowa, Not Me.DriveForward)
                zmiana = True
            Case ChangeSpeedAndDirInfo.SpeedChangeTypes.DecreasePercent
                nowa = Me.Speed - normalna * info.SpeedValue \ 100
                zmiana = True
            Case ChangeSpeedAndDirInfo.SpeedChangeTypes.DecreaseSteps
                nowa = Me.Speed - info.SpeedValue
                zmiana = True
            Case ChangeSpeedAndDirInfo.SpeedChangeTypes.IncreaseKmH
                nowa = Me.Predkosc282PredkoscKmH(Me.PredkoscToPredkosc28(Me.Speed), Not Me.DriveForward)
                nowa += info.SpeedValue
                nowa = Me.PredkoscKmH2Predkosc(nowa, Not Me.DriveForward)
                zmiana = True
            Case ChangeSpeedAndDirInfo.SpeedChangeTypes.IncreasePercent
                nowa = Me.Speed + normalna * info.SpeedValue \ 100
                zmiana = True
            Case ChangeSpeedAndDirInfo.SpeedChangeTypes.IncreaseSteps
                nowa = Me.Speed + info.SpeedValue
                zmiana = True
            Case ChangeSpeedAndDirInfo.SpeedChangeTypes.SetKmH
                nowa = Me.PredkoscKmH2Predkosc(info.SpeedValue, Not Me.DriveForward)
                zmiana = True
            Case ChangeSpeedAndDirInfo.SpeedChangeTypes.SetPercent
                nowa = normalna * info.SpeedValue \ 100
                zmiana = True
            Case ChangeSpeedAndDirInfo.SpeedChangeTypes.SetSteps
                nowa = info.SpeedValue
                zmiana = True
        End Select

        ' The result is clamped to 0..SpeedMaxSteps, the mode's full range, not to the km/h limit
        ' of SpeedMax.
        If zmiana Then
            If nowa < 0 Then
                nowa = 0
            End If
            If nowa > Me.SpeedMaxSteps Then
                nowa = Me.SpeedMaxSteps
            End If
            Me.Speed = nowa
            flags += SendChanges_Flags.Speed
        End If

        For i As Integer = 0 To 28
            zmiana = False
            Select Case info.Functions(i)
                Case ChangeSpeedAndDirInfo.FunctionState.SwitchOff
                    Me.FunctionStatus(i) = False
                    zmiana = True
                Case ChangeSpeedAndDirInfo.FunctionState.SwitchOn
                    Me.FunctionStatus(i) = True
                    zmiana = True
                Case ChangeSpeedAndDirInfo.FunctionState.Change
                    Me.FunctionStatus(i) = Not Me.FunctionStatus(i)
                    zmiana = True
            End Select

            ' A changed function sets the flag of its group, so the station receives that whole
            ' group.
            If zmiana Then
                If i <= 4 Then
                    flags = flags Or SendChanges_Flags.Func0to4
                ElseIf i <= 8 Then
                    flags = flags Or SendChanges_Flags.Func5to8
                ElseIf i <= 12 Then
                    flags = flags Or SendChanges_Flags.Func9to12
                ElseIf i <= 20 Then
                    flags = flags Or SendChanges_Flags.Func13to20
                Else
                    flags = flags Or SendChanges_Flags.Func21to28
                End If
            End If
        Next

        If flags <> 0 Then
            Me.SendLocChanges(flags, info.callback, Nothing)
        ElseIf info.callback IsNot Nothing Then
            info.callback.CallCallback()
        End If
    End Sub

    ''' <summary>
    ''' Awaria selects an emergency stop, which leaves Speed as it is; otherwise speed is set to 0
    ''' and sent. Errors are logged instead of thrown.
    ''' </summary>
    Public Sub StopTrain(ByVal Awaria As Boolean)
        Try
            Me.Update(True)
            If Awaria Then
                Me.EmergencyStop = True
                Me.SendLocChanges(SendChanges_Flags.EmergencyStop, Nothing, Nothing)
            Else
                Me.Speed = 0
                Me.SendLocChanges(SendChanges_Flags.Speed, Nothing, Nothing)
            End If
        Catch ex As Exception
            If Me.Engine IsNot Nothing Then
                Me.Engine.Log_Exception(ex, "BlockStop: ")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Marks the owning engine as having unsaved changes; with CallOnItemChange the train list is
    ''' notified too. Without an engine nothing happens.
    ''' </summary>
    Public Sub SetDirty(Optional ByVal CallOnItemChange As Boolean = False)
        If Me.m_Engine IsNot Nothing Then
            Me.m_Engine.Dirty = True
            If CallOnItemChange Then
                Me.OnItemChanged()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Notifies the train list on the engine's synchronization context with Send, which blocks
    ''' until the handler has run there. Nothing happens without an engine or a context.
    ''' </summary>
    Private Sub OnItemChanged()
        If Me.m_Engine IsNot Nothing AndAlso Me.m_Engine.SynchContx IsNot Nothing Then
            Dim ctx As SynchronizationContext = Me.m_Engine.SynchContx
            Dim lista As Train_List = Me.m_Engine.m_Trains
            ctx.Send(Sub(o As Object) lista.OnItemChanged(CType(o, Train)), Me)
        End If
    End Sub

#End Region

#Region " REGION - Zmiana predkosci i kierunku"

    ''' <summary>
    ''' A change request whose defaults leave every part unchanged. ChangeSpeedAndDir applies it,
    ''' and GetDataFromTrain fills it from a train's current state for remote messages.
    ''' </summary>
    Public Class ChangeSpeedAndDirInfo

        Public Enum DirectionTypes
            NoChange = -1
            Forward = 0
            Backward = 1
            Change = 100
        End Enum

        Public Enum EmergencyStopTypes
            NoChange = -1
            StopOff = 0
            StopOn = 1
            Change = 100
        End Enum

        Public Enum FunctionState
            NoChange = -1
            SwitchOff = 0
            SwitchOn = 1
            Change = 100
        End Enum

        ''' <summary>
        ''' The tens digit gives the operation (set, increase, decrease) and the units digit gives
        ''' the unit (steps, km/h, percent).
        ''' </summary>
        Public Enum SpeedChangeTypes
            NoChange = 0
            SetSteps = 10
            SetKmH = 11
            SetPercent = 12
            IncreaseSteps = 20
            IncreaseKmH = 21
            IncreasePercent = 22
            DecreaseSteps = 30
            DecreaseKmH = 31
            DecreasePercent = 32
        End Enum

        Public callback As EndOfJobCallback
        Public Direction As DirectionTypes
        Public EmergencyStop As EmergencyStopTypes
        Public SpeedChangeType As SpeedChangeTypes
        Public SpeedValue As Integer
        ''' <summary>
        ''' Indexed by function number, 0-28.
        ''' </summary>
        Public Functions(28) As FunctionState

        Public Sub New()
            Me.Direction = DirectionTypes.NoChange
            Me.EmergencyStop = EmergencyStopTypes.NoChange
            Me.SpeedChangeType = SpeedChangeTypes.NoChange
            For i As Integer = 0 To 28
                Me.Functions(i) = FunctionState.NoChange
            Next
        End Sub

        ''' <summary>
        ''' Fills this object from a train's state for the parts named in flags, as absolute values:
        ''' direction and emergency stop as explicit on or off, speed as SetSteps, and each flagged
        ''' function group as SwitchOn or SwitchOff. Unflagged parts become NoChange. It returns
        ''' itself, so it can be built inline.
        ''' </summary>
        Public Function GetDataFromTrain(ByVal t As Train, ByVal flags As SendChanges_Flags) As ChangeSpeedAndDirInfo
            If (flags And SendChanges_Flags.Direction) <> 0 Then
                If t.DriveForward Then
                    Me.Direction = DirectionTypes.Forward
                Else
                    Me.Direction = DirectionTypes.Backward
                End If
            Else
                Me.Direction = DirectionTypes.NoChange
            End If

            If (flags And SendChanges_Flags.EmergencyStop) <> 0 Then
                If t.EmergencyStop Then
                    Me.EmergencyStop = EmergencyStopTypes.StopOn
                Else
                    Me.EmergencyStop = EmergencyStopTypes.StopOff
                End If
            Else
                Me.EmergencyStop = EmergencyStopTypes.NoChange
            End If

            If (flags And SendChanges_Flags.Speed) <> 0 Then
                Me.SpeedValue = t.Speed
                Me.SpeedChangeType = SpeedChangeTypes.SetSteps
            Else
                Me.SpeedChangeType = SpeedChangeTypes.NoChange
            End If

            For i As Integer = 0 To 28
                Me.Functions(i) = FunctionState.NoChange
            Next

            If (flags And SendChanges_Flags.Func0to4) <> 0 Then
                For i As Integer = 0 To 4
                    Me.Functions(i) = CType(IIf(t.FunctionStatus(i), FunctionState.SwitchOn, FunctionState.SwitchOff), FunctionState)
                Next
            End If

            If (flags And SendChanges_Flags.Func5to8) <> 0 Then
                For i As Integer = 5 To 8
                    Me.Functions(i) = CType(IIf(t.FunctionStatus(i), FunctionState.SwitchOn, FunctionState.SwitchOff), FunctionState)
                Next
            End If

            If (flags And SendChanges_Flags.Func9to12) <> 0 Then
                For i As Integer = 9 To 12
                    Me.Functions(i) = CType(IIf(t.FunctionStatus(i), FunctionState.SwitchOn, FunctionState.SwitchOff), FunctionState)
                Next
            End If

            If (flags And SendChanges_Flags.Func13to20) <> 0 Then
                For i As Integer = 13 To 20
                    Me.Functions(i) = CType(IIf(t.FunctionStatus(i), FunctionState.SwitchOn, FunctionState.SwitchOff), FunctionState)
                Next
            End If

            If (flags And SendChanges_Flags.Func21to28) <> 0 Then
                For i As Integer = 21 To 28
                    Me.Functions(i) = CType(IIf(t.FunctionStatus(i), FunctionState.SwitchOn, FunctionState.SwitchOff), FunctionState)
                Next
            End If

            Return Me
        End Function
    End Class

#End Region

End Class
