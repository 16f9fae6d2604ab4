' Names the two tick styles, Smooth and Normal, for the analog clock.
Namespace AnalogClock
    Public Enum TickStyle
        Smooth
        Normal
    End Enum
End Namespace
