Imports WELTEZO.RandomFunctions
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports System.Math
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis.Geometry
Imports Crisis2008.Seismicity
Imports Crisis2008.Enumeraciones.Enumeraciones


''' <summary>
''' Single-station model for both horizontal components: each component has its own coefficient
''' table, and the two medians are combined into one lognormal estimate per spectral period.
''' </summary>
Public Class Jaimes2005
    Inherits BaseAttenuation : Implements IAttenuationModel


#Region "variables"
    ''' <summary>
    ''' Shared field initializers run in declaration order, so numT must stay above the arrays sized
    ''' from it. If it moved below them, the arrays would be sized with 0, and the shared
    ''' constructor would fail on its first write.
    ''' </summary>
    Private Shared numT As Integer = 61
    ''' <summary>
    ''' Declared with upper bound numT, so each array has 62 slots, indices 0 through 61. The shared
    ''' constructor writes only 1 through 61, so slot 0 keeps the Double default of 0.0 in every
    ''' coefficient and sigma table.
    ''' </summary>
    Private Shared A1NS(numT) As Double
    Private Shared A2NS(numT) As Double
    Private Shared A3NS(numT) As Double
    Private Shared A4NS(numT) As Double
    ''' <summary>
    ''' Per-period dispersion of the north-south component. It is never used alone:
    ''' getAccelerationIndexedPeriod averages it with the same row of SigmaEW to get the one
    ''' dispersion it returns.
    ''' </summary>
    Private Shared SigmaNS(numT) As Double
    Private Shared A1EW(numT) As Double
    Private Shared A2EW(numT) As Double
    Private Shared A3EW(numT) As Double
    Private Shared A4EW(numT) As Double
    ''' <summary>
    ''' Read only through the average in getAccelerationIndexedPeriod. From row 41 (period 4) on,
    ''' every SigmaEW is below the matching SigmaNS, so at long periods the north-south component
    ''' contributes the larger share of the averaged dispersion.
    ''' </summary>
    Private Shared SigmaEW(numT) As Double

    ''' <summary>
    ''' Runs once per AppDomain before the first use of the class, so all instances share one copy
    ''' of the tables. The rows must stay aligned with mvarPeriodo: row k of each table belongs to
    ''' the period set at mvarPeriodo(k).
    ''' </summary>
    Shared Sub New()
        ' East-west component. Each row gives A1 (ln median at magnitude 6, before distance
        ' terms), A2 (magnitude slope), A3 (ln-distance slope) and A4 (linear distance slope),
        ' plus the component's dispersion.
        A1EW(1) = 5.6897
        ' Magnitude slope on the ln scale: one unit of magnitude multiplies this component's
        ' median by exp(1.1178) ≈ 3.06 at this period, with distance held fixed.
        A2EW(1) = 1.1178
        ' A3 is -0.5 in every row of both tables, so the median always falls as 1/sqrt(r) in
        ' addition to the A4*r decay.
        A3EW(1) = -0.5
        ' Linear distance term on the ln scale. Over the reported range it contributes from
        ' -0.0059615 × 150 ≈ -0.894 down to -0.0059615 × 500 ≈ -2.98, a factor of about 0.41 down
        ' to about 0.051 on the median.
        A4EW(1) = -0.0059615
        ' East-west sigmas range from about 0.218 at row 3 up to about 0.716 at row 61; row 1 sits
        ' near the low end at 0.232.
        SigmaEW(1) = 0.231583529657251
        A1EW(2) = 5.7591
        A2EW(2) = 1.0766
        A3EW(2) = -0.5
        A4EW(2) = -0.0057639
        SigmaEW(2) = 0.253800519032732
        A1EW(3) = 6.5911
        A2EW(3) = 0.88742
        A3EW(3) = -0.5
        A4EW(3) = -0.0067425
        SigmaEW(3) = 0.218081777412186
        A1EW(4) = 6.6345
        A2EW(4) = 0.95111
        A3EW(4) = -0.5
        A4EW(4) = -0.0067491
        SigmaEW(4) = 0.269214874699529
        A1EW(5) = 6.3144
        A2EW(5) = 1.0139
        A3EW(5) = -0.5
        A4EW(5) = -0.0058999
        SigmaEW(5) = 0.289486024533302
        A1EW(6) = 6.4479
        A2EW(6) = 1.035
        A3EW(6) = -0.5
        A4EW(6) = -0.0061842
        SigmaEW(6) = 0.258188733728855
        A1EW(7) = 6.6483
        A2EW(7) = 1.1018
        A3EW(7) = -0.5
        A4EW(7) = -0.0065149
        SigmaEW(7) = 0.312551587000357
        ' Row 8, period 0.7, holds both the largest east-west A1 (7.0267) and the steepest
        ' east-west A4 (-0.0082337); at r = 300 its linear term alone is about -2.47.
        A1EW(8) = 7.0267
        A2EW(8) = 1.344
        A3EW(8) = -0.5
        A4EW(8) = -0.0082337
        SigmaEW(8) = 0.38334195361378
        A1EW(9) = 6.8495
        A2EW(9) = 1.3343
        A3EW(9) = -0.5
        A4EW(9) = -0.007568
        SigmaEW(9) = 0.31444947904727
        A1EW(10) = 6.8047
        A2EW(10) = 1.3996
        A3EW(10) = -0.5
        A4EW(10) = -0.0074485
        SigmaEW(10) = 0.321265489746762
        A1EW(11) = 6.4316
        A2EW(11) = 1.3155
        A3EW(11) = -0.5
        A4EW(11) = -0.0063621
        SigmaEW(11) = 0.411760775621138
        A1EW(12) = 6.2671
        A2EW(12) = 1.2886
        A3EW(12) = -0.5
        A4EW(12) = -0.0058677
        SigmaEW(12) = 0.436808486283132
        A1EW(13) = 6.7093
        A2EW(13) = 1.3152
        A3EW(13) = -0.5
        A4EW(13) = -0.007184
        SigmaEW(13) = 0.46222912067116
        A1EW(14) = 6.4556
        A2EW(14) = 1.3199
        A3EW(14) = -0.5
        A4EW(14) = -0.0066707
        SigmaEW(14) = 0.436264240048556
        A1EW(15) = 6.0035
        A2EW(15) = 1.2168
        A3EW(15) = -0.5
        A4EW(15) = -0.0049816
        SigmaEW(15) = 0.438265861878559
        A1EW(16) = 6.1175
        A2EW(16) = 1.2161
        A3EW(16) = -0.5
        A4EW(16) = -0.0053171
        SigmaEW(16) = 0.484689705303729
        A1EW(17) = 6.0507
        A2EW(17) = 1.2437
        A3EW(17) = -0.5
        A4EW(17) = -0.0051205
        SigmaEW(17) = 0.529456598653266
        A1EW(18) = 5.8555
        A2EW(18) = 1.2571
        A3EW(18) = -0.5
        A4EW(18) = -0.004726
        SigmaEW(18) = 0.511815668971782
        A1EW(19) = 5.6822
        A2EW(19) = 1.3034
        A3EW(19) = -0.5
        A4EW(19) = -0.0045781
        SigmaEW(19) = 0.48832739056967
        A1EW(20) = 5.955
        A2EW(20) = 1.3274
        A3EW(20) = -0.5
        A4EW(20) = -0.0055575
        SigmaEW(20) = 0.451501047207312
        A1EW(21) = 5.7883
        A2EW(21) = 1.3993
        A3EW(21) = -0.5
        A4EW(21) = -0.0055529
        SigmaEW(21) = 0.445569656148768
        A1EW(22) = 5.5616
        A2EW(22) = 1.5887
        A3EW(22) = -0.5
        A4EW(22) = -0.0056396
        SigmaEW(22) = 0.497476958332625
        A1EW(23) = 5.5195
        A2EW(23) = 1.616
        A3EW(23) = -0.5
        A4EW(23) = -0.0057624
        SigmaEW(23) = 0.523510818007989
        A1EW(24) = 5.3381
        A2EW(24) = 1.5757
        A3EW(24) = -0.5
        A4EW(24) = -0.0053877
        SigmaEW(24) = 0.514931288017224
        A1EW(25) = 5.1604
        A2EW(25) = 1.4749
        A3EW(25) = -0.5
        A4EW(25) = -0.0048198
        SigmaEW(25) = 0.512298770439781
        A1EW(26) = 5.337
        A2EW(26) = 1.54
        A3EW(26) = -0.5
        A4EW(26) = -0.0056193
        SigmaEW(26) = 0.53266646642974
        A1EW(27) = 5.4283
        A2EW(27) = 1.601
        A3EW(27) = -0.5
        A4EW(27) = -0.0060665
        SigmaEW(27) = 0.528065731605562
        A1EW(28) = 5.3047
        A2EW(28) = 1.5723
        A3EW(28) = -0.5
        A4EW(28) = -0.0057037
        SigmaEW(28) = 0.511707528202371
        A1EW(29) = 5.0573
        A2EW(29) = 1.4965
        A3EW(29) = -0.5
        A4EW(29) = -0.00488
        SigmaEW(29) = 0.52467384634103
        A1EW(30) = 4.7184
        A2EW(30) = 1.4049
        A3EW(30) = -0.5
        A4EW(30) = -0.0038558
        SigmaEW(30) = 0.53743647028689
        A1EW(31) = 4.5972
        A2EW(31) = 1.4695
        A3EW(31) = -0.5
        A4EW(31) = -0.0038557
        SigmaEW(31) = 0.587897936145048
        A1EW(32) = 4.5438
        A2EW(32) = 1.5031
        A3EW(32) = -0.5
        A4EW(32) = -0.0039348
        SigmaEW(32) = 0.624604236524028
        A1EW(33) = 4.4303
        A2EW(33) = 1.5104
        A3EW(33) = -0.5
        A4EW(33) = -0.0038012
        SigmaEW(33) = 0.633135693030094
        A1EW(34) = 4.3731
        A2EW(34) = 1.5228
        A3EW(34) = -0.5
        A4EW(34) = -0.0038043
        SigmaEW(34) = 0.617419832060777
        A1EW(35) = 4.0981
        A2EW(35) = 1.5027
        A3EW(35) = -0.5
        A4EW(35) = -0.0031274
        SigmaEW(35) = 0.59764136452513
        A1EW(36) = 3.955
        A2EW(36) = 1.5576
        A3EW(36) = -0.5
        A4EW(36) = -0.0030282
        SigmaEW(36) = 0.583019772721492
        A1EW(37) = 3.7992
        A2EW(37) = 1.6018
        A3EW(37) = -0.5
        A4EW(37) = -0.0029422
        SigmaEW(37) = 0.56347834932595
        A1EW(38) = 3.6434
        A2EW(38) = 1.6552
        A3EW(38) = -0.5
        A4EW(38) = -0.0029
        SigmaEW(38) = 0.562654018091376
        A1EW(39) = 3.5164
        A2EW(39) = 1.7014
        A3EW(39) = -0.5
        A4EW(39) = -0.0028845
        SigmaEW(39) = 0.560844032862446
        A1EW(40) = 3.4164
        A2EW(40) = 1.7167
        A3EW(40) = -0.5
        A4EW(40) = -0.0027698
        SigmaEW(40) = 0.565616397536313
        A1EW(41) = 3.2601
        A2EW(41) = 1.7098
        A3EW(41) = -0.5
        A4EW(41) = -0.0024463
        SigmaEW(41) = 0.564832488067035
        A1EW(42) = 3.1226
        A2EW(42) = 1.6755
        A3EW(42) = -0.5
        A4EW(42) = -0.0021434
        SigmaEW(42) = 0.560569864060497
        A1EW(43) = 3.0349
        A2EW(43) = 1.6404
        A3EW(43) = -0.5
        A4EW(43) = -0.0019816
        SigmaEW(43) = 0.55782420118989
        A1EW(44) = 2.9974
        A2EW(44) = 1.6331
        A3EW(44) = -0.5
        A4EW(44) = -0.0019832
        SigmaEW(44) = 0.568213970678388
        A1EW(45) = 2.9353
        A2EW(45) = 1.6219
        A3EW(45) = -0.5
        A4EW(45) = -0.0019118
        SigmaEW(45) = 0.565806676402598
        A1EW(46) = 2.8624
        A2EW(46) = 1.5948
        A3EW(46) = -0.5
        A4EW(46) = -0.0017587
        SigmaEW(46) = 0.561188936639175
        A1EW(47) = 2.7737
        A2EW(47) = 1.5579
        A3EW(47) = -0.5
        A4EW(47) = -0.0015611
        SigmaEW(47) = 0.561237440335415
        A1EW(48) = 2.6568
        A2EW(48) = 1.513
        A3EW(48) = -0.5
        A4EW(48) = -0.0013023
        SigmaEW(48) = 0.563307679865432
        A1EW(49) = 2.6416
        A2EW(49) = 1.5223
        A3EW(49) = -0.5
        A4EW(49) = -0.0014662
        SigmaEW(49) = 0.577502260299169
        A1EW(50) = 2.6352
        A2EW(50) = 1.5263
        A3EW(50) = -0.5
        A4EW(50) = -0.0016408
        SigmaEW(50) = 0.584632818797497
        A1EW(51) = 2.6246
        A2EW(51) = 1.5194
        A3EW(51) = -0.5
        A4EW(51) = -0.0017631
        SigmaEW(51) = 0.588798747174684
        A1EW(52) = 2.5536
        A2EW(52) = 1.5038
        A3EW(52) = -0.5
        A4EW(52) = -0.0016753
        SigmaEW(52) = 0.588304021432196
        A1EW(53) = 2.4099
        A2EW(53) = 1.4851
        A3EW(53) = -0.5
        A4EW(53) = -0.0013573
        SigmaEW(53) = 0.588726201964637
        A1EW(54) = 2.2657
        A2EW(54) = 1.4672
        A3EW(54) = -0.5
        A4EW(54) = -0.001038
        SigmaEW(54) = 0.593076333686387
        A1EW(55) = 2.1372
        A2EW(55) = 1.4635
        A3EW(55) = -0.5
        A4EW(55) = -0.00078278
        SigmaEW(55) = 0.602706315301326
        ' Row 56, period 5.5, has the weakest east-west A4, -0.00076399, worth only about -0.23 at
        ' r = 300, and its A1 of 2.061 is next to the table's lowest, 2.0505 in row 57.
        A1EW(56) = 2.061
        A2EW(56) = 1.4898
        A3EW(56) = -0.5
        A4EW(56) = -0.00076399
        SigmaEW(56) = 0.609502231680121
        A1EW(57) = 2.0505
        A2EW(57) = 1.5243
        A3EW(57) = -0.5
        A4EW(57) = -0.00095042
        SigmaEW(57) = 0.618083742897245
        A1EW(58) = 2.1374
        A2EW(58) = 1.5896
        A3EW(58) = -0.5
        A4EW(58) = -0.0014694
        SigmaEW(58) = 0.64751773408609
        A1EW(59) = 2.2973
        A2EW(59) = 1.6494
        A3EW(59) = -0.5
        A4EW(59) = -0.0021626
        SigmaEW(59) = 0.682777860282518
        A1EW(60) = 2.4752
        A2EW(60) = 1.7076
        A3EW(60) = -0.5
        A4EW(60) = -0.0029268
        SigmaEW(60) = 0.710824716676872
        ' From row 57 to row 61, A1EW rises again from 2.0505 to 2.6207 while A4 steepens, so the
        ' coefficients do not change in one direction across the long-period end.
        A1EW(61) = 2.6207
        A2EW(61) = 1.7533
        A3EW(61) = -0.5
        A4EW(61) = -0.0035475
        ' Last east-west row. A row index above numT would throw IndexOutOfRangeException inside
        ' the shared constructor, which surfaces as a TypeInitializationException on the first use
        ' of Jaimes2005.
        SigmaEW(61) = 0.716260906884348


        ' North-south component, with the same row layout and period indexing as the east-west
        ' table above.
        A1NS(1) = 5.9906
        ' Compared with east-west row 1, this row starts higher (A1 5.9906 against 5.6897) but
        ' grows more slowly with magnitude (A2 0.94544 against 1.1178). At r = 300 the ln
        ' difference is about 0.190 - 0.17236 × mag, so the east-west median overtakes near
        ' magnitude 7.1.
        A2NS(1) = 0.94544
        A3NS(1) = -0.5
        A4NS(1) = -0.0063306
        ' North-south sigmas reach their minimum, about 0.266, in row 4, and rise to about 0.949
        ' in row 61, above every east-west value.
        SigmaNS(1) = 0.35373744287335
        A1NS(2) = 6.0676
        A2NS(2) = 0.88935
        A3NS(2) = -0.5
        A4NS(2) = -0.0060698
        SigmaNS(2) = 0.337379480530118
        A1NS(3) = 6.4317
        A2NS(3) = 0.78966
        A3NS(3) = -0.5
        A4NS(3) = -0.0062255
        SigmaNS(3) = 0.286540103641372
        A1NS(4) = 6.7596
        A2NS(4) = 0.89701
        A3NS(4) = -0.5
        A4NS(4) = -0.0070083
        SigmaNS(4) = 0.266401356086379
        A1NS(5) = 6.3957
        A2NS(5) = 0.82314
        A3NS(5) = -0.5
        A4NS(5) = -0.0056389
        SigmaNS(5) = 0.346842825626911
        A1NS(6) = 6.6485
        A2NS(6) = 0.82001
        A3NS(6) = -0.5
        A4NS(6) = -0.0057879
        SigmaNS(6) = 0.320165095668007
        A1NS(7) = 6.6043
        A2NS(7) = 0.95288
        A3NS(7) = -0.5
        A4NS(7) = -0.0061711
        SigmaNS(7) = 0.338408008164299
        A1NS(8) = 6.7494
        A2NS(8) = 1.0097
        A3NS(8) = -0.5
        A4NS(8) = -0.0064175
        SigmaNS(8) = 0.276813704466235
        A1NS(9) = 6.5827
        A2NS(9) = 1.1226
        A3NS(9) = -0.5
        A4NS(9) = -0.006134
        SigmaNS(9) = 0.307227738027359
        A1NS(10) = 6.4518
        A2NS(10) = 1.1769
        A3NS(10) = -0.5
        A4NS(10) = -0.0057622
        SigmaNS(10) = 0.324208511541582
        A1NS(11) = 6.3496
        A2NS(11) = 1.1041
        A3NS(11) = -0.5
        A4NS(11) = -0.0053487
        SigmaNS(11) = 0.377960929169336
        A1NS(12) = 6.78
        A2NS(12) = 1.1298
        A3NS(12) = -0.5
        A4NS(12) = -0.0068701
        SigmaNS(12) = 0.350383151383579
        A1NS(13) = 6.6154
        A2NS(13) = 1.1297
        A3NS(13) = -0.5
        A4NS(13) = -0.0064747
        SigmaNS(13) = 0.317776406365963
        A1NS(14) = 6.5644
        A2NS(14) = 1.1176
        A3NS(14) = -0.5
        A4NS(14) = -0.0063532
        SigmaNS(14) = 0.374678245643055
        A1NS(15) = 6.7344
        A2NS(15) = 1.1821
        A3NS(15) = -0.5
        A4NS(15) = -0.0070292
        SigmaNS(15) = 0.415308420046714
        A1NS(16) = 6.41
        A2NS(16) = 1.1882
        A3NS(16) = -0.5
        A4NS(16) = -0.0060532
        SigmaNS(16) = 0.430620062030368
        A1NS(17) = 6.557
        A2NS(17) = 1.2095
        A3NS(17) = -0.5
        A4NS(17) = -0.0063863
        SigmaNS(17) = 0.50209191426248
        ' Row 18, period 1.7, holds the largest north-south A1, 6.9788.
        A1NS(18) = 6.9788
        A2NS(18) = 1.3025
        A3NS(18) = -0.5
        A4NS(18) = -0.0078445
        SigmaNS(18) = 0.557251571503937
        A1NS(19) = 6.8718
        A2NS(19) = 1.2859
        A3NS(19) = -0.5
        A4NS(19) = -0.0075032
        SigmaNS(19) = 0.510982226235518
        A1NS(20) = 6.2625
        A2NS(20) = 1.2755
        A3NS(20) = -0.5
        A4NS(20) = -0.0058887
        SigmaNS(20) = 0.487594624813019
        A1NS(21) = 6.0276
        A2NS(21) = 1.3349
        A3NS(21) = -0.5
        A4NS(21) = -0.0055578
        SigmaNS(21) = 0.514919007999791
        A1NS(22) = 6.1825
        A2NS(22) = 1.3334
        A3NS(22) = -0.5
        A4NS(22) = -0.0061043
        SigmaNS(22) = 0.555396070818426
        A1NS(23) = 6.4303
        A2NS(23) = 1.2957
        A3NS(23) = -0.5
        A4NS(23) = -0.0068009
        SigmaNS(23) = 0.602357881397093
        A1NS(24) = 6.5289
        A2NS(24) = 1.2362
        A3NS(24) = -0.5
        A4NS(24) = -0.0069587
        SigmaNS(24) = 0.596348576215163
        A1NS(25) = 6.5897
        A2NS(25) = 1.2015
        A3NS(25) = -0.5
        A4NS(25) = -0.0071171
        SigmaNS(25) = 0.58966969454617
        A1NS(26) = 6.6661
        A2NS(26) = 1.2387
        A3NS(26) = -0.5
        A4NS(26) = -0.0075346
        SigmaNS(26) = 0.59218627632935
        A1NS(27) = 6.6585
        A2NS(27) = 1.3023
        A3NS(27) = -0.5
        A4NS(27) = -0.0077984
        SigmaNS(27) = 0.570099798922121
        A1NS(28) = 6.4006
        A2NS(28) = 1.3277
        A3NS(28) = -0.5
        A4NS(28) = -0.0073428
        SigmaNS(28) = 0.555701619554355
        A1NS(29) = 6.2804
        A2NS(29) = 1.3512
        A3NS(29) = -0.5
        A4NS(29) = -0.007373
        SigmaNS(29) = 0.575286474830547
        A1NS(30) = 6.2548
        A2NS(30) = 1.3573
        A3NS(30) = -0.5
        A4NS(30) = -0.007508
        SigmaNS(30) = 0.588552255280855
        A1NS(31) = 6.0373
        A2NS(31) = 1.3799
        A3NS(31) = -0.5
        A4NS(31) = -0.0070446
        SigmaNS(31) = 0.581016426741175
        A1NS(32) = 5.8685
        A2NS(32) = 1.3728
        A3NS(32) = -0.5
        A4NS(32) = -0.0066784
        SigmaNS(32) = 0.560442016530731
        A1NS(33) = 5.6617
        A2NS(33) = 1.3285
        A3NS(33) = -0.5
        A4NS(33) = -0.0061386
        SigmaNS(33) = 0.539699006522312
        A1NS(34) = 5.4288
        A2NS(34) = 1.2693
        A3NS(34) = -0.5
        A4NS(34) = -0.0054815
        SigmaNS(34) = 0.518722365738495
        A1NS(35) = 5.1674
        A2NS(35) = 1.2433
        A3NS(35) = -0.5
        A4NS(35) = -0.0049106
        SigmaNS(35) = 0.527761619472735
        A1NS(36) = 4.8451
        A2NS(36) = 1.2386
        A3NS(36) = -0.5
        A4NS(36) = -0.0042462
        SigmaNS(36) = 0.548293521265806
        A1NS(37) = 4.7211
        A2NS(37) = 1.2193
        A3NS(37) = -0.5
        A4NS(37) = -0.0040985
        SigmaNS(37) = 0.566519590540766
        A1NS(38) = 4.5124
        A2NS(38) = 1.2076
        A3NS(38) = -0.5
        A4NS(38) = -0.0036939
        SigmaNS(38) = 0.565044354417783
        A1NS(39) = 4.3532
        A2NS(39) = 1.2082
        A3NS(39) = -0.5
        A4NS(39) = -0.0034487
        SigmaNS(39) = 0.560576563867925
        A1NS(40) = 4.2301
        A2NS(40) = 1.2441
        A3NS(40) = -0.5
        A4NS(40) = -0.0033842
        ' All north-south A4 values lie between -0.0083611 (row 61) and -0.0033842 (this row 40),
        ' so at long periods this component keeps a much steeper linear decay than the east-west
        ' one.
        SigmaNS(40) = 0.563148317787506
        A1NS(41) = 4.2449
        A2NS(41) = 1.335
        A3NS(41) = -0.5
        A4NS(41) = -0.0038576
        SigmaNS(41) = 0.587295714928443
        A1NS(42) = 4.1732
        A2NS(42) = 1.3911
        A3NS(42) = -0.5
        A4NS(42) = -0.0040018
        SigmaNS(42) = 0.598361136245329
        A1NS(43) = 3.9225
        A2NS(43) = 1.4025
        A3NS(43) = -0.5
        A4NS(43) = -0.0035018
        SigmaNS(43) = 0.590127998055686
        A1NS(44) = 3.9724
        A2NS(44) = 1.4608
        A3NS(44) = -0.5
        A4NS(44) = -0.0039666
        SigmaNS(44) = 0.611903148760663
        A1NS(45) = 4.0582
        A2NS(45) = 1.4888
        A3NS(45) = -0.5
        A4NS(45) = -0.0044498
        SigmaNS(45) = 0.631088462561795
        A1NS(46) = 4.0945
        A2NS(46) = 1.466
        A3NS(46) = -0.5
        A4NS(46) = -0.0046693
        SigmaNS(46) = 0.643820852799723
        A1NS(47) = 4.2161
        A2NS(47) = 1.4602
        A3NS(47) = -0.5
        A4NS(47) = -0.005182
        ' From this row on, SigmaNS climbs steadily from about 0.666 to about 0.949 at row 61.
        SigmaNS(47) = 0.66570257922976
        A1NS(48) = 4.4123
        A2NS(48) = 1.4779
        A3NS(48) = -0.5
        A4NS(48) = -0.0059368
        SigmaNS(48) = 0.695089788146864
        A1NS(49) = 4.6022
        A2NS(49) = 1.4963
        A3NS(49) = -0.5
        A4NS(49) = -0.0066374
        SigmaNS(49) = 0.725587197437076
        A1NS(50) = 4.6807
        A2NS(50) = 1.5211
        A3NS(50) = -0.5
        A4NS(50) = -0.0070286
        SigmaNS(50) = 0.763852864660682
        A1NS(51) = 4.7124
        A2NS(51) = 1.5485
        A3NS(51) = -0.5
        A4NS(51) = -0.0073146
        SigmaNS(51) = 0.802508635388971
        A1NS(52) = 4.7087
        A2NS(52) = 1.5676
        A3NS(52) = -0.5
        A4NS(52) = -0.0074981
        SigmaNS(52) = 0.836436884364238
        A1NS(53) = 4.6616
        A2NS(53) = 1.5733
        A3NS(53) = -0.5
        A4NS(53) = -0.0075197
        SigmaNS(53) = 0.86902181686073
        A1NS(54) = 4.6023
        A2NS(54) = 1.5669
        A3NS(54) = -0.5
        A4NS(54) = -0.0074785
        SigmaNS(54) = 0.894036496234845
        A1NS(55) = 4.5312
        A2NS(55) = 1.554
        A3NS(55) = -0.5
        A4NS(55) = -0.0073828
        SigmaNS(55) = 0.91387596809344
        A1NS(56) = 4.4171
        A2NS(56) = 1.5498
        A3NS(56) = -0.5
        A4NS(56) = -0.0071711
        SigmaNS(56) = 0.916746256679085
        A1NS(57) = 4.3838
        A2NS(57) = 1.5608
        A3NS(57) = -0.5
        A4NS(57) = -0.0072011
        SigmaNS(57) = 0.920678106469963
        A1NS(58) = 4.376
        A2NS(58) = 1.5811
        A3NS(58) = -0.5
        A4NS(58) = -0.0073386
        SigmaNS(58) = 0.92676959647489
        A1NS(59) = 4.3978
        A2NS(59) = 1.6051
        A3NS(59) = -0.5
        A4NS(59) = -0.0075737
        SigmaNS(59) = 0.938733750102229
        A1NS(60) = 4.4778
        A2NS(60) = 1.6211
        A3NS(60) = -0.5
        A4NS(60) = -0.0079331
        SigmaNS(60) = 0.945845512216489
        A1NS(61) = 4.5861
        A2NS(61) = 1.6333
        A3NS(61) = -0.5
        A4NS(61) = -0.0083611
        ' Last north-south row. After it, both tables hold rows 1 through 61, the range every
        ' index passed to getAccelerationIndexedPeriod must fall in.
        SigmaNS(61) = 0.949410116183946

    End Sub
#End Region

    ''' <summary>
    ''' Sets the period list per instance, while the coefficients stay shared. Entries 1..61 must
    ''' remain in the same order as the coefficient rows.
    ''' </summary>
    Public Sub New()
        mvarUserName = ""
        ' Sized with the same numT as the coefficient tables, so an index that is valid for
        ' mvarPeriodo is also valid for every coefficient table.
        ReDim mvarPeriodo(numT)
        ' Index 1 holds the shortest tabulated period, 0.01. From index 2 on, the periods step by
        ' 0.1 (index k holds (k-1)/10), up to 6.0 at index 61.
        mvarPeriodo(1) = 0.01
        ' Values rise strictly from index 1 to 61. Index 0 stays at 0.0 because ReDim without
        ' Preserve allocates a fresh, zero-filled array.
        mvarPeriodo(2) = 0.1
        mvarPeriodo(3) = 0.2
        mvarPeriodo(4) = 0.3
        mvarPeriodo(5) = 0.4
        mvarPeriodo(6) = 0.5
        mvarPeriodo(7) = 0.6
        mvarPeriodo(8) = 0.7
        mvarPeriodo(9) = 0.8
        mvarPeriodo(10) = 0.9
        ' Index 11 holds period 1, so row 11 of each table belongs to it, for example A1EW(11) =
        ' 6.4316 and A1NS(11) = 6.3496.
        mvarPeriodo(11) = 1
        mvarPeriodo(12) = 1.1
        mvarPeriodo(13) = 1.2
        mvarPeriodo(14) = 1.3
        mvarPeriodo(15) = 1.4
        mvarPeriodo(16) = 1.5
        mvarPeriodo(17) = 1.6
        mvarPeriodo(18) = 1.7
        mvarPeriodo(19) = 1.8
        mvarPeriodo(20) = 1.9
        mvarPeriodo(21) = 2
        mvarPeriodo(22) = 2.1
        mvarPeriodo(23) = 2.2
        mvarPeriodo(24) = 2.3
        mvarPeriodo(25) = 2.4
        mvarPeriodo(26) = 2.5
        mvarPeriodo(27) = 2.6
        mvarPeriodo(28) = 2.7
        mvarPeriodo(29) = 2.8
        mvarPeriodo(30) = 2.9
        mvarPeriodo(31) = 3
        mvarPeriodo(32) = 3.1
        mvarPeriodo(33) = 3.2
        mvarPeriodo(34) = 3.3
        mvarPeriodo(35) = 3.4
        mvarPeriodo(36) = 3.5
        mvarPeriodo(37) = 3.6
        mvarPeriodo(38) = 3.7
        mvarPeriodo(39) = 3.8
        mvarPeriodo(40) = 3.9
        mvarPeriodo(41) = 4
        mvarPeriodo(42) = 4.1
        mvarPeriodo(43) = 4.2
        mvarPeriodo(44) = 4.3
        mvarPeriodo(45) = 4.4
        mvarPeriodo(46) = 4.5
        mvarPeriodo(47) = 4.6
        mvarPeriodo(48) = 4.7
        mvarPeriodo(49) = 4.8
        mvarPeriodo(50) = 4.9
        mvarPeriodo(51) = 5
        mvarPeriodo(52) = 5.1
        mvarPeriodo(53) = 5.2
        mvarPeriodo(54) = 5.3
        mvarPeriodo(55) = 5.4
        mvarPeriodo(56) = 5.5
        mvarPeriodo(57) = 5.6
        mvarPeriodo(58) = 5.7
        mvarPeriodo(59) = 5.8
        mvarPeriodo(60) = 5.9
        ' Index 61 equals numT, the last slot the ReDim created. Adding a period means raising
        ' numT and appending a matching row to all ten coefficient tables in the shared
        ' constructor, at the same position.
        mvarPeriodo(61) = 6
    End Sub


#Region "implementacion de ATTENUATION X.0 "

    Public ReadOnly Property TectonicRegion As TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            ' The regime is fixed: it does not depend on the hypocenter or site passed to
            ' getAccelerationIndexedPeriod.
            Return TectonicRegime.Subduction
        End Get
    End Property

    Public ReadOnly Property BriefDescription As String Implements IAttenuationModel.BriefDescription
        Get
            ' The description names subduction earthquakes only, consistent with the fixed
            ' TectonicRegion above.
            Return "Single-station GMPM developed for station CU, Mexico City, using only subduction earthquakes"
        End Get
    End Property

    ''' <summary>
    ''' The reported type is Focal, but getAccelerationIndexedPeriod asks the hypocenter for
    ''' TipoDistancia.Focal itself and does not read this property.
    ''' </summary>
    Public ReadOnly Property DistanceType As TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            Return TipoDistancia.Focal
        End Get
    End Property

    ''' <summary>
    ''' Together with MinimumValidDistance, this gives the distance range the model reports as
    ''' valid. The computation itself does not clamp or reject r outside it.
    ''' </summary>
    Public ReadOnly Property MaximumValidDistance As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            ' For north-south row 1 at 500, the log term is -0.5 × ln 500 ≈ -3.107 and the linear
            ' term is -0.0063306 × 500 ≈ -3.165. At 150 they are about -2.505 and -0.950, so the
            ' linear term overtakes the log term near the top of the range.
            Return 500
        End Get
    End Property

    ''' <summary>
    ''' Upper end of the reported magnitude range. With the offset of 6 used in the formula, 5 to
    ''' 8.4 maps to -1 to 2.4.
    ''' </summary>
    Public ReadOnly Property MaximumValidMagnitude As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            ' At 8.4, mag = 2.4, so north-south row 61 adds 1.6333 × 2.4 ≈ 3.92 to its ln median,
            ' a factor of about 50.
            Return 8.4
        End Get
    End Property

    ''' <summary>
    ''' Lower end of the reported distance range, so the Log(r) term in the formula is normally
    ''' evaluated well above zero.
    ''' </summary>
    Public ReadOnly Property MinimumValidDistance As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            Return 150
        End Get
    End Property

    Public ReadOnly Property MinimumValidMagnitude As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            ' At magnitude 5, mag = -1, so north-south row 1 loses A2 = 0.94544 from its ln
            ' median, dividing the median by about 2.57.
            Return 5
        End Get
    End Property

    ''' <summary>
    ''' Gal means cm/s². The medians come straight out of Exp, with no unit conversion, so they are
    ''' in these units.
    ''' </summary>
    Public ReadOnly Property OriginalUnits As String Implements IAttenuationModel.OriginalUnits
        Get
            Return "gal"
        End Get
    End Property

    Public ReadOnly Property PhysicalDimension As Dimensione Implements IAttenuationModel.PhysicalDimension
        Get
            ' A new Acceleration instance is created on every read of the property.
            Return New Acceleration()
        End Get
    End Property

    ''' <summary>
    ''' Matches the exponentiated medians and the dispersion set in getAccelerationIndexedPeriod.
    ''' </summary>
    Public ReadOnly Property ResidualDistribution As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.Lognormal
        End Get
    End Property

    Public ReadOnly Property ShortName As String Implements IAttenuationModel.ShortName
        Get
            Return "Jaimes 2005, Mexico City"
        End Get
    End Property

    Public Overloads Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal SiteKn As PointType, ByVal hypo As Hypocenter) As VariableAleatoria
        ' The magnitude is centred on 6, so A1 is the ln median at magnitude 6, and A2 scales the
        ' departure from it.
        Dim mag As Double = hypo.Magnitud - 6
        ' Log(r) below needs r > 0. A zero distance gives an infinite log, so the median
        ' degenerates.
        Dim r As Double = hypo.GetDistance(SiteKn, TipoDistancia.Focal)
        ' medNS and medEW first hold ln values and then, after Exp, the component medians. media
        ' holds the combined value that becomes Central.
        Dim medNS, medEW, media As Double
        ' The coefficients predict the natural log of the median, hence the Exp on the next step.
        ' Worked example at I = 1, magnitude 7, r = 300: 5.9906 + 0.94544 - 0.5*ln 300 -
        ' 0.0063306*300 = 6.93604 - 2.8519 - 1.89918 ≈ 2.185, so medNS ≈ 8.89.
        medNS = A1NS(I) + A2NS(I) * mag + A3NS(I) * Log(r) + A4NS(I) * r
        ' Exp makes the median positive for any finite ln value, which the lognormal result needs.
        medNS = Exp(medNS)
        ' Same form with the east-west row. For the same case: 6.8075 - 2.8519 - 1.78845 ≈ 2.167,
        ' so medEW ≈ 8.73.
        medEW = A1EW(I) + A2EW(I) * mag + A3EW(I) * Log(r) + A4EW(I) * r
        ' The east-west median uses the same mag and r but none of the north-south values, so the
        ' two components stay independent until they are combined.
        medEW = Exp(medEW)
        ' The two components are combined as a root mean square, not a geometric mean, so the
        ' larger component weighs more. For the example: sqrt((8.89² + 8.73²) / 2) = sqrt(77.65) ≈
        ' 8.81 gal.
        media = Sqrt((medNS * medNS + medEW * medEW) / 2)

        ' A fresh VariableAleatoria is built on each call, so no result object is shared between
        ' calls or periods.
        Dim prob As New VariableAleatoria(TipoDistribucion.Lognormal)
        ' Central receives the combined value in gal, not its logarithm.
        prob.Central = media
        ' The dispersion is the plain average of the two component sigmas, not their root mean
        ' square. For I = 1 it is (0.35374 + 0.23158) / 2 ≈ 0.2927.
        prob.Dispersion = (SigmaNS(I) + SigmaEW(I)) / 2
        ' Only the combined value and the averaged dispersion leave the method. The
        ' single-component medians are discarded.
        Return prob
    End Function

#End Region

End Class
