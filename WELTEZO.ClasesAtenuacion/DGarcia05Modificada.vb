' Predicts horizontal spectral acceleration for intra-slab subduction events from magnitude, focal
' distance and focal depth, and returns it as a lognormal random variable. A shared constructor
' fills six shared coefficient tables once, indexed 1 to 16, and each instance constructor fills
' its own period table with the same indexes. getAccelerationIndexedPeriod takes a period index,
' reads the row of coefficients at that index, evaluates a log10 formula and wraps the result with
' the row's sigma. The read-only properties report the model's fixed metadata: regime, distance
' type, valid ranges, units and residual distribution.
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports WELTEZO.RandomFunctions
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis.Geometry
Imports Crisis2008.Seismicity

''' <summary>
''' Ground-motion prediction model for horizontal spectral accelerations proposed
''' by García et al., 2005, for intra-slab subduction earthquakes.
''' </summary>
<Serializable()> _
Public Class DGarcia05Modificada

    Inherits BaseAttenuation
    Implements IAttenuationModel

    ''' <summary>
    ''' Arrays are declared with upper bound NumPeriodo, so each holds indexes 0 to 16; only 1 to 16
    ''' are filled, and index 0 keeps zeros.
    ''' </summary>
    Const NumPeriodo As Integer = 16
    Private Shared Coef_1(NumPeriodo) As Double
    Private Shared Coef_2(NumPeriodo) As Double
    Private Shared Coef_3(NumPeriodo) As Double
    Private Shared Coef_4(NumPeriodo) As Double
    Private Shared Coef_5(NumPeriodo) As Double
    Private Shared Coef_Sigma(NumPeriodo) As Double 'estándar

    ''' <summary>
    ''' Runs once before first use of the class, so every instance reads the same coefficients.
    ''' </summary>
    Shared Sub New()
        'coeficientes deducidos con subducción profunda
        Coef_1(1) = -0.2
        Coef_2(1) = 0.59
        Coef_3(1) = -0.0039

        Coef_4(1) = 1.0
        Coef_5(1) = 0.008
        Coef_Sigma(1) = 0.645

        Coef_1(2) = 0.03
        Coef_2(2) = 0.59
        Coef_3(2) = -0.0043

        Coef_4(2) = 1.0
        Coef_5(2) = 0.007
        Coef_Sigma(2) = 0.737

        Coef_1(3) = 0.1
        Coef_2(3) = 0.58
        Coef_3(3) = -0.0043

        Coef_4(3) = 1.0
        Coef_5(3) = 0.008
        Coef_Sigma(3) = 0.783

        Coef_1(4) = 0.2
        Coef_2(4) = 0.57
        Coef_3(4) = -0.0043

        Coef_4(4) = 1.0
        Coef_5(4) = 0.008
        Coef_Sigma(4) = 0.783

        Coef_1(5) = 0.4
        Coef_2(5) = 0.55
        Coef_3(5) = -0.0041

        Coef_4(5) = 1.0
        Coef_5(5) = 0.008
        Coef_Sigma(5) = 0.76

        Coef_1(6) = 0.05
        Coef_2(6) = 0.59
        Coef_3(6) = -0.0037

        Coef_4(6) = 1.0
        Coef_5(6) = 0.007
        Coef_Sigma(6) = 0.645

        Coef_1(7) = -0.3
        Coef_2(7) = 0.63
        Coef_3(7) = -0.0033

        Coef_4(7) = 1.0
        Coef_5(7) = 0.005
        Coef_Sigma(7) = 0.645

        Coef_1(8) = -0.6
        Coef_2(8) = 0.64
        Coef_3(8) = -0.0028

        Coef_4(8) = 1.0
        Coef_5(8) = 0.005
        Coef_Sigma(8) = 0.622

        Coef_1(9) = -0.8
        Coef_2(9) = 0.67
        Coef_3(9) = -0.0024

        Coef_4(9) = 1.0
        Coef_5(9) = 0.004
        Coef_Sigma(9) = 0.599

        Coef_1(10) = -1.3
        Coef_2(10) = 0.71
        Coef_3(10) = -0.002

        Coef_4(10) = 1.0
        Coef_5(10) = 0.004
        Coef_Sigma(10) = 0.622

        Coef_1(11) = -1.7
        Coef_2(11) = 0.75
        Coef_3(11) = -0.0017

        Coef_4(11) = 1.0
        Coef_5(11) = 0.003
        Coef_Sigma(11) = 0.645

        Coef_1(12) = -2.3
        Coef_2(12) = 0.81
        Coef_3(12) = -0.0014

        Coef_4(12) = 1.0
        Coef_5(12) = 0.002
        Coef_Sigma(12) = 0.645

        Coef_1(13) = -2.7
        Coef_2(13) = 0.85
        Coef_3(13) = -0.0012

        Coef_4(13) = 1.0
        Coef_5(13) = 0.001
        Coef_Sigma(13) = 0.599

        Coef_1(14) = -3.3
        Coef_2(14) = 0.89
        Coef_3(14) = -0.0009

        Coef_4(14) = 1.0
        Coef_5(14) = 0.001
        Coef_Sigma(14) = 0.599

        Coef_1(15) = -3.9
        Coef_2(15) = 0.94
        Coef_3(15) = -0.0008

        Coef_4(15) = 1.0
        Coef_5(15) = 0.001
        Coef_Sigma(15) = 0.576

        Coef_1(NumPeriodo) = -4.3
        Coef_2(NumPeriodo) = 0.97
        Coef_3(NumPeriodo) = -0.0007

        Coef_4(NumPeriodo) = 1.0
        Coef_5(NumPeriodo) = 0.001
        Coef_Sigma(NumPeriodo) = 0.576

        'Truncate for a maximum value of 0.006
        For I As Integer = 1 To NumPeriodo
            ' Caps the depth coefficient at 0.006 for the values above.
            Coef_5(I) = Math.Min(Coef_5(I), 0.006)
        Next


        'Values computed with nonlinear mixed effects optimization routines
        Coef_5(1) = 0.0067
        Coef_5(2) = 0.007
        Coef_5(3) = 0.008
        Coef_5(4) = 0.008
        Coef_5(5) = 0.008
        Coef_5(6) = 0.007
        Coef_5(7) = 0.0054
        Coef_5(8) = 0.0053
        Coef_5(9) = 0.004
        Coef_5(10) = 0.004
        Coef_5(11) = 0.003
        Coef_5(12) = 0.002
        Coef_5(13) = 0.0006
        Coef_5(14) = 0.0008
        Coef_5(15) = 0.001
        Coef_5(NumPeriodo) = 0.001

        For I As Integer = 1 To NumPeriodo
            ' The depth coefficient is capped at 0.006 after the last assignment. Rows 3, 4 and 5
            ' (0.008) and rows 1, 2 and 6 (0.0067, 0.007) become 0.006, while rows 7 to 16 keep
            ' their values. BriefDescription reports this cap.
            Coef_5(I) = Math.Min(Coef_5(I), 0.006)
        Next
    End Sub

    Public Sub New()
        mvarUserName = "Empty name"
        ' Sized like the coefficient tables so that mvarPeriodo(I) and Coef_x(I) refer to the same
        ' row; index 0 is left at zero.
        ReDim mvarPeriodo(NumPeriodo)
        mvarPeriodo(1) = 0.0
        mvarPeriodo(2) = 0.04
        mvarPeriodo(3) = 0.05
        mvarPeriodo(4) = 0.075
        mvarPeriodo(5) = 0.1
        mvarPeriodo(6) = 0.2
        mvarPeriodo(7) = 0.3
        mvarPeriodo(8) = 0.4
        mvarPeriodo(9) = 0.5
        mvarPeriodo(10) = 0.75
        mvarPeriodo(11) = 1.0
        mvarPeriodo(12) = 1.5
        mvarPeriodo(13) = 2.0
        mvarPeriodo(14) = 3.0
        mvarPeriodo(15) = 4.0
        mvarPeriodo(NumPeriodo) = 5.0
    End Sub


    Public ReadOnly Property TectonicRegion() As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            Return Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime.Subduction
        End Get
    End Property

    Public ReadOnly Property ShortName() As String Implements IAttenuationModel.ShortName
        Get
            Return "García et al. (2005) modified"
        End Get
    End Property

    Public ReadOnly Property DistanceType() As Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            ' Focal distance is also the distance that getAccelerationIndexedPeriod requests from
            ' the hypocenter.
            Return Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia.Focal
        End Get
    End Property

    Public ReadOnly Property MinimumValidDistance() As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            Return 0.1
        End Get
    End Property
    Public ReadOnly Property MaximumValidDistance() As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            Return 400
        End Get
    End Property

    Public ReadOnly Property MaximumValidMagnitude() As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            Return 8.0
        End Get
    End Property

    Public ReadOnly Property MinimumValidMagnitude() As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            Return 5.0
        End Get
    End Property

    Public ReadOnly Property OriginalUnits() As String Implements IAttenuationModel.OriginalUnits
        Get
            ' getAccelerationIndexedPeriod returns the central value in these units, as 10 raised
            ' to the fitted log10 value.
            Return "cm/s/s"
        End Get
    End Property

    Public ReadOnly Property BriefDescription() As String Implements IAttenuationModel.BriefDescription
        Get
            Return "Ground-motion prediction model for the horizontal spectral acceleration produced by intra-slab subduction earthquakes, obtained with intermediate-depth Mexican earthquakes. This version truncates the depth-related coeffcient (C5) to a maximum value of 0.006"
        End Get
    End Property

    Public ReadOnly Property ResidualDistribution() As WELTEZO.RandomFunctions.TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.Lognormal
        End Get
    End Property

    Public ReadOnly Property PhysicalDimension() As Crisis2008.NewAttenuation.DimensionClasses.Dimensione Implements IAttenuationModel.PhysicalDimension
        Get
            Return New Acceleration
        End Get
    End Property


    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As Crisis.Geometry.PointType, ByVal hypocenter As Hypocenter) As VariableAleatoria
        Dim log10Sa As Double
        Dim depth As Double
        Dim hDUR As Double
        Dim d As Double

        Dim Mw As Double = hypocenter.Magnitud
        depth = 0

        '---- Calculo de las proyecciones
        depth = hypocenter.GetProf(Site)
        Dim r As Double = hypocenter.GetDistance(Site, Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia.Focal)

        ' This magnitude-dependent term is added to r in quadrature, so d never falls below hDUR,
        ' even when r is near zero. For Mw 6 it is 0.0075 times 10 to the power 3.042, about 8.26.
        hDUR = 0.0075 * (10 ^ (0.507 * Mw))
        d = Math.Sqrt(r ^ 2 + hDUR ^ 2)

        Dim rnd As New VariableAleatoria(TipoDistribucion.Lognormal)

        ' Worked example with I = 11, Mw 6, r 100 and depth 50. Here d is about 100.34, so log10Sa
        ' = -1.7 + 4.5 - 0.0017*100.34 - log10(100.34) + 0.003*50, which is about 0.778. The
        ' central value is then about 6.0 cm/s/s.
        log10Sa = Coef_1(I) + Coef_2(I) * Mw + Coef_3(I) * d - Coef_4(I) * Math.Log10(d) + Coef_5(I) * depth

        rnd.Central = 10 ^ log10Sa
        ' The sigma for the row is passed unchanged as the dispersion of the lognormal variable.
        rnd.Dispersion = Coef_Sigma(I)
        Return rnd
    End Function

End Class
