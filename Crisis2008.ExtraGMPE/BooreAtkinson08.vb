' Computes the median ground-motion amplitude in g and its log standard deviation for one
' coefficient index, from magnitude, JyB distance, fault mechanism and a site Vs30. A shared
' constructor fills per-index coefficient arrays and a ground-class Vs30 table once, for all
' instances. The instance constructor registers the user parameters and the period list.
' getAccelerationIndexedPeriod copies the parameters into fields and calls pga4nl_calc for a
' reference rock PGA, which uses the index-1 coefficients and no site term. It then adds
' magnitude, distance and site terms in natural-log space and exponentiates the sum.
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Parametros.Interfases
Imports System.Math
Imports WELTEZO.RandomFunctions
Imports System.Runtime.CompilerServices
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.Seismicity
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis.Geometry

''' <summary>
''' Parameter storage (mvarParameters, Parameter) and mvarPeriodo come from BaseAttenuation. The
''' shared coefficient tables are not instance fields, so serialization does not carry them; the
''' shared constructor rebuilds them.
''' </summary>
<Serializable()> _
Public Class BooreAtkinson08

    Inherits BaseAttenuation
    Implements IAttenuationModel

    ''' <summary>
    ''' Display names at indices 1 to 7; index 0 stays Nothing. Each name is both the key under
    ''' which the constructor stores a parameter and the key getAccelerationIndexedPeriod uses to
    ''' read it back, so the two must match exactly.
    ''' </summary>
    Private Shared mvarNombresParametros(7) As String

    Private Shared blin() As Double
    Private Shared b1() As Double
    Private Shared b2() As Double
    Private Shared h() As Double
    Private Shared c1() As Double
    Private Shared c2() As Double
    Private Shared c3() As Double
    Private Shared e1() As Double
    Private Shared e2() As Double
    Private Shared e3() As Double
    Private Shared e4() As Double
    Private Shared e5() As Double
    Private Shared e6() As Double
    Private Shared e7() As Double
    Private Shared Mh() As Double
    
    ''' <summary>
    ''' Log-space standard deviations per index. The result takes sTU when the mechanism is
    ''' unspecified (FT = 1) and sTM for the three specified mechanisms.
    ''' </summary>
    Private Shared s() As Double
    Private Shared sU() As Double
    Private Shared sM() As Double
    Private Shared sTM() As Double
    Private Shared sTU() As Double

    ''' <summary>
    ''' Site velocities in m/s. The first index is the Ground type key (1 to 5) and the second is
    ''' the averaging key from Geometric mean of Vs30 (1 to 5). A zero entry means no value for that
    ''' pair, and the lookup then falls back to column 4.
    ''' </summary>
    Private Shared vs30(,) As Double

    ''' <summary>
    ''' ReDim with this bound gives each array slots 0 to 22; slot 0 is never assigned.
    ''' </summary>
    Private Shared num_parametro As Integer = 22

    ''' <summary>
    ''' Runs once before the class is first used, so the tables and names exist before any instance
    ''' constructor reads mvarNombresParametros.
    ''' </summary>
    Shared Sub New()
        

        mvarNombresParametros(1) = "Data"
        mvarNombresParametros(2) = "Fault type"
        mvarNombresParametros(3) = "Ground type"
        mvarNombresParametros(4) = "Geometric mean of Vs30"
        mvarNombresParametros(5) = "Vs30"
        mvarNombresParametros(6) = "Units coefficient"
        mvarNombresParametros(7) = "Sigma truncation"

        ' Coefficients are set by hand below for indices 1 to 22; an index left unset would read
        ' as 0 without any error.
        ReDim b1(num_parametro)
        ReDim b2(num_parametro)
        ReDim blin(num_parametro)
        ReDim c1(num_parametro)
        ReDim c2(num_parametro)
        ReDim c3(num_parametro)
        ReDim h(num_parametro)
        ReDim e1(num_parametro)
        ReDim e2(num_parametro)
        ReDim e3(num_parametro)
        ReDim e4(num_parametro)
        ReDim e5(num_parametro)
        ReDim e6(num_parametro)
        ReDim e7(num_parametro)
        ReDim Mh(num_parametro)
        ReDim s(num_parametro)
        ReDim sU(num_parametro)
        ReDim sM(num_parametro)
        ReDim sTM(num_parametro)
        ReDim sTU(num_parametro)

        ' Rows and columns 0 stay unset; only 1 to 5 in each dimension carry values.
        ReDim vs30(5, 5)

        'COEFICIENTES DE PGA *******************************************************************************

        blin(1) = -0.36
        ' b1 and b2 bound the nonlinear site slope. Vs30 ≤ 180 takes b1, 300 takes b2, and the
        ' slope falls to 0 at 760, with log interpolation between those points.
        b1(1) = -0.64
        b2(1) = -0.14

        'COEFICIENTES DE PGA+ONE SECOND *******************************************************************************

        blin(2) = -0.36
        b1(2) = -0.64
        b2(2) = -0.14

        'COEFICIENTES DE PGA*****************************************************************************

        blin(3) = -0.34
        b1(3) = -0.63
        b2(3) = -0.12

        ' COEFICIENTES DE T=0.01***************************************************************************

        blin(4) = -0.33
        b1(4) = -0.62
        b2(4) = -0.11


        ' COEFICIENTES DE T=0.02***************************************************************************

        blin(5) = -0.29
        b1(5) = -0.64
        b2(5) = -0.11

        'COEFICIENTES DE T=0.03*****************************************************************************

        blin(6) = -0.23
        b1(6) = -0.64
        b2(6) = -0.11

        'COEFICIENTES DE T=0.05*****************************************************************************

        blin(7) = -0.25
        b1(7) = -0.6
        b2(7) = -0.13

        'COEFICIENTES DE T=0.075****************************************************************************

        blin(8) = -0.28
        b1(8) = -0.53
        b2(8) = -0.18

        'COEFICIENTES DE T=0.1*****************************************************************************

        blin(9) = -0.31
        b1(9) = -0.52
        b2(9) = -0.19

        'COEFICIENTES DE T=0.15****************************************************************************

        blin(10) = -0.39
        b1(10) = -0.52
        b2(10) = -0.16

        'COEFICIENTES DE T=0.2******************************************************************************

        blin(11) = -0.44
        b1(11) = -0.52
        b2(11) = -0.14

        'COEFICIENTES DE T=0.25*****************************************************************************

        blin(12) = -0.5
        b1(12) = -0.51
        b2(12) = -0.1

        'COEFICIENTES DE T=0.3*****************************************************************************

        blin(13) = -0.6
        b1(13) = -0.5
        b2(13) = -0.06

        'COEFICIENTES DE T=0.4*****************************************************************************

        blin(14) = -0.69
        b1(14) = -0.47
        b2(14) = 0

        'COEFICIENTES DE T=0.5*****************************************************************************

        blin(15) = -0.7
        b1(15) = -0.44
        b2(15) = 0

        'COEFICIENTES DE T=0.75*****************************************************************************

        blin(16) = -0.72
        b1(16) = -0.4
        b2(16) = 0

        'COEFICIENTES DE T=1*******************************************************************************

        blin(17) = -0.73
        b1(17) = -0.38
        b2(17) = 0

        'COEFICIENTES DE T=1.5*****************************************************************************

        blin(18) = -0.74
        b1(18) = -0.34
        b2(18) = 0

        'COEFICIENTES DE T=2*******************************************************************************

        blin(19) = -0.75
        b1(19) = -0.31
        b2(19) = 0

        'COEFICIENTES DE T=3*******************************************************************************

        blin(20) = -0.75
        b1(20) = -0.291
        b2(20) = 0

        'COEFICIENTES DE T=4*******************************************************************************

        blin(21) = -0.692
        b1(21) = -0.247
        b2(21) = 0

        'COEFICIENTES DE T=5*******************************************************************************

        blin(22) = -0.65
        b1(22) = -0.215
        b2(22) = 0

        'COEFICIENTES DE PGA*******************************************************************************

        c1(1) = -0.6605
        ' h enters as r = sqrt(Rjb^2 + h^2), which keeps r ≥ h even at Rjb = 0, so the
        ' log-distance term stays finite. c1 and c2 scale ln(r) with magnitude, and c3 scales r
        ' linearly.
        c2(1) = 0.1197
        c3(1) = -0.01151
        h(1) = 1.35

        'COEFICIENTES DE PGA+ONE SECOND*******************************************************************************

        c1(2) = -0.6622
        c2(2) = 0.12
        c3(2) = -0.01151
        h(2) = 1.35

        'COEFICIENTES DE PGA*******************************************************************************

        c1(3) = -0.666
        c2(3) = 0.1228
        c3(3) = -0.01151
        h(3) = 1.35

        'COEFICIENTES DE T=0.01*******************************************************************************

        c1(4) = -0.6901
        c2(4) = 0.1283
        c3(4) = -0.01151
        h(4) = 1.35

        'COEFICIENTES DE T=0.02*******************************************************************************

        c1(5) = -0.717
        c2(5) = 0.1317
        c3(5) = -0.01151
        h(5) = 1.35

        'COEFICIENTES DE T=0.03*******************************************************************************

        c1(6) = -0.7205
        c2(6) = 0.1237
        c3(6) = -0.01151
        h(6) = 1.55

        'COEFICIENTES DE T=0.05*******************************************************************************

        c1(7) = -0.7081
        c2(7) = 0.1117
        c3(7) = -0.01151
        h(7) = 1.68

        'COEFICIENTES DE T=0.075*******************************************************************************

        c1(8) = -0.6961
        c2(8) = 0.09884
        c3(8) = -0.01113
        h(8) = 1.86

        'COEFICIENTES DE T=0.1*******************************************************************************

        c1(9) = -0.583
        c2(9) = 0.04273
        c3(9) = -0.00952
        h(9) = 1.98

        'COEFICIENTES DE T=0.15*******************************************************************************

        c1(10) = -0.5726
        c2(10) = 0.02977
        c3(10) = -0.00837
        h(10) = 2.07

        'COEFICIENTES DE T=0.2*******************************************************************************

        c1(11) = -0.5543
        c2(11) = 0.01955
        c3(11) = -0.0075
        h(11) = 2.14

        'COEFICIENTES DE T=0.25*******************************************************************************

        c1(12) = -0.6443
        c2(12) = 0.04394
        c3(12) = -0.00626
        h(12) = 2.24

        'COEFICIENTES DE T=0.3*******************************************************************************

        c1(13) = -0.6914
        c2(13) = 0.0608
        c3(13) = -0.0054
        h(13) = 2.32

        'COEFICIENTES DE T=0.4*******************************************************************************

        c1(14) = -0.7408
        c2(14) = 0.07518
        c3(14) = -0.00409
        h(14) = 2.46

        'COEFICIENTES DE T=0.5*******************************************************************************

        c1(15) = -0.8183
        c2(15) = 0.1027
        c3(15) = -0.00334
        h(15) = 2.54

        'COEFICIENTES DE T=0.75*******************************************************************************

        c1(16) = -0.8303
        c2(16) = 0.09793
        c3(16) = -0.00255
        h(16) = 2.66

        'COEFICIENTES DE T=1*******************************************************************************

        c1(17) = -0.8285
        c2(17) = 0.09432
        c3(17) = -0.00217
        h(17) = 2.73

        'COEFICIENTES DE T=1.5*******************************************************************************

        c1(18) = -0.7844
        c2(18) = 0.07282
        c3(18) = -0.00191
        h(18) = 2.83

        'COEFICIENTES DE T=2*******************************************************************************

        c1(19) = -0.6854
        c2(19) = 0.03758
        c3(19) = -0.00191
        h(19) = 2.89

        'COEFICIENTES DE T=3*******************************************************************************

        c1(20) = -0.5096
        c2(20) = -0.02391
        c3(20) = -0.00191
        h(20) = 2.93

        'COEFICIENTES DE T=4*******************************************************************************

        c1(21) = -0.3724
        c2(21) = -0.06568
        c3(21) = -0.00191
        h(21) = 3

        'COEFICIENTES DE T=5*******************************************************************************

        c1(22) = -0.09824
        c2(22) = -0.138
        c3(22) = -0.00191
        h(22) = 3.04

        ' COEFICIENTES DE PGA*****************************************************************************

        e1(1) = -0.53804
        ' e1 to e4 are the per-mechanism constants, and exactly one is used per call. e5 and e6
        ' shape the magnitude scaling at or below Mh, and e7 is the slope above it.
        e2(1) = -0.5035
        e3(1) = -0.75472
        e4(1) = -0.5097
        e5(1) = 0.28805
        e6(1) = -0.10164
        e7(1) = 0.0
        Mh(1) = 6.75

        'COEFICIENTES DE PGA+1SECOND*****************************************************************************
        e1(2) = -0.52883
        e2(2) = -0.49429
        e3(2) = -0.74551
        e4(2) = -0.49966
        e5(2) = 0.28897
        e6(2) = -0.10019
        e7(2) = 0.0
        Mh(2) = 6.75

        'COEFICIENTES DE PGA*****************************************************************************

        e1(3) = -0.52192
        e2(3) = -0.48508
        e3(3) = -0.73906
        e4(3) = -0.48895
        e5(3) = 0.25144
        e6(3) = -0.11006
        e7(3) = 0.0
        Mh(3) = 6.75

        'COEFICIENTES DE T=0.01****************************************************************************

        e1(4) = -0.45285
        e2(4) = -0.41831
        e3(4) = -0.66722
        e4(4) = -0.42229
        e5(4) = 0.17976
        e6(4) = -0.12858
        e7(4) = 0.0
        Mh(4) = 6.75

        'COEFICIENTES DE T=0.02******************************************************************************

        e1(5) = -0.28476
        e2(5) = -0.25022
        e3(5) = -0.48462
        e4(5) = -0.26092
        e5(5) = 0.06369
        e6(5) = -0.15752
        e7(5) = 0.0
        Mh(5) = 6.75

        'COEFICIENTES DE T=0.03******************************************************************************

        e1(6) = 0.00767
        e2(6) = 0.04912
        e3(6) = -0.20578
        e4(6) = 0.02706
        e5(6) = 0.0117
        e6(6) = -0.17051
        e7(6) = 0.0
        Mh(6) = 6.75

        'COEFICIENTES DE T=0.05******************************************************************************

        e1(7) = 0.20109
        e2(7) = 0.23102
        e3(7) = 0.03058
        e4(7) = 0.22193
        e5(7) = 0.04697
        e6(7) = -0.15948
        e7(7) = 0.0
        Mh(7) = 6.75

        'COEFICIENTES DE T=0.075******************************************************************************

        e1(8) = 0.46128
        e2(8) = 0.48661
        e3(8) = 0.30185
        e4(8) = 0.49328
        e5(8) = 0.1799
        e6(8) = -0.14539
        e7(8) = 0.0
        Mh(8) = 6.75


        'COEFICIENTES DE T=0.1******************************************************************************

        e1(9) = 0.5718
        e2(9) = 0.59253
        e3(9) = 0.4086
        e4(9) = 0.61472
        e5(9) = 0.52729
        e6(9) = -0.12964
        e7(9) = 0.00102
        Mh(9) = 6.75

        'COEFICIENTES DE T=0.15******************************************************************************

        e1(10) = 0.51884
        e2(10) = 0.53496
        e3(10) = 0.3388
        e4(10) = 0.57747
        e5(10) = 0.6088
        e6(10) = -0.13843
        e7(10) = 0.08607
        Mh(10) = 6.75

        'COEFICIENTES DE T=0.2*****************************************************************************

        e1(11) = 0.43825
        e2(11) = 0.44516
        e3(11) = 0.25356
        e4(11) = 0.5199
        e5(11) = 0.64472
        e6(11) = -0.15694
        e7(11) = 0.10601
        Mh(11) = 6.75

        'COEFICIENTES DE T=0.25*****************************************************************************

        e1(12) = 0.3922
        e2(12) = 0.40602
        e3(12) = 0.21398
        e4(12) = 0.4608
        e5(12) = 0.7861
        e6(12) = -0.07843
        e7(12) = 0.02262
        Mh(12) = 6.75

        'COEFICIENTES DE T=0.3*****************************************************************************

        e1(13) = 0.18957
        e2(13) = 0.19878
        e3(13) = 0.00967
        e4(13) = 0.26337
        e5(13) = 0.76837
        e6(13) = -0.09054
        e7(13) = 0.0
        Mh(13) = 6.75

        'COEFICIENTES DE T=0.4*****************************************************************************

        e1(14) = -0.21338
        e2(14) = -0.19496
        e3(14) = -0.49176
        e4(14) = -0.10813
        e5(14) = 0.75179
        e6(14) = -0.14053
        e7(14) = 0.10302
        Mh(14) = 6.75

        'COEFICIENTES DE T=0.5*****************************************************************************

        e1(15) = -0.46896
        e2(15) = -0.43443
        e3(15) = -0.78465
        e4(15) = -0.3933
        e5(15) = 0.6788
        e6(15) = -0.18257
        e7(15) = 0.05393
        Mh(15) = 6.75

        'COEFICIENTES DE T=0.75*****************************************************************************

        e1(16) = -0.86271
        e2(16) = -0.79593
        e3(16) = -1.20902
        e4(16) = -0.88085
        e5(16) = 0.70689
        e6(16) = -0.2595
        e7(16) = 0.19082
        Mh(16) = 6.75

        'COEFICIENTES DE T=1*****************************************************************************
        e1(17) = -1.22652
        e2(17) = -1.15514
        e3(17) = -1.57697
        e4(17) = -1.27669
        e5(17) = 0.77989
        e6(17) = -0.29657
        e7(17) = 0.29888
        Mh(17) = 6.75

        'COEFICIENTES DE T=1.5****************************************************************************

        e1(18) = -1.82979
        e2(18) = -1.7469
        e3(18) = -2.22584
        e4(18) = -1.91814
        e5(18) = 0.77966
        e6(18) = -0.45384
        e7(18) = 0.67466
        Mh(18) = 6.75

        'COEFICIENTES DE T=2****************************************************************************

        e1(19) = -2.24656
        e2(19) = -2.15906
        e3(19) = -2.58228
        e4(19) = -2.38168
        e5(19) = 1.24961
        e6(19) = -0.35874
        e7(19) = 0.79508
        Mh(19) = 6.75

        'COEFICIENTES DE T=3****************************************************************************

        e1(20) = -1.28408
        e2(20) = -1.2127
        e3(20) = -1.50904
        e4(20) = -1.41093
        e5(20) = 0.14271
        e6(20) = -0.39006
        e7(20) = 0.0
        ' From index 20 on Mh is 8.5, so magnitudes up to MaximumValidMagnitude (8) always take
        ' the quadratic branch for these indices.
        Mh(20) = 8.5

        'COEFICIENTES DE T=4***************************************************************************

        e1(21) = -1.43145
        e2(21) = -1.31632
        e3(21) = -1.81022
        e4(21) = -1.59217
        e5(21) = 0.52407
        e6(21) = -0.37578
        e7(21) = 0.0
        Mh(21) = 8.5

        'COEFICIENTES DE T=5**************************************************************************

        e1(22) = -2.15446
        e2(22) = -2.16137
        e3(22) = -2.53323
        e4(22) = -2.14635
        e5(22) = 0.40387
        e6(22) = -0.48492
        e7(22) = 0.0
        Mh(22) = 8.5

        'DESVIACION ESTANDAR PGA*************************************************************************
        s(1) = 0.502
        ' sTU is read when the mechanism is unspecified and sTM otherwise; both are taken directly
        ' as the Dispersion of the result.
        sU(1) = 0.265
        sTU(1) = 0.566
        sM(1) = 0.26
        sTM(1) = 0.564

        'DESVIACION ESTANDAR PGA+ONE SECOND*************************************************************************
        s(2) = 0.502
        sU(2) = 0.267
        sTU(2) = 0.569
        sM(2) = 0.262
        sTM(2) = 0.566

        'DESVIACION ESTANDAR PGA*************************************************************************
        s(3) = 0.502
        sU(3) = 0.267
        sTU(3) = 0.569
        sM(3) = 0.262
        sTM(3) = 0.566

        'DESVIACION ESTANDAR T=0.01*************************************************************************
        s(4) = 0.507
        sU(4) = 0.276
        sTU(4) = 0.578
        sM(4) = 0.274
        sTM(4) = 0.576

        'DESVIACION ESTANDAR T=0.02*************************************************************************
        s(5) = 0.516
        sU(5) = 0.286
        sTU(5) = 0.589
        sM(5) = 0.286
        sTM(5) = 0.589

        'DESVIACION ESTANDAR T=0.03*************************************************************************
        s(6) = 0.513
        sU(6) = 0.322
        sTU(6) = 0.606
        sM(6) = 0.32
        sTM(6) = 0.606

        'DESVIACION ESTANDAR T=0.05*************************************************************************
        s(7) = 0.52
        sU(7) = 0.313
        sTU(7) = 0.608
        sM(7) = 0.318
        sTM(7) = 0.608

        'DESVIACION ESTANDAR T=0.075***********************************************************************
        s(8) = 0.518
        sU(8) = 0.288
        sTU(8) = 0.592
        sM(8) = 0.29
        sTM(8) = 0.594

        'DESVIACION ESTANDAR T=0.1***********************************************************************
        s(9) = 0.523
        sU(9) = 0.283
        sTU(9) = 0.596
        sM(9) = 0.288
        sTM(9) = 0.596

        'DESVIACION ESTANDAR T=0.15***********************************************************************
        s(10) = 0.527
        sU(10) = 0.267
        sTU(10) = 0.592
        sM(10) = 0.267
        sTM(10) = 0.592

        'DESVIACION ESTANDAR T=0.2**************************************************************************
        s(11) = 0.546
        sU(11) = 0.272
        sTU(11) = 0.608
        sM(11) = 0.269
        sTM(11) = 0.608

        'DESVIACION ESTANDAR T=0.25*************************************************************************
        s(12) = 0.541
        sU(12) = 0.267
        sTU(12) = 0.603
        sM(12) = 0.267
        sTM(12) = 0.603

        'DESVIACION ESTANDAR T=0.3**************************************************************************
        s(13) = 0.555
        sU(13) = 0.265
        sTU(13) = 0.615
        sM(13) = 0.265
        sTM(13) = 0.615

        'DESVIACION ESTANDAR T=0.4**************************************************************************
        s(14) = 0.571
        sU(14) = 0.311
        sTU(14) = 0.649
        sM(14) = 0.299
        sTM(14) = 0.645

        'DESVIACION ESTANDAR T=0.5**************************************************************************
        s(15) = 0.573
        sU(15) = 0.318
        sTU(15) = 0.654
        sM(15) = 0.302
        sTM(15) = 0.647

        'DESVIACION ESTANDAR T=0.75**************************************************************************
        s(16) = 0.566
        sU(16) = 0.382
        sTU(16) = 0.684
        sM(16) = 0.373
        sTM(16) = 0.679

        'DESVIACION ESTANDAR T=1****************************************************************************
        s(17) = 0.58
        sU(17) = 0.398
        sTU(17) = 0.702
        sM(17) = 0.389
        sTM(17) = 0.7

        'DESVIACION ESTANDAR T=1.5**************************************************************************
        s(18) = 0.566
        sU(18) = 0.41
        sTU(18) = 0.7
        sM(18) = 0.401
        sTM(18) = 0.695

        'DESVIACION ESTANDAR T=2****************************************************************************
        s(19) = 0.583
        sU(19) = 0.394
        sTU(19) = 0.702
        sM(19) = 0.385
        sTM(19) = 0.698

        'DESVIACION ESTANDAR T=3****************************************************************************
        s(20) = 0.601
        sU(20) = 0.414
        sTU(20) = 0.73
        sM(20) = 0.437
        sTM(20) = 0.744

        'DESVIACION ESTANDAR T=4****************************************************************************
        s(21) = 0.626
        sU(21) = 0.465
        sTU(21) = 0.781
        sM(21) = 0.477
        sTM(21) = 0.787

        'DESVIACION ESTANDAR T=5****************************************************************************
        s(22) = 0.645
        sU(22) = 0.355
        sTU(22) = 0.735
        sM(22) = 0.477
        sTM(22) = 0.801

        'VALOR TIPICO PARA SUELOS DUROS****************************************************
        vs30(1, 1) = 1880.5
        ' Zero entries here, and at (5, 5), trigger the column-4 fallback. For example, ground 1
        ' with column 3 resolves to 1880.
        vs30(1, 2) = 1880.5
        vs30(1, 3) = 0
        vs30(1, 4) = 1880
        vs30(1, 5) = 0

        'VALOR TIPICO PARA SUELOS FIRMES****************************************************

        vs30(2, 1) = 962.3
        vs30(2, 2) = 919.6
        vs30(2, 3) = 891.2
        vs30(2, 4) = 960
        vs30(2, 5) = 1070

        'VALOR TIPICO PARA SUELOS DUROS****************************************************

        vs30(3, 1) = 489.8
        vs30(3, 2) = 489.9
        vs30(3, 3) = 461.4
        vs30(3, 4) = 490
        vs30(3, 5) = 525

        'VALOR TIPICO PARA ROCA DURA****************************************************

        vs30(4, 1) = 249.8
        vs30(4, 2) = 271.5
        vs30(4, 3) = 263.7
        vs30(4, 4) = 250
        vs30(4, 5) = 255

        'VALOR TIPICO PARA ROCA BLANDA****************************************************

        vs30(5, 1) = 153.3
        vs30(5, 2) = 153.7
        vs30(5, 3) = 145
        vs30(5, 4) = 150
        vs30(5, 5) = 0

    End Sub

    ''' <summary>
    ''' Per-call copies of parameter values, overwritten at the start of every
    ''' getAccelerationIndexedPeriod. pga4nl_calc reads paramFault from this field, so it gives the
    ''' intended result only after that method has refreshed the field for the current call.
    ''' </summary>
    Protected paramGround, paramFault, paramGMVs30, paramData As Integer
    Protected paramVs30 As Double

    ''' <summary>
    ''' Builds this instance's parameter set and period list. The values stored here are what
    ''' getAccelerationIndexedPeriod reads on each call.
    ''' </summary>
    Public Sub New()

        mvarUserName = ""

        ' Each parameter is stored under its own Name, which comes from mvarNombresParametros, so
        ' Parameter(mvarNombresParametros(n)) later returns the same object.
        mvarParameters = New System.Collections.Hashtable

        Dim tmpDictionary As New Hashtable
        tmpDictionary.Clear()

        ' Key 0 selects the table lookup (Ground type row, averaging column) and key 1 the direct
        ' Vs30 value. The calculation tests only for 0, so any nonzero value uses Vs30.
        tmpDictionary.Add(0, "Ground type and Geom mean of Vs30")
        tmpDictionary.Add(1, "Vs30")
        Dim parTypeVsoil As New ParEnumerated(mvarNombresParametros(1), tmpDictionary, 0)

        tmpDictionary.Clear()
        ' Keys 0 to 3 map to the flags FT, PS, Fr and PHI. The calculation treats any other key
        ' like 0.
        tmpDictionary.Add(0, "Unspecified")
        tmpDictionary.Add(1, "Strike-slip")
        tmpDictionary.Add(2, "Normal")
        tmpDictionary.Add(3, "Thrust/reverse")
        Dim parTypeFault As New ParEnumerated(mvarNombresParametros(2), tmpDictionary, 0)

        tmpDictionary.Clear()
        ' Keys 1 to 5 become the first index into vs30. No key 0 is offered, and row 0 of the
        ' table is unset.
        tmpDictionary.Add(1, "NERHP A")
        tmpDictionary.Add(2, "NERHP B")
        tmpDictionary.Add(3, "NERHP C")
        tmpDictionary.Add(4, "NERHP D")
        tmpDictionary.Add(5, "NERHP E")
        Dim parVsoilClass As New ParEnumerated(mvarNombresParametros(3), tmpDictionary, 1)

        tmpDictionary.Clear()
        ' Keys 1 to 5 become the second index into vs30. Key 4 is also the fallback column
        ' whenever the chosen entry is zero.
        tmpDictionary.Add(1, "Measured Vs30 in NGA flatfile")
        tmpDictionary.Add(2, "Measured & Inferred Vs30 in NGA Flatfile")
        tmpDictionary.Add(3, "Vs30 in Boore(2003)")
        tmpDictionary.Add(4, "Based on Measured Velocities in NGA Flatfile (Suggested)")
        tmpDictionary.Add(5, "NEHRP Class Boundaries (rounded)")
        Dim parGMVs30 As New ParEnumerated(mvarNombresParametros(4), tmpDictionary, 1)

        ' Vs30 is read only when Data is nonzero. A value of 760 or more gives a nonlinear slope
        ' of 0, and exactly 760 also gives a linear site term of 0.
        Dim parVs30 As New ParPrimitive(mvarNombresParametros(5), TipoParametro.TDouble, 760, 1.0E-20, 1.0E+20)
        Dim parUnitcoeff As New ParPrimitive(mvarNombresParametros(6), TipoParametro.TDouble, 1, 1.0E-20, 1.0E+20)
        Dim parSigmaTruncation As New ParPrimitive(mvarNombresParametros(7), TipoParametro.TDouble, 0, -1.0E+20, 1.0E+20)

        ' Hashtable.Add throws on a duplicate key, so the seven names must stay distinct.
        ' Insertion order does not affect lookup.
        mvarParameters.Add(parTypeVsoil.Name, parTypeVsoil)
        mvarParameters.Add(parTypeFault.Name, parTypeFault)
        mvarParameters.Add(parVsoilClass.Name, parVsoilClass)
        mvarParameters.Add(parGMVs30.Name, parGMVs30)
        mvarParameters.Add(parVs30.Name, parVs30)
        mvarParameters.Add(parSigmaTruncation.Name, parSigmaTruncation)
        mvarParameters.Add(parUnitcoeff.Name, parUnitcoeff)

        '-----------------------------------------------------
        ReDim mvarPeriodo(num_parametro)
        mvarPeriodo(1) = 0            ' PGA
        mvarPeriodo(2) = 0.01
        mvarPeriodo(3) = 0.02
        mvarPeriodo(4) = 0.03
        mvarPeriodo(5) = 0.05
        mvarPeriodo(6) = 0.075
        mvarPeriodo(7) = 0.1
        mvarPeriodo(8) = 0.15
        mvarPeriodo(9) = 0.2
        mvarPeriodo(10) = 0.25
        mvarPeriodo(11) = 0.3
        mvarPeriodo(12) = 0.4
        mvarPeriodo(13) = 0.5
        mvarPeriodo(14) = 0.75
        mvarPeriodo(15) = 1
        mvarPeriodo(16) = 1.5
        mvarPeriodo(17) = 2
        mvarPeriodo(18) = 3
        mvarPeriodo(19) = 4
        mvarPeriodo(20) = 5
        mvarPeriodo(21) = 7.5
        mvarPeriodo(22) = 10

    End Sub

    ''' <summary>
    ''' The fixed tectonic regime reported to callers that pick models by region.
    ''' </summary>
    Public ReadOnly Property TectonicRegion() As TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Active_Shallow_Crustal
        End Get
    End Property

    ''' <summary>
    ''' Both computations obtain Rjb with this same distance type, so the reported type matches the
    ''' distance actually used.
    ''' </summary>
    Public ReadOnly Property DistanceType() As TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            Return TipoDistancia.JyB
        End Get
    End Property

    ''' <summary>
    ''' Medians come out in g, the same unit as the 0.03, 0.06 and 0.09 PGA breakpoints of the site
    ''' term.
    ''' </summary>
    Public ReadOnly Property OriginalUnits() As String Implements IAttenuationModel.OriginalUnits
        Get
            Return "g"
        End Get
    End Property

    ''' <summary>
    ''' Declared distance range; the calculation itself evaluates whatever Rjb the hypocenter
    ''' returns.
    ''' </summary>
    Public ReadOnly Property MinimumValidDistance() As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property MaximumValidDistance() As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            Return 200
        End Get
    End Property


    ''' <summary>
    ''' Declared magnitude range; with Mh at 6.75 or 8.5, the range covers both magnitude branches.
    ''' </summary>
    Public ReadOnly Property MinimumValidMagnitude() As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            Return 5
        End Get
    End Property

    Public ReadOnly Property MaximumValidMagnitude() As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            Return 8
        End Get
    End Property


    ''' <summary>
    ''' A new Acceleration object is returned on each read.
    ''' </summary>
    Public ReadOnly Property PhysicalDimension() As Dimensione Implements IAttenuationModel.PhysicalDimension
        Get
            Return New Acceleration
        End Get
    End Property

    ''' <summary>
    ''' Matches the Normal variable built in the calculation. The Dispersion is a natural-log
    ''' standard deviation, because the Central value is exp(lnY).
    ''' </summary>
    Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.Normal
        End Get
    End Property

    Public ReadOnly Property ShortName() As String Implements IAttenuationModel.ShortName
        Get
            Return "Boore and Atkinson (2008)"
        End Get
    End Property

    Public ReadOnly Property BriefDescription() As String Implements IAttenuationModel.BriefDescription
        Get
            Return "Attenuation relationships for PGA and 5% damped PSA, for shallow crustal earthquakes in active tectonic enviroments, worldwide"
        End Get
    End Property

    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As PointType, ByVal hypocenter As Hypocenter) As VariableAleatoria

        ' These fields are read before pga4nl_calc is called at the reference-PGA step, because
        ' that helper takes the mechanism from paramFault.
        paramData = Parameter(mvarNombresParametros(1)).Value
        paramFault = Parameter(mvarNombresParametros(2)).Value
        paramGround = Parameter(mvarNombresParametros(3)).Value
        paramGMVs30 = Parameter(mvarNombresParametros(4)).Value
        paramVs30 = Parameter(mvarNombresParametros(5)).Value

        'PARAMETROS REFERENCIADOS AL CASO DE ROCA RIGIDA

        Dim medc1, medfnl1, medfnl2, medfnl, medf1nl, Ustress, Mstress, pgaLow As Double
        ' Magnitude and distance are read once per call, from the hypocenter and the site.
        Dim M As Double = hypocenter.Magnitud
        Dim Mref, Fr, pga4nl, r As Double

        Dim Rjb As Double = hypocenter.GetDistance(Site, TipoDistancia.JyB)
        Dim RM, PHI, medclin, kappa, etha, PS, FT, vs30min, vs30max, medfnl1aux As Double

        ' The Central and Dispersion of this variable are filled in just before it is returned.
        Dim tmpVariableAleatoria As New VariableAleatoria(TipoDistribucion.Normal)

        pga4nl = pga4nl_calc(Site, hypocenter)


        ' Exactly one of FT, PS, Fr and PHI becomes 1, so medclin picks up a single e coefficient.
        ' FT = 1 also selects sTU for the dispersion.
        Select Case paramFault

            Case 0 'Without specifying
                PS = 0
                Fr = 0
                PHI = 0
                FT = 1

            Case 1 'Strike-Slip

                PS = 1
                Fr = 0
                PHI = 0
                FT = 0

            Case 2 'Normal

                PS = 0
                Fr = 1
                PHI = 0
                FT = 0

            Case 3 'Reverse

                PS = 0
                Fr = 0
                PHI = 1
                FT = 0

            ' Any key outside 0 to 3 behaves like the unspecified case.
            Case Else 'Without specifying
                PS = 0
                Fr = 0
                PHI = 0
                FT = 1

        End Select

        Dim vs30Value As Double

        If paramData = 0 Then  'Circunstances

            ' Table lookup by ground class and averaging column; an index outside 0 to 5 throws
            ' IndexOutOfRangeException.
            vs30Value = vs30(paramGround, paramGMVs30)
            ' Zero means the table has no value for that pair. For example, ground 5 with column 5
            ' falls back to vs30(5, 4) = 150.
            If vs30Value = 0 Then vs30Value = vs30(paramGround, 4)

        Else

            ' The user value is taken as Vs30 in m/s, without a range check here.
            vs30Value = paramVs30

        End If
        ' Reference magnitude for the distance term; at M = 4.5 the c2 term vanishes.
        Mref = 4.5
        RM = 1.0
        ' Example: Rjb = 10 and h(1) = 1.35 give r = sqrt(100 + 1.8225) ≈ 10.091.
        r = Math.Pow(Rjb ^ 2 + h(I) ^ 2, 0.5)
        ' Example for I = 1 and M = 6.5: (-0.6605 + 0.1197*2)*ln(10.091) = -0.4211*2.3116 ≈
        ' -0.973, and c3*(r - 1) = -0.01151*9.091 ≈ -0.105, so medc1 ≈ -1.078.
        medc1 = (c1(I) + c2(I) * (M - Mref)) * Math.Log(r / RM) + c3(I) * (r - RM)

        ' Example for I = 1, M = 6.5, strike-slip: -0.5035 + 0.28805*(-0.25) - 0.10164*0.0625 ≈
        ' -0.582. For M above Mh, only e7 scales magnitude, linearly.
        If M <= Mh(I) Then
            medclin = (e1(I) * FT + e2(I) * PS + e3(I) * Fr + e4(I) * PHI) + e5(I) * (M - Mh(I)) + e6(I) * (M - Mh(I)) ^ 2
        Else
            medclin = (e1(I) * FT + e2(I) * PS + e3(I) * Fr + e4(I) * PHI) + e7(I) * (M - Mh(I))
        End If


        ' vs30min and vs30max are the velocity breakpoints of the nonlinear slope, medfnl1aux is
        ' the reference velocity where both site parts vanish, and Ustress, Mstress and pgaLow are
        ' PGA breakpoints in g.
        vs30min = 180 '[m/s]
        vs30max = 300 '[m/s]
        medfnl1aux = 760 '[m/s]
        Ustress = 0.03 '[g]
        Mstress = 0.09 '[g]
        pgaLow = 0.06 '[g]
        ' parametrización del stress
        Dim aux2 As Double
        Dim aux2t As Double
        ' Piecewise slope in Vs30, continuous at 180, 300 and 760: b1 at or below 180, log
        ' interpolation up to 300, then a log taper from b2 to 0 at 760.
        If vs30Value <= vs30min Then
            medfnl1 = b1(I)  '[-]
        ElseIf (vs30Value > vs30min And vs30Value < vs30max) Then
            ' Example for I = 1, Vs30 = 250: ln(250/300)/ln(180/300) = -0.1823/-0.5108 ≈ 0.357,
            ' and (-0.64 + 0.14)*0.357 - 0.14 ≈ -0.3185.
            medfnl1 = (b1(I) - b2(I)) * (Math.Log(vs30Value / vs30max) / Math.Log(vs30min / vs30max)) + b2(I)  '[-]
        ElseIf (vs30Value >= vs30max And vs30Value < medfnl1aux) Then
            ' This gives b2 at Vs30 = 300 and 0 at 760, so the slope joins the previous branch
            ' without a jump.
            medfnl1 = b2(I) * (Math.Log(vs30Value / medfnl1aux) / Math.Log(vs30max / medfnl1aux))   '[-]
        Else
            ' At 760 m/s or more the nonlinear part of the site term is zero.
            medfnl1 = 0
        End If
        ' calculo de parametros del comportamiento Trilinear
        aux2 = Math.Log(Mstress / Ustress)
        ' aux2 = ln(3) ≈ 1.0986 and aux2t = slope*ln(1.5). kappa and etha are solved so that the
        ' cubic equals slope*ln(0.6) at 0.03 g and slope*ln(0.9) at 0.09 g, matching the
        ' neighbouring branches.
        aux2t = medfnl1 * Math.Log(Mstress / pgaLow)
        ' Example with slope -0.3185: aux2t ≈ -0.1292, kappa ≈ (-0.3875 + 0.3499)/1.2069 ≈
        ' -0.0311, and etha ≈ -(-0.2583 + 0.3499)/1.3259 ≈ -0.0691.
        kappa = (3 * aux2t - medfnl1 * aux2) / (aux2 ^ 2)
        etha = -(2 * aux2t - medfnl1 * aux2) / (aux2 ^ 3)
        ' Below 0.03 g the term is constant. Example: -0.3185*ln(0.6) ≈ 0.163.
        If pga4nl <= Ustress Then
            medf1nl = medfnl1 * Math.Log(pgaLow / 0.1)
        ElseIf (pga4nl > Ustress And pga4nl < Mstress) Then
            ' The cubic in ln(pga4nl/0.03) bridges 0.03 g and 0.09 g. At 0.09 g it reduces to
            ' slope*(ln 0.6 + ln 1.5) = slope*ln 0.9, which equals the upper branch there.
            medf1nl = medfnl1 * Math.Log(pgaLow / 0.1) + _
                      kappa * (Math.Log(pga4nl / Ustress)) ^ 2 + _
                      etha * (Math.Log(pga4nl / Ustress)) ^ 3
        Else
            ' Example: pga4nl = 0.19 with slope -0.3185 gives -0.3185*ln(1.9) ≈ -0.204.
            medf1nl = medfnl1 * Math.Log(pga4nl / 0.1)
        End If
        ' Linear site term, zero at 760 m/s. Example for I = 1, Vs30 = 250: -0.36*ln(250/760) =
        ' -0.36*(-1.112) ≈ 0.400.
        medfnl2 = blin(I) * Log(vs30Value / medfnl1aux)
        medfnl = medfnl2 + medf1nl

        Dim lnY As Double
        ' Natural-log median. Example for I = 1, M = 6.5, Rjb = 10, strike-slip, Vs30 = 250:
        ' -0.582 - 1.078 + 0.400 - 0.204 ≈ -1.464.
        lnY = medclin + medc1 + medfnl

        Dim desv As Double
        ' FT is 1 only for the unspecified mechanism, including unknown keys.
        If FT = 1 Then
            desv = sTU(I)
        Else
            desv = sTM(I)
        End If
        ' Median in g; the example above gives exp(-1.464) ≈ 0.231 g.
        Dim med As Double = Exp(lnY)
        tmpVariableAleatoria.Central = med
        tmpVariableAleatoria.Dispersion = desv

        Return tmpVariableAleatoria

    End Function

    ''' <summary>
    ''' Reference PGA in g on rock: the index-1 magnitude and distance terms with no site term. Its
    ''' mechanism comes from the paramFault field, so it must be called after
    ''' getAccelerationIndexedPeriod has refreshed that field.
    ''' </summary>
    Private Function pga4nl_calc(ByVal Site As PointType, ByVal hypocenter As Hypocenter) As Double

        'Cálculo de la PGA de referencia en roca, usada en la componente no lineal

        Dim medc1, medclin As Double
        Dim j As Integer
        Dim m As Double = hypocenter.Magnitud
        Dim Mref, Fr, Rclin, lnY As Double
        Dim Rjb As Double = hypocenter.GetDistance(Site, TipoDistancia.JyB)

        ' Index 1 is fixed, so the reference PGA does not depend on the requested index or on
        ' Vs30.
        j = 1   'PGA

        Dim RM, PHI, PS, FT As Double

        'Factor de atenuacion en términos de la distancia de las estaciones a la fuente

        Rclin = Math.Sqrt(Math.Pow(Rjb, 2) + Math.Pow(h(j), 2))

        Mref = 4.5

        ' This RM is set separately from the RM in getAccelerationIndexedPeriod, so changing
        ' either one does not change the other. Example with M = Mref and Rjb = 0: Rclin = 1.35,
        ' so medc1 = -0.6605*ln(1.35) - 0.01151*(1.35 - 1) ≈ -0.1982 - 0.0040 = -0.202.
        RM = 1.0
        medc1 = (c1(j) + c2(j) * (m - Mref)) * Math.Log(Rclin / RM) + c3(j) * (Rclin - RM)

        ' This mapping mirrors the one in getAccelerationIndexedPeriod. Both Select blocks must
        ' stay identical, or the reference PGA and the final median would assume different
        ' mechanisms.
        Select Case paramFault

            Case 0 'Without specifying 

                PS = 0
                Fr = 0
                PHI = 0
                FT = 1

            Case 1 'Strike-Slip

                PS = 1
                Fr = 0
                PHI = 0
                FT = 0

            Case 2 'Normal

                PS = 0
                Fr = 1
                PHI = 0
                FT = 0

            Case 3 'Reverse

                PS = 0
                Fr = 0
                PHI = 1
                FT = 0

            Case Else  'Without specifying 

                PS = 0
                Fr = 0
                PHI = 0
                FT = 1

        End Select

        ' Example: M = 7 with an unspecified mechanism exceeds Mh = 6.75, so medclin = -0.53804 +
        ' 0*0.25 = -0.538.
        If m <= Mh(j) Then
            medclin = e1(j) * FT + e2(j) * PS + e3(j) * Fr + e4(j) * PHI + e5(j) * (m - Mh(j)) + e6(j) * (m - Mh(j)) ^ 2
        Else
            medclin = e1(j) * FT + e2(j) * PS + e3(j) * Fr + e4(j) * PHI + e7(j) * (m - Mh(j))
        End If

        ' Only magnitude and distance terms appear here; this is the reference rock motion that
        ' feeds the nonlinear site term.
        lnY = medclin + medc1

        ' Returned through the function name. Example: M = 6.5, Rjb = 10, strike-slip gives lnY ≈
        ' -0.582 - 1.078 = -1.660, so the result is ≈ 0.190 g, which falls in the top branch of
        ' the site term.
        pga4nl_calc = Exp(lnY)

    End Function

End Class
