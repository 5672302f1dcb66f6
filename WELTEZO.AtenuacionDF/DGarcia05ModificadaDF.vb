' Predicts horizontal spectral acceleration for intermediate-depth subduction events as a
' lognormal variable whose median is scaled by a fixed site-amplification curve. The shared
' constructor fills six coefficient tables for 16 period slots, adjusts two of them, and loads one
' shared amplification curve. The instance constructor fills the matching inherited period list.
' getAccelerationIndexedPeriod combines magnitude, focal distance and the hypocenter's GetProf
' value into a base-10 log median, multiplies by the curve's factor at the slot's period, and
' attaches the slot's dispersion.
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports WELTEZO.RandomFunctions
Imports Crisis.Geometry
Imports Crisis2008.Seismicity
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports WELTEZO.MiniGraph

<Serializable()> Public Class DGarcia05ModificadaDF
    Inherits BaseAttenuation
    Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel

    ' model List
    Private Shared Coef_1() As Double
    ''' <summary>
    ''' These tables are sized in the shared constructor to NumPeriodo + 1 elements; slot 0 stays
    ''' unused so that indices 1 to 16 align with mvarPeriodo.
    ''' </summary>
    Private Shared Coef_2() As Double
    Private Shared Coef_3() As Double
    Private Shared Coef_4() As Double
    Private Shared Coef_5() As Double
    Private Shared Coef_Sigma() As Double

    ''Site effects
    Private Shared mvarDFSiteEffects As New MiniGraph.Curva(1, System.Drawing.Color.AliceBlue)

    ''' <summary>
    ''' NumPeriodo fixes the slot count for every table and for the period list, so changing it
    ''' requires new rows in both constructors.
    ''' </summary>
    Private Const NumPeriodo As Integer = 16

    ''' <summary>
    ''' Shared field initializers, including the creation of mvarDFSiteEffects, finish before this
    ''' body runs, so SetValues below finds an existing curve. The body runs once, before first use
    ''' of the class.
    ''' </summary>
    Shared Sub New()

        ReDim Coef_1(NumPeriodo)
        ReDim Coef_2(NumPeriodo)
        ReDim Coef_3(NumPeriodo)
        ReDim Coef_4(NumPeriodo)
        ReDim Coef_5(NumPeriodo)
        ReDim Coef_Sigma(NumPeriodo)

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

        Dim coef1, coef0 As List(Of Double)

        ' Coef_4=1? No hay
        For I = 1 To NumPeriodo
            ' The Coef_5 values in force afterwards are the ones assigned below, which replace
            ' entries 1 to 16.
            Coef_5(I) = Math.Min(Coef_5(I), 0.006)
            ' This scaling persists: slot 1, for example, goes from 0.645 to 0.516.
            Coef_Sigma(I) *= 0.8
        Next


        'exclusivo DF
        'Nuevos coeficientes:
        Coef_5(1) = 0.0067
        ' These assignments must stay after the loop. If moved before it, slots 1 to 6, whose
        ' values exceed 0.006, would be capped at 0.006.
        Coef_5(2) = 0.007
        Coef_5(3) = 0.008
        Coef_5(4) = 0.008
        Coef_5(5) = 0.008
        Coef_5(6) = 0.007
        Coef_5(7) = 0.0054
        Coef_5(8) = 0.0053
        Coef_5(9) = 0.004
        Coef_5(10) = 0.004
        Coef_5(11) = 0.003
        Coef_5(12) = 0.002
        Coef_5(13) = 0.0006
        Coef_5(14) = 0.0008
        Coef_5(15) = 0.001
        Coef_5(NumPeriodo) = 0.001

        '####
        'Site amplification
        coef0 = New List(Of Double)
        ' coef0 (periods 0 to 6) and coef1 (factors) pair by position, with 10 entries each; the
        ' largest factor, 4.1, sits at period 2.
        coef0.Add(0)
        coef0.Add(0.1)
        coef0.Add(0.3)
        coef0.Add(0.5)
        coef0.Add(1)
        coef0.Add(2)
        coef0.Add(3)
        coef0.Add(4)
        coef0.Add(5)
        coef0.Add(6)

        coef1 = New List(Of Double)
        coef1.Add(1.2)
        coef1.Add(1.5)
        coef1.Add(2.1)
        coef1.Add(2.5)
        coef1.Add(3.5)
        coef1.Add(4.1)
        coef1.Add(4)
        coef1.Add(2)
        coef1.Add(1.5)
        coef1.Add(1)

        mvarDFSiteEffects.SetValues(coef0, coef1)

    End Sub

    ''' <summary>
    ''' Slot 1 is period 0, which is also the first x value of the site curve. ReDim discards any
    ''' period array held by the base.
    ''' </summary>
    Public Sub New()
        MyBase.mvarUserName = "Empty name"

        ReDim mvarPeriodo(NumPeriodo)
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
        mvarPeriodo(11) = 1.0
        mvarPeriodo(12) = 1.493
        mvarPeriodo(13) = 2.0
        mvarPeriodo(14) = 3.0
        mvarPeriodo(15) = 4.0
        mvarPeriodo(NumPeriodo) = 5.0


    End Sub

    Public ReadOnly Property TectonicRegion As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Subduction
        End Get
    End Property

    Public ReadOnly Property ShortName As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.ShortName
        Get
            Return "García 2005, modified DF"
        End Get
    End Property

    Public ReadOnly Property DistanceType As Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.DistanceType
        Get
            Return TipoDistancia.Focal
        End Get
    End Property

    Public ReadOnly Property MinimumValidDistance As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
        Get
            Return 0.1
        End Get
    End Property

    Public ReadOnly Property MaximumValidDistance As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
        Get
            Return 400
        End Get
    End Property

    Public ReadOnly Property MaximumValidMagnitude As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
        Get
            Return 8
        End Get
    End Property

    Public ReadOnly Property MinimumValidMagnitude As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
        Get
            Return 5.0
        End Get
    End Property

    Public ReadOnly Property OriginalUnits As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.OriginalUnits
        Get
            Return "cm/s/s"
        End Get
    End Property

    Public ReadOnly Property BriefDescription As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.BriefDescription
        Get
            Return "Ground-motion prediction model for the horizontal spectral acceleration produced by intra-slab subduction earthquakes, obtained with intermediate-depth Mexican earthquakes. This version includes site effects for Mexico City (intermediate-depth events)"
        End Get
    End Property

    Public ReadOnly Property ResidualDistribution As TipoDistribucion Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.Lognormal
        End Get
    End Property

    Public ReadOnly Property PhysicalDimension As Crisis2008.NewAttenuation.DimensionClasses.Dimensione Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.PhysicalDimension
        Get
            Return New Crisis2008.NewAttenuation.DimensionClasses.Acceleration
        End Get
    End Property

    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As Crisis.Geometry.PointType, _
                                                            ByVal hypocenter As Crisis2008.Seismicity.Hypocenter) As RandomFunctions.VariableAleatoria

        Dim M As Double = hypocenter.Magnitud
        Dim prof_km As Double = 0 'justo en la superficie
        prof_km = hypocenter.GetProf(Site)

        Dim R As Double = hypocenter.GetDistance(Site, TipoDistancia.Focal)
        ' C grows with magnitude: M = 6.5 gives 0.0075·10^3.2955 ≈ 14.8. Because C > 0, Rad is
        ' positive even at R = 0, so Log10 below stays finite.
        Dim C As Double = 0.0075 * 10 ^ (0.507 * M)
        Dim Rad As Double = Math.Sqrt(R ^ 2 + C ^ 2)

        ' Slot 1, M = 6.5, R = 100 and a GetProf value of 60 give Rad ≈ 101.1, and -0.2 + 3.835 -
        ' 0.394 - 2.005 + 0.402 ≈ 1.64. So 10^1.64 ≈ 43 cm/s/s before site amplification. Coef_4
        ' is 1 in every slot.
        Dim log_Sa As Double = Coef_1(I) + Coef_2(I) * M + Coef_3(I) * Rad - Coef_4(I) * Math.Log10(Rad) + Coef_5(I) * prof_km
        Dim V As New VariableAleatoria(TipoDistribucion.Lognormal)
        ' log_Sa is base 10, so the median is 10^log_Sa; the site factor is read at the slot's
        ' period, not by index.
        V.Central = 10 ^ log_Sa * mvarDFSiteEffects.GetY(mvarPeriodo(I))
        ' This is the sigma after the 0.8 scaling in the shared constructor, for example 0.516 for
        ' slot 1.
        V.Dispersion = Coef_Sigma(I)

        Return V

    End Function


End Class
