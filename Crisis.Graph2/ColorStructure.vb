''' <summary>
''' Colour scale: Colores(k) is the colour at the normalised level Niveles(k) (0 to 1, ascending);
''' values between two levels get a colour interpolated between theirs.
''' </summary>
Public Class ColorStructure
    Public Colores As Color()
    Public Niveles As Double()

    ''' <summary>
    ''' Colour of valor on a scale from minimo to maximo; values outside it take the end colours,
    ''' and all values the top one when maximo &lt;= minimo.
    ''' </summary>
    Public Function GetColor(ByVal valor As Double, ByVal maximo As Double, ByVal minimo As Double) As Color
        Dim f As Double = If(maximo > minimo, (valor - minimo) / (maximo - minimo), 1)
        If f <= Niveles(0) Then Return Colores(0)
        For k As Integer = 1 To UBound(Niveles)
            If f <= Niveles(k) Then
                Dim t As Double = (f - Niveles(k - 1)) / (Niveles(k) - Niveles(k - 1))
                Dim c1 As Color = Colores(k - 1), c2 As Color = Colores(k)
                Return Color.FromArgb(CInt(c1.A + t * (CInt(c2.A) - c1.A)), CInt(c1.R + t * (CInt(c2.R) - c1.R)),
                                      CInt(c1.G + t * (CInt(c2.G) - c1.G)), CInt(c1.B + t * (CInt(c2.B) - c1.B)))
            End If
        Next
        Return Colores(UBound(Colores))
    End Function

    Private Shared Function Crea(ByVal alfa As Integer, ByVal colores As Color()) As ColorStructure
        Dim cs As New ColorStructure
        Dim n As Integer = UBound(colores)
        ReDim cs.Colores(n), cs.Niveles(n)
        For k As Integer = 0 To n
            cs.Colores(k) = Color.FromArgb(alfa, colores(k))
            cs.Niveles(k) = k / n
        Next
        Return cs
    End Function

    ''' <summary>Blue (low) to red (high) rainbow, with opacity alfa (0-255).</summary>
    Public Shared Function DefaultStructure(ByVal alfa As Integer) As ColorStructure
        Return Crea(alfa, {Color.Blue, Color.Cyan, Color.Lime, Color.Yellow, Color.Red})
    End Function

    ''' <summary>Red (low) to blue (high), with opacity alfa (0-255).</summary>
    Public Shared Function RedBlueStructure(ByVal alfa As Integer) As ColorStructure
        Return Crea(alfa, {Color.Red, Color.Blue})
    End Function

    ''' <summary>Scale for site periods: green (short) to dark red (long), with opacity alfa (0-255).</summary>
    Public Shared Function MicrozoningStructure(ByVal alfa As Integer) As ColorStructure
        Return Crea(alfa, {Color.Green, Color.Yellow, Color.Orange, Color.Red, Color.DarkRed})
    End Function
End Class
