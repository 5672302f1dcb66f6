' Models a seismic source as a cloud of points read from an external .ssg file, each point
' carrying its own rupture plane. Loaders and the shape reader only fill three parameters (file
' name, K1, K2) through the base class LoadData. Validate then opens the file and fills the raw
' vertices, their kilonormalized copies and the matching planes. Drawing, closest-site and
' closest-hypocenter searches, the centroid and uniform-focus generation all read those arrays, so
' Validate must succeed before any of them give meaningful results. Rupture size grows
' exponentially with magnitude through K1 and K2.
Imports Crisis2008.Parametros
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Enumeraciones
Imports Crisis.Geometry
Imports System.IO
Imports System.Drawing
Imports Crisis2008.Seismicity
Imports Crisis2008.DivisionRecursiva

<Serializable()> _
Public Class GeometrySSG
    Inherits BaseGeometry
    Implements IGeometry
    ''' <summary>
    ''' Directory used by Validate to resolve a relative SSG file name; set by LoadFrom2008DatFile
    ''' and cleared again when reading the file fails.
    ''' </summary>
    Private mvarOriginalPath As String = ""
    ''' <summary>
    ''' K1, K2 and SSGFile look up the parameter dictionary by the keys registered in the
    ''' constructor, so renaming a key there breaks these getters.
    ''' </summary>
    Private ReadOnly Property K1 As Double
        Get
            Return Me.Parameter("K1").Value
        End Get
    End Property
    Private ReadOnly Property K2 As Double
        Get
            Return Me.Parameter("K2").Value
        End Get
    End Property
    Private ReadOnly Property SSGFile As String
        Get
            Return Me.Parameter("FileName").Value.ToString
        End Get
    End Property
    ReadOnly Property ShapeType As WELTEZO.FileTypes.TiposShape Implements IGeometry.ShapeType
        Get
            Return WELTEZO.FileTypes.TiposShape.ESHP_MultiPointSourceEN
        End Get
    End Property
    ''' <summary>
    ''' Builds a new list on every call in the fixed order FileName, K1, K2; WriteToShape and
    ''' LoadDataFromShape map DBF columns by this order.
    ''' </summary>
    Public ReadOnly Property Parameters As System.Collections.Generic.IList(Of IParameter) Implements IGeometry.Parameters

        Get
            Dim p As New List(Of IParameter)
            p.Add(Parameter("FileName"))
            p.Add(Parameter("K1"))
            p.Add(Parameter("K2"))
            Return p
        End Get
    End Property
    ''' <summary>
    ''' For example, K1 = 0.01 and K2 = 1.0 at magnitude 5 give 0.01 * e^5 ≈ 0.01 * 148.4 ≈ 1.48.
    ''' </summary>
    Public Function RuptureSize(ByVal mag As Double) As Double Implements IGeometry.RuptureSize
        Return K1 * Math.Exp(K2 * mag)
    End Function
    ''' <summary>
    ''' mvarVertices holds points as read from the file, VerticeKn holds the same points
    ''' kilonormalized, and mvarPlano(i) holds the plane of vertex i, leaving slot 0 unset; Validate
    ''' fills all three together with one slot per vertex.
    ''' </summary>
    Private mvarVertices As New Poligono(0)
    Private VerticeKn As New Poligono(0)
    Private mvarPlano As Triangulo()
    Private mvarHeader As String = ""
    ''' <summary>
    ''' Clears whatever parameters the base class registered and keeps only the file name
    ''' (restricted to *.ssg) and the two rupture coefficients.
    ''' </summary>
    Sub New()
        MyBase.New()
        Me.mvarParametros.Clear()

        Dim Extensions As New ArrayList
        Extensions.Add("*.ssg")
        Dim ppsf As New ParFile("FileName", "Empty", "File Name", Extensions, False)
        mvarParametros.Add(ppsf.Name, ppsf)

        Dim pK1 As New ParPrimitive("K1", TipoParametro.TDouble, 0, 0.0, 1.0E+20, "K1")
        mvarParametros.Add(pK1.Name, pK1)

        Dim pK2 As New ParPrimitive("K2", TipoParametro.TDouble, 0, 0.0, 1.0E+20, "K2")
        mvarParametros.Add(pK2.Name, pK2)
    End Sub
    ReadOnly Property Planos As Triangulo()
        Get
            Planos = mvarPlano
        End Get
    End Property
    Public ReadOnly Property VerticesKN As Poligono
        Get
            VerticesKN = VerticeKn
        End Get
    End Property
    ReadOnly Property Bounds As BoundingBox3D Implements IGeometry.Bounds
        Get
            Return mvarVertices.Bounds3D
        End Get
    End Property
    ''' <summary>
    ''' Paints the faint bounding rectangle of all vertices in the chosen projection, then a circle
    ''' at each vertex; nothing is drawn before Validate has loaded points.
    ''' </summary>
    Public Sub Draw(ByRef G As Crisis.Graph2.GraficaWELTEZO, ByVal iplane As Short, ByVal alive As Boolean, ByVal lineColor As System.Drawing.Color, ByVal fillColor As Color, ByVal triangulated As Boolean, ByVal drawCircles As Boolean) Implements IGeometry.Draw
        Dim m As Integer = Me.NumVertex
        If m = 0 Then Exit Sub
        Dim x(4) As Double
        Dim y(4) As Double
        Dim Limite As BoundingBox3D = mvarVertices.Bounds3D
        Dim i As Integer
        Dim ua, ub As Short
        ' Planes 1, 2 and 3 project onto XY, XZ and YZ; depth is negated so deeper points plot
        ' lower, and the four corners use indices 1 to 4 with index 0 unused.
        Select Case iplane
            Case 1
                'XY
                x(1) = Limite.Xmin
                y(1) = Limite.Ymin
                x(2) = Limite.Xmax
                y(2) = Limite.Ymin
                x(3) = Limite.Xmax
                y(3) = Limite.Ymax
                x(4) = Limite.Xmin
                y(4) = Limite.Ymax
            Case 2
                'XZ
                x(1) = Limite.Xmin
                y(1) = -Limite.Zmin
                x(2) = Limite.Xmax
                y(2) = -Limite.Zmin
                x(3) = Limite.Xmax
                y(3) = -Limite.Zmax
                x(4) = Limite.Xmin
                y(4) = -Limite.Zmax
            Case 3
                'YZ
                x(1) = Limite.Ymin
                y(1) = -Limite.Zmin
                x(2) = Limite.Ymax
                y(2) = -Limite.Zmin
                x(3) = Limite.Ymax
                y(3) = -Limite.Zmax
                x(4) = Limite.Ymin
                y(4) = -Limite.Zmax
        End Select
        ' Alpha 10 of 255 keeps the box nearly transparent so the vertex circles stay visible over
        ' it.
        Dim clr = Color.FromArgb(10, fillColor.R, fillColor.G, fillColor.B)
        G.DibujaPoligonoArray(x, y, 4, clr, clr, Crisis.Graph2.FillStyle.sdSolid, Not alive, True)
        ' Resizes to m + 1 slots so the 1-based vertex loop below fits.
        ReDim x(m), y(m)
        Select Case iplane
            Case 1
                For i = 1 To m
                    x(i) = mvarVertices.Vertice(i).x
                    y(i) = mvarVertices.Vertice(i).y
                Next i
            Case 2
                For i = 1 To m
                    x(i) = mvarVertices.Vertice(i).x
                    y(i) = -mvarVertices.Vertice(i).z
                Next i
            Case 3
                For i = 1 To m
                    x(i) = mvarVertices.Vertice(i).y
                    y(i) = -mvarVertices.Vertice(i).z
                Next i
        End Select
        For i = 1 To m
            G.DibujaCirculo(x(i), y(i), lineColor, Crisis.Graph2.GraficaWELTEZO.TipoPoint.pCircle)
        Next i
    End Sub
    ''' <summary>
    ''' Scans the kilonormalized vertices for the one nearest the site, keeping the first on ties,
    ''' then builds a hypocenter at that vertex using the plane stored for the same index.
    ''' </summary>
    Public Function getClosestHypocenter(ByVal siteKn As PointType) As Seismicity.Hypocenter Implements IGeometry.getClosestHypocenter
        'We first look for the distance to each vertex
        Dim mvarDist As Double = 1.0E+20
        Dim Ver As New PointType
        Dim iver As Integer = 0
        Dim vertemp As New PointType
        Dim dist As Double
        For i As Integer = 1 To Me.NumVertex
            Ver.IgualaCon(VerticeKn.Vertice(i))
            dist = (siteKn - Ver).Magnitud
            If dist < mvarDist Then
                mvarDist = dist
                iver = i
                vertemp.IgualaCon(Ver)
            End If
        Next i
        Dim trian As New Triangulo
        trian.Iguala(mvarPlano(iver))
        Dim hmin As New Hypocenter
        hmin.FillHypoGeometry(trian, vertemp, 0.0, Me.RuptureType, 0, 1.0, Nothing)
        Return hmin
    End Function
    'Fortran Chain: subrutine siteilla4in
    ' Calcula el punto de la geometria estocastica mas cercano al
    ' sitio
    'In this case there is no precalculated representative fault
    'We first must search for the closest vertex (side)
    Public Function getClosestSite(ByVal siteKn As PointType, ByVal distanceType As Enumeraciones.TipoDistancia) As PointType Implements IGeometry.getClosestSite
        ' Returns a copy of the nearest kilonormalized vertex; with no vertices the freshly
        ' created PointType is returned unchanged.
        getClosestSite = New PointType
        '
        ' First we search for the closest vertex among those of this SSG
        '
        Dim mvarDist As Double = 1.0E+20
        Dim Ver As PointType
        Dim dist As Double
        For i As Integer = 1 To Me.NumVertex
            Ver = VerticeKn.Vertice(i)
            dist = (Ver - siteKn).Magnitud
            If dist < mvarDist Then
                mvarDist = dist
                getClosestSite.IgualaCon(Ver)
            End If
        Next
        ' We don't have to compute the closest geographical
        ' so we leave it unassighned.
        Return getClosestSite
    End Function

    Public ReadOnly Property KNCentroid() As PointType Implements IGeometry.KNCentroid
        ' the Kn coordinates centroid
        Get
            ' Averages the kilonormalized vertices, e.g. (0,0,0) and (2,4,0) give (1,2,0); with no
            ' vertices the sum stays zero and an exception is raised instead of dividing by zero.
            KNCentroid = New PointType(0.0, 0.0, 0.0)
            For i As Integer = 1 To Me.NumVertex
                KNCentroid = KNCentroid + VerticeKn.Vertice(i)
            Next i
            If Me.NumVertex > 0 Then
                KNCentroid = KNCentroid * (1.0 / Me.NumVertex)
            Else
                Throw New InvalidCastException("An attempt has been made to compute the centroid of a multi-point source with no points")
            End If
        End Get
    End Property
    ''' <summary>
    ''' The first raw vertex, which also serves as the reference point when Validate kilonormalizes
    ''' every vertex.
    ''' </summary>
    ReadOnly Property KNPoint As PointType Implements IGeometry.KNPoint
        Get
            Return mvarVertices.Vertice(1)
        End Get
    End Property
    ReadOnly Property NumVertex As Integer Implements IGeometry.NumVertex
        Get
            Return mvarVertices.Nver
        End Get
    End Property
    ''' <summary>
    ''' Always zero for this geometry.
    ''' </summary>
    Public Function SourceSizeForSlipRate() As Double Implements IGeometry.SourceSizeForSlipRate
        Return 0.0
    End Function
    Public Function SuperClon() As IGeometry Implements IGeometry.SuperClon
        SuperClon = WELTEZO.CopiaProfunda.CopiaProfunda.SuperClon(Me)
    End Function
    ''' <summary>
    ''' Resolves the file path, reads every point and its normal into the vertex and plane arrays,
    ''' and returns a list of error messages, empty when all is well.
    ''' </summary>
    Public Function Validate() As System.Collections.ArrayList Implements IGeometry.Validate
        Dim FullFileName As String = ""
        Dim gssgdatfile As Integer
        Dim Result As New ArrayList
        ' A rooted name is used as is; otherwise it is joined to the directory remembered in
        ' mvarOriginalPath.
        If System.IO.Path.IsPathRooted(SSGFile) Then
            ' the DAT file provides the full path so the file must be located there
            FullFileName = SSGFile
        Else
            ' The DAT file do not provide the full path. It follows that the
            ' file must reside on the directory where the input dat file resides
            FullFileName = mvarOriginalPath & "\" & SSGFile
        End If
        Result = New System.Collections.ArrayList
        If Not File.Exists(FullFileName) Then
            Result.Add("SSG file " & FullFileName & " does not exist")
            Return Result
        Else
            gssgdatfile = FreeFile()
            Try
                Dim i As Integer
                FileOpen(gssgdatfile, FullFileName, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
                'read the header
                mvarHeader = LineInput(gssgdatfile).Trim
                Dim nverssf As Integer
                Input(gssgdatfile, nverssf)
                mvarVertices = New Poligono(nverssf)
                VerticeKn = New Poligono(nverssf)
                ReDim mvarPlano(nverssf)
                For i = 1 To nverssf
                    Dim vertice As New PointType
                    Input(gssgdatfile, vertice.x)
                    Input(gssgdatfile, vertice.y)
                    Input(gssgdatfile, vertice.z)
                    mvarVertices.SetVertex(i, vertice)
                    ' SetVertex runs first, so on the first pass KNPoint is already this vertex
                    ' and every point is kilonormalized relative to vertex 1.
                    VerticeKn.SetVertex(i, vertice.KiloNormaliza(KNPoint))
                    Dim Norma As New PointType
                    Input(gssgdatfile, Norma.x)
                    Input(gssgdatfile, Norma.y)
                    Input(gssgdatfile, Norma.z)
                    mvarPlano(i) = New Triangulo
                    ' along with this vector stay the unity vectors of
                    ' strike and dip unity vector.
                    ' Calculates the unity vectors of strike and dip
                    mvarPlano(i).Iguala(Norma.GetUnitVectorsFromNormal)
                Next
                FileClose(gssgdatfile)
                'performs some check in parameters
                If K1 < 0 Then
                    Result.Add("Parameter K1 must be positive in Geometry class " & ShortName)
                End If
                If K2 < 0 Then
                    Result.Add("Parameter K2 must be positive in Geometry class " & ShortName)
                End If
                Return Result
            Catch ex As Exception
                ' Any read or parse failure closes the file and clears the header and stored
                ' directory, returning the exception message as the only error.
                FileClose(gssgdatfile)
                mvarHeader = ""
                mvarOriginalPath = ""
                Result.Add(ex.Message)
                Return Result
            End Try
        End If
    End Function
    ''' <summary>
    ''' Lines for the results report, with the header taken from the last successful Validate.
    ''' </summary>
    Public Function WriteToResFile() As System.Collections.ArrayList Implements IGeometry.WriteToResFile
        Dim res As New ArrayList
        res.Add("    Smoothed geometry file: " & Me.SSGFile)
        res.Add("    Header:                 " & mvarHeader)
        res.Add("    Rupture parameter K1: " & Me.K1)
        res.Add("    Rupture parameter K2: " & Me.K2)
        Return res
    End Function
    ''' <summary>
    ''' Second line is "K1,K2" in invariant culture, the same form LoadFrom2012DatFile splits and
    ''' parses back.
    ''' </summary>
    Public Function WriteToDatFile() As ArrayList Implements IGeometry.WriteToDatFile
        Dim l As New ArrayList
        l.Add(SSGFile)
        l.Add(K1.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & K2.ToString(System.Globalization.CultureInfo.InvariantCulture))
        Return l
    End Function
    ReadOnly Property RuptureType As Enumeraciones.TipoRuptura Implements IGeometry.RuptureType
        ' this sets the rupture geometry to uniform
        Get
            Return TipoRuptura.Area
        End Get
    End Property

    ''' <summary>
    ''' Only the file name is read from the stream here; K1 and K2 come from the caller, and the dat
    ''' directory is kept for Validate.
    ''' </summary>
    Public Sub LoadFrom2008DatFile(ByVal sr As System.IO.StreamReader, ByVal datFilePath As String, ByVal treatAsFault As Boolean, ByVal breaksalways As Boolean, ByVal K1 As Double, ByVal k2 As Double) Implements IGeometry.LoadFrom2008DatFile
        Dim ht As Hashtable
        mvarOriginalPath = datFilePath
        ht = New Hashtable
        ht.Add("FileName", sr.ReadLine.Trim) 'SSF file
        ht.Add("K1", K1)
        ht.Add("K2", k2)
        LoadData(ht, datFilePath)

    End Sub
    ' for version 2010. Intended to add the path (wrk) or a link to the dat file.
    Public Sub LoadFrom2012DatFile(ByVal sr As StreamReader, ByVal datFilePath As String) Implements IGeometry.LoadFrom2012DatFile
        Dim ht As Hashtable
        Dim SSGFilePath As String
        Dim SiteParms() As Char = {" "c, ","c}
        Dim values() As String
        ht = New Hashtable
        ' A relative name is made absolute against the dat file's directory before it is stored.
        SSGFilePath = sr.ReadLine.Trim ' File defining the ssg
        If Not IO.Path.IsPathRooted(SSGFilePath) Then
            SSGFilePath = datFilePath & "\" & SSGFilePath
        End If
        ht.Add("FileName", SSGFilePath) 'SSF file
        ' Either spaces or commas separate the values, e.g. "0.5, 1.2" splits into "0.5" and
        ' "1.2"; fewer than two values makes the indexing below throw.
        values = sr.ReadLine.Split(SiteParms, StringSplitOptions.RemoveEmptyEntries)
        ht.Add("K1", Double.Parse(values(0), System.Globalization.CultureInfo.InvariantCulture))
        ht.Add("K2", Double.Parse(values(1), System.Globalization.CultureInfo.InvariantCulture))


        LoadData(ht, datFilePath)

    End Sub

    Public Function getUniformFocii(ByVal Site As Crisis.Geometry.PointType, _
                                       ByVal SiteKn As Crisis.Geometry.PointType, _
                                       ByVal RMax As Double, ByVal TamMin As Double, _
                                       ByVal FactMin As Double, ByVal poissonSeismicity As Boolean) As List(Of Seismicity.Hypocenter) Implements IGeometry.getUniformFocii
        ' Generates foci by recursive division around the site using the kilonormalized vertices
        ' and their planes, so Validate must have run first.
        Dim dr As New Crisis2008.DivisionRecursiva.DivisionRecursiva(SiteKn, RMax, TamMin, FactMin, RuptureType)
        getUniformFocii = dr.GetUniformFocii(VerticesKN, mvarPlano, poissonSeismicity)
    End Function
    Public Sub WriteToShape(ByVal InitialField As Integer, ByRef shrec As WELTEZO.FileTypes.ShapeRecord, ByRef DBRec As WELTEZO.FileTypes.DBFRecord) Implements IGeometry.WriteToShape
        ' The shape file contains only vertices of this source
        shrec = New WELTEZO.FileTypes.ShapeRecord(ShapeType)
        For i As Integer = 1 To mvarVertices.Nver
            shrec.AddPoint(Me.mvarVertices.Vertice(i), 0.0)
        Next i
        Dim clase As Integer = InitialField
        For Each par As IParameter In Me.Parameters
            DBRec.Valor(clase) = CType(par.Value, Object).ToString()
            clase += 1
        Next par
    End Sub
    Public Sub LoadDataFromShape(ByVal Kini As Integer, ByVal recSHp As WELTEZO.FileTypes.ShapeRecord, ByVal dbRec As WELTEZO.FileTypes.DBFRecord, ByVal shapePath As String) Implements IGeometry.LoadDataFromShape
        Dim ht As New Hashtable
        Dim clase As Integer = Kini
        ' Reads the DBF fields from Kini in the same order WriteToShape wrote them, trimmed as
        ' strings, and passes them to LoadData with the shape's path.
        For Each par As IParameter In Me.Parameters
            ht.Add(par.Name, CType(dbRec.Valor(clase), Object).ToString().Trim)
            clase += 1
        Next par
        LoadData(ht, shapePath)
    End Sub

    Public ReadOnly Property Description As String Implements IGeometry.Description
        Get
            ' Returns the header line of the .ssg file, which is empty until Validate reads it or
            ' after a failed read.
            Return Me.mvarHeader
        End Get
    End Property
    Public ReadOnly Property ShortName As String Implements IGeometry.ShortName
        Get
            Return "SSG"
        End Get
    End Property
End Class
