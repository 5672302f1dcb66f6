Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports WELTEZO.RandomFunctions
Imports Crisis.Geometry
Imports Crisis2008.Seismicity
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.Parametros
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Enumeraciones
Imports Crisis2008.Enumeraciones.Enumeraciones
''' <summary>
''' GMPE for subduction interface and intraslab earthquakes.
''' </summary>
Public Class BCHydro2012
  Inherits NewAttenuation.AttenuationClasses.BaseAttenuation
  Implements IAttenuationModel

  ''' <summary>
  ''' Per-period coefficient tables sized 0..23, where entry k pairs with mvarPeriodo(k). They are
  ''' shared by every instance and filled once by the shared constructor before any instance exists.
  ''' </summary>
  Shared Vlin(23), b(23), q1(23), q2(23), q6(23), q7(23), q8(23), q10(23), _
         q11(23), q12(23), q13(23), q14(23), q15(23), q16(23) As Double

  ''' <summary>
  ''' Magnitude break point for the Fm term; the Delta C1 parameter shifts it at evaluation time.
  ''' </summary>
  Shared C1 As Double = 7.8
  Shared n As Double = 1.18
  Shared q3 As Double = 0.1
  ''' <summary>
  ''' q4 is the slope of Fm below the break. q5 is zero, so above the break only the quadratic q13
  ''' term is left.
  ''' </summary>
  Shared q4 As Double = 0.9
  Shared q5 As Double = 0
  ''' <summary>
  ''' q9 and C4 set the near-source saturation added to distance: d + C4*exp(q9*(M-6)), so an M 6
  ''' event adds exactly 10 km.
  ''' </summary>
  Shared q9 As Double = 0.4
  Shared C4 As Double = 10

  Public Sub New()
    MyBase.New()
    Dim h As Hashtable
    Dim h1 As New Hashtable
    h1.Clear()

    ' Key 1 is the only value the computation treats as intraslab; any other value is handled as
    ' interface.
    h1.Add((0), "Interface")
    h1.Add((1), "Intraslab")

    ' Default index 0 makes a new instance start as interface.
    Dim p As New ParEnumerated("Fault Mechanism", h1, 0, "")
    mvarParameters.Add(p.Name, p)

    'site type
    h = New Hashtable
    h.Clear()

    ' Only key 1 (Backarc) switches on the Fp term. Forearc and Unknown both give F_HW = 0 and so
    ' the same result.
    h.Add((0), "Forearc")
    h.Add((1), "Backarc")
    h.Add((2), "Unknown")

    Dim p5 As New ParEnumerated("Forearc/Backarc site", h, 0, "")
    mvarParameters.Add(p5.Name, p5)

    'par 6 Dc1
    Dim par6 As New ParPrimitive("Delta C1", TipoParametro.TDouble, 0.0#, -0.5, 0.5, Nothing)
    mvarParameters.Add(par6.Name, par6)


    ' 24 slots, with slot 0 left unused so that period indices start at 1 like the coefficient
    ' tables.
    mvarPeriodo = New Double(23) {}

    ' Index 1 (period 0) and index 2 (0.02 s) carry identical coefficients in every table, so they
    ' give the same result.
    mvarPeriodo(1) = 0
    mvarPeriodo(2) = 0.02
    mvarPeriodo(3) = 0.05
    mvarPeriodo(4) = 0.075
    mvarPeriodo(5) = 0.1
    mvarPeriodo(6) = 0.15
    mvarPeriodo(7) = 0.2
    mvarPeriodo(8) = 0.25
    mvarPeriodo(9) = 0.3
    mvarPeriodo(10) = 0.4
    mvarPeriodo(11) = 0.5
    mvarPeriodo(12) = 0.6
    mvarPeriodo(13) = 0.75
    mvarPeriodo(14) = 1
    mvarPeriodo(15) = 1.5
    mvarPeriodo(16) = 2
    mvarPeriodo(17) = 2.5
    mvarPeriodo(18) = 3
    mvarPeriodo(19) = 4
    mvarPeriodo(20) = 5
    mvarPeriodo(21) = 6
    mvarPeriodo(22) = 7.5
    mvarPeriodo(23) = 10

  End Sub

  ''' <summary>
  ''' Runs once before first use of the class. Every table is written for indices 1..23 only,
  ''' matching the period order set in the instance constructor.
  ''' </summary>
  Shared Sub New()
    Vlin(1) = 865.1
    Vlin(2) = 865.1
    Vlin(3) = 1053.5
    Vlin(4) = 1085.7
    Vlin(5) = 1032.5
    Vlin(6) = 877.6
    Vlin(7) = 748.2
    Vlin(8) = 654.3
    Vlin(9) = 587.1
    Vlin(10) = 503
    Vlin(11) = 456.6
    Vlin(12) = 430.3
    Vlin(13) = 410.5
    Vlin(14) = 400
    Vlin(15) = 400
    Vlin(16) = 400
    Vlin(17) = 400
    Vlin(18) = 400
    Vlin(19) = 400
    Vlin(20) = 400
    Vlin(21) = 400
    Vlin(22) = 400
    Vlin(23) = 400

    b(1) = -1.186
    b(2) = -1.186
    b(3) = -1.346
    b(4) = -1.471
    b(5) = -1.624
    b(6) = -1.931
    b(7) = -2.188
    b(8) = -2.381
    b(9) = -2.518
    b(10) = -2.657
    b(11) = -2.669
    b(12) = -2.599
    b(13) = -2.401
    b(14) = -1.955
    b(15) = -1.025
    b(16) = -0.299
    b(17) = 0
    b(18) = 0
    b(19) = 0
    b(20) = 0
    b(21) = 0
    b(22) = 0
    b(23) = 0

    q1(1) = 4.2203
    q1(2) = 4.2203
    q1(3) = 4.5371
    q1(4) = 5.0733
    q1(5) = 5.2892
    q1(6) = 5.4563
    q1(7) = 5.2684
    q1(8) = 5.0594
    q1(9) = 4.7945
    q1(10) = 4.4644
    q1(11) = 4.0181
    q1(12) = 3.6055
    q1(13) = 3.2174
    q1(14) = 2.7981
    q1(15) = 2.0123
    q1(16) = 1.4128
    q1(17) = 0.9976
    q1(18) = 0.6443
    q1(19) = 0.0657
    q1(20) = -0.4624
    q1(21) = -0.9809
    q1(22) = -1.6017
    q1(23) = -2.2937

    q2(1) = -1.35
    q2(2) = -1.35
    q2(3) = -1.4
    q2(4) = -1.45
    q2(5) = -1.45
    q2(6) = -1.45
    q2(7) = -1.4
    q2(8) = -1.35
    q2(9) = -1.28
    q2(10) = -1.18
    q2(11) = -1.08
    q2(12) = -0.99
    q2(13) = -0.91
    q2(14) = -0.85
    q2(15) = -0.77
    q2(16) = -0.71
    q2(17) = -0.67
    q2(18) = -0.64
    q2(19) = -0.58
    q2(20) = -0.54
    q2(21) = -0.5
    q2(22) = -0.46
    q2(23) = -0.4

    q6(1) = -0.0012
    q6(2) = -0.0012
    q6(3) = -0.0012
    q6(4) = -0.0012
    q6(5) = -0.0012
    q6(6) = -0.0014
    q6(7) = -0.0018
    q6(8) = -0.0023
    q6(9) = -0.0027
    q6(10) = -0.0035
    q6(11) = -0.0044
    q6(12) = -0.005
    q6(13) = -0.0058
    q6(14) = -0.0062
    q6(15) = -0.0064
    q6(16) = -0.0064
    q6(17) = -0.0064
    q6(18) = -0.0064
    q6(19) = -0.0064
    q6(20) = -0.0064
    q6(21) = -0.0064
    q6(22) = -0.0064
    q6(23) = -0.0064

    q7(1) = 1.0988
    q7(2) = 1.0988
    q7(3) = 1.2536
    q7(4) = 1.4175
    q7(5) = 1.3997
    q7(6) = 1.3582
    q7(7) = 1.1648
    q7(8) = 0.994
    q7(9) = 0.8821
    q7(10) = 0.7046
    q7(11) = 0.5799
    q7(12) = 0.5021
    q7(13) = 0.3687
    q7(14) = 0.1746
    q7(15) = -0.082
    q7(16) = -0.2821
    q7(17) = -0.4108
    q7(18) = -0.4466
    q7(19) = -0.4344
    q7(20) = -0.4368
    q7(21) = -0.4586
    q7(22) = -0.4433
    q7(23) = -0.4828

    q8(1) = -1.42
    q8(2) = -1.42
    q8(3) = -1.65
    q8(4) = -1.8
    q8(5) = -1.8
    q8(6) = -1.69
    q8(7) = -1.49
    q8(8) = -1.3
    q8(9) = -1.18
    q8(10) = -0.98
    q8(11) = -0.82
    q8(12) = -0.7
    q8(13) = -0.54
    q8(14) = -0.34
    q8(15) = -0.05
    q8(16) = 0.12
    q8(17) = 0.25
    q8(18) = 0.3
    q8(19) = 0.3
    q8(20) = 0.3
    q8(21) = 0.3
    q8(22) = 0.3
    q8(23) = 0.3

    q10(1) = 3.12
    q10(2) = 3.12
    q10(3) = 3.37
    q10(4) = 3.37
    q10(5) = 3.33
    q10(6) = 3.25
    q10(7) = 3.03
    q10(8) = 2.8
    q10(9) = 2.59
    q10(10) = 2.2
    q10(11) = 1.92
    q10(12) = 1.7
    q10(13) = 1.42
    q10(14) = 1.1
    q10(15) = 0.7
    q10(16) = 0.7
    q10(17) = 0.7
    q10(18) = 0.7
    q10(19) = 0.7
    q10(20) = 0.7
    q10(21) = 0.7
    q10(22) = 0.7
    q10(23) = 0.7

    q11(1) = 0.013
    q11(2) = 0.013
    q11(3) = 0.013
    q11(4) = 0.013
    q11(5) = 0.013
    q11(6) = 0.013
    q11(7) = 0.0129
    q11(8) = 0.0129
    q11(9) = 0.0128
    q11(10) = 0.0127
    q11(11) = 0.0125
    q11(12) = 0.0124
    q11(13) = 0.012
    q11(14) = 0.0114
    q11(15) = 0.01
    q11(16) = 0.0085
    q11(17) = 0.0069
    q11(18) = 0.0054
    q11(19) = 0.0027
    q11(20) = 0.0005
    q11(21) = -0.0013
    q11(22) = -0.0033
    q11(23) = -0.006

    q12(1) = 0.98
    q12(2) = 0.98
    q12(3) = 1.288
    q12(4) = 1.483
    q12(5) = 1.613
    q12(6) = 1.882
    q12(7) = 2.076
    q12(8) = 2.248
    q12(9) = 2.348
    q12(10) = 2.427
    q12(11) = 2.399
    q12(12) = 2.273
    q12(13) = 1.993
    q12(14) = 1.47
    q12(15) = 0.408
    q12(16) = -0.401
    q12(17) = -0.723
    q12(18) = -0.673
    q12(19) = -0.627
    q12(20) = -0.596
    q12(21) = -0.566
    q12(22) = -0.528
    q12(23) = -0.504

    q13(1) = -0.0135
    q13(2) = -0.0135
    q13(3) = -0.0138
    q13(4) = -0.0142
    q13(5) = -0.0145
    q13(6) = -0.0153
    q13(7) = -0.0162
    q13(8) = -0.0172
    q13(9) = -0.0183
    q13(10) = -0.0206
    q13(11) = -0.0231
    q13(12) = -0.0256
    q13(13) = -0.0296
    q13(14) = -0.0363
    q13(15) = -0.0493
    q13(16) = -0.061
    q13(17) = -0.0711
    q13(18) = -0.0798
    q13(19) = -0.0935
    q13(20) = -0.098
    q13(21) = -0.098
    q13(22) = -0.098
    q13(23) = -0.098

    q14(1) = -0.4
    q14(2) = -0.4
    q14(3) = -0.4
    q14(4) = -0.4
    q14(5) = -0.4
    q14(6) = -0.4
    q14(7) = -0.35
    q14(8) = -0.31
    q14(9) = -0.28
    q14(10) = -0.23
    q14(11) = -0.19
    q14(12) = -0.16
    q14(13) = -0.12
    q14(14) = -0.07
    q14(15) = 0
    q14(16) = 0
    q14(17) = 0
    q14(18) = 0
    q14(19) = 0
    q14(20) = 0
    q14(21) = 0
    q14(22) = 0
    q14(23) = 0

    q15(1) = 0.9969
    q15(2) = 0.9969
    q15(3) = 1.103
    q15(4) = 1.2732
    q15(5) = 1.3042
    q15(6) = 1.26
    q15(7) = 1.223
    q15(8) = 1.16
    q15(9) = 1.05
    q15(10) = 0.8
    q15(11) = 0.662
    q15(12) = 0.58
    q15(13) = 0.48
    q15(14) = 0.33
    q15(15) = 0.31
    q15(16) = 0.3
    q15(17) = 0.3
    q15(18) = 0.3
    q15(19) = 0.3
    q15(20) = 0.3
    q15(21) = 0.3
    q15(22) = 0.3
    q15(23) = 0.3

    q16(1) = -1
    q16(2) = -1
    q16(3) = -1.18
    q16(4) = -1.36
    q16(5) = -1.36
    q16(6) = -1.3
    q16(7) = -1.25
    q16(8) = -1.17
    q16(9) = -1.06
    q16(10) = -0.78
    q16(11) = -0.62
    q16(12) = -0.5
    q16(13) = -0.34
    q16(14) = -0.14
    q16(15) = 0
    q16(16) = 0
    q16(17) = 0
    q16(18) = 0
    q16(19) = 0
    q16(20) = 0
    q16(21) = 0
    q16(22) = 0
    q16(23) = 0

  End Sub


  ReadOnly Property BriefDescription As String Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.BriefDescription
    Get
      Return "BCHydro model for subduction earthquakes by Abrahamson et al (2012)"
    End Get
  End Property

  ''' <summary>
  ''' Mirrors the choice made in the computation: mechanism 0 measures distance as rupture distance,
  ''' anything else as focal (hypocentral) distance.
  ''' </summary>
  ReadOnly Property DistanceType As Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.DistanceType
    Get
      'fault mechanism
      If CInt(Me.Parameter("Fault Mechanism").Value) = 0 Then 'interface
        Return TipoDistancia.Rrup
      Else 'intraslab
        Return TipoDistancia.Focal
      End If
    End Get
  End Property

  ''' <summary>
  ''' Declared validity range is 0 to 300 km and M 5 to 8.4. The computation below does not clip M
  ''' or d to these limits.
  ''' </summary>
  ReadOnly Property MaximumValidDistance As Double Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
    Get
      Return 300
    End Get
  End Property

  ReadOnly Property MaximumValidMagnitude As Double Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
    Get
      Return 8.4
    End Get
  End Property

  ReadOnly Property MinimumValidDistance As Double Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
    Get
      Return 0
    End Get
  End Property

  ReadOnly Property MinimumValidMagnitude As Double Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
    Get
      Return 5
    End Get
  End Property

  ReadOnly Property OriginalUnits As String Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.OriginalUnits
    Get
      Return "g"
    End Get
  End Property

  ReadOnly Property PhysicalDimension As NewAttenuation.DimensionClasses.Dimensione Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.PhysicalDimension
    Get
      ' A new dimension object is built on every read.
      Return New NewAttenuation.DimensionClasses.Acceleration
    End Get
  End Property

  ReadOnly Property ResidualDistribution As WELTEZO.RandomFunctions.TipoDistribucion Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.ResidualDistribution
    Get
      Return TipoDistribucion.LogNormal
    End Get
  End Property

  ReadOnly Property ShortName As String Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.ShortName
    Get
      Return "BCHydro"
    End Get
  End Property

  ReadOnly Property TectonicRegion As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.TectonicRegion
    Get
      Return TectonicRegime.Subduction
    End Get
  End Property


  Public Overrides Function getAccelerationIndexedPeriod( _
    ByVal I As Integer, ByVal Site As PointType, _
    ByVal hypocenter As Seismicity.Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria
    ' Takes one single value for each magnitude and distance

    Dim M, R, RHypo, Ztor As Double

    Dim deltaC1 As Double

    Dim F_SS, F_HW, a, d, Fd, Fm, Fp As Double
    Dim mechanism, typeSite As Integer
    Dim lny, expy, sigma As Double
    Dim v As VariableAleatoria

    'inputs of the model
    M = hypocenter.Magnitud

    'Distance type
    'call functions of the hypocenter class to calculate the different distances
    ' rupture distance and hypocentral distance
    R = hypocenter.GetDistance(Site, TipoDistancia.Rrup)
    ' Both distances are always computed; only one of them is later used as d, depending on the
    ' mechanism.
    RHypo = hypocenter.GetDistance(Site, TipoDistancia.Focal)
    ' GetProf result feeds the intraslab depth term, capped at 120 km there.
    Ztor = hypocenter.GetProf(Site)

    lny = 0
    expy = 0
    sigma = 0

    'Event type
    mechanism = CInt(Me.Parameter("Fault Mechanism").Value)

    ' Any mechanism value other than 1 is handled as interface. F_SS = 1 also turns on the depth
    ' term q11*(min(Ztor, 120) - 60) and the q10 and q14 terms.
    If mechanism = 1 Then 'intraslab
      F_SS = 1
    Else
      F_SS = 0
    End If

    ' F_HW acts as an on/off switch for the whole Fp term below.
    typeSite = CInt(Me.Parameter("Forearc/Backarc site").Value)
    If typeSite = 1 Then
      F_HW = 1
    Else
      F_HW = 0
    End If

    'Distance according to the event type
    If F_SS = 1 Then
      ' Intraslab uses hypocentral distance, interface uses rupture distance. For example, an
      ' intraslab event 50 km deep directly below the site gives d = 50.
      d = RHypo
    Else
      d = R
    End If


    '--------------------------------------------------------
    'Calculation of the median ground motion
    '--------------------------------------------------------

    'Modify c1
    deltaC1 = CDbl(Me.Parameter("Delta C1").Value)

    ' Example with I = 1, deltaC1 = 0 and M = 7: 7 <= 7.8, so Fm = 0.9*(7-7.8) +
    ' (-0.0135)*(10-7)^2 = -0.72 - 0.1215 = -0.8415. With M = 8, Fm = 0 + (-0.0135)*4 = -0.054. At
    ' M = 10 the quadratic part vanishes.
    If M <= C1 + deltaC1 Then
      Fm = q4 * (M - (C1 + deltaC1)) + q13(I) * (10 - M) ^ 2
    Else
      Fm = q5 * (M - (C1 + deltaC1)) + q13(I) * (10 - M) ^ 2
    End If

    'depth term
    Fd = q11(I) * (Math.Min(Ztor, 120.0) - 60) * F_SS

    'forearc/backarc term
    If F_SS = 1 Then
      ' Intraslab floors the distance at 85 km before the log. For example, d = 50 gives a = 85
      ' and Log(85/40) ≈ 0.754, so nearer sites get the same backarc adjustment as at 85 km.
      If d > 85.0 Then
        a = d
      Else
        a = 85.0
      End If
      ' Multiplying by F_HW zeroes Fp for forearc and unknown sites, so q7 and q8 only matter for
      ' backarc.
      Fp = (q7(I) + q8(I) * Math.Log(a / 40)) * F_HW
    Else
      ' Interface floors at 100 km instead. For example, d = 200 gives Log(200/40) = Log(5) ≈
      ' 1.609.
      If d > 100.0 Then
        a = d
      Else
        a = 100.0
      End If
      Fp = (q15(I) + q16(I) * Math.Log(a / 40)) * F_HW
    End If

    'standard deviation
    sigma = 0.74

    'FINAL calculation of the ground motion
    lny = q1(I) + q4 * deltaC1 + (q2(I) + q14(I) * F_SS + q3 * (M - 7.8)) * Math.Log(d + C4 * Math.Exp(q9 * (M - 6))) + _
         q6(I) * d + q10(I) * F_SS + Fm + Fd + Fp
    ' ln y above adds the period constant, the Delta C1 shift and a magnitude-dependent
    ' log-distance term whose slope q2 + q14*F_SS + q3*(M-7.8) steepens for intraslab. It then
    ' adds an anelastic term q6*d, the intraslab offset q10, and Fm, Fd and Fp. Exponentiating
    ' gives the median in g, matching OriginalUnits.
    expy = Math.Exp(lny)

    ' Central holds the median, not the mean. Dispersion is the 0.74 standard deviation of ln y,
    ' the same for every period, mechanism and site type.
    v = New VariableAleatoria(TipoDistribucion.LogNormal)
    v.Central = expy
    v.Dispersion = sigma
    Return v
  End Function

End Class
