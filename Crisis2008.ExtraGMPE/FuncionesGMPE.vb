Imports Crisis.Geometry
Imports Crisis2008.Seismicity
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports WELTEZO.RandomFunctions

''' <summary>
''' Soil classes of Sabetta and Pugliese (1996), in the order of the "Soil type" keys:
''' rock, shallow alluvium (e1 term), deep alluvium (e2 term).
''' </summary>
Public Enum eSuelo
    Roca = 0
    SueloAluvial = 1
    SueloDuro = 2
End Enum

Module FuncionesGMPE

    ''' <summary>
    ''' Median and dispersion of a model of the form
    ''' log10(Y) = a + b*M + c*log10(sqrt(R^2 + h^2)) + d*R + S0*e0 + S1*e1 + S2*e2 + S3*e3,
    ''' with R measured in the model's own distance type; the median is Factor*10^log10(Y), in
    ''' the model's original units, and Sigma is already in natural-log units.
    ''' UnitsCoefficient and SigmaTruncation are not applied here: BaseAttenuation.getAcceleration
    ''' divides by the one and truncates with the other after interpolating between periods.
    ''' </summary>
    Function getSA2008_Fault(ByVal hypocenter As Hypocenter, ByVal Site As PointType, ByVal Model As IAttenuationModel, ByVal PeriodIndex As Integer _
                             , ByVal Factor As Double, ByVal h As Double, ByVal a As Double, ByVal b As Double _
                             , ByVal c As Double, ByVal d As Double, ByVal UnitsCoefficient As Double, ByVal Sigma As Double _
                             , ByVal S0 As Double, ByVal e0 As Double, ByVal S1 As Double, ByVal e1 As Double _
                             , ByVal S2 As Double, ByVal e2 As Double, ByVal S3 As Double, ByVal e3 As Double _
                             , ByVal SigmaTruncation As Double) As VariableAleatoria

        Dim R As Double = hypocenter.GetDistance(Site, Model.DistanceType)
        Dim LogY As Double = a + b * hypocenter.Magnitud + c * Math.Log10(Math.Sqrt(R ^ 2 + h ^ 2)) + d * R _
                             + S0 * e0 + S1 * e1 + S2 * e2 + S3 * e3

        Dim VA As New VariableAleatoria(TipoDistribucion.LogNormal)
        VA.Central = Factor * 10 ^ LogY
        VA.Dispersion = Sigma
        Return VA
    End Function

End Module
