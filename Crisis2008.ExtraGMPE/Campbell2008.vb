' Computes a lognormal ground-motion estimate, a median acceleration in g and a log standard
' deviation, for one tabulated period at a given site and hypocenter. A shared constructor fills
' the 22-slot coefficient tables once. The instance constructor registers the user-editable
' parameters and the matching period list. getAccelerationIndexedPeriod reads those parameters
' back by name and sums magnitude, distance, faulting, hanging-wall, basin-depth and site terms in
' log space. It also evaluates the same non-site terms at slot 1 to get a reference rock motion,
' which drives both the nonlinear site amplification and its variance.
Imports Crisis.Geometry
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.NewAttenuation
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.Seismicity
Imports WELTEZO.RandomFunctions
Imports Crisis2008.Parametros
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.NewAttenuation.DimensionClasses
''' <summary>
''' mvarParameters, mvarPeriodo and Parameter are not declared here, so they come from
''' BaseAttenuation.
''' </summary>
Public Class Campbell2008
    Inherits Crisis2008.NewAttenuation.AttenuationClasses.BaseAttenuation
    Implements IAttenuationModel
#Region "parameters of the regression model"
    ''' <summary>
    ''' Each table has slots 0 to 22, but only 1 to 22 are filled, one per entry of mvarPeriodo, so
    ''' c0(I) and mvarPeriodo(I) describe the same period and slot 0 stays zero.
    ''' </summary>
    Private Shared c0(22) As Double
    Private Shared c1(22) As Double
    Private Shared c2(22) As Double
    Private Shared c3(22) As Double
    Private Shared c4(22) As Double
    Private Shared c5(22) As Double
    Private Shared c6(22) As Double
    Private Shared c7(22) As Double
    Private Shared c8(22) As Double
    Private Shared c9(22) As Double
    Private Shared c10(22) As Double
    Private Shared c11(22) As Double
    Private Shared c12(22) As Double
    Private Shared k1(22) As Double
    Private Shared k2(22) As Double
    Private Shared k3(22) As Double
    ''' <summary>
    ''' slny, tlny, sT and rho feed only the standard deviation; slny must stay at or above 0.3 for
    ''' the square root in the nonlinear sigma branch to stay real.
    ''' </summary>
    Private Shared slny(22) As Double
    Private Shared tlny(22) As Double
    Private Shared sC(22) As Double
    Private Shared sT(22) As Double
    Private Shared sArb(22) As Double
    Private Shared rho(22) As Double
    ''' <summary>
    ''' coefC and coefN shape the nonlinear amplification; coefN also scales the linear and 1100
    ''' branches so that all amplification branches give zero where Vs30 equals k1.
    ''' </summary>
    Private Shared coefC As Double = 1.88
    Private Shared coefN As Double = 1.18
#End Region

    ''' <summary>
    ''' Runs once before the type is first used, so every instance shares these tables; slots 1 and
    ''' 2 carry identical values in every table.
    ''' </summary>
    Shared Sub New()
        c0(1) = -1.715
        c0(2) = -1.715
        c0(3) = -1.68
        c0(4) = -1.552
        c0(5) = -1.209
        c0(6) = -0.657
        c0(7) = -0.314
        c0(8) = -0.133
        c0(9) = -0.486
        c0(10) = -0.89
        c0(11) = -1.171
        c0(12) = -1.466
        c0(13) = -2.569
        c0(14) = -4.844
        c0(15) = -6.406
        c0(16) = -8.692
        c0(17) = -9.701
        c0(18) = -10.556
        c0(19) = -11.212
        c0(20) = -11.684
        c0(21) = -12.505
        c0(22) = -13.087

        c1(1) = 0.5
        c1(2) = 0.5
        c1(3) = 0.5
        c1(4) = 0.5
        c1(5) = 0.5
        c1(6) = 0.5
        c1(7) = 0.5
        c1(8) = 0.5
        c1(9) = 0.5
        c1(10) = 0.5
        c1(11) = 0.5
        c1(12) = 0.5
        c1(13) = 0.656
        c1(14) = 0.972
        c1(15) = 1.196
        c1(16) = 1.513
        c1(17) = 1.6
        c1(18) = 1.6
        c1(19) = 1.6
        c1(20) = 1.6
        c1(21) = 1.6
        c1(22) = 1.6

        c2(1) = -0.53
        c2(2) = -0.53
        c2(3) = -0.53
        c2(4) = -0.53
        c2(5) = -0.53
        c2(6) = -0.53
        c2(7) = -0.53
        c2(8) = -0.53
        c2(9) = -0.446
        c2(10) = -0.362
        c2(11) = -0.294
        c2(12) = -0.186
        c2(13) = -0.304
        c2(14) = -0.578
        c2(15) = -0.772
        c2(16) = -1.046
        c2(17) = -0.978
        c2(18) = -0.638
        c2(19) = -0.316
        c2(20) = -0.07
        c2(21) = -0.07
        c2(22) = -0.07

        c3(1) = -0.262
        c3(2) = -0.262
        c3(3) = -0.262
        c3(4) = -0.262
        c3(5) = -0.267
        c3(6) = -0.302
        c3(7) = -0.324
        c3(8) = -0.339
        c3(9) = -0.398
        c3(10) = -0.458
        c3(11) = -0.511
        c3(12) = -0.592
        c3(13) = -0.536
        c3(14) = -0.406
        c3(15) = -0.314
        c3(16) = -0.185
        c3(17) = -0.236
        c3(18) = -0.491
        c3(19) = -0.77
        c3(20) = -0.986
        c3(21) = -0.656
        c3(22) = -0.422

        c4(1) = -2.118
        c4(2) = -2.118
        c4(3) = -2.123
        c4(4) = -2.145
        c4(5) = -2.199
        c4(6) = -2.277
        c4(7) = -2.318
        c4(8) = -2.309
        c4(9) = -2.22
        c4(10) = -2.146
        c4(11) = -2.095
        c4(12) = -2.066
        c4(13) = -2.041
        c4(14) = -2.0
        c4(15) = -2.0
        c4(16) = -2.0
        c4(17) = -2.0
        c4(18) = -2.0
        c4(19) = -2.0
        c4(20) = -2.0
        c4(21) = -2.0
        c4(22) = -2.0

        c5(1) = 0.17
        c5(2) = 0.17
        c5(3) = 0.17
        c5(4) = 0.17
        c5(5) = 0.17
        c5(6) = 0.17
        c5(7) = 0.17
        c5(8) = 0.17
        c5(9) = 0.17
        c5(10) = 0.17
        c5(11) = 0.17
        c5(12) = 0.17
        c5(13) = 0.17
        c5(14) = 0.17
        c5(15) = 0.17
        c5(16) = 0.17
        c5(17) = 0.17
        c5(18) = 0.17
        c5(19) = 0.17
        c5(20) = 0.17
        c5(21) = 0.17
        c5(22) = 0.17

        c6(1) = 5.6
        c6(2) = 5.6
        c6(3) = 5.6
        c6(4) = 5.6
        c6(5) = 5.74
        c6(6) = 7.09
        c6(7) = 8.05
        c6(8) = 8.79
        c6(9) = 7.6
        c6(10) = 6.58
        c6(11) = 6.04
        c6(12) = 5.3
        c6(13) = 4.73
        c6(14) = 4.0
        c6(15) = 4.0
        c6(16) = 4.0
        c6(17) = 4.0
        c6(18) = 4.0
        c6(19) = 4.0
        c6(20) = 4.0
        c6(21) = 4.0
        c6(22) = 4.0

        c7(1) = 0.28
        c7(2) = 0.28
        c7(3) = 0.28
        c7(4) = 0.28
        c7(5) = 0.28
        c7(6) = 0.28
        c7(7) = 0.28
        c7(8) = 0.28
        c7(9) = 0.28
        c7(10) = 0.28
        c7(11) = 0.28
        c7(12) = 0.28
        c7(13) = 0.28
        c7(14) = 0.28
        c7(15) = 0.255
        c7(16) = 0.161
        c7(17) = 0.094
        c7(18) = 0.0
        c7(19) = 0.0
        c7(20) = 0.0
        c7(21) = 0.0
        c7(22) = 0.0

        c8(1) = -0.12
        c8(2) = -0.12
        c8(3) = -0.12
        c8(4) = -0.12
        c8(5) = -0.12
        c8(6) = -0.12
        c8(7) = -0.099
        c8(8) = -0.048
        c8(9) = -0.012
        c8(10) = 0.0
        c8(11) = 0.0
        c8(12) = 0.0
        c8(13) = 0.0
        c8(14) = 0.0
        c8(15) = 0.0
        c8(16) = 0.0
        c8(17) = 0.0
        c8(18) = 0.0
        c8(19) = 0.0
        c8(20) = 0.0
        c8(21) = 0.0
        c8(22) = 0.0

        c9(1) = 0.49
        c9(2) = 0.49
        c9(3) = 0.49
        c9(4) = 0.49
        c9(5) = 0.49
        c9(6) = 0.49
        c9(7) = 0.49
        c9(8) = 0.49
        c9(9) = 0.49
        c9(10) = 0.49
        c9(11) = 0.49
        c9(12) = 0.49
        c9(13) = 0.49
        c9(14) = 0.49
        c9(15) = 0.49
        c9(16) = 0.49
        c9(17) = 0.371
        c9(18) = 0.154
        c9(19) = 0.0
        c9(20) = 0.0
        c9(21) = 0.0
        c9(22) = 0.0

        c10(1) = 1.058
        c10(2) = 1.058
        c10(3) = 1.102
        c10(4) = 1.174
        c10(5) = 1.272
        c10(6) = 1.438
        c10(7) = 1.604
        c10(8) = 1.928
        c10(9) = 2.194
        c10(10) = 2.351
        c10(11) = 2.46
        c10(12) = 2.587
        c10(13) = 2.544
        c10(14) = 2.133
        c10(15) = 1.571
        c10(16) = 0.406
        c10(17) = -0.456
        c10(18) = -0.82
        c10(19) = -0.82
        c10(20) = -0.82
        c10(21) = -0.82
        c10(22) = -0.82

        c11(1) = 0.04
        c11(2) = 0.04
        c11(3) = 0.04
        c11(4) = 0.04
        c11(5) = 0.04
        c11(6) = 0.04
        c11(7) = 0.04
        c11(8) = 0.04
        c11(9) = 0.04
        c11(10) = 0.04
        c11(11) = 0.04
        c11(12) = 0.04
        c11(13) = 0.04
        c11(14) = 0.077
        c11(15) = 0.15
        c11(16) = 0.253
        c11(17) = 0.3
        c11(18) = 0.3
        c11(19) = 0.3
        c11(20) = 0.3
        c11(21) = 0.3
        c11(22) = 0.3

        c12(1) = 0.61
        c12(2) = 0.61
        c12(3) = 0.61
        c12(4) = 0.61
        c12(5) = 0.61
        c12(6) = 0.61
        c12(7) = 0.61
        c12(8) = 0.61
        c12(9) = 0.61
        c12(10) = 0.7
        c12(11) = 0.75
        c12(12) = 0.85
        c12(13) = 0.883
        c12(14) = 1.0
        c12(15) = 1.0
        c12(16) = 1.0
        c12(17) = 1.0
        c12(18) = 1.0
        c12(19) = 1.0
        c12(20) = 1.0
        c12(21) = 1.0
        c12(22) = 1.0

        k1(1) = 865.0
        k1(2) = 865.0
        k1(3) = 865.0
        k1(4) = 908.0
        k1(5) = 1054.0
        k1(6) = 1086.0
        k1(7) = 1032.0
        k1(8) = 878.0
        k1(9) = 748.0
        k1(10) = 654.0
        k1(11) = 587.0
        k1(12) = 503.0
        k1(13) = 457.0
        k1(14) = 410.0
        k1(15) = 400.0
        k1(16) = 400.0
        k1(17) = 400.0
        k1(18) = 400.0
        k1(19) = 400.0
        k1(20) = 400.0
        k1(21) = 400.0
        k1(22) = 400.0

        k2(1) = -1.186
        k2(2) = -1.186
        k2(3) = -1.219
        k2(4) = -1.273
        k2(5) = -1.346
        k2(6) = -1.471
        k2(7) = -1.624
        k2(8) = -1.931
        k2(9) = -2.188
        k2(10) = -2.381
        k2(11) = -2.518
        k2(12) = -2.657
        k2(13) = -2.669
        k2(14) = -2.401
        k2(15) = -1.955
        k2(16) = -1.025
        k2(17) = -0.299
        k2(18) = 0.0
        k2(19) = 0.0
        k2(20) = 0.0
        k2(21) = 0.0
        k2(22) = 0.0

        k3(1) = 1.839
        k3(2) = 1.839
        k3(3) = 1.84
        k3(4) = 1.841
        k3(5) = 1.843
        k3(6) = 1.845
        k3(7) = 1.847
        k3(8) = 1.852
        k3(9) = 1.856
        k3(10) = 1.861
        k3(11) = 1.865
        k3(12) = 1.874
        k3(13) = 1.883
        k3(14) = 1.906
        k3(15) = 1.929
        k3(16) = 1.974
        k3(17) = 2.019
        k3(18) = 2.11
        k3(19) = 2.2
        k3(20) = 2.291
        k3(21) = 2.517
        k3(22) = 2.744

        slny(1) = 0.478
        slny(2) = 0.478
        slny(3) = 0.48
        slny(4) = 0.489
        slny(5) = 0.51
        slny(6) = 0.52
        slny(7) = 0.531
        slny(8) = 0.532
        slny(9) = 0.534
        slny(10) = 0.534
        slny(11) = 0.544
        slny(12) = 0.541
        slny(13) = 0.55
        slny(14) = 0.568
        slny(15) = 0.568
        slny(16) = 0.564
        slny(17) = 0.571
        slny(18) = 0.558
        slny(19) = 0.576
        slny(20) = 0.601
        slny(21) = 0.628
        slny(22) = 0.667

        tlny(1) = 0.219
        tlny(2) = 0.219
        tlny(3) = 0.219
        tlny(4) = 0.235
        tlny(5) = 0.258
        tlny(6) = 0.292
        tlny(7) = 0.286
        tlny(8) = 0.28
        tlny(9) = 0.249
        tlny(10) = 0.24
        tlny(11) = 0.215
        tlny(12) = 0.217
        tlny(13) = 0.214
        tlny(14) = 0.227
        tlny(15) = 0.255
        tlny(16) = 0.296
        tlny(17) = 0.296
        tlny(18) = 0.326
        tlny(19) = 0.297
        tlny(20) = 0.359
        tlny(21) = 0.428
        tlny(22) = 0.485

        sC(1) = 0.166
        sC(2) = 0.166
        sC(3) = 0.166
        sC(4) = 0.165
        sC(5) = 0.162
        sC(6) = 0.158
        sC(7) = 0.17
        sC(8) = 0.18
        sC(9) = 0.186
        sC(10) = 0.191
        sC(11) = 0.198
        sC(12) = 0.206
        sC(13) = 0.208
        sC(14) = 0.221
        sC(15) = 0.225
        sC(16) = 0.222
        sC(17) = 0.226
        sC(18) = 0.229
        sC(19) = 0.237
        sC(20) = 0.237
        sC(21) = 0.271
        sC(22) = 0.29

        sT(1) = 0.526
        sT(2) = 0.526
        sT(3) = 0.528
        sT(4) = 0.543
        sT(5) = 0.572
        sT(6) = 0.596
        sT(7) = 0.603
        sT(8) = 0.601
        sT(9) = 0.589
        sT(10) = 0.585
        sT(11) = 0.585
        sT(12) = 0.583
        sT(13) = 0.59
        sT(14) = 0.612
        sT(15) = 0.623
        sT(16) = 0.637
        sT(17) = 0.643
        sT(18) = 0.646
        sT(19) = 0.648
        sT(20) = 0.7
        sT(21) = 0.76
        sT(22) = 0.825

        sArb(1) = 0.551
        sArb(2) = 0.551
        sArb(3) = 0.553
        sArb(4) = 0.567
        sArb(5) = 0.594
        sArb(6) = 0.617
        sArb(7) = 0.627
        sArb(8) = 0.628
        sArb(9) = 0.618
        sArb(10) = 0.616
        sArb(11) = 0.618
        sArb(12) = 0.618
        sArb(13) = 0.626
        sArb(14) = 0.65
        sArb(15) = 0.662
        sArb(16) = 0.675
        sArb(17) = 0.682
        sArb(18) = 0.686
        sArb(19) = 0.69
        sArb(20) = 0.739
        sArb(21) = 0.807
        sArb(22) = 0.874

        rho(1) = 1.0
        rho(2) = 1.0
        rho(3) = 0.999
        rho(4) = 0.989
        rho(5) = 0.963
        rho(6) = 0.922
        rho(7) = 0.898
        rho(8) = 0.89
        rho(9) = 0.871
        rho(10) = 0.852
        rho(11) = 0.831
        rho(12) = 0.785
        rho(13) = 0.735
        rho(14) = 0.628
        rho(15) = 0.534
        rho(16) = 0.411
        rho(17) = 0.331
        rho(18) = 0.289
        rho(19) = 0.261
        rho(20) = 0.2
        rho(21) = 0.174
        rho(22) = 0.174
    End Sub

    ''' <summary>
    ''' Each parameter is stored under its Name, and getAccelerationIndexedPeriod fetches them with
    ''' these same literal strings, so a rename here must be matched there.
    ''' </summary>
    Public Sub New()

        'Fault mechanism 
        Dim enumVertical As New Hashtable
        enumVertical.Clear()
        ' The calculation compares the text of this parameter's value with "1" and "2" and treats
        ' any other value like key 0.
        enumVertical.Add(0, "Strike-slip")
        enumVertical.Add(1, "Normal-slip")
        enumVertical.Add(2, "Reverse-slip")

        Dim vertical As ParEnumerated
        vertical = New ParEnumerated("Fault mechanism", enumVertical, 0, "")
        Me.mvarParameters.Add(vertical.Name, vertical)

        'variable 1 : hanging wall
        Dim hanging_wall As New ParBoolean("Hanging wall", "Hanging wall", False)
        Me.mvarParameters.Add(hanging_wall.Name, hanging_wall)

        'variable 2 : Ztop depth to the top of the rupture plane
        Dim parZtop As New ParPrimitive("ZTOR", TipoParametro.TDouble, 1.0, 0.0, 15.0, Nothing)
        Me.mvarParameters.Add(parZtop.Name, parZtop)

        'dip
        Dim ParDip As New ParPrimitive("Fault Dip", TipoParametro.TDouble, 0.0, 0.0, 360.0, Nothing)
        Me.mvarParameters.Add(ParDip.Name, ParDip)
        'Vs30
        Dim parVs30 As New ParPrimitive("Vs30", TipoParametro.TDouble, 1100.0, 1.0E-20, 1.0E+20, Nothing)
        Me.mvarParameters.Add(parVs30.Name, parVs30)
        'Z2.5
        Dim parZ25 As New ParPrimitive("Z2.5", TipoParametro.TDouble, 2.0, 0.0, 1.0E+20, Nothing)
        Me.mvarParameters.Add(parZ25.Name, parZ25)



        ' ReDim creates slots 0 to 22; slot 0 is left unset, and slot 1, period 0, is also the
        ' slot the calculation uses for the rock reference terms.
        ReDim Me.mvarPeriodo(22)
        Me.mvarPeriodo(1) = 0.0
        Me.mvarPeriodo(2) = 0.01
        Me.mvarPeriodo(3) = 0.02
        Me.mvarPeriodo(4) = 0.03
        Me.mvarPeriodo(5) = 0.05
        Me.mvarPeriodo(6) = 0.075
        Me.mvarPeriodo(7) = 0.1
        Me.mvarPeriodo(8) = 0.15
        Me.mvarPeriodo(9) = 0.2
        Me.mvarPeriodo(10) = 0.25
        Me.mvarPeriodo(11) = 0.3
        Me.mvarPeriodo(12) = 0.4
        Me.mvarPeriodo(13) = 0.5
        Me.mvarPeriodo(14) = 0.75
        Me.mvarPeriodo(15) = 1.0
        Me.mvarPeriodo(16) = 1.5
        Me.mvarPeriodo(17) = 2.0
        Me.mvarPeriodo(18) = 3.0
        Me.mvarPeriodo(19) = 4.0
        Me.mvarPeriodo(20) = 5.0
        Me.mvarPeriodo(21) = 7.5
        Me.mvarPeriodo(22) = 10.0

    End Sub

    Public ReadOnly Property ShortName As String Implements IAttenuationModel.ShortName
        Get
            Return "Campbell2008"
        End Get
    End Property
    Public ReadOnly Property BriefDescription As String Implements IAttenuationModel.BriefDescription
        Get
            Return ("NGA model by Campbell& Bozorgnia (2008)")
        End Get
    End Property
    ''' <summary>
    ''' These validity limits are only declared here; getAccelerationIndexedPeriod itself does not
    ''' clamp Mag or ra to them.
    ''' </summary>
    Public ReadOnly Property MinimumValidMagnitude As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            Return (4)
        End Get
    End Property
    Public ReadOnly Property MaximumValidMagnitude As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            Return (8.5)
        End Get
    End Property
    Public ReadOnly Property MaximumValidDistance As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            Return (200)
        End Get
    End Property
    Public ReadOnly Property MinimumValidDistance As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            Return (0.0)
        End Get
    End Property
    Public ReadOnly Property TectonicRegion As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Active_Shallow_Crustal
        End Get
    End Property
    ''' <summary>
    ''' Rrup matches the distance ra fetched in the calculation; rjb is fetched separately and used
    ''' only by the hanging-wall factor.
    ''' </summary>
    Public ReadOnly Property DistanceType As TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            Return TipoDistancia.Rrup
        End Get
    End Property
    ''' <summary>
    ''' LogNormal matches the result, whose Dispersion is a standard deviation of the natural log of
    ''' the motion.
    ''' </summary>
    Public ReadOnly Property ResidualDistribution As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.LogNormal
        End Get
    End Property

    Public ReadOnly Property PhysicalDimension As Dimensione Implements IAttenuationModel.PhysicalDimension
        Get
            Return New Acceleration()
        End Get
    End Property
    ''' <summary>
    ''' The median is the exponential of natural-log terms calibrated in g, so the result is in g.
    ''' </summary>
    Public ReadOnly Property OriginalUnits As String Implements IAttenuationModel.OriginalUnits
        Get
            Return "g"
        End Get
    End Property

    Public Overrides Function getAccelerationIndexedPeriod(I As Integer, Site As PointType, hypocenter As Seismicity.Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria Implements IAttenuationModel.getAccelerationIndexedPeriod
        Dim MeanfLn, f1, f2, f3, f4 As Double
        Dim Pga_rock, Mag As Double
        Dim ra, rx, F_Rup As Double
        Dim F_Hang, F_HangRock, F_Sof, F_Z25, F_Z25Rock As Double
        Dim f_r_jb, f_m, f_z_tor, f_dip As Double
        Dim result As VariableAleatoria
        Dim lnAF As Double
        Dim sigma As Double = 0.0

        Dim FaultMechanism As String
        Dim Fhw As Integer
        Dim rjb As Double
        Dim Vs30 As Double
        Dim z_tor As Double
        Dim dip As Double
        Dim Z25 As Double


        Mag = hypocenter.Magnitud
        ' ra feeds the distance term and the hanging-wall ratio; rjb is a second distance type
        ' used only by the hanging-wall factor.
        ra = hypocenter.GetDistance(Site, TipoDistancia.Rrup)
        rjb = hypocenter.GetDistance(Site, TipoDistancia.JyB)

        FaultMechanism = Me.Parameter("Fault mechanism").Value.ToString
        ' A True value converts to -1 here, not 1.
        Fhw = CType(Me.Parameter("Hanging wall").Value, Integer)
        Vs30 = CType(Me.Parameter("Vs30").Value, Double)
        z_tor = CType(Me.Parameter("ZTOR").Value, Double)
        dip = CType(Me.Parameter("Fault Dip").Value, Double)
        Z25 = CType(Me.Parameter("Z2.5").Value, Double)

        ''-------------- Fault Type (Eq. 12 to 16)
        ''Normal Event
        Select Case FaultMechanism
            ' The "1" case sets only F_Sof and the "2" case sets only F_Rup; any other text leaves
            ' both at zero, so the faulting terms vanish.
            Case "1"
                F_Rup = 0
                F_Sof = 1
            Case "2"
                F_Rup = 1
                F_Sof = 0
            Case Else
                F_Sof = 0
                F_Rup = 0
        End Select

        'Magnitude Term
        Select Case Mag
            Case Is > 6.5
                MeanfLn = c0(I) + c1(I) * Mag + c2(I) * (Mag - 5.5) + c3(I) * (Mag - 6.5)
                Pga_rock = c0(1) + c1(1) * Mag + c2(1) * (Mag - 5.5) + c3(1) * (Mag - 6.5)
            Case 5.5 To 6.5
                MeanfLn = c0(I) + c1(I) * Mag + c2(I) * (Mag - 5.5)
                Pga_rock = c0(1) + c1(1) * Mag + c2(1) * (Mag - 5.5)
            Case Is <= 5.5
                MeanfLn = c0(I) + c1(I) * Mag
                Pga_rock = c0(1) + c1(1) * Mag
        End Select

        'Distance Term (Eq.7 and 8)
        f1 = (c4(I) + c5(I) * Mag) * Math.Log(Math.Sqrt(ra ^ 2 + c6(I) ^ 2))
        f2 = (c4(1) + c5(1) * Mag) * Math.Log(Math.Sqrt(ra ^ 2 + c6(1) ^ 2))

        'Style of Faulting Term (Eq. 6)
        Select Case z_tor
            Case Is < 1
                f3 = c7(I) * F_Rup * z_tor + c8(I) * F_Sof
                f4 = c7(1) * F_Rup * z_tor + c8(1) * F_Sof
            Case Else
                f3 = c7(I) * F_Rup + c8(I) * F_Sof
                f4 = c7(1) * F_Rup + c8(1) * F_Sof
        End Select

        'Hanging Wall Term (Eq. 17 to 23)
        Select Case Fhw
            Case 0
                F_Hang = 0
                F_HangRock = 0
            Case Else
                ' With rjb of 0 the distance factor is 1. Otherwise it is (ra - rjb) over ra, and
                ' for shallow tops the denominator is max(ra, sqrt(rjb^2 + 1)); for example, ra 5
                ' and rjb 3 give (5 - 3) / 5 = 0.4.
                If rjb = 0 Then
                    f_r_jb = 1
                Else
                    Select Case z_tor
                        Case Is < 1
                            f_r_jb = (Math.Max(ra, Math.Sqrt(rjb ^ 2 + 1)) - rjb) / Math.Max(ra, Math.Sqrt(rjb ^ 2 + 1))
                        Case Else
                            f_r_jb = (ra - rjb) / ra
                    End Select
                End If


                ' This factor ramps linearly from 0 at Mag 6 to 1 at 6.5, so Mag 6.25 gives 0.5.
                Select Case Mag
                    Case Is <= 6
                        f_m = 0.0
                    Case Is >= 6.5
                        f_m = 1.0
                    Case Else
                        f_m = 2 * (Mag - 6)
                End Select

                ' The depth factor falls linearly to zero at 20, so a z_tor of 5 gives 0.75.
                Select Case z_tor
                    Case Is >= 20
                        f_z_tor = 0.0
                    Case Else
                        f_z_tor = (20 - z_tor) / 20.0
                End Select


                ' Above 70 the dip factor falls linearly and reaches 0 at 90, so a dip of 80 gives
                ' 0.5.
                Select Case dip
                    Case Is <= 70
                        f_dip = 1.0
                    Case Else
                        f_dip = ((90 - dip) / 20.0)
                End Select

                ' With the example factors 0.4, 0.5, 0.75 and 0.5 at I=1: 0.49 * 0.075 = 0.03675.
                F_Hang = c9(I) * f_r_jb * f_m * f_z_tor * f_dip
                F_HangRock = c9(1) * f_r_jb * f_m * f_z_tor * f_dip

        End Select
        'Shallow Site Response Term (Eq. 24 to 28)
        Select Case Z25
            Case Is < 1
                F_Z25 = c11(I) * (Z25 - 1)
                F_Z25Rock = c11(1) * (Z25 - 1)
            Case Is > 3
                F_Z25 = c12(I) * k3(I) * Math.Exp(-0.75) * (1 - Math.Exp(-0.25 * (Z25 - 3)))
                F_Z25Rock = c12(1) * k3(1) * Math.Exp(-0.75) * (1 - Math.Exp(-0.25 * (Z25 - 3)))
            Case Else
                F_Z25 = 0.0
                F_Z25Rock = 0.0
        End Select

        'Mean Value of Rock Motion in g
        rx = Math.Exp(Pga_rock + f2 + f4 + F_HangRock + F_Z25Rock + (c10(1) + k2(1) * coefN) * Math.Log(1100 / k1(1)))

        'Mean value of Soil Motion in g
        Select Case Vs30
            Case Is < k1(I)
                lnAF = c10(I) * Math.Log(Vs30 / k1(I)) + k2(I) * (Math.Log(rx + coefC * (Vs30 / k1(I)) ^ coefN) - Math.Log(rx + coefC))
            Case Is >= 1100
                lnAF = (c10(I) + k2(I) * coefN) * Math.Log(1100 / k1(I))
            Case Else
                lnAF = (c10(I) + k2(I) * coefN) * Math.Log(Vs30 / k1(I))
        End Select

        ' The magnitude term is already in MeanfLn, so only the remaining period-I terms are added
        ' here.
        MeanfLn = MeanfLn + f1 + f3 + F_Hang + lnAF + F_Z25

        Dim AfMedia As Double = Math.Exp(MeanfLn)
        Dim b As Double

        'Caclulating Standard deviation vector
        Dim rho_tr1 As Double = 0.3
        Dim tau As Double = 0.478

        ' At or above k1(I) the tabulated sT(I) is used as is. Below k1, sigma is built from
        ' separate site and rock parts, coupled through b.
        Select Case Vs30
            Case Is >= k1(I)
                sigma = sT(I)
            Case Else
                Dim snlin As Double
                Dim lnYref As Double
                Dim phi As Double


                'Nonlinear site term
                snlin = Math.Sqrt(slny(I) ^ 2.0 - rho_tr1 ^ 2.0)

                'Linear site term
                lnYref = Math.Sqrt(tau ^ 2.0 - rho_tr1 ^ 2.0)

                ' b is the derivative of the nonlinear lnAF with respect to ln rx; at Vs30 = k1(I)
                ' both reciprocals are equal, so b is 0.
                b = k2(I) * rx * ((rx + coefC * (Vs30 / k1(I)) ^ coefN) ^ (-1.0) - (rx + coefC) ^ (-1.0))
                ' With b = 0, phi reduces to slny(I). At I=1 sigma is then sqrt(0.478^2 + 0.219^2)
                ' ≈ 0.526, which equals sT(1), so the two sigma branches meet at k1.
                phi = Math.Sqrt(snlin ^ 2.0 + rho_tr1 ^ 2.0 + (b ^ 2.0) * (lnYref ^ 2.0) + 2.0 * b * rho(I) * snlin * lnYref)
                sigma = Math.Sqrt(phi ^ 2.0 + tlny(I) ^ 2.0)

        End Select

        ' Central holds the median in g and Dispersion holds the log standard deviation, the
        ' pairing a LogNormal variable expects.
        result = New VariableAleatoria(TipoDistribucion.LogNormal)
        result.Central = AfMedia
        result.Dispersion = sigma
        Return result
    End Function
End Class
