Imports Crisis.Geometry
Imports WELTEZO.FileTypes

''' <summary>
''' Drawing canvas: a bitmap BM whose pixels are addressed in logical (map) coordinates. The
''' logical window runs from Xmin at the left edge to Xmax at the right one and from Ymax at the
''' top edge down to Ymin at the bottom one, so y grows upwards as on a map.
''' </summary>
Public Class GraficaWELTEZO
    Public Enum TipoPoint
        pCircle
    End Enum

    Public BM As Bitmap
    Private mvarXmin, mvarXmax, mvarYmin, mvarYmax As Double
    Private mvarWidth, mvarHeight As Integer
    Private mvarFondo As Color
    Private mvarFuente As Font
    Private mvarColores As ColorStructure = ColorStructure.DefaultStructure(255)

    Public Sub New()
    End Sub

    Public Sub New(ByVal zoom As BoundingBox, ByVal width As Integer, ByVal height As Integer, ByVal fondo As Color, ByVal fuente As Font)
        Me.New(zoom.Xmin, zoom.Xmax, zoom.Ymin, zoom.Ymax, width, height, fondo, fuente)
    End Sub

    Public Sub New(ByVal xmin As Double, ByVal xmax As Double, ByVal ymin As Double, ByVal ymax As Double,
                   ByVal width As Integer, ByVal height As Integer, ByVal fondo As Color, ByVal fuente As Font)
        mvarXmin = xmin : mvarXmax = xmax : mvarYmin = ymin : mvarYmax = ymax
        mvarWidth = width : mvarHeight = height
        mvarFondo = fondo : mvarFuente = fuente
        BM = New Bitmap(width, height)
        ClearBM()
    End Sub

#Region "Escalas"
    ''' <summary>
    ''' Logical window as the VB6 picture box scale: Left = Xmin, Top = Ymax, and a negative
    ''' Height (Ymin - Ymax), so pixel = (coordinate - Left or Top) * EscalaPixels / EscalaLogica.
    ''' </summary>
    Public ReadOnly Property EscalaLogica() As RectangleF
        Get
            Return New RectangleF(CSng(mvarXmin), CSng(mvarYmax), CSng(mvarXmax - mvarXmin), CSng(mvarYmin - mvarYmax))
        End Get
    End Property

    Public ReadOnly Property EscalaPixels() As Rectangle
        Get
            Return New Rectangle(0, 0, mvarWidth, mvarHeight)
        End Get
    End Property

    Public Function LogToPix(ByVal x As Double, ByVal y As Double) As Point
        Return Point.Round(Pix(x, y))
    End Function

    Public Function PixToLogX(ByVal px As Double) As Double
        Return mvarXmin + px * (mvarXmax - mvarXmin) / mvarWidth
    End Function

    Public Function PixToLogY(ByVal py As Double) As Double
        Return mvarYmax - py * (mvarYmax - mvarYmin) / mvarHeight
    End Function

    Private Function Pix(ByVal x As Double, ByVal y As Double) As PointF
        Return New PointF(CSng((x - mvarXmin) * mvarWidth / (mvarXmax - mvarXmin)),
                          CSng((mvarYmax - y) * mvarHeight / (mvarYmax - mvarYmin)))
    End Function

    ''' <summary>
    ''' Colour of z on the canvas' colour scale, from Amin to Amax.
    ''' </summary>
    Public Function SacaColor(ByVal z As Double, ByVal Amax As Double, ByVal Amin As Double) As Color
        Return mvarColores.GetColor(z, Amax, Amin)
    End Function
#End Region

#Region "Bitmap"
    Public Sub ClearBM()
        If BM Is Nothing Then Exit Sub
        Using g As Graphics = Graphics.FromImage(BM)
            g.Clear(mvarFondo)
        End Using
    End Sub

    ''' <summary>
    ''' Shows BM in the picture box (an empty canvas clears it) when the message loop next paints:
    ''' under Mono an immediate Refresh is lost when the same handler refills the form's other controls.
    ''' </summary>
    Public Sub DibujaAPictureBox(ByVal pic As PictureBox)
        pic.Image = BM
        pic.Invalidate()
    End Sub

    Private Function Lapiz(ByVal c As Color, ByVal ancho As Single, ByVal estilo As DashStyle) As Pen
        Dim p As New Pen(c, ancho)
        p.DashStyle = estilo
        Return p
    End Function
#End Region

#Region "Dibujo"
    Public Sub DibujaLinea(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double,
                           ByVal c As Color, ByVal ancho As Single, ByVal estilo As DashStyle)
        Using g As Graphics = Graphics.FromImage(BM), p As Pen = Lapiz(c, ancho, estilo)
            g.DrawLine(p, Pix(x1, y1), Pix(x2, y2))
        End Using
    End Sub

    ''' <summary>
    ''' Open line through the points 1 to n of x() and y() (index 0 is not used); fewer than two draw nothing.
    ''' </summary>
    Public Sub DibujaPolilinea(ByVal x() As Double, ByVal y() As Double, ByVal n As Integer, ByVal c As Color, ByVal ancho As Single)
        If n < 2 Then Exit Sub
        Using g As Graphics = Graphics.FromImage(BM), p As New Pen(c, ancho)
            g.DrawLines(p, Puntos(x, y, n))
        End Using
    End Sub

    Private Function Puntos(ByVal x() As Double, ByVal y() As Double, ByVal n As Integer) As PointF()
        Dim pts(n - 1) As PointF
        For k As Integer = 1 To n
            pts(k - 1) = Pix(x(k), y(k))
        Next
        Return pts
    End Function

    ''' <summary>
    ''' Closed polygon through the points 1 to n of x() and y() (index 0 is not used), outlined
    ''' with lineColor (dashed if discontinua) and, if relleno, filled with fillColor. Fewer than
    ''' two points (a new region has one) draw nothing.
    ''' </summary>
    Public Sub DibujaPoligonoArray(ByVal x() As Double, ByVal y() As Double, ByVal n As Integer, ByVal lineColor As Color, ByVal fillColor As Color,
                                   ByVal ancho As Single, Optional ByVal discontinua As Boolean = False, Optional ByVal relleno As Boolean = False)
        If n < 2 Then Exit Sub
        Dim pts As PointF() = Puntos(x, y, n)
        Using g As Graphics = Graphics.FromImage(BM), p As Pen = Lapiz(lineColor, ancho, If(discontinua, DashStyle.Dash, DashStyle.Solid))
            If relleno Then
                Using b As New SolidBrush(fillColor)
                    g.FillPolygon(b, pts)
                End Using
            End If
            g.DrawPolygon(p, pts)
        End Using
    End Sub

    Public Sub DibujaPoligono(ByVal pol As Poligono, ByVal lineColor As Color, ByVal fillColor As Color, ByVal ancho As Single,
                              Optional ByVal discontinua As Boolean = False, Optional ByVal relleno As Boolean = False)
        Dim n As Integer = pol.Nver
        Dim x(n), y(n) As Double
        For k As Integer = 1 To n
            x(k) = pol.Vertice(k).x
            y(k) = pol.Vertice(k).y
        Next
        DibujaPoligonoArray(x, y, n, lineColor, fillColor, ancho, discontinua, relleno)
    End Sub

    ''' <summary>
    ''' Triangle projected on plano (0 or 1: x-y, 2: x-(-z), 3: y-(-z)), as a polygon.
    ''' </summary>
    Public Sub DibujaTriangulo(ByVal T As Triangulo, ByVal plano As Short, ByVal lineColor As Color, ByVal fillColor As Color, ByVal ancho As Single,
                               Optional ByVal discontinua As Boolean = False, Optional ByVal relleno As Boolean = False)
        Dim x(3), y(3) As Double
        For k As Short = 1 To 3
            Select Case plano
                Case 2
                    x(k) = T.Vertice(k).x : y(k) = -T.Vertice(k).z
                Case 3
                    x(k) = T.Vertice(k).y : y(k) = -T.Vertice(k).z
                Case Else
                    x(k) = T.Vertice(k).x : y(k) = T.Vertice(k).y
            End Select
        Next
        DibujaPoligonoArray(x, y, 3, lineColor, fillColor, ancho, discontinua, relleno)
    End Sub

    ''' <summary>
    ''' Outline of a triangle in plan view (x-y).
    ''' </summary>
    Public Sub DibujaTriangulo(ByVal T As Triangulo, ByVal lineColor As Color, ByVal ancho As Single)
        DibujaTriangulo(T, 1, lineColor, lineColor, ancho)
    End Sub

    Public Sub DibujaRectangulo(ByVal xlo As Double, ByVal ylo As Double, ByVal xhi As Double, ByVal yhi As Double, ByVal c As Color)
        DibujaPoligonoArray({0, xlo, xhi, xhi, xlo}, {0, ylo, ylo, yhi, yhi}, 4, c, c, 1)
    End Sub

    ''' <summary>
    ''' Filled dot of the given diameter in pixels centred at (x, y).
    ''' </summary>
    Public Sub DibujaCirculo(ByVal x As Double, ByVal y As Double, ByVal c As Color, ByVal diametro As Integer)
        Dim p As PointF = Pix(x, y)
        Using g As Graphics = Graphics.FromImage(BM), b As New SolidBrush(c)
            g.FillEllipse(b, p.X - diametro / 2.0F, p.Y - diametro / 2.0F, diametro, diametro)
        End Using
    End Sub

    ''' <summary>
    ''' Point marker of the given kind at (x, y): pCircle is a 6-pixel ring.
    ''' </summary>
    Public Sub DibujaCirculo(ByVal x As Double, ByVal y As Double, ByVal c As Color, ByVal tipo As TipoPoint)
        Dim p As PointF = Pix(x, y)
        Using g As Graphics = Graphics.FromImage(BM), l As New Pen(c)
            g.DrawEllipse(l, p.X - 3, p.Y - 3, 6, 6)
        End Using
    End Sub

    ''' <summary>
    ''' Paints each node of the grid as a cell of its colour on escala (from the grid's Zlo to Zhi),
    ''' made transparencia (0 = opaque, 255 = invisible) transparent.
    ''' </summary>
    Public Sub DibujaGRN(ByVal grn As ModGRN, ByVal escala As ColorStructure, ByVal transparencia As Integer)
        Dim dx As Double = (grn.Xhi - grn.Xlo) / Math.Max(grn.Nx - 1, 1)
        Dim dy As Double = (grn.Yhi - grn.Ylo) / Math.Max(grn.Ny - 1, 1)
        Using g As Graphics = Graphics.FromImage(BM), b As New SolidBrush(Color.Black)
            For i As Integer = 1 To grn.Nx
                For j As Integer = 1 To grn.Ny
                    Dim z As Double = CDbl(grn.GetZ(i, j))
                    If Double.IsNaN(z) Then Continue For
                    Dim x As Double = grn.Xlo + (i - 1) * dx, y As Double = grn.Ylo + (j - 1) * dy
                    Dim c As Color = escala.GetColor(z, grn.Zhi, grn.Zlo)
                    b.Color = Color.FromArgb(c.A * (255 - transparencia) \ 255, c)
                    Dim p1 As PointF = Pix(x - dx / 2, y + dy / 2), p2 As PointF = Pix(x + dx / 2, y - dy / 2)
                    g.FillRectangle(b, p1.X, p1.Y, p2.X - p1.X, p2.Y - p1.Y)
                Next
            Next
        End Using
    End Sub
#End Region

#Region "Escalas y letreros"
    ''' <summary>
    ''' Writes coordinate labels from xmin to xmax along the bottom edge. Returns the label step
    ''' (paso), the first labelled value (inicio) and the height in pixels of the label strip (franja).
    ''' </summary>
    Public Sub DibujaEscalaHor(ByVal xmin As Double, ByVal xmax As Double, ByRef paso As Double, ByRef inicio As Double, ByRef franja As Integer)
        paso = PasoEscala(xmin, xmax)
        inicio = Math.Ceiling(xmin / paso) * paso
        franja = CInt(SacaAlturaTexto("0")) + 2
        Dim v As Double = inicio
        Do While v <= xmax
            Dim t As String = Format(v, "0.####")
            DibujaLetrero(t, Pix(v, mvarYmin).X - SacaAnchoTexto(t) / 2, mvarHeight - franja)
            v += paso
        Loop
    End Sub

    ''' <summary>
    ''' Writes coordinate labels from ymin to ymax along the left edge. Returns the label step
    ''' (paso), the first labelled value (inicio) and the width in pixels of the label strip (franja).
    ''' </summary>
    Public Sub DibujaEscalaVer(ByVal ymin As Double, ByVal ymax As Double, ByRef paso As Double, ByRef inicio As Double, ByRef franja As Integer)
        paso = PasoEscala(ymin, ymax)
        inicio = Math.Ceiling(ymin / paso) * paso
        franja = 0
        Dim v As Double = inicio
        Do While v <= ymax
            Dim t As String = Format(v, "0.####")
            DibujaLetrero(t, 2, Pix(mvarXmin, v).Y - SacaAlturaTexto(t) / 2)
            franja = Math.Max(franja, CInt(SacaAnchoTexto(t)) + 4)
            v += paso
        Loop
    End Sub

    ''' <summary>
    ''' Round step (1, 2 or 5 times a power of 10) that gives about five labels from a to b.
    ''' </summary>
    Private Shared Function PasoEscala(ByVal a As Double, ByVal b As Double) As Double
        Dim bruto As Double = Math.Abs(b - a) / 5
        Dim m As Double = 10 ^ Math.Floor(Math.Log10(bruto))
        For Each f As Double In {1, 2, 5}
            If bruto <= f * m Then Return f * m
        Next
        Return 10 * m
    End Function

    ''' <summary>
    ''' Grid lines at the labels of DibujaEscalaHor (x = inicioX + k pasoX) and DibujaEscalaVer
    ''' (y = inicioY + k pasoY), kept off their label strips.
    ''' </summary>
    Public Sub DibujaLineasDeReferencia(ByVal pasoX As Double, ByVal inicioX As Double, ByVal pixX As Integer,
                                        ByVal pasoY As Double, ByVal inicioY As Double, ByVal pixY As Integer,
                                        ByVal c As Color, ByVal ancho As Single, ByVal estilo As DashStyle)
        Using g As Graphics = Graphics.FromImage(BM), p As Pen = Lapiz(c, ancho, estilo)
            Dim v As Double = inicioX
            Do While v <= mvarXmax
                Dim px As Single = Pix(v, 0).X
                g.DrawLine(p, px, 0, px, mvarHeight - pixX)
                v += pasoX
            Loop
            v = inicioY
            Do While v <= mvarYmax
                Dim py As Single = Pix(0, v).Y
                g.DrawLine(p, pixY, py, mvarWidth, py)
                v += pasoY
            Loop
        End Using
    End Sub

    ''' <summary>
    ''' Writes texto in black with its top left corner at pixel (x, y).
    ''' </summary>
    Public Sub DibujaLetrero(ByVal texto As String, ByVal x As Double, ByVal y As Double)
        Using g As Graphics = Graphics.FromImage(BM)
            g.DrawString(texto, mvarFuente, Brushes.Black, CSng(x), CSng(y))
        End Using
    End Sub

    Public Function SacaAnchoTexto(ByVal texto As String) As Single
        Using g As Graphics = Graphics.FromImage(BM)
            Return g.MeasureString(texto, mvarFuente).Width
        End Using
    End Function

    Public Function SacaAlturaTexto(ByVal texto As String) As Single
        Using g As Graphics = Graphics.FromImage(BM)
            Return g.MeasureString(texto, mvarFuente).Height
        End Using
    End Function
#End Region
End Class
