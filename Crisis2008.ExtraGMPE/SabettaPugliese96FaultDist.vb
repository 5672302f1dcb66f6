' Supplies a ground-motion model for active shallow crust on Joyner and Boore distance, built from
' per-period coefficient tables held in shared arrays. The shared constructor fills the tables
' once for the type. Each instance constructor registers a three-choice soil parameter and fills
' the period list, so period index k in mvarPeriodo lines up with index k in every table.
' getAccelerationIndexedPeriod turns the soil choice into two on/off flags and hands that period's
' coefficients and flags to getSA2008_Fault, whose result it returns. Slot 0 of each array is
' never filled, and the usable indices run from 1 to 15.
Imports Crisis2008.NewAttenuation.DistributionFunctions
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.Seismicity
Imports Crisis.Geometry
Imports WELTEZO.RandomFunctions
Imports Crisis2008.NewAttenuation.ComplexAttenuation
Imports Crisis2008.Enumeraciones
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.NewAttenuation
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis.Geometry.ERNmath

''' <summary>
''' Sabetta and Pugliese (1996) (for active shallow crust)
''' </summary>
<Serializable> _
Public Class SabettaPugliese96FaultDist
    Inherits Crisis2008.NewAttenuation.AttenuationClasses.BaseAttenuation
    Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel

    ''' <summary>
    ''' numT must stay above the array declarations because shared initializers run in textual
    ''' order; declared later, it would still be 0 when the arrays are sized, and the assignments at
    ''' index 1 would throw.
    ''' </summary>
    Private Shared numT As Integer = 15
    ''' <summary>
    ''' Each array has numT+1 slots, 0 to 15, and slot 0 stays zero. CoefC is a single value, -1,
    ''' used for every period rather than a table.
    ''' </summary>
    Private Shared CoefA(numT) As Double, CoefB(numT) As Double, CoefC As Double = -1 _
        , CoefE1(numT) As Double, CoefE2(numT) As Double, CoefH(numT) As Double _
        , Sigma(numT) As Double


    ''' <summary>
    ''' Runs once before the type is first used, so every instance reads the same tables.
    ''' </summary>
    Shared Sub New()

        CoefA(1) = 1.23617986835811
        CoefA(2) = 1.69111987703015
        CoefA(3) = 1.9392711274138
        CoefA(4) = 2.08817986835811
        CoefA(5) = 2.12230570227466
        CoefA(6) = 2.04714987269413
        CoefA(7) = 1.72062410186444
        CoefA(8) = 1.11911987703015
        CoefA(9) = 0.699209864022096
        CoefA(10) = 0.0720315093252008
        CoefA(11) = -0.321820131641885
        CoefA(12) = -0.885745328941059
        CoefA(13) = -1.30285012730587
        CoefA(14) = -1.853306191764
        CoefA(15) = -2.20388012296985

        CoefB(1) = 0.306
        CoefB(2) = 0.273
        CoefB(3) = 0.255
        CoefB(4) = 0.245
        CoefB(5) = 0.255
        CoefB(6) = 0.273
        CoefB(7) = 0.315
        CoefB(8) = 0.4
        CoefB(9) = 0.455
        CoefB(10) = 0.53
        CoefB(11) = 0.57
        CoefB(12) = 0.62
        CoefB(13) = 0.65
        CoefB(14) = 0.675
        CoefB(15) = 0.685

        ' CoefE1 is paired with the shallow-alluvium flag C1. It is zero at indices 13 to 15, so
        ' at those periods shallow alluvium passes the same site values as rock.
        CoefE1(1) = 0.169
        CoefE1(2) = 0.13
        CoefE1(3) = 0.13
        CoefE1(4) = 0.13
        CoefE1(5) = 0.13
        CoefE1(6) = 0.13
        CoefE1(7) = 0.165
        CoefE1(8) = 0.21
        CoefE1(9) = 0.22
        CoefE1(10) = 0.12
        CoefE1(11) = 0.05
        CoefE1(12) = 0.01
        CoefE1(13) = 0
        CoefE1(14) = 0
        CoefE1(15) = 0

        ' CoefE2 is paired with the deep-alluvium flag C2. It is zero at indices 1 to 6, so deep
        ' alluvium adds nothing there.
        CoefE2(1) = 0
        CoefE2(2) = 0
        CoefE2(3) = 0
        CoefE2(4) = 0
        CoefE2(5) = 0
        CoefE2(6) = 0
        CoefE2(7) = 0.065
        CoefE2(8) = 0.115
        CoefE2(9) = 0.156
        CoefE2(10) = 0.232
        CoefE2(11) = 0.242
        CoefE2(12) = 0.21
        CoefE2(13) = 0.184
        CoefE2(14) = 0.151
        CoefE2(15) = 0.13

        CoefH(1) = 5.8
        CoefH(2) = 5.8
        CoefH(3) = 7.2
        CoefH(4) = 7.3
        CoefH(5) = 6.7
        CoefH(6) = 6.3
        CoefH(7) = 5.7
        CoefH(8) = 5.3
        CoefH(9) = 5
        CoefH(10) = 4.4
        CoefH(11) = 4
        CoefH(12) = 3.5
        CoefH(13) = 3.1
        CoefH(14) = 2.5
        CoefH(15) = 2.1

        ' Per-period standard deviation, passed to getSA2008_Fault together with SigmaTruncation
        ' for the lognormal residual that ResidualDistribution declares.
        Sigma(1) = 0.39834722108797
        Sigma(2) = 0.419070486924916
        Sigma(3) = 0.419070486924916
        Sigma(4) = 0.437491167668869
        Sigma(5) = 0.460517018598809
        Sigma(6) = 0.49505579499372
        Sigma(7) = 0.564133347783541
        Sigma(8) = 0.607882464550428
        Sigma(9) = 0.624000560201387
        Sigma(10) = 0.651631581317315
        Sigma(11) = 0.667749676968273
        Sigma(12) = 0.679262602433244
        Sigma(13) = 0.683867772619232
        Sigma(14) = 0.683867772619232
        Sigma(15) = 0.683867772619232

    End Sub


    Sub New()

        ' The keys 0, 1 and 2 are the values the parameter can hold. The default is eSuelo.Roca,
        ' and later the value is compared against eSuelo members, not against these keys.
        Dim suelos As New Hashtable
        suelos.Add(0, "Rock")
        suelos.Add(1, "Shallow alluvium")
        suelos.Add(2, "Deep alluvium")
        Dim ePS As New Crisis2008.Parametros.Parameters.ParEnumerated("Soil type", suelos, eSuelo.Roca, "")
        ' getAccelerationIndexedPeriod reads this parameter back with the literal "Soil type", so
        ' that text and the name given here must stay the same.
        mvarParameters.Add(ePS.Name, ePS)

        ' ReDim to numT gives 16 slots. Periods are written to 1..15 in the same order as the
        ' coefficient tables, so a period's position is also its coefficient index.
        ReDim mvarPeriodo(numT)
        mvarPeriodo(1) = 0.01
        mvarPeriodo(2) = 0.04
        mvarPeriodo(3) = 0.0666666666666667
        mvarPeriodo(4) = 0.1
        mvarPeriodo(5) = 0.149925037481259
        mvarPeriodo(6) = 0.2
        mvarPeriodo(7) = 0.3003003003003
        mvarPeriodo(8) = 0.4
        mvarPeriodo(9) = 0.5
        mvarPeriodo(10) = 0.75187969924812
        mvarPeriodo(11) = 1
        mvarPeriodo(12) = 1.49253731343284
        mvarPeriodo(13) = 2
        mvarPeriodo(14) = 3.03030303030303
        mvarPeriodo(15) = 4

    End Sub


    Public ReadOnly Property TectonicRegion() As Enumeraciones.TectonicRegime Implements _
     AttenuationInterfaces.IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Active_Shallow_Crustal
        End Get
    End Property

    Public ReadOnly Property OriginalUnits() As String Implements _
         AttenuationInterfaces.IAttenuationModel.OriginalUnits
        Get
            Return "cm/s/s"
        End Get
    End Property


    Public ReadOnly Property ShortName() As String Implements _
        AttenuationInterfaces.IAttenuationModel.ShortName
        Get
            Return "Sabetta and Pugliese (1996; fault distance)"
        End Get
    End Property

    Public ReadOnly Property DistanceType() As Enumeraciones.TipoDistancia Implements _
        AttenuationInterfaces.IAttenuationModel.DistanceType
        Get
            Return TipoDistancia.JyB
        End Get
    End Property

    Public ReadOnly Property BriefDescription() As String Implements _
        AttenuationInterfaces.IAttenuationModel.BriefDescription
        Get
            Return "Developed using Italian strong-ground motion data. " _
                & "Original coefficients are for PGA and spectral pseudovelocities; " _
                   & "the latter have been converted to pseaudoaccelerations. " _
                    & "This version uses Joyner and Boore distance"
        End Get
    End Property

    ''' <summary>
    ''' Together with the three properties that follow, this sets the model's stated range: distance
    ''' 0 to 100 and magnitude 4.6 to 6.8.
    ''' </summary>
    Public ReadOnly Property MaximumValidDistance() As Double Implements _
        AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
        Get
            Return 100
        End Get
    End Property

    Public ReadOnly Property MaximumValidMagnitude() As Double Implements _
AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
        Get
            Return 6.8
        End Get
    End Property

    Public ReadOnly Property MinimumValidDistance() As Double Implements _
       AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property MinimumValidMagnitude() As Double Implements _
       AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
        Get
            Return 4.6
        End Get
    End Property


    Public ReadOnly Property PhysicalDimension() As NewAttenuation.DimensionClasses.Dimensione _
         Implements AttenuationInterfaces.IAttenuationModel.PhysicalDimension
        Get
            Return New NewAttenuation.DimensionClasses.Acceleration
        End Get
    End Property

    Public ReadOnly Property ResidualDistribution() As WELTEZO.RandomFunctions.TipoDistribucion Implements _
         AttenuationInterfaces.IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.LogNormal
        End Get
    End Property

    ''' <summary>
    ''' PeriodIndex indexes the shared tables directly, so a value above 15 raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Overrides Function getAccelerationIndexedPeriod(ByVal PeriodIndex As Integer _
         , ByVal SiteKn As PointType _
      , ByVal hypocenter As Crisis2008.Seismicity.Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria

        ' Both flags start at 0, so rock, and any soil value matching none of the cases, passes
        ' zero flags.
        Dim C1 As Double = 0, C2 As Double = 0
        Select Case CInt(Parameter("Soil type").Value)
            Case eSuelo.Roca
            Case eSuelo.SueloAluvial
                C1 = 1
            Case eSuelo.SueloDuro
                C2 = 1
        End Select

        ' For example, at index 7 with shallow alluvium the call receives H 5.7, A about 1.72, B
        ' 0.315, C -1, sigma about 0.564, E1 0.165 with flag 1 and E2 0.065 with flag 0.
        Return getSA2008_Fault(hypocenter, SiteKn, Me, PeriodIndex _
                               , 1, CoefH(PeriodIndex), CoefA(PeriodIndex), CoefB(PeriodIndex) _
                               , CoefC, 0, UnitsCoefficient, Sigma(PeriodIndex), 0 _
                               , 0, C1, CoefE1(PeriodIndex), C2, CoefE2(PeriodIndex) _
                               , 0, 0, SigmaTruncation)

    End Function

End Class
