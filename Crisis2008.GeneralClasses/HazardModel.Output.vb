' Writes a finished hazard model out as text and pictures. GetRESFile builds the .res report as a
' ResResults by calling EscribeParametrosGenerales, PrintMallaCalculoToFile and
' PrintAttenuationModelToFile in a fixed order. PrintGraResults, PrintFueResults and
' PrintMapResults write one site's block to a file number the caller has already opened, and all
' three go through MedidaPeligro or the non-exceedance probabilities in HazardResults. The drawing
' methods hand map and curve work to FuncionesDibujo, MiniGRAPH and GeneraGraficas, then save
' bitmaps under a base file name. They report problems as a list of message strings, where an
' empty list means success.
Imports System.Drawing
Imports WELTEZO.FileTypes
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis.Geometry
Imports Crisis.Graph2
Imports Crisis2008.Parametros
Imports Crisis2008.Seismicity
Imports Crisis2008.SourceGeometry
Imports Crisis2008.Exceptions.Exceptions
Imports Crisis2008.Text.Text
Imports WELTEZO.SiteEffects
Imports Crisis2008.NewAttenuation.NewAttenuation
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports WELTEZO.RandomFunctions
Partial Public Class HazardModel

#Region "Model Properties"

#End Region

#Region "Methods for model writing and reading"



    ''' <summary>
    ''' Builds the whole .res report in section order: header, intensities, time frames, grid,
    ''' attenuation models, source properties, seismicity tables, moment and slip rates, GMPE range
    ''' warnings, then timing. Brinca inserts blank lines between sections. The elapsed time comes
    ''' from Me.TimeElapsed, not from runTime.
    ''' </summary>
    Public Function GetRESFile(ByVal initialTime As Date, ByVal runTime As Double) As ResResults

        '******************************************************************************
        ' Stores the configuration of the model in a Res File
        '******************************************************************************

        ' General Parameters
        Dim res As New ResResults
        ' The header must come first because every later section is appended after it in the same
        ' ResResults.
        EscribeParametrosGenerales(res)

        ' Intensity
        res.Brinca(2)
        res.Add("INTENSITIES")
        res.Add("  Units: " + Me.Units)
        res.Add("  I     T(I)     A0(I)     AU(I)")
        ' Spectral ordinates are 1-based. Each row is the ordinate index right-justified in 3
        ' columns, followed by the ordinate's own ToLine output.
        For i As Integer = 1 To Me.NumPeriods
            res.Add(NumberRightJustified(i, "#", 3) & "  " & Me.Ospec(i).ToLine("  "))
        Next

        ' Time Frames
        res.Brinca(2)
        res.Add("TIME FRAMES")
        res.Add("  I    TF(I)")
        For i As Integer = 1 To Me.NumTimeFrames
            ' Me(i) is this class's default indexed property, read here for each time frame
            ' 1..NumTimeFrames and written in scientific format.
            res.Add(NumberRightJustified(i, "#", 3) & "  " & Format(Me(i), "scientific"))
        Next

        ' Malla de Calculo
        PrintMallaCalculoToFile(res)


        ' Attenuation models
        res.Brinca(2)
        res.Add("ATTENUATION MODELS")
        For i As Integer = 1 To Me.NumAttModels
            ' Me.Ospecs is passed along so each model can be checked against every spectral
            ' period.
            PrintAttenuationModelToFile(res, Me.Ospecs, i, Me.AttMod(i))
        Next
        res.Brinca(2)


        ' Write Seismic Sources        
        res.Add("PROPERTIES OF THE SOURCES")
        ' NumRegions("", False) is the source count used as the upper bound of every per-source
        ' loop in this method.
        For i As Integer = 1 To NumRegions("", False)
            Me.Reg(i).WriteToRes(res, i, Me.AttMod)
        Next i

        Dim oneLine As String =
            "     Source name                      M0    Lambda0    E(Beta)   c(Beta)    E(Mu)     D(Mu)"
        Dim oneLineGR As String =
            "     Source name                    Med(T)     T0        D        F       sM        M0       Mu"
        Dim oneLineFile As String =
            "     Source name                    Non-Poisson seismicity file name"

        Dim oneLineGrids As String =
            "     Source name                      M0    Seismicity grids Path"

        Dim oneLineGenPoFile As String =
            "     Source name                    Generalized Poisson seismicity file name"

        Dim onLineExtra As String =
            "     Source name                    Parameters"

        ' Maps each seismicity short name to the column header printed above its table. Any
        ' seismicity type not listed here falls back to the "Extra" header.
        Dim SeismicityLines As New Hashtable
        SeismicityLines.Add("Modified GR", oneLine)
        SeismicityLines.Add("Characteristic Earthquake", oneLineGR)
        SeismicityLines.Add("Generalized NP", oneLineFile)
        SeismicityLines.Add("Gridded Seismicity", oneLineGrids)
        SeismicityLines.Add("Generalized Poisson", oneLineGenPoFile)
        SeismicityLines.Add("Extra", onLineExtra)


        res.Brinca(2)
        Dim klines As String
        res.Add("SEISMICITY")
        ' Groups sources by seismicity type. A type is printed only when at least one region uses
        ' it, and then only the regions whose SeismicityShortName equals that type's key appear
        ' under it.
        For Each am As DictionaryEntry In SeismicityFactory.ClasesIncluidas
            klines = am.Key.ToString
            If Me.NumRegions(klines, False) > 0 Then
                res.Brinca(1)
                res.Add(klines)
                If SeismicityLines.Contains(klines) Then
                    res.Add(SeismicityLines(klines))
                Else
                    res.Add(SeismicityLines("Extra"))
                End If

                For i As Integer = 1 To Me.NumRegions("", False)
                    If Reg(i).SeismicityShortName = klines Then
                        Dim filling As String
                        ' The source name is cut to 30 characters, padded to 30 and followed by 3
                        ' spaces, so parameters start in column 34 on every row.
                        filling = Mid(Reg(i).NombreReg, 1, 30).PadRight(30) + "   "
                        res.Add(filling + Reg(i).getSeismicityParametersFormatted)
                    End If
                Next
            End If
        Next

        ' Validate ranges of application of GMPEs
        Dim validation As System.Collections.ArrayList

        res.Brinca(2)
        res.Add("Moment-and slip rates:")
        Dim tensor As String = "    Source name                  "
        Dim linea2 As String = "                                 "
        ' Each time frame adds one moment-rate and one slip-rate column pair, with units on the
        ' second header line.
        For i As Integer = 1 To Me.NumTimeFrames
            tensor += " M-rate   S-rate  "
            linea2 += " d.cm/yr   mm/yr  "
        Next
        res.Add(tensor)
        res.Add(linea2)
        ' The slip rate divides the moment rate by SSize·10^10 and then by this 10^11 modulus,
        ' then multiplies by 10. For example, SSize = 100 and a moment rate of 1E+25 give areaCm2 =
        ' 1E+12 and 1E+25 / 1E+12 / 1E+11 · 10 = 1000.
        Dim ShearModulus As Double = 10 ^ 11
        Dim linea As String
        Dim EffSRate As Double
        Dim SSize, momentRate(), areaCm2 As Double


        For i As Integer = 1 To NumRegions("", False)
            SSize = Reg(i).SourceSizeForMomentRate
            linea = Mid(Reg(i).NombreReg, 1, 30).PadRight(30) + "   "
            ' The returned array is read at indices 1..NumTimeFrames, one moment rate per time
            ' frame.
            momentRate = Reg(i).getMomentRate(Me.TimeFrames)
            For j As Integer = 1 To NumTimeFrames
                ' A slip rate is computed only when the source size is positive. Otherwise the row
                ' shows N/A in that column.
                EffSRate = System.Double.NaN ' Not a Number
                If SSize > 0 Then
                    areaCm2 = SSize * 10 ^ 10
                    EffSRate = momentRate(j) / areaCm2 / ShearModulus * 10
                    linea = linea + Format(momentRate(j), "scientific") + " " + Format(EffSRate, "scientific") + " "
                Else
                    linea += Format(momentRate(j), "scientific") + "    N/A   "
                End If

            Next
            res.Add(linea)
        Next

        ' Validate the ranges of validity of the GMPE
        validation = ValidateGMPERange()
        If validation.Count > 0 Then
            res.Brinca(3)
            res.Add("**********************************************************************")
            res.Add("  WARNINGS ABOUT MAGNITUDE-DISTANCE RANGES VALIDITY")

            For Each struct As Object In validation
                res.Add(struct.ToString)
            Next
            res.Add("**********************************************************************")
            res.Add(" ")
        End If

        res.Brinca(2)
        res.Add("Initial time: " & initialTime.ToString)
        ' The final time is read at the moment the report is built, so it comes after the run has
        ' finished.
        res.Add("Final time:   " & Now.ToString)
        res.Add("Run time:     " & FormateaTiempo(Me.TimeElapsed))

        Return res

    End Function

    ''' <summary>Cabecera del .res: programa, título, fichero de datos y parámetros generales.</summary>
    Private Sub EscribeParametrosGenerales(ByVal res As ResResults)
        ' The product name and version are read from the running assembly's application info.
        res.Add(My.Application.Info.ProductName & "  Version " & My.Application.Info.Version.ToString)
        res.Add(My.Computer.Clock.LocalTime.ToString)
        res.Brinca(1)
        res.Add(Me.TitGen)
        res.Add("Data file: " & Me.DataFile)
        res.Brinca(2)
        res.Add("GENERAL PARAMETERS")
        ' The no-argument NumRegions overload supplies the source count in the header.
        res.Add("  Number of sources              : " & NumRegions())
        res.Add("  Number of attenuation models   : " & NumAttModels)
        res.Add("  Number of spectral ordinates   : " & NumPeriods)
        res.Add("  Number of intensity levels     : " & NumIntensityPoints)
        res.Add("  Number of time frames          : " & NumTimeFrames)
        res.Add("  Maximum integration distance   : " & mvarRMAX & " km")
        res.Add("  Minimum distance/size ratio    : " & mvarFACT_MIN)
        res.Add("  Minimum triangle size          : " & mvarDIST_MIN & " km")
        res.Add("  Output files (res, gra, fue, smx, map): " & mvarFILERES & ", " & mvarFILEGRA & ", " & mvarFILEFUE & ", " & mvarFILESMX & ", " & mvarFILEMAP)
    End Sub

    ''' <summary>
    ''' A site list is described only by its file name, while a regular grid is described by its
    ''' origin, increments and point counts. Both then list total sites and every grid-reduction
    ''' polygon, with its vertices 1..Nver.
    ''' </summary>
    Private Sub PrintMallaCalculoToFile(ByVal res As ResResults)
        res.Brinca(2)
        res.Add("COMPUTATION GRID")
        With Me.ComputationalGrid
            If .TipoSites = TipoSitios.Lista Then
                res.Add("  List of sites: " & .ListFilename)
            Else
                res.Add("  Origin (lon, lat)    : " & .Loi & ", " & .Lai)
                res.Add("  Increments (lon, lat): " & .Dlo & ", " & .Dla)
                res.Add("  Number of points     : " & .Nlo & ", " & .Nla)
            End If
            res.Add("  Number of sites: " & .TotalNumberOfSites)
            res.Add("  Grid-reduction polygons: " & .NPolGrid)
            For ip As Integer = 1 To .NPolGrid
                res.Add("    Polygon " & ip & ", " & .PolGrid(ip).Nver & " vertices (lon, lat):")
                For iv As Integer = 1 To .PolGrid(ip).Nver
                    res.Add("      " & .PolGrid(ip).Vertice(iv).x & ", " & .PolGrid(ip).Vertice(iv).y)
                Next
            Next
        End With
    End Sub

    ''' <summary>Modelo de atenuación numModel: nombre, clase, descripción, parámetros y validez de cada ordenada.</summary>
    Private Sub PrintAttenuationModelToFile(ByVal res As ResResults, ByVal ordenadas() As Ordenadas, ByVal numModel As Integer, ByVal model As IAttenuationModel)
        ' Writes the model's user name and class, each description line and each parameter as name
        ' = value.
        res.Brinca(1)
        res.Add("  Model " & numModel & ": " & model.UserName)
        res.Add("    Class: " & model.ToString)
        For Each linea As Object In model.Description
            res.Add("    " & linea.ToString)
        Next
        For Each par As Parametros.Interfases.IParameter In model.getParameters
            res.Add("    " & par.Name & " = " & par.Value.ToString)
        Next
        ' Ordinates are read from index 1 to UBound, so element 0 is skipped. A separate warning
        ' line is added for each period the model rejects.
        For i As Integer = 1 To UBound(ordenadas)
            If Not model.IsValidPeriod(ordenadas(i).T) Then res.Add("    WARNING: period " & ordenadas(i).T & " is outside the valid range of this model")
        Next
    End Sub

    ''' <summary>
    ''' Valor de salida según HazardMeasure (0 probabilidad de excedencia, 1 de no excedencia, 2
    ''' tasa de excedencia equivalente) a partir de la probabilidad de no excedencia en el marco de
    ''' tiempo numTimeFrame.
    ''' </summary>
    Private Function MedidaPeligro(ByVal Pne As Double, ByVal numTimeFrame As Integer) As Double
        ' Worked example for Pne = 0.9 and a time frame of 50. Case 1 returns 0.9. Case 2 returns
        ' -ln(0.9)/50 ≈ 0.00211. Any other setting, including 0, returns 0.1. For Pne = 0, case 2
        ' yields positive infinity, and for Pne = 1 it yields 0.
        Select Case mvarHazardMeasure
            Case 1
                Return Pne
            Case 2
                Return -Math.Log(Pne) / Me.TF(numTimeFrame)
            Case Else
                Return 1 - Pne
        End Select
    End Function

    ''' <summary>
    ''' Bloque de un sitio del .gra: tres líneas de cabecera y, por ordenada espectral, dos líneas
    ''' y una fila por nivel con la intensidad y el valor de cada marco de tiempo (fuente 0, el total).
    ''' </summary>
    Public Sub PrintGraResults(ByVal siteString As String, ByVal results As HazardResults, ByVal numFile As Integer)
        ' Writes with VB file I/O, so numFile must already be open for output.
        PrintLine(numFile, " ")
        PrintLine(numFile, "Site: " & siteString)
        PrintLine(numFile, " ")
        For it As Integer = 1 To NumPeriods
            PrintLine(numFile, "  Spectral ordinate " & it & ",  T = " & Format(Me.Ospec(it).T, "0.000") & " s")
            Dim header As String = "    Intensity"
            For itf As Integer = 1 To NumTimeFrames
                ' Each time-frame column is 12 characters wide, and the intensity column is 13.
                ' The header and data rows therefore line up only while these widths match.
                header &= TextRightJustified("TF=" & Me.TF(itf), 12)
            Next
            PrintLine(numFile, header)
            For ia As Integer = 1 To NumIntensityPoints
                Dim linea As String = NumberRightJustified(Me.Ospec(it).IntensityLevel(ia, NumIntensityPoints), "0.000E+00", 13)
                For itf As Integer = 1 To NumTimeFrames
                    ' Index 0 of the first dimension selects the total over all sources. Each
                    ' value is converted by MedidaPeligro for its own time frame.
                    linea &= NumberRightJustified(MedidaPeligro(results.NONExceedanceProb(0, ia, it, itf), itf), "0.000E+00", 12)
                Next
                PrintLine(numFile, linea)
            Next
        Next
    End Sub

    ''' <summary>Bloque de un sitio del .fue: por ordenada y marco de tiempo, el valor de cada fuente.</summary>
    Private Sub PrintFueResults(ByVal siteString As String, ByVal results As HazardResults, ByVal numFile As Integer)
        ' Writes one table per spectral ordinate and time frame pair, so a site gets NumPeriods ×
        ' NumTimeFrames tables.
        PrintLine(numFile, " ")
        PrintLine(numFile, "Site: " & siteString)
        For it As Integer = 1 To NumPeriods
            For itf As Integer = 1 To NumTimeFrames
                PrintLine(numFile, "  Spectral ordinate " & it & ",  T = " & Format(Me.Ospec(it).T, "0.000") & " s,  time frame " & itf & " = " & Me.TF(itf))
                Dim header As String = "    Intensity"
                For ireg As Integer = 1 To NumRegions()
                    header &= TextRightJustified("Source " & ireg, 12)
                Next
                PrintLine(numFile, header)
                For ia As Integer = 1 To NumIntensityPoints
                    Dim linea As String = NumberRightJustified(Me.Ospec(it).IntensityLevel(ia, NumIntensityPoints), "0.000E+00", 13)
                    For ireg As Integer = 1 To NumRegions()
                        ' The source index runs from 1, unlike the .gra output, so each column is
                        ' a single source's contribution rather than the total.
                        linea &= NumberRightJustified(MedidaPeligro(results.NONExceedanceProb(ireg, ia, it, itf), itf), "0.000E+00", 12)
                    Next
                    PrintLine(numFile, linea)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Línea de un sitio del .map por ordenada: las intensidades de los periodos de retorno del
    ''' mapa (MapReturnPeriods 1..5) en cada marco de tiempo, con probabilidad 1 - exp(-TF/Tr).
    ''' </summary>
    Private Sub PrintMapResults(ByVal siteString As String, ByVal results As HazardResults, ByVal numFile As Integer)
        ' Both arrays have elements 0..NumIntensityPoints, and only 1..NumIntensityPoints are
        ' filled.
        Dim Im(NumIntensityPoints), z(NumIntensityPoints) As Double
        Dim nbin As Integer
        For it As Integer = 1 To NumPeriods
            ' Each output line holds the site string, the period (8 wide), then 5 columns per time
            ' frame, giving 5 × NumTimeFrames interpolated intensities.
            Dim linea As String = siteString & NumberRightJustified(Me.Ospec(it).T, "0.000", 8)
            For itf As Integer = 1 To NumTimeFrames
                For ia As Integer = 1 To NumIntensityPoints
                    ' The interpolation table pairs the natural log of each intensity level with
                    ' the total exceedance probability (1 − non-exceedance) at that level.
                    Im(ia) = Math.Log(Me.Ospec(it).IntensityLevel(ia, NumIntensityPoints))
                    z(ia) = 1 - results.NONExceedanceProb(0, ia, it, itf)
                Next
                For irp As Integer = 1 To 5
                    ' Example: a time frame of 50 and a return period of 475 give pe = 1 −
                    ' exp(−50/475) ≈ 0.0999. This is the probability searched for in the table.
                    Dim pe As Double = 1 - Math.Exp(-Me.TF(itf) / mvarMapReturnPeriods(irp))
                    ' Whatever Interpolation.AInterpola returns for pe is written as-is. The nbin
                    ' variable is reused across calls.
                    linea &= NumberRightJustified(Interpolation.AInterpola(Im, z, NumIntensityPoints, pe, nbin), "0.000E+00", 12)
                Next
            Next
            PrintLine(numFile, linea)
        Next
    End Sub


#End Region

#Region "Methods for drawing graphs"


    ''' <summary>
    ''' Return a list describing errors or nothing if no errors have occured
    ''' </summary>
    ''' <param name="numPeriod"></param>
    ''' <param name="numTimeFrame"></param>
    ''' <param name="level">Level of probability of exc. (fixedProbability=True) or level or maximum intensity (fixedProbability=False)</param>
    ''' <param name="fixedProbability"></param>
    ''' <param name="fileBaseName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function WriteHazardJPG(ByRef zoomLimits As BoundingBox,
                            ByVal widthMap As Integer, ByVal heightMap As Integer, ByVal widthScale As Integer, ByVal heightScale As Integer,
                            ByVal Colors As GraphicSettings,
                            ByVal numPeriod As Integer, ByVal numTimeFrame As Integer, ByVal level As Double, ByVal fixedProbability As Boolean,
                            ByVal drawMap As Boolean, ByVal drawCities As Boolean, ByVal drawSources As Boolean, ByVal drawGrid As Boolean,
                            ByVal fileBaseName As String,
                            ByRef autoScale As Boolean, ByRef Zmin As Double, ByRef Zmax As Double,
                            ByVal SiteEffectsToDraw As ArrayList) As ArrayList

        ' Checks period, time frame and level first and collects every problem, so the caller gets
        ' all messages together. A non-empty list means nothing was drawn or saved.
        Dim localZmax As Double, localZmin As Double
        Dim stringsVacias As New ArrayList
        Dim w As Integer

        If numPeriod <= 0 Or numPeriod > Me.NumPeriods Then
            stringsVacias.Add("numPeriod must be between 1 and " & Me.NumPeriods)
        End If

        If numTimeFrame <= 0 Or numTimeFrame > Me.NumTimeFrames Then
            stringsVacias.Add("numTimeFrame must be between 1 and " & Me.NumTimeFrames)
        End If

        If fixedProbability Then
            ' With fixedProbability, level is an exceedance probability and must lie strictly
            ' between 0 and 1. Otherwise it is an intensity and must be positive.
            If level <= 0 Or level >= 1 Then
                stringsVacias.Add("Probability level must be within (0,1) ")
            End If
        Else
            If level <= 0 Then
                stringsVacias.Add("Intensity level must be grater than 0")
            End If
        End If

        If stringsVacias.Count > 0 Then
            Return stringsVacias
        End If

        ' With a manual scale, the caller's Zmin and Zmax set the colour range. With autoScale,
        ' the locals start at 0 for DibujaMapaPeligro to work with.
        If Not autoScale Then
            localZmin = Zmin
            localZmax = Zmax
        End If

        If SiteEffectsToDraw Is Nothing Then
            SiteEffectsToDraw = New ArrayList
        End If
        ' zoomLimits is ByRef, so clipping it to the world box also changes the caller's box.
        zoomLimits.IntersectWith(BoundingBox.World)

        ' An empty base name becomes MyHazardMap, so files such as MyHazardMap-map.bmp are still
        ' written.
        If fileBaseName = "" Then
            fileBaseName = "MyHazardMap"
        End If

        ' Asigna las propiedades de dibujo a un objeto MapDrawingSettings
        Dim drawingSettings As New MapDrawingSettings
        drawingSettings.SetSimpleSettings(drawSources, drawGrid, drawMap, drawCities)
        drawingSettings.drawSiteEffects = SiteEffectsToDraw
        drawingSettings.drawTsGrid = False

        ' Created an empty list for errors
        Dim errors As New ArrayList


        ' Dibuja la grafica
        Dim oGraph As GraficaWELTEZO = FuncionesDibujo.DibujaMapaPeligro(
            zoomLimits, widthMap, heightMap,
            Me, Colors,
            numPeriod, numTimeFrame, level, fixedProbability,
            drawingSettings, localZmin, localZmax, autoScale, errors, "")

        ' if graph is nothing then process errors
        If IsNothing(oGraph) Then
            If errors.Count > 0 Then
                ' The errors list is 0-based, so a 1-based counter reads errors(w - 1).
                For w = 1 To errors.Count
                    stringsVacias.Add(errors(w - 1).ToString)
                Next
            Else
                ' A generic message ensures that a failed drawing never returns an empty list,
                ' which callers read as success.
                stringsVacias.Add("Unexpected error drawing hazard map")
            End If
            Return stringsVacias
        End If

        ' Save the graph of the map
        oGraph.BM.Save(fileBaseName + "-map.bmp", System.Drawing.Imaging.ImageFormat.Bmp)

        ' The range is copied back to the caller only for auto scaling, so the caller can reuse it
        ' later with autoScale off.
        If autoScale Then
            Zmin = localZmin
            Zmax = localZmax
        End If

        ' Save graph for the scale
        Dim oGraphScale As GraficaWELTEZO = FuncionesDibujo.DibujaEscalaMapaPeligro(widthScale, heightScale, localZmin, localZmax)
        ' The scale bitmap uses the same localZmin and localZmax as the map, so its colours match
        ' the map.
        oGraphScale.BM.Save(fileBaseName + "-sca.bmp", System.Drawing.Imaging.ImageFormat.Bmp)


        ' Return an empty list
        Return New ArrayList

    End Function


    Public Function GetXYZMap(ByVal numPeriod As Integer,
                              ByVal numTimeFrame As Integer,
                              ByVal level As Double, ByVal fixedProbability As Boolean) As ArrayList

        Dim xyz As New ArrayList

        ' Nothing is returned when the hazard grid cannot be computed. This is different from an
        ' empty list, which means no site had been computed.
        Dim gr As ModGRN = Me.ComputeHazardGrd(numPeriod, numTimeFrame, level, fixedProbability, "")
        If gr Is Nothing Then Return Nothing

        Select Case Me.ComputationalGrid.TipoSites
            ' For a regular grid, every (i, j) node is visited, and only nodes marked as computed
            ' receive their z value from the hazard grid and are added.
            Case TipoSitios.Malla
                Dim pp As PointType
                For i As Integer = 1 To Me.ComputationalGrid.Nlo
                    For j As Integer = 1 To Me.ComputationalGrid.Nla
                        pp = Me.ComputationalGrid.LongLat(i, j)
                        If Me.ComputationalGrid.PuntoFueCalculado(pp) Then
                            pp.z = gr.GetZ(i, j)
                            xyz.Add(pp)
                        End If
                    Next
                Next
            ' For a site list, site i is read at column 1 of both the grid and the hazard values.
            ' Any other site type yields an empty list.
            Case TipoSitios.Lista
                Dim pp As PointType
                For i As Integer = 1 To Me.ComputationalGrid.TotalNumberOfSites
                    pp = Me.ComputationalGrid.LongLat(i, 1)
                    If Me.ComputationalGrid.PuntoFueCalculado(pp) Then
                        pp.z = gr.GetZ(i, 1)
                        xyz.Add(pp)
                    End If
                Next
        End Select
        Return xyz

    End Function


    'Grafica modelo sobre la pantalla
    Function WriteModelJPG(ByRef zoomLimits As BoundingBox, ByVal widthMap As Integer, ByVal heightMap As Integer,
                             ByVal Colors As GraphicSettings,
                             ByVal drawMap As Boolean, ByVal drawCities As Boolean, ByVal drawSources As Boolean,
                             ByVal drawGrid As Boolean, ByVal SEGridsToDraw As ArrayList,
                             ByVal fileBaseName As String) As ArrayList

        'Verifica Parametros y crea variables comunes
        Dim errorLista As New ArrayList

        If SEGridsToDraw Is Nothing Then
            SEGridsToDraw = New ArrayList
        End If

        ' The caller's ByRef zoomLimits is clipped to the box built from ±180 and ±90.
        Dim envolvente2 As New BoundingBox(-180, 180, -90, 90)
        zoomLimits.IntersectWith(envolvente2)

        Dim oGraph As GraficaWELTEZO

        ' Asigna las propiedades de dibujo a un objeto MapDrawingSettings
        Dim drawingSettings As New MapDrawingSettings
        drawingSettings.SetSimpleSettings(drawSources, drawGrid, drawMap, drawCities)
        ' Model drawings always show coordinates, unlike the hazard map.
        drawingSettings.drawCoordinates = True
        drawingSettings.drawSiteEffects = SEGridsToDraw

        oGraph = FuncionesDibujo.DibujaModelo( _
                zoomLimits, widthMap, heightMap, Me, _
                drawingSettings, Colors)
        ' The drawing is saved as <fileBaseName>-model.bmp. An empty base name gives just
        ' -model.bmp.
        oGraph.BM.Save(fileBaseName & "-model.bmp", System.Drawing.Imaging.ImageFormat.Bmp)

        'Regresa una lista de variables vacia porque no detecta errores
        Return errorLista

    End Function

    ''' <summary>
    ''' Returns the provisional area to be plotted on the plate
    ''' </summary>
    ''' <param name="width">Width of the plate</param>
    ''' <param name="height">Height of the plate</param>
    ''' <param name="DrawCities"></param>
    ''' <param name="drawSources"></param>
    ''' <param name="DrawGrid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetWebDefaultDrawingArea(ByVal width As Integer, ByVal height As Integer, ByVal DrawCities As Boolean, ByVal drawSources As Boolean, ByVal DrawGrid As Boolean) As BoundingBox

        Dim drawingSettings As New MapDrawingSettings
        ' IIf returns Object, so the Boolean is turned into either SourcesToDraw.All or
        ' SourcesToDraw.None before the limits are computed.
        drawingSettings.drawSources = IIf(drawSources, SourcesToDraw.All, SourcesToDraw.None)
        drawingSettings.drawGrid = DrawGrid
        drawingSettings.drawCities = DrawCities

        Return FuncionesDibujo.GetDrawingLimits(Me, width, height, drawingSettings)

    End Function

    ''' <summary>
    ''' Fills caller-supplied arrays in place without resizing them. X1 and Y1 must already reach
    ''' index NumIntensityPoints, and X2 and Y2 index NumPeriods. The return string is "", or a
    ''' message starting with "Error:" or "Warning:".
    ''' </summary>
    Function GeneraGraficasOld(ByRef X As Double, ByRef Y As Double, ByRef X1() As Double, ByRef Y1() As Double, _
     ByRef Num1 As Integer, ByRef X2() As Double, ByRef Y2() As Double, ByRef Num2 As Integer, _
     ByVal Tdeseado As Integer, ByVal TimeFrameDeseado As Integer, ByVal fixedProbability As Boolean, ByVal level As Double) As String
        ''*****************************************************************************************
        ''Genera las curvas UHS y tasa excedencia en el formato necesario para graficar
        ''en POINTS
        ''almacena resultados en las variables pasadas como parametros
        ''Devuelve un string con el mensaje de error o el string vacio si no hay error
        ''*****************************************************************************************

        Dim SitioTHR As PointType
        SitioTHR = New PointType(X, Y, 0)

        Dim i As Integer, probs() As Double

        ' For a site list, the requested point is snapped to the nearest listed site, and the
        ' snapped coordinates are written back through the ByRef X and Y.
        If Me.ComputationalGrid.TipoSites = TipoSitios.Lista Then
            Dim SiteCercano As Integer
            SiteCercano = Me.ComputationalGrid.Site_List.ClosestSiteIndex(SitioTHR)
            SitioTHR.IgualaCon(Me.ComputationalGrid.Site_List(SiteCercano).Posicion)
            X = SitioTHR.x
            Y = SitioTHR.y
        Else
            ' For a grid, a point outside it returns an error before any output array is touched.
            If Not Me.ComputationalGrid.PerteneceMalla(SitioTHR) Then
                Return "Error: Site X= " & Math.Round(X, 5) & ", Y=" & Math.Round(Y, 5) & " is outside the computation grid"
            End If
        End If

        probs = Me.GetProbabilities(SitioTHR, Tdeseado, TimeFrameDeseado)

        Num1 = Me.NumIntensityPoints
        ' Walking down from the top level, every non-positive probability lowers Num1 to just
        ' below itself. Example: with 20 levels and zeros at 18 and 15, Num1 ends at 14. Only the
        ' leading run of positive values is kept.
        For i = Me.NumIntensityPoints To 1 Step -1
            X1(i) = Me.Ospec(Tdeseado).IntensityLevel(i, Me.NumIntensityPoints)
            Y1(i) = probs(i)
            If Y1(i) <= 0 Then
                Num1 = i - 1
            End If
        Next
        Dim done As Integer

        Dim someInvalidValues As Boolean = False
        Dim someExtrapolatedValues As Boolean = False

        For i = 1 To Me.NumPeriods
            X2(i) = Me.Ospec(i).T
            If fixedProbability Then
                Y2(i) = Me.GetIntensityForFixedProbability(SitioTHR, level, i, TimeFrameDeseado, done)
            Else
                Y2(i) = Me.GetProbabilityForFixedIntensity(SitioTHR, level, i, TimeFrameDeseado, done)
            End If

            ' done = 1 marks extrapolation and done = 2 an invalid value. Both are only flagged,
            ' so the loop still fills every period.
            Select Case done
                Case 1 ' extrapolation
                    someExtrapolatedValues = True
                Case 2 ' Invalid value
                    someInvalidValues = True
            End Select

            ' Negative results are clamped to 0 before they are plotted.
            Y2(i) = Math.Max(Y2(i), 0)
        Next

        Num2 = Me.NumPeriods

        ' An error outranks a warning, so a single invalid value returns "Error:" even if other
        ' values were extrapolated.
        If someInvalidValues Then
            Return "Error: Some values could not be computed"
        ElseIf someExtrapolatedValues Then
            Return "Warning: Some values were extrapolated"
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Works like GeneraGraficasOld, except that it ReDims X1, Y1, X2 and Y2 itself. Callers
    ''' therefore get fresh arrays of elements 0..N whatever they passed in, and any earlier
    ''' contents are lost.
    ''' </summary>
    Function GeneraGraficas(ByRef X As Double, ByRef Y As Double, _
         ByRef X1() As Double, ByRef Y1() As Double, ByRef Num1 As Integer, _
         ByRef X2() As Double, ByRef Y2() As Double, ByRef Num2 As Integer, _
         ByVal Tdeseado As Integer, ByVal TimeFrameDeseado As Integer, ByVal fixedProbability As Boolean, ByVal level As Double) As String
        ''*****************************************************************************************
        ''Genera las curvas UHS y tasa excedencia en el formato necesario para graficar
        ''en POINTS
        ''almacena resultados en las variables pasadas como parametros
        ''Devuelve un string con el mensaje de error o el string vacio si no hay error
        ''*****************************************************************************************

        Dim SitioTHR As PointType

        If Me.ComputationalGrid.TipoSites = TipoSitios.Lista Then
            Dim SiteCercano As Integer
            SiteCercano = Me.ComputationalGrid.Site_List.ClosestSiteIndex(New PointType(X, Y, 0))
            ' The site point is built from the nearest listed site's position, and X and Y are
            ' updated to those snapped coordinates.
            SitioTHR = New PointType(Me.ComputationalGrid.Site_List(SiteCercano).Posicion)
            X = SitioTHR.x
            Y = SitioTHR.y
        Else
            SitioTHR = New PointType(X, Y, 0)
            If Me.ComputationalGrid.PerteneceMalla(SitioTHR) = False Then
                Return "Error: Site X= " & Math.Round(X, 5) & ", Y=" & Math.Round(Y, 5) & " is outside the computation grid"
            End If
        End If

        Dim i As Integer
        Dim probs() As Double = Me.GetProbabilities(SitioTHR, Tdeseado, TimeFrameDeseado)

        Num1 = Me.NumIntensityPoints
        ReDim X1(Num1)
        ReDim Y1(Num1)

        For i = Me.NumIntensityPoints To 1 Step -1
            X1(i) = Me.Ospec(Tdeseado).IntensityLevel(i, Me.NumIntensityPoints)
            Y1(i) = probs(i)
            ' Num1 ends just below the lowest level whose probability is not positive, so the
            ' plotted curve stops before the first zero.
            If Y1(i) <= 0 Then Num1 = i - 1
        Next

        Dim done As Integer

        Dim someInvalidValues As Boolean = False
        Dim someExtrapolatedValues As Boolean = False

        Num2 = Me.NumPeriods
        ReDim X2(Num2)
        ReDim Y2(Num2)

        For i = 1 To Me.NumPeriods
            X2(i) = Me.Ospec(i).T
            If fixedProbability Then
                Y2(i) = Me.GetIntensityForFixedProbability(SitioTHR, level, i, TimeFrameDeseado, done)
            Else
                Y2(i) = Me.GetProbabilityForFixedIntensity(SitioTHR, level, i, TimeFrameDeseado, done)
            End If

            Select Case done
                Case 1 ' extrapolation
                    someExtrapolatedValues = True
                Case 2 ' Invalid value
                    someInvalidValues = True
            End Select

            Y2(i) = Math.Max(Y2(i), 0)
        Next

        If someInvalidValues Then
            Return "Error: Some values could not be computed"
        ElseIf someExtrapolatedValues Then
            Return "Warning: Some values were extrapolated"
        Else
            Return ""
        End If

    End Function

    Function WriteHazardCurves(ByRef Site As PointType, ByVal numPeriod As Integer, ByVal numTimeFrame As Integer, ByVal fixedProbability As Boolean, ByVal level As Double, ByVal width As Integer, ByVal height As Integer, ByVal fileBaseName As String, ByRef HazardCurve() As PointType, ByRef UHSpectrum() As PointType, Optional ByRef picUHS As WELTEZO.MiniGraph.MiniGRAPH = Nothing, Optional ByRef picTasa As WELTEZO.MiniGraph.MiniGRAPH = Nothing) As ArrayList

        ''************************************************************************************
        ''Genera las curvas UHS y tasa excedencia en el formato necesario para graficar
        ''en POINTS, guarda resultados en las variables pasadas como parametros
        ''graba los archivos gráficos con el nombre fileBaseName y extension UHS.BMP y EXP.BMP
        ''************************************************************************************

        Dim stringsVacias As New ArrayList

        ' The font is disposed on both the early error return and the normal return.
        Dim fuente As Font = New Font(FontFamily.GenericSansSerif, 8 _
           , FontStyle.Regular, GraphicsUnit.Point)

        Dim GraphTitle As String

        Dim LogDescription As String
        Dim ExtrapolatedAnnounced As Boolean

        Dim logscale As Boolean

        Dim xHC(NumIntensityPoints) As Double, yHC(NumIntensityPoints) As Double
        Dim XuhS(NumPeriods) As Double, yuhs(NumPeriods) As Double
        Dim numHC, numUHS As Integer

        ' GeneraGraficas resizes xHC, yHC, XuhS and yuhs, so the sizes declared above only matter
        ' until this call.
        LogDescription = GeneraGraficas(Site.x, Site.y, xHC, yHC, numHC, XuhS, yuhs, numUHS, numPeriod, numTimeFrame, fixedProbability, level)

        ExtrapolatedAnnounced = False
        If LogDescription <> "" Then
            ' The message is split on ':'. Only an "Error" prefix aborts, returning the text after
            ' the colon. Any other non-empty message, such as the extrapolation warning, is shown
            ' as a remark on the spectrum plot.
            Dim strings As String() = LogDescription.Split(":"c)
            If strings(0).Trim = "Error" Then
                stringsVacias.Add(strings(1).Trim)
                fuente.Dispose()
                Return stringsVacias
            End If
            ExtrapolatedAnnounced = True
        End If

        Dim Titulo1, Titulo2, Titulo3 As String
        Titulo1 = ""
        Titulo2 = ""
        Titulo3 = ""
        Dim yAxisFormat As String = ""
        logscale = False

        ' A fixed-probability spectrum plots intensities on a linear axis in scientific format. A
        ' fixed-intensity spectrum plots probabilities on a log axis.
        If fixedProbability Then
            Titulo1 = "Intensity (" & Me.Units & ") for exc. probability of " & Format(level, "0.00E+00") & " in " & Me(numTimeFrame) & " years"
            Titulo2 = "Period, sec"
            Titulo3 = "Intensity, " & Me.Units
            logscale = False
            yAxisFormat = "scientific"
        Else
            Titulo1 = "Exc. probability in " & Me(numTimeFrame) & " years, for intensity = " & Format(level, "Scientific")
            Titulo2 = "Period (sec)"
            Titulo3 = "Exceedance probability"
            logscale = True
            yAxisFormat = "0E+00"
        End If
        picUHS = New WELTEZO.MiniGraph.MiniGRAPH(2, Color.Chocolate, Color.LightYellow, "0.000", yAxisFormat, Titulo2, "")
        picUHS.setTituloGeneral(Titulo1)

        If ExtrapolatedAnnounced Then
            picUHS.SetRemark("Some values were extrapolated")
        Else
            picUHS.SetRemark("")
        End If
        ' ReDim Preserve trims the arrays to elements 0..numUHS, and the 1-based UHSpectrum points
        ' are built from the same values.
        If numUHS > 0 Then
            ReDim UHSpectrum(numUHS)
            ReDim Preserve XuhS(numUHS), yuhs(numUHS)
            For i As Integer = 1 To numUHS
                UHSpectrum(i) = New PointType(XuhS(i), yuhs(i), 0)
            Next
            picUHS.AddCurva(2, Color.Red, XuhS, yuhs)
            picUHS.DibujaEnBM(width, height, fuente, True, True, False, logscale)
        Else
            stringsVacias.Add("Uniform hazard spectrum is blank")
            ' An empty curve still yields a blank bitmap of the requested size, so the file is
            ' saved and the caller's picUHS has a bitmap.
            picUHS.BM = New System.Drawing.Bitmap(width, height)
        End If

        If fileBaseName <> "" Then
            picUHS.BM.Save(fileBaseName + "-UHS.bmp", System.Drawing.Imaging.ImageFormat.Bmp)
        End If

        ''************************************************************************************
        'Dibuja la tasa de excedencia en UHS, también en formato POINTS
        ''************************************************************************************
        GraphTitle = "Exc. probability in " & Me(numTimeFrame) & " years, for intensity at " & Format(Me.Ospec(numPeriod).T, "0.000") & " sec"

        picTasa = New WELTEZO.MiniGraph.MiniGRAPH(2, Color.Chocolate, Color.LightYellow, _
         "0E+00", _
         "0E+00", "Intensity, " & Me.Units, "")
        picTasa.setTituloGeneral(GraphTitle)

        ' numHC is 0 when the probability at the first intensity level is already not positive,
        ' and in that case a blank exceedance plot is produced.
        If numHC > 0 Then
            ReDim HazardCurve(numHC)
            ReDim Preserve xHC(numHC), yHC(numHC)
            For i As Integer = 1 To numHC
                HazardCurve(i) = New PointType(xHC(i), yHC(i), 0)
            Next
            picTasa.AddCurva(2, Color.Red, xHC, yHC)
            picTasa.DibujaEnBM(width, height, fuente, True, True, True, True)
        Else
            stringsVacias.Add("The hazard curve is blank")
            picTasa.BM = New System.Drawing.Bitmap(width, height)
        End If

        If fileBaseName <> "" Then
            ' The exceedance plot is saved as <fileBaseName>-EXP.bmp only when a base name is
            ' given. The bitmap stays available through picTasa either way.
            picTasa.BM.Save(fileBaseName + "-EXP.bmp", System.Drawing.Imaging.ImageFormat.Bmp)
        End If

        fuente.Dispose()
        ' The returned list is empty on full success, and otherwise notes any blank curve. The
        ' site's snapped coordinates are not part of it.
        Return stringsVacias

    End Function


#End Region

End Class
