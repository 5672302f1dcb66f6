' Computes a lognormal ground-motion estimate for one of twenty-one tabulated periods from
' magnitude, rupture distance, depth and two user-chosen enumerated parameters: soil class and
' source mechanism. The instance constructor registers both parameters in mvarParameters under the
' names held in mvarNombreParametro and fills the period list. getAccelerationIndexedPeriod reads
' the chosen values back through Parameter using the same names, so names and lookups must stay in
' step. The shared constructor fills the coefficient tables once, indexed 1 to 21 in the same
' order as mvarPeriodo. The median is the exponential of the summed magnitude, distance, depth,
' mechanism and site terms, and SigmaT supplies the dispersion.
Imports WELTEZO.RandomFunctions
Imports Crisis2008.Enumeraciones
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis.Geometry

Public Class ZhaoEtAl2006
  Inherits Crisis2008.NewAttenuation.AttenuationClasses.BaseAttenuation
  Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel

#Region "Class Atributtes"
  ' Coeficientes del modelo para cada periodo
  Private Shared a(21), b(21), c(21), d(21), e(21) As Double
  ''' <summary>
  ''' Every table has entry 0 unused and one entry per period index 1 to 21. a feeds the magnitude
  ''' term; b, c and d the distance term; e the depth term; Si, SS, SSL and Sr the mechanism term;
  ''' Ch and C1 to C4 the site term; and SigmaT the dispersion.
  ''' </summary>
  Private Shared Sr(21), Si(21), SS(21), SSL(21) As Double
  Private Shared Ch(21), C1(21), C2(21), C3(21), C4(21) As Double
  Private Shared SigmaT(21) As Double
#End Region

#Region "Shared Atributos"
  ''' <summary>
  ''' Runs once, before the class is first used, so every instance shares these values. Instances
  ''' are not serializable here, but the tables would not travel with an instance anyway, because
  ''' they are Shared.
  ''' </summary>
  Shared Sub New()

    a(1) = 1.101
    a(2) = 1.076
    a(3) = 1.118
    a(4) = 1.134
    a(5) = 1.147
    a(6) = 1.149
    a(7) = 1.163
    a(8) = 1.2
    a(9) = 1.25
    a(10) = 1.293
    a(11) = 1.336
    a(12) = 1.386
    a(13) = 1.433
    a(14) = 1.479
    a(15) = 1.551
    a(16) = 1.621
    a(17) = 1.694
    a(18) = 1.748
    a(19) = 1.759
    a(20) = 1.826
    a(21) = 1.825

    ' Each block below sets b, c, d, e and the four mechanism coefficients for one period index.
    ' Si is 0 up to index 7.
    b(1) = -0.00564
    c(1) = 0.0055
    d(1) = 1.08
    e(1) = 0.01412
    Sr(1) = 0.251
    Si(1) = 0
    SS(1) = 2.607
    SSL(1) = -0.528

    b(2) = -0.00671
    c(2) = 0.0075
    d(2) = 1.06
    e(2) = 0.01463
    Sr(2) = 0.251
    Si(2) = 0
    SS(2) = 2.764
    SSL(2) = -0.551

    b(3) = -0.00787
    c(3) = 0.009
    d(3) = 1.083
    e(3) = 0.01423
    Sr(3) = 0.24
    Si(3) = 0
    SS(3) = 2.156
    SSL(3) = -0.42

    b(4) = -0.00722
    c(4) = 0.01
    d(4) = 1.053
    e(4) = 0.01509
    Sr(4) = 0.251
    Si(4) = 0
    SS(4) = 2.161
    SSL(4) = -0.431

    b(5) = -0.00659
    c(5) = 0.012
    d(5) = 1.014
    e(5) = 0.01462
    Sr(5) = 0.26
    Si(5) = 0
    SS(5) = 1.901
    SSL(5) = -0.372

    b(6) = -0.0059
    c(6) = 0.014
    d(6) = 0.966
    e(6) = 0.01459
    Sr(6) = 0.269
    Si(6) = 0
    SS(6) = 1.814
    SSL(6) = -0.36

    b(7) = -0.0052
    c(7) = 0.015
    d(7) = 0.934
    e(7) = 0.01458
    Sr(7) = 0.259
    Si(7) = 0
    SS(7) = 2.181
    SSL(7) = -0.45

    b(8) = -0.00422
    c(8) = 0.01
    d(8) = 0.959
    e(8) = 0.01257
    Sr(8) = 0.248
    Si(8) = -0.041
    SS(8) = 2.432
    SSL(8) = -0.506

    b(9) = -0.00338
    c(9) = 0.006
    d(9) = 1.008
    e(9) = 0.01114
    Sr(9) = 0.247
    Si(9) = -0.053
    SS(9) = 2.629
    SSL(9) = -0.554

    b(10) = -0.00282
    c(10) = 0.003
    d(10) = 1.088
    e(10) = 0.01019
    Sr(10) = 0.233
    Si(10) = -0.103
    SS(10) = 2.702
    SSL(10) = -0.575

    b(11) = -0.00258
    c(11) = 0.0025
    d(11) = 1.084
    e(11) = 0.00979
    Sr(11) = 0.22
    Si(11) = -0.146
    SS(11) = 2.654
    SSL(11) = -0.572

    b(12) = -0.00242
    c(12) = 0.0022
    d(12) = 1.088
    e(12) = 0.00944
    Sr(12) = 0.232
    Si(12) = -0.164
    SS(12) = 2.48
    SSL(12) = -0.54

    b(13) = -0.00232
    c(13) = 0.002
    d(13) = 1.109
    e(13) = 0.00972
    Sr(13) = 0.22
    Si(13) = -0.206
    SS(13) = 2.332
    SSL(13) = -0.522

    b(14) = -0.0022
    c(14) = 0.002
    d(14) = 1.115
    e(14) = 0.01005
    Sr(14) = 0.211
    Si(14) = -0.239
    SS(14) = 2.233
    SSL(14) = -0.509

    b(15) = -0.00207
    c(15) = 0.002
    d(15) = 1.083
    e(15) = 0.01003
    Sr(15) = 0.251
    Si(15) = -0.256
    SS(15) = 2.029
    SSL(15) = -0.469

    b(16) = -0.00224
    c(16) = 0.002
    d(16) = 1.091
    e(16) = 0.00928
    Sr(16) = 0.248
    Si(16) = -0.306
    SS(16) = 1.589
    SSL(16) = -0.379

    b(17) = -0.00201
    c(17) = 0.0025
    d(17) = 1.055
    e(17) = 0.00833
    Sr(17) = 0.263
    Si(17) = -0.321
    SS(17) = 0.966
    SSL(17) = -0.248

    b(18) = -0.00187
    c(18) = 0.0028
    d(18) = 1.052
    e(18) = 0.00776
    Sr(18) = 0.262
    Si(18) = -0.337
    SS(18) = 0.789
    SSL(18) = -0.221

    b(19) = -0.00147
    c(19) = 0.0032
    d(19) = 1.025
    e(19) = 0.00644
    Sr(19) = 0.307
    Si(19) = -0.331
    SS(19) = 1.037
    SSL(19) = -0.263

    b(20) = -0.00195
    c(20) = 0.004
    d(20) = 1.044
    e(20) = 0.0059
    Sr(20) = 0.353
    Si(20) = -0.39
    SS(20) = 0.561
    SSL(20) = -0.169

    b(21) = -0.00237
    c(21) = 0.005
    d(21) = 1.065
    e(21) = 0.0051
    Sr(21) = 0.248
    Si(21) = -0.498
    SS(21) = 0.225
    SSL(21) = -0.12

    'Módulo H
    Ch(1) = 0.293
    ' One block per period index, with the five site coefficients. Soil value 1 picks Ch, and
    ' values 2 to 5 pick C1 to C4.
    C1(1) = 1.111
    C2(1) = 1.344
    C3(1) = 1.355
    C4(1) = 1.42

    Ch(2) = 0.939
    C1(2) = 1.684
    C2(2) = 1.793
    C3(2) = 1.747
    C4(2) = 1.814

    Ch(3) = 1.499
    C1(3) = 2.061
    C2(3) = 2.135
    C3(3) = 2.031
    C4(3) = 2.082

    Ch(4) = 1.462
    C1(4) = 1.916
    C2(4) = 2.168
    C3(4) = 2.052
    C4(4) = 2.113

    Ch(5) = 1.28
    C1(5) = 1.669
    C2(5) = 2.085
    C3(5) = 2.001
    C4(5) = 2.03

    Ch(6) = 1.121
    C1(6) = 1.468
    C2(6) = 1.942
    C3(6) = 1.941
    C4(6) = 1.937

    Ch(7) = 0.852
    C1(7) = 1.172
    C2(7) = 1.683
    C3(7) = 1.808
    C4(7) = 1.77

    Ch(8) = 0.365
    C1(8) = 0.655
    C2(8) = 1.127
    C3(8) = 1.482
    C4(8) = 1.397

    Ch(9) = -0.207
    C1(9) = 0.071
    C2(9) = 0.515
    C3(9) = 0.934
    C4(9) = 0.955

    Ch(10) = -0.705
    C1(10) = -0.429
    C2(10) = -0.003
    C3(10) = 0.394
    C4(10) = 0.559

    Ch(11) = -1.144
    C1(11) = -0.866
    C2(11) = -0.449
    C3(11) = -0.111
    C4(11) = 0.188

    Ch(12) = -1.609
    C1(12) = -1.325
    C2(12) = -0.928
    C3(12) = -0.62
    C4(12) = -0.246

    Ch(13) = -2.023
    C1(13) = -1.732
    C2(13) = -1.349
    C3(13) = -1.066
    C4(13) = -0.643

    Ch(14) = -2.451
    C1(14) = -2.152
    C2(14) = -1.776
    C3(14) = -1.523
    C4(14) = -1.084

    Ch(15) = -3.243
    C1(15) = -2.923
    C2(15) = -2.542
    C3(15) = -2.327
    C4(15) = -1.936

    Ch(16) = -3.888
    C1(16) = -3.548
    C2(16) = -3.169
    C3(16) = -2.979
    C4(16) = -2.661

    Ch(17) = -4.783
    C1(17) = -4.41
    C2(17) = -4.039
    C3(17) = -3.871
    C4(17) = -3.64

    Ch(18) = -5.444
    C1(18) = -5.049
    C2(18) = -4.698
    C3(18) = -4.496
    C4(18) = -4.341

    Ch(19) = -5.839
    C1(19) = -5.431
    C2(19) = -5.089
    C3(19) = -4.893
    C4(19) = -4.758

    Ch(20) = -6.598
    C1(20) = -6.181
    C2(20) = -5.882
    C3(20) = -5.698
    C4(20) = -5.588

    Ch(21) = -6.752
    C1(21) = -6.347
    C2(21) = -6.051
    C3(21) = -5.873
    C4(21) = -5.798

    ' Standar deviation
    SigmaT(1) = 0.723
    ' Used unchanged as the dispersion for the matching period index, regardless of magnitude,
    ' distance or parameters.
    SigmaT(2) = 0.779
    SigmaT(3) = 0.849
    SigmaT(4) = 0.839
    SigmaT(5) = 0.811
    SigmaT(6) = 0.786
    SigmaT(7) = 0.77
    SigmaT(8) = 0.766
    SigmaT(9) = 0.76
    SigmaT(10) = 0.766
    SigmaT(11) = 0.769
    SigmaT(12) = 0.77
    SigmaT(13) = 0.771
    SigmaT(14) = 0.775
    SigmaT(15) = 0.773
    SigmaT(16) = 0.779
    SigmaT(17) = 0.787
    SigmaT(18) = 0.786
    SigmaT(19) = 0.776
    SigmaT(20) = 0.751
    SigmaT(21) = 0.745

  End Sub
#End Region

#Region "Atributos propios de la instancia de la clase"
  'Atributos propios de la instancia de la clase
  Private mvarNombreParametro(2) As String 'For arrays that start with one
#End Region

#Region "Parameters initialization"
  Public Sub New()
    ' These strings are both the names under which the parameters are registered and the keys
    ' getAccelerationIndexedPeriod passes to Parameter. Changing one without the other breaks the
    ' lookup.
    mvarNombreParametro(1) = "Soil type"
    mvarNombreParametro(2) = "Source mechanism"

    Dim ListOfParameterValues As New Hashtable
    'Parámetro suelo
    ListOfParameterValues.Clear()
    ' Keys 1 to 5 are the integers that the site Select Case in getAccelerationIndexedPeriod
    ' branches on, so their order fixes which coefficient table each label selects.
    ListOfParameterValues.Add(1, "Vs30 > 1100 m/s")
    ListOfParameterValues.Add(2, "Vs30 > 600 m/s")
    ListOfParameterValues.Add(3, "300 < Vs30 <= 600 m/s")
    ListOfParameterValues.Add(4, "200 < Vs30 <= 300 m/s")
    ListOfParameterValues.Add(5, "Vs30<=200 m/s")
    Dim mipar1 As New Parametros.Parameters.ParEnumerated(mvarNombreParametro(1), ListOfParameterValues, 1, "")

    'Parámetro mecanismo
    ListOfParameterValues.Clear()
    ' Keys 1 to 4 are the integers the mechanism Select Case branches on. Key 4 adds no mechanism
    ' term.
    ListOfParameterValues.Add(1, "Interface")
    ListOfParameterValues.Add(2, "Intraslab")
    ListOfParameterValues.Add(3, "Crustal reverse")
    ListOfParameterValues.Add(4, "Crustal (other)")
    Dim mipar2 As New Parametros.Parameters.ParEnumerated(mvarNombreParametro(2), ListOfParameterValues, 1, "")

    ' Adding the same name twice to the collection would fail, so each parameter needs a distinct
    ' name.
    mvarParameters.Add(mipar1.Name, mipar1) 'Se obliga que mvParameters incluya los parámetros
    mvarParameters.Add(mipar2.Name, mipar2)

    ' Indices 1 to 21 line up with the coefficient tables; index 0 is left unset.
    ReDim mvarPeriodo(21)
    mvarPeriodo(1) = 0
    mvarPeriodo(2) = 0.05
    mvarPeriodo(3) = 0.1
    mvarPeriodo(4) = 0.15
    mvarPeriodo(5) = 0.2
    mvarPeriodo(6) = 0.25
    mvarPeriodo(7) = 0.3
    mvarPeriodo(8) = 0.4
    mvarPeriodo(9) = 0.5
    mvarPeriodo(10) = 0.6
    mvarPeriodo(11) = 0.7
    mvarPeriodo(12) = 0.8
    mvarPeriodo(13) = 0.9
    mvarPeriodo(14) = 1
    mvarPeriodo(15) = 1.25
    mvarPeriodo(16) = 1.5
    mvarPeriodo(17) = 2
    mvarPeriodo(18) = 2.5
    mvarPeriodo(19) = 3
    mvarPeriodo(20) = 4
    mvarPeriodo(21) = 5
  End Sub
#End Region

#Region "Bibliographic Data"
  Public ReadOnly Property TectonicRegion() As Enumeraciones.Enumeraciones.TectonicRegime Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.TectonicRegion
    Get
      Return Enumeraciones.Enumeraciones.TectonicRegime.Subduction
    End Get
  End Property
  Public ReadOnly Property ShortName() As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.ShortName
    Get
      Return "ZhaoEtAl2006"
    End Get
  End Property

  Public ReadOnly Property BriefDescription() As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.BriefDescription
    Get 'Descripción breve del modelo
      Return "Zhao et al 2006"
    End Get
  End Property
#End Region

#Region "Ranges of validity"
  Public ReadOnly Property DistanceType() As Enumeraciones.Enumeraciones.TipoDistancia Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.DistanceType
    Get
      ' Matches the distance getAccelerationIndexedPeriod requests from the hypocenter.
      DistanceType = Enumeraciones.Enumeraciones.TipoDistancia.Rrup
    End Get
  End Property
#End Region

#Region "Functions"
  Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal SiteKn As PointType, ByVal hypocenter As Seismicity.Hypocenter) As VariableAleatoria

    Dim Rrup As Double = hypocenter.GetDistance(SiteKn, Enumeraciones.Enumeraciones.TipoDistancia.Rrup)
    ' Depth drives the depth term only from 15 upward, and it is capped at 125.
    Dim Prof As Double = hypocenter.GetProf(SiteKn)
    Dim A1, A2 As Double
    Dim F_H As Double
    Dim SL As Double
    Dim Rref As Double
    ' Fmech receives the magnitude term a(I)*M, for example 1.101*7 = 7.707 for I = 1 and M = 7.
    Dim Fmech As Double

    ' Magnitude scaling
    Fmech = a(I) * hypocenter.Magnitud

    ' Distance scaling 
    Rref = Rrup + c(I) * Math.Exp(d(I) * (hypocenter.Magnitud))
    ' Example, I = 1, M = 7, Rrup = 50: c*exp(d*M) = 0.0055*exp(7.56) = 10.56, so Rref = 60.56.
    ' Then F_H = -0.00564*50 - ln(60.56) = -0.282 - 4.104 = -4.386.
    F_H = b(I) * Rrup - (Math.Log(Rref))

    'Depth scaling for Intraslab, eq. 13 pg. 912
    'FDepth
    A1 = 15
    ' Caps the depth at 125, so deeper sources add no further depth term.
    A2 = Math.Min(125, Prof)
    Dim Flag, Flag1, Flag2, Flag3, Flag4 As Double

    ' Flag zeroes the term for depths shallower than 15, which also keeps the negative A2 - A1
    ' from contributing.
    Flag = 0
    If (Prof < A1) Then 'this 0 or 1,  but on Ground-Motion and the Variability of Ground-Motion
      Flag = 0 'Prediction Models. Linear without constant, Eq 3, pg 2491, this is a constant.
    Else
      Flag = 1
    End If
    ' Example, I = 1, depth 50: 0.01412*(50 - 15) = 0.494. At depth 200 the cap gives 0.01412*110
    ' = 1.553.
    SL = e(I) * (A2 - A1) * Flag

    Flag1 = 0
    Flag2 = 0
    Flag4 = 0
    Flag3 = 0

    Dim FSS As Double

    ' Only the flags of the chosen mechanism become non-zero, so the sum below picks up just that
    ' mechanism's coefficients. An unmatched value leaves all four flags at zero.
    Select Case CInt(Parameter(mvarNombreParametro(2)).Value)
      Case 1 ' Interface, pg 2503
        Flag1 = Si(I)
      Case 2 ' SS interface and SS large eq
        Flag2 = SS(I)
        Flag3 = SSL(I)
      Case 3 ' Crustal reverse
        Flag4 = Sr(I)
      Case 4 ' Crustal other
    End Select
    ' Math.Log(Rrup) is evaluated for every mechanism, so Rrup must be positive even when Flag3 is
    ' 0; the declared minimum distance is 0.4. For value 2, I = 1, Rrup = 50: 2.607 - 0.528*ln(50)
    ' = 2.607 - 2.066 = 0.541.
    FSS = Flag1 + Flag2 + Flag4 + Flag3 * Math.Log(Rrup)

    'Site conditions 
    Dim Fsite As Double = 0
    ' A soil value outside 1 to 5 matches no case, leaving Fsite at 0.
    Select Case CInt(Parameter(mvarNombreParametro(1)).Value)
      Case 1 'VS30 > 1100 m/s
        Fsite = Ch(I)
      Case 2 'VS30 > 600 m/s
        Fsite = C1(I)
      Case 3 ' 300 < VS30 <= 600 m/s
        Fsite = C2(I)
      Case 4 ' 200 < VS30 <= 300 m/s
        Fsite = C3(I)
      Case 5 ' 100 < VS30 <= 200 m/s
        Fsite = C4(I)
    End Select
    Dim vAc = New VariableAleatoria(TipoDistribucion.LogNormal)

    ' Example, I = 1, M = 7, Rrup = 50, depth 50, mechanism 4, soil 1: 0.494 + 7.707 - 4.386 + 0 +
    ' 0.293 = 4.108, so Central = exp(4.108) = 60.8.
    vAc.Central = Math.Exp(SL + Fmech + F_H + FSS + Fsite) 'according to the Paper it is in gals.... we need in g
    vAc.Dispersion = SigmaT(I)
    Return vAc
  End Function
#End Region

#Region "Non supported inherited"
  Public ReadOnly Property MaximumValidDistance() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
    Get
      ' Together with MinimumValidDistance, this bounds the rupture distances the model is
      ' declared valid for, from 0.4 to 300.
      MaximumValidDistance = 300
    End Get
  End Property

  Public ReadOnly Property MaximumValidMagnitude() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
    Get
      ' With MinimumValidMagnitude, gives a declared magnitude range of 5 to 8.4.
      MaximumValidMagnitude = 8.4
    End Get
  End Property


  Public ReadOnly Property MinimumValidDistance() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
    Get
      MinimumValidDistance = 0.4
    End Get
  End Property

  Public ReadOnly Property MinimumValidMagnitude() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
    Get
      MinimumValidMagnitude = 5
    End Get
  End Property

  Public ReadOnly Property OriginalUnits() As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.OriginalUnits
    Get
      ' Central is reported in gal, so callers that compare with other models must convert units
      ' themselves.
      OriginalUnits = "gal"
    End Get
  End Property

  Public ReadOnly Property PhysicalDimension() As Crisis2008.NewAttenuation.DimensionClasses.Dimensione Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.PhysicalDimension
    Get
      PhysicalDimension = New Acceleration
    End Get
  End Property

  Public ReadOnly Property ResidualDistribution() As WELTEZO.RandomFunctions.TipoDistribucion Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.ResidualDistribution
    Get
      Return WELTEZO.RandomFunctions.TipoDistribucion.LogNormal
    End Get
  End Property

#End Region

End Class
