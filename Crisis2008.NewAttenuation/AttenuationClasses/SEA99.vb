' Two ground-motion models each compute a lognormal horizontal spectral acceleration for one site,
' one earthquake and one requested period. Each class keeps its regression coefficients in shared
' arrays indexed by row. A shared constructor fills these arrays once, and each instance
' constructor fills the period list mvarPeriodo so that row k of the coefficients belongs to
' period k. getAcceleration passes the period to SacaPeriodosInterpolacion to get two row indices
' with their periods. It then evaluates the class's SacaAcel formula at both rows, interpolates
' between the two results, divides the median by UnitsCoefficient and returns the result through
' Trunca with the SigmaTruncation setting. SEA99 first reads a rock/soil choice from its parameter
' collection, which SacaAcel then uses, while DGarcia05 takes no parameters but adds a focal-depth
' term.
Imports System.Math
Imports WELTEZO.RandomFunctions


Namespace AttenuationClasses


    ''' <summary>
    ''' In this model, log10 of the median acceleration is a quadratic in magnitude about 6, plus a
    ''' log10 distance decay and a soil term. The distance used is the focal distance padded by a
    ''' per-row length. The coefficient arrays are Shared because no method writes to them after the
    ''' shared constructor, so every instance reads the same table.
    ''' </summary>
    <Serializable()> _
    Public Class SEA99
        Inherits BaseAttenuation
        Implements AttenuationInterfaces.IAttenuationModel

        ' Constantes
        Private Const NumPeriodo As Integer = 47
        ''' <summary>
        ''' The constructor registers the soil parameter under this string, and getAcceleration
        ''' looks it up again with the same field, so the two names always match.
        ''' </summary>
        Private Shared mvarNombreParametro As String = "Soil type"

        ' Arrays para coeficientes
        Private Shared Coef_1(NumPeriodo) As Double
        ''' <summary>
        ''' Like Coef_1 above, each array is declared with upper bound NumPeriodo and so has 48
        ''' slots, 0 to 47. Only slots 1 to 47 are filled, and slot k holds the coefficient for the
        ''' period stored in mvarPeriodo(k). Slot 0 keeps the Double default of 0 in every array.
        ''' </summary>
        Private Shared Coef_2(NumPeriodo) As Double
        Private Shared Coef_3(NumPeriodo) As Double
        Private Shared Coef_5(NumPeriodo) As Double
        Private Shared Coef_6(NumPeriodo) As Double
        ''' <summary>
        ''' Coef_N is not a multiplier: SacaAcel adds it in quadrature to the focal distance, so the
        ''' padded distance is never smaller than Coef_N(I).
        ''' </summary>
        Private Shared Coef_N(NumPeriodo) As Double
        ''' <summary>
        ''' SacaAcel copies this value unchanged into the Dispersion of the result for that row.
        ''' </summary>
        Private Shared Coef_Sigma(NumPeriodo) As Double

        ''' <summary>
        ''' getAcceleration assigns this on every call from the soil parameter, and SacaAcel reads
        ''' it instead of taking it as an argument. It therefore has to be set before either
        ''' SacaAcel call.
        ''' </summary>
        Private ParameterSoilType As Double

        ''' <summary>
        ''' Runs once, before the class is first used. Row 1 belongs to period 0 and the rows rise
        ''' to row 47 at period 2. If a row is added or removed here but not in the period list of
        ''' the instance constructor, every later coefficient is paired with the wrong period.
        ''' </summary>
        Shared Sub New()
            'Coeficientes (ver publicación)
            Coef_1(1) = 3.291
            Coef_2(1) = 0.229
            ' Row 1 has no quadratic magnitude term. At period 0 the median therefore changes with
            ' magnitude only through Coef_2, by 0.229 in log10 per magnitude unit.
            Coef_3(1) = 0.0
            Coef_5(1) = -1.052
            Coef_6(1) = 0.112
            Coef_N(1) = 7.27
            Coef_Sigma(1) = 0.468
            Coef_1(2) = 3.942
            Coef_2(2) = 0.327
            Coef_3(2) = -0.098
            Coef_5(2) = -1.25
            Coef_6(2) = 0.064
            Coef_N(2) = 9.99
            Coef_Sigma(2) = 0.63
            Coef_1(3) = 3.912
            Coef_2(3) = 0.318
            Coef_3(3) = -0.1
            Coef_5(3) = -1.207
            Coef_6(3) = 0.064
            Coef_N(3) = 9.84
            Coef_Sigma(3) = 0.61
            Coef_1(4) = 3.884
            Coef_2(4) = 0.313
            Coef_3(4) = -0.101
            Coef_5(4) = -1.173
            Coef_6(4) = 0.065
            Coef_N(4) = 9.69
            Coef_Sigma(4) = 0.591
            Coef_1(5) = 3.858
            Coef_2(5) = 0.309
            Coef_3(5) = -0.101
            Coef_5(5) = -1.145
            Coef_6(5) = 0.067
            Coef_N(5) = 9.54
            Coef_Sigma(5) = 0.58
            Coef_1(6) = 3.835
            Coef_2(6) = 0.307
            Coef_3(6) = -0.1
            Coef_5(6) = -1.122
            Coef_6(6) = 0.069
            Coef_N(6) = 9.39
            Coef_Sigma(6) = 0.568
            Coef_1(7) = 3.813
            Coef_2(7) = 0.305
            Coef_3(7) = -0.099
            Coef_5(7) = -1.103
            Coef_6(7) = 0.072
            Coef_N(7) = 9.25
            Coef_Sigma(7) = 0.558
            Coef_1(8) = 3.793
            Coef_2(8) = 0.305
            Coef_3(8) = -0.098
            Coef_5(8) = -1.088
            Coef_6(8) = 0.075
            Coef_N(8) = 9.12
            Coef_Sigma(8) = 0.551
            Coef_1(9) = 3.774
            Coef_2(9) = 0.305
            Coef_3(9) = -0.096
            Coef_5(9) = -1.075
            Coef_6(9) = 0.078
            Coef_N(9) = 8.99
            Coef_Sigma(9) = 0.546
            Coef_1(10) = 3.755
            Coef_2(10) = 0.306
            Coef_3(10) = -0.094
            Coef_5(10) = -1.064
            Coef_6(10) = 0.081
            Coef_N(10) = 8.86
            Coef_Sigma(10) = 0.542
            Coef_1(11) = 3.737
            Coef_2(11) = 0.308
            Coef_3(11) = -0.092
            Coef_5(11) = -1.055
            Coef_6(11) = 0.085
            Coef_N(11) = 8.74
            Coef_Sigma(11) = 0.539
            Coef_1(12) = 3.721
            Coef_2(12) = 0.309
            Coef_3(12) = -0.09
            Coef_5(12) = -1.047
            Coef_6(12) = 0.088
            Coef_N(12) = 8.63
            Coef_Sigma(12) = 0.536
            Coef_1(13) = 3.69
            Coef_2(13) = 0.313
            Coef_3(13) = -0.086
            Coef_5(13) = -1.036
            Coef_6(13) = 0.095
            Coef_N(13) = 8.41
            Coef_Sigma(13) = 0.532
            Coef_1(14) = 3.66
            Coef_2(14) = 0.318
            Coef_3(14) = -0.082
            Coef_5(14) = -1.029
            Coef_6(14) = 0.102
            Coef_N(14) = 8.22
            Coef_Sigma(14) = 0.531
            Coef_1(15) = 3.633
            Coef_2(15) = 0.323
            Coef_3(15) = -0.078
            Coef_5(15) = -1.024
            Coef_6(15) = 0.108
            Coef_N(15) = 8.04
            Coef_Sigma(15) = 0.531
            Coef_1(16) = 3.608
            Coef_2(16) = 0.329
            Coef_3(16) = -0.073
            Coef_5(16) = -1.021
            Coef_6(16) = 0.115
            Coef_N(16) = 7.87
            Coef_Sigma(16) = 0.532
            Coef_1(17) = 3.584
            Coef_2(17) = 0.334
            Coef_3(17) = -0.07
            Coef_5(17) = -1.02
            Coef_6(17) = 0.121
            Coef_N(17) = 7.72
            Coef_Sigma(17) = 0.534
            Coef_1(18) = 3.561
            Coef_2(18) = 0.34
            Coef_3(18) = -0.066
            Coef_5(18) = -1.019
            Coef_6(18) = 0.126
            Coef_N(18) = 7.58
            Coef_Sigma(18) = 0.534
            Coef_1(19) = 3.539
            Coef_2(19) = 0.345
            Coef_3(19) = -0.062
            Coef_5(19) = -1.02
            Coef_6(19) = 0.132
            Coef_N(19) = 7.45
            Coef_Sigma(19) = 0.536
            Coef_1(20) = 3.518
            Coef_2(20) = 0.35
            Coef_3(20) = -0.059
            Coef_5(20) = -1.021
            Coef_6(20) = 0.137
            Coef_N(20) = 7.33
            Coef_Sigma(20) = 0.539
            Coef_1(21) = 3.497
            Coef_2(21) = 0.356
            Coef_3(21) = -0.055
            Coef_5(21) = -1.023
            Coef_6(21) = 0.142
            Coef_N(21) = 7.22
            Coef_Sigma(21) = 0.543
            Coef_1(22) = 3.478
            Coef_2(22) = 0.361
            Coef_3(22) = -0.052
            Coef_5(22) = -1.025
            Coef_6(22) = 0.147
            Coef_N(22) = 7.11
            Coef_Sigma(22) = 0.545
            Coef_1(23) = 3.46
            Coef_2(23) = 0.365
            Coef_3(23) = -0.049
            Coef_5(23) = -1.027
            Coef_6(23) = 0.151
            Coef_N(23) = 7.02
            Coef_Sigma(23) = 0.548
            Coef_1(24) = 3.442
            Coef_2(24) = 0.37
            Coef_3(24) = -0.047
            Coef_5(24) = -1.03
            Coef_6(24) = 0.155
            Coef_N(24) = 6.93
            Coef_Sigma(24) = 0.55
            Coef_1(25) = 3.424
            Coef_2(25) = 0.375
            Coef_3(25) = -0.044
            Coef_5(25) = -1.032
            Coef_6(25) = 0.159
            Coef_N(25) = 6.85
            Coef_Sigma(25) = 0.555
            Coef_1(26) = 3.408
            Coef_2(26) = 0.379
            Coef_3(26) = -0.042
            Coef_5(26) = -1.035
            Coef_6(26) = 0.163
            Coef_N(26) = 6.77
            Coef_Sigma(26) = 0.556
            Coef_1(27) = 3.391
            Coef_2(27) = 0.384
            Coef_3(27) = -0.039
            Coef_5(27) = -1.038
            Coef_6(27) = 0.166
            Coef_N(27) = 6.7
            Coef_Sigma(27) = 0.559
            Coef_1(28) = 3.352
            Coef_2(28) = 0.394
            Coef_3(28) = -0.034
            Coef_5(28) = -1.044
            Coef_6(28) = 0.174
            Coef_N(28) = 6.55
            Coef_Sigma(28) = 0.566
            Coef_1(29) = 3.315
            Coef_2(29) = 0.403
            Coef_3(29) = -0.03
            Coef_5(29) = -1.051
            Coef_6(29) = 0.181
            Coef_N(29) = 6.42
            Coef_Sigma(29) = 0.574
            Coef_1(30) = 3.28
            Coef_2(30) = 0.411
            Coef_3(30) = -0.026
            Coef_5(30) = -1.057
            Coef_6(30) = 0.187
            Coef_N(30) = 6.32
            Coef_Sigma(30) = 0.579
            Coef_1(31) = 3.247
            Coef_2(31) = 0.418
            Coef_3(31) = -0.023
            Coef_5(31) = -1.062
            Coef_6(31) = 0.192
            Coef_N(31) = 6.23
            Coef_Sigma(31) = 0.585
            Coef_1(32) = 3.215
            Coef_2(32) = 0.425
            Coef_3(32) = -0.02
            Coef_5(32) = -1.067
            Coef_6(32) = 0.197
            Coef_N(32) = 6.17
            Coef_Sigma(32) = 0.592
            Coef_1(33) = 3.185
            Coef_2(33) = 0.431
            Coef_3(33) = -0.018
            Coef_5(33) = -1.071
            Coef_6(33) = 0.2
            Coef_N(33) = 6.11
            Coef_Sigma(33) = 0.598
            Coef_1(34) = 3.156
            Coef_2(34) = 0.437
            Coef_3(34) = -0.016
            Coef_5(34) = -1.075
            Coef_6(34) = 0.203
            Coef_N(34) = 6.07
            Coef_Sigma(34) = 0.602
            Coef_1(35) = 3.128
            Coef_2(35) = 0.442
            Coef_3(35) = -0.015
            Coef_5(35) = -1.078
            Coef_6(35) = 0.206
            Coef_N(35) = 6.04
            Coef_Sigma(35) = 0.607
            Coef_1(36) = 3.1
            Coef_2(36) = 0.446
            Coef_3(36) = -0.014
            Coef_5(36) = -1.081
            Coef_6(36) = 0.208
            Coef_N(36) = 6.02
            Coef_Sigma(36) = 0.615
            Coef_1(37) = 3.074
            Coef_2(37) = 0.45
            Coef_3(37) = -0.014
            Coef_5(37) = -1.083
            Coef_6(37) = 0.21
            Coef_N(37) = 6.01
            Coef_Sigma(37) = 0.62
            Coef_1(38) = 3.024
            Coef_2(38) = 0.457
            Coef_3(38) = -0.013
            Coef_5(38) = -1.085
            Coef_6(38) = 0.213
            Coef_N(38) = 6.01
            Coef_Sigma(38) = 0.628
            Coef_1(39) = 2.977
            Coef_2(39) = 0.462
            Coef_3(39) = -0.014
            Coef_5(39) = -1.086
            Coef_6(39) = 0.214
            Coef_N(39) = 6.03
            Coef_Sigma(39) = 0.64
            Coef_1(40) = 2.932
            Coef_2(40) = 0.466
            Coef_3(40) = -0.015
            Coef_5(40) = -1.085
            Coef_6(40) = 0.214
            Coef_N(40) = 6.07
            Coef_Sigma(40) = 0.65
            Coef_1(41) = 2.889
            Coef_2(41) = 0.469
            Coef_3(41) = -0.017
            Coef_5(41) = -1.083
            Coef_6(41) = 0.213
            Coef_N(41) = 6.13
            Coef_Sigma(41) = 0.658
            Coef_1(42) = 2.848
            Coef_2(42) = 0.471
            Coef_3(42) = -0.019
            Coef_5(42) = -1.079
            Coef_6(42) = 0.212
            Coef_N(42) = 6.21
            Coef_Sigma(42) = 0.669
            Coef_1(43) = 2.809
            Coef_2(43) = 0.472
            Coef_3(43) = -0.022
            Coef_5(43) = -1.075
            Coef_6(43) = 0.21
            Coef_N(43) = 6.29
            Coef_Sigma(43) = 0.679
            Coef_1(44) = 2.771
            Coef_2(44) = 0.473
            Coef_3(44) = -0.025
            Coef_5(44) = -1.07
            Coef_6(44) = 0.207
            Coef_N(44) = 6.39
            Coef_Sigma(44) = 0.689
            Coef_1(45) = 2.735
            Coef_2(45) = 0.472
            Coef_3(45) = -0.029
            Coef_5(45) = -1.063
            Coef_6(45) = 0.204
            Coef_N(45) = 6.49
            Coef_Sigma(45) = 0.699
            Coef_1(46) = 2.699
            Coef_2(46) = 0.472
            Coef_3(46) = -0.032
            Coef_5(46) = -1.056
            Coef_6(46) = 0.201
            Coef_N(46) = 6.6
            Coef_Sigma(46) = 0.708
            Coef_1(47) = 2.665
            Coef_2(47) = 0.471
            Coef_3(47) = -0.037
            Coef_5(47) = -1.049
            Coef_6(47) = 0.197
            Coef_N(47) = 6.71
            Coef_Sigma(47) = 0.718
        End Sub

        ''' <summary>
        ''' Each instance registers its own soil parameter, defaulting to key 0, and builds its own
        ''' period list. Only the coefficients are shared between instances.
        ''' </summary>
        Public Sub New()
            mvarUserName = "Empty name"

            'Inicialización de parámetros
            Dim collection As New Hashtable
            collection.Clear()
            ' getAcceleration casts the parameter value to Double and multiplies it by Coef_6. A
            ' value of 0 adds nothing, and a value of 1 adds Coef_6 to log10 of the median. At row
            ' 1 that is 0.112, or a factor of about 1.29 on the median.
            collection.Add(0, "Rock")
            collection.Add(1, "Soil")
            Dim newParam As New Parameters.ParEnumerated(mvarNombreParametro, collection, 0)
            mvarParameters.Add(newParam.Name, newParam)

            ' ReDim gives 48 slots, the same bounds as the coefficient arrays. Slot 0 stays 0 and
            ' unused. The periods from slot 1 to slot 47 rise strictly, from 0 to 2.
            ReDim mvarPeriodo(NumPeriodo)
            mvarPeriodo(1) = 0
            ' The table jumps from 0 to 0.1, so any requested period between them lies between
            ' rows 1 and 2.
            mvarPeriodo(2) = 0.1
            mvarPeriodo(3) = 0.11
            mvarPeriodo(4) = 0.12
            mvarPeriodo(5) = 0.13
            mvarPeriodo(6) = 0.14
            mvarPeriodo(7) = 0.15
            mvarPeriodo(8) = 0.16
            mvarPeriodo(9) = 0.17
            mvarPeriodo(10) = 0.18
            mvarPeriodo(11) = 0.19
            mvarPeriodo(12) = 0.2
            mvarPeriodo(13) = 0.22
            mvarPeriodo(14) = 0.24
            mvarPeriodo(15) = 0.26
            mvarPeriodo(16) = 0.28
            mvarPeriodo(17) = 0.3
            mvarPeriodo(18) = 0.32
            mvarPeriodo(19) = 0.34
            mvarPeriodo(20) = 0.36
            mvarPeriodo(21) = 0.38
            mvarPeriodo(22) = 0.4
            mvarPeriodo(23) = 0.42
            mvarPeriodo(24) = 0.44
            mvarPeriodo(25) = 0.46
            mvarPeriodo(26) = 0.48
            mvarPeriodo(27) = 0.5
            mvarPeriodo(28) = 0.55
            mvarPeriodo(29) = 0.6
            mvarPeriodo(30) = 0.65
            mvarPeriodo(31) = 0.7
            mvarPeriodo(32) = 0.75
            mvarPeriodo(33) = 0.8
            mvarPeriodo(34) = 0.85
            mvarPeriodo(35) = 0.9
            mvarPeriodo(36) = 0.95
            mvarPeriodo(37) = 1
            mvarPeriodo(38) = 1.1
            mvarPeriodo(39) = 1.2
            mvarPeriodo(40) = 1.3
            mvarPeriodo(41) = 1.4
            mvarPeriodo(42) = 1.5
            mvarPeriodo(43) = 1.6
            mvarPeriodo(44) = 1.7
            mvarPeriodo(45) = 1.8
            mvarPeriodo(46) = 1.9
            mvarPeriodo(47) = 2
        End Sub

        Public ReadOnly Property TectonicRegion() As Enumeraciones.Enumeraciones.TectonicRegime Implements AttenuationInterfaces.IAttenuationModel.TectonicRegion
            Get
                TectonicRegion = Enumeraciones.Enumeraciones.TectonicRegime.Active_Shallow_Crustal
            End Get
        End Property

        Public ReadOnly Property ShortName() As String Implements AttenuationInterfaces.IAttenuationModel.ShortName
            Get
                ShortName = "Spudich et al. (1999; SEA99)"
            End Get
        End Property

        Public ReadOnly Property DistanceType() As Enumeraciones.Enumeraciones.TipoDistancia Implements AttenuationInterfaces.IAttenuationModel.DistanceType
            Get
                ' This matches the Focal distance type that SacaAcel requests from GetDistance, so
                ' the distance the interface reports and the distance the formula uses are the
                ' same kind.
                DistanceType = Enumeraciones.Enumeraciones.TipoDistancia.Focal
            End Get
        End Property

        Public Function getAcceleration(ByVal Period As Double, ByVal Site As Crisis.Geometry.PointType, ByVal SiteInDegrees As Crisis.Geometry.PointType, ByVal hypocenter As Seismicity.Hypocenter) As VariableAleatoria Implements AttenuationInterfaces.IAttenuationModel.getAcceleration

            Dim factor As Double
            ' The unit factor is applied only after interpolation, so both rows are computed and
            ' interpolated in the model's own cm/s/s. Only Central is divided, and Dispersion is
            ' left as SacaAcel and the interpolation produced it.
            factor = UnitsCoefficient

            ' This has to come before SacaAcel runs, because SacaAcel reads ParameterSoilType from
            ' the instance.
            ParameterSoilType = CType(Parameter(mvarNombreParametro).Value, Double)

            'Constantes del modelo
            Dim LimAlto As Integer = 0
            Dim LimBajo As Integer = 0
            Dim AccLimAlto As New VariableAleatoria(TipoDistribucion.Lognormal)
            Dim AccLimBajo As New VariableAleatoria(TipoDistribucion.Lognormal)
            Dim AccInterpolada As New VariableAleatoria(TipoDistribucion.Lognormal)
            Dim PeriodLimBajo As Double = 0.0
            Dim PeriodLimAlto As Double = 0.0

            ' Truncado 
            Dim SigmaAJUSTE As Double = SigmaTruncation

            AccLimAlto = New VariableAleatoria(TipoDistribucion.Lognormal)
            AccLimBajo = New VariableAleatoria(TipoDistribucion.Lognormal)
            AccInterpolada = New VariableAleatoria(TipoDistribucion.Lognormal)

            ' LimAlto and LimBajo start at 0 and are used directly as coefficient rows below, so
            ' this call has to leave them between 1 and 47. Row 0 holds only zeros: Coef_N is 0,
            ' so the distance is unpadded; every term is 0, so logAcel is 0, the median is 1 and
            ' the dispersion is 0.
            SacaPeriodosInterpolacion(Period, PeriodLimAlto, PeriodLimBajo, LimAlto, LimBajo)

            ' Calculamos el valor central y la dispersión (suponiendo lognormal)
            AccLimAlto = SacaAcel(LimAlto, Site, hypocenter)
            ' Both rows use the same site, event and soil value, so the two medians differ only
            ' through the coefficients of their periods.
            AccLimBajo = SacaAcel(LimBajo, Site, hypocenter)

            'Interpolamos
            AccInterpolada = InterExtraPolate(Period, AccLimAlto, PeriodLimAlto, AccLimBajo, PeriodLimBajo)
            ' Convertimos a unidades de CRISIS (g)
            AccInterpolada.Central /= factor
            ' Aseguramos que el tipo de distribución es LN
            AccInterpolada.Tipo = TipoDistribucion.Lognormal
            ' Comprobamos que el valor es menor que el limite de truncado y Actualizamos el valor a devolver
            Return Trunca(AccInterpolada, SigmaAJUSTE)

        End Function

        ' Parámetro de validez de la ley, esta función se puede implementar o no (el valor que retorna por defecto es -1)
        Public ReadOnly Property MinimumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
            Get
                ' getAcceleration and SacaAcel do not test any of the four validity bounds. They
                ' are only reported through the interface, so an event at 150 distance units or
                ' magnitude 8 still gets a value.
                MinimumValidDistance = 0.1
            End Get
        End Property

        ' Parámetro de validez de la ley, esta función se puede implementar o no (el valor que retorna por defecto es -1)
        Public ReadOnly Property MaximumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
            Get
                MaximumValidDistance = 100
            End Get
        End Property

        ' Parámetro de validez de la ley, esta función se puede implementar o no (el valor que retorna por defecto es -1)
        Public ReadOnly Property MaximumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
            Get
                MaximumValidMagnitude = 7.5
            End Get
        End Property

        Public ReadOnly Property MinimumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
            Get
                MinimumValidMagnitude = 5
            End Get
        End Property

        Public ReadOnly Property OriginalUnits() As String Implements AttenuationInterfaces.IAttenuationModel.OriginalUnits
            Get
                ' The median SacaAcel builds as 10 ^ logAcel is taken to be in these units until
                ' getAcceleration divides it by UnitsCoefficient.
                OriginalUnits = "cm/s/s"
            End Get
        End Property

        'Descripción corta, que pueden ser varias líneas
        Public ReadOnly Property BriefDescription() As String Implements AttenuationInterfaces.IAttenuationModel.BriefDescription
            Get
                BriefDescription = "Horizontal spectral accelerations (5% damping) for events in extensional tectonic regimes, world-wide"
            End Get
        End Property

        Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements AttenuationInterfaces.IAttenuationModel.ResidualDistribution
            Get
                ' This agrees with the Lognormal type given to every VariableAleatoria in this
                ' class, and getAcceleration sets that type again before returning.
                ResidualDistribution = TipoDistribucion.Lognormal
            End Get
        End Property

        Public ReadOnly Property PhysicalDimension() As DimensionClasses.Dimensione Implements AttenuationInterfaces.IAttenuationModel.PhysicalDimension
            Get
                ' Each read returns a new Acceleration object.
                PhysicalDimension = New DimensionClasses.Acceleration
            End Get
        End Property

        ' Modelo en si
        Private Function SacaAcel(ByVal I As Integer, ByVal Site As Crisis.Geometry.PointType, ByVal hypocenter As Seismicity.Hypocenter) As VariableAleatoria

            Dim logAcel As Double
            Dim mag As Double
            Dim RhypoCorr As Double
            Dim distanciaAux As Double

            distanciaAux = hypocenter.GetDistance(Site, Enumeraciones.Enumeraciones.TipoDistancia.Focal)
            ' Because Coef_N is padded in, log10 stays finite even at a distance of 0. At row 1
            ' the padded distance is then 7.27, with log10 0.862.
            RhypoCorr = Math.Sqrt(Math.Pow(distanciaAux, 2.0) + Math.Pow(Coef_N(I), 2.0))
            Dim Accel As New VariableAleatoria(TipoDistribucion.Lognormal)
            mag = hypocenter.Magnitud
            ' Magnitude enters as mag - 6, so at magnitude 6 both magnitude terms vanish and
            ' Coef_1 is the log10 median before distance and soil. At magnitude 7, row 2 adds
            ' 0.327 - 0.098 = 0.229.
            logAcel = Coef_1(I) + Coef_2(I) * (mag - 6.0) + Coef_3(I) * (mag - 6.0) ^ 2 + Coef_5(I) * Log10(RhypoCorr) + Coef_6(I) * ParameterSoilType
            ' The base-10 power undoes the base-10 logarithm used for the distance term. Rows 2 to
            ' 47 have a negative Coef_3, so there the magnitude curve bends downward away from 6.
            Accel.Central = 10 ^ logAcel
            Accel.Dispersion = Coef_Sigma(I)
            Accel.Tipo = TipoDistribucion.Lognormal

            Return Accel

        End Function

    End Class

    '**************************** DGarcia05 ***********************************************
    ' Caso Representativo: Garcia et al. (2005). Seismic ground-motion on the Gulf of Mexico: effects on Mexico City , Earthquake Spectra, Vol 21 No 3 pp 710-735, Aug 2005
    <Serializable()> _
    Public Class DGarcia05
        Inherits BaseAttenuation
        Implements AttenuationInterfaces.IAttenuationModel

        ' Constantes
        Private Const NumPeriodo As Integer = 16

        ' Arrays para coeficientes
        Private Shared Coef_1(NumPeriodo) As Double
        ''' <summary>
        ''' DGarcia05 computes log10 of the median as Coef_1 + Coef_2*M + Coef_3*R - Coef_4*log10 R
        ''' + Coef_5*depth. R is the rupture distance padded by a length that grows with magnitude.
        ''' The arrays have 17 slots, 0 to 16. Rows 1 to 16 are filled, and slot 0 keeps 0 in every
        ''' array.
        ''' </summary>
        Private Shared Coef_2(NumPeriodo) As Double
        Private Shared Coef_3(NumPeriodo) As Double
        Private Shared Coef_4(NumPeriodo) As Double
        Private Shared Coef_5(NumPeriodo) As Double
        Private Shared Coef_Sigma(NumPeriodo) As Double

        ''' <summary>
        ''' Rows 1 to 16 pair with periods 0 to 5 in the instance constructor. Coef_4 is 1.0 in
        ''' every row, so the log distance term is always exactly minus log10 R. Coef_3 is negative
        ''' in every row, which adds a linear decrease with R on top of that.
        ''' </summary>
        Shared Sub New()
            ' Asignamos los coeficientes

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
            Coef_1(16) = -4.3
            Coef_2(16) = 0.97
            Coef_3(16) = -0.0007
            Coef_4(16) = 1.0
            Coef_5(16) = 0.001
            Coef_Sigma(16) = 0.576
        End Sub

        ''' <summary>
        ''' No parameter is registered, so SacaAcel depends only on magnitude, rupture distance and
        ''' depth.
        ''' </summary>
        Public Sub New()
            mvarUserName = "Empty name"


            ' Slot 0 stays 0 and unused. The periods in slots 1 to 16 rise strictly from 0 to 5,
            ' and slot k pairs with coefficient row k.
            ReDim mvarPeriodo(NumPeriodo)
            mvarPeriodo(1) = 0
            mvarPeriodo(2) = 0.04
            mvarPeriodo(3) = 0.05
            mvarPeriodo(4) = 0.075
            mvarPeriodo(5) = 0.1
            mvarPeriodo(6) = 0.2
            mvarPeriodo(7) = 0.3
            mvarPeriodo(8) = 0.4
            mvarPeriodo(9) = 0.5
            mvarPeriodo(10) = 0.752
            mvarPeriodo(11) = 1.0
            mvarPeriodo(12) = 1.493
            mvarPeriodo(13) = 2.0
            mvarPeriodo(14) = 3.0
            mvarPeriodo(15) = 4.0
            mvarPeriodo(16) = 5.0

        End Sub

        ' El Tectonic Regime para García 2005 es Subduction, en pruebas
        Public ReadOnly Property TectonicRegion() As Enumeraciones.Enumeraciones.TectonicRegime Implements AttenuationInterfaces.IAttenuationModel.TectonicRegion
            Get
                TectonicRegion = Enumeraciones.Enumeraciones.TectonicRegime.Subduction
            End Get
        End Property

        Public ReadOnly Property ShortName() As String Implements AttenuationInterfaces.IAttenuationModel.ShortName
            Get
                ShortName = "García et al. (2005)"
            End Get
        End Property

        Public ReadOnly Property DistanceType() As Enumeraciones.Enumeraciones.TipoDistancia Implements AttenuationInterfaces.IAttenuationModel.DistanceType
            Get
                ' This matches the Rrup distance that SacaAcel requests from GetDistance.
                DistanceType = Enumeraciones.Enumeraciones.TipoDistancia.Rrup
            End Get
        End Property

        Public Function getAcceleration(ByVal Period As Double, ByVal Site As Crisis.Geometry.PointType, ByVal SiteInDegrees As Crisis.Geometry.PointType, ByVal hypocenter As Seismicity.Hypocenter) As VariableAleatoria Implements AttenuationInterfaces.IAttenuationModel.getAcceleration

            Dim factor As Double
            ' The steps are the same as in SEA99.getAcceleration, except that no parameter is read
            ' first, because SacaAcel here uses no instance state.
            factor = UnitsCoefficient


            'Constantes del modelo
            Dim LimAlto As Integer = 0
            Dim LimBajo As Integer = 0
            Dim AccLimAlto As VariableAleatoria
            Dim AccLimBajo As VariableAleatoria
            Dim AccInterpolada As VariableAleatoria
            Dim PeriodLimBajo As Double = 0.0
            Dim PeriodLimAlto As Double = 0.0

            ' Truncado 
            Dim SigmaAJUSTE As Double = SigmaTruncation

            AccLimAlto = New VariableAleatoria(TipoDistribucion.Lognormal)
            AccLimBajo = New VariableAleatoria(TipoDistribucion.Lognormal)
            AccInterpolada = New VariableAleatoria(TipoDistribucion.Lognormal)

            ' As in SEA99, the two returned rows have to fall between 1 and 16. Row 0 would give
            ' logAcel 0 and so a median of 1, because Coef_4 there is 0 and the log distance term
            ' drops out as well.
            SacaPeriodosInterpolacion(Period, PeriodLimAlto, PeriodLimBajo, LimAlto, LimBajo)

            ' Calculamos el valor central y la dispersión (suponiendo lognormal)
            AccLimAlto = SacaAcel(LimAlto, Site, hypocenter)
            ' The same site and event are used for both rows, so only the coefficients of the two
            ' periods separate the medians before interpolation.
            AccLimBajo = SacaAcel(LimBajo, Site, hypocenter)

            'Interpolamos
            AccInterpolada = InterExtraPolate(Period, AccLimAlto, PeriodLimAlto, AccLimBajo, PeriodLimBajo)
            ' Convertimos a unidades de CRISIS (g)
            AccInterpolada.Central /= factor
            ' Aseguramos que el tipo de distribución es LN
            AccInterpolada.Tipo = TipoDistribucion.Lognormal
            ' Comprobamos que el valor es menor que el limite de truncado y Actualizamos el valor a devolver
            Return Trunca(AccInterpolada, SigmaAJUSTE)


        End Function

        ' Parámetro de validez de la ley, esta función se puede implementar o no (el valor que retorna por defecto es -1)
        Public ReadOnly Property MinimumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
            Get
                ' Validity bounds in the units GetDistance returns for Rrup: 0.1 to 400.
                ' Valid magnitudes run from 5 to 8.
                MinimumValidDistance = 0.1
            End Get
        End Property

        ' Parámetro de validez de la ley, esta función se puede implementar o no (el valor que retorna por defecto es -1)
        Public ReadOnly Property MaximumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
            Get
                ' getAcceleration does not enforce these distance and magnitude bounds either.
                ' They are only reported through the interface.
                MaximumValidDistance = 400
            End Get
        End Property

        ' Parámetro de validez de la ley, esta función se puede implementar o no (el valor que retorna por defecto es -1)
        Public ReadOnly Property MaximumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
            Get
                MaximumValidMagnitude = 8
            End Get
        End Property

        Public ReadOnly Property MinimumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
            Get
                MinimumValidMagnitude = 5
            End Get
        End Property

        Public ReadOnly Property OriginalUnits() As String Implements AttenuationInterfaces.IAttenuationModel.OriginalUnits
            Get
                ' The median from SacaAcel is taken to be in these units until getAcceleration
                ' divides it by UnitsCoefficient.
                OriginalUnits = "cm/s/s"
            End Get
        End Property

        'Descripción corta, que pueden ser varias líneas
        Public ReadOnly Property BriefDescription() As String Implements AttenuationInterfaces.IAttenuationModel.BriefDescription
            Get
                BriefDescription = _
                "Ground-motion prediction model for the horizontal spectral acceleration produced by intra-slab subduction earthquakes, obtained with intermediate-depth Mexican earthquakes"
            End Get
        End Property

        Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements AttenuationInterfaces.IAttenuationModel.ResidualDistribution
            Get
                ' This agrees with the Lognormal type set on every VariableAleatoria built in this
                ' class.
                ResidualDistribution = TipoDistribucion.Lognormal
            End Get
        End Property

        Public ReadOnly Property PhysicalDimension() As DimensionClasses.Dimensione Implements AttenuationInterfaces.IAttenuationModel.PhysicalDimension
            Get
                PhysicalDimension = New DimensionClasses.Acceleration
            End Get
        End Property

        ' Modelo en si
        Private Function SacaAcel(ByVal I As Integer, ByVal Site As Crisis.Geometry.PointType, ByVal hypocenter As Seismicity.Hypocenter) As VariableAleatoria

            ' The method evaluates one coefficient row I. For example, at row 1 with magnitude 6,
            ' Rrup 50 and depth 50: h = 8.26 and R = sqrt(2500 + 68.3) = 50.68. Then logAcel =
            ' -0.2 + 3.54 - 0.198 - 1.705 + 0.4 = 1.837, giving a median of about 68.8 cm/s/s with
            ' dispersion 0.645.
            Dim logAcel As Double
            Dim mag As Double
            Dim prof As Double
            Dim h As Double, R As Double
            mag = hypocenter.Magnitud

            prof = 0.0
            ' Depth comes from GetProf for this site and enters linearly through Coef_5. At row 1
            ' a depth of 50 adds 0.4 to log10, about a factor of 2.5 on the median.
            prof = hypocenter.GetProf(Site)

            Dim Distancia_Rrup As Double
            ' This holds the Rrup distance, matching DistanceType.
            Distancia_Rrup = hypocenter.GetDistance(Site, Enumeraciones.Enumeraciones.TipoDistancia.Rrup)
            ' The padding length h grows with magnitude by a factor of 10^0.507, about 3.21 per
            ' magnitude unit. It is 2.57 at magnitude 5, 8.26 at magnitude 6 and 85.3 at magnitude
            ' 8, in the same units as Distancia_Rrup.
            h = 0.0075 * 10 ^ (0.507 * mag)
            ' R is never below h, so log10 R stays finite even when Rrup is 0. At magnitude 8 the
            ' padding dominates at short range: Rrup 20 gives R of about 87.6.
            R = Math.Sqrt(Math.Pow(Distancia_Rrup, 2.0) + Math.Pow(h, 2.0))


            Dim Accel As New VariableAleatoria(TipoDistribucion.Lognormal)

            ' Coef_4 is subtracted here instead of being stored as a negative number. Changing the
            ' sign of a Coef_4 value would therefore reverse the direction of the distance decay.
            logAcel = Coef_1(I) + Coef_2(I) * mag + Coef_3(I) * R - Coef_4(I) * Log10(R) + Coef_5(I) * prof
            ' The median is the base-10 power of the sum, matching the Log10 used on R. Dispersion
            ' is copied unchanged from Coef_Sigma for the same row.
            Accel.Central = 10 ^ logAcel
            Accel.Dispersion = Coef_Sigma(I)
            Accel.Tipo = TipoDistribucion.Lognormal
            Return Accel

        End Function

    End Class

End Namespace
