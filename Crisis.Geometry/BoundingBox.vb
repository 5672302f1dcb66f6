' Holds an axis-aligned 2D box as four public Double bounds and offers comparison, copying, binary
' persistence, union, intersection, containment tests and a view-fitting helper. A box meant to
' grow should start from Null(), whose inverted bounds are replaced by the first JoinWith, while
' New() starts at the origin. Lee and Escribe share one field order (Xmin, Ymin, Xmax, Ymax),
' which differs from the constructor's argument order (Xlo, Xhi, Ylo, Yhi).
Imports System.IO


<Serializable()> _
<CLSCompliant(True)> _
Public Class BoundingBox
    Public Xmin, Ymin, Xmax, Ymax As Double
    <CLSCompliant(True)> _
    Public Shared Operator =(ByVal g1 As BoundingBox, ByVal g2 As BoundingBox) As Boolean
        ' Each bound is compared after rounding to Single, so values such as 1.0 and 1.0000000001
        ' compare equal. A Nothing operand throws when its fields are read, so test with Is
        ' Nothing first.
        If CSng(g1.Xmin) <> CSng(g2.Xmin) Then Return False
        If CSng(g1.Xmax) <> CSng(g2.Xmax) Then Return False
        If CSng(g1.Ymin) <> CSng(g2.Ymin) Then Return False
        If CSng(g1.Ymax) <> CSng(g2.Ymax) Then Return False
        Return True
    End Operator

    Public Shared Operator <>(ByVal g1 As BoundingBox, ByVal g2 As BoundingBox) As Boolean
        If CSng(g1.Xmin) <> CSng(g2.Xmin) Then Return True
        If CSng(g1.Xmax) <> CSng(g2.Xmax) Then Return True
        If CSng(g1.Ymin) <> CSng(g2.Ymin) Then Return True
        If CSng(g1.Ymax) <> CSng(g2.Ymax) Then Return True
        Return False
    End Operator


    <CLSCompliant(True)> _
    Public Sub Iguala(ByVal newbox As BoundingBox)
        With newbox
            Xmin = .Xmin
            Ymin = .Ymin
            Xmax = .Xmax
            Ymax = .Ymax
        End With
    End Sub


    <CLSCompliant(True)> _
    Public Sub New()
        ' Starts at all zeros, not at Null(): a JoinWith with point (5,5) then gives 0..5 on each
        ' axis instead of 5..5.
        Clear()
    End Sub


    <CLSCompliant(True)> _
    Public Sub New(ByVal Xlo As Double, ByVal Xhi As Double, ByVal Ylo As Double, ByVal Yhi As Double)
        Xmin = Xlo
        Xmax = Xhi
        Ymin = Ylo
        Ymax = Yhi
    End Sub


    <CLSCompliant(True)> _
    Public Sub Clear()
        Xmin = 0
        Ymin = 0
        Xmax = 0
        Ymax = 0
    End Sub

    <CLSCompliant(True)> _
    Public Sub Lee(ByVal fs As FileStream)
        ' Reads 32 bytes as four Doubles and advances the stream. The reader is not closed, so fs
        ' stays usable for the reads that follow.
        Dim br As New BinaryReader(fs)
        Xmin = br.ReadDouble
        Ymin = br.ReadDouble
        Xmax = br.ReadDouble
        Ymax = br.ReadDouble
    End Sub

    <CLSCompliant(True)> _
    Public Sub Escribe(ByVal fs As FileStream)
        Dim br As New BinaryWriter(fs)
        br.Write(Xmin)
        br.Write(Ymin)
        br.Write(Xmax)
        br.Write(Ymax)
    End Sub

    <CLSCompliant(True)> _
    Public Function Rotate(ByVal ex As PointType, ByVal ey As PointType, ByVal ez As PointType) As BoundingBox3D
        ' Corners are set at z = 0 and at indices 1 to 4, each passed through Rota with the three
        ' axis points. The polygon's Bounds3D of those results is returned.
        Dim R As New Poligono(4)

        R.SetVertex(1, New PointType(Xmin, Ymin, 0).Rota(ex, ey, ez))
        R.SetVertex(2, New PointType(Xmax, Ymin, 0).Rota(ex, ey, ez))
        R.SetVertex(3, New PointType(Xmax, Ymax, 0).Rota(ex, ey, ez))
        R.SetVertex(4, New PointType(Xmin, Ymax, 0).Rota(ex, ey, ez))

        Return R.Bounds3D()
    End Function

    Public Sub IntersectWith(ByVal b As BoundingBox)
        ' Writes the overlap in place. Disjoint boxes leave a min above its max, e.g. x 0..1 and
        ' 2..3 give Xmin 2 and Xmax 1, and Ancho then goes negative.
        Dim A As New BoundingBox(Xmin, Xmax, Ymin, Ymax)
        Xmin = Math.Max(A.Xmin, b.Xmin)
        Ymin = Math.Max(A.Ymin, b.Ymin)
        Xmax = Math.Min(A.Xmax, b.Xmax)
        Ymax = Math.Min(A.Ymax, b.Ymax)
    End Sub


    Public Function Intersects(ByVal B As BoundingBox, Optional ByVal touchIsIntersection As Boolean = True) As Boolean
        ' Find the intersection first
        Dim Xmax, Xmin, Ybegin, Yend As Double
        Xmin = Math.Max(Me.Xmin, B.Xmin)
        Xmax = Math.Min(Me.Xmax, B.Xmax)

        ' With the default, boxes that only share an edge count: x 0..1 and 1..2 overlap by 0,
        ' which passes here but fails when touchIsIntersection is False.
        If touchIsIntersection Then
            If Xmax - Xmin < 0 Then Return False
        Else
            If Xmax - Xmin <= 0 Then Return False
        End If
        Ybegin = Math.Max(Me.Ymin, B.Ymin)
        Yend = Math.Min(Me.Ymax, B.Ymax)
        If touchIsIntersection Then
            If Yend - Ybegin < 0 Then Return False
        Else
            If Yend - Ybegin <= 0 Then Return False
        End If

        Return True
    End Function

    Public Sub JoinWith(ByVal newBox As BoundingBox)
        Xmin = Math.Min(Xmin, newBox.Xmin)
        Ymin = Math.Min(Ymin, newBox.Ymin)
        Xmax = Math.Max(Xmax, newBox.Xmax)
        Ymax = Math.Max(Ymax, newBox.Ymax)
    End Sub


    Public Sub JoinWith(ByVal newPoint As PointType)
        Xmin = Math.Min(Xmin, newPoint.x)
        Ymin = Math.Min(Ymin, newPoint.y)
        Xmax = Math.Max(Xmax, newPoint.x)
        Ymax = Math.Max(Ymax, newPoint.y)
    End Sub


    Public Shared Function World() As BoundingBox
        Return New BoundingBox(-180.0, 180.0, -90.0, 90.0)
    End Function

    Public Shared Function Null() As BoundingBox
        ' The min bounds sit at +1e20 and the max bounds at -1e20, so any ordinary value replaces
        ' them in JoinWith's Min and Max.
        Return New BoundingBox(1.0E+20, -1.0E+20, 1.0E+20, -1.0E+20)
    End Function


    Public Function InsideX(ByVal X As Double) As Boolean
        ' The product of the distances to both bounds is zero or negative only when X lies between
        ' them, inclusive, whichever bound is larger. With 0..10, X = 12 gives 24 and is outside,
        ' while X = 10 gives 0 and is inside.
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

    Public Function Inside(ByVal Coordinates As PointType) As Boolean
        If InsideX(Coordinates.x) = False Then Return False
        If InsideY(Coordinates.y) = False Then Return False

        Return True
    End Function


    Public Function AjustaZoom(ByVal width As Integer, ByVal height As Integer) As Crisis.Geometry.BoundingBox
        Dim centroX As Double = (Xmax + Xmin) / 2.0
        Dim centroY As Double = (Ymax + Ymin) / 2.0

        ' Pads each extent by 5% around the center, then grows one axis so the aspect ratio
        ' matches width:height. Example: 0..100 on both axes at 200 by 100 pixels pads to 105 by
        ' 105, w = 2, and 1 < 2, so the width becomes 210 and the result is x -55..155, y
        ' -2.5..102.5.
        Dim ano As Double = 1.05 * Math.Abs(Xmax - Xmin)
        Dim Alto As Double = 1.05 * Math.Abs(Ymax - Ymin)

        Dim cotaDer As Double = centroX + ano / 2
        Dim cotaIzq As Double = centroX - ano / 2
        Dim cotaSup As Double = centroY + Alto / 2
        Dim cotaInf As Double = centroY - Alto / 2

        ' A zero-width box is widened to 2 units around its position, e.g. x 3..3 becomes 2..4.
        If (cotaIzq = cotaDer) Then
            cotaDer = cotaIzq + 1
            cotaIzq -= 1
        End If

        ' line is parallel to x-axis
        If (cotaInf = cotaSup) Then
            cotaSup = cotaInf + 1
            cotaInf -= 1
        End If

        Dim w, h, deltah, deltaw As Double
        Dim nuevaAlto As Double
        Dim nuevaAncho As Double

        w = CDbl(width) / CDbl(height)
        h = 1 / w
        Alto = Math.Abs(cotaSup - cotaInf)
        ano = Math.Abs(cotaDer - cotaIzq)

        ' The aspect ratio comparison picks the axis that grows. Each side of that axis moves out
        ' by half the difference so the center is kept.
        If ano / Alto < w Then
            ' increase nuevaAncho
            nuevaAncho = w * Alto
            deltaw = Math.Abs(nuevaAncho - ano)
            cotaIzq -= deltaw / 2.0
            cotaDer += deltaw / 2.0
        Else
            ' increase nuevaAlto
            nuevaAlto = h * ano
            deltah = Math.Abs(nuevaAlto - Alto)
            cotaInf -= deltah / 2.0
            cotaSup += deltah / 2.0
        End If

        Return New Crisis.Geometry.BoundingBox(cotaIzq, cotaDer, cotaInf, cotaSup)
    End Function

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

End Class
