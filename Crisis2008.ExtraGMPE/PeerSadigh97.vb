' Computes a lognormal peak ground acceleration from magnitude and rupture distance, using one of
' two coefficient sets split at magnitude 6.5. The constructor registers a fault-type choice and a
' sigma switch in the inherited parameter table. getAcceleration reads both back by name on every
' call, so those names must match exactly. The period table holds one entry, period 0.
' getAccelerationIndexedPeriod ignores its index and delegates with period 0 and no degree
' coordinates. The median is divided by the base class's units coefficient, and the dispersion
' depends on magnitude unless the sigma switch is on.
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis.Geometry.PointType
Imports Crisis2008.Parametros
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports WELTEZO.RandomFunctions
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.Seismicity

''' <summary>
''' Ground motion relation developed by Sadigh et al. (1997), to be used in the
''' PEER Orange book ground motions
''' </summary>
''' <remarks></remarks>

<Serializable()> _
Public Class PeerSadigh97
    Inherits BaseAttenuation
    Implements IAttenuationModel

    ''' <summary>
    ''' Coefficients for magnitudes up to 6.5, shared by every instance. The median is exp(c1 + c2·M
    ''' + c4·ln(R + exp(c5 + c6·M))).
    ''' </summary>
    Private Shared c1 As Double = -0.624
    Private Shared c2 As Double = 1.0
    Private Shared c3 As Double = 0.0
    Private Shared c4 As Double = -2.1
    Private Shared c5 As Double = 1.29649
    Private Shared c6 As Double = 0.25
    ''' <summary>
    ''' Coefficients for magnitudes above 6.5. They use the same formula shape, with d5 and d6
    ''' building the distance offset.
    ''' </summary>
    Private Shared d1 As Double = -1.274
    Private Shared d2 As Double = 1.1
    Private Shared d3 As Double = 0.0
    Private Shared d4 As Double = -2.1
    Private Shared d5 As Double = -0.48451
    Private Shared d6 As Double = 0.524


    ''' <summary>
    ''' Constructor for this type of GMPE
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()
        MyBase.New()
        mvarUserName = ""

        'Fault type
        Dim ht As New Hashtable
        ' Keys 0 and 1 are the integers later read back through CInt. The default, 0, gives no
        ' rake scaling.
        ht.Clear()
        ht.Add(0, "Strike-slip/Normal")
        ht.Add(1, "Reverse")
        Dim par As New Parameters.ParEnumerated("Fault type", ht, 0, "")
        mvarParameters.Add(par.Name, par)

        'Set sigma to 0
        Dim par1 As New Parameters.ParBoolean("Set sigma to 0", "Set sigma to 0", True)
        ' Defaults to True, so every result carries dispersion 0.0001 until a user turns this
        ' switch off.
        mvarParameters.Add(par1.Name, par1)

        ' ReDim with bound 1 gives indices 0 and 1. Index 1 holds the single supported period, 0.
        ReDim mvarPeriodo(1)
        mvarPeriodo(1) = 0

    End Sub

    ReadOnly Property TectonicRegion() As TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Active_Shallow_Crustal
        End Get
    End Property

    ReadOnly Property BriefDescription() As String Implements IAttenuationModel.BriefDescription
        Get
            Return "Sadigh 1997 model, used for PEER tests. Works only for PGA (in g). Sigma can be set to 0, to be used in some PEER tests"
        End Get
    End Property

    ReadOnly Property DistanceType() As TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            Return TipoDistancia.Rrup
        End Get
    End Property

    Public Overrides Function getAcceleration(ByVal Period As Double, ByVal SiteKn As Crisis.Geometry.PointType, ByVal SiteInDegrees As Crisis.Geometry.PointType, ByVal hypocenter As Hypocenter) As VariableAleatoria
        Dim RakeEffect As Double
        ' Only the value 1 (Reverse) raises the median, by a factor of 1.2. Any other value keeps
        ' the factor at 1.0.
        Dim aa As Integer = CInt(Me.Parameter("Fault type").Value)

        Dim distancia As Double
        Dim afin As Double
        Dim bfin As Double
        Dim absa As VariableAleatoria

        RakeEffect = 1.0
        If aa = 1 Then
            RakeEffect = 1.2
        End If

        absa = New VariableAleatoria(TipoDistribucion.LogNormal)

        ' Rupture distance. The positive exponential added to it keeps the logarithm's argument
        ' above zero even at zero distance.
        distancia = hypocenter.GetDistance(SiteKn, TipoDistancia.Rrup)
        If (hypocenter.Magnitud <= 6.5) Then

            ' Worked example for M = 6 at 10 km: bfin = exp(1.29649 + 1.5) ≈ 16.39. The median is
            ' then exp(-0.624 + 6 - 2.1·ln 26.39) ≈ exp(-1.497) ≈ 0.224, before the rake factor
            ' and units division.
            bfin = Math.Exp(c5 + c6 * hypocenter.Magnitud)
            absa.Central = RakeEffect * Math.Exp(c1 + c2 * hypocenter.Magnitud + c4 * Math.Log(distancia + bfin))
            'DUDA: si la aceleracion no es PGA ¿como es el factor de conversion de unidades en las relaciones que ajustan pseudivelocidad y pseudodesplazamiento
            absa.Central = absa.Central / Me.UnitsCoefficient


        Else
            ' For M above 6.5 the offset is exp(d5 + d6·M). At M = 7 that is exp(3.18449) ≈ 24.2.
            afin = Math.Exp(d5 + d6 * hypocenter.Magnitud)

            absa.Central = RakeEffect * Math.Exp(d1 + d2 * hypocenter.Magnitud + d4 * Math.Log(distancia + afin))
            absa.Central = absa.Central / Me.UnitsCoefficient
        End If


        'IMPORTANTE : PEER sigma TEST
        'Comprmobamos el valor de sigsca_factor
        If CBool(Me.Parameter("Set sigma to 0").Value) Then
            ' Uses a tiny non-zero dispersion rather than exactly 0, so the lognormal keeps a
            ' positive spread.
            absa.Dispersion = 0.0001
        Else
            ' Below the cap the dispersion is 1.39 − 0.14·M, so M = 6 gives 0.55. At 7.21 the
            ' formula gives about 0.381, so switching to the fixed 0.38 causes almost no jump.
            If hypocenter.Magnitud > 7.21 Then
                absa.Dispersion = 0.38
            Else
                absa.Dispersion = 1.39 - 0.14 * (hypocenter.Magnitud)
            End If

        End If


        Return absa

    End Function

    ReadOnly Property MaximumValidDistance() As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            Return (200.0)
        End Get
    End Property
    ReadOnly Property MaximumValidMagnitude() As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            Return (8.0)
        End Get
    End Property
    ReadOnly Property MinimumValidDistance() As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            Return (0.01)
        End Get
    End Property
    ReadOnly Property MinimumValidMagnitude() As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            Return (4.0)
        End Get
    End Property
    ReadOnly Property OriginalUnits() As String Implements IAttenuationModel.OriginalUnits
        Get
            Return ("g")
        End Get
    End Property
    ReadOnly Property PhysicalDimension() As Dimensione Implements IAttenuationModel.PhysicalDimension
        Get
            Return (New Acceleration)
        End Get
    End Property
    ReadOnly Property ResidualDistribution() As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.LogNormal
        End Get
    End Property
    ReadOnly Property ShortName() As String Implements IAttenuationModel.ShortName
        Get
            Return "PEER Sadigh 97"
        End Get
    End Property

    ''' <summary>
    ''' PeriodIndex is not used. The only stored period is 0, so every index yields the PGA result.
    ''' </summary>
    Public Overrides Function getAccelerationIndexedPeriod(ByVal PeriodIndex As Integer, ByVal Site As Crisis.Geometry.PointType, ByVal hypocenter As Hypocenter) As VariableAleatoria
        Return Me.getAcceleration(0, Site, Nothing, hypocenter)
    End Function
End Class
