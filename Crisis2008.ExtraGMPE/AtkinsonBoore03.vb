' Computes the median spectral acceleration and its lognormal dispersion for subduction
' earthquakes from magnitude, site distance and depth, using per-period coefficient tables that
' the shared constructor fills once. The instance constructor registers the fault type, site class
' and zone options and the eight spectral periods, whose indices 1 to 8 match the table rows.
' getAccelerationIndexedPeriod reads the options into the protected fields and then calls pgarx.
' pgarx reuses those fields to compute the period-0 value that scales the site term. The result is
' a sum of source, path and site terms taken as a base-10 logarithm.
Imports WELTEZO.RandomFunctions
Imports Crisis2008.Parametros.Interfases
Imports Crisis.Geometry
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.Seismicity
Imports Crisis2008.Parametros.Parameters

Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces

''' <summary>
''' Marked Serializable, but the Shared coefficient tables are not instance state, so they are never
''' serialized; the shared constructor rebuilds them in each process.
''' </summary>
<Serializable()> _
Public Class AtkinsonBoore03
    Inherits BaseAttenuation
    Implements IAttenuationModel

#Region "Properties and attributes"

    ''' <summary>
    ''' Slot 0 stays empty. The same strings are the keys stored in mvarParameters and the keys
    ''' looked up in getAccelerationIndexedPeriod, so one edit here keeps both sides consistent.
    ''' </summary>
    Private Shared mvarNombresParametros() As String

    ''' <summary>
    ''' Row is the period index (1 to 8). Columns 0 to 5 pair interface (even) and in-slab (odd) for
    ''' the general, Cascadia and Japan zones. Only c_1 has columns beyond 1, so only the constant
    ''' term changes with zone.
    ''' </summary>
    Private Shared c_1(,) As Double
    ''' <summary>
    ''' From their use in the formula: c_2 is the magnitude slope, c_3 the depth term, c_4 the
    ''' linear distance term, and c_5 to c_7 weight the site term for the three non-reference site
    ''' classes. Column 0 is interface and column 1 is in-slab.
    ''' </summary>
    Private Shared c_2(,) As Double
    Private Shared c_3(,) As Double
    Private Shared c_4(,) As Double
    Private Shared c_5(,) As Double
    Private Shared c_6(,) As Double
    Private Shared c_7(,) As Double
    ''' <summary>
    ''' Feed the base-10 standard deviation: r_r alone in most cases, or the root-sum-square of rr1
    ''' and rr3 for large events at short range.
    ''' </summary>
    Private Shared r_r(,) As Double
    Private Shared r2(,) As Double
    Private Shared rr1(,) As Double
    Private Shared rr3(,) As Double
    ''' <summary>
    ''' Shared row count, which each instance constructor reassigns to the same 8.
    ''' </summary>
    Private Shared num_parametro As Integer


    Public ReadOnly Property TectonicRegion() As TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Subduction
        End Get
    End Property

    ''' <summary>
    ''' The epicentral distance is combined with the focal depth inside the calculation, so the
    ''' formula effectively uses a straight-line source distance.
    ''' </summary>
    Public ReadOnly Property DistanceType() As TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            Return TipoDistancia.Epicentral
        End Get
    End Property

    Public ReadOnly Property OriginalUnits() As String Implements IAttenuationModel.OriginalUnits
        Get
            Return "cm/s/s"
        End Get
    End Property

    ''' <summary>
    ''' These validity limits are only reported. The calculation clamps magnitude from above
    ''' according to fault type and does not limit distance.
    ''' </summary>
    Public ReadOnly Property MinimumValidDistance() As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property MaximumValidDistance() As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            Return 300
        End Get
    End Property

    Public ReadOnly Property MinimumValidMagnitude() As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            Return 5
        End Get
    End Property

    Public ReadOnly Property MaximumValidMagnitude() As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            Return 8.5
        End Get
    End Property

    Public ReadOnly Property PhysicalDimension() As Dimensione Implements IAttenuationModel.PhysicalDimension
        Get
            Return New Acceleration
        End Get
    End Property

    ''' <summary>
    ''' Lognormal matches the output variable, whose Central is the median in cm/s/s and whose
    ''' Dispersion is a natural-log standard deviation.
    ''' </summary>
    Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.Lognormal
        End Get
    End Property

    Public ReadOnly Property ShortName() As String Implements IAttenuationModel.ShortName
        Get
            Return "Atkinson and Boore (2003)"
        End Get
    End Property

    Public ReadOnly Property BriefDescription() As String Implements IAttenuationModel.BriefDescription
        Get
            Return "Relations for subduction-zone (interface and inslab) " & _
            "earthquakes for the Cascadia and other regions, with  5% damping ratio"
        End Get
    End Property

    ''' <summary>
    ''' Written by getAccelerationIndexedPeriod on every call before it calls pgarx. pgarx reads
    ''' paramFault and paramZone from here, so it is only meaningful after these have been set.
    ''' </summary>
    Protected paramGround As Integer

    Protected paramFault As Integer

    Protected paramZone As Integer


#End Region


    ''' <summary>
    ''' Runs once before first use of the class. Row 0 of every table and any cell not assigned
    ''' below stay 0.
    ''' </summary>
    Shared Sub New()

        ReDim mvarNombresParametros(5)
        mvarNombresParametros(1) = "Fault type"
        mvarNombresParametros(2) = "Ground type"
        mvarNombresParametros(3) = "Zone"
        mvarNombresParametros(4) = "Sigma truncation"
        mvarNombresParametros(5) = "Units coefficient"


        num_parametro = 8
        ' Bounds are inclusive in VB, so c_1 has columns 0 to 6 and the other tables have columns
        ' 0 to 2.
        ReDim c_1(num_parametro, 6)
        ReDim c_2(num_parametro, 2)
        ReDim c_3(num_parametro, 2)
        ReDim c_4(num_parametro, 2)
        ReDim c_5(num_parametro, 2)
        ReDim c_6(num_parametro, 2)
        ReDim c_7(num_parametro, 2)
        ReDim r_r(num_parametro, 2)
        ReDim r2(num_parametro, 2)
        ReDim rr1(num_parametro, 2)
        ReDim rr3(num_parametro, 2)

        'Interface, general zone
        c_1(1, 0) = 2.991
        c_2(1, 0) = 0.03525
        c_1(2, 0) = 2.8753
        c_2(2, 0) = 0.07052
        c_1(3, 0) = 2.7789
        c_2(3, 0) = 0.09841
        c_1(4, 0) = 2.6638
        c_2(4, 0) = 0.12386
        c_1(5, 0) = 2.5249
        c_2(5, 0) = 0.1477
        c_1(6, 0) = 2.1442
        c_2(6, 0) = 0.1345
        c_1(7, 0) = 2.1907
        c_2(7, 0) = 0.07148
        c_1(8, 0) = 2.301
        c_2(8, 0) = 0.02237
        c_3(1, 0) = 0.00759
        c_4(1, 0) = -0.00206
        c_5(1, 0) = 0.19
        c_6(1, 0) = 0.24
        c_7(1, 0) = 0.29
        r_r(1, 0) = 0.23
        rr1(1, 0) = 0.2
        r2(1, 0) = 0.11
        c_3(2, 0) = 0.01004
        c_4(2, 0) = -0.00278
        c_5(2, 0) = 0.15
        c_6(2, 0) = 0.2
        c_7(2, 0) = 0.2
        r_r(2, 0) = 0.26
        rr1(2, 0) = 0.22
        r2(2, 0) = 0.14
        c_3(3, 0) = 0.00974
        c_4(3, 0) = -0.00287
        c_5(3, 0) = 0.15
        c_6(3, 0) = 0.23
        c_7(3, 0) = 0.2
        r_r(3, 0) = 0.27
        rr1(3, 0) = 0.25
        r2(3, 0) = 0.1
        c_3(4, 0) = 0.00884
        c_4(4, 0) = -0.0028
        c_5(4, 0) = 0.15
        c_6(4, 0) = 0.27
        c_7(4, 0) = 0.25
        r_r(4, 0) = 0.28
        rr1(4, 0) = 0.25
        r2(4, 0) = 0.13
        c_3(5, 0) = 0.00728
        c_4(5, 0) = -0.00235
        c_5(5, 0) = 0.13
        c_6(5, 0) = 0.37
        c_7(5, 0) = 0.38
        r_r(5, 0) = 0.29
        rr1(5, 0) = 0.25
        r2(5, 0) = 0.15
        c_3(6, 0) = 0.00521
        c_4(6, 0) = -0.0011
        c_5(6, 0) = 0.1
        c_6(6, 0) = 0.3
        c_7(6, 0) = 0.55
        r_r(6, 0) = 0.34
        rr1(6, 0) = 0.28
        r2(6, 0) = 0.19
        c_3(7, 0) = 0.00224
        c_4(7, 0) = 0.0
        c_5(7, 0) = 0.1
        c_6(7, 0) = 0.25
        c_7(7, 0) = 0.4
        r_r(7, 0) = 0.34
        rr1(7, 0) = 0.29
        r2(7, 0) = 0.18
        c_3(8, 0) = 0.00012
        c_4(8, 0) = 0
        c_5(8, 0) = 0.1
        c_6(8, 0) = 0.25
        c_7(8, 0) = 0.36
        r_r(8, 0) = 0.36
        rr1(8, 0) = 0.31
        r2(8, 0) = 0.18

        ' rr3 is kept apart from rr1 and is only combined with it in the large-event branch of the
        ' sigma choice.
        rr3(1, 0) = 0.24
        rr3(2, 0) = 0.26
        rr3(3, 0) = 0.3
        rr3(4, 0) = 0.28
        rr3(5, 0) = 0.26
        rr3(6, 0) = 0.31
        rr3(7, 0) = 0.33
        rr3(8, 0) = 0.36

        'In slab, general zone
        c_1(1, 1) = -0.04713
        c_2(1, 1) = 0.6909
        c_1(2, 1) = 0.50697
        c_2(2, 1) = 0.63273
        c_1(3, 1) = 0.43928
        c_2(3, 1) = 0.66675
        c_1(4, 1) = 0.51589
        c_2(4, 1) = 0.69186
        c_1(5, 1) = 0.005445
        c_2(5, 1) = 0.7727
        c_1(6, 1) = -1.02133
        c_2(6, 1) = 0.8789
        c_1(7, 1) = -2.39234
        c_2(7, 1) = 0.9964
        c_1(8, 1) = -3.70012
        c_2(8, 1) = 1.1169
        c_3(1, 1) = 0.0113
        c_4(1, 1) = -0.00202
        c_5(1, 1) = 0.19
        c_6(1, 1) = 0.24
        c_7(1, 1) = 0.29
        r_r(1, 1) = 0.27
        rr1(1, 1) = 0.23
        r2(1, 1) = 0.14
        c_3(2, 1) = 0.01275
        c_4(2, 1) = -0.00234
        c_5(2, 1) = 0.15
        c_6(2, 1) = 0.2
        c_7(2, 1) = 0.2
        r_r(2, 1) = 0.25
        rr1(2, 1) = 0.24
        r2(2, 1) = 0.07
        c_3(3, 1) = 0.0108
        c_4(3, 1) = -0.00219
        c_5(3, 1) = 0.15
        c_6(3, 1) = 0.23
        c_7(3, 1) = 0.2
        r_r(3, 1) = 0.28
        rr1(3, 1) = 0.27
        r2(3, 1) = 0.07
        c_3(4, 1) = 0.00572
        c_4(4, 1) = -0.00192
        c_5(4, 1) = 0.15
        c_6(4, 1) = 0.27
        c_7(4, 1) = 0.25
        r_r(4, 1) = 0.28
        rr1(4, 1) = 0.26
        r2(4, 1) = 0.1
        c_3(5, 1) = 0.00173
        c_4(5, 1) = -0.00178
        c_5(5, 1) = 0.13
        c_6(5, 1) = 0.37
        c_7(5, 1) = 0.38
        r_r(5, 1) = 0.28
        rr1(5, 1) = 0.26
        r2(5, 1) = 0.1
        c_3(6, 1) = 0.0013
        c_4(6, 1) = -0.00173
        c_5(6, 1) = 0.1
        c_6(6, 1) = 0.3
        c_7(6, 1) = 0.55
        r_r(6, 1) = 0.29
        rr1(6, 1) = 0.27
        r2(6, 1) = 0.11
        c_3(7, 1) = 0.00364
        c_4(7, 1) = -0.00118
        c_5(7, 1) = 0.1
        c_6(7, 1) = 0.25
        c_7(7, 1) = 0.4
        r_r(7, 1) = 0.3
        rr1(7, 1) = 0.28
        r2(7, 1) = 0.11
        c_3(8, 1) = 0.00615
        c_4(8, 1) = -0.00045
        c_5(8, 1) = 0.1
        c_6(8, 1) = 0.25
        c_7(8, 1) = 0.36
        r_r(8, 1) = 0.3
        rr1(8, 1) = 0.29
        r2(8, 1) = 0.08

        rr3(1, 1) = 0.23
        rr3(2, 1) = 0.23
        rr3(3, 1) = 0.25
        rr3(4, 1) = 0.23
        rr3(5, 1) = 0.26
        rr3(6, 1) = 0.25
        rr3(7, 1) = 0.23
        rr3(8, 1) = 0.23

        'Interface, Cascadia
        c_1(8, 2) = 2.36
        c_1(7, 2) = 2.33
        c_1(6, 2) = 2.18
        c_1(5, 2) = 2.5
        c_1(4, 2) = 2.54
        c_1(3, 2) = 2.5
        c_1(2, 2) = 2.6
        c_1(1, 2) = 2.79
        'In slab, Cascadia
        c_1(8, 3) = -3.64
        c_1(7, 3) = -2.25
        c_1(6, 3) = -0.98
        c_1(5, 3) = -0.01
        c_1(4, 3) = 0.4
        c_1(3, 3) = 0.16
        c_1(2, 3) = 0.23
        c_1(1, 3) = -0.25
        'Interface, Japan
        c_1(8, 4) = 2.27
        c_1(7, 4) = 2.14
        c_1(6, 4) = 2.18
        c_1(5, 4) = 2.58
        c_1(4, 4) = 2.84
        c_1(3, 4) = 2.95
        c_1(2, 4) = 3.05
        c_1(1, 4) = 3.14
        'In slab, Japan
        c_1(8, 5) = -3.73
        c_1(7, 5) = -2.44
        c_1(6, 5) = -0.98
        c_1(5, 5) = 0.07
        c_1(4, 5) = 0.7
        c_1(3, 5) = 0.61
        c_1(2, 5) = 0.68
        c_1(1, 5) = 0.1

    End Sub

    ''' <summary>
    ''' Sets defaults to interface, the first site class, the general zone, sigma truncation 0 and
    ''' units coefficient 1. Each enumerated option maps a 0-based index to a label, and that index
    ''' is what Value returns to the calculation.
    ''' </summary>
    Public Sub New()

        mvarParameters = New Hashtable : mvarUserName = ""
        Dim par1 As ParEnumerated
        Dim ls As New Hashtable
        ls.Clear()
        ls.Add(0, "Interface")
        ls.Add(1, "In Slab")
        par1 = New ParEnumerated(mvarNombresParametros(1), ls, 0, "")

        Dim par2 As ParEnumerated
        ls.Clear()
        ls.Add(0, "NERHP B")
        ls.Add(1, "NERHP C")
        ls.Add(2, "NERHP D")
        ls.Add(3, "NERHP E")
        par2 = New ParEnumerated(mvarNombresParametros(2), ls, 0, "")

        Dim par5 As ParEnumerated
        ls.Clear()
        ls.Add(0, "General")
        ls.Add(1, "Cascadia")
        ls.Add(2, "Japan")
        par5 = New ParEnumerated(mvarNombresParametros(3), ls, 0, "")

        Dim par3 As ParPrimitive
        ' Sigma truncation accepts any double within ±1e20. The units coefficient must be
        ' positive, with a lower bound of 1e-20.
        par3 = New ParPrimitive(mvarNombresParametros(4), TipoParametro.TDouble, 0, -1.0E+20, 1.0E+20, Nothing)

        Dim par4 As ParPrimitive
        par4 = New ParPrimitive(mvarNombresParametros(5), TipoParametro.TDouble, 1, 1.0E-20, 1.0E+20, Nothing)


        ' Keyed by display name, which makes Parameter(name) lookups work with the strings in
        ' mvarNombresParametros.
        mvarParameters.Add(par1.Name, par1)
        mvarParameters.Add(par2.Name, par2)
        mvarParameters.Add(par5.Name, par5)
        mvarParameters.Add(par3.Name, par3)
        mvarParameters.Add(par4.Name, par4)

        'Initialization of periods
        num_parametro = 8

        ' Index 0 is unused, and indices 1 to 8 line up with the table rows. Index 1 (period 0) is
        ' also the row that pgarx reads.
        ReDim mvarPeriodo(num_parametro)
        mvarPeriodo(1) = 0
        mvarPeriodo(2) = 0.04
        mvarPeriodo(3) = 0.1
        mvarPeriodo(4) = 0.2
        mvarPeriodo(5) = 0.4
        mvarPeriodo(6) = 1.0
        mvarPeriodo(7) = 2.0
        mvarPeriodo(8) = 3.03030303030303

    End Sub

    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As PointType, ByVal hypocenter As Hypocenter) As VariableAleatoria

        Dim c_0, b, d, PSa, sigma_pSa As Double
        Dim h_ As Double
        Dim MW_ As Double, R, PSa_ As Double
        Dim imodFault_, imodSlab_ As Integer
        Dim R1, G, g_G, rrr, rr As Double
        Dim vv, PSa_rock As Double
        Dim rr0, rr2, rr00 As Double
        Dim azar As New VariableAleatoria(TipoDistribucion.Lognormal)

        MW_ = hypocenter.Magnitud
        R = hypocenter.GetDistance(Site, DistanceType)
        h_ = hypocenter.GetProf(Site)
        ' The distance used from here on includes depth. For example, 30 km epicentral at 40 km
        ' depth gives R = 50.
        R = Math.Sqrt(R ^ 2 + h_ ^ 2)

        imodFault_ = 0
        imodSlab_ = 0

        ' Value holds the 0-based option index from the enumerated parameters registered in the
        ' constructor.
        paramFault = CInt(Me.Parameter(mvarNombresParametros(1)).Value)
        paramGround = CInt(Me.Parameter(mvarNombresParametros(2)).Value)
        paramZone = CInt(Me.Parameter(mvarNombresParametros(3)).Value)

        '*****
        '- Inicialization of parameter in coefficient tables
        If paramFault = 0 Then
            imodFault_ = 0
            ' Magnitude is capped at 8.5 for interface and 8 for in-slab, but never raised, so
            ' events below 5 are still evaluated.
            If MW_ > 8.5 Then
                MW_ = 8.5
            End If

            ' For example, M 8 gives 10^(1.2 - 1.44) ≈ 0.575. Out-of-range zone values fall back
            ' to the general column.
            g_G = 10 ^ (1.2 - 0.18 * MW_)
            'Zones
            Select Case paramZone
                Case 0
                    imodSlab_ = 0
                Case 1
                    imodSlab_ = 2
                Case 2
                    imodSlab_ = 4
                Case Else
                    imodSlab_ = 0
            End Select

            ' For the interface case at period index 1, this gives sqrt(0.2^2 + 0.24^2) ≈ 0.312
            ' instead of r_r = 0.23.
            If (MW_ >= 7.5 And R < 300) Then
                rrr = Math.Sqrt(rr1(I, imodFault_) ^ 2 + rr3(I, imodFault_) ^ 2)
            Else
                rrr = r_r(I, imodFault_)
            End If
        Else
            imodFault_ = 1
            If MW_ > 8 Then
                MW_ = 8
            End If

            ' For example, M 7 gives 10^(0.301 - 0.07) ≈ 1.70. Here the large-event cutoff is M
            ' 6.5 within 100 km.
            g_G = 10 ^ (0.301 - 0.01 * MW_)

            Select Case paramZone
                Case 0
                    imodSlab_ = 1
                Case 1
                    imodSlab_ = 3
                Case 2
                    imodSlab_ = 5
                Case Else
                    imodSlab_ = 1
            End Select

            If (MW_ >= 6.5 And R < 100) Then
                rrr = Math.Sqrt(rr1(I, imodFault_) ^ 2 + rr3(I, imodFault_) ^ 2)
            Else
                rrr = r_r(I, imodFault_)
            End If
        End If

        'Ground motion
        Select Case paramGround
            Case 0
                rr0 = 0
                rr2 = 0
                rr00 = 0
            Case 1
                rr0 = 1
                rr2 = 0
                rr00 = 0
            Case 2
                rr0 = 0
                rr2 = 1
                rr00 = 0
            Case 3
                rr0 = 0
                rr2 = 0
                rr00 = 1
            Case Else
                rr0 = 0
                rr2 = 0
                rr00 = 0
        End Select

        ' R has already been formed from the uncapped depth, so this cap reaches only the c_3
        ' depth term.
        If h_ > 100 Then
            h_ = 100
        End If

        '1/Period
        G = 1 / mvarPeriodo(I)

        ' Factor of apparent velocity
        PSa_rock = pgarx(Site, hypocenter)

        ' G is the frequency. For period 0 it is positive infinity, which falls into the G >= 2
        ' branches. For example, a period-0 rock value of 300 and G = 1.5 give 1 - 0.5*200/400 =
        ' 0.75, while G >= 2 gives 0.5, and 500 or more gives 0.
        If PSa_rock <= 100 Or G <= 1 Then
            vv = 1
        ElseIf PSa_rock > 100 And PSa_rock < 500 And G < 2 And G > 1 Then
            vv = 1 - (G - 1) * (PSa_rock - 100) / 400
        ElseIf PSa_rock >= 500 And G < 2 And G > 1 Then
            vv = 1 - (G - 1)
        ElseIf PSa_rock > 100 And PSa_rock < 500 And G >= 2 Then
            vv = 1 - (PSa_rock - 100) / 400
        ElseIf PSa_rock >= 500 And G >= 2 Then
            vv = 0
        Else
            vv = 0
        End If

        ' Rupture radius
        R1 = 0.00724 * 10 ^ (0.507 * MW_)
        ' Effective distance

        rr = (R ^ 2 + R1 ^ 2) ^ 0.5
        ' Coefficients
        c_0 = c_1(I, imodSlab_) + c_2(I, imodFault_) * MW_
        ' Rupture radius R1 grows with magnitude: M 7 gives about 25.6, so with R = 50 the
        ' effective distance rr is about 56.2. g_G multiplies log10(rr), so larger rr lowers the
        ' result.
        b = c_3(I, imodFault_) * h_ + c_4(I, imodFault_) * rr - g_G * Math.Log10(rr)
        ' Only one of rr0, rr2 and rr00 is 1, so at most one site coefficient applies, scaled by
        ' the factor vv.
        d = c_5(I, imodFault_) * vv * rr0 + c_6(I, imodFault_) * vv * rr2 + c_7(I, imodFault_) * vv * rr00

        ' PSa_ is a base-10 logarithm, so PSa is in the table units, cm/s/s.
        PSa_ = c_0 + b + d

        PSa = 10 ^ PSa_

        ' Converts the base-10 sigma to natural log by multiplying by ln 10. For example, 0.23
        ' becomes about 0.530.
        sigma_pSa = Math.Log(10 ^ rrr)

        'Prepare the output variable x
        azar.Central = PSa
        ' The sigma truncation and units coefficient parameters are not read here.
        azar.Dispersion = sigma_pSa

        Return azar

    End Function

    ''' <summary>
    ''' Repeats the fault, zone, magnitude and distance steps of getAccelerationIndexedPeriod, but
    ''' fixes the row at 1 (period 0) and leaves out the site term. The result is a rock-site value
    ''' that feeds the vv factor. It relies on paramFault and paramZone already holding the current
    ''' selection.
    ''' </summary>
    Private Function pgarx(ByVal Site As PointType, ByVal hypocenter As Hypocenter) As Double

        Dim R1, b, c As Double
        Dim MW_ As Double, R, PSa_ As Double
        Dim imodFault_, imodSlab_ As Integer
        Dim depth, g_G As Double

        Dim PSa As Double

        MW_ = hypocenter.Magnitud
        R = hypocenter.GetDistance(Site, DistanceType)
        ' The depth gets the same 100 cap as h_.
        depth = hypocenter.GetProf(Site)
        ' As in the main calculation, R includes the uncapped depth, and the cap below affects
        ' only the depth term.
        R = Math.Sqrt(R ^ 2 + depth ^ 2)

        imodFault_ = 0
        imodSlab_ = 0

        '*****
        '- Inicialization of parameter in coefficient tables

        If paramFault = 0 Then
            imodFault_ = 0
            If MW_ > 8.5 Then
                MW_ = 8.5
            End If

            g_G = 10 ^ (1.2 - 0.18 * MW_)

            Select Case paramZone
                Case 0
                    imodSlab_ = 0
                Case 1
                    imodSlab_ = 2
                Case 2
                    imodSlab_ = 4
                Case Else
                    imodSlab_ = 0
            End Select
        Else
            imodFault_ = 1
            If MW_ > 8 Then
                MW_ = 8
            End If

            g_G = 10 ^ (0.301 - 0.01 * MW_)

            Select Case paramZone
                Case 0
                    imodSlab_ = 1
                Case 1
                    imodSlab_ = 3
                Case 2
                    imodSlab_ = 5
                Case Else
                    imodSlab_ = 1
            End Select
        End If

        If depth > 100 Then
            depth = 100
        End If

        ' Rupture radius
        R1 = 0.00724 * 10 ^ (0.507 * MW_)
        ' Effective distance

        Dim rr As Double

        rr = (R ^ 2 + R1 ^ 2) ^ 0.5

        '***************
        ' Coefficients
        '***************

        b = c_1(1, imodSlab_) + c_2(1, imodFault_) * MW_
        ' Because the inputs match those of the caller, this equals the caller's period-0
        ' reference-site result before its site term is added.
        c = c_3(1, imodFault_) * depth + c_4(1, imodFault_) * rr - g_G * Math.Log10(rr)

        PSa_ = b + c

        PSa = 10 ^ PSa_

        Return PSa

    End Function

End Class
