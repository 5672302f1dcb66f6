' Estimates log-normal spectral acceleration for subduction earthquakes. It chooses between rock
' and soil coefficient sets and adds an intraslab term, both controlled by enumerated user
' parameters. The shared constructor fills twelve rows per site class, and each instance registers
' the two parameters and the twelve matching periods. getAcceleration copies the parameter values
' into instance fields, obtains two row indices for the period, evaluates SacaAcel at each,
' combines them, rescales the units and truncates. SacaAcel reads those fields, so it relies on
' getAcceleration having set them first.
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports WELTEZO.RandomFunctions
Imports WELTEZO.RandomFunctions.ProbabilityFunctions
Imports Crisis2008.NewAttenuation.ClassBehavior
Imports Crisis2008.Seismicity.SeismicityClasses
Imports System.Math
Imports System.Runtime.InteropServices
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis.Geometry
Imports Crisis2008.NewAttenuation.Parameters
Imports Crisis2008.NewAttenuation.DimensionClasses


Namespace AttenuationClasses

<Serializable()> Public Class Youngs97
	Inherits BaseAttenuation
	Implements AttenuationInterfaces.IAttenuationModel

	''' <summary>
	''' Parameter names at indices 1 and 2. The same strings serve as keys when the constructor
	''' registers the parameters and when getAcceleration reads them, so both sides change together.
	''' </summary>
	Private Shared mvarNombresParametros(0 To 2) As String
	''' <summary>
	''' Rock coefficients by period row 1 to NumPeriodo, used when Soil type is 0.
	''' </summary>
	Private Shared Coef_1(NumPeriodo), Coef_2(NumPeriodo), Coef_3(NumPeriodo), Coef_4(NumPeriodo), Coef_5(NumPeriodo) As Double
	''' <summary>
	''' Soil coefficients with the same row layout, used when Soil type is 1.
	''' </summary>
	Private Shared Coef_B1(NumPeriodo), Coef_B2(NumPeriodo), Coef_B3(NumPeriodo), Coef_B4(NumPeriodo), Coef_B5(NumPeriodo) As Double

	Private Const NumPeriodo As Integer = 12
	''' <summary>
	''' Runs once per type. In both sets, the fourth and fifth coefficients give the dispersion as a
	''' linear function of magnitude. Row 1 has zero first and second coefficients, so that row
	''' relies only on the fixed terms in SacaAcel.
	''' </summary>
	Shared Sub New()

		mvarNombresParametros(1) = "Fault location"
		mvarNombresParametros(2) = "Soil type"
		' The Zsl term has been set here to equal the factor F, which is 0 for interface events and 1 for in-slab events.

		' Coeffcients for rocks (R in their nomeclature)

		Coef_1(1) = (0)
		Coef_2(1) = (0)
		Coef_3(1) = (-2.552)
		Coef_4(1) = (1.45)
		Coef_5(1) = (-0.1)

		Coef_1(2) = (1.275)
		Coef_2(2) = (0)
		Coef_3(2) = (-2.707)
		Coef_4(2) = (1.45)
		Coef_5(2) = (-0.1)

		Coef_1(3) = (1.188)
		Coef_2(3) = (-0.0011)
		Coef_3(3) = (-2.655)
		Coef_4(3) = (1.45)
		Coef_5(3) = (-0.1)

		Coef_1(4) = (0.722)
		Coef_2(4) = (-0.0027)
		Coef_3(4) = (-2.528)
		Coef_4(4) = (1.45)
		Coef_5(4) = (-0.1)

		Coef_1(5) = (0.246)
		Coef_2(5) = (-0.0036)
		Coef_3(5) = (-2.454)
		Coef_4(5) = (1.45)
		Coef_5(5) = (-0.1)

		Coef_1(6) = (-0.115)
		Coef_2(6) = (-0.0043)
		Coef_3(6) = (-2.401)
		Coef_4(6) = (1.45)
		Coef_5(6) = (-0.1)

		Coef_1(7) = (-0.4)
		Coef_2(7) = (-0.0048)
		Coef_3(7) = (-2.36)
		Coef_4(7) = (1.45)
		Coef_5(7) = (-0.1)

		Coef_1(8) = (-1.149)
		Coef_2(8) = (-0.0057)
		Coef_3(8) = (-2.286)
		Coef_4(8) = (1.45)
		Coef_5(8) = (-0.1)

		Coef_1(9) = (-1.736)
		Coef_2(9) = (-0.0064)
		Coef_3(9) = (-2.234)
		Coef_4(9) = (1.45)
		Coef_5(9) = (-0.1)

		Coef_1(10) = (-2.634)
		Coef_2(10) = (-0.0073)
		Coef_3(10) = (-2.16)
		Coef_4(10) = (1.5)
		Coef_5(10) = (-0.1)

		Coef_1(11) = (-3.328)
		Coef_2(11) = (-0.008)
		Coef_3(11) = (-2.107)
		Coef_4(11) = (1.55)
		Coef_5(11) = (-0.1)

		Coef_1(12) = (-4.511)
		Coef_2(12) = (-0.0089)
		Coef_3(12) = (-2.033)
		Coef_4(12) = (1.65)
		Coef_5(12) = (-0.1)


		' Coefficients for soil (S in their nomenclature)

		Coef_B1(1) = (0)
		Coef_B2(1) = (0)
		Coef_B3(1) = (-2.329)
		Coef_B4(1) = (1.45)
		Coef_B5(1) = (-0.1)

		Coef_B1(2) = (2.4)
		Coef_B2(2) = (-0.0019)
		Coef_B3(2) = (-2.697)
		Coef_B4(2) = (1.45)
		Coef_B5(2) = (-0.1)

		Coef_B1(3) = (2.516)
		Coef_B2(3) = (-0.0019)
		Coef_B3(3) = (-2.697)
		Coef_B4(3) = (1.45)
		Coef_B5(3) = (-0.1)

		Coef_B1(4) = (1.549)
		Coef_B2(4) = (-0.0019)
		Coef_B3(4) = (-2.464)
		Coef_B4(4) = (1.45)
		Coef_B5(4) = (-0.1)

		Coef_B1(5) = (0.793)
		Coef_B2(5) = (-0.002)
		Coef_B3(5) = (-2.327)
		Coef_B4(5) = (1.45)
		Coef_B5(5) = (-0.1)

		Coef_B1(6) = (0.144)
		Coef_B2(6) = (-0.002)
		Coef_B3(6) = (-2.23)
		Coef_B4(6) = (1.45)
		Coef_B5(6) = (-0.1)

		Coef_B1(7) = (-0.438)
		Coef_B2(7) = (-0.0035)
		Coef_B3(7) = (-2.14)
		Coef_B4(7) = (1.45)
		Coef_B5(7) = (-0.1)

		Coef_B1(8) = (-1.704)
		Coef_B2(8) = (-0.0048)
		Coef_B3(8) = (-1.952)
		Coef_B4(8) = (1.45)
		Coef_B5(8) = (-0.1)

		Coef_B1(9) = (-2.87)
		Coef_B2(9) = (-0.0066)
		Coef_B3(9) = (-1.785)
		Coef_B4(9) = (1.45)
		Coef_B5(9) = (-0.1)

		Coef_B1(10) = (-5.101)
		Coef_B2(10) = (-0.0114)
		Coef_B3(10) = (-1.47)
		Coef_B4(10) = (1.5)
		Coef_B5(10) = (-0.1)

		Coef_B1(11) = (-6.433)
		Coef_B2(11) = (-0.0164)
		Coef_B3(11) = (-1.29)
		Coef_B4(11) = (1.55)
		Coef_B5(11) = (-0.1)

		Coef_B1(12) = (-6.672)
		Coef_B2(12) = (-0.0221)
		Coef_B3(12) = (-1.347)
		Coef_B4(12) = (1.65)
		Coef_B5(12) = (-0.1)

	End Sub

	''' <summary>
	''' Builds the two enumerated parameters, each defaulting to key 0 (Interface and Rock), then
	''' the period list.
	''' </summary>
	Public Sub New()
		MyBase.New()
		mvarUserName = "Empty name"

		Dim NewDic As New Hashtable
		' Tipos de regimen  tectonico
		NewDic.Clear()
		NewDic.Add(0, "Interface")
		NewDic.Add(1, "Intraslab")
		Dim TipoTectonísmo As New ParEnumerated(mvarNombresParametros(1), NewDic, 0)

		' TIpos de suelo en rocallo firme
		NewDic.Clear()
		NewDic.Add(0, "Rock")
		NewDic.Add(1, "Soil")
		' Parámetros adicionales 
		Dim TipoSuelo As New ParEnumerated(mvarNombresParametros(2), NewDic, 0)

		' Registered under their Name, which getAcceleration looks up through
		' mvarNombresParametros.
		mvarParameters.Add(TipoSuelo.Name, TipoSuelo)
		mvarParameters.Add(TipoTectonísmo.Name, TipoTectonísmo)

		' Element 0 is left at 0. Rows 1 to 12 align with the coefficient tables and ascend from 0
		' to 3 s.
		ReDim mvarPeriodo(0 To NumPeriodo)

		mvarPeriodo(1) = 0 'For PGA
		mvarPeriodo(2) = 0.075
		mvarPeriodo(3) = 0.1
		mvarPeriodo(4) = 0.2
		mvarPeriodo(5) = 0.3
		mvarPeriodo(6) = 0.4
		mvarPeriodo(7) = 0.5
		mvarPeriodo(8) = 0.75
		mvarPeriodo(9) = 1
		mvarPeriodo(10) = 1.5
		mvarPeriodo(11) = 2
		mvarPeriodo(12) = 3


	End Sub

	Public ReadOnly Property TectonicRegion() As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements AttenuationInterfaces.IAttenuationModel.TectonicRegion
		Get
			Return Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime.Subduction
		End Get
	End Property


	Public ReadOnly Property ShortName() As String Implements AttenuationInterfaces.IAttenuationModel.ShortName
		Get
			Return "Youngs et al. (1997)"
		End Get
	End Property

	Public ReadOnly Property DistanceType() As Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia Implements AttenuationInterfaces.IAttenuationModel.DistanceType
		Get
			' Matches the Focal distance that SacaAcel requests.
			Return Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia.Focal
		End Get
	End Property

	''' <summary>
	''' Instance copies of the two parameter values, written at the top of getAcceleration and read
	''' by SacaAcel. paramZt comes from Fault location and multiplies the intraslab term.
	''' </summary>
	Dim paramZt As Double
	Dim paramSoilType As Integer

	Public Function getAcceleration(ByVal Period As Double, ByVal Site As PointType, _
									ByVal SiteInDegrees As PointType, ByVal hypocenter As Crisis2008.Seismicity.Hypocenter) _
		  As VariableAleatoria Implements AttenuationInterfaces.IAttenuationModel.getAcceleration

		Dim ag As VariableAleatoria

		Dim agad As VariableAleatoria
		Dim agai As VariableAleatoria
		Dim PIs, PSD As Double
		' Local row indices that shadow the Shared coefficient arrays of the same names.
		Dim Coef_1, Coef_2 As Integer
		Dim SigmaTruncate As Double = SigmaTruncation
		Dim UnitsFactor As Double = UnitsCoefficient

		' The keys 0 and 1 defined in the constructor are what SacaAcel's Select Case and its
		' paramZt term expect.
		paramZt = CType(Parameter(mvarNombresParametros(1)).Value, Double)
		paramSoilType = CType(Parameter(mvarNombresParametros(2)).Value, Integer)

		agad = New VariableAleatoria(TipoDistribucion.LogNormal)
		agai = New VariableAleatoria(TipoDistribucion.LogNormal)
		ag = New VariableAleatoria(TipoDistribucion.LogNormal)
		' Gets the row indices and their periods, evaluates each row, then combines the two
		' results for Period.
		SacaPeriodosInterpolacion(Period, PIs, PSD, Coef_1, Coef_2)
		agad = SacaAcel(Coef_1, Site, hypocenter)
		agai = SacaAcel(Coef_2, Site, hypocenter)
		ag = InterExtraPolate(Period, agad, PIs, agai, PSD)

		' Only the median is rescaled from cm/s/s, because a constant factor leaves a log-normal
		' variable's log spread unchanged.
		ag.Central = ag.Central / UnitsFactor
		ag.Tipo = TipoDistribucion.LogNormal

		Return Trunca(ag, SigmaTruncate)

	End Function

	Public ReadOnly Property MinimumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
		Get
			' Reported validity limits are 10 to 500 km and magnitude 5 to 8.5; getAcceleration
			' does not enforce them.
			Return 10
		End Get
	End Property

	Public ReadOnly Property MaximumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
		Get
			Return 500
		End Get
	End Property


	Public ReadOnly Property MaximumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
		Get
			Return 8.5
		End Get
	End Property


	Public ReadOnly Property MinimumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
		Get
			Return 5
		End Get
	End Property


	Public ReadOnly Property OriginalUnits() As String Implements AttenuationInterfaces.IAttenuationModel.OriginalUnits
		Get
			Return "cm/s/s"
		End Get
	End Property

	''' <summary>
	''' Attenuation for Subduction barackground events
	''' </summary>
	Public ReadOnly Property BriefDescription() As String Implements AttenuationInterfaces.IAttenuationModel.BriefDescription
		Get
			Return "Ground-motion prediction model for subduction zone earthquakes (interface and intraslab) determined with world-wide data"
		End Get
	End Property

	Public ReadOnly Property ResidualDistribution() As WELTEZO.RandomFunctions.TipoDistribucion Implements AttenuationInterfaces.IAttenuationModel.ResidualDistribution
		Get
			Return TipoDistribucion.LogNormal
		End Get
	End Property

	Public ReadOnly Property PhysicalDimension() As Dimensione Implements AttenuationInterfaces.IAttenuationModel.PhysicalDimension
		Get
			Return New Acceleration
		End Get
	End Property

#Region "Internal properties, no interface members, only internal use"


#End Region

#Region "Internal functions, no interface members, only internal use"


	Private Function SacaAcel(ByVal I As Integer, ByVal Site As PointType, _
											ByVal hypocenter As Crisis2008.Seismicity.Hypocenter) _
											As VariableAleatoria

		Dim acel As New VariableAleatoria(TipoDistribucion.LogNormal)

		Dim LnACEL, M, H, R, RHypo As Double

		' M holds the magnitude, and RHypo is filled with hypocentral distance.
		M = hypocenter.Magnitud
		RHypo = hypocenter.GetDistance(Site, Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia.Focal)
		H = hypocenter.GetProf(Site)

		' Only 0 and 1 are handled; these are the two keys of the Soil type parameter.
		Select Case paramSoilType
			Case 0
				' Magnitude-dependent distance offset. At M7 it adds 1.7818 * e^3.878, about 86
				' km, to RHypo.
				R = RHypo + 1.7818 * Exp(0.554 * M)
				' Worked example for row 1, interface, M7, RHypo 100 and H 50: R ≈ 186.1, and
				' LnACEL = 0.2418 + 9.898 - 2.552*ln(186.1) + 0.3035 ≈ -2.894. The median is then
				' exp(-2.894)*981 ≈ 54 cm/s/s.
				LnACEL = 0.2418 + 1.414 * M + Coef_1(I) + Coef_2(I) * (10 - M) ^ 3 + Coef_3(I) * Log(R) + 0.00607 * H + 0.3846 * paramZt
				' Dispersion falls linearly with magnitude: at M7 it is 1.45 - 0.1*7 = 0.75, and
				' any M above 8 is treated as 8, giving 0.65.
				acel.Dispersion = Coef_4(I) + Coef_5(I) * Min(M, 8) ' From Bommer et al. (2003), with M8.4 in the original paper
			Case 1
				' Soil has its own offset, which at M7 is 1.097*e^4.319 ≈ 82 km, along with its
				' own fixed terms.
				R = RHypo + 1.097 * Exp(0.617 * M)
				LnACEL = -0.6687 + 1.438 * M + Coef_B1(I) + Coef_B2(I) * (10 - M) ^ 3 + Coef_B3(I) * Log(R) + 0.00648 * H + 0.3643 * paramZt
				acel.Dispersion = Coef_B4(I) + Coef_B5(I) * Min(M, 8) ' From Bommer et al. (2003), with M8.4 in the original paper
		End Select

		' Converts from ln(g) to cm/s/s, matching OriginalUnits.
		acel.Central = Math.Exp(LnACEL) * 981
		acel.Tipo = TipoDistribucion.LogNormal

		SacaAcel = acel

	End Function

#End Region


End Class

End Namespace
