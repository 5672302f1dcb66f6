Imports Crisis2008.Seismicity
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports WELTEZO.RandomFunctions
Imports Crisis.Geometry

' This code corresponds to the earthquake model from Garcia et al. (2005) for intraslab (subduction-zone)
' earthquakes, but with the ground-motion correction derived for intermediate-depth earthquakes in Laguna Verde
'    from Kanno et al. (2006).

<Serializable>  _
Public Class Garcia05LV
    Inherits BaseAttenuation
    Implements IAttenuationModel

    ''' <summary>
    ''' Highest period index. The arrays are dimensioned 0..NumPeriodo and only indices
    ''' 1..NumPeriodo are filled, so index 0 stays at zero.
    ''' </summary>
    Const NumPeriodo As Integer = 16

    ''' <summary>
    ''' Per-period coefficients of the base-10 median, indexed like mvarPeriodo; Coef_4 multiplies
    ''' log10 of the distance and is 1.0 at every period. Because these fields are Shared, they are
    ''' filled by the shared constructor rather than stored with a serialized instance.
    ''' </summary>
    Private Shared Coef_1() As Double
    Private Shared Coef_2() As Double
    Private Shared Coef_3() As Double
    Private Shared Coef_4() As Double
    Private Shared Coef_5() As Double
    ''' <summary>
    ''' Passed unchanged to the Dispersion of the returned variable.
    ''' </summary>
    Private Shared Coef_Sigma() As Double
    ''' <summary>
    ''' Per-period slope of the added distance term, applied as Cm(I) times the rupture distance in
    ''' base-10 log units. Every entry is negative, so the term lowers the median more as distance
    ''' grows.
    ''' </summary>
    Private Shared Cm() As Double

    Shared Sub New()
        ReDim Coef_1(NumPeriodo)
        ReDim Coef_2(NumPeriodo)
        ReDim Coef_3(NumPeriodo)
        ReDim Coef_4(NumPeriodo)
        ReDim Coef_5(NumPeriodo)
        ReDim Coef_Sigma(NumPeriodo)
        ReDim Cm(NumPeriodo)


        Coef_1(1) = -0.2
        Coef_2(1) = 0.59
        Coef_3(1) = -0.0039
        Coef_4(1) = 1.0
        Coef_5(1) = 0.008
        Coef_Sigma(1) = 0.645

        Coef_1(2) = 0.03
        Coef_2(2) = 0.59
        Coef_3(2) = -0.0043
        Coef_4(2) = 1.0
        Coef_5(2) = 0.007
        Coef_Sigma(2) = 0.737

        Coef_1(3) = 0.1
        Coef_2(3) = 0.58
        Coef_3(3) = -0.0043
        Coef_4(3) = 1.0
        Coef_5(3) = 0.008
        Coef_Sigma(3) = 0.783

        Coef_1(4) = 0.2
        Coef_2(4) = 0.57
        Coef_3(4) = -0.0043
        Coef_4(4) = 1.0
        Coef_5(4) = 0.008
        Coef_Sigma(4) = 0.783

        Coef_1(5) = 0.4
        Coef_2(5) = 0.55
        Coef_3(5) = -0.0041
        Coef_4(5) = 1.0
        Coef_5(5) = 0.008
        Coef_Sigma(5) = 0.76

        Coef_1(6) = 0.05
        Coef_2(6) = 0.59
        Coef_3(6) = -0.0037
        Coef_4(6) = 1.0
        Coef_5(6) = 0.007
        Coef_Sigma(6) = 0.645

        Coef_1(7) = -0.3
        Coef_2(7) = 0.63
        Coef_3(7) = -0.0033
        Coef_4(7) = 1.0
        Coef_5(7) = 0.005
        Coef_Sigma(7) = 0.645

        Coef_1(8) = -0.6
        Coef_2(8) = 0.64
        Coef_3(8) = -0.0028
        Coef_4(8) = 1.0
        Coef_5(8) = 0.005
        Coef_Sigma(8) = 0.622

        Coef_1(9) = -0.8
        Coef_2(9) = 0.67
        Coef_3(9) = -0.0024
        Coef_4(9) = 1.0
        Coef_5(9) = 0.004
        Coef_Sigma(9) = 0.599

        Coef_1(10) = -1.3
        Coef_2(10) = 0.71
        Coef_3(10) = -0.002
        Coef_4(10) = 1.0
        Coef_5(10) = 0.004
        Coef_Sigma(10) = 0.622

        Coef_1(11) = -1.7
        Coef_2(11) = 0.75
        Coef_3(11) = -0.0017
        Coef_4(11) = 1.0
        Coef_5(11) = 0.003
        Coef_Sigma(11) = 0.645

        Coef_1(12) = -2.3
        Coef_2(12) = 0.81
        Coef_3(12) = -0.0014
        Coef_4(12) = 1.0
        Coef_5(12) = 0.002
        Coef_Sigma(12) = 0.645

        Coef_1(13) = -2.7
        Coef_2(13) = 0.85
        Coef_3(13) = -0.0012
        Coef_4(13) = 1.0
        Coef_5(13) = 0.001
        Coef_Sigma(13) = 0.599

        Coef_1(14) = -3.3
        Coef_2(14) = 0.89
        Coef_3(14) = -0.0009
        Coef_4(14) = 1.0
        Coef_5(14) = 0.001
        Coef_Sigma(14) = 0.599

        Coef_1(15) = -3.9
        Coef_2(15) = 0.94
        Coef_3(15) = -0.0008
        Coef_4(15) = 1.0
        Coef_5(15) = 0.001
        Coef_Sigma(15) = 0.576

        Coef_1(NumPeriodo) = -4.3
        Coef_2(NumPeriodo) = 0.97
        Coef_3(NumPeriodo) = -0.0007
        Coef_4(NumPeriodo) = 1.0
        Coef_5(NumPeriodo) = 0.001
        Coef_Sigma(NumPeriodo) = 0.576

        Cm(1) = -0.007183405
        Cm(2) = -0.007424549
        Cm(3) = -0.007628148
        Cm(4) = -0.007718496
        Cm(5) = -0.007605034
        Cm(6) = -0.006510148
        Cm(7) = -0.0061687
        Cm(8) = -0.00603903
        Cm(9) = -0.006114044
        Cm(10) = -0.006026285
        Cm(11) = -0.006218414
        Cm(12) = -0.006240585
        Cm(13) = -0.00642834
        Cm(14) = -0.006573726
        Cm(15) = -0.006467926
        Cm(NumPeriodo) = -0.006513132
    End Sub

    ''' <summary>
    ''' Registers Eta under the key that getAccelerationIndexedPeriod reads back. mvarPeriodo(k) is
    ''' the period whose coefficients sit at index k of every shared table; index 1 is period 0.
    ''' </summary>
    Public Sub New()
        Dim Eta As New ParPrimitive("Eta", TipoParametro.TDouble, 0, 0.0, 1.0, Nothing)
        mvarParameters.Add("Eta", Eta)
        mvarUserName = "Empty name"
        ReDim mvarPeriodo(NumPeriodo)
        mvarPeriodo(1) = 0.0
        mvarPeriodo(2) = 0.04
        mvarPeriodo(3) = 0.05
        mvarPeriodo(4) = 0.075
        mvarPeriodo(5) = 0.1
        mvarPeriodo(6) = 0.2
        mvarPeriodo(7) = 0.3
        mvarPeriodo(8) = 0.4
        mvarPeriodo(9) = 0.5
        mvarPeriodo(10) = 0.752
        mvarPeriodo(11) = 1.0
        mvarPeriodo(12) = 1.493
        mvarPeriodo(13) = 2.0
        mvarPeriodo(14) = 3.0
        mvarPeriodo(15) = 4.0
        mvarPeriodo(NumPeriodo) = 5.0

    End Sub

    Public ReadOnly Property TectonicRegion() As TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Subduction
        End Get
    End Property

    Public ReadOnly Property ShortName() As String Implements IAttenuationModel.ShortName
        Get
            Return "García et al. (2005) modified LV"
        End Get
    End Property

    Public ReadOnly Property DistanceType() As TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            ' The same Rrup type is requested from the hypocenter inside
            ' getAccelerationIndexedPeriod.
            Return TipoDistancia.Rrup
        End Get
    End Property

    Public ReadOnly Property MinimumValidDistance() As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            Return 0.1
        End Get
    End Property

    Public ReadOnly Property MaximumValidDistance() As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            Return 400
        End Get
    End Property

    Public ReadOnly Property MaximumValidMagnitude() As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            Return 8
        End Get
    End Property

    Public ReadOnly Property MinimumValidMagnitude() As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            Return 5
        End Get
    End Property

    Public ReadOnly Property OriginalUnits() As String Implements IAttenuationModel.OriginalUnits
        Get
            ' Unit of Central, since 10 raised to log10Sa is in cm/s².
            Return "cm/s/s"
        End Get
    End Property

    Public ReadOnly Property BriefDescription() As String Implements IAttenuationModel.BriefDescription
        Get
            Return "Ground-motion prediction model for the horizontal spectral acceleration produced by intra-slab subduction earthquakes, obtained with intermediate-depth Mexican earthquakes. This version has been modified for the Laguna Verde Project"
        End Get
    End Property

    Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.LogNormal
        End Get
    End Property

    Public ReadOnly Property PhysicalDimension() As Dimensione Implements IAttenuationModel.PhysicalDimension
        Get
            Return New Acceleration
        End Get
    End Property

    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, _
            ByVal Site As PointType, ByVal hypocenter As Crisis2008.Seismicity.Hypocenter) As RandomFunctions.VariableAleatoria

        Dim Hs As Double
        Dim V As Double, Mag As Double, Rhypo As Double
        Dim Prof As Double

        Dim c2 As Double

        'Comment: the distance measure used by this attenuation model is hypocentral distance.
        Dim log10Sa As Double

        Mag = hypocenter.Magnitud

        c2 = 0.0

        Prof = hypocenter.GetProf(Site)

        Dim Dist As Double
        Dist = hypocenter.GetDistance(Site, TipoDistancia.Rrup)

        ' Magnitude-dependent length combined with the rupture distance in quadrature. At Mag 6 it
        ' is 0.0075 * 10^3.042 ≈ 8.26, so a Dist of 100 gives Rhypo ≈ 100.34.
        Hs = 0.0075 * Math.Pow(10, 0.507 * Mag)

        Rhypo = Math.Sqrt(Math.Pow(Dist, 2) + Math.Pow(Hs, 2))

        Dim Sa As VariableAleatoria = New VariableAleatoria(TipoDistribucion.LogNormal)

        ' Example for I = 1 with Mag 6, Rhypo ≈ 100.34 and Prof 60: -0.2 + 3.54 - 0.391 - 2.001 +
        ' 0.48 ≈ 1.427, or about 26.7 cm/s² before the Cm term.
        log10Sa = Coef_1(I) + Coef_2(I) * Mag + Coef_3(I) * Rhypo - Coef_4(I) * Math.Log10(Rhypo) + Coef_5(I) * Prof

        'log10Sa is in cm/s2

        c2 = CDbl(Parameter("Eta").Value)

        ' With Eta above zero, the Cm term applies only when Prof / Dist exceeds Eta. With Eta 0.5
        ' and Dist 100, Prof 60 gives a ratio of 0.6 and is corrected, while Prof 40 gives 0.4 and
        ' is left alone.
        If c2 > 0 Then

            Dim tt As Double
            tt = 0.0

            ' Avoids dividing by zero. A Dist of 0 leaves the ratio at 0, which never exceeds a
            ' positive Eta, so such a source is not corrected.
            If Dist > 0 Then
                tt = Prof / Dist
            End If

            If tt <= c2 Then

                'não precisa fazer nada
            Else
                log10Sa = log10Sa + Cm(I) * Dist
            End If

        Else
            ' With Eta of zero or less, the term always applies. With Cm(1) ≈ -0.00718 and Dist
            ' 100, log10Sa drops by 0.718, from 1.427 to 0.709, a median of about 5.1.
            log10Sa = log10Sa + Cm(I) * Dist
        End If

        ' Only the median moves with the Cm term; Dispersion comes from Coef_Sigma alone.
        Sa.Central = (Math.Pow(10, log10Sa))
        Sa.Dispersion = Coef_Sigma(I)

        Return Sa
    End Function


End Class
