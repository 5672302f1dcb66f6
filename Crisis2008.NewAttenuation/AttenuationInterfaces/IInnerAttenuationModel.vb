' Declares the contract for a model that returns, as a random variable, the response at a site for
' a given period and hypocenter, with read-only descriptors of the distance type, validity ranges,
' units and residual distribution it assumes.
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.NewAttenuation.Parameters
Imports WELTEZO.RandomFunctions
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.Seismicity
Imports Crisis.Geometry

Namespace AttenuationInterfaces
Public Interface IInnerAttenuationModel
    ' It is used to consider the probability of a random variable
    Function getAcceleration(ByVal Period As Double, ByVal SiteKn As PointType, ByVal SiteInDegrees As PointType, ByVal hypocenter As Hypocenter) As VariableAleatoria

    ReadOnly Property DistanceType() As TipoDistancia
    ReadOnly Property TectonicRegion() As TectonicRegime

    ReadOnly Property OriginalUnits() As String

    ''' <summary>
    ''' Each validity range is a pair of bounds, and nothing in the interface requires Min to be at
    ''' most Max.
    ''' </summary>
    ReadOnly Property MaximumValidDistance() As Double
    ReadOnly Property MinimumValidDistance() As Double

    ReadOnly Property MinimumValidMagnitude() As Double
    ReadOnly Property MaximumValidMagnitude() As Double

    ReadOnly Property ShortName() As String
    ReadOnly Property BriefDescription() As String
    ReadOnly Property PhysicalDimension() As Dimensione

    ReadOnly Property ResidualDistribution() As TipoDistribucion

End Interface
End Namespace
