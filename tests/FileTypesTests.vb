Imports System.IO
Imports Crisis.Geometry
Imports WELTEZO.FileTypes
Imports Xunit

''' <summary>
''' Exercises the grid type ModGRN, the index helpers of GridHeader and the Shape shapefile writer
''' and reader. Rejilla builds a 4x3 grid with known values and one blank node. The grid tests write
''' it in four formats, read it back both as a whole file and as consecutive grids in one stream,
''' and sample it between nodes. The shapefile test writes two polygon records with two attribute
''' fields, reopens the files, and checks the records, fields and conversion to polygons. It also
''' checks point-in-shape answers. A last test checks that a file that does not exist is reported
''' through the message list rather than by an exception.
''' </summary>
Public Class FileTypesTests

    ''' <summary>
    ''' The header's z range of 100 to 143 follows from z = x + 10 y: the lowest node is x 0, y 10,
    ''' giving 100, and the highest is x 3, y 14, giving 3 + 140 = 143.
    ''' </summary>
    Private Shared Function Rejilla() As ModGRN
        ' Nodes at x = 0, 1, 2, 3 and y = 10, 12, 14; z = x + 10 y, one node blank.
        Dim g As New ModGRN(Enumeraciones.TipoVariable.Intensidad, 4, 3, 0.0, 3.0, 10.0, 14.0, 100.0, 143.0)
        For i As Integer = 1 To 4
            For j As Integer = 1 To 3
                ' Indices start at 1: node (2, 3) lies at x = 1, y = 14, so it gets z = 1 + 140 =
                ' 141.
                Dim p As PointType = g.GetCoordinates(i, j)
                g.SetZValue(i, j, p.x + 10 * p.y)
            Next
        Next
        ' Node (4, 1) at x 3, y 10 becomes a blank, so each format must carry a missing value;
        ' xUnit's Assert.Equal treats two NaN doubles as equal, so the node still compares after
        ' the read.
        g.SetZValue(4, 1, Double.NaN)
        Return g
    End Function

    <Theory>
    <InlineData(VersionesGRNSoportadas.Surfer6)>
    <InlineData(VersionesGRNSoportadas.Surfer7)>
    <InlineData(VersionesGRNSoportadas.Ver3)>
    <InlineData(VersionesGRNSoportadas.GrillasL0YSC)>
    Public Sub GridWrittenAndReadBackKeepsHeaderAndValues(ByVal version As VersionesGRNSoportadas)
        Dim g As ModGRN = Rejilla()
        Dim archivo As String = Path.GetTempFileName()
        g.WriteToFile(archivo, version)
        If version = VersionesGRNSoportadas.Surfer6 Then
            ' Surfer 6 stores each node as a 4-byte float after a fixed header, so the 4 by 3
            ' nodes add 48 bytes to the header length.
            Assert.Equal(CLng(ModGRN.Surfer6HeaderLength + 4 * 4 * 3), New FileInfo(archivo).Length)
        End If
        Dim r As New ModGRN(Enumeraciones.TipoVariable.Generica)
        ' A grid made with only a variable type holds no data until ReadGRNFromFile fills it, so
        ' every value checked below comes from the file.
        Assert.True(r.IsEmpty)
        Assert.Equal("", r.ReadGRNFromFile(archivo, version))
        File.Delete(archivo)
        Assert.True(r.MyGridHeader.IsEqualTo(g.MyGridHeader, True, 9))
        For i As Integer = 1 To 4
            For j As Integer = 1 To 3
                Assert.Equal(g.GetZ(i, j), r.GetZ(i, j))
            Next
        Next

        ' Grids one after another in a stream, each read from where the last one ended.
        Using ms As New MemoryStream
            ' The first grid goes out in the format under test and the second always as Surfer 6
            ' with Zhi raised to 999, so the second read must start exactly where the first one
            ' stopped.
            g.WriteNextGRN(ms, version)
            g.SetZhi(999.0)
            g.WriteNextGRN(ms, VersionesGRNSoportadas.Surfer6)
            ms.Position = 0
            r.ReadNextBinaryGRN(ms)
            r.ReadNextBinaryGRN(ms)
            Assert.Equal(999.0, r.Zhi)
            ' Ending at the stream's length shows that the two reads together consumed both grids
            ' and nothing more.
            Assert.Equal(ms.Length, ms.Position)
        End Using
    End Sub

    <Fact>
    Public Sub GetZValueInterpolatesBilinearAndTakesNearestNode()
        Dim g As ModGRN = Rejilla()
        Dim p As New PointType(0.8, 12.6)
        ' The surface z = x + 10 y is linear, so bilinear interpolation reproduces it exactly; the
        ' point lies in the cell x 0 to 1, y 12 to 14, away from the blank node at (3, 10).
        Assert.Equal(0.8 + 126.0, g.GetZValue(p, TipoInterpolacion.Bilineal), 9)
        ' Nearest node: x = 1, y = 12.
        Assert.Equal(121.0, g.GetZValue(p, TipoInterpolacion.VecinoMasCercano))
    End Sub

    <Fact>
    Public Sub InsideGridAndSacaIndicesAtTheEdges()
        ' Eleven nodes from x 0 to 10 and six from y 0 to 5 give a spacing of 1 in both
        ' directions.
        Dim h As New GridHeader(11, 6, 0.0, 10.0, 0.0, 5.0, 0.0, 0.0)
        Dim esquina As New PointType(10.0, 5.0)
        Assert.True(h.InsideGrid(esquina))
        ' Both the far corner (10, 5) and the origin count as inside, so the edges belong to the
        ' grid, while a step of 0.001 past either edge is outside.
        Assert.True(h.InsideGrid(New PointType(0.0, 0.0)))
        Assert.False(h.InsideGrid(New PointType(10.001, 5.0)))
        Assert.False(h.InsideGrid(New PointType(5.0, -0.001)))
        ' The cell of the last node is the one before it; the nearest node is the last one.
        Assert.Equal(New Drawing.Point(10, 5), h.SacaIndices(esquina, TipoInterpolacion.Bilineal))
        Assert.Equal(New Drawing.Point(11, 6), h.SacaIndices(esquina, TipoInterpolacion.VecinoMasCercano))
        Assert.Equal(New Drawing.Point(1, 1), h.SacaIndices(New PointType(0.0, 0.0), TipoInterpolacion.Bilineal))
        ' The x value 2.4 is nearest to node x = 2, which is index 3 because indices start at 1,
        ' and y 0.49 is still nearest to y = 0, which is index 1.
        Assert.Equal(New Drawing.Point(3, 1), h.SacaIndices(New PointType(2.4, 0.49), TipoInterpolacion.VecinoMasCercano))
    End Sub

    ''' <summary>
    ''' Each call opens a new part of the record and adds the x, y pairs in order, so xy must hold
    ''' an even count of values.
    ''' </summary>
    Private Shared Sub Anillo(ByVal r As ShapeRecord, ByVal ParamArray xy() As Double)
        r.StartPart()
        For k As Integer = 0 To xy.Length - 1 Step 2
            r.AddPoint(New PointType(xy(k), xy(k + 1)))
        Next
    End Sub

    <Fact>
    Public Sub PolygonShapefileIsWrittenAndReadBack()
        Dim baseName As String = Path.Combine(Path.GetTempPath(), "h2shape" & Guid.NewGuid().ToString("N"))
        ' Field descriptors are taken from index 1, matching Valor(1) and Valor(2) of the records;
        ' element 0 stays Nothing.
        Dim campos(2) As DBFFieldDescriptor
        campos(1) = New DBFFieldDescriptor("NOMBRE", "C"c, 20, 0)
        campos(2) = New DBFFieldDescriptor("VALOR", "N"c, 12, 3)

        Dim s As New Shape
        s.OpenCreate(baseName, TiposShape.Polygon, campos)
        ' Record 1: a square 0..10 with a hole 4..6; record 2: a triangle.
        Dim r1 As New ShapeRecord(TiposShape.Polygon)
        ' The outer ring goes clockwise and the hole counter-clockwise, as shapefile polygons
        ' expect; each ring repeats its first point, so both have five points.
        Anillo(r1, 0, 0, 0, 10, 10, 10, 10, 0, 0, 0)
        Anillo(r1, 4, 4, 6, 4, 6, 6, 4, 6, 4, 4)
        Dim d1 As New DBFRecord(True, 2)
        d1.Valor(1) = "Cuadrado"
        d1.Valor(2) = 12.5
        s.AddRecord(d1, r1)
        Dim r2 As New ShapeRecord(TiposShape.Polygon)
        ' The triangle's ring is four points, its first point repeated at the end.
        Anillo(r2, 20, 0, 20, 5, 25, 0, 20, 0)
        Dim d2 As New DBFRecord(True, 2)
        d2.Valor(1) = "Triángulo"
        d2.Valor(2) = -3.25
        s.AddRecord(d2, r2)
        s.Close()
        ' The .shx index holds a 100-byte header and 8 bytes for each record's offset and length,
        ' so two records give 116 bytes.
        Assert.Equal(100 + 2 * 8, New FileInfo(baseName & ".shx").Length)

        Dim mensajes As New ArrayList
        Dim t As Shape = Shape.getShapeOpenedToRead(baseName & ".shp", mensajes)
        Try
            Assert.Empty(mensajes)
            Assert.Equal(TiposShape.Polygon, t.ShapeType)
            Assert.Equal(2, t.NumRecords)
            ' The bounds cover both records: x from the square's 0 to the triangle's 25, and y
            ' from 0 to the square's top at 10.
            Assert.True(New BoundingBox(0, 25, 0, 10) = t.Bounds)
            Assert.Equal(2, t.NumCampos)
            Assert.Equal("VALOR", t.Field(2).Nombre)
            ' Field lookup ignores case, so "nombre" finds NOMBRE at index 1, and a name that is
            ' not a field returns 0.
            Assert.Equal(1, t.GetFieldIndex("nombre"))
            Assert.Equal(0, t.GetFieldIndex("CITY"))

            t.LeeRecord(1, Nothing)
            Assert.Equal(2, t.RecordSHP.NumParts)
            Assert.Equal(5, t.RecordSHP.NumPointsOfPart(2))
            Assert.Equal(10, t.RecordSHP.NumPoints)
            ' GetPoint takes either a point index within a part or, with part 0, an index over all
            ' parts: (6, 4) is point 2 of the hole and point 7 overall, after the outer ring's
            ' five points.
            Assert.True(New PointType(6, 4) = t.RecordSHP.GetPoint(2, 2))
            Assert.True(New PointType(6, 4) = t.RecordSHP.GetPoint(7, 0))
            Assert.Equal("Cuadrado", CStr(t.RecordDBF.Valor(1)).Trim)
            Assert.Equal(12.5, CDbl(t.RecordDBF.Valor(2)))
            t.LeeRecord(2, Nothing)
            Assert.Equal(1, t.RecordSHP.NumParts)
            Assert.True(New PointType(25, 0) = t.RecordSHP.GetPoint(3, 1))
            Assert.Equal("Triángulo", CStr(t.RecordDBF.Valor(1)).Trim)
            Assert.Equal(-3.25, CDbl(t.RecordDBF.Valor(2)))

            Dim polis() As Poligono = t.ConvertToPolygons(0, 0)
            ' The upper bound 3 means three polygons from index 1: the outer ring, the hole and
            ' the triangle.
            Assert.Equal(3, UBound(polis))
            ' The triangle becomes four vertices because its repeated first point is kept.
            Assert.Equal(4, polis(3).Nver)

            Assert.True(t.InsideShape(New PointType(2, 2)))
            Assert.True(t.InsideShape(New PointType(21, 1)))
            ' (5, 5) lies inside the hole and so outside the shape; (15, 5) lies in the gap
            ' between the two records.
            Assert.False(t.InsideShape(New PointType(5, 5)))
            Assert.False(t.InsideShape(New PointType(15, 5)))
        Finally
            t.Close()
            For Each ext As String In New String() {".shp", ".shx", ".dbf"}
                File.Delete(baseName & ext)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub OpeningAMissingShapefileReportsInsteadOfThrowing()
        Dim mensajes As New ArrayList
        ' The Shape returned for a file that does not exist still comes back usable enough to
        ' Close, with the failure only in the message list.
        Dim s As Shape = Shape.getShapeOpenedToRead(Path.Combine(Path.GetTempPath(), "h2-no-such-shape"), mensajes)
        Assert.NotEmpty(mensajes)
        s.Close()
    End Sub
End Class
