' Computes a lognormal distribution of spectral acceleration at a site for one rupture and one
' period index. The instance constructor registers two enumerated parameters, a site class and a
' fault mechanism, and fills a table of 31 periods. The shared constructor fills twelve
' coefficient tables that use the same 1 to 31 index, one set for smaller magnitudes and one for
' larger. getAccelerationIndexedPeriod reads both parameters and the rupture distance, picks a
' coefficient set by magnitude, and builds ln of the median. It adds a site term when the first
' site class is chosen, then returns the median with a dispersion that depends on magnitude and
' period.
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.Seismicity
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.Parametros.Parameters
Imports Crisis.Geometry
Imports WELTEZO.RandomFunctions

Public Class Idriss2008
    Inherits BaseAttenuation
    Implements IAttenuationModel


    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As PointType, ByVal hypocenter As Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria
        Dim M As Double = hypocenter.Magnitud
        Dim mecanismoFalla As String
        Dim IVS70 As Integer
        Dim Tn As Double
        Dim rrup As Double
        Dim fN As Double
        Dim mu As Double
        Dim sigma As Double
        Dim sigmalnY As WELTEZO.RandomFunctions.VariableAleatoria
        Dim lnY As Double = 0.0
        Dim LnSA_Sa_rock As Double = 0.0

        ' The lookup strings must match the names used in the constructor, "Fault mechanism" and
        ' "Vs30"; renaming either one on only one side breaks this lookup.
        mecanismoFalla = Parameter("Fault mechanism").Value.ToString
        IVS70 = CType(Parameter("Vs30").Value, Integer)

        ' Rupture distance, which agrees with the Rrup reported by DistanceType.
        rrup = hypocenter.GetDistance(Site, TipoDistancia.Rrup)
        ' Only a mechanism whose text is "1" turns on the phi term; key 1 is labelled Reverse-slip
        ' in the constructor, and every other value gives fN = 0.
        Select Case mecanismoFalla
            Case ("1")
                fN = 1.0
            Case Else
                fN = 0.0
        End Select

        ' Magnitudes up to and including 6.75 use the Mp coefficients, and larger ones use Mg, so
        ' M = 6.75 itself falls in the first set.
        If M <= 6.75 Then
            ' Adding 10 to rrup keeps the logarithm finite at zero distance, which
            ' MinimumValidDistance allows. For example, with I = 21 (T = 1.0 s), M = 6.5, rrup =
            ' 10 and fN = 0, this gives -1.229 + 2.99975 - 1.19575*ln(20) + 0.0188 ≈ -1.7926.
            lnY = a1Mp(I) + a2Mp(I) * M - (b1Mp(I) + b2Mp(I) * M) * Math.Log(rrup + 10.0) + gMp(I) * rrup + phiMp(I) * fN
        Else
            lnY = a1Mg(I) + a2Mg(I) * M - (b1Mg(I) + b2Mg(I) * M) * Math.Log(rrup + 10.0) + gMg(I) * rrup + phiMg(I) * fN
        End If

        ' Periods below 0.05 s, which are indices 1 to 4 here, are raised to 0.05 s only for the
        ' site factor; the sigma formula still uses the raw period.
        If mvarPeriodo(I) < 0.05 Then
            Tn = 0.05
        Else
            Tn = mvarPeriodo(I)
        End If
        ' Site class 0 is labelled Vs30>900 m/sec and receives a period-dependent ratio; class 1
        ' leaves lnY unchanged.
        If IVS70 = 0 Then
            ' For Tn = 1.0 the ratio is 12.27/17.08 ≈ 0.718, so ln ≈ -0.331. For Tn = 0.05 it is
            ' about 1.5507/1.8002, giving ln ≈ -0.149, so the reduction grows with period over
            ' this range.
            LnSA_Sa_rock = Math.Log((1.0 + 11 * Tn + 0.27 * Tn ^ 2.0) / (1.0 + 16 * Tn + 0.08 * Tn ^ 2.0))
        Else
            LnSA_Sa_rock = 0.0
        End If
        lnY = lnY + LnSA_Sa_rock
        ' Median in g, the unit given by OriginalUnits. Continuing the example, exp(-1.7926) ≈
        ' 0.166 g on class 1, or exp(-2.1233) ≈ 0.120 g on class 0.
        mu = Math.Exp(lnY)

        ' Sigma falls with magnitude until M reaches 7.5, then stays constant. At T = 1.0 s, M = 7
        ' gives 1.28 + 0 - 0.56 = 0.72, and M = 8 gives 1.28 - 0.60 = 0.68.
        sigma = 1.28 + 0.05 * Math.Log(mvarPeriodo(I)) - 0.08 * Math.Min(M, 7.5)
        ' The distribution type here matches ResidualDistribution, so callers can treat Central as
        ' a median and Dispersion as the standard deviation of ln.
        sigmalnY = New WELTEZO.RandomFunctions.VariableAleatoria(TipoDistribucion.LogNormal)
        sigmalnY.Central = mu
        sigmalnY.Dispersion = sigma
        Return sigmalnY

    End Function


    ''' <summary>
    ''' Sets up the per-instance state that getAccelerationIndexedPeriod reads: two enumerated
    ''' parameters stored in mvarParameters under their names, and the period table.
    ''' </summary>
    Public Sub New()
        Dim par1 As ParEnumerated
        Dim list As Hashtable

        'list for discrete parameter Vs30
        list = New Hashtable
        list.Clear()
        list.Add(0, "Vs30>900 m/sec")
        list.Add(1, "450 m/sec <= Vs30 <= 900 m/sec")
        ' Keys 0 and 1 are the values that getAccelerationIndexedPeriod converts to an Integer and
        ' tests against 0.
        par1 = New ParEnumerated("Vs30", list, 0, "")
        Me.mvarParameters.Add(par1.Name, par1)

        'list for fault mechanism
        list = New Hashtable
        list.Clear()
        list.Add(0, "Strike-slip/Normal-slip")
        list.Add(1, "Reverse-slip")
        ' Keys 0 and 1 become the mechanism value whose text is compared with "1" when fN is set.
        Dim par2 As New ParEnumerated("Fault mechanism", list, 0, "")
        Me.mvarParameters.Add(par2.Name, par2)

        'Spectral configuration
        'Periodos
        ReDim mvarPeriodo(31)
        ' mvarPeriodo is re-dimensioned to upper bound 31, and the entries are filled from index 1
        ' upward in increasing order from 0.01 s to 10 s. Entry k is the period for row k of every
        ' coefficient array, so inserting or removing a period means shifting all twelve tables
        ' the same way.
        mvarPeriodo(1) = 0.01
        mvarPeriodo(2) = 0.02
        mvarPeriodo(3) = 0.03
        mvarPeriodo(4) = 0.04
        mvarPeriodo(5) = 0.05
        mvarPeriodo(6) = 0.06
        mvarPeriodo(7) = 0.08
        mvarPeriodo(8) = 0.1
        mvarPeriodo(9) = 0.15
        mvarPeriodo(10) = 0.2
        mvarPeriodo(11) = 0.25
        mvarPeriodo(12) = 0.3
        mvarPeriodo(13) = 0.35
        mvarPeriodo(14) = 0.4
        mvarPeriodo(15) = 0.45
        mvarPeriodo(16) = 0.5
        mvarPeriodo(17) = 0.6
        mvarPeriodo(18) = 0.7
        mvarPeriodo(19) = 0.8
        mvarPeriodo(20) = 0.9
        mvarPeriodo(21) = 1.0
        mvarPeriodo(22) = 1.5
        mvarPeriodo(23) = 2.0
        mvarPeriodo(24) = 3.0
        mvarPeriodo(25) = 4.0
        mvarPeriodo(26) = 5.0
        mvarPeriodo(27) = 6.0
        mvarPeriodo(28) = 7.0
        mvarPeriodo(29) = 8.0
        mvarPeriodo(30) = 9.0
        mvarPeriodo(31) = 10.0

    End Sub


    ''' <summary>
    ''' Coefficient tables for M &lt;= 6.75 (suffix Mp) and M &gt; 6.75 (suffix Mg). They are sized
    ''' to upper bound 31 to match the period table and are shared by all instances.
    ''' </summary>
    Private Shared a1Mp(31) As Double
    Private Shared a2Mp(31) As Double
    Private Shared b1Mp(31) As Double
    Private Shared b2Mp(31) As Double
    Private Shared gMp(31) As Double
    Private Shared phiMp(31) As Double
    Private Shared a1Mg(31) As Double
    Private Shared a2Mg(31) As Double
    Private Shared b1Mg(31) As Double
    Private Shared b2Mg(31) As Double
    Private Shared gMg(31) As Double
    Private Shared phiMg(31) As Double


    ''' <summary>
    ''' The shared constructor runs once before the class is first used, so the tables are full
    ''' before any instance evaluates a prediction. Each assignment's index must match the period at
    ''' the same index in the instance constructor.
    ''' </summary>
    Shared Sub New()
        ' Rows 1 to 4 share a1Mp values only partly, while a2, b1 and b2 repeat the same value
        ' across those four short-period rows.
        a1Mp(1) = 3.7066
        a1Mp(2) = 3.7066
        a1Mp(3) = 3.7566
        a1Mp(4) = 3.8066
        a1Mp(5) = 4.1248
        a1Mp(6) = 4.4681
        a1Mp(7) = 4.4853
        a1Mp(8) = 4.4592
        a1Mp(9) = 3.4793
        a1Mp(10) = 3.2354
        a1Mp(11) = 2.7628
        a1Mp(12) = 2.3813
        a1Mp(13) = 2.0302
        a1Mp(14) = 1.7037
        a1Mp(15) = 1.394
        a1Mp(16) = 1.0893
        a1Mp(17) = 0.5308
        a1Mp(18) = 0.024
        a1Mp(19) = -0.4141
        a1Mp(20) = -0.8184
        a1Mp(21) = -1.229
        a1Mp(22) = -2.9168
        a1Mp(23) = -4.2783
        a1Mp(24) = -6.2431
        a1Mp(25) = -7.6967
        a1Mp(26) = -8.811
        a1Mp(27) = -9.7232
        a1Mp(28) = -10.4706
        a1Mp(29) = -11.0814
        a1Mp(30) = -11.5896
        a1Mp(31) = -12.0149

        a2Mp(1) = -0.1252
        a2Mp(2) = -0.1252
        a2Mp(3) = -0.1252
        a2Mp(4) = -0.1252
        a2Mp(5) = -0.1781
        a2Mp(6) = -0.2228
        a2Mp(7) = -0.1949
        a2Mp(8) = -0.1624
        a2Mp(9) = -0.0188
        a2Mp(10) = 0.0346
        a2Mp(11) = 0.0791
        a2Mp(12) = 0.1187
        a2Mp(13) = 0.1545
        a2Mp(14) = 0.1873
        a2Mp(15) = 0.2177
        a2Mp(16) = 0.2461
        a2Mp(17) = 0.2979
        a2Mp(18) = 0.3443
        a2Mp(19) = 0.3866
        a2Mp(20) = 0.4255
        a2Mp(21) = 0.4615
        a2Mp(22) = 0.6103
        a2Mp(23) = 0.7246
        a2Mp(24) = 0.8935
        a2Mp(25) = 1.0137
        a2Mp(26) = 1.1027
        a2Mp(27) = 1.1696
        a2Mp(28) = 1.2197
        a2Mp(29) = 1.2566
        a2Mp(30) = 1.2826
        a2Mp(31) = 1.2995

        b1Mp(1) = 2.9832
        b1Mp(2) = 2.9832
        b1Mp(3) = 2.9832
        b1Mp(4) = 2.9832
        b1Mp(5) = 3.0156
        b1Mp(6) = 3.0708
        b1Mp(7) = 3.1071
        b1Mp(8) = 3.1212
        b1Mp(9) = 2.8609
        b1Mp(10) = 2.8739
        b1Mp(11) = 2.8203
        b1Mp(12) = 2.8126
        b1Mp(13) = 2.8056
        b1Mp(14) = 2.7992
        b1Mp(15) = 2.7932
        b1Mp(16) = 2.7876
        b1Mp(17) = 2.7772
        b1Mp(18) = 2.7677
        b1Mp(19) = 2.759
        b1Mp(20) = 2.751
        b1Mp(21) = 2.7434
        b1Mp(22) = 2.7112
        b1Mp(23) = 2.6851
        b1Mp(24) = 2.6437
        b1Mp(25) = 2.611
        b1Mp(26) = 2.5839
        b1Mp(27) = 2.5607
        b1Mp(28) = 2.5406
        b1Mp(29) = 2.5228
        b1Mp(30) = 2.507
        b1Mp(31) = 2.4928

        b2Mp(1) = -0.2339
        b2Mp(2) = -0.2339
        b2Mp(3) = -0.2339
        b2Mp(4) = -0.2339
        b2Mp(5) = -0.2445
        b2Mp(6) = -0.2536
        b2Mp(7) = -0.2576
        b2Mp(8) = -0.257
        b2Mp(9) = -0.2267
        b2Mp(10) = -0.2282
        b2Mp(11) = -0.2292
        b2Mp(12) = -0.2301
        b2Mp(13) = -0.2309
        b2Mp(14) = -0.2317
        b2Mp(15) = -0.2324
        b2Mp(16) = -0.233
        b2Mp(17) = -0.2342
        b2Mp(18) = -0.2353
        b2Mp(19) = -0.2363
        b2Mp(20) = -0.2373
        b2Mp(21) = -0.2381
        b2Mp(22) = -0.2418
        b2Mp(23) = -0.2447
        b2Mp(24) = -0.2493
        b2Mp(25) = -0.2529
        b2Mp(26) = -0.2558
        b2Mp(27) = -0.2582
        b2Mp(28) = -0.2603
        b2Mp(29) = -0.2621
        b2Mp(30) = -0.2636
        b2Mp(31) = -0.265

        ' These distance coefficients are multiplied by rrup directly, outside the logarithm, and
        ' change sign across the period range.
        gMp(1) = 0.00047
        gMp(2) = 0.00047
        gMp(3) = 0.00047
        gMp(4) = 0.00047
        gMp(5) = 0.0
        gMp(6) = 0.0
        gMp(7) = 0.0
        gMp(8) = 0.0
        gMp(9) = 0.0
        gMp(10) = 0.0
        gMp(11) = -0.00049
        gMp(12) = 0.00052
        gMp(13) = 0.00099
        gMp(14) = 0.00112
        gMp(15) = 0.00114
        gMp(16) = 0.00132
        gMp(17) = 0.00154
        gMp(18) = 0.0017
        gMp(19) = 0.00152
        gMp(20) = 0.00157
        gMp(21) = 0.00188
        gMp(22) = 0.0025
        gMp(23) = 0.00268
        gMp(24) = 0.0005
        gMp(25) = -0.00248
        gMp(26) = -0.00453
        gMp(27) = -0.00566
        gMp(28) = -0.00633
        gMp(29) = -0.00671
        gMp(30) = -0.00689
        gMp(31) = -0.00709

        ' Mechanism term; it is zero from 3 s upward, so fN has no effect at the longer periods.
        phiMp(1) = 0.12
        phiMp(2) = 0.12
        phiMp(3) = 0.12
        phiMp(4) = 0.12
        phiMp(5) = 0.12
        phiMp(6) = 0.12
        phiMp(7) = 0.12
        phiMp(8) = 0.12
        phiMp(9) = 0.12
        phiMp(10) = 0.12
        phiMp(11) = 0.12
        phiMp(12) = 0.12
        phiMp(13) = 0.12
        phiMp(14) = 0.12
        phiMp(15) = 0.12
        phiMp(16) = 0.12
        phiMp(17) = 0.12
        phiMp(18) = 0.12
        phiMp(19) = 0.12
        phiMp(20) = 0.11
        phiMp(21) = 0.1
        phiMp(22) = 0.06
        phiMp(23) = 0.04
        phiMp(24) = 0.0
        phiMp(25) = 0.0
        phiMp(26) = 0.0
        phiMp(27) = 0.0
        phiMp(28) = 0.0
        phiMp(29) = 0.0
        phiMp(30) = 0.0
        phiMp(31) = 0.0

        ' phiMg holds the same values row by row as phiMp, so the magnitude branch does not change
        ' the mechanism term.
        phiMg(1) = 0.12
        phiMg(2) = 0.12
        phiMg(3) = 0.12
        phiMg(4) = 0.12
        phiMg(5) = 0.12
        phiMg(6) = 0.12
        phiMg(7) = 0.12
        phiMg(8) = 0.12
        phiMg(9) = 0.12
        phiMg(10) = 0.12
        phiMg(11) = 0.12
        phiMg(12) = 0.12
        phiMg(13) = 0.12
        phiMg(14) = 0.12
        phiMg(15) = 0.12
        phiMg(16) = 0.12
        phiMg(17) = 0.12
        phiMg(18) = 0.12
        phiMg(19) = 0.12
        phiMg(20) = 0.11
        phiMg(21) = 0.1
        phiMg(22) = 0.06
        phiMg(23) = 0.04
        phiMg(24) = 0.0
        phiMg(25) = 0.0
        phiMg(26) = 0.0
        phiMg(27) = 0.0
        phiMg(28) = 0.0
        phiMg(29) = 0.0
        phiMg(30) = 0.0
        phiMg(31) = 0.0

        ' gMg likewise repeats gMp row by row; of the two sets, only a1, a2, b1 and b2 differ.
        gMg(1) = 0.00047
        gMg(2) = 0.00047
        gMg(3) = 0.00047
        gMg(4) = 0.00047
        gMg(5) = 0.0
        gMg(6) = 0.0
        gMg(7) = 0.0
        gMg(8) = 0.0
        gMg(9) = 0.0
        gMg(10) = 0.0
        gMg(11) = -0.00049
        gMg(12) = 0.00052
        gMg(13) = 0.00099
        gMg(14) = 0.00112
        gMg(15) = 0.00114
        gMg(16) = 0.00132
        gMg(17) = 0.00154
        gMg(18) = 0.0017
        gMg(19) = 0.00152
        gMg(20) = 0.00157
        gMg(21) = 0.00188
        gMg(22) = 0.0025
        gMg(23) = 0.00268
        gMg(24) = 0.0005
        gMg(25) = -0.00248
        gMg(26) = -0.00453
        gMg(27) = -0.00566
        gMg(28) = -0.00633
        gMg(29) = -0.00671
        gMg(30) = -0.00689
        gMg(31) = -0.00709

        ' b2Mg multiplies M inside the distance-scaling term, as b2Mp does in the other branch.
        b2Mg(1) = -0.2339
        b2Mg(2) = -0.2339
        b2Mg(3) = -0.2339
        b2Mg(4) = -0.2339
        b2Mg(5) = -0.2346
        b2Mg(6) = -0.2356
        b2Mg(7) = -0.2386
        b2Mg(8) = -0.2265
        b2Mg(9) = -0.1707
        b2Mg(10) = -0.1738
        b2Mg(11) = -0.1623
        b2Mg(12) = -0.1612
        b2Mg(13) = -0.1602
        b2Mg(14) = -0.1593
        b2Mg(15) = -0.1584
        b2Mg(16) = -0.1577
        b2Mg(17) = -0.1562
        b2Mg(18) = -0.1549
        b2Mg(19) = -0.1537
        b2Mg(20) = -0.1525
        b2Mg(21) = -0.1515
        b2Mg(22) = -0.1471
        b2Mg(23) = -0.1436
        b2Mg(24) = -0.1382
        b2Mg(25) = -0.1341
        b2Mg(26) = -0.1308
        b2Mg(27) = -0.1281
        b2Mg(28) = -0.1258
        b2Mg(29) = -0.1239
        b2Mg(30) = -0.1223
        b2Mg(31) = -0.1209

        b1Mg(1) = 2.9832
        b1Mg(2) = 2.9832
        b1Mg(3) = 2.9832
        b1Mg(4) = 2.9832
        b1Mg(5) = 2.9487
        b1Mg(6) = 2.9494
        b1Mg(7) = 2.9788
        b1Mg(8) = 2.9153
        b1Mg(9) = 2.4829
        b1Mg(10) = 2.5066
        b1Mg(11) = 2.3687
        b1Mg(12) = 2.3475
        b1Mg(13) = 2.3284
        b1Mg(14) = 2.3105
        b1Mg(15) = 2.2937
        b1Mg(16) = 2.2793
        b1Mg(17) = 2.2507
        b1Mg(18) = 2.225
        b1Mg(19) = 2.2014
        b1Mg(20) = 2.1786
        b1Mg(21) = 2.1588
        b1Mg(22) = 2.072
        b1Mg(23) = 2.0027
        b1Mg(24) = 1.8938
        b1Mg(25) = 1.8091
        b1Mg(26) = 1.7401
        b1Mg(27) = 1.6825
        b1Mg(28) = 1.6327
        b1Mg(29) = 1.59
        b1Mg(30) = 1.5532
        b1Mg(31) = 1.5201

        a2Mg(1) = -0.4104
        a2Mg(2) = -0.4104
        a2Mg(3) = -0.4104
        a2Mg(4) = -0.4104
        a2Mg(5) = -0.4329
        a2Mg(6) = -0.4551
        a2Mg(7) = -0.4831
        a2Mg(8) = -0.4359
        a2Mg(9) = -0.2566
        a2Mg(10) = -0.2393
        a2Mg(11) = -0.185
        a2Mg(12) = -0.1614
        a2Mg(13) = -0.1399
        a2Mg(14) = -0.1202
        a2Mg(15) = -0.102
        a2Mg(16) = -0.0849
        a2Mg(17) = -0.0538
        a2Mg(18) = -0.0258
        a2Mg(19) = -0.0003
        a2Mg(20) = 0.0232
        a2Mg(21) = 0.045
        a2Mg(22) = 0.1354
        a2Mg(23) = 0.2054
        a2Mg(24) = 0.3099
        a2Mg(25) = 0.3855
        a2Mg(26) = 0.4427
        a2Mg(27) = 0.4868
        a2Mg(28) = 0.5209
        a2Mg(29) = 0.5471
        a2Mg(30) = 0.5669
        a2Mg(31) = 0.5814

        a1Mg(1) = 5.6315
        a1Mg(2) = 5.6315
        a1Mg(3) = 5.6815
        a1Mg(4) = 5.7315
        a1Mg(5) = 5.8447
        a1Mg(6) = 6.0362
        a1Mg(7) = 6.4307
        a1Mg(8) = 6.3053
        a1Mg(9) = 5.0845
        a1Mg(10) = 5.0842
        a1Mg(11) = 4.5453
        a1Mg(12) = 4.2719
        a1Mg(13) = 4.0174
        a1Mg(14) = 3.7792
        a1Mg(15) = 3.5519
        a1Mg(16) = 3.3235
        a1Mg(17) = 2.9047
        a1Mg(18) = 2.5222
        a1Mg(19) = 2.1972
        a1Mg(20) = 1.8971
        a1Mg(21) = 1.5822
        a1Mg(22) = 0.2888
        a1Mg(23) = -0.7737
        a1Mg(24) = -2.3037
        a1Mg(25) = -3.4564
        a1Mg(26) = -4.3563
        a1Mg(27) = -5.1145
        a1Mg(28) = -5.7538
        a1Mg(29) = -6.2921
        a1Mg(30) = -6.7588
        a1Mg(31) = -7.1679

    End Sub


    Public ReadOnly Property BriefDescription() As String Implements IAttenuationModel.BriefDescription
        Get
            Return "NGA model by Idriss (2008)"
        End Get
    End Property

    ''' <summary>
    ''' Must agree with the TipoDistancia passed to GetDistance in getAccelerationIndexedPeriod.
    ''' </summary>
    Public ReadOnly Property DistanceType() As TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            Return TipoDistancia.Rrup
        End Get
    End Property

    ''' <summary>
    ''' Reported validity limits; the computation itself does not check rrup or M against them.
    ''' </summary>
    Public ReadOnly Property MaximumValidDistance() As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            Return 200.0
        End Get
    End Property

    ''' <summary>
    ''' The upper magnitude limit lies above the 7.5 cap used in sigma, so magnitudes from 7.5 to
    ''' 8.5 share one dispersion for a given period.
    ''' </summary>
    Public ReadOnly Property MaximumValidMagnitude() As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            Return 8.5
        End Get
    End Property

    Public ReadOnly Property MinimumValidDistance() As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            Return 0.0
        End Get
    End Property

    Public ReadOnly Property MinimumValidMagnitude() As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            Return 5.0
        End Get
    End Property

    ''' <summary>
    ''' Unit of the Central value returned, since mu comes straight from exp(lnY).
    ''' </summary>
    Public ReadOnly Property OriginalUnits() As String Implements IAttenuationModel.OriginalUnits
        Get
            Return "g"
        End Get
    End Property

    Public ReadOnly Property PhysicalDimension() As Dimensione Implements IAttenuationModel.PhysicalDimension
        Get
            Return New Acceleration
        End Get
    End Property

    ''' <summary>
    ''' Matches the distribution type used to build the returned variable.
    ''' </summary>
    Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.LogNormal
        End Get
    End Property

    Public ReadOnly Property ShortName() As String Implements IAttenuationModel.ShortName
        Get
            Return "Idriss2008"
        End Get
    End Property

    Public ReadOnly Property TectonicRegion() As TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Active_Shallow_Crustal
        End Get
    End Property

End Class
