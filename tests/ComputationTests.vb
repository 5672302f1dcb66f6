Imports System.IO
Imports Crisis.Geometry
Imports Crisis2008.GeneralClasses
Imports Crisis2008.Seismicity
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Xunit

''' <summary>Runs of the minimal model of jobs.md 9.1 and what is computed from their results.</summary>
Public Class ComputationTests
    Inherits CarpetaDePrueba

    ' examples/minimal.dat: one 1° x 1° area source at 50 km depth, truncated G-R (lambda0 1, beta 2, M 5 to 7.5),
    ' DGarcia05, PGA levels 1..1000 gal, a 3 x 3 grid from (-100.5, 17.5) with 0.5° steps.

    ' Level 19 of 20 (about 700 gal): an exceedance probability of a few per cent in 100 years
    ' at the source centre.
    Private Const Nivel As Integer = 19
    Private Shared ReadOnly Centro As New PointType(-100.5, 17.5, 0)

    Private Shared Function Corre(ByVal dat As String) As HazardModel
        Dim hm As New HazardModel
        Assert.Equal(0, UBound(hm.ReadDataFile(dat)))
        Assert.True(hm.ComputeHazardForGrid(False) >= 0)
        Return hm
    End Function

    ' Exceedance rate of level ia at node (ix, iy), read from the .b1 file in its own layout.
    Private Shared Function TasaB1(ByVal hm As HazardModel, ByVal ix As Integer, ByVal iy As Integer, ByVal ia As Integer) As Double
        Dim b() As Byte = File.ReadAllBytes(hm.DataFileWithoutExtension & ".b1")
        Dim pos As Integer = (((ix - 1) * hm.ComputationalGrid.Ny + iy - 1) * hm.NumTimeFrames * hm.NumIntensityPoints + ia - 1) * 4
        Return -Math.Log(1 - BitConverter.ToSingle(b, pos)) / hm(1)
    End Function

    <Fact>
    Public Sub RunRatesAgreeWithTheSourceIntegratedIndependently()
        Dim hm As HazardModel = Corre(Ejemplo("m.dat"))
        Assert.True(New FileInfo(hm.DataFileWithoutExtension & ".res").Length > 0)
        Assert.Equal(9L * 20 * 4, New FileInfo(hm.DataFileWithoutExtension & ".b1").Length)

        ' Rate = sum over a fine grid of foci and fine magnitude bins of the bin's G-R rate times
        ' the exceedance probability of the model's median and sigma for that focus.
        Dim reg As RegionSismo = hm.Reg(1)
        Dim siteKn As PointType = Centro.KiloNormaliza(reg.KNPoint)
        Dim a As Double = hm.Ospec(1).IntensityLevel(Nivel, hm.NumIntensityPoints)
        Dim plano As Triangulo = New PointType(0, 0, 1).GetUnitVectorsFromNormal
        Const N As Integer = 40, NM As Integer = 50
        Dim norma As Double = Math.Exp(-2 * 5.0) - Math.Exp(-2 * 7.5)
        Dim tasa As Double = 0
        For i As Integer = 0 To N - 1
            For j As Integer = 0 To N - 1
                Dim foco As PointType = New PointType(-101 + (i + 0.5) / N, 17 + (j + 0.5) / N, 50).KiloNormaliza(reg.KNPoint)
                For k As Integer = 0 To NM - 1
                    Dim m1 As Double = 5 + k * 2.5 / NM, m2 As Double = m1 + 2.5 / NM
                    Dim h As New Hypocenter
                    h.FillHypoGeometry(plano, foco, 1.0, TipoRuptura.Area, 1)
                    h.SetMagnitude((m1 + m2) / 2)
                    h.SetRuptureSize(reg.RuptureSize((m1 + m2) / 2))
                    Dim p As Double = hm.AttMod(1).getAcceleration(hm.Ospec(1).T, siteKn, Centro, h).ProbEx(a)
                    tasa += (Math.Exp(-2 * m1) - Math.Exp(-2 * m2)) / norma / (N * N) * p
                Next
            Next
        Next
        Dim tasaCentro As Double = TasaB1(hm, 1, 1, Nivel)
        Assert.InRange(tasaCentro / tasa, 0.97, 1.03)
        ' The far corner of the grid, 1° from the source centre, gets less.
        Assert.True(TasaB1(hm, 3, 3, Nivel) < 0.5 * tasaCentro)
    End Sub

    <Fact>
    Public Sub IntensityForFixedProbabilityInvertsTheProbabilityAndMatchesTheMap()
        Dim hm As HazardModel = Corre(Ejemplo("m.dat"))
        Dim nbin As Integer
        Dim a As Double = hm.GetIntensityForFixedProbability(Centro, 0.05, 1, 1, nbin)
        Assert.Equal(0, nbin)
        Assert.Equal(0.05, hm.GetProbabilityForFixedIntensity(Centro, a, 1, 1, nbin), 6)
        Dim mapa As WELTEZO.FileTypes.ModGRN = hm.ComputeHazardGrd(1, 1, 0.05, True)
        Assert.Equal(a, CDbl(mapa.GetZ(1, 1)), 6)
    End Sub

    <Fact>
    Public Sub DeaggregationCellsAddUpToTheSiteRate()
        Dim hm As HazardModel = Corre(Ejemplo("m.dat"))
        Dim avance As Double = 0
        AddHandler hm.DisRegionIsFinished, Sub(p As Double) avance = p
        Dim des As String = hm.DataFileWithoutExtension & ".des"
        Dim a As Double = hm.Ospec(1).IntensityLevel(Nivel, hm.NumIntensityPoints)
        Dim prob, ptot, pmin, pmax As Double
        Dim g As WELTEZO.MiniGraph.MiniGRAPH = Nothing
        Dim errores As ArrayList = hm.WriteDissagregatedHazardJPG(New PointType(Centro), prob, a, False, 1, 1, 5, 5, 7.5, 5, 0, 500, 10, ptot,
                                                                 300, 200, Crisis.Graph2.ColorStructure.DefaultStructure(255), 100, 200, True, pmin, pmax, g, "", des)
        Assert.Empty(errores)
        Assert.Equal(100.0, avance)
        ' The last five lines are the magnitude rows: magnitude, then one probability per distance class.
        Dim filas() As String = File.ReadAllLines(des).Where(Function(l) l.Trim <> "").Reverse.Take(5).ToArray
        Dim suma As Double = 0
        For Each fila As String In filas
            Dim v() As String = fila.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal(11, v.Length)
            For i As Integer = 1 To 10
                suma += -Math.Log(1 - Double.Parse(v(i), Globalization.CultureInfo.InvariantCulture)) / hm(1)
            Next
        Next
        Assert.Equal(1.0, suma / TasaB1(hm, 1, 1, Nivel), 2)
    End Sub

End Class
