' Renders a hazard model and its computed hazard values as raster pictures, each painted onto a
' new GraficaWELTEZO. DibujaModelo draws the model's input geometry, and DibujaMapaPeligro draws a
' colour-coded hazard grid. When either gets no zoom box, the box comes from GetDrawingLimits;
' DibujaMapaPeligro otherwise widens the caller's box with AjustaZoom to fit the pixel aspect.
' Both paint layers in a fixed order, so later layers cover earlier ones, and both reuse
' DibujaMapita for the base map. DibujaEscalaMapaPeligro builds the colour legend from the
' Amin/Amax that DibujaMapaPeligro reports back through its ByRef arguments.
Imports WELTEZO.MiniGraph.MCrisGra
Imports Crisis.Geometry
Imports WELTEZO.FileTypes
Imports WELTEZO.SiteEffects
Imports System.Drawing.Drawing2D
Imports System.Drawing

''' <summary>
''' Holds only Shared members and no fields, so every call works solely on its arguments and the
''' pictures it returns.
''' </summary>
Public Class FuncionesDibujo

    ''' <summary>
    ''' Draws the model layers in this order: map, cities, source regions, computation sites,
    ''' reduction polygons, attenuation polygons, site-effect grids, then scales. Because zoom is
    ''' ByRef, a Null box is replaced by the computed limits and the caller sees the replacement.
    ''' </summary>
    Public Shared Function DibujaModelo(ByRef zoom As BoundingBox, width As Integer, height As Integer,
                          H As HazardModel, options As MapDrawingSettings, colors As GraphicSettings) As Crisis.Graph2.GraficaWELTEZO
        Dim G_Picture1 As Crisis.Graph2.GraficaWELTEZO
        Dim i As Integer
        Dim DibujaRegion As Boolean
        Dim colorFuente As Color
        Dim fuenteActiva As Boolean
        Dim P As PointType
        '---------
        Dim Nx, Ny As Integer
        Dim Nint As Short
        Dim j, Nro_Microzonas As Integer
        Dim k As Object
        Dim MZona As MallaEfectosSitioSismo
        '----------

        If zoom = BoundingBox.Null Then
            ' The computed box already matches the picture's aspect ratio, so the logical extent
            ' is not distorted when the picture is built from it.
            zoom = GetDrawingLimits(H, width, height, options)
        End If
        G_Picture1 = New Crisis.Graph2.GraficaWELTEZO(zoom.Xmin, zoom.Xmax, zoom.Ymin, zoom.Ymax, width, height,
                                                  Color.White, New System.Drawing.Font(System.Drawing.FontFamily.GenericSerif, 8, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point))

        If options.drawMap Then
            'Dibuja Mapa
            DibujaMapita(H.Mapa, G_Picture1, colors.Frontera_Mapa, colors.Relleno_Mapa, 1)
        End If
        'Dibuja Ciudades
        If options.drawCities Then
            ' Passing (0, 0) as the query point means a city is highlighted only if it lies within
            ' the closeness threshold of the origin; the returned name is discarded.
            DibujaLista(H.CityList, 0, 0, G_Picture1, colors.Ciudad, colors.Ciudad_Activa)
        End If
        'Dibuja las regiones
        For i = 1 To H.NumRegions("", False)
            DibujaRegion = False
            ' Decides per region whether it is drawn. Active draws only activeRegion, Range draws
            ' the inclusive initialRegion..finalRegion span, Selection follows each region's
            ' IsSelected flag, All draws every region and None draws none.
            Select Case options.drawSources
                Case SourcesToDraw.Active
                    If i = options.activeRegion Then DibujaRegion = True
                Case SourcesToDraw.None
                    DibujaRegion = False
                Case SourcesToDraw.Range
                    If i >= options.initialRegion And i <= options.finalRegion Then
                        DibujaRegion = True
                    End If
                Case SourcesToDraw.Selection
                    If H.Reg(i).IsSelected Then DibujaRegion = True
                Case SourcesToDraw.All
                    DibujaRegion = True
            End Select
            If DibujaRegion Then
                fuenteActiva = False
                ' The active colour applies whenever the region index equals activeRegion,
                ' whatever the mode, but the active flag passed to DrawGeometry is set only in
                ' Active mode.
                If i = options.activeRegion Then
                    If options.drawSources = SourcesToDraw.Active Then
                        fuenteActiva = True
                    End If
                    colorFuente = colors.Fuente_Activa
                Else
                    colorFuente = colors.Fuente
                End If
                H.Reg(i).DrawGeometry(G_Picture1, options.plane, H.Reg(i).Activa, colorFuente, colorFuente, options.drawTriangles, fuenteActiva)
            End If
        Next i
        'Dibuja la malla de calculo
        If options.drawGrid Then
            P = New PointType
            For Ny = 1 To H.ComputationalGrid.Ny
                For Nx = 1 To H.ComputationalGrid.Nx
                    P = H.ComputationalGrid.LongLat(Nx, Ny)
                    ' Only grid nodes that fall inside the reduction polygons are marked, so sites
                    ' excluded by those polygons stay invisible.
                    If H.ComputationalGrid.DentroPoligonosReductores(P) Then
                        G_Picture1.DibujaCirculo(P.x, P.y, colors.Sitio_de_Calculo, 4)
                    End If
                Next Nx
            Next Ny
        End If
        'Dibuja los poligonos reductores
        If options.drawGridReductionPolygons Then
            For Nro_Microzonas = 1 To H.ComputationalGrid.NPolGrid
                ' The polygon whose 1-based index equals activeReductionPolygon gets 2 for this
                ' drawing argument and the others get 1, which sets it apart.
                If Nro_Microzonas = options.activeReductionPolygon Then
                    Nint = 2
                Else
                    Nint = 1
                End If
                G_Picture1.DibujaPoligono(H.ComputationalGrid(Nro_Microzonas), colors.Poligono_Atenuacion, colors.Poligono_Atenuacion, Nint, False, False)
            Next Nro_Microzonas
        End If
        'Dibuja los poligonos de atenuacion de la región activa
        If options.drawAttenuationPolYgons Then
            ' Uses activeRegion as an index into the regions, so it must name an existing region
            ' when this layer is enabled.
            For j = 1 To H.Reg(CInt(options.activeRegion)).Npolate
                G_Picture1.DibujaPoligono(H.Reg(CInt(options.activeRegion)).AttenuationPolygon(j), colors.Poligono_Atenuacion, colors.Poligono_Atenuacion, 2S, False, False)
            Next
        End If
        'Dibuja la microzonificación
        For Each k In options.drawSiteEffects
            ' Each entry of drawSiteEffects is treated as a file path; the file is opened, drawn
            ' and closed before the next entry is handled.
            MZona = New MallaEfectosSitioSismo
            MZona.OpenRead(k.ToString())
            If Not MZona Is Nothing Then
                If options.drawTsGrid Then
                    ' With drawTsGrid set, the whole fundamental-period grid is painted in colour;
                    ' otherwise only its bounding rectangle is outlined.
                    G_Picture1.DibujaGRN(MZona.PeriodoFundamental, Crisis.Graph2.ColorStructure.MicrozoningStructure(255), 200)
                Else
                    G_Picture1.DibujaRectangulo(MZona.PeriodoFundamental.Xlo, MZona.PeriodoFundamental.Ylo,
                                                MZona.PeriodoFundamental.Xhi, MZona.PeriodoFundamental.Yhi, colors.Frontera_Microzona)
                End If
                MZona.Close()
            End If
        Next
        Dim a1, a2, e1, e2 As Double
        Dim pix1, pix2 As Integer

        'Dibuja la escala y el título de ésta
        If options.drawCoordinates Then
            ' The scale calls receive a2, a1, pix1, e2, e1 and pix2 and pass them to the
            ' reference-line call, which draws dashed lines across the picture.
            G_Picture1.DibujaEscalaHor(zoom.Xmin, zoom.Xmax, a2, a1, pix1)
            G_Picture1.DibujaEscalaVer(zoom.Ymin, zoom.Ymax, e2, e1, pix2)
            G_Picture1.DibujaLineasDeReferencia(a2, a1, pix1, e2, e1, pix2, System.Drawing.ColorTranslator.FromHtml("#515882"), 1, DashStyle.Dash)
        End If

        Return G_Picture1
    End Function

    ''' <summary>
    ''' Joins every enabled layer's extent, pads it by 5%, keeps it from collapsing to zero size,
    ''' and in plane 1 widens one axis so the box matches width/height.
    ''' </summary>
    Public Shared Function GetDrawingLimits(H As HazardModel, width As Integer, height As Integer, options As MapDrawingSettings) As BoundingBox
        Dim deltaX, deltaY As Double
        Dim ratio As Double = width / height
        Dim delta_ratio As Double = 1 / ratio

        Dim long0, lat0 As Double

        Dim bounds As BoundingBox = BoundingBox.Null
        Dim boundsRegiones As BoundingBox = H.GetRegionsLimits(options)
        ' Joining starts from the Null box, so the result is exactly the union of the layers that
        ' contribute.
        bounds.JoinWith(boundsRegiones)

        Dim boundsMalla As BoundingBox
        ' The grid and cities contribute only in plane 1; in other planes the extent comes from
        ' the regions and site-effect files alone.
        If options.drawGrid And options.plane = 1 Then
            boundsMalla = BoundingBox.Null
            boundsMalla = H.ComputationalGrid.GetBounds
            bounds.JoinWith(boundsMalla)
        End If

        Dim boundsCiudades As BoundingBox
        If options.drawCities And options.plane = 1 And Not H.CityList.IsEmpty Then
            boundsCiudades = H.CityList.GetBounds
            bounds.JoinWith(boundsCiudades)
        End If

        Dim boundsMicrozonas As BoundingBox
        ' Opens each site-effect file just to read its grid header extent, then closes it.
        For Each k In options.drawSiteEffects
            Dim MZona = New MallaEfectosSitioSismo
            MZona.OpenRead(k.ToString())
            If Not MZona Is Nothing Then
                boundsMicrozonas = MZona.PeriodoFundamental.MyGridHeader.ToBoundingBox
                bounds.JoinWith(boundsMicrozonas)
                MZona.Close()
            End If
        Next

        If bounds = BoundingBox.Null Then
            ' When nothing contributed any extent, the whole world box is used instead.
            Return BoundingBox.World()
        End If
        long0 = (bounds.Xmax + bounds.Xmin) / 2
        lat0 = (bounds.Ymax + bounds.Ymin) / 2
        ' Pad the joined extent by 5% around its centre. Example: X from -100 to -90 gives a
        ' width of 10.5, from -100.25 to -89.75.
        deltaX = 1.05 * Math.Abs(bounds.Xmax - bounds.Xmin)
        deltaY = 1.05 * Math.Abs(bounds.Ymax - bounds.Ymin)

        bounds.Xmax = long0 + deltaX / 2
        bounds.Ymax = lat0 + deltaY / 2
        bounds.Xmin = long0 - deltaX / 2
        bounds.Ymin = lat0 - deltaY / 2

        ' After padding, a zero extent stays zero (a single point), so it is opened to ±1 around
        ' the point. Example: one city at X = 5 gives X from 4 to 6.
        If bounds.Xmin = bounds.Xmax Then
            bounds.Xmax = bounds.Xmin + 1
            bounds.Xmin = bounds.Xmin - 1
        End If
        If bounds.Ymin = bounds.Ymax Then
            bounds.Ymax = bounds.Ymin + 1
            bounds.Ymin = bounds.Ymin - 1
        End If
        If options.plane = 1 Then
            deltaY = Math.Abs(bounds.Ymax - bounds.Ymin)
            deltaX = Math.Abs(bounds.Xmax - bounds.Xmin)
            ' Compares the box aspect with the pixel aspect and grows the short side
            ' symmetrically. Example: an 800×400 picture gives ratio 2. A 10×10 box has
            ' deltaX/deltaY = 1 < 2, so width2 = 20, and Xmin and Xmax each move out by 5.
            If deltaX / deltaY < ratio Then 'Enlarge Width
                Dim width2 As Double = ratio * deltaY
                Dim deltaWidth As Double
                deltaWidth = Math.Abs(width2 - deltaX)
                bounds.Xmin -= deltaWidth / 2
                bounds.Xmax += deltaWidth / 2
            Else
                ' delta_ratio is height/width, so this is the height that matches the current box
                ' width.
                Dim height2 As Double = delta_ratio * deltaX
                Dim deltaheight As Double
                deltaheight = Math.Abs(height2 - deltaY)
                bounds.Ymin -= deltaheight / 2
                bounds.Ymax += deltaheight / 2
            End If
        End If

        Return bounds

    End Function

    ''' <summary>
    ''' Draws a city list. Returns the name of the city nearest to the
    ''' point (X, Y) or "" if no city is closer than a threshold
    ''' </summary>
    ''' <param name="L">City List</param>
    ''' <param name="X">X coordinate (longitude)</param>
    ''' <param name="Y">Y coordinate (latitude)</param>
    ''' <param name="G_P">Drawing in which the list will be drawn</param>
    ''' <param name="Ciudad">Drawing color for the cities</param>
    ''' <param name="CiudadActiva">Drawing color for the active city</param>
    ''' <param name="indexCloser">Index of the city closer to the point</param>
    Public Shared Function DibujaLista(L As Lista, X As Double, Y As Double, ByRef G_P As Crisis.Graph2.GraficaWELTEZO,
                                       Ciudad As Color, CiudadActiva As Color, Optional ByRef indexCloser As Integer = 0) As String
        ' Draws every city as a circle, then looks for the first city, in list order, whose
        ' distance to (X, Y) is below the threshold. That city is redrawn in the active colour,
        ' and its "Ciudad, Estado" text is returned with its 1-based index in indexCloser.
        Dim limit As Double
        Dim i As Integer
        Dim distancia As Double
        Dim zoom As RectangleF
        ' An empty list draws nothing and returns "" without touching indexCloser.
        If L.IsEmpty() Then Return ""
        For i = 1 To L.NumberOfSites
            G_P.DibujaCirculo(L.Sitio(i).Posicion.x, L.Sitio(i).Posicion.y, Ciudad, 5)
        Next i

        limit = 0.02
        zoom = G_P.EscalaLogica
        ' The threshold is 2% of the logical height, so it scales with zoom. Example: a logical
        ' height of 10 degrees gives a radius of 0.2. The loop returns at the first hit, not
        ' necessarily the closest city.
        limit = Math.Abs(limit * zoom.Height)

        For i = 1 To L.NumberOfSites
            distancia = Math.Sqrt((X - L.Sitio(i).Posicion.x) ^ 2 + (Y - L.Sitio(i).Posicion.y) ^ 2)
            If distancia < limit Then
                G_P.DibujaCirculo(L.Sitio(i).Posicion.x, L.Sitio(i).Posicion.y, CiudadActiva, 5)
                indexCloser = i
                Return (L.Sitio(i).Ciudad & ", " & L.Sitio(i).Estado)
            End If
        Next i

        Return ""
    End Function

    ''' <summary>
    ''' Fills and outlines the map outline directly on the picture bitmap by mapping the stored path
    ''' to pixel coordinates with an affine matrix. The brush, pen, Graphics and cloned path are all
    ''' disposed here.
    ''' </summary>
    Public Shared Sub DibujaMapita(Map As Mapita, ByRef G_Picture1 As Crisis.Graph2.GraficaWELTEZO, Nfrontera As Color, Nrelleno As Color, Ancho As Short)
        'Nfrontera es el color de la frontera

        Dim PincelFrontera As New SolidBrush(Nrelleno)
        Dim LapizFrontera As New Pen(Nfrontera)
        If Map.IsEmpty() Then
            'No dibuja nada
            PincelFrontera.Dispose()
            LapizFrontera.Dispose()
        Else
            Dim M As GraphicsPath
            ' Works on a clone, so transforming it to pixels leaves the map's own path unchanged.
            M = Map.ClonaRegion

            Dim elMem As Matrix
            Dim m11, m12, m21, m22 As Single
            Dim dx, dy As Single


            m12 = 0
            m21 = 0

            ' The matrix computes pixel = (pathX / Resolucion + mvarXmin − Left) × pixelWidth /
            ' logicalWidth. The path coordinates are therefore offsets from mvarXmin/mvarYmin in
            ' units of 1/Resolucion. Example: Resolucion 100 and path x 250 lie 2.5 logical units
            ' past mvarXmin.
            m11 = G_Picture1.EscalaPixels.Width / G_Picture1.EscalaLogica.Width / Map.Resolucion
            dx = (-G_Picture1.EscalaLogica.Left + CSng(Map.mvarXmin)) * Map.Resolucion * m11

            ' The Y axis follows the same formula, using Top and the logical height, whose sign
            ' decides whether Y is flipped.
            m22 = G_Picture1.EscalaPixels.Height / G_Picture1.EscalaLogica.Height / Map.Resolucion
            dy = (-G_Picture1.EscalaLogica.Top + CSng(Map.mvarYmin)) * Map.Resolucion * m22

            elMem = New Matrix(m11, m12, m21, m22, dx, dy)


            M.Transform(elMem)

            Dim g As Graphics
            g = Graphics.FromImage(G_Picture1.BM)
            g.FillPath(PincelFrontera, M)
            g.DrawPath(LapizFrontera, M)
            g.Dispose()
            PincelFrontera.Dispose()
            LapizFrontera.Dispose()
            M.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Validates the period and time-frame indexes, prepares the zoom box and picture, and clips
    ''' the fill to the land area of the map. It then computes the hazard grid, paints it,
    ''' optionally saves it, and overlays scales, cities, sites, regions and site effects. Problems
    ''' are returned as text in errArray with a Nothing result.
    ''' </summary>
    Public Shared Function DibujaMapaPeligro(ByRef zoom As BoundingBox, width As Integer, height As Integer,
                                             hm As HazardModel, Colores As GraphicSettings, numPeriod As Integer, numTimeFrame As Integer, level As Double,
                                             fixedProbability As Boolean, options As MapDrawingSettings,
                                             ByRef Amin As Double, ByRef Amax As Double, AutoScale As Boolean,
                                             ByRef errArray As ArrayList, Optional fileName As String = "") As Crisis.Graph2.GraficaWELTEZO
        Dim G_Picture1 As Crisis.Graph2.GraficaWELTEZO
        Dim g As Graphics
        Dim Iancho As Integer
        ' errArray is always replaced with a new list, so callers see only this call's messages.
        errArray = New ArrayList

        ' Period and time-frame indexes are 1-based; both are checked before returning, so both
        ' messages can appear together.
        If numPeriod < 1 Or numPeriod > hm.NumPeriods Then
            errArray.Add("The period index requested for the hazard map is out of range")
        End If
        If numTimeFrame < 1 Or numTimeFrame > hm.NumTimeFrames Then
            errArray.Add("The time-frame index requested for the hazard map is out of range")
        End If

        If errArray.Count > 0 Then
            Return Nothing
        End If

        If zoom Is Nothing Then
            zoom = GetDrawingLimits(hm, width, height, options)
        Else
            ' A caller-supplied box is first limited to the world box and then widened to match
            ' the pixel aspect.
            zoom.IntersectWith(BoundingBox.World())
            zoom = AjustaZoom(zoom, width, height)
        End If

        G_Picture1 = New Crisis.Graph2.GraficaWELTEZO(zoom, width, height,
                                      Color.White, New Font(SystemFonts.DefaultFont, FontStyle.Regular))
        Iancho = 1

        g = Graphics.FromImage(G_Picture1.BM)
        Dim matrizMapa As Matrix
        Dim hay_regiones As Boolean
        Dim k1, k2, k3, k4 As Single
        Dim dx, dy As Single
        Dim Clip1 As Region
        Dim tamano, C As Integer
        ' The clip is first the full pixel area and is later narrowed to the map shape. It affects
        ' only what is drawn through g, such as the hazard squares and site dots.
        g.SetClip(G_Picture1.EscalaPixels)
        g.SmoothingMode = SmoothingMode.None
        If (Not hm.Mapa.IsEmpty()) And options.drawMap Then
            DibujaMapita(hm.Mapa, G_Picture1, Colores.Frontera_Mapa, Colores.Relleno_Mapa, 1)
            ' Builds the same path-to-pixel matrix as DibujaMapita, so the clip lines up exactly
            ' with the drawn map.
            k1 = G_Picture1.EscalaPixels.Width / G_Picture1.EscalaLogica.Width / hm.Mapa.Resolucion
            k2 = 0
            dx = (-G_Picture1.EscalaLogica.Left + hm.Mapa.mvarXmin) * k1 * hm.Mapa.Resolucion
            k3 = 0
            k4 = G_Picture1.EscalaPixels.Height / G_Picture1.EscalaLogica.Height / hm.Mapa.Resolucion
            dy = (-G_Picture1.EscalaLogica.Top + hm.Mapa.mvarYmin) * k4 * hm.Mapa.Resolucion
            matrizMapa = New Matrix(k1, k2, k3, k4, dx, dy)
            Clip1 = New Region(G_Picture1.EscalaPixels)
            Dim M2 As GraphicsPath
            M2 = hm.Mapa.ClonaRegion
            M2.Transform(matrizMapa)
            tamano = UBound(Clip1.GetRegionData.Data)
            hay_regiones = Clip1.IsInfinite(g)
            Clip1.Intersect(M2)
            tamano = UBound(Clip1.GetRegionData.Data)
            ' After this, hazard cells falling outside the map outline are not painted.
            g.IntersectClip(Clip1)
            Clip1.Dispose()
            M2.Dispose()
            matrizMapa.Dispose()
        End If

        Dim erroresValidacion = hm.ValidateCanCreateHazardMaps
        If erroresValidacion.Count > 0 Then
            ' The validation list is 0-based, hence the C − 1 index for the 1-based loop counter.
            For C = 1 To erroresValidacion.Count
                errArray.Add("Error creating hazard map: " & erroresValidacion(C - 1).ToString())
            Next
            g.Dispose()
            ' Validation failures return before any hazard grid is computed; the Graphics is
            ' disposed, but the picture with only the map drawn is dropped.
            Return Nothing
        End If

        Dim Ruta As ModGRN
        Ruta = hm.ComputeHazardGrd(numPeriod, numTimeFrame, level, fixedProbability, "")
        ' With AutoScale the colour range is the grid's own minimum and maximum and is written
        ' back to the caller; otherwise the caller's Amin/Amax are used unchanged.
        If AutoScale Then
            Amin = Ruta.Zlo
            Amax = Ruta.Zhi
        End If

        Dim P As New PointType
        Dim units, j, I As Integer
        Dim Z As Double
        Dim B As SolidBrush
        Dim cuadro As Rectangle
        B = New SolidBrush(Color.Black)
        Select Case hm.ComputationalGrid.TipoSites
            ' Grids of type Malla_UTM get no hazard fill in this method.
            Case Crisis2008.Enumeraciones.Enumeraciones.TipoSitios.Malla_UTM
            Case Crisis2008.Enumeraciones.Enumeraciones.TipoSitios.Malla
                ' Samples every third pixel and paints a 3×3 block centred on it. Example: Iancho
                ' 1 at pixel (30, 60) fills Rectangle.FromLTRB(29, 59, 32, 62), which covers
                ' columns 29–31 and rows 59–61, so the blocks tile without gaps.
                units = 2 * Iancho + 1
                For I = 0 To G_Picture1.EscalaPixels.Width Step units
                    P.x = G_Picture1.PixToLogX(I)
                    ' Pixels outside the grid's X or Y range, or outside the reduction polygons,
                    ' stay unpainted.
                    If hm.ComputationalGrid.PerteneceEnX(P.x) Then
                        For j = 0 To G_Picture1.EscalaPixels.Height Step units
                            P.y = G_Picture1.PixToLogY(j)
                            If hm.ComputationalGrid.PerteneceEnY(P.y) Then
                                If hm.ComputationalGrid.DentroPoligonosReductores(P) Then
                                    Z = Ruta.GetZValue(P, TipoInterpolacion.Sea)
                                    B.Color = G_Picture1.SacaColor(Z, Amax, Amin)
                                    cuadro = Rectangle.FromLTRB(I - Iancho, j - Iancho, I + Iancho + 1, j + Iancho + 1)
                                    g.FillRectangle(B, cuadro)
                                End If
                            End If
                        Next
                    End If
                Next

            ' For site lists, each site is a 10-pixel disc centred on its position, with colour
            ' scaled to the grid's own Zlo..Zhi rather than to Amin/Amax.
            Case Crisis2008.Enumeraciones.Enumeraciones.TipoSitios.Lista
                Dim diametro As Integer = 10
                Dim centro As Point
                For I = 1 To hm.ComputationalGrid.TotalNumberOfSites
                    P = hm.ComputationalGrid.LongLat(I, 1)
                    Z = CDbl(Ruta.GetZ(I, 1))
                    B.Color = G_Picture1.SacaColor(Z, Ruta.Zhi, Ruta.Zlo)
                    centro = G_Picture1.LogToPix(P.x, P.y)
                    g.FillEllipse(B, centro.X - diametro \ 2, centro.Y - diametro \ 2, diametro, diametro)
                Next
        End Select
        B.Dispose()

        If fileName <> "" Then
            'save to file
            Dim ext As String = LCase(System.IO.Path.GetExtension(fileName))
            Select Case ext
                Case ".grd"
                    Ruta.WriteToFile(fileName, VersionesGRNSoportadas.Surfer7)
                Case ".xyz"
                    Dim id As Integer = FreeFile()
                    ' Writes one x, y, z record per grid node, with X index outer and Y index
                    ' inner. Coordinates come from the computational grid and values from the
                    ' hazard grid at the same indexes.
                    FileOpen(id, fileName, OpenMode.Output, OpenAccess.Write)
                    For i = 1 To Ruta.Nx
                        For j = 1 To Ruta.Ny
                            P = hm.ComputationalGrid.LongLat(i, j)
                            Z = CDbl(Ruta.GetZ(i, j))
                            WriteLine(id, P.x, P.y, Z)
                        Next
                    Next
                    FileClose(id)
            End Select
        End If

        Dim r1, r2, f1, f2 As Double
        Dim pix1, pix2 As Integer
        Dim C1 As Color
        ' An alpha of 10 out of 255 makes the reference lines almost transparent over the hazard
        ' colours.
        C1 = Color.FromArgb(10, 80, 20, 60)
        'Dibuja la escala y el título de ésta
        G_Picture1.DibujaEscalaHor(zoom.Xmin, zoom.Xmax, r2, r1, pix1)
        G_Picture1.DibujaEscalaVer(zoom.Ymin, zoom.Ymax, f2, f1, pix2)
        G_Picture1.DibujaLineasDeReferencia(r2, r1, pix1, f2, f1, pix2, C1, 1, DashStyle.Dash)

        'Dibuja las ciudades
        If options.drawCities Then
            Dim tamCirc As Double
            Dim zoom2 = G_Picture1.EscalaLogica
            tamCirc = Math.Abs(zoom2.Height / 200)
            For I = 1 To hm.CityList.NumberOfSites
                G_Picture1.DibujaCirculo(hm.CityList.Sitio(I).Posicion.x, hm.CityList.Sitio(I).Posicion.y, Colores.Ciudad, 5)
            Next I
        End If
        If options.drawGrid Then
            Dim t_x, t_y As Integer
            Dim t_min As Integer
            Dim i_Sitio_de_Calculo As Integer
            ' Site markers scale with grid density: size = picture size / node count / 20, clamped
            ' to 2..10. Example: 800 px wide with Nx 20 gives 2, and 600 px high with Ny 10 gives
            ' 3, so the marker size is 2.
            t_x = CInt(CDbl(G_Picture1.EscalaPixels.Width) / Math.Max(hm.ComputationalGrid.Nx, 2) / 20)
            t_y = CInt(CDbl(G_Picture1.EscalaPixels.Height) / Math.Max(hm.ComputationalGrid.Ny, 2) / 20)
            t_min = t_x
            If t_y < t_min Then t_min = t_y
            If t_min <= 1 Then t_min = 2
            If t_min > 10 Then t_min = 10
            For I = 1 To hm.ComputationalGrid.Nx
                For i_Sitio_de_Calculo = 1 To hm.ComputationalGrid.Ny
                    P = hm.ComputationalGrid.LongLat(I, i_Sitio_de_Calculo)
                    If hm.ComputationalGrid.DentroPoligonosReductores(P) Then
                        G_Picture1.DibujaCirculo(P.x, P.y, Colores.Sitio_de_Calculo, t_min)
                    End If
                Next
            Next
        End If
        'Dibuja las regiones
        If options.drawSources = SourcesToDraw.All Then
            For I = 1 To hm.NumRegions("", False)
                hm.Reg(I).DrawGeometry(G_Picture1, 1, hm.Reg(I).Activa, Colores.Fuente, Colores.Fuente, False, False)
            Next
        End If
        'Dibuja la microzonificación
        For Each k In options.drawSiteEffects
            Dim MZona As New MallaEfectosSitioSismo
            MZona.OpenRead(k.ToString())
            If Not MZona Is Nothing Then
                If options.drawTsGrid Then
                    G_Picture1.DibujaGRN(MZona.PeriodoFundamental, Crisis.Graph2.ColorStructure.MicrozoningStructure(255), 200)
                Else
                    G_Picture1.DibujaRectangulo(MZona.PeriodoFundamental.Xlo, MZona.PeriodoFundamental.Ylo,
                                                MZona.PeriodoFundamental.Xhi, MZona.PeriodoFundamental.Yhi, Colores.Frontera_Microzona)
                End If
                MZona.Close()
            End If
        Next

        ' Only the local Graphics is released; the returned picture stays owned by the caller.
        g.Dispose()
        Return G_Picture1

    End Function

    ''' <summary>
    ''' Crates a bitmap with a scale
    ''' </summary>
    Public Shared Function DibujaEscalaMapaPeligro(width As Integer, height As Integer, Amin As Double, Amax As Double) As Crisis.Graph2.GraficaWELTEZO
        ' Builds a vertical colour bar whose logical Y runs from Amin to Amax, with one horizontal
        ' line per pixel row. The maximum is labelled at the top and the minimum at the bottom,
        ' both centred.
        Dim A As Double
        Dim G_Escala As Crisis.Graph2.GraficaWELTEZO
        Dim colorcito As Color
        Dim fuente As Font
        Dim Titulo As String

        ' A zero maximum becomes the range 0..0.1. When the two limits differ by less than 0.01%
        ' of Amax, Amin drops to 80% of Amax so the bar has a visible range. Example: Amax 0.5
        ' with Amin 0.49999 gives Amin 0.4. Both are ByVal, so the caller's values are unchanged.
        If Amax = 0 Then
            Amax = 0.1
            Amin = 0
        ElseIf Math.Abs((Amin - Amax) / Amax) < 0.0001 Then
            Amin = 0.8 * Amax
        End If
        fuente = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular, GraphicsUnit.Point)
        G_Escala = New Crisis.Graph2.GraficaWELTEZO(0, 1, Amin, Amax, width, height,
                                   Color.White, fuente)
        Dim Titulo2 As String
        Dim t, r As Double
        For i = 0 To G_Escala.EscalaPixels.Height
            A = G_Escala.PixToLogY(i)
            colorcito = G_Escala.SacaColor(A, Amax, Amin)
            G_Escala.DibujaLinea(0, A, 1, A, colorcito, 1, DashStyle.Solid)
        Next
        ' Labels use scientific notation with three decimals, so labels of similar magnitude have
        ' similar widths and are easy to centre.
        Titulo2 = Format(Amin, "0.000E+00")
        Titulo = Format(Amax, "0.000E+00")
        t = (width - G_Escala.SacaAnchoTexto(Titulo)) / 2
        r = 2
        G_Escala.DibujaLetrero(Titulo, t, r)
        t = (width - G_Escala.SacaAnchoTexto(Titulo2)) / 2
        r = height - 2 - G_Escala.SacaAlturaTexto(Titulo2)
        G_Escala.DibujaLetrero(Titulo2, t, r)
        Return G_Escala
    End Function

    ''' <summary>
    ''' Keeps the box centre and enlarges one side so that units per pixel are equal on both axes;
    ''' the box is never shrunk.
    ''' </summary>
    Public Shared Function AjustaZoom(zoomOriginal As BoundingBox, width As Integer, height As Integer) As BoundingBox
        Dim X0, Y0 As Double
        Dim zoomX, zoomY As Double
        Dim ratio As Double
        Dim deltaX, deltaY As Double

        Dim X1 As Double = zoomOriginal.Xmin
        Dim X2 As Double = zoomOriginal.Xmax
        Dim Y1 As Double = zoomOriginal.Ymin
        Dim Y2 As Double = zoomOriginal.Ymax

        Dim myCorIz_x, myCorDe_x As Double
        Dim myCorDe_y, myCorIz_y As Double
        myCorIz_x = X1
        myCorDe_y = Y2
        myCorDe_x = X2
        myCorIz_y = Y1

        zoomX = Math.Abs(myCorDe_x - myCorIz_x) 'Deltas originales de los cuadros
        zoomY = Math.Abs(myCorIz_y - myCorDe_y)

        deltaX = zoomX / width 'cantidad por pixel
        deltaY = zoomY / height

        ' The axis needing more units per pixel sets the scale. Example: a 10×10 box on 800×400
        ' gives 0.0125 for X and 0.025 for Y, so Y wins and the width becomes 0.025 × 800 = 20
        ' while the height stays 10.
        If deltaY > deltaX Then 'Si se van a incluir mas kilómetros por pixel
            ratio = zoomY
            deltaX = deltaY * width 'Calcula el ancho necesario para incluir todo.
        Else
            deltaX = zoomX
            ' Here the X scale wins, so the width is kept and the height becomes zoomX × height /
            ' width; ratio holds the new height in both branches.
            ratio = zoomX / width * height
        End If

        X0 = (myCorDe_x + myCorIz_x) / 2
        Y0 = (myCorIz_y + myCorDe_y) / 2
        myCorIz_x = X0 - deltaX / 2
        myCorDe_x = X0 + deltaX / 2
        myCorDe_y = Y0 - ratio / 2
        myCorIz_y = Y0 + ratio / 2

        ' The arguments are the new minimum and maximum X, followed by the lower and upper Y
        ' around the centre.
        Return New BoundingBox(myCorIz_x, myCorDe_x, myCorDe_y, myCorIz_y)

    End Function
End Class
