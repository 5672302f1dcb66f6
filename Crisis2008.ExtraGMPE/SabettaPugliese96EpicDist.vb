Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis.Geometry.PointType
Imports Crisis2008.Seismicity
Imports WELTEZO.RandomFunctions
Imports Crisis2008.Parametros
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Parametros.Interfases
Imports System.Math


''' <summary>
''' Class to implement the attenuation relation for the probabilistic seismic
''' hazard assessment of Italy by Sabeta and Pugliese (1996)
''' </summary>
''' <remarks>Original coefficients are in terms of spectral pseudovelocities: they were converted to
''' pseudoaccelerations, because spectral pseudovelocities are incompatible with
''' this attenuation package. Must be considered as a research purposes only
''' implementation</remarks>
<Serializable()> _
Public Class SabettaPugliese96EpicDist
    Inherits BaseAttenuation
    Implements IAttenuationModel

    ''' <summary>
    ''' Overwritten from the "Ground type" parameter at the start of every
    ''' getAccelerationIndexedPeriod call. Its value selects which alluvium term applies.
    ''' </summary>
    Protected paramSite As Integer
    ''' <summary>
    ''' 0 Raw coefficients
    ''' 1 Smooth coefficients
    ''' </summary>
    Protected paramCoef As Integer

    ''' <summary>
    ''' Parameter names at indices 1 to 4; index 0 is not used. The constructor and
    ''' getAccelerationIndexedPeriod both look parameters up by these strings.
    ''' </summary>
    Private Shared mvarNombresParametros() As String
    ''' <summary>
    ''' Every coefficient table is indexed by period index 1 to 15 and coefficient type (0 raw, 1
    ''' smooth). Only columns 0 and 1 are assigned.
    ''' </summary>
    Private Shared a_1(,) As Double  'Los valores de PGA, son cm/s/s
    Private Shared b_1(,) As Double
    Private Shared c_1(,) As Double
    Private Shared e_1(,) As Double
    Private Shared e_2(,) As Double
    Private Shared h_1(,) As Double
    ''' <summary>
    ''' Standard deviation of the base-10 logarithm. getAccelerationIndexedPeriod converts it to
    ''' natural-log units before storing it as dispersion.
    ''' </summary>
    Private Shared var_1(,) As Double

#Region "Constructor"
    ''' <summary>
    ''' Constructor for this type of GMPE
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()
        MyBase.New()

        mvarUserName = ""

        'Creamos los parámetros
        'Type of coefficients
        Dim ht As New Hashtable
        ht.Clear()
        ht.Add(0, "Raw")
        ht.Add(1, "Smooth")
        ' Reading the shared name array here works because the shared constructor has already
        ' filled it before the first instance is built.
        Dim par As New Parameters.ParEnumerated(mvarNombresParametros(2), ht, 0, "")

        ' Type of soils
        ht.Clear()
        ht.Add(0, "Otherwise")
        ht.Add(1, "Shallow Alluvium Sites")
        ht.Add(2, "Deep Alluvium Sites")

        ' Keys 0, 1 and 2 map to the three site cases handled in getAccelerationIndexedPeriod. The
        ' default is 0, with no alluvium term.
        Dim par4 As New Parameters.ParEnumerated(mvarNombresParametros(1), ht, 0, "")


        'Sigma truncation
        Dim par2 As New ParPrimitive(mvarNombresParametros(3), TipoParametro.TDouble, 0, -1.0E+20, 1.0E+20, Nothing)

        'Ponemos el coeficiente de unidades.
        Dim par3 As New ParPrimitive(mvarNombresParametros(4), TipoParametro.TDouble, 1, 1.0E-20, 1.0E+20, Nothing)

        'Añadimos los parámetros al objeto
        mvarParameters = New Hashtable

        ' The table was just replaced with a new Hashtable, so these four entries are the only
        ' parameters. Anything the base constructor added is dropped.
        mvarParameters.Add(par.Name, par)
        mvarParameters.Add(par4.Name, par4)
        mvarParameters.Add(par2.Name, par2)
        mvarParameters.Add(par3.Name, par3)

        'Los periodos
        Dim _nPeriods As Integer = 15
        ' The bound of 15 gives indices 0 to 15, used from 1. Each index must match the same row
        ' of the coefficient tables. Index 1, period 0, is treated as PGA.
        ReDim mvarPeriodo(_nPeriods)
        mvarPeriodo(1) = 0.0
        mvarPeriodo(2) = 0.04
        mvarPeriodo(3) = 0.0666666666666667
        mvarPeriodo(4) = 0.1
        mvarPeriodo(5) = 0.149925037481259
        mvarPeriodo(6) = 0.2
        mvarPeriodo(7) = 0.3003003003003
        mvarPeriodo(8) = 0.4
        mvarPeriodo(9) = 0.5
        mvarPeriodo(10) = 0.75187969924812
        mvarPeriodo(11) = 1.0
        mvarPeriodo(12) = 1.49253731343284
        mvarPeriodo(13) = 2.0
        mvarPeriodo(14) = 3.03030303030303
        mvarPeriodo(15) = 4.0


    End Sub
#End Region

    ReadOnly Property DistanceType() As TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            Return TipoDistancia.Epicentral
        End Get
    End Property

    ReadOnly Property OriginalUnits() As String Implements IAttenuationModel.OriginalUnits
        Get
            Return ("cm/s/s")
        End Get
    End Property

#Region "Rango de valores"
    ReadOnly Property MinimumValidDistance() As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            Return 1.0
        End Get
    End Property
    ReadOnly Property MaximumValidDistance() As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            Return 100.0
        End Get
    End Property
    ReadOnly Property MinimumValidMagnitude() As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            Return 4.6 '<--Para que el coeficiente sea el mismo hasta M6.8
        End Get
    End Property
    ReadOnly Property MaximumValidMagnitude() As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            Return 6.8
        End Get
    End Property
#End Region

#Region "Propiedades Generales"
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

#End Region


#Region "Nombre Resumido"
    ReadOnly Property ShortName() As String Implements IAttenuationModel.ShortName
        Get
            Return ("Sabeta and Pugliese (1996; epicentral Distance)")
        End Get
    End Property

#End Region

#Region "Breve Descripcion"
    ''' <summary>
    ''' Breve Descripcion de la leyes de atenuacion.
    ''' </summary>
    ''' <value>String</value> 
    ''' <remarks>         
    ''' </remarks>

    ReadOnly Property BriefDescription() As String Implements IAttenuationModel.BriefDescription
        Get
            Return ("Developed using Italian strong-ground motion data. Original coefficients are for PGA " & _
                    "and spectral pseudovelocities; the latter have been converted to pseaudoaccelerations. " & _
                    "This version uses epicentral distance")
        End Get
    End Property

#End Region
    ReadOnly Property TectonicRegion() As TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Active_Shallow_Crustal
        End Get
    End Property

    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As Crisis.Geometry.PointType, ByVal hypocenter As Hypocenter) As VariableAleatoria
        Dim SType As Integer
        ' These fields belong to the instance and are reassigned on each call before the
        ' coefficients are chosen.
        paramSite = CInt(Me.Parameter(mvarNombresParametros(1)).Value)
        paramCoef = CInt(Me.Parameter(mvarNombresParametros(2)).Value)

        Dim Intensidad As Double
        Dim Logaritmo As Double, DeltaLog As Double
        Dim CoefInter As Double
        Dim CoefMagnitud As Double, CoefDistancia As Double, CoefAlluvium As Double, CoefAllDeep As Double
        Dim magni As Double, repi As Double, haypo As Double, Phi As Double
        Dim Delta_TERM2 As Double
        Dim IntensidadVA As New VariableAleatoria(TipoDistribucion.LogNormal)
        magni = hypocenter.Magnitud
        repi = hypocenter.GetDistance(Site, TipoDistancia.Epicentral)
        Phi = 3.14159265358979

        'VARIABLES CONDITIONED BY PERIODI
        Select Case paramCoef

            ' Any value other than 0 or 1 leaves SType at its default of 0, so raw coefficients
            ' are used.
            Case 0 'raw
                SType = 0
            Case 1 'smooth
                SType = 1
        End Select

        ' A site value outside 0 to 2 leaves both terms at their default of 0, the same as
        ' "Otherwise".
        Select Case paramSite
            Case 0 'OTHERWISE
                CoefAlluvium = 0
                CoefAllDeep = 0

            Case 1 'shallow
                CoefAlluvium = 1
                CoefAllDeep = 0

            Case 2 'deep
                CoefAlluvium = 0
                CoefAllDeep = 1

        End Select

        ' Looked up before the median, with the same row and column as the other coefficients.
        Delta_TERM2 = var_1(I, SType)

        CoefInter = a_1(I, SType)
        CoefMagnitud = b_1(I, SType)
        CoefDistancia = c_1(I, SType)
        haypo = h_1(I, SType)
        ' Worked example for PGA (I = 1), raw, M = 6, 10 km, "Otherwise" site: √(100 + 25) ≈ 11.18
        ' and its log10 is ≈ 1.0485. The log is then 1.146669 + 2.178 − 1.0485 ≈ 2.276, so the
        ' median is about 189 cm/s/s.
        Logaritmo = (CoefInter + _
                        CoefMagnitud * magni + _
                        CoefDistancia * Math.Log10((repi ^ 2 + haypo ^ 2) ^ 0.5) + _
                        e_1(I, SType) * CoefAlluvium + _
                        e_2(I, SType) * CoefAllDeep)

        ' Row 1 is already acceleration. Dividing by its period, 0, would fail, so it skips the
        ' scaling.
        If I = 1 Then
            Intensidad = 10 ^ Logaritmo   'ESCRITO EN CM/S/S
        Else
            ' Multiplies by 2π/T to turn the pseudovelocity into pseudoacceleration. For I = 11 (T
            ' = 1) the factor is about 6.283.
            Intensidad = 10 ^ Logaritmo * (2 * Phi / mvarPeriodo(I))  'CONVERSION A ACELERACION, (PARA NO ECHAR) PERIODO CERO
            'AQUI ESTARIAMOS EN CM/S/S
        End If

        'Pasamos a radianes
        DeltaLog = Math.Log(10 ^ Delta_TERM2)


        IntensidadVA.Central = Intensidad
        ' DeltaLog equals var_1 × ln 10, which rescales a base-10 deviation to natural-log units.
        ' For example, 0.19 becomes about 0.4375.
        IntensidadVA.Dispersion = DeltaLog
        Return (IntensidadVA)

    End Function

    'Se llena la matriz de estimacion de valores
    Shared Sub New()
        ' Runs once, before the first instance is created, so the names and tables are ready for
        ' the instance constructor.
        Dim _nPeriodos = 15
        ReDim mvarNombresParametros(4)
        mvarNombresParametros(1) = "Ground type"
        mvarNombresParametros(2) = "Type of Coefficients"
        mvarNombresParametros(3) = "Sigma truncation"
        mvarNombresParametros(4) = "Units coefficient"

        ' Bounds 15 and 2 give indices 0 to 15 by 0 to 2. Only rows 1 to 15 and columns 0 and 1
        ' are assigned below.
        ReDim a_1(_nPeriodos, 2)
        ReDim b_1(_nPeriodos, 2)
        ReDim c_1(_nPeriodos, 2)
        ReDim e_1(_nPeriodos, 2)
        ReDim e_2(_nPeriodos, 2)
        ReDim h_1(_nPeriodos, 2)
        ReDim var_1(_nPeriodos, 2)


        ' FOR PERIOD = 0.0 SEC, PGA (CM/S**2)
        '  'Raw
        a_1(1, 0) = 1.146669007 ' 1.01
        b_1(1, 0) = 0.363
        ' c_1 is −1.0 in every row and column, so the distance term is always minus log10 of √(R²
        ' + h²).
        c_1(1, 0) = -1.0
        e_1(1, 0) = 0.195
        e_2(1, 0) = 0
        h_1(1, 0) = 5.0
        var_1(1, 0) = 0.19

        '   'Smooth
        a_1(1, 1) = 1.146669007
        ' The smooth PGA row repeats the raw one, so the coefficient type does not change the PGA
        ' result.
        b_1(1, 1) = 0.363
        c_1(1, 1) = -1.0
        e_1(1, 1) = 0.195
        e_2(1, 1) = 0
        h_1(1, 1) = 5.0
        var_1(1, 1) = 0.19

        '  FOR PERIOD = 0.04 SEC
        '  'Raw
        a_1(2, 0) = -0.817
        b_1(2, 0) = 0.336
        c_1(2, 0) = -1.0
        e_1(2, 0) = 0.174
        e_2(2, 0) = 0
        h_1(2, 0) = 4.7
        var_1(2, 0) = 0.195

        ' 'Smooth
        a_1(2, 1) = -0.817
        b_1(2, 1) = 0.33
        c_1(2, 1) = -1.0
        e_1(2, 1) = 0.161
        e_2(2, 1) = 0
        h_1(2, 1) = 4.7
        var_1(2, 1) = 0.195

        '  FOR PERIOD = 0.0666666666666667 SEC
        ' 'Raw
        a_1(3, 0) = -0.312
        b_1(3, 0) = 0.304
        c_1(3, 0) = -1.0
        e_1(3, 0) = 0.137
        e_2(3, 0) = 0
        h_1(3, 0) = 6.5
        var_1(3, 0) = 0.194

        '  'Smooth
        a_1(3, 1) = -0.312
        b_1(3, 1) = 0.304
        c_1(3, 1) = -1.0
        e_1(3, 1) = 0.161
        e_2(3, 1) = 0
        h_1(3, 1) = 6.3
        var_1(3, 1) = 0.2

        '  FOR PERIOD = 0.1 SEC
        ' 'Raw
        a_1(4, 0) = -0.019
        b_1(4, 0) = 0.304
        c_1(4, 0) = -1.0
        e_1(4, 0) = 0.194
        e_2(4, 0) = 0
        h_1(4, 0) = 6.3
        var_1(4, 0) = 0.214

        '  'Smooth
        a_1(4, 1) = -0.019
        b_1(4, 1) = 0.304
        c_1(4, 1) = -1.0
        e_1(4, 1) = 0.161
        e_2(4, 1) = 0
        h_1(4, 1) = 6.2
        var_1(4, 1) = 0.208

        ' FOR PERIOD = 0.149925037481259 SEC
        '  'Raw
        a_1(5, 0) = 0.222
        b_1(5, 0) = 0.311
        c_1(5, 0) = -1.0
        e_1(5, 0) = 0.161
        e_2(5, 0) = 0
        h_1(5, 0) = 5.8
        var_1(5, 0) = 0.22

        '  'Smooth
        a_1(5, 1) = 0.222
        b_1(5, 1) = 0.31
        c_1(5, 1) = -1.0
        e_1(5, 1) = 0.161
        e_2(5, 1) = 0
        h_1(5, 1) = 5.9
        var_1(5, 1) = 0.22

        ' FOR PERIOD = 0.2 SEC
        '  'Raw
        a_1(6, 0) = 0.296
        b_1(6, 0) = 0.326
        c_1(6, 0) = -1.0
        e_1(6, 0) = 0.126
        e_2(6, 0) = 0
        h_1(6, 0) = 5.8
        var_1(6, 0) = 0.238

        '  'Smooth
        a_1(6, 1) = 0.296
        b_1(6, 1) = 0.323
        c_1(6, 1) = -1.0
        e_1(6, 1) = 0.161
        e_2(6, 1) = 0
        h_1(6, 1) = 5.7
        var_1(6, 1) = 0.234

        '  FOR PERIOD = 0.3003003003003 SEC
        ' 'Raw
        a_1(7, 0) = 0.202
        b_1(7, 0) = 0.354
        c_1(7, 0) = -1.0
        e_1(7, 0) = 0.147
        e_2(7, 0) = 0
        h_1(7, 0) = 5.5
        var_1(7, 0) = 0.26

        '  'Smooth
        a_1(7, 1) = 0.1
        b_1(7, 1) = 0.377
        c_1(7, 1) = -1.0
        e_1(7, 1) = 0.185
        ' From this smooth row onward (and from row 9 in the raw column) e_2 is nonzero. Below
        ' that, choosing deep alluvium has no effect.
        e_2(7, 1) = 0.02
        h_1(7, 1) = 5.4
        var_1(7, 1) = 0.26

        '  FOR PERIOD = 0.4 SEC
        ' 'Raw
        a_1(8, 0) = -0.281
        b_1(8, 0) = 0.442
        c_1(8, 0) = -1.0
        e_1(8, 0) = 0.219
        e_2(8, 0) = 0.0
        h_1(8, 0) = 4.8
        var_1(8, 0) = 0.285

        '  'Smooth
        a_1(8, 1) = -0.281
        b_1(8, 1) = 0.445
        c_1(8, 1) = -1.0
        e_1(8, 1) = 0.222
        e_2(8, 1) = 0.078
        h_1(8, 1) = 5.2
        var_1(8, 1) = 0.28

        '  FOR PERIOD = 0.5 SEC
        ' 'Raw
        a_1(9, 0) = -0.65
        b_1(9, 0) = 0.498
        c_1(9, 0) = -1.0
        e_1(9, 0) = 0.249
        e_2(9, 0) = 0.124
        h_1(9, 0) = 5.1
        var_1(9, 0) = 0.301

        '  'Smooth
        a_1(9, 1) = -0.595
        b_1(9, 1) = 0.5
        c_1(9, 1) = -1.0
        e_1(9, 1) = 0.23
        e_2(9, 1) = 0.124
        h_1(9, 1) = 5.0
        var_1(9, 1) = 0.29

        '  FOR PERIOD = 0.75187969924812 SEC
        ' 'Raw
        a_1(10, 0) = -1.006
        b_1(10, 0) = 0.557
        c_1(10, 0) = -1.0
        e_1(10, 0) = 0.12
        e_2(10, 0) = 0.208
        h_1(10, 0) = 4.4
        var_1(10, 0) = 0.278

        '  'Smooth
        a_1(10, 1) = -1.0
        b_1(10, 1) = 0.57
        c_1(10, 1) = -1.0
        e_1(10, 1) = 0.12
        e_2(10, 1) = 0.19
        h_1(10, 1) = 4.7
        var_1(10, 1) = 0.303

        '  FOR PERIOD = 1 SEC
        ' 'Raw
        a_1(11, 0) = -1.297
        b_1(11, 0) = 0.605
        c_1(11, 0) = -1.0
        ' For raw rows 11 to 15, e_1 is 0, so a shallow alluvium site gives the same result as
        ' "Otherwise" at those periods.
        e_1(11, 0) = 0.0
        e_2(11, 0) = 0.209
        h_1(11, 0) = 4.2
        var_1(11, 0) = 0.271

        '  'Smooth
        a_1(11, 1) = -1.28
        b_1(11, 1) = 0.612
        c_1(11, 1) = -1.0
        e_1(11, 1) = 0.05
        e_2(11, 1) = 0.208
        h_1(11, 1) = 4.4
        var_1(11, 1) = 0.308

        '  FOR PERIOD = 1.49253731343284 SEC
        ' 'Raw
        a_1(12, 0) = -1.647
        b_1(12, 0) = 0.654
        c_1(12, 0) = -1.0
        e_1(12, 0) = 0.0
        e_2(12, 0) = 0.165
        h_1(12, 0) = 4.4
        var_1(12, 0) = 0.27

        '  'Smooth
        a_1(12, 1) = -1.647
        b_1(12, 1) = 0.66
        c_1(12, 1) = -1.0
        e_1(12, 1) = 0.01
        e_2(12, 1) = 0.175
        h_1(12, 1) = 4.0
        var_1(12, 1) = 0.315

        '  FOR PERIOD = 2 SEC
        ' 'Raw
        a_1(13, 0) = -2.082
        b_1(13, 0) = 0.706
        c_1(13, 0) = -1.0
        e_1(13, 0) = 0.0
        e_2(13, 0) = 0.157
        h_1(13, 0) = 3.4
        var_1(13, 0) = 0.32

        '  'Smooth
        a_1(13, 1) = -1.9
        b_1(13, 1) = 0.687
        c_1(13, 1) = -1.0
        e_1(13, 1) = 0.0
        e_2(13, 1) = 0.15
        h_1(13, 1) = 3.6
        var_1(13, 1) = 0.319

        '  FOR PERIOD = 3.03030303030303 SEC
        ' 'Raw
        a_1(14, 0) = -2.146
        b_1(14, 0) = 0.675
        c_1(14, 0) = -1.0
        e_1(14, 0) = 0.0
        e_2(14, 0) = 0.109
        h_1(14, 0) = 2.7
        var_1(14, 0) = 0.344

        '  'Smooth
        a_1(14, 1) = -2.25
        b_1(14, 1) = 0.715
        c_1(14, 1) = -1.0
        e_1(14, 1) = 0.0
        e_2(14, 1) = 0.108
        h_1(14, 1) = 3.0
        var_1(14, 1) = 0.319

        '  FOR PERIOD = 4 SEC
        ' 'Raw
        a_1(15, 0) = -2.409
        b_1(15, 0) = 0.684
        c_1(15, 0) = -1.0
        e_1(15, 0) = 0.0
        e_2(15, 0) = 0.111
        h_1(15, 0) = 2.7
        var_1(15, 0) = 0.303

        '  'Smooth
        a_1(15, 1) = -2.5
        ' Row 15 is the last filled row. It matches the final entry of the instance period table,
        ' 4.0.
        b_1(15, 1) = 0.725
        c_1(15, 1) = -1.0
        e_1(15, 1) = 0.0
        e_2(15, 1) = 0.1
        h_1(15, 1) = 2.6
        var_1(15, 1) = 0.319

    End Sub

End Class
