Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.NewAttenuation.AttenuationClasses

Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.NewAttenuation
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis.Geometry
Imports Crisis2008.Seismicity
Imports WELTEZO.RandomFunctions

<Serializable()> _
Public Class Arroyoetal10
    Inherits BaseAttenuation
    Implements IAttenuationModel

    ''' <summary>
    ''' Coefficient tables shared by all instances, with one row per period index. a_1 to a_3 enter
    ''' the median, a_4 scales the distances passed to E1, and v_t becomes the dispersion. Index 0
    ''' is allocated but never set, so it stays zero.
    ''' </summary>
    Shared a_1(), a_2(), a_3(), a_4(), v_t() As Double
    ''' <summary>
    ''' Upper index of every table; the period list and all five coefficient arrays are sized with
    ''' it, so adding a period means raising this and adding a row to each array.
    ''' </summary>
    Shared num_parametro As Integer = 57

    Public Sub New()
        mvarUserName = ""
        ReDim mvarPeriodo(num_parametro)

        ' The list starts at index 1 with period 0; element 0 from the ReDim is left at zero.
        mvarPeriodo(1) = 0.0
        mvarPeriodo(2) = 0.04
        mvarPeriodo(3) = 0.045
        mvarPeriodo(4) = 0.05
        mvarPeriodo(5) = 0.055
        mvarPeriodo(6) = 0.06
        mvarPeriodo(7) = 0.065
        mvarPeriodo(8) = 0.07
        mvarPeriodo(9) = 0.075
        mvarPeriodo(10) = 0.08
        mvarPeriodo(11) = 0.085
        mvarPeriodo(12) = 0.09
        mvarPeriodo(13) = 0.095
        mvarPeriodo(14) = 0.1
        mvarPeriodo(15) = 0.12
        mvarPeriodo(16) = 0.14
        mvarPeriodo(17) = 0.16
        mvarPeriodo(18) = 0.18
        mvarPeriodo(19) = 0.2
        mvarPeriodo(20) = 0.22
        mvarPeriodo(21) = 0.24
        mvarPeriodo(22) = 0.26
        mvarPeriodo(23) = 0.28
        mvarPeriodo(24) = 0.3
        mvarPeriodo(25) = 0.32
        mvarPeriodo(26) = 0.34
        mvarPeriodo(27) = 0.36
        mvarPeriodo(28) = 0.38
        mvarPeriodo(29) = 0.4
        mvarPeriodo(30) = 0.45
        mvarPeriodo(31) = 0.5
        mvarPeriodo(32) = 0.55
        mvarPeriodo(33) = 0.6
        mvarPeriodo(34) = 0.65
        mvarPeriodo(35) = 0.7
        mvarPeriodo(36) = 0.75
        mvarPeriodo(37) = 0.8
        mvarPeriodo(38) = 0.85
        mvarPeriodo(39) = 0.9
        mvarPeriodo(40) = 0.95
        mvarPeriodo(41) = 1
        mvarPeriodo(42) = 1.1
        mvarPeriodo(43) = 1.2
        mvarPeriodo(44) = 1.3
        mvarPeriodo(45) = 1.4
        mvarPeriodo(46) = 1.5
        mvarPeriodo(47) = 1.6
        mvarPeriodo(48) = 1.7
        mvarPeriodo(49) = 1.8
        mvarPeriodo(50) = 1.9
        mvarPeriodo(51) = 2
        mvarPeriodo(52) = 2.5
        mvarPeriodo(53) = 3
        mvarPeriodo(54) = 3.5
        mvarPeriodo(55) = 4
        mvarPeriodo(56) = 4.5
        mvarPeriodo(57) = 5
    End Sub

    ''' <summary>
    ''' Runs once before the class is first used. The initializer of num_parametro runs ahead of
    ''' this body, so each ReDim sees 57 and gives bounds 0 to 57.
    ''' </summary>
    Shared Sub New()

        ReDim a_1(num_parametro)
        ReDim a_2(num_parametro)
        ReDim a_3(num_parametro)
        ReDim a_4(num_parametro)
        ReDim v_t(num_parametro)

        ' Row 1, period 0. a_4 stays 0.01504 up to row 28 (period 0.38), then falls step by step
        ' to 0.0001 from row 41 (period 1) on, so the arguments given to E1 shrink at long
        ' periods.
        a_1(1) = 2.4862
        a_2(1) = 0.9392
        a_3(1) = 0.5061
        a_4(1) = 0.01504
        v_t(1) = 0.75

        a_1(2) = 3.8123
        a_2(2) = 0.8636
        a_3(2) = 0.5578
        a_4(2) = 0.01504
        v_t(2) = 0.8228

        a_1(3) = 4.044
        a_2(3) = 0.8489
        a_3(3) = 0.5645
        a_4(3) = 0.01504
        v_t(3) = 0.8429

        a_1(4) = 4.1429
        a_2(4) = 0.858
        a_3(4) = 0.5725
        a_4(4) = 0.01504
        v_t(4) = 0.8512

        a_1(5) = 4.3092
        a_2(5) = 0.8424
        a_3(5) = 0.5765
        a_4(5) = 0.01504
        v_t(5) = 0.8583

        a_1(6) = 4.377
        a_2(6) = 0.8458
        a_3(6) = 0.5798
        a_4(6) = 0.01504
        v_t(6) = 0.8591

        a_1(7) = 4.5185
        a_2(7) = 0.8273
        a_3(7) = 0.5796
        a_4(7) = 0.01504
        v_t(7) = 0.8452

        a_1(8) = 4.4591
        a_2(8) = 0.8394
        a_3(8) = 0.5762
        a_4(8) = 0.01504
        v_t(8) = 0.8423

        a_1(9) = 4.5939
        a_2(9) = 0.8313
        a_3(9) = 0.5804
        a_4(9) = 0.01504
        v_t(9) = 0.8473

        a_1(10) = 4.4832
        a_2(10) = 0.8541
        a_3(10) = 0.5792
        a_4(10) = 0.01504
        v_t(10) = 0.8421

        a_1(11) = 4.5062
        a_2(11) = 0.8481
        a_3(11) = 0.5771
        a_4(11) = 0.01504
        v_t(11) = 0.8344

        a_1(12) = 4.4648
        a_2(12) = 0.8536
        a_3(12) = 0.5742
        a_4(12) = 0.01504
        v_t(12) = 0.8304

        a_1(13) = 4.394
        a_2(13) = 0.858
        a_3(13) = 0.5712
        a_4(13) = 0.01504
        v_t(13) = 0.8294

        a_1(14) = 4.3391
        a_2(14) = 0.862
        a_3(14) = 0.5666
        a_4(14) = 0.01504
        v_t(14) = 0.8254

        a_1(15) = 4.0505
        a_2(15) = 0.8933
        a_3(15) = 0.5546
        a_4(15) = 0.01504
        v_t(15) = 0.796

        a_1(16) = 3.5599
        a_2(16) = 0.9379
        a_3(16) = 0.535
        a_4(16) = 0.01504
        v_t(16) = 0.7828

        a_1(17) = 3.1311
        a_2(17) = 0.9736
        a_3(17) = 0.5175
        a_4(17) = 0.01504
        v_t(17) = 0.7845

        a_1(18) = 2.7012
        a_2(18) = 1.003
        a_3(18) = 0.4985
        a_4(18) = 0.01504
        v_t(18) = 0.7717

        a_1(19) = 2.5485
        a_2(19) = 0.9988
        a_3(19) = 0.485
        a_4(19) = 0.01504
        v_t(19) = 0.7551

        a_1(20) = 2.2699
        a_2(20) = 1.0125
        a_3(20) = 0.471
        a_4(20) = 0.01504
        v_t(20) = 0.7431

        a_1(21) = 1.913
        a_2(21) = 1.045
        a_3(21) = 0.4591
        a_4(21) = 0.01504
        v_t(21) = 0.7369

        a_1(22) = 1.7181
        a_2(22) = 1.0418
        a_3(22) = 0.445
        a_4(22) = 0.01504
        v_t(22) = 0.7264

        a_1(23) = 1.4039
        a_2(23) = 1.0782
        a_3(23) = 0.4391
        a_4(23) = 0.01504
        v_t(23) = 0.7209

        a_1(24) = 1.108
        a_2(24) = 1.1038
        a_3(24) = 0.4287
        a_4(24) = 0.01504
        v_t(24) = 0.7198

        a_1(25) = 1.0652
        a_2(25) = 1.0868
        a_3(25) = 0.4208
        a_4(25) = 0.01504
        v_t(25) = 0.7206

        a_1(26) = 0.8319
        a_2(26) = 1.1088
        a_3(26) = 0.4142
        a_4(26) = 0.01504
        v_t(26) = 0.7264

        a_1(27) = 0.4965
        a_2(27) = 1.1408
        a_3(27) = 0.4044
        a_4(27) = 0.01504
        v_t(27) = 0.7255

        a_1(28) = 0.3173
        a_2(28) = 1.1388
        a_3(28) = 0.393
        a_4(28) = 0.01504
        v_t(28) = 0.7292

        a_1(29) = 0.2735
        a_2(29) = 1.1533
        a_3(29) = 0.4067
        a_4(29) = 0.01338
        v_t(29) = 0.7272

        a_1(30) = 0.099
        a_2(30) = 1.1662
        a_3(30) = 0.4127
        a_4(30) = 0.01172
        v_t(30) = 0.7216

        a_1(31) = -0.0379
        a_2(31) = 1.2206
        a_3(31) = 0.4523
        a_4(31) = 0.0084
        v_t(31) = 0.7189

        a_1(32) = -0.3512
        a_2(32) = 1.2445
        a_3(32) = 0.4493
        a_4(32) = 0.00757
        v_t(32) = 0.7095

        a_1(33) = -0.6897
        a_2(33) = 1.2522
        a_3(33) = 0.4421
        a_4(33) = 0.00674
        v_t(33) = 0.7084

        a_1(34) = -0.6673
        a_2(34) = 1.2995
        a_3(34) = 0.4785
        a_4(34) = 0.00508
        v_t(34) = 0.7065

        a_1(35) = -0.7154
        a_2(35) = 1.3263
        a_3(35) = 0.5068
        a_4(35) = 0.00342
        v_t(35) = 0.707

        a_1(36) = -0.7015
        a_2(36) = 1.2994
        a_3(36) = 0.5056
        a_4(36) = 0.0029
        v_t(36) = 0.7092

        a_1(37) = -0.8581
        a_2(37) = 1.3205
        a_3(37) = 0.5103
        a_4(37) = 0.0023
        v_t(37) = 0.6974

        a_1(38) = -0.9712
        a_2(38) = 1.3375
        a_3(38) = 0.5201
        a_4(38) = 0.0018
        v_t(38) = 0.6906

        a_1(39) = -1.097
        a_2(39) = 1.3532
        a_3(39) = 0.5278
        a_4(39) = 0.0012
        v_t(39) = 0.6923

        a_1(40) = -1.2346
        a_2(40) = 1.3687
        a_3(40) = 0.5345
        a_4(40) = 0.0007
        v_t(40) = 0.6863

        a_1(41) = -1.26
        a_2(41) = 1.3652
        a_3(41) = 0.5426
        a_4(41) = 0.0001
        v_t(41) = 0.6798

        a_1(42) = -1.7687
        a_2(42) = 1.4146
        a_3(42) = 0.5342
        a_4(42) = 0.0001
        v_t(42) = 0.6701

        a_1(43) = -2.1339
        a_2(43) = 1.4417
        a_3(43) = 0.5263
        a_4(43) = 0.0001
        v_t(43) = 0.6697

        a_1(44) = -2.4122
        a_2(44) = 1.4577
        a_3(44) = 0.5201
        a_4(44) = 0.0001
        v_t(44) = 0.6801

        a_1(45) = -2.5442
        a_2(45) = 1.4618
        a_3(45) = 0.5242
        a_4(45) = 0.0001
        v_t(45) = 0.6763

        a_1(46) = -2.8509
        a_2(46) = 1.492
        a_3(46) = 0.522
        a_4(46) = 0.0001
        v_t(46) = 0.6765

        a_1(47) = -3.0887
        a_2(47) = 1.5157
        a_3(47) = 0.5215
        a_4(47) = 0.0001
        v_t(47) = 0.6674

        a_1(48) = -3.4884
        a_2(48) = 1.575
        a_3(48) = 0.5261
        a_4(48) = 0.0001
        v_t(48) = 0.648

        a_1(49) = -3.7195
        a_2(49) = 1.5966
        a_3(49) = 0.5255
        a_4(49) = 0.0001
        v_t(49) = 0.6327

        a_1(50) = -4.0141
        a_2(50) = 1.6162
        a_3(50) = 0.5187
        a_4(50) = 0.0001
        v_t(50) = 0.6231

        a_1(51) = -4.1908
        a_2(51) = 1.6314
        a_3(51) = 0.5199
        a_4(51) = 0.0001
        v_t(51) = 0.6078

        a_1(52) = -5.1104
        a_2(52) = 1.7269
        a_3(52) = 0.5277
        a_4(52) = 0.0001
        v_t(52) = 0.6001

        a_1(53) = -5.5926
        a_2(53) = 1.7515
        a_3(53) = 0.5298
        a_4(53) = 0.0001
        v_t(53) = 0.6029

        a_1(54) = -6.1202
        a_2(54) = 1.8077
        a_3(54) = 0.5402
        a_4(54) = 0.0001
        v_t(54) = 0.6137

        a_1(55) = -6.5318
        a_2(55) = 1.8353
        a_3(55) = 0.5394
        a_4(55) = 0.0001
        v_t(55) = 0.6201

        a_1(56) = -6.9744
        a_2(56) = 1.8685
        a_3(56) = 0.5328
        a_4(56) = 0.0001
        v_t(56) = 0.6419

        a_1(57) = -7.1389
        a_2(57) = 1.8721
        a_3(57) = 0.5376
        a_4(57) = 0.0001
        v_t(57) = 0.6701

    End Sub

    ReadOnly Property TectonicRegion() As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            ' Always subduction, whatever the hypocentre.
            Return TectonicRegime.Subduction
        End Get
    End Property

    ReadOnly Property DistanceType() As Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            ' Must agree with the distance used in getAccelerationIndexedPeriod, which also asks
            ' the hypocentre for focal distance.
            Return TipoDistancia.Focal
        End Get
    End Property

    ReadOnly Property OriginalUnits() As String Implements IAttenuationModel.OriginalUnits
        Get
            ' Units of the central value returned by getAccelerationIndexedPeriod.
            Return "cm/s/s"
        End Get
    End Property

    ''' <summary>
    ''' The 16 to 400 distance range is only declared here; getAccelerationIndexedPeriod does not
    ''' check R against it.
    ''' </summary>
    ReadOnly Property MinimumValidDistance() As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            Return 16.0 ' Probablemente halla menos pero el modelo no dice
        End Get
    End Property

    ReadOnly Property MaximumValidDistance() As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            Return 400
        End Get
    End Property

    ''' <summary>
    ''' The 5.0 to 8.5 magnitude range is likewise declared only, not enforced in the calculation.
    ''' </summary>
    ReadOnly Property MinimumValidMagnitude() As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            Return 5.0
        End Get
    End Property

    ReadOnly Property MaximumValidMagnitude() As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            Return 8.5
        End Get
    End Property

    ReadOnly Property PhysicalDimension() As DimensionClasses.Dimensione Implements IAttenuationModel.PhysicalDimension
        Get
            ' A new Acceleration object is created on every read.
            Return New DimensionClasses.Acceleration
        End Get
    End Property

    ReadOnly Property ResidualDistribution() As WELTEZO.RandomFunctions.TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            ' Matches the LogNormal type of the variable built in getAccelerationIndexedPeriod.
            Return TipoDistribucion.LogNormal
        End Get
    End Property

    ReadOnly Property ShortName() As String Implements IAttenuationModel.ShortName
        Get
            Return "Arroyo et al. (2010)"
        End Get
    End Property

    ReadOnly Property BriefDescription() As String Implements IAttenuationModel.BriefDescription
        Get
            Return "Spectral horizontal accelerations (5% damping) on rock for Mexican subduction-zone interface earthquakes"
        End Get
    End Property

    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As Crisis.Geometry.PointType, ByVal hypocenter As Seismicity.Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria
        Dim Sa As Double
        Dim V As WELTEZO.RandomFunctions.VariableAleatoria
        Dim mu As Double
        Dim M As Double 'Moment magnitude
        Dim R As Double 'Hipocentral distance

        M = hypocenter.Magnitud
        ' Focal distance, consistent with DistanceType; no clamp to the declared distance range is
        ' applied.
        R = hypocenter.GetDistance(Site, TipoDistancia.Focal)

        Dim h_R As Double
        Dim numerador As Double
        Dim denominador_h As Double

        ' exp(3.45387·M)^(2/3) equals exp(2.30258·M), which is 10^M to within rounding, so h_R ≈
        ' 1.4447e-5 × 10^M. For M = 7 that is about 144.5, and it grows tenfold per magnitude unit
        ' before being added to R² below.
        h_R = 1.4447 * (10 ^ -5) * Math.Exp(3.45387 * M) ^ (2.0 / 3.0)
        ' E1 decreases as its argument grows, and sqrt(R² + h_R) exceeds R when h_R is positive.
        ' So numerador is larger than denominador_h, and the difference stays positive for
        ' positive R.
        numerador = E1(a_4(I) * R)
        denominador_h = E1(a_4(I) * (R ^ 2 + h_R) ^ (0.5))

        ' Median in natural-log space: a constant, a linear magnitude term, and a_3 times the log
        ' of the E1 difference divided by h_R.
        mu = a_1(I) + a_2(I) * M + a_3(I) * Math.Log((numerador - denominador_h) / h_R)

        ' Math.Exp leaves log space, so Sa is the median in the units OriginalUnits names.
        Sa = Math.Exp(mu)

        ' v_t(I) is stored as the dispersion of the lognormal variable, and its type matches
        ' ResidualDistribution.
        V = New WELTEZO.RandomFunctions.VariableAleatoria(TipoDistribucion.LogNormal)
        V.Central = Sa
        V.Dispersion = v_t(I)

        Return V

    End Function

    ''' <summary>
    ''' Approximates the exponential integral E1(Z) with two closed forms split at Z = 1. Z must be
    ''' positive. At zero, Math.Log gives negative infinity, so the result is positive infinity, and
    ''' a negative Z gives NaN.
    ''' </summary>
    Private Function E1(ByVal Z As Double) As Double

        Dim a() As Double
        Dim b, c, d, e, f, g, h, i As Double
        Dim num, den, result As Double

        ' Sized 0 to 6 so a(1) to a(6) can be used; a(0) is unused.
        ReDim a(6)

        a(1) = -0.57721566
        a(2) = 0.99999193
        a(3) = -0.24991055
        a(4) = 0.05519968
        a(5) = -0.00976004
        a(6) = 0.00107857

        ' b to e are the numerator coefficients and f to i the denominator coefficients of the
        ' quartic ratio used when Z is above 1.
        b = 8.5733287401
        c = 18.059016973
        d = 8.6347608925
        e = 0.2677737343
        f = 9.5733223454
        g = 25.6329561486
        h = 21.0996530827
        i = 3.9584969228

        If Z <= 1 Then
            result = 0
            ' a(n) multiplies Z^(n−1), so a(1) is the constant term and the series reaches Z^5.
            ' Subtracting ln Z then supplies the logarithmic part that dominates near zero; for Z
            ' = 0.752 the sum is ≈ 0.054 and the result ≈ 0.339.
            For n As Integer = 1 To 6
                result = result + a(n) * Z ^ (n - 1)
            Next
            result = result - Math.Log(Z)
        Else
            num = Z ^ 4 + b * Z ^ 3 + c * Z ^ 2 + d * Z + e
            den = Z ^ 4 + f * Z ^ 3 + g * Z ^ 2 + h * Z + i
            ' Divides the quartic ratio by Z·e^Z. Example: Z = 2 gives num ≈ 174.36 and den ≈
            ' 241.28, a ratio ≈ 0.7227, then dividing by 2 and by 7.389 gives ≈ 0.0489.
            result = num / den / Z / Math.Exp(Z)
        End If

        E1 = result

    End Function

End Class
