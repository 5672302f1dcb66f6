Imports Crisis2008.NewAttenuation
Imports WELTEZO.RandomFunctions
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.NewAttenuation.AttenuationClasses.AttenuationCoefficientTemplates
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis.Geometry
Imports Crisis2008.Enumeraciones



''' <summary>
''' Clase que representa las ecuaciones de Atkinson and Boore 2008
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class AtkinsonBoore2008
    Inherits AttenuationClasses.BaseAttenuation
    Implements AttenuationInterfaces.IAttenuationModel


#Region "Variables Locales"
    'Coeficientes comunes a todos los episodios
    Shared C0F(7) As Double
    Shared C1F(7) As Double
    Shared C2F(7) As Double
    Shared blin(7) As Double
    Shared b1(7) As Double
    Shared b2(7) As Double
    Shared c1(7) As Double
    Shared c2(7) As Double
    Shared c3(7) As Double
    Shared h(7) As Double
    Shared e1(7) As Double
    Shared e2(7) As Double
    Shared e3(7) As Double
    Shared e4(7) As Double
    Shared e5(7) As Double
    Shared e6(7) As Double
    Shared e7(7) As Double
    Shared Mh(7) As Double
    Shared s(7) As Double
    Shared tU(7) As Double
    Shared sTU(7) As Double
    Shared tM(7) As Double
    Shared sTM(7) As Double
    Shared stf(7) As Double
    ''' <summary>
    ''' These names are the keys the constructor uses to register the parameters, and the same
    ''' keys getAccelerationIndexedPeriod uses to read them back.
    ''' </summary>
    Shared nomFaulttype As String = "Fault type"
    Shared nomsiteclass As String = "NEHRP Site class"
    Shared nomVs30 As String = "Vs30"

    Protected paramFaulttype As Integer
    Protected paramsiteclass As Integer
    Protected paramVs30 As Double


    ''' <summary>
    ''' Matches the upper bound of the coefficient arrays and of mvarPeriodo.
    ''' </summary>
    Shared numP As Integer = 7

#End Region

    Shared Sub New()

        C0F(1) = 0.287
        C0F(2) = 0.143
        C0F(3) = -0.102
        C0F(4) = -0.364
        C0F(5) = -0.376
        C0F(6) = -0.419
        C0F(7) = -0.271

        C1F(1) = 0.0012
        C1F(2) = 0.00124
        C1F(3) = 0.00144
        C1F(4) = 0.00113
        C1F(5) = 0.000556
        C1F(6) = 0.00052
        C1F(7) = -0.00107

        C2F(1) = 0.0000023
        C2F(2) = 0.00000199
        C2F(3) = 0.00000127
        C2F(4) = 0.000000698
        C2F(5) = 0.000000744
        C2F(6) = 0.000000376
        C2F(7) = 0.00000149


        blin(1) = -0.36
        blin(2) = -0.25
        blin(3) = -0.31
        blin(4) = -0.6
        blin(5) = -0.7
        blin(6) = -0.73
        blin(7) = -0.75

        b1(1) = -0.64
        b1(2) = -0.6
        b1(3) = -0.52
        b1(4) = -0.5
        b1(5) = -0.44
        b1(6) = -0.38
        b1(7) = -0.291

        b2(1) = -0.14
        b2(2) = -0.13
        b2(3) = -0.19
        b2(4) = -0.06
        b2(5) = 0
        b2(6) = 0
        b2(7) = 0

        c1(1) = -0.6605
        c1(2) = -0.7081
        c1(3) = -0.583
        c1(4) = -0.6914
        c1(5) = -0.8183
        c1(6) = -0.8285
        c1(7) = -0.5096

        c2(1) = 0.1197
        c2(2) = 0.1117
        c2(3) = 0.04273
        c2(4) = 0.0608
        c2(5) = 0.1027
        c2(6) = 0.09432
        c2(7) = -0.02391

        c3(1) = -0.01151
        c3(2) = -0.01151
        c3(3) = -0.00952
        c3(4) = -0.0054
        c3(5) = -0.00334
        c3(6) = -0.00217
        c3(7) = -0.00191

        h(1) = 1.35
        h(2) = 1.68
        h(3) = 1.98
        h(4) = 2.32
        h(5) = 2.54
        h(6) = 2.73
        h(7) = 2.93


        e1(1) = -0.53804
        e1(2) = 0.20109
        e1(3) = 0.5718
        e1(4) = 0.18957
        e1(5) = -0.46896
        e1(6) = -1.22652
        e1(7) = -1.28408

        e2(1) = -0.5035
        e2(2) = 0.23102
        e2(3) = 0.59253
        e2(4) = 0.19878
        e2(5) = -0.43443
        e2(6) = -1.15514
        e2(7) = -1.2127

        e3(1) = -0.75472
        e3(2) = 0.03058
        e3(3) = 0.4086
        e3(4) = 0.00967
        e3(5) = -0.78465
        e3(6) = -1.57697
        e3(7) = -1.50904

        e4(1) = -0.5097
        e4(2) = 0.22193
        e4(3) = 0.61472
        e4(4) = 0.26337
        e4(5) = -0.3933
        e4(6) = -1.27669
        e4(7) = -1.41093

        e5(1) = 0.28805
        e5(2) = 0.04697
        e5(3) = 0.52729
        e5(4) = 0.76837
        e5(5) = 0.6788
        e5(6) = 0.77989
        e5(7) = 0.14271

        e6(1) = -0.10164
        e6(2) = -0.15948
        e6(3) = -0.12964
        e6(4) = -0.09054
        e6(5) = -0.18257
        e6(6) = -0.29657
        e6(7) = -0.39006

        e7(1) = 0.0
        e7(2) = 0.0
        e7(3) = 0.00102
        e7(4) = 0.0
        e7(5) = 0.05393
        e7(6) = 0.29888
        e7(7) = 0.0

        Mh(1) = 6.75
        Mh(2) = 6.75
        Mh(3) = 6.75
        Mh(4) = 6.75
        Mh(5) = 6.75
        Mh(6) = 6.75
        ' The hinge magnitude for the longest period is 8.5, above MaximumValidMagnitude
        ' (7.6). For that period every magnitude in the valid range takes the quadratic branch
        ' of FMAG.
        Mh(7) = 8.5

        s(1) = 0.502
        s(2) = 0.52
        s(3) = 0.523
        s(4) = 0.555
        s(5) = 0.573
        s(6) = 0.58
        s(7) = 0.601

        tU(1) = 0.265
        tU(2) = 0.313
        tU(3) = 0.283
        tU(4) = 0.265
        tU(5) = 0.318
        tU(6) = 0.398
        tU(7) = 0.414

        sTU(1) = 0.566
        sTU(2) = 0.608
        sTU(3) = 0.596
        sTU(4) = 0.615
        sTU(5) = 0.654
        sTU(6) = 0.702
        sTU(7) = 0.73

        tM(1) = 0.26
        tM(2) = 0.318
        tM(3) = 0.288
        tM(4) = 0.265
        tM(5) = 0.302
        tM(6) = 0.389
        tM(7) = 0.437

        sTM(1) = 0.564
        sTM(2) = 0.608
        sTM(3) = 0.596
        sTM(4) = 0.615
        sTM(5) = 0.647
        sTM(6) = 0.7
        sTM(7) = 0.744


        stf(1) = 0.331
        stf(2) = 0.234
        stf(3) = 0.29
        stf(4) = 0.368
        stf(5) = 0.288
        stf(6) = 0.379
        stf(7) = 0.284


    End Sub

    ''' <summary>
    ''' Constructor de la clase
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()

        MyBase.New()


        'Creamos parámetro Fault Type
        '----------------------------
        Dim htValores As New Hashtable
        htValores.Clear()
        ' The integer keys 0 to 3 are the values that getAccelerationIndexedPeriod turns into
        ' the one-hot flags FN, FV, FR and FM.
        htValores.Add(0, "Unspecified")
        htValores.Add(1, "Strike Slip")
        htValores.Add(2, "Normal Slip")
        htValores.Add(3, "Reverse Slip")
        Dim parFaultType As Parametros.Parameters.ParEnumerated = New Parametros.Parameters.ParEnumerated(nomFaulttype, htValores, 0, "")
        mvarParameters.Add(parFaultType.Name, parFaultType)


        'Creamos parámetro NEHRP Site Class 
        '----------------------------------
        htValores.Clear()
        ' Keys 0 to 4 pick a fixed velocity in getAccelerationIndexedPeriod. Key 5 makes it
        ' use the Vs30 parameter instead.
        htValores.Add(0, "A")
        htValores.Add(1, "B")
        htValores.Add(2, "C")
        htValores.Add(3, "D")
        htValores.Add(4, "E")
        htValores.Add(5, "Param Vs30 ")
        Dim parSiteClass As Parametros.Parameters.ParEnumerated = New Parametros.Parameters.ParEnumerated(nomsiteclass, htValores, 0, "")
        mvarParameters.Add(parSiteClass.Name, parSiteClass)


        'Creamos parámetro Vs30
        '----------------------------------
        Dim parVs30 As Parametros.Parameters.ParPrimitive = New Parametros.Parameters.ParPrimitive(nomVs30, Parametros.Interfases.TipoParametro.TDouble, 760, 0.0, 2000.0, Nothing)
        mvarParameters.Add(parVs30.Name, parVs30)


        'Creamos los períodos
        '--------------------
        mvarUserName = "Empty name"
        ' Slots 1 to 7 hold the periods in seconds, aligned with the coefficient arrays.
        ' Period 0 at index 1 stands for PGA.
        ReDim mvarPeriodo(7)
        mvarPeriodo(1) = 0 'PGA
        mvarPeriodo(2) = 0.1
        mvarPeriodo(3) = 0.2
        mvarPeriodo(4) = 0.5
        mvarPeriodo(5) = 1.0
        mvarPeriodo(6) = 2.0
        mvarPeriodo(7) = 5.0

    End Sub


    ''' <summary>
    ''' Nombre corto descriptivo del modelo de atenuación
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ShortName() As String Implements AttenuationInterfaces.IAttenuationModel.ShortName
        Get
            Return "Atkinson and Boore (2008)"
        End Get
    End Property

    ''' <summary>
    ''' Descripción completa del modelo de atenuación (referencia bibliográfica)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property BriefDescription() As String Implements AttenuationInterfaces.IAttenuationModel.BriefDescription
        Get
            Return "Atkinson (2008); " & _
                   "Gail M. Atkinson; " & _
                   "Ground-Motion Prediction Equations for Eastern North America from a Referenced Empirical Approach: Implications for Epistemic Uncertainty; " & _
                   "Bulletin of the Seismological Society of America, Vol. 98, No. 3, pp. 1304–1318, " & _
                   "June 2008, doi: 10.1785/0120070199; " & _
                   "June 2008."
        End Get
    End Property

    ''' <summary>
    ''' Tipo de distancia del modelo de atenuación
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DistanceType() As Enumeraciones.TipoDistancia Implements AttenuationInterfaces.IAttenuationModel.DistanceType
        Get
            Return Enumeraciones.TipoDistancia.Rrup
        End Get
    End Property

    ''' <summary>
    ''' Distancia mínima válida para aplicar el modelo de atenuación
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MinimumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
        Get
            Return 10
        End Get
    End Property

    ''' <summary>
    ''' Distancia máxima válida para aplicar el modelo de atenuación
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MaximumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
        Get
            Return 1000
        End Get
    End Property

    ''' <summary>
    ''' Magnitud mínima válida para aplicar el modelo de atenuación
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MinimumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
        Get
            Return 4.3
        End Get
    End Property

    ''' <summary>
    ''' Magnitud máxima válida para aplicar el modelo de atenuación
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MaximumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
        Get
            Return 7.6
        End Get
    End Property

    ''' <summary>
    ''' Dimensión física de las ecuaciones de atenuación.
    ''' También son el tipo de los períodos esperados
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PhysicalDimension() As DimensionClasses.Dimensione Implements AttenuationInterfaces.IAttenuationModel.PhysicalDimension
        Get
            Return New Acceleration
        End Get
    End Property

    ''' <summary>
    ''' Unidades originales (PGAHR) en las que están dadas las ecuacones
    ''' de atenuación (g, cm/s^2, m/s^2, etc)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property OriginalUnits() As String Implements AttenuationInterfaces.IAttenuationModel.OriginalUnits
        Get
            ' Matches the factor 981 applied at the end of getAccelerationIndexedPeriod, which
            ' converts the model's result from g to cm/s^2.
            Return "cm/s^2"
        End Get
    End Property


    ''' <summary>
    ''' Tipo de la función de distribución de los residuales log-normales (Normal,
    ''' U de Student, etc )
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements AttenuationInterfaces.IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.LogNormal
        End Get
    End Property


    ''' <summary>
    ''' Region tectónica de la ecuación de atenuación (Interplate, Active shallow etc)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TectonicRegion() As TectonicRegime Implements AttenuationInterfaces.IAttenuationModel.TectonicRegion
        Get
            Return Enumeraciones.TectonicRegime.Stable_Continental
        End Get
    End Property


    ''' <summary>
    ''' Returns a log-normal variable for period index I (1 to 7). Central is in cm/s^2 and
    ''' Dispersion is stf(I). The three user parameters are read again on every call and stored
    ''' in the instance fields.
    ''' </summary>
    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As Crisis.Geometry.PointType, ByVal hypocenter As Crisis2008.Seismicity.Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria

        ' Read the model parameters
        paramFaulttype = CInt(Me.Parameter(nomFaulttype).Value)
        paramsiteclass = CInt(Me.Parameter(nomsiteclass).Value)
        paramVs30 = CDbl(Me.Parameter(nomVs30).Value)

        Dim a1 As Double, a2 As Double, c As Double, d As Double, e As Double, f As Double
        Dim M As Double = hypocenter.Magnitud
        Dim FR As Double, FV As Double, FM As Double, FN As Double, FMAG As Double, FDIST As Double, LOGY0 As Double, LOGYC As Double, PSAR As Double
        ' Rupture distance, the same type that DistanceType reports.
        Dim R As Double = hypocenter.GetDistance(Site, Enumeraciones.TipoDistancia.Rrup)
        Dim RV As Double
        Dim FSW0 As Double, FSW1 As Double, FSW As Double, FSR1 As Double, FSR As Double
        Dim PgaLow As Double, VS30 As Double, V1 As Double, DistanceFactor As Double, R0 As Double, M0 As Double, VSNEW As Double, VSPSA As Double

        Dim RND As New WELTEZO.RandomFunctions.VariableAleatoria(TipoDistribucion.LogNormal)

        'Fault style
        '    0-> Unspecified
        '    1-> Strike-slip
        '    2-> Normal
        '    3-> Reverse

        'NEHRP Site Class 
        '    A Vs30 = 1500 m/s
        '    B 760 < Vs30 <= 1500m/s
        '    C 360 < Vs30 <= 760m/s
        '    D 180 < Vs30 <= 360m/s
        '    E Vs30 <= 180 m/s

        Select Case paramFaulttype
            ' Exactly one flag is 1, so FMAG picks up exactly one of e1 to e4. Any other value
            ' leaves all four flags at 0, and the fault term drops out of FMAG and FSR1.
            Case 0
                FN = 1.0
                FV = 0
                FR = 0
                FM = 0
            Case 1
                FN = 0
                FV = 1.0
                FR = 0
                FM = 0
            Case 2
                FN = 0
                FV = 0
                FR = 1.0
                FM = 0
            Case 3
                FN = 0
                FV = 0
                FR = 0
                FM = 1.0
        End Select

        ' Class 5 leaves VS30 at 0 because the velocity then comes from the Vs30 parameter.
        Select Case paramsiteclass
            Case 0
                VS30 = 1880
            Case 1
                VS30 = 960
            Case 2
                VS30 = 490
            Case 3
                VS30 = 250
            Case 4
                VS30 = 150
            Case 5
                VS30 = 0
        End Select


        ' The chosen velocity is copied into siteVs30 here. The class value in VS30 is not used
        ' after this point.
        Dim siteVs30 As Double
        If paramsiteclass = 5 Then
            siteVs30 = paramVs30
        Else
            siteVs30 = VS30
        End If

        ' Adds the fictitious depth h(I), so the log in FDIST stays finite when R is 0. For
        ' example, R = 10 and h(1) = 1.35 give RV = Sqrt(101.8225) = 10.09.
        RV = Math.Pow(R ^ 2 + h(I) ^ 2, 0.5)
        ' PgaLow, a1 and a2 are PSAR thresholds in g for the nonlinear soil term. V1, VSPSA
        ' and VSNEW are the velocity breakpoints 180, 360 and 760 m/s. M0 and R0 are the
        ' reference magnitude and distance of FDIST.
        PgaLow = 0.06
        a1 = 0.03
        a2 = 0.09
        V1 = 180
        VSPSA = 360
        VSNEW = 760
        M0 = 4.5
        R0 = 1.0
        'Magnitude scaling
        If (M <= Mh(I)) Then
            ' Quadratic in M up to the hinge Mh(I), linear above it. Both branches equal the
            ' fault term alone at M = Mh(I), so FMAG is continuous. For example, I = 1, M = 5
            ' and unspecified fault give -0.53804 + 0.28805 * (-1.75) - 0.10164 * 3.0625 =
            ' -1.353.
            FMAG = e1(I) * FN + e2(I) * FV + e3(I) * FR + e4(I) * FM + e5(I) * (M - Mh(I)) + e6(I) * (M - Mh(I)) ^ 2
        Else
            FMAG = e1(I) * FN + e2(I) * FV + e3(I) * FR + e4(I) * FM + e7(I) * (M - Mh(I))
        End If

        'path term 
        FDIST = (c1(I) + c2(I) * (M - M0)) * Math.Log(RV / R0) + c3(I) * (RV - R0)
        'For PGA 
        If (M <= Mh(1)) Then
            FSR1 = e1(1) * FN + e2(1) * FV + e3(1) * FR + e4(1) * FM + e5(1) * (M - Mh(1)) + e6(1) * (M - Mh(1)) ^ 2
        Else
            FSR1 = e1(1) * FN + e2(1) * FV + e3(1) * FR + e4(1) * FM + e7(1) * (M - Mh(1))
        End If
        ' Unlike FDIST, this path term uses 5.0 where FDIST uses R0 (1.0), in both the log and
        ' the linear part.
        FSR = (c1(1) + c2(1) * (M - M0)) * Math.Log(RV / 5.0) + c3(1) * (RV - 5.0)
        LOGY0 = (FSR1 + FSR)
        ' This PSAR is in g, without the factor 981, because it is compared with a1 and a2
        ' below. It must be computed before the soil branches, and it is overwritten
        ' afterwards.
        PSAR = Math.Exp(LOGY0)

        ' FSW0 is b1 at or below 180 m/s, then interpolated in log velocity to b2 at 360 m/s,
        ' then down to 0 at 760 m/s, and 0 above. The branches agree at each breakpoint. For
        ' example, siteVs30 = 490 with I = 1 gives -0.14 * Log(490 / 760) / Log(360 / 760) =
        ' -0.082.
        If siteVs30 <= V1 Then
            FSW0 = b1(I) 'point of inflection for period I
        Else
            If (siteVs30 > V1 And siteVs30 <= VSPSA) Then
                FSW0 = (b1(I) - b2(I)) * Math.Log(siteVs30 / VSPSA) / Math.Log(V1 / VSPSA) + b2(I)
            Else
                If (siteVs30 > VSPSA And siteVs30 <= VSNEW) Then
                    FSW0 = b2(I) * Math.Log(siteVs30 / VSNEW) / Math.Log(VSPSA / VSNEW)
                Else
                    If (VSNEW <= siteVs30) Then
                        FSW0 = 0
                    End If
                End If
            End If
        End If


        ' Linear site term. It is 0 at siteVs30 = 760 and grows as siteVs30 falls, since blin is
        ' negative. For example, siteVs30 = 490 with I = 1 gives -0.36 * Log(490 / 760) = 0.158.
        FSW1 = blin(I) * Math.Log(siteVs30 / VSNEW)


        ' c and f depend only on FSW0 and the constants, so they are computed before PSAR is
        ' classified. They satisfy c * d^2 + f * d^3 = e, so the cubic terms vanish at a1 and
        ' add e at a2, where FSW meets the upper band. When FSW0 is 0 (siteVs30 of 760 or more),
        ' c, f and FSW are all 0 and LOGYC reduces to FSW1.
        d = Math.Log(a2 / a1)
        e = FSW0 * Math.Log(a2 / PgaLow)
        c = (3 * e - FSW0 * d) / (d ^ 2)
        f = (FSW0 * d - (2 * e)) / (d ^ 3)
        ' Three bands on the rock PGA in g: at or below 0.03, between 0.03 and 0.09, and above
        ' 0.09.
        If PSAR <= a1 Then
            FSW = FSW0 * Math.Log(PgaLow / 0.1) 'suggest SIGMAR = 0.1
        Else
            If PSAR <= a2 And PSAR > a1 Then
                FSW = FSW0 * Math.Log(PgaLow / 0.1) + c * (Math.Log(PSAR / a1) ^ 2) + f * (Math.Log(PSAR / a1) ^ 3)
            Else
                If PSAR > a2 Then
                    FSW = FSW0 * Math.Log(PSAR / 0.1)
                End If
            End If
        End If
        ' Total site amplification in natural log units, added to the rock terms below.
        LOGYC = FSW1 + FSW
        '
        ' end of nonlinear soil response
        '
        DistanceFactor = Math.Exp(C0F(I) + C1F(I) * R + C2F(I) * R ^ 2)

        PSAR = Math.Exp(FMAG + FDIST + LOGYC) * 981

        ' The median is scaled by the distance-dependent factor DistanceFactor.
        RND.Central = DistanceFactor * PSAR
        ' The dispersion comes from stf(I) alone and does not change with magnitude, distance
        ' or site.
        RND.Dispersion = stf(I)

        Return RND

    End Function


End Class


''' <summary>
''' Campbell (2003) model for 16 periods. It returns the median in g and a magnitude-dependent
''' log-normal dispersion, and registers no user parameters.
''' </summary>
<Serializable()> _
Public Class Campbell03

    Inherits AttenuationClasses.BaseAttenuation
    Implements AttenuationInterfaces.IAttenuationModel

#Region "Variables Campbell03"

    Shared c_1(16) As Double
    Shared c_2(16) As Double
    Shared c_3(16) As Double
    Shared c_4(16) As Double
    Shared c_5(16) As Double
    Shared c_6(16) As Double
    Shared c_7(16) As Double
    Shared c_8(16) As Double
    Shared c_9(16) As Double
    Shared c_10(16) As Double
    Shared c_11(16) As Double
    Shared c_12(16) As Double
    Shared c_13(16) As Double

    Shared numP As Integer = 16


#End Region

    ''' <summary>
    ''' Each array runs from 0 to 16. Slots 1 to 16 line up with mvarPeriodo set in the instance
    ''' constructor, and slot 0 stays at zero.
    ''' </summary>
    Shared Sub New()

        'Valores de la ecuación de Campbell 2003

        'Coeficientes para esta ecuacion Campbell 2003
        c_1(1) = 0.0305
        c_1(2) = 1.3535
        c_1(3) = 1.186
        c_1(4) = 0.3736
        c_1(5) = -0.0395
        c_1(6) = -0.1475
        c_1(7) = -0.1901
        c_1(8) = -0.4328
        c_1(9) = -0.6906
        c_1(10) = -0.5907
        c_1(11) = -0.5429
        c_1(12) = -0.6104
        c_1(13) = -0.9666
        c_1(14) = -1.4306
        c_1(15) = -2.2331
        c_1(16) = -2.7975


        c_2(1) = 0.633
        c_2(2) = 0.63
        c_2(3) = 0.622
        c_2(4) = 0.616
        c_2(5) = 0.615
        c_2(6) = 0.613
        c_2(7) = 0.616
        c_2(8) = 0.617
        c_2(9) = 0.609
        c_2(10) = 0.534
        c_2(11) = 0.48
        c_2(12) = 0.451
        c_2(13) = 0.441
        c_2(14) = 0.459
        c_2(15) = 0.492
        c_2(16) = 0.507


        c_3(1) = -0.0427
        c_3(2) = -0.0404
        c_3(3) = -0.0362
        c_3(4) = -0.0353
        c_3(5) = -0.0353
        c_3(6) = -0.0353
        c_3(7) = -0.0478
        c_3(8) = -0.0586
        c_3(9) = -0.0786
        c_3(10) = -0.1379
        c_3(11) = -0.1806
        c_3(12) = -0.209
        c_3(13) = -0.2405
        c_3(14) = -0.2552
        c_3(15) = -0.2646
        c_3(16) = -0.2738


        c_4(1) = -1.591
        c_4(2) = -1.787
        c_4(3) = -1.691
        c_4(4) = -1.469
        c_4(5) = -1.383
        c_4(6) = -1.369
        c_4(7) = -1.368
        c_4(8) = -1.32
        c_4(9) = -1.28
        c_4(10) = -1.216
        c_4(11) = -1.184
        c_4(12) = -1.158
        c_4(13) = -1.135
        c_4(14) = -1.124
        c_4(15) = -1.121
        c_4(16) = -1.119

        c_5(1) = -0.00428
        c_5(2) = -0.00388
        c_5(3) = -0.00367
        c_5(4) = -0.00378
        c_5(5) = -0.00421
        c_5(6) = -0.00454
        c_5(7) = -0.00473
        c_5(8) = -0.0046
        c_5(9) = -0.00414
        c_5(10) = -0.00341
        c_5(11) = -0.00288
        c_5(12) = -0.00255
        c_5(13) = -0.00213
        c_5(14) = -0.00187
        c_5(15) = -0.00154
        c_5(16) = -0.00135

        c_6(1) = 0.000483
        c_6(2) = 0.000497
        c_6(3) = 0.000501
        c_6(4) = 0.0005
        c_6(5) = 0.000486
        c_6(6) = 0.00046
        c_6(7) = 0.000393
        c_6(8) = 0.000337
        c_6(9) = 0.000263
        c_6(10) = 0.000194
        c_6(11) = 0.00016
        c_6(12) = 0.000141
        c_6(13) = 0.000119
        c_6(14) = 0.000103
        c_6(15) = 0.000084
        c_6(16) = 0.000074

        c_7(1) = 0.683
        c_7(2) = 1.02
        c_7(3) = 0.922
        c_7(4) = 0.63
        c_7(5) = 0.491
        c_7(6) = 0.484
        c_7(7) = 0.461
        c_7(8) = 0.399
        c_7(9) = 0.349
        c_7(10) = 0.318
        c_7(11) = 0.304
        c_7(12) = 0.299
        c_7(13) = 0.304
        c_7(14) = 0.31
        c_7(15) = 0.31
        c_7(16) = 0.294

        c_8(1) = 0.416
        c_8(2) = 0.363
        c_8(3) = 0.376
        c_8(4) = 0.423
        c_8(5) = 0.463
        c_8(6) = 0.467
        c_8(7) = 0.478
        c_8(8) = 0.493
        c_8(9) = 0.502
        c_8(10) = 0.503
        c_8(11) = 0.504
        c_8(12) = 0.503
        c_8(13) = 0.5
        c_8(14) = 0.499
        c_8(15) = 0.499
        c_8(16) = 0.506

        c_9(1) = 1.14
        c_9(2) = 0.851
        c_9(3) = 0.759
        c_9(4) = 0.771
        c_9(5) = 0.955
        c_9(6) = 1.096
        c_9(7) = 1.239
        c_9(8) = 1.25
        c_9(9) = 1.241
        c_9(10) = 1.166
        c_9(11) = 1.11
        c_9(12) = 1.067
        c_9(13) = 1.029
        c_9(14) = 1.015
        c_9(15) = 1.014
        c_9(16) = 1.018

        c_10(1) = -0.873
        c_10(2) = -0.715
        c_10(3) = -0.922
        c_10(4) = -1.239
        c_10(5) = -1.349
        c_10(6) = -1.284
        c_10(7) = -1.079
        c_10(8) = -0.928
        c_10(9) = -0.753
        c_10(10) = -0.606
        c_10(11) = -0.526
        c_10(12) = -0.482
        c_10(13) = -0.438
        c_10(14) = -0.417
        c_10(15) = -0.393
        c_10(16) = -0.386

        c_11(1) = 1.03
        c_11(2) = 1.03
        c_11(3) = 1.03
        c_11(4) = 1.042
        c_11(5) = 1.052
        c_11(6) = 1.059
        c_11(7) = 1.068
        c_11(8) = 1.077
        c_11(9) = 1.081
        c_11(10) = 1.098
        c_11(11) = 1.105
        c_11(12) = 1.11
        c_11(13) = 1.099
        c_11(14) = 1.093
        c_11(15) = 1.09
        c_11(16) = 1.092

        c_12(1) = -0.086
        c_12(2) = -0.086
        c_12(3) = -0.086
        c_12(4) = -0.0838
        c_12(5) = -0.0838
        c_12(6) = -0.0838
        c_12(7) = -0.0838
        c_12(8) = -0.0838
        c_12(9) = -0.0838
        c_12(10) = -0.0824
        c_12(11) = -0.0806
        c_12(12) = -0.0793
        c_12(13) = -0.0771
        c_12(14) = -0.0758
        c_12(15) = -0.0737
        c_12(16) = -0.0722

        c_13(1) = 0.414
        c_13(2) = 0.414
        c_13(3) = 0.414
        c_13(4) = 0.443
        c_13(5) = 0.453
        c_13(6) = 0.46
        c_13(7) = 0.469
        c_13(8) = 0.478
        c_13(9) = 0.482
        c_13(10) = 0.508
        c_13(11) = 0.528
        c_13(12) = 0.543
        c_13(13) = 0.547
        c_13(14) = 0.551
        c_13(15) = 0.562
        c_13(16) = 0.575

    End Sub

    Sub New()

        MyBase.New()

        'Creamos los períodos
        '--------------------
        mvarUserName = "Empty name"
        ' Slots 1 to 16 hold the periods in seconds, in the same order as the coefficient
        ' arrays.
        ReDim mvarPeriodo(16)
        mvarPeriodo(1) = 0.01
        mvarPeriodo(2) = 0.02
        mvarPeriodo(3) = 0.03
        mvarPeriodo(4) = 0.05
        mvarPeriodo(5) = 0.075
        mvarPeriodo(6) = 0.1
        mvarPeriodo(7) = 0.15
        mvarPeriodo(8) = 0.2
        mvarPeriodo(9) = 0.3
        mvarPeriodo(10) = 0.5
        mvarPeriodo(11) = 0.75
        mvarPeriodo(12) = 1
        mvarPeriodo(13) = 1.5
        mvarPeriodo(14) = 2
        mvarPeriodo(15) = 3
        mvarPeriodo(16) = 4

    End Sub

    ''' <summary>
    ''' Region tectónica de la ecuación de atenuación (Interplate, Active shallow etc)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TectonicRegion() As Enumeraciones.TectonicRegime Implements AttenuationInterfaces.IAttenuationModel.TectonicRegion
        Get
            Return Enumeraciones.TectonicRegime.Stable_Continental
        End Get
    End Property


    ''' <summary>
    ''' Nombre corto descriptivo del modelo de atenuación
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ShortName() As String Implements AttenuationInterfaces.IAttenuationModel.ShortName
        Get
            Return "Campbell (2003)"
        End Get
    End Property

    ''' <summary>
    ''' Descripción completa del modelo de atenuación (referencia bibliográfica)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property BriefDescription() As String Implements AttenuationInterfaces.IAttenuationModel.BriefDescription
        Get
            Return "Campbell (2003); " & _
                   "Kenneth W. Campbell; Prediction of Strong Ground Motion " & _
                   "Using the Hybrid Empirical Method and Its Use in the Development of " & _
                   "Ground-Motion (Attenuation) Relations in Eastern North America; " & _
                   "Bulletin of the Seismological Society of America, Vol. 93, No. 3, " & _
                   "pp. 1012–1033.; " & _
                   "June 2003.."
        End Get
    End Property

    ''' <summary>
    ''' Tipo de distancia del modelo de atenuación
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DistanceType() As Enumeraciones.TipoDistancia Implements AttenuationInterfaces.IAttenuationModel.DistanceType
        Get
            ' Must agree with the distance type that getAccelerationIndexedPeriod passes to
            ' GetDistance.
            Return Enumeraciones.TipoDistancia.Rrup
        End Get
    End Property


    ''' <summary>
    ''' Distancia mínima válida para aplicar el modelo de atenuación
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MinimumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
        Get
            Return 1.0
        End Get
    End Property

    ''' <summary>
    ''' Distancia máxima válida para aplicar el modelo de atenuación
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MaximumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
        Get
            Return 1000
        End Get
    End Property


    ''' <summary>
    ''' Magnitud mínima válida para aplicar el modelo de atenuación
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MinimumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
        Get
            Return 5.0
        End Get
    End Property

    ''' <summary>
    ''' Magnitud máxima válida para aplicar el modelo de atenuación
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MaximumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
        Get
            Return 8.2
        End Get
    End Property

    ''' <summary>
    ''' Dimensión física de las ecuaciones de atenuación.
    ''' También son el tipo de los períodos esperados
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PhysicalDimension() As DimensionClasses.Dimensione Implements AttenuationInterfaces.IAttenuationModel.PhysicalDimension
        Get
            Return New Acceleration
        End Get
    End Property

    ''' <summary>
    ''' Unidades originales (PGAHR) en las que están dadas las ecuacones
    ''' de atenuación (g, cm/s^2, m/s^2, etc)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property OriginalUnits() As String Implements AttenuationInterfaces.IAttenuationModel.OriginalUnits
        Get
            ' No unit factor is applied in getAccelerationIndexedPeriod, so Central stays in
            ' g.
            Return "g"
        End Get
    End Property


    ''' <summary>
    ''' Tipo de la función de distribución de los residuales log-normales (Normal,
    ''' U de Student, etc )
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements AttenuationInterfaces.IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.LogNormal
        End Get
    End Property


    ''' <summary>
    ''' Returns a log-normal variable for period index I (1 to 16), with Central = Exp(LnSAR) in
    ''' g.
    ''' </summary>
    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As Crisis.Geometry.PointType, ByVal hypocenter As Crisis2008.Seismicity.Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria

        Dim F1 As Double
        Dim F2 As Double
        Dim F3 As Double
        Dim LnSAR As Double
        Dim M_ref As Double
        Dim M As Double = hypocenter.Magnitud
        Dim R As Double = hypocenter.GetDistance(Site, Enumeraciones.TipoDistancia.Rrup)
        Dim R1 As Double
        Dim R2 As Double
        Dim R0 As Double
        Dim RND As New WELTEZO.RandomFunctions.VariableAleatoria(TipoDistribucion.LogNormal)

        ' Ecuación de atenuación de Campbell 2003 (pág 1.028)
        R0 = Math.Sqrt(R ^ 2 + (c_7(I) * Math.Exp(c_8(I) * M)) ^ 2)
        ' R1 and R2 are the hinge distances of the F3 term. M_ref is the magnitude at which
        ' the dispersion stops depending on M.
        R1 = 70.0
        R2 = 130.0
        M_ref = 7.16

        ' Ecuación de atenuación para el periodo I 
        F1 = c_2(I) * M + c_3(I) * (8.5 - M) ^ 2
        ' F1, just above, is quadratic in (8.5 - M), and 8.5 lies above MaximumValidMagnitude.
        ' Here R0 adds a magnitude-dependent near-source term to R, so Log(R0) stays finite at
        ' R = 0, while the linear part uses R itself. For example, I = 1, M = 6 and R = 10
        ' give 0.683 * Exp(2.496) = 8.29 and R0 = 12.99.
        F2 = c_4(I) * Math.Log(R0) + (c_5(I) + c_6(I) * M) * R

        ' F3 is 0 up to 70 km. Between 70 and 130 km it has slope c_9 in Log(R), and beyond
        ' 130 km c_10 is added. Each new term is 0 at its hinge, so F3 is continuous. For
        ' example, R = 200 with I = 1 gives 1.14 * 1.0498 - 0.873 * 0.4308 = 0.821.
        If (R <= R1) Then 'R1= 70
            F3 = 0
        ElseIf (R > R1 And R <= R2) Then
            F3 = c_9(I) * (Math.Log(R) - Math.Log(R1))
        Else
            F3 = c_9(I) * (Math.Log(R) - Math.Log(R1)) + c_10(I) * (Math.Log(R) - Math.Log(R2))
        End If

        ' Natural log of the spectral acceleration in g.
        LnSAR = c_1(I) + F1 + F2 + F3

        RND.Central = Math.Exp(LnSAR)

        ' Below 7.16 the dispersion falls linearly with M. Above that it is held at c_13. The
        ' two pieces meet at M_ref: for I = 1, 1.03 - 0.086 * 7.16 = 0.414 = c_13(1).
        If (M < M_ref) Then 'M_ref= 7.16
            RND.Dispersion = c_11(I) + c_12(I) * M
        Else
            RND.Dispersion = c_13(I)
        End If

        Return RND

    End Function


End Class
