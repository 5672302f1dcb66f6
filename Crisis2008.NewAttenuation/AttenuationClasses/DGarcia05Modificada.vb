' Computes a log-normal spectral-acceleration estimate for intraslab subduction earthquakes at any
' period. It evaluates a log10 attenuation formula at two tabulated period rows and combines them
' for the requested period. The shared constructor fills sixteen coefficient rows once and then
' caps the depth coefficient, and each instance constructor lists the sixteen periods in the same
' row order. getAcceleration gets the row indices from SacaPeriodosInterpolacion, calls SacaAcel
' for each row, combines the two results, rescales the units and truncates. The remaining
' properties report fixed metadata such as validity ranges, units and distance type.
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports WELTEZO.RandomFunctions
Imports WELTEZO.RandomFunctions.ProbabilityFunctions
Imports Crisis2008.NewAttenuation.ClassBehavior
Imports Crisis2008.Seismicity.SeismicityClasses
Imports System.Math
Imports System.Runtime.InteropServices
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis.Geometry
Imports Crisis2008.NewAttenuation.DimensionClasses
Namespace AttenuationClasses

    <Serializable()> Public Class DGarcia05Modificada
        Inherits ClassBehavior.BaseAttenuation
        Implements AttenuationInterfaces.IAttenuationModel

        ' Para prever la aceleración espectral horizontal para terremotos intraplaca de subducción a las que pertenecen los intermedios de México.

        Private Shared Coef_1(NumPeriodo), Coef_2(NumPeriodo), Coef_3(NumPeriodo), Coef_4(NumPeriodo), Coef_5(NumPeriodo), Coef_Sigma(NumPeriodo) As Double
        Private Const NumPeriodo As Integer = 16

        ''' <summary>
        ''' Runs once before the type is first used, so the tables are complete before any
        ''' getAcceleration call. Coef_4 is 1 in every row, and only Coef_5 is changed after the
        ''' rows are set.
        ''' </summary>
        Shared Sub New()

            Coef_1(1) = -0.2
            Coef_2(1) = 0.59
            Coef_3(1) = -0.0039
            Coef_4(1) = 1
            Coef_5(1) = 8 / 1000
            Coef_Sigma(1) = 0.645

            Coef_1(2) = 0.03
            Coef_2(2) = 0.59
            Coef_3(2) = -0.0043
            Coef_4(2) = 1
            Coef_5(2) = 7 / 1000
            Coef_Sigma(2) = 0.737

            Coef_1(3) = 0.1
            Coef_2(3) = 0.58
            Coef_3(3) = -0.0043
            Coef_4(3) = 1
            Coef_5(3) = 8 / 1000
            Coef_Sigma(3) = 0.783

            Coef_1(4) = 0.2
            Coef_2(4) = 0.57
            Coef_3(4) = -0.0043
            Coef_4(4) = 1
            Coef_5(4) = 8 / 1000
            Coef_Sigma(4) = 0.783

            Coef_1(5) = 0.4
            Coef_2(5) = 0.55
            Coef_3(5) = -0.0041
            Coef_4(5) = 1
            Coef_5(5) = 8 / 1000
            Coef_Sigma(5) = 0.76

            Coef_1(6) = 0.05
            Coef_2(6) = 0.59
            Coef_3(6) = -0.0037
            Coef_4(6) = 1
            Coef_5(6) = 7 / 1000
            Coef_Sigma(6) = 0.645

            Coef_1(7) = -0.3
            Coef_2(7) = 0.63
            Coef_3(7) = -0.0033
            Coef_4(7) = 1
            Coef_5(7) = 5 / 1000
            Coef_Sigma(7) = 0.645

            Coef_1(8) = -0.6
            Coef_2(8) = 0.64
            Coef_3(8) = -0.0028
            Coef_4(8) = 1
            Coef_5(8) = 5 / 1000
            Coef_Sigma(8) = 0.622

            Coef_1(9) = -0.8
            Coef_2(9) = 0.67
            Coef_3(9) = -0.0024
            Coef_4(9) = 1
            Coef_5(9) = 4 / 1000
            Coef_Sigma(9) = 0.599

            Coef_1(10) = -1.3
            Coef_2(10) = 0.71
            Coef_3(10) = -0.002
            Coef_4(10) = 1
            Coef_5(10) = 4 / 1000
            Coef_Sigma(10) = 0.622

            Coef_1(11) = -1.7
            Coef_2(11) = 0.75
            Coef_3(11) = -0.0017
            Coef_4(11) = 1
            Coef_5(11) = 3 / 1000
            Coef_Sigma(11) = 0.645

            Coef_1(12) = -2.3
            Coef_2(12) = 0.81
            Coef_3(12) = -0.0014
            Coef_4(12) = 1
            Coef_5(12) = 2 / 1000
            Coef_Sigma(12) = 0.645

            Coef_1(13) = -2.7
            Coef_2(13) = 0.85
            Coef_3(13) = -0.0012
            Coef_4(13) = 1
            Coef_5(13) = 1 / 1000
            Coef_Sigma(13) = 0.599

            Coef_1(14) = -3.3
            Coef_2(14) = 0.89
            Coef_3(14) = -0.0009
            Coef_4(14) = 1
            Coef_5(14) = 1 / 1000
            Coef_Sigma(14) = 0.599

            Coef_1(15) = -3.9
            Coef_2(15) = 0.94
            Coef_3(15) = -0.0008
            Coef_4(15) = 1
            Coef_5(15) = 1 / 1000
            Coef_Sigma(15) = 0.576

            Coef_1(16) = -4.3
            Coef_2(16) = 0.97
            Coef_3(16) = -0.0007
            Coef_4(16) = 1
            Coef_5(16) = 1 / 1000
            Coef_Sigma(16) = 0.576

            ' Caps the depth coefficient at 0.006 after the table is built. Rows 1 to 6 (0.007 or
            ' 0.008) drop to 0.006, and rows 7 to 16 (0.005 or less) are unchanged. An edited row
            ' above still passes through this cap.
            For i As Integer = 1 To NumPeriodo
                Coef_5(i) = Min(Coef_5(i), 6 / 1000)
            Next

        End Sub

        Public Sub New()
            MyBase.New()
            mvarUserName = "Empty name"
            ' Sized 0 To NumPeriodo so that indices match the coefficient tables; element 0 stays
            ' at 0.
            ReDim mvarPeriodo(0 To NumPeriodo)

            ' Periods ascend from 0 to 5 s. Row i here must stay aligned with row i of the Shared
            ' tables, because the indices chosen for a period go straight to SacaAcel.
            mvarPeriodo(1) = 0
            mvarPeriodo(2) = 0.04
            mvarPeriodo(3) = 0.05
            mvarPeriodo(4) = 0.075
            mvarPeriodo(5) = 0.1
            mvarPeriodo(6) = 0.2
            mvarPeriodo(7) = 0.3
            mvarPeriodo(8) = 0.4
            mvarPeriodo(9) = 0.5
            mvarPeriodo(10) = 0.752
            mvarPeriodo(11) = 1
            mvarPeriodo(12) = 1.493
            mvarPeriodo(13) = 2
            mvarPeriodo(14) = 3
            mvarPeriodo(15) = 4
            mvarPeriodo(16) = 5

        End Sub

        Public ReadOnly Property TectonicRegion() As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements AttenuationInterfaces.IAttenuationModel.TectonicRegion
            Get
                Return Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime.Subduction
            End Get
        End Property


        Public ReadOnly Property ShortName() As String Implements AttenuationInterfaces.IAttenuationModel.ShortName
            Get
                Return "García et al. (2005) modified"
            End Get
        End Property

        Public ReadOnly Property DistanceType() As Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia Implements AttenuationInterfaces.IAttenuationModel.DistanceType
            Get
                ' Matches the distance type that SacaAcel requests from the hypocenter.
                Return Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia.Hipocentral
            End Get
        End Property

        Public Function getAcceleration(ByVal Period As Double, ByVal Site As PointType, _
                                        ByVal SiteInDegrees As PointType, ByVal hypocenter As Crisis2008.Seismicity.Hypocenter) As  _
            VariableAleatoria Implements AttenuationInterfaces.IAttenuationModel.getAcceleration

            Dim ag As VariableAleatoria
            Dim agad As VariableAleatoria
            Dim agai As VariableAleatoria
            Dim PIs, PSD As Double
            ' These locals shadow the Shared arrays of the same names. Inside this method they are
            ' integer row indices, not coefficients.
            Dim Coef_1, Coef_2 As Integer
            Dim SigmaTruncate As Double = SigmaTruncation
            Dim UnitsFactor As Double = UnitsCoefficient

            agad = New VariableAleatoria(TipoDistribucion.LogNormal)
            agai = New VariableAleatoria(TipoDistribucion.LogNormal)
            ag = New VariableAleatoria(TipoDistribucion.LogNormal)
            ' Obtains two row indices, with their periods PIs and PSD, for Period; SacaAcel then
            ' evaluates the formula at each row.
            SacaPeriodosInterpolacion(Period, PIs, PSD, Coef_1, Coef_2)
            agad = SacaAcel(Coef_1, Site, hypocenter)
            agai = SacaAcel(Coef_2, Site, hypocenter)
            ' Combines the two row estimates into one for the requested Period using PIs and PSD.
            ag = InterExtraPolate(Period, agad, PIs, agai, PSD)

            ' Only the median is rescaled. Multiplying a log-normal variable by a constant leaves
            ' its log spread unchanged, so Dispersion needs no change.
            ag.Central = ag.Central / UnitsFactor
            ag.Tipo = TipoDistribucion.LogNormal

            ' Truncates using SigmaTruncation as read at the top of the method.
            Return Trunca(ag, SigmaTruncate)

        End Function

        Public ReadOnly Property MinimumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
            Get
                ' Reported validity limits are 0.1 to 400 km and magnitude 5 to 8; getAcceleration
                ' itself does not check them.
                Return 0.1
            End Get
        End Property

        Public ReadOnly Property MaximumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
            Get
                Return 400
            End Get
        End Property


        Public ReadOnly Property MaximumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
            Get
                Return 8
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
        ''' Attenuation for use with Mexican gound motion data
        ''' </summary>
        Public ReadOnly Property BriefDescription() As String
            Get
                Return "Ground-motion prediction model for the horizontal spectral acceleration produced by intra-slab subduction earthquakes, obtained with intermediate-depth Mexican earthquakes. This version truncates the depth-related coeffcient (C5) to a maximum value of 0.006"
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


        ''' <summary>
        ''' Evaluates the model for one coefficient row I, which must lie between 1 and NumPeriodo.
        ''' It takes magnitude, depth and hypocentral distance from the hypocenter and combines the
        ''' distance with a magnitude-dependent term. It returns the median in cm/s/s with
        ''' Coef_Sigma(I) as the dispersion.
        ''' </summary>
        Private Function SacaAcel(ByVal I As Integer, ByVal Site As PointType, _
                                                ByVal hypocenter As Crisis2008.Seismicity.Hypocenter) _
                                                As VariableAleatoria

            Dim Acel As VariableAleatoria

            Dim Log10Acel, MC, Int_Term, Prof, Dist, distl As Double

            MC = hypocenter.Magnitud
            Prof = 0
            Prof = hypocenter.GetProf(Site)
            Dist = hypocenter.GetDistance(Site, Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia.Hipocentral)
            ' Magnitude-dependent near-source term in km. At M7, 0.507*7 = 3.549 and 10^3.549 ≈
            ' 3540, which times 0.0075 gives about 26.6.
            Int_Term = 0.0075 * 10 ^ (0.507 * MC)
            ' The root-sum-square keeps distl at least Int_Term, so Log10 stays defined even at
            ' zero distance. At Dist = 100 and M7, distl = sqrt(10000 + 705) ≈ 103.5.
            distl = Sqrt((Dist ^ 2 + Int_Term ^ 2))

            ' Worked example for row 1 (period 0) at M7, Dist 100 and Prof 50: -0.2 + 4.13 -
            ' 0.0039*103.5 - log10(103.5) + 0.006*50 ≈ 1.81, a median near 65 cm/s/s. This uses
            ' the capped Coef_5 of 0.006.
            Acel = New VariableAleatoria(TipoDistribucion.LogNormal)

            ' Log10Acel is a base-10 logarithm. Coef_4 is 1 in every row, giving 1/R
            ' geometric spreading; Coef_3 adds linear decay with distance and Coef_5 adds growth
            ' with depth.
            Log10Acel = Coef_1(I) + Coef_2(I) * MC + Coef_3(I) * distl - Coef_4(I) * Log10(distl) + Coef_5(I) * Prof
            ' Converts back from log10, so Log10Acel = 2 gives a median of 100 cm/s/s.
            Acel.Central = Pow(10, Log10Acel)
            ' Dispersion comes straight from the row, so it does not vary with magnitude or
            ' distance.
            Acel.Dispersion = Coef_Sigma(I)
            Acel.Tipo = TipoDistribucion.LogNormal

            SacaAcel = Acel

        End Function

#End Region


    End Class

End Namespace
