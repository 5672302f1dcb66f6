Imports Crisis.Geometry
Imports Crisis2008.NewSourceGeometry
Imports Crisis2008.Seismicity
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.Exceptions
Imports WELTEZO.FileTypes
Imports Xunit

Public Class SourceGeometryTests
    Inherits CarpetaDePrueba

    ''' <summary>
    ''' Vertices go into a polygon passed under "Vertex"; the source must validate before it is
    ''' returned.
    ''' </summary>
    Private Shared Function Fuente(ByVal g As BaseGeometry, ByVal ParamArray v() As PointType) As IGeometry
        Dim p As New Poligono(0)
        For Each q As PointType In v
            p.AddVertex(q)
        Next
        g.LoadData(New Hashtable From {{"Vertex", p}}, "")
        Dim geo As IGeometry = CType(g, IGeometry)
        Assert.Empty(geo.Validate())
        Return geo
    End Function

    ''' <summary>The weights add up to 1 and their weighted centre is the source's centroid.</summary>
    Private Shared Sub CubrenLaFuente(ByVal focos As List(Of Hypocenter), ByVal centroide As PointType)
        ' Sums the weights and the weight-scaled hypocentre centres for comparison with the
        ' centroid.
        Dim peso As Double = 0, c As New PointType(0, 0, 0)
        For Each h As Hypocenter In focos
            peso += h.Peso
            c += h.CentroKn * h.Peso
        Next
        Assert.Equal(1.0, peso, 9)
        Assert.Equal(0.0, (c - centroide).Magnitud, 6)
    End Sub

    ''' <summary>A grid of 11 x 11 nodes 0.1° apart from (-99, 19), 15 km deep, clipped by the map file mapa.</summary>
    Private Shared Function Malla(ByVal mapa As String) As IGeometry
        Dim g As IGeometry = New GeometryGrid
        CType(g, BaseGeometry).LoadData(New Hashtable From {{"Xmin", -99.0}, {"Xmax", -98.0}, {"Nx", 11}, {"Ymin", 19.0}, {"Ymax", 20.0}, {"Ny", 11},
                                                            {"ShapeFile", mapa}, {"Depth", 15.0}}, "")
        Assert.Empty(g.Validate())
        Return g
    End Function

    <Fact>
    Public Sub GridGivesItsClosestNodeInKilometres()
        Dim g As IGeometry = Malla("Empty")
        ' The asserts take the middle node as half the corner's kilometre coordinates, which
        ' places KNPoint at the lower left node.
        Dim esquina As PointType = New PointType(-98.0, 20.0, 0).KiloNormaliza(g.KNPoint)
        ' 1 km from the middle node (6, 6) it gives that node; the hypocentre lies on it.
        Dim sitio As New PointType(esquina.x / 2 + 1, esquina.y / 2 + 1, 0)
        ' Nodes are roughly 10 km apart, so a 1 km offset on each axis still falls nearest to the
        ' middle node.
        Dim p As PointType = g.getClosestSite(sitio, TipoDistancia.Focal)
        Assert.Equal(esquina.x / 2, p.x, 6)
        Assert.Equal(esquina.y / 2, p.y, 6)
        Assert.Equal(0.0, (g.getClosestHypocenter(sitio).CentroKn - p).Magnitud, 9)
        ' Its nodes lie at the source depth: 15 km below the site over the middle node.
        Assert.Equal(15.0, p.z, 9)
        ' Single fails unless exactly one hypocentre lies within the 1.5 km limit.
        Dim encima As Hypocenter = g.getUniformFocii(Nothing, sitio, 1.5, 0, 0, True).Single
        Assert.Equal(15.0, encima.GetDistance(New PointType(esquina.x / 2, esquina.y / 2, 0), TipoDistancia.Focal), 9)
        ' Beyond the upper right corner it gives the corner node, not the one a cell before it.
        p = g.getClosestSite(New PointType(esquina.x + 20, esquina.y + 30, 0), TipoDistancia.Focal)
        Assert.Equal(esquina.x, p.x, 6)
        Assert.Equal(esquina.y, p.y, 6)
        ' With angle grids its hypocentre takes that node's plane, the only tilted one here.
        For Each eje As String In {"X", "Y", "Z"}
            ' The X grid is 1 only where i + j = 22, the upper right node (11, 11); Z is 1
            ' everywhere and Y is 0 everywhere.
            Dim a As New ModGRN(WELTEZO.FileTypes.Enumeraciones.TipoVariable.Generica, 11S, 11S, -99, -98, 19, 20, 0, 1)
            For i As Integer = 1 To 11
                For j As Integer = 1 To 11
                    a.SetZValue(i, j, If(eje = "Z" Or (eje = "X" And i + j = 22), 1.0, 0.0))
                Next
            Next
            a.WriteToFile(Archivo(eje & ".grd"), VersionesGRNSoportadas.Ver3)
        Next
        ' Only the angle paths are passed, and the later asserts rely on the extent loaded earlier
        ' being kept.
        CType(g, BaseGeometry).LoadData(New Hashtable From {{"AnglePathX", Archivo("X.grd")}, {"AnglePathY", Archivo("Y.grd")}, {"AnglePathZ", Archivo("Z.grd")}}, "")
        Assert.Empty(g.Validate())
        ' The point past the corner maps to node (11, 11), the one node whose X angle is 1.
        Assert.True(g.getClosestHypocenter(New PointType(esquina.x + 20, esquina.y + 30, 0)).Plano.Vertice(3).x > 0.5)
    End Sub

    <Fact>
    Public Sub GridClippedByAMapGivesTheNodesInsideItsPolygons()
        ' One polygon over the lower left 5 x 5 nodes and one north of the grid (the union lists it first).
        Shape("m.shp", TiposShape.Polygon, {"NAME"}, {New Object() {New Double() {-99.05, 18.95, -99.05, 19.45, -98.55, 19.45, -98.55, 18.95, -99.05, 18.95}, "P"},
                                                      New Object() {New Double() {-99, 21, -99, 22, -98, 22, -98, 21, -99, 21}, "P"}})
        Dim g As IGeometry = Malla(Archivo("m.shp"))
        ' A 1000 km limit from the centroid reaches every node, so only the clipping decides the
        ' count.
        Dim focos As List(Of Hypocenter) = g.getUniformFocii(Nothing, g.KNCentroid, 1000, 0, 0, True)
        Assert.Equal(25, focos.Count)
        Assert.True(focos.TrueForAll(Function(h) h.CentroGeo.x < -98.55 And h.CentroGeo.y < 19.45))
    End Sub

    <Fact>
    Public Sub AreaIsDividedFinerNearTheSiteAndKeptWholeFarAway()
        ' A square 0.2 degrees on a side, all vertices 10 km deep.
        Dim a As IGeometry = Fuente(New GeometryArea, New PointType(-99, 19, 10), New PointType(-98.8, 19, 10), New PointType(-98.8, 19.2, 10), New PointType(-99, 19.2, 10))
        Dim sitio As New PointType(a.KNCentroid.x + 5, a.KNCentroid.y, 0)
        ' A Joyner-Boore closest site leaves the source at its depth.
        Dim centroide As PointType = a.KNCentroid
        ' The returned point is discarded; the call must only leave KNCentroid where it was.
        a.getClosestSite(sitio, TipoDistancia.JyB)
        Assert.Equal(0.0, (a.KNCentroid - centroide).Magnitud, 9)
        Dim focos As List(Of Hypocenter) = a.getUniformFocii(Nothing, sitio, 500, 2, 3, False)
        CubrenLaFuente(focos, a.KNCentroid)
        Dim porDistancia = focos.OrderBy(Function(h) (h.CentroKn - sitio).Magnitud).ToList
        ' Pieces near the site are smaller and so carry less weight than the far ones.
        Assert.True(porDistancia.First.Peso < porDistancia.Last.Peso)
        ' A far site gets the two triangles whole; beyond Rmax it gets nothing.
        Dim lejos As New PointType(2000, 0, 0)
        focos = a.getUniformFocii(Nothing, lejos, 5000, 2, 3, False)
        ' With 5000 km against a 2000 km distance, the square comes back as its two triangles.
        Assert.Equal(2, focos.Count)
        CubrenLaFuente(focos, a.KNCentroid)
        Assert.Empty(a.getUniformFocii(Nothing, lejos, 1000, 2, 3, False))
    End Sub

    <Fact>
    Public Sub LineGivesItsClosestPointAndFociAlongIt()
        Dim l As IGeometry = Fuente(New GeometryLine, New PointType(-99, 19, 10), New PointType(-98, 19, 10))
        Dim sitio As New PointType(50, 30, 0)
        ' The line runs along y = 0 in kilometres past x = 50, so the plan distance is the site's
        ' 30 km offset.
        Assert.Equal(30.0, (l.getClosestSite(sitio, TipoDistancia.JyB) - sitio).Magnitud, 9)
        Dim p As PointType = l.getClosestSite(sitio, TipoDistancia.Focal)
        ' Focal distance adds the 10 km depth: sqrt(900 + 100) = 31.62 km.
        Assert.Equal(Math.Sqrt(30 ^ 2 + 10 ^ 2), (p - sitio).Magnitud, 9)
        Assert.Equal(0.0, (l.getClosestHypocenter(sitio).CentroKn - p).Magnitud, 9)
        CubrenLaFuente(l.getUniformFocii(Nothing, sitio, 500, 1, 3, False), l.KNCentroid)
    End Sub

    <Fact>
    Public Sub AreaWithTooFewVerticesIsRefused()
        Dim g As New GeometryArea
        Dim p As New Poligono(0)
        p.AddVertex(New PointType(0, 0, 5))
        p.AddVertex(New PointType(1, 0, 5))
        Assert.Throws(Of CrisisException)(Sub() g.LoadData(New Hashtable From {{"Vertex", p}}, ""))
        ' The test expects NumVertex to report 3 after the refused load, not the 2 vertices
        ' offered.
        Assert.Equal(3, CType(g, IGeometry).NumVertex)
    End Sub

    <Fact>
    Public Sub ShippedListLoadsTheGeometries()
        Dim nombres As New List(Of String)
        For Each e As DictionaryEntry In GeometryFactory.ClasesIncluidas
            nombres.Add(GeometryFactory.getGeometry(CStr(e.Key)).ShortName)
        Next
        ' Ordinal comparison keeps the order the same under any thread culture.
        nombres.Sort(StringComparer.Ordinal)
        Assert.Equal({"Area", "Grid", "Line", "SSG"}, nombres.ToArray)
    End Sub

    <Fact>
    Public Sub LineRuptureDistancesAreMeasuredFromTheRupturedStretch()
        ' A 10 km rupture centred on a 10 km segment 20 km deep: Rrup straight above is the depth;
        ' 25 km past the segment's end in plan, Joyner-Boore is 25 km.
        Dim foco As New Hypocenter
        ' The segment runs from x 95 to 105 at 20 km depth, with the hypocentre at its middle.
        foco.FillHypoGeometry(New Segmento(New PointType(95, 0, 20), New PointType(105, 0, 20)).SacaVectoresUnitarios, New PointType(100, 0, 20), 1, TipoRuptura.Line, 0)
        foco.SetRuptureSize(10)
        Assert.Equal(20.0, foco.GetDistance(New PointType(100, 0, 0), TipoDistancia.Rrup), 9)
        ' The 10 km rupture covers 95 to 105, so the site at 130 is 25 km from its end in plan.
        Assert.Equal(25.0, foco.GetDistance(New PointType(130, 0, 0), TipoDistancia.JyB), 9)
        ' Rupture distance combines 25 km in plan with 20 km depth: sqrt(625 + 400) = 32.02 km.
        Assert.Equal(Math.Sqrt(25 ^ 2 + 20 ^ 2), foco.GetDistance(New PointType(130, 0, 0), TipoDistancia.Rrup), 9)
    End Sub

    <Fact>
    Public Sub DataFileLinesReadBackUnderACommaDecimalCulture()
        Dim ssg As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(ssg, {"hdr", "1", "-98.0,16.8,15,0,0,1"})
        Dim cultura = Threading.Thread.CurrentThread.CurrentCulture
        ' es-ES writes decimals with a comma, which is also the field separator in these lines, so
        ' the round trip must not depend on the thread culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-ES")
        Try
            Dim l As IGeometry = Fuente(New GeometryLine, New PointType(-99.5, 19.25, 10), New PointType(-98, 19, 10.5))
            Dim s As IGeometry = New GeometrySSG
            ' The stream holds the SSG file path, then "0.5,1.5", and K1 must read back as the
            ' first value.
            s.LoadFrom2012DatFile(New IO.StreamReader(New IO.MemoryStream(Text.Encoding.ASCII.GetBytes(ssg & vbCrLf & "0.5,1.5"))), "")
            Assert.Equal(0.5, CDbl(CType(s, BaseGeometry).getParameter("K1")))
            For Each g As IGeometry In {l, s}
                ' A fresh instance of the same type reads the written lines and must write
                ' identical text.
                Dim lineas = String.Join(vbCrLf, g.WriteToDatFile().Cast(Of Object))
                Dim leida As IGeometry = CType(Activator.CreateInstance(g.GetType), IGeometry)
                leida.LoadFrom2012DatFile(New IO.StreamReader(New IO.MemoryStream(Text.Encoding.ASCII.GetBytes(lineas))), "")
                Assert.Equal(lineas, String.Join(vbCrLf, leida.WriteToDatFile().Cast(Of Object)))
            Next
        Finally
            ' Finally restores the culture and deletes the temporary file even when an assert
            ' fails.
            Threading.Thread.CurrentThread.CurrentCulture = cultura
            IO.File.Delete(ssg)
        End Try
    End Sub
End Class
