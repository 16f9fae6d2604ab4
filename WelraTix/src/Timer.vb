' Schedules one-shot entries in a list kept sorted by due time and fires them from a single
' non-repeating System.Timers.Timer. Every change to the list re-arms that timer for the earliest
' entry. Each time it elapses, MinalCzas takes off every entry that is due. An entry is signalled
' in one of two ways: through its EndOfJobCallback when it was added through Add, or otherwise by
' raising its MinalCzas event on the SynchronizationContext captured when the entry was created.
' Access to the list is serialized by locking the Timer instance.
Imports CydaRio

Public Class Timer
#Region "Dispatch timer"
    Public Class TimerWpis
        Public Rodzaj As Integer
        Public Param As Object
        ''' <summary>
        ''' Bit values from FlagList; UsunWszystkie matches entries by shared bits.
        ''' </summary>
        Public ReadOnly Flags As FlagList
        Public Callback As EndOfJobCallback

        ''' <summary>
        ''' Due time, Wlasciciel and SignalByCallback are set by the owning Timer, not by callers.
        ''' </summary>
        Friend Czas As DateTime
        Friend Wlasciciel As Timer
        Friend SignalByCallback As Boolean
        Public ReadOnly mySynchContx As System.Threading.SynchronizationContext

        Public Sub New(ByVal Flags As FlagList)
            Me.Flags = Flags
            ' Captured on the creating thread, so event handlers later run in that context; when
            ' none exists, a plain context is used, and it runs the handler directly on the timer
            ' thread.
            Me.mySynchContx = Threading.SynchronizationContext.Current
            If Me.mySynchContx Is Nothing Then
                Me.mySynchContx = New Threading.SynchronizationContext
            End If
        End Sub
        Public Sub New(ByVal Flags As FlagList, ByVal Rodzaj As Integer)
            Me.new(Flags)
            Me.Rodzaj = Rodzaj
        End Sub
        Public Sub New(ByVal Flags As FlagList, ByVal Rodzaj As Integer, ByVal Param As Object)
            Me.new(Flags)
            Me.Rodzaj = Rodzaj
            Me.Param = Param
        End Sub

        Public Sub New(ByVal Flags As FlagList, ByVal d As MinalCzasEventHandler)
            Me.new(Flags)
            AddHandler MinalCzas, d
        End Sub

        Public Overridable Sub GdyMinalCzas(ByVal WasException As Exception)
            RaiseEvent MinalCzas(Me, WasException)
        End Sub
        Friend Sub GdyMinalCzas2(ByVal arg As Object)
            GdyMinalCzas(DirectCast(arg, Exception))
        End Sub

        Public Enum FlagList
            Normal = 0
            StopOnEditModeOn = &H1
            StopOnDisconect = &H2
            StopOnPowerOffOrDisconnect = &H4
        End Enum

        Public Event MinalCzas(ByVal Wpis As TimerWpis, ByVal WasException As Exception)
    End Class

    Private WithEvents WinTimer As New System.Timers.Timer
    Private Lista As New ArrayList(20)
    Private Pracujemy As Boolean = False

    Private ReadOnly DccEngine As DccEngine

    Public Sub New(ByVal DccEngine As DccEngine)
        If DccEngine Is Nothing Then Throw New ArgumentNullException("DccEngine")
        Me.DccEngine = DccEngine
        WinTimer.AutoReset = False
    End Sub

    Public Sub Dodaj(ByVal t As TimerWpis, ByVal czas As TimeSpan)
        Dodaj(t, DateTime.Now.Add(czas))
    End Sub

    Public Sub Dodaj(ByVal t As TimerWpis, ByVal Czas As DateTime)
        ' Removing the entry first lets an already scheduled or already fired entry be
        ' rescheduled; only an entry owned by another Timer still has an owner here and is
        ' rejected.
        Usun(t)
        If t.Wlasciciel IsNot Nothing Then Throw New ArgumentException("Internal error: TimerWpis belongs to other Timer")
        t.Czas = Czas
        t.Wlasciciel = Me
        SyncLock Me
            ' Linear scan for the first entry due strictly later, so entries with equal times keep
            ' insertion order; e.g. due times 10, 20, 20 with a new 20 gives index 3.
            Dim n As Integer = Lista.Count - 1
            Dim i As Integer = 0
            While i <= n
                Dim test As TimerWpis = DirectCast(Lista(i), TimerWpis)
                If Czas < test.Czas Then
                    Exit While
                End If
                i += 1
            End While
            If i >= Lista.Count Then
                Lista.Add(t)
            Else
                Lista.Insert(i, t)
            End If
        End SyncLock
        WlaczTimer()
    End Sub

    Public Sub Usun(ByVal t As TimerWpis)
        SyncLock Me
            UsunWewnetrzne(t)
        End SyncLock
        WlaczTimer()
    End Sub

    Public Sub UsunWszystkie(ByVal Type As TimerWpis.FlagList, ByVal ex As Exception)
        Dim usuniete As New ArrayList
        SyncLock Me
            ' Walks backwards so removing an entry does not shift the entries still to be visited.
            For i As Integer = Lista.Count - 1 To 0 Step -1
                Dim el As TimerWpis = DirectCast(Lista(i), TimerWpis)
                ' Normal (0) matches every entry; otherwise any shared flag bit matches. Each
                ' removed entry is signalled with ex after the lock is released.
                If Type = 0 OrElse (el.Flags And Type) <> 0 Then
                    UsunWewnetrzne(el)
                    usuniete.Add(el)
                End If
            Next
        End SyncLock
        ' Signalled outside the lock so callbacks can add or remove entries without blocking the
        ' list.
        For Each el As TimerWpis In usuniete
            CallGdyMinalCzas(el, ex)
        Next
        WlaczTimer()
    End Sub

    Private Sub UsunWewnetrzne(ByVal t As TimerWpis)
        If Lista.IndexOf(t) >= 0 Then
            Lista.Remove(t)
            t.Wlasciciel = Nothing
        ElseIf t.Wlasciciel Is Me Then
            t.Wlasciciel = Nothing
        End If
    End Sub

    Private Sub WlaczTimer()
        SyncLock Me
            If Lista.Count = 0 Then
                WinTimer.Enabled = False
            Else
                Dim el As TimerWpis = DirectCast(Lista(0), TimerWpis)
                Dim msf As Integer
                Dim n As DateTime = Now
                ' Overdue entries get 1 ms because the interval must be positive; due in 250.4 ms
                ' gives CInt rounding to 250.
                If n > el.Czas Then
                    msf = 1
                Else
                    msf = CInt(el.Czas.Subtract(n).TotalMilliseconds)
                    If msf < 1 Then msf = 1
                End If
                WinTimer.Interval = msf
                WinTimer.Enabled = True
            End If
        End SyncLock
    End Sub

    Private Sub WinTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles WinTimer.Elapsed
        MinalCzas()
    End Sub

    Private Sub MinalCzas()
        ' The flag keeps a second elapsed call from draining the list at the same time.
        If Not Pracujemy Then Pracujemy = True Else Return
        Try
            While True
                Dim el As TimerWpis
                SyncLock Me
                    If Lista.Count = 0 Then Return
                    el = DirectCast(Lista(0), TimerWpis)
                    If Now < el.Czas Then Return
                    ' Removed under the lock but signalled after it is released; the loop keeps
                    ' going until the head entry is not yet due.
                    Lista.Remove(el)
                End SyncLock
                Me.CallGdyMinalCzas(el, Nothing)
            End While
        Catch ex As Exception
            DccEngine.Log_Exception(ex, "Timer: ")
        Finally
            Pracujemy = False
            ' Re-arming here is what keeps the one-shot timer running for entries that remain.
            WlaczTimer()
        End Try
    End Sub

    Private Sub CallGdyMinalCzas(ByVal el As TimerWpis, ByVal WasException As Exception)
        If (el.SignalByCallback) Then
            If (WasException IsNot Nothing) Then
                ' Cancellation by UsunWszystkie passes its exception through the two-argument
                ' callback; a normal expiry uses the one-argument form.
                el.Callback.CallCallback(el.Param, WasException)
            Else
                el.Callback.CallCallback(el.Param)
            End If
        Else
            ' Send blocks until the handler has run in the entry's captured context, so entries
            ' are signalled one at a time.
            el.mySynchContx.Send(AddressOf CallGdyMinalCzas2, New CallGryMinalCzas2_arg() With {.el = el, .WasException = WasException})
        End If
    End Sub
    Private Class CallGryMinalCzas2_arg
        Public el As TimerWpis
        Public WasException As Exception
    End Class
    ''' <summary>
    ''' Exceptions thrown by event handlers are logged here instead of reaching the synchronization
    ''' context.
    ''' </summary>
    Private Sub CallGdyMinalCzas2(ByVal arg As Object)
        Try
            Dim arg2 As CallGryMinalCzas2_arg = DirectCast(arg, CallGryMinalCzas2_arg)
            arg2.el.GdyMinalCzas2(arg2.WasException)
        Catch ex As Exception
            DccEngine.Log_Exception(ex, "Timer2: ")
        End Try
    End Sub

    ''' <summary>
    ''' The delay in milliseconds is counted from the moment of the call.
    ''' </summary>
    Public Sub Add(ByVal czasMs As Integer, ByVal Flags As TimerWpis.FlagList, ByVal cb As EndOfJobCallback, ByVal param As Object)
        Add(DateTime.Now.AddMilliseconds(czasMs), Flags, cb, param)
    End Sub

    Public Sub Add(ByVal czas As TimeSpan, ByVal Flags As TimerWpis.FlagList, ByVal cb As EndOfJobCallback, ByVal param As Object)
        Add(DateTime.Now.Add(czas), Flags, cb, param)
    End Sub

    Public Sub Add(ByVal Czas As DateTime, ByVal Flags As TimerWpis.FlagList, ByVal callback As EndOfJobCallback, ByVal param As Object)
        ' These entries are always signalled through the callback, never through the event.
        If callback Is Nothing Then Throw New ArgumentException("Callback can't be null")
        Dim t As New TimerWpis(Flags)
        t.SignalByCallback = True
        t.Callback = callback
        t.Param = param
        Me.Dodaj(t, Czas)
    End Sub

#End Region

End Class
