Imports Crisis.Geometry
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.Seismicity
Imports Xunit

Public Class GMPETests

    ''' <summary>Point source at depth Prof under the origin, site at X km on the surface.</summary>
    Private Shared Function Mediana(ByVal modelo As IAttenuationModel, ByVal M As Double, ByVal Prof As Double, ByVal X As Double, ByVal T As Double) As WELTEZO.RandomFunctions.VariableAleatoria
        Dim foco As New Hypocenter
        foco.FillHypoGeometry(New Triangulo, New PointType(0, 0, Prof), 1, TipoRuptura.Point, 0)
        foco.SetMagnitude(M)
        Dim sitio As New PointType(X, 0, 0)
        Return modelo.getAcceleration(T, sitio, sitio, foco)
    End Function

    <Fact>
    Public Sub SabettaPuglieseFaultDistanceOnShallowAlluvium()
        ' T = 0.1 s is row 4: log10 SA = a + b*M - log10(sqrt(Rjb^2 + h^2)) + e1, Rjb = 20 km.
        Dim modelo As New Crisis2008.ExtraGMPE.SabettaPugliese96FaultDist
        Assert.Empty(modelo.SetParameters(New Hashtable From {{"Soil type", 1}}))
        Dim sa = Mediana(modelo, 6, 10, 20, 0.1)
        Assert.Equal(10 ^ (2.08817986835811 + 0.245 * 6 - Math.Log10(Math.Sqrt(20 ^ 2 + 7.3 ^ 2)) + 0.13), sa.Central, 9)
        Assert.Equal(0.437491167668869, sa.Dispersion, 12)
    End Sub

    <Fact>
    Public Sub Garcia05LVWithLagunaVerdeCorrection()
        ' T = 1 s is row 11; Rrup = 100 km (depth 60, offset 80), Hs = 0.0075*10^(0.507*M).
        Dim Rhypo As Double = Math.Sqrt(100 ^ 2 + (0.0075 * 10 ^ (0.507 * 7)) ^ 2)
        Dim sa = Mediana(New WELTEZO.ClasesAtenuacion.Garcia05LV, 7, 60, 80, 1.0)
        Assert.Equal(10 ^ (-1.7 + 0.75 * 7 - 0.0017 * Rhypo - Math.Log10(Rhypo) + 0.003 * 60 - 0.006218414 * 100), sa.Central, 9)
    End Sub

    <Fact>
    Public Sub Reyes1999AtCityDistance()
        ' T = 1 s is row 11: ln SA = A1 + A2*(M-6) + A3*(M-6)^2 + A4*ln R + A5*R, R the focal distance.
        Dim R As Double = Math.Sqrt(200 ^ 2 + 20 ^ 2)
        Dim sa = Mediana(New WELTEZO.AtenuacionDF.Reyes1999, 7, 20, 200, 1.0)
        Assert.Equal(Math.Exp(6.5638 + 1.3387 - 0.054287 - 0.5 * Math.Log(R) - 0.0066525 * R), sa.Central, 9)
    End Sub

    <Fact>
    Public Sub CityModelsCarryTheirSiteEffectOverTheRockModel()
        ' At T = 1 s the Mexico City versions are their rock models times the site curve.
        Assert.Equal(3.40291666666667, Mediana(New WELTEZO.AtenuacionDF.YoungsDF, 7, 20, 100, 1.0).Central / Mediana(New Crisis2008.NewAttenuation.AttenuationClasses.Youngs97, 7, 20, 100, 1.0).Central, 9)
        Assert.Equal(3.40291666666667, Mediana(New WELTEZO.AtenuacionDF.ArroyoDF, 7, 20, 100, 1.0).Central / Mediana(New Crisis2008.ExtraGMPE.Arroyoetal10, 7, 20, 100, 1.0).Central, 9)
        Assert.Equal(3.5, Mediana(New WELTEZO.AtenuacionDF.DGarcia05ModificadaDF, 7, 60, 100, 1.0).Central / Mediana(New WELTEZO.ClasesAtenuacion.DGarcia05Modificada, 7, 60, 100, 1.0).Central, 9)
    End Sub

    <Fact>
    Public Sub SEA99TruncatedAtAGivenIntensity()
        ' A positive sigma truncation caps the lognormal at that value over the units coefficient
        ' (1): P(X > x) = 1 - F(x)/F(cap) below the cap, 0 from it on.
        Dim modelo As New Crisis2008.NewAttenuation.AttenuationClasses.SEA99
        Dim libre = Mediana(modelo, 6, 10, 20, 0.1)
        Assert.Empty(modelo.SetParameters(New Hashtable From {{"Sigma truncation", 2 * libre.Central}}))
        Dim sa = Mediana(modelo, 6, 10, 20, 0.1)
        Assert.Equal(0.0, sa.ProbEx(2 * libre.Central), 12)
        Assert.Equal(1 - 0.5 / libre.ProbNoEx(2 * libre.Central), sa.ProbEx(libre.Central), 6)
    End Sub

    <Fact>
    Public Sub SEA99TruncatedAtSigmasAboveTheMedian()
        ' A negative sigma truncation n caps the lognormal at median * e^(|n| sigma).
        Dim modelo As New Crisis2008.NewAttenuation.AttenuationClasses.SEA99
        Dim libre = Mediana(modelo, 6, 10, 20, 0.1)
        Assert.Empty(modelo.SetParameters(New Hashtable From {{"Sigma truncation", -3}}))
        Assert.Equal(libre.Central * Math.Exp(3 * libre.Dispersion), Mediana(modelo, 6, 10, 20, 0.1).Xmax, 9)
    End Sub

    <Fact>
    Public Sub AtkinsonBooreUnderAndOverTheSource()
        ' AB03 in-slab, M 7 at 60 km right under the site: R = sqrt(depth^2 + delta^2).
        Dim ab03 As New Crisis2008.ExtraGMPE.AtkinsonBoore03
        Assert.Empty(ab03.SetParameters(New Hashtable From {{"Fault type", 1}}))
        Dim rr As Double = Math.Sqrt(60 ^ 2 + (0.00724 * 10 ^ (0.507 * 7)) ^ 2)
        Assert.Equal(10 ^ (-0.04713 + 0.6909 * 7 + 0.0113 * 60 - 0.00202 * rr - 10 ^ (0.301 - 0.07) * Math.Log10(rr)), Mediana(ab03, 7, 60, 0, 0).Central, 6)
        ' AB06 hard rock: beyond 140 km the sixth period decays with c6 = -2.97; at Rjb 0 the logs take 1 km.
        Dim ab06 As New Crisis2008.ExtraGMPE.AtkinsonBoore06
        Assert.Equal(10 ^ (0.911 + 0.98 * 6 - 0.0621 * 36 + (-2.36 + 0.126 * 6) * Math.Log10(70) + (-2.97 + 0.191 * 6) * Math.Log10(200 / 140) - 0.000579 * 200), Mediana(ab06, 6, 10, 200, 0.063).Central, 9)
        Assert.Equal(Mediana(ab06, 6, 10, 1, 0.063).Central * 10 ^ 0.000579, Mediana(ab06, 6, 10, 0, 0.063).Central, 6)
    End Sub

    <Fact>
    Public Sub AtkinsonBoore2008SiteClassesAndSoilTermAcrossTheRockPgaBand()
        ' Class A (hard rock) is the Vs30 of 1880 m/s, not the 150 m/s of class E.
        Dim ab08 As New Crisis2008.ExtraGMPE.AtkinsonBoore2008
        Assert.Empty(ab08.SetParameters(New Hashtable From {{"NEHRP Site class", 5}, {"Vs30", 1880}}))
        Dim vs1880 As Double = Mediana(ab08, 7, 0, 30, 0).Central
        Assert.Empty(ab08.SetParameters(New Hashtable From {{"NEHRP Site class", 0}}))
        Assert.Equal(vs1880, Mediana(ab08, 7, 0, 30, 0).Central, 9)
        ' On soft soil the median falls smoothly with distance while the rock PGA crosses 0.03-0.09 g.
        Assert.Empty(ab08.SetParameters(New Hashtable From {{"NEHRP Site class", 5}, {"Vs30", 180}}))
        Dim previa As Double = Mediana(ab08, 7, 0, 1, 0).Central
        For x As Double = 1.05 To 300 Step 0.05
            Dim sa As Double = Mediana(ab08, 7, 0, x, 0).Central
            Assert.InRange(sa / previa, 0.97, 1.0)
            previa = sa
        Next
    End Sub

    <Fact>
    Public Sub ZhaoInterfaceTermAtLongPeriods()
        ' At T = 1 s an interface event has S_I = -0.239 in ln units against a crustal (other) one.
        For Each zhao As IAttenuationModel In {New Crisis2008.ExtraGMPE.ZhaoEtAl2006, New WELTEZO.ClasesAtenuacion.ZhaoEtAl2006LV}
            Dim otra = Mediana(zhao, 7, 20, 50, 1.0).Central
            Assert.Empty(zhao.SetParameters(New Hashtable From {{"Source mechanism", 4}}))
            Assert.Equal(Math.Exp(-0.239), otra / Mediana(zhao, 7, 20, 50, 1.0).Central, 9)
        Next
    End Sub

    <Fact>
    Public Sub Kanno08DispersionInNaturalLog()
        ' The table's sigma 0.37 is in log10 units.
        Assert.Equal(0.37 * Math.Log(10), Mediana(New Crisis2008.ExtraGMPE.Kanno08, 7, 10, 50, 0).Dispersion, 9)
    End Sub
End Class
