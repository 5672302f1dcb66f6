Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.Seismicity
Imports Crisis.Geometry
Imports WELTEZO.RandomFunctions


''' <summary>
''' Implementación del modelo de Kanno et al. (2006)
''' </summary>
Public Class Kanno08
    Inherits BaseAttenuation
    Implements IAttenuationModel


    ''' <summary>
    ''' Coefficient tables indexed by period position 1 to 38, aligned with mvarPeriodo. Index 0 is
    ''' never assigned and stays 0. The a1, b1, c1, d1 and s1 tables serve events at depth 30 or
    ''' less; a2, b2, c2 and s2 serve deeper events; p and q form the Vs30 site term used for both.
    ''' </summary>
    Shared a1(38), b1(38), c1(38), d1(38), a2(38), b2(38), c2(38), p(38), q(38), s1(38), s2(38) As Double

    Shared Sub New()
        a1(1) = 0.56
        a1(2) = 0.54
        a1(3) = 0.54
        a1(4) = 0.53
        a1(5) = 0.52
        a1(6) = 0.52
        a1(7) = 0.52
        a1(8) = 0.5
        a1(9) = 0.51
        a1(10) = 0.51
        a1(11) = 0.52
        a1(12) = 0.53
        a1(13) = 0.54
        a1(14) = 0.54
        a1(15) = 0.54
        a1(16) = 0.56
        a1(17) = 0.56
        a1(18) = 0.58
        a1(19) = 0.59
        a1(20) = 0.59
        a1(21) = 0.62
        a1(22) = 0.63
        a1(23) = 0.65
        a1(24) = 0.68
        a1(25) = 0.71
        a1(26) = 0.72
        a1(27) = 0.73
        a1(28) = 0.74
        a1(29) = 0.77
        a1(30) = 0.79
        a1(31) = 0.8
        a1(32) = 0.82
        a1(33) = 0.84
        a1(34) = 0.86
        a1(35) = 0.9
        a1(36) = 0.92
        a1(37) = 0.94
        a1(38) = 0.92

        b1(1) = -0.0031
        b1(2) = -0.0035
        b1(3) = -0.0037
        b1(4) = -0.0039
        b1(5) = -0.004
        b1(6) = -0.0041
        b1(7) = -0.0041
        b1(8) = -0.004
        b1(9) = -0.004
        b1(10) = -0.0039
        b1(11) = -0.0038
        b1(12) = -0.0037
        b1(13) = -0.0034
        b1(14) = -0.0032
        b1(15) = -0.0029
        b1(16) = -0.0026
        b1(17) = -0.0024
        b1(18) = -0.0021
        b1(19) = -0.0019
        b1(20) = -0.0016
        b1(21) = -0.0014
        b1(22) = -0.0012
        b1(23) = -0.0011
        b1(24) = -0.0009
        b1(25) = -0.0009
        b1(26) = -0.0007
        b1(27) = -0.0006
        b1(28) = -0.0006
        b1(29) = -0.0005
        b1(30) = -0.0005
        b1(31) = -0.0004
        b1(32) = -0.0004
        b1(33) = -0.0003
        b1(34) = -0.0002
        b1(35) = -0.0003
        b1(36) = -0.0005
        b1(37) = -0.0007
        b1(38) = -0.0004

        c1(1) = 0.26
        c1(2) = 0.48
        c1(3) = 0.57
        c1(4) = 0.67
        c1(5) = 0.75
        c1(6) = 0.8
        c1(7) = 0.85
        c1(8) = 0.96
        c1(9) = 0.93
        c1(10) = 0.91
        c1(11) = 0.89
        c1(12) = 0.84
        c1(13) = 0.76
        c1(14) = 0.73
        c1(15) = 0.66
        c1(16) = 0.51
        c1(17) = 0.42
        c1(18) = 0.26
        c1(19) = 0.13
        c1(20) = 0.04
        c1(21) = -0.22
        c1(22) = -0.37
        c1(23) = -0.54
        c1(24) = -0.8
        c1(25) = -1.04
        c1(26) = -1.19
        c1(27) = -1.32
        c1(28) = -1.44
        c1(29) = -1.7
        c1(30) = -1.89
        c1(31) = -2.08
        c1(32) = -2.24
        c1(33) = -2.46
        c1(34) = -2.72
        c1(35) = -2.99
        c1(36) = -3.21
        c1(37) = -3.39
        c1(38) = -3.35

        d1(1) = 0.0055
        d1(2) = 0.0061
        d1(3) = 0.0065
        d1(4) = 0.0066
        d1(5) = 0.0069
        d1(6) = 0.0071
        d1(7) = 0.0073
        d1(8) = 0.0061
        d1(9) = 0.0062
        d1(10) = 0.0062
        d1(11) = 0.006
        d1(12) = 0.0056
        d1(13) = 0.0053
        d1(14) = 0.0048
        d1(15) = 0.0044
        d1(16) = 0.0039
        d1(17) = 0.0036
        d1(18) = 0.0033
        d1(19) = 0.003
        d1(20) = 0.0022
        d1(21) = 0.0025
        d1(22) = 0.0022
        d1(23) = 0.002
        d1(24) = 0.0019
        d1(25) = 0.0021
        d1(26) = 0.0018
        d1(27) = 0.0014
        d1(28) = 0.0014
        d1(29) = 0.0017
        d1(30) = 0.0019
        d1(31) = 0.002
        d1(32) = 0.0022
        d1(33) = 0.0023
        d1(34) = 0.0021
        d1(35) = 0.0032
        d1(36) = 0.0045
        d1(37) = 0.0064
        d1(38) = 0.003

        a2(1) = 0.41
        a2(2) = 0.39
        a2(3) = 0.39
        a2(4) = 0.38
        a2(5) = 0.38
        a2(6) = 0.38
        a2(7) = 0.38
        a2(8) = 0.38
        a2(9) = 0.38
        a2(10) = 0.38
        a2(11) = 0.39
        a2(12) = 0.4
        a2(13) = 0.4
        a2(14) = 0.4
        a2(15) = 0.41
        a2(16) = 0.43
        a2(17) = 0.43
        a2(18) = 0.45
        a2(19) = 0.46
        a2(20) = 0.47
        a2(21) = 0.49
        a2(22) = 0.51
        a2(23) = 0.53
        a2(24) = 0.56
        a2(25) = 0.57
        a2(26) = 0.59
        a2(27) = 0.6
        a2(28) = 0.62
        a2(29) = 0.64
        a2(30) = 0.66
        a2(31) = 0.68
        a2(32) = 0.69
        a2(33) = 0.71
        a2(34) = 0.73
        a2(35) = 0.75
        a2(36) = 0.77
        a2(37) = 0.79
        a2(38) = 0.82

        b2(1) = -0.0039
        b2(2) = -0.004
        b2(3) = -0.0041
        b2(4) = -0.0042
        b2(5) = -0.0042
        b2(6) = -0.0043
        b2(7) = -0.0043
        b2(8) = -0.0044
        b2(9) = -0.0044
        b2(10) = -0.0044
        b2(11) = -0.0044
        b2(12) = -0.0043
        b2(13) = -0.0042
        b2(14) = -0.0041
        b2(15) = -0.004
        b2(16) = -0.0038
        b2(17) = -0.0036
        b2(18) = -0.0034
        b2(19) = -0.0032
        b2(20) = -0.003
        b2(21) = -0.0028
        b2(22) = -0.0026
        b2(23) = -0.0025
        b2(24) = -0.0023
        b2(25) = -0.0022
        b2(26) = -0.0022
        b2(27) = -0.0021
        b2(28) = -0.002
        b2(29) = -0.002
        b2(30) = -0.0017
        b2(31) = -0.0017
        b2(32) = -0.0017
        b2(33) = -0.0017
        b2(34) = -0.0017
        b2(35) = -0.0017
        b2(36) = -0.0016
        b2(37) = -0.0016
        b2(38) = -0.0017

        c2(1) = 1.56
        c2(2) = 1.76
        c2(3) = 1.86
        c2(4) = 1.96
        c2(5) = 2.03
        c2(6) = 2.08
        c2(7) = 2.12
        c2(8) = 2.14
        c2(9) = 2.14
        c2(10) = 2.13
        c2(11) = 2.12
        c2(12) = 2.08
        c2(13) = 2.02
        c2(14) = 1.99
        c2(15) = 1.88
        c2(16) = 1.75
        c2(17) = 1.62
        c2(18) = 1.49
        c2(19) = 1.33
        c2(20) = 1.19
        c2(21) = 0.95
        c2(22) = 0.72
        c2(23) = 0.49
        c2(24) = 0.27
        c2(25) = 0.08
        c2(26) = -0.08
        c2(27) = -0.24
        c2(28) = -0.4
        c2(29) = -0.63
        c2(30) = -0.83
        c2(31) = -1.12
        c2(32) = -1.27
        c2(33) = -1.48
        c2(34) = -1.72
        c2(35) = -1.97
        c2(36) = -2.22
        c2(37) = -2.45
        c2(38) = -2.7

        p(1) = -0.55
        p(2) = -0.32
        p(3) = -0.26
        p(4) = -0.24
        p(5) = -0.26
        p(6) = -0.29
        p(7) = -0.32
        p(8) = -0.35
        p(9) = -0.39
        p(10) = -0.43
        p(11) = -0.53
        p(12) = -0.61
        p(13) = -0.68
        p(14) = -0.72
        p(15) = -0.75
        p(16) = -0.8
        p(17) = -0.85
        p(18) = -0.87
        p(19) = -0.89
        p(20) = -0.91
        p(21) = -0.92
        p(22) = -0.96
        p(23) = -0.98
        p(24) = -0.97
        p(25) = -0.93
        p(26) = -0.92
        p(27) = -0.91
        p(28) = -0.88
        p(29) = -0.85
        p(30) = -0.83
        p(31) = -0.78
        p(32) = -0.76
        p(33) = -0.72
        p(34) = -0.68
        p(35) = -0.66
        p(36) = -0.62
        p(37) = -0.6
        p(38) = -0.59


        q(1) = 1.35
        q(2) = 0.8
        q(3) = 0.65
        q(4) = 0.6
        q(5) = 0.64
        q(6) = 0.72
        q(7) = 0.78
        q(8) = 0.84
        q(9) = 0.94
        q(10) = 1.04
        q(11) = 1.28
        q(12) = 1.47
        q(13) = 1.65
        q(14) = 1.74
        q(15) = 1.82
        q(16) = 1.96
        q(17) = 2.09
        q(18) = 2.13
        q(19) = 2.18
        q(20) = 2.25
        q(21) = 2.3
        q(22) = 2.41
        q(23) = 2.46
        q(24) = 2.44
        q(25) = 2.32
        q(26) = 2.3
        q(27) = 2.26
        q(28) = 2.2
        q(29) = 2.12
        q(30) = 2.06
        q(31) = 1.92
        q(32) = 1.88
        q(33) = 1.8
        q(34) = 1.7
        q(35) = 1.64
        q(36) = 1.54
        q(37) = 1.5
        q(38) = 1.46

        ' s1 is the dispersion for depth up to 30 and s2 for deeper events. Both are in base-10
        ' log units and are converted to natural-log units for the Dispersion of the result.
        s1(1) = 0.37
        s1(2) = 0.37
        s1(3) = 0.38
        s1(4) = 0.38
        s1(5) = 0.39
        s1(6) = 0.4
        s1(7) = 0.4
        s1(8) = 0.4
        s1(9) = 0.4
        s1(10) = 0.4
        s1(11) = 0.41
        s1(12) = 0.41
        s1(13) = 0.4
        s1(14) = 0.4
        s1(15) = 0.4
        s1(16) = 0.39
        s1(17) = 0.4
        s1(18) = 0.4
        s1(19) = 0.41
        s1(20) = 0.41
        s1(21) = 0.41
        s1(22) = 0.41
        s1(23) = 0.41
        s1(24) = 0.41
        s1(25) = 0.41
        s1(26) = 0.41
        s1(27) = 0.41
        s1(28) = 0.41
        s1(29) = 0.4
        s1(30) = 0.39
        s1(31) = 0.39
        s1(32) = 0.38
        s1(33) = 0.38
        s1(34) = 0.38
        s1(35) = 0.37
        s1(36) = 0.38
        s1(37) = 0.38
        s1(38) = 0.38

        s2(1) = 0.4
        s2(2) = 0.42
        s2(3) = 0.43
        s2(4) = 0.45
        s2(5) = 0.45
        s2(6) = 0.46
        s2(7) = 0.46
        s2(8) = 0.46
        s2(9) = 0.46
        s2(10) = 0.46
        s2(11) = 0.46
        s2(12) = 0.45
        s2(13) = 0.44
        s2(14) = 0.43
        s2(15) = 0.42
        s2(16) = 0.42
        s2(17) = 0.41
        s2(18) = 0.41
        s2(19) = 0.41
        s2(20) = 0.4
        s2(21) = 0.4
        s2(22) = 0.4
        s2(23) = 0.4
        s2(24) = 0.4
        s2(25) = 0.41
        s2(26) = 0.41
        s2(27) = 0.41
        s2(28) = 0.41
        s2(29) = 0.41
        s2(30) = 0.4
        s2(31) = 0.4
        s2(32) = 0.4
        s2(33) = 0.39
        s2(34) = 0.39
        s2(35) = 0.38
        s2(36) = 0.37
        s2(37) = 0.36
        s2(38) = 0.35
    End Sub
    Public Sub New()
        ' Vs30 defaults to 900 and is bounded to a positive range, which keeps Math.Log10(Vs30) in
        ' the site term finite.
        Dim par As New ParPrimitive("Vs30", TipoParametro.TDouble, 900.0, 1.0E-20, 1.0E+20, Nothing)
        MyBase.mvarParameters.Add(par.Name, par)

        ' ReDim to 38 gives indices 0 to 38; only positions 1 to 38 are filled, so index 0 carries
        ' no coefficients.
        ReDim MyBase.mvarPeriodo(38)
        ' Position 1 is period 0; every coefficient array uses index 1 for this same column.
        MyBase.mvarPeriodo(1) = 0
        MyBase.mvarPeriodo(2) = 0.05
        MyBase.mvarPeriodo(3) = 0.06
        MyBase.mvarPeriodo(4) = 0.07
        MyBase.mvarPeriodo(5) = 0.08
        MyBase.mvarPeriodo(6) = 0.09
        MyBase.mvarPeriodo(7) = 0.1
        MyBase.mvarPeriodo(8) = 0.11
        MyBase.mvarPeriodo(9) = 0.12
        MyBase.mvarPeriodo(10) = 0.13
        MyBase.mvarPeriodo(11) = 0.15
        MyBase.mvarPeriodo(12) = 0.17
        MyBase.mvarPeriodo(13) = 0.2
        MyBase.mvarPeriodo(14) = 0.22
        MyBase.mvarPeriodo(15) = 0.25
        MyBase.mvarPeriodo(16) = 0.3
        MyBase.mvarPeriodo(17) = 0.35
        MyBase.mvarPeriodo(18) = 0.4
        MyBase.mvarPeriodo(19) = 0.45
        MyBase.mvarPeriodo(20) = 0.5
        MyBase.mvarPeriodo(21) = 0.6
        MyBase.mvarPeriodo(22) = 0.7
        MyBase.mvarPeriodo(23) = 0.8
        MyBase.mvarPeriodo(24) = 0.9
        MyBase.mvarPeriodo(25) = 1
        MyBase.mvarPeriodo(26) = 1.1
        MyBase.mvarPeriodo(27) = 1.2
        MyBase.mvarPeriodo(28) = 1.3
        MyBase.mvarPeriodo(29) = 1.5
        MyBase.mvarPeriodo(30) = 1.7
        MyBase.mvarPeriodo(31) = 2
        MyBase.mvarPeriodo(32) = 2.2
        MyBase.mvarPeriodo(33) = 2.5
        MyBase.mvarPeriodo(34) = 3
        MyBase.mvarPeriodo(35) = 3.5
        MyBase.mvarPeriodo(36) = 4
        MyBase.mvarPeriodo(37) = 4.5
        MyBase.mvarPeriodo(38) = 5
    End Sub

    Public ReadOnly Property BriefDescription() As String Implements IAttenuationModel.BriefDescription
        Get
            Return "Model by Kanno et al. (2006) for subduction zone earthquakes"
        End Get
    End Property

    Public ReadOnly Property DistanceType() As TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            ' This must match the distance type requested in getAccelerationIndexedPeriod. Both
            ' use Focal.
            Return TipoDistancia.Focal
        End Get
    End Property

    ''' <summary>
    ''' The distance and magnitude limits are only reported here; getAccelerationIndexedPeriod does
    ''' not check L or M against them.
    ''' </summary>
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

    Public ReadOnly Property MinimumValidDistance() As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property MinimumValidMagnitude() As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            Return 5.5
        End Get
    End Property

    Public ReadOnly Property OriginalUnits() As String Implements IAttenuationModel.OriginalUnits
        Get
            ' The median built from 10 ^ logY is expressed in these units.
            Return "cm/sec2"
        End Get
    End Property

    Public ReadOnly Property PhysicalDimension() As Dimensione Implements IAttenuationModel.PhysicalDimension
        Get
            Return New Acceleration
        End Get
    End Property

    Public ReadOnly Property ShortName() As String Implements IAttenuationModel.ShortName
        Get
            Return "Kanno08"
        End Get
    End Property

    Public ReadOnly Property TectonicRegion() As TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Subduction
        End Get
    End Property

    Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.Lognormal
        End Get
    End Property

    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As PointType, ByVal hypocenter As Hypocenter) As VariableAleatoria
        Dim depth, M, L As Double
        ' Vs30 is read from the parameter collection on each call, so a change to the parameter
        ' takes effect on the next evaluation without rebuilding the model.
        Dim Vs30 As Double = CDbl(Me.Parameter("Vs30").Value)
        M = hypocenter.Magnitud
        ' The focal distance L feeds both the linear b term and the logarithmic term, so it must
        ' be positive for the logarithms to stay finite.
        L = hypocenter.GetDistance(Site, TipoDistancia.Focal)
        ' The depth decides which coefficient set is used, so its value chooses between two
        ' different curves.
        depth = hypocenter.GetProf(Site)
        Dim medianIntensit As Double = 0.0
        Dim residual As Double = 0.0
        Dim Intensity As VariableAleatoria
        Dim logY As Double = 0.0

        ' Magnitude scaling of the near-source term in the shallow equation. For M = 7, 10 ^ (0.5
        ' * 7) is about 3162; multiplied by d1(1) = 0.0055, that adds about 17.4 to L inside the
        ' logarithm, so at very short distances log10 tends to log10(17.4) instead of dropping
        ' toward zero.
        Dim C7 As Double = 0.5

        ' Depth exactly 30 takes the shallow branch; anything deeper uses the second coefficient
        ' set.
        If depth <= 30.0 Then
            ' Example with I = 1, M = 7, L = 100 and depth 20: 0.56*7 = 3.92, -0.0031*100 = -0.31,
            ' -log10(100 + 17.39) = -2.0696, plus 0.26, giving logY of about 1.800. Every d1 entry
            ' is positive, so the logarithm's argument stays above L.
            logY = Me.a1(I) * M + Me.b1(I) * L - Math.Log10(L + Me.d1(I) * 10 ^ (C7 * M)) + Me.c1(I)
            residual = Me.s1(I)
        Else
            '/* use eq (4) "log10(L)" should be controlled. At the section for interface and intra events, Kanno
            '+ et al. (2006) did not use log10 but just L */
            logY = Me.a2(I) * M + Me.b2(I) * L - Math.Log10(L) + Me.c2(I)
            ' The deep scatter table is paired with the deep equation; using s1 here would
            ' misstate the spread of deep events.
            residual = Me.s2(I)
        End If

        ' The site term is linear in log10(Vs30). Continuing the example with the default Vs30 of
        ' 900: -0.55 * 2.954 + 1.35 gives about -0.275.
        Dim PeriodSiteTerm As Double = Me.p(I) * Math.Log10(Vs30) + Me.q(I)
        logY = PeriodSiteTerm + logY
        ' Converts from base-10 log to the median in the original units. In the example, 1.800 -
        ' 0.275 = 1.526, so the median is 10 ^ 1.526, about 33.5 cm/sec2.
        medianIntensit = 10 ^ logY

        ' The distribution type matches ResidualDistribution, so callers treat Central as a median
        ' and Dispersion as a log standard deviation.
        Intensity = New VariableAleatoria(TipoDistribucion.Lognormal)
        Intensity.Central = medianIntensit
        ' The scatter from the coefficient table is converted from base-10 to natural-log units.
        Intensity.Dispersion = residual * Math.Log(10.0)

        ' A new VariableAleatoria is created on every call, so callers can change the returned
        ' value without affecting later evaluations.
        Return Intensity
    End Function
End Class
