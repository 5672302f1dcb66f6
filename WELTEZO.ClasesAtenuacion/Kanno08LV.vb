Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.Seismicity
Imports WELTEZO.MiniGraph
Imports WELTEZO.RandomFunctions
Imports Crisis.Geometry
Imports System.Drawing

''' <summary>
''' The correction is keyed by period value rather than by index, because this model's 38 periods
''' differ from the 16 at which the correction values are tabulated.
''' </summary>
Public Class Kanno08LV
    Inherits BaseAttenuation
    Implements IAttenuationModel

    ''' <summary>
    ''' Shallow set, used when depth is at most 30. a1 scales magnitude, b1 scales distance, c1 is
    ''' the constant, and d1 scales the near-source length d1 * 10^(0.5 * Mag) that is added to
    ''' distance inside the logarithm.
    ''' </summary>
    Private Shared a1() As Double
    Private Shared b1() As Double
    Private Shared c1() As Double
    Private Shared d1() As Double
    ''' <summary>
    ''' Deeper set with the same roles as a1, b1 and c1, but with no near-source term.
    ''' </summary>
    Private Shared a2() As Double
    Private Shared b2() As Double
    Private Shared c2() As Double
    ''' <summary>
    ''' p and q form the base-10 site term p * log10(Vs30) + q, which is added to the median for
    ''' both depth sets.
    ''' </summary>
    Private Shared p() As Double
    Private Shared q() As Double
    Private Shared s1() As Double
    Private Shared s2() As Double
    ''' <summary>
    ''' Correction curve giving one value per period, filled by the shared constructor and sampled
    ''' at mvarPeriodo(I).
    ''' </summary>
    Private Shared LVCorrection As New Curva(2, Color.Red)

    ''' <summary>
    ''' Registers Eta and Vs30 under the keys that getAccelerationIndexedPeriod reads back. Vs30
    ''' enters log10 in the site term, so it must be positive.
    ''' </summary>
    Public Sub New()

        Dim Eta As New ParPrimitive("Eta", TipoParametro.TDouble, 0, 0.0, 1.0, Nothing)
        mvarParameters.Add("Eta", Eta)

        Dim vs30 As New ParPrimitive("Vs30", TipoParametro.TDouble, 900.0, 1.0E-20, 1.0E+20, Nothing)
        mvarParameters.Add(vs30.Name, vs30)

        ' Indices 1..38 are filled and index 0 is unused, matching the coefficient tables.
        ReDim mvarPeriodo(38)

        mvarPeriodo(1) = 0.0
        mvarPeriodo(2) = 0.05
        mvarPeriodo(3) = 0.06
        mvarPeriodo(4) = 0.07
        mvarPeriodo(5) = 0.08
        mvarPeriodo(6) = 0.09
        mvarPeriodo(7) = 0.1
        mvarPeriodo(8) = 0.11
        mvarPeriodo(9) = 0.12
        mvarPeriodo(10) = 0.13
        mvarPeriodo(11) = 0.15
        mvarPeriodo(12) = 0.17
        mvarPeriodo(13) = 0.2
        mvarPeriodo(14) = 0.22
        mvarPeriodo(15) = 0.25
        mvarPeriodo(16) = 0.3
        mvarPeriodo(17) = 0.35
        mvarPeriodo(18) = 0.4
        mvarPeriodo(19) = 0.45
        mvarPeriodo(20) = 0.5
        mvarPeriodo(21) = 0.6
        mvarPeriodo(22) = 0.7
        mvarPeriodo(23) = 0.8
        mvarPeriodo(24) = 0.9
        mvarPeriodo(25) = 1.0
        mvarPeriodo(26) = 1.1
        mvarPeriodo(27) = 1.2
        mvarPeriodo(28) = 1.3
        mvarPeriodo(29) = 1.5
        mvarPeriodo(30) = 1.7
        mvarPeriodo(31) = 2.0
        mvarPeriodo(32) = 2.2
        mvarPeriodo(33) = 2.5
        mvarPeriodo(34) = 3.0
        mvarPeriodo(35) = 3.5
        mvarPeriodo(36) = 4.0
        mvarPeriodo(37) = 4.5
        mvarPeriodo(38) = 5.0

    End Sub


    ''' <summary>
    ''' Runs once before the class is first used. It builds the correction curve first and then
    ''' sizes and fills the eleven tables, so all of these exist before any call to
    ''' getAccelerationIndexedPeriod.
    ''' </summary>
    Shared Sub New()
        Dim V(16) As Double
        Dim X(16) As Double

        ' These V values equal the Cm table of Garcia05LV, and X equals its period list, so both
        ' models carry the same correction data; here it is stored as a function of period.
        V(1) = -0.007183405
        V(2) = -0.007424549
        V(3) = -0.007628148
        V(4) = -0.007718496
        V(5) = -0.007605034
        V(6) = -0.006510148
        V(7) = -0.0061687
        V(8) = -0.00603903
        V(9) = -0.006114044
        V(10) = -0.006026285
        V(11) = -0.006218414
        V(12) = -0.006240585
        V(13) = -0.00642834
        V(14) = -0.006573726
        V(15) = -0.006467926
        V(16) = -0.006513132
        X(1) = 0.0
        X(2) = 0.04
        X(3) = 0.05
        X(4) = 0.075
        X(5) = 0.1
        X(6) = 0.2
        X(7) = 0.3
        X(8) = 0.4
        X(9) = 0.5
        X(10) = 0.752
        X(11) = 1.0
        X(12) = 1.493
        X(13) = 2.0
        X(14) = 3.0
        X(15) = 4.0
        X(16) = 5.0
        ' Must run before any GetY call; the shared constructor guarantees this.
        LVCorrection.SetValues(X, V, 16)

        ' Every table is dimensioned 0..38 to line up with mvarPeriodo; index 0 is never set and
        ' reads as zero.
        ReDim a1(38)
        ReDim b1(38)
        ReDim c1(38)
        ReDim d1(38)
        ReDim a2(38)
        ReDim b2(38)
        ReDim c2(38)
        ReDim p(38)
        ReDim q(38)
        ReDim s1(38)
        ReDim s2(38)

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
        ' s1 and s2, in base-10 log units, become the Dispersion of the lognormal result in
        ' natural-log units. They are picked by the same depth test as the median coefficients.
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


    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As PointType, ByVal hypocenter As Crisis2008.Seismicity.Hypocenter) As VariableAleatoria
        Dim Log10PGA As Double
        Dim LogSa As Double
        Dim VLIN As Double
        Dim Mag As Double
        Dim log10Cm As Double
        Dim Dist As Double
        Dim PROF As Double
        Dim Ve As Double
        Dim Vs30 As Double
        Dim CoefA As Double
        Dim Sa As VariableAleatoria
        Dim SalidaPeriodo As Double
        Dim SalidaLV As Double
        Dim CoefAMPLIFICACION As Double
        Dim razon As Double

        ' Needed for the site term. Eta is read later and only for the correction.
        Vs30 = CDbl(Me.Parameter("Vs30").Value)

        Mag = hypocenter.Magnitud
        Dist = hypocenter.GetDistance(Site, TipoDistancia.Rrup)

        PROF = hypocenter.GetProf(Site)
        Log10PGA = 0
        LogSa = 0
        VLIN = 0
        ' Exponent on magnitude in the near-source term. At Mag 6 the term becomes d1 * 1000,
        ' which is 5.5 for I = 1.
        CoefA = 0.5
        ' Depth chooses the coefficient set and its dispersion together; a depth of exactly 30
        ' uses the shallow set.
        If PROF <= 30 Then

            ' Example for I = 1, Mag 6, Dist 50: 3.36 - 0.155 - log10(55.5) + 0.26 = 3.36 - 0.155
            ' - 1.744 + 0.26 ≈ 1.721.
            Log10PGA = a1(I) * Mag + b1(I) * Dist - Math.Log10(Dist + d1(I) * Math.Pow(10, CoefA * Mag)) + c1(I)
            LogSa = s1(I)
        Else

            ' With no near-source term, this takes the log of Dist alone, so Dist must be above
            ' zero. For I = 1, Mag 6, Dist 100: 2.46 - 0.39 - 2 + 1.56 = 1.63.
            Log10PGA = a2(I) * Mag + b2(I) * Dist - Math.Log10(Dist) + c2(I)
            LogSa = s2(I)
        End If
        ' With the 900.0 passed for Vs30 and I = 1: -0.55 * 2.954 + 1.35 ≈ -0.275. This turns the
        ' shallow example's 1.721 into 1.446, a median of about 27.9 cm/s².
        log10Cm = p(I) * Math.Log10(Vs30) + q(I)
        Log10PGA = log10Cm + Log10PGA
        VLIN = Math.Pow(10, Log10PGA)
        Sa = New VariableAleatoria(TipoDistribucion.LogNormal)

        Sa.Central = VLIN
        ' For s1(1) = 0.37 this gives 0.37 * 2.3026 ≈ 0.852.
        Sa.Dispersion = LogSa * Math.Log(10.0)

        ' The lookup uses the period value, not index I, because the curve holds 16 periods and
        ' this model has 38.
        SalidaPeriodo = mvarPeriodo(I)
        SalidaLV = LVCorrection.GetY(SalidaPeriodo)
        Ve = CDbl(Parameter("Eta").Value)
        ' An exponent of e. It stays 0, a factor of 1, whenever the correction is skipped.
        CoefAMPLIFICACION = 0.0
        ' With Eta above zero, the correction applies only when PROF / Dist exceeds Eta. With Eta
        ' zero or less, it always applies.
        If Ve > 0 Then
            razon = 0.0
            ' Avoids dividing by zero. A Dist of 0 leaves the ratio at 0, which never exceeds a
            ' positive Eta.
            If Dist > 0 Then
                razon = PROF / Dist
            End If
            If razon <= Ve Then

            Else
                ' Example: a curve value of -0.0072 at Dist 50 gives an exponent of -0.36, a
                ' factor of about 0.698 on the median.
                CoefAMPLIFICACION = CoefAMPLIFICACION + SalidaLV * Dist
            End If
        Else
            CoefAMPLIFICACION = CoefAMPLIFICACION + SalidaLV * Dist
        End If
        ' Only the median is scaled; Dispersion keeps the value set from s1 or s2.
        Sa.Central = Sa.Central * Math.Exp(CoefAMPLIFICACION)

        Return Sa
    End Function

    Public ReadOnly Property BriefDescription() As String Implements IAttenuationModel.BriefDescription
        Get
            Return "Model by Kanno et al. (2006) for subduction zone earthquakes, with ground-motion correction derived for intermediate-depth earthquakes in Laguna Verde"
        End Get
    End Property

    Public ReadOnly Property DistanceType() As Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            Return TipoDistancia.Rrup
        End Get
    End Property


    Public ReadOnly Property MaximumValidDistance() As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            Return 400
        End Get
    End Property

    Public ReadOnly Property MaximumValidMagnitude() As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            Return 8
        End Get
    End Property

    Public ReadOnly Property MinimumValidDistance() As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            ' Reported lower distance bound. The deeper branch needs Dist above zero, and 1
            ' satisfies that.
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
            Return "Kanno08-LV"
        End Get

    End Property


    Public ReadOnly Property TectonicRegion() As TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Subduction
        End Get
    End Property

    Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            ' Matches the LogNormal type of the VariableAleatoria built in
            ' getAccelerationIndexedPeriod.
            Return TipoDistribucion.LogNormal
        End Get
    End Property
End Class
