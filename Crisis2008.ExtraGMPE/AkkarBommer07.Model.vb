' Builds a ground-motion model that turns a hypocenter's magnitude and its Joyner-Boore distance
' to a site into a lognormal random variable of spectral acceleration, for one of 81 tabulated
' periods. The constructor registers the user-settable parameters (damping, fault type, ground
' type and two numeric values) and fills the period table. The calculation method reads those
' parameters on each call and takes coefficients from lookups indexed by period index and damping
' index. It returns the median as Central and the natural-log standard deviation as Dispersion.
' The read-only properties report the model's metadata and its magnitude and distance ranges.
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis.Geometry
Imports Crisis2008.Seismicity
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.Parametros
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Parametros.Interfases
Imports WELTEZO.RandomFunctions
Imports System.IO.Directory
Imports System.IO.Path
Imports Crisis2008.NewAttenuation.AttenuationClasses

Partial Public Class AkkarBommer07
    Inherits BaseAttenuation
    Implements IAttenuationModel

    ''' <summary>
    ''' Registers each parameter in a Hashtable keyed by its name, so a repeated name would make
    ''' Hashtable.Add throw and stop construction.
    ''' </summary>
    Sub New()
        MyBase.New()

        mvarParameters = New Hashtable
        mvarUserName = ""

        'Initialize parameters:
        Dim colE As Hashtable
        Dim parDamping As ParEnumerated
        Dim parFault As ParEnumerated
        Dim parGround As ParEnumerated

        mvarParameters = New Hashtable

        ' One table is cleared and refilled for each enumerated parameter; its integer keys are
        ' the values the calculation later tests, and each enumeration starts at key 0.
        colE = New Hashtable
        colE.Clear()
        colE.Add(0, "2 %")
        colE.Add(1, "5 %")
        colE.Add(2, "10 %")
        colE.Add(3, "20 %")
        colE.Add(4, "30 %")

        ' The damping choice, 0 to 4, becomes the second index of every coefficient lookup in the
        ' calculation.
        parDamping = New ParEnumerated(mvarNombresParametros(1), colE, 0, "")

        colE.Clear()
        colE.Add(0, "Normal")
        colE.Add(1, "Reverse")
        colE.Add(2, "Unspecified")

        parFault = New ParEnumerated(mvarNombresParametros(2), colE, 0, "")

        colE.Clear()
        colE.Add(0, "Otherwise")
        colE.Add(1, "Soft Soil")
        colE.Add(2, "Stiff Soil")

        parGround = New ParEnumerated(mvarNombresParametros(3), colE, 0, "")

        ' The second numeric parameter has a lower bound of 1.0E-20 and a default of 1, so it
        ' cannot be zero or negative; the first may take any value in ±1.0E+20.
        Dim parPrimitive4 As New ParPrimitive(mvarNombresParametros(4), TipoParametro.TDouble, 0, -1.0E+20, 1.0E+20, Nothing)
        Dim parPrimitive5 As New ParPrimitive(mvarNombresParametros(5), TipoParametro.TDouble, 1, 1.0E-20, 1.0E+20, Nothing)

        mvarParameters.Add(parDamping.Name, parDamping)
        mvarParameters.Add(parFault.Name, parFault)
        mvarParameters.Add(parGround.Name, parGround)
        mvarParameters.Add(parPrimitive4.Name, parPrimitive4)
        mvarParameters.Add(parPrimitive5.Name, parPrimitive5)

        ReDim mvarPeriodo(num_parametro)

        mvarPeriodo(1) = 0
        mvarPeriodo(2) = 0.05
        mvarPeriodo(3) = 0.1
        mvarPeriodo(4) = 0.15
        mvarPeriodo(5) = 0.2
        mvarPeriodo(6) = 0.25
        mvarPeriodo(7) = 0.3
        mvarPeriodo(8) = 0.35
        mvarPeriodo(9) = 0.4
        mvarPeriodo(10) = 0.45
        mvarPeriodo(11) = 0.5
        mvarPeriodo(12) = 0.55
        mvarPeriodo(13) = 0.6
        mvarPeriodo(14) = 0.65
        mvarPeriodo(15) = 0.7
        mvarPeriodo(16) = 0.75
        mvarPeriodo(17) = 0.8
        mvarPeriodo(18) = 0.85
        mvarPeriodo(19) = 0.9
        mvarPeriodo(20) = 0.95
        mvarPeriodo(21) = 1
        mvarPeriodo(22) = 1.05
        mvarPeriodo(23) = 1.1
        mvarPeriodo(24) = 1.15
        mvarPeriodo(25) = 1.2
        mvarPeriodo(26) = 1.25
        mvarPeriodo(27) = 1.3
        mvarPeriodo(28) = 1.35
        mvarPeriodo(29) = 1.4
        mvarPeriodo(30) = 1.45
        mvarPeriodo(31) = 1.5
        mvarPeriodo(32) = 1.55
        mvarPeriodo(33) = 1.6
        mvarPeriodo(34) = 1.65
        mvarPeriodo(35) = 1.7
        mvarPeriodo(36) = 1.75
        mvarPeriodo(37) = 1.8
        mvarPeriodo(38) = 1.85
        mvarPeriodo(39) = 1.9
        mvarPeriodo(40) = 1.95
        mvarPeriodo(41) = 2
        mvarPeriodo(42) = 2.05
        mvarPeriodo(43) = 2.1
        mvarPeriodo(44) = 2.15
        mvarPeriodo(45) = 2.2
        mvarPeriodo(46) = 2.25
        mvarPeriodo(47) = 2.3
        mvarPeriodo(48) = 2.35
        mvarPeriodo(49) = 2.4
        mvarPeriodo(50) = 2.45
        mvarPeriodo(51) = 2.5
        mvarPeriodo(52) = 2.55
        mvarPeriodo(53) = 2.6
        mvarPeriodo(54) = 2.65
        mvarPeriodo(55) = 2.7
        mvarPeriodo(56) = 2.75
        mvarPeriodo(57) = 2.8
        mvarPeriodo(58) = 2.85
        mvarPeriodo(59) = 2.9
        mvarPeriodo(60) = 2.95
        mvarPeriodo(61) = 3
        mvarPeriodo(62) = 3.05
        mvarPeriodo(63) = 3.1
        mvarPeriodo(64) = 3.15
        mvarPeriodo(65) = 3.2
        mvarPeriodo(66) = 3.25
        mvarPeriodo(67) = 3.3
        mvarPeriodo(68) = 3.35
        mvarPeriodo(69) = 3.4
        mvarPeriodo(70) = 3.45
        mvarPeriodo(71) = 3.5
        mvarPeriodo(72) = 3.55
        mvarPeriodo(73) = 3.6
        mvarPeriodo(74) = 3.65
        mvarPeriodo(75) = 3.7
        mvarPeriodo(76) = 3.75
        mvarPeriodo(77) = 3.8
        mvarPeriodo(78) = 3.85
        mvarPeriodo(79) = 3.9
        mvarPeriodo(80) = 3.95
        mvarPeriodo(81) = 4

    End Sub

    ''' <summary>
    ''' This reports Focal, while the calculation measures the Joyner-Boore distance on its own.
    ''' </summary>
    Public ReadOnly Property DistanceType As TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            Return TipoDistancia.Focal
        End Get
    End Property

	Public ReadOnly Property OriginalUnits As String Implements IAttenuationModel.OriginalUnits
		Get
			Return "cm/s/s"
		End Get
	End Property

    ''' <summary>
    ''' The distance range of 1 to 100 and the magnitude range of 5 to 7.6 are the limits this model
    ''' declares to callers.
    ''' </summary>
    Public ReadOnly Property MinimumValidDistance As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property MaximumValidDistance As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            Return 100
        End Get
    End Property

    Public ReadOnly Property MinimumValidMagnitude As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            Return 5
        End Get
    End Property

    Public ReadOnly Property MaximumValidMagnitude As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            Return 7.6
        End Get
    End Property

    Public ReadOnly Property PhysicalDimension() As Dimensione Implements IAttenuationModel.PhysicalDimension
        Get
            Return New Acceleration()
        End Get
    End Property

    Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.Lognormal
        End Get
    End Property

    Public ReadOnly Property ShortName As String Implements IAttenuationModel.ShortName
        Get
            Return "Akkar and Bommer (2007)"
        End Get
    End Property


    Public ReadOnly Property BriefDescription As String Implements IAttenuationModel.BriefDescription
        Get
            Return "Attenuation relation obtained from 532 accelerograms from the strong motion databank of Europe and Middle East"
        End Get
    End Property

    Public ReadOnly Property TectonicRegion As TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Active_Shallow_Crustal
        End Get
    End Property

    ''' <summary>
    ''' Evaluates the model for period index I, which must match the period table and the first
    ''' coefficient index.
    ''' </summary>
    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As PointType, ByVal hypocenter As Seismicity.Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria
        ' The parameters are read again on every call, so a changed setting takes effect without
        ' rebuilding the model.
        paramDamping = Me.Parameter(mvarNombresParametros(1)).Value
        paramFault = Me.Parameter(mvarNombresParametros(2)).Value
        paramGround = Me.Parameter(mvarNombresParametros(3)).Value


        'parameters
        Dim CR, CN As Double
        Dim dp As Integer
        Dim LD, PGA, SA, desviacion_standard As Double

        Dim pi As Double = 3.141592654
        Dim variableAleatoria As WELTEZO.RandomFunctions.VariableAleatoria = New WELTEZO.RandomFunctions.VariableAleatoria(TipoDistribucion.Lognormal)

        Dim M, Rjb, Prof As Double
        Dim Caso_R, Caso_N As Double

        M = hypocenter.Magnitud
        Rjb = hypocenter.GetDistance(Site, TipoDistancia.JyB)

        Prof = hypocenter.GetProf(Site)
        dp = paramDamping


        ' Fault value 0 sets only Caso_R and value 1 sets only Caso_N; any other value, including
        ' 2, leaves both terms at zero.
        Select Case paramFault
            Case 0
                Caso_R = 1
                Caso_N = 0
            Case 1
                Caso_R = 0
                Caso_N = 1
            Case Else
                Caso_R = 0
                Caso_N = 0
        End Select

        ' ground condition
        ' CR = BC, Soft Soil   =  1   , else 0
        ' cn = Stiff Soil      =  1   , else 0

        Select Case paramGround
            ' Ground value 0, or any value outside 0 to 2, zeroes both site terms; 1 sets CR and 2
            ' sets CN, so at most one site coefficient applies.
            Case 0

                CR = 0
                CN = 0

            Case 1

                CR = 1
                CN = 0
            Case 2
                CR = 0
                CN = 1

            Case Else

                CR = 0
                CN = 0

        End Select

        ' LD is the base-10 log of the median. The distance term uses sqrt(Rjb² + b_6²), so a site
        ' at Rjb = 0 still gives a finite log whenever b_6 is nonzero.
        LD = b_1(I, dp) + b_2(I, dp) * M + b_3(I, dp) * M ^ 2 + (b_4(I, dp) + b_5(I, dp) * M) * Math.Log10((Rjb ^ 2 + b_6(I, dp) ^ 2) ^ 0.5) + b_7(I, dp) * CR + b_8(I, dp) * CN + b_9(I, dp) * Caso_R + b_10(I, dp) * Caso_N
        ' Two magnitude-dependent components are combined in quadrature and kept in log10 units.
        desviacion_standard = ((v11(I, dp) + v12(I, dp) * M) ^ 2 + (v21(I, dp) + v22(I, dp) * M) ^ 2) ^ 0.5

        ' Index 1 is period 0, so it skips the frequency scaling, which would divide by zero.
        If I = 1 Then
            SA = 10 ^ LD
        Else
            ' Multiplies by the squared circular frequency 2π/T; for example, index 11 (T = 0.5 s)
            ' gives ω ≈ 12.566 and a factor of ≈ 157.9.
            SA = (10 ^ LD) * ((2 * pi / mvarPeriodo(I)) ^ 2)

        End If


        ' Taking ln of 10^σ gives σ × ln 10, which turns the log10 deviation into a natural-log
        ' one; for example, σ = 0.3 becomes ≈ 0.691.
        PGA = (10 ^ (desviacion_standard))
        LD = Math.Log(PGA)

        'returning results
        variableAleatoria.Central = SA
        ' The lognormal variable takes its dispersion in natural-log units, while Central stays in
        ' the units of the linear median computed above.
        variableAleatoria.Dispersion = LD

        Return variableAleatoria

    End Function

End Class
