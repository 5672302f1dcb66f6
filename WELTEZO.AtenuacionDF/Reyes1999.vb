Imports WELTEZO.RandomFunctions
Imports Crisis2008.Seismicity
Imports Crisis2008.Enumeraciones
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis.Geometry
Imports Crisis2008.NewAttenuation
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.NewAttenuation.DimensionClasses

''' <summary>
''' Single-station attenuation model for subduction-interface events. Given period index, site and
''' hypocentre, it returns a lognormal spectral acceleration in gal.
''' </summary>
Public Class Reyes1999
    Inherits AttenuationClasses.BaseAttenuation
    Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel


#Region "Interface"

    ''' <summary>
    ''' The regime is fixed at Subduction. getAccelerationIndexedPeriod never checks the
    ''' hypocentre's own regime, so a caller is responsible for sending this model only subduction
    ''' sources.
    ''' </summary>
    Public ReadOnly Property TectonicRegion() As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.TectonicRegion
        Get
            Return Enumeraciones.TectonicRegime.Subduction
        End Get
    End Property
    ''' <summary>
    ''' This text is only returned. Nothing in this class reads it or branches on it.
    ''' </summary>
    ReadOnly Property BriefDescription() As String Implements AttenuationInterfaces.IAttenuationModel.BriefDescription
        Get
            Return "Single-station GMPM developed using data only from station CU, Mexico City, subduction events"

        End Get
    End Property

    ''' <summary>
    ''' The same TipoDistancia.Focal is passed to hypo.GetDistance inside
    ''' getAccelerationIndexedPeriod. If one of the two changes without the other, this property no
    ''' longer describes the distance the formula actually uses.
    ''' </summary>
    ReadOnly Property DistanceType() As TipoDistancia Implements AttenuationInterfaces.IAttenuationModel.DistanceType
        Get
            Return Enumeraciones.TipoDistancia.Focal
        End Get
    End Property

    ''' <summary>
    ''' Together with MinimumValidDistance, this gives a valid distance window of 150 to 450.
    ''' </summary>
    ReadOnly Property MaximumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
        Get
            ' For row 1 at distance 450, the distance terms are -0.5*ln(450) - 0.0063159*450 =
            ' -3.0546 - 2.8422 = -5.8968. At 150 they are -2.5053 - 0.9474 = -3.4527. The median
            ' at 450 is therefore about exp(-2.444), or 1/11.5, of the median at 150.
            Return 450
        End Get
    End Property

    ''' <summary>
    ''' Together with MinimumValidMagnitude, this gives a valid magnitude window of 5 to 8.6.
    ''' </summary>
    ReadOnly Property MaximumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
        Get
            ' At the upper limit dM = 2.6. Row 1 then gives a magnitude term of 1.2457*2.6 -
            ' 0.097565*6.76 = 3.2388 - 0.6595 = 2.5793. Row 61, where A3 is positive, gives 4.0217
            ' + 0.1565 = 4.1782.
            Return 8.6
        End Get
    End Property

    ReadOnly Property MinimumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
        Get
            ' No code here clamps the distance to this bound. Smaller focal distances still enter
            ' both the log term and the linear term unchanged.
            Return 150

        End Get
    End Property

    ReadOnly Property MinimumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
        Get
            ' At M 5, dM = -1, so row 1 contributes -1.2457 - 0.097565 = -1.3433 to the log
            ' median, compared with 0 at M 6.
            Return 5
        End Get
    End Property

    ReadOnly Property OriginalUnits() As String Implements AttenuationInterfaces.IAttenuationModel.OriginalUnits
        Get
            ' Central is produced directly in these units by the Exp step, with no conversion
            ' factor applied anywhere in the class.
            Return "gal"

        End Get
    End Property

    ReadOnly Property PhysicalDimension() As DimensionClasses.Dimensione Implements AttenuationInterfaces.IAttenuationModel.PhysicalDimension
        Get
            ' A new Acceleration object is built on every read, so callers never share one
            ' instance through this property.
            Return New DimensionClasses.Acceleration()
        End Get
    End Property

    ReadOnly Property ResidualDistribution() As RandomFunctions.TipoDistribucion Implements AttenuationInterfaces.IAttenuationModel.ResidualDistribution
        Get
            ' This must agree with the LogNormal type used to build the result in
            ' getAccelerationIndexedPeriod. Central holds a median and Dispersion a log-space
            ' sigma only under that distribution.
            Return RandomFunctions.TipoDistribucion.LogNormal
        End Get
    End Property

    ReadOnly Property ShortName() As String Implements AttenuationInterfaces.IAttenuationModel.ShortName
        Get
            ' This display name is only returned and is not used in any calculation here.
            Return "Reyes 1999 Mexico City"
        End Get
    End Property

    ''' <summary>
    ''' The validity limits below are only reported. This method computes a value for any magnitude
    ''' and distance it receives.
    ''' </summary>
    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal SiteKn As Crisis.Geometry.PointType, ByVal hypo As Crisis2008.Seismicity.Hypocenter) As RandomFunctions.VariableAleatoria
        ' xxm first holds the natural-log mean from the regression and is then overwritten with
        ' its exponential. Its meaning changes between the two assignments.
        Dim xxm As Double
        ' The magnitude term is centred on M 6, so A2 and A3 drop out at M = 6. Across the valid
        ' range of 5 to 8.6, dM runs from -1 to 2.6. A3 is negative up to index 58, which flattens
        ' growth at large magnitudes; from index 59 on it is positive.
        Dim DeltaM As Double = hypo.Magnitud - 6.0#
        ' Math.Log needs distR > 0. At distR = 0 the log is -Infinity, and with A4 = -0.5 the
        ' median becomes +Infinity.
        Dim distR As Double = hypo.GetDistance(SiteKn, Enumeraciones.TipoDistancia.Focal)

        xxm = A1(I) + A2(I) * DeltaM + A3(I) * DeltaM * DeltaM + A4(I) * Math.Log(distR) + A5(I) * distR
        ' The regression is in natural logs, so Exp of the mean log gives the median of the
        ' lognormal. That median is what goes into Central.
        xxm = Math.Exp(xxm)

        ' A fresh VariableAleatoria is created on each call. Changing a returned result therefore
        ' cannot affect results from other calls or other instances.
        Dim Y As New VariableAleatoria(RandomFunctions.TipoDistribucion.LogNormal)
        ' Central receives the median, not the mean of the lognormal. The mean would be larger by
        ' exp(Sigma²/2).
        Y.Central = xxm
        ' Sigma(I) is passed on unchanged as the dispersion for the same period index.
        Y.Dispersion = Sigma(I)
        ' The method has no other exits and no error handling. An exception from GetDistance or
        ' from the array indexing propagates to the caller.
        Return Y

    End Function

#End Region

    ''' <summary>
    ''' numT must stay declared above the arrays. Shared field initializers run in declaration
    ''' order, so the arrays below are sized with 61. If they came first, they would be sized with
    ''' 0, and the assignments in Shared Sub New would throw IndexOutOfRangeException.
    ''' </summary>
    Private Shared numT As Integer = 61
    ''' <summary>
    ''' In Visual Basic, A1(numT) declares an upper bound, not a length. Each array therefore has 62
    ''' slots, 0 to 61, and slot 0 is left unused by Shared Sub New.
    ''' </summary>
    Private Shared A1(numT) As Double
    ''' <summary>
    ''' A2 scales dM linearly. In every row it lies between about 1.07 and 1.56, so larger
    ''' magnitudes raise the median at every period.
    ''' </summary>
    Private Shared A2(numT) As Double
    ''' <summary>
    ''' A3 multiplies dM squared. Because of that, its effect is the same for dM = -1 and dM = +1.
    ''' </summary>
    Private Shared A3(numT) As Double
    ''' <summary>
    ''' A4 multiplies ln(distance). Every row sets it to -0.5, so the geometric spreading is
    ''' distance to the power -0.5 at all periods.
    ''' </summary>
    Private Shared A4(numT) As Double
    ''' <summary>
    ''' A5 multiplies distance directly and is negative in every row. Together with A4, this makes
    ''' the median fall steadily as distance grows, for any positive distance.
    ''' </summary>
    Private Shared A5(numT) As Double
    ''' <summary>
    ''' Sigma is a natural-log standard deviation. Across rows it ranges from 0.38868 in row 4 to
    ''' 0.71082 in row 61.
    ''' </summary>
    Private Shared Sigma(numT) As Double
    ''' <summary>
    ''' This runs once for the type before first use. All instances therefore share one coefficient
    ''' table, and nothing writes to it afterwards.
    ''' </summary>
    Shared Sub New()

        ' Row 1 belongs to the zero-period slot that the instance constructor sets up. Each row k
        ' is read only when the caller passes I = k.
        A1(1) = 5.8929
        A2(1) = 1.2457
        A3(1) = -0.097565
        ' The constant -0.5 is repeated in every row instead of being factored out. Changing the
        ' spreading for one period means editing only that row's A4.
        A4(1) = -0.5
        A5(1) = -0.0063159
        ' Each Sigma value goes straight into Dispersion. A row's sigma must be edited together
        ' with its other four coefficients, or the period's median and scatter will no longer come
        ' from the same fit.
        Sigma(1) = 0.41983

        A1(2) = 6.0831
        A2(2) = 1.1954
        A3(2) = -0.096675
        A4(2) = -0.5
        A5(2) = -0.0064251
        Sigma(2) = 0.43341

        A1(3) = 6.7942
        A2(3) = 1.0675
        A3(3) = -0.098575
        A4(3) = -0.5
        A5(3) = -0.0073182
        Sigma(3) = 0.43005

        A1(4) = 6.9623
        A2(4) = 1.1303
        A3(4) = -0.10357
        A4(4) = -0.5
        A5(4) = -0.007679
        Sigma(4) = 0.38868

        A1(5) = 6.7632
        A2(5) = 1.2513
        A3(5) = -0.096815
        A4(5) = -0.5
        A5(5) = -0.0072744
        Sigma(5) = 0.44214

        A1(6) = 6.9039
        A2(6) = 1.2236
        A3(6) = -0.08753
        A4(6) = -0.5
        A5(6) = -0.0075283
        Sigma(6) = 0.4171

        A1(7) = 6.5941
        A2(7) = 1.2748
        A3(7) = -0.067675
        A4(7) = -0.5
        A5(7) = -0.0069269
        Sigma(7) = 0.43516

        A1(8) = 6.7755
        A2(8) = 1.3445
        A3(8) = -0.046617
        A4(8) = -0.5
        A5(8) = -0.0076026
        Sigma(8) = 0.45236

        A1(9) = 6.5941
        A2(9) = 1.3676
        A3(9) = -0.036615
        A4(9) = -0.5
        A5(9) = -0.0070455
        Sigma(9) = 0.4477

        A1(10) = 6.4534
        A2(10) = 1.347
        A3(10) = -0.024399
        A4(10) = -0.5
        A5(10) = -0.0064847
        Sigma(10) = 0.42867

        A1(11) = 6.5638
        A2(11) = 1.3387
        A3(11) = -0.054287
        A4(11) = -0.5
        A5(11) = -0.0066525
        Sigma(11) = 0.42775

        A1(12) = 6.6701
        A2(12) = 1.3186
        A3(12) = -0.056958
        A4(12) = -0.5
        A5(12) = -0.0070312
        Sigma(12) = 0.43626

        A1(13) = 6.6903
        A2(13) = 1.3167
        A3(13) = -0.052248
        A4(13) = -0.5
        A5(13) = -0.0072281
        Sigma(13) = 0.44576

        A1(14) = 6.6186
        A2(14) = 1.3183
        A3(14) = -0.044059
        A4(14) = -0.5
        A5(14) = -0.0072342
        Sigma(14) = 0.45722

        A1(15) = 6.4825
        A2(15) = 1.3203
        A3(15) = -0.063472
        A4(15) = -0.5
        A5(15) = -0.0066243
        Sigma(15) = 0.45886

        A1(16) = 6.3741
        A2(16) = 1.3742
        A3(16) = -0.088962
        A4(16) = -0.5
        A5(16) = -0.006162
        Sigma(16) = 0.47824

        A1(17) = 6.4614
        A2(17) = 1.4268
        A3(17) = -0.10542
        A4(17) = -0.5
        A5(17) = -0.0063178
        Sigma(17) = 0.48386

        A1(18) = 6.3949
        A2(18) = 1.4291
        A3(18) = -0.10135
        A4(18) = -0.5
        A5(18) = -0.006038
        Sigma(18) = 0.50109

        A1(19) = 6.0912
        A2(19) = 1.4088
        A3(19) = -0.09393
        A4(19) = -0.5
        A5(19) = -0.0051643
        Sigma(19) = 0.52712

        A1(20) = 5.9378
        A2(20) = 1.3967
        A3(20) = -0.078537
        A4(20) = -0.5
        A5(20) = -0.0049403
        Sigma(20) = 0.52748

        A1(21) = 5.8698
        A2(21) = 1.3854
        A3(21) = -0.052665
        A4(21) = -0.5
        A5(21) = -0.0050502
        Sigma(21) = 0.53709

        A1(22) = 5.8057
        A2(22) = 1.3938
        A3(22) = -0.036565
        A4(22) = -0.5
        A5(22) = -0.0052242
        Sigma(22) = 0.5694

        A1(23) = 5.8367
        A2(23) = 1.4032
        A3(23) = -0.043919
        A4(23) = -0.5
        A5(23) = -0.0054654
        Sigma(23) = 0.59354

        A1(24) = 5.8408
        A2(24) = 1.4162
        A3(24) = -0.05743
        A4(24) = -0.5
        A5(24) = -0.0056055
        Sigma(24) = 0.59214

        A1(25) = 5.838
        A2(25) = 1.4032
        A3(25) = -0.07922
        A4(25) = -0.5
        A5(25) = -0.0055923
        Sigma(25) = 0.58237

        A1(26) = 5.8323
        A2(26) = 1.3937
        A3(26) = -0.081209
        A4(26) = -0.5
        A5(26) = -0.0057033
        Sigma(26) = 0.584

        A1(27) = 5.858
        A2(27) = 1.3951
        A3(27) = -0.069167
        A4(27) = -0.5
        A5(27) = -0.006014
        Sigma(27) = 0.58756

        A1(28) = 5.754
        A2(28) = 1.3905
        A3(28) = -0.068868
        A4(28) = -0.5
        A5(28) = -0.0058906
        Sigma(28) = 0.57904

        A1(29) = 5.6616
        A2(29) = 1.3937
        A3(29) = -0.0717
        A4(29) = -0.5
        A5(29) = -0.0058293
        Sigma(29) = 0.57934

        A1(30) = 5.5518
        A2(30) = 1.4126
        A3(30) = -0.070238
        A4(30) = -0.5
        A5(30) = -0.0057893
        Sigma(30) = 0.58407

        A1(31) = 5.4214
        A2(31) = 1.4344
        A3(31) = -0.060804
        A4(31) = -0.5
        A5(31) = -0.0056781
        Sigma(31) = 0.59134

        A1(32) = 5.323
        A2(32) = 1.4555
        A3(32) = -0.06183
        A4(32) = -0.5
        A5(32) = -0.0055955
        Sigma(32) = 0.59488

        A1(33) = 5.1785
        A2(33) = 1.4662
        A3(33) = -0.063678
        A4(33) = -0.5
        A5(33) = -0.0053726
        Sigma(33) = 0.59129

        A1(34) = 5.0476
        A2(34) = 1.4684
        A3(34) = -0.064384
        A4(34) = -0.5
        A5(34) = -0.0051867
        Sigma(34) = 0.58594

        A1(35) = 4.8327
        A2(35) = 1.4731
        A3(35) = -0.067839
        A4(35) = -0.5
        A5(35) = -0.0047671
        Sigma(35) = 0.57814

        A1(36) = 4.6026
        A2(36) = 1.4899
        A3(36) = -0.063651
        A4(36) = -0.5
        A5(36) = -0.00438
        Sigma(36) = 0.57545

        A1(37) = 4.4198
        A2(37) = 1.5125
        A3(37) = -0.067823
        A4(37) = -0.5
        A5(37) = -0.0041198
        Sigma(37) = 0.56937

        A1(38) = 4.2003
        A2(38) = 1.5357
        A3(38) = -0.067159
        A4(38) = -0.5
        A5(38) = -0.0037737
        Sigma(38) = 0.5649

        A1(39) = 3.9923
        A2(39) = 1.5517
        A3(39) = -0.063803
        A4(39) = -0.5
        A5(39) = -0.0034384
        Sigma(39) = 0.56863

        A1(40) = 3.8123
        A2(40) = 1.5584
        A3(40) = -0.060469
        A4(40) = -0.5
        A5(40) = -0.0031428
        Sigma(40) = 0.5817

        A1(41) = 3.6367
        A2(41) = 1.5601
        A3(41) = -0.059513
        A4(41) = -0.5
        A5(41) = -0.0028284
        Sigma(41) = 0.59661

        A1(42) = 3.4877
        A2(42) = 1.5489
        A3(42) = -0.0618
        A4(42) = -0.5
        A5(42) = -0.0025353
        Sigma(42) = 0.60756

        A1(43) = 3.3429
        A2(43) = 1.5375
        A3(43) = -0.064376
        A4(43) = -0.5
        A5(43) = -0.0022488
        Sigma(43) = 0.61156

        A1(44) = 3.2848
        A2(44) = 1.5117
        A3(44) = -0.056146
        A4(44) = -0.5
        A5(44) = -0.0021874
        Sigma(44) = 0.6209

        A1(45) = 3.1955
        A2(45) = 1.4952
        A3(45) = -0.052067
        A4(45) = -0.5
        A5(45) = -0.0020331
        Sigma(45) = 0.62776

        A1(46) = 3.098
        A2(46) = 1.4864
        A3(46) = -0.056981
        A4(46) = -0.5
        A5(46) = -0.0018669
        Sigma(46) = 0.63315

        A1(47) = 3.0614
        A2(47) = 1.4894
        A3(47) = -0.060385
        A4(47) = -0.5
        A5(47) = -0.0019619
        Sigma(47) = 0.63549

        A1(48) = 3.0962
        A2(48) = 1.5011
        A3(48) = -0.060492
        A4(48) = -0.5
        A5(48) = -0.002318
        Sigma(48) = 0.63683

        A1(49) = 3.1583
        A2(49) = 1.5143
        A3(49) = -0.053602
        A4(49) = -0.5
        A5(49) = -0.0027644
        Sigma(49) = 0.64459

        A1(50) = 3.2384
        A2(50) = 1.5218
        A3(50) = -0.045473
        A4(50) = -0.5
        A5(50) = -0.0032466
        Sigma(50) = 0.65558

        A1(51) = 3.2887
        A2(51) = 1.5282
        A3(51) = -0.039529
        A4(51) = -0.5
        A5(51) = -0.0036365
        Sigma(51) = 0.66443

        A1(52) = 3.2792
        A2(52) = 1.5237
        A3(52) = -0.033937
        A4(52) = -0.5
        A5(52) = -0.0037911
        Sigma(52) = 0.67003

        A1(53) = 3.213
        A2(53) = 1.5208
        A3(53) = -0.031204
        A4(53) = -0.5
        A5(53) = -0.0037494
        Sigma(53) = 0.67315

        A1(54) = 3.1213
        A2(54) = 1.5266
        A3(54) = -0.031975
        A4(54) = -0.5
        A5(54) = -0.0036416
        Sigma(54) = 0.67495

        A1(55) = 3.0212
        A2(55) = 1.5268
        A3(55) = -0.030535
        A4(55) = -0.5
        A5(55) = -0.0034974
        Sigma(55) = 0.67766

        A1(56) = 2.9345
        A2(56) = 1.523
        A3(56) = -0.0244
        A4(56) = -0.5
        A5(56) = -0.0034045
        Sigma(56) = 0.68002

        A1(57) = 2.8914
        A2(57) = 1.5329
        A3(57) = -0.016755
        A4(57) = -0.5
        A5(57) = -0.0034847
        Sigma(57) = 0.68336

        A1(58) = 2.9014
        A2(58) = 1.5408
        A3(58) = -0.0089836
        A4(58) = -0.5
        A5(58) = -0.0037082
        Sigma(58) = 0.68717

        A1(59) = 2.9438
        A2(59) = 1.5417
        ' This is the first row with a positive A3. From here on, dM² adds to the log median,
        ' where in earlier rows it reduced it.
        A3(59) = 0.0025285
        A4(59) = -0.5
        A5(59) = -0.0040257
        Sigma(59) = 0.69477

        A1(60) = 3.0208
        A2(60) = 1.5413
        A3(60) = 0.014078
        A4(60) = -0.5
        A5(60) = -0.0044376
        Sigma(60) = 0.70459

        ' Row 61 is the last slot the arrays can hold with numT = 61. A further row would need
        ' numT raised first.
        A1(61) = 3.0975
        A2(61) = 1.5468
        A3(61) = 0.023148
        A4(61) = -0.5
        A5(61) = -0.0048409
        Sigma(61) = 0.71082

    End Sub

    ''' <summary>
    ''' The shared coefficient table is filled by the type initializer before this constructor body
    ''' runs. Instances therefore only need to set up their own period list.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mvarUserName = ""
        ' Period slots match coefficient rows by index: slot k holds 0.1*(k-1) s, from 0 at k = 1
        ' to 6.0 at k = 61. Adding or removing a period means changing numT, this table and every
        ' coefficient row together.
        ReDim mvarPeriodo(numT)
        ' A period of 0 is the zero-period entry, and it uses coefficient row 1.
        mvarPeriodo(1) = 0
        ' Each later slot adds 0.1 s. Slot 11 is 1.0 s, which means I = 11 reads coefficient row
        ' 11.
        mvarPeriodo(2) = 0.1
        mvarPeriodo(3) = 0.2
        mvarPeriodo(4) = 0.3
        mvarPeriodo(5) = 0.4
        mvarPeriodo(6) = 0.5
        mvarPeriodo(7) = 0.6
        mvarPeriodo(8) = 0.7
        mvarPeriodo(9) = 0.8
        mvarPeriodo(10) = 0.9
        mvarPeriodo(11) = 1.0
        mvarPeriodo(12) = 1.1
        mvarPeriodo(13) = 1.2
        mvarPeriodo(14) = 1.3
        mvarPeriodo(15) = 1.4
        mvarPeriodo(16) = 1.5
        mvarPeriodo(17) = 1.6
        mvarPeriodo(18) = 1.7
        mvarPeriodo(19) = 1.8
        mvarPeriodo(20) = 1.9
        mvarPeriodo(21) = 2.0
        mvarPeriodo(22) = 2.1
        mvarPeriodo(23) = 2.2
        mvarPeriodo(24) = 2.3
        mvarPeriodo(25) = 2.4
        mvarPeriodo(26) = 2.5
        mvarPeriodo(27) = 2.6
        mvarPeriodo(28) = 2.7
        mvarPeriodo(29) = 2.8
        mvarPeriodo(30) = 2.9
        mvarPeriodo(31) = 3.0
        mvarPeriodo(32) = 3.1
        mvarPeriodo(33) = 3.2
        mvarPeriodo(34) = 3.3
        mvarPeriodo(35) = 3.4
        mvarPeriodo(36) = 3.5
        mvarPeriodo(37) = 3.6
        mvarPeriodo(38) = 3.7
        mvarPeriodo(39) = 3.8
        mvarPeriodo(40) = 3.9
        mvarPeriodo(41) = 4.0
        mvarPeriodo(42) = 4.1
        mvarPeriodo(43) = 4.2
        mvarPeriodo(44) = 4.3
        mvarPeriodo(45) = 4.4
        mvarPeriodo(46) = 4.5
        mvarPeriodo(47) = 4.6
        mvarPeriodo(48) = 4.7
        mvarPeriodo(49) = 4.8
        mvarPeriodo(50) = 4.9
        mvarPeriodo(51) = 5.0
        mvarPeriodo(52) = 5.1
        mvarPeriodo(53) = 5.2
        mvarPeriodo(54) = 5.3
        mvarPeriodo(55) = 5.4
        mvarPeriodo(56) = 5.5
        mvarPeriodo(57) = 5.6
        mvarPeriodo(58) = 5.7
        mvarPeriodo(59) = 5.8
        mvarPeriodo(60) = 5.9
        ' Slot 61 is the last period and matches coefficient row 61, so the period list and the
        ' coefficient table both end at index numT.
        mvarPeriodo(61) = 6.0

    End Sub
End Class
