' Represents a seismic area source as a 3D polygon whose settings (Vertex, Behavior, K1, K2) live
' in the parameter dictionary inherited from BaseGeometry. Validate and DibujoTriangulación
' triangulate the polygon into mvarTri and then rebuild mvarKNTri, a copy of the triangles in
' kilometres relative to the first vertex. KNCentroid, getClosestSite, getClosestHypocenter and
' getUniformFocii read only mvarKNTri, so one of those two routines must run after any change to
' the vertices. Loaders for 2008 and 2012 dat files and for shapefiles build a Hashtable keyed by
' parameter name for LoadData, and the writers emit the matching text or shape records.
#Region "Imports"

Imports System.Math
Imports Crisis.Geometry
Imports Crisis2008.Seismicity
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.DivisionRecursiva
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.Exceptions
Imports Crisis.Graph2
Imports Crisis2008.Text
Imports WELTEZO.FileTypes
#End Region
<Serializable()> Public Class GeometryArea
    Inherits BaseGeometry
    Implements IGeometry

#Region "Member variables"
    ''' <summary>
    ''' Holds the triangulation from the last Validate or DibujoTriangulación call. Code reads it
    ''' 1-based, at indices 1 to NumVertex - 2, and never uses slot 0.
    ''' </summary>
    Private mvarTri() As Triangulo = New Triangulo(0) {}  'Triangulación del polígono (metros)
    ''' <summary>
    ''' Rebuilt by KiloNormalizeTriangles with the same 1-based indexing. It goes stale when the
    ''' polygon changes until Validate runs again.
    ''' </summary>
    Private mvarKNTri() As Triangulo = New Triangulo(0) {}  'Triangulación del polígono (kilómetros, normalizadas en el primer vértice) 

#End Region

#Region "Public Funcions"

    ''' <summary>
    ''' Clears the inherited dictionary and registers the four parameters under the exact keys that
    ''' the properties below look up. The default polygon is a three-vertex triangle at z = 5.
    ''' </summary>
    Sub New()
        MyBase.New()
        mvarParametros.Clear()
        'Setting default values

        Dim DefaultBehavior As ParEnumerated
        Dim DefaultK1, DefaultK2 As ParPrimitive
        Dim Behaviors As Hashtable
        Dim DefaultVertex As ParPolygon

        Dim Poli As New Poligono(0)
        Poli.AddVertex(New PointType(0, 0, 5))
        Poli.AddVertex((New PointType(1, 0, 5)))
        Poli.AddVertex((New PointType(1, 1, 5)))
        DefaultVertex = New ParPolygon("Vertex", "Vertex", Poli, 3, True)
        mvarParametros.Add(DefaultVertex.Name, DefaultVertex)

        Behaviors = New Hashtable
        ' Codes 0, 1 and 2 are the integers that TreatAsFault and BreaksAlways test and that both
        ' dat loaders produce from their boolean flags.
        Behaviors.Add(0, "Normal")
        Behaviors.Add(1, "Treat as fault")
        Behaviors.Add(2, "Breaks always")
        DefaultBehavior = New ParEnumerated("Behavior", Behaviors, 0, "Behavior")
        mvarParametros.Add(DefaultBehavior.Name, DefaultBehavior)

        ' Validate rejects negative K1 or K2. When the area breaks always, it also requires both
        ' to be zero.
        DefaultK1 = New ParPrimitive("K1", TipoParametro.TDouble, 0, 0, 1.0E+20, "K1")
        mvarParametros.Add(DefaultK1.Name, DefaultK1)

        DefaultK2 = New ParPrimitive("K2", TipoParametro.TDouble, 0, 0, 1.0E+20, "K2")
        mvarParametros.Add(DefaultK2.Name, DefaultK2)
    End Sub

    ''' <summary>
    ''' Behavior holds one integer, so at most one of TreatAsFault (code 1) and BreaksAlways (code
    ''' 2) can be true at a time.
    ''' </summary>
    Public ReadOnly Property TreatAsFault() As Boolean
        Get
            If CInt(Parameter("Behavior").Value) = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property BreaksAlways() As Boolean
        Get
            If CInt(Parameter("Behavior").Value) = 2 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private ReadOnly Property K1() As Double
        Get
            Return CDbl(Parameter("K1").Value)
        End Get
    End Property

    Private ReadOnly Property K2() As Double
        Get
            Return CDbl(Parameter("K2").Value)
        End Get
    End Property

    ''' <summary>
    ''' The order matters to the shapefile routines. They skip the polygon, so the DBF fields run
    ''' Behavior, K1, K2 from the starting field index.
    ''' </summary>
    Public ReadOnly Property Parameters() As IList(Of IParameter) Implements IGeometry.Parameters
        Get
            Dim wList As New List(Of IParameter)
            wList.Add(Parameter("Behavior"))
            wList.Add(Parameter("Vertex"))
            wList.Add(Parameter("K1"))
            wList.Add(Parameter("K2"))
            Return wList
        End Get
    End Property

    ''' <summary>
    ''' Example: K1 = 0.01, K2 = 0.5 and mag = 6 give 0.01 * e^3 ≈ 0.201. An area that breaks always
    ''' reports size 0 whatever K1 and K2 hold.
    ''' </summary>
    Public Function RuptureSize(ByVal mag As Double) As Double Implements IGeometry.RuptureSize

        'Devuelve el tamaño de las roturas para la magnitud utilizada
        'The size of ruptures (square root of the area) is computed as L = K1*Exp(K2*Mag)

        If BreaksAlways Then
            Return 0
        Else
            Return K1 * Exp(K2 * mag)
        End If

    End Function

    ''' <summary>
    ''' Returns an empty list when the source is usable. It has side effects: it may drop a closing
    ''' vertex and it refreshes both triangle arrays, which every distance and focus routine depends
    ''' on.
    ''' </summary>
    Public Function Validate() As System.Collections.ArrayList Implements IGeometry.Validate
        Dim InvalidTriangles As New System.Collections.ArrayList
        Dim errors As New System.Collections.ArrayList
        Dim polRed As Poligono = Parameter("Vertex").Value
        ' Indexing is 1-based, so RemoveVertice(Nver) removes the final vertex only when it
        ' repeats the first. This leaves each corner in the triangulation once.
        If polRed.FirstVertex = polRed.LastVertex Then
            polRed.RemoveVertice(polRed.Nver)   'Algunos polígonos fuente tienen los primer y último vértices iguales
        End If
        ' Triangulation reads the Vertex property. Problem triangles are collected in
        ' InvalidTriangles and appended to the error list after a header message.
        mvarTri = Vertex.Triangulate(InvalidTriangles, 0)
        If InvalidTriangles.Count > 0 Then
            errors.Add("Impossible to triangulate this source ")
            errors.AddRange(InvalidTriangles)
        Else
            ' On failure mvarKNTri keeps whatever it held before, so callers should not use the
            ' kilometre triangles when errors were returned.
            KiloNormalizeTriangles()
        End If

        ' Both K values must be zero here, which matches RuptureSize returning 0 for this
        ' behavior.
        If BreaksAlways Then
            If Not K1 = 0 Then errors.Add("If the area breaks always, K1 must be equal to 0")
            If Not K2 = 0 Then errors.Add("If the area breaks always, K2 must be equal to 0")
        End If
        If K1 < 0 Then errors.Add("Parameter K1 cannot be negative")
        If K2 < 0 Then errors.Add("Parameter K2 cannot be negative")

        If TreatAsFault And BreaksAlways Then
            errors.Add("Geometry area can be treated as a fault or break always, but not both")
        End If

        ' The geometric checks for fault treatment run only when Behavior is 1.
        If TreatAsFault Then errors.AddRange(CanBeTreatedAsFault)

        Return errors
    End Function

    Public Function SuperClon() As IGeometry Implements IGeometry.SuperClon
        'Hace una copia completa de la fuente llamante y la devuelve
        Return WELTEZO.CopiaProfunda.CopiaProfunda.SuperClon(Of GeometryArea)(Me)
    End Function

    Public Function SourceSizeForSlipRate() As Double Implements IGeometry.SourceSizeForSlipRate
        'Devuelve el tamano de la fuente para el tasa de deslizamiento
        'Esta definido en cada clase de fuente según el criterio del proyectista de software
        'Para estas fuentes es el área de la fuente
        'Para otras fuentes se define de otro modo.
        Return Vertex.Area(True, False)
    End Function

    ''' <summary>
    ''' Vertex 1 is the origin that KiloNormalizeTriangles, GetFaultFocii and CanBeTreatedAsFault
    ''' pass to KiloNormaliza. An empty polygon yields Nothing.
    ''' </summary>
    Public ReadOnly Property KNPoint() As PointType Implements IGeometry.KNPoint
        Get
            'Devuelve el punto que define el kilometric normalizer de la fuente 
            If Vertex.Nver > 0 Then
                Return Vertex.Vertice(1)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Bounds() As BoundingBox3D Implements IGeometry.Bounds
        Get
            'Estas coords son hipocentrales por lo que deben tener en cuenta la altura del vértice de la traza
            Return Vertex.Bounds3D
        End Get
    End Property

    ''' <summary>
    ''' Computes an area-weighted mean of the triangle centroids in the kilometre frame. Example:
    ''' areas 2 and 6 with centroids at x = 0 and x = 4 give (0*2 + 4*6)/8 = 3. Zero total area,
    ''' including a polygon with fewer than three vertices, throws.
    ''' </summary>
    Public ReadOnly Property KNCentroid() As PointType Implements IGeometry.KNCentroid
        Get
            'Devuelve el baricentro de una fuente que define como kilometric Normalizer la devuelta por la función anterior

            Dim A3 As New PointType(0, 0, 0)
            Dim Area As Double = 0
            Dim ar As Double
            Dim Cen As PointType

            For i As Integer = 1 To NumVertex - 2
                ar = mvarKNTri(i).Area(False)         'Area del triángulo
                Cen = mvarKNTri(i).Centroide   'Centro del triángulo
                A3 = A3 + Cen * ar            'Acumulo los productos masa x posición
                Area = Area + ar              'Acumulo la masa
            Next
            If Area > 0 Then
                Return A3 * (1 / Area)         'Cuociente de los productos totales acumulados.
            Else
                Throw New System.InvalidCastException("An attempt has been made to compute the centroid of an area source with null area")
            End If

        End Get
    End Property

    ''' <summary>
    ''' Scans every kilometre triangle and keeps the nearest point found. For JyB distance the
    ''' triangle's vertices are set to the site's depth, so the distance is measured in a horizontal
    ''' plane at that depth. With no triangles, the returned point is the default PointType.
    ''' </summary>
    Public Function getClosestSite(ByVal siteKn As PointType, ByVal distanceType As TipoDistancia) As PointType Implements IGeometry.getClosestSite
        'Devuelve el punto de la fuente más próximo al sitio
        Dim ClosestPoint As New PointType
        Dim MinDist As Double = 1.0E+20
        Dim dist As Double
        For i As Integer = 1 To NumVertex - 2
            Dim OnePoint As New PointType
            Dim wT As Triangulo = Triangulo.LlenaConVertices(mvarKNTri(i)(1), mvarKNTri(i)(2), mvarKNTri(i)(3))
            If distanceType = TipoDistancia.JyB Then
                wT.Vertice(1).z = siteKn.z
                wT.Vertice(2).z = siteKn.z
                wT.Vertice(3).z = siteKn.z
            End If
            dist = wT.MinDistToSite(siteKn, OnePoint)
            If dist < MinDist Then
                MinDist = dist
                ClosestPoint.IgualaCon(OnePoint)
            End If
        Next
        Return ClosestPoint
    End Function

    ''' <summary>
    ''' Finds the triangle nearest the site and builds one hypocenter at the nearest point, using
    ''' that triangle's unit vectors as the rupture plane. Like getClosestSite, it needs mvarKNTri
    ''' from a successful Validate.
    ''' </summary>
    Public Function getClosestHypocenter(ByVal siteKn As PointType) As Hypocenter Implements IGeometry.getClosestHypocenter
        Dim FCentralHypo As Hypocenter
        'Debe devolver el hipocentro de mayor densidad de probabilidad
        Dim wDist, MinDist As Double
        Dim wPoint As New PointType
        Dim ClosestPoint As New PointType
        Dim triCen As Integer = 0

        MinDist = 1.0E+20
        For i As Integer = 1 To Vertex.Nver - 2
            wDist = mvarKNTri(i).MinDistToSite(siteKn, wPoint)
            If wDist < MinDist Then
                MinDist = wDist
                triCen = i
                ClosestPoint.IgualaCon(wPoint)
            End If
        Next
        FCentralHypo = New Hypocenter()
        FCentralHypo.FillHypoGeometry(mvarKNTri(triCen).SacaVectoresUnitarios, ClosestPoint, 0.0, RuptureType, 0, 1.0, Nothing)
        Return FCentralHypo
    End Function

    ''' <summary>
    ''' Writes the vertex count and a column header, then one line per vertex with each coordinate
    ''' formatted to five decimals and right-justified in width 9, followed by the behavior flags
    ''' and K values.
    ''' </summary>
    Public Function WriteToResFile() As System.Collections.ArrayList Implements IGeometry.WriteToResFile
        'Returns an arraylist with text to be copied in a .res file
        Dim OutPut As New ArrayList
        Dim Formato As String = "###0.00000"
        OutPut.Add("    Number of vertex : " & Vertex.Nver)
        OutPut.Add("       Long          Lat       Depth(km)")
        For n As Integer = 1 To Vertex.Nver
            OutPut.Add("    " & NumberRightJustified(Vertex.Vertice(n).x, Formato, 9) & "    " & NumberRightJustified(Vertex.Vertice(n).y, Formato, 9) & "    " & NumberRightJustified(Vertex.Vertice(n).z, Formato, 9) & "    ")
        Next
        OutPut.Add("    Treat as a fault    : " & TreatAsFault.ToString)
        OutPut.Add("    Breaks always       : " & BreaksAlways.ToString)
        OutPut.Add("    Rupture parameter K1: " & K1)
        OutPut.Add("    Rupture parameter K2: " & K2)
        Return OutPut
    End Function

    Public ReadOnly Property NumVertex() As Integer Implements IGeometry.NumVertex
        Get
            Return Vertex.Nver
        End Get
    End Property

    ''' <summary>
    ''' Calls Validate first, which also refreshes the triangulation, and draws nothing if any error
    ''' is reported. The arrays are sized nVer + 1 so they can be filled 1-based.
    ''' </summary>
    Public Sub Draw(ByRef G As GraficaWELTEZO, ByVal iplane As Short, ByVal alive As Boolean, ByVal lineColor As Color, ByVal fillColor As Color, ByVal triangulated As Boolean, ByVal drawCircles As Boolean) Implements IGeometry.Draw
        'Draws a polygon.
        'Dibuja la fuente si no hay errores de concordancia
        Dim ErrList As System.Collections.ArrayList = Validate()
        If ErrList.Count > 0 Then Exit Sub

        Dim nVer As Integer = NumVertex
        Dim y(nVer) As Double
        Dim x(nVer) As Double
        For n As Integer = 1 To nVer
            ' Plane 1 is the map view. Planes 2 and 3 plot x or y against negated depth, so deeper
            ' points appear lower. Any other iplane leaves every coordinate at zero.
            Select Case iplane
                Case 1
                    'Dibujo la traza de la fuente
                    x(n) = Vertex.Vertice(n).x
                    y(n) = Vertex.Vertice(n).y
                Case 2
                    'Dibujo la proyección (E-O)
                    x(n) = Vertex.Vertice(n).x
                    y(n) = -Vertex.Vertice(n).z
                Case 3
                    'Dibujo la proyección (N-S)
                    x(n) = Vertex.Vertice(n).y
                    y(n) = -Vertex.Vertice(n).z
            End Select
        Next n
        ' An alpha of 20 out of 255 makes the fill mostly transparent, so overlapping sources stay
        ' visible.
        Dim wC As Color = Color.FromArgb(20, fillColor.R, fillColor.G, fillColor.B)
        G.DibujaPoligonoArray(x, y, nVer, lineColor, wC, 1, Not alive, True)
        If drawCircles Then
            ' Red marks vertex 1, the kilometre origin, and blue marks vertex 2, which together
            ' show the vertex order.
            G.DibujaCirculo(x(1), y(1), Color.Red, 6)
            G.DibujaCirculo(x(2), y(2), Color.Blue, 6)
        End If
        If triangulated Then DibujoTriangulación(G, iplane, lineColor)
    End Sub

    ''' <summary>
    ''' Produces the layout that LoadFrom2012DatFile reads back: a count line, one "x,y,z" line per
    ''' vertex, two lines with True or False, then "K1,K2", all with invariant-culture numbers.
    ''' </summary>
    Public Function WriteToDatFile() As ArrayList Implements IGeometry.WriteToDatFile
        'Se utiliza en CrisisGIS para guardar el archivo dat
        Dim OutPut As New System.Collections.ArrayList
        Dim ic As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
        OutPut.Add(Vertex.Nver)
        For n As Integer = 1 To Vertex.Nver
            OutPut.Add("  " & Vertex.Vertice(n).x.ToString(ic) & "," & Vertex.Vertice(n).y.ToString(ic) & "," & Vertex.Vertice(n).z.ToString(ic))
        Next
        OutPut.Add(TreatAsFault.ToString)
        OutPut.Add(BreaksAlways.ToString)
        OutPut.Add(K1.ToString(ic) & "," & K2.ToString(ic))
        Return OutPut
    End Function

    ReadOnly Property RuptureType() As TipoRuptura Implements IGeometry.RuptureType
        Get
            Return TipoRuptura.Area
        End Get
    End Property

    ''' <summary>
    ''' Only the vertex block comes from the stream: a count line followed by that many lines split
    ''' on spaces or commas. Each line needs at least three fields, and a count that cannot convert
    ''' to Integer throws. Behavior and K values come from the caller.
    ''' </summary>
    Public Sub LoadFrom2008DatFile(ByVal sr As System.IO.StreamReader, ByVal datPath As String, ByVal treatAsFault As Boolean, ByVal breaksAlways As Boolean, ByVal K1 As Double, ByVal K2 As Double) Implements IGeometry.LoadFrom2008DatFile

        Dim splitters() As Char = {" "c, ","c}
        Dim wH As New Hashtable
        Dim ic As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

        Dim NVer As Integer = sr.ReadLine
        Dim wPoly As New Poligono(0)

        For nver1 As Integer = 1 To NVer
            Dim wPoint As New PointType
            Dim wSplitRecord As String()
            wSplitRecord = sr.ReadLine.Split(splitters, StringSplitOptions.RemoveEmptyEntries)

            wPoint.x = Double.Parse(wSplitRecord(0), ic)
            wPoint.y = Double.Parse(wSplitRecord(1), ic)
            wPoint.z = Double.Parse(wSplitRecord(2), ic)

            wPoly.AddVertex(wPoint)
        Next

        wH.Add("Vertex", wPoly)

        Dim wBehavior As Integer = 0
        If treatAsFault Then wBehavior = 1
        ' This assignment comes last, so when both flags are true the behavior becomes 2 (breaks
        ' always).
        If breaksAlways Then wBehavior = 2
        wH.Add("Behavior", wBehavior)
        wH.Add("K1", K1)
        wH.Add("K2", K2)
        LoadData(wH, datPath)
    End Sub

    ''' <summary>
    ''' Reads the block written by WriteToDatFile. Example: "3", three vertex lines, "False",
    ''' "True", "0,0" gives a triangle with Behavior 2 and K1 = K2 = 0.
    ''' </summary>
    Public Sub LoadFrom2012DatFile(ByVal sr As System.IO.StreamReader, datPath As String) Implements IGeometry.LoadFrom2012DatFile
        Dim splitters() As Char = {" "c, ","c}
        Dim wH As New Hashtable
        Dim ic As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

        Dim NVer As Integer = sr.ReadLine
        Dim wPoly As New Poligono(0)

        For nver1 As Integer = 1 To NVer
            Dim wPoint As New PointType
            Dim wSplitRecord As String()
            wSplitRecord = sr.ReadLine.Split(splitters, StringSplitOptions.RemoveEmptyEntries)

            wPoint.x = Double.Parse(wSplitRecord(0), ic)
            wPoint.y = Double.Parse(wSplitRecord(1), ic)
            wPoint.z = Double.Parse(wSplitRecord(2), ic)

            wPoly.AddVertex(wPoint)
        Next

        ' The polygon is labelled and its attribute set to -1 before it is handed to LoadData.
        wPoly.NombrePol = "Vertex polygon"
        wPoly.Atributo = -1

        wH.Add("Vertex", wPoly)

        Dim wTreatAsFault As Boolean = CBool(sr.ReadLine)
        Dim wBreaksAlways As Boolean = CBool(sr.ReadLine)

        Dim wBehavior As Integer = 0
        If wTreatAsFault Then wBehavior = 1
        If wBreaksAlways Then wBehavior = 2
        wH.Add("Behavior", wBehavior)

        Dim wKRecord() As String
        wKRecord = sr.ReadLine.Split(splitters, StringSplitOptions.RemoveEmptyEntries)
        wH.Add("K1", Double.Parse(wKRecord(0), ic))
        wH.Add("K2", Double.Parse(wKRecord(1), ic))

        LoadData(wH, datPath)
    End Sub

    ''' <summary>
    ''' Recursively subdivides the kilometre triangles around SiteKn, using RMax, TamMin and FactMin
    ''' as the division limits, and returns the resulting foci.
    ''' </summary>
    Public Function getUniformFocii(ByVal Site As PointType, ByVal SiteKn As PointType, ByVal RMax As Double, ByVal TamMin As Double, ByVal FactMin As Double, ByVal poissonSeismicity As Boolean) As Generic.List(Of Hypocenter) Implements IGeometry.getUniformFocii

        'poissonSeismicity indicates if the frequency to be considered
        'is the seismicity given by the garr file or the corresponding to the area where focal mechanims are uniformly distributed
        Dim DivRecurs As New DivisionRecursiva.DivisionRecursiva(SiteKn, RMax, TamMin, FactMin, RuptureType)

        Return DivRecurs.GetUniformFocii(mvarKNTri, Nothing)

    End Function

    ''' <summary>
    ''' Builds a new polygon-Z record. The ring gets every vertex plus vertex 1 again to close it.
    ''' Each other parameter is written as text to consecutive DBF fields, so Behavior, K1 and K2
    ''' land at InitialField, +1 and +2.
    ''' </summary>
    Public Sub WriteToShape(ByVal InitialField As Integer, ByRef ShRec As ShapeRecord, ByRef DBRec As DBFRecord) Implements IGeometry.WriteToShape
        'Guarda en el ShapeRecord y DBRecord los datos que definen a la fuente
        'Only the parameter named vertex is written in the shape.
        ShRec = New ShapeRecord(CInt(ShapeType))
        Dim wH As IList(Of IParameter) = Parameters
        Dim CampoLibre As Integer = InitialField

        For Each wPar As IParameter In wH
            If wPar.getParameterClass.isPolygon() Then
                For i As Integer = 1 To Vertex.Nver
                    ShRec.AddPoint(Vertex.Vertice(i), 0.0)
                Next
                ShRec.AddPoint(Vertex.Vertice(1), 0.0)
            Else
                DBRec.Valor(CampoLibre) = wPar.Value.ToString
                CampoLibre += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reverses WriteToShape. Points 1 to NumPoints - 1 are always added, and the last point only
    ''' when it differs from the first, so a closed 5-point ring yields 4 vertices. DBF values are
    ''' passed to LoadData as trimmed strings.
    ''' </summary>
    Public Sub LoadDataFromShape(ByVal Kini As Integer, ByVal recSHp As WELTEZO.FileTypes.ShapeRecord, ByVal dbRec As WELTEZO.FileTypes.DBFRecord, ByVal shapePath As String) Implements IGeometry.LoadDataFromShape
        Dim wH As New Hashtable
        Dim wPoly As New Poligono(0)
        For i As Integer = 1 To recSHp.NumPoints - 1
            wPoly.AddVertex(recSHp.GetPoint(i, 0))
        Next
        If recSHp.GetPoint(recSHp.NumPoints, 0) <> recSHp.GetPoint(1, 0) Then wPoly.AddVertex(recSHp.GetPoint(recSHp.NumPoints, 0))
        wH.Add("Vertex", wPoly)
        Dim CampoLibre As Integer = Kini
        For Each wPar As IParameter In Parameters
            If Not wPar.getParameterClass.isPolygon Then
                wH.Add(wPar.Name, dbRec.Valor(CampoLibre).ToString.Trim)
                CampoLibre += 1
            End If
        Next
        LoadData(wH, shapePath)
    End Sub
#End Region

#Region "Private Variables and Functions"

    ReadOnly Property Description() As String Implements IGeometry.Description
        Get
            Return "Geometry Area"
        End Get
    End Property


    ReadOnly Property ShortName() As String Implements IGeometry.ShortName
        Get
            Return "Area"
        End Get
    End Property

    ReadOnly Property ShapeType() As TiposShape Implements IGeometry.ShapeType
        Get
            Return TiposShape.Polígono_Z
        End Get
    End Property

    ''' <summary>
    ''' Works on the first four vertices in kilometres. It builds a local frame with x toward vertex
    ''' 2 and z toward vertex 4, and rotates the box into that frame. Both outcomes use the rupture
    ''' area pi*r^2 against the box's inscribed ellipse, pi*W*H/4. Example: W = 40, H = 20 gives
    ''' area ≈ 628.3 and Ratio 2.
    ''' </summary>
    Private Function GetFaultFocii(ByVal ruptureRadius As Double, ByVal SitioActual As PointType, ByVal SiteKn As PointType, ByVal DistanceType As TipoDistancia, ByVal Rmax As Double, ByVal Qmin As Double, ByVal TamMin As Double) As Generic.List(Of Hypocenter)

        'Se debe obtener un array con los focos de las roturas uniformemente distribuidos en el área
        Dim FocosSeccionRota As New Generic.List(Of Hypocenter)
        Dim area As Double
        Dim Width As Double
        Dim Height As Double
        Dim Lenth As Double
        Dim HeightHypo As Double
        Dim Ratio As Double
        Dim RuptArea As Double
        Dim localBox As New Poligono(4)
        For i As Integer = 1 To 4
            Dim p As PointType = Vertex.Vertice(i)
            localBox.SetVertex(i, p.KiloNormaliza(KNPoint))
        Next

        'The orientation of the sources in the bounding box must be set to NorthSite
        Lenth = (localBox.Vertice(2) - localBox.Vertice(1)).Magnitud
        Dim xLocal As PointType = localBox.Vertice(2).Normaliza
        Dim zLocal As PointType = localBox.Vertice(4).Normaliza
        Dim yLocal As PointType = (xLocal & zLocal).Normaliza
        Dim boundingbox As New Poligono(4)
        For i As Integer = 1 To 4
            boundingbox.SetVertex(i, localBox.Vertice(i).Rota(xLocal, zLocal, yLocal))
        Next

        Width = (boundingbox.Vertice(2) - boundingbox.Vertice(1)).Magnitud
        Height = (boundingbox.Vertice(4) - boundingbox.Vertice(1)).Magnitud
        area = PI * Width * Height / 4
        HeightHypo = Sqrt(area / PI)
        RuptArea = PI * ruptureRadius * ruptureRadius
        Ratio = Width / Height
        ' If the rupture does not fit, a single hypocenter is placed at the mean of the four
        ' rotated corners, sized sqrt(area/pi). For the example box that size is ≈ 14.14.
        If RuptArea > area Then
            Dim MeanRupt As New PointType
            'Caso de roturas mayores que el área de la fuente
            For i As Integer = 1 To boundingbox.Nver
                MeanRupt += boundingbox.Vertice(i)
            Next
            MeanRupt = MeanRupt / 4
            Dim MeanKn As PointType = MeanRupt.AntiRota(xLocal, zLocal, yLocal)
            Dim K As Triangulo = Triangulo.LlenaConVertices(xLocal, zLocal, yLocal)

            Dim wHIPO As New Hypocenter
            'Como las roturas son mayores que el área del triángulo, entonces se define sólo una rotura que es en la que 
            'optimiza el área de la fuente (rectangular)
            wHIPO.FillHypoGeometry(K, MeanKn, 1, RuptureType, 1, Ratio, Nothing)
            wHIPO.SetRuptureSize(HeightHypo)
            FocosSeccionRota.Add(wHIPO)
        Else
            'Caso en que puedo colocar N roturas del mismo tamaño dentro de la fuente
            'The idea is that RuptArea = L*W and W/L = Ratio
            Dim RowRupt As Double = Sqrt(RuptArea / PI / Ratio)
            Dim CalRupt As Double = Ratio * RowRupt
            Dim wPol As New Poligono(4)
            wPol.SetVertex(1, New PointType(boundingbox.Vertice(1).x + CalRupt, boundingbox.Vertice(1).y + RowRupt, boundingbox.Vertice(1).z))
            wPol.SetVertex(2, New PointType(boundingbox.Vertice(2).x - CalRupt, boundingbox.Vertice(2).y + RowRupt, boundingbox.Vertice(2).z))
            wPol.SetVertex(3, New PointType(boundingbox.Vertice(3).x - CalRupt, boundingbox.Vertice(3).y - RowRupt, boundingbox.Vertice(3).z))
            wPol.SetVertex(4, New PointType(boundingbox.Vertice(4).x + CalRupt, boundingbox.Vertice(4).y - RowRupt, boundingbox.Vertice(4).z))
            Dim wPolAreaRot As New Poligono(4)
            For n As Integer = 1 To 4
                wPolAreaRot.SetVertex(n, wPol.Vertice(n).AntiRota(xLocal, zLocal, yLocal))
            Next

            Dim TriRot(2) As Triangulo
            ' The inset rectangle is rotated back and split into two triangles along the diagonal
            ' from vertex 2 to vertex 4. Slot 0 stays empty to match the 1-based triangle arrays.
            TriRot(1) = Triangulo.LlenaConVertices(wPolAreaRot.Vertice(4), wPolAreaRot.Vertice(1), wPolAreaRot.Vertice(2))
            TriRot(2) = Triangulo.LlenaConVertices(wPolAreaRot.Vertice(2), wPolAreaRot.Vertice(3), wPolAreaRot.Vertice(4))

            Dim DivRecurs As New DivisionRecursiva.DivisionRecursiva(SiteKn, Rmax, TamMin, Qmin, TipoRuptura.Area)
            Dim FocalTemp As New Generic.List(Of Hypocenter)
            FocalTemp = DivRecurs.GetUniformFocii(TriRot, Nothing)
            For Each foco As Hypocenter In FocalTemp
                Dim wHypo As New Hypocenter
                wHypo.FillHypoGeometry(foco.Plano, foco.CentroKn, foco.Peso, RuptureType, 1, Ratio, Nothing)
                FocosSeccionRota.Add(wHypo)
            Next
        End If
        Return FocosSeccionRota
    End Function

    Private ReadOnly Property KNTriangles As Triangulo()
        Get
            Return mvarKNTri
        End Get
    End Property

    ''' <summary>
    ''' Requires exactly four vertices. Each corner cosine must lie within ±0.1, which is roughly
    ''' 84° to 96°. The dot product of the normals at vertices 1 and 3 must be within 0.02 of 1,
    ''' which for unit normals is about 11.5° of tilt.
    ''' </summary>
    Private Function CanBeTreatedAsFault() As Collections.ArrayList
        Dim localCol As New System.Collections.ArrayList
        If Not Vertex.Nver = 4 Then
            localCol.Add("Option to treat as a fault is implemented only for areas with 4 vertex")
        Else
            Dim boundingbox As New Poligono(4)
            For i As Integer = 1 To 4
                boundingbox.SetVertex(i, Vertex.Vertice(i).KiloNormaliza(KNPoint))
            Next

            For i As Integer = 1 To 4
                Dim CosAng As Double = boundingbox.InternalCosineAtVertex(i)
                If Abs(CosAng) > 0.1 Then
                    localCol.Add("Angle at vertex " & i & " is not straight enough to be treated as a fault")
                End If
            Next

            Dim n1, n2 As PointType
            n1 = boundingbox.NormalVectorAtVertex(1)
            n2 = boundingbox.NormalVectorAtVertex(3)

            Dim SinNorm As Double = n1.Dot(n2) - 1
            If Abs(SinNorm) > 0.02 Then
                localCol.Add("Vertex of the area are not in the same plane, so it cannot be treated as a fault")
            End If

        End If
        Return localCol
    End Function

    ''' <summary>
    ''' Every geometric read goes through this cast of the Vertex parameter. A parameter holding
    ''' something other than a Poligono makes the cast throw.
    ''' </summary>
    Private ReadOnly Property Vertex() As Poligono
        Get
            Return CType(Parameter("Vertex").Value, Poligono)
        End Get
    End Property

#Region "Triangulación del polígono"

    ''' <summary>
    ''' Re-triangulates and rebuilds the kilometre triangles before drawing, so it refreshes the
    ''' same state as Validate. Slender triangles are highlighted only when Plan is 0.
    ''' </summary>
    Private Sub DibujoTriangulación(ByRef G_Pictured As GraficaWELTEZO, ByVal Plan As Short, ByVal Lcolor As Color)

        Dim err2 As New ArrayList
        Dim NullPlan As Short = 0
        mvarTri = Vertex.Triangulate(err2, NullPlan)

        If err2.Count > 0 Then Exit Sub
        KiloNormalizeTriangles()
        For i As Integer = 1 To NumVertex - 2
            G_Pictured.DibujaTriangulo(mvarTri(i), Plan, Lcolor, Lcolor, 1, False, False)
        Next


        'Opción de dibujar las trazas cuyo cociente radio mayor/menor >15
        If Plan = NullPlan Then
            For i As Integer = 1 To NumVertex - 2
                If mvarKNTri(i).IsSlender(15, NullPlan) Then
                    G_Pictured.DibujaTriangulo(mvarTri(i), NullPlan, Color.DarkOliveGreen, Color.Black, 1, False, False)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Resizes the array to NumVertex - 2 usable 1-based slots. Each triangle is re-expressed
    ''' relative to KNPoint, so mvarTri must already hold that many triangles.
    ''' </summary>
    Private Sub KiloNormalizeTriangles()
        ReDim mvarKNTri(NumVertex - 2)
        For i As Integer = 1 To NumVertex - 2
            mvarKNTri(i) = New Triangulo
            mvarKNTri(i) = mvarTri(i).KiloNormalizaTriangulo(KNPoint)
        Next

    End Sub

#End Region
#End Region

End Class
