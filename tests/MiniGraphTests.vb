Imports System.Drawing
Imports WELTEZO.MiniGraph
Imports Xunit

Public Class MiniGraphTests
    <Fact>
    Public Sub CurvaGetYInterpolatesLinearlyAndKeepsEnds()
        ' The asserts treat the arrays as 1-based. Entry 0 is not a point, or GetY(0.5) would give
        ' 5, so the points are (1,10), (2,20) and (4,0).
        Dim c As New Curva(1, Color.Red)
        c.SetValues(New Double() {0, 1, 2, 4}, New Double() {0, 10, 20, 0}, 0)
        Assert.Equal(3, c.NumPuntos)
        Assert.Equal(20.0, c.GetY(2), 9)
        Assert.Equal(15.0, c.GetY(1.5), 9)
        ' GetY(3) lies halfway between (2,20) and (4,0), giving 10. Outside the points the end
        ' values hold: 10 below x=1 and 0 past x=4.
        Assert.Equal(10.0, c.GetY(3), 9)
        Assert.Equal(10.0, c.GetY(0.5), 9)
        Assert.Equal(0.0, c.GetY(9), 9)
    End Sub

    <Fact>
    Public Sub DibujaEnBMPaintsCurveInItsColour()
        Dim g As New MiniGRAPH(1, Color.Black, Color.White, "0", "0", "X", "Y")
        g.AddCurva(3, Color.Red, New Double() {0, 1, 2, 3}, New Double() {0, 1, 4, 9})
        g.DibujaEnBM(200, 150, New Font(FontFamily.GenericSansSerif, 8), True, True, False, False)
        Dim rojos As Integer = 0
        For i As Integer = 0 To g.BM.Width - 1
            For j As Integer = 0 To g.BM.Height - 1
                Dim p As Color = g.BM.GetPixel(i, j)
                If p.R > 200 And p.G < 60 And p.B < 60 Then rojos += 1
            Next
        Next
        Assert.True(rojos > 100)
    End Sub
End Class
