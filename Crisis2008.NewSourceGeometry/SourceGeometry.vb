' Holds the geometry of a seismic source of one of three kinds, area, line or plane, as a polygon
' of 1-based vertices plus the derived elements for that kind: triangles for an area, consecutive
' segments for a line, and per-vertex triangles read from an SSG file for a plane. Triangula must
' run before the area or line accessors are used. For an area, TriangulacionNueva projects the
' polygon onto the XY, XZ or YZ plane in turn. SePuedeEnPlano, NumeracionBien and IsComplex must
' all accept a plane, then Deldivide, Delsplit, Delaunay and Circum clip it into triangles and
' AcomodaTriangulos maps them back to 3-D. The kilonormalizing accessors recompute each element
' relative to the first vertex on every call, and KiloNormalizeObjects caches such results in a
' separate list. Centroid, size and nearest-element queries are built on those accessors.
Option Explicit On
Option Strict On

Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis.Geometry
Imports Crisis2008.Math.Matematicas
Imports Crisis2008.Hipocentro
Imports System.Math

''' <summary>
''' Defines a source's geometry
''' </summary>
<Serializable()> Public Class SourceGeometry
    ''' <summary>
    ''' Selects which element array (mvarTriA, mvarLinea or mvarPlano) is meaningful; IgualaCon,
    ''' Triangula, SourceSize and the distance and centroid queries all branch on it.
    ''' </summary>
    Private mvarTipoFuente As TipoSource
    ''' <summary>
    ''' Polygon of the source's vertices, indexed from 1 to Nver; vertex 1 is the default origin for
    ''' every kilonormalized value.
    ''' </summary>
    Public Vertices As Crisis.Geometry.Poligono
    '
    Private mvarSSGFile, mvarSSGHeader As String
    '
    Private mvarTriA() As Triangulo
    '
    Private mvarLinea() As Segmento
    '
    Private mvarPlano() As Triangulo
    '
    'Creates an instance
    Public Sub New(ByVal newTipoFuente As TipoSource, ByVal NumVertices As Integer)
        ' All element arrays use index 0 as an unused slot, so ReDim to -1 gives an empty array
        ' with UBound -1, which the index checks below treat as "nothing built yet".
        mvarTipoFuente = newTipoFuente
        Vertices = New Poligono(NumVertices)
        mvarSSGFile = ""
        mvarSSGHeader = ""
        ReDim mvarTriA(-1)
        ReDim mvarLinea(-1)
        ReDim mvarPlano(-1)
        '
        '   Empty kilonormalized objects' list
        '
        mvarKNObjects.Clear()
    End Sub
    ''' <summary>
    ''' Replaces this instance's state with that of oldSource; only the element array matching the
    ''' copied source type is rebuilt, and the other two are left empty.
    ''' </summary>
    Public Sub IgualaCon(ByVal oldSource As SourceGeometry)
        Dim i, max As Integer

        mvarTipoFuente = oldSource.mvarTipoFuente
        '
        mvarSSGFile = oldSource.mvarSSGFile
        mvarSSGHeader = oldSource.mvarSSGHeader
        '
        Vertices = New Poligono(oldSource.Vertices.Nver)
        Vertices.IgualaCon(oldSource.Vertices)
        '
        ReDim mvarTriA(-1)
        ReDim mvarLinea(-1)
        ReDim mvarPlano(-1)
        '
        Select Case mvarTipoFuente
            Case TipoSource.Area
                ' Loops start at 1 because slot 0 is never used; an empty source array (UBound -1)
                ' gives an empty copy and no iterations.
                max = UBound(oldSource.mvarTriA)
                ReDim mvarTriA(max)
                For i = 1 To max
                    mvarTriA(i) = New Triangulo
                    mvarTriA(i).Iguala(oldSource.mvarTriA(i))
                Next i
            Case TipoSource.Plane
                max = UBound(oldSource.mvarPlano)
                ReDim mvarPlano(max)
                For i = 1 To max
                    mvarPlano(i) = New Triangulo
                    mvarPlano(i).Iguala(oldSource.mvarPlano(i))
                Next i
            Case TipoSource.Line
                max = UBound(oldSource.mvarLinea)
                ReDim mvarLinea(max)
                For i = 1 To max
                    mvarLinea(i) = New Segmento
                    mvarLinea(i).Iguala(oldSource.mvarLinea(i))
                Next i
        End Select
        '
        '   Deep clone kilonormalized objects
        '
        mvarKNObjects.Clear()
        ' The kilonormalized list is 0-based, hence Item(i - 1) for the 1-based counter.
        max = oldSource.mvarKNObjects.Count
        For i = 1 To max
            mvarKNObjects.Add(oldSource.mvarKNObjects.Item(i - 1))
        Next i
    End Sub
    ''' <summary>
    ''' Header text associated with the SSG file; it is stored and copied but not parsed by this
    ''' class.
    ''' </summary>
    Public Property SSGHeader() As String
        Get
            Return mvarSSGHeader
        End Get
        Set(ByVal Value As String)
            mvarSSGHeader = CType(Value, String)
        End Set
    End Property
    ''' <summary>
    ''' Path read by PlanoRupturaSSG when plane triangles are first requested; it must be set before
    ''' that call.
    ''' </summary>
    Public Property SSGFile() As String
        Get
            Return mvarSSGFile
        End Get
        Set(ByVal Value As String)
            mvarSSGFile = CType(Value, String)
        End Set
    End Property
    Public ReadOnly Property NumVertex() As Integer
        Get
            Return Vertices.Nver
        End Get
    End Property
    ''' <summary>
    ''' Default property, so source(i) returns triangle i kilonormalized about vertex 1; valid
    ''' indexes are 1 to UBound(mvarTriA), which is Nver - 2 after a successful Triangula.
    ''' </summary>
    Default Public ReadOnly Property TrianguloKN(ByVal index As Integer) As Triangulo
        Get
            If (index > 0 And index <= UBound(mvarTriA)) Then
                ' A new kilonormalized triangle is computed on every access rather than read from
                ' the mvarKNObjects cache.
                Return mvarTriA(index).KiloNormalizaTriangulo(Vertices.Vertice(1))
            End If
            Throw New IndexOutOfRangeException("An attempt has been made to retrieve an inexistent triangle")
        End Get
    End Property
    ''' <summary>
    ''' Same bounds as the default property, but returns the stored triangle in its original
    ''' coordinates.
    ''' </summary>
    Public ReadOnly Property Triangulo(ByVal index As Integer) As Triangulo
        Get
            If (index > 0 And index <= UBound(mvarTriA)) Then
                Return mvarTriA(index)
            End If
            Throw New IndexOutOfRangeException("An attempt has been made to retrieve an inexistent triangle")
        End Get
    End Property
    ''' <summary>
    ''' Index runs 1 to Nver; vertex 1 itself kilonormalizes about itself.
    ''' </summary>
    Public ReadOnly Property VerticeKN(ByVal index As Integer) As PointType
        Get
            If (index > 0 And index <= Vertices.Nver) Then
                Return CType(Vertices.Vertice(index).KiloNormaliza(Vertices.Vertice(1)), PointType)
            End If
            Throw New IndexOutOfRangeException("At attempt has been made to retrieve an unexistent kilonormalized point")
        End Get
    End Property
    ''' <summary>
    ''' Valid indexes are 1 to Nver - 1 once Triangula has built the segments for a line source.
    ''' </summary>
    Public ReadOnly Property SegmentoKn(ByVal index As Integer) As Segmento
        Get
            If (index > 0 And index <= UBound(mvarLinea)) Then
                Return CType(mvarLinea(index).KiloNormaliza(Vertices.Vertice(1)), Segmento)
            End If
            Throw New IndexOutOfRangeException("At attempt has been made to retrieve an unexistent kilonormalized segment")
        End Get
    End Property
    ''' <summary>
    ''' The index is checked against the vertex count, while the value comes from mvarPlano, which
    ''' holds as many entries as the SSG file declares; an index past that count raises the array's
    ''' own IndexOutOfRangeException.
    ''' </summary>
    Public ReadOnly Property PlanoRupturaSSG(ByVal index As Integer) As Triangulo
        Get
            If (index <= 0 Or index > Vertices.Nver) Then
                Throw New IndexOutOfRangeException("An attempt has been made to retrieve an unexistent rupture plane (SSG)")
            End If
            '
            If (UBound(mvarPlano) <= 0) Then
                ' Loaded lazily on the first call while mvarPlano is empty, then kept as a cache
                ' for later calls.
                Dim fnum As Integer
                Dim instr As String
                Dim nvneq As Integer

                ' FreeFile and FileOpen use the Visual Basic runtime's numbered-file API, so the
                ' Finally block below is what guarantees the handle is released if parsing fails.
                fnum = FreeFile()
                FileOpen(fnum, mvarSSGFile, OpenMode.Input, OpenAccess.Read, OpenShare.Default)
                Try
                ' The first line of the file is read and skipped as a header.
                instr = LineInput(fnum)
                Dim norm As New PointType
                Dim vector As New PointType
                ' Next comes the entry count, then six numbers per entry: a normal (x, y, z)
                ' followed by a vector (x, y, z).
                Input(fnum, nvneq)

                ' Sized to the declared count with 1-based slots, so a count of 0 leaves UBound at
                ' 0 and the file is reread on the next call.
                ReDim mvarPlano(nvneq)
                For ineq As Integer = 1 To nvneq
                    Input(fnum, norm.x)
                    Input(fnum, norm.y)
                    Input(fnum, norm.z)
                    Input(fnum, vector.x)
                    Input(fnum, vector.y)
                    Input(fnum, vector.z)
                    mvarPlano(ineq) = New Triangulo
                    ' Each stored triangle is the set of unit vectors derived from the entry's
                    ' second triple.
                    mvarPlano(ineq).Iguala(vector.GetUnitVectorsFromNormal)
                Next

                Finally
                FileClose(fnum)
                End Try
            End If
            ' Returns the cached or freshly loaded triangle for this vertex index.
            Return mvarPlano(index)
        End Get
    End Property
    Public ReadOnly Property TipoFuente() As TipoSource
        Get
            Return mvarTipoFuente
        End Get
    End Property
    ''' <summary>
    ''' For an area, the result is the summed area of the Nver - 2 kilonormalized triangles. For a
    ''' line, it is the summed length of the Nver - 1 segments. For a plane, it is the vertex count
    ''' squared, so 4 vertices give 16. The area and line cases throw if Triangula has not built the
    ''' elements.
    ''' </summary>
    Public ReadOnly Property SourceSize() As Double
        Get
            Dim i As Integer = 0
            Dim srcSize As Double = 0.0

            '   First checks for vertices geometry
            '
            Dim kk As Integer = Vertices.Nver
            Select Case mvarTipoFuente
                Case TipoSource.Area
                    ' Kilonormalizing shifts all triangles by the same origin, so the areas match
                    ' those of the stored triangles.
                    For i = 1 To kk - 2
                        srcSize += TrianguloKN(i).Area
                    Next
                Case TipoSource.Line
                    For i = 1 To kk - 1
                        srcSize += SegmentoKn(i).Length
                    Next
                Case TipoSource.Plane
                    srcSize = kk * kk
            End Select

            Return srcSize
        End Get
    End Property
    '
    '   Kilonormalized objects list
    '
    Private mvarKNObjects As New ArrayList
    ''' <summary>
    ''' Reads the cache filled by KiloNormalizeObjects; valid indexes are 1 to the cache count, and
    ''' the list is empty until that method runs.
    ''' </summary>
    Public ReadOnly Property KiloNormalizedObject(ByVal index As Integer) As Object
        '   Retrieves the indexed kilonormalized object. The source's type should be
        '   kilonormalized by using the global kilonormalization function KiloNormalize.
        '
        Get
            ' The public index is 1-based and the ArrayList is 0-based, so index 1 maps to
            ' Item(0).
            If (index >= 1 And index <= mvarKNObjects.Count) Then
                Return mvarKNObjects.Item(index - 1)
            Else
                Throw New IndexOutOfRangeException("An attempt has been made to retrieve an unexisten KN object")
            End If
        End Get
    End Property
    ''' <summary>
    ''' Rebuilds the cache from scratch each call, so stale entries from an earlier origin or type
    ''' never remain.
    ''' </summary>
    Public Sub KiloNormalizeObjects(Optional ByVal P0 As PointType = Nothing)
        '   Kilonormalizes for the specified source's object type using P0. If P0 is Nothing
        '   (Null in Visual Basic or 0 in C) then data will be kilonormalized with respect to the
        '   first vertex.
        '
        Dim i, Max As Integer

        '   First Empty the actual collection
        '
        mvarKNObjects.Clear()
        '   Then check P0
        '
        If (P0 Is Nothing) Then
            ' The default origin is a new point built from vertex 1, so later changes to P0 here
            ' do not touch the polygon through this local reference.
            P0 = New PointType(Vertices.Vertice(1))
        End If
        '
        Select Case TipoFuente
            ' Area and line cases need Triangula to have run first; otherwise UBound is -1 and the
            ' cache stays empty.
            Case TipoSource.Area
                Max = UBound(mvarTriA)
                For i = 1 To Max
                    mvarKNObjects.Add(mvarTriA(i).KiloNormalizaTriangulo(P0))
                Next i
            Case TipoSource.Line
                Max = UBound(mvarLinea)
                For i = 1 To Max
                    mvarKNObjects.Add(mvarLinea(i).KiloNormaliza(P0))
                Next i
            Case TipoSource.Plane
                '   In the case of Plane sources, the kilonormalized objects' list
                '   always includes kilonormalized vertices.
                '
                Max = Vertices.Nver
                ' One entry per vertex, so the cache holds Nver points for a plane source.
                For i = 1 To Max
                    mvarKNObjects.Add(Vertices.Vertice(i).KiloNormaliza(P0))
                Next i
        End Select
    End Sub
    ''' <summary>
    ''' Only changes the type flag; the element arrays are not rebuilt, so Triangula should be
    ''' called again before any type-dependent accessor is used.
    ''' </summary>
    Public Sub SetTipoFuente(ByVal tipo As TipoSource)
        mvarTipoFuente = tipo
    End Sub
    ''' <summary>
    ''' Finds the element of the source closest to P and returns a Hypocenter built from that
    ''' closest point, the element's unit vectors and the minimum distance. Distances are measured
    ''' against geometry kilonormalized about vertex 1, so P is compared in that same frame.
    ''' </summary>
    Public Function SacaPosDistFocalMinima(ByVal P As PointType) As Hipocentro.Hypocenter
        Dim i As Integer
        Dim distance As Double
        ' Starts far above any realistic distance so the first element always becomes the current
        ' minimum; if there are no elements, minVertex stays 0 and the later lookup by minVertex
        ' throws.
        Dim minDistance As Double = 1.0E+20
        Dim minTri As New PointType()
        Dim point As New PointType()
        Dim minVertex As Integer
        Dim Tmp As New PointType()
        Dim gDist, vDist As Double
        Dim minUnitVector As New Triangulo()
        Dim result As Hipocentro.Hypocenter

        ' Only strict improvements replace the minimum, so on ties the lowest-index element wins.
        Select Case mvarTipoFuente
            Case TipoSource.Area
                minDistance = 1.0E+20
                With Me
                    For i = 1 To .Vertices.Nver - 2
                        distance = .TrianguloKN(i).MinDistToSite(P, point)
                        If (distance < minDistance) Then
                            minDistance = distance
                            minVertex = i
                            minTri.IgualaCon(point)
                        End If
                    Next
                    ' The unit vectors are taken from the winning element only, after the scan,
                    ' rather than for every candidate.
                    minUnitVector = .TrianguloKN(minVertex).SacaVectoresUnitarios()
                End With
            Case TipoSource.Line
                minDistance = 1.0E+20
                With Me
                    For i = 1 To .Vertices.Nver - 1
                        distance = .SegmentoKn(i).MinDistToSite(P, point)
                        If (distance < minDistance) Then
                            minDistance = distance
                            minTri.IgualaCon(point)
                            minVertex = i
                        End If
                    Next
                    minUnitVector = .SegmentoKn(minVertex).SacaVectoresUnitarios()
                End With
            ' Plane sources compare P with each kilonormalized vertex, and the closest vertex
            ' itself becomes the reported point.
            Case TipoSource.Plane
                minDistance = 1.0E+20
                Dim count As PointType = New PointType()
                For i = 1 To Vertices.Nver
                    count.IgualaCon(VerticeKN(i))
                    distance = (P - count).Magnitud()
                    If (distance < minDistance) Then
                        minDistance = distance
                        minVertex = i
                        minTri.IgualaCon(count)
                    End If
                Next
                ' Reads mvarPlano directly, so the plane triangles must already have been loaded
                ' through PlanoRupturaSSG, or the array has no slot for minVertex.
                minUnitVector.Iguala(mvarPlano(minVertex))
        End Select
        '
        Tmp = New PointType(minTri.x, minTri.y, P.z)
        ' Horizontal distance, measured on the plane at P's depth.
        gDist = (Tmp - P).Magnitud()
        vDist = Abs(minTri.z - P.z)
        result = New Hipocentro.Hypocenter()
        ' The hypocenter receives the nearest point, the element's unit vectors and the overall
        ' minimum distance found above.
        result.FillHypoGeometry(minUnitVector, minTri, 0.0, TipoSource.Plane, minDistance, 0, 1.0)
        '
        Return result
    End Function

    ''' <summary>
    ''' Rebuilds the elements and the kilonormalized cache, then averages the kilonormalized
    ''' geometry weighted by each element's size, so the result is relative to vertex 1.
    ''' </summary>
    Public Function GetCentroid() As Crisis.Geometry.PointType

        '   Kilonormalizes triangles.
        '   Calculates the area centroid as the average of the centroids, weighted by the
        '   areas.
        Dim numPoints As Integer

        ' The error list from Triangula is not inspected; if area triangulation fails, mvarTriA is
        ' emptied and the first TrianguloKN call throws IndexOutOfRangeException.
        Triangula()
        KiloNormalizeObjects(Nothing)
        Select Case TipoFuente
            Case TipoSource.Area
                Dim Resultado As New Crisis.Geometry.PointType(0.0, 0.0, 0.0)
                Dim areaTotal As New Double()
                areaTotal = 0.0
                ' Weighted average example: triangles of area 1 and 3 with centroids (0,0,0) and
                ' (4,0,0) give (0*1 + 4*3) / 4 = (3,0,0).
                For i = 1 To NumVertex - 2
                    Dim areaTri As Double = TrianguloKN(i).Area
                    Dim Centroide As Crisis.Geometry.PointType = TrianguloKN(i).Centroide
                    Resultado += (Centroide * areaTri)
                    areaTotal += areaTri
                Next
                ' A zero total, as with a fully collinear polygon, would divide by zero, so the
                ' code throws instead.
                If (areaTotal > 0) Then
                    Return Resultado * (1.0 / areaTotal)
                Else
                    Throw New InvalidCastException( _
                        "An attempt has been made to compute the centroid of an area source with null area")
                End If
            Case TipoSource.Line
                Dim Resultado As New Crisis.Geometry.PointType(0.0, 0.0, 0.0)
                Dim distTotal As New Double()
                distTotal = 0.0
                For i = 1 To NumVertex - 1
                    Dim distSeg As Double = SegmentoKn(i).Length()
                    Dim Centroide As Crisis.Geometry.PointType = SegmentoKn(i).Centroide
                    Resultado += (Centroide * distSeg)
                    distTotal += distSeg
                Next
                If (distTotal > 0) Then
                    Return Resultado * (1.0 / distTotal)
                Else
                    Throw New InvalidCastException( _
                        "An attempt has been made to compute the centroid of a line source with null length")
                End If
            Case TipoSource.Plane
                Dim Resultado As New Crisis.Geometry.PointType(0.0, 0.0, 0.0)
                ' Plane sources use the plain, unweighted mean of their kilonormalized vertices.
                numPoints = NumVertex
                For i = 1 To NumVertex
                    Resultado += VerticeKN(i)
                Next
                If (numPoints > 0) Then
                    Return Resultado * (1.0 / numPoints)
                Else
                    Throw New InvalidCastException( _
                        "An attempt has been made to compute the centroid of a multi-point source with no points")
                End If
            Case Else
                Throw New InvalidCastException("Unrecognized type of source while computing the centroid of a seismic region")
        End Select
    End Function

    ''' <summary>
    ''' Builds the elements for the current type and returns the error messages. An empty list means
    ''' success. For an area, a failure also leaves mvarTriA empty.
    ''' </summary>
    Public Function Triangula() As ArrayList
        Dim i, Max As Integer
        Dim NVER As Integer
        ' Row r of Orden records the attempt on plane r: column 1 means projection was allowed,
        ' column 2 means numbering and simplicity checks passed; index 0 is unused.
        Dim Orden(3, 3) As Boolean
        Dim Plan As Short
        Dim ErrDesc As ArrayList

        Select Case mvarTipoFuente
            Case TipoSource.Area
                NVER = Vertices.Nver
                Max = NVER - 2
                ' An n-vertex simple polygon always splits into n - 2 triangles, so 5 vertices
                ' give slots 1 to 3.
                ReDim mvarTriA(Max)
                For i = 1 To Max
                    mvarTriA(i) = New Triangulo
                Next i
                ' Fills mvarTriA through AcomodaTriangulos when some projection plane works; Plan
                ' and Orden come back describing which plane was used.
                ErrDesc = TriangulacionNueva(Plan, Orden)
                If (ErrDesc.Count = 0) Then
                    Return ErrDesc
                Else
                    ReDim mvarTriA(-1)
                    Return ErrDesc
                End If
            Case TipoSource.Line
                NVER = Vertices.Nver
                Max = NVER - 1
                ' Segments join consecutive vertices only; no closing segment from the last vertex
                ' back to the first is made, so 4 vertices give 3 segments.
                ReDim mvarLinea(Max)
                For i = 1 To Max
                    mvarLinea(i) = New Segmento
                    mvarLinea(i).FillWithVertex(Vertices.Vertice(i), Vertices.Vertice(i + 1))
                Next i
                Return New ArrayList()
            Case TipoSource.Plane
                ' Nothing to do. Planes are assumed to be technically triangulated
                Return New ArrayList()
            Case Else
                ErrDesc = New ArrayList
                ErrDesc.Add("Unrecognized source type during triangularization: " + mvarTipoFuente.ToString())
                Return ErrDesc
        End Select
    End Function

    ''' <summary>
    ''' Turns each column of ixy3, three vertex numbers, into a 3-D triangle, undoing the coordinate
    ''' permutation used for projection plane Plan so that x, y and z land back in their own fields.
    ''' </summary>
    Private Sub AcomodaTriangulos(ByVal Plan As Short, ByVal xy(,) As Double, ByVal ixy3(,) As Short)

        Dim i, NumT As Integer
        Dim V0 As New PointType
        Dim V1 As New PointType
        Dim V2 As New PointType

        ' Deldivide writes exactly NumT = Nver - 2 columns, one per clipped ear, which matches the
        ' mvarTriA slots sized by Triangula.
        NumT = Vertices.Nver - 2
        For i = 1 To NumT
            Select Case Plan
                Case 1
                    V0.x = xy(1, ixy3(1, i))
                    V0.y = xy(2, ixy3(1, i))
                    V0.z = xy(3, ixy3(1, i))
                    V1.x = xy(1, ixy3(2, i))
                    V1.y = xy(2, ixy3(2, i))
                    V1.z = xy(3, ixy3(2, i))
                    V2.x = xy(1, ixy3(3, i))
                    V2.y = xy(2, ixy3(3, i))
                    V2.z = xy(3, ixy3(3, i))
                ' Plane 2 stored rows as (x, z, y), so row 2 goes back to z and row 3 to y.
                Case 2
                    V0.x = xy(1, ixy3(1, i))
                    V0.z = xy(2, ixy3(1, i))
                    V0.y = xy(3, ixy3(1, i))
                    V1.x = xy(1, ixy3(2, i))
                    V1.z = xy(2, ixy3(2, i))
                    V1.y = xy(3, ixy3(2, i))
                    V2.x = xy(1, ixy3(3, i))
                    V2.z = xy(2, ixy3(3, i))
                    V2.y = xy(3, ixy3(3, i))
                ' Plane 3 stored rows as (y, z, x).
                Case 3
                    V0.y = xy(1, ixy3(1, i))
                    V0.z = xy(2, ixy3(1, i))
                    V0.x = xy(3, ixy3(1, i))
                    V1.y = xy(1, ixy3(2, i))
                    V1.z = xy(2, ixy3(2, i))
                    V1.x = xy(3, ixy3(2, i))
                    V2.y = xy(1, ixy3(3, i))
                    V2.z = xy(2, ixy3(3, i))
                    V2.x = xy(3, ixy3(3, i))
            End Select
            ' V0, V1 and V2 are the same three objects on every iteration, overwritten each time
            ' before being handed to LlenaConVertices.
            mvarTriA(i) = Crisis.Geometry.Triangulo.LlenaConVertices(V0, V1, V2)
        Next i

    End Sub

    ''' <summary>
    ''' Checks the vertex order in the XY coordinates of this instance. It walks every consecutive
    ''' triple (i, j, k) with wraparound and, where the circumcircle is finite and the turn at j is
    ''' clockwise, compares two angles after rotating about the circumcentre. It returns False on
    ''' the first failing triple and True only if at least one triple was tested and all tested
    ''' triples passed.
    ''' </summary>
    Private Function NumeracionBien() As Boolean
        Dim i, j, k As Integer
        Dim x0, y0, rsq As Double
        Dim x, y, x1, x2, y1, y2, z0 As Double
        Dim NB As Boolean
        Dim NP As Integer

        NP = Vertices.Nver

        ' Fewer than three vertices cannot form a triple, so the ordering is rejected outright.
        If (NP < 3) Then
            Return False
        End If

        NB = False
        ' Wraparound indexing: with 4 vertices, i = 3 uses (3, 4, 1) and i = 4 uses (4, 1, 2).
        For i = 1 To NP
            j = i + 1
            If (j > NP) Then j = 1
            k = j + 1
            If (k > NP) Then k = 1
            ' Only x and y are used, which is why TriangulacionNueva rewrites the copy's vertices
            ' in permuted order before checking the XZ and YZ planes.
            Circum(Vertices.Vertice(i).x, _
                    Vertices.Vertice(i).y, _
                    Vertices.Vertice(j).x, _
                    Vertices.Vertice(j).y, _
                    Vertices.Vertice(k).x, _
                    Vertices.Vertice(k).y, _
                    x0, _
                    y0, _
                    rsq)
            ' Collinear triples (rsq left at -999) and near-collinear ones with a huge
            ' circumcircle are skipped, not failed.
            If ((rsq > 0.0) And (rsq < 1.0E+14)) Then
                x1 = Vertices.Vertice(i).x - Vertices.Vertice(j).x
                x2 = Vertices.Vertice(k).x - Vertices.Vertice(j).x
                y1 = Vertices.Vertice(i).y - Vertices.Vertice(j).y
                y2 = Vertices.Vertice(k).y - Vertices.Vertice(j).y
                ' cross product.  should be negative if vertices listed clockwise
                z0 = x1 * y2 - x2 * y1
                ' Triples that turn the other way are not examined and cannot set NB by
                ' themselves.
                If (z0 < 0) Then
                    x1 = Vertices.Vertice(i).x - x0
                    x = Vertices.Vertice(j).x - x0
                    x2 = Vertices.Vertice(k).x - x0
                    y1 = Vertices.Vertice(i).y - y0
                    y = Vertices.Vertice(j).y - y0
                    y2 = Vertices.Vertice(k).y - y0
                    Dim Zk1, Zk2, Zk3, Zs1, Zs2, Zs3, Cos1, Sin1, ang1, ang2 As Double
                    ' test relationship of K to sides ; could be angles
                    Zk1 = Atn2(x1, y1)
                    Sin1 = Sin(Zk1)
                    Cos1 = Cos(Zk1)
                    Zk2 = Cos1 * x1 + Sin1 * y1
                    Zk3 = Cos1 * x + Sin1 * y
                    Zk1 = Cos1 * x2 + Sin1 * y2
                    Zs1 = -Sin1 * x1 + Cos1 * y1
                    Zs2 = -Sin1 * x + Cos1 * y
                    Zs3 = -Sin1 * x2 + Cos1 * y2
                    ' compare adjacent angles
                    ang1 = Atn2(Zk3, Zs2)
                    ang2 = Atn2(Zk1, Zs3)
                    ' A single failing triple rejects the whole polygon immediately.
                    If (ang1 < ang2) Then
                        NB = True
                    Else
                        Return False
                    End If
                End If
            End If
        Next i
        ' Stays False when no triple reached the angle test.
        Return NB
    End Function

    ''' <summary>
    ''' Decides whether the polygon can be triangulated after projection onto plane IPLANO: 1 keeps
    ''' (x, y), 2 uses (x, -z) and 3 uses (y, -z), always with z set to 0. It fails on repeated
    ''' adjacent vertices or on a collinear triple that doubles back.
    ''' </summary>
    Private Function SePuedeEnPlano(ByRef IPLANO As Short) As Boolean
        Dim NB As Boolean = False
        Dim i, J, K As Integer
        Dim dx, dy, dz, dist12, x, y As Double
        Dim ux, uy, uz, mod2 As Double
        Dim dx12, dy12, dz12, distd12, distd22, angd12, angd22 As Double

        ' Works on XP, a polygon of the same size filled from Vertices, so the projection is done
        ' on XP rather than on Vertices.
        Dim XP As New Poligono(Vertices.Nver)
        XP.IgualaCon(Vertices)
        For i = 1 To Vertices.Nver
            Select Case IPLANO
                Case 1
                    x = XP.Vertice(i).x
                    y = XP.Vertice(i).y
                Case 2
                    x = XP.Vertice(i).x
                    y = -XP.Vertice(i).z
                Case 3
                    x = XP.Vertice(i).y
                    y = -XP.Vertice(i).z
            End Select
            ' Any IPLANO outside 1 to 3 leaves x and y holding the previous vertex's values.
            XP.AddVertice(i, New PointType(x, y, 0))
        Next

        ' Same cyclic triple walk as NumeracionBien, using the edges j to i and j to k.
        For i = 1 To XP.Nver
            J = i + 1
            If (J > XP.Nver) Then J = 1
            K = J + 1
            If (K > XP.Nver) Then K = 1
            dx = XP.Vertice(i).x - XP.Vertice(J).x
            dy = XP.Vertice(i).y - XP.Vertice(J).y
            dz = XP.Vertice(i).z - XP.Vertice(J).z

            dist12 = Sqrt((dx ^ 2) + (dy ^ 2) + (dz ^ 2))

            dx12 = XP.Vertice(K).x - XP.Vertice(J).x
            dy12 = XP.Vertice(K).y - XP.Vertice(J).y
            dz12 = XP.Vertice(K).z - XP.Vertice(J).z

            distd12 = Sqrt((dx12 ^ 2) + (dy12 ^ 2) + (dz12 ^ 2))

            ' Two coincident consecutive projected vertices make a zero-length edge, and that
            ' rejects the plane.
            If (distd12 = 0) Or (dist12 = 0) Then
                NB = False
                GoTo sal
            End If

            ' Every projected z is 0, so ux and uy come out 0 and the cross product reduces to its
            ' z part.
            ux = dy * dz12 - dy12 * dz
            uy = -(dx * dz12 - dx12 * dz)
            uz = dx * dy12 - dx12 * dy
            mod2 = Sqrt(ux ^ 2 + uy ^ 2 + uz ^ 2)

            ' A zero cross product means i, j and k are collinear in the projection.
            If (mod2 = 0) Then
                ' angle suport- normal permet. check if line itself permits
                dx = XP.Vertice(J).x - XP.Vertice(i).x
                dy = XP.Vertice(J).y - XP.Vertice(i).y
                dx12 = XP.Vertice(K).x - XP.Vertice(i).x
                dy12 = XP.Vertice(K).y - XP.Vertice(i).y
                distd12 = Sqrt(dx * dx + dy * dy)
                distd22 = Sqrt(dx12 * dx12 + dy12 * dy12)
                ' compare adjacent angles
                angd12 = Atn2(dx, dy)
                angd22 = Atn2(dx12, dy12)

                ' The collinear triple is allowed only when j and k lie in the same direction from
                ' i.
                If (angd12 <> angd22) Then
                    NB = False
                    GoTo sal
                End If

                ' Also only when k is strictly farther from i than j, so the path keeps moving
                ' forward: i=(0,0), j=(1,0), k=(2,0) passes, while k=(0.5,0) fails.
                If (distd22 <= distd12) Then
                    NB = False
                    GoTo sal
                End If
            Else
                ux = ux / mod2
                uy = uy / mod2
                uz = uz / mod2
                'angle suport- normal permet. check if line itself permits
                If (Abs(uz) < 0.00001) Then
                    NB = False
                    GoTo sal
                End If
            End If



        Next
        ' Reached only after every triple passed.
        NB = True
sal:
        Return NB
    End Function


    ''' <summary>
    ''' Tries the projections XY, XZ and YZ in that order and stops at the first one that passes
    ''' SePuedeEnPlano, NumeracionBien and the IsComplex check. That plane's triangles fill
    ''' mvarTriA, and the method returns an empty list. Otherwise it returns one message per failed
    ''' plane, with Plan set to 0.
    ''' </summary>
    Private Function TriangulacionNueva(ByRef Plan As Short, ByRef Orden(,) As Boolean) As ArrayList
        Dim NB As Boolean = True
        ' The vertex count is narrowed to Short, so a count above 32767 makes CShort throw
        ' OverflowException.
        Dim NP As Short = CShort(Vertices.Nver)
        Dim Xy(3, NP) As Double
        Dim Ixy3(3, NP) As Short
        Dim Ixy(NP) As Short
        Dim Ncol As Integer
        Dim j As Short
        Dim Errores As New ArrayList
        ' Copia holds the vertices the order and simplicity checks read; for XZ and YZ its
        ' vertices are rewritten with permuted coordinates so those checks, which read x and y,
        ' see the projected pair.
        Dim Copia As New SourceGeometry(mvarTipoFuente, NP)

        Copia.IgualaCon(Me)

        ' Stays 0 unless a plane succeeds.
        Plan = 0

        ' Xy rows 1 and 2 are the coordinates being triangulated and row 3 keeps the third
        ' coordinate for AcomodaTriangulos; Ixy is the working vertex list, reset for each plane
        ' because Deldivide zeroes it.
        NB = SePuedeEnPlano(1)
        If (NB) Then
            Orden(1, 1) = True
            For j = 1 To NP
                Xy(1, j) = Vertices.Vertice(j).x
                Xy(2, j) = Vertices.Vertice(j).y
                Xy(3, j) = Vertices.Vertice(j).z
                Ixy(j) = j
            Next j

            ' For XY, Copia still holds the original vertices copied by IgualaCon.
            NB = Copia.NumeracionBien()
            If (NB) Then
                Dim SplintersList As String = ""
                ' IsComplex fills SplintersList with its description, which becomes part of the
                ' error text.
                If (Copia.Vertices.IsComplex(SplintersList)) Then
                    Errores.Add("In plane XY: " & SplintersList)
                    Orden(1, 2) = False
                Else
                    ' Ncol returns as the number of triangle columns written, NP - 2.
                    Deldivide(NP, Ixy, Xy, Ncol, Ixy3)
                    Orden(1, 2) = True
                    Plan = 1
                    AcomodaTriangulos(Plan, Xy, Ixy3)
                    Errores.Clear()
                    Return Errores
                End If
            Else
                Orden(1, 2) = False
                Errores.Add("Numbering incorrect in plane XY")
            End If
        Else
            Errores.Add("Triangularization impossible in plane XY")
        End If

        ' Errors from the XY attempt remain in the list, so a later plane's failure adds to them,
        ' while any success clears the list.
        NB = SePuedeEnPlano(2)
        If (NB) Then
            Orden(2, 1) = True
            For j = 1 To NP
                Xy(1, j) = Vertices.Vertice(j).x
                Xy(2, j) = Vertices.Vertice(j).z
                Xy(3, j) = Vertices.Vertice(j).y
                ' Copia's vertex j becomes (x, z, y) so NumeracionBien and IsComplex test the XZ
                ' projection.
                Copia.Vertices.AddVertice(j, New PointType(Vertices.Vertice(j).x, Vertices.Vertice(j).z, Vertices.Vertice(j).y))
                Ixy(j) = j
            Next j

            NB = Copia.NumeracionBien()
            If (NB) Then
                Dim SplintersList As String = ""
                If (Copia.Vertices.IsComplex(SplintersList)) Then
                    Errores.Add("In plane XZ: " & SplintersList)
                    Orden(2, 2) = False
                Else
                    Deldivide(NP, Ixy, Xy, Ncol, Ixy3)
                    Orden(2, 2) = True
                    Plan = 2
                    AcomodaTriangulos(Plan, Xy, Ixy3)
                    Errores.Clear()
                    Return Errores
                End If
            Else
                Orden(2, 2) = False
                Errores.Add("Numbering incorrect in plane XZ")
            End If
        Else
            Errores.Add("Triangularization impossible in plane XZ")
        End If

        ' YZ is the last attempt; its vertices are stored as (y, z, x).
        NB = SePuedeEnPlano(3)
        If (NB) Then
            Orden(3, 1) = True
            For j = 1 To NP
                Xy(1, j) = Vertices.Vertice(j).y
                Xy(2, j) = Vertices.Vertice(j).z
                Xy(3, j) = Vertices.Vertice(j).x
                Copia.Vertices.AddVertice(j, New PointType(Vertices.Vertice(j).y, Vertices.Vertice(j).z, Vertices.Vertice(j).x))
                Ixy(j) = j
            Next j

            NB = Copia.NumeracionBien()
            If (NB) Then
                Dim SplintersList As String = ""
                If (Copia.Vertices.IsComplex(SplintersList)) Then
                    Errores.Add("In plane YZ: " & SplintersList)
                    Orden(3, 2) = False
                Else
                    Deldivide(NP, Ixy, Xy, Ncol, Ixy3)
                    Orden(3, 2) = True
                    Plan = 3
                    AcomodaTriangulos(Plan, Xy, Ixy3)
                    Errores.Clear()
                    Return Errores
                End If
            Else
                Orden(3, 2) = False
                Errores.Add("Numbering incorrect in plane YZ")
            End If
        Else
            Errores.Add("Triangularization impossible in plane YZ")
        End If
        ' Reached only when all three planes failed.
        Plan = 0
        Return Errores
    End Function

    ''' <summary>
    ''' Computes the circumcentre (x0, y0) and squared radius rsq of three points from the
    ''' intersection of two perpendicular bisectors. Example: (0,0), (2,0), (0,2) give zx = -4, x0 =
    ''' -4 / -4 = 1, y0 = -4 / -4 = 1 and rsq = 1 + 1 = 2.
    ''' </summary>
    Private Sub Circum(ByRef x1 As Double, ByRef y1 As Double, _
                       ByRef x2 As Double, ByRef y2 As Double, _
                       ByRef x3 As Double, ByRef y3 As Double, _
                       ByRef x0 As Double, ByRef y0 As Double, ByRef rsq As Double)

        Dim xa, ya, xc, yc, x13, y13, x21, y21 As Double
        Dim xk1, yk1, xk2, yk2, xc2, xc1, yc2, yc1, zx As Double

        ' -999 marks "no circle"; callers test rsq against it or require rsq > 0.
        x0 = -999.0
        y0 = -999.0
        rsq = -999.0

        ' (xc, yc) is the midpoint of side 1-3 and (xa, ya) the midpoint of side 1-2, the points
        ' the two bisectors pass through.
        xc = (x1 + x3) / 2.0
        yc = (y1 + y3) / 2.0
        x13 = x3 - x1
        y13 = y3 - y1
        xa = (x1 + x2) / 2.0
        ya = (y1 + y2) / 2.0
        x21 = x2 - x1
        y21 = y2 - y1
        ' zx is the cross product of the two sides; 0 means collinear points, whose bisectors are
        ' parallel and never meet.
        zx = x13 * y21 - x21 * y13
        ' Collinear points leave all three outputs at -999.
        If zx = 0 Then Exit Sub

        xk1 = yc * y13 + xc * x13
        xk2 = ya * y21 + xa * x21
        yk1 = xc * x13 + yc * y13
        yk2 = xa * x21 + ya * y21

        xc2 = xk1 * y21 - xk2 * y13
        yc2 = yk1 * x21 - yk2 * x13
        ' The bisector equations x*x13 + y*y13 = xk1 and x*x21 + y*y21 = xk2 are solved by
        ' Cramer's rule with determinant -zx.
        x0 = xc2 / zx
        y0 = -yc2 / zx
        Dim cs0, cs1, cs2 As Double

        xc1 = x1 - x0
        xc2 = x2 - x0
        Dim xc3 = x3 - x0
        yc1 = y1 - y0
        yc2 = y2 - y0
        Dim yc3 = y3 - y0

        Dim distcnt As Double
        cs0 = xc1 * xc1 + yc1 * yc1
        cs1 = xc2 * xc2 + yc2 * yc2
        cs2 = xc3 * xc3 + yc3 * yc3

        distcnt = cs0
        ' The squared radius is taken as the squared distance from point 1 to the centre.
        rsq = distcnt
    End Sub

    ''' <summary>
    ''' Classifies the candidate triangle (j1, j2, j3) in idel. It is 5 for a clockwise order, 4 for
    ''' a degenerate one, 3 for a counterclockwise triangle that is rejected, and 1 when it is
    ''' accepted. Acceptance requires a counterclockwise order, a valid circumcircle and no
    ''' remaining point of Ixy strictly inside that circle.
    ''' </summary>
    Private Sub Delaunay(ByRef N As Integer, ByRef Ixy() As Short, ByRef xy(,) As Double, _
                         ByRef j1 As Short, ByRef j2 As Short, ByRef j3 As Short, ByRef idel As Short)

        Dim xctr, yctr, rsq As Double
        Dim x1, x2, x3 As Double
        Dim y1, y2, y3 As Double
        Dim x32, x13, x21 As Double
        Dim xsum32, xsum13, xsum21 As Double
        Dim y32, y13, y21 As Double
        Dim ysum32, ysum13, ysum21 As Double
        Dim zcross As Double

        '   load coordinates of the 3 vertices

        x1 = xy(1, j1)
        ' Only xy rows 1 and 2 are read, so the test is planar in the projected coordinates.
        x2 = xy(1, j2)
        x3 = xy(1, j3)
        y1 = xy(2, j1)
        y2 = xy(2, j2)
        y3 = xy(2, j3)

        '   calculate terms of equation for z-component of cross product
        '   using the shoelace formula for areas
        '
        x32 = x3 - x2
        ' Each p term expands to 2 * (x_b * y_a - x_a * y_b) for one edge, so zcross is the signed
        ' area, positive for counterclockwise order: (0,0), (1,0), (0,1) give p1 = -2, p2 = 0, p3
        ' = 0 and zcross = 0.5.
        x13 = x1 - x3
        x21 = x2 - x1
        xsum32 = x3 + x2
        xsum13 = x1 + x3
        xsum21 = x2 + x1
        y32 = y3 - y2
        y13 = y1 - y3
        y21 = y2 - y1
        ysum32 = y3 + y2
        ysum13 = y1 + y3
        ysum21 = y2 + y1

        '   create z-component for each vertex, using the shoelace formula.
        '   each coordinate appears in two different products, but with opposite
        '   signs, so the two will be cancelled
        Dim p1, p2, p3 As Double

        p1 = x32 * ysum32 - y32 * xsum32
        p2 = x13 * ysum13 - y13 * xsum13
        p3 = x21 * ysum21 - y21 * xsum21
        zcross = -(p1 + p2 + p3) / 4.0


        ' Only a positive area, idel = 3, goes on to the circumcircle test.
        If (zcross < 0) Then
            idel = 5
        ElseIf (zcross = 0) Then
            idel = 4
        ElseIf (zcross > 0) Then
            idel = 3
        End If

        '   Find circumcenter of the triangles
        '   and distance to the various points
        '
        Circum(x1, y1, x2, y2, x3, y3, xctr, yctr, rsq)

        ' Clockwise or degenerate candidates are rejected without looking at other points.
        If (idel > 3) Then
            Return
        End If

        '   For the individual triangle, examine whether any points are inside or outside
        '   its circumcircle. Three conditions are possible:
        '   1. All points interior or on circle; then it's a valid Delaunay triangle
        '   2. Everything else; the triangle , partially overlaps another; a subsequent
        '      triangle may swap the offending edges.

        If (rsq = -999) Then          'circumcircle was not valid

        Else                'circumcircle valid

            'defines the local domain of the search
            '
            Dim k, i0 As Integer

            ' Scans the N entries still in the working list; points equal in both coordinates to a
            ' corner are skipped so the corners do not count as inside their own circle.
            For k = 1 To N
                i0 = Ixy(k)
                ' Equality is tested on coordinates, not on vertex numbers, so duplicate
                ' coordinates elsewhere in the list are skipped too.
                If (xy(1, i0) = xy(1, j1) And xy(2, i0) = xy(2, j1)) Then
                    Continue For
                End If
                If (xy(1, i0) = xy(1, j2) And xy(2, i0) = xy(2, j2)) Then
                    Continue For
                End If
                If (xy(1, i0) = xy(1, j3) And xy(2, i0) = xy(2, j3)) Then
                    Continue For
                End If
                Dim dx, dy, dsq As Double
                dx = xy(1, i0) - xctr
                dy = xy(2, i0) - yctr
                dsq = dx * dx + dy * dy
                ' Any point strictly inside the circumcircle rejects the triangle at once.
                If (dsq < rsq) Then
                    idel = 3
                    Return
                ElseIf (dsq = rsq) Then
                    idel = 2
                End If
            Next k

            ' Reached when no remaining point is strictly inside; idel ends as 1 even if a point
            ' lay exactly on the circle.
            idel = 1
            Return

        End If

        ' Reached only when the circumcircle was invalid, which leaves the candidate rejected with
        ' idel = 3.
        idel = 3
        Return
    End Sub

    ''' <summary>
    ''' Clips one ear per pass and writes its vertex numbers to column m of ixy3. For N vertices it
    ''' makes N - 2 passes, so 5 vertices give columns 1, 2 and 3, and the last pass, with 3
    ''' vertices, takes the remaining triangle.
    ''' </summary>
    Private Sub Deldivide(ByRef N As Short, ByRef Ixy() As Short, ByRef xy(,) As Double, _
                          ByRef m As Integer, ByRef ixy3(,) As Short)
        Dim i, nc As Integer

        ' m is the caller's Ncol, counting the columns written.
        m = 0
        ' nc is passed ByRef, so each pass gets the current list length in a fresh variable; the
        ' shrinking of the list is tracked by this loop, not by reading nc back.
        For i = N To 3 Step -1
            nc = i
            m += 1
            Delsplit(nc, Ixy, xy, ixy3, m)
        Next
    End Sub

    ''' <summary>
    ''' Removes one ear from the first N entries of the working list Ixy and stores it in column
    ''' Ncol of ixy3. If no candidate is accepted, nothing is written and the list is left
    ''' unchanged.
    ''' </summary>
    Private Sub Delsplit(ByRef N As Integer, ByRef Ixy() As Short, ByRef xy(,) As Double, _
                         ByRef ixy3(,) As Short, ByRef Ncol As Integer)

        Dim ibefor, i, iafter, k As Integer
        Dim i1, i2, i3 As Short
        Dim i4, i5, i6 As Short
        Dim idel As Short

        ' Three entries left are taken as the final triangle without a Delaunay test, and the list
        ' is zeroed.
        If (N = 3) Then
            ixy3(1, Ncol) = Ixy(1)
            ixy3(2, Ncol) = Ixy(2)
            ixy3(3, Ncol) = Ixy(3)
            Ixy(1) = 0
            Ixy(2) = 0
            Ixy(3) = 0
            N = 0
            Return
        End If

        ' Candidates are each vertex with its cyclic neighbours; with N = 4 and i = 1, the triple
        ' uses entries 4, 1 and 2.
        For i = 1 To N
            ibefor = i - 1
            If (ibefor <= 0) Then ibefor = ibefor + N
            iafter = i + 1
            If (iafter > N) Then iafter = iafter - N
            i1 = Ixy(ibefor)
            i2 = Ixy(i)
            i3 = Ixy(iafter)

            ' The whole current list is passed, so the circumcircle test sees every vertex not yet
            ' clipped.
            Delaunay(N, Ixy, xy, i1, i2, i3, idel)

            ' The first accepted candidate wins; the search does not look for a better ear.
            If (idel = 1 Or idel = 2) Then
                i4 = Ixy(ibefor)
                i5 = Ixy(i)
                i6 = Ixy(iafter)
                ixy3(1, Ncol) = Ixy(ibefor)
                ixy3(2, Ncol) = Ixy(i)
                ixy3(3, Ncol) = Ixy(iafter)
                ' Drops the ear tip i by shifting the later entries left and zeroing the freed
                ' last slot, which keeps the list contiguous in entries 1 to N - 1.
                For k = i To N - 1
                    Ixy(k) = Ixy(k + 1)
                Next
                Ixy(N) = 0
                N += -1
                Return
            End If
        Next i

    End Sub

End Class
