' Two feedback callbacks: one takes a single state byte, the other an RRAutoLib PkSwitchInput
' value.
Namespace Loconet
    Public Interface IFeedback
        Sub Feedback(ByVal Stan As Byte)
    End Interface

    <CLSCompliant(False)> Public Interface ISwitchFeedback
        Sub Feedback(ByVal p As RRAutoLib.Loconet.PkSwitchInput)
    End Interface
End Namespace
