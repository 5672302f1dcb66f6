' Holds one scenario of values at scattered points: X and Y coordinates for points grouped in
' sections of equal size, and for each point a Z value per intensity and moment, interpolated
' linearly inside triangles. A constructor or Read fills the arrays, and then GeneraCabezas builds
' per-pair headers. PreparaTriangulos then builds the Mahalanobis statistics, a boundary polygon
' and the triangle list, all three of which GetZValueTriangular, DrawBitMap and GetIntensityGrid
' depend on. Write and Read share one binary layout: name, frequency, a header giving point count
' and points per section, coordinates, then Z values. Lookups keep the last hit triangle in a
' field, so successive calls share state.
Imports WELTEZO.FileTypes
Imports Crisis.Geometry
Imports Crisis.Graph2
Imports System.IO

Public Class EscenarioLineal

    ''' <summary>
    ''' One header per intensity and moment pair, indexed from 1; all share the same X/Y bounds and
    ''' 200 by 200 resolution and differ only in Z range.
    ''' </summary>
    Private mvarEncabezado(,) As GridHeader
    Private X() As Double
    Private Y() As Double
    ''' <summary>
    ''' Indexed as (point, intensity, moment), each from 1; index 0 along every dimension is unused,
    ''' so UBound gives the counts.
    ''' </summary>
    Private Z(,,) As Double
    ''' <summary>
    ''' Points per section; point j of section i sits at index (i - 1) * this + j.
    ''' </summary>
    Private mvarNPorSeccion As Integer
    Private mvarFrequency As Double
    Private mvarName As String
    ''' <summary>
    ''' Boundary of the sectioned point layout; GetZValueTriangular rejects positions outside it.
    ''' </summary>
    Public PolGen As New Crisis.Geometry.Poligono(0)
    ''' <summary>
    ''' Each item is an Integer(3) whose entries 1 to 3 are point indices; entry 0 is unused.
    ''' </summary>
    Public Triangulos As New ArrayList
    ''' <summary>
    ''' Zero-based index of the triangle where the last lookup succeeded; searches start there
    ''' because nearby positions usually fall in the same or a neighbouring triangle.
    ''' </summary>
    Private mvarUltimoTriangulo As Integer
    Private MuX As Double
    Private MuY As Double
    Private Sx As Double
    Private Sy As Double
    Private Ro As Double
    ''' <summary>
    ''' Inverse covariance matrix of the point coordinates, used by Eta; only indices 1 and 2 are
    ''' used.
    ''' </summary>
    Private H(2, 2) As Double
    ''' <summary>
    ''' Largest Eta over all points; positions further out are rejected before the polygon test.
    ''' </summary>
    Private mvarEtamax As Double

    ReadOnly Property Frecuencia() As Double
        Get
            Frecuencia = mvarFrequency
        End Get
    End Property

    ReadOnly Property Name() As String
        Get
            Name = mvarName
        End Get
    End Property

    Public Sub Close()

        ' Leaves single-element arrays rather than Nothing, so the count properties then return 0.
        ReDim X(0), Y(0), Z(0, 0, 0)
        Triangulos.Clear()
        ReDim mvarEncabezado(0, 0)
    End Sub

    ''' <summary>
    ''' Sizes Z for the given counts with no points, so NumIntensities and NumMoments are valid
    ''' before Read or GetLengthNextScenario; no triangles are prepared.
    ''' </summary>
    Public Sub New(ByVal numInt As Integer, ByVal numMom As Integer)

        ReDim X(0), Y(0), Z(0, numInt, numMom)
        ReDim mvarEncabezado(numInt, numMom)
        PolGen = New Crisis.Geometry.Poligono(0)
    End Sub

    Public Sub New(ByVal newX() As Double, ByVal newY() As Double, ByVal newZ(,,) As Double, ByVal newPuntosPorSeccion As Integer, ByVal newFrequency As Double, ByVal newName As String)

        Dim Neta, Nintensidades, Nmomentos As Integer

        mvarFrequency = newFrequency
        mvarName = newName

        ' Upper bounds of newZ are taken as counts because index 0 is unused; newX and newY must
        ' have at least Neta + 1 elements.
        Neta = UBound(newZ, 1)
        Nintensidades = UBound(newZ, 2)
        Nmomentos = UBound(newZ, 3)

        ReDim X(Neta), Y(Neta), Z(Neta, Nintensidades, Nmomentos)

        For i = 1 To Neta
            X(i) = newX(i)
            Y(i) = newY(i)
            For j = 1 To Nintensidades
                For k = 1 To Nmomentos
                    Z(i, j, k) = newZ(i, j, k)
                Next k
            Next j

        Next i

        ' Headers need only the arrays, but points per section and PolGen must be set before
        ' PreparaTriangulos, which uses both.
        GeneraCabezas()
        mvarNPorSeccion = newPuntosPorSeccion
        PolGen = New Crisis.Geometry.Poligono(0)
        PreparaTriangulos()
    End Sub

    ''' <summary>
    ''' Scans every point once for shared X/Y bounds and per intensity-moment Z bounds; the 1E+20
    ''' seeds are replaced by the first point, so with no points they stay in the headers.
    ''' </summary>
    Private Sub GeneraCabezas()
        Dim Nintensidades, Nmomentos As Integer
        Dim Xmin, Ymin, Xmax, Ymax As Double
        Dim tempZmin(,) As Double
        Dim tempZmax(,) As Double

        Nintensidades = NumIntensities()
        Nmomentos = NumMoments()
        Xmin = 1.0E+20
        Ymin = 1.0E+20
        Xmax = -1.0E+20
        Ymax = -1.0E+20

        ReDim tempZmin(Nintensidades, Nmomentos), tempZmax(Nintensidades, Nmomentos)
        For p = 1 To Nintensidades
            For q = 1 To Nmomentos
                tempZmin(p, q) = 1.0E+20
                tempZmax(p, q) = -1.0E+20
            Next q
        Next p

        For i = 1 To NumPuntos()
            Xmin = Math.Min(Xmin, X(i))
            Xmax = Math.Max(Xmax, X(i))
            Ymin = Math.Min(Ymin, Y(i))
            Ymax = Math.Max(Ymax, Y(i))
            For j = 1 To Nintensidades
                For k = 1 To Nmomentos
                    tempZmax(j, k) = Math.Max(tempZmax(j, k), Z(i, j, k))
                    tempZmin(j, k) = Math.Min(tempZmin(j, k), Z(i, j, k))
                Next k
            Next j
        Next i

        ReDim mvarEncabezado(Nintensidades, Nmomentos)

        For p = 1 To Nintensidades
            For q = 1 To Nmomentos
                ' Both grid dimensions use Nx(), 200, so every header describes a 200 by 200 grid
                ' over the points' bounding box.
                mvarEncabezado(p, q) = New GridHeader(Nx(), Nx(), Xmin, Xmax, Ymin, Ymax, tempZmin(p, q), tempZmax(p, q))
            Next q
        Next p
    End Sub

    Default ReadOnly Property ValorZ(ByVal index As Integer, ByVal numInt As Integer, ByVal numMom As Integer) As Double
        Get
            ValorZ = Z(index, numInt, numMom)
        End Get
    End Property

    ReadOnly Property ArregloX() As Double()
        Get
            Return X
        End Get
    End Property

    ReadOnly Property ArregloY() As Double()
        Get
            Return Y
        End Get
    End Property

    ReadOnly Property ArregloZ() As Double(,,)
        Get
            Return Z
        End Get
    End Property

    Public Function CurrentScenarioHeader(ByVal numIntensity As Integer, ByVal numMoment As Integer) As GridHeader
        CurrentScenarioHeader = mvarEncabezado(numIntensity, numMoment)
    End Function

    ''' <summary>
    ''' Colours each pixel by its interpolated Z, scaled between the header's Z limits for this
    ''' intensity and moment; pixels where the lookup gives NaN keep their previous colour. Every
    ''' triangle is then outlined.
    ''' </summary>
    Public Sub DrawBitMap(ByRef g As Crisis.Graph2.GraficaWELTEZO, ByVal numIntensity As Integer, ByVal numMoment As Integer, ByVal colorStr As ColorStructure)

        Dim gh As GridHeader
        ' This local shadows the Z field inside this method; the field is still read through
        ' GetZValueTriangular.
        Dim Z As Double
        Dim P As New PointType
        Dim color As System.Drawing.Color
        Dim triangulo As Triangulo

        If g.BM Is Nothing Then
            g.BM = New System.Drawing.Bitmap(g.EscalaPixels.Width, g.EscalaPixels.Height)
        End If

        gh = CurrentScenarioHeader(numIntensity, numMoment)

        ' Pixels are scanned column by column, so consecutive lookups are neighbours and the
        ' cached triangle often hits at once.
        For i = 0 To g.EscalaPixels.Width - 1
            For j = 0 To g.EscalaPixels.Height - 1
                P.x = g.PixToLogX(i)
                P.y = g.PixToLogY(j)
                Z = GetZValueTriangular(P, numIntensity, numMoment)

                If Not Double.IsNaN(Z) Then
                    color = colorStr.GetColor(Z, gh.Zhi, gh.Zlo)
                    g.BM.SetPixel(i, j, color)
                End If
            Next j
        Next i

        For i = 0 To Triangulos.Count - 1
            ' Outlines are built from intensity 1 and moment 1 whatever pair was drawn above.
            triangulo = GetTriangulo(i, 1, 1)
            g.DibujaTriangulo(triangulo, System.Drawing.Color.Gainsboro, 1)
        Next i
    End Sub

    ''' <summary>
    ''' Resamples the triangulated surface on the header's regular grid; grid is redimensioned to
    ''' (Nx, Ny), filled from index 1, and holds NaN where a node lies outside the points' domain.
    ''' </summary>
    Public Sub GetIntensityGrid(ByRef grid(,) As Double, ByVal numIntensity As Integer, ByVal numMoment As Integer)

        Dim gh As GridHeader
        Dim P As PointType

        gh = mvarEncabezado(numIntensity, numMoment)

        ReDim grid(gh.Nx, gh.Ny)

        For i = 1 To gh.Nx
            For j = 1 To gh.Ny
                P = gh.GetCoordinates(i, j)
                grid(i, j) = GetZValueTriangular(P, numIntensity, numMoment)
            Next j
        Next i
    End Sub

    ReadOnly Property NumIntensities() As Integer
        Get
            If Z Is Nothing Then
                NumIntensities = 0
            Else
                NumIntensities = UBound(Z, 2)
            End If
        End Get
    End Property

    ReadOnly Property NumMoments() As Integer
        Get
            If Z Is Nothing Then
                NumMoments = 0
            Else
                NumMoments = UBound(Z, 3)
            End If
        End Get
    End Property


    ''' <summary>
    ''' Layout: name, frequency, a GridHeader whose Nx is the point count and Ny the points per
    ''' section, Nx pairs of X,Y doubles, then Z doubles with point varying fastest, then moment,
    ''' then intensity. Intensity and moment counts are not in the stream and must match those
    ''' written.
    ''' </summary>
    Public Sub Read(ByRef fs As System.IO.FileStream, ByVal numIntensities As Integer, ByVal numMoments As Integer)

        ' The reader is not disposed, because disposing it would close fs before the following
        ' scenarios are read.
        Dim br As New System.IO.BinaryReader(fs)

        Dim Encabezado As GridHeader
        Dim Neta As Integer

        mvarName = br.ReadString

        mvarFrequency = br.ReadDouble

        Encabezado = GridHeader.Read(fs)

        mvarNPorSeccion = Encabezado.Ny
        Neta = Encabezado.Nx

        ReDim X(Neta), Y(Neta), Z(Neta, numIntensities, numMoments)

        For i = 1 To Neta
            X(i) = br.ReadDouble()
            Y(i) = br.ReadDouble()
        Next i

        For i = 1 To numIntensities
            For k = 1 To numMoments
                For j = 1 To Neta
                    Z(j, i, k) = br.ReadDouble()
                Next j
            Next k
        Next i

        GeneraCabezas()
        PreparaTriangulos()
    End Sub

    ''' <summary>
    ''' Writes the layout Read expects; only the (1,1) header supplies the stored bounds and Z
    ''' range. Point count and points per section go out as Short, so values above 32767 raise an
    ''' overflow.
    ''' </summary>
    Public Sub Write(ByRef fs As System.IO.FileStream)

        Dim bw As New BinaryWriter(fs)
        Dim enc As GridHeader

        bw.Write(mvarName)

        bw.Write(mvarFrequency)
        enc = mvarEncabezado(1, 1)

        bw.Write(ModGRN.getID(VersionesGRNSoportadas.Surfer6))
        bw.Write(CShort(NumPuntos()))
        bw.Write(CShort(mvarNPorSeccion))
        bw.Write(enc.Xlo)
        bw.Write(enc.Xhi)
        bw.Write(enc.Ylo)
        bw.Write(enc.Yhi)
        bw.Write(enc.Zlo)
        bw.Write(enc.Zhi)
        enc = Nothing

        For i = 1 To NumPuntos()
            bw.Write(X(i))
            bw.Write(Y(i))
        Next i

        ' The loop order intensity, moment, point must stay the same as in Read.
        For k = 1 To NumIntensities()
            For j = 1 To NumMoments()
                For i = 1 To NumPuntos()
                    bw.Write(Z(i, k, j))
                Next i
            Next j
        Next k

    End Sub

    ReadOnly Property NumPuntos() As Integer
        Get
            If X Is Nothing Then
                NumPuntos = 0
            Else
                NumPuntos = UBound(X)
            End If
        End Get
    End Property

    ReadOnly Property NumPuntosPorSeccion() As Integer
        Get
            Return mvarNPorSeccion
        End Get
    End Property

    ''' <summary>
    ''' First computes the coordinate means, standard deviations and correlation, giving H as the
    ''' inverse covariance so that Eta is a Mahalanobis distance. Then traces the polygon around the
    ''' sectioned layout, and finally splits each cell between adjacent sections and adjacent points
    ''' into two triangles.
    ''' </summary>
    Private Sub PreparaTriangulos()

        Dim sumX As Double
        Dim sumY As Double
        Dim sumXX As Double
        Dim sumYY As Double
        Dim sumXY As Double
        Dim i As Integer
        Dim NumPts As Integer
        Dim Eta As Double
        Dim index As Integer

        sumY = 0.0#
        sumX = 0.0#
        sumXX = 0.0#
        sumYY = 0.0#
        sumXY = 0.0#

        NumPts = NumPuntos()
        For i = 1 To NumPts
            sumX += X(i)
            sumY += Y(i)
            sumXY += X(i) * Y(i)
            sumXX += X(i) * X(i)
            sumYY += Y(i) * Y(i)
        Next i

        MuX = sumX / NumPts
        MuY = sumY / NumPts

        Sx = Math.Sqrt(sumXX / NumPts - MuX * MuX)
        Sy = Math.Sqrt(sumYY / NumPts - MuY * MuY)

        Ro = (sumXY / NumPts - MuX * MuY) / (Sx * Sy)

        Dim R22 As Double

        ' R22 is Ro^2 - 1, the negative of 1 - Ro^2, which is why H(1,1) and H(2,2) carry a minus
        ' sign; H(1,1) equals 1 / (Sx^2 (1 - Ro^2)).
        R22 = -1.0# + Ro ^ 2.0#
        H(1, 1) = -1.0# / (Sx ^ 2.0# * R22)
        H(1, 2) = Ro / (Sx * Sy * R22)
        H(2, 1) = H(1, 2)
        H(2, 2) = -1.0# / (Sy ^ 2.0# * R22)

        mvarEtamax = 0

        For i = 1 To NumPts
            Eta = Me.Eta(X(i), Y(i))
            mvarEtamax = Math.Max(mvarEtamax, Eta)
        Next i

        PolGen.Clear()

        index = 0
        ' Integer division: with 23 points and 5 per section, MaxSeccion is 4 and points 21 to 23
        ' stay out of the polygon and triangles.
        Dim MaxSeccion As Integer = NumPuntos() \ mvarNPorSeccion
        ' Walks the perimeter: first point of every section, across the last section, last point
        ' of every section backwards, then back across the first section, adding each corner once.
        For j1 = 1 To MaxSeccion
            index += 1
            PolGen.AddVertice(index, Me.GetValueLinealIJ(j1, 1))
        Next j1
        For j2 = 2 To mvarNPorSeccion - 1
            index += 1
            PolGen.AddVertice(index, Me.GetValueLinealIJ(MaxSeccion, j2))
        Next j2
        For j1 = MaxSeccion To 1 Step -1
            index += 1
            PolGen.AddVertice(index, Me.GetValueLinealIJ(j1, mvarNPorSeccion))
        Next j1
        For j2 = mvarNPorSeccion - 1 To 2 Step -1
            index += 1
            PolGen.AddVertice(index, Me.GetValueLinealIJ(1, j2))
        Next j2

        Triangulos.Clear()

        ' Each cell (j1, j2)-(j3, j4) is split along the diagonal from (j1, j4) to (j3, j2); 4
        ' sections of 5 points give 2 * 3 * 4 = 24 triangles.
        For j1 = 1 To MaxSeccion - 1
            Dim j3 = j1 + 1
            For j2 = 1 To mvarNPorSeccion - 1
                Dim j4 = j2 + 1
                Dim triangulo1(3) As Integer
                Dim triangulo2(3) As Integer
                triangulo1(1) = GetIndiceLinealIJ(j1, j2)
                triangulo1(2) = GetIndiceLinealIJ(j1, j4)
                triangulo1(3) = GetIndiceLinealIJ(j3, j2)
                triangulo2(1) = GetIndiceLinealIJ(j3, j2)
                triangulo2(2) = GetIndiceLinealIJ(j3, j4)
                triangulo2(3) = GetIndiceLinealIJ(j1, j4)
                Triangulos.Add(triangulo1)
                Triangulos.Add(triangulo2)
            Next j2
        Next j1
        ' Starting triangle for the next lookup, reset on every rebuild.
        mvarUltimoTriangulo = 1

    End Sub

    ''' <summary>
    ''' Returns sqrt(d' H d), with d the offset from the mean; for uncorrelated coordinates with Sx
    ''' = 2 and Sy = 1, the point (MuX + 2, MuY) gives 1.
    ''' </summary>
    Private Function Eta(ByVal x As Double, ByVal y As Double) As Double

        Dim X1, Y1 As Double

        X1 = x - MuX
        Y1 = y - MuY

        Eta = Math.Sqrt(X1 * (X1 * H(1, 1) + Y1 * H(2, 1)) + Y1 * (X1 * H(1, 2) + Y1 * H(2, 2)))
    End Function

    Private Function GetValueLinealIJ(ByVal ISeccion As Integer, ByVal JPunto As Integer) As PointType

        Dim index As Integer

        ' With 5 points per section, section 3 point 2 is index 12.
        index = (ISeccion - 1) * mvarNPorSeccion + JPunto
        GetValueLinealIJ = New PointType(X(index), Y(index), 0.0#)
    End Function

    Private Function GetIndiceLinealIJ(ByVal ISeccion As Integer, ByVal JPunto As Integer) As Integer

        Return (ISeccion - 1) * mvarNPorSeccion + JPunto
    End Function

    ''' <summary>
    ''' index is zero-based into Triangulos, while the vertex numbers inside it are 1-based into X,
    ''' Y and Z.
    ''' </summary>
    Private Function GetTriangulo(ByVal index As Integer, ByVal numInt As Integer, ByVal numMom As Integer) As Triangulo

        Dim vertices() As Integer
        Dim p1 As PointType
        Dim p2 As PointType
        Dim p3 As PointType

        vertices = Triangulos.Item(index)
        p1 = New PointType(X(vertices(1)), Y(vertices(1)), Z(vertices(1), numInt, numMom))
        p2 = New PointType(X(vertices(2)), Y(vertices(2)), Z(vertices(2), numInt, numMom))
        p3 = New PointType(X(vertices(3)), Y(vertices(3)), Z(vertices(3), numInt, numMom))
        Return Triangulo.LlenaConVertices(p1, p2, p3)
    End Function

    ''' <summary>
    ''' Returns NaN beyond the largest point Eta, outside PolGen, or when no triangle contains the
    ''' position; otherwise returns the containing triangle's interpolated value. Searches outward
    ''' from the cached triangle, alternately delta below and above, until both sides run off the
    ''' list, and caches the triangle found.
    ''' </summary>
    Public Function GetZValueTriangular(ByVal Posicion As PointType, ByVal numIntensity As Integer, ByVal numMoment As Integer) As Double

        Dim triangulo As Triangulo
        Dim delta As Integer
        Dim hastaArriba As Boolean
        Dim hastaAbajo As Boolean
        Dim inferior As Integer
        Dim superior As Integer

        ' The ellipse test comes first so far positions skip the polygon test.
        If Me.Eta(Posicion.x, Posicion.y) > mvarEtamax Then
            Return Double.NaN
        End If

        If Not Me.PolGen.InsidePol(Posicion) Then
            Return Double.NaN
        End If

        ' A hit on the cached triangle leaves mvarUltimoTriangulo unchanged.
        triangulo = GetTriangulo(mvarUltimoTriangulo, numIntensity, numMoment)

        If triangulo.InsideTriangulo(Posicion) Then
            Return triangulo.CalculaH(Posicion.x, Posicion.y)
        End If

        delta = 1
        Do
            hastaArriba = False
            inferior = mvarUltimoTriangulo - delta
            If inferior >= 0 Then
                hastaArriba = True
                triangulo = GetTriangulo(inferior, numIntensity, numMoment)

                If triangulo.InsideTriangulo(Posicion) Then
                    mvarUltimoTriangulo = inferior
                    Return triangulo.CalculaH(Posicion.x, Posicion.y)
                End If
            End If

            hastaAbajo = False
            superior = mvarUltimoTriangulo + delta

            If superior <= Triangulos.Count - 1 Then
                hastaAbajo = True
                triangulo = GetTriangulo(superior, numIntensity, numMoment)

                If triangulo.InsideTriangulo(Posicion) Then
                    mvarUltimoTriangulo = superior
                    Return triangulo.CalculaH(Posicion.x, Posicion.y)
                End If
            End If
            delta += 1
        Loop While hastaArriba Or hastaAbajo
        Beep()
        Return Double.NaN

    End Function

    ''' <summary>
    ''' Reads the name and frequency into this object and reads the header, then returns the
    ''' scenario's total byte length counted from its start. Intensity and moment counts come from
    ''' Z, so Z must already be sized, e.g. by New(numInt, numMom). With 50 points, 2 intensities
    ''' and 3 moments, the data after the header is 8 * 50 * (2 + 6) = 3200 bytes.
    ''' </summary>
    Public Function GetLengthNextScenario(ByRef fs As System.IO.FileStream) As Long
        Dim br As New System.IO.BinaryReader(fs)
        Dim filepos As Long
        Dim l As Long
        Dim name As String
        Dim frequency As Double
        Dim eh As GridHeader

        filepos = fs.Position
        name = br.ReadString()
        frequency = br.ReadDouble
        l = fs.Position - filepos
        mvarName = name
        mvarFrequency = frequency

        eh = GridHeader.Read(fs)
        Return l + WELTEZO.FileTypes.ModGRN.Surfer6HeaderLength() + 8 * eh.Nx * (2 + NumIntensities() * NumMoments())
    End Function

    ''' <summary>
    ''' Resolution GeneraCabezas uses for both dimensions of every header.
    ''' </summary>
    Public Shared Function Nx() As Short
        Return 200
    End Function

End Class
