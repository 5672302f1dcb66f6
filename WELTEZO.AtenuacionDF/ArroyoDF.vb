' Predicts horizontal spectral acceleration for subduction events as a lognormal random variable,
' then scales its median by a fixed site-amplification curve that depends on period. The shared
' constructor fills four regression tables and one dispersion table, each indexed 1 to 57 by
' period slot, and builds one shared site curve. The instance constructor fills the matching
' period list inherited from BaseAttenuation. getAccelerationIndexedPeriod takes a slot index,
' reads magnitude and focal distance from the hypocenter, evaluates the attenuation formula
' through the E1 helper, and multiplies by the site factor at that slot's period.
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports WELTEZO.RandomFunctions
Imports Crisis.Geometry
Imports Crisis2008.Seismicity
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports WELTEZO.MiniGraph

''' <summary>
''' Coefficient tables and the site curve are Shared, so every instance reads the same values; only
''' the period list is held per instance.
''' </summary>
<Serializable()> Public Class ArroyoDF
    Inherits BaseAttenuation
    Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel

#Region "Declaration of coefficients"
    ''' <summary>
    ''' num_parametro must stay declared above the arrays. Shared field initializers run in textual
    ''' order, so the arrays below are sized with its value of 57, giving indices 0 to 57. Slot 0 is
    ''' never filled, and slots 1 to 57 line up with mvarPeriodo.
    ''' </summary>
    Private Shared num_parametro As Integer = 57
    ''' <summary>
    ''' a_1 to a_4 are the per-slot terms of log_mean in getAccelerationIndexedPeriod. a_1 is added,
    ''' a_2 multiplies magnitude, a_3 multiplies the log of the E1 difference, and a_4 scales
    ''' distances before they enter E1.
    ''' </summary>
    Private Shared a_1(num_parametro) As Double
    Private Shared a_2(num_parametro) As Double
    Private Shared a_3(num_parametro) As Double
    Private Shared a_4(num_parametro) As Double
    ''' <summary>
    ''' v_t is copied unchanged into the Dispersion of the returned lognormal variable.
    ''' </summary>
    Private Shared v_t(num_parametro) As Double
    ''' <summary>
    ''' One curve is shared by all instances: x is spectral period and y is the factor applied to
    ''' the median. It is built once in the shared constructor.
    ''' </summary>
    Private Shared mvarSiteEffects As MiniGraph.Curva

#End Region

    ''' <summary>
    ''' Fills slots 1 to 57 of the inherited period list in ascending order. Slot k must match
    ''' coefficient index k, so inserting a period means inserting a row in every table of the
    ''' shared constructor as well.
    ''' </summary>
    Public Sub New()
        MyBase.mvarUserName = ""

        ' ReDim replaces any array the base held with a fresh one of 58 elements; element 0 stays
        ' 0 and is not a tabulated period.
        ReDim mvarPeriodo(num_parametro)
        Me.mvarPeriodo(1) = 0.001
        Me.mvarPeriodo(2) = 0.04
        Me.mvarPeriodo(3) = 0.045
        Me.mvarPeriodo(4) = 0.05
        Me.mvarPeriodo(5) = 0.055
        Me.mvarPeriodo(6) = 0.06
        Me.mvarPeriodo(7) = 0.065
        Me.mvarPeriodo(8) = 0.07
        Me.mvarPeriodo(9) = 0.075
        Me.mvarPeriodo(10) = 0.08
        Me.mvarPeriodo(11) = 0.085
        Me.mvarPeriodo(12) = 0.09
        Me.mvarPeriodo(13) = 0.095
        Me.mvarPeriodo(14) = 0.1
        Me.mvarPeriodo(15) = 0.12
        Me.mvarPeriodo(16) = 0.14
        Me.mvarPeriodo(17) = 0.16
        Me.mvarPeriodo(18) = 0.18
        Me.mvarPeriodo(19) = 0.2
        Me.mvarPeriodo(20) = 0.22
        Me.mvarPeriodo(21) = 0.24
        Me.mvarPeriodo(22) = 0.26
        Me.mvarPeriodo(23) = 0.28
        Me.mvarPeriodo(24) = 0.3
        Me.mvarPeriodo(25) = 0.32
        Me.mvarPeriodo(26) = 0.34
        Me.mvarPeriodo(27) = 0.36
        Me.mvarPeriodo(28) = 0.38
        Me.mvarPeriodo(29) = 0.4
        Me.mvarPeriodo(30) = 0.45
        Me.mvarPeriodo(31) = 0.5
        Me.mvarPeriodo(32) = 0.55
        Me.mvarPeriodo(33) = 0.6
        Me.mvarPeriodo(34) = 0.65
        Me.mvarPeriodo(35) = 0.7
        Me.mvarPeriodo(36) = 0.75
        Me.mvarPeriodo(37) = 0.8
        Me.mvarPeriodo(38) = 0.85
        Me.mvarPeriodo(39) = 0.9
        Me.mvarPeriodo(40) = 0.95
        Me.mvarPeriodo(41) = 1.0
        Me.mvarPeriodo(42) = 1.1
        Me.mvarPeriodo(43) = 1.2
        Me.mvarPeriodo(44) = 1.3
        Me.mvarPeriodo(45) = 1.4
        Me.mvarPeriodo(46) = 1.5
        Me.mvarPeriodo(47) = 1.6
        Me.mvarPeriodo(48) = 1.7
        Me.mvarPeriodo(49) = 1.8
        Me.mvarPeriodo(50) = 1.9
        Me.mvarPeriodo(51) = 2.0
        Me.mvarPeriodo(52) = 2.5
        Me.mvarPeriodo(53) = 3.0
        Me.mvarPeriodo(54) = 3.5
        Me.mvarPeriodo(55) = 4.0
        Me.mvarPeriodo(56) = 4.5
        Me.mvarPeriodo(57) = 5.0

    End Sub

    ''' <summary>
    ''' Runs once, before first use of the class, so every instance sees fully populated tables. a_4
    ''' is 0.01504 for slots 1 to 28 and then falls to 0.0001 from slot 41 onward, which decides the
    ''' E1 branch taken at a given distance.
    ''' </summary>
    Shared Sub New()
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

        'Site effects
        Dim coef0(), coef1() As Double
        ' coef0 holds periods and coef1 amplification factors, paired by index 1 to 12; element 0
        ' of each is left at zero by ReDim.
        ReDim coef0(12)
        ReDim coef1(12)

        coef0(1) = 0.005
        coef1(1) = 0.6
        coef0(2) = 0.1
        coef1(2) = 0.7
        coef0(3) = 0.2
        coef1(3) = 0.915416666666667
        coef0(4) = 0.3
        coef1(4) = 1.18666666666667
        coef0(5) = 0.5
        coef1(5) = 1.45833333333333
        coef0(6) = 1
        coef1(6) = 3.40291666666667
        coef0(7) = 1.5
        coef1(7) = 4.79291666666667
        coef0(8) = 2
        coef1(8) = 6.05208333333333
        coef0(9) = 3
        coef1(9) = 6
        coef0(10) = 4
        coef1(10) = 2.8
        coef0(11) = 5
        coef1(11) = 2
        coef0(12) = 6
        coef1(12) = 1.3

        mvarSiteEffects = New MiniGraph.Curva(1, System.Drawing.Color.Azure)
        mvarSiteEffects.SetValues(coef0, coef1, 0)

    End Sub


    ''' <summary>
    ''' These properties report constants that callers can read to apply the model: subduction
    ''' regime, focal distance, cm/s/s units, distances 16 to 400, magnitudes 5 to 8.5, an
    ''' acceleration dimension and lognormal residuals.
    ''' </summary>
    Public ReadOnly Property TectonicRegion As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Subduction
        End Get
    End Property

    Public ReadOnly Property DistanceType As Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.DistanceType
        Get
            Return TipoDistancia.Focal
        End Get
    End Property

    Public ReadOnly Property OriginalUnits As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.OriginalUnits
        Get
            Return "cm/s/s"
        End Get
    End Property

    Public ReadOnly Property MinimumValidDistance As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
        Get
            Return 16
        End Get
    End Property

    Public ReadOnly Property MaximumValidDistance As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
        Get
            Return 400
        End Get
    End Property

    Public ReadOnly Property MinimumValidMagnitude As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
        Get
            Return 5
        End Get
    End Property

    Public ReadOnly Property MaximumValidMagnitude As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
        Get
            Return 8.5
        End Get
    End Property

    Public ReadOnly Property PhysicalDimension As Crisis2008.NewAttenuation.DimensionClasses.Dimensione Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.PhysicalDimension
        Get
            Return New Crisis2008.NewAttenuation.DimensionClasses.Acceleration
        End Get
    End Property

    Public ReadOnly Property ResidualDistribution As TipoDistribucion Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.Lognormal
        End Get
    End Property

    Public ReadOnly Property ShortName As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.ShortName
        Get
            Return "Arroyo et al. (2010) con ES del DF"
        End Get
    End Property

    Public ReadOnly Property BriefDescription As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.BriefDescription
        Get
            Return "Spectral horizontal accelerations (5% damping) on rock for Mexican subduction-zone interface earthquakes. This version includes site effects at station CU, Mexico City, obtained for subduction events"
        End Get
    End Property

    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, _
                                                           ByVal Site As Crisis.Geometry.PointType, _
                                                           ByVal hypocenter As Crisis2008.Seismicity.Hypocenter) As RandomFunctions.VariableAleatoria
        Dim expint_R, expint_R0 As Double
        Dim log_mean, mean As Double
        Dim M As Double = hypocenter.Magnitud
        Dim R As Double = hypocenter.GetDistance(Site, TipoDistancia.Focal)
        ' Exp(3.45387·M)^(2/3) equals Exp(2.30258·M), roughly 10^M, so this is about
        ' 1.4447e-5·10^M; for M = 7 it is about 144.5. ^ binds tighter than *, so only the
        ' exponential is raised to 2/3. The value is added to R² below, so it acts as a squared
        ' length.
        Dim Cornerf_km As Double = 0.00000000014447 * 100000 * Math.Exp(3.45387 * M) ^ (2 / 3)

        ' The second argument uses sqrt(R² + Cornerf_km), which exceeds R whenever Cornerf_km > 0.
        ' E1 decreases as its argument grows, so expint_R - expint_R0 is positive and the
        ' logarithm is defined. For slot 1, M = 7 and R = 100, the arguments are 1.504 and about
        ' 1.515, and the difference is near 0.0016.
        expint_R = E1(a_4(I) * R)
        expint_R0 = E1(a_4(I) * (R ^ 2 + Cornerf_km) ^ 0.5)
        ' Continuing that example: 0.0016 / 144.5 ≈ 1.1e-5, its natural log ≈ -11.42, and times
        ' 0.5061 ≈ -5.78. Adding 2.4862 + 0.9392·7 = 9.06 gives log_mean ≈ 3.28 and mean ≈ 27
        ' cm/s/s before site amplification.
        log_mean = a_1(I) + a_2(I) * M + a_3(I) * Math.Log((expint_R - expint_R0) / Cornerf_km)
        mean = System.Math.Exp(log_mean)

        Dim V As New VariableAleatoria(TipoDistribucion.Lognormal)
        ' The site factor is looked up by the slot's period, not by I, so it follows the list
        ' filled by the instance constructor. Only the median is scaled; the dispersion is left
        ' unchanged.
        V.Central = mean * mvarSiteEffects.GetY(mvarPeriodo(I))
        V.Dispersion = v_t(I)
        Return V
    End Function

    ''' <summary>
    ''' Approximates the exponential integral E1(Z) in two closed forms. For Z ≤ 1 it uses a
    ''' fifth-degree polynomial in Z minus ln Z; for Z &gt; 1 it uses a ratio of two quartics with
    ''' leading coefficient 1, divided by Z·e^Z. Z = 0 gives positive infinity through -Math.Log(0),
    ''' and a negative Z gives NaN.
    ''' </summary>
    Private Function E1(ByVal Z As Double) As Double
        Dim a(6) As Double
        Dim b, c, d, e, ff, g, h, j As Double
        Dim num, den As Double
        Dim I As Integer

        a(1) = -0.57721566
        a(2) = 0.99999193
        a(3) = -0.24991055
        a(4) = 0.05519968
        a(5) = -0.00976004
        a(6) = 0.00107857

        b = 8.5733287401
        c = 18.059016973
        d = 8.6347608925
        e = 0.2677737343

        ff = 9.5733223454
        g = 25.6329561486
        h = 21.0996530827
        j = 3.9584969228

        ' Slot 57 at R = 100 gives Z = 0.0001·100 = 0.01, so the polynomial branch runs; slot 1 at
        ' the same R gives Z = 1.504 and takes the rational branch.
        If Z <= 1 Then
            E1 = CDbl(0)
            For I = 1 To 6
                ' The function name serves as the accumulator; starting from zero, the loop sums
                ' a(1)·Z^0 through a(6)·Z^5, and 0^0 counts as 1.
                E1 = E1 + a(I) * Z ^ (I - 1)
            Next I
            E1 = E1 - Math.Log(Z)
        Else
            num = Z ^ 4 + b * Z ^ 3 + c * Z ^ 2 + d * Z + e
            den = Z ^ 4 + ff * Z ^ 3 + g * Z ^ 2 + h * Z + j
            ' Division by Math.Exp(Z) supplies the e^-Z decay. If Z is large enough for Math.Exp
            ' to overflow to infinity, the result becomes zero.
            E1 = num / den / Z / Math.Exp(Z)
        End If

        Return E1
    End Function


End Class
