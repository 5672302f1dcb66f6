Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis.Geometry.PointType
Imports Crisis2008.Seismicity
Imports WELTEZO.RandomFunctions


''' <summary>
''' Class to implement the relationships for attenuation of seismic
''' intensity in Italy Pasolini et al. (2008)
''' </summary>
''' <remarks>Only valid for PGA</remarks>
<Serializable()> _
Public Class PasoliniEtAl08
    Inherits BaseAttenuation
    Implements IAttenuationModel

    'Parameters for each period and F type
    Sub New()
        MyBase.New()
        mvarUserName = ""

        'Eliminamos los parámetros no necesarios
        mvarParameters.Remove(SigmaTruncationName)
        mvarParameters.Remove(UnitsCoefficientName)

        ' Period arrays are 1-based here; slot 1 holds the only period, 0, and slot 0 is
        ' unused.
        ReDim mvarPeriodo(1)
        mvarPeriodo(1) = 0
    End Sub


    ReadOnly Property TectonicRegion() As TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Active_Shallow_Crustal
        End Get
    End Property

    ReadOnly Property DistanceType() As TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            Return TipoDistancia.Epicentral
        End Get
    End Property

    ReadOnly Property OriginalUnits() As String Implements IAttenuationModel.OriginalUnits
        Get
            Return "Mercalli-Cancani-Sieberg Intensity"
        End Get
    End Property


#Region "GetAcceleration"
    ''' <summary>
    ''' Funcion para calcular el valor de la aceleracion segun la atenuacion escogida. 
    ''' </summary>
    ''' <param name="Period">Periodo para calcular la atenuacion </param>
    ''' <param name="SiteKn">Coordenadas del punto o vector de Puntos donde calcular la atenuacion</param>
    ''' <param name="SiteInDegrees">Coordenadas del punto en grados o vector de Puntos donde calcular la atenuacion. Solo para relaciones de atenuacion areales.
    '''                                       Para las puntuales debe ser Nothing</param>
    ''' <param name="hypocenter">Si se calcula la variable hypocenter.distance, en lugar de accel, en km. <seealso cref="Hypocenter">Hypocenter</seealso></param>
    ''' <returns>Valor de la aceleracion, valor de la dispersion</returns> 
    ''' <remarks>     Variables Global
    '''               Se obvian los siguientes casos:
    '''               No isoista condiciones certeza, ni condiciones de fuentes superficiales
    ''' </remarks>
    Public Overrides Function getAcceleration(ByVal Period As Double, _
                                             ByVal SiteKn As Crisis.Geometry.PointType, _
                                             ByVal SiteInDegrees As Crisis.Geometry.PointType, _
                                             ByVal hypocenter As Hypocenter _
                                             ) As VariableAleatoria

        ' Periods outside MinValidPeriod..MaxValidPeriod throw before any distance is
        ' computed, so callers must ask for the single period this model holds.
        If (Period < MinValidPeriod Or Period > MaxValidPeriod) Then Throw New InvalidCastException("This class is valid only for Period T=0")

        '******************************************************************************************
        '***************   V A R I A B L E S   D E C L A R A T I O N S   **************************
        '******************************************************************************************
        Dim hoC As Double, HoR As Double
        Dim Distancia As Double, LogHo As Double, LogAzero As Double
        Dim Logit As Double
        Dim IntensidadVA As New VariableAleatoria(TipoDistribucion.Normal)
        ' Epicentral distance in km, matching DistanceType; the valid ranges below are 0 to
        ' 140 km and magnitude 4 to 7.
        Distancia = hypocenter.GetDistance(SiteKn, TipoDistancia.Epicentral)

        hoC = 3.91
        ' HoR adds the fixed term hoC to the epicentral distance, so at the epicentre HoR
        ' equals hoC and both distance terms in LogAzero become zero.
        HoR = (Distancia ^ 2 + hoC ^ 2) ^ 0.5
        LogHo = (-5.862 + 2.46 * hypocenter.Magnitud)

        ' Math.Log is the natural logarithm. Example: M 6 at 10 km gives HoR about 10.74,
        ' LogHo 8.898, LogAzero about 7.79 and Central about 8.29; at 0 km Central is 9.398.
        LogAzero = LogHo - 0.0086 * (HoR - hoC) - 1.037 * (Math.Log(HoR) - Math.Log(hoC))
        Logit = LogAzero + 0.5

        IntensidadVA.Central = Logit

        '**********************************************************************
        '   E S T I M A C I O N   D E   L A   D I S P E R S I O N 
        '**********************************************************************
        IntensidadVA.Dispersion = 0.87

        ' The dispersion is the fixed 0.87 set above, whatever the magnitude or distance.
        Return IntensidadVA
    End Function

#End Region


    ReadOnly Property MinimumValidDistance() As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            Return 0 'km
        End Get
    End Property
    ReadOnly Property MaximumValidDistance() As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            Return 140 'km
        End Get
    End Property
    ReadOnly Property MinimumValidMagnitude() As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            Return 4
        End Get
    End Property
    ReadOnly Property MaximumValidMagnitude() As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            Return 7
        End Get
    End Property

    ReadOnly Property PhysicalDimension() As Dimensione Implements IAttenuationModel.PhysicalDimension
        Get
            Return New MCSI
        End Get
    End Property
    ReadOnly Property ResidualDistribution() As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.Normal
        End Get
    End Property

#Region "Nombre Resumido"
    ReadOnly Property ShortName() As String Implements IAttenuationModel.ShortName
        Get
            Return ("Pasolini et al. (2008)")
        End Get
    End Property

#End Region

#Region "Breve Descripcion"
    ReadOnly Property BriefDescription() As String Implements IAttenuationModel.BriefDescription
        Get
            Return ("Relationships for attenuation of seismic intensity in Italy, using " & _
                " the Parametric Catalog of Italian Earthquakes (CPTI04) and the related " & _
                "database of macroseismic intensity observations in Italy (DBMI04)")
        End Get
    End Property

#End Region


    Public Overrides Function getAccelerationIndexedPeriod(ByVal PeriodIndex As Integer, ByVal Site As Crisis.Geometry.PointType, ByVal hypocenter As Hypocenter) As VariableAleatoria
        ' The period index is ignored: every request is evaluated at period 0, with no site in
        ' degrees.
        Return Me.getAcceleration(0, Site, Nothing, hypocenter)
    End Function
End Class
