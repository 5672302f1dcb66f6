Imports Crisis.Geometry
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.Enumeraciones
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports System.IO
Imports WELTEZO.CopiaProfunda
Imports Crisis2008.Seismicity
Imports Crisis2008.DivisionRecursiva
Imports WELTEZO.FileTypes
Imports Crisis2008.Text
Imports System.Drawing

 ''' <summary>
 ''' It defines a planar ractangular grid containing the center points 
 ''' of the subsources. The models containing these sources follows its strike, dip, 
 ''' and rake along the plane. These angles can vary from grid point to grid point
 ''' and they are defined as variables in three parallel grids.
 ''' </summary>
 ''' <remarks></remarks>
<Serializable()> _
Public Class GeometryGrid : Inherits BaseGeometry : Implements IGeometry

#Region "Variables"
 'the grid header in kilometric coordinates
 Private mvarKNGridHeader As New GridHeader
 'sub grid headers for every polygon. These subheaders give the portion of the
 'grid that fall inside every polygon.
 'The length of this list is one if shape file is empty.
 'Otherwise it has one subheader per polygon of mvarPolis, in the same order; a polygon
 'that does not intersect the grid gets a subheader with no nodes 
 Private mvarSubHeaders As New List(Of IBoundingBox)
 Private MallaAngX As New ModGRN(WELTEZO.FileTypes.Enumeraciones.TipoVariable.Generica)
 Private MallaAngY As New ModGRN(WELTEZO.FileTypes.Enumeraciones.TipoVariable.Generica)
 Private MallaAngZ As New ModGRN(WELTEZO.FileTypes.Enumeraciones.TipoVariable.Generica)
 Private mvarPolis As New List(Of Poligono)

#End Region

#Region "Constructors"
 ''' <summary>
 ''' Constructor
 ''' </summary>
 ''' <remarks></remarks>
 Public Sub New()
   ' Start from an empty set so the instance holds exactly these thirteen parameters.
   mvarParametros.Clear()

       Dim oParBoundMinX As New ParPrimitive("Xmin", TipoParametro.TDouble, 0, -180, 180, "Minimum longitude")
       Dim oParBoundMaxX As New ParPrimitive("Xmax", TipoParametro.TDouble, 1, -180, 180, "Maximum longitude")
       Dim oParBoundMinY As New ParPrimitive("Ymin", TipoParametro.TDouble, 0, -90, 90, "Minimum latitude")
       Dim oParBoundMaxY As New ParPrimitive("Ymax", TipoParametro.TDouble, 1, -90, 90, "Maximum latitude")
       Dim oParNx As New ParPrimitive("Nx", TipoParametro.TInteger, 2, 1, Short.MaxValue, "Number of lines in the longitude direction")
       Dim oParNy As New ParPrimitive("Ny", TipoParametro.TInteger, 2, 1, Short.MaxValue, "Number of lines in the latitude direction")
       Dim oParDepth As New ParPrimitive("Depth", TipoParametro.TDouble, 15, 0.0, 7000.0, "Source depth (Km)")
       Dim filtros As New ArrayList
       filtros.Add("*.shp")
       ' "Empty" is the sentinel for no file. Readers accept "" or any case of "empty".
       Dim oParShapeFile As New ParFile("ShapeFile", "Empty", "Shape File", filtros, True)
       Dim filtrosGrd As New ArrayList
       filtrosGrd.Add("*.grd")
       Dim oParAnglePathX As New ParFile("AnglePathX", "Empty", "Path of angle grids in the X direction", filtrosGrd, True)
       Dim oParAnglePathY As New ParFile("AnglePathY", "Empty", "Path of angle grids in the Y direction", filtrosGrd, True)
       Dim oParAnglePathZ As New ParFile("AnglePathZ", "Empty", "Path of angle grids in the Z direction", filtrosGrd, True)
       ' With K1 at its default of 0, RuptureSize returns 0.
       Dim oParK1 As New ParPrimitive("K1", TipoParametro.TDouble, 0, 0, 1.0E+20, "K1")
       Dim oParK2 As New ParPrimitive("K2", TipoParametro.TDouble, 0, 0, 1.0E+20, "K2")

       mvarParametros.Add(oParBoundMinX.Name, oParBoundMinX)
       mvarParametros.Add(oParBoundMaxX.Name, oParBoundMaxX)
       mvarParametros.Add(oParNx.Name, oParNx)
       mvarParametros.Add(oParBoundMinY.Name, oParBoundMinY)
       mvarParametros.Add(oParBoundMaxY.Name, oParBoundMaxY)
       mvarParametros.Add(oParNy.Name, oParNy)
       mvarParametros.Add(oParShapeFile.Name, oParShapeFile)
       mvarParametros.Add(oParDepth.Name, oParDepth)
       mvarParametros.Add(oParAnglePathX.Name, oParAnglePathX)
       mvarParametros.Add(oParAnglePathY.Name, oParAnglePathY)
       mvarParametros.Add(oParAnglePathZ.Name, oParAnglePathZ)
       mvarParametros.Add(oParK1.Name, oParK1)
       mvarParametros.Add(oParK2.Name, oParK2)
   End Sub

#End Region

#Region "Properties"
''' <summary>
''' Gives the grid header
''' </summary>
''' <value></value>
''' <returns></returns>
''' <remarks></remarks>
 ''' <summary>
 ''' "GridHeader" gives MyGridHeader (checked against a gridded seismicity); other names give the
 ''' parameter's value.
 ''' </summary>
 Public Overrides Function getParameter(ByVal name As String) As Object
   If name = "GridHeader" Then Return MyGridHeader
   Return MyBase.getParameter(name)
 End Function

 Public ReadOnly Property MyGridHeader() As GridHeader
   Get
           ' The parameter bounds stop at Short.MaxValue so these casts cannot overflow.
           Dim nx As Short = CType(Parameter("Nx").Value, Short)
           Dim ny As Short = CType(Parameter("Ny").Value, Short)
           Dim xmin As Double = CType(Parameter("Xmin").Value, Double)
           Dim xmax As Double = CType(Parameter("Xmax").Value, Double)
           Dim ymin As Double = CType(Parameter("Ymin").Value, Double)
           Dim ymax As Double = CType(Parameter("Ymax").Value, Double)
           ' Rebuilt from the current parameters on each access, so it always reflects later
           ' parameter changes.
           Return New GridHeader(nx, ny, xmin, xmax, ymin, ymax, -1.0, 1.0)
       End Get
   End Property

''' <summary>
''' Gives parameter K1 of the lognormal distribution that links 
''' magnitud with rupture size
''' </summary>
''' <value></value>
''' <returns></returns>
''' <remarks></remarks>
 Private ReadOnly Property K1() As Double
   Get
           Return CType(Me.Parameter("K1").Value, Double)
       End Get
   End Property

''' <summary>
''' Gives parameter K2 of the lognormal distribution that links 
''' magnitud with rupture size
''' </summary>
''' <value></value>
''' <returns></returns>
''' <remarks></remarks>
 Private ReadOnly Property K2() As Double
   Get
           Return CType(Me.Parameter("K2").Value, Double)
       End Get
   End Property

''' <summary>
''' Gives the sourcedepth.
''' </summary>
''' <value></value>
''' <returns></returns>
''' <remarks></remarks>
 Private ReadOnly Property Depth() As Double
   Get
           Return CType(Me.Parameter("Depth").Value, Double)
       End Get
   End Property

''' <summary>
''' Gives the file path for the X component of the angle (strike,dip,rake) vector grid
''' </summary>
''' <value></value>
''' <returns></returns>
''' <remarks></remarks>
 Private ReadOnly Property AnglePathX() As String
   Get
     ' Any case of "empty" is normalized to "Empty", which WriteToDatFile then writes out.
     If LCase(CType(Me.Parameter("AnglePathX").Value, String)) <> "empty" Then
       Return CType(Me.Parameter("AnglePathX").Value, String)
     Else
       Return "Empty"
     End If
   End Get
 End Property

''' <summary>
''' Gives the file path for the Y component of the angle (strike,dip,rake) vector grid
''' </summary>
''' <value></value>
''' <returns></returns>
''' <remarks></remarks>
 Private ReadOnly Property AnglePathY() As String
   Get
     If LCase(CType(Me.Parameter("AnglePathY").Value, String)) <> "empty" Then
       Return CType(Me.Parameter("AnglePathY").Value, String)
     Else
       Return "Empty"
     End If
   End Get
 End Property

''' <summary>
''' Gives the file path for the Z component of the angle (strike,dip,rake) vector grid
''' </summary>
''' <value></value>
''' <returns></returns>
''' <remarks></remarks>
 Private ReadOnly Property AnglePathZ() As String
   Get
     If LCase(CType(Me.Parameter("AnglePathZ").Value, String)) <> "empty" Then
       Return CType(Me.Parameter("AnglePathZ").Value, String)
     Else
       Return "Empty"
     End If
   End Get
 End Property

''' <summary>
''' Gives the path for the shape file that delimitates the kriging grids
''' </summary>
''' <value></value>
''' <returns></returns>
''' <remarks></remarks>
 Private ReadOnly Property ShapeFile() As String
   Get
           Return CType(Me.Parameter("ShapeFile").Value, String)
       End Get
   End Property

''' <summary>
''' Gives the source angle grids. Angle grids are defined as 3 parallel
''' grids containing the unit vector (strike,dip,rake) perpendicular to the plane
''' </summary>
''' <value></value>
''' <returns></returns>
''' <remarks></remarks>
 Public ReadOnly Property AngleGridsExist() As Boolean
   Get
     ' All three components are required. If any one is missing, the flat default normal is used.
     If MallaAngX.IsEmpty = True Then
       Return False
     End If
     If MallaAngY.IsEmpty = True Then
       Return False
     End If
     If MallaAngZ.IsEmpty = True Then
       Return False
     End If
     Return True
   End Get
 End Property

''' <summary>
''' Gives the shapefile's shape type
''' </summary>
''' <value></value>
''' <returns></returns>
''' <remarks></remarks>
   Public ReadOnly Property ShapeType As WELTEZO.FileTypes.TiposShape Implements IGeometry.ShapeType
       Get
           Return WELTEZO.FileTypes.TiposShape.Polygon
       End Get
   End Property

''' <summary>
''' Gives the source parameters
''' </summary>
''' <value></value>
''' <returns></returns>
''' <remarks></remarks>
 Public ReadOnly Property Parameters() As System.Collections.Generic.IList(Of Crisis2008.Parametros.Interfases.IParameter) Implements IGeometry.Parameters
   Get
     ' This order fixes the field sequence in the shape attribute record. WriteToShape and
     ' LoadDataFromShape both walk it, so reordering shifts every field.
     Dim l As New List(Of IParameter)
     l.Add(Me.Parameter("Xmin"))
     l.Add(Me.Parameter("Xmax"))
     l.Add(Me.Parameter("Nx"))
     l.Add(Me.Parameter("Ymin"))
     l.Add(Me.Parameter("Ymax"))
     l.Add(Me.Parameter("Ny"))
     l.Add(Me.Parameter("ShapeFile"))
     l.Add(Me.Parameter("Depth"))
     l.Add(Me.Parameter("AnglePathX"))
     l.Add(Me.Parameter("AnglePathY"))
     l.Add(Me.Parameter("AnglePathZ"))
     l.Add(Me.Parameter("K1"))
     l.Add(Me.Parameter("K2"))

     Return l
   End Get
 End Property


#End Region

''' <summary>
''' Gives the rupture area in square kilometers
''' </summary>
''' <param name="mag"></param>
''' <returns></returns>
''' <remarks></remarks>
 Public Function RuptureSize(ByVal mag As Double) As Double Implements IGeometry.RuptureSize
   ' Worked example: K1 = 0.01 and K2 = 2.3 at magnitude 5 give 0.01 * exp(11.5), about 987. With
   ' the default K1 of 0 the size is always 0.
   Return K1 * Math.Exp(K2 * mag)
 End Function	


''' <summary>
''' Gives the focii for kriging sources
''' </summary>
''' <param name="Site"></param>
''' <param name="SiteKn"></param>
''' <param name="RMax"></param>
''' <param name="TamMin"></param>
''' <returns></returns>
''' <remarks></remarks>
 Public Function getUniformFocii(ByVal Site As PointType, ByVal SiteKn As PointType, ByVal RMax As Double, _
                            ByVal TamMin As Double, ByVal FactMin As Double, ByVal poissonSeismicity As Boolean) As List(Of Hypocenter) Implements IGeometry.getUniformFocii

   ' An empty path or any-case "empty" disables clipping, so every node in the sub-box passes the
   ' polygon test.
   Dim EmptyLimit As Boolean = (Me.ShapeFile = "") Or (LCase(Me.ShapeFile) = "empty")
   Dim Hypos As New List(Of Hypocenter)
   ' Every hypocenter gets the same area, one cell of the header built from the parameters.
   Dim aream2 As Double = MyGridHeader.Dx * MyGridHeader.Dy
   'mallado <> of SUB GRIDS
   Dim subBB As IBoundingBox
   'the grand bounding box
   Dim bigBB As New BoundingBox(SiteKn.x - RMax, SiteKn.x + RMax, SiteKn.y - RMax, SiteKn.y + RMax)
   ' mvarKNGridHeader is rebuilt only at the end of a Validate call with no errors, so this box
   ' depends on that call having run.
   Dim interBB As IBoundingBox = mvarKNGridHeader.SubIntHeader(bigBB)

       ' No overlap with the search box yields an empty list.
       If interBB = IBoundingBox.Null Then
           Return Hypos
       End If
   ' Widen the index box by 10 nodes on every side, clamped to the 1-based range 1..Nx and 1..Ny.
   ' The exact cut is the distance test below, so the margin only adds candidates.
   interBB.Left = Math.Max(interBB.Left - 10, 1)
   interBB.Right = Math.Min(interBB.Right + 10, mvarKNGridHeader.Nx)
   interBB.Bottom = Math.Max(interBB.Bottom - 10, 1)
   interBB.Top = Math.Min(interBB.Top + 10, mvarKNGridHeader.Ny)
       ' ig is 1-based while mvarSubHeaders is 0-based, hence ig - 1 below.
       For ig As Integer = 1 To mvarSubHeaders.Count

           subBB = mvarSubHeaders(ig - 1)

           'does the big bb intersect with this subbb?
           If subBB.Intersects(interBB) Then
               Dim sidi As IBoundingBox = subBB.IntersectWith(interBB)
               For ix As Integer = sidi.Left To sidi.Right
                   For iy As Integer = sidi.Bottom To sidi.Top
                       Dim p0 As PointType = MyGridHeader.GetCoordinates(ix, iy)
                       Dim pKN As PointType = p0.KiloNormaliza(KNPoint)
                       ' Zeroing z makes the cut below a distance in plan; the hypocentre gets the
                       ' source depth once it is kept.
                       pKN.z = 0
                       Dim d As Double = (pKN - SiteKn).Magnitud
                       ' Strict comparison: a node at exactly RMax is not returned.
                       If d < RMax Then
                           Dim inPoly As Boolean = False
                           If EmptyLimit Then
                               inPoly = True
                           Else
                               inPoly = mvarPolis(ig - 1).InsidePol(p0)
                           End If
                           If inPoly Then
                               Dim N As New PointType
                               If Me.AngleGridsExist Then
                                   N.x = CType(MallaAngX.GetZValue(p0, TipoInterpolacion.VecinoMasCercano), Double)
                                   N.y = CType(MallaAngY.GetZValue(p0, TipoInterpolacion.VecinoMasCercano), Double)
                                   N.z = CType(MallaAngZ.GetZValue(p0, TipoInterpolacion.VecinoMasCercano), Double)
                               Else
                                   ' Without all three angle grids every node gets a horizontal
                                   ' plane, the same default GetPlane uses.
                                   N = New PointType(0.0, 0.0, 1.0)
                               End If
                               ' Column-major 1-based node number. For example, ix = 2, iy = 3
                               ' and Ny = 10 give 13.
                               Dim ID As Integer = (ix - 1) * MyGridHeader.Ny + iy
                               Dim VectoresUnitarios As Triangulo = N.GetUnitVectorsFromNormal
                               pKN.z = Depth
                               Dim oHypo As New Hypocenter()
                               oHypo.FillHypoGeometry(VectoresUnitarios, pKN, aream2, TipoRuptura.Area, ID, 1, p0)
                               Hypos.Add(oHypo)
                           End If
                       End If
                   Next
               Next
           End If
       Next

       Return Hypos

   End Function

   ''' <summary>
''' Gives the source bounding box in the three planes
''' </summary>
''' <value></value>
''' <returns></returns>
''' <remarks></remarks>
     Public ReadOnly Property Bounds() As BoundingBox3D Implements IGeometry.Bounds
         Get
             Dim ghLL As GridHeader = Me.MyGridHeader
             Dim bb As New BoundingBox3D(ghLL.Xlo, ghLL.Xhi, _
                                     ghLL.Ylo, ghLL.Yhi, _
                                     Me.Depth, Me.Depth)
             Return bb
         End Get
     End Property

''' <summary>
''' Draws the source
''' </summary>
''' <param name="G"></param>
''' <param name="iplane"></param>
''' <param name="alive"></param>
''' <param name="lineColor"></param>
''' <param name="fillColor"></param>
''' <remarks></remarks>
 Public Sub Draw(ByRef G As Crisis.Graph2.GraficaWELTEZO, ByVal iplane As Short, ByVal alive As Boolean, _
                    ByVal lineColor As Color, ByVal fillColor As Color, ByVal triangulated As Boolean, ByVal drawcircles As Boolean) Implements IGeometry.Draw
   Dim lV As ArrayList
   ' Validate re-reads the map file and the angle grids on every draw. Drawing stops silently if
   ' it reports errors.
   lV = Me.Validate
   If lV.Count > 0 Then
     Exit Sub
   End If
   Dim XPlane() As Double
   Dim YPlane() As Double
   ' Slot 0 is unused: the four corners are stored at indices 1 to 4.
   ReDim XPlane(4)
   ReDim YPlane(4)

   Dim bb As BoundingBox = MyGridHeader.ToBoundingBox
   Select Case iplane
     Case TipoPlano.planoXY
       XPlane(1) = bb.Xmin : YPlane(1) = bb.Ymin
       XPlane(2) = bb.Xmax : YPlane(2) = bb.Ymin
       XPlane(3) = bb.Xmax : YPlane(3) = bb.Ymax
       XPlane(4) = bb.Xmin : YPlane(4) = bb.Ymax
     Case TipoPlano.planoXZ
               ' Seen from the side, the source is a horizontal line at -Depth, so the four
               ' points collapse to a segment.
               XPlane(1) = bb.Xmin : YPlane(1) = -Depth
               XPlane(2) = bb.Xmax : YPlane(2) = -Depth
               XPlane(3) = bb.Xmax : YPlane(3) = -Depth
               XPlane(4) = bb.Xmin : YPlane(4) = -Depth
           Case TipoPlano.planoYZ
               XPlane(1) = bb.Ymin : YPlane(1) = -Depth
               XPlane(2) = bb.Ymax : YPlane(2) = -Depth
               XPlane(3) = bb.Ymax : YPlane(3) = -Depth
               XPlane(4) = bb.Ymin : YPlane(4) = -Depth
       End Select
       ' An alpha of 20 out of 255 keeps the outline fill mostly transparent.
       Dim fillcolor2 As Drawing.Color = Drawing.Color.FromArgb(20, fillColor.R, fillColor.G, fillColor.B)
       G.DibujaPoligonoArray(XPlane, YPlane, 4, lineColor, fillcolor2, 1, Not alive, True)
       If iplane = TipoPlano.planoXY Then
           For Each poly As Poligono In mvarPolis
               G.DibujaPoligono(poly, lineColor, fillColor, 1, False, False)
           Next
           If triangulated Then
               ' Any node lies within half the diagonal of the midpoint, so this radius returns
               ' every node.
               Dim radioMax As Double = Math.Sqrt(mvarKNGridHeader.Alto ^ 2 + mvarKNGridHeader.Ancho ^ 2)
               Dim a = Me.getUniformFocii(Me.MyGridHeader.MidPoint, mvarKNGridHeader.MidPoint, radioMax, 0, 0, True)
               For Each hp As Hypocenter In a
                   G.DibujaCirculo(hp.CentroGeo.x, hp.CentroGeo.y, lineColor, 2)
               Next
           End If
       End If


   End Sub

''' <summary>
   ''' Gets the closest hypocenter to a point
''' </summary>
''' <param name="siteKn"></param>
''' <returns></returns>
''' <remarks></remarks>
   Public Function getClosestHypocenter(ByVal siteKn As PointType) As Hypocenter Implements IGeometry.getClosestHypocenter
       Dim siteclKn As PointType = Me.getClosestSite(siteKn, TipoDistancia.Focal)
       Dim m_K As Point = mvarKNGridHeader.SacaIndices(siteclKn, TipoInterpolacion.VecinoMasCercano)
       Dim tri As Triangulo = Me.GetPlane(m_K.X, m_K.Y)
       Dim hp As New Hypocenter
       hp.FillHypoGeometry(tri, siteclKn, 1, Me.RuptureType, 0, 1, Nothing)
       Return hp
   End Function

''' <summary>
''' Gets the closest "node" to an external site
''' </summary>
''' <param name="siteKn">the point</param>
''' <returns></returns>
   ''' <remarks>This point can be the center of any planar subsource, gven that
   ''' every subsource center is a point that lies in a vertex of the lattice. </remarks>
   Public Function getClosestSite(ByVal siteKn As PointType, ByVal distanceType As TipoDistancia) As PointType Implements IGeometry.getClosestSite
       'the source is divided in two planar Triangles
       Dim CoverPoints(4) As PointType

       ' Corners of the kilometric grid at z = 0 are split into two triangles sharing the
       ' diagonal from corner 1 to corner 3. The nearer projection is the closest point on the
       ' rectangle; ties go to the first triangle.
       CoverPoints(1) = New PointType(mvarKNGridHeader.Xlo, mvarKNGridHeader.Ylo, 0)
       CoverPoints(2) = New PointType(mvarKNGridHeader.Xhi, mvarKNGridHeader.Ylo, 0)
       CoverPoints(3) = New PointType(mvarKNGridHeader.Xhi, mvarKNGridHeader.Yhi, 0)
       CoverPoints(4) = New PointType(mvarKNGridHeader.Xlo, mvarKNGridHeader.Yhi, 0)
       Dim Two_Tri_Plane(2) As Triangulo
       Two_Tri_Plane(1) = New Triangulo
       Two_Tri_Plane(2) = New Triangulo
       Two_Tri_Plane(1) = Triangulo.LlenaConVertices(CoverPoints(1), CoverPoints(2), CoverPoints(3))
       Two_Tri_Plane(2) = Triangulo.LlenaConVertices(CoverPoints(3), CoverPoints(4), CoverPoints(1))
       Dim Proj1 As New PointType
       Dim Proj2 As New PointType
       Dim DistToTri1 As Double = Two_Tri_Plane(1).MinDistToSite(siteKn, Proj1)
       Dim DistToTri2 As Double = Two_Tri_Plane(2).MinDistToSite(siteKn, Proj2)
       Dim PointExtreme As PointType
       PointExtreme = New PointType
       Dim m_K As Point
       If DistToTri1 <= DistToTri2 Then
           PointExtreme = Proj1
       Else
           PointExtreme = Proj2
       End If
       ' The projection is snapped to the nearest node and returned as that node's kilometric
       ' coordinates, at the source depth, as the callers measure from kilometric sites.
       m_K = mvarKNGridHeader.SacaIndices(PointExtreme, TipoInterpolacion.VecinoMasCercano)
       Return Me.mvarKNGridHeader.GetCoordinates(m_K.X, m_K.Y) + New PointType(0, 0, Depth)
   End Function

   Public ReadOnly Property KNCentroid() As PointType Implements IGeometry.KNCentroid
       Get
           Dim a As PointType = mvarKNGridHeader.MidPoint
           a.z = Me.Depth
           Return a
       End Get
   End Property

   Public ReadOnly Property KNPoint() As PointType Implements IGeometry.KNPoint
       Get
           ' Origin of the kilometric transform: the lower-left corner at source depth. Validate
           ' and getUniformFocii both use it, so their coordinates agree.
           Return New PointType(MyGridHeader.Xlo, (MyGridHeader.Ylo), Depth)
       End Get
   End Property

   Public ReadOnly Property NumVertex() As Integer Implements IGeometry.NumVertex
       Get
           ' Counts every node, whether or not it lies inside the clipping polygons.
           Return Me.MyGridHeader.Nx * Me.MyGridHeader.Ny
       End Get
   End Property

   Public Function SourceSizeForSlipRate() As Double Implements IGeometry.SourceSizeForSlipRate
       ' Metres are converted to square kilometres. For example, 20000 m by 10000 m gives 200.
       Dim a As Double = Me.MyGridHeader.AnchoEnMetros * Me.MyGridHeader.AltoEnMetros / (1000 ^ 2)
       Return a
   End Function

   Public Function SuperClon() As IGeometry Implements IGeometry.SuperClon
       ' Deep copy: the clone does not share polygons, angle grids or parameters with this
       ' instance.
       Dim a As GeometryGrid = CopiaProfunda.SuperClon(Me)
       Return a
   End Function

   ''' <summary>
   ''' It returns an arrayList of errors if any of the sources interrupt
   ''' the given geometry
   ''' </summary>
   ''' <remarks></remarks>
   Public Function Validate() As ArrayList Implements IGeometry.Validate
       Dim l As New ArrayList
       Try
           'valido la grilla
           If MyGridHeader.Nx <= 0 Then
               l.Add("Nx must be >=1")
           End If
           If MyGridHeader.Ny <= 0 Then
               l.Add("Ny must be >=1")
           End If
           If Not (Me.ShapeFile = "" Or LCase(Me.ShapeFile) = "empty") Then
               If Not File.Exists(Me.ShapeFile) Then
                   l.Add("Shape file does not exist")
                   ' Early returns skip the depth, K1, K2 and angle checks and leave the
                   ' kilometric header unchanged.
                   Return l
               End If

               'leo el archivo.shp
               Dim lS As New ArrayList
               Dim S As Shape = Shape.getShapeOpenedToRead(Me.ShapeFile, lS)
               'testeamos que exista el shape
               If lS.Count > 0 Then
                   l.AddRange(lS)
                   l.Add("Shape file " + Me.ShapeFile + " cannot be opened")
                   S.Close()
                   Return l
               End If
               If S.ShapeType <> TiposShape.Polygon Then
                   l.Add("Shape file " + Me.ShapeFile + " is not of the polygon type")
                   S.Close()
                   Return l
               End If
               Dim Polis As New List(Of Poligono)
               For J As Integer = 1 To S.NumRecords
                   S.LeeRecordSHP(J)
                   For K As Integer = 1 To S.RecordSHP.NumParts
                       Dim ArrPol() As Poligono = S.ConvertToPolygons(J, K)
                       For index As Integer = 1 To UBound(ArrPol)
                           ' A closing vertex that repeats the first is dropped. WriteToShape
                           ' closes each ring again when it writes it.
                           If ArrPol(index).Vertice(1) = ArrPol(index).Vertice(ArrPol(index).Nver) Then
                               ArrPol(index).RemoveVertice(ArrPol(index).Nver)
                           End If
                           Polis.Add(ArrPol(index))
                       Next
                   Next
               Next
               S.Close()
               Dim mens As String = ""
               ' The union of all rings replaces the previous polygon list.
               mvarPolis.Clear()
               mvarPolis = Poligono.Union(Polis, mens)
               If Not mens = "" Then
                   l.Add(mens)
                   Return l
               End If
               ' Sub-boxes are rebuilt on each validation, one per polygon (empty where it misses
               ' the grid), so sub-box k goes with polygon k in getUniformFocii.
               mvarSubHeaders.Clear()
               'ahora testeamos si la grilla intersecta al shape
               For Each p As Poligono In mvarPolis
                   Dim pBB As BoundingBox = p.Bounds
                   Dim sh As IBoundingBox = MyGridHeader.SubIntHeader(pBB)
                   mvarSubHeaders.Add(sh)
                   mens = ""
                   ' A complex polygon is reported, but the remaining polygons are still checked.
                   If p.IsComplex(mens) Then
                       l.Add("Complex polygon: " + mens)
                   End If
               Next
               If mvarSubHeaders.TrueForAll(Function(b) b.NumRows <= 0 Or b.NumColumns <= 0) Then
                   l.Add("Shapefile and grid header do not intersect")
               End If

           Else
               mvarSubHeaders.Clear()
               ' No clipping: one sub-box spanning the whole grid with inclusive 1-based indices.
               mvarSubHeaders.Add(New IBoundingBox(1, MyGridHeader.Nx, 1, MyGridHeader.Ny))
               mvarPolis.Clear()
           End If
           ' "N/A" marks a grid that was not read. The bounding boxes are compared only when all
           ' three were read without a message.
           Dim mens1 As String = "N/A"
           Dim mens2 As String = "N/A"
           Dim mens3 As String = "N/A"
           If Me.AnglePathX <> "" And LCase(AnglePathX) <> "empty" Then
               mens1 = MallaAngX.ReadGRNFromFile(Me.AnglePathX, VersionesGRNSoportadas.Ver3)
               If mens1 <> "" Then
                   l.Add(mens1)
               End If
           End If
           If Me.AnglePathY <> "" And LCase(AnglePathY) <> "empty" Then
               mens2 = MallaAngY.ReadGRNFromFile(Me.AnglePathY, VersionesGRNSoportadas.Ver3)
               If mens2 <> "" Then
                   l.Add(mens2)
               End If
           End If
           If Me.AnglePathZ <> "" And LCase(AnglePathZ) <> "empty" Then
               mens3 = MallaAngZ.ReadGRNFromFile(Me.AnglePathZ, VersionesGRNSoportadas.Ver3)
               If mens3 <> "" Then
                   l.Add(mens3)
               End If
           End If

           If mens1 = "" And mens2 = "" And mens3 = "" Then
               ' The angle grids must cover exactly the source box because GetPlane samples them
               ' by the same node indices.
               If MyGridHeader.ToBoundingBox() <> MallaAngX.MyGridHeader.ToBoundingBox() Then
                   l.Add("Bounding box of grid " + AnglePathX + " does not coincide with the general bounding box")
               End If
               If MyGridHeader.ToBoundingBox() <> MallaAngY.MyGridHeader.ToBoundingBox() Then
                   l.Add("Bounding box of grid " + AnglePathY + " does not coincide with the general bounding box")
               End If
               If MyGridHeader.ToBoundingBox() <> MallaAngZ.MyGridHeader.ToBoundingBox() Then
                   l.Add("Bounding box of grid " + AnglePathZ + " does not coincide with the general bounding box")
               End If
           End If
           If Depth < 0 Then
               l.Add("Source depth must be positive")
           End If
           If K1 < 0 Then
               l.Add("Rupture parameter K1 cannot be negative in Geometry class" + Me.ShortName)
           End If
           If K2 < 0 Then
               l.Add("Rupture parameter K2 cannot be negative in Geometry class" + Me.ShortName)
           End If
           If l.Count > 0 Then
               Return l
           End If

           'transformo la grilla a coordenadas kilometricas
           mvarKNGridHeader = MyGridHeader.KiloNormalized(KNPoint, Depth)
           Return l
       Catch ex As Exception
           l.Add(ex.Message)
           Return l
       End Try

   End Function

''' <summary>
''' Writes data to a dat file
''' </summary>
''' <returns></returns>
''' <remarks></remarks>
 Public Function WriteToDatFile() As ArrayList Implements IGeometry.WriteToDatFile
   Dim l As New ArrayList
   Dim ic As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
   ' Line order must match LoadFrom2012DatFile: header, map file, angle paths, depth, then K1 and
   ' K2.
   l.Add(Me.GrdHeaderToString)
   If Me.ShapeFile <> "" Then
     l.Add(Me.ShapeFile)
   Else
     l.Add("Empty")
   End If
   ' The reader splits on commas and trims. It takes three entries as explicit paths and a single
   ' entry as a folder name.
   l.Add(Me.AnglePathX + " , " + Me.AnglePathY + " , " + Me.AnglePathZ)
   l.Add(Me.Depth.ToString(ic))
   l.Add(Me.K1.ToString(ic) + "," + Me.K2.ToString(ic))

   Return l
 End Function

 ''' <summary>
 ''' It writes more information than WriteToDatFile. It is intended to be 
 ''' used for inserting user-supplied variables in the Res file.
 ''' </summary>
 ''' <returns></returns>
 ''' <remarks></remarks>
 Overloads Function WriteToResFile() As ArrayList Implements IGeometry.WriteToResFile
   Dim l As New ArrayList
   l.Add("    Grid header:  " + Me.GrdHeaderToString)
   l.Add("    Shape file:   " + Me.ShapeFile)
   l.Add("    Angle X path: " + Me.AnglePathX)
   l.Add("    Angle Y path: " + Me.AnglePathY)
   l.Add("    Angle Z path: " + Me.AnglePathZ)
   l.Add("    Depth:        " + Me.Depth.ToString)
   l.Add("    Rupture parameter K1: " + CStr(K1))
   l.Add("    Rupture parameter K2: " + CStr(K2))
   Return l
 End Function

 Private Function GrdHeaderToString() As String
   Dim gh As GridHeader = MyGridHeader
   Dim ic As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
       ' Field order Xlo, Xhi, Ylo, Yhi, Nx, Ny matches the first line parsed by both loaders.
       Dim s As String = gh.Xlo.ToString(ic) & "," & gh.Xhi.ToString(ic) & "," & gh.Ylo.ToString(ic) & "," & gh.Yhi.ToString(ic) & "," & gh.Nx & "," & gh.Ny
       Return s
 End Function

 Private Function StrToGridHeader(ByVal s As String) As GridHeader
   Try
     Dim gh As GridHeader = Nothing
     Dim sep As Char() = New Char() {","c}
     Dim arr() As String = s.Split(sep)
     Dim ic As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
           Dim Xlo As Double = Double.Parse(arr(0), ic)
           Dim Xhi As Double = Double.Parse(arr(1), ic)
           Dim Ylo As Double = Double.Parse(arr(2), ic)
           Dim Yhi As Double = Double.Parse(arr(3), ic)
           Dim Nx As Short = CType(arr(4), Short)
           Dim Ny As Short = CType(arr(5), Short)
           gh = New GridHeader(Nx, Ny, Xlo, Xhi, Ylo, Yhi, 0.0, 0.0)
     Return gh
   Catch ex As Exception
     ' A malformed string yields Nothing rather than an exception.
     Return Nothing
   End Try
 End Function

 ''' <summary>
 ''' Gives the plane's unit vector of a given node denoted with "i" and "j".
 ''' </summary>
 ''' <param name="i"></param>
 ''' <param name="J"></param>
 ''' <returns></returns>
 ''' <remarks></remarks>
 Private Function GetPlane(ByVal i As Integer, ByVal J As Integer) As Triangulo
   Dim N As New PointType
   If AngleGridsExist Then
           N.x = CType(MallaAngX.GetZ(i, J), Double)
           N.y = CType(MallaAngY.GetZ(i, J), Double)
           N.z = CType(MallaAngZ.GetZ(i, J), Double)
       Else
     N.x = 0.0
     N.y = 0.0
     N.z = 1.0
   End If
   Return N.GetUnitVectorsFromNormal
 End Function

 Public ReadOnly Property RuptureType() As TipoRuptura Implements IGeometry.RuptureType
   Get
     Return TipoRuptura.Area
   End Get
 End Property

 ''' <summary>
 ''' Loads data from a stream containing a "dat" file in the v2012 format
 ''' </summary>
 ''' <param name="sr"></param>
 ''' <remarks></remarks>
 Public Sub LoadFrom2012DatFile(ByVal sr As IO.StreamReader, ByVal DatFilePath As String) Implements IGeometry.LoadFrom2012DatFile
   Dim Chars() As Char = New Char() {" "c, ","c}
   Dim Chars2() As Char = New Char() {","c}
   Dim line0, line1, lne2, lne3, lne4 As String
   ' Exactly five lines are consumed. Anything after them is left in the stream for the caller.
   line0 = sr.ReadLine()
   line1 = sr.ReadLine()
   lne2 = sr.ReadLine()
   lne3 = sr.ReadLine()
   lne4 = sr.ReadLine()

   Dim K1, K2 As Double
   Dim splitStr As String
   Dim ic As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

   Dim lH2 As New Hashtable
   Dim chars3() As Char = New Char() {","c, " "c}
   splitStr = line0
   Dim arr() As String = splitStr.Split(chars3, StringSplitOptions.RemoveEmptyEntries)

   Dim Xmin As Double = Double.Parse(arr(0), ic)
   Dim Xmax As Double = Double.Parse(arr(1), ic)
   Dim Ymin As Double = Double.Parse(arr(2), ic)
   Dim Ymax As Double = Double.Parse(arr(3), ic)
   Dim Nx As Short = CType(arr(4), Short)
   Dim Ny As Short = CType(arr(5), Short)
   Dim arr3() As String = lne4.Split(Chars, StringSplitOptions.RemoveEmptyEntries)
   K1 = Double.Parse(arr3(0), ic)
   K2 = Double.Parse(arr3(1), ic)

   lH2.Add("Xmin", Xmin)
   lH2.Add("Xmax", Xmax)
   lH2.Add("Ymin", Ymin)
   lH2.Add("Ymax", Ymax)
   lH2.Add("Nx", Nx)
   lH2.Add("Ny", Ny)

   lH2.Add("ShapeFile", line1)

   Dim arr4() As String = lne2.Split(Chars2, StringSplitOptions.RemoveEmptyEntries)

   ' A single entry is a folder, with the three fixed file names appended to it.
   If arr4.Length = 1 Then
     If LCase(lne2) <> "empty" Then
       lH2.Add("AnglePathX", lne2 + "\NormalVector_X.grd")
       lH2.Add("AnglePathY", lne2 + "\NormalVector_Y.grd")
       lH2.Add("AnglePathZ", lne2 + "\NormalVector_Z.grd")
     Else
       lH2.Add("AnglePathX", "Empty")
       lH2.Add("AnglePathY", "Empty")
       lH2.Add("AnglePathZ", "Empty")
     End If
   Else
     lH2.Add("AnglePathX", arr4(0).Trim())
     lH2.Add("AnglePathY", arr4(1).Trim())
     lH2.Add("AnglePathZ", arr4(2).Trim())
   End If

   ' Depth is parsed here: as raw text the parameter would read it in the machine's culture.
   lH2.Add("Depth", Double.Parse(lne3, System.Globalization.NumberStyles.Float, ic))
   lH2.Add("K1", K1)
   lH2.Add("K2", K2)

   Me.LoadData(lH2, DatFilePath)
 End Sub

 Public Sub LoadFrom2008DatFile(ByVal sr As IO.StreamReader, ByVal DatFilePath As String, ByVal treatAsFault As Boolean, ByVal breaksalways As Boolean, ByVal K1 As Double, ByVal k2 As Double) Implements IGeometry.LoadFrom2008DatFile

   Dim Chars() As Char = New Char() {","c, " "c}
   Dim Chars2() As Char = New Char() {","c}
   Dim line0, line1, line2, line3 As String
   line0 = sr.ReadLine().Trim()
   line1 = sr.ReadLine().Trim()
   line2 = sr.ReadLine().Trim()
   line3 = sr.ReadLine().Trim()

   Dim splitStr As String
   Dim ic As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
   splitStr = line0
   Dim arr() As String = splitStr.Split(Chars, StringSplitOptions.RemoveEmptyEntries)

   Dim Xmin As Double = Double.Parse(arr(0), ic)
   Dim Xmax As Double = Double.Parse(arr(1), ic)
   Dim Ymin As Double = Double.Parse(arr(2), ic)
   Dim Ymax As Double = Double.Parse(arr(3), ic)
   Dim Nx As Short = CType(arr(4), Short)
   Dim Ny As Short = CType(arr(5), Short)

   Dim lH2 As New Hashtable
   lH2.Add("Xmin", Xmin)
   lH2.Add("Xmax", Xmax)
   lH2.Add("Ymin", Ymin)
   lH2.Add("Ymax", Ymax)
   lH2.Add("Nx", Nx)
   lH2.Add("Ny", Ny)

   lH2.Add("ShapeFile", line1)

   If LCase(line2) <> "empty" Then
     ' The 2008 form joins with "/" and adds no ".grd" extension, unlike the 2012 form.
     lH2.Add("AnglePathX", line2 + "/NormalVector_X")
     lH2.Add("AnglePathY", line2 + "/NormalVector_Y")
     lH2.Add("AnglePathZ", line2 + "/NormalVector_Z")
   Else
     lH2.Add("AnglePathX", "Empty")
     lH2.Add("AnglePathY", "Empty")
     lH2.Add("AnglePathZ", "Empty")
   End If

   lH2.Add("Depth", Double.Parse(line3, System.Globalization.NumberStyles.Float, ic))
   lH2.Add("K1", K1)
   lH2.Add("K2", k2)

   Me.LoadData(lH2, DatFilePath)
 End Sub

 Public Overloads Sub WriteToShape(ByVal InitialField As Integer, ByRef ShRec As ShapeRecord, ByRef DBRec As DBFRecord) Implements IGeometry.WriteToShape
   ' The first part is the grid outline, closed by repeating its first corner. Each clipping
   ' polygon follows as its own part, also closed by repeating vertex 1.
   ShRec = New ShapeRecord(TiposShape.Polygon)
   ShRec.StartPart()
   Dim cg As GridHeader = Me.MyGridHeader
   ' With x east and y north this corner order runs clockwise, the outer-ring orientation of the
   ' shapefile format.
   ShRec.AddPoint(New PointType(cg.Xlo, cg.Ylo, Depth))
   ShRec.AddPoint(New PointType(cg.Xlo, cg.Yhi, Depth))
   ShRec.AddPoint(New PointType(cg.Xhi, cg.Yhi, Depth))
   ShRec.AddPoint(New PointType(cg.Xhi, cg.Ylo, Depth))
   ShRec.AddPoint(New PointType(cg.Xlo, cg.Ylo, Depth))
   cg = Nothing
   For Each pol As Poligono In mvarPolis
     ShRec.StartPart()
     For iVer As Integer = 1 To pol.Nver
       ShRec.AddPoint(pol.Vertice(iVer))
     Next
     ShRec.AddPoint(pol.Vertice(1))
   Next


   'LLenamos la parte de la Base de Datos
   Dim lParams As IList(Of IParameter) = Me.Parameters
   Dim i As Integer = InitialField
   For Each oPar As IParameter In lParams
     ' One field per parameter, starting at InitialField, in the order of Parameters.
     DBRec.Valor(i) = CType(oPar.Value, String).ToString
     i = i + 1
   Next
 End Sub

 Public Overloads Sub LoadDataFromShape(ByVal Kini As Integer, ByVal recSHp As ShapeRecord, ByVal dbRec As DBFRecord, ByVal shapePath As String) Implements IGeometry.LoadDataFromShape
   Dim lH As New Hashtable
   Dim K As Integer = Kini
   Dim lParams As IList(Of IParameter) = Me.Parameters
   For Each oPar As IParameter In lParams
     ' Must read fields in the same order WriteToShape wrote them. Values are trimmed before
     ' loading.
     lH.Add(oPar.Name, CType(dbRec.Valor(K), String).ToString.Trim)
     K += 1
   Next

   Me.LoadData(lH, shapePath)
 End Sub

#Region "Unused Stuff"
 ''' <summary>
 ''' Unused
 ''' </summary>
 ''' <value></value>
 ''' <returns></returns>
 ''' <remarks></remarks>
 Public ReadOnly Property Description() As String Implements IGeometry.Description
   Get
     Return "Geometry Grid"
   End Get
 End Property

 Public ReadOnly Property ShortName() As String Implements IGeometry.ShortName
   Get
     Return "Grid"
   End Get
 End Property

#End Region

End Class
