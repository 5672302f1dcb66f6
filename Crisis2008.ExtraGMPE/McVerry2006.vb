' Computes a lognormal ground-motion estimate in g for one period index from magnitude, rupture
' distance, depth and options the user picks. It uses a subduction equation when Fault Mechanism
' reads "4" or "5" and a crustal equation otherwise. The instance constructor registers the option
' parameters and the period list. The shared constructor fills the coefficient tables once, before
' the class is first used: a scalar set for a dedicated PGA equation and a 13-slot array per
' coefficient for the spectral rows, each in a stronger-component and a geometric-mean variant.
' getAccelerationIndexedPeriod reads the options by name, picks a table set, builds rock and site
' medians, rescales the spectral median with the PGA equation, and returns median and dispersion.
Imports WELTEZO.RandomFunctions
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.Seismicity
Imports Crisis.Geometry
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports System.Math
Imports Crisis2008.Enumeraciones.Enumeraciones

''' <summary>
''' Instances hold only the parameter choices and the period list, while every coefficient lives in
''' Shared fields, so all instances read the same tables and changing one table changes the model
''' for every instance.
''' </summary>
Public Class McVerry2006

  Inherits BaseAttenuation
  Implements IAttenuationModel

  ''' <summary>
  ''' The names given to these parameters are the keys read back through Parameter in
  ''' getAccelerationIndexedPeriod, so both places must change together. The enumerated values are
  ''' stored as the integer keys and later compared as "1", "2", and so on.
  ''' </summary>
  Public Sub New()

    ' Keys 0 to 5 are what getAccelerationIndexedPeriod compares as text; keys 4 and 5 are the two
    ' that send the calculation into the subduction equation.
    Dim ht As New Hashtable
    ht.Clear()
    ht.Add(0, "Crustal-Strike-Slip")
    ht.Add(1, "Crustal-Reverse-Slip")
    ht.Add(2, "Crustal-Normal-Slip")
    ht.Add(3, "Crustal-Reverse-Oblique")
    ht.Add(4, "Subduction-Interface")
    ht.Add(5, "Subduction-DeepSlab")
    ' The default of 0 selects key 0, which reaches Case Else in the mechanism Select and leaves
    ' SS, RS, NS and RV all zero.
    Dim pr1 As New ParEnumerated("Fault Mechanism", ht, 0, "")
    Me.mvarParameters.Add(pr1.Name, pr1)


    ' Only keys 1 and 2 switch on a site term; key 0, the default, leaves both site flags at zero
    ' so the rock medians pass through unchanged.
    Dim ht2 As New Hashtable
    ht2.Clear()
    ht2.Add(0, "NEHRP A/B")
    ht2.Add(1, "NEHRP C")
    ht2.Add(2, "NEHRP D")
    Dim pr2 As New ParEnumerated("Site Class", ht2, 0, "")
    Me.mvarParameters.Add(pr2.Name, pr2)


    ' Only key 1 selects the max-suffixed coefficient sets; key 0 and any other value use the
    ' plain sets.
    Dim ht3 As New Hashtable
    ht3.Clear()
    ht3.Add(0, "Geometric Mean")
    ht3.Add(1, "Stronger Horizontal Component")
    Dim pr3 As New ParEnumerated("Horizontal Component", ht3, 0, "")
    Me.mvarParameters.Add(pr3.Name, pr3)

    ' The 0 to 400 range and the 0.0 default bound the value that multiplies C46 in both
    ' equations, so the default adds nothing to the log median.
    Dim pr4 As New ParPrimitive("Length of the path in the volcanic zone", TipoParametro.TDouble, 0.0, 0, 400, Nothing)
    Me.mvarParameters.Add(pr4.Name, pr4)


    Dim pr5 As New ParBoolean("New Zealand Volcanic Zone", "For New Zealand Volcanic zone", False)
    Me.mvarParameters.Add(pr5.Name, pr5)


    Me.mvarPeriodo = New Double(12) {}
    ' Period 0 in slot 1 marks the row whose coefficients serve as the reference when the spectral
    ' median is rescaled by the dedicated PGA equation.
    Me.mvarPeriodo(1) = 0
    Me.mvarPeriodo(2) = 0.075
    Me.mvarPeriodo(3) = 0.1
    Me.mvarPeriodo(4) = 0.2
    Me.mvarPeriodo(5) = 0.3
    Me.mvarPeriodo(6) = 0.4
    Me.mvarPeriodo(7) = 0.5
    Me.mvarPeriodo(8) = 0.75
    Me.mvarPeriodo(9) = 1
    Me.mvarPeriodo(10) = 1.5
    Me.mvarPeriodo(11) = 2
    Me.mvarPeriodo(12) = 3


  End Sub

#Region "Parámetros del modelo"

  ' Parámetros para Aceleración (crustales)
#Region "Parámetros: Crustales PGA"

  ''' <summary>
  ''' Scalar coefficients of the dedicated PGA equation for the stronger horizontal component; they
  ''' are used only in the Pga lines of the two branches where HorizontalComponent is "1".
  ''' </summary>
  Private Shared C1maxPGA As Double
  Private Shared C3maxPGA As Double
  Private Shared C4maxPGA As Double
  Private Shared C5maxPGA As Double
  Private Shared C6maxPGA As Double
  Private Shared C8maxPGA As Double
  Private Shared C10maxPGA As Double
  Private Shared C11maxPGA As Double
  Private Shared C12maxPGA As Double
  Private Shared C13maxPGA As Double
  Private Shared C15maxPGA As Double
  Private Shared C17maxPGA As Double
  Private Shared C18maxPGA As Double
  Private Shared C19maxPGA As Double
  Private Shared C20maxPGA As Double
  Private Shared C24maxPGA As Double
  Private Shared C29maxPGA As Double
  Private Shared C30maxPGA As Double
  Private Shared C32maxPGA As Double
  Private Shared C33maxPGA As Double
  Private Shared C43maxPGA As Double
  Private Shared C46maxPGA As Double
  Private Shared SigmaM6maxPGA As Double
  Private Shared SigslopemaxPGA As Double
  Private Shared TaumaxPGA As Double
  Private Shared SigtotM6maxPGA As Double

  ''' <summary>
  ''' Geometric-mean counterpart of the scalar set above, used in the Pga lines when
  ''' HorizontalComponent is anything but "1".
  ''' </summary>
  Private Shared C1PGA As Double
  Private Shared C3PGA As Double
  Private Shared C4PGA As Double
  Private Shared C5PGA As Double
  Private Shared C6PGA As Double
  Private Shared C8PGA As Double
  Private Shared C10PGA As Double
  Private Shared C11PGA As Double
  Private Shared C12PGA As Double
  Private Shared C13PGA As Double
  Private Shared C15PGA As Double
  Private Shared C17PGA As Double
  Private Shared C18PGA As Double
  Private Shared C19PGA As Double
  Private Shared C20PGA As Double
  Private Shared C24PGA As Double
  Private Shared C29PGA As Double
  Private Shared C30PGA As Double
  Private Shared C32PGA As Double
  Private Shared C33PGA As Double
  Private Shared C43PGA As Double
  Private Shared C46PGA As Double
  Private Shared SigmaM6PGA As Double
  Private Shared SigslopePGA As Double
  Private Shared TauPGA As Double
  Private Shared SigtotM6PGA As Double

#End Region

#Region "Parámetros: Crustales PGV"

  ''' <summary>
  ''' Per-period arrays for the stronger horizontal component, indexed 1 to 12 like mvarPeriodo.
  ''' Both equations read them: the subduction form uses C11 to C24, the crustal form uses C1 to
  ''' C10, C32 and C33, and both use C29, C30, C43, C46 and the sigma columns.
  ''' </summary>
  Private Shared C1max As Double()
  Private Shared C3max As Double()
  Private Shared C4max As Double()
  Private Shared C5max As Double()
  Private Shared C6max As Double()
  Private Shared C8max As Double()
  Private Shared C10max As Double()
  Private Shared C11max As Double()
  Private Shared C12max As Double()
  Private Shared C13max As Double()
  Private Shared C15max As Double()
  Private Shared C17max As Double()
  Private Shared C18max As Double()
  Private Shared C19max As Double()
  Private Shared C20max As Double()
  Private Shared C24max As Double()
  Private Shared C29max As Double()
  Private Shared C30max As Double()
  Private Shared C32max As Double()
  Private Shared C33max As Double()
  Private Shared C43max As Double()
  Private Shared C46max As Double()
  Private Shared SigmaM6max As Double()
  Private Shared Sigslopemax As Double()
  Private Shared Taumax As Double()
  Private Shared SigtotM6max As Double()

  ''' <summary>
  ''' Geometric-mean per-period arrays with the same indexing and the same split of columns between
  ''' the two equations as the max-suffixed arrays.
  ''' </summary>
  Private Shared C1 As Double()
  Private Shared C3 As Double()
  Private Shared C4 As Double()
  Private Shared C5 As Double()
  Private Shared C6 As Double()
  Private Shared C8 As Double()
  Private Shared C10 As Double()
  Private Shared C11 As Double()
  Private Shared C12 As Double()
  Private Shared C13 As Double()
  Private Shared C15 As Double()
  Private Shared C17 As Double()
  Private Shared C18 As Double()
  Private Shared C19 As Double()
  Private Shared C20 As Double()
  Private Shared C24 As Double()
  Private Shared C29 As Double()
  Private Shared C30 As Double()
  Private Shared C32 As Double()
  Private Shared C33 As Double()
  Private Shared C43 As Double()
  Private Shared C46 As Double()
  Private Shared SigmaM6 As Double()
  Private Shared Sigslope As Double()
  Private Shared Tau As Double()
  Private Shared SigtotM6 As Double()

  ''' <summary>
  ''' Runs once, before the first use of the class, so the tables are filled before any instance can
  ''' call getAccelerationIndexedPeriod.
  ''' </summary>
  Shared Sub New()

    ' The scalar PGA set differs from row 1 of the arrays even though row 1 is period 0; for
    ' example C1maxPGA is 0.28815 while C1max(1) is 0.1813, and the ratio in
    ' getAccelerationIndexedPeriod depends on that difference.
    C1maxPGA = 0.28815
    C3maxPGA = 0.0
    C4maxPGA = -0.144
    C5maxPGA = -0.00967
    C6maxPGA = 0.17
    C8maxPGA = -0.70494
    C10maxPGA = 5.6
    C11maxPGA = 8.68354
    C12maxPGA = 1.414
    C13maxPGA = 0.0
    C15maxPGA = -2.552
    C17maxPGA = -2.56727
    C18maxPGA = 1.7818
    C19maxPGA = 0.554
    C20maxPGA = 0.0155
    C24maxPGA = -0.50962
    C29maxPGA = 0.30206
    C30maxPGA = -0.23
    C32maxPGA = 0.2
    C33maxPGA = 0.26
    C43maxPGA = -0.31769
    C46maxPGA = -0.03279
    SigmaM6maxPGA = 0.4865
    SigslopemaxPGA = -0.1261
    TaumaxPGA = 0.2687
    SigtotM6maxPGA = 0.5558

    C1PGA = 0.14274
    C3PGA = 0.0
    C4PGA = -0.144
    C5PGA = -0.00989
    C6PGA = 0.17
    C8PGA = -0.68744
    C10PGA = 5.6
    C11PGA = 8.57343
    C12PGA = 1.414
    C13PGA = 0.0
    C15PGA = -2.552
    C17PGA = -2.56592
    C18PGA = 1.7818
    C19PGA = 0.554
    C20PGA = 0.01545
    C24PGA = -0.49963
    C29PGA = 0.27315
    C30PGA = -0.23
    C32PGA = 0.2
    C33PGA = 0.26
    C43PGA = -0.33716
    C46PGA = -0.03255
    SigmaM6PGA = 0.4871
    SigslopePGA = -0.1011
    TauPGA = 0.2677
    SigtotM6PGA = 0.5558


    ReDim C1max(12)
    ReDim C3max(12)
    ReDim C4max(12)
    ReDim C5max(12)
    ReDim C6max(12)
    ReDim C8max(12)
    ReDim C10max(12)
    ReDim C11max(12)
    ReDim C12max(12)
    ReDim C13max(12)
    ReDim C15max(12)
    ReDim C17max(12)
    ReDim C18max(12)
    ReDim C19max(12)
    ReDim C20max(12)
    ReDim C24max(12)
    ReDim C29max(12)
    ReDim C30max(12)
    ReDim C32max(12)
    ReDim C33max(12)
    ReDim C43max(12)
    ReDim C46max(12)
    ReDim SigmaM6max(12)
    ReDim Sigslopemax(12)
    ReDim Taumax(12)
    ReDim SigtotM6max(12)


    ReDim C1(12)
    ReDim C3(12)
    ReDim C4(12)
    ReDim C5(12)
    ReDim C6(12)
    ReDim C8(12)
    ReDim C10(12)
    ReDim C11(12)
    ReDim C12(12)
    ReDim C13(12)
    ReDim C15(12)
    ReDim C17(12)
    ReDim C18(12)
    ReDim C19(12)
    ReDim C20(12)
    ReDim C24(12)
    ReDim C29(12)
    ReDim C30(12)
    ReDim C32(12)
    ReDim C33(12)
    ReDim C43(12)
    ReDim C46(12)
    ReDim SigmaM6(12)
    ReDim Sigslope(12)
    ReDim Tau(12)
    ReDim SigtotM6(12)


    ' Index k here belongs to period mvarPeriodo(k), so row 1 is period 0 and row 12 is period 3.
    C1max(1) = 0.1813
    C1max(2) = 1.36561
    C1max(3) = 1.77717
    C1max(4) = 1.39535
    C1max(5) = 0.44591
    C1max(6) = 0.01645
    C1max(7) = 0.14826
    C1max(8) = -0.21246
    C1max(9) = -0.10451
    C1max(10) = -0.48665
    C1max(11) = -0.77433
    C1max(12) = -1.30916

    ' C3max(1) is 0, so for period 0 the (8.5 − M)² term of the crustal equation drops out; at row
    ' 12 with M = 6 it adds −0.1726 · 6.25 ≈ −1.079.
    C3max(1) = 0
    C3max(2) = 0.03
    C3max(3) = 0.028
    C3max(4) = -0.0138
    C3max(5) = -0.036
    C3max(6) = -0.0518
    C3max(7) = -0.0635
    C3max(8) = -0.0862
    C3max(9) = -0.102
    C3max(10) = -0.12
    C3max(11) = -0.12
    C3max(12) = -0.1726

    ' C4, C6, C12, C18, C19 and C32 hold the same value in every row, in both variants and in the
    ' scalar sets.
    C4max(1) = -0.144
    C4max(2) = -0.144
    C4max(3) = -0.144
    C4max(4) = -0.144
    C4max(5) = -0.144
    C4max(6) = -0.144
    C4max(7) = -0.144
    C4max(8) = -0.144
    C4max(9) = -0.144
    C4max(10) = -0.144
    C4max(11) = -0.144
    C4max(12) = -0.144

    C5max(1) = -0.00846
    C5max(2) = -0.00889
    C5max(3) = -0.00837
    C5max(4) = -0.0094
    C5max(5) = -0.00987
    C5max(6) = -0.00923
    C5max(7) = -0.00823
    C5max(8) = -0.00738
    C5max(9) = -0.00588
    C5max(10) = -0.0063
    C5max(11) = -0.0063
    C5max(12) = -0.00553

    C6max(1) = 0.17
    C6max(2) = 0.17
    C6max(3) = 0.17
    C6max(4) = 0.17
    C6max(5) = 0.17
    C6max(6) = 0.17
    C6max(7) = 0.17
    C6max(8) = 0.17
    C6max(9) = 0.17
    C6max(10) = 0.17
    C6max(11) = 0.17
    C6max(12) = 0.17

    C8max(1) = -0.75519
    C8max(2) = -0.94568
    C8max(3) = -1.01852
    C8max(4) = -0.78199
    C8max(5) = -0.56098
    C8max(6) = -0.51281
    C8max(7) = -0.56716
    C8max(8) = -0.55384
    C8max(9) = -0.65892
    C8max(10) = -0.58222
    C8max(11) = -0.58222
    C8max(12) = -0.57009

    C10max(1) = 5.6
    C10max(2) = 5.58
    C10max(3) = 5.5
    C10max(4) = 5.1
    C10max(5) = 4.8
    C10max(6) = 4.52
    C10max(7) = 4.3
    C10max(8) = 3.9
    C10max(9) = 3.7
    C10max(10) = 3.55
    C10max(11) = 3.55
    C10max(12) = 3.5

    C11max(1) = 8.10697
    C11max(2) = 8.68782
    C11max(3) = 9.37929
    C11max(4) = 10.61479
    C11max(5) = 9.40776
    C11max(6) = 8.50343
    C11max(7) = 8.46463
    C11max(8) = 7.30176
    C11max(9) = 7.08727
    C11max(10) = 6.93264
    C11max(11) = 6.64496
    C11max(12) = 5.05488

    C12max(1) = 1.414
    C12max(2) = 1.414
    C12max(3) = 1.414
    C12max(4) = 1.414
    C12max(5) = 1.414
    C12max(6) = 1.414
    C12max(7) = 1.414
    C12max(8) = 1.414
    C12max(9) = 1.414
    C12max(10) = 1.414
    C12max(11) = 1.414
    C12max(12) = 1.414

    ' C13 is zero in rows 1 and 2, so the (10 − M)³ term of the subduction equation only acts from
    ' row 3 on; at row 12 with M = 6 it adds −0.0089 · 64 ≈ −0.570.
    C13max(1) = 0.0
    C13max(2) = 0.0
    C13max(3) = -0.0011
    C13max(4) = -0.0027
    C13max(5) = -0.0036
    C13max(6) = -0.0043
    C13max(7) = -0.0048
    C13max(8) = -0.0057
    C13max(9) = -0.0064
    C13max(10) = -0.0073
    C13max(11) = -0.0073
    C13max(12) = -0.0089

    C15max(1) = -2.552
    C15max(2) = -2.707
    C15max(3) = -2.655
    C15max(4) = -2.528
    C15max(5) = -2.454
    C15max(6) = -2.401
    C15max(7) = -2.36
    C15max(8) = -2.286
    C15max(9) = -2.234
    C15max(10) = -2.16
    C15max(11) = -2.16
    C15max(12) = -2.033

    C17max(1) = -2.48795
    C17max(2) = -2.54215
    C17max(3) = -2.60945
    C17max(4) = -2.70851
    C17max(5) = -2.47668
    C17max(6) = -2.36895
    C17max(7) = -2.4063
    C17max(8) = -2.26512
    C17max(9) = -2.27668
    C17max(10) = -2.28347
    C17max(11) = -2.28347
    C17max(12) = -2.0305

    C18max(1) = 1.7818
    C18max(2) = 1.7818
    C18max(3) = 1.7818
    C18max(4) = 1.7818
    C18max(5) = 1.7818
    C18max(6) = 1.7818
    C18max(7) = 1.7818
    C18max(8) = 1.7818
    C18max(9) = 1.7818
    C18max(10) = 1.7818
    C18max(11) = 1.7818
    C18max(12) = 1.7818


    C19max(1) = 0.554
    C19max(2) = 0.554
    C19max(3) = 0.554
    C19max(4) = 0.554
    C19max(5) = 0.554
    C19max(6) = 0.554
    C19max(7) = 0.554
    C19max(8) = 0.554
    C19max(9) = 0.554
    C19max(10) = 0.554
    C19max(11) = 0.554
    C19max(12) = 0.554


    C20max(1) = 0.01622
    C20max(2) = 0.0185
    C20max(3) = 0.0174
    C20max(4) = 0.01542
    C20max(5) = 0.01278
    C20max(6) = 0.01426
    C20max(7) = 0.01287
    C20max(8) = 0.0108
    C20max(9) = 0.00946
    C20max(10) = 0.00788
    C20max(11) = 0.00788
    C20max(12) = -0.00265


    C24max(1) = -0.41369
    C24max(2) = -0.48652
    C24max(3) = -0.61973
    C24max(4) = -0.67672
    C24max(5) = -0.59339
    C24max(6) = -0.30579
    C24max(7) = -0.24839
    C24max(8) = -0.01298
    C24max(9) = 0.06672
    C24max(10) = -0.02289
    C24max(11) = -0.02289
    C24max(12) = -0.20537

    C29max(1) = 0.44307
    C29max(2) = 0.31139
    C29max(3) = 0.34059
    C29max(4) = 0.37235
    C29max(5) = 0.56648
    C29max(6) = 0.69911
    C29max(7) = 0.63188
    C29max(8) = 0.51577
    C29max(9) = 0.34048
    C29max(10) = 0.12468
    C29max(11) = 0.12468
    C29max(12) = 0.14593


    C30max(1) = -0.23
    C30max(2) = -0.28
    C30max(3) = -0.28
    C30max(4) = -0.245
    C30max(5) = -0.195
    C30max(6) = -0.16
    C30max(7) = -0.121
    C30max(8) = -0.05
    C30max(9) = 0.0
    C30max(10) = 0.04
    C30max(11) = 0.04
    C30max(12) = 0.04

    C32max(1) = 0.2
    C32max(2) = 0.2
    C32max(3) = 0.2
    C32max(4) = 0.2
    C32max(5) = 0.2
    C32max(6) = 0.2
    C32max(7) = 0.2
    C32max(8) = 0.2
    C32max(9) = 0.2
    C32max(10) = 0.2
    C32max(11) = 0.2
    C32max(12) = 0.2

    C33max(1) = 0.26
    C33max(2) = 0.26
    C33max(3) = 0.26
    C33max(4) = 0.26
    C33max(5) = 0.198
    C33max(6) = 0.154
    C33max(7) = 0.119
    C33max(8) = 0.057
    C33max(9) = 0.013
    C33max(10) = -0.049
    C33max(11) = -0.049
    C33max(12) = -0.156

    C43max(1) = -0.29648
    C43max(2) = -0.48366
    C43max(3) = -0.43854
    C43max(4) = -0.29906
    C43max(5) = -0.05184
    C43max(6) = 0.20301
    C43max(7) = 0.37026
    C43max(8) = 0.73517
    C43max(9) = 0.87764
    C43max(10) = 0.75438
    C43max(11) = 0.75438
    C43max(12) = 0.61545


    C46max(1) = -0.03301
    C46max(2) = -0.03452
    C46max(3) = -0.03595
    C46max(4) = -0.03853
    C46max(5) = -0.03604
    C46max(6) = -0.03364
    C46max(7) = -0.0326
    C46max(8) = -0.02877
    C46max(9) = -0.02561
    C46max(10) = -0.02034
    C46max(11) = -0.02034
    C46max(12) = -0.01673

    SigmaM6max(1) = 0.5035
    SigmaM6max(2) = 0.5281
    SigmaM6max(3) = 0.5398
    SigmaM6max(4) = 0.5703
    SigmaM6max(5) = 0.5505
    SigmaM6max(6) = 0.5627
    SigmaM6max(7) = 0.568
    SigmaM6max(8) = 0.5562
    SigmaM6max(9) = 0.5629
    SigmaM6max(10) = 0.5394
    SigmaM6max(11) = 0.5394
    SigmaM6max(12) = 0.5701

    Sigslopemax(1) = -0.0635
    Sigslopemax(2) = -0.097
    Sigslopemax(3) = -0.0673
    Sigslopemax(4) = -0.0243
    Sigslopemax(5) = -0.0861
    Sigslopemax(6) = -0.1405
    Sigslopemax(7) = -0.1444
    Sigslopemax(8) = -0.0932
    Sigslopemax(9) = -0.0749
    Sigslopemax(10) = -0.0056
    Sigslopemax(11) = -0.0056
    Sigslopemax(12) = 0.0934

    Taumax(1) = 0.2598
    Taumax(2) = 0.3217
    Taumax(3) = 0.3088
    Taumax(4) = 0.2726
    Taumax(5) = 0.2112
    Taumax(6) = 0.2005
    Taumax(7) = 0.1476
    Taumax(8) = 0.1794
    Taumax(9) = 0.2053
    Taumax(10) = 0.2411
    Taumax(11) = 0.2411
    Taumax(12) = 0.2406

    SigtotM6max(1) = 0.5666
    SigtotM6max(2) = 0.6184
    SigtotM6max(3) = 0.6219
    SigtotM6max(4) = 0.6321
    SigtotM6max(5) = 0.5896
    SigtotM6max(6) = 0.5973
    SigtotM6max(7) = 0.5869
    SigtotM6max(8) = 0.5844
    SigtotM6max(9) = 0.5992
    SigtotM6max(10) = 0.5909
    SigtotM6max(11) = 0.5909
    SigtotM6max(12) = 0.6188

    ' Geometric-mean rows start here; rows 1 to 12 follow the same period order as the
    ' max-suffixed arrays.
    C1(1) = 0.07713
    C1(2) = 1.2205
    C1(3) = 1.53365
    C1(4) = 1.22565
    C1(5) = 0.21124
    C1(6) = -0.10541
    C1(7) = -0.1426
    C1(8) = -0.65968
    C1(9) = -0.51404
    C1(10) = -0.95399
    C1(11) = -1.24167
    C1(12) = -1.5657

    C3(1) = 0
    C3(2) = 0.03
    C3(3) = 0.028
    C3(4) = -0.0138
    C3(5) = -0.036
    C3(6) = -0.0518
    C3(7) = -0.0635
    C3(8) = -0.0862
    C3(9) = -0.102
    C3(10) = -0.12
    C3(11) = -0.12
    C3(12) = -0.1726


    C4(1) = -0.144
    C4(2) = -0.144
    C4(3) = -0.144
    C4(4) = -0.144
    C4(5) = -0.144
    C4(6) = -0.144
    C4(7) = -0.144
    C4(8) = -0.144
    C4(9) = -0.144
    C4(10) = -0.144
    C4(11) = -0.144
    C4(12) = -0.144


    C5(1) = -0.00898
    C5(2) = -0.00914
    C5(3) = -0.00903
    C5(4) = -0.00975
    C5(5) = -0.01032
    C5(6) = -0.00941
    C5(7) = -0.00878
    C5(8) = -0.00802
    C5(9) = -0.00647
    C5(10) = -0.00713
    C5(11) = -0.00713
    C5(12) = -0.00623

    C6(1) = 0.17
    C6(2) = 0.17
    C6(3) = 0.17
    C6(4) = 0.17
    C6(5) = 0.17
    C6(6) = 0.17
    C6(7) = 0.17
    C6(8) = 0.17
    C6(9) = 0.17
    C6(10) = 0.17
    C6(11) = 0.17
    C6(12) = 0.17

    C8(1) = -0.73728
    C8(2) = -0.93059
    C8(3) = -0.96506
    C8(4) = -0.75855
    C8(5) = -0.524
    C8(6) = -0.50802
    C8(7) = -0.52214
    C8(8) = -0.47264
    C8(9) = -0.58672
    C8(10) = -0.49268
    C8(11) = -0.49268
    C8(12) = -0.52257

    C10(1) = 5.6
    C10(2) = 5.58
    C10(3) = 5.5
    C10(4) = 5.1
    C10(5) = 4.8
    C10(6) = 4.52
    C10(7) = 4.3
    C10(8) = 3.9
    C10(9) = 3.7
    C10(10) = 3.55
    C10(11) = 3.55
    C10(12) = 3.5

    C11(1) = 8.08611
    C11(2) = 8.69303
    C11(3) = 9.304
    C11(4) = 10.41628
    C11(5) = 9.21783
    C11(6) = 8.0115
    C11(7) = 7.87495
    C11(8) = 7.26785
    C11(9) = 6.98741
    C11(10) = 6.77543
    C11(11) = 6.48775
    C11(12) = 5.05424

    C12(1) = 1.414
    C12(2) = 1.414
    C12(3) = 1.414
    C12(4) = 1.414
    C12(5) = 1.414
    C12(6) = 1.414
    C12(7) = 1.414
    C12(8) = 1.414
    C12(9) = 1.414
    C12(10) = 1.414
    C12(11) = 1.414
    C12(12) = 1.414

    C13(1) = 0.0
    C13(2) = 0.0
    C13(3) = -0.0011
    C13(4) = -0.0027
    C13(5) = -0.0036
    C13(6) = -0.0043
    C13(7) = -0.0048
    C13(8) = -0.0057
    C13(9) = -0.0064
    C13(10) = -0.0073
    C13(11) = -0.0073
    C13(12) = -0.0089

    C15(1) = -2.552
    C15(2) = -2.707
    C15(3) = -2.655
    C15(4) = -2.528
    C15(5) = -2.454
    C15(6) = -2.401
    C15(7) = -2.36
    C15(8) = -2.286
    C15(9) = -2.234
    C15(10) = -2.16
    C15(11) = -2.16
    C15(12) = -2.033


    C17(1) = -2.49894
    C17(2) = -2.55903
    C17(3) = -2.61372
    C17(4) = -2.70038
    C17(5) = -2.47356
    C17(6) = -2.30457
    C17(7) = -2.31991
    C17(8) = -2.2846
    C17(9) = -2.28256
    C17(10) = -2.27895
    C17(11) = -2.27895
    C17(12) = -2.0556

    C18(1) = 1.7818
    C18(2) = 1.7818
    C18(3) = 1.7818
    C18(4) = 1.7818
    C18(5) = 1.7818
    C18(6) = 1.7818
    C18(7) = 1.7818
    C18(8) = 1.7818
    C18(9) = 1.7818
    C18(10) = 1.7818
    C18(11) = 1.7818
    C18(12) = 1.7818


    C19(1) = 0.554
    C19(2) = 0.554
    C19(3) = 0.554
    C19(4) = 0.554
    C19(5) = 0.554
    C19(6) = 0.554
    C19(7) = 0.554
    C19(8) = 0.554
    C19(9) = 0.554
    C19(10) = 0.554
    C19(11) = 0.554
    C19(12) = 0.554

    C20(1) = 0.0159
    C20(2) = 0.01821
    C20(3) = 0.01737
    C20(4) = 0.01531
    C20(5) = 0.01304
    C20(6) = 0.01426
    C20(7) = 0.01277
    C20(8) = 0.01055
    C20(9) = 0.00927
    C20(10) = 0.00748
    C20(11) = 0.00748
    C20(12) = -0.00273

    C24(1) = -0.43223
    C24(2) = -0.52504
    C24(3) = -0.61452
    C24(4) = -0.65966
    C24(5) = -0.56604
    C24(6) = -0.33169
    C24(7) = -0.24374
    C24(8) = -0.01583
    C24(9) = 0.02009
    C24(10) = -0.07051
    C24(11) = -0.07051
    C24(12) = -0.23967

    C29(1) = 0.3873
    C29(2) = 0.27879
    C29(3) = 0.28619
    C29(4) = 0.34064
    C29(5) = 0.53213
    C29(6) = 0.63272
    C29(7) = 0.58809
    C29(8) = 0.50708
    C29(9) = 0.33002
    C29(10) = 0.07445
    C29(11) = 0.07445
    C29(12) = 0.09869

    C30(1) = -0.23
    C30(2) = -0.28
    C30(3) = -0.28
    C30(4) = -0.245
    C30(5) = -0.195
    C30(6) = -0.16
    C30(7) = -0.121
    C30(8) = -0.05
    C30(9) = 0.0
    C30(10) = 0.04
    C30(11) = 0.04
    C30(12) = 0.04

    C32(1) = 0.2
    C32(2) = 0.2
    C32(3) = 0.2
    C32(4) = 0.2
    C32(5) = 0.2
    C32(6) = 0.2
    C32(7) = 0.2
    C32(8) = 0.2
    C32(9) = 0.2
    C32(10) = 0.2
    C32(11) = 0.2
    C32(12) = 0.2

    C33(1) = 0.26
    C33(2) = 0.26
    C33(3) = 0.26
    C33(4) = 0.26
    C33(5) = 0.198
    C33(6) = 0.154
    C33(7) = 0.119
    C33(8) = 0.057
    C33(9) = 0.013
    C33(10) = -0.049
    C33(11) = -0.049
    C33(12) = -0.156

    C43(1) = -0.31036
    C43(2) = -0.49068
    C43(3) = -0.46604
    C43(4) = -0.31282
    C43(5) = -0.07565
    C43(6) = 0.17615
    C43(7) = 0.34775
    C43(8) = 0.7238
    C43(9) = 0.89239
    C43(10) = 0.77743
    C43(11) = 0.77743
    C43(12) = 0.60938

    C46(1) = -0.0325
    C46(2) = -0.03441
    C46(3) = -0.03594
    C46(4) = -0.03823
    C46(5) = -0.03535
    C46(6) = -0.03354
    C46(7) = -0.03211
    C46(8) = -0.02857
    C46(9) = -0.025
    C46(10) = -0.02008
    C46(11) = -0.02008
    C46(12) = -0.01587

    SigmaM6(1) = 0.5099
    SigmaM6(2) = 0.5297
    SigmaM6(3) = 0.5401
    SigmaM6(4) = 0.5599
    SigmaM6(5) = 0.5456
    SigmaM6(6) = 0.5556
    SigmaM6(7) = 0.5658
    SigmaM6(8) = 0.5611
    SigmaM6(9) = 0.5573
    SigmaM6(10) = 0.5419
    SigmaM6(11) = 0.5419
    SigmaM6(12) = 0.5809

    Sigslope(1) = -0.0259
    Sigslope(2) = -0.0703
    Sigslope(3) = -0.0292
    Sigslope(4) = 0.0172
    Sigslope(5) = -0.0566
    Sigslope(6) = -0.1064
    Sigslope(7) = -0.1123
    Sigslope(8) = -0.0836
    Sigslope(9) = -0.062
    Sigslope(10) = 0.0385
    Sigslope(11) = 0.0385
    Sigslope(12) = 0.1403

    Tau(1) = 0.2469
    Tau(2) = 0.3139
    Tau(3) = 0.3017
    Tau(4) = 0.2583
    Tau(5) = 0.1967
    Tau(6) = 0.1802
    Tau(7) = 0.144
    Tau(8) = 0.1871
    Tau(9) = 0.2073
    Tau(10) = 0.2405
    Tau(11) = 0.2405
    Tau(12) = 0.2053

    SigtotM6(1) = 0.5666
    SigtotM6(2) = 0.6157
    SigtotM6(3) = 0.6187
    SigtotM6(4) = 0.6166
    SigtotM6(5) = 0.58
    SigtotM6(6) = 0.584
    SigtotM6(7) = 0.5839
    SigtotM6(8) = 0.5915
    SigtotM6(9) = 0.5946
    SigtotM6(10) = 0.5929
    SigtotM6(11) = 0.5929
    SigtotM6(12) = 0.6161

  End Sub

#End Region

#End Region

  ''' <summary>
  ''' Free text for display; it does not affect the calculation.
  ''' </summary>
  Public ReadOnly Property BriefDescription As String Implements IAttenuationModel.BriefDescription
    Get
      Return "Model by McVerry et al. (2006) for crustal and subduction zone earthquakes"
    End Get
  End Property

  ''' <summary>
  ''' Matches the Rrup distance that getAccelerationIndexedPeriod asks the hypocenter for.
  ''' </summary>
  Public ReadOnly Property DistanceType As TipoDistancia Implements IAttenuationModel.DistanceType
    Get
      Return TipoDistancia.Rrup
    End Get
  End Property

  ''' <summary>
  ''' Equals the upper bound of the volcanic path-length parameter, 400.
  ''' </summary>
  Public ReadOnly Property MaximumValidDistance As Double Implements IAttenuationModel.MaximumValidDistance
    Get
      Return 400.0
    End Get
  End Property

  ''' <summary>
  ''' With a maximum of 8.0 and a minimum of 5.25, the M &lt; 5 case of the sigma Select is outside
  ''' the stated range, and magnitudes above 7 up to 8 use the clamped sigma.
  ''' </summary>
  Public ReadOnly Property MaximumValidMagnitude As Double Implements IAttenuationModel.MaximumValidMagnitude
    Get
      Return 8.0
    End Get
  End Property

  Public ReadOnly Property MinimumValidDistance As Double Implements IAttenuationModel.MinimumValidDistance
    Get
      Return 0.0
    End Get
  End Property

  Public ReadOnly Property MinimumValidMagnitude As Double Implements IAttenuationModel.MinimumValidMagnitude
    Get
      Return 5.25
    End Get
  End Property

  ''' <summary>
  ''' The median returned as Central comes from Exp of the log equations, so it is in this unit.
  ''' </summary>
  Public ReadOnly Property OriginalUnits As String Implements IAttenuationModel.OriginalUnits
    Get
      Return "g"
    End Get

  End Property

  ''' <summary>
  ''' A new Acceleration object is built on every read.
  ''' </summary>
  Public ReadOnly Property PhysicalDimension As Crisis2008.NewAttenuation.DimensionClasses.Dimensione Implements IAttenuationModel.PhysicalDimension
    Get
      Return New Crisis2008.NewAttenuation.DimensionClasses.Acceleration()
    End Get
  End Property

  ''' <summary>
  ''' Agrees with the TipoDistribucion.Lognormal given to the VariableAleatoria returned by
  ''' getAccelerationIndexedPeriod.
  ''' </summary>
  Public ReadOnly Property ResidualDistribution As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
    Get
      Return TipoDistribucion.Lognormal
    End Get
  End Property

  Public ReadOnly Property ShortName As String Implements IAttenuationModel.ShortName
    Get
      Return "McVerry2006"
    End Get
  End Property

  ''' <summary>
  ''' Returns Other because a single class covers both crustal and subduction mechanisms, chosen
  ''' through the Fault Mechanism parameter.
  ''' </summary>
  Public ReadOnly Property TectonicRegion As TectonicRegime Implements IAttenuationModel.TectonicRegion
    Get
      Return TectonicRegime.Other
    End Get

  End Property


  ' Código del proceso crustales y de subducción
#Region "Crustales PGA"

  Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As PointType, ByVal hypocenter As Hypocenter) As VariableAleatoria

    Dim M As Double = hypocenter.Magnitud
    ' The distance uses Rrup, the same type that DistanceType reports.
    Dim Rrup As Double = hypocenter.GetDistance(Site, TipoDistancia.Rrup)
    Dim FaultMechanism As String
    Dim SiteClassMcVerry As Integer
    Dim HorizontalComponent As String
    Dim WaveLengthVolcanic As Double
    Dim WaveFlgVolcanic As Integer
    ' Depth enters only the subduction equation, through C20 · depth.
    Dim depth As Double = hypocenter.GetProf(Site)
    Dim RockSoil, HardSoil As Double

    ' SS, RS, NS and RV are the mechanism flags set in the Select below; R0 is also assigned, but
    ' the returned median goes through R0Normalized.
    Dim SS, RS, NS, R0, RV As Double
    Dim R0Normalized As Double = 0
    Dim Sigma As Double = 0
    Dim TauValue As Double = 0
    Dim SigMagPga As Double = 0
    Dim Pga, LnPga, MedianPgaBase, MedianPgaSite, MedianPgaBaseHard, MedianPgaSiteHard, SigtotM6Pga As Double
    Dim VarPga As VariableAleatoria
    MedianPgaBase = 0.0
    Pga = 0.0
    MedianPgaSite = 0.0
    LnPga = 0.0
    MedianPgaBaseHard = 0.0
    SigtotM6Pga = 0.0
    MedianPgaSiteHard = 0.0
    R0 = 0.0

    ' ToString turns the stored enumeration key into text, which is why the Case labels below are
    ' strings.
    FaultMechanism = Parameter("Fault Mechanism").Value.ToString()

    ' The mapping as written: "1" sets SS to 1, "2" sets RS to −1, "3" sets SS to 0.5, "4" sets NS
    ' to 1, "5" sets RV to 1, and anything else sets all four to zero. SS and RS feed only the
    ' crustal equation, and NS and RV only the subduction one.
    Select Case FaultMechanism
      Case "1"
        SS = 1.0
        RS = 0.0
        NS = 0.0
        RV = 0.0

      Case "2"
        SS = 0.0
        RS = -1.0
        NS = 0.0
        RV = 0.0
      Case "3"
        SS = 0.5
        RS = 0.0
        NS = 0.0
        RV = 0.0
      Case "4"
        SS = 0.0
        RS = 0.0
        NS = 1.0
        RV = 0.0

      Case "5"
        SS = 0.0
        RS = 0.0
        NS = 0.0
        RV = 1.0

      Case Else
        RS = 0.0
        SS = 0.0
        NS = 0.0
        RV = 0.0
    End Select

    ' CInt converts the stored key; 1 turns on the RockSoil term and 2 the HardSoil term, and both
    ' flags multiply coefficients in the site step so at most one site term is active.
    SiteClassMcVerry = CInt(Parameter("Site Class").Value)

    Select Case SiteClassMcVerry
      Case 1
        RockSoil = 1
        HardSoil = 0

      Case 2
        RockSoil = 0
        HardSoil = 1

      Case Else   'Sitio roca
        RockSoil = 0
        HardSoil = 0

    End Select

    HorizontalComponent = Parameter("Horizontal Component").Value.ToString()
    ' This value multiplies C46 in both equations; in the subduction form it is further multiplied
    ' by (1 − RV), so mechanism "5" removes it entirely.
    WaveLengthVolcanic = CDbl(Parameter("Length of the path in the volcanic zone").Value)
    WaveFlgVolcanic = CInt(Parameter("New Zealand Volcanic Zone").Value)

    ' Or evaluates both comparisons; only mechanisms "4" and "5" take the subduction equation, and
    ' every other value, including the default, takes the crustal one.
    If FaultMechanism = "4" Or FaultMechanism = "5" Then  'Terremoto de subducción


      If (HorizontalComponent = "1") Then

        ' Log median on rock for period I. The distance term is C17 · Log(Rrup + C18 · Exp(C19 ·
        ' M)), which stays finite at Rrup = 0: for M = 7, 1.7818 · Exp(3.878) ≈ 86.1, so the term
        ' is C17 · Log(86.1) ≈ C17 · 4.456.
        MedianPgaBaseHard = C11max(I) + (C12max(I) + (C15max(I) - C17max(I)) * C19max(I)) * (M - 6) + C13max(I) * (10 - M) ^ 3 + C17max(I) * Log(Rrup + C18max(I) * Exp(C19max(I) * M)) + C20max(I) * depth + C24max(I) * NS + C46max(I) * WaveLengthVolcanic * (1.0 - RV)
        MedianPgaBaseHard = Exp(MedianPgaBaseHard)
        ' The same equation with row 1, the period-0 row, gives the reference rock median that
        ' later divides the period-I result.
        MedianPgaBase = C11max(1) + (C12max(1) + (C15max(1) - C17max(1)) * C19max(1)) * (M - 6) + C13max(1) * (10 - M) ^ 3 + C17max(1) * Log(Rrup + C18max(1) * Exp(C19max(1) * M)) + C20max(1) * depth + C24max(1) * NS + C46max(1) * WaveLengthVolcanic * (1.0 - RV)
        MedianPgaBase = Exp(MedianPgaBase)

        ' The site adjustment is added in log space and then returned to g, so after the Exp
        ' this variable holds a linear value. The HardSoil term uses Log(rock
        ' value + 0.03), which stays finite as the rock value tends to zero: Log(0.03) ≈ −3.51.
        ' C30 is negative at short periods, so stronger rock shaking gets less amplification
        ' there.
        MedianPgaSiteHard = Log(MedianPgaBaseHard) + C29max(I) * RockSoil + (C30max(I) * Log(MedianPgaBaseHard + 0.03) + C43max(I)) * HardSoil
        MedianPgaSiteHard = Exp(MedianPgaSiteHard)

        ' The hard-soil term is evaluated at MedianPgaBaseHard, the period-I rock value, so for I
        ' = 1 this equals MedianPgaSiteHard exactly and the ratio at R0 reduces to 1.
        MedianPgaSite = Log(MedianPgaBase) + C29max(1) * RockSoil + (C30max(1) * Log(MedianPgaBaseHard + 0.03) + C43max(1)) * HardSoil
        MedianPgaSite = Exp(MedianPgaSite)

        'Valor Pga
        Pga = C11maxPGA + (C12maxPGA + (C15maxPGA - C17maxPGA) * C19maxPGA) * (M - 6.0) + C13maxPGA * (10.0 - M) ^ 3 + C17maxPGA * Log(Rrup + C18maxPGA * Exp(C19maxPGA * M)) + C20maxPGA * depth + C24maxPGA * NS + C46maxPGA * WaveLengthVolcanic * (1 - RV)
        ' The dedicated PGA equation has the same form as the lines above but uses the scalar
        ' coefficients.
        Pga = Exp(Pga)

        ' Despite the name, this variable holds the site-adjusted PGA in g after the Exp below,
        ' not its logarithm.
        LnPga = Log(Pga) + C29maxPGA * RockSoil + (C30maxPGA * Log(Pga + 0.03) + C43maxPGA) * HardSoil


        LnPga = Exp(LnPga)


        ' The period-I site median is multiplied by dedicated PGA ÷ period-0 row median. For I = 1
        ' the ratio of the first and third factors is 1, so the result is just the dedicated PGA
        ' value.
        R0 = ((MedianPgaSiteHard * LnPga) / MedianPgaSite)
        R0Normalized = R0
        '---------------------------------- Sigma-tau
        TauValue = Taumax(I)

        ' The slope applies only between M 5 and 7 and is clamped outside; the end cases equal the
        ' linear formula at M = 5 and M = 7, so sigma is continuous. For M = 8, row 1 gives 0.5035
        ' − 0.0635 = 0.4400.
        Select Case M
          Case Is < 5
            SigMagPga = SigmaM6max(I) - Sigslopemax(I)
          Case Is > 7
            SigMagPga = SigmaM6max(I) + Sigslopemax(I)
          Case Else
            SigMagPga = SigmaM6max(I) + Sigslopemax(I) * (M - 6)
        End Select

        ' Tau and the magnitude term combine in quadrature. For row 1 of the geometric-mean set at
        ' M = 6.5: 0.5099 − 0.0259 · 0.5 ≈ 0.4970, and √(0.2469² + 0.4970²) ≈ 0.555.
        Sigma = Sqrt(TauValue ^ 2 + SigMagPga ^ 2)


      Else

        ' obtenemos el bedrock espectral acceleration
        MedianPgaBaseHard = C11(I) + (C12(I) + (C15(I) - C17(I)) * C19(I)) * (M - 6) + C13(I) * (10 - M) ^ 3 + C17(I) * Log(Rrup + C18(I) * Exp(C19(I) * M)) + C20(I) * depth + C24(I) * NS + C46(I) * WaveLengthVolcanic * (1.0 - RV)
        ' The geometric-mean subduction path repeats the steps of the stronger-component path
        ' above with the plain arrays and the unsuffixed PGA scalars.
        MedianPgaBaseHard = Exp(MedianPgaBaseHard)
        MedianPgaBase = C11(1) + (C12(1) + (C15(1) - C17(1)) * C19(1)) * (M - 6) + C13(1) * (10 - M) ^ 3 + C17(1) * Log(Rrup + C18(1) * Exp(C19(1) * M)) + C20(1) * depth + C24(1) * NS + C46(1) * WaveLengthVolcanic * (1.0 - RV)
        MedianPgaBase = Exp(MedianPgaBase)

        MedianPgaSiteHard = Log(MedianPgaBaseHard) + C29(I) * RockSoil + (C30(I) * Log(MedianPgaBaseHard + 0.03) + C43(I)) * HardSoil
        MedianPgaSiteHard = Exp(MedianPgaSiteHard)

        MedianPgaSite = Log(MedianPgaBase) + C29(1) * RockSoil + (C30(1) * Log(MedianPgaBaseHard + 0.03) + C43(1)) * HardSoil
        MedianPgaSite = Exp(MedianPgaSite)

        'Valor Pga
        Pga = C11PGA + (C12PGA + (C15PGA - C17PGA) * C19PGA) * (M - 6.0) + C13PGA * (10.0 - M) ^ 3 + C17PGA * Log(Rrup + C18PGA * Exp(C19PGA * M)) + C20PGA * depth + C24PGA * NS + C46PGA * WaveLengthVolcanic * (1 - RV)
        Pga = Exp(Pga)

        LnPga = Log(Pga) + C29PGA * RockSoil + (C30PGA * Log(Pga + 0.03) + C43PGA) * HardSoil


        LnPga = Exp(LnPga)


        ' Same ratio scaling as the stronger-component branch; with Site Class 0 every site term
        ' is zero and the ratio uses plain rock medians.
        R0 = ((MedianPgaSiteHard * LnPga) / MedianPgaSite)

        R0Normalized = R0

        'Calculamos el sigma-tau
        TauValue = Tau(I)

        ' The clamping at M 5 and 7 matches the stronger-component branch, with Sigslope(I) as the
        ' slope.
        Select Case M
          Case Is < 5
            SigMagPga = SigmaM6(I) - Sigslope(I)
          Case Is > 7
            SigMagPga = SigmaM6(I) + Sigslope(I)
          Case Else
            SigMagPga = SigmaM6(I) + Sigslope(I) * (M - 6)
        End Select

        Sigma = Sqrt(TauValue ^ 2 + SigMagPga ^ 2)

      End If


    Else

      If (HorizontalComponent = "1") Then

        ' Crustal log median on rock for period I. The distance enters as Log(√(Rrup² + C10²)), so
        ' at Rrup = 0 it is Log(C10), which is Log(5.6) ≈ 1.723 for row 1. RS and SS add C32 · RS
        ' and C33 · SS.
        MedianPgaBaseHard = C1max(I) + C4max(I) * (M - 6) + C3max(I) * (8.5 - M) ^ 2 + C5max(I) * Rrup + (C8max(I) + C6max(I) * (M - 6)) * Log(Sqrt(Rrup ^ 2 + C10max(I) ^ 2)) + C46max(I) * WaveLengthVolcanic + C32max(I) * RS + C33max(I) * SS
        MedianPgaBaseHard = Exp(MedianPgaBaseHard)
        ' Row 1 of the crustal equation gives the period-0 rock reference used in the denominator
        ' of R0.
        MedianPgaBase = C1max(1) + C4max(1) * (M - 6) + C3max(1) * (8.5 - M) ^ 2 + C5max(1) * Rrup + (C8max(1) + C6max(1) * (M - 6)) * Log(Sqrt(Rrup ^ 2 + C10max(1) ^ 2)) + C46max(1) * WaveLengthVolcanic + C32max(1) * RS + C33max(1) * SS
        MedianPgaBase = Exp(MedianPgaBase)

        ' The site step is the same in both equations; only the coefficients going in come from
        ' the crustal rows.
        MedianPgaSiteHard = Log(MedianPgaBaseHard) + C29max(I) * RockSoil + (C30max(I) * Log(MedianPgaBaseHard + 0.03) + C43max(I)) * HardSoil
        MedianPgaSiteHard = Exp(MedianPgaSiteHard)

        MedianPgaSite = Log(MedianPgaBase) + C29max(1) * RockSoil + (C30max(1) * Log(MedianPgaBaseHard + 0.03) + C43max(1)) * HardSoil
        MedianPgaSite = Exp(MedianPgaSite)

        'Valor Pga
        Pga = C1maxPGA + C4maxPGA * (M - 6) + C3maxPGA * (8.5 - M) ^ 2 + C5maxPGA * Rrup + (C8maxPGA + C6maxPGA * (M - 6)) * Log(Sqrt(Rrup ^ 2 + C10maxPGA ^ 2)) + C46maxPGA * WaveLengthVolcanic + C32maxPGA * RS + C33maxPGA * SS
        ' Worked case for the geometric-mean set: M = 6, Rrup = 10, mechanism "1" (SS = 1), no
        ' volcanic path. This gives 0.14274 − 0.0989 − 0.68744 · Log(√131.36) + 0.26 ≈ −1.373, so
        ' Exp ≈ 0.253 g.
        Pga = Exp(Pga)

        LnPga = Log(Pga) + C29maxPGA * RockSoil + (C30maxPGA * Log(Pga + 0.03) + C43maxPGA) * HardSoil
        LnPga = Exp(LnPga)

        ' At I = 1 the period terms cancel as in the subduction branch, so R0 is the site-adjusted
        ' dedicated PGA.
        R0 = ((MedianPgaSiteHard * LnPga) / MedianPgaSite)
        R0Normalized = R0
        '---------------------------------- Sigma-tau
        TauValue = Taumax(I)

        ' The same clamp at M 5 and 7, here with the stronger-component sigma columns.
        Select Case M
          Case Is < 5
            SigMagPga = SigmaM6max(I) - Sigslopemax(I)
          Case Is > 7
            SigMagPga = SigmaM6max(I) + Sigslopemax(I)
          Case Else
            SigMagPga = SigmaM6max(I) + Sigslopemax(I) * (M - 6)
        End Select

        Sigma = Sqrt(TauValue ^ 2 + SigMagPga ^ 2)

      Else

        MedianPgaBaseHard = C1(I) + C4(I) * (M - 6) + C3(I) * (8.5 - M) ^ 2 + C5(I) * Rrup + (C8(I) + C6(I) * (M - 6)) * Log(Sqrt(Rrup ^ 2 + C10(I) ^ 2)) + C46(I) * WaveLengthVolcanic + C32(I) * RS + C33(I) * SS
        MedianPgaBaseHard = Exp(MedianPgaBaseHard)
        ' In the geometric-mean crustal path, row 1 of the plain arrays again gives the reference
        ' median that divides the period-I value.
        MedianPgaBase = C1(1) + C4(1) * (M - 6) + C3(1) * (8.5 - M) ^ 2 + C5(1) * Rrup + (C8(1) + C6(1) * (M - 6)) * Log(Sqrt(Rrup ^ 2 + C10(1) ^ 2)) + C46(1) * WaveLengthVolcanic + C32(1) * RS + C33(1) * SS
        MedianPgaBase = Exp(MedianPgaBase)

        MedianPgaSiteHard = Log(MedianPgaBaseHard) + C29(I) * RockSoil + (C30(I) * Log(MedianPgaBaseHard + 0.03) + C43(I)) * HardSoil
        MedianPgaSiteHard = Exp(MedianPgaSiteHard)

        MedianPgaSite = Log(MedianPgaBase) + C29(1) * RockSoil + (C30(1) * Log(MedianPgaBaseHard + 0.03) + C43(1)) * HardSoil
        MedianPgaSite = Exp(MedianPgaSite)

        'Valor Pga
        Pga = C1PGA + C4PGA * (M - 6) + C3PGA * (8.5 - M) ^ 2 + C5PGA * Rrup + (C8PGA + C6PGA * (M - 6)) * Log(Sqrt(Rrup ^ 2 + C10PGA ^ 2)) + C46PGA * WaveLengthVolcanic + C32PGA * RS + C33PGA * SS
        ' The crustal PGA scalars give their own median; the worked numbers at the
        ' stronger-component branch use these geometric-mean scalars.
        Pga = Exp(Pga)

        ' For Site Class key 2 and Pga ≈ 0.253 g, the added term is −0.23 · Log(0.283) − 0.33716 ≈
        ' −0.047, so the site value comes out about 4.6% lower.
        LnPga = Log(Pga) + C29PGA * RockSoil + (C30PGA * Log(Pga + 0.03) + C43PGA) * HardSoil
        LnPga = Exp(LnPga)

        ' The period-I site median is scaled by the PGA ratio exactly as in the other three
        ' branches.
        R0 = ((MedianPgaSiteHard * LnPga) / MedianPgaSite)
        R0Normalized = R0

        'Calculamos el sigma-tau
        TauValue = Tau(I)

        ' Sigma again comes from period I's columns, not from the scalar PGA set, so the
        ' dispersion follows the requested period.
        Select Case M
          Case Is < 5
            SigMagPga = SigmaM6(I) - Sigslope(I)
          Case Is > 7
            SigMagPga = SigmaM6(I) + Sigslope(I)
          Case Else
            SigMagPga = SigmaM6(I) + Sigslope(I) * (M - 6)
        End Select

        Sigma = Sqrt(TauValue ^ 2 + SigMagPga ^ 2)

      End If


    End If


    ' Each branch assigns R0Normalized and Sigma, so these two values come from whichever of the
    ' four paths ran.
    VarPga = New VariableAleatoria(TipoDistribucion.Lognormal)
    VarPga.Central = R0Normalized
    ' Sigma is the combined value built from Tau and the clamped magnitude term, in natural-log
    ' units, matching the lognormal distribution type.
    VarPga.Dispersion = Sigma

    Return VarPga

  End Function

#End Region

End Class
