''' <summary>
''' Integer counterpart of BoundingBox for cell ranges, with bounds named Left, Right, Bottom and
''' Top, and inclusive counts from NumColumns and NumRows. Unlike the Double boxes, IntersectWith
''' returns a new box and leaves this one unchanged. Null() starts from Integer.MaxValue and
''' Integer.MinValue so that JoinWith can grow it.
''' </summary>
<Serializable()> _
<CLSCompliant(True)> _
Public Class IBoundingBox

    Public Left As Integer
    Public Bottom As Integer
    Public Right As Integer
    Public Top As Integer

    Public Sub New()
        Left = 0 : Bottom = 0 : Right = 0 : Top = 0
    End Sub

    ''' <summary>
    ''' Arguments come in the order left, right, bottom, top, with the horizontal pair first.
    ''' </summary>
    Public Sub New(ByVal L As Integer, ByVal R As Integer, ByVal B As Integer, ByVal T As Integer)
        Left = 0 : Bottom = 0 : Right = 0 : Top = 0
        Left = L : Right = R : Bottom = B : Top = T
    End Sub

    Public Function IntersectWith(ByVal b As IBoundingBox) As IBoundingBox
        Dim a As New IBoundingBox
        a.Left = Math.Max(Left, b.Left)
        a.Bottom = Math.Max(Bottom, b.Bottom)
        a.Right = Math.Min(Right, b.Right)
        a.Top = Math.Min(Top, b.Top)
        Return a
    End Function

    Public Function Intersects(ByVal B As IBoundingBox) As Boolean
        ' Find the intersection first
        Dim Xmax, Xmin, Ybegin, Yend As Double
        ' Overlap is measured in Double, and a zero-width overlap counts as none, so 0..5 and 5..9
        ' return False.
        Xmin = Math.Max(Me.Left, B.Left)
        Xmax = Math.Min(Me.Right, B.Right)

        If Xmax - Xmin <= 0 Then Return False
        Ybegin = Math.Max(Me.Bottom, B.Bottom)
        Yend = Math.Min(Me.Top, B.Top)

        If Yend - Ybegin <= 0 Then Return False
        Return True
    End Function

    Public Sub JoinWith(ByVal newBox As IBoundingBox)
        Left = Math.Min(Left, newBox.Left)
        Bottom = Math.Min(Bottom, newBox.Bottom)
        Right = Math.Max(Right, newBox.Right)
        Top = Math.Max(Top, newBox.Top)
    End Sub

    Public Shared Function Null() As IBoundingBox
        Return New IBoundingBox(Integer.MaxValue, Integer.MinValue, Integer.MaxValue, Integer.MinValue)
    End Function

    Public Function InsideX(ByVal X As Integer) As Boolean
        ' Uses the same sign test as BoundingBox.InsideX, inclusive at both bounds: with Left 2
        ' and Right 6, X = 6 gives 0 and is inside.
        If ((X - Left) * (X - Right)) > 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function InsideY(ByVal Y As Integer) As Boolean
        If ((Y - Bottom) * (Y - Top)) > 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function Inside(ByVal x As Integer, ByVal y As Integer) As Boolean
        If InsideX(x) = False Then Return False
        If InsideY(y) = False Then Return False
        Return True
    End Function


    Public ReadOnly Property NumColumns() As Integer
        Get
            ' Counts columns inclusively: Left 0 and Right 9 give 10.
            Return Right - Left + 1
        End Get
    End Property

    Public ReadOnly Property NumRows() As Integer
        Get
            Return Top - Bottom + 1
        End Get
    End Property


    ''' <summary>
    ''' Compares field values, so two separate instances with equal bounds are equal.
    ''' </summary>
    Public Shared Operator =(ByVal Ib1 As IBoundingBox, ByVal Ib2 As IBoundingBox) As Boolean
        If Ib1.Left <> Ib2.Left Then Return False
        If Ib1.Right <> Ib2.Right Then Return False
        If Ib1.Bottom <> Ib2.Bottom Then Return False
        If Ib1.Top <> Ib2.Top Then Return False
        Return True
    End Operator

    Public Shared Operator <>(ByVal Ib1 As IBoundingBox, ByVal Ib2 As IBoundingBox) As Boolean
        If Ib1.Left <> Ib2.Left Then Return True
        If Ib1.Right <> Ib2.Right Then Return True
        If Ib1.Bottom <> Ib2.Bottom Then Return True
        If Ib1.Top <> Ib2.Top Then Return True
        Return False
    End Operator

End Class
