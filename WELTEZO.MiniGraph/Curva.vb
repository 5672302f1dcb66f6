''' <summary>
''' An XY curve drawn by a MiniGRAPH. Points are numbered from 1 and are expected in increasing X.
''' </summary>
Public Class Curva
    Private mvarX As New List(Of Double)
    Private mvarY As New List(Of Double)
    Friend mvarAncho As Integer
    Friend mvarColor As Color

    Public Property Name As String = ""

    Public Sub New(ByVal ancho As Integer, ByVal color As Color)
        mvarAncho = ancho
        mvarColor = color
    End Sub

    Public Sub AddPoint(ByVal x As Double, ByVal y As Double)
        mvarX.Add(x)
        mvarY.Add(y)
    End Sub

    Public Sub ClearPoints()
        mvarX.Clear()
        mvarY.Clear()
    End Sub

    ''' <summary>
    ''' The arrays are read from index 1 (index 0 is unused); n is the number of points, and 0 takes
    ''' every point up to UBound(x).
    ''' </summary>
    Public Sub SetValues(ByVal x() As Double, ByVal y() As Double, ByVal n As Integer)
        ClearPoints()
        If n <= 0 Then n = UBound(x)
        For i As Integer = 1 To n
            AddPoint(x(i), y(i))
        Next
    End Sub

    ''' <summary>
    ''' Every element of the lists becomes a point, the first one being point 1.
    ''' </summary>
    Public Sub SetValues(ByVal x As List(Of Double), ByVal y As List(Of Double))
        mvarX = New List(Of Double)(x)
        mvarY = New List(Of Double)(y)
    End Sub

    Public ReadOnly Property X(ByVal i As Integer) As Double
        Get
            Return mvarX(i - 1)
        End Get
    End Property

    Public ReadOnly Property Y(ByVal i As Integer) As Double
        Get
            Return mvarY(i - 1)
        End Get
    End Property

    Public ReadOnly Property NumPuntos As Integer
        Get
            Return mvarX.Count
        End Get
    End Property

    ''' <summary>
    ''' Linear interpolation between the two points around xv; beyond the first or last point the
    ''' end value is kept.
    ''' </summary>
    Public Function GetY(ByVal xv As Double) As Double
        Dim n As Integer = mvarX.Count
        If xv <= mvarX(0) Then Return mvarY(0)
        For i As Integer = 1 To n - 1
            If xv <= mvarX(i) Then
                Return mvarY(i - 1) + (mvarY(i) - mvarY(i - 1)) * (xv - mvarX(i - 1)) / (mvarX(i) - mvarX(i - 1))
            End If
        Next
        Return mvarY(n - 1)
    End Function
End Class
