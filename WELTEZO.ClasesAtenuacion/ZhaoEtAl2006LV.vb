' Computes a lognormal acceleration at one site for one of 21 spectral periods, from magnitude,
' focal distance and focal depth, and then scales the median by a correction curve keyed by
' period. A shared constructor fills the per-period coefficient tables once. Their slots 1 to 21
' line up with the period list that the instance constructor builds. The instance constructor also
' registers three user parameters: Eta, soil type and source mechanism.
' getAccelerationIndexedPeriod reads those parameters back by the same name strings, so the names
' must stay identical in both places. Each call sums the magnitude, distance, depth, source and
' soil terms in log space and exponentiates the sum. It then multiplies by exp(curve value × focal
' distance) unless the depth-to-distance ratio is at or below Eta.
Imports System.Drawing
Imports WELTEZO.RandomFunctions
Imports WELTEZO.MiniGraph
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.Seismicity
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis.Geometry

''' <summary>
''' The validity limits, units and distance type reported at the end are fixed constants. The
''' distance type must agree with the TipoDistancia.Focal measurement used in the calculation.
''' </summary>
Public Class ZhaoEtAl2006LV
    Inherits BaseAttenuation
    Implements IAttenuationModel

    Private Shared a(21) As Double
    Private Shared b(21) As Double
    Private Shared c(21) As Double
    Private Shared d(21) As Double
    Private Shared e(21) As Double
    Private Shared Sr(21) As Double
    Private Shared Si(21) As Double
    Private Shared SS(21) As Double
    Private Shared SSL(21) As Double
    Private Shared Ch(21) As Double
    Private Shared C1(21) As Double
    Private Shared C2(21) As Double
    Private Shared C3(21) As Double
    Private Shared C4(21) As Double
    Private Shared SigmaT(21) As Double
    ''' <summary>
    ''' This field is created by its initializer before the shared constructor body loads its 16
    ''' (period, value) points. It is queried by the actual period in seconds, not by index, because
    ''' its period grid differs from the 21-period list.
    ''' </summary>
    Private Shared LVCorrection As New MiniGraph.Curva(2, Color.Red)
    ''' <summary>
    ''' Slot 0 is unused. Slots 1 and 2 hold the soil and mechanism parameter names, which serve
    ''' both as registration keys here and as lookup keys in getAccelerationIndexedPeriod.
    ''' </summary>
    Private mvarNombreParametro(2) As String

    Public Sub New()
        MyBase.New()
        Dim mvarListaTipoSueloValor As Hashtable
        Dim mvarParametroTipoSuelo As ParEnumerated
        Dim mvarParametroTipoFuente As ParEnumerated
        ' Eta is read back as a Double and used as the depth-to-distance threshold for the
        ' correction. A value of zero or below makes the correction apply at every site.
        mvarParameters.Add("Eta", New ParPrimitive("Eta", TipoParametro.TDouble, 0, 0, 1))
        mvarNombreParametro(1) = "Soil type"
        mvarNombreParametro(2) = "Source mechanism"
        mvarListaTipoSueloValor = New Hashtable
        mvarListaTipoSueloValor.Clear()
        mvarListaTipoSueloValor.Add(1, "Vs30 > 1100 m/s")
        mvarListaTipoSueloValor.Add(2, "Vs30 > 600 m/s")
        mvarListaTipoSueloValor.Add(3, "300 < Vs30 <= 600 m/s")
        mvarListaTipoSueloValor.Add(4, "200 < Vs30 <= 300 m/s")
        mvarListaTipoSueloValor.Add(5, "Vs30<=200 m/s")
        ' Soil values 1 to 5 select Ch, C1, C2, C3 and C4 respectively in the soil-effect step.
        mvarParametroTipoSuelo = New ParEnumerated(mvarNombreParametro(1), mvarListaTipoSueloValor, 1, "")
        'Asigna la lista de tipos de mecanismos de falla
        mvarListaTipoSueloValor.Clear()
        ' Values 1, 2 and 3 map to Si, to SS together with SSL, and to Sr in the source step.
        mvarListaTipoSueloValor.Add(1, "Interface")
        mvarListaTipoSueloValor.Add(2, "Intraslab")
        mvarListaTipoSueloValor.Add(3, "Crustal reverse")
        mvarListaTipoSueloValor.Add(4, "Crustal (other)")
        mvarParametroTipoFuente = New ParEnumerated(mvarNombreParametro(2), mvarListaTipoSueloValor, 1, "")
        ' Both enumerated parameters are added under their Name, which came from
        ' mvarNombreParametro, so the Parameter lookups by those strings find them.
        mvarParameters.Add(mvarParametroTipoSuelo.Name, mvarParametroTipoSuelo)
        mvarParameters.Add(mvarParametroTipoFuente.Name, mvarParametroTipoFuente)
        mvarPeriodo = New Double(21) {}
        mvarPeriodo(1) = 0                 ' /* PGA */      
        mvarPeriodo(2) = 0.05
        mvarPeriodo(3) = 0.1
        mvarPeriodo(4) = 0.15
        mvarPeriodo(5) = 0.2
        mvarPeriodo(6) = 0.25
        mvarPeriodo(7) = 0.3
        mvarPeriodo(8) = 0.4
        mvarPeriodo(9) = 0.5
        mvarPeriodo(10) = 0.6
        mvarPeriodo(11) = 0.7
        mvarPeriodo(12) = 0.8
        mvarPeriodo(13) = 0.9
        mvarPeriodo(14) = 1.0R
        mvarPeriodo(15) = 1.25
        mvarPeriodo(16) = 1.5
        mvarPeriodo(17) = 2.0R
        mvarPeriodo(18) = 2.5
        mvarPeriodo(19) = 3.0R
        mvarPeriodo(20) = 4.0R
        mvarPeriodo(21) = 5.0R


    End Sub


#Region "Shared constructor to initialize shared arrays"
    ''' <summary>
    ''' Runs once, before the class is first used, and fills every shared table. No instance code
    ''' writes to them afterwards, so all instances share the same coefficients.
    ''' </summary>
    Shared Sub New()
        Dim gml(16) As Double
        Dim period(16) As Double

        ' These correction values pair by index with the period array below. Both use slots 1 to
        ' 16, matching the count of 16 passed to SetValues.
        gml(1) = -0.007183405
        gml(2) = -0.007424549
        gml(3) = -0.007628148
        gml(4) = -0.007718496
        gml(5) = -0.007605034
        gml(6) = -0.006510148
        gml(7) = -0.0061687
        gml(8) = -0.00603903
        gml(9) = -0.006114044
        gml(10) = -0.006026285
        gml(11) = -0.006218414
        gml(12) = -0.006240585
        gml(13) = -0.00642834
        gml(14) = -0.006573726
        gml(15) = -0.006467926
        gml(16) = -0.006513132

        period(1) = 0
        period(2) = 0.04
        period(3) = 0.05
        period(4) = 0.075
        period(5) = 0.1
        period(6) = 0.2
        period(7) = 0.3
        period(8) = 0.4
        period(9) = 0.5
        period(10) = 0.752
        period(11) = 1
        period(12) = 1.493
        period(13) = 2
        period(14) = 3
        period(15) = 4
        period(16) = 5

        LVCorrection.SetValues(period, gml, 16)


        ' a(I) multiplies the magnitude directly in the log-median sum.
        a(1) = 1.101
        a(2) = 1.076
        a(3) = 1.118
        a(4) = 1.134
        a(5) = 1.147
        a(6) = 1.149
        a(7) = 1.163
        a(8) = 1.2
        a(9) = 1.25
        a(10) = 1.293
        a(11) = 1.336
        a(12) = 1.386
        a(13) = 1.433
        a(14) = 1.479
        a(15) = 1.551
        a(16) = 1.621
        a(17) = 1.694
        a(18) = 1.748
        a(19) = 1.759
        a(20) = 1.826
        a(21) = 1.825

        ' Each block sets, for one period index: the distance slope b, the c and d coefficients
        ' inside the log-distance term, the depth slope e, and the source constants Sr, Si, SS
        ' with the log-distance slope SSL. Si is zero for indices 1 to 7.
        b(1) = -0.00564
        c(1) = 0.0055
        d(1) = 1.08
        e(1) = 0.01412
        Sr(1) = 0.251
        Si(1) = 0
        SS(1) = 2.607
        SSL(1) = -0.528

        b(2) = -0.00671
        c(2) = 0.0075
        d(2) = 1.06
        e(2) = 0.01463
        Sr(2) = 0.251
        Si(2) = 0
        SS(2) = 2.764
        SSL(2) = -0.551

        b(3) = -0.00787
        c(3) = 0.009
        d(3) = 1.083
        e(3) = 0.01423
        Sr(3) = 0.24
        Si(3) = 0
        SS(3) = 2.156
        SSL(3) = -0.42

        b(4) = -0.00722
        c(4) = 0.01
        d(4) = 1.053
        e(4) = 0.01509
        Sr(4) = 0.251
        Si(4) = 0
        SS(4) = 2.161
        SSL(4) = -0.431

        b(5) = -0.00659
        c(5) = 0.012
        d(5) = 1.014
        e(5) = 0.01462
        Sr(5) = 0.26
        Si(5) = 0
        SS(5) = 1.901
        SSL(5) = -0.372

        b(6) = -0.0059
        c(6) = 0.014
        d(6) = 0.966
        e(6) = 0.01459
        Sr(6) = 0.269
        Si(6) = 0
        SS(6) = 1.814
        SSL(6) = -0.36

        b(7) = -0.0052
        c(7) = 0.015
        d(7) = 0.934
        e(7) = 0.01458
        Sr(7) = 0.259
        Si(7) = 0
        SS(7) = 2.181
        SSL(7) = -0.45

        b(8) = -0.00422
        c(8) = 0.01
        d(8) = 0.959
        e(8) = 0.01257
        Sr(8) = 0.248
        Si(8) = -0.041
        SS(8) = 2.432
        SSL(8) = -0.506

        b(9) = -0.00338
        c(9) = 0.006
        d(9) = 1.008
        e(9) = 0.01114
        Sr(9) = 0.247
        Si(9) = -0.053
        SS(9) = 2.629
        SSL(9) = -0.554

        b(10) = -0.00282
        c(10) = 0.003
        d(10) = 1.088
        e(10) = 0.01019
        Sr(10) = 0.233
        Si(10) = -0.103
        SS(10) = 2.702
        SSL(10) = -0.575

        b(11) = -0.00258
        c(11) = 0.0025
        d(11) = 1.084
        e(11) = 0.00979
        Sr(11) = 0.22
        Si(11) = -0.146
        SS(11) = 2.654
        SSL(11) = -0.572

        b(12) = -0.00242
        c(12) = 0.0022
        d(12) = 1.088
        e(12) = 0.00944
        Sr(12) = 0.232
        Si(12) = -0.164
        SS(12) = 2.48
        SSL(12) = -0.54

        b(13) = -0.00232
        c(13) = 0.002
        d(13) = 1.109
        e(13) = 0.00972
        Sr(13) = 0.22
        Si(13) = -0.206
        SS(13) = 2.332
        SSL(13) = -0.522

        b(14) = -0.0022
        c(14) = 0.002
        d(14) = 1.115
        e(14) = 0.01005
        Sr(14) = 0.211
        Si(14) = -0.239
        SS(14) = 2.233
        SSL(14) = -0.509

        b(15) = -0.00207
        c(15) = 0.002
        d(15) = 1.083
        e(15) = 0.01003
        Sr(15) = 0.251
        Si(15) = -0.256
        SS(15) = 2.029
        SSL(15) = -0.469

        b(16) = -0.00224
        c(16) = 0.002
        d(16) = 1.091
        e(16) = 0.00928
        Sr(16) = 0.248
        Si(16) = -0.306
        SS(16) = 1.589
        SSL(16) = -0.379

        b(17) = -0.00201
        c(17) = 0.0025
        d(17) = 1.055
        e(17) = 0.00833
        Sr(17) = 0.263
        Si(17) = -0.321
        SS(17) = 0.966
        SSL(17) = -0.248

        b(18) = -0.00187
        c(18) = 0.0028
        d(18) = 1.052
        e(18) = 0.00776
        Sr(18) = 0.262
        Si(18) = -0.337
        SS(18) = 0.789
        SSL(18) = -0.221

        b(19) = -0.00147
        c(19) = 0.0032
        d(19) = 1.025
        e(19) = 0.00644
        Sr(19) = 0.307
        Si(19) = -0.331
        SS(19) = 1.037
        SSL(19) = -0.263

        b(20) = -0.00195
        c(20) = 0.004
        d(20) = 1.044
        e(20) = 0.0059
        Sr(20) = 0.353
        Si(20) = -0.39
        SS(20) = 0.561
        SSL(20) = -0.169

        b(21) = -0.00237
        c(21) = 0.005
        d(21) = 1.065
        e(21) = 0.0051
        Sr(21) = 0.248
        Si(21) = -0.498
        SS(21) = 0.225
        SSL(21) = -0.12

        ' These are the soil constants per period: Ch for soil value 1, then C1 to C4 for values 2
        ' to 5.
        Ch(1) = 0.293
        C1(1) = 1.111
        C2(1) = 1.344
        C3(1) = 1.355
        C4(1) = 1.42

        Ch(2) = 0.939
        C1(2) = 1.684
        C2(2) = 1.793
        C3(2) = 1.747
        C4(2) = 1.814

        Ch(3) = 1.499
        C1(3) = 2.061
        C2(3) = 2.135
        C3(3) = 2.031
        C4(3) = 2.082

        Ch(4) = 1.462
        C1(4) = 1.916
        C2(4) = 2.168
        C3(4) = 2.052
        C4(4) = 2.113

        Ch(5) = 1.28
        C1(5) = 1.669
        C2(5) = 2.085
        C3(5) = 2.001
        C4(5) = 2.03

        Ch(6) = 1.121
        C1(6) = 1.468
        C2(6) = 1.942
        C3(6) = 1.941
        C4(6) = 1.937

        Ch(7) = 0.852
        C1(7) = 1.172
        C2(7) = 1.683
        C3(7) = 1.808
        C4(7) = 1.77

        Ch(8) = 0.365
        C1(8) = 0.655
        C2(8) = 1.127
        C3(8) = 1.482
        C4(8) = 1.397

        Ch(9) = -0.207
        C1(9) = 0.071
        C2(9) = 0.515
        C3(9) = 0.934
        C4(9) = 0.955

        Ch(10) = -0.705
        C1(10) = -0.429
        C2(10) = -0.003
        C3(10) = 0.394
        C4(10) = 0.559

        Ch(11) = -1.144
        C1(11) = -0.866
        C2(11) = -0.449
        C3(11) = -0.111
        C4(11) = 0.188

        Ch(12) = -1.609
        C1(12) = -1.325
        C2(12) = -0.928
        C3(12) = -0.62
        C4(12) = -0.246

        Ch(13) = -2.023
        C1(13) = -1.732
        C2(13) = -1.349
        C3(13) = -1.066
        C4(13) = -0.643

        Ch(14) = -2.451
        C1(14) = -2.152
        C2(14) = -1.776
        C3(14) = -1.523
        C4(14) = -1.084

        Ch(15) = -3.243
        C1(15) = -2.923
        C2(15) = -2.542
        C3(15) = -2.327
        C4(15) = -1.936

        Ch(16) = -3.888
        C1(16) = -3.548
        C2(16) = -3.169
        C3(16) = -2.979
        C4(16) = -2.661

        Ch(17) = -4.783
        C1(17) = -4.41
        C2(17) = -4.039
        C3(17) = -3.871
        C4(17) = -3.64

        Ch(18) = -5.444
        C1(18) = -5.049
        C2(18) = -4.698
        C3(18) = -4.496
        C4(18) = -4.341

        Ch(19) = -5.839
        C1(19) = -5.431
        C2(19) = -5.089
        C3(19) = -4.893
        C4(19) = -4.758

        Ch(20) = -6.598
        C1(20) = -6.181
        C2(20) = -5.882
        C3(20) = -5.698
        C4(20) = -5.588

        Ch(21) = -6.752
        C1(21) = -6.347
        C2(21) = -6.051
        C3(21) = -5.873
        C4(21) = -5.798

        ' Each value is assigned unchanged as the Dispersion of the result for its period.
        SigmaT(1) = 0.723
        SigmaT(2) = 0.779
        SigmaT(3) = 0.849
        SigmaT(4) = 0.839
        SigmaT(5) = 0.811
        SigmaT(6) = 0.786
        SigmaT(7) = 0.77
        SigmaT(8) = 0.766
        SigmaT(9) = 0.76
        SigmaT(10) = 0.766
        SigmaT(11) = 0.769
        SigmaT(12) = 0.77
        SigmaT(13) = 0.771
        SigmaT(14) = 0.775
        SigmaT(15) = 0.773
        SigmaT(16) = 0.779
        SigmaT(17) = 0.787
        SigmaT(18) = 0.786
        SigmaT(19) = 0.776
        SigmaT(20) = 0.751
        SigmaT(21) = 0.745


    End Sub
#End Region

    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal SiteKn As PointType, ByVal hypocenter As Hypocenter) As RandomFunctions.VariableAleatoria

        Dim DistFocal As Double
        Dim prof As Double

        'retrieve focal distance

        DistFocal = hypocenter.GetDistance(SiteKn, TipoDistancia.Focal)
        ' The focal depth feeds both the depth term and the depth-to-distance ratio that decides
        ' whether the correction is applied.
        prof = hypocenter.GetProf(SiteKn)


        Dim idist As Double
        Dim Media As Double

        Dim YvalueCorrectionLV As Double
        Dim period As Double
        Dim Deltagl As Double
        Dim FC As Double
        Dim prof_min As Double
        Dim prof_alta As Double
        Dim FJ As Double
        Dim FS As Double

        'Magnitude and distance terms
        idist = a(I) * hypocenter.Magnitud
        ' The distance term is b·R − ln(R + c·exp(d·M)). Example for I = 1, M = 7, R = 100:
        ' exp(1.08·7) ≈ 1920, and times 0.0055 that is ≈ 10.6. The term is then −0.564 − ln(110.6)
        ' ≈ −5.27, while the magnitude term is 1.101·7 = 7.707.
        Media = b(I) * DistFocal - Math.Log(DistFocal + c(I) * Math.Exp(d(I) * hypocenter.Magnitud))

        'depth correction
        prof_min = 15
        ' Depth is capped at 125, so prof = 200 gives the same depth term as prof = 125, that is
        ' 110 units beyond the threshold.
        prof_alta = Math.Min(125, prof)

        'the depth term applies only to focal depths of at least 15 km
        If prof < prof_min Then
            Deltagl = 0
        Else
            Deltagl = 1
        End If

        ' Deltagl zeroes the term for shallow foci, where prof_alta − prof_min would otherwise be
        ' negative; for example, prof = 10 gives FC = 0. For I = 1 and prof = 60, FC = 0.01412·(60
        ' − 15) ≈ 0.635.
        FC = e(I) * (prof_alta - prof_min) * Deltagl

        'Source correction
        Dim Fs1 As Double
        Dim Fp1 As Double
        Dim Fr1 As Double
        Dim FJ1 As Double

        ' Zeroing all four source terms first means any mechanism value outside 1 to 3, not only
        ' 4, adds nothing to the sum.
        Fs1 = 0
        Fp1 = 0
        Fr1 = 0
        FJ1 = 0

        ' Mechanism 4 (crustal other) matches no case and leaves every source term at zero.
        ' Interface uses Si, which is zero up to 0.3 s, so there interface and crustal other give
        ' the same result.
        Select Case CInt(Parameter(Me.mvarNombreParametro(2)).Value)
            Case 1 ' Interface
                Fs1 = Si(I)
            Case 2 ' Intraslab
                Fp1 = SS(I)
                FJ1 = SSL(I)
            Case 3 ' Crustal Reverse
                Fr1 = Sr(I)

        End Select

        ' Only intraslab has a source term that varies with distance. Example for I = 1, R = 100:
        ' 2.607 − 0.528·ln(100) ≈ 2.607 − 2.432 ≈ 0.175.
        FJ = Fs1 + Fp1 + Fr1 + FJ1 * Math.Log(DistFocal)

        ' FS stays zero when the soil value falls outside 1 to 5.
        FS = 0

        'Effects of soils
        Select Case CInt(Parameter(Me.mvarNombreParametro(1)).Value)
            Case 1
                FS = Ch(I)
            Case 2
                FS = C1(I)
            Case 3
                FS = C2(I)
            Case 4
                FS = C3(I)
            Case 5
                FS = C4(I)
        End Select

        Dim gmloutput As VariableAleatoria
        gmloutput = New VariableAleatoria(TipoDistribucion.Lognormal)

        ' All terms are natural-log quantities, summed and then exponentiated. Example using the
        ' values above, with an interface source and soil value 1: 0.635 + 7.707 − 5.270 + 0 +
        ' 0.293 ≈ 3.366, so the median before correction is about 29 in the units reported by
        ' OriginalUnits.
        gmloutput.Central = Math.Exp(FC + idist + Media + FJ + FS)
        gmloutput.Dispersion = SigmaT(I)


        'Computes YvalueCorrectionLV
        period = Me.mvarPeriodo(I)
        ' GetY receives the period in seconds. Periods such as 0.15 or 0.25 are not among the
        ' curve's 16 points, so their value depends on how the curve resolves them.
        YvalueCorrectionLV = LVCorrection.GetY(period)

        'Real Correction (final effect)
        Dim eta As Double
        ' Eta is read on each call, alongside the soil and mechanism values.
        eta = CDbl(Me.Parameter("Eta").Value)

        'Apply the shallow effect
        'if the ratio of depth to distance is at most eta no correction is applied
        'otherwise (or if eta is not positive) the correction is applied completely
        Dim CorrectionFactorLV As Double


        ' The factor is an exponent in log space. Leaving it at zero multiplies the median by
        ' exp(0) = 1.
        CorrectionFactorLV = 0
        If eta > 0 Then
            Dim RelationH2D As Double = 0
            ' This guards against division by zero. At R = 0 the ratio stays 0, which is at most
            ' any positive eta, so no correction is applied.
            If DistFocal > 0 Then
                RelationH2D = prof / DistFocal
            End If
            If RelationH2D <= eta Then
                'no correction
            Else
                ' Example: prof = 60 and R = 100 give a ratio of 0.6. With eta = 0.5 this branch
                ' runs, and for a curve value of −0.007 the exponent is −0.7, which multiplies the
                ' median by about 0.497.
                CorrectionFactorLV = CorrectionFactorLV + YvalueCorrectionLV * DistFocal
            End If
        Else
            ' The formula is the same as in the branch above, but the ratio is never computed
            ' here.
            CorrectionFactorLV = CorrectionFactorLV + YvalueCorrectionLV * DistFocal
        End If

        ' Only the median is corrected. The dispersion set from SigmaT is left unchanged.
        gmloutput.Central = gmloutput.Central * Math.Exp(CorrectionFactorLV)

        Return gmloutput
    End Function

    ''' <summary>
    ''' Matches the TipoDistancia.Focal distance that getAccelerationIndexedPeriod measures.
    ''' </summary>
    Public ReadOnly Property DistanceType() As TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            Return TipoDistancia.Focal
        End Get
    End Property

    ''' <summary>
    ''' Together with MinimumValidDistance below, this gives a focal-distance range of 0.4 to 300.
    ''' Nothing inside getAccelerationIndexedPeriod checks these limits.
    ''' </summary>
    Public ReadOnly Property MaximumValidDistance() As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            Return 3.0E+02
        End Get
    End Property

    ''' <summary>
    ''' Paired with MinimumValidMagnitude for a range of 5 to 8.4. Like the distance limits, it is
    ''' not checked inside the calculation.
    ''' </summary>
    Public ReadOnly Property MaximumValidMagnitude() As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            Return 8.4
        End Get
    End Property

    Public ReadOnly Property MinimumValidDistance() As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            Return 4.0E-01
        End Get
    End Property

    Public ReadOnly Property MinimumValidMagnitude() As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            Return 5.0R
        End Get
    End Property

    ''' <summary>
    ''' This is the unit string reported for the Central value computed in
    ''' getAccelerationIndexedPeriod.
    ''' </summary>
    Public ReadOnly Property OriginalUnits() As String Implements IAttenuationModel.OriginalUnits
        Get
            Return "gal"
        End Get
    End Property

    Public ReadOnly Property PhysicalDimension() As Dimensione Implements IAttenuationModel.PhysicalDimension
        Get
            Return New Acceleration
        End Get
    End Property

    ''' <summary>
    ''' Agrees with the Lognormal VariableAleatoria that getAccelerationIndexedPeriod returns.
    ''' </summary>
    Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.Lognormal
        End Get
    End Property

    Public ReadOnly Property ShortName() As String Implements IAttenuationModel.ShortName
        Get
            Return "ZhaoEtAl2006-LV"
        End Get
    End Property

    Public ReadOnly Property TectonicRegion() As TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            ' Subduction is reported whatever the mechanism parameter holds, including the two
            ' crustal choices.
            Return TectonicRegime.Subduction
        End Get
    End Property

    Public ReadOnly Property BriefDescription() As String Implements IAttenuationModel.BriefDescription
        Get
            Return "Zhao et al 2006, with ground-motion correction derived for intermediate-depth earthquakes in Laguna Verde"
        End Get
    End Property

End Class
