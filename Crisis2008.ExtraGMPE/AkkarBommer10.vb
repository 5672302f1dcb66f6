Option Explicit On
Option Strict On
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.Parametros
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.Seismicity
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis.Geometry
Imports WELTEZO.RandomFunctions
''' <summary>
''' Only instance state is serialized. The shared coefficient tables are rebuilt by the shared
''' constructor the first time the type is used in a process.
''' </summary>
<System.Serializable()>
Public Class AkkarBommer10
    Inherits BaseAttenuation
    Implements IAttenuationModel

    ''' <summary>
    ''' Slot 0 is never used. Slots 1 and 2 are the keys both for registering the parameters in New
    ''' and for reading them back on every evaluation, so both places must use the same string.
    ''' </summary>
    Private Shared mvarNombresParametros(2) As String
    ''' <summary>
    ''' Each coefficient array has one entry per period index, 1 to 61, aligned with mvarPeriodo.
    ''' Index 0 is never assigned and stays 0.
    ''' </summary>
    Private Shared b1() As Double
    ''' <summary>
    ''' b1 is the constant. b2 and b3 multiply M and M². b4 and b5 form the distance slope b4 +
    ''' b5·M. b6 is added in quadrature to Rjb. b7 to b10 are added only when the matching soil or
    ''' fault flag is 1.
    ''' </summary>
    Private Shared b2() As Double
    Private Shared b3() As Double
    Private Shared b4() As Double
    Private Shared b5() As Double
    Private Shared b6() As Double
    Private Shared b7() As Double
    Private Shared b8() As Double
    Private Shared b9() As Double
    Private Shared b10() As Double
    ''' <summary>
    ''' s1 and s2 are in log10 units and are never used alone. Each evaluation combines them into
    ''' one sigma before turning it into a natural-log dispersion.
    ''' </summary>
    Private Shared s1() As Double
    Private Shared s2() As Double
    ''' <summary>
    ''' VB runs shared field initializers before the body of Shared Sub New. So num_periodos is
    ''' already 61 here even though it is declared further down, and every ReDim below gets upper
    ''' bound 61.
    ''' </summary>
    Shared Sub New()
        ' The shared constructor finishes before the first instance constructor runs, so New
        ' always finds both names filled when it registers the parameters.
        mvarNombresParametros(1) = "Fault type"
        mvarNombresParametros(2) = "Ground type"

        ' ReDim without Preserve allocates zero-filled arrays, so it has to come before any
        ' coefficient assignment.
        ReDim b1(num_periodos), b2(num_periodos), b3(num_periodos), b4(num_periodos), b5(num_periodos), b6(num_periodos), b7(num_periodos), b8(num_periodos), b9(num_periodos), b10(num_periodos)
        ' s1 and s2 get the same upper bound as the b arrays, so every index 1 to 61 that has a
        ' median row also has both sigma parts.
        ReDim s1(num_periodos), s2(num_periodos)

        ' Each block fills every array at one index. Index 1 goes with period 0 s in mvarPeriodo,
        ' and each later index with the period at that same index.
        b1(1) = 1.04159
        ' Every coefficient of a row is read at the same index I. A value placed under the wrong
        ' index therefore mixes two periods in one evaluation without raising any error.
        b2(1) = 0.91333
        b3(1) = -0.0814
        b4(1) = -2.92728
        b5(1) = 0.2812
        ' This row's b6 sets the floor of the distance term. At Rjb = 0 the distance is 7.86638,
        ' and log10 of it is about 0.8958, so a site over the rupture never reaches log10(0).
        b6(1) = 7.86638
        b7(1) = 0.08753
        b8(1) = 0.01527
        b9(1) = -0.04189
        b10(1) = 0.08015
        s1(1) = 0.261
        s2(1) = 0.0994

        b1(2) = 2.11528
        b2(2) = 0.72571
        b3(2) = -0.07351
        b4(2) = -3.33201
        b5(2) = 0.33534
        b6(2) = 7.74734
        b7(2) = 0.04707
        ' b8 is negative only at indices 2 and 3 (0.05 s and 0.1 s). There, stiff soil (code 2)
        ' lowers the median slightly, by a factor of 10^−0.02426 ≈ 0.946 at this index. At every
        ' other index it raises it.
        b8(2) = -0.02426
        b9(2) = -0.0426
        b10(2) = 0.08649
        s1(2) = 0.272
        s2(2) = 0.1142

        b1(3) = 2.11994
        b2(3) = 0.75179
        b3(3) = -0.07448
        b4(3) = -3.10538
        b5(3) = 0.30253
        b6(3) = 8.21405
        b7(3) = 0.02667
        b8(3) = -0.00062
        b9(3) = -0.04906
        b10(3) = 0.0791
        s1(3) = 0.2728
        s2(3) = 0.1167

        b1(4) = 1.64489
        b2(4) = 0.83683
        b3(4) = -0.07544
        b4(4) = -2.75848
        b5(4) = 0.2549
        b6(4) = 8.31786
        b7(4) = 0.02578
        b8(4) = 0.01703
        b9(4) = -0.04184
        b10(4) = 0.0784
        s1(4) = 0.2788
        s2(4) = 0.1192

        b1(5) = 0.92065
        b2(5) = 0.96815
        b3(5) = -0.07903
        b4(5) = -2.49264
        b5(5) = 0.2179
        b6(5) = 8.21914
        b7(5) = 0.06557
        b8(5) = 0.02105
        b9(5) = -0.02098
        b10(5) = 0.08438
        s1(5) = 0.2821
        s2(5) = 0.1081

        b1(6) = 0.13978
        b2(6) = 1.13068
        b3(6) = -0.08761
        b4(6) = -2.33824
        b5(6) = 0.20089
        b6(6) = 7.20688
        b7(6) = 0.0981
        b8(6) = 0.03919
        b9(6) = -0.04853
        b10(6) = 0.08577
        s1(6) = 0.2871
        s2(6) = 0.099

        b1(7) = -0.84006
        b2(7) = 1.37439
        b3(7) = -0.10349
        b4(7) = -2.19123
        b5(7) = 0.18139
        b6(7) = 6.54299
        b7(7) = 0.12847
        b8(7) = 0.0434
        b9(7) = -0.05554
        b10(7) = 0.09221
        s1(7) = 0.2902
        s2(7) = 0.0976

        b1(8) = -1.32207
        b2(8) = 1.47055
        b3(8) = -0.10873
        b4(8) = -2.12993
        b5(8) = 0.17485
        b6(8) = 6.24751
        b7(8) = 0.16213
        b8(8) = 0.06695
        b9(8) = -0.04722
        b10(8) = 0.09003
        s1(8) = 0.2983
        s2(8) = 0.1054

        b1(9) = -1.7032
        b2(9) = 1.5593
        b3(9) = -0.11388
        b4(9) = -2.12718
        b5(9) = 0.17137
        b6(9) = 6.57173
        b7(9) = 0.21222
        b8(9) = 0.09201
        b9(9) = -0.05145
        b10(9) = 0.09903
        s1(9) = 0.2998
        s2(9) = 0.1101

        b1(10) = -1.97201
        b2(10) = 1.61645
        b3(10) = -0.11742
        b4(10) = -2.16619
        b5(10) = 0.177
        b6(10) = 6.78082
        b7(10) = 0.24121
        b8(10) = 0.11675
        b9(10) = -0.05202
        b10(10) = 0.09943
        s1(10) = 0.3037
        s2(10) = 0.1123

        b1(11) = -2.76925
        b2(11) = 1.83268
        b3(11) = -0.13202
        b4(11) = -2.12969
        b5(11) = 0.16877
        b6(11) = 7.17423
        b7(11) = 0.25944
        b8(11) = 0.13562
        b9(11) = -0.04283
        b10(11) = 0.08579
        s1(11) = 0.3078
        s2(11) = 0.1163

        b1(12) = -3.51672
        b2(12) = 2.02523
        b3(12) = -0.14495
        b4(12) = -2.04211
        b5(12) = 0.15617
        b6(12) = 6.7617
        b7(12) = 0.26498
        b8(12) = 0.14446
        b9(12) = -0.04259
        b10(12) = 0.06945
        s1(12) = 0.307
        s2(12) = 0.1274

        b1(13) = -3.92759
        b2(13) = 2.08471
        b3(13) = -0.14648
        b4(13) = -1.88144
        b5(13) = 0.13621
        b6(13) = 6.10103
        b7(13) = 0.27718
        b8(13) = 0.15156
        b9(13) = -0.03853
        b10(13) = 0.05932
        s1(13) = 0.3007
        s2(13) = 0.143

        b1(14) = -4.4949
        b2(14) = 2.21154
        b3(14) = -0.15522
        b4(14) = -1.79031
        b5(14) = 0.12916
        b6(14) = 5.19135
        b7(14) = 0.28574
        b8(14) = 0.15239
        b9(14) = -0.03423
        b10(14) = 0.05111
        s1(14) = 0.3004
        s2(14) = 0.1546

        b1(15) = -4.62925
        b2(15) = 2.21764
        b3(15) = -0.15491
        b4(15) = -1.798
        b5(15) = 0.13495
        b6(15) = 4.46323
        b7(15) = 0.30348
        b8(15) = 0.15652
        b9(15) = -0.04146
        b10(15) = 0.04661
        s1(15) = 0.2978
        s2(15) = 0.1626

        b1(16) = -4.95053
        b2(16) = 2.29142
        b3(16) = -0.15983
        b4(16) = -1.81321
        b5(16) = 0.1392
        b6(16) = 4.27945
        b7(16) = 0.31516
        b8(16) = 0.16333
        b9(16) = -0.0405
        b10(16) = 0.04253
        s1(16) = 0.2973
        s2(16) = 0.1602

        b1(17) = -5.32863
        b2(17) = 2.38389
        b3(17) = -0.16571
        b4(17) = -1.77273
        b5(17) = 0.13273
        b6(17) = 4.37011
        b7(17) = 0.32153
        b8(17) = 0.17366
        b9(17) = -0.03946
        b10(17) = 0.03373
        s1(17) = 0.2927
        s2(17) = 0.1584

        b1(18) = -5.75799
        b2(18) = 2.50635
        b3(18) = -0.17479
        b4(18) = -1.77068
        b5(18) = 0.13096
        b6(18) = 4.62192
        b7(18) = 0.3352
        b8(18) = 0.1848
        b9(18) = -0.03786
        b10(18) = 0.02867
        s1(18) = 0.2917
        s2(18) = 0.1543

        b1(19) = -5.82689
        b2(19) = 2.50287
        b3(19) = -0.17367
        b4(19) = -1.76295
        b5(19) = 0.13059
        b6(19) = 4.65393
        b7(19) = 0.34849
        b8(19) = 0.19061
        b9(19) = -0.02884
        b10(19) = 0.02475
        s1(19) = 0.2915
        s2(19) = 0.1521

        b1(20) = -5.90592
        b2(20) = 2.51405
        b3(20) = -0.17417
        b4(20) = -1.79854
        b5(20) = 0.13535
        b6(20) = 4.8454
        b7(20) = 0.35919
        b8(20) = 0.19411
        b9(20) = -0.02209
        b10(20) = 0.02502
        s1(20) = 0.2912
        s2(20) = 0.1484

        ' Index 21, period 1.0 s. Worked example for M = 6, Rjb = 10, reference fault and soil:
        ' the magnitude part is −6.17066 + 15.51348 − 6.45768 = 2.88514. The slope is −1.80717 +
        ' 0.81594 = −0.99123. The distance is sqrt(100 + 4.97596²) ≈ 11.170. So LOGY ≈ 2.88514 −
        ' 1.03884 = 1.8463, and the median is about 70.2 cm/s².
        b1(21) = -6.17066
        b2(21) = 2.58558
        b3(21) = -0.17938
        b4(21) = -1.80717
        b5(21) = 0.13599
        b6(21) = 4.97596
        b7(21) = 0.36619
        b8(21) = 0.19519
        b9(21) = -0.02269
        b10(21) = 0.02121
        ' For index 21, sqrt(0.2895² + 0.1483²) ≈ 0.3253 in log10 units, which becomes about 0.749
        ' as a natural-log dispersion.
        s1(21) = 0.2895
        s2(21) = 0.1483

        b1(22) = -6.60337
        b2(22) = 2.69584
        b3(22) = -0.18646
        b4(22) = -1.73843
        b5(22) = 0.12485
        b6(22) = 5.04489
        b7(22) = 0.37278
        b8(22) = 0.19461
        b9(22) = -0.02613
        b10(22) = 0.01115
        s1(22) = 0.2888
        s2(22) = 0.1465

        b1(23) = -6.90379
        b2(23) = 2.77044
        b3(23) = -0.19171
        b4(23) = -1.71109
        b5(23) = 0.12227
        b6(23) = 5.00975
        b7(23) = 0.37756
        b8(23) = 0.19423
        b9(23) = -0.02655
        b10(23) = 0.0014
        s1(23) = 0.2896
        s2(23) = 0.1427

        b1(24) = -6.9618
        b2(24) = 2.75857
        b3(24) = -0.1889
        b4(24) = -1.66588
        b5(24) = 0.11447
        b6(24) = 5.08902
        b7(24) = 0.38149
        b8(24) = 0.19402
        b9(24) = -0.02088
        b10(24) = 0.00148
        s1(24) = 0.2871
        s2(24) = 0.1435

        b1(25) = -6.99236
        b2(25) = 2.73427
        b3(25) = -0.18491
        b4(25) = -1.5912
        b5(25) = 0.10265
        b6(25) = 5.03274
        b7(25) = 0.3812
        b8(25) = 0.19309
        b9(25) = -0.01623
        b10(25) = 0.00413
        s1(25) = 0.2878
        s2(25) = 0.1439

        b1(26) = -6.74613
        b2(26) = 2.62375
        b3(26) = -0.17392
        b4(26) = -1.52886
        b5(26) = 0.09129
        b6(26) = 5.08347
        b7(26) = 0.38782
        b8(26) = 0.19392
        b9(26) = -0.01826
        b10(26) = 0.00413
        s1(26) = 0.2863
        s2(26) = 0.1453

        b1(27) = -6.51719
        b2(27) = 2.51869
        b3(27) = -0.1633
        b4(27) = -1.46527
        b5(27) = 0.08005
        b6(27) = 5.14423
        b7(27) = 0.38862
        b8(27) = 0.19273
        b9(27) = -0.01902
        ' b10 is positive from index 1 to 26 and negative from this index on. So fault code 1
        ' raises the median for periods up to 1.25 s and lowers it from 1.3 s.
        b10(27) = -0.00369
        s1(27) = 0.2869
        s2(27) = 0.1427

        b1(28) = -6.55821
        b2(28) = 2.52238
        b3(28) = -0.16307
        b4(28) = -1.48223
        b5(28) = 0.08173
        b6(28) = 5.29006
        b7(28) = 0.38677
        b8(28) = 0.19082
        b9(28) = -0.01842
        b10(28) = -0.00897
        s1(28) = 0.2885
        s2(28) = 0.1428

        b1(29) = -6.61945
        b2(29) = 2.52611
        b3(29) = -0.16274
        b4(29) = -1.48257
        b5(29) = 0.08213
        b6(29) = 5.3349
        b7(29) = 0.38625
        b8(29) = 0.19285
        b9(29) = -0.01607
        b10(29) = -0.00876
        s1(29) = 0.2875
        s2(29) = 0.1458

        b1(30) = -6.62737
        b2(30) = 2.49858
        b3(30) = -0.1591
        b4(30) = -1.4331
        b5(30) = 0.07577
        b6(30) = 5.19412
        b7(30) = 0.38285
        b8(30) = 0.19161
        b9(30) = -0.01288
        b10(30) = -0.00564
        s1(30) = 0.2857
        s2(30) = 0.1477

        b1(31) = -6.71787
        b2(31) = 2.49486
        b3(31) = -0.15689
        b4(31) = -1.35301
        b5(31) = 0.06379
        b6(31) = 5.1575
        b7(31) = 0.37867
        b8(31) = 0.18812
        b9(31) = -0.01208
        b10(31) = -0.00215
        s1(31) = 0.2839
        s2(31) = 0.1468

        b1(32) = -6.80776
        b2(32) = 2.50291
        b3(32) = -0.15629
        b4(32) = -1.31227
        b5(32) = 0.05697
        b6(32) = 5.27441
        b7(32) = 0.37267
        b8(32) = 0.18568
        b9(32) = -0.00845
        b10(32) = -0.00047
        s1(32) = 0.2845
        s2(32) = 0.145

        b1(33) = -6.83632
        b2(33) = 2.51009
        b3(33) = -0.15676
        b4(33) = -1.3326
        b5(33) = 0.0587
        b6(33) = 5.54539
        b7(33) = 0.36952
        b8(33) = 0.18149
        b9(33) = -0.00533
        b10(33) = -0.00006
        s1(33) = 0.2844
        s2(33) = 0.1457

        b1(34) = -6.88684
        b2(34) = 2.54048
        b3(34) = -0.15995
        b4(34) = -1.40931
        b5(34) = 0.0686
        b6(34) = 5.93828
        b7(34) = 0.36531
        b8(34) = 0.17617
        b9(34) = -0.00852
        b10(34) = -0.00301
        s1(34) = 0.2841
        s2(34) = 0.1503

        b1(35) = -6.946
        b2(35) = 2.57151
        b3(35) = -0.16294
        b4(35) = -1.47676
        b5(35) = 0.07672
        b6(35) = 6.36599
        b7(35) = 0.35936
        b8(35) = 0.17301
        b9(35) = -0.01204
        b10(35) = -0.00744
        s1(35) = 0.284
        s2(35) = 0.1537

        b1(36) = -7.09166
        b2(36) = 2.62938
        b3(36) = -0.16794
        b4(36) = -1.54037
        b5(36) = 0.08428
        b6(36) = 6.82292
        b7(36) = 0.35284
        b8(36) = 0.16945
        b9(36) = -0.01386
        b10(36) = -0.01387
        s1(36) = 0.284
        s2(36) = 0.1558

        b1(37) = -7.22818
        b2(37) = 2.66824
        b3(37) = -0.17057
        b4(37) = -1.54273
        b5(37) = 0.08325
        b6(37) = 7.11603
        b7(37) = 0.34775
        b8(37) = 0.16743
        b9(37) = -0.01402
        b10(37) = -0.01492
        s1(37) = 0.2834
        s2(37) = 0.1582

        b1(38) = -7.29772
        b2(38) = 2.67565
        b3(38) = -0.17004
        b4(38) = -1.50936
        b5(38) = 0.07663
        b6(38) = 7.31928
        b7(38) = 0.34561
        b8(38) = 0.1673
        b9(38) = -0.01526
        b10(38) = -0.01192
        s1(38) = 0.2828
        s2(38) = 0.1592

        b1(39) = -7.35522
        b2(39) = 2.67749
        b3(39) = -0.16934
        b4(39) = -1.46988
        b5(39) = 0.07065
        b6(39) = 7.25988
        b7(39) = 0.34142
        b8(39) = 0.16325
        b9(39) = -0.01563
        b10(39) = -0.00703
        s1(39) = 0.2826
        s2(39) = 0.1611

        b1(40) = -7.40716
        b2(40) = 2.68206
        b3(40) = -0.16906
        b4(40) = -1.43816
        b5(40) = 0.06525
        b6(40) = 7.25344
        b7(40) = 0.3372
        b8(40) = 0.16171
        b9(40) = -0.01848
        b10(40) = -0.00351
        s1(40) = 0.2832
        s2(40) = 0.1642

        b1(41) = -7.50404
        b2(41) = 2.71004
        b3(41) = -0.1713
        b4(41) = -1.44395
        b5(41) = 0.06602
        b6(41) = 7.26059
        b7(41) = 0.33298
        b8(41) = 0.15839
        b9(41) = -0.02258
        b10(41) = -0.00486
        s1(41) = 0.2835
        s2(41) = 0.1657

        b1(42) = -7.55598
        b2(42) = 2.72737
        b3(42) = -0.17291
        b4(42) = -1.45794
        b5(42) = 0.06774
        b6(42) = 7.4032
        b7(42) = 0.3301
        b8(42) = 0.15496
        b9(42) = -0.02626
        b10(42) = -0.00731
        s1(42) = 0.2836
        s2(42) = 0.1665

        b1(43) = -7.53463
        b2(43) = 2.71709
        b3(43) = -0.17221
        b4(43) = -1.46662
        b5(43) = 0.0694
        b6(43) = 7.46168
        b7(43) = 0.32645
        b8(43) = 0.15337
        b9(43) = -0.0292
        b10(43) = -0.00871
        s1(43) = 0.2832
        s2(43) = 0.1663

        b1(44) = -7.50811
        b2(44) = 2.71035
        b3(44) = -0.17212
        b4(44) = -1.49679
        b5(44) = 0.07429
        b6(44) = 7.51273
        b7(44) = 0.32439
        b8(44) = 0.15264
        b9(44) = -0.03484
        b10(44) = -0.01225
        s1(44) = 0.283
        s2(44) = 0.1661

        b1(45) = -8.09168
        b2(45) = 2.91159
        b3(45) = -0.1892
        b4(45) = -1.55644
        b5(45) = 0.08428
        b6(45) = 7.77062
        b7(45) = 0.31354
        b8(45) = 0.1443
        b9(45) = -0.03985
        b10(45) = -0.01927
        s1(45) = 0.283
        s2(45) = 0.1627

        b1(46) = -8.11057
        b2(46) = 2.92087
        b3(46) = -0.19044
        b4(46) = -1.59537
        b5(46) = 0.09052
        b6(46) = 7.87702
        b7(46) = 0.30997
        b8(46) = 0.1443
        b9(46) = -0.04155
        b10(46) = -0.02322
        s1(46) = 0.283
        s2(46) = 0.1627

        b1(47) = -8.16272
        b2(47) = 2.93325
        b3(47) = -0.19155
        b4(47) = -1.60461
        b5(47) = 0.09284
        b6(47) = 7.91753
        b7(47) = 0.30826
        b8(47) = 0.14412
        b9(47) = -0.04238
        b10(47) = -0.02626
        s1(47) = 0.2829
        s2(47) = 0.1633

        b1(48) = -7.94704
        b2(48) = 2.85328
        b3(48) = -0.18539
        b4(48) = -1.57428
        b5(48) = 0.09077
        b6(48) = 7.61956
        b7(48) = 0.32071
        b8(48) = 0.14321
        b9(48) = -0.04963
        b10(48) = -0.02342
        s1(48) = 0.2815
        s2(48) = 0.1632

        b1(49) = -7.96679
        b2(49) = 2.85363
        b3(49) = -0.18561
        b4(49) = -1.57833
        b5(49) = 0.09288
        b6(49) = 7.59643
        b7(49) = 0.31801
        b8(49) = 0.14301
        b9(49) = -0.0491
        b10(49) = -0.0257
        s1(49) = 0.2826
        s2(49) = 0.1645

        b1(50) = -7.97878
        b2(50) = 2.849
        b3(50) = -0.18527
        b4(50) = -1.57728
        b5(50) = 0.09428
        b6(50) = 7.50338
        b7(50) = 0.31401
        b8(50) = 0.14324
        b9(50) = -0.04812
        b10(50) = -0.02643
        s1(50) = 0.2825
        s2(50) = 0.1665

        b1(51) = -7.88403
        b2(51) = 2.81817
        b3(51) = -0.1832
        b4(51) = -1.60381
        b5(51) = 0.09887
        b6(51) = 7.53947
        b7(51) = 0.31104
        b8(51) = 0.14332
        b9(51) = -0.0471
        b10(51) = -0.02769
        s1(51) = 0.2818
        s2(51) = 0.1681

        b1(52) = -7.68101
        b2(52) = 2.7572
        b3(52) = -0.17905
        b4(52) = -1.65212
        b5(52) = 0.1068
        b6(52) = 7.61893
        b7(52) = 0.30875
        b8(52) = 0.14343
        b9(52) = -0.04607
        b10(52) = -0.02819
        s1(52) = 0.2818
        s2(52) = 0.1688

        b1(53) = -7.72574
        b2(53) = 2.82043
        b3(53) = -0.18717
        b4(53) = -1.88782
        b5(53) = 0.14049
        b6(53) = 8.12248
        b7(53) = 0.31122
        b8(53) = 0.14255
        b9(53) = -0.05106
        b10(53) = -0.02966
        s1(53) = 0.2838
        s2(53) = 0.1741

        b1(54) = -7.53288
        b2(54) = 2.74824
        b3(54) = -0.18142
        b4(54) = -1.89525
        b5(54) = 0.14356
        b6(54) = 7.92236
        b7(54) = 0.30935
        b8(54) = 0.14223
        b9(54) = -0.05024
        b10(54) = -0.0293
        s1(54) = 0.2845
        s2(54) = 0.1759

        b1(55) = -7.41587
        b2(55) = 2.69012
        b3(55) = -0.17632
        b4(55) = -1.87041
        b5(55) = 0.14283
        b6(55) = 7.49999
        b7(55) = 0.30688
        b8(55) = 0.14074
        b9(55) = -0.04887
        b10(55) = -0.02963
        s1(55) = 0.2854
        s2(55) = 0.1772

        b1(56) = -7.34541
        b2(56) = 2.65352
        b3(56) = -0.17313
        b4(56) = -1.86079
        b5(56) = 0.1434
        b6(56) = 7.26668
        b7(56) = 0.30635
        b8(56) = 0.14052
        b9(56) = -0.04743
        b10(56) = -0.02919
        s1(56) = 0.2862
        s2(56) = 0.1783

        b1(57) = -7.24561
        b2(57) = 2.61028
        b3(57) = -0.16951
        b4(57) = -1.85612
        b5(57) = 0.14444
        b6(57) = 7.11861
        b7(57) = 0.30534
        b8(57) = 0.13923
        b9(57) = -0.04731
        b10(57) = -0.02751
        s1(57) = 0.2867
        s2(57) = 0.1794

        b1(58) = -7.07107
        b2(58) = 2.56123
        b3(58) = -0.16616
        b4(58) = -1.90422
        b5(58) = 0.15127
        b6(58) = 7.36277
        b7(58) = 0.30508
        b8(58) = 0.13933
        b9(58) = -0.04522
        b10(58) = -0.02776
        s1(58) = 0.2869
        s2(58) = 0.1788

        b1(59) = -6.99332
        b2(59) = 2.52699
        b3(59) = -0.16303
        b4(59) = -1.89704
        b5(59) = 0.15039
        b6(59) = 7.45038
        b7(59) = 0.30362
        b8(59) = 0.13776
        b9(59) = -0.04203
        b10(59) = -0.02615
        s1(59) = 0.2874
        s2(59) = 0.1784

        b1(60) = -6.95669
        b2(60) = 2.51006
        b3(60) = -0.16142
        b4(60) = -1.90132
        b5(60) = 0.15081
        b6(60) = 7.60234
        b7(60) = 0.29987
        b8(60) = 0.13584
        b9(60) = -0.03863
        b10(60) = -0.02487
        s1(60) = 0.2872
        s2(60) = 0.1783

        ' This last row sits at index num_periodos. The ReDims above give no slot past 61, so a
        ' new period needs a larger bound as well as a new row.
        b1(61) = -6.92924
        b2(61) = 2.45899
        b3(61) = -0.15513
        b4(61) = -1.76801
        b5(61) = 0.13314
        b6(61) = 7.2195
        b7(61) = 0.29772
        b8(61) = 0.13198
        b9(61) = -0.03855
        b10(61) = -0.02469
        s1(61) = 0.2876
        s2(61) = 0.1785
    End Sub

    ''' <summary>
    ''' This is the upper bound of every table. Valid period indices are therefore 1 to 61, with
    ''' slot 0 spare. Changing it means adding or removing whole coefficient blocks and periods at
    ''' the same indices.
    ''' </summary>
    Private Shared num_periodos As Integer = 61
    ''' <summary>
    ''' Registers the two enumerated parameters. Their integer keys are the codes tested by the
    ''' Select Case blocks in getAccelerationIndexedPeriod.
    ''' </summary>
    Sub New()
        Me.mvarUserName = ""
        ' One Hashtable is filled, passed to the first parameter, then cleared and refilled for
        ' the second. The keys 0 to 2 in each are the codes later tested in
        ' getAccelerationIndexedPeriod.
        Dim dummy As New Hashtable
        dummy.Clear()
        ' Code 0 switches on the b9 term, code 1 the b10 term, and code 2 neither, so that code
        ' falls to the reference case.
        dummy.Add(0, "Normal")
        dummy.Add(1, "Reverse")
        dummy.Add(2, "Unspecified")
        ' Registration below keys by u1.Name, while evaluation looks up mvarNombresParametros(1).
        ' The name passed here has to come back unchanged as Name for that lookup to find the
        ' parameter.
        Dim u1 As New Parameters.ParEnumerated(mvarNombresParametros(1), dummy, 0, "")
        dummy.Clear()
        ' Code 0 switches on neither soil term, code 1 the b7 term, and code 2 the b8 term.
        dummy.Add(0, "Otherwise")
        dummy.Add(1, "Soft Soil")
        dummy.Add(2, "Stiff Soil")
        Dim u2 As New Parameters.ParEnumerated(mvarNombresParametros(2), dummy, 0, "")

        Me.mvarParameters.Add(u1.Name, u1)
        ' Both parameters have to be present before any evaluation, since every call reads them
        ' back by name.
        Me.mvarParameters.Add(u2.Name, u2)

        ' The period at index i is (i - 1) * 0.05 s. For example, index 21 is 1.0 s and index 61
        ' is 3.0 s.
        ReDim Me.mvarPeriodo(num_periodos) 'NOTE it starts in zero
        ' Index 0 is left at its default of 0, the same period as index 1, while the coefficient
        ' tables hold nothing at index 0.
        mvarPeriodo(1) = 0
        mvarPeriodo(2) = 0.05
        mvarPeriodo(3) = 0.1
        mvarPeriodo(4) = 0.15
        mvarPeriodo(5) = 0.2
        mvarPeriodo(6) = 0.25
        mvarPeriodo(7) = 0.3
        mvarPeriodo(8) = 0.35
        mvarPeriodo(9) = 0.4
        mvarPeriodo(10) = 0.45
        mvarPeriodo(11) = 0.5
        mvarPeriodo(12) = 0.55
        mvarPeriodo(13) = 0.6
        mvarPeriodo(14) = 0.65
        mvarPeriodo(15) = 0.7
        mvarPeriodo(16) = 0.75
        mvarPeriodo(17) = 0.8
        mvarPeriodo(18) = 0.85
        mvarPeriodo(19) = 0.9
        mvarPeriodo(20) = 0.95
        mvarPeriodo(21) = 1
        mvarPeriodo(22) = 1.05
        mvarPeriodo(23) = 1.1
        mvarPeriodo(24) = 1.15
        mvarPeriodo(25) = 1.2
        mvarPeriodo(26) = 1.25
        mvarPeriodo(27) = 1.3
        mvarPeriodo(28) = 1.35
        mvarPeriodo(29) = 1.4
        mvarPeriodo(30) = 1.45
        mvarPeriodo(31) = 1.5
        mvarPeriodo(32) = 1.55
        mvarPeriodo(33) = 1.6
        mvarPeriodo(34) = 1.65
        mvarPeriodo(35) = 1.7
        mvarPeriodo(36) = 1.75
        mvarPeriodo(37) = 1.8
        mvarPeriodo(38) = 1.85
        mvarPeriodo(39) = 1.9
        mvarPeriodo(40) = 1.95
        ' (41 − 1) × 0.05 = 2.0, so index 41 is 2.0 s. The spacing is 0.05 s throughout, so
        ' periods rise strictly with the index.
        mvarPeriodo(41) = 2
        mvarPeriodo(42) = 2.05
        mvarPeriodo(43) = 2.1
        mvarPeriodo(44) = 2.15
        mvarPeriodo(45) = 2.2
        mvarPeriodo(46) = 2.25
        mvarPeriodo(47) = 2.3
        mvarPeriodo(48) = 2.35
        mvarPeriodo(49) = 2.4
        mvarPeriodo(50) = 2.45
        mvarPeriodo(51) = 2.5
        mvarPeriodo(52) = 2.55
        mvarPeriodo(53) = 2.6
        mvarPeriodo(54) = 2.65
        mvarPeriodo(55) = 2.7
        mvarPeriodo(56) = 2.75
        mvarPeriodo(57) = 2.8
        mvarPeriodo(58) = 2.85
        mvarPeriodo(59) = 2.9
        mvarPeriodo(60) = 2.95
        ' This last entry sits at index num_periodos, matching the last coefficient row written by
        ' the shared constructor.
        mvarPeriodo(61) = 3
    End Sub

    ''' <summary>
    ''' This must stay the same distance type that getAccelerationIndexedPeriod asks the hypocenter
    ''' for.
    ''' </summary>
    Public ReadOnly Property DistanceType() As TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            ' Evaluation passes TipoDistancia.JyB to GetDistance directly rather than reading this
            ' property, so changing one does not change the other.
            Return TipoDistancia.JyB
        End Get
    End Property


    ''' <summary>
    ''' Central is 10 ^ LOGY with no scaling, so the coefficients yield cm/s² directly.
    ''' </summary>
    Public ReadOnly Property OriginalUnits() As String Implements IAttenuationModel.OriginalUnits
        Get
            Return "cm/s/s"
        End Get
    End Property
    ''' <summary>
    ''' The distance and magnitude limits are only reported. getAccelerationIndexedPeriod does not
    ''' clamp M or Rjb, so inputs outside 1–100 km or M 5–7.6 are extrapolated by the same formula.
    ''' </summary>
    Public ReadOnly Property MinimumValidDistance() As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            Return 1.0
        End Get
    End Property


    Public ReadOnly Property MaximumValidDistance() As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            Return 100.0
        End Get
    End Property


    Public ReadOnly Property MinimumValidMagnitude() As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            Return 5.0
        End Get
    End Property


    Public ReadOnly Property MaximumValidMagnitude() As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            ' For index 1 at Rjb = 10, d(LOGY)/dM = 0.91333 − 0.1628·M + 0.2812·1.10459. That is
            ' zero near M = 7.52, so the median peaks close to this limit and falls for larger M.
            Return 7.6
        End Get
    End Property


    Public ReadOnly Property PhysicalDimension() As Dimensione Implements IAttenuationModel.PhysicalDimension
        Get
            Return New Acceleration()
        End Get
    End Property


    ''' <summary>
    ''' Dispersion is set as a natural-log standard deviation, as a lognormal variable expects.
    ''' </summary>
    Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.Lognormal
        End Get
    End Property

    Public ReadOnly Property ShortName() As String Implements IAttenuationModel.ShortName
        Get
            Return "Akkar and Bommer (2010)"
        End Get
    End Property
    Public ReadOnly Property BriefDescription() As String Implements IAttenuationModel.BriefDescription
        Get
            Return "Attenuation relation obtained from 532 accelerograms from the strong motion databank of Europe and Middle East. This model replaced that by Akkar and Bommer 2007"
        End Get
    End Property

    ''' <summary>
    ''' Both fields are overwritten from the parameters at the start of every evaluation, so a
    ''' parameter change applies from the next call.
    ''' </summary>
    Protected paramGround As Integer
    Protected paramFault As Integer

    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As PointType, ByVal hypocenter As Hypocenter) As VariableAleatoria

        ' The codes are compared with the Hashtable keys registered in New. A code outside 0 to 2
        ' falls to the Case Else branches below.
        paramFault = CInt(Me.Parameter(mvarNombresParametros(1)).Value)
        paramGround = CInt(Me.Parameter(mvarNombresParametros(2)).Value)

        ' LOGY and SigmaLogY are both in log10 units. They are turned into the returned Central
        ' and Dispersion only at the end.
        Dim LOGY As Double
        Dim SigmaLogY As Double
        Dim M, Rjb As Double
        ' FR1 pairs with fault code 0 and multiplies b9. FR2 pairs with code 1 and multiplies b10.
        ' At most one of them is 1 after the Select.
        Dim FR1 As Double
        Dim FR2 As Double
        ' FN2 carries ground code 1 and multiplies b7, while FN1 carries code 2 and multiplies b8.
        ' The digit in each name is not the code it marks.
        Dim FN1 As Double
        Dim FN2 As Double

        ' M enters both the quadratic term and the distance slope b4 + b5·M. b5 is positive at
        ' every index, so larger magnitudes decay more slowly with distance.
        M = hypocenter.Magnitud
        ' Rjb can be 0 for a site over the rupture. The b6 term in the distance keeps the
        ' logarithm finite in that case.
        Rjb = hypocenter.GetDistance(Site, TipoDistancia.JyB)

        ' The type given here is the same one that ResidualDistribution reports.
        Dim VarAleaSA = New VariableAleatoria(TipoDistribucion.Lognormal)

        FR1 = 0.0
        FR2 = 0.0
        ' Case Else covers code 2 and any unknown code. It leaves both fault terms off, which is
        ' the reference fault style of the coefficients.
        Select Case paramFault
            ' Normal faulting adds b9, which is negative at every index. At index 1 that is
            ' −0.04189, a median factor of 10^−0.04189 ≈ 0.908.
            Case 0
                FR1 = 1.0
                FR2 = 0.0
            ' Reverse faulting adds b10. At index 1 that is 0.08015, a median factor of about
            ' 1.203.
            Case 1
                FR1 = 0.0
                FR2 = 1.0
            Case Else
                FR1 = 0.0
                FR2 = 0.0
        End Select

        FN2 = 0.0
        FN1 = 0.0
        ' Code 0 and any unknown code leave both soil terms off, giving the reference soil class.
        Select Case paramGround
            Case 0
                FN2 = 0.0
                FN1 = 0.0
            ' Soft soil adds b7, which is positive at every index. At index 1, 0.08753 multiplies
            ' the median by about 1.223.
            Case 1
                FN2 = 1.0
                FN1 = 0.0
            ' Stiff soil adds b8. At index 1, 0.01527 gives a median factor of about 1.036.
            Case 2
                FN2 = 0.0
                FN1 = 1.0
            Case Else
                FN2 = 0.0
                FN1 = 0.0
        End Select

        ' The distance term is sqrt(Rjb² + b6²), so at Rjb = 0 it equals b6 rather than 0. Its
        ' slope b4 + b5·M changes with magnitude. b3 is negative at every period, so the magnitude
        ' term bends downward as M grows. Worked example for I = 1, M = 6, Rjb = 10, code 2 fault,
        ' code 0 soil: 1.04159 + 5.47998 − 2.9304 = 3.59117. The distance term is −1.24008 ·
        ' log10(12.723) = −1.3698, so LOGY ≈ 2.2214 and the median ≈ 166 cm/s².
        LOGY = b1(I) + b2(I) * M + b3(I) * M ^ 2 + (b4(I) + b5(I) * M) * Math.Log10((Rjb ^ 2 + b6(I) ^ 2) ^ 0.5) _
                            + b7(I) * FN2 + b8(I) * FN1 + b9(I) * FR1 + b10(I) * FR2
        ' The two standard deviations are combined as a root sum of squares in log10 units. For I
        ' = 1 this gives sqrt(0.261² + 0.0994²) ≈ 0.2793.
        SigmaLogY = Math.Sqrt(s1(I) * s1(I) + s2(I) * s2(I))
        ' 10 ^ LOGY undoes the base-10 logarithm, so LOGY = 1.8463 from the index-21 example gives
        ' about 70.2 cm/s².
        VarAleaSA.Central = 10 ^ LOGY
        ' Math.Log(10 ^ x) equals x · ln 10, which turns the base-10 sigma into a natural-log
        ' sigma. For example, 0.2793 becomes about 0.643.
        VarAleaSA.Dispersion = Math.Log(10 ^ SigmaLogY)
        ' A new VariableAleatoria is built on every call, so results from separate calls share no
        ' object.
        Return VarAleaSA
    End Function

    Public ReadOnly Property TectonicRegion() As TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            ' This value is only reported to callers. getAccelerationIndexedPeriod does not read
            ' it.
            Return TectonicRegime.Active_Shallow_Crustal
        End Get
    End Property

End Class
