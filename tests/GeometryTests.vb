Imports Crisis.Geometry
Imports Xunit

''' <summary>
''' Checks the geometry library: point arithmetic and rotations into a frame, conversion to
''' kilometres around a reference point, and polygon containment, area and intersection. It also
''' checks triangulation and self-intersection. Cuadrado builds an axis-aligned square of four
''' vertices counter-clockwise from its lower-left corner, used for the containment and clipping
''' cases.
''' </summary>
Public Class GeometryTests
    Private Shared Function Cuadrado(ByVal x0 As Double, ByVal y0 As Double, ByVal lado As Double) As Poligono
        Dim p As New Poligono(0)
        p.AddVertex(New PointType(x0, y0))
        p.AddVertex(New PointType(x0 + lado, y0))
        p.AddVertex(New PointType(x0 + lado, y0 + lado))
        p.AddVertex(New PointType(x0, y0 + lado))
        Return p
    End Function

    <Fact>
    Public Sub PointArithmeticAndFrames()
        Dim a As New PointType(1, 2, 3), b As New PointType(4, 6, 3)
        ' b - a is (3, 4, 0), whose length is 5.
        Assert.Equal(5.0, (b - a).Magnitud, 12)
        Assert.True((a + b) * 0.5 = New PointType(2.5, 4, 3))
        ' The & operator gives the cross product here: the x unit vector crossed with the y unit
        ' vector is the z unit vector.
        Dim c As PointType = New PointType(1, 0, 0) & New PointType(0, 1, 0)
        Assert.True(c = New PointType(0, 0, 1))
        ' A tilted plane: Rota gives the normal offset as z, AntiRota undoes it.
        Dim ejes As Triangulo = New PointType(1, 1, 1).GetUnitVectorsFromNormal()
        Dim r As PointType = a.Rota(ejes(1), ejes(2), ejes(3))
        ' With the third axis along (1, 1, 1) normalised, the rotated z is the dot product (1 + 2
        ' + 3) / sqrt(3) = 6 / sqrt(3).
        Assert.Equal(6 / Math.Sqrt(3), r.z, 12)
        Dim back As PointType = r.AntiRota(ejes(1), ejes(2), ejes(3))
        Assert.Equal(0.0, (back - a).Magnitud, 12)
        ' Closest point on a segment is clamped to its ends.
        Dim pc As New PointType
        ' The point (13, 4) projects past the segment's end (10, 0), so the distance is measured
        ' to that end: sqrt(3^2 + 4^2) = 5, and pc receives the end itself.
        Assert.Equal(5.0, New PointType(13, 4, 0).MinDistToSegment(New Segmento(New PointType(0, 0), New PointType(10, 0)), pc), 12)
        Assert.True(pc = New PointType(10, 0, 0))
    End Sub

    <Fact>
    Public Sub KiloNormalizaIsInvertedAndScalesLatitude()
        Dim p0 As New PointType(-99, 19, 0), p As New PointType(-98, 20, 15)
        Dim kn As PointType = p.KiloNormaliza(p0)
        ' One degree of latitude gives 111.19 km in y, and one degree of longitude gives x =
        ' 111.19 cos(19°), about 105.13 km; the cosine uses the reference latitude 19, not the
        ' point's 20.
        Assert.Equal(111.19, kn.y, 6)
        Assert.Equal(111.19 * Math.Cos(19 * Math.PI / 180), kn.x, 6)
        ' DesKiloNormaliza with the same reference point must give back the original point, depth
        ' 15 included.
        Assert.Equal(0.0, (kn.DesKiloNormaliza(p0) - p).Magnitud, 9)
    End Sub

    <Fact>
    Public Sub PolygonInsideAreaAndClipping()
        Dim p As Poligono = Cuadrado(0, 0, 2)
        Assert.True(p.InsidePol(New PointType(1, 1)))
        Assert.False(p.InsidePol(New PointType(3, 1)))
        Assert.Equal(4.0, p.Area, 12)
        Dim msg As String = ""
        ' The squares (0,0)-(2,2) and (1,1)-(3,3) overlap in the unit square (1,1)-(2,2); msg
        ' stays empty when the clip succeeds.
        Dim inter = Poligono.Intersection(p, Cuadrado(1, 1, 2), msg)
        Assert.Equal("", msg)
        Assert.Single(inter)
        Assert.Equal(1.0, inter(0).Area, 6)
        Assert.True(inter(0).Bounds = New BoundingBox(1, 2, 1, 2))
    End Sub

    <Fact>
    Public Sub ConcavePolygonTriangulatesAndBowTieIsComplex()
        ' L shape of area 3, clockwise, with a reflex corner at (1,1).
        Dim p As New Poligono(0)
        For Each v In {New PointType(0, 0), New PointType(0, 2), New PointType(1, 2), New PointType(1, 1), New PointType(2, 1), New PointType(2, 0)}
            p.AddVertex(v)
        Next
        Dim errs As ArrayList = Nothing
        Dim tri() As Triangulo = p.Triangulate(errs)
        ' The triangles come back from index 1, and a simple polygon of six vertices splits into 6
        ' - 2 = 4 triangles.
        Assert.Equal(4, UBound(tri))
        Dim suma As Double = 0
        For k = 1 To 4
            suma += tri(k).Area
            ' A triangle whose centroid fell outside the L would mean a diagonal had crossed the
            ' notch at the reflex corner.
            Assert.True(p.InsidePol(tri(k).Centroide))
        Next
        Assert.Equal(3.0, suma, 6)
        Dim msg As String = ""
        Assert.False(p.IsComplex(msg))
        Dim lazo As New Poligono(0)
        ' The edges (0,0)-(2,2) and (2,0)-(0,2) cross at (1,1), which makes the ring a bow tie.
        For Each v In {New PointType(0, 0), New PointType(2, 2), New PointType(2, 0), New PointType(0, 2)}
            lazo.AddVertex(v)
        Next
        Assert.True(lazo.IsComplex(msg))
    End Sub
End Class
