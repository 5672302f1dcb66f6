' Evaluates a lognormal acceleration model for subduction events at twelve indexed periods, on
' rock or soil, and multiplies its median by a period-dependent site amplification curve. A shared
' constructor fills rock and soil coefficient tables and a 25-point curve once per class. Each
' instance constructor registers the fault-location and soil-type parameters and the period list.
' getAccelerationIndexedPeriod takes magnitude, focal distance and depth from the hypocenter,
' picks a coefficient set by the soil parameter, computes the log median and dispersion, then
' applies the curve at the period of index I. Coefficient tables and period list must agree index
' by index from 1 to 12.
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports WELTEZO.RandomFunctions.TipoDistribucion
Imports WELTEZO.RandomFunctions
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.Seismicity.Hypocenter
Imports Crisis.Geometry.GeometryUtils
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports WELTEZO.MiniGraph
Imports System.Drawing


''' <summary>
''' Coefficients and curve are shared by all instances; parameter values and the period list belong
''' to each instance.
''' </summary>
<Serializable()> Public Class YoungsDFNormal
    Inherits BaseAttenuation
    Implements IAttenuationModel

#Region "Shared variables"

    ''' <summary>
    ''' Names in slots 1 and 2 serve both for registering the parameters and for reading them back,
    ''' so the two uses cannot drift apart; slot 0 is unused.
    ''' </summary>
    Private Shared mvarNombresParametros(2) As String
    ''' <summary>
    ''' Rock set per period index: offset, factor on (10 - M) cubed, factor on ln(r), and the two
    ''' dispersion terms applied to min(M, 8).
    ''' </summary>
    Private Shared Coef_1(NumPeriodo), Coef_2(NumPeriodo), Coef_3(NumPeriodo), Coef_4(NumPeriodo), Coef_5(NumPeriodo) As Double
    ''' <summary>
    ''' Soil set with the same five roles, chosen when the soil parameter equals 1.
    ''' </summary>
    Private Shared Coef_B1(NumPeriodo), Coef_B2(NumPeriodo), Coef_B3(NumPeriodo), Coef_B4(NumPeriodo), Coef_B5(NumPeriodo) As Double
    Private Const NumPeriodo As Integer = 12
    ''' <summary>
    ''' Rewritten from the parameters at the start of each evaluation, so their values reflect only
    ''' the most recent call.
    ''' </summary>
    Private paramZt As Double
    Private paramSoilType As Integer
    ''' <summary>
    ''' Period-to-factor curve applied to the median after the regression.
    ''' </summary>
    Private Shared mvarSiteEffects As Curva

#End Region

    ' la inicializacion del modelo
    Shared Sub New()
        mvarNombresParametros(1) = "Fault location"
        mvarNombresParametros(2) = "Soil type"

#Region "Model coefficients"


        ' Every block of five assignments fills one index; the quoted period above a block is the
        ' mvarPeriodo value of that index, e.g. index 12 is 3.0.
        Coef_1(1) = 0.0
        Coef_2(1) = 0.0
        Coef_3(1) = -2.552
        Coef_4(1) = 1.45
        Coef_5(1) = -0.1

        Coef_1(2) = 1.275
        Coef_2(2) = 0.0
        Coef_3(2) = -2.707
        Coef_4(2) = 1.45
        Coef_5(2) = -0.1

        ''''''''''0.1
        Coef_1(3) = 1.188
        Coef_2(3) = -0.0011
        Coef_3(3) = -2.655
        Coef_4(3) = 1.45
        Coef_5(3) = -0.1

        '''''''''0.2
        Coef_1(4) = 0.722
        Coef_2(4) = -0.0027
        Coef_3(4) = -2.528
        Coef_4(4) = 1.45
        Coef_5(4) = -0.1

        '''''''''''0.3
        Coef_1(5) = 0.246
        Coef_2(5) = -0.0036
        Coef_3(5) = -2.454
        Coef_4(5) = 1.45
        Coef_5(5) = -0.1

        '''''''''''0.4
        Coef_1(6) = -0.115
        Coef_2(6) = -0.0043
        Coef_3(6) = -2.401
        Coef_4(6) = 1.45
        Coef_5(6) = -0.1

        '''''''''''0.5
        Coef_1(7) = -0.4
        Coef_2(7) = -0.0048
        Coef_3(7) = -2.36
        Coef_4(7) = 1.45
        Coef_5(7) = -0.1

        '''''''''''0.75
        Coef_1(8) = -1.149
        Coef_2(8) = -0.0057
        Coef_3(8) = -2.286
        Coef_4(8) = 1.45
        Coef_5(8) = -0.1

        '''''''''''1.
        Coef_1(9) = -1.736
        Coef_2(9) = -0.0064
        Coef_3(9) = -2.234
        Coef_4(9) = 1.45
        Coef_5(9) = -0.1

        '''''''''''1.5
        Coef_1(10) = -2.634
        Coef_2(10) = -0.0073
        Coef_3(10) = -2.16
        Coef_4(10) = 1.5
        Coef_5(10) = -0.1

        '''''''''''2.
        Coef_1(11) = -3.328
        Coef_2(11) = -0.008
        Coef_3(11) = -2.107
        Coef_4(11) = 1.55
        Coef_5(11) = -0.1

        '''''''''' 3.0
        Coef_1(NumPeriodo) = -4.511
        Coef_2(NumPeriodo) = -0.0089
        Coef_3(NumPeriodo) = -2.033
        Coef_4(NumPeriodo) = 1.65
        Coef_5(NumPeriodo) = -0.1

        '''''''' Soil

        Coef_B1(1) = 0.0
        ' Soil index 1 also carries zero offset and zero cubic term, leaving the fixed terms,
        ' distance, depth and fault location to set its value.
        Coef_B2(1) = 0.0
        Coef_B3(1) = -2.329
        Coef_B4(1) = 1.45
        Coef_B5(1) = -0.1

        Coef_B1(2) = 2.4
        Coef_B2(2) = -0.0019
        Coef_B3(2) = -2.697
        Coef_B4(2) = 1.45
        Coef_B5(2) = -0.1

        ''''''''''0.1
        Coef_B1(3) = 2.516
        Coef_B2(3) = -0.0019
        Coef_B3(3) = -2.697
        Coef_B4(3) = 1.45
        Coef_B5(3) = -0.1

        '''''''''0.2
        Coef_B1(4) = 1.549
        Coef_B2(4) = -0.0019
        Coef_B3(4) = -2.464
        Coef_B4(4) = 1.45
        Coef_B5(4) = -0.1

        '''''''''''0.3
        Coef_B1(5) = 0.793
        Coef_B2(5) = -0.002
        Coef_B3(5) = -2.327
        Coef_B4(5) = 1.45
        Coef_B5(5) = -0.1

        '''''''''''0.4
        Coef_B1(6) = 0.144
        Coef_B2(6) = -0.002
        Coef_B3(6) = -2.23
        Coef_B4(6) = 1.45
        Coef_B5(6) = -0.1

        '''''''''''0.5
        Coef_B1(7) = -0.438
        Coef_B2(7) = -0.0035
        Coef_B3(7) = -2.14
        Coef_B4(7) = 1.45
        Coef_B5(7) = -0.1

        '''''''''''0.75
        Coef_B1(8) = -1.704
        Coef_B2(8) = -0.0048
        Coef_B3(8) = -1.952
        Coef_B4(8) = 1.45
        Coef_B5(8) = -0.1

        '''''''''''1.
        Coef_B1(9) = -2.87
        Coef_B2(9) = -0.0066
        Coef_B3(9) = -1.785
        Coef_B4(9) = 1.45
        Coef_B5(9) = -0.1

        '''''''''''1.5
        Coef_B1(10) = -5.101
        Coef_B2(10) = -0.0114
        Coef_B3(10) = -1.47
        Coef_B4(10) = 1.5
        Coef_B5(10) = -0.1

        '''''''''''2.
        Coef_B1(11) = -6.433
        Coef_B2(11) = -0.0164
        Coef_B3(11) = -1.29
        Coef_B4(11) = 1.55
        Coef_B5(11) = -0.1

        '''''''''' 3.0
        Coef_B1(NumPeriodo) = -6.672
        Coef_B2(NumPeriodo) = -0.0221
        Coef_B3(NumPeriodo) = -1.347
        Coef_B4(NumPeriodo) = 1.65
        Coef_B5(NumPeriodo) = -0.1

#End Region

        ' Twenty-five curve points; x starts at 0.0, steps first by 0.132245, then by about
        ' 0.1222, and ends at 3.0, so every period in mvarPeriodo falls between the first and last
        ' abscissa.
        Dim x(), Y() As Double
        ReDim x(25)
        ReDim Y(25)

        ' Slot 0 of both arrays stays at zero and slot 1 starts the table at period 0.0.
        x(1) = 0.0
        Y(1) = 0.669996266639507
        x(2) = 0.132245
        Y(2) = 0.845647350291447
        x(3) = 0.25449
        Y(3) = 0.944868901066157
        x(4) = 0.376735
        Y(4) = 0.906779420988213
        x(5) = 0.49898
        Y(5) = 0.945991930761483
        x(6) = 0.621224
        Y(6) = 1.04518882510585
        x(7) = 0.743469
        Y(7) = 1.23645600983464
        x(8) = 0.865714
        Y(8) = 1.50579384294234
        x(9) = 0.987959
        Y(9) = 1.60619290197688
        x(10) = 1.1102
        Y(10) = 1.49110703328207
        x(11) = 1.23245
        Y(11) = 1.39417734242002
        x(12) = 1.35469
        Y(12) = 1.45404187461718
        x(13) = 1.47694
        Y(13) = 1.70034723285822
        x(14) = 1.59918
        Y(14) = 1.87395632562712
        x(15) = 1.72143
        Y(15) = 1.86550015186473
        x(16) = 1.84367
        Y(16) = 2.12087437983127
        x(17) = 1.96592
        Y(17) = 2.21696260101254
        x(18) = 2.08816
        Y(18) = 2.20086928161027
        x(19) = 2.21041
        Y(19) = 2.13258768850881
        x(20) = 2.33265
        Y(20) = 1.96396913473526
        x(21) = 2.4549
        Y(21) = 2.04610304853898
        x(22) = 2.57714
        Y(22) = 2.15020309481618
        x(23) = 2.69939
        Y(23) = 2.36604361024904
        x(24) = 2.82163
        Y(24) = 2.77585082209359
        ' The last abscissa equals the highest period in mvarPeriodo, 3.0.
        x(25) = 3.0
        Y(25) = 3.16179622014097


        ' Loads the points once into the shared curve that GetY samples during evaluation; shared
        ' construction completes before any instance exists.
        mvarSiteEffects = New Curva(1, Color.Azure)
        mvarSiteEffects.SetValues(x, Y, 0)


    End Sub

    ''' <summary>
    ''' Sets up the two enumerated parameters and the period table; mvarPeriodo(I) must correspond
    ''' to coefficient group I, since both are read with the same index.
    ''' </summary>
    Public Sub New()
        mvarUserName = "Empty name"

        ' creamos la lista de parametros
        Dim hash1 As New Hashtable

        hash1.Clear()
        ' Key 0 leaves paramZt at zero and key 1 adds 0.3846 on rock or 0.3643 on soil to the log
        ' median.
        hash1.Add(0, "Interface")
        hash1.Add(1, "Intraslab")
        Dim par21 As New Crisis2008.Parametros.Parameters.ParEnumerated(mvarNombresParametros(1), hash1, 0, "")

        hash1.Clear()
        ' The soil parameter's key picks the Select Case branch: 0 uses the rock set, 1 the soil
        ' set.
        hash1.Add(0, "Rock")
        hash1.Add(1, "Soil")
        Dim par22 As New Crisis2008.Parametros.Parameters.ParEnumerated(mvarNombresParametros(2), hash1, 0, "")

        ' Each parameter is stored under its Name, matching the strings Parameter(...) is called
        ' with later.
        mvarParameters.Add(par22.Name, par22)
        mvarParameters.Add(par21.Name, par21)

        ReDim mvarPeriodo(NumPeriodo)
        mvarPeriodo(1) = 0.0
        mvarPeriodo(2) = 0.075
        mvarPeriodo(3) = 0.1
        mvarPeriodo(4) = 0.2
        mvarPeriodo(5) = 0.3
        mvarPeriodo(6) = 0.4
        mvarPeriodo(7) = 0.5
        mvarPeriodo(8) = 0.75
        mvarPeriodo(9) = 1.0
        mvarPeriodo(10) = 1.5
        mvarPeriodo(11) = 2.0
        mvarPeriodo(12) = 3.0

    End Sub

    Public ReadOnly Property TectonicRegion As TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Subduction
        End Get
    End Property

    Public ReadOnly Property ShortName As String Implements IAttenuationModel.ShortName
        Get
            Return "Youngs et al. (1997) con ES DF (normales)"
        End Get
    End Property

    Public ReadOnly Property DistanceType As TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            Return TipoDistancia.Focal
        End Get
    End Property

    ''' <summary>
    ''' The distance and magnitude bounds are reported only; the evaluation computes for any inputs.
    ''' </summary>
    Public ReadOnly Property MinimumValidDistance As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            Return 10
        End Get
    End Property

    Public ReadOnly Property MaximumValidDistance As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            Return 500
        End Get
    End Property

    Public ReadOnly Property MaximumValidMagnitude As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            Return 8.5
        End Get
    End Property

    Public ReadOnly Property MinimumValidMagnitude As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            Return 5.0
        End Get
    End Property

    Public ReadOnly Property OriginalUnits As String Implements IAttenuationModel.OriginalUnits
        Get
            Return "cm/s/s"
        End Get
    End Property

    Public ReadOnly Property BriefDescription As String Implements IAttenuationModel.BriefDescription
        Get
            Return "Ground-motion prediction model for subduction zone earthquakes (interface and intraslab) determined with world-wide data. " & _
                "This version includes site effects for station CU, Mexico City, computed for normal-faulting events"

        End Get
    End Property

    Public ReadOnly Property ResidualDistribution As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            Return LogNormal
        End Get
    End Property

    Public ReadOnly Property PhysicalDimension As Dimensione Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.PhysicalDimension
        Get
            Return New Acceleration()
        End Get
    End Property

    ''' <summary>
    ''' Worked case, soil, intraslab, I = 9, M = 7, focal distance 100, depth 50: r = 100 +
    ''' 1.097·e^4.319 ≈ 182.4, ln r ≈ 5.206, log median ≈ −0.6687 + 10.066 − 2.87 − 0.178 − 9.293 +
    ''' 0.324 + 0.3643 ≈ −2.256, so Media ≈ 0.1048 × 981 ≈ 103 before the site factor at period 1.0,
    ''' and Dispersion = 1.45 − 0.7 = 0.75.
    ''' </summary>
    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As Crisis.Geometry.PointType, ByVal hypocenter As Crisis2008.Seismicity.Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria Implements IAttenuationModel.getAccelerationIndexedPeriod
        Dim M, D, Media, PGA, r, Dist As Double

        ' Created as lognormal so Central and Dispersion set below describe that distribution.
        Dim Rta As New VariableAleatoria(LogNormal)

        M = hypocenter.Magnitud
        Dist = hypocenter.GetDistance(Site, TipoDistancia.Focal)
        ' The GetProf value adds 0.00607 per unit on rock and 0.00648 on soil to the log median.
        D = hypocenter.GetProf(Site)

        ' Enumerated values are read and cast on every call, so a parameter change applies from
        ' the next evaluation on.
        paramZt = CType(Parameter(mvarNombresParametros(1)).Value, Double)
        paramSoilType = CType(Parameter(mvarNombresParametros(2)).Value, Integer)

        ' Values other than 0 and 1 match neither branch: PGA stays 0, Media becomes 981 and
        ' Dispersion is not assigned here.
        Select Case paramSoilType
            Case 0
                ' The added e^(0.554·M) term keeps r well above zero near the source, so the log
                ' stays finite; at M = 7 it contributes about 86.
                r = Dist + 1.7818 * System.Math.Exp(0.554 * M)
                PGA = 0.2418 + 1.414 * M + Coef_1(I) + Coef_2(I) * System.Math.Pow((10 - M), 3) + Coef_3(I) * System.Math.Log(r) + 0.00607 * D + 0.3846 * paramZt

                ' Capping magnitude at 8 gives events of 8 to 8.5 the same dispersion, e.g. 1.65 −
                ' 0.8 = 0.85 at index 12.
                Rta.Dispersion = Coef_4(I) + Coef_5(I) * System.Math.Min(M, 8)
            Case 1
                ' The soil near-source term grows faster with magnitude: e^(0.617·M) against
                ' e^(0.554·M) on rock.
                r = Dist + 1.097 * System.Math.Exp(0.617 * M)
                PGA = -0.6687 + 1.438 * M + Coef_B1(I) + Coef_B2(I) * System.Math.Pow((10 - M), 3) + Coef_B3(I) * System.Math.Log(r) + 0.00648 * D + 0.3643 * paramZt
                Rta.Dispersion = Coef_B4(I) + Coef_B5(I) * System.Math.Min(M, 8)
        End Select

        ' The exponential of the natural-log value times 981 yields the median in the cm/s/s given
        ' by OriginalUnits.
        Media = System.Math.Exp(PGA) * 981

        ' Only the median is multiplied by the curve value; the dispersion is left as computed in
        ' the branch.
        Rta.Central = Media * mvarSiteEffects.GetY(mvarPeriodo(I))

        Return Rta


    End Function

End Class
