Imports System.Drawing.Drawing2D

''' <summary>
''' A small XY chart (curves and colour grids) drawn into the bitmap BM. Curves are numbered from 1.
''' </summary>
Public Class MiniGRAPH
    ''' <summary>
    ''' Replaced by a new bitmap on each call to DibujaEnBM, so a reference taken earlier keeps
    ''' showing the previous drawing.
    ''' </summary>
    Public BM As Bitmap

    Private mvarCurvas As New List(Of Curva)
    Private mvarMallas As New List(Of Malla)
    Private mvarAnchoMarco As Integer = 1
    Private mvarColorMarco As Color = Color.Black
    Private mvarColorFondo As Color = Color.White
    Private mvarFormatoX As String = "0.0", mvarFormatoY As String = "0.0"
    Private mvarTituloX As String = "", mvarTituloY As String = "", mvarTituloGeneral As String = "", mvarRemark As String = ""
    ''' <summary>
    ''' The defaults give a 0 to 1 range with one division on each axis until SetScale or an
    ''' automatic scale changes them.
    ''' </summary>
    Private mvarXmin As Double = 0, mvarXmax As Double = 1, mvarYmin As Double = 0, mvarYmax As Double = 1
    Private mvarNx As Integer = 1, mvarNy As Integer = 1
    ' Scale and plot area of the drawing under way
    Private mvarLogX, mvarLogY As Boolean
    Private mvarArea As Rectangle

    Public Sub New()
    End Sub

    ''' <param name="anchoMarco">Line width of the frame</param>
    ''' <param name="colorMarco">Colour of the frame, axes labels and titles</param>
    ''' <param name="colorFondo">Background colour</param>
    ''' <param name="formatoX">Format (as in Format) of the X labels</param>
    Public Sub New(ByVal anchoMarco As Integer, ByVal colorMarco As Color, ByVal colorFondo As Color, ByVal formatoX As String, ByVal formatoY As String, ByVal tituloX As String, ByVal tituloY As String)
        mvarAnchoMarco = anchoMarco
        mvarColorMarco = colorMarco
        mvarColorFondo = colorFondo
        mvarFormatoX = formatoX
        mvarFormatoY = formatoY
        mvarTituloX = tituloX
        mvarTituloY = tituloY
    End Sub

    Public Sub AddCurva(ByVal c As Curva)
        mvarCurvas.Add(c)
    End Sub

    ''' <summary>Adds a curve made of points 1 to UBound(x) of the arrays.</summary>
    Public Sub AddCurva(ByVal ancho As Integer, ByVal color As Color, ByVal x() As Double, ByVal y() As Double)
        Dim c As New Curva(ancho, color)
        c.SetValues(x, y, 0)
        mvarCurvas.Add(c)
    End Sub

    Public Sub AddMalla(ByVal m As Malla)
        mvarMallas.Add(m)
    End Sub

    Public ReadOnly Property Curve(ByVal i As Integer) As Curva
        Get
            Return mvarCurvas(i - 1)
        End Get
    End Property

    Public ReadOnly Property NumCurvas As Integer
        Get
            Return mvarCurvas.Count
        End Get
    End Property

    ''' <summary>Fixed scale used by the axes drawn without automatic scale; nx and ny are numbers of divisions.</summary>
    Public Sub SetScale(ByVal xmin As Double, ByVal xmax As Double, ByVal nx As Integer, ByVal ymin As Double, ByVal ymax As Double, ByVal ny As Integer)
        ' Only the automatic-scale flags of DibujaEnBM decide whether these values are used; the
        ' divisions nx and ny set how many reference lines are drawn.
        mvarXmin = xmin : mvarXmax = xmax : mvarNx = nx
        mvarYmin = ymin : mvarYmax = ymax : mvarNy = ny
    End Sub

    Public Sub setTituloGeneral(ByVal titulo As String)
        mvarTituloGeneral = titulo
    End Sub

    Public Sub setTitutloX(ByVal titulo As String)
        mvarTituloX = titulo
    End Sub

    ''' <summary>A note written under the general title.</summary>
    Public Sub SetRemark(ByVal remark As String)
        mvarRemark = remark
    End Sub

    ''' <summary>
    ''' The chart takes the client size and font of the picture box; Refresh makes the new image
    ''' show at once.
    ''' </summary>
    Public Sub DibujaENPictureBox(ByVal pic As PictureBox, ByVal autoX As Boolean, ByVal autoY As Boolean, ByVal logX As Boolean, ByVal logY As Boolean)
        DibujaEnBM(pic.ClientSize.Width, pic.ClientSize.Height, pic.Font, autoX, autoY, logX, logY)
        pic.Image = BM
        pic.Refresh()
    End Sub

    ''' <summary>
    ''' Draws the chart into a new BM of width x height. An axis with automatic scale takes the range
    ''' of the curves; otherwise the one given to SetScale. A log axis leaves out the points at or
    ''' below zero.
    ''' </summary>
    Public Sub DibujaEnBM(ByVal width As Integer, ByVal height As Integer, ByVal fuente As Font, ByVal autoX As Boolean, ByVal autoY As Boolean, ByVal logX As Boolean, ByVal logY As Boolean)
        ' Starts from the SetScale values; Escala overwrites them through its ByRef arguments for
        ' each automatic axis.
        Dim x0 As Double = mvarXmin, x1 As Double = mvarXmax, y0 As Double = mvarYmin, y1 As Double = mvarYmax
        Dim nx As Integer = mvarNx, ny As Integer = mvarNy
        If autoX Then Escala(True, logX, x0, x1, nx)
        If autoY Then Escala(False, logY, y0, y1, ny)
        mvarLogX = logX : mvarLogY = logY
        ' From here on the bounds of a log axis are exponents of ten, so sx, sy and the division
        ' steps are in decades.
        If logX Then x0 = Math.Log10(x0) : x1 = Math.Log10(x1)
        If logY Then y0 = Math.Log10(y0) : y1 = Math.Log10(y1)

        ' Math.Max keeps the bitmap at least 1 by 1 pixel, since a Bitmap cannot be built with a
        ' zero size.
        BM = New Bitmap(Math.Max(width, 1), Math.Max(height, 1))
        Using g As Graphics = Graphics.FromImage(BM), pincel As New SolidBrush(mvarColorMarco)
            g.Clear(mvarColorFondo)
            g.SmoothingMode = SmoothingMode.AntiAlias
            ' h, the height of one text line, is the unit for every margin, legend row and title
            ' line below.
            Dim h As Integer = CInt(Math.Ceiling(g.MeasureString("0", fuente).Height))
            Dim anchoY As Single = Math.Max(g.MeasureString(Etiqueta(y0, logY, mvarFormatoY), fuente).Width, g.MeasureString(Etiqueta(y1, logY, mvarFormatoY), fuente).Width)
            ' Top margin is half a line plus one line per title or remark; with h = 15 and only a
            ' general title, 7 + 15 = 22 pixels.
            Dim arriba As Integer = h \ 2 + If(mvarTituloGeneral <> "", h, 0) + If(mvarRemark <> "", h, 0)
            Dim izq As Integer = CInt(anchoY) + If(mvarTituloY <> "", h, 0) + 8
            Dim abajo As Integer = h + If(mvarTituloX <> "", h, 0) + 6
            ' Right margin leaves room for half of the last X label, which is centred on the
            ' frame's right edge.
            Dim der As Integer = CInt(g.MeasureString(Etiqueta(x1, logX, mvarFormatoX), fuente).Width / 2) + 4
            mvarArea = New Rectangle(izq, arriba, Math.Max(width - izq - der, 1), Math.Max(height - arriba - abajo, 1))

            ' Grids are painted cell by cell: Nx by Ny equal cells over the grid's extent; blank nodes stay unpainted
            Dim sx As Double = mvarArea.Width / (x1 - x0), sy As Double = mvarArea.Height / (y1 - y0)
            For Each m As Malla In mvarMallas
                Dim gr = m.mvarGrid
                ' Cell size in data units; with Xlo 0, Xhi 10 and Nx 5, dx is 2 and cell i = 1
                ' spans 0 to 2.
                Dim dx As Double = (gr.Xhi - gr.Xlo) / gr.Nx, dy As Double = (gr.Yhi - gr.Ylo) / gr.Ny
                For i As Integer = 1 To gr.Nx
                    For j As Integer = 1 To gr.Ny
                        Dim px0 As Single = PixelX(gr.Xlo + (i - 1) * dx, x0, sx), px1 As Single = PixelX(gr.Xlo + i * dx, x0, sx)
                        ' Y pixels grow downward, so the cell's upper edge j * dy gives py0, the
                        ' top of the rectangle.
                        Dim py0 As Single = PixelY(gr.Ylo + j * dy, y0, sy), py1 As Single = PixelY(gr.Ylo + (j - 1) * dy, y0, sy)
                        If Not Double.IsNaN(gr.GetZ(i, j)) Then
                            Using b As New SolidBrush(m.mvarColores.GetColor(gr.GetZ(i, j), gr.Zhi, gr.Zlo))
                                g.FillRectangle(b, px0, py0, px1 - px0, py1 - py0)
                            End Using
                        End If
                    Next
                Next
            Next

            ' Reference lines and labels at the divisions (one per decade on a log axis)
            Using lineas As New Pen(Color.Gray, 1)
                lineas.DashStyle = DashStyle.Dot
                ' The nx + 1 lines include both ends; on an automatic log axis x0 and x1 are whole
                ' decades and nx = x1 - x0, so lo 0.1 and hi 100 give lines at -1, 0, 1 and 2,
                ' labelled 0.1, 1, 10 and 100.
                For k As Integer = 0 To nx
                    Dim v As Double = x0 + k * (x1 - x0) / nx
                    Dim p As Single = CSng(mvarArea.Left + k * mvarArea.Width / nx)
                    g.DrawLine(lineas, p, mvarArea.Top, p, mvarArea.Bottom)
                    Dim s As String = Etiqueta(v, logX, mvarFormatoX)
                    g.DrawString(s, fuente, pincel, p - g.MeasureString(s, fuente).Width / 2, mvarArea.Bottom + 3)
                Next
                For k As Integer = 0 To ny
                    Dim v As Double = y0 + k * (y1 - y0) / ny
                    Dim p As Single = CSng(mvarArea.Bottom - k * mvarArea.Height / ny)
                    g.DrawLine(lineas, mvarArea.Left, p, mvarArea.Right, p)
                    Dim s As String = Etiqueta(v, logY, mvarFormatoY)
                    ' The label is right-aligned 3 pixels left of the frame and centred vertically
                    ' on its line.
                    g.DrawString(s, fuente, pincel, mvarArea.Left - 3 - g.MeasureString(s, fuente).Width, p - h / 2)
                Next
            End Using

            ' Curves, broken where a point cannot be placed on a log axis
            g.SetClip(mvarArea)
            ' The clip set above keeps curve parts outside the scale from drawing over the margins
            ' and labels.
            For Each c As Curva In mvarCurvas
                Using lapiz As New Pen(c.mvarColor, c.mvarAncho)
                    Dim tramo As New List(Of PointF)
                    ' The extra pass past the last point always takes the Else branch, so the last
                    ' run of points is drawn; a run needs two points, so a lone valid point
                    ' between skipped ones is not drawn.
                    For i As Integer = 1 To c.NumPuntos + 1
                        If i <= c.NumPuntos AndAlso Not ((logX And c.X(i) <= 0) Or (logY And c.Y(i) <= 0)) Then
                            Dim vx As Double = If(logX, Math.Log10(c.X(i)), c.X(i)), vy As Double = If(logY, Math.Log10(c.Y(i)), c.Y(i))
                            ' Curve points are placed directly, without the clamping of PixelX and
                            ' PixelY.
                            tramo.Add(New PointF(CSng(mvarArea.Left + (vx - x0) * sx), CSng(mvarArea.Bottom - (vy - y0) * sy)))
                        Else
                            If tramo.Count > 1 Then g.DrawLines(lapiz, tramo.ToArray)
                            tramo.Clear()
                        End If
                    Next
                End Using
            Next
            g.ResetClip()

            ' Names of the named curves, top right inside the frame
            Dim fila As Single = mvarArea.Top + 2
            For Each c As Curva In mvarCurvas
                If c.Name <> "" Then
                    Dim w As Single = g.MeasureString(c.Name, fuente).Width
                    Using lapiz As New Pen(c.mvarColor, c.mvarAncho)
                        g.DrawLine(lapiz, mvarArea.Right - w - 24, fila + h / 2.0F, mvarArea.Right - w - 6, fila + h / 2.0F)
                    End Using
                    g.DrawString(c.Name, fuente, pincel, mvarArea.Right - w - 4, fila)
                    fila += h
                End If
            Next

            ' The frame is drawn after grids and curves so they cannot cover it.
            Using marco As New Pen(mvarColorMarco, mvarAnchoMarco)
                g.DrawRectangle(marco, mvarArea)
            End Using

            ' Titles and remark
            Dim formato As New StringFormat With {.Alignment = StringAlignment.Center}
            Dim linea As Single = 2
            ' With centred alignment the x coordinate is the centre of the text; the remark goes
            ' one line below the title, or at the top if there is no title.
            If mvarTituloGeneral <> "" Then g.DrawString(mvarTituloGeneral, fuente, pincel, width / 2.0F, linea, formato) : linea += h
            If mvarRemark <> "" Then g.DrawString(mvarRemark, fuente, pincel, width / 2.0F, linea, formato)
            If mvarTituloX <> "" Then g.DrawString(mvarTituloX, fuente, pincel, mvarArea.Left + mvarArea.Width / 2.0F, mvarArea.Bottom + h + 4, formato)
            If mvarTituloY <> "" Then
                ' The origin is moved to the left edge at mid-height and rotated so the Y title
                ' reads upward, centred on the plot; ResetTransform restores plain coordinates.
                g.TranslateTransform(2, mvarArea.Top + mvarArea.Height / 2.0F)
                g.RotateTransform(-90)
                g.DrawString(mvarTituloY, fuente, pincel, 0, 0, formato)
                g.ResetTransform()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Takes a data value, not an exponent, because grid edges are in data units; the clamp turns
    ''' far-off values, or Log10 of zero (negative infinity), into ±30000 so the rectangle fill gets
    ''' finite coordinates.
    ''' </summary>
    Private Function PixelX(ByVal x As Double, ByVal x0 As Double, ByVal sx As Double) As Single
        If mvarLogX Then x = Math.Log10(x)
        Return CSng(Math.Max(Math.Min(mvarArea.Left + (x - x0) * sx, 30000), -30000))
    End Function

    Private Function PixelY(ByVal y As Double, ByVal y0 As Double, ByVal sy As Double) As Single
        If mvarLogY Then y = Math.Log10(y)
        Return CSng(Math.Max(Math.Min(mvarArea.Bottom - (y - y0) * sy, 30000), -30000))
    End Function

    Private Shared Function Etiqueta(ByVal v As Double, ByVal logaritmica As Boolean, ByVal formato As String) As String
        ' On a log axis v is an exponent, turned back into the data value, so -1 becomes 0.1.
        If logaritmica Then v = 10 ^ v
        ' A division value left just off zero by the step arithmetic is printed as zero.
        If Math.Abs(v) < 1.0E-12 Then v = 0
        Return Format(v, formato)
    End Function

    ''' <summary>
    ''' Range and divisions of an axis from its curves' values: whole decades on a log axis, steps of
    ''' 1, 2 or 5 times a power of ten (about five of them) on a linear one.
    ''' </summary>
    Private Sub Escala(ByVal enX As Boolean, ByVal logaritmica As Boolean, ByRef lo As Double, ByRef hi As Double, ByRef n As Integer)
        ' Starting from the opposite extremes lets the first accepted value set both; on a log
        ' axis only positive values are accepted.
        Dim vmin As Double = Double.MaxValue, vmax As Double = Double.MinValue
        For Each c As Curva In mvarCurvas
            For i As Integer = 1 To c.NumPuntos
                Dim v As Double = If(enX, c.X(i), c.Y(i))
                If Not logaritmica Or v > 0 Then vmin = Math.Min(vmin, v) : vmax = Math.Max(vmax, v)
            Next
        Next
        ' With no accepted value vmin is still above vmax, so a 1 to 10 log range or a 0 to 1
        ' linear range is used.
        If vmin > vmax Then vmin = If(logaritmica, 1, 0) : vmax = If(logaritmica, 10, 1)
        If logaritmica Then
            ' Values from 0.3 to 250 give decades -1 and 3: lo 0.1, hi 1000 and 4 divisions.
            Dim d0 As Integer = CInt(Math.Floor(Math.Log10(vmin))), d1 As Integer = CInt(Math.Ceiling(Math.Log10(vmax)))
            ' When every value is the same power of ten, such as only 10, d0 = d1 = 1, so one
            ' decade is added: 10 to 100.
            If d1 <= d0 Then d1 = d0 + 1
            lo = 10 ^ d0 : hi = 10 ^ d1 : n = d1 - d0
        Else
            ' A single repeated value is widened by half its size each way, so 4 gives 2 to 6 and
            ' 0 gives -1 to 1.
            If vmax = vmin Then vmin -= If(vmin = 0, 1, Math.Abs(vmin) / 2) : vmax += If(vmax = 0, 1, Math.Abs(vmax) / 2)
            ' For 0 to 37, (37 - 0) / 5 = 7.4 gives paso 1; factors 1, 2 and 5 leave more than 6
            ' steps, so paso becomes 10, giving lo 0, hi 40 and n 4.
            Dim paso As Double = 10 ^ Math.Floor(Math.Log10((vmax - vmin) / 5))
            For Each f As Double In {1, 2, 5, 10}
                If (vmax - vmin) / (paso * f) <= 6 Then paso *= f : Exit For
            Next
            lo = Math.Floor(vmin / paso) * paso : hi = Math.Ceiling(vmax / paso) * paso
            ' Rounding absorbs floating-point error in the division so n is the whole count of
            ' steps.
            n = CInt(Math.Round((hi - lo) / paso))
        End If
    End Sub
End Class
