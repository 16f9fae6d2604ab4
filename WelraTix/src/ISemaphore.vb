Public Interface ISemaphore
    ''' <summary>
    ''' Signal_Stop is 0, so a default-initialised value means stop; negative members are not
    ''' aspects themselves.
    ''' </summary>
    Enum UISignalTypes
        SwitchAllLightsOn = -4
        NextSignal = -3
        SynchOperation = -2 'sygnal bez zmiany, oczekiwanie na wyslanie sygnalu z SemaphoresSync
        SignalFromList = -1
        Signal_Stop = 0
        Signal_Go = 1
        Signal_Slowly = 2
        Signal_Shunting = 10
        Signal_Substitute = 20
    End Enum

    ''' <summary>
    ''' DoesntMatter is 0, the default value of this enum.
    ''' </summary>
    Enum SemaphoreSignalTypes
        DoesntMatter = 0
        SignalStop = 10
        SpeedLimit = 11
        NoSpeedLimit = 12
        Shunting = 20
        Substitute = 30
    End Enum

    Function CheckSemaphoreDirection(ByVal ExitCorner As Corners) As Boolean 'nie wszystkie semki moga wystawic sygnale, ale poza tym wygodniej zeby wszystkie mialy ta funkcje
    Function GetSignals() As String() 'jesli NULL to podstawowe kombinacje
    Function GetSignalNo() As Integer

    Overloads Sub SetSignal(ByVal Signal As UISignalTypes, ByVal callback As EndOfJobCallback, Optional ByVal SignalNoFromList As Integer = 0)
    ''' <summary>
    ''' Unlike the other overloads, this one takes a remote client context and returns a
    ''' Boolean.
    ''' </summary>
    Overloads Function SetSignal(ByVal SignalNo As Integer, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx) As Boolean
    ''' <summary>
    ''' Takes current and next signals with their speeds; NewMaxSpeed is ByRef and hands back a
    ''' speed.
    ''' </summary>
    Overloads Sub SetSignal(ByVal CurrSignal As UISignalTypes, ByVal CurrMaxSpeed As Integer, ByVal NextSignal As UISignalTypes, ByVal NextMaxSpeed As Integer, ByRef NewMaxSpeed As Integer, ByVal callback As EndOfJobCallback, ByVal DontChangeIfMissing As Boolean)

    Function IsSignalPresent(ByVal signal As SemaphoreSignalTypes) As Boolean
End Interface
