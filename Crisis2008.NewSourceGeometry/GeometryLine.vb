Imports Crisis.Geometry
Imports Crisis2008.Parametros
Imports Crisis2008.DivisionRecursiva
Imports Crisis.Graph2
Imports Crisis2008.Text
Imports WELTEZO.FileTypes
Imports Crisis2008.Seismicity
Imports Crisis2008.Enumeraciones
Imports Crisis2008.Exceptions
Imports Crisis2008.Parametros.Parameters
Imports System.Drawing

<Serializable()> Public Class GeometryLine
    Inherits BaseGeometry
    Implements IGeometry

    ''' <summary>
    ''' Segments are indexed 1 to NumVertex-1 and slot 0 is unused. Segment k joins vertices k and
    ''' k+1 in km relative to the first vertex. Only Validate fills this array, so every member that
    ''' reads it needs a successful Validate first.
    ''' </summary>
    Private mvarSegmentoKN() As Segmento

#Region "Constructors"
    Public Sub New()
        ' Clearing leaves only the four parameters added below. Their names are the keys used by
        ' the property getters, Parameters and the LoadData hashtables.
        mvarParametros.Clear()

        ' Agefacem un parámetro que es un polígono de dos vértices
        Dim polLine As New Poligono(2)
        ' The default has two vertices at 5 km depth with different x. Its length is nonzero and
        ' it meets the two-vertex minimum of Validate.
        polLine.AddVertex(New PointType(0, 0, 5.0#))
        polLine.AddVertex(New PointType(1, 0, 5.0#))
        Dim parVertex As New ParPolygon("Vertex", "Vertex", polLine, 2, True)
        mvarParametros.Add(parVertex.Name, parVertex)

        ' Breaks always
        Dim parBA As New ParBoolean("BreaksAlways", "Line breaks always", False)
        mvarParametros.Add(parBA.Name, parBA)

        ' K1 parameter of the rupture size regression
        Dim ParK1 As New ParPrimitive("K1", Interfases.TipoParametro.TDouble, 0, 0.0, 1 * 10 ^ 20, "K1")
        mvarParametros.Add(ParK1.Name, ParK1)

        ' K2 parameter of the rupture size regression
        Dim ParK2 As New ParPrimitive("K2", Interfases.TipoParametro.TDouble, 0, 0.0, 1 * 10 ^ 20, "K2")
        mvarParametros.Add(ParK2.Name, ParK2)
    End Sub
#End Region

#Region "Parameters"
    Private ReadOnly Property Vertex As Poligono
        Get
            Return CType(Me.Parameter("Vertex").Value, Poligono)
        End Get
    End Property

    Private ReadOnly Property BreaksAlways As Boolean
        Get
            Return CType(Me.Parameter("BreaksAlways").Value, Boolean)
        End Get
    End Property

    Private ReadOnly Property K1 As Double
        Get
            Return CType(Me.Parameter("K1").Value, Double)
        End Get
    End Property

    Private ReadOnly Property K2 As Double
        Get
            Return CType(Me.Parameter("K2").Value, Double)
        End Get
    End Property
#End Region


#Region "Geometric and Geographycal tools"
    ' Tipo de forma
    Public ReadOnly Property ShapeType() As WELTEZO.FileTypes.TiposShape Implements IGeometry.ShapeType
        Get
            Return WELTEZO.FileTypes.TiposShape.ARCZ
        End Get
    End Property

    ''' <summary>
    ''' Retorna una coleccíón de los parametros geométricos
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Parameters As IList(Of Interfases.IParameter) Implements IGeometry.Parameters
        Get
            Dim listaParametros As New Generic.List(Of Interfases.IParameter)

            ' This order fixes the DBF column order in WriteToShape and LoadDataFromShape. The
            ' polygon takes no column, so the fields are BreaksAlways, K1, K2, and reordering
            ' shifts the columns of existing shapefiles.
            listaParametros.Add(Me.Parameter("BreaksAlways"))
            listaParametros.Add(Me.Parameter("Vertex"))
            listaParametros.Add(Me.Parameter("K1"))
            listaParametros.Add(Me.Parameter("K2"))

            Return listaParametros
        End Get
    End Property

    ''' <summary>
    ''' Computes the rupture size of the geometry
    ''' </summary>
    ''' <param name="mag">Magnitude</param>
    ''' <returns>Rupture size</returns>
    ''' <remarks></remarks>
    Public Function RuptureSize(ByVal mag As Double) As Double Implements IGeometry.RuptureSize
        ' With BreaksAlways, Validate requires K1 = 0, so this returns the same 0 the formula
        ' would. Otherwise, for K1 = 0.01, K2 = 1.5 and mag 6: 0.01 * e^9 ≈ 81.0.
        If BreaksAlways Then Return 0.0#
        Return Me.K1 * Math.Exp(Me.K2 * mag)
    End Function

    ''' <summary>
    ''' Devuelve el centroide del objeto geométrico
    ''' </summary>
    ''' <value>Puntos en grados y km</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property KNCentroid() As Crisis.Geometry.PointType Implements IGeometry.KNCentroid
        Get
            Dim Lt As Double
            Dim C As New PointType(0, 0, 0)
            Dim SumLt As Double = 0
            Dim Cs As PointType

            ' This is a length-weighted mean of the segment centroids in KN coordinates. For
            ' vertices (0,0), (3,0), (3,1) in km, lengths 3 and 1 with centroids (1.5,0) and
            ' (3,0.5) give (7.5/4, 0.5/4) = (1.875, 0.125).
            For io As Integer = 1 To NumVertex - 1
                Lt = mvarSegmentoKN(io).Length(False)
                Cs = mvarSegmentoKN(io).Centroide
                C += Cs * Lt
                SumLt += Lt
            Next

            If SumLt > 0 Then
                Return C * (1 / SumLt)
            Else
                ' Zero total length, as when all vertices coincide, throws instead of dividing by
                ' zero. Callers catching this must use InvalidCastException.
                Throw New System.InvalidCastException("An attempt has been made to compute the centroid of a line source with null length")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Devuelve los segmentos de que se sirve la clase para muestrear la línea 
    ''' </summary>
    ''' <value>Puntos en Km</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property KNSegments() As Segmento()
        Get
            Return mvarSegmentoKN
        End Get
    End Property

    ''' <summary>
    ''' Devuelve el rectangulo externo de la línea en grados
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Sobreescribe el método de la clase base puesto que no 
    ''' se puede obtener el limite calculando el limite de los segmentos
    ''' en Km</remarks>
    Public ReadOnly Property Bounds() As Crisis.Geometry.BoundingBox3D Implements IGeometry.Bounds
        Get
            ' The box comes from the vertices in degrees, not from the km segments, as the remarks
            ' explain.
            Return Vertex.Bounds3D
        End Get
    End Property


    ''' <summary>
    ''' Dibuja la geometría
    ''' </summary>
    ''' <param name="G">Gráfica</param>
    ''' <param name="iplane">Plano de dibujo (1=plano Z=0; 2=X=0; 3:Y=0)</param>
    ''' <param name="alive"></param>
    ''' <param name="lineColor"></param>
    ''' <param name="fillColor"></param>
    ''' <param name="triangulated"></param>
    ''' <param name="drawCircles">Indica si hay que dibujar círculos de color rojo en el primer
    ''' vértice y de color azul en el segundo</param>
    ''' <remarks></remarks>
    Public Sub Draw(ByRef G As Crisis.Graph2.GraficaWELTEZO, iplane As Short, alive As Boolean, lineColor As Color, fillColor As Color, triangulated As Boolean, drawCircles As Boolean) Implements IGeometry.Draw
        If NumVertex = 0 Then Exit Sub
        ' Arrays are sized NumVertex+1 so that 1-based vertex numbers index them directly. Element
        ' 0 stays 0.
        Dim myX(NumVertex) As Double
        Dim myY(NumVertex) As Double

        ' Planes 2 and 3 negate z so that greater depth is drawn lower.
        Select Case iplane
            Case 1
                For i As Integer = 1 To NumVertex
                    myX(i) = Vertex.Vertice(i).x
                    myY(i) = Vertex.Vertice(i).y
                Next i
            Case 2
                For i As Integer = 1 To NumVertex
                    myX(i) = Vertex.Vertice(i).x
                    myY(i) = -Vertex.Vertice(i).z
                Next i
            Case 3
                For i As Integer = 1 To NumVertex
                    myX(i) = Vertex.Vertice(i).y
                    myY(i) = -Vertex.Vertice(i).z
                Next i
        End Select

        G.DibujaPolilinea(myX, myY, NumVertex, lineColor, 1)
        If drawCircles Then
            ' The red and blue circles mark the first and second vertex and so show the line's
            ' direction.
            G.DibujaCirculo(myX(1), myY(1), Color.Red, 6)
            G.DibujaCirculo(myX(2), myY(2), Color.Blue, 6)
        End If
    End Sub

    ''' <summary>
    ''' Busca el foco más cercano a un sitio
    ''' </summary>
    ''' <param name="siteKn">Sitio</param>
    ''' <returns></returns>
    ''' <remarks>Sólo busca entre los puntos que determinan los segmentos que definen la fuente</remarks>
    Public Function getClosestHypocenter(ByVal siteKn As Crisis.Geometry.PointType) As Seismicity.Hypocenter Implements IGeometry.getClosestHypocenter
        ' 1E+20 is a start value larger than any real distance, so the first segment always
        ' becomes the current minimum.
        Dim minDist As Double = 1.0E+20
        Dim myDist As Double
        Dim ptClose As New PointType()
        Dim ptOrg As New PointType()
        Dim segIndex As Integer = 0

        For n = 1 To NumVertex - 1
            myDist = mvarSegmentoKN(n).MinDistToSite(siteKn, ptClose)
            If myDist < minDist Then
                minDist = myDist
                ptOrg.IgualaCon(ptClose)
                segIndex = n
            End If
        Next

        ' The unit vectors of the nearest segment set the orientation of the returned hypocenter.
        Dim vectoresUnitarios As Triangulo = mvarSegmentoKN(segIndex).SacaVectoresUnitarios
        getClosestHypocenter = New Seismicity.Hypocenter()
        getClosestHypocenter.FillHypoGeometry(vectoresUnitarios, ptOrg, 0, RuptureType, 0, 1.0, Nothing)
    End Function

    ''' <summary>
    ''' Encuentra el punto de la superficie más cercano a un sitio cuando se miden las distancias 
    ''' de acuerdo con el método distanceType
    ''' </summary>
    ''' <param name="siteKn"></param>
    ''' <param name="distanceType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getClosestSite(ByVal siteKn As PointType, ByVal distanceType As Enumeraciones.Enumeraciones.TipoDistancia) As PointType Implements IGeometry.getClosestSite
        ' The 1E+20 start makes the first segment's distance always accepted.
        Dim minDist As Double = 1.0E+20
        Dim myDist As Double
        Dim myseg As Segmento

        getClosestSite = New PointType()
        For n = 1 To NumVertex - 1
            Dim myPtOut As New PointType
            myseg = New Segmento(mvarSegmentoKN(n).Vertice(1), mvarSegmentoKN(n).Vertice(2))
            ' For JyB distance both ends of this copy of the segment are set to the site depth. The
            ' vertical offset then vanishes and only the horizontal distance is compared.
            If distanceType = Enumeraciones.Enumeraciones.TipoDistancia.JyB Then
                myseg.Vertice(1).z = siteKn.z
                myseg.Vertice(2).z = siteKn.z
            End If
            myDist = myseg.MinDistToSite(siteKn, myPtOut)
            If myDist < minDist Then
                minDist = myDist
                getClosestSite.IgualaCon(myPtOut)
            End If
        Next
    End Function
#End Region

#Region "Particle properties"
    ''' <summary>
    ''' Devuelve el punto que se usa como referencia: el primer vertice para las líneas
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property KNPoint() As Crisis.Geometry.PointType Implements IGeometry.KNPoint
        Get
            ' This point is the origin passed to KiloNormaliza in Validate, so KN coordinates are
            ' km measured from the first vertex.
            Return Vertex.Vertice(1)
        End Get
    End Property

    Public ReadOnly Property NumVertex() As Integer Implements IGeometry.NumVertex
        Get
            Return Vertex.Nver
        End Get
    End Property

    Public Function SourceSizeForSlipRate() As Double Implements IGeometry.SourceSizeForSlipRate
        Return 0.0
    End Function
#End Region

#Region "Validacion y clonado"
    Public Function SuperClon() As IGeometry Implements IGeometry.SuperClon
        Return WELTEZO.CopiaProfunda.CopiaProfunda.SuperClon(Of GeometryLine)(Me)
    End Function

    ''' <summary>
    ''' Valida la entrada de datos en este objeto
    ''' </summary>
    ''' <returns>ArrayList con la descripción de los errores (vacío si no hay errores)</returns>
    ''' <remarks></remarks>
    Public Function Validate() As System.Collections.ArrayList Implements IGeometry.Validate
        Dim myError As New ArrayList
        Dim PolKn As Poligono

        ' All input checks run before any KN geometry is built, so a report lists every problem at
        ' once.
        If NumVertex < 2 Then myError.Add("At least 2 vertex are required for a line source")

        If K1 < 0 Then myError.Add("Parameter K1 cannot be negative")
        If K2 < 0 Then myError.Add("Parameter K2 cannot be negative")
        If BreaksAlways Then
            ' When the line breaks always, the rupture size must not depend on the regression, so
            ' both coefficients have to be zero.
            If K1 <> 0 Then myError.Add("If the line breaks always, K1 must be equal to 0")
            If K2 <> 0 Then myError.Add("If the line breaks always, K2 must be equal to 0")
        End If


        ' Any error returns before the segments are rebuilt, so mvarSegmentoKN keeps whatever the
        ' last successful validation left.
        If myError.Count > 0 Then Return myError

        'Creo la geometria KN
        PolKn = New Crisis.Geometry.Poligono(NumVertex)
        For k = 1 To NumVertex
            PolKn.SetVertex(k, Vertex.Vertice(k).KiloNormaliza(KNPoint))
        Next

        'Creo los segmentos
        ReDim mvarSegmentoKN(NumVertex - 1)
        For k = 1 To NumVertex - 1
            mvarSegmentoKN(k) = New Crisis.Geometry.Segmento(PolKn.Vertice(k), PolKn.Vertice(k + 1))
        Next

        Return myError
    End Function
#End Region

#Region "Entrada salida a ficheros"
    ''' <summary>
    ''' Escribe la definición del objeto en el Res
    ''' </summary>
    ''' <remarks></remarks>
    Public Function WriteToResFile() As ArrayList Implements IGeometry.WriteToResFile
        ' Four decimals, right-justified in 9 characters, keep the columns aligned under the
        ' header.
        Dim estilo As String = "###0.0000"
        Dim res As New ArrayList

        res.Add("    Number of vertex : " & NumVertex)
        res.Add("       Long          Lat       Depth(km)")
        For i = 1 To NumVertex
            res.Add("    " & NumberRightJustified(Vertex.Vertice(i).x, estilo, 9) &
                    "    " & NumberRightJustified(Vertex.Vertice(i).y, estilo, 9) &
                    "    " & NumberRightJustified(Vertex.Vertice(i).z, estilo, 9) & "    "
                   )
        Next
        res.Add("    Breaks always       : " & BreaksAlways.ToString)
        res.Add("    Rupture parameter K1: " & K1)
        res.Add("    Rupture parameter K2: " & K2)
        Return res
    End Function

    Public Function WriteToDatFile() As ArrayList Implements IGeometry.WriteToDatFile
        Dim output As New ArrayList
        Dim ic As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

        ' The layout is the vertex count, one "x,y,z" line per vertex, BreaksAlways, then "K1,K2".
        ' LoadFrom2012DatFile reads the same sequence, so change both together.
        output.Add(Me.Vertex.Nver)
        For i = 1 To Me.Vertex.Nver
            output.Add("  " & Me.Vertex.Vertice(i).x.ToString(ic) & "," & Me.Vertex.Vertice(i).y.ToString(ic) & "," & Me.Vertex.Vertice(i).z.ToString(ic))
        Next

        output.Add(BreaksAlways.ToString)
        ' LoadFrom2012DatFile splits this line on commas and spaces, so each value must format
        ' without either character.
        output.Add((K1).ToString(ic) & "," & (K2).ToString(ic))

        Return output
    End Function

    Public ReadOnly Property RuptureType() As Enumeraciones.Enumeraciones.TipoRuptura Implements IGeometry.RuptureType
        Get
            Return Enumeraciones.Enumeraciones.TipoRuptura.Line
        End Get
    End Property

    ''' <summary>
    ''' Reads the object from a .dat input file used for Crisis Version 2.00
    ''' </summary>
    ''' <param name="sr">Stream Reader</param>
    ''' <param name="datpathfile">Path where the geometry object data file is stored</param>
    ''' <param name="treatAsFault">boolean indicating whereas treat polylines as faults</param>
    ''' <param name="breaksAlways">boolean indicating whereas the rupture size</param>
    ''' <param name="K1">Parameter K1 of the rupture size regression formula</param>
    ''' <param name="K2">Parameter K2 of the rupture size regression formula</param>
    ''' <remarks>The intensity only variables (Kod,Cot,Signo and Nombre) are ignored
    ''' The parameters treatAsFault and breaksAlways superseed the kod and signo 
    ''' variables in the intensity data file</remarks>
    Public Sub LoadFrom2008DatFile(sr As IO.StreamReader, datpathfile As String,
                                   treatAsFault As Boolean, breaksAlways As Boolean, K1 As Double, K2 As Double) Implements IGeometry.LoadFrom2008DatFile
        Dim Nvertex As Integer
        Dim ht As Hashtable
        Dim Vertex As New Poligono(0)
        Dim CharSeparators(1) As Char
        Dim stringVector() As String
        Dim pt As PointType
        Dim ic As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

        'Leyendo el archivo de intensidad
        CharSeparators(0) = " "
        CharSeparators(1) = ","

        ' The first line is the vertex count. Only the first three fields of each vertex line are
        ' read, and any further fields are ignored.
        Nvertex = CType(sr.ReadLine(), Integer)
        For i = 1 To Nvertex
            pt = New PointType
            stringVector = CType(sr.ReadLine(), String).Split(CharSeparators, StringSplitOptions.RemoveEmptyEntries)
            pt.x = Double.Parse(stringVector(0), ic)
            pt.y = Double.Parse(stringVector(1), ic)
            pt.z = Double.Parse(stringVector(2), ic)
            Vertex.AddVertex(pt)
        Next

        ht = New Hashtable()
        ' These keys must match the parameter names registered in the constructor, because
        ' LoadData matches values by name.
        ht.Add("Vertex", Vertex)
        ' In the 2008 format BreaksAlways, K1 and K2 come from the caller, not from this file.
        ht.Add("BreaksAlways", breaksAlways)
        ht.Add("K1", K1)
        ht.Add("K2", K2)
        Me.LoadData(ht, datpathfile)
    End Sub

    ''' <summary>
    ''' Reads the object from a .dat input file used for Crisis Version 2.00
    ''' </summary>
    ''' <param name="sr">Stream Reader</param>
    ''' <param name="datPath">Path where the geometry object data file is stored</param>
    ''' <remarks></remarks>
    Public Sub LoadFrom2012DatFile(sr As IO.StreamReader, datPath As String) Implements IGeometry.LoadFrom2012DatFile
        Dim Nvertex As Integer
        Dim ht As Hashtable
        Dim Vertex As New Poligono(0)
        Dim CharSeparators(1) As Char
        Dim stringVector() As String
        Dim ic As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

        'Leyendo el archivo de intensidad
        CharSeparators(0) = " "
        CharSeparators(1) = ","


        Nvertex = CType(sr.ReadLine, Integer)
        For i = 1 To Nvertex
            Dim pt As New PointType
            stringVector = sr.ReadLine.Split(CharSeparators, StringSplitOptions.RemoveEmptyEntries)
            pt.x = Double.Parse(stringVector(0), ic)
            pt.y = Double.Parse(stringVector(1), ic)
            pt.z = Double.Parse(stringVector(2), ic)
            Vertex.AddVertex(pt)
        Next
        Vertex.NombrePol = "Vertex polyline"
        Vertex.Atributo = -1

        'LEER LAS VARIABLES 5 Y 6
        Dim BreaksAlways As Boolean = CBool(sr.ReadLine())
        stringVector = sr.ReadLine.Split(CharSeparators, StringSplitOptions.RemoveEmptyEntries)
        Dim K1 As Double = Double.Parse(stringVector(0), ic)
        Dim K2 As Double = Double.Parse(stringVector(1), ic)

        ht = New Hashtable()
        ht.Add("Vertex", Vertex)
        ht.Add("BreaksAlways", BreaksAlways)
        ht.Add("K1", K1)
        ht.Add("K2", K2)
        Me.LoadData(ht, datPath)
    End Sub

#End Region

#Region "Busqueda de focos"
    ''' <summary>
    ''' Crea una colección de focos que cubren uniformemente la geometría
    ''' </summary>
    ''' <param name="Site">Sitio en coordenadas reales (geográficas y Z en km)</param>
    ''' <param name="SiteKn">Sitio en coordenadas KN (x,y en km y Z en km)</param>
    ''' <param name="RMax">Distancia máxima en Km por encima de la cual no se exploran focos</param>
    ''' <param name="TamMin">Tamaño mínimo de un foco. Determina 
    ''' la máxima profunidad de recursividad</param>
    ''' <param name="FactMin">Factor que multiplica a la distancia mínima (entre la superficie 
    ''' de la geometría y el sitio considerado) para obtener la distancia máxima en Km que un foco
    ''' puede estar alejado de un sitio. Entre uno y otro límite una función suave va creciendo la profundidad
    ''' de recursión hasta que se llega al limite máximo impuesto por el parámetro TamMin</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getUniformFocii(Site As PointType, SiteKn As PointType, RMax As Double,
                                    TamMin As Double, FactMin As Double,
                                    poissonSeismicity As Boolean) As List(Of Seismicity.Hypocenter) Implements IGeometry.getUniformFocii
        ' Foci are generated from the KN segments, so Validate must have succeeded first.
        Dim dr As New DivisionRecursiva.DivisionRecursiva(SiteKn, RMax, TamMin, FactMin, Me.RuptureType)
        Return dr.GetUniformFocii(mvarSegmentoKN)
    End Function
#End Region

#Region "Shapefile"
    ''' <summary>
    ''' Escribe la geometría en un registro de un shapefile
    ''' </summary>
    ''' <param name="InitialField">Campo inicial dentro del registro DBF</param>
    ''' <param name="ShRec">Registro del shapefile</param>
    ''' <param name="DBRec">Registro del archivo DBF que acompaña al shapfile</param>
    ''' <remarks></remarks>
    Public Sub WriteToShape(InitialField As Integer, ByRef ShRec As ShapeRecord, ByRef DBRec As DBFRecord) Implements IGeometry.WriteToShape
        ShRec = New WELTEZO.FileTypes.ShapeRecord(13)


        Dim iDBfRec As Integer = InitialField
        ' Parameters are walked in their fixed order. The polygon supplies the shape points, and
        ' every other parameter takes the next DBF field from InitialField on.
        For Each par As Interfases.IParameter In Parameters
            If par.getParameterClass.isPolygon Then
                For i = 1 To Me.Vertex.Nver
                    ShRec.AddPoint(Me.Vertex.Vertice(i), 0)
                Next
            Else
                DBRec.Valor(iDBfRec) = par.Value.ToString
                iDBfRec += 1
            End If
        Next par
    End Sub

    ''' <summary>
    ''' Carga datos en la geometría a partir de los datos de un shapefile
    ''' </summary>
    ''' <param name="Kini">Campo inicial dentro del registro DBF</param>
    ''' <param name="recSHp">Registro del shapefile</param>
    ''' <param name="dbRec">Registro del archivo DBF que acompaña al shapfile</param>
    ''' <param name="shapePath">Ruta del shapefile</param>
    ''' <remarks></remarks>
    Public Sub LoadDataFromShape(ByVal Kini As Integer, ByVal recSHp As WELTEZO.FileTypes.ShapeRecord, ByVal dbRec As WELTEZO.FileTypes.DBFRecord, ByVal shapePath As String) Implements IGeometry.LoadDataFromShape
        Dim ht As New Hashtable
        Dim ejeVert As New Poligono(0)
        ' Shape points are read from index 1, matching the 1-based vertex numbering of Poligono.
        For k = 1 To recSHp.NumPoints
            ejeVert.AddVertex(recSHp.GetPoint(k, 0))
        Next
        ht.Add("Vertex", ejeVert)

        Dim i = Kini
        For Each par As Interfases.IParameter In Parameters
            If Not par.getParameterClass.isPolygon Then
                ' DBF values are passed as trimmed text, while the dat loaders pass typed Boolean
                ' and Double values.
                ht.Add(par.Name, dbRec.Valor(i).ToString.Trim)
                i = i + 1
            End If
        Next
        Me.LoadData(ht, shapePath)
    End Sub
#End Region

    ''' <summary>
    ''' Devuelve el tipo de geometría
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Description As String Implements IGeometry.Description
        Get
            Return "Geometry Line"
        End Get
    End Property

    Public ReadOnly Property ShortName As String Implements IGeometry.ShortName
        Get
            Return "Line"
        End Get
    End Property
End Class
