' Implements a ground-motion attenuation model for the program's attenuation framework. Given a
' period index, a site and a hypocenter, it returns a lognormal random variable whose central
' value is the predicted amplitude in g and whose dispersion combines three sigma terms. A shared
' constructor fills the coefficient tables once. Their rows are the period indices 1 to 8 that
' match mvarPeriodo, and their columns are chosen from the region and magnitude-type parameters.
' The instance constructor registers those two parameters and the period list, and
' getAccelerationIndexedPeriod reads the parameters back on every call before evaluating the
' median and sigma terms.
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Parametros.FuentesLineales

<Serializable()> Public Class ToroEtAl97
    Inherits NewAttenuation.AttenuationClasses.BaseAttenuation
    Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel
    ''' <summary>
    ''' Median coefficient tables, indexed (period index 1 to 8, column mm 0 to 3); row 0 is
    ''' allocated but never filled, so it stays zero.
    ''' </summary>
    Private Shared c1(,) As Double
    Private Shared c2(,) As Double
    Private Shared c3(,) As Double
    Private Shared c4(,) As Double
    Private Shared c5(,) As Double
    Private Shared c6(,) As Double
    Private Shared c7(,) As Double
    ''' <summary>
    ''' Magnitude-dependent sigma values at magnitude 5, at mLimiteInf and at mLimit, indexed
    ''' (period index, magnitude type 0 or 1).
    ''' </summary>
    Private Shared vam50(,) As Double
    Private Shared vam55(,) As Double
    Private Shared vam80(,) As Double
    ''' <summary>
    ''' Distance-dependent sigma values at 5 km and 20 km, indexed (period index, magnitude type)
    ''' like the magnitude sigma tables.
    ''' </summary>
    Private Shared var05(,) As Double
    Private Shared var20(,) As Double
    ''' <summary>
    ''' Keys under which the constructor registers the two enumerated parameters and under which
    ''' getAccelerationIndexedPeriod reads them back, so registration and lookup always use the same
    ''' text.
    ''' </summary>
    Private Shared nomRegion As String = "Region"
    Private Shared nomMagnitude As String = "Magnitude type"
    ''' <summary>
    ''' Selected enumeration keys (0 or 1), overwritten from the parameters at the start of each
    ''' getAccelerationIndexedPeriod call before any table lookup.
    ''' </summary>
    Protected paramRegion As Integer
    Protected paramMagnitude As Integer

    ''' <summary>
    ''' Number of periods; the tables are sized to 8 directly, so a new period count would also need
    ''' every ReDim below and the table rows changed.
    ''' </summary>
    Private Shared numP As Integer = 8

    ''' <summary>
    ''' Runs once for the type before first use, so every instance shares the same tables. In c1 to
    ''' c7, columns 0 and 1 hold regions 0 and 1 with magnitude type 0, and columns 2 and 3 hold the
    ''' two regions with type 1, matching how mm is built.
    ''' </summary>
    Shared Sub New()

        ReDim c1(8, 3)
        ReDim c2(8, 3)
        ReDim c3(8, 3)
        ReDim c4(8, 3)
        ReDim c5(8, 3)
        ReDim c6(8, 3)
        ReDim c7(8, 3)
        ReDim vam50(8, 1)
        ReDim vam55(8, 1)
        ReDim vam80(8, 1)
        ReDim var05(8, 1)
        ReDim var20(8, 1)

        c1(1, 0) = 2.2 : c1(1, 1) = 2.91 : c1(1, 2) = 2.07 : c1(1, 3) = 2.8
        c1(2, 0) = 4.0 : c1(2, 1) = 4.81 : c1(2, 2) = 3.87 : c1(2, 3) = 4.68
        c1(3, 0) = 3.68 : c1(3, 1) = 5.19 : c1(3, 2) = 3.54 : c1(3, 3) = 5.08
        c1(4, 0) = 2.37 : c1(4, 1) = 5.08 : c1(4, 2) = 2.36 : c1(4, 3) = 4.65
        c1(5, 0) = 1.73 : c1(5, 1) = 3.1 : c1(5, 2) = 1.6 : c1(5, 3) = 3.0
        c1(6, 0) = 1.07 : c1(6, 1) = 1.64 : c1(6, 2) = 0.9 : c1(6, 3) = 1.49
        c1(7, 0) = 0.09 : c1(7, 1) = 0.24 : c1(7, 2) = -0.12 : c1(7, 3) = 0.06
        c1(8, 0) = -0.74 : c1(8, 1) = -0.81 : c1(8, 2) = -0.97 : c1(8, 3) = -1.01

        c2(1, 0) = 0.81 : c2(1, 1) = 0.92 : c2(1, 2) = 1.2 : c2(1, 3) = 1.31
        c2(2, 0) = 0.79 : c2(2, 1) = 0.91 : c2(2, 2) = 1.19 : c2(2, 3) = 1.3
        c2(3, 0) = 0.8 : c2(3, 1) = 0.91 : c2(3, 2) = 1.19 : c2(3, 3) = 1.29
        c2(4, 0) = 0.81 : c2(4, 1) = 1.0 : c2(4, 2) = 1.23 : c2(4, 3) = 1.3
        c2(5, 0) = 0.84 : c2(5, 1) = 0.92 : c2(5, 2) = 1.24 : c2(5, 3) = 1.31
        c2(6, 0) = 1.05 : c2(6, 1) = 1.06 : c2(6, 2) = 1.7 : c2(6, 3) = 1.74
        c2(7, 0) = 1.42 : c2(7, 1) = 1.31 : c2(7, 2) = 2.05 : c2(7, 3) = 1.97
        c2(8, 0) = 1.86 : c2(8, 1) = 1.72 : c2(8, 2) = 2.52 : c2(8, 3) = 2.38

        ' c3 is zero for period indices 1 to 5, so the quadratic magnitude term only acts at
        ' indices 6 to 8.
        c3(1, 0) = 0.0 : c3(1, 1) = 0.0 : c3(1, 2) = 0.0 : c3(1, 3) = 0.0
        c3(2, 0) = 0.0 : c3(2, 1) = 0.0 : c3(2, 2) = 0.0 : c3(2, 3) = 0.0
        c3(3, 0) = 0.0 : c3(3, 1) = 0.0 : c3(3, 2) = 0.0 : c3(3, 3) = 0.0
        c3(4, 0) = 0.0 : c3(4, 1) = 0.0 : c3(4, 2) = 0.0 : c3(4, 3) = 0.0
        c3(5, 0) = 0.0 : c3(5, 1) = 0.0 : c3(5, 2) = 0.0 : c3(5, 3) = 0.0
        c3(6, 0) = -0.1 : c3(6, 1) = -0.08 : c3(6, 2) = -0.26 : c3(6, 3) = -0.26
        c3(7, 0) = -0.2 : c3(7, 1) = -0.15 : c3(7, 2) = -0.34 : c3(7, 3) = -0.32
        c3(8, 0) = -0.31 : c3(8, 1) = -0.26 : c3(8, 2) = -0.47 : c3(8, 3) = -0.42

        c4(1, 0) = 1.27 : c4(1, 1) = 1.49 : c4(1, 2) = 1.28 : c4(1, 3) = 0.75
        c4(2, 0) = 1.57 : c4(2, 1) = 1.89 : c4(2, 2) = 1.58 : c4(2, 3) = 0.8
        c4(3, 0) = 1.46 : c4(3, 1) = 1.96 : c4(3, 2) = 1.46 : c4(3, 3) = 1.0
        c4(4, 0) = 1.1 : c4(4, 1) = 1.87 : c4(4, 2) = 1.12 : c4(4, 3) = 1.35
        c4(5, 0) = 0.98 : c4(5, 1) = 1.34 : c4(5, 2) = 0.98 : c4(5, 3) = 1.78
        c4(6, 0) = 0.93 : c4(6, 1) = 0.99 : c4(6, 2) = 0.94 : c4(6, 3) = 1.97
        c4(7, 0) = 0.9 : c4(7, 1) = 0.79 : c4(7, 2) = 0.9 : c4(7, 3) = 1.89
        c4(8, 0) = 0.92 : c4(8, 1) = 0.74 : c4(8, 2) = 0.93 : c4(8, 3) = 1.49

        c5(1, 0) = 1.16 : c5(1, 1) = 1.61 : c5(1, 2) = 1.23 : c5(1, 3) = 0.83
        c5(2, 0) = 1.83 : c5(2, 1) = 1.8 : c5(2, 2) = 1.9 : c5(2, 3) = 0.92
        c5(3, 0) = 1.77 : c5(3, 1) = 1.96 : c5(3, 2) = 1.84 : c5(3, 3) = 1.36
        c5(4, 0) = 1.02 : c5(4, 1) = 2.52 : c5(4, 2) = 1.05 : c5(4, 3) = 2.03
        c5(5, 0) = 0.66 : c5(5, 1) = 1.95 : c5(5, 2) = 0.74 : c5(5, 3) = 2.41
        c5(6, 0) = 0.56 : c5(6, 1) = 1.27 : c5(6, 2) = 0.65 : c5(6, 3) = 2.04
        c5(7, 0) = 0.49 : c5(7, 1) = 0.82 : c5(7, 2) = 0.59 : c5(7, 3) = 1.88
        c5(8, 0) = 0.46 : c5(8, 1) = 0.71 : c5(8, 2) = 0.6 : c5(8, 3) = 1.68

        c6(1, 0) = 0.0021 : c6(1, 1) = 0.0014 : c6(1, 2) = 0.0018 : c6(1, 3) = 0.0017
        c6(2, 0) = 0.0008 : c6(2, 1) = 0.0008 : c6(2, 2) = 0.0005 : c6(2, 3) = 0.0005
        c6(3, 0) = 0.0013 : c6(3, 1) = 0.0004 : c6(3, 2) = 0.001 : c6(3, 3) = 0.0
        c6(4, 0) = 0.004 : c6(4, 1) = 0.0002 : c6(4, 2) = 0.0043 : c6(4, 3) = 0.0
        c6(5, 0) = 0.0042 : c6(5, 1) = 0.0017 : c6(5, 2) = 0.0039 : c6(5, 3) = 0.0014
        c6(6, 0) = 0.0033 : c6(6, 1) = 0.0036 : c6(6, 2) = 0.003 : c6(6, 3) = 0.0032
        c6(7, 0) = 0.0023 : c6(7, 1) = 0.0034 : c6(7, 2) = 0.0019 : c6(7, 3) = 0.003
        c6(8, 0) = 0.0017 : c6(8, 1) = 0.0025 : c6(8, 2) = 0.0012 : c6(8, 3) = 0.0032

        ' c7 is combined in quadrature with the distance to form rmw; for example 9.3 with a 10 km
        ' distance gives about 13.66 km.
        c7(1, 0) = 9.3 : c7(1, 1) = 10.9 : c7(1, 2) = 9.3 : c7(1, 3) = 10.9
        c7(2, 0) = 11.1 : c7(2, 1) = 11.9 : c7(2, 2) = 11.1 : c7(2, 3) = 11.9
        c7(3, 0) = 10.5 : c7(3, 1) = 12.9 : c7(3, 2) = 10.5 : c7(3, 3) = 12.9
        c7(4, 0) = 8.3 : c7(4, 1) = 14.1 : c7(4, 2) = 8.5 : c7(4, 3) = 13.8
        c7(5, 0) = 7.5 : c7(5, 1) = 11.4 : c7(5, 2) = 7.5 : c7(5, 3) = 11.4
        c7(6, 0) = 7.1 : c7(6, 1) = 8.9 : c7(6, 2) = 7.2 : c7(6, 3) = 9.0
        c7(7, 0) = 6.8 : c7(7, 1) = 7.2 : c7(7, 2) = 6.8 : c7(7, 3) = 7.3
        c7(8, 0) = 6.9 : c7(8, 1) = 6.6 : c7(8, 2) = 7.0 : c7(8, 3) = 6.8

        vam50(1, 0) = 0.55 : vam50(1, 1) = 0.58
        vam50(2, 0) = 0.62 : vam50(2, 1) = 0.57
        vam50(3, 0) = 0.62 : vam50(3, 1) = 0.57
        vam50(4, 0) = 0.59 : vam50(4, 1) = 0.54
        vam50(5, 0) = 0.6 : vam50(5, 1) = 0.54
        vam50(6, 0) = 0.63 : vam50(6, 1) = 0.58
        vam50(7, 0) = 0.63 : vam50(7, 1) = 0.62
        vam50(8, 0) = 0.61 : vam50(8, 1) = 0.63

        vam55(1, 0) = 0.59 : vam55(1, 1) = 0.58
        vam55(2, 0) = 0.63 : vam55(2, 1) = 0.58
        vam55(3, 0) = 0.63 : vam55(3, 1) = 0.58
        vam55(4, 0) = 0.61 : vam55(4, 1) = 0.57
        vam55(5, 0) = 0.64 : vam55(5, 1) = 0.63
        vam55(6, 0) = 0.68 : vam55(6, 1) = 0.7
        vam55(7, 0) = 0.64 : vam55(7, 1) = 0.81
        vam55(8, 0) = 0.62 : vam55(8, 1) = 0.81

        vam80(1, 0) = 0.5 : vam80(1, 1) = 0.44
        vam80(2, 0) = 0.5 : vam80(2, 1) = 0.44
        vam80(3, 0) = 0.5 : vam80(3, 1) = 0.44
        vam80(4, 0) = 0.5 : vam80(4, 1) = 0.44
        vam80(5, 0) = 0.56 : vam80(5, 1) = 0.51
        vam80(6, 0) = 0.64 : vam80(6, 1) = 0.59
        vam80(7, 0) = 0.67 : vam80(7, 1) = 0.61
        vam80(8, 0) = 0.66 : vam80(8, 1) = 0.61

        var05(1, 0) = 0.54 : var05(1, 1) = 0.48
        var05(2, 0) = 0.62 : var05(2, 1) = 0.68
        var05(3, 0) = 0.57 : var05(3, 1) = 0.63
        var05(4, 0) = 0.5 : var05(4, 1) = 0.53
        var05(5, 0) = 0.45 : var05(5, 1) = 0.5
        var05(6, 0) = 0.45 : var05(6, 1) = 0.5
        var05(7, 0) = 0.45 : var05(7, 1) = 0.51
        var05(8, 0) = 0.45 : var05(8, 1) = 0.54

        var20(1, 0) = 0.2 : var20(1, 1) = 0.3
        var20(2, 0) = 0.35 : var20(2, 1) = 0.47
        var20(3, 0) = 0.29 : var20(3, 1) = 0.47
        var20(4, 0) = 0.17 : var20(4, 1) = 0.38
        var20(5, 0) = 0.12 : var20(5, 1) = 0.33
        var20(6, 0) = 0.12 : var20(6, 1) = 0.34
        var20(7, 0) = 0.12 : var20(7, 1) = 0.39
        var20(8, 0) = 0.12 : var20(8, 1) = 0.39

    End Sub

    ''' <summary>
    ''' Builds the per-instance parameters and period list; key 0 and key 1 of each enumeration are
    ''' the values getAccelerationIndexedPeriod tests when it chooses table columns.
    ''' </summary>
    Sub New()

        Dim parRegion As ParEnumerated
        Dim parType As ParEnumerated
        Dim tipo As Hashtable

        tipo = New Hashtable
        tipo.Clear()
        tipo.Add(0, "Midcontinent")
        tipo.Add(1, "Gulf")
        parRegion = New ParEnumerated(nomRegion, tipo, 0, "")
        mvarParameters.Add(parRegion.Name, parRegion)
        tipo.Clear()
        tipo.Add(0, "Moment Magnitude")
        tipo.Add(1, "LG magnitude")
        parType = New ParEnumerated(nomMagnitude, tipo, 0, "")
        mvarParameters.Add(parType.Name, parType)
        mvarUserName = "Empty name"

        ' Indices 1 to 8 are used so that each entry lines up with the table row of the same
        ' index; index 0 stays 0.0.
        ReDim mvarPeriodo(numP)

        ' Index 1 holds period 0, which getAccelerationIndexedPeriod handles separately so it
        ' never takes the reciprocal of zero.
        mvarPeriodo(1) = 0.0
        mvarPeriodo(2) = 0.02857
        mvarPeriodo(3) = 0.04
        mvarPeriodo(4) = 0.1
        mvarPeriodo(5) = 0.2
        mvarPeriodo(6) = 0.4
        mvarPeriodo(7) = 1.0
        mvarPeriodo(8) = 2.0

    End Sub

    Public ReadOnly Property TectonicRegion() As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.TectonicRegion
        Get
            Return Enumeraciones.Enumeraciones.TectonicRegime.Stable_Continental
        End Get
    End Property

    Public ReadOnly Property ShortName() As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.ShortName
        Get
            Return "Toro et al (1997)"
        End Get
    End Property

    Public ReadOnly Property BriefDescription() As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.BriefDescription
        Get
            Return "Toro et al (1997); Gabriel R. Toro, Norman A. Abrahamson and John F. Schneider; " & _
                "Model of Strong Ground Motions from Earthquakes in Central and Eastern North America: " & _
                "Best Estimates and uncertainties; Seismological Research Letters, Volumen 68 - Numero 1, " & _
                "Páginas 41 - 57.; January/February 1997."
        End Get
    End Property


    Public ReadOnly Property DistanceType() As Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.DistanceType
        Get
            ' Must agree with the distance kind passed to GetDistance in
            ' getAccelerationIndexedPeriod.
            Return Enumeraciones.Enumeraciones.TipoDistancia.JyB
        End Get
    End Property

    Public ReadOnly Property MinimumValidDistance() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
        Get
            Return 1.0
        End Get
    End Property

    Public ReadOnly Property MaximumValidDistance() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
        Get
            Return 500.0
        End Get
    End Property

    Public ReadOnly Property MinimumValidMagnitude() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
        Get
            ' Magnitudes at or below 5 take the vam50 sigma unchanged.
            Return 5.0
        End Get
    End Property

    Public ReadOnly Property MaximumValidMagnitude() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
        Get
            ' For LG magnitude the sigma interpolation already stops at 7.5, so magnitudes from
            ' 7.5 up to this limit take the vam80 value.
            Return 8.0
        End Get
    End Property

    Public ReadOnly Property PhysicalDimension() As Crisis2008.NewAttenuation.DimensionClasses.Dimensione Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.PhysicalDimension
        Get
            Return New NewAttenuation.DimensionClasses.Acceleration
        End Get
    End Property

    Public ReadOnly Property OriginalUnits() As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.OriginalUnits
        Get
            ' The returned Central is in these units, being the exponential of the fitted
            ' expression.
            Return "g"
        End Get
    End Property

    Public ReadOnly Property ResidualDistribution() As WELTEZO.RandomFunctions.TipoDistribucion Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.ResidualDistribution
        Get
            ' Matches the distribution used to construct the result in
            ' getAccelerationIndexedPeriod.
            Return WELTEZO.RandomFunctions.TipoDistribucion.LogNormal
        End Get
    End Property

    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As Crisis.Geometry.PointType, ByVal hypocenter As Seismicity.Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria

        ' Parameters are re-read on every call, so a change to them affects the next evaluation
        ' without rebuilding the model.
        paramRegion = Parameter(nomRegion).Value
        paramMagnitude = Parameter(nomMagnitude).Value

        Dim reg As Integer
        Dim Mag As Double = hypocenter.Magnitud
        Dim dist As Double = hypocenter.GetDistance(Site, Enumeraciones.Enumeraciones.TipoDistancia.JyB)
        Dim period As Double
        Dim resultado As WELTEZO.RandomFunctions.VariableAleatoria
        resultado = New WELTEZO.RandomFunctions.VariableAleatoria(WELTEZO.RandomFunctions.TipoDistribucion.LogNormal)

        reg = paramRegion


        Dim mm As Integer
        Dim tipMag As Integer = paramMagnitude

        ' mm packs region and magnitude type into a table column: 0 and 1 for regions 0 and 1 with
        ' type 0, 2 and 3 for type 1. Any other combination leaves mm at its default of 0.
        If reg = 0 And tipMag = 0 Then mm = 0
        If reg = 1 And tipMag = 0 Then mm = 1
        If reg = 0 And tipMag = 1 Then mm = 2
        If reg = 1 And tipMag = 1 Then mm = 3


        Dim mLimiteInf As Double
        Dim mLimit As Double
        ' Magnitude breakpoints for the sigma interpolation: 5.5 and 8.0 for type 0, 6.0 and 7.5
        ' for type 1.
        If tipMag = 0 Then mLimiteInf = 5.5 Else mLimiteInf = 6.0
        If tipMag = 0 Then mLimit = 8.0 Else mLimit = 7.5


        Dim rmw As Double = (dist ^ 2 + c7(I, mm) ^ 2) ^ 0.5
        Dim sigmaAR As Double

        ' period holds the reciprocal of mvarPeriodo(I); index 1 has period 0, so it gets 10000
        ' instead. The variable is only compared against 0.5 and 1 below, which match indices 8
        ' and 7.
        If I = 1 Then period = 10000.0 Else period = 1 / (mvarPeriodo(I))

        ' R is zero while rmw is at most 100 km and equals ln(rmw / 100) beyond, so the slope on
        ' ln(rmw) switches from c4 to c5 past 100 km; for rmw = 200, R is about 0.693.
        Dim R As Double = Math.Max(Math.Log(rmw / 100.0), 0.0)

        ' Magnitude part of sigma, linear between table magnitudes 5, mLimiteInf and mLimit. For example,
        ' moment magnitude 6.5 at I = 1 gives 0.59 + 1.0 * (0.50 - 0.59) / 2.5 = 0.554.
        If Mag <= 5 Then
            sigmaAR = vam50(I, tipMag)
        ElseIf Mag > 5 And Mag < mLimiteInf Then
            sigmaAR = vam50(I, tipMag) + (Mag - 5) * (vam55(I, tipMag) - vam50(I, tipMag)) / (mLimiteInf - 5)
        ElseIf Mag = mLimiteInf Then
            sigmaAR = vam55(I, tipMag)
        ElseIf Mag > mLimiteInf And Mag < mLimit Then
            sigmaAR = vam55(I, tipMag) + (Mag - mLimiteInf) * (vam80(I, tipMag) - vam55(I, tipMag)) / (mLimit - mLimiteInf)
        ElseIf Mag >= mLimit Then
            sigmaAR = vam80(I, tipMag)
        End If

        Dim sigmaRMWR As Double
        ' Distance sigma uses the JyB distance dist, not rmw, interpolated between 5 and 20 km;
        ' for example dist 12.5 at I = 1 and type 0 gives 0.54 + 7.5 * (0.20 - 0.54) / 15 = 0.37.
        If dist <= 5 Then
            sigmaRMWR = var05(I, tipMag)
        ElseIf dist > 5 And dist < 20 Then
            sigmaRMWR = var05(I, tipMag) + (dist - 5) * (var20(I, tipMag) - var05(I, tipMag)) / 15
        ElseIf dist >= 20 Then
            sigmaRMWR = var20(I, tipMag)
        End If

        Dim sigmaM As Double
        ' Sigma grows linearly from magnitude 6, with the 0.5 and 1 branches picking indices 8 and
        ' 7. Type 0 at I = 1 and magnitude 6.5 gives 0.34 + 0.07 * 0.5 = 0.375. A magnitude type
        ' other than 0 or 1 falls through to 0.
        If period = 0.5 And tipMag = 0 Then
            sigmaM = 0.34 + 0.06 * (Mag - 6)
        ElseIf (tipMag = 0) Then
            sigmaM = 0.34 + 0.07 * (Mag - 6)
        ElseIf (period = 0.5 And tipMag = 1) Then
            sigmaM = 0.37 + 0.1 * (Mag - 6)
        ElseIf (period = 1 And tipMag = 1) Then
            sigmaM = 0.35 + 0.08 * (Mag - 6)
        ElseIf tipMag = 1 Then
            sigmaM = 0.34 + 0.07 * (Mag - 6)
        Else
            sigmaM = 0
        End If

        Dim Aceleration As Double
        ' Worked case I = 1, mm = 0, magnitude 6, dist 10: rmw is about 13.656, R is 0, so 2.2 -
        ' 1.27 * 2.614 - 0.0021 * 13.656 gives about -1.149, and Central is about 0.317.
        Aceleration = c1(I, mm) + c2(I, mm) * (Mag - 6.0) + c3(I, mm) * (Mag - 6.0) ^ 2.0 - c4(I, mm) _
                      * Math.Log(rmw) - (c5(I, mm) - c4(I, mm)) * R - c6(I, mm) * rmw

        resultado.Central = Math.Exp(Aceleration)
        ' Same case: sigmaAR 0.572, sigmaRMWR about 0.427 and sigmaM 0.34 combine as sqrt(0.327 +
        ' 0.182 + 0.116), about 0.79.
        resultado.Dispersion = (sigmaAR ^ 2 + sigmaRMWR ^ 2 + sigmaM ^ 2) ^ 0.5
        Return resultado

    End Function

End Class
