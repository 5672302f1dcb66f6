''' <summary>
''' Encodes a turning direction as a sign: +1 clockwise, -1 counterclockwise.
''' </summary>
<CLSCompliant(True)> _
Public Enum TipoSentido
    ClockWise = 1
    CounterClockWise = -1
End Enum
