' Models an area seismic source as a polygon of 3D vertices, with rupture-size coefficients K1 and
' K2 and a user-supplied rupture-plane normal. Validate triangulates the polygon into mvarTri, and
' KiloNormalizeTriangles re-expresses those triangles relative to the first vertex in mvarKNTri.
' The centroid, closest-site, closest-hypocenter and uniform-focii calculations read mvarKNTri, so
' Validate or a triangulated Draw must run after the vertices change and before those
' calculations. Dat-file and shape loaders build a name-to-value hashtable and pass it to the
' inherited LoadData, while the writers emit the same parameters back out.
Imports Crisis.Graph2
Imports Crisis.Geometry
Imports Crisis2008.Parametros
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.DivisionRecursiva
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.Text
Imports Crisis2008.Seismicity
Imports System.math
Imports System.Drawing
Imports Crisis2008.Parametros.Parameters
Imports WELTEZO.CopiaProfunda
Imports Crisis2008.Exceptions
Imports WELTEZO.FileTypes
Imports System.IO

<Serializable()> Public Class GeometryAreaPlanes
  Inherits BaseGeometry
  Implements IGeometry

  ''' <summary>
  ''' These are one-element placeholder arrays until Validate fills them. Slot 0 is unused, and
  ''' triangles sit at indexes 1 to NumVertex - 2.
  ''' </summary>
  Private mvarTri() As Triangulo = New Triangulo(0) {}
  Private mvarKNTri() As Triangulo = New Triangulo(0) {}


  ''' <summary>
  ''' The defaults give a triangle at depth 5, K1 = K2 = 0 (allowed range 0 to 1e20) and a normal of
  ''' (0, 0, 1). With K1 = 0, every rupture size is 0.
  ''' </summary>
  Public Sub New()
    MyBase.New()
    ' Clearing first makes the table hold exactly these six entries, matching the Parameters list.
    mvarParametros.Clear()
    Dim newPolygon As ParPolygon
    Dim pK1 As ParPrimitive
    Dim pK2 As ParPrimitive
    Dim pNx, pNy, pNz As ParPrimitive
    Dim myPol As Poligono = New Poligono(0)
    myPol.AddVertex(New PointType(0, 0, 5))
    myPol.AddVertex(New PointType(1, 0, 5))
    myPol.AddVertex(New PointType(1, 1, 5))
    newPolygon = New ParPolygon("Vertex", "Vertex", myPol, 3, True)
    mvarParametros.Add(newPolygon.Name, newPolygon)
    pK1 = New ParPrimitive("K1", TipoParametro.TDouble, 0, 0.0, 1.0E+20, "K1")
    mvarParametros.Add(pK1.Name, pK1)
    pK2 = New ParPrimitive("K2", TipoParametro.TDouble, 0, 0.0, 1.0E+20, "K2")
    mvarParametros.Add(pK2.Name, pK2)
    pNx = New ParPrimitive("Nx", TipoParametro.TDouble, 0, -1.0E+20, 1.0E+20, "Normal Vector X")
    pNy = New ParPrimitive("Ny", TipoParametro.TDouble, 0, -1.0E+20, 1.0E+20, "Normal Vector Y")
    pNz = New ParPrimitive("Nz", TipoParametro.TDouble, 1, -1.0E+20, 1.0E+20, "Normal Vector Z")
    mvarParametros.Add(pNx.Name, pNx)
    mvarParametros.Add(pNy.Name, pNy)
    mvarParametros.Add(pNz.Name, pNz)
  End Sub

#Region "geometry Parameters"

#Region "Implementation of the Geometry parameters as properties"

  Private ReadOnly Property Vertex As Poligono
    Get
      Return Parameter("Vertex").Value
    End Get
  End Property

  Private ReadOnly Property K1 As Double
    Get
      Return Parameter("K1").Value
    End Get
  End Property

  Private ReadOnly Property K2 As Double
    Get
      Return Parameter("K2").Value
    End Get
  End Property

  ''' <summary>
  ''' The stored Nx, Ny and Nz are passed through Normaliza, so callers, including WriteToDatFile,
  ''' see that result rather than the raw components.
  ''' </summary>
  Private ReadOnly Property NormalVector As PointType
    Get
      Dim nx As Double = Parameter("Nx").Value
      Dim ny As Double = Parameter("Ny").Value
      Dim nz As Double = Parameter("Nz").Value
      Dim oPoint As New PointType(nx, ny, nz)
      Return oPoint.Normaliza
    End Get
  End Property

#End Region

  ''' <summary>
  ''' This fixed order is what WriteToShape and LoadDataFromShape use to map the non-polygon
  ''' parameters onto consecutive DBF fields: K1, K2, Nx, Ny, Nz.
  ''' </summary>
  Public ReadOnly Property Parameters As Generic.IList(Of IParameter) Implements IGeometry.Parameters
    Get
      Dim myoutput As New List(Of IParameter)
      myoutput.Add(Parameter("Vertex"))
      myoutput.Add(Parameter("K1"))
      myoutput.Add(Parameter("K2"))
      myoutput.Add(Parameter("Nx"))
      myoutput.Add(Parameter("Ny"))
      myoutput.Add(Parameter("Nz"))
      Return myoutput
    End Get
  End Property

  ''' <summary>
  ''' Rupture size grows exponentially with magnitude. With K1 = 0.01 and K2 = 1, magnitude 6 gives
  ''' 0.01 * e^6, about 4.03; with K2 = 0 the size stays constant at K1.
  ''' </summary>
  Public Function RuptureSize(mag As Double) As Double Implements IGeometry.RuptureSize
    Return K1 * Exp(K2 * mag)
  End Function

  Public Function Validate() As System.Collections.ArrayList Implements IGeometry.Validate
    Dim mymsg As System.Collections.ArrayList = New ArrayList
    Dim myerr As ArrayList
    Dim myPolygon As Poligono = CType(Me.Parameter("Vertex").Value, Poligono)
    ' A polygon closed by repeating its first vertex loses that last copy, so the triangulator
    ' sees each corner only once.
    If myPolygon.FirstVertex = myPolygon.LastVertex Then
      myPolygon.RemoveVertice(myPolygon.Nver)
    End If

    myerr = New ArrayList
    ' This is where both triangle arrays are refreshed. If triangulation reports errors, mvarKNTri
    ' is not rebuilt, and the triangulator's messages follow a header line.
    mvarTri = Me.Vertex.Triangulate(myerr)
    If myerr.Count > 0 Then
      mymsg.Add("Impossible to triangulate this source ")
      mymsg.AddRange(myerr)
    Else
      KiloNormalizeTriangles()
    End If


    ' These checks run even when triangulation failed, so all problems come back together. An
    ' empty list means the source is valid.
    If Me.K1 < 0 Then mymsg.Add("Parameter K1 cannot be negative")
    If Me.K2 < 0 Then mymsg.Add("Parameter K2 cannot be negative")
    Return mymsg
  End Function

  Public Function SuperClon() As IGeometry Implements IGeometry.SuperClon
    Return WELTEZO.CopiaProfunda.CopiaProfunda.SuperClon(Of GeometryAreaPlanes)(Me)
  End Function

  '
  '    Computes the size of the source, which is necessary for slip rates
  '
  Public Function SourceSizeForSlipRate() As Double Implements IGeometry.SourceSizeForSlipRate
    Return Vertex.Area
  End Function

  ReadOnly Property KNPoint As Crisis.Geometry.PointType Implements IGeometry.KNPoint
    Get
      ' The first vertex is the origin that KiloNormalizeTriangles uses for the kilo-normalized
      ' triangles.
      If Vertex.Nver > 0 Then
        Return Vertex.Vertice(1)
      Else
        Return Nothing
      End If
    End Get
  End Property


  ReadOnly Property Bounds As Crisis.Geometry.BoundingBox3D Implements IGeometry.Bounds
    Get
      Return Vertex.Bounds3D()
    End Get
  End Property

  '
  '     Gets coord of  the center of gravity of the Area Source Sourc
  '
  ReadOnly Property KNCentroid() As Crisis.Geometry.PointType Implements IGeometry.KNCentroid
    Get
      ' Computes the area-weighted mean of the triangle centroids in the kilo-normalized frame.
      ' For example, triangles of area 2 and 1 with centroids (0,0,0) and (3,0,0) give (3,0,0) / 3
      ' = (1,0,0). A zero total area throws instead of dividing.
      Dim myKD As Crisis.Geometry.PointType = New PointType(0, 0, 0)
      Dim Dist As Double = 0.0
      Dim auxKD As Crisis.Geometry.PointType
      Dim w As Double
      For i = 1 To Me.NumVertex - 2
        w = mvarKNTri(i).Area
        auxKD = mvarKNTri(i).Centroide
        myKD += auxKD * w
        Dist += w
      Next

      If Dist > 0 Then
        Return myKD * (1 / Dist)
      Else
        Throw New System.InvalidCastException("An attempt has been made to compute the centroid of an area source with null area")
      End If
    End Get
  End Property
  '
  '      If site-source is negative, it is computed the closest site-source distance,
  '     as well as the dip direction  of the area source with respect to this distance.
  '
  Public Function getClosestSite(ByVal siteKn As Crisis.Geometry.PointType, ByVal distanceType As TipoDistancia) As Crisis.Geometry.PointType Implements IGeometry.getClosestSite

    ' Scans every kilo-normalized triangle through a copy and keeps the point with the smallest
    ' MinDistToSite. With no triangles, the default point is returned.
    Dim myCP As Crisis.Geometry.PointType = New Crisis.Geometry.PointType
    Dim minDist As Double = 1.0E+20
    For i = 1 To Me.NumVertex - 2
      Dim KP1 As PointType
      KP1 = New PointType
      With Triangulo.LlenaConVertices(mvarKNTri(i)(1), mvarKNTri(i)(2), mvarKNTri(i)(3))
        ' For the JyB distance, the depths of a copy of the triangle are set to the site depth,
        ' so the vertical offset drops out.
        If distanceType = TipoDistancia.JyB Then
          .Vertice(1).z = siteKn.z
          .Vertice(2).z = siteKn.z
          .Vertice(3).z = siteKn.z
        End If
        Dim myDist As Double = .MinDistToSite(siteKn, KP1)
        If (myDist < minDist) Then
          minDist = myDist
          myCP.IgualaCon(KP1)
        End If
      End With
    Next
    Return myCP
  End Function
  '
  '     returns the nearest hypocenter location to SiteKn (that belongs to the source)
  '
  Public Function getClosestHypocenter(ByVal siteKn As Crisis.Geometry.PointType) As Hypocenter Implements IGeometry.getClosestHypocenter

    ' Runs the same nearest-triangle search as getClosestSite, but without setting depths to the
    ' site depth. The winning triangle index and point feed the hypocenter.
    Dim MinDist As Double = 1.0E+20
    Dim MinI As Integer
    Dim KP As New Crisis.Geometry.PointType
    Dim minKP As New Crisis.Geometry.PointType
    minI = 0
    For i = 1 To Me.Vertex.Nver - 2
      Dim Dist As Double = mvarKNTri(i).MinDistToSite(siteKn, KP)
      If Dist < MinDist Then
        minDist = Dist
        minI = i
        minKP.IgualaCon(KP)
      End If
    Next
    ' The hypocenter is built from the nearest triangle after SacaVectoresUnitarios and from the
    ' nearest point found on it.
    Dim MyTri As Triangulo = mvarKNTri(minI).SacaVectoresUnitarios()
    Dim myHypo As Hypocenter = New Hypocenter
    myHypo.FillHypoGeometry(MyTri, minKP, 0.0, Me.RuptureType, 0, 1.0, Nothing)
    Return myHypo

  End Function

  ''' <summary>
  ''' Produces a human-readable report in which each coordinate is formatted with "###0.00000" and
  ''' right-justified to width 9.
  ''' </summary>
  Public Function WriteToResFile() As System.Collections.ArrayList Implements IGeometry.WriteToResFile
    Dim myStrings As ArrayList = New ArrayList
    Dim Spac As String = "###0.00000"
    myStrings.Add("    Number of vertex : " & Vertex.Nver)
    myStrings.Add("       Long          Lat       Depth(km)")

    For i = 1 To Vertex.Nver
      myStrings.Add(
         "    " &
         NumberRightJustified(Vertex.Vertice(i).x, Spac, 9) &
         "    " &
         NumberRightJustified(Vertex.Vertice(i).y, Spac, 9) &
         "    " &
         NumberRightJustified(Vertex.Vertice(i).z, Spac, 9) &
         "    "
         )
    Next

    myStrings.Add("    Rupture parameter K1: " & K1)
    myStrings.Add("    Rupture parameter K2: " & K2)

    myStrings.Add("    Normal vector X     : " & NormalVector.x)
    myStrings.Add("    Normal vector Y     : " & NormalVector.y)
    myStrings.Add("    Normal vector Z     : " & NormalVector.z)
    Return myStrings
  End Function

  Public ReadOnly Property NumVertex As Integer Implements IGeometry.NumVertex
    Get
      Return Vertex.Nver
    End Get
  End Property

  Public Overloads Sub Draw(ByRef G As GraficaWELTEZO, iplane As Short, alive As Boolean, lineColor As Color, fillColor As Color, triangulated As Boolean, drawCircles As Boolean) Implements IGeometry.Draw
    ' Validate re-triangulates the source, and if it reports any error nothing is drawn.
    Dim myErr As ArrayList = Me.Validate
    If myErr.Count > 0 Then Exit Sub
    Dim iv As Integer
    Dim N As Integer = Me.NumVertex
    Dim x(N) As Double
    Dim y(N) As Double
    ' Plane 1 plots x against y, plane 2 x against negated depth, and plane 3 y against negated
    ' depth, so deeper points appear lower. Any other value leaves the arrays at zero.
    Select Case iplane
      Case 1
        For iv = 1 To N
          x(iv) = Me.Vertex.Vertice(iv).x
          y(iv) = Me.Vertex.Vertice(iv).y
        Next iv
      Case 2
        For iv = 1 To N
          x(iv) = Me.Vertex.Vertice(iv).x
          y(iv) = -Me.Vertex.Vertice(iv).z
        Next iv
      Case 3
        For iv = 1 To N
          x(iv) = Me.Vertex.Vertice(iv).y
          y(iv) = -Me.Vertex.Vertice(iv).z
        Next iv
    End Select

    ' Only the colour channels of fillColor are kept, and alpha is set to 20 of 255, giving a
    ' faint fill.
    Dim myFillColor As Color = Color.FromArgb(20, fillColor.R, fillColor.G, fillColor.B)
    G.DibujaPoligonoArray(x, y, N, lineColor, myFillColor, 1, Not alive, True)

    ' Red marks the first vertex and blue the second, which shows the direction of vertex order.
    If drawCircles Then
      G.DibujaCirculo(x(1), y(1), Color.Red, 6)
      G.DibujaCirculo(x(2), y(2), Color.Blue, 6)
    End If

    If triangulated Then
      DibujoTriangulación(G, iplane, lineColor)
    End If
  End Sub

  ''' <summary>
  ''' Writes the layout that LoadFrom2012DatFile reads back: a vertex count, one x,y,z line per
  ''' vertex, a K1,K2 line and a normal line. The invariant culture keeps "." as the decimal
  ''' separator on every machine locale.
  ''' </summary>
  Public Function WriteToDatFile() As System.Collections.ArrayList Implements IGeometry.WriteToDatFile
    Dim myStrings As ArrayList = New ArrayList
    Dim ic As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    myStrings.Add(Vertex.Nver)
    For i = 1 To Vertex.Nver
      myStrings.Add(
         "  " & Vertex.Vertice(i).x.ToString(ic) &
         "," & Vertex.Vertice(i).y.ToString(ic) &
         "," & Vertex.Vertice(i).z.ToString(ic)
         )
    Next

    myStrings.Add(K1.ToString(ic) & "," & K2.ToString(ic))
    Dim myVt As PointType = NormalVector
    myStrings.Add(myVt.x.ToString(ic) & "," & myVt.y.ToString(ic) & "," & myVt.z.ToString(ic))
    Return myStrings
  End Function

  Public ReadOnly Property RuptureType As TipoRuptura Implements IGeometry.RuptureType
    Get
      Return TipoRuptura.Area
    End Get
  End Property

  Public Sub LoadFrom2008DatFile(sr As IO.StreamReader, ByVal datPath As String, ByVal treatAsFault As Boolean, breaksAlways As Boolean, K1 As Double, K2 As Double) Implements IGeometry.LoadFrom2008DatFile
    ' Always throws, because this geometry has no 2008 file format to read.
    Throw New System.InvalidCastException("This function should never be called, because AreaPlanes did not exist in CRISIS2008")

  End Sub
  Public Sub LoadFrom2012DatFile(sr As IO.StreamReader, ByVal datPath As String) Implements IGeometry.LoadFrom2012DatFile
    ' Splitting on spaces and commas with empty entries removed accepts both "1.5,2" and "1.5  2"
    ' style lines.
    Dim separators() As Char = {" "c, ","c}
    Dim myCol As Hashtable = New Hashtable
    Dim ic As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    '
    '    List of parameters
    '
    Dim Nv As Integer = sr.ReadLine
    '-------------------------------------------------------------------------------------------
    '    READ THE VERTICES
    Dim myPol As Poligono = New Poligono(0)
    For i = 1 To Nv
      Dim point As PointType = New PointType
      Dim saux() = sr.ReadLine.Split(separators, StringSplitOptions.RemoveEmptyEntries)
      point.x = Double.Parse(saux(0), ic)
      point.y = Double.Parse(saux(1), ic)
      point.z = Double.Parse(saux(2), ic)
      myPol.AddVertex(point)
    Next
    myPol.NombrePol = "Vertex polygon"
    myPol.Atributo = -1
    myCol.Add("Vertex", myPol)
    '--------------------------------------------------------------------------
    'Read K1 and K2
    Dim L() = sr.ReadLine.Split(separators, StringSplitOptions.RemoveEmptyEntries)
    myCol.Add("K1", Double.Parse(L(0), ic))
    myCol.Add("K2", Double.Parse(L(1), ic))
    L = sr.ReadLine.Split(separators, StringSplitOptions.RemoveEmptyEntries)
    myCol.Add("Nx", Double.Parse(L(0), ic))
    myCol.Add("Ny", Double.Parse(L(1), ic))
    myCol.Add("Nz", Double.Parse(L(2), ic))
    ' Going through LoadData means the values read here are validated and HasChanged is updated
    ' like any other load. A bad value throws CrisisException with nothing applied.
    LoadData(myCol, datPath)
  End Sub

  Public Function getUniformFocii(Site As PointType, SiteKn As PointType, RMax As Double, TamMin As Double, FactMin As Double, poissonSeismicity As Boolean) As System.Collections.Generic.List(Of Seismicity.Hypocenter) Implements IGeometry.getUniformFocii
    ' Uses mvarKNTri, so the triangles must already have been built by Validate.
    Dim myAreaRec As DivisionRecursiva.DivisionRecursiva = New DivisionRecursiva.DivisionRecursiva(SiteKn, RMax, TamMin, FactMin, Me.RuptureType)
    Return myAreaRec.GetUniformFocii(mvarKNTri, Me.NormalVector)
  End Function

  ''' <summary>
  ''' The polygon parameter becomes the shape's points, with the first vertex repeated to close the
  ''' ring. The other five parameters go to consecutive DBF fields; for example, InitialField 4 puts
  ''' K1 in field 4 and Nz in field 8.
  ''' </summary>
  Public Sub WriteToShape(InitialField As Integer, ByRef ShRec As ShapeRecord, ByRef DBRec As DBFRecord) Implements IGeometry.WriteToShape
    ShRec = New ShapeRecord(ShapeType)
    Dim ik As Integer = InitialField
    For Each par As IParameter In Parameters()
      If par.getParameterClass.isPolygon() Then
        For iv = 1 To Vertex.Nver
          ShRec.AddPoint(Vertex.Vertice(iv))
        Next
        ShRec.AddPoint(Vertex.Vertice(1))
      Else
        DBRec.Valor(ik) = CType(par.Value, String)
        ik += 1
      End If
    Next
  End Sub

  '
  '   Load Geometry Data from a shape file (which contains a vertex and the data base of properties)
  '
  Public Sub LoadDataFromShape(ByVal Kini As Integer, ByVal recSHp As ShapeRecord, ByVal dbRec As DBFRecord, ByVal shapePath As String) Implements IGeometry.LoadDataFromShape
    Dim myCol As System.Collections.Hashtable = New System.Collections.Hashtable
    '
    ' Obtain the vertices
    '
    Dim myGeom As Poligono = New Poligono(0)
    ' The last shape point is skipped here and re-added only if it differs from the first, so a
    ' closed ring loses its duplicate closing point.
    For i = 1 To recSHp.NumPoints - 1
      myGeom.AddVertex(recSHp.GetPoint(i, 0))
    Next
    If recSHp.GetPoint(recSHp.NumPoints, 0) <> recSHp.GetPoint(1, 0) Then
      myGeom.AddVertex(recSHp.GetPoint(recSHp.NumPoints, 0))
    End If

    myCol.Add("Vertex", myGeom)

    ' Fields are read in the same order WriteToShape wrote them and trimmed as strings. LoadData
    ' then validates them.
    Dim ik As Integer = Kini
    For Each par As IParameter In Parameters
      If par.getParameterClass.isPolygon = False Then
        myCol.Add(par.Name, CType(dbRec.Valor(ik), String).Trim())
        ik += 1
      End If
    Next
    LoadData(myCol, shapePath)
  End Sub

#End Region

  ReadOnly Property Description As String Implements IGeometry.Description
    Get
      Return "Geometry Area, with rupture planes that can be specified by the user"
    End Get
  End Property


  ReadOnly Property ShortName As String Implements IGeometry.ShortName
    Get
      Return "AreaPlanes"
    End Get
  End Property

  ReadOnly Property ShapeType As WELTEZO.FileTypes.TiposShape Implements IGeometry.ShapeType
    Get
      Return WELTEZO.FileTypes.TiposShape.stAreaPlanes
    End Get
  End Property

#Region "Drawing functions"
  Private ReadOnly Property KNTriangles() As Crisis.Geometry.Triangulo()
    Get
      Return mvarKNTri
    End Get
  End Property

  ''' <summary>
  ''' Re-triangulates independently with base plane 0, refreshing both arrays, and then outlines
  ''' every triangle. Only when the drawing plane equals that base plane are the triangles for which
  ''' IsSlender(15.0, ...) is true redrawn in olive.
  ''' </summary>
  Private Sub DibujoTriangulación(ByRef G_Pictured As GraficaWELTEZO, ByVal Plan As Short, ByVal Lcolor As System.Drawing.Color)
    '
    '  Dibuja triangulación de la fuente Area 
    '
    Dim ErrRec As ArrayList = New ArrayList
    Dim basePlane As Short = 0

    mvarTri = Vertex.Triangulate(ErrRec, basePlane)
    If ErrRec.Count > 0 Then Exit Sub

    KiloNormalizeTriangles()
    For i = 1 To NumVertex - 2
      G_Pictured.DibujaTriangulo(mvarTri(i), Plan, Lcolor, Lcolor, 1, False, False)
    Next i

    If Plan = basePlane Then
      For i = 1 To NumVertex - 2
        If mvarKNTri(i).IsSlender(15.0, basePlane) Then
          G_Pictured.DibujaTriangulo(mvarTri(i), basePlane, Color.DarkOliveGreen, Color.Black, 1, False, False)
        End If
      Next
    End If
  End Sub
#End Region

#Region "Sustitute for the old shape functions"

  Private Sub KiloNormalizeTriangles()
    ' An n-vertex polygon yields n - 2 triangles, so 5 vertices fill slots 1 to 3 and slot 0 stays
    ' empty.
    ReDim mvarKNTri(NumVertex - 2)
    For i = 1 To NumVertex - 2
      mvarKNTri(i) = New Triangulo
      ' Each triangle is re-expressed relative to KNPoint, the polygon's first vertex.
      mvarKNTri(i) = mvarTri(i).KiloNormalizaTriangulo(Me.KNPoint)
    Next i
  End Sub

#End Region

End Class
