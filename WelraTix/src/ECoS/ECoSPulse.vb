Namespace ECoS
    <Serializable()> _
    Public Class ECoSPulse
        Inherits SystemElementBaza

        Public Sub New()
            ' Same base arguments as ECoSSwitch except the last, which is 1 here and 0 there.
            MyBase.New(My.Resources.DCCItemName_AccessoryDecoder, RodzajeAdresowania.Akcesoria, 1, 0, 1)
        End Sub
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context, RodzajeAdresowania.Akcesoria, 1, 0, 1)
            ' Reads the marker written by GetObjectData; GetInt32 throws if the key is absent from
            ' the stream.
            Dim Wer = info.GetInt32("Wersja3")
        End Sub

        <Global.System.Security.Permissions.SecurityPermission(Global.System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            ' The deserialization constructor expects this key, so both must change together.
            info.AddValue("Wersja3", 1)
        End Sub

        Public Overrides Function ToString() As String
            ' Without an attached system only the bare name is shown, since the address format
            ' belongs to the ECoS resources.
            If System Is Nothing Then
                Return Nazwa
            ElseIf SubAdres = 0 Then
                Return Nazwa & " " & String.Format(My.Resources.Systemy_ECoSPulse_NameG, Adres.ToString)
            Else
                Return Nazwa & " " & String.Format(My.Resources.Systemy_ECoSPulse_NameR, Adres.ToString)
            End If
        End Function

        ''' <summary>
        ''' Returns True unless an exception occurs, including when nothing is sent.
        ''' </summary>
        Public Overrides Function ZmianaStanu(ByVal Stan As Integer, ByVal Poczatek As Boolean, ByVal wiez As WiezSystemAPulpit, ByVal elem As IBindToDCCItem, ByVal SynchStanu As Boolean, ByVal callback As EndOfJobCallback) As Boolean
            Try
                ' Stan is an Integer tested as a Boolean, so any nonzero value sends the pulse and
                ' 0 sends nothing. If System is Nothing, the ECoSSystem call throws and the Catch
                ' reports the exception.
                If ECoSSystem.Status_Tryb <> DccEngine.PowerStatuses.Status_9Rozlaczony AndAlso Stan Then
                    Dim sb As New Global.System.Text.StringBuilder
                    sb.Append("set(11, switch[")
                    sb.Append(Adres)
                    Dim str As String
                    ' For Adres 12 with SubAdres 0 the command becomes "set(11, switch[12g])";
                    ' with SubAdres 1 it becomes "set(11, switch[12r])".
                    If SubAdres = 0 Then
                        sb.Append("g")
                        str = "g"
                    Else
                        sb.Append("r")
                        str = "r"
                    End If
                    sb.Append("])")
                    ' The callback is passed to SendAsynch instead of being called here, so the
                    ' caller is told when the send finishes.
                    ECoSSystem.SendAsynch(sb.ToString, "Set switch " & Adres & str & " to state: " & Stan, callback)

                Else
                    ' When no command is sent, the callback still runs at once, so callers waiting
                    ' on it are not left hanging.
                    If callback IsNot Nothing Then callback.CallCallback()
                End If
                ' The stored state changes even when no command was sent, for example while
                ' disconnected.
                m_Stan = Stan
            Catch ex As Exception
                ' The exception goes to the callback with a Nothing first argument.
                If callback IsNot Nothing Then callback.CallCallback(Nothing, ex)
                Return False
            End Try
            Return True
        End Function
        Public Function ECoSSystem() As ECoSSystem
            ' Casts the base System to ECoSSystem. A system of another type makes this throw.
            Return System
        End Function
    End Class


    ''' <summary>
    ''' Drives both outputs of one address as a two-way switch, picking the output from the state
    ''' rather than from SubAdres.
    ''' </summary>
    <Serializable()> _
     Public Class ECoSSwitch
        Inherits SystemElementBaza

        Public Sub New()
            MyBase.New(My.Resources.DCCItemName_AccessoryDecoder, RodzajeAdresowania.Akcesoria, 1, 0, 0)
        End Sub
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context, RodzajeAdresowania.Akcesoria, 1, 0, 0)
            Dim Wer = info.GetInt32("Wersja3")
        End Sub

        <Global.System.Security.Permissions.SecurityPermission(Global.System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            info.AddValue("Wersja3", 1)
        End Sub

        Public Overrides Function ToString() As String
            If System Is Nothing Then
                Return Nazwa
            Else : Return Nazwa & " " & String.Format(My.Resources.Systemy_ECoSSwitch_Name, Adres.ToString)
            End If
        End Function

        Public Overrides Function ZmianaStanu(ByVal Stan As Integer, ByVal Poczatek As Boolean, ByVal wiez As WiezSystemAPulpit, ByVal elem As IBindToDCCItem, ByVal SynchStanu As Boolean, ByVal callback As EndOfJobCallback) As Boolean
            Try
                ' Only calls with Poczatek True send a command, so a call with Poczatek False only
                ' records the state and completes the callback.
                If ECoSSystem.Status_Tryb <> DccEngine.PowerStatuses.Status_9Rozlaczony AndAlso Poczatek Then
                    Dim sb As New Global.System.Text.StringBuilder
                    sb.Append("set(11, switch[")
                    sb.Append(Adres)
                    ' Nonzero Stan gives "r" and 0 gives "g", so Adres 5 with Stan 1 sends
                    ' "set(11, switch[5r])".
                    If Stan Then
                        sb.Append("r")
                    Else : sb.Append("g")
                    End If
                    sb.Append("])")
                    ECoSSystem.SendAsynch(sb.ToString, "Set switch " & Adres & " to state: " & Stan, callback)

                Else
                    If callback IsNot Nothing Then callback.CallCallback()
                End If
                ' Recorded whether or not a command went out.
                m_Stan = Stan
            Catch ex As Exception
                If callback IsNot Nothing Then callback.CallCallback(Nothing, ex)
                Return False
            End Try
            Return True
        End Function
        ''' <summary>
        ''' Fails the same way as in ECoSPulse if System is not an ECoSSystem.
        ''' </summary>
        Public Function ECoSSystem() As ECoSSystem
            Return System
        End Function
    End Class
End Namespace
