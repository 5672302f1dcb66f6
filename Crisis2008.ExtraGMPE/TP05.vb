Imports WELTEZO.RandomFunctions

<Serializable()> _
Public Class TP05
  Inherits Crisis2008.NewAttenuation.AttenuationClasses.BaseAttenuation
  Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel

  'Atributos propios del modelo
  Private Shared C_1(14) As Double
  ''' <summary>
  ''' Each C_ table has one entry per period index 1 to numP, and entry 0 is never set. Because the
  ''' tables are Shared, they are not stored with a serialized instance and are rebuilt by the
  ''' shared constructor.
  ''' </summary>
  Private Shared C_2(14) As Double
  Private Shared C_3(14) As Double
  Private Shared C_4(14) As Double
  Private Shared C_5(14) As Double
  Private Shared C_6(14) As Double
  Private Shared C_7(14) As Double
  Private Shared C_8(14) As Double
  Private Shared C_9(14) As Double
  Private Shared C_10(14) As Double
  Private Shared C_11(14) As Double
  Private Shared C_12(14) As Double
  Private Shared C_13(14) As Double
  Private Shared C_14(14) As Double
  Private Shared C_15(14) As Double
  Private Shared C_16(14) As Double
  ''' <summary>
  ''' Highest period index, used to size the base period array. The C_ tables are declared with the
  ''' literal bound 14, so changing numP alone does not resize them.
  ''' </summary>
  Private Shared numP As Integer = 14

  'Constructor
  Public Sub New()
    MyBase.mvarUserName = "Empty name"
    'Establecer los valores de los atributos privados de la clase
    ReDim MyBase.mvarPeriodo(numP)
    MyBase.mvarPeriodo(1) = 0
    MyBase.mvarPeriodo(2) = 0.05
    MyBase.mvarPeriodo(3) = 0.08
    MyBase.mvarPeriodo(4) = 0.1
    MyBase.mvarPeriodo(5) = 0.15
    MyBase.mvarPeriodo(6) = 0.2
    MyBase.mvarPeriodo(7) = 0.3
    MyBase.mvarPeriodo(8) = 0.5
    MyBase.mvarPeriodo(9) = 0.75
    MyBase.mvarPeriodo(10) = 1.0
    MyBase.mvarPeriodo(11) = 1.5
    MyBase.mvarPeriodo(12) = 2.0
    MyBase.mvarPeriodo(13) = 3.0
    MyBase.mvarPeriodo(14) = 4.0
  End Sub

  ''' <summary>
  ''' Runs once, before the class is first used, so every instance reads the same tables. Each block
  ''' fills one coefficient across all fourteen period indices.
  ''' </summary>
  Shared Sub New()
    C_1(1) = 1.14
    C_1(2) = 1.82
    C_1(3) = 0.683
    C_1(4) = 0.869
    C_1(5) = 2.38
    C_1(6) = -0.548
    C_1(7) = -0.513
    C_1(8) = 0.24
    C_1(9) = -0.679
    C_1(10) = -1.55
    C_1(11) = 2.3
    C_1(12) = -2.7
    C_1(13) = -2.42
    C_1(14) = -3.69

    ' C_1, C_2 and C_3 form F1: a constant, a linear magnitude slope, and a factor on (8.5 -
    ' Mw)^2.5.
    C_2(1) = 0.623
    C_2(2) = 0.533
    C_2(3) = 0.743
    C_2(4) = 0.607
    C_2(5) = 0.501
    C_2(6) = 0.857
    C_2(7) = 0.667
    C_2(8) = 0.611
    C_2(9) = 0.666
    C_2(10) = 0.764
    C_2(11) = 0.794
    C_2(12) = 0.805
    C_2(13) = 0.801
    C_2(14) = 0.817

    C_3(1) = -0.0483
    C_3(2) = -0.0475
    C_3(3) = -0.0293
    C_3(4) = -0.0474
    C_3(5) = -0.0642
    C_3(6) = -0.0262
    C_3(7) = -0.0443
    C_3(8) = -0.0789
    C_3(9) = -0.083
    C_3(10) = -0.0859
    C_3(11) = -0.0884
    C_3(12) = -0.0929
    C_3(13) = -0.108
    C_3(14) = -0.118

    ' C_4 and C_13 give the magnitude-dependent slope on ln(R) in F3.
    C_4(1) = -1.81
    C_4(2) = -1.63
    C_4(3) = -1.71
    C_4(4) = -1.52
    C_4(5) = -1.73
    C_4(6) = -1.68
    C_4(7) = -1.42
    C_4(8) = -1.55
    C_4(9) = -1.48
    C_4(10) = -1.49
    C_4(11) = -1.45
    C_4(12) = -1.44
    C_4(13) = -1.65
    C_4(14) = -1.46

    ' C_5, C_6 and C_7 build the magnitude-dependent near-source length that is combined with Rrup
    ' to form R. C_5 is squared there, so its sign has no effect.
    C_5(1) = -0.652
    C_5(2) = -0.567
    C_5(3) = -0.756
    C_5(4) = -0.704
    C_5(5) = -0.976
    C_5(6) = -0.861
    C_5(7) = -0.47
    C_5(8) = -0.844
    C_5(9) = -0.734
    C_5(10) = -0.941
    C_5(11) = -0.886
    C_5(12) = -0.923
    C_5(13) = -0.898
    C_5(14) = -0.845

    C_6(1) = 0.446
    C_6(2) = 0.454
    C_6(3) = 0.46
    C_6(4) = 0.449
    C_6(5) = 0.414
    C_6(6) = 0.433
    C_6(7) = 0.468
    C_6(8) = 0.414
    C_6(9) = 0.435
    C_6(10) = 0.424
    C_6(11) = 0.412
    C_6(12) = 0.408
    C_6(13) = 0.437
    C_6(14) = 0.425

    C_7(1) = -0.0000293
    C_7(2) = 0.00777
    C_7(3) = -0.000968
    C_7(4) = -0.00619
    C_7(5) = 0.0066
    C_7(6) = 0.00279
    C_7(7) = 0.0108
    C_7(8) = 0.00789
    C_7(9) = 0.00953
    C_7(10) = -0.00584
    C_7(11) = 0.0083
    C_7(12) = 0.0206
    C_7(13) = 0.0167
    C_7(14) = 0.0113

    ' C_8 and C_12 give the magnitude-dependent slope on R itself in F3.
    C_8(1) = -0.00405
    C_8(2) = -0.00491
    C_8(3) = -0.00494
    C_8(4) = -0.0047
    C_8(5) = -0.0048
    C_8(6) = -0.00365
    C_8(7) = -0.00541
    C_8(8) = -0.00365
    C_8(9) = -0.00337
    C_8(10) = -0.00209
    C_8(11) = -0.00327
    C_8(12) = -0.00214
    C_8(13) = -0.00203
    C_8(14) = -0.00172

    ' C_9 multiplies ln(Rrup + 4.5) at every distance. C_10 and C_11 only switch on beyond 70 km
    ' and 130 km.
    C_9(1) = 0.00946
    C_9(2) = -0.00314
    C_9(3) = -0.0055
    C_9(4) = -0.00424
    C_9(5) = 0.00393
    C_9(6) = -0.00202
    C_9(7) = 0.00644
    C_9(8) = -0.000265
    C_9(9) = -0.00119
    C_9(10) = 0.0033
    C_9(11) = 0.00251
    C_9(12) = 0.0023
    C_9(13) = 0.00358
    C_9(14) = -0.00334

    C_10(1) = 1.41
    C_10(2) = 0.98
    C_10(3) = 1.13
    C_10(4) = 1.04
    C_10(5) = 1.51
    C_10(6) = 1.64
    C_10(7) = 1.52
    C_10(8) = 1.59
    C_10(9) = 1.55
    C_10(10) = 1.52
    C_10(11) = 1.71
    C_10(12) = 1.43
    C_10(13) = 1.93
    C_10(14) = 1.69

    C_11(1) = -0.961
    C_11(2) = -0.939
    C_11(3) = -0.916
    C_11(4) = -0.913
    C_11(5) = -0.865
    C_11(6) = -0.925
    C_11(7) = -0.915
    C_11(8) = -0.859
    C_11(9) = -0.784
    C_11(10) = -0.757
    C_11(11) = -0.769
    C_11(12) = -0.755
    C_11(13) = -0.818
    C_11(14) = -0.737

    C_12(1) = 0.000432
    C_12(2) = 0.000512
    C_12(3) = 0.000482
    C_12(4) = 0.000411
    C_12(5) = 0.000364
    C_12(6) = 0.000161
    C_12(7) = 0.000432
    C_12(8) = 0.000277
    C_12(9) = 0.000245
    C_12(10) = 0.000117
    C_12(11) = 0.000233
    C_12(12) = 0.000214
    C_12(13) = 0.000116
    C_12(14) = 0.00011

    C_13(1) = 0.000133
    C_13(2) = 0.00093
    C_13(3) = 0.000733
    C_13(4) = 0.000358
    C_13(5) = 0.000684
    C_13(6) = 0.000643
    C_13(7) = 0.000287
    C_13(8) = 0.000146
    C_13(9) = 0.000547
    C_13(10) = 0.000759
    C_13(11) = 0.000166
    C_13(12) = 0.000391
    C_13(13) = 0.000398
    C_13(14) = 0.000359

    ' C_14 and C_15 give a dispersion that falls linearly with magnitude below 7.2. For I = 1 at
    ' 7.2, this is 1.21 - 0.111*7.2 = 0.4108, close to C_16(1) = 0.409 used from 7.2 on.
    C_14(1) = 1.21
    C_14(2) = 1.22
    C_14(3) = 1.22
    C_14(4) = 1.23
    C_14(5) = 1.24
    C_14(6) = 1.24
    C_14(7) = 1.26
    C_14(8) = 1.28
    C_14(9) = 1.28
    C_14(10) = 1.28
    C_14(11) = 1.27
    C_14(12) = 1.26
    C_14(13) = 1.26
    C_14(14) = 1.25

    C_15(1) = -0.111
    C_15(2) = -0.108
    C_15(3) = -0.108
    C_15(4) = -0.108
    C_15(5) = -0.108
    C_15(6) = -0.108
    C_15(7) = -0.109
    C_15(8) = -0.108
    C_15(9) = -0.105
    C_15(10) = -0.103
    C_15(11) = -0.0999
    C_15(12) = -0.0978
    C_15(13) = -0.0952
    C_15(14) = -0.0926

    C_16(1) = 0.409
    C_16(2) = 0.441
    C_16(3) = 0.449
    C_16(4) = 0.456
    C_16(5) = 0.464
    C_16(6) = 0.469
    C_16(7) = 0.479
    C_16(8) = 0.505
    C_16(9) = 0.522
    C_16(10) = 0.537
    C_16(11) = 0.551
    C_16(12) = 0.562
    C_16(13) = 0.573
    C_16(14) = 0.589

  End Sub

  'Target region
  'Devuelve la región a la que se aplica la ley de atenuación
  Public ReadOnly Property TectonicRegion() As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.TectonicRegion
    Get
      TectonicRegion = Enumeraciones.Enumeraciones.TectonicRegime.Stable_Continental
    End Get
  End Property

  'Bibliographic Data
  'Nombre del modelo
  Public ReadOnly Property ShortName() As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.ShortName
    Get
      ShortName = "Tavakoli and Pezeshk (2005)"
    End Get
  End Property
  Public ReadOnly Property BriefDescription() As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.BriefDescription
    Get
      BriefDescription = "Tavakoli and Pezeshk (2005); Behrooz Tavakoli and Shahram Pezeshk; Empirical-Stochastic Ground-Motion Prediction for Eastern North America; Bulletin of the Seismological Society of America, Vol. 95, No. 6, pp. 2283–2296, doi: 10.1785/0120050030; December 2005." 'Descripción breve del modelo.
    End Get
  End Property

  'Ranges of validity
  'Tipo de distancia usada en el modelo de atenuación
  Public ReadOnly Property DistanceType() As Enumeraciones.Enumeraciones.TipoDistancia Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.DistanceType
    Get
      ' Rupture distance is the same kind of distance that getAccelerationIndexedPeriod requests
      ' from the hypocenter, so range checks use the quantity the formula uses.
      DistanceType = Enumeraciones.Enumeraciones.TipoDistancia.Rrup
    End Get
  End Property
  'Rango de distancias para el que es válido el modelo
  Public ReadOnly Property MinimumValidDistance() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
    Get
      MinimumValidDistance = 0
    End Get
  End Property
  Public ReadOnly Property MaximumValidDistance() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
    Get
      MaximumValidDistance = 1000
    End Get
  End Property
  ' Rango de magnitudes para el que es válido el modelo 
  Public ReadOnly Property MinimumValidMagnitude() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
    Get
      MinimumValidMagnitude = 5.0
    End Get
  End Property
  Public ReadOnly Property MaximumValidMagnitude() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
    Get
      ' Above 8.5, the base 8.5 - Mw would be negative, and Math.Pow with exponent 2.5 returns
      ' NaN. This maximum keeps the valid range below that point.
      MaximumValidMagnitude = 8.2
    End Get
  End Property

  ' Dimensions and units
  'Dimensión física en la que se expresa el movimiento
  Public ReadOnly Property PhysicalDimension() As Crisis2008.NewAttenuation.DimensionClasses.Dimensione Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.PhysicalDimension
    Get
      PhysicalDimension = New NewAttenuation.DimensionClasses.Acceleration
    End Get
  End Property
  ' Unidades en las que se expresa el movimiento
  Public ReadOnly Property OriginalUnits() As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.OriginalUnits
    Get
      ' The Central value set in getAccelerationIndexedPeriod is in these units.
      OriginalUnits = "g"
    End Get
  End Property
  'Tipo de distribución usada para las variables residuales
  Public ReadOnly Property ResidualDistribution() As WELTEZO.RandomFunctions.TipoDistribucion Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.ResidualDistribution
    Get
      ' Matches the lognormal VariableAleatoria that getAccelerationIndexedPeriod returns.
      ResidualDistribution = TipoDistribucion.LogNormal
    End Get
  End Property


  ' Fucntions
  Public Overloads Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As Crisis.Geometry.PointType, ByVal hypocenter As Seismicity.Hypocenter) As VariableAleatoria


    Dim Mw As Double = hypocenter.Magnitud
    ' Rrup holds the rupture distance, which matches the DistanceType this model
    ' reports.
    Dim Rrup As Double = hypocenter.GetDistance(Site, Enumeraciones.Enumeraciones.TipoDistancia.Rrup)
    Dim Ln_SA As Double


    Dim ResultadoSimulacionSA As New WELTEZO.RandomFunctions.VariableAleatoria(TipoDistribucion.LogNormal)

    Dim F1, F2, F3, Total As Double

    ' Effective distance used by F3. Example, I = 1, Mw = 6, Rrup = 10: (8.5-6)^2.5 = 9.882, so
    ' exp(0.446*6 - 0.0000293*9.882) = exp(2.6757) = 14.52. Multiplying by -0.652 gives -9.47,
    ' squared 89.7, so R = sqrt(100 + 89.7) = 13.77.
    Dim R As Double = Math.Sqrt(Math.Pow(Rrup, 2) + Math.Pow(C_5(I) * Math.Exp(C_6(I) * Mw + C_7(I) * Math.Pow((8.5 - Mw), 2.5)), 2))

    ' For I = 1 and Mw = 6: F1 = 1.14 + 0.623*6 - 0.0483*9.882 = 1.14 + 3.738 - 0.477 = 4.401.
    F1 = C_1(I) + C_2(I) * Mw + C_3(I) * Math.Pow((8.5 - Mw), 2.5)

    ' The three branches join without a jump, because Log(Rrup/70) is 0 at 70 km and Log(Rrup/130)
    ' is 0 at 130 km. Example for I = 1 and Rrup = 100: F2 = 1.41*ln(100/70) + 0.00946*ln(104.5),
    ' which is about 0.503 + 0.044 = 0.547.
    If Rrup <= 70 Then
      F2 = C_9(I) * Math.Log(Rrup + 4.5)
    ElseIf Rrup > 70 And Rrup <= 130 Then
      F2 = C_10(I) * Math.Log(Rrup / 70) + C_9(I) * Math.Log(Rrup + 4.5)
    ElseIf Rrup > 130 Then
      F2 = C_11(I) * Math.Log(Rrup / 130) + C_10(I) * Math.Log(Rrup / 70) + C_9(I) * Math.Log(Rrup + 4.5)
    End If

    ' Uses R, not Rrup, so the near-source length keeps ln(R) finite at Rrup = 0. For I = 1, Mw =
    ' 6, R = 13.77: (-1.81 + 0.000133*6)*ln(13.77) = -1.8092*2.6225 = -4.745, plus (-0.00405 +
    ' 0.000432*6)*13.77 = -0.020, giving F3 = -4.765.
    F3 = (C_4(I) + C_13(I) * Mw) * Math.Log(R) + (C_8(I) + C_12(I) * Mw) * R

    Total = F1 + F2 + F3
    Ln_SA = Total

    ' Continuing the example with Rrup = 10: F2 = 0.00946*ln(14.5) = 0.025, so Total = 4.401 +
    ' 0.025 - 4.765 = -0.339, and the median is exp(-0.339) = 0.71 in the units of OriginalUnits.
    ResultadoSimulacionSA.Central = Math.Exp(Ln_SA)

    ' Example, I = 1, Mw = 6: 1.21 - 0.111*6 = 0.544. At 7.2 and above, the constant C_16(I) is
    ' used instead.
    If Mw < 7.2 Then
      ResultadoSimulacionSA.Dispersion = C_14(I) + C_15(I) * Mw
    Else
      ResultadoSimulacionSA.Dispersion = C_16(I)
    End If

    Return ResultadoSimulacionSA

  End Function

End Class
