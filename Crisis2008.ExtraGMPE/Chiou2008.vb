' Predicts horizontal ground acceleration in g for an active shallow crustal source. It returns
' the result as a lognormal random variable: the median is the central value and the natural-log
' standard deviation is the dispersion. The instance constructor registers the user-set site and
' source parameters and fills the period list. The shared constructor fills per-period coefficient
' tables that use the same indices 1 to 23. getAccelerationIndexedPeriod reads the parameters back
' by name and builds the log median in stages: source, magnitude, path and hanging-wall terms give
' a reference-rock value, and site terms are added on top. The rock value also feeds the nonlinear
' site term and the standard deviation, so those stages depend on its being computed first.
Imports System.Math
Imports Crisis2008.Enumeraciones
Imports Crisis2008.Parametros

''' <summary>
''' Fills mvarParameters and mvarPeriodo, which the class uses without declaring them, and answers
''' the model interface with fixed descriptive values plus one per-period calculation.
''' </summary>
Public Class Chiou2008
    Inherits NewAttenuation.AttenuationClasses.BaseAttenuation
    Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel

    ''' <summary>
    ''' Registers seven parameters under literal names and lists the 23 periods. The calculation
    ''' reads each parameter back through Parameter with the same string, so a name changed here
    ''' must change there too.
    ''' </summary>
    Public Sub New()

        Dim mecanismos As New Hashtable
        mecanismos.Clear()

        ' The keys are 0 to 2. The calculation converts the chosen value to a string and tests it
        ' only against "1" and "2", so any other value leaves both mechanism flags at zero.
        mecanismos.Add(0, "Strike-slip")
        mecanismos.Add(1, "Normal-slip")
        mecanismos.Add(2, "Reverse-slip")
        ' The starting selection is key 0, so a model left untouched gets both mechanism flags at
        ' zero.
        Dim p As New Parameters.ParEnumerated("Fault mechanism", mecanismos, 0, "")
        Me.mvarParameters.Add(p.Name, p)

        ' VB converts a Boolean True to -1, which the calculation turns into 1 with Abs, so this
        ' acts as a 0/1 multiplier on the hanging-wall term.
        Dim cb As New Parameters.ParBoolean("Hanging wall", "Hanging wall", False)
        Me.mvarParameters.Add(cb.Name, cb)

        ' Used as a 0/1 switch: when set, it swaps the mechanism and c7 depth terms for c10 and
        ' c7a, and it adds s4 to the intra-event spread.
        Dim sdas As New Parameters.ParBoolean("Aftershock", "Aftershock", False)
        Me.mvarParameters.Add(sdas.Name, sdas)

        ' Must stay positive because the site term takes Log(vs / 1130). At or above 1130 the
        ' linear site term and both nonlinear pieces drop to zero; the default 1100 sits just
        ' below that.
        Dim t1 As New Parameters.ParPrimitive("Vs30", Interfases.TipoParametro.TDouble, 1100.0, 1.0E-20, 1.0E+20, Nothing)
        Me.mvarParameters.Add(t1.Name, t1)

        ' Enters as (ztor - 4), so a value of 4 cancels both depth terms, and also enters through
        ' Sqrt(Rjb^2 + ztor^2) in the hanging-wall taper.
        Dim t2 As New Parameters.ParPrimitive("ZTOR", Interfases.TipoParametro.TDouble, 1.0, 0, 20, Nothing)
        Me.mvarParameters.Add(t2.Name, t2)

        ' Read in degrees and converted with PI / 180. The hanging-wall term scales with its
        ' squared cosine, so 0 gives the full effect and 90 drives it to essentially zero.
        Dim t3 As New Parameters.ParPrimitive("Fault Dip", Interfases.TipoParametro.TDouble, 0.0, 0, 360, Nothing)
        Me.mvarParameters.Add(t3.Name, t3)

        ' Passed through Tanh after scaling by c9a, so its sign sets the sign of the hanging-wall
        ' term, and large magnitudes saturate at plus or minus c9.
        Dim t4 As New Parameters.ParPrimitive("Site Coordinate perpendicular to fault strike", Interfases.TipoParametro.TDouble, 0, -1.0E+20, 1.0E+20, Nothing)
        Me.mvarParameters.Add(t4.Name, t4)

        ' ReDim 23 gives indices 0 to 23. Index 0 is never set, and each period sits at the same
        ' index its coefficients use in the shared tables.
        ReDim mvarPeriodo(23)
        ' Index 1 is period 0. In every coefficient table, index 1 holds the same values as index
        ' 2 (0.01), so both give the same result.
        mvarPeriodo(1) = 0
        mvarPeriodo(2) = 0.01
        mvarPeriodo(3) = 0.02
        mvarPeriodo(4) = 0.03
        mvarPeriodo(5) = 0.04
        mvarPeriodo(6) = 0.05
        mvarPeriodo(7) = 0.075
        mvarPeriodo(8) = 0.1
        mvarPeriodo(9) = 0.15
        mvarPeriodo(10) = 0.2
        mvarPeriodo(11) = 0.25
        mvarPeriodo(12) = 0.3
        mvarPeriodo(13) = 0.4
        mvarPeriodo(14) = 0.5
        mvarPeriodo(15) = 0.75
        mvarPeriodo(16) = 1
        mvarPeriodo(17) = 1.5
        mvarPeriodo(18) = 2.0
        mvarPeriodo(19) = 3.0
        mvarPeriodo(20) = 4.0
        mvarPeriodo(21) = 5.0
        mvarPeriodo(22) = 7.5
        mvarPeriodo(23) = 10.0
    End Sub

#Region "Coeficientes"

    ''' <summary>
    ''' Per-period coefficient tables indexed 1 to 23, in step with mvarPeriodo. Index 0 stays at
    ''' zero, and cn(0) = 0 would then be a divisor in the magnitude term.
    ''' </summary>
    Private Shared c1(23), c1a(23), c1b(23), c7(23), c10(23), c7a(23) As Double
    Private Shared cn(23), c5(23), c6(23), cM(23), cgamma1(23), cgamma2(23), c9(23), c9a(23) As Double

    ''' <summary>
    ''' Site-response coefficients: phi1 scales the linear Vs30 term, phi2 to phi4 shape the
    ''' nonlinear term, phi5 to phi7 act on the derived value e, and phi8 is the shallow-e term.
    ''' </summary>
    Private Shared phi1(23) As Double
    Private Shared phi2(23) As Double
    Private Shared phi3(23) As Double
    Private Shared phi4(23) As Double
    Private Shared phi5(23) As Double
    Private Shared phi6(23) As Double
    Private Shared phi7(23) As Double
    Private Shared phi8(23) As Double
    'Terms for the standard deviation
    Private Shared tau1(23), tau2(23) As Double
    ''' <summary>
    ''' Intra-event spread coefficients. s1 and s2 are the ends of the magnitude interpolation, s3
    ''' is added inside the square root, and s4 is added only for aftershocks.
    ''' </summary>
    Private Shared s1(23), s2(23), s3(23), s4(23) As Double

    '------------------------------------------------------------
    Shared Sub New()

        ' Runs once before the class is first used, so the tables are full before any instance
        ' computes.
        c1(1) = -1.2687
        c1(2) = -1.2687
        c1(3) = -1.2515
        c1(4) = -1.1744
        c1(5) = -1.0671
        c1(6) = -0.9464
        c1(7) = -0.7051
        c1(8) = -0.5747
        c1(9) = -0.5309
        c1(10) = -0.6352
        c1(11) = -0.7766
        c1(12) = -0.9278
        c1(13) = -1.2176
        c1(14) = -1.4695
        c1(15) = -1.9278
        c1(16) = -2.2453
        c1(17) = -2.7307
        c1(18) = -3.1413
        c1(19) = -3.7413
        c1(20) = -4.1814
        c1(21) = -4.5187
        c1(22) = -5.1224
        c1(23) = -5.5872

        c1a(1) = 0.1
        c1a(2) = 0.1
        c1a(3) = 0.1
        c1a(4) = 0.1
        c1a(5) = 0.1
        c1a(6) = 0.1
        c1a(7) = 0.1
        c1a(8) = 0.1
        c1a(9) = 0.1
        c1a(10) = 0.1
        c1a(11) = 0.1
        c1a(12) = 0.0999
        c1a(13) = 0.0997
        c1a(14) = 0.0991
        c1a(15) = 0.0936
        c1a(16) = 0.0766
        c1a(17) = 0.0022
        c1a(18) = -0.0591
        c1a(19) = -0.0931
        c1a(20) = -0.0982
        c1a(21) = -0.0994
        c1a(22) = -0.0999
        c1a(23) = -0.1

        c1b(1) = -0.255
        c1b(2) = -0.255
        c1b(3) = -0.255
        c1b(4) = -0.255
        c1b(5) = -0.255
        c1b(6) = -0.255
        c1b(7) = -0.254
        c1b(8) = -0.253
        c1b(9) = -0.25
        c1b(10) = -0.2449
        c1b(11) = -0.2382
        c1b(12) = -0.2313
        c1b(13) = -0.2146
        c1b(14) = -0.1972
        c1b(15) = -0.162
        c1b(16) = -0.14
        c1b(17) = -0.1184
        c1b(18) = -0.11
        c1b(19) = -0.104
        c1b(20) = -0.102
        c1b(21) = -0.101
        c1b(22) = -0.101
        c1b(23) = -0.1

        cn(1) = 2.996
        cn(2) = 2.996
        cn(3) = 3.292
        cn(4) = 3.514
        cn(5) = 3.563
        cn(6) = 3.547
        cn(7) = 3.448
        cn(8) = 3.312
        cn(9) = 3.044
        cn(10) = 2.831
        cn(11) = 2.658
        cn(12) = 2.505
        cn(13) = 2.261
        cn(14) = 2.087
        cn(15) = 1.812
        cn(16) = 1.648
        cn(17) = 1.511
        cn(18) = 1.47
        cn(19) = 1.456
        cn(20) = 1.465
        cn(21) = 1.478
        cn(22) = 1.498
        cn(23) = 1.502

        cM(1) = 4.184
        cM(2) = 4.184
        cM(3) = 4.1879
        cM(4) = 4.1556
        cM(5) = 4.1226
        cM(6) = 4.1011
        cM(7) = 4.086
        cM(8) = 4.103
        cM(9) = 4.1717
        cM(10) = 4.2476
        cM(11) = 4.3184
        cM(12) = 4.3844
        cM(13) = 4.4979
        cM(14) = 4.5881
        cM(15) = 4.7571
        cM(16) = 4.882
        cM(17) = 5.0697
        cM(18) = 5.2173
        cM(19) = 5.4385
        cM(20) = 5.5977
        cM(21) = 5.7276
        cM(22) = 5.9891
        cM(23) = 6.193

        c5(1) = 6.16
        c5(2) = 6.16
        c5(3) = 6.158
        c5(4) = 6.155
        c5(5) = 6.1508
        c5(6) = 6.1441
        c5(7) = 6.12
        c5(8) = 6.085
        c5(9) = 5.9871
        c5(10) = 5.8699
        c5(11) = 5.7547
        c5(12) = 5.6527
        c5(13) = 5.4997
        c5(14) = 5.4029
        c5(15) = 5.29
        c5(16) = 5.248
        c5(17) = 5.2194
        c5(18) = 5.2099
        c5(19) = 5.204
        c5(20) = 5.202
        c5(21) = 5.201
        c5(22) = 5.2
        c5(23) = 5.2

        c6(1) = 0.4893
        c6(2) = 0.4893
        c6(3) = 0.4892
        c6(4) = 0.489
        c6(5) = 0.4888
        c6(6) = 0.4884
        c6(7) = 0.4872
        c6(8) = 0.4854
        c6(9) = 0.4808
        c6(10) = 0.4755
        c6(11) = 0.4706
        c6(12) = 0.4665
        c6(13) = 0.4607
        c6(14) = 0.4571
        c6(15) = 0.4531
        c6(16) = 0.4517
        c6(17) = 0.4507
        c6(18) = 0.4504
        c6(19) = 0.4501
        c6(20) = 0.4501
        c6(21) = 0.45
        c6(22) = 0.45
        c6(23) = 0.45

        c7(1) = 0.0512
        c7(2) = 0.0512
        c7(3) = 0.0512
        c7(4) = 0.0511
        c7(5) = 0.0508
        c7(6) = 0.0504
        c7(7) = 0.0495
        c7(8) = 0.0489
        c7(9) = 0.0479
        c7(10) = 0.0471
        c7(11) = 0.0464
        c7(12) = 0.0458
        c7(13) = 0.0445
        c7(14) = 0.0429
        c7(15) = 0.0387
        c7(16) = 0.035
        c7(17) = 0.028
        c7(18) = 0.0213
        c7(19) = 0.0106
        c7(20) = 0.0041
        c7(21) = 0.001
        c7(22) = 0.0
        c7(23) = 0.0

        cgamma1(1) = -0.00804
        cgamma1(2) = -0.00804
        cgamma1(3) = -0.00811
        cgamma1(4) = -0.00839
        cgamma1(5) = -0.00875
        cgamma1(6) = -0.00912
        cgamma1(7) = -0.00973
        cgamma1(8) = -0.00975
        cgamma1(9) = -0.00883
        cgamma1(10) = -0.00778
        cgamma1(11) = -0.00688
        cgamma1(12) = -0.00612
        cgamma1(13) = -0.00498
        cgamma1(14) = -0.0042
        cgamma1(15) = -0.00308
        cgamma1(16) = -0.00246
        cgamma1(17) = -0.0018
        cgamma1(18) = -0.00147
        cgamma1(19) = -0.00117
        cgamma1(20) = -0.00107
        cgamma1(21) = -0.00102
        cgamma1(22) = -0.00096
        cgamma1(23) = -0.00094

        cgamma2(1) = -0.00785
        cgamma2(2) = -0.00785
        cgamma2(3) = -0.00792
        cgamma2(4) = -0.00819
        cgamma2(5) = -0.00855
        cgamma2(6) = -0.00891
        cgamma2(7) = -0.0095
        cgamma2(8) = -0.00952
        cgamma2(9) = -0.00862
        cgamma2(10) = -0.00759
        cgamma2(11) = -0.00671
        cgamma2(12) = -0.00598
        cgamma2(13) = -0.00486
        cgamma2(14) = -0.0041
        cgamma2(15) = -0.00301
        cgamma2(16) = -0.00241
        cgamma2(17) = -0.00176
        cgamma2(18) = -0.00143
        cgamma2(19) = -0.00115
        cgamma2(20) = -0.00104
        cgamma2(21) = -0.00099
        cgamma2(22) = -0.00094
        cgamma2(23) = -0.00091

        c7a(1) = 0.086
        c7a(2) = 0.086
        c7a(3) = 0.086
        c7a(4) = 0.086
        c7a(5) = 0.086
        c7a(6) = 0.086
        c7a(7) = 0.086
        c7a(8) = 0.086
        c7a(9) = 0.086
        c7a(10) = 0.086
        c7a(11) = 0.086
        c7a(12) = 0.086
        c7a(13) = 0.085
        c7a(14) = 0.083
        c7a(15) = 0.069
        c7a(16) = 0.045
        c7a(17) = 0.0134
        c7a(18) = 0.004
        c7a(19) = 0.001
        c7a(20) = 0.0
        c7a(21) = 0.0
        c7a(22) = 0.0
        c7a(23) = 0.0

        c9(1) = 0.79
        c9(2) = 0.79
        c9(3) = 0.8129
        c9(4) = 0.8439
        c9(5) = 0.874
        c9(6) = 0.8996
        c9(7) = 0.9442
        c9(8) = 0.9677
        c9(9) = 0.966
        c9(10) = 0.9334
        c9(11) = 0.8946
        c9(12) = 0.859
        c9(13) = 0.8019
        c9(14) = 0.7578
        c9(15) = 0.6788
        c9(16) = 0.6196
        c9(17) = 0.5101
        c9(18) = 0.3917
        c9(19) = 0.1244
        c9(20) = 0.0086
        c9(21) = 0
        c9(22) = 0
        c9(23) = 0

        c9a(1) = 1.5005
        c9a(2) = 1.5005
        c9a(3) = 1.5028
        c9a(4) = 1.5071
        c9a(5) = 1.5138
        c9a(6) = 1.523
        c9a(7) = 1.5597
        c9a(8) = 1.6104
        c9a(9) = 1.7549
        c9a(10) = 1.9157
        c9a(11) = 2.0709
        c9a(12) = 2.2005
        c9a(13) = 2.3886
        c9a(14) = 2.5
        c9a(15) = 2.6224
        c9a(16) = 2.669
        c9a(17) = 2.6985
        c9a(18) = 2.7085
        c9a(19) = 2.7145
        c9a(20) = 2.7164
        c9a(21) = 2.7172
        c9a(22) = 2.7177
        c9a(23) = 2.718

        c10(1) = -0.3218
        c10(2) = -0.3218
        c10(3) = -0.3323
        c10(4) = -0.3394
        c10(5) = -0.3453
        c10(6) = -0.3502
        c10(7) = -0.3579
        c10(8) = -0.3604
        c10(9) = -0.3565
        c10(10) = -0.347
        c10(11) = -0.3379
        c10(12) = -0.3314
        c10(13) = -0.3256
        c10(14) = -0.3189
        c10(15) = -0.2702
        c10(16) = -0.2059
        c10(17) = -0.0852
        c10(18) = 0.016
        c10(19) = 0.1876
        c10(20) = 0.3378
        c10(21) = 0.4579
        c10(22) = 0.7514
        c10(23) = 1.1856

        phi1(1) = -0.4417
        phi1(2) = -0.4417
        phi1(3) = -0.434
        phi1(4) = -0.4177
        phi1(5) = -0.4
        phi1(6) = -0.3903
        phi1(7) = -0.404
        phi1(8) = -0.4423
        phi1(9) = -0.5162
        phi1(10) = -0.5697
        phi1(11) = -0.6109
        phi1(12) = -0.6444
        phi1(13) = -0.6931
        phi1(14) = -0.7246
        phi1(15) = -0.7708
        phi1(16) = -0.799
        phi1(17) = -0.8382
        phi1(18) = -0.8663
        phi1(19) = -0.9032
        phi1(20) = -0.9231
        phi1(21) = -0.9222
        phi1(22) = -0.8346
        phi1(23) = -0.7332

        phi2(1) = -0.1417
        phi2(2) = -0.1417
        phi2(3) = -0.1364
        phi2(4) = -0.1403
        phi2(5) = -0.1591
        phi2(6) = -0.1862
        phi2(7) = -0.2538
        phi2(8) = -0.2943
        phi2(9) = -0.3113
        phi2(10) = -0.2927
        phi2(11) = -0.2662
        phi2(12) = -0.2405
        phi2(13) = -0.1975
        phi2(14) = -0.1633
        phi2(15) = -0.1028
        phi2(16) = -0.0699
        phi2(17) = -0.0425
        phi2(18) = -0.0302
        phi2(19) = -0.0129
        phi2(20) = -0.0016
        phi2(21) = 0
        phi2(22) = 0
        phi2(23) = 0

        phi3(1) = -0.00701
        phi3(2) = -0.00701
        phi3(3) = -0.007279
        phi3(4) = -0.007354
        phi3(5) = -0.006977
        phi3(6) = -0.006467
        phi3(7) = -0.005734
        phi3(8) = -0.005604
        phi3(9) = -0.005845
        phi3(10) = -0.006141
        phi3(11) = -0.006439
        phi3(12) = -0.006704
        phi3(13) = -0.007125
        phi3(14) = -0.007435
        phi3(15) = -0.00812
        phi3(16) = -0.008444
        phi3(17) = -0.007707
        phi3(18) = -0.004792
        phi3(19) = -0.001828
        phi3(20) = -0.001523
        phi3(21) = -0.00144
        phi3(22) = -0.001369
        phi3(23) = -0.001361

        phi4(1) = 0.102151
        phi4(2) = 0.102151
        phi4(3) = 0.10836
        phi4(4) = 0.119888
        phi4(5) = 0.133641
        phi4(6) = 0.148927
        phi4(7) = 0.190596
        phi4(8) = 0.230662
        phi4(9) = 0.266468
        phi4(10) = 0.255253
        phi4(11) = 0.231541
        phi4(12) = 0.207277
        phi4(13) = 0.165464
        phi4(14) = 0.133828
        phi4(15) = 0.085153
        phi4(16) = 0.058595
        phi4(17) = 0.031787
        phi4(18) = 0.019716
        phi4(19) = 0.009643
        phi4(20) = 0.005379
        phi4(21) = 0.003223
        phi4(22) = 0.001134
        phi4(23) = 0.000515

        phi5(1) = 0.2289
        phi5(2) = 0.2289
        phi5(3) = 0.2289
        phi5(4) = 0.2289
        phi5(5) = 0.2289
        phi5(6) = 0.229
        phi5(7) = 0.2292
        phi5(8) = 0.2297
        phi5(9) = 0.2326
        phi5(10) = 0.2386
        phi5(11) = 0.2497
        phi5(12) = 0.2674
        phi5(13) = 0.312
        phi5(14) = 0.361
        phi5(15) = 0.4353
        phi5(16) = 0.4629
        phi5(17) = 0.4756
        phi5(18) = 0.4785
        phi5(19) = 0.4796
        phi5(20) = 0.4799
        phi5(21) = 0.4799
        phi5(22) = 0.48
        phi5(23) = 0.48

        phi6(1) = 0.014996
        phi6(2) = 0.014996
        phi6(3) = 0.014996
        phi6(4) = 0.014996
        phi6(5) = 0.014996
        phi6(6) = 0.014996
        phi6(7) = 0.014996
        phi6(8) = 0.014996
        phi6(9) = 0.014988
        phi6(10) = 0.014964
        phi6(11) = 0.014881
        phi6(12) = 0.014639
        phi6(13) = 0.013493
        phi6(14) = 0.011133
        phi6(15) = 0.006739
        phi6(16) = 0.005749
        phi6(17) = 0.005544
        phi6(18) = 0.005521
        phi6(19) = 0.005517
        phi6(20) = 0.005517
        phi6(21) = 0.005517
        phi6(22) = 0.005517
        phi6(23) = 0.005517

        phi7(1) = 580
        phi7(2) = 580
        phi7(3) = 580
        phi7(4) = 580
        phi7(5) = 579.9
        phi7(6) = 579.9
        phi7(7) = 579.6
        phi7(8) = 579.2
        phi7(9) = 577.2
        phi7(10) = 573.9
        phi7(11) = 568.5
        phi7(12) = 560.5
        phi7(13) = 540.0
        phi7(14) = 512.9
        phi7(15) = 441.9
        phi7(16) = 391.8
        phi7(17) = 348.1
        phi7(18) = 332.5
        phi7(19) = 324.1
        phi7(20) = 321.7
        phi7(21) = 320.9
        phi7(22) = 320.3
        phi7(23) = 320.1

        phi8(1) = 0.07
        phi8(2) = 0.07
        phi8(3) = 0.0699
        phi8(4) = 0.0701
        phi8(5) = 0.0702
        phi8(6) = 0.0701
        phi8(7) = 0.0686
        phi8(8) = 0.0646
        phi8(9) = 0.0494
        phi8(10) = -0.0019
        phi8(11) = -0.0479
        phi8(12) = -0.0756
        phi8(13) = -0.096
        phi8(14) = -0.0998
        phi8(15) = -0.0765
        phi8(16) = -0.0412
        phi8(17) = 0.014
        phi8(18) = 0.0544
        phi8(19) = 0.1232
        phi8(20) = 0.1859
        phi8(21) = 0.2295
        phi8(22) = 0.266
        phi8(23) = 0.2682


        tau1(1) = 0.3437
        tau1(2) = 0.3437
        tau1(3) = 0.3471
        tau1(4) = 0.3603
        tau1(5) = 0.3718
        tau1(6) = 0.3848
        tau1(7) = 0.3878
        tau1(8) = 0.3835
        tau1(9) = 0.3719
        tau1(10) = 0.3601
        tau1(11) = 0.3522
        tau1(12) = 0.3438
        tau1(13) = 0.3351
        tau1(14) = 0.3353
        tau1(15) = 0.3429
        tau1(16) = 0.3577
        tau1(17) = 0.3769
        tau1(18) = 0.4023
        tau1(19) = 0.4406
        tau1(20) = 0.4784
        tau1(21) = 0.5074
        tau1(22) = 0.5328
        tau1(23) = 0.5542

        tau2(1) = 0.2637
        tau2(2) = 0.2637
        tau2(3) = 0.2671
        tau2(4) = 0.2803
        tau2(5) = 0.2918
        tau2(6) = 0.3048
        tau2(7) = 0.3129
        tau2(8) = 0.3152
        tau2(9) = 0.3128
        tau2(10) = 0.3076
        tau2(11) = 0.3047
        tau2(12) = 0.3005
        tau2(13) = 0.2984
        tau2(14) = 0.3036
        tau2(15) = 0.3205
        tau2(16) = 0.3419
        tau2(17) = 0.3703
        tau2(18) = 0.4023
        tau2(19) = 0.4406
        tau2(20) = 0.4784
        tau2(21) = 0.5074
        tau2(22) = 0.5328
        tau2(23) = 0.5542

        s1(1) = 0.4458
        s1(2) = 0.4458
        s1(3) = 0.4458
        s1(4) = 0.4535
        s1(5) = 0.4589
        s1(6) = 0.463
        s1(7) = 0.4702
        s1(8) = 0.4747
        s1(9) = 0.4798
        s1(10) = 0.4816
        s1(11) = 0.4815
        s1(12) = 0.4801
        s1(13) = 0.4758
        s1(14) = 0.471
        s1(15) = 0.4621
        s1(16) = 0.4581
        s1(17) = 0.4493
        s1(18) = 0.4459
        s1(19) = 0.4433
        s1(20) = 0.4424
        s1(21) = 0.442
        s1(22) = 0.4416
        s1(23) = 0.4414

        s2(1) = 0.3459
        s2(2) = 0.3459
        s2(3) = 0.3459
        s2(4) = 0.3537
        s2(5) = 0.3592
        s2(6) = 0.3635
        s2(7) = 0.3713
        s2(8) = 0.3769
        s2(9) = 0.3847
        s2(10) = 0.3902
        s2(11) = 0.3946
        s2(12) = 0.3981
        s2(13) = 0.4036
        s2(14) = 0.4079
        s2(15) = 0.4157
        s2(16) = 0.4213
        s2(17) = 0.4213
        s2(18) = 0.4213
        s2(19) = 0.4213
        s2(20) = 0.4213
        s2(21) = 0.4213
        s2(22) = 0.4213
        s2(23) = 0.4213

        s3(1) = 0.8
        s3(2) = 0.8
        s3(3) = 0.8
        s3(4) = 0.8
        s3(5) = 0.8
        s3(6) = 0.8
        s3(7) = 0.8
        s3(8) = 0.8
        s3(9) = 0.8
        s3(10) = 0.8
        s3(11) = 0.7999
        s3(12) = 0.7997
        s3(13) = 0.7988
        s3(14) = 0.7966
        s3(15) = 0.7792
        s3(16) = 0.7504
        s3(17) = 0.7136
        s3(18) = 0.7035
        s3(19) = 0.7006
        s3(20) = 0.7001
        s3(21) = 0.7
        s3(22) = 0.7
        s3(23) = 0.7

        s4(1) = 0.0663
        s4(2) = 0.0663
        s4(3) = 0.0663
        s4(4) = 0.0663
        s4(5) = 0.0663
        s4(6) = 0.0663
        s4(7) = 0.0663
        s4(8) = 0.0663
        s4(9) = 0.0612
        s4(10) = 0.053
        s4(11) = 0.0457
        s4(12) = 0.0398
        s4(13) = 0.0312
        s4(14) = 0.0255
        s4(15) = 0.0175
        s4(16) = 0.0133
        s4(17) = 0.009
        s4(18) = 0.0068
        s4(19) = 0.0045
        s4(20) = 0.0034
        s4(21) = 0.0027
        s4(22) = 0.0018
        s4(23) = 0.0014

    End Sub

#End Region

    '____________________________________________________________________________________

    Public ReadOnly Property BriefDescription As String Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.BriefDescription
        Get
            Return "NGA Model by Chiou and Youngs (2008)"
        End Get
    End Property


    ''' <summary>
    ''' Reports rupture distance, although the calculation also asks the hypocenter for Joyner-Boore
    ''' distance in the hanging-wall taper.
    ''' </summary>
    Public ReadOnly Property DistanceType As Enumeraciones.Enumeraciones.TipoDistancia Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.DistanceType
        Get
            Dim t As Enumeraciones.Enumeraciones.TipoDistancia = Enumeraciones.Enumeraciones.TipoDistancia.Rrup
            Return t
        End Get
    End Property

    ''' <summary>
    ''' These validity bounds are only reported; the calculation neither clamps nor rejects M or R
    ''' outside them.
    ''' </summary>
    Public ReadOnly Property MaximumValidDistance As Double Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
        Get
            Return 200
        End Get
    End Property

    Public ReadOnly Property MaximumValidMagnitude As Double Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
        Get
            Return 8.5
        End Get
    End Property

    Public ReadOnly Property MinimumValidDistance As Double Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property MinimumValidMagnitude As Double Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
        Get
            Return 4
        End Get
    End Property

    Public ReadOnly Property OriginalUnits As String Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.OriginalUnits
        Get
            ' Matches the calculation, whose central value is already in g with no conversion.
            Return "g"
        End Get
    End Property

    Public ReadOnly Property PhysicalDimension As NewAttenuation.DimensionClasses.Dimensione Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.PhysicalDimension
        Get
            Return New NewAttenuation.DimensionClasses.Acceleration
        End Get
    End Property

    Public ReadOnly Property ResidualDistribution As WELTEZO.RandomFunctions.TipoDistribucion Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.ResidualDistribution
        Get
            ' Agrees with the distribution of the variable the calculation returns, whose
            ' dispersion is a natural-log standard deviation.
            Return WELTEZO.RandomFunctions.TipoDistribucion.Lognormal
        End Get
    End Property

    Public ReadOnly Property ShortName As String Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.ShortName
        Get
            Return "Chiou2008"
        End Get
    End Property

    Public ReadOnly Property TectonicRegion As Enumeraciones.Enumeraciones.TectonicRegime Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.TectonicRegion
        Get
            Return Enumeraciones.Enumeraciones.TectonicRegime.Active_Shallow_Crustal
        End Get
    End Property

    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As Crisis.Geometry.PointType, ByVal hypocenter As Seismicity.Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria
        'Retorna la aceleracion horizontal. en g
        Dim M As Double = hypocenter.Magnitud

        ' Period-independent constants. hi and h are the magnitude hinges for the near-source and
        ' anelastic terms, and cRB is the distance where spreading changes rate.
        Dim c0 As Double = 1.06
        Dim c1Mag As Double = 3.45
        Dim c2 As Double = -2.1
        Dim hi As Double = 3
        Dim c3 As Double = -0.5
        Dim cRB As Double = 50
        Dim h As Double = 4

        ' R drives the path terms; Rjb is needed only for the hanging-wall taper.
        Dim R As Double = hypocenter.GetDistance(Site, Enumeraciones.Enumeraciones.TipoDistancia.Rrup)
        Dim Rjb As Double = hypocenter.GetDistance(Site, Enumeraciones.Enumeraciones.TipoDistancia.JyB)
        Dim prof As Double = hypocenter.GetProf(Site)

        'Prediction error
        Dim sigma_ln_Y As Double = 0

        'Intra-event error
        Dim phi_ln_Y As Double

        Dim ground_motion_value As Double = 0

        Dim prob_value As Double = 0

        ' The mechanism value is compared as text, which is why the Select Case tests string
        ' literals.
        Dim sdas As String = CType(Parameter("Fault mechanism").Value, String)
        ' CType of True to Integer gives -1, so Abs makes both flags 0 or 1 for use as
        ' multipliers.
        Dim mehanging As Integer = Abs(CType(Parameter("Hanging wall").Value, Integer))
        Dim midas As Integer = Abs(CType(Parameter("Aftershock").Value, Integer))
        Dim vs As Double = CType(Parameter("Vs30").Value, Double)
        Dim ztor As Double = CType(Parameter("ZTOR").Value, Double)
        Dim dip As Double = CType(Parameter("Fault Dip").Value, Double)

        Dim xv As Double = CType(Parameter("Site Coordinate perpendicular to fault strike").Value, Double)

        Dim FRV As Double
        Dim FNM As Double
        ' "1" sets only FRV, "2" sets only FNM, and everything else, including key 0, leaves both
        ' at zero.
        Select Case sdas
            Case "1"
                FRV = 1 : FNM = 0
            Case "2"
                FRV = 0 : FNM = 1
            Case Else
                FRV = 0 : FNM = 0
        End Select

        ' Dummy2 scales magnitude smoothly: far above cM the Log term vanishes and the slope is
        ' c0; far below it the slope tends to c1Mag. For I = 1 and M = 6, cn*(cM - M) = -5.44 and
        ' Log(1 + Exp(-5.44)) = 0.0043, so Dummy2 = 0 + (-0.798)(0.0043), about -0.0035.
        Dim Dummy1, Dummy2, Dummy3 As Double

        Dim Y3, Y4, Y5, Y7, Y8, Y9, Y10, Y11 As Double
        Dim ln_Y As Double

        Dim sigma_tau1 As Double

        Dim A, B, c, d, f As Double
        Dim nlFactor, nlDeriv As Double

        ' A = max(M - 3, 0) widens the near-source distance in Dummy3 through c5*Cosh(c6*A). For I
        ' = 1 and M = 6, A = 3 and Cosh(1.468) = 2.285, so the term is -2.1*Log(R + 14.08); at R =
        ' 10 that gives -6.68.
        If (M - hi) > 0 Then
            A = M - hi
        Else
            A = 0
        End If

        ' B = max(M - 4, 0) feeds Cosh in the anelastic term, so larger events lean on cgamma1
        ' alone. A and B are overwritten later, so Dummy3 and Y4 must be computed before the site
        ' stage.
        If (M - h) > 0 Then
            B = M - h
        Else
            B = 0
        End If

        ' c1 always applies. For a mainshock, mechanism offsets and c7*(ztor - 4) are added; for
        ' an aftershock, those are replaced by c10 + c7a*(ztor - 4).
        Dummy1 = c1(i) + (c1a(i) * FNM + c1b(i) * FRV + c7(i) * (ztor - 4)) * (1 - midas) _
                        + midas * (c10(i) + c7a(i) * (ztor - 4))

        'Y1 componente de la magnitud
        '----------------------------
        Dummy2 = c0 * (M - 6) + (c0 - c1Mag) / cn(i) * Log(1 + Exp(cn(i) * (cM(i) - M)))

        'Y2 componente ruta de la atenuacion
        Dummy3 = c2 * Log(R + c5(i) * Cosh(c6(i) * A))

        ' This adds (c3 - c2) = 1.6 times the log of Sqrt(R^2 + 50^2). Past about cRB the net
        ' spreading slope moves from c2 toward c3; at R = 0 it contributes 1.6*Log(50), about
        ' 6.26.
        Y3 = (c3 - c2) * Log(Sqrt(R ^ 2 + cRB ^ 2))

        ' Both gammas are negative, so this term decreases linearly with R. 1/Cosh(B) fades the
        ' cgamma2 part as magnitude rises; at B = 2 it keeps about 0.27 of it.
        Y4 = R * (cgamma1(i) + cgamma2(i) / Cosh(B))

        'km componente de reflexion sobre la falla buzada
        '------------------------------------------------
        Y5 = c9(i) * mehanging * Tanh(xv * Cos(dip * PI / 180) * Cos(dip * PI / 180) / c9a(i))
        ' The taper is zero when Sqrt(Rjb^2 + ztor^2) equals R. The 0.001 keeps the division
        ' finite at R = 0.
        Y5 = Y5 * (1 - Sqrt(Rjb ^ 2 + ztor ^ 2) / (R + 0.001))

        ' Log median before site effects. Its exponential is the input amplitude for the nonlinear
        ' site term and for nlDeriv below.
        ln_Y = Dummy1 + Dummy2 + Dummy3 + Y3 + Y4 + Y5

        ' SITE EFFECT
        Dim e As Double = Exp(28.5 - 0.4775 * Log(vs ^ 8 + 378.7 ^ 8))

        ' e falls with Vs30: for vs far below 378.7 it approaches about 337, and at vs = 1100 it
        ' is about 5.7. A is now the linear site term Log(vs / 1130), capped at 0 for stiffer
        ' sites.
        If vs > 1130 Then
            A = 0
        Else
            A = Log(vs / 1130)
        End If

        ' B is now the amount by which e exceeds phi7, so Y9 is zero for sites where e is at or
        ' below it.
        If (e - phi7(i)) > 0 Then
            B = e - phi7(i)
        Else
            B = 0
        End If

        ' c caps Vs30 at 1130, so the two exponentials in Y8 become equal there and the nonlinear
        ' term vanishes.
        If vs < 1130 Then
            c = vs
        Else
            c = 1130
        End If

        ' d is the amount by which e exceeds 15. While e is at or below 15, Y10 equals phi8 in
        ' full; above that, 1/Cosh(0.15*d) fades it.
        If (e - 15) > 0 Then
            d = e - 15
        Else
            d = 0
        End If

        Dim sa1130 As Double

        'Incluyendo efecto de la no-linealidad del suelo
        Y7 = phi1(i) * A
        ' Nonlinear amplification. phi2 and phi3 are negative, so the bracket grows as c drops
        ' below 1130, and the Log grows with the rock amplitude relative to phi4. For vs at or
        ' above 1130 this is zero.
        Y8 = phi2(i) * (Exp(phi3(i) * (c - 360)) - Exp(phi3(i) * (1130 - 360))) * Log((Exp(ln_Y) + phi4(i)) / phi4(i))
        ' Starts at zero when B = 0 and rises toward phi5 as B grows.
        Y9 = phi5(i) * (1 - 1 / Cosh(phi6(i) * B))
        ' Tops out at phi8 while d is zero; with phi8 negative at mid periods, the term lowers the
        ' median there.
        Y10 = phi8(i) / Cosh(0.15 * d)

        Y11 = Y7 + Y8 + Y9 + Y10

        ' Log median at the site: the rock value plus all four site terms.
        sa1130 = ln_Y + Y11

        ' end SITE EFFECT

        'Calculando la sigma total
        '-------------------------
        A = Min(Max(M, 5), 7) - 5
        ' A is reused a third time, as Min(Max(M, 5), 7) - 5, which lies between 0 and 2. This
        ' interpolates tau1 at M 5 to tau2 at M 7; for I = 1 and M = 6, 0.3437 - 0.08/2 = 0.3037.
        sigma_tau1 = tau1(i) + (tau2(i) - tau1(i)) / 2 * A

        'sdphi de Vs30
        '-------------
        nlFactor = phi2(i) * (Exp(phi3(i) * (Min(vs, 1130) - 360)) - _
            Exp(phi3(i) * (1130 - 360)))
        ' nlFactor repeats the phi2 bracket of Y8 with Min(vs, 1130). nlDeriv is the rate of
        ' change of Y8 with respect to ln_Y: nlFactor*y/(y + phi4), which is zero for stiff sites.
        f = phi4(i)
        nlDeriv = nlFactor * Exp(ln_Y) / (Exp(ln_Y) + f)

        ' The magnitude-interpolated intra-event spread, raised by s4 for aftershocks and scaled
        ' by Sqrt(s3 + (1 + nlDeriv)^2). The total then combines it with the inter-event term
        ' scaled by (1 + nlDeriv). For I = 1, M = 6, a mainshock and nlDeriv = 0: 0.3959*1.3416 =
        ' 0.531, and the total is Sqrt(0.3037^2 + 0.531^2), about 0.612.
        phi_ln_Y = (s1(i) + _
            (s2(i) - s1(i)) / 2 * A + s4(i) * midas) * _
            Sqrt(s3(i) + (1 + nlDeriv) ^ 2)

        ' sd sigma total
        sigma_ln_Y = Sqrt((1 + nlDeriv) ^ 2 * _
                    sigma_tau1 ^ 2 + phi_ln_Y ^ 2)

        ' Converts the site log median to g, the model's reported units.
        ground_motion_value = Exp(sa1130)

        ' Central holds the median and Dispersion the log standard deviation, matching the
        ' lognormal type given to the constructor.
        Dim result As New WELTEZO.RandomFunctions.VariableAleatoria(WELTEZO.RandomFunctions.TipoDistribucion.Lognormal)
        result.Central = ground_motion_value
        result.Dispersion = sigma_ln_Y

        Return result

    End Function

End Class
