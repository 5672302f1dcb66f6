Imports System.Drawing
Imports Crisis.Graph2
Imports Xunit

Public Class Graph2Tests
    ' x from 0 to 100 on 200 pixels, y from 0 to 50 on 100 pixels: 2 pixels per unit.
    Private Shared Function Lienzo() As GraficaWELTEZO
        Return New GraficaWELTEZO(0, 100, 0, 50, 200, 100, Color.White, New Font(FontFamily.GenericSansSerif, 8))
    End Function

    <Fact>
    Public Sub LogToPixAndBackWithYDownOnScreen()
        Dim G = Lienzo()
        Dim p As Point = G.LogToPix(25, 40)
        Assert.Equal(New Point(50, 20), p)
        Assert.Equal(25.0, G.PixToLogX(p.X), 9)
        Assert.Equal(40.0, G.PixToLogY(p.Y), 9)
    End Sub

    <Fact>
    Public Sub FilledPolygonColoursItsInsideOnly()
        Dim G = Lienzo()
        ' Square (60, 10)-(80, 30); index 0 is unused, so (0, 0) is no vertex.
        G.DibujaPoligonoArray({0, 60, 80, 80, 60}, {0, 10, 10, 30, 30}, 4, Color.Red, Color.Blue, 1, False, True)
        Dim centro = G.LogToPix(70, 20)
        Assert.Equal(Color.Blue.ToArgb, G.BM.GetPixel(centro.X, centro.Y).ToArgb)
        ' (30, 10) would lie inside the polygon if (0, 0) were taken as a vertex.
        Dim fuera = G.LogToPix(30, 10)
        Assert.Equal(Color.White.ToArgb, G.BM.GetPixel(fuera.X, fuera.Y).ToArgb)
    End Sub
End Class
