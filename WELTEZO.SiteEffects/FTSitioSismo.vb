''' <summary>
''' Seismic transfer function of a site: values (amplifications, or their sigmas) for each structural
''' period and each reference level, both numbered from 1, and the site's fundamental period Ts.
''' </summary>
Public Class FTSitioSismo
    Public Ts As Double
    Friend mvarNiveles() As Double
    Friend mvarValores(,) As Double

    Public Sub New(ByVal Ts As Double, ByVal numPeriodos As Integer, ByVal numNiveles As Integer)
        Me.Ts = Ts
        ReDim mvarNiveles(numNiveles), mvarValores(numPeriodos, numNiveles)
    End Sub

    Public Sub Iguala(ByVal ft As FTSitioSismo)
        Ts = ft.Ts
        mvarNiveles = CType(ft.mvarNiveles.Clone, Double())
        mvarValores = CType(ft.mvarValores.Clone, Double(,))
    End Sub

    ''' <summary>Value for period numPeriodo at the reference level nivel (the intensity on rock).</summary>
    Public Function getFTInterLevel(ByVal nivel As Double, ByVal numPeriodo As Integer) As Double
        Dim v(UBound(mvarNiveles)) As Double
        For n As Integer = 1 To UBound(v)
            v(n) = mvarValores(numPeriodo, n)
        Next
        Return Interpola(mvarNiveles, v, nivel)
    End Function

    ''' <summary>
    ''' Linear interpolation in the 1-based pairs (xs, ys), xs ascending; beyond the first or last x
    ''' the end value is kept.
    ''' </summary>
    Friend Shared Function Interpola(ByVal xs() As Double, ByVal ys() As Double, ByVal x As Double) As Double
        Dim n As Integer = UBound(xs)
        If x <= xs(1) Then Return ys(1)
        For i As Integer = 2 To n
            If x <= xs(i) Then Return ys(i - 1) + (ys(i) - ys(i - 1)) * (x - xs(i - 1)) / (xs(i) - xs(i - 1))
        Next
        Return ys(n)
    End Function
End Class
