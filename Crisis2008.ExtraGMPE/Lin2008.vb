' Computes subduction-earthquake ground motion as a lognormal random variable of acceleration, for
' one of 28 tabulated periods, from magnitude, focal distance and depth. The shared constructor
' fills separate rock and soil coefficient tables once for the type. Each instance constructor
' registers the fault mechanism and soil type parameters and the period list that indexes those
' tables. getAccelerationIndexedPeriod reads both parameters on every call, picks the rock or soil
' table, evaluates the log-linear equation and pairs the exponentiated median with the table's
' sigma.
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports WELTEZO.RandomFunctions
Imports Crisis2008.Parametros
Imports System.Xml.Linq


Public Class Lin2008
    Inherits BaseAttenuation
    Implements IAttenuationModel


  Private Shared numPer As Integer = 28
  Private Shared c1_Rock(numPer) As Double
  Private Shared c2_Rock(numPer) As Double
  Private Shared c3_Rock(numPer) As Double
  Private Shared Sigma_Rock(numPer) As Double
  ''' <summary>
  ''' These constants are the same for every period. c4 and c5 form the magnitude-dependent term
  ''' c4·exp(c5·M), which is added to distance inside the logarithm. c6 scales depth, and c7 is
  ''' added once when the mechanism value is 1.
  ''' </summary>
  Private Shared coefC4_Rock As Double = 0.51552
  Private Shared coefC5_Rock As Double = 0.63255
  Private Shared coefC6_Rock As Double = 0.0075
  Private Shared coefC7_Rock As Double = 0.275


  ''' <summary>
  ''' The soil tables have the same layout and indexing as the rock tables and are read only when
  ''' the soil parameter is not 0.
  ''' </summary>
  Private Shared c1_Soil(numPer) As Double
  Private Shared c2_Soil(numPer) As Double
  Private Shared c3_Soil(numPer) As Double
  Private Shared Sigma_Soil(numPer) As Double
  Private Shared coefC4_Soil As Double = 0.99178
  Private Shared coefC5_Soil As Double = 0.52632
  Private Shared coefC6_Soil As Double = 0.004
  Private Shared coefC7_Soil As Double = 0.31


  ''' <summary>
  ''' Both constructors and the calculation use these strings as the keys into mvarParameters, so a
  ''' renamed entry stays consistent everywhere it is used.
  ''' </summary>
  Private Shared mvarParname() As String = {"Fault mechanism", "Soil type"}


  ''' <summary>
  ''' Runs once before the type is first used, so every instance shares one set of tables and none
  ''' of them rebuilds it.
  ''' </summary>
  Shared Sub New()
    'Coefficients For Rock
    c1_Rock(1) = -2.5
    c1_Rock(2) = -2.5
    c1_Rock(3) = -2.49
    c1_Rock(4) = -2.28
    c1_Rock(5) = -2.0
    c1_Rock(6) = -1.9
    c1_Rock(7) = -1.725
    c1_Rock(8) = -1.265
    c1_Rock(9) = -1.22
    c1_Rock(10) = -1.47
    c1_Rock(11) = -1.675
    c1_Rock(12) = -1.846
    c1_Rock(13) = -2.17
    c1_Rock(14) = -2.585
    c1_Rock(15) = -3.615
    c1_Rock(16) = -4.16
    c1_Rock(17) = -4.595
    c1_Rock(18) = -5.02
    c1_Rock(19) = -5.47
    c1_Rock(20) = -6.095
    c1_Rock(21) = -6.675
    c1_Rock(22) = -7.32
    c1_Rock(23) = -8.0
    c1_Rock(24) = -9.24
    c1_Rock(25) = -10.2
    c1_Rock(26) = -11.47
    c1_Rock(27) = -12.55
    c1_Rock(28) = -13.39

    c2_Rock(1) = 1.205
    c2_Rock(2) = 1.205
    c2_Rock(3) = 1.2
    c2_Rock(4) = 1.155
    c2_Rock(5) = 1.1
    c2_Rock(6) = 1.09
    c2_Rock(7) = 1.065
    c2_Rock(8) = 1.02
    c2_Rock(9) = 1.0
    c2_Rock(10) = 1.04
    c2_Rock(11) = 1.045
    c2_Rock(12) = 1.065
    c2_Rock(13) = 1.085
    c2_Rock(14) = 1.105
    c2_Rock(15) = 1.215
    c2_Rock(16) = 1.255
    c2_Rock(17) = 1.285
    c2_Rock(18) = 1.325
    c2_Rock(19) = 1.365
    c2_Rock(20) = 1.42
    c2_Rock(21) = 1.465
    c2_Rock(22) = 1.545
    c2_Rock(23) = 1.62
    c2_Rock(24) = 1.705
    c2_Rock(25) = 1.77
    c2_Rock(26) = 1.83
    c2_Rock(27) = 1.845
    c2_Rock(28) = 1.805

    c3_Rock(1) = -1.905
    c3_Rock(2) = -1.895
    c3_Rock(3) = -1.88
    c3_Rock(4) = -1.875
    c3_Rock(5) = -1.86
    c3_Rock(6) = -1.855
    c3_Rock(7) = -1.84
    c3_Rock(8) = -1.815
    c3_Rock(9) = -1.795
    c3_Rock(10) = -1.77
    c3_Rock(11) = -1.73
    c3_Rock(12) = -1.71
    c3_Rock(13) = -1.675
    c3_Rock(14) = -1.63
    c3_Rock(15) = -1.57
    c3_Rock(16) = -1.535
    c3_Rock(17) = -1.5
    c3_Rock(18) = -1.495
    c3_Rock(19) = -1.465
    c3_Rock(20) = -1.455
    c3_Rock(21) = -1.45
    c3_Rock(22) = -1.45
    c3_Rock(23) = -1.45
    c3_Rock(24) = -1.44
    c3_Rock(25) = -1.43
    c3_Rock(26) = -1.37
    c3_Rock(27) = -1.26
    c3_Rock(28) = -1.135

    ' Each entry becomes the Dispersion of the returned lognormal variable for the matching
    ' period.
    Sigma_Rock(1) = 0.5268
    Sigma_Rock(2) = 0.5218
    Sigma_Rock(3) = 0.5189
    Sigma_Rock(4) = 0.5235
    Sigma_Rock(5) = 0.5352
    Sigma_Rock(6) = 0.537
    Sigma_Rock(7) = 0.5544
    Sigma_Rock(8) = 0.5818
    Sigma_Rock(9) = 0.5806
    Sigma_Rock(10) = 0.5748
    Sigma_Rock(11) = 0.5817
    Sigma_Rock(12) = 0.5906
    Sigma_Rock(13) = 0.6059
    Sigma_Rock(14) = 0.6315
    Sigma_Rock(15) = 0.6656
    Sigma_Rock(16) = 0.701
    Sigma_Rock(17) = 0.7105
    Sigma_Rock(18) = 0.7148
    Sigma_Rock(19) = 0.7145
    Sigma_Rock(20) = 0.7177
    Sigma_Rock(21) = 0.7689
    Sigma_Rock(22) = 0.7787
    Sigma_Rock(23) = 0.7983
    Sigma_Rock(24) = 0.8411
    Sigma_Rock(25) = 0.8766
    Sigma_Rock(26) = 0.859
    Sigma_Rock(27) = 0.8055
    Sigma_Rock(28) = 0.7654


    'Coefficients For Soil
    c1_Soil(1) = -0.9
    c1_Soil(2) = -2.2
    c1_Soil(3) = -2.29
    c1_Soil(4) = -2.34
    c1_Soil(5) = -2.215
    c1_Soil(6) = -1.895
    c1_Soil(7) = -1.11
    c1_Soil(8) = -0.21
    c1_Soil(9) = -0.055
    c1_Soil(10) = 0.055
    c1_Soil(11) = -0.04
    c1_Soil(12) = -0.34
    c1_Soil(13) = -0.8
    c1_Soil(14) = -1.575
    c1_Soil(15) = -3.01
    c1_Soil(16) = -3.68
    c1_Soil(17) = -4.25
    c1_Soil(18) = -4.72
    c1_Soil(19) = -5.22
    c1_Soil(20) = -5.7
    c1_Soil(21) = -6.45
    c1_Soil(22) = -7.25
    c1_Soil(23) = -8.15
    c1_Soil(24) = -10.3
    c1_Soil(25) = -11.62
    c1_Soil(26) = -12.63
    c1_Soil(27) = -13.42
    c1_Soil(28) = -13.75

    c2_Soil(1) = 1.0
    c2_Soil(2) = 1.085
    c2_Soil(3) = 1.085
    c2_Soil(4) = 1.095
    c2_Soil(5) = 1.09
    c2_Soil(6) = 1.055
    c2_Soil(7) = 1.01
    c2_Soil(8) = 0.945
    c2_Soil(9) = 0.92
    c2_Soil(10) = 0.935
    c2_Soil(11) = 0.955
    c2_Soil(12) = 1.02
    c2_Soil(13) = 1.045
    c2_Soil(14) = 1.12
    c2_Soil(15) = 1.315
    c2_Soil(16) = 1.38
    c2_Soil(17) = 1.415
    c2_Soil(18) = 1.43
    c2_Soil(19) = 1.455
    c2_Soil(20) = 1.47
    c2_Soil(21) = 1.5
    c2_Soil(22) = 1.565
    c2_Soil(23) = 1.605
    c2_Soil(24) = 1.8
    c2_Soil(25) = 1.86
    c2_Soil(26) = 1.89
    c2_Soil(27) = 1.87
    c2_Soil(28) = 1.835

    c3_Soil(1) = -1.9
    c3_Soil(2) = -1.75
    c3_Soil(3) = -1.73
    c3_Soil(4) = -1.72
    c3_Soil(5) = -1.73
    c3_Soil(6) = -1.755
    c3_Soil(7) = -1.835
    c3_Soil(8) = -1.89
    c3_Soil(9) = -1.88
    c3_Soil(10) = -1.895
    c3_Soil(11) = -1.88
    c3_Soil(12) = -1.885
    c3_Soil(13) = -1.82
    c3_Soil(14) = -1.755
    c3_Soil(15) = -1.695
    c3_Soil(16) = -1.66
    c3_Soil(17) = -1.6
    c3_Soil(18) = -1.545
    c3_Soil(19) = -1.49
    c3_Soil(20) = -1.445
    c3_Soil(21) = -1.38
    c3_Soil(22) = -1.325
    c3_Soil(23) = -1.235
    c3_Soil(24) = -1.165
    c3_Soil(25) = -1.07
    c3_Soil(26) = -1.06
    c3_Soil(27) = -0.99
    c3_Soil(28) = -0.975

    Sigma_Soil(1) = 0.6277
    Sigma_Soil(2) = 0.58
    Sigma_Soil(3) = 0.573
    Sigma_Soil(4) = 0.5774
    Sigma_Soil(5) = 0.5808
    Sigma_Soil(6) = 0.5937
    Sigma_Soil(7) = 0.6123
    Sigma_Soil(8) = 0.6481
    Sigma_Soil(9) = 0.6535
    Sigma_Soil(10) = 0.6585
    Sigma_Soil(11) = 0.6595
    Sigma_Soil(12) = 0.668
    Sigma_Soil(13) = 0.6565
    Sigma_Soil(14) = 0.6465
    Sigma_Soil(15) = 0.6661
    Sigma_Soil(16) = 0.6876
    Sigma_Soil(17) = 0.7002
    Sigma_Soil(18) = 0.7092
    Sigma_Soil(19) = 0.7122
    Sigma_Soil(20) = 0.728
    Sigma_Soil(21) = 0.7752
    Sigma_Soil(22) = 0.7931
    Sigma_Soil(23) = 0.8158
    Sigma_Soil(24) = 0.8356
    Sigma_Soil(25) = 0.8474
    Sigma_Soil(26) = 0.8367
    Sigma_Soil(27) = 0.7937
    Sigma_Soil(28) = 0.7468

  End Sub


  ''' <summary>
  ''' The shared tables are already filled here, so this constructor only adds the user-selectable
  ''' parameters and the period list.
  ''' </summary>
  Public Sub New()
    MyBase.New()

    Dim lista As New Hashtable
    Dim tmpParameter As Parameters.ParEnumerated

    lista.Clear()
    ' The numeric keys are what the calculation later reads back as IdModelo. Interface (0) leaves
    ' the equation unchanged, and Inslab (1) adds c7 to the logarithm.
    lista.Add(0, "Interface")
    lista.Add(1, "Inslab")
    tmpParameter = New Parameters.ParEnumerated(mvarParname(0), lista, 0, "")
    mvarParameters.Add(tmpParameter.Name, tmpParameter)
    lista.Clear()

    ' Key 0 selects the rock branch. The calculation sends any other value to the soil branch.
    lista.Add(0, "Rock")
    lista.Add(1, "Soil")
    tmpParameter = New Parameters.ParEnumerated(mvarParname(1), lista, 0, "")
    mvarParameters.Add(tmpParameter.Name, tmpParameter)


    ' The period array shares the 0..28 bounds of the coefficient tables, and slot 1 onward holds
    ' the periods in table order.
    ReDim mvarPeriodo(numPer)

    mvarPeriodo(1) = 0.0
    mvarPeriodo(2) = 0.01
    mvarPeriodo(3) = 0.02
    mvarPeriodo(4) = 0.03
    mvarPeriodo(5) = 0.04
    mvarPeriodo(6) = 0.05
    mvarPeriodo(7) = 0.06
    mvarPeriodo(8) = 0.09
    mvarPeriodo(9) = 0.1
    mvarPeriodo(10) = 0.12
    mvarPeriodo(11) = 0.15
    mvarPeriodo(12) = 0.17
    mvarPeriodo(13) = 0.2
    mvarPeriodo(14) = 0.24
    mvarPeriodo(15) = 0.3
    mvarPeriodo(16) = 0.36
    mvarPeriodo(17) = 0.4
    mvarPeriodo(18) = 0.46
    mvarPeriodo(19) = 0.5
    mvarPeriodo(20) = 0.6
    mvarPeriodo(21) = 0.75
    mvarPeriodo(22) = 0.85
    mvarPeriodo(23) = 1.0
    mvarPeriodo(24) = 1.5
    mvarPeriodo(25) = 2.0
    mvarPeriodo(26) = 3.0
    mvarPeriodo(27) = 4.0
    mvarPeriodo(28) = 5.0

  End Sub


  Public ReadOnly Property TectonicRegion As Enumeraciones.Enumeraciones.TectonicRegime Implements IAttenuationModel.TectonicRegion
    Get
      Return Enumeraciones.Enumeraciones.TectonicRegime.Subduction
    End Get
  End Property

  Public ReadOnly Property BriefDescription As String Implements IAttenuationModel.BriefDescription
    Get
      Return "Model by Lin and Lee (2008) for subduction zone earthquakes that occur in northeastern Taiwan"
    End Get
  End Property

  Public ReadOnly Property DistanceType As Enumeraciones.Enumeraciones.TipoDistancia Implements IAttenuationModel.DistanceType
    Get
      ' Matches the distance that getAccelerationIndexedPeriod requests from the hypocenter, so
      ' the reported type and the one actually used agree.
      Return Enumeraciones.Enumeraciones.TipoDistancia.Focal
    End Get
  End Property

  ''' <summary>
  ''' The limits of 20 to 250 for distance and 4 to 8 for magnitude are only reported here.
  ''' getAccelerationIndexedPeriod does not clamp its inputs to them.
  ''' </summary>
  Public ReadOnly Property MaximumValidDistance As Double Implements IAttenuationModel.MaximumValidDistance
    Get
      Return 250
    End Get
  End Property

  Public ReadOnly Property MaximumValidMagnitude As Double Implements IAttenuationModel.MaximumValidMagnitude
    Get
      Return 8.0
    End Get
  End Property

  Public ReadOnly Property MinimumValidDistance As Double Implements IAttenuationModel.MinimumValidDistance
    Get
      Return (20)
    End Get
  End Property

  Public ReadOnly Property MinimumValidMagnitude As Double Implements IAttenuationModel.MinimumValidMagnitude
    Get
      Return 4.0
    End Get
  End Property

  Public ReadOnly Property OriginalUnits As String Implements IAttenuationModel.OriginalUnits
    Get
      ' The median computed by the calculation is in these units, because exponentiating the
      ' equation gives acceleration directly.
      Return "g"
    End Get
  End Property

  Public ReadOnly Property PhysicalDimension As NewAttenuation.DimensionClasses.Dimensione Implements IAttenuationModel.PhysicalDimension
    Get
      Return New NewAttenuation.DimensionClasses.Acceleration
    End Get
  End Property

  Public ReadOnly Property ResidualDistribution As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
    Get
      Return TipoDistribucion.Lognormal
    End Get
  End Property

  Public ReadOnly Property ShortName As String Implements IAttenuationModel.ShortName
    Get
      Return "Lin and Lee (2008)"
    End Get
  End Property

  Protected mvarUserName As String = ""

  ''' <summary>
  ''' Rock example with I=1, Mw 6, RHypo 50, depth 30 and Interface: c4·exp(c5·6) ≈ 22.94, and
  ''' ln(72.94) ≈ 4.290. Then −2.5 + 7.23 − 8.172 + 0.225 = −3.217, which gives a median of about
  ''' 0.040 with dispersion 0.5268. Choosing Inslab adds 0.275 and raises the median to about 0.053.
  ''' </summary>
  Public Overrides Function getAccelerationIndexedPeriod(I As Integer, Site As Crisis.Geometry.PointType, hypocenter As Seismicity.Hypocenter) As VariableAleatoria
    Dim IdModelo As Integer
    Dim idsoil As Integer
    Dim mw As Double
    Dim SuelSigma As Double
    Dim profun As Double
    Dim X As Double
    Dim RHypo As Double
    Dim RES As VariableAleatoria

    mw = hypocenter.Magnitud
    ' Depth enters the equation linearly. c6 is positive for both site types, so deeper events
    ' raise the median.
    profun = hypocenter.GetProf(Site)

    RHypo = hypocenter.GetDistance(Site, Enumeraciones.Enumeraciones.TipoDistancia.Focal)

    ' The parameters are read on every call rather than cached, so a mechanism or soil change made
    ' after construction affects the next evaluation.
    IdModelo = CInt(CType(mvarParameters.Item(mvarParname(0)), Parameters.ParEnumerated).Value)
    idsoil = CInt(CType(mvarParameters.Item(mvarParname(1)), Parameters.ParEnumerated).Value)

    X = 0.0
    SuelSigma = 0.0
    ' Only exactly 0 selects rock, so any other stored value falls through to the soil
    ' coefficients.
    If idsoil = 0 Then
      ' The near-source term keeps the logarithm's argument well above zero even when RHypo is 0.
      ' At Mw 6 it is already about 22.9, and it grows with magnitude, which flattens motion close
      ' to large events.
      X = c1_Rock(I) + c2_Rock(I) * mw + c3_Rock(I) * Math.Log(RHypo + coefC4_Rock * Math.Exp(coefC5_Rock * mw)) + coefC6_Rock * profun + coefC7_Rock * IdModelo
      ' Converts the natural-log prediction into the median acceleration that is stored as
      ' Central.
      X = Math.Exp(X)

      SuelSigma = Sigma_Rock(I)

    Else
      ' Same form as the rock branch, with soil constants. At Mw 6 the near-source term is about
      ' 0.99178·exp(3.158) ≈ 23.3.
      X = c1_Soil(I) + c2_Soil(I) * mw + c3_Soil(I) * Math.Log(RHypo + coefC4_Soil * Math.Exp(coefC5_Soil * mw)) + coefC6_Soil * profun + coefC7_Soil * IdModelo
      X = Math.Exp(X)

      SuelSigma = Sigma_Soil(I)

    End If

    ' Central holds the median and Dispersion holds the sigma for the same index I, so both values
    ' always describe the same period and site branch.
    RES = New VariableAleatoria(TipoDistribucion.Lognormal)
    RES.Central = X
    RES.Dispersion = SuelSigma
    Return RES

  End Function


End Class
