Imports System.IO
Imports System.Xml.Serialization
Imports System.Drawing
Imports ClipperLib


#Region "Polygons"

''' <summary>
''' Polygon class.
''' Is can describe of border of a region in the space(2D or 3D)
''' </summary>
''' <remarks></remarks>
<Serializable(), CLSCompliant(True)> Public Class Poligono
    'Variables internas para almacenar las propiedades
    ''' <summary>
    ''' Name of polygon
    ''' </summary>
    ''' <remarks></remarks>
    Private mvarNombrePol As String

    ''' <summary>
    ''' attribute of polygon
    ''' </summary>
    ''' <remarks></remarks>
    Private mvarAtributo As Integer
    ''' <summary>
    ''' array of vertex(3D)
    ''' </summary>
    ''' <remarks></remarks>
    Private mvarVertice() As PointType

    ''' <summary>
    ''' Escala para convertir mis coordenadas al formato empleado por clipper. clipper emplea coordenadas enteras; utilizo esta constante en las funciones que se comunican con la librería clipper para escalar las coordenadas definidas por reales a enteros almacenando precisión en los decimales
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ClipperScale As Long = 100000000

    ''' <summary>
    ''' Serialize to XML file
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <remarks></remarks>
    Public Sub ExportToXml(fileName As String)
        Dim serializer As System.Xml.Serialization.XmlSerializer
        serializer = New System.Xml.Serialization.XmlSerializer(GetType(Poligono))
        Dim tw As System.IO.TextWriter = New System.IO.StreamWriter(fileName)
        ' Only public read-write properties (NombrePol, Atributo, Vertex) are written;
        ' computed properties such as Area are not.
        serializer.Serialize(tw, Me)
        tw.Close()

    End Sub


    ''' <summary>
    ''' Default constructor. Initializes name to 'New polygon' and attribute to zero
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()
        ' XmlSerializer needs this parameterless constructor. It leaves the vertex array
        ' Nothing, so Nver is 0.
        mvarNombrePol = "New polygon"
        mvarAtributo = 0
    End Sub

    ''' <summary>
    ''' Constructors. It takes as an input parameter the number of vertex
    ''' </summary>
    ''' <param name="NumVertices">number of vertex of polygon</param>
    ''' <remarks></remarks>
    Sub New(ByVal NumVertices As Integer)
        Dim I As Integer

        mvarNombrePol = ""
        mvarAtributo = 0

        ' Vertices are 1-based. ReDim to NumVertices gives slots 0..NumVertices, Nver equals
        ' UBound, and slot 0 is never counted.
        ReDim mvarVertice(NumVertices)
        For I = 0 To NumVertices
            mvarVertice(I) = New PointType
        Next I
    End Sub

    ''' <summary>
    ''' Constructor that allows the creation of a new polygon as a copy of another polygon
    ''' </summary>
    ''' <param name="originalPol">polygon to be copied</param>
    ''' <remarks></remarks>
    Sub New(ByVal originalPol As Poligono)
        IgualaCon(originalPol)
    End Sub

    ''' <summary>
    ''' destroys coordinates and set name to Empty string, attribute to zero
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        mvarNombrePol = ""
        mvarAtributo = 0
        ' This leaves only the unused slot 0, so Nver becomes 0.
        ReDim mvarVertice(0)
    End Sub

#Region "Copy and comparison"
    Public Sub IgualaCon(ByVal P As Poligono)
        Dim I, NV As Integer
        ' P must not be Nothing. Slot 0 of the copy is left Nothing.
        NV = P.Nver
        mvarNombrePol = P.mvarNombrePol
        mvarAtributo = P.mvarAtributo

        ReDim mvarVertice(NV)
        For I = 1 To NV
            mvarVertice(I) = New PointType(P(I))
        Next I

    End Sub

    ''' <summary>
    ''' Equality compare for polygons
    ''' </summary>
    ''' <param name="P1"></param>
    ''' <param name="P2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Operator =(ByVal P1 As Poligono, ByVal P2 As Poligono) As Boolean
        ' Vertices are compared one by one in stored order, and name and attribute are
        ' ignored. The same ring started at another vertex compares unequal. A Nothing operand
        ' throws, so test with Is Nothing.
        If (P1.Nver <> P2.Nver) Then Return (False)
        For I = 1 To P1.Nver
            If (P1(I) <> P2(I)) Then Return (False)
        Next
        Return (True)
    End Operator

    ''' <summary>
    ''' Inequality compare for polygons
    ''' </summary>
    ''' <param name="P1"></param>
    ''' <param name="P2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Operator <>(ByVal P1 As Poligono, ByVal P2 As Poligono) As Boolean
        If (P1.Nver <> P2.Nver) Then Return (True)
        For I = 1 To P1.Nver
            If (P1(I) <> P2(I)) Then Return (True)
        Next
        Return (False)
    End Operator

#End Region

#Region "Read only properties"
    ''' <summary>
    ''' READONLY PROPERTY: last vertex of polygon
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LastVertex() As PointType
        Get
            Dim retPoint As PointType
            ' A polygon with no vertices returns Nothing.
            If (Nver < 1) Then
                retPoint = Nothing
            Else
                retPoint = mvarVertice(Nver)
            End If
            LastVertex = retPoint
        End Get
    End Property
    ''' <summary>
    ''' READONLY PROPERTY: first vertex of polygon
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FirstVertex() As PointType
        Get
            Dim retPoint As PointType
            If (Nver < 1) Then
                retPoint = Nothing
            Else
                retPoint = mvarVertice(1)
            End If
            FirstVertex = retPoint
        End Get
    End Property

    Default Public ReadOnly Property Vertice(ByVal index As Integer) As PointType
        Get
            ' Out-of-range indexes, 0 included, return Nothing instead of throwing.
            If index > 0 And index <= Nver Then
                Vertice = mvarVertice(index)
            Else
                Vertice = Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Number of vertex of the polygon
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Nver() As Integer
        Get
            If (mvarVertice Is Nothing) Then Return (0)
            Return (UBound(mvarVertice))
        End Get
    End Property

#End Region

#Region "read write Properties"

    ''' <summary>
    ''' Name of polygon
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property NombrePol() As String
        Get
            Return (mvarNombrePol)
        End Get
        Set(ByVal vNewValue As String)
            mvarNombrePol = vNewValue
        End Set
    End Property

    ''' <summary>
    ''' Attribute of polygon
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Atributo() As Integer
        Get
            Return (mvarAtributo)
        End Get
        Set(ByVal vNewValue As Integer)
            mvarAtributo = vNewValue
        End Set
    End Property

    ''' <summary>
    ''' Array of vertex of polygon
    ''' </summary>
    Property Vertex() As PointType()
        Get
            ' The getter returns the internal array itself, slot 0 included. Writing its
            ' elements changes this polygon, and the setter replaces the vertices outright.
            Return (mvarVertice)
        End Get
        Set(ByVal vNewValue As PointType())
            mvarVertice = vNewValue
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Computes area of the polygon. Uses trapezoid method
    ''' </summary>
    ''' <value></value>
    ''' <param name="keepAreaSign">if isTrue, function returns the sign of area, positive if the polygon is defined anti clock wise
    ''' </param>
    ''' <param name="CoordenadasEnGrados">if true, function takes as input coordinates in degrees, emploiyng for computations and scales of latitude degree in km and longitude degree at each latitude</param>
    ''' <returns>area of the polygon</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Area(Optional ByVal CoordenadasEnGrados As Boolean = False, Optional ByVal keepAreaSign As Boolean = False) As Double
        Get

            Dim NV, J As Integer
            NV = Nver
            Dim fArea As Double
            fArea = 0
            ' This is the trapezoid sum (y_j - y_i)(x_j + x_i)/2, wrapping from the last
            ' vertex to the first. For the square (0,0),(1,0),(1,1),(0,1), only the edge at x
            ' = 1 adds anything: (1)(2)/2 = 1. So counter-clockwise rings come out positive.
            ' Fewer than 3 vertices give 0.
            For I = 1 To NV
                Dim a, b, x, y As Double
                J = I + 1
                If J > NV Then J = 1
                If CoordenadasEnGrados Then
                    ' In degree mode, the copy converted through KiloNormaliza relative to the
                    ' first vertex is rebuilt for every edge. Cost therefore grows with the
                    ' square of the vertex count.
                    Dim polAuxiliar As New Poligono(NV)
                    Dim PAux As New PointType(Vertice(1))
                    For K = 1 To NV
                        polAuxiliar.mvarVertice(K).IgualaCon(mvarVertice(K).KiloNormaliza(PAux))
                    Next
                    a = polAuxiliar.mvarVertice(I).x
                    b = polAuxiliar.mvarVertice(I).y
                    x = polAuxiliar.mvarVertice(J).x
                    y = polAuxiliar.mvarVertice(J).y
                    fArea += (y - b) * (x + a) / 2.0
                Else
                    a = mvarVertice(I).x
                    b = mvarVertice(I).y
                    x = mvarVertice(J).x
                    y = mvarVertice(J).y
                    fArea += (y - b) * (x + a) / 2.0
                End If


            Next I
            If keepAreaSign Then
                Area = fArea
            Else
                Area = Math.Abs(fArea)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Computes Centroide of a closed polygon
    ''' </summary>
    ''' <value></value>
    ''' <returns>a point type containing coordinates of centroide or nothing if area of the polygon is null</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Centroide() As PointType
        Get

            Dim NV, J As Integer
            NV = Nver
            Dim retPoint As New PointType
            Dim x(), y(), fCX, fCY, fCZ, fCW, fCross As Double
            Dim CX As Double = 0
            Dim CY As Double = 0
            Dim fArea As Double = 0

            ReDim x(NV)
            ReDim y(NV)
            For I = 1 To NV

                ' Coordinates are shifted to the first vertex and shifted back at the end.
                ' This keeps the cross products small for coordinates far from the origin.
                x(I) = mvarVertice(I).x - mvarVertice(1).x
                y(I) = mvarVertice(I).y - mvarVertice(1).y
            Next
            For I = 1 To NV
                J = I + 1
                If J > NV Then J = 1
                fCX = x(I)
                fCY = y(I)
                fCZ = x(J)
                fCW = y(J)
                fCross = fCX * fCW - fCZ * fCY
                ' fArea is the same signed trapezoid sum as in Area, and CX and CY carry the
                ' same sign, so the result does not depend on orientation.
                fArea += (fCW - fCY) * (fCZ + fCX) / 2
                CX += (fCX + fCZ) * fCross
                CY += (fCY + fCW) * fCross
            Next I


            ' Only an exactly zero area yields Nothing. A tiny nonzero area still divides.
            If fArea = 0 Then
                retPoint = Nothing
            Else
                ' Cx = sum((x_i + x_j) * cross) / (6A). For the unit square shifted to the
                ' origin, CX = 3 and fArea = 1, giving 0.5 plus the first vertex's x.
                retPoint.x = CX / fArea / 6 + mvarVertice(1).x
                retPoint.y = CY / fArea / 6 + mvarVertice(1).y
                retPoint.z = 0
            End If
            Return retPoint

        End Get
    End Property

    ''' <summary>
    ''' Computes area of the rectangular bounds of the polygon
    ''' </summary>
    Public Function AreaXYOfBounds() As Double
        Dim P1, P2 As New PointType
        GetBounds(P1, P2, True)
        ' This is the absolute product of the XY extents; z is ignored.
        Return Math.Abs((P1.x - P2.x) * (P1.y - P2.y))
    End Function

    ''' <summary>
    ''' Renombra
    ''' </summary>
    ''' <param name="Name"></param>
    ''' <remarks></remarks>
    <Obsolete("Please replace this method with the direct use of property NombrePol")> _
    Public Sub Nombra(ByVal Name As String)
        mvarNombrePol = Name
    End Sub


#Region "Vertex operations"
    ''' <summary>
    ''' Add a vertex in a given position of the polygon
    ''' </summary>
    ''' <param name="index">index of the polygon</param>
    ''' <param name="P">vertex to add</param>
    ''' <remarks></remarks>
    <Obsolete("Please replace this obsolete method with method SetVertex")> _
    Public Sub AddVertice(ByVal index As Integer, ByVal P As PointType)
        Dim mVnum As Integer
        mVnum = Nver
        If index > mVnum Then
            ReDim Preserve mvarVertice(index)
        End If
        mvarVertice(index) = New PointType(P)
    End Sub


    ''' <summary>
    ''' Adds a vertex to the polygon
    ''' </summary>
    ''' <param name="P">new vertex</param>
    ''' <remarks> This method must be called an amount of times equal to the number of vertex 
    ''' of the polygon. Before the first call Nver=0, before the second Nver=1, just before
    ''' the third one Nver=2, etc...
    ''' </remarks>
    Public Sub AddVertex(ByVal P As PointType)
        Dim mVnum As Integer = Nver
        ' Each call reallocates the array, so adding n vertices this way copies O(n^2)
        ' elements.
        ReDim Preserve mvarVertice(mVnum + 1)
        mvarVertice(mVnum + 1) = New PointType(P)
    End Sub

    ''' <summary>
    ''' Sets a vertex in a given position of the polygon
    ''' </summary>
    ''' <param name="index">index of the vertex</param>
    ''' <param name="P">vertex to be stored</param>
    ''' <remarks>
    ''' If vertex at index position is set previously, the vertex will be overwritten with the new specified. If not, an array
    ''' is redimensioned to allow to contain such position with the new point. If index is less than NVer obviously the new vertex is not the last of the polygon.
    ''' </remarks>
    Public Sub SetVertex(ByVal index As Integer, ByVal P As PointType)
        Dim mVnum As Integer
        mVnum = Nver
        If index > mVnum Then
            ' Growing to index leaves any slots between the old last vertex and index as
            ' Nothing, and they still count in Nver. Index 0 writes only the uncounted slot.
            ReDim Preserve mvarVertice(index)
        End If
        mvarVertice(index) = New PointType(P)
    End Sub

    ''' <summary>
    ''' Removes a vertex from the polygon
    ''' </summary>
    ''' <param name="Index">index of the vertex to be removed</param>
    ''' <remarks></remarks>
    Public Sub RemoveVertice(ByVal Index As Integer)
        Dim J, NV As Integer
        NV = Nver
        ' Following vertices are copied one slot down with IgualaCon, then the last slot is
        ' dropped.
        For J = Index To NV - 1
            mvarVertice(J).IgualaCon(mvarVertice(J + 1))
        Next J
        ReDim Preserve mvarVertice(NV - 1)
    End Sub

    ''' <summary>
    ''' Inserts a vertex in a given position of the vertex array
    ''' </summary>
    ''' <param name="index">index of the vertex to be inserted</param>
    ''' <param name="newPoint">new vertex</param>
    ''' <remarks>
    ''' An empty position is created; all subsequent vertices are displaced one slot forward in the array. 
    ''' Then the specified vertex is set on location <paramref name="index"/></remarks>
    Public Sub InsertVertice(ByVal index As Integer, ByVal newPoint As PointType)
        Dim mVnum As Integer
        mVnum = Nver
        ReDim Preserve mvarVertice(mVnum + 1)
        mvarVertice(mVnum + 1) = New PointType
        ' Copying runs from the end downward so each vertex is read before its slot is
        ' overwritten. index = Nver + 1 simply appends.
        For K = mVnum To index Step -1
            mvarVertice(K + 1).IgualaCon(mvarVertice(K))
        Next
        mvarVertice(index) = New PointType(newPoint)
    End Sub

#End Region

    ''' <summary>
    ''' Sets the attribute of the polygon
    ''' </summary>
    ''' <param name="K">new attribute</param>
    ''' <remarks></remarks>
    Public Sub PonAtributo(ByVal K As Integer)
        mvarAtributo = K
    End Sub

#Region "Inside operations"
    ''' <summary>
    ''' Returns true if point is inside the polygon
    ''' </summary>
    ''' <param name="Sitio">point to be tested</param>
    ''' <returns>true if Sitio is inside current polygon, false otherwise</returns>
    ''' <remarks></remarks>
    Public Function InsidePol(ByVal Sitio As PointType) As Boolean
        Dim I, NV, J, K As Integer
        Dim X, Y As Double()
        Dim Xt As Double
        NV = Me.Nver
        If (NV < 3) Then Return (False)
        ReDim X(NV - 1)
        ReDim Y(NV - 1)
        I = 0
        For J = 0 To NV - 1
            K = J + 1
            ' Vertices are moved so the test point is the origin, and the ray runs along the
            ' positive x axis. Only x and y are used.
            X(J) = mvarVertice(K).x - Sitio.x
            Y(J) = mvarVertice(K).y - Sitio.y
        Next J
        For J = 0 To NV - 1
            ' K is the previous vertex, wrapping from index 0 to NV - 1.
            K = (J + NV - 1) Mod NV
            ' The half-open test (one end above zero, the other at or below) counts a vertex
            ' lying on the ray once. It also guarantees Y(K) <> Y(J) for the division below.
            If ((Y(J) > 0 And Y(K) <= 0) Or (Y(K) > 0 And Y(J) <= 0)) Then
                ' This is the x where the edge meets y = 0. Only crossings strictly to the
                ' right of the point count, and an odd count means inside.
                Xt = (X(J) * Y(K) - X(K) * Y(J)) / (Y(K) - Y(J))
                If (Xt > 0) Then I = I + 1
            End If
        Next J
        If I Mod 2 = 1 Then
            Return (True)
        Else
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' Returns polygon's index or polygon's attribute(if <paramref name="DevuelveAtributo"/> is true)
    ''' containing point  or 0 if such polygon can't be found. If <paramref name="Sitio"/> is contained in more than one polygon 
    ''' of array, result is unespecified(first polygon found that contains <paramref name="Sitio"/> is returned)
    ''' </summary>
    Public Shared Function InsideArrayOfPolygons(ByVal Sitio As PointType, ByVal Polis() As Poligono, Optional ByVal DevuelveAtributo As Boolean = False) As Integer

        Dim I, NP As Integer
        Dim ENC As Boolean
        ' Polis is 1-based, and slot 0 is never tested. An array with nothing past slot 0
        ' returns -1; no hit returns 0.
        NP = UBound(Polis)
        InsideArrayOfPolygons = -1
        If (NP <= 0) Then
            Exit Function
        End If
        InsideArrayOfPolygons = 0
        For I = 1 To NP
            ENC = Polis(I).InsidePol(Sitio)
            If (ENC) Then
                ' With DevuelveAtributo, a hit on a polygon whose attribute is 0 returns the
                ' same 0 as no hit.
                InsideArrayOfPolygons = IIf(DevuelveAtributo, Polis(I).Atributo, I)
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Like InsideArrayOfPolygons, but polygons placed in Archhivo
    ''' </summary>
    Public Function InsideArchivoPoligonos(ByVal Archivo As String, ByVal Sitio As PointType, Optional ByVal DevuelveAtributo As Boolean = False) As Integer
        Dim p() As Poligono
        ' The file is opened and read in full on every call.
        p = LeeVariosPoligonos2D(Archivo)
        InsideArchivoPoligonos = InsideArrayOfPolygons(Sitio, p, DevuelveAtributo)
    End Function
#End Region


    ''' <summary>
    ''' Lee Poligono de archivo de polígonos. Este archivo debe colocarse en un objeto poligono
    ''' ya creado con la llamada anterior al constructor New(NumVer), siendo NumVer, el número de
    ''' puntos del polígono.El archivo debe contener sucesivos polígonos cada uno detrás del 
    '''anterior, con los datos del polígono a leer empezando en el byte(Kpol-1)*638+5
    ''' </summary>
    ''' <param name="Archivo">archivo del que se desea leer un polígono</param>
    ''' <param name="Kpol">número dentro de los polígonos del archivo del polígono que se 
    ''' desea leer. Está numerado de forma creciente y empezando en 1
    ''' </param>
    ''' <returns>Número de vértices del polígono leído</returns>
    ''' <remarks></remarks>
    Public Function LeeUnPoligono2D(ByVal Archivo As String, ByVal Kpol As Integer) As Integer
        Dim I, Nver As Integer
        Dim name(19) As Char
        ' FileShare.None keeps the file from being opened elsewhere while it is read.
        Dim Fi As New System.IO.FileStream(Archivo, FileMode.Open, FileAccess.Read, FileShare.None)
        Dim Flector As New System.IO.BinaryReader(Fi)
        Try
        Dim np, LongPoligono As Integer
        Dim p() As Integer
        Dim xmax, ymax, xmin, ymin As Single

        ' The file layout is an Int32 count, then count Int32 record offsets. Each record then
        ' holds an Int32 vertex count, 20 name characters, an Int32 attribute, four Singles of
        ' bounds, and vertex-count pairs of Single x, y.
        np = Flector.ReadInt32
        ReDim p(np)
        ' An out-of-range Kpol returns 0 and leaves the polygon unchanged. The Finally below
        ' closes the file on every return.
        If ((Kpol <= 0) Or (Kpol > np)) Then
            Return (0)
        End If
        Me.Clear()

        'No exite el polígono

        For I = 1 To np
            p(I) = Flector.ReadInt32
        Next

        ' Offsets in the table are 1-based file positions, matching the FileOpen/FilePut
        ' writer, so one is subtracted to get the 0-based stream position.
        Fi.Position = p(Kpol) - 1
        Nver = Flector.ReadInt32
        mvarNombrePol = ""
        name = Flector.ReadChars(20)
        For I = 0 To 19
            mvarNombrePol = mvarNombrePol & name(I)
        Next
        mvarAtributo = Flector.ReadInt32

        ' The four stored bounds are read only to step past them. Dropping these reads would
        ' make the vertex loop start 16 bytes too early.
        xmax = Flector.ReadSingle
        ymax = Flector.ReadSingle
        xmin = Flector.ReadSingle
        ymin = Flector.ReadSingle
        ReDim mvarVertice(Nver)
        For I = 1 To Nver
            ' Arguments are evaluated left to right, so x is read before y. z is always 0.
            mvarVertice(I) = New PointType(Flector.ReadSingle, Flector.ReadSingle, 0)
        Next

        Return (Nver)
        Finally
            Flector.Close()
            Fi.Dispose()
        End Try


    End Function

    ''' <summary>
    ''' Lee todos los polígonos de un archivo. Los crea y declara automáticamente,
    ''' igual a la salida directa de LeePoligono. Es una función porque el número
    ''' de polígonos leídos es su valor de resultado,es decir la dimensión del vector
    ''' sobre el que rota
    ''' </summary>
    ''' <param name="Archivo">archivo del que se van a leer todos los polígonos</param>
    ''' <returns>array de todos los polígonos del archivo</returns>
    ''' <remarks></remarks>
    Public Shared Function LeeVariosPoligonos2D(ByVal Archivo As String) As Poligono()
        Dim Fi As New System.IO.FileStream(Archivo, FileMode.Open, FileAccess.Read, FileShare.None)
        Dim Flector As New System.IO.BinaryReader(Fi)
        Dim I, NP As Integer
        ' Only the count is read here. Each LeeUnPoligono2D call reopens the file and rereads
        ' the offset table, so there is one open per polygon.
        Try
            NP = Flector.ReadInt32
        Finally
            Flector.Close()
        End Try
        ' Slot 0 stays Nothing, and polygons are at 1..NP.
        Dim Polis(NP) As Poligono
        For I = 1 To NP
            Polis(I) = New Poligono(0)
            Polis(I).LeeUnPoligono2D(Archivo, I)
        Next I
        Return Polis
    End Function

    ''' <summary>
    ''' Escribe todos los polígono de una array en un archivo propio de mis polígonos, en el formato
    ''' acordado
    ''' </summary>
    ''' <param name="Polis">array de polígonos que se va a escribir</param>
    ''' <param name="Archivo">archivo que se va a crear en diso conteniendo a todos los 
    ''' polígonos</param>
    ''' <returns>número de polígonos escritos</returns>
    ''' <remarks></remarks>
    Private Function EscribeVariosPoligonos2D(ByVal Polis() As Poligono, ByVal Archivo As String) As Integer
        Dim Longpoligono As Integer = 44
        Dim I, NP, Desp, LongTotal, Kv, Lname As Integer
        Dim name As String = "123456789012345678890"
        Dim CeldaArchivo As Integer = FreeFile()
        NP = UBound(Polis)
        If (NP = 0) Then Return (0)
        Dim Bytes() As Integer
        ReDim Bytes(NP - 1)
        Dim YminV() As Single
        Dim YmaxV() As Single
        Dim XminV() As Single
        Dim XmaxV() As Single
        Dim NV(NP) As Integer
        Dim K, J As Integer
        ReDim XmaxV(NP)
        ReDim XminV(NP)
        ReDim YmaxV(NP)
        ReDim YminV(NP)
        'CalculoCoordenadas maximas y minimas


        Desp = Len(NP) + 1 + NP * Len(NV(1))
        For I = 1 To NP
            XminV(I) = 1.0E+20
            XmaxV(I) = -1.0E+20
            YminV(I) = 1.0E+20
            YmaxV(I) = -1.0E+20
            NV(I) = Polis(I).Nver
            ' Each record is 44 header bytes (4 vertex count, 20 name, 4 attribute, four
            ' Singles of bounds) plus 8 per vertex. A 4-vertex polygon takes 44 + 32 = 76
            ' bytes, so the next record starts 76 positions later.
            LongTotal = Longpoligono + NV(I) * 2 * 4
            ' Bytes is 0-based, so polygon I's offset goes to slot I - 1. Written right after
            ' the count, it lines up with the reader's p(1..np).
            Bytes(I - 1) = Desp
            Desp = Desp + LongTotal
            For J = 1 To NV(I)
                XminV(I) = Math.Min(XminV(I), Polis(I)(J).x)
                XmaxV(I) = Math.Max(XmaxV(I), Polis(I)(J).x)
                YminV(I) = Math.Min(YminV(I), Polis(I)(J).y)
                YmaxV(I) = Math.Max(YmaxV(I), Polis(I)(J).y)
            Next

        Next
        FileOpen(CeldaArchivo, Archivo, OpenMode.Binary)
        FilePut(CeldaArchivo, NP)
        LongTotal = FileLen(Archivo)
        FilePut(CeldaArchivo, Bytes)
        LongTotal = FileLen(Archivo)

        For I = 1 To NP
            FilePut(CeldaArchivo, NV(I))
            Lname = Len(Polis(I).NombrePol)
            ' Names are cut or space-padded to exactly 20 characters so the record header
            ' keeps its fixed size. The reader keeps the padding spaces as part of the name.
            If Lname >= 20 Then
                name = Mid(Polis(I).NombrePol, 1, 20)
            Else
                name = "                    "
                Mid(name, 1, Lname) = Polis(I).NombrePol
            End If
            FilePut(CeldaArchivo, name, , False)
            FilePut(CeldaArchivo, Polis(I).Atributo)

            FilePut(CeldaArchivo, XmaxV(I))
            FilePut(CeldaArchivo, XminV(I))
            FilePut(CeldaArchivo, YmaxV(I))
            FilePut(CeldaArchivo, YminV(I))
            For J = 1 To NV(I)
                ' Coordinates are narrowed to Single here, so a write and read cycle keeps
                ' only about 7 significant digits.
                FilePut(CeldaArchivo, CSng(Polis(I).mvarVertice(J).x))
                FilePut(CeldaArchivo, CSng(Polis(I).mvarVertice(J).y))
            Next J
        Next I

        Dim CeldasArchivosCerrar(0) As Integer
        CeldasArchivosCerrar(0) = CeldaArchivo
        FileClose(CeldasArchivosCerrar)
        Return NP
    End Function

    ''' <summary>
    ''' Leeun archivo Bna de poligonos.Sentido de giro de los polígonos antihorario para islas y horario para contenedores
    ''' </summary>
    ''' <param name="Archivo">nombre del archivo BNA a leer</param>
    ''' <param name="Polis">Array de polígonos que se obtiene. Deben estar declarados como polis(0)</param>
    ''' <returns> numero de poligonos leidos</returns>
    ''' <remarks></remarks>
    Private Function LeeBNA(ByVal Archivo As String, ByRef Polis() As Poligono) As Integer
        Dim CeldaArchivo As Integer = FreeFile()
        Dim NombrePol As String = ""
        Dim Atrib As String = ""

        ' Polis is replaced. Slot 0 stays empty, and polygons start at 1.
        ReDim Polis(0)
        FileOpen(CeldaArchivo, Archivo, OpenMode.Input)
        Dim I, J As Integer
        Dim NV As Integer
        Try
        I = 0
        Do While Not EOF(CeldaArchivo)
            I = I + 1
            ' Each record is two fields and a vertex count, followed by that many x, y pairs.
            ' The first field becomes the name. The second is converted with CInt into the
            ' attribute, so it must be numeric.
            Input(CeldaArchivo, Atrib)
            Input(CeldaArchivo, NombrePol)
            Input(CeldaArchivo, NV)
            ReDim Preserve Polis(I)
            Polis(I) = New Poligono(0)
            ReDim Polis(I).mvarVertice(NV)
            Polis(I).mvarNombrePol = Atrib
            Polis(I).PonAtributo(CInt(NombrePol))
            Dim Ymin, Ymax, Xmin, Xmax As Single
            Dim x, y As Single
            Ymin = 1.0E+20
            Xmin = Ymin
            Ymax = -1.0E+20
            Xmax = Ymax

            For J = 1 To NV
                Input(CeldaArchivo, x)
                Input(CeldaArchivo, y)
                ' A repeated closing vertex in the file is kept as an ordinary vertex.
                Polis(I).mvarVertice(J) = New PointType(x, y, 0)
            Next J
        Loop
        Catch
            FileClose(CeldaArchivo)
            Throw
        End Try
        Dim CeldasArchivos(0) As Integer
        CeldasArchivos(0) = CeldaArchivo
        FileClose(CeldasArchivos)
        Return (I)

    End Function

    ''' <summary>
    ''' Escribe un archivo de bna a partir de un array de poligonos
    ''' </summary>
    ''' <param name="Archivo"></param>
    ''' <param name="Polis"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function EscribeBNA(ByVal Archivo As String, ByVal Polis() As Poligono) As Integer
        Const Comi As String = Chr(34)
        Dim CeldaArchivo As Integer = FreeFile()
        Dim Titulo As String
        Dim K, NVB, I, NP, NV As Integer
        Dim Cerrado As Boolean
        NP = UBound(Polis)
        ' An array with nothing past slot 0 returns before any file is opened.
        If NP < 1 Then Return Nothing
        FileOpen(CeldaArchivo, Archivo, OpenMode.Output)
        For K = 1 To NP
            NV = Polis(K).Nver
            ' BNA rings are written closed. When the first and last vertices differ in x or y,
            ' the first vertex is written again and NVB counts it. Cerrado is True in exactly
            ' that case.
            If Polis(K).Vertice(1).x = Polis(K).Vertice(NV).x And Polis(K).Vertice(1).y = Polis(K).Vertice(NV).y Then
                Cerrado = False
                NVB = NV
            Else
                Cerrado = True
                NVB = NV + 1
            End If
            Titulo = Comi & Polis(K).NombrePol & Comi & "," & Comi & "Polígono " & K & Comi & "," & NVB
            PrintLine(CeldaArchivo, Titulo)
            For I = 1 To NV
                PrintLine(CeldaArchivo, Polis(K).Vertice(I).x, Polis(K).Vertice(I).y)
            Next
            If Cerrado Then PrintLine(CeldaArchivo, Polis(K).Vertice(1).x, Polis(K).Vertice(1).y)
        Next

        Dim CeldasArchivos(0) As Integer
        CeldasArchivos(0) = CeldaArchivo
        FileClose(CeldasArchivos)

    End Function

    ''' <summary>
    ''' Computes internal angle(cosine) at a vertex of the polygon
    ''' </summary>
    ''' <param name="index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InternalCosineAtVertex(ByVal index As Integer) As Double
        Dim index1, index2 As Integer
        ' An out-of-range index throws InvalidCastException.
        If index <= 0 Or index > Nver Then
            Throw New InvalidCastException("At attempt has been made to compute cosine at an unexistant vertex")
        End If
        ' Neighbours wrap: vertex 1's previous is Nver, and Nver's next is 1.
        index1 = index - 1
        If index1 = 0 Then index1 = Nver
        index2 = index + 1
        If index2 > Nver Then index2 = 1
        ' This is the cosine of the angle between the edges to the previous and next vertices;
        ' a square's corner gives 0. The value cannot tell a reflex corner from its convex
        ' counterpart, and a zero-length edge divides by zero.
        Return (New PointType(mvarVertice(index1) - mvarVertice(index)).Dot(New PointType(mvarVertice(index2) - mvarVertice(index))) / New PointType(mvarVertice(index1) - mvarVertice(index)).Magnitud() / New PointType(mvarVertice(index2) - mvarVertice(index)).Magnitud())
    End Function

    Public Function NormalVectorAtVertex(ByVal index As Integer) As PointType
        Dim index1, index2 As Integer
        If index <= 0 Or index > Nver Then
            Throw New InvalidCastException("At attempt has been made to compute normal vector at an unexistant vertex")
        End If
        index1 = index - 1
        If index1 = 0 Then index1 = Nver
        index2 = index + 1
        If index2 > Nver Then index2 = 1
        Return (New PointType(mvarVertice(index1) - mvarVertice(index)) & (New PointType(mvarVertice(index2) - mvarVertice(index)))).Normaliza
    End Function



    ''' <summary>
    ''' Convierte el polígono a una zona y así poder ejecutarle métodos propios de áreas
    ''' </summary>
    ''' <returns>Uan región en formato .net</returns>
    ''' <remarks></remarks>
    Public Function ToRegion() As Region
        Dim Kv As Integer
        Dim NV As Integer
        Dim polpath As Drawing2D.GraphicsPath
        ' PointF is 0-based, so vertex Kv goes to slot Kv - 1. Coordinates narrow to Single,
        ' and z is dropped.
        Dim PuntosDotNet(Nver - 1) As PointF
        Dim zona As Region
        NV = Nver
        For Kv = 1 To NV
            PuntosDotNet(Kv - 1).X = CSng(Vertice(Kv).x)
            PuntosDotNet(Kv - 1).Y = CSng(Vertice(Kv).y)
        Next

        polpath = New Drawing2D.GraphicsPath()
        polpath.AddPolygon(PuntosDotNet)
        zona = New Region(polpath)
        polpath.Dispose()
        Return zona
    End Function

#Region "Orientation"
    ''' <summary>
    ''' Coloca el polígono en la orientación de giro que se disea
    ''' </summary>
    ''' <param name="Sentido">orientación deseada</param>
    ''' <remarks></remarks>
    Public Sub PonSentido(ByVal Sentido As TipoSentido)
        Dim fArea As Double
        Dim NV, KK2 As Integer
        fArea = Area(, True)
        ' Area(, True) is positive for counter-clockwise rings, so a negative product means
        ' the ring runs against Sentido and gets reversed. A zero-area ring is left as it is.
        If fArea * Sentido < 0.0 Then

            NV = Nver
            ' The reversal reads from a copy, because writing in place would overwrite far-end
            ' vertices before they are read.
            Dim polAux As New Poligono(NV)
            polAux.IgualaCon(Me)

            For KK1 = 1 To NV
                KK2 = NV - KK1 + 1
                mvarVertice(KK1).IgualaCon(polAux.mvarVertice(KK2))
            Next KK1
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Validates polygon of reducing grid and returns if errors occurs a message describing error 
    ''' </summary>
    ''' <returns>empty string if no error was found</returns>
    ''' <remarks></remarks>
    Public Function ValidateForCrisis() As String
        'punto 1.-Un poligono de reduccion debe tener al menos tres vertices
        If Nver < 3 Then
            Return "Polygon has less than 3 vertex"
        End If

        'punto 2.-Su area no debe de ser cero	
        If Area(True) = 0.0 Then
            ' Reached when the area, computed with CoordenadasEnGrados set by the first
            ' argument True, is exactly zero. Near-degenerate shapes pass here and are left to
            ' the triangulation check.
            Return "Reduction grid polygon has null area; please check its shape"
        End If
        'punto 6.-Los poligonos de reducir no estan alineados
        Dim tris As New ArrayList
        Dim tri() As Triangulo
        ' Triangulate tries the XY, XZ and YZ planes in turn. Nothing means all three failed,
        ' including outlines that IsComplex flags.
        tri = Triangulate(tris)

        If IsNothing(tri) Then
            Return "Reduction grid polygon has not an acceptable shape. Very likely, it is not a simple polygon, but it crosses with itself"
        End If
        ' Triangles are 1-based, so UBound 0 means there are none.
        If UBound(tri) = 0 Then
            Return "Reduction grid polygon has not an acceptable shape. Very likely, it is not a simple polygon, but it crosses with itself"
        End If
        Return ""
    End Function

#Region "Remove duplicates"
    ''' <summary>
    ''' Removes all vertex which are duplicated in the polygon
    ''' </summary>
    ''' <param name="incluyeZ">if true, z coordinate is compared for equality, if false only X,Y 
    ''' coordinates are taken into account</param>
    ''' <remarks></remarks>
    Public Sub QuitaDuplicados(Optional ByVal incluyeZ As Boolean = True)
        Dim K, K2, NV As Integer
        Dim Unico As Boolean
        Dim polispaso As New Poligono(0)
        NV = Nver

        ' Every repeated vertex is dropped, not only consecutive ones, and the last occurrence
        ' is the one kept. Example: the closed ring A, B, C, A becomes B, C, A. Comparison is
        ' exact, and cost grows with the square of the vertex count.
        For K = 1 To NV
            Unico = True
            For K2 = K + 1 To NV
                If incluyeZ Then
                    ' With incluyeZ this uses PointType's = operator; otherwise only x and y
                    ' are compared.
                    If mvarVertice(K) = mvarVertice(K2) Then
                        Unico = False
                        Exit For
                    End If
                Else
                    If mvarVertice(K).x = mvarVertice(K2).x And mvarVertice(K).y = mvarVertice(K2).y Then
                        Unico = False
                        Exit For
                    End If

                End If

            Next

            If Unico Then
                polispaso.AddVertex(mvarVertice(K))
            End If
        Next
        IgualaCon(polispaso)
    End Sub
#End Region

    ''' <summary>
    ''' Obtiene las coordenadas máximas y mínimas de un poligono 
    ''' </summary>
    ''' <param name="Pmax"></param>
    ''' <param name="Pmin"></param>
    ''' <param name="LimpiaPrimero"></param>
    ''' <remarks></remarks>
    Public Sub GetBounds(ByRef Pmax As PointType, ByRef Pmin As PointType, Optional ByVal LimpiaPrimero As Boolean = False)
        Dim K, NV As Integer
        NV = Nver
        ' Without LimpiaPrimero, the current Pmax and Pmin are extended, so one pair can
        ' collect bounds over several polygons. With it, they restart from ±1e20 sentinels,
        ' which an empty polygon leaves in place.
        If LimpiaPrimero Then
            Pmax.IgualaCon(New PointType(-1.0E+20, -1.0E+20, -1.0E+20))
            Pmin.IgualaCon(New PointType(1.0E+20, 1.0E+20, 1.0E+20))
        End If
        If (NV <= 0) Then Exit Sub
        For K = 1 To NV
            With mvarVertice(K)
                Pmax.x = Math.Max(Pmax.x, .x)
                Pmax.y = Math.Max(Pmax.y, .y)
                Pmax.z = Math.Max(Pmax.z, .z)
                Pmin.x = Math.Min(Pmin.x, .x)
                Pmin.y = Math.Min(Pmin.y, .y)
                Pmin.z = Math.Min(Pmin.z, .z)
            End With
        Next K
    End Sub

    ''' <summary>
    ''' Returns the 3D enclosing box of the polygon
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Bounds3D() As BoundingBox3D
        Dim p1, p2 As New PointType
        GetBounds(p1, p2, True)
        ' GetBounds fills p1 with maxima and p2 with minima. The box takes min before max on
        ' each axis.
        Dim B As New BoundingBox3D(p2.x, p1.x, p2.y, p1.y, p2.z, p1.z)
        Return B
    End Function

    ''' <summary>
    ''' Returns the 2D enclosing box of the polygon
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Bounds() As BoundingBox
        Dim p1, p2 As New PointType
        GetBounds(p1, p2, True)
        Return New BoundingBox(p2.x, p1.x, p2.y, p1.y)
    End Function

    ''' <summary>
    ''' Sorts polygons by its attribute
    ''' </summary>
    ''' <param name="Polis"></param>
    ''' <remarks></remarks>
    Public Shared Sub OrdenaPorAtributo(ByRef Polis As Poligono())
        Dim I, NumPolis As Integer
        Dim Atribs() As Integer
        If Polis Is Nothing Then Exit Sub
        NumPolis = UBound(Polis)
        If NumPolis <= 1 Then Exit Sub

        ReDim Atribs(NumPolis)
        For I = 1 To NumPolis
            Atribs(I) = Polis(I).Atributo
        Next I

        ' Array.Sort reorders Polis together with the keys. Slot 0 lies outside the 1-based
        ' range used here, so its key is set low to keep it first. That holds only while every
        ' attribute exceeds -100000. The sort is not stable, so polygons with equal attributes
        ' may change order.
        Atribs(0) = -100000

        'ordena atributos
        Array.Sort(Atribs, Polis)

    End Sub

#Region "Adaptor to clipper operations"

    ''' <summary>
    ''' Computes the intersection of the two polygons
    ''' </summary>
    ''' <param name="Polygon1">first polygon</param>
    ''' <param name="Polygon2">second polygon</param>
    ''' <param name="msg">error message</param>
    ''' <returns></returns>
    ''' <remarks>Library clipper is used for the computations</remarks>
    Public Shared Function Intersection(ByVal Polygon1 As Poligono, ByVal Polygon2 As Poligono, ByRef msg As String) As List(Of Poligono)
        ' Both polygons are scaled with one joined box so their integer coordinates share one
        ' grid. Scaling each by its own bounds would misalign them.
        Dim bounds As BoundingBox = Polygon1.Bounds
        bounds.JoinWith(Polygon2.Bounds)
        msg = ""
        If bounds.Ancho = 0 Then
            msg &= "All points colinear in X; "
        End If
        If bounds.Alto = 0 Then
            msg &= "All points colinear in Y; "
        End If
        If msg <> "" Then
            Return New List(Of Poligono)
        End If
        ' Successive duplicate vertices must already be removed, as the ToCLipperPolygon
        ' remarks require.
        Dim clipperPolygon1 = Polygon1.ToCLipperPolygon(bounds)
        Dim clipperPolygon2 = Polygon2.ToCLipperPolygon(bounds)

        Dim c As New ClipperLib.Clipper()
        c.AddPath(clipperPolygon1, ClipperLib.PolyType.ptSubject, True)
        c.AddPath(clipperPolygon2, ClipperLib.PolyType.ptClip, True)
        Dim result As New List(Of List(Of ClipperLib.IntPoint))
        ' Subject and clip are each filled even-odd, so a self-overlapping input counts its
        ' overlap as outside.
        Dim res As Boolean = c.Execute(ClipperLib.ClipType.ctIntersection, result, ClipperLib.PolyFillType.pftEvenOdd, ClipperLib.PolyFillType.pftEvenOdd)
        If Not res Then
            msg &= "Function Execute of Clipper returned false"
            Return New List(Of Poligono)
        End If
        Dim poligonResult As New List(Of Poligono)
        ' Every ring Clipper returns becomes its own Poligono. Nothing marks which rings are
        ' holes.
        For Each pol In result
            Dim polCrisis = MapToCrisisPolygon(bounds, pol)
            poligonResult.Add(polCrisis)
        Next
        Return poligonResult
    End Function

    ''' <summary>
    ''' returns Union of a set polygons
    ''' </summary>
    ''' <param name="Poligons">the set of polygons to join. Must not be null</param>
    ''' <param name="msg">error messages if something goes wrong</param>
    ''' <returns>the union of polygons</returns>
    ''' <remarks>Uses Clipper library to solves the problem</remarks>
    Public Shared Function Union(ByVal Poligons As List(Of Poligono), ByRef msg As String) As List(Of Poligono)
        Dim result As New List(Of Poligono)
        If Poligons Is Nothing Then
            msg = "Poligons is nothing"
            Return result
        End If
        Select Case Poligons.Count
            Case 0
                Return result
            Case 1
                ' A single input is returned as the caller's own instance, not a copy. In this
                ' case and the empty one, msg is left as the caller passed it.
                result.Add(Poligons(0))
                Return result
        End Select
        Dim bounds As BoundingBox = BoundingBox.Null
        For Each pol In Poligons
            bounds.JoinWith(pol.Bounds)
        Next
        msg = ""
        If bounds.Ancho = 0 Then
            msg &= "All points colinear in X; "
        End If
        If bounds.Alto = 0 Then
            msg &= "All points colinear in Y; "
        End If
        If msg <> "" Then
            Return New List(Of Poligono)
        End If

        Dim clipper As New Clipper
        For Each pol In Poligons
            Dim pointList = pol.ToCLipperPolygon(bounds)
            clipper.AddPath(pointList, PolyType.ptSubject, True)
        Next

        Dim resultClipped As New List(Of List(Of IntPoint))
        Dim res As Boolean = clipper.Execute(ClipType.ctUnion, resultClipped, PolyFillType.pftEvenOdd, PolyFillType.pftEvenOdd)
        If Not res Then
            msg &= "Function Execute of Clipper returned false"
            Return New List(Of Poligono)
        End If

        Dim unionPolygons As New List(Of Poligono)
        For Each pol In resultClipped
            Dim polCrisis = MapToCrisisPolygon(bounds, pol)
            unionPolygons.Add(polCrisis)
        Next

        Return unionPolygons

    End Function

    ''' <summary>
    ''' rturns Union of two polygons
    ''' </summary>
    ''' <param name="Polygon1">first polygon</param>
    ''' <param name="Polygon2">second polygon</param>
    ''' <param name="msg">error message if something goes wrong</param>
    ''' <returns>the union of polygons</returns>
    ''' <remarks>Uses Clipper library to solves the problem</remarks>
    Public Shared Function Union(ByVal Polygon1 As Poligono, ByVal Polygon2 As Poligono, ByRef msg As String) As List(Of Poligono)

        Dim bounds As BoundingBox = Polygon1.Bounds
        bounds.JoinWith(Polygon2.Bounds)
        msg = ""
        If bounds.Ancho = 0 Then
            msg &= "All points colinear in X; "
        End If
        If bounds.Alto = 0 Then
            msg &= "All points colinear in Y; "
        End If
        If msg <> "" Then
            Return New List(Of Poligono)
        End If
        Dim clipperPolygon1 = Polygon1.ToCLipperPolygon(bounds)
        Dim clipperPolygon2 = Polygon2.ToCLipperPolygon(bounds)

        Dim c As New ClipperLib.Clipper()
        c.AddPath(clipperPolygon1, ClipperLib.PolyType.ptSubject, True)
        c.AddPath(clipperPolygon2, ClipperLib.PolyType.ptSubject, True)
        Dim result As New List(Of List(Of ClipperLib.IntPoint))
        Dim res As Boolean = c.Execute(ClipperLib.ClipType.ctUnion, result, ClipperLib.PolyFillType.pftEvenOdd, ClipperLib.PolyFillType.pftEvenOdd)
        If Not res Then
            msg &= "Function Execute of Clipper returned false"
            Return New List(Of Poligono)
        End If
        Dim poligonResult As New List(Of Poligono)
        For Each pol In result
            Dim polCrisis = MapToCrisisPolygon(bounds, pol)
            poligonResult.Add(polCrisis)
        Next
        Return poligonResult
    End Function

    ''' <summary>
    ''' converts the polygon to a clipper implementation
    ''' </summary>
    ''' <param name="escala">the enclosing rectangle of the polygon</param>
    ''' <returns></returns>
    ''' <remarks>This function scales the polygon to the ClipperScale constant, that must be adjusted to deal with the size of my rectangles and my desired precision
    ''' One of the disadvantages of using clipper facilities is the speed. The more fine the grid is, less time is spend.
    ''' 
    ''' The input polygon must not contain no successive duplicate coordinates, or clipper faults. Pre-process with methon QuitaDuplicados().
    ''' </remarks>
    Public Function ToCLipperPolygon(escala As BoundingBox) As List(Of ClipperLib.IntPoint)
        ' Each axis is stretched on its own so the shared box maps onto 0..ClipperScale.
        ' Example: Xmin = 100 and Ancho = 200 give scaleX = 5e5, and x = 150 becomes
        ' 25,000,000. One integer step is Ancho / 1e8 in real units. A zero width or height
        ' would divide by zero, which is why callers reject flat boxes first.
        Dim scaleX = ClipperScale / escala.Ancho
        Dim scaleY = ClipperScale / escala.Alto
        Dim result = New List(Of ClipperLib.IntPoint)
        For i = 1 To Nver
            Dim x = CLng(Math.Round((Vertice(i).x - escala.Xmin) * scaleX))
            Dim y = CLng(Math.Round((Vertice(i).y - escala.Ymin) * scaleY))
            Dim p = New ClipperLib.IntPoint(x, y)
            result.Add(p)
        Next
        Return result
    End Function

    ''' <summary>
    ''' returns a new polygon built from the data of a clipper implementation of a polygon escaled in terms of escala
    ''' </summary>
    ''' <param name="escala">the rectangle of reference of the coordinates of the polygon to be clipped</param>
    ''' <param name="clipperPolygon">the polygon to adapt </param>
    ''' <remarks></remarks>
    Public Shared Function MapToCrisisPolygon(escala As BoundingBox, clipperPolygon As List(Of ClipperLib.IntPoint)) As Poligono
        ' This is the inverse of ToCLipperPolygon. escala must be the same box used for the
        ' forward mapping, or the points land elsewhere. Returned vertices have z = 0.
        Dim scaleX = ClipperScale / escala.Ancho
        Dim scaleY = ClipperScale / escala.Alto
        Dim result As New Poligono(0)
        For Each v In clipperPolygon
            Dim px = v.X / scaleX + escala.Xmin
            Dim py = v.Y / scaleY + escala.Ymin
            result.AddVertex(New PointType(px, py, 0))
        Next
        Return result
    End Function

    ''' <summary>
    ''' returns new polygons built from the data of a clipper implementation of a set of polygons escaled in terms of escala
    ''' </summary>
    ''' <param name="escala">the rectangle of reference of the coordinates of the polygon to be clipped</param>
    ''' <param name="clipperPolygons">the set of polygons to adapt</param>
    ''' <remarks></remarks>
    <CLSCompliant(True)> Public Shared Function MapToCrisisPolygons(escala As BoundingBox, clipperPolygons As List(Of List(Of ClipperLib.IntPoint))) As List(Of Poligono)
        Dim polygonResult As New List(Of Poligono)
        For Each pol In clipperPolygons
            Dim polCrisis = MapToCrisisPolygon(escala, pol)

            polygonResult.Add(polCrisis)
        Next
        Return polygonResult
    End Function
#End Region

    'Plan: 1 = plane XY, 2 = plane XZ, 3 = plane YZ
    Private Function AcomodaTriangulos(ByVal Plan As Short, ByVal xy(,) As Double, ByVal ixy3(,) As Short) As Triangulo()
        Dim Ntri As Integer
        Dim Trisal() As Triangulo
        Dim V1, v2, V3 As PointType
        ' A simple polygon of n vertices splits into n - 2 triangles, stored at 1..Ntri.
        Ntri = Nver - 2
        ReDim Trisal(Ntri)
        V1 = New PointType
        v2 = New PointType
        V3 = New PointType
        For K = 1 To Ntri
            Select Case Plan
                Case 1
                    V1.x = xy(1, ixy3(1, K))
                    V1.y = xy(2, ixy3(1, K))
                    V1.z = xy(3, ixy3(1, K))
                    v2.x = xy(1, ixy3(2, K))
                    v2.y = xy(2, ixy3(2, K))
                    v2.z = xy(3, ixy3(2, K))
                    V3.x = xy(1, ixy3(3, K))
                    V3.y = xy(2, ixy3(3, K))
                    V3.z = xy(3, ixy3(3, K))
                ' Plane 2 stored (x, z, y), so rows 2 and 3 go back to z and y.
                Case 2
                    V1.x = xy(1, ixy3(1, K))
                    V1.z = xy(2, ixy3(1, K))
                    V1.y = xy(3, ixy3(1, K))
                    v2.x = xy(1, ixy3(2, K))
                    v2.z = xy(2, ixy3(2, K))
                    v2.y = xy(3, ixy3(2, K))
                    V3.x = xy(1, ixy3(3, K))
                    V3.z = xy(2, ixy3(3, K))
                    V3.y = xy(3, ixy3(3, K))
                ' Plane 3 stored (y, z, x), so row 3 goes back to x.
                Case 3
                    V1.y = xy(1, ixy3(1, K))
                    V1.z = xy(2, ixy3(1, K))
                    V1.x = xy(3, ixy3(1, K))
                    v2.y = xy(1, ixy3(2, K))
                    v2.z = xy(2, ixy3(2, K))
                    v2.x = xy(3, ixy3(2, K))
                    V3.y = xy(1, ixy3(3, K))
                    V3.z = xy(2, ixy3(3, K))
                    V3.x = xy(3, ixy3(3, K))
            End Select
            Trisal(K) = New Triangulo
            Trisal(K) = Triangulo.LlenaConVertices(V1, v2, V3)
        Next K
        Return (Trisal)
    End Function

#Region "Triangulation"
    ''' <summary>
    ''' Triangulates a polygon. Every polygon can be triangulated in the space(somethimes you 
    ''' need more than one plane to triangulate a given polygon) But, this process it isn't
    ''' always well-defined(there are degenerated polygons that can't be decomposed in a
    ''' well-oriented triangles). So <paramref name="Plano"/> is set to 0 when triangulation is
    ''' possible,but fault,and the output array of fault will be nothing.
    ''' </summary>
    ''' <param name="errMsg">string that describes fault</param>
    ''' <param name="Plano">Coordinate plane index in which function detects triangulation is
    ''' possible, triangles in this way have a center of gravity almost perpendicular to<paramref name="Plano"/>,
    ''' so this one is set in 1,2 or 3 if triangulation is possible, and in 0 otherwise</param>
    ''' <returns>array of triangles generated, in the clockwise sense in the antic
    ''' lock object.Their indexes in this array correspond with the polygon's ones
    ''' in the clockwise sense in the trigonometric object.</returns>
    ''' <remarks></remarks>
    Public Function Triangulate(ByRef errMsg As ArrayList, Optional ByRef Plano As Short = Nothing) As Triangulo()
        Dim Tri() As Triangulo
        errMsg = New ArrayList
        ' Plano stays 0 unless some plane succeeds.
        Plano = Nothing

        If Nver < 3 Then
            errMsg.Add("Polygon has too few vertex")
            Return Nothing
        End If
        Dim strErrMsgPlane1 As String = ""
        ' Planes are tried in the order XY, XZ, YZ, and the first success wins. errMsg is then
        ' cleared; otherwise it holds one line per failed plane.
        Tri = TriangulateInPlane(1, strErrMsgPlane1)
        If Not IsNothing(Tri) Then
            errMsg.Clear()
            Plano = 1
            Return Tri
        End If
        errMsg.Add("In plane XY: " & strErrMsgPlane1)


        Tri = TriangulateInPlane(2, strErrMsgPlane1)
        If Not IsNothing(Tri) Then
            errMsg.Clear()
            Plano = 2
            Return Tri
        End If
        errMsg.Add("In plane XZ: " & strErrMsgPlane1)
        Tri = TriangulateInPlane(3, strErrMsgPlane1)
        If Not IsNothing(Tri) Then
            errMsg.Clear()
            Plano = 3
            Return Tri
        End If
        errMsg.Add("In plane YZ: " & strErrMsgPlane1)
        Plano = Nothing
        Return Nothing
    End Function

    Private Function TriangulateInPlane(ByVal IPlano As Short, ByRef errMsg As String) As Triangulo()
        Dim POL As Poligono
        Dim Ntri, NV As Integer
        Dim area, areaXY, X, Y, Z As Double
        Dim xy(,) As Double
        Dim ixy() As Short
        Dim ixy3(,) As Short
        Dim KK1, KK2, KK3 As Short
        errMsg = ""
        If Nver < 3 Then
            errMsg = "Polygon has too few vertex"
            Return Nothing
        End If

        POL = New Poligono(Nver)
        POL.IgualaCon(Me)

        ' Coordinates are permuted so the chosen plane becomes x, y: plane 2 stores (x, z, y),
        ' and plane 3 stores (y, z, x). AcomodaTriangulos undoes the same permutation, so the
        ' two must change together.
        For K = 1 To Nver
            Select Case IPlano
                Case 1
                    X = POL.mvarVertice(K).x
                    Y = POL.mvarVertice(K).y
                    Z = POL.mvarVertice(K).z
                Case 2
                    X = POL.mvarVertice(K).x
                    Y = POL.mvarVertice(K).z
                    Z = POL.mvarVertice(K).y
                Case 3
                    X = POL.mvarVertice(K).y
                    Y = POL.mvarVertice(K).z
                    Z = POL.mvarVertice(K).x
            End Select
            POL.SetVertex(K, New PointType(X, Y, Z))
        Next K

        If POL.IsComplex(errMsg) Then Return Nothing
        ' Orientation is set counter-clockwise before the vertices reach Deldivide.
        POL.PonSentido(TipoSentido.CounterClockWise)
        area = POL.Area()
        areaXY = POL.AreaXYOfBounds
        If (areaXY > 0) Then 'Be aware of floatin point operations
            ' Flatness is measured against the bounding box, so the test ignores units. For a
            ' 100 by 100 box, any area up to 1e-4 is rejected.
            If (area / areaXY <= 0.00000001) Then
                errMsg = "Polygon has null area in this plane"
                Return Nothing
            End If
        Else
            errMsg = "Polygon has null area in this plane"
            Return Nothing
        End If
        Ntri = Nver - 2
        ' Rows 1 to 3 of xy hold the permuted x, y, z of each vertex, and ixy holds the vertex
        ' numbers 1..Nver. AcomodaTriangulos reads ixy3(1..3, K) as the vertex numbers of
        ' triangle K.
        ReDim xy(3, Nver), ixy(Nver), ixy3(3, Nver)
        ' KK1 is Short, so a polygon with more than 32767 vertices overflows here.
        For KK1 = 1 To Nver
            KK2 = KK1
            xy(1, KK2) = POL(KK1).x
            xy(2, KK2) = POL(KK1).y
            xy(3, KK2) = POL(KK1).z
            ixy(KK2) = KK2
        Next KK1
        KK3 = Nver
        basFuentes.Deldivide(KK3, ixy, xy, Ntri, ixy3)
        Return AcomodaTriangulos(IPlano, xy, ixy3)
    End Function
#End Region
    ''' <summary>
    ''' returns true if segments defined by adjacent lines and columns cross
    ''' </summary>
    ''' <param name="errMsg">string containing a description of crossing pair of segments</param>
    ''' <returns>true if any two segments cross, false otherwise</returns>
    ''' <remarks>All segments are checked for crosses in N squared. Function complexity is N squared 
    ''' being N the number of vertex of the polygon</remarks>
    Public Function IsComplex(ByRef errMsg As String) As Boolean

        Dim Kv1, Kv2, Kv3, Kv4 As Integer
        Dim nv As Integer
        Dim Ns() As Segmento
        errMsg = ""
        ' Any two vertices with equal x and y, adjacent or not, make the polygon complex, and
        ' every such pair is listed. z is ignored.
        For Kv1 = 1 To Nver
            For kv2 = Kv1 + 1 To Nver
                If Vertice(Kv1).x = Vertice(kv2).x And Vertice(Kv1).y = Vertice(kv2).y _
                   Then errMsg += "Vertex " & Kv1 & " and " & kv2 & " are the same" & vbNewLine
            Next
        Next
        If Not errMsg = "" Then Return True

        nv = Nver
        ReDim Ns(nv)

        ' Segment i joins vertex i to i + 1, and the last one wraps to vertex 1 to close the
        ' ring.
        For Kv1 = 1 To Nver
            Kv2 = Kv1 + 1
            If Kv2 > Nver Then Kv2 = 1
            Ns(Kv1) = New Segmento(Vertice(Kv1), Vertice(Kv2))
        Next
        'Look for just one intersection
        For Kv1 = 1 To nv
            ' Every crossing pair is added to errMsg, not only the first.
            For Kv2 = Kv1 + 1 To nv
                If Segmento.TheseSegmentsCross(Ns(Kv1), Ns(Kv2)) Then
                    errMsg += "Segments " & Kv1 & " and " & Kv2 & " intersect" & vbNewLine
                End If
            Next
        Next
        If errMsg = "" Then
            Return False
        Else
            Return True
        End If

    End Function
End Class
#End Region
