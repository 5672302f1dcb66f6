''' <summary>
''' Extends the 2D box to three axes with the same operations: equality, copying, binary
''' persistence, union, intersection, containment, and Rotate, which sends all eight corners through
''' Poligono. A box meant to grow should start from Null(), whose inverted bounds yield to the first
''' JoinWith. Unlike BoundingBox, equality compares Doubles without rounding, and Intersects has no
''' option to count touching boxes.
''' </summary>
<Serializable()> _
<CLSCompliant(True)> _
Public Class BoundingBox3D
    Public Xmin, Ymin, Zmin As Double
    Public Xmax, Ymax, Zmax As Double

    <CLSCompliant(True)> _
    Public Shared Operator =(ByVal g1 As BoundingBox3D, ByVal g2 As BoundingBox3D) As Boolean
        ' A Nothing operand throws when its fields are read, so test with Is Nothing first.
        If g1.Xmin <> g2.Xmin Then Return False
        If g1.Xmax <> g2.Xmax Then Return False
        If g1.Ymin <> g2.Ymin Then Return False
        If g1.Ymax <> g2.Ymax Then Return False
        If g1.Zmin <> g2.Zmin Then Return False
        If g1.Zmax <> g2.Zmax Then Return False
        Return True
    End Operator

    Public Shared Operator <>(ByVal g1 As BoundingBox3D, ByVal g2 As BoundingBox3D) As Boolean
        If g1.Xmin <> g2.Xmin Then Return True
        If g1.Xmax <> g2.Xmax Then Return True
        If g1.Ymin <> g2.Ymin Then Return True
        If g1.Ymax <> g2.Ymax Then Return True
        If g1.Zmin <> g2.Zmin Then Return True
        If g1.Zmax <> g2.Zmax Then Return True
        Return False
    End Operator

    <CLSCompliant(True)> _
    Public Sub Iguala(ByVal newbox As BoundingBox3D)
        With newbox
            Xmin = .Xmin
            Ymin = .Ymin
            Xmax = .Xmax
            Ymax = .Ymax
            Zmin = .Zmin
            Zmax = .Zmax
        End With
    End Sub

    ''' <summary>
    ''' Fields keep their Double default of zero, so JoinWith from a box made here still includes
    ''' the origin.
    ''' </summary>
    Public Sub New()
    End Sub

    <CLSCompliant(True)> _
    Public Sub New(ByVal Xlo As Double, ByVal Xhi As Double, ByVal Ylo As Double, ByVal Yhi As Double, ByVal Zlo As Double, ByVal Zhi As Double)
        Xmin = Xlo
        Xmax = Xhi
        Ymin = Ylo
        Ymax = Yhi
        Zmin = Zlo
        Zmax = Zhi
    End Sub

    <CLSCompliant(True)> _
    Public Function Rotate(ByVal ex As PointType, ByVal ey As PointType, ByVal ez As PointType) As BoundingBox3D
        ' Four corners at Zmin and then four at Zmax, at indices 1 to 8, go through Rota. Bounds3D
        ' of the polygon gives the box that encloses the results.
        Dim R As New Poligono(8)

        R.SetVertex(1, New PointType(Xmin, Ymin, Zmin).Rota(ex, ey, ez))
        R.SetVertex(2, New PointType(Xmax, Ymin, Zmin).Rota(ex, ey, ez))
        R.SetVertex(3, New PointType(Xmax, Ymax, Zmin).Rota(ex, ey, ez))
        R.SetVertex(4, New PointType(Xmin, Ymax, Zmin).Rota(ex, ey, ez))

        R.SetVertex(5, New PointType(Xmin, Ymin, Zmax).Rota(ex, ey, ez))
        R.SetVertex(6, New PointType(Xmax, Ymin, Zmax).Rota(ex, ey, ez))
        R.SetVertex(7, New PointType(Xmax, Ymax, Zmax).Rota(ex, ey, ez))
        R.SetVertex(8, New PointType(Xmin, Ymax, Zmax).Rota(ex, ey, ez))

        Return R.Bounds3D()
    End Function


    <CLSCompliant(True)> _
    Public Sub Lee(ByVal fs As IO.FileStream)
        Dim br As New IO.BinaryReader(fs)
        ' Reads six Doubles (48 bytes): Xmin, Ymin, Zmin, then the three maxima. This order
        ' differs from the constructor's arguments, and Escribe writes the same order.
        Xmin = br.ReadDouble
        Ymin = br.ReadDouble
        Zmin = br.ReadDouble
        Xmax = br.ReadDouble
        Ymax = br.ReadDouble
        Zmax = br.ReadDouble
    End Sub


    <CLSCompliant(True)> _
    Public Sub Escribe(ByVal fs As IO.FileStream)
        Dim br As New IO.BinaryWriter(fs)
        br.Write(Xmin)
        br.Write(Ymin)
        br.Write(Zmin)
        br.Write(Xmax)
        br.Write(Ymax)
        br.Write(Zmax)
    End Sub

    Public Sub IntersectWith(ByVal b As BoundingBox3D)
        ' Disjoint boxes leave a min above its max on that axis, and Intersects then reports them
        ' apart.
        Dim A As New BoundingBox3D(Xmin, Xmax, Ymin, Ymax, Zmin, Zmax)
        Xmin = Math.Max(A.Xmin, b.Xmin)
        Ymin = Math.Max(A.Ymin, b.Ymin)
        Zmin = Math.Max(A.Zmin, b.Zmin)
        Xmax = Math.Min(A.Xmax, b.Xmax)
        Ymax = Math.Min(A.Ymax, b.Ymax)
        Zmax = Math.Min(A.Zmax, b.Zmax)
    End Sub

    Public Function Intersects(ByVal B As BoundingBox3D) As Boolean
        ' Find the intersection first
        Dim Xmax, Xmin, Ybegin, Yend As Double
        Dim Zbegin, Zend As Double

        Xmin = Math.Max(Me.Xmin, B.Xmin)
        Xmax = Math.Min(Me.Xmax, B.Xmax)

        ' The tests are strict: boxes sharing only a face never intersect, nor does any box with
        ' zero size on an axis. For example, x 0..1 and 1..2 overlap by 0 and return False.
        If Xmax - Xmin <= 0 Then Return False
        Ybegin = Math.Max(Me.Ymin, B.Ymin)
        Yend = Math.Min(Me.Ymax, B.Ymax)

        If Yend - Ybegin <= 0 Then Return False

        Zbegin = Math.Max(Me.Zmin, B.Zmin)
        Zend = Math.Min(Me.Zmax, B.Zmax)
        If Zend - Zbegin <= 0 Then Return False

        Return True
    End Function

    Public Sub JoinWith(ByVal newBox As BoundingBox3D)
        Xmin = Math.Min(Xmin, newBox.Xmin)
        Ymin = Math.Min(Ymin, newBox.Ymin)
        Zmin = Math.Min(Zmin, newBox.Zmin)
        Xmax = Math.Max(Xmax, newBox.Xmax)
        Ymax = Math.Max(Ymax, newBox.Ymax)
        Zmax = Math.Max(Zmax, newBox.Zmax)
    End Sub


    Public Sub JoinWith(ByVal newPoint As PointType)
        Xmin = Math.Min(Xmin, newPoint.x)
        Ymin = Math.Min(Ymin, newPoint.y)
        Zmin = Math.Min(Zmin, newPoint.z)
        Xmax = Math.Max(Xmax, newPoint.x)
        Ymax = Math.Max(Ymax, newPoint.y)
        Zmax = Math.Max(Zmax, newPoint.z)
    End Sub


    Public Shared Function World() As BoundingBox3D
        ' x and y span -180..180 and -90..90, as in the 2D World, while z spans ±1e20.
        Return New BoundingBox3D(-180.0, 180.0, -90.0, 90.0, -1.0E+20, 1.0E+20)
    End Function

    Public Shared Function Null() As BoundingBox3D
        ' Inverted on all three axes, so the first JoinWith replaces every bound.
        Return New BoundingBox3D(1.0E+20, -1.0E+20, 1.0E+20, -1.0E+20, 1.0E+20, -1.0E+20)
    End Function

    Public Function InsideX(ByVal X As Double) As Boolean
        ' The product of the distances to both bounds is non-positive only between them,
        ' inclusive, in either bound order. InsideY and InsideZ repeat this test.
        If (X - Xmin) * (X - Xmax) > 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function InsideY(ByVal Y As Double) As Boolean
        If (Y - Ymin) * (Y - Ymax) > 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function InsideZ(ByVal Z As Double) As Boolean
        If (Z - Zmin) * (Z - Zmax) > 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function Inside(ByVal Coordinates As Crisis.Geometry.PointType) As Boolean
        If InsideX(Coordinates.x) = False Then Return False
        If InsideY(Coordinates.y) = False Then Return False
        If InsideZ(Coordinates.z) = False Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Sizes are max minus min and go negative on inverted boxes, e.g. -2e20 for Null().
    ''' </summary>
    Public ReadOnly Property Ancho() As Double
        Get
            Return Xmax - Xmin
        End Get
    End Property

    Public ReadOnly Property Alto() As Double
        Get
            Return Ymax - Ymin
        End Get
    End Property

    Public ReadOnly Property Profundidad() As Double
        Get
            Return Zmax - Zmin
        End Get
    End Property

End Class
