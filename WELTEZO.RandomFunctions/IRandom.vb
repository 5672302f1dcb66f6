''' <summary>
''' A random variable: the general members (IRandomGeneral) and those of each distribution
''' (IRandomParticular).
''' </summary>
<CLSCompliant(True)> Public Interface IRandom
    Inherits IRandomGeneral, IRandomParticular

    ''' <summary>
    ''' Probability that x is exceeded, 1 - Distribucion(x).
    ''' </summary>
    ReadOnly Property ProbabilidadExcedencia(ByVal x As Double) As Double
End Interface
