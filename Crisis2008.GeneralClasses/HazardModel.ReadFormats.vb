' Loads a hazard model from the 2007, 2008 and 2012 data-file layouts, and moves sources between
' the model and shapefiles. Each reader first calls Clear, then fills the model in file order: the
' header, the spectral ordinates, the global parameters, the grid and its site polygons, the
' attenuation models, the sources, and finally the map and city files. Problems are collected with
' AgregaError and returned as messages rather than thrown, so a partly valid file still loads. The
' 2008 and 2012 layouts share one reader, which tracks the current section so that a failure names
' where it happened. The export writes one shapefile per geometry class.
Option Strict Off
Option Explicit On 

Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.Exceptions
Imports Crisis2008.Seismicity
Imports Crisis2008.NewAttenuation
Imports Crisis2008.DivisionRecursiva
Imports Crisis2008.NewSourceGeometry
Imports Crisis2008.Parametros
Imports Crisis2008.Text.Text
Imports Crisis.Geometry

Partial Public Class HazardModel

#Region "Variables miembro"

    'Variables miembro
#End Region

#Region "Lectura de fichero Cr2007"

    ''' <summary>
    ''' Reads with the sequential VB file functions, so every Input and LineInput call must match
    ''' the file's order exactly. Problems within one source are reported and reading goes on. Any
    ''' other exception ends the read, closes the file and returns the messages collected so far.
    ''' </summary>
    Private Function Read2007DataFile(ByVal DataFile As String) As String()

        Dim mensajes(0) As String

        'Se lee información sobre nombres de ficheros
        Dim nf As Integer = FreeFile()
        ' FileOpen runs before Clear and outside the Try, so a file that cannot be opened raises
        ' to the caller and leaves the current model untouched.
        FileOpen(nf, DataFile, OpenMode.Input)
        'Limpiar múltiples referencias antes de cargar el fichero
        Me.Clear()

        Try
            'Variables de trabajo
            Dim linea As String, np As Integer
            Dim LatMin, LonMin, LatMax, LonMax As Double
            Dim NGridX, NGridY As Short
            ' The first line is skipped; the second holds the file names, which Descifra splits.
            LineInput(nf)
            linea = LineInput(nf)

            Dim descif(0) As String
            ' Descifra fills descif from index 1 and returns the field count in np; the np tests
            ' below decide whether optional trailing fields are present.
            np = Descifra(linea, descif)

            mvarFILERES = descif(1)   'Resultados
            mvarFILEGRA = descif(2)   'Grafica
            mvarFILEFUE = descif(4)   'Fichero resultados de fuentes

            If np >= 5 Then
                'Nombre de los ficheros de datos
            End If

            ' A sixth field of 0 selects a grid and any other value a list of sites; without the
            ' field the sites form a grid.
            If np >= 6 Then
                'Tipos malla
                If descif(6) = 0 Then
                    ComputationalGrid.SetType(TipoSitios.Malla)
                Else
                    ComputationalGrid.SetType(TipoSitios.Lista)
                End If
            Else
                ComputationalGrid.SetType(TipoSitios.Malla)
            End If

            If np >= 7 Then
                'Si el nombre del archivo sismotectónico de menor tamaño
                mvarFILESMX = descif(7)
            Else
                mvarFILESMX = 0
            End If

            If np >= 8 Then
                'Canal de ficheros de resultados del modelo sísmico
            End If

            TitGen = LineInput(nf)

            'Lectura de parámetros generales
            Dim NumTrt, NumSpec, NumVibModel, NumRecLevels As Integer 'Numero de espectros, de periodos, de tasas de recurrencia
            ' The four counts come in this order: sources, attenuation models, spectral ordinates
            ' and intensity levels.
            Input(nf, NumTrt)
            Input(nf, NumVibModel)
            Input(nf, NumSpec)
            Input(nf, NumRecLevels)
            NumIntensityPoints = NumRecLevels

            ClearOspec()

            'Lectura de periodos
            Dim mult, a1, a2 As Double
            Dim arrayStrings() As String
            Dim unidades(NumSpec) As String

            Dim sp As Integer
            For sp = 1 To NumSpec
                ' Each ordinate line holds multiplier, a2, a1 and units. Fill takes them as (a2,
                ' a1, mult), so the file order and the argument order differ.
                linea = LineInput(nf)
                arrayStrings = Split(linea, ",")
                mult = Val(arrayStrings(0))
                a2 = Val(arrayStrings(1))
                a1 = Val(arrayStrings(2))
                unidades(sp) = Trim(arrayStrings(3))
                ' Ordinate 1 always matches itself, so it is always added. A later ordinate with
                ' other units is reported and dropped, so fewer than NumSpec ordinates may load,
                ' and Units always ends up with the units of ordinate 1.
                If unidades(sp).Trim <> unidades(1).Trim Then
                    AgregaError("The units of spectral ordinate " & sp & " are different than the units of spectral ordinate 1", mensajes)
                Else
                    Dim ordenada24 As New Ordenadas
                    ordenada24.Fill(a2, a1, mult)
                    Me.AddOspec(ordenada24)
                    Me.Units = unidades(sp)
                End If
            Next
            ' Global line: maximum distance, minimum factor and minimum distance in fields 1 to 3,
            ' then five more values in fields 4 to 8.
            linea = LineInput(nf)
            np = Descifra(linea, descif)
            mvarRMAX = Val(descif(1))
            mvarFACT_MIN = Val(descif(2))
            mvarDIST_MIN = Val(descif(3))

            Dim Data_MedicionIntes(5) As Double
            Data_MedicionIntes(1) = Val(descif(4))
            Data_MedicionIntes(2) = Val(descif(5))
            Data_MedicionIntes(3) = Val(descif(6))
            Data_MedicionIntes(4) = Val(descif(7))
            Data_MedicionIntes(5) = Val(descif(8))

            Dim cad As String = ""

            ' For a grid, six values follow, with NGridY before NGridX, and they reach LlenaMalla
            ' in that same order. For a list only one string is read, and the bounds and counts
            ' passed stay zero.
            If ComputationalGrid.TipoSites = TipoSitios.Malla Then
                Input(nf, LatMin)
                Input(nf, LonMin)
                Input(nf, LatMax)
                Input(nf, LonMax)
                Input(nf, NGridY)
                Input(nf, NGridX)
                ComputationalGrid.LlenaMalla(TipoSitios.Malla, LatMin, LonMin, NGridY, NGridX, LatMax, LonMax, "")
            Else
                Input(nf, cad)
                ComputationalGrid.LlenaMalla(TipoSitios.Lista, LatMin, LonMin, NGridY, NGridX, LatMax, LonMax, cad)
            End If

            'Polígonos de sitios
            Dim np1, i0 As Integer
            Dim puntoActual As New PointType
            Dim PolígonoSitios As Poligono
            ' Site polygons: a count, then for each polygon a vertex count and x,y pairs; z is set
            ' to 0.
            Input(nf, np1)
            For i0 = 1 To np1
                Input(nf, np)
                PolígonoSitios = New Poligono(np)
                For i = 1 To np
                    Input(nf, puntoActual.x)
                    Input(nf, puntoActual.y)
                    puntoActual.z = 0
                    PolígonoSitios.SetVertex(i, puntoActual)
                Next
                ComputationalGrid.AddPolygon(PolígonoSitios)
            Next
            'Lectura de regiones, desde el fichero inicial
            Dim Rs As RegionSismo
            Dim fileSismic As String = ""
            Dim Tratamientos As New Hashtable
            Dim fileSources As String = ""
            Dim descript, nom As String
            Dim attModel As IAttenuationModel
            Dim mensaje As ArrayList
            'Regiones

            descript = ""
            nom = ""
            mensaje = New ArrayList

            ' A descriptor whose first eight characters, in upper case, are BUILT-IN names a
            ' built-in model, and the rest of it is the user name. Any other descriptor is the
            ' path of an attenuation table.
            For i1 = 1 To NumVibModel
                descript = ""
                nom = ""
                Input(nf, descript)
                nom = UCase(Mid(descript, 1, 8))
                If nom = "BUILT-IN" Then
                    Dim nombreTabla As String
                    nombreTabla = Mid(descript, 9)

                    linea = LineInput(nf)
                    np = Descifra(linea, descif)
                    ' Maps the file's code to a class. codeAttCrisis2012 is then the number of
                    ' extra parameters that class takes from the line: 3 for AbrahamsonAndSilva97,
                    ' 1 for SEA99, 0 for DGarcia05 and 2 for Youngs97.
                    Dim codeAttCrisis2007 As Integer = descif(1)
                    Dim strClase As String
                    Dim codeAttCrisis2012 As Integer
                    Select Case codeAttCrisis2007
                        Case 1
                            strClase = "Crisis2008.NewAttenuation.AttenuationClasses.AbrahamsonAndSilva97"
                            codeAttCrisis2012 = 3
                        Case 2
                            strClase = "Crisis2008.NewAttenuation.AttenuationClasses.SEA99"
                            codeAttCrisis2012 = 1
                        Case 3
                            codeAttCrisis2012 = 0
                            strClase = "Crisis2008.NewAttenuation.AttenuationClasses.DGarcia05"
                        Case 4
                            strClase = "Crisis2008.NewAttenuation.AttenuationClasses.Youngs97"
                            codeAttCrisis2012 = 2
                        Case Else
                            AgregaError("A not supported built-in was found; it will be changed for García et al, 2005", mensajes)
                            ' An unknown code is reset to 3 so that the second Select below
                            ' configures the model as DGarcia05.
                            codeAttCrisis2007 = 3
                            strClase = "Crisis2008.NewAttenuation.AttenuationClasses.DGarcia05"
                            codeAttCrisis2012 = 0
                    End Select

                    ' The line holds the code in field 1 and n parameters in fields 2 to n+1. It
                    ' may then carry a sigma truncation (field n+2, default 0) and a units
                    ' coefficient (field n+3, default 1.0). Example for Youngs97 (n=2): "4,s,f,3"
                    ' gives np=4 > 3, so truncSigma=3, and np is not > 4, so eqUnits=1.0.
                    Dim PAR(codeAttCrisis2012) As Double, truncSigma As Double
                    For i2 = 1 To codeAttCrisis2012
                        PAR(i2) = descif(i2 + 1)

                    Next
                    If np > codeAttCrisis2012 + 1 Then
                        truncSigma = descif(codeAttCrisis2012 + 2)
                    Else
                        truncSigma = 0
                    End If
                    Dim eqUnits As Double
                    If np > codeAttCrisis2012 + 2 Then
                        eqUnits = descif(codeAttCrisis2012 + 3)
                    Else
                        eqUnits = 1.0
                    End If

                    attModel = AttenuationModelFactory.getAttenuationModel(strClase)
                    DirectCast(attModel, IOuterAttenuationModel).UserName = nombreTabla

                    ' Each branch sets exactly the PAR entries its class was given above, plus the
                    ' truncation and units coefficient.
                    Select Case codeAttCrisis2007
                        Case 1 'Abrahamson
                            Dim att97 As AttenuationClasses.AbrahamsonAndSilva97 = DirectCast(attModel, AttenuationClasses.AbrahamsonAndSilva97)
                            att97.Parameter("Style of fault").Value = PAR(1)
                            att97.Parameter("Site is in the hanging wall").Value = PAR(2)
                            att97.Parameter("Soil Type").Value = PAR(3)
                            att97.Parameter("Sigma truncation").Value = truncSigma
                            att97.Parameter("Units coefficient").Value = eqUnits
                        Case 2 'S.E.A.
                            Dim atte79 As AttenuationClasses.SEA99 = DirectCast(attModel, AttenuationClasses.SEA99)
                            atte79.Parameter("Soil type").Value = PAR(1)
                            atte79.Parameter("Sigma truncation").Value = truncSigma
                            atte79.Parameter("Units coefficient").Value = eqUnits
                        Case 3 'García
                            Dim attt_García As AttenuationClasses.DGarcia05 = DirectCast(attModel, AttenuationClasses.DGarcia05)
                            attt_García.Parameter("Sigma truncation").Value = truncSigma
                            attt_García.Parameter("Units coefficient").Value = eqUnits
                        Case 4 'Youngs
                            Dim attt_young97 As AttenuationClasses.Youngs97 = DirectCast(attModel, AttenuationClasses.Youngs97)
                            attt_young97.Parameter("Soil type").Value = PAR(1)
                            attt_young97.Parameter("Fault location").Value = PAR(2) 'Inter/Intra Slab
                            attt_young97.Parameter("Sigma truncation").Value = truncSigma
                            attt_young97.Parameter("Units coefficient").Value = eqUnits
                    End Select
                Else
                    ' For a table, the user name is the file name without its extension. A
                    ' relative path is joined with a backslash to the directory of the data file.
                    attModel = AttenuationModelFactory.getAttenuationModel("Crisis2008.NewAttenuation.AttenuationClasses.AttenuationTable")
                    DirectCast(attModel, IOuterAttenuationModel).UserName = IO.Path.GetFileNameWithoutExtension(descript)
                    Dim FileExt As New ArrayList
                    FileExt.Add("*.atn")
                    FileExt.Add("*.asc")
                    If IO.Path.IsPathRooted(descript) = False Then
                        Dim path0 As String = IO.Path.GetDirectoryName(DataFile)
                        descript = path0 & "\" & descript
                    End If

                    ' ParFile wraps the path; only its Name and Value go into the Hashtable handed
                    ' to SetParameters.
                    Dim PF As New Parameters.ParFile("Attenuation Table", descript, "Attenuation Table", FileExt, False)
                    Dim Params As New Hashtable()
                    Params.Add(PF.Name, PF.Value)
                    DirectCast(attModel, IOuterAttenuationModel).SetParameters(Params)

                End If
                ' A model with any validation message is reported and not added, so fewer than
                ' NumVibModel models may load.
                mensaje = DirectCast(attModel, IOuterAttenuationModel).Validate()
                If mensaje.Count > 0 Then
                    For mes = 0 To mensaje.Count - 1
                        AgregaError(mensaje(mes).ToString, mensajes)
                    Next
                Else
                    Me.AddAttMod(attModel)
                End If

            Next

            'model seismicities
            For i0 = 1 To NumTrt
                ' Each source: its name, then a line with the seismicity type, geometry type and
                ' model index (stored with SetImo(0, ...)). Optional fields follow: the active
                ' flag (default True), then K1 and K2.
                Rs = New RegionSismo
                Input(nf, Rs.NombreReg)
                'Polígono de definición del modelo de atenuación
                linea = LineInput(nf)
                np = Descifra(linea, descif)


                '--------------------------------------------------------------------------------
                'NUEVO. ACTIVACIÓN DE REGIONES SISMOGENÉTICAS. 25/04/2008
                Dim SeisFunctionType As Integer = descif(1)
                Dim GeomFunctionType As Integer = descif(2)
                Rs.SetImo(0, descif(3))

                If np >= 4 Then
                    Rs.Activa = descif(4)
                Else
                    Rs.Activa = True
                End If
                '--------------------------------------------------------------------------------


                'Tratamiento de la geometría
                Dim po1 As Poligono
                Dim nliee As Integer
                ' The geometry comes as a vertex count followed by x,y,z triples, all read before
                ' the geometry type is examined. An error in the geometry block therefore consumes
                ' no further input.
                Input(nf, nliee)
                Dim xv, yv, zv As Double
                po1 = New Poligono(0)
                For i1 = 1 To nliee
                    Input(nf, xv)
                    Input(nf, yv)
                    Input(nf, zv) 'actually it should be 0
                    po1.AddVertex(New Crisis.Geometry.PointType(xv, yv, zv))
                Next

                'Entradas nuevas desde el 24 de Junio dependiendo del tipo de fuente
                Try
                    ' Type 0 builds an Area geometry and type 1 a Line geometry. Each uses file
                    ' fields 5 and 6 for K1 and K2 when present, otherwise the fixed defaults.
                    ' Only the area sets Behavior 0.
                    Select Case GeomFunctionType
                        Case 0 'Crisis2007, area sources
                            Dim K10 As Double
                            Dim K20 As Double
                            If np >= 5 Then
                                K10 = Val(descif(5))
                            Else
                                K10 = 0.003809253798
                            End If
                            If np >= 6 Then
                                K20 = Val(descif(6))
                            Else
                                K20 = 1.151292547
                            End If

                            Dim geometriaArea_A As NewSourceGeometry.IGeometry
                            geometriaArea_A = GeometryFactory.getGeometry("Area")
                            Dim Parameters As New Hashtable
                            Parameters.Add("Vertex", po1) 'Lista de vértices 
                            Parameters.Add("K1", K10)
                            Parameters.Add("K2", K20)
                            Parameters.Add("Behavior", 0) 'default value for Modified Gutenberg&Richter
                            DirectCast(geometriaArea_A, NewSourceGeometry.IOutterGeometry).LoadData(Parameters, DataFilePath) ' El fichero DataFile es necesario para los False Sources
                            Rs.SetGeometry(geometriaArea_A)

                        Case 1 'Crisis2007, Fault sources
                            Dim K1Geom As Double
                            Dim K2Geom As Double
                            If np >= 5 Then
                                K1Geom = Val(descif(5))
                            Else
                                K1Geom = 0.0002818
                            End If
                            If np >= 6 Then
                                K2Geom = Val(descif(6))
                            Else
                                K2Geom = 1.7039
                            End If

                            Dim geometriaPThomson97 As NewSourceGeometry.IGeometry
                            geometriaPThomson97 = GeometryFactory.getGeometry("Line")
                            Dim parametros As New Hashtable
                            parametros.Add("Vertex", po1)
                            parametros.Add("BreaksAlways", False)
                            parametros.Add("K1", K1Geom)
                            parametros.Add("K2", K2Geom)
                            DirectCast(geometriaPThomson97, NewSourceGeometry.IOutterGeometry).LoadData(parametros, DataFilePath)
                            Rs.SetGeometry(geometriaPThomson97)

                        Case Else

                            AgregaError("Unrecognized CRISIS2007 source type code: " & GeomFunctionType.ToString, mensajes)

                    End Select
                Catch ex As Exception
                    AgregaError(ex.Message, mensajes)
                End Try

                'Tratamiento de la sismicidad
                Try
                    Select Case SeisFunctionType
                        ' Type 1 reads one line: lambda, eb, cb, EMU, m0, smu, threshold
                        ' magnitude, and an optional mu. Without mu, mu = EMU + 3.5*m0, so DMU =
                        ' 3.5*m0; for example, EMU=7.0 and m0=0.2 give mu=7.7 and DMU=0.7. The M0
                        ' parameter receives the threshold (field 7), while m0 (field 5) serves
                        ' only for the default mu.
                        Case 1

                            linea = LineInput(nf)
                            np = Descifra(linea, descif)
                            Dim l0 As Double = Val(descif(1)) 'lambda
                            Dim eb As Double = Val(descif(2))
                            Dim cb As Double = Val(descif(3))
                            Dim EMU As Double = Val(descif(4))
                            Dim DMU As Double
                            Dim m0 As Double = Val(descif(5))

                            Dim smu As Double = Val(descif(6))
                            Dim mThreshold As Double = Val(descif(7))
                            Dim mu As Double
                            If np >= 8 Then
                                mu = Val(descif(8))
                            Else
                                mu = EMU + 3.5 * m0
                            End If
                            DMU = mu - EMU
                            Dim sism As Seismicity.ISeismicity
                            sism = SeismicityFactory.getSeismicityFromName("Crisis2008.Seismicity.ModifiedGR")
                            Dim Params As New Hashtable
                            Params.Add("M0", mThreshold)
                            Params.Add("L0", l0)
                            Params.Add("EB", eb)
                            Params.Add("CB", cb)
                            Params.Add("EMU", EMU)
                            Params.Add("DMU", DMU)
                            DirectCast(sism, Seismicity.IOutterSeismicity).SetParameters(DataFilePath, Params)
                            Rs.SetSeismicity(sism)

                        ' Type 2 reads seven values in the order emt, t0, delta, fi, smt, m0, mu,
                        ' and passes them under the keys EMT, T0, D, F, SMT, M0 and MU.
                        Case 2
                            Dim emt As Double
                            Dim t0 As Double
                            Dim smt As Double
                            Dim m0 As Double
                            Dim mu As Double
                            Dim delta As Double
                            Dim fi As Double

                            Input(nf, emt)
                            Input(nf, t0)
                            Input(nf, delta)
                            Input(nf, fi)
                            Input(nf, smt)
                            Input(nf, m0)
                            Input(nf, mu)

                            Dim sism As Seismicity.ISeismicity
                            sism = SeismicityFactory.getSeismicityFromName("Crisis2008.Seismicity.CharacteristicEarthquake")
                            Dim Params As New Hashtable
                            Params.Add("EMT", emt)
                            Params.Add("SMT", smt)
                            Params.Add("M0", m0)
                            Params.Add("MU", mu)
                            Params.Add("T0", t0)
                            Params.Add("D", delta)
                            Params.Add("F", fi)
                            DirectCast(sism, Seismicity.IOutterSeismicity).SetParameters(DataFilePath, Params)
                            Rs.SetSeismicity(sism)

                        Case Else

                            AgregaError("Unrecognized CRISIS2007 seismicity code: " & SeisFunctionType.ToString, mensajes)

                    End Select

                Catch ex As Exception
                    AgregaError(ex.Message, mensajes)
                End Try

                Dim desc As String = ""

                Dim NumPoli As Integer
                ' Attenuation polygons: a count, then for each a name, a vertex count, x,y pairs
                ' with z=0, and a Short value. That value is stored with the polygon at its
                ' 1-based position.
                Input(nf, NumPoli)
                For i2 = 1 To NumPoli
                    Dim poli4 As New Poligono(0)
                    Input(nf, desc)
                    poli4.NombrePol = desc

                    Dim VerAtePoli, i3 As Integer
                    Input(nf, VerAtePoli)
                    For i3 = 1 To VerAtePoli
                        Input(nf, puntoActual.x)
                        Input(nf, puntoActual.y)
                        puntoActual.z = 0
                        poli4.SetVertex(i3, puntoActual)
                    Next
                    Dim vs As Short
                    Input(nf, vs)
                    Rs.SetAttenuationPolygon(i2, poli4, vs)
                Next

                Me.AddRegion(Rs)
            Next

            fileSismic = ""
            fileSources = ""

            ' After the sources come the map file and the city file names; a name of "Empty" means
            ' none.
            Input(nf, fileSismic)
            Input(nf, fileSources)
            FileClose(nf)



            'Lectura de ficheros de mapa (.MAP) y ciudades (.CIU)
            If fileSismic <> "Empty" Then Me.Mapa.ReadMapFile(fileSismic)
            If fileSources <> "Empty" Then Me.CityList.ReadListFile(fileSources)
            ' SetDataFile and SetNotSave run only when every section was read without an exception
            ' reaching the outer Catch.
            Me.SetDataFile(DataFile)
            Me.SetNotSave()
        Catch ex As Exception
            AgregaError(ex.Message, mensajes)
            ' The file is closed here as well, because the normal FileClose above is skipped on an
            ' exception.
            FileClose(nf)
            Return mensajes
        End Try
        Return mensajes
    End Function


#End Region

#Region "Lectura de ficheros Cr2008 y Cr2012"

    ''' <summary>
    ''' Reads a data file written by SaveDataFile, line by line in the order it writes them.
    ''' </summary>
    Private Function Read2012DataFile(ByVal DataFile As String) As String()
        ' Passing False makes LeeFicheroDat call each geometry's LoadFrom2012DatFile and read no
        ' extra fields from the source line.
        Return LeeFicheroDat(DataFile, False)
    End Function

    ''' <summary>
    ''' The 2008 layout is known only through the geometries' LoadFrom2008DatFile: the geometry
    ''' block carries neither the fault flags nor K1 and K2, so the source line does, after the
    ''' active flag and in the order LoadFrom2008DatFile takes them. The rest is read as in 2012.
    ''' </summary>
    Private Function Read2008DataFile(ByVal DataFile As String) As String()
        ' Passing True makes LeeFicheroDat take fields 4 to 7 of each source line and hand them to
        ' LoadFrom2008DatFile.
        Return LeeFicheroDat(DataFile, True)
    End Function

    ''' <summary>
    ''' Reads through a StreamReader, and the geometry and seismicity classes read their own blocks
    ''' from the same reader, so each must stop exactly at the end of its block. seccion is updated
    ''' before each part, so one catch can say where reading failed. For example, a file ending
    ''' inside the grid gives "Error reading the grid of sites of model.dat: the file ends before
    ''' it".
    ''' </summary>
    Private Function LeeFicheroDat(ByVal DataFile As String, ByVal formato2008 As Boolean) As String()
        Dim mensajes(0) As String
        ' datPath goes to the geometry and seismicity loaders, which take their own file
        ' references relative to it.
        Dim datPath As String = IO.Path.GetDirectoryName(DataFile)
        Dim seccion As String = "the header"
        Dim c() As String
        Dim fileMapa As String = "", fileCiudades As String = ""
        ' Clear runs before the reader is opened, so an unreadable file leaves an empty model and
        ' a message naming the header.
        Me.Clear()
        Try
            ' SaveDataFile writes through FileOpen, in the system's ANSI code page.
            Using sr As New IO.StreamReader(DataFile, System.Text.Encoding.Default)
                ' The first line is skipped. The next holds 13 fields: result, graphics and
                ' source-result files, the site type as an integer, FILESMX, FILEMAP, the hazard
                ' measure, five map return periods and the disaggregation distance.
                LeeLinea(sr)
                c = LeeCampos(sr)
                mvarFILERES = c(0)
                mvarFILEGRA = c(1)
                mvarFILEFUE = c(2)
                Dim tipoMalla As TipoSitios = CInt(c(3))
                mvarFILESMX = c(4)
                mvarFILEMAP = c(5)
                HazardMeasure = c(6)
                ' Slot 0 holds 0, so the five return periods sit at indexes 1 to 5.
                mvarMapReturnPeriods = New Double() {0, Val(c(7)), Val(c(8)), Val(c(9)), Val(c(10)), Val(c(11))}
                DisaggregationDistance = CInt(c(12))
                TitGen = LeeLinea(sr)
                c = LeeCampos(sr)
                ' Counts line: sources, models, ordinates, intensity levels and time frames. A
                ' non-numeric field throws on conversion and is reported against the header.
                Dim numRegiones As Integer = c(0), numModelos As Integer = c(1), numPeriodos As Integer = c(2)
                NumIntensityPoints = c(3)
                Dim numTF As Integer = c(4)

                seccion = "the spectral ordinates"
                For k As Integer = 1 To numPeriodos
                    c = LeeCampos(sr)
                    Dim ordenada As New Ordenadas
                    ' The fields are multiplier, then the two values Fill takes first, then units;
                    ' the argument order is the same as in the 2007 reader. Units are not compared
                    ' here, so Units keeps those of the last ordinate.
                    ordenada.Fill(Val(c(1)), Val(c(2)), Val(c(0)))
                    AddOspec(ordenada)
                    Units = c(3)
                Next
                seccion = "the global parameters"
                c = LeeCampos(sr)
                mvarRMAX = Val(c(0))
                mvarFACT_MIN = Val(c(1))
                mvarDIST_MIN = Val(c(2))
                ' Without time frames the writer still ends the line with TF(0).
                c = LeeCampos(sr)
                ' Field i-1 goes to slot i, and slot 0 stays 0. For example, numTF=2 with the line
                ' "50,100" gives {0,50,100}; numTF=0 reads the line and leaves {0}.
                Dim tf(numTF) As Double
                For i As Integer = 1 To numTF
                    tf(i) = Val(c(i - 1))
                Next
                TimeFrames = tf

                seccion = "the grid of sites"
                If tipoMalla = TipoSitios.Malla Then
                    c = LeeCampos(sr)
                    ' Field order: minimum latitude and longitude, maximum latitude and longitude,
                    ' then the two counts in the order LlenaMalla takes them.
                    ComputationalGrid.LlenaMalla(tipoMalla, Val(c(0)), Val(c(1)), CShort(c(4)), CShort(c(5)), Val(c(2)), Val(c(3)), "")
                Else
                    ' A list of sites is one whole line passed as the last argument, with zero
                    ' bounds and one-by-one counts.
                    ComputationalGrid.LlenaMalla(tipoMalla, 0, 0, 1, 1, 0, 0, LeeLinea(sr))
                End If
                Dim numPol As Integer = LeeLinea(sr)
                For ip As Integer = 1 To numPol
                    ComputationalGrid.AddPolygon(LeePoligono(sr))
                Next

                For im As Integer = 1 To numModelos
                    seccion = "attenuation model " & im
                    Dim nombre As String = LeeLinea(sr)
                    ' Each model takes a name line, then a class-name line for the factory. The
                    ' number of "name,value" lines that follow comes from the class's
                    ' NumParameters, not from the file. A repeated parameter name makes
                    ' Hashtable.Add throw, which ends the whole read.
                    Dim attModel As IAttenuationModel = AttenuationModelFactory.getAttenuationModel(LeeLinea(sr).Trim)
                    attModel.UserName = nombre
                    Dim params As New Hashtable
                    For ip As Integer = 1 To attModel.NumParameters
                        c = LeeCampos(sr)
                        params.Add(c(0), c(1))
                    Next
                    ' As in the 2007 reader, a model that is not valid is reported and left out.
                    Dim errores As ArrayList = attModel.SetParameters(params)
                    ' Validate runs only when SetParameters reported nothing, and the model is
                    ' added only when both are empty. All messages are prefixed with the model's
                    ' name.
                    If errores.Count = 0 Then errores = attModel.Validate()
                    If errores.Count = 0 Then AddAttMod(attModel)
                    For Each mensaje As Object In errores
                        AgregaError(nombre & ": " & mensaje.ToString, mensajes)
                    Next
                Next

                For k As Integer = 1 To numRegiones
                    seccion = "source " & k
                    Dim Rs As New RegionSismo
                    Rs.NombreReg = LeeLinea(sr)
                    ' Seismicity class, geometry class, model index, active (2008: then the
                    ' fault flags, K1 and K2).
                    c = LeeCampos(sr)
                    ' The line gives the seismicity class in field 0, the geometry class in field
                    ' 1, the model index in field 2 and the active flag in field 3.
                    Rs.SetImo(0, CShort(c(2)))
                    Rs.Activa = CBool(c(3))
                    ' Values the classes refuse are reported, and the source is added anyway.
                    Try
                        Dim geometria As NewSourceGeometry.IGeometry = GeometryFactory.getGeometryFromName(c(1))
                        If formato2008 Then
                            geometria.LoadFrom2008DatFile(sr, datPath, CBool(c(4)), CBool(c(5)), Val(c(6)), Val(c(7)))
                        Else
                            geometria.LoadFrom2012DatFile(sr, datPath)
                        End If
                        Rs.SetGeometry(geometria)
                    Catch ex As Exception
                        AgregaError(Rs.NombreReg & ": " & ex.Message, mensajes)
                    End Try
                    Try
                        ' The seismicity block follows the geometry block, so it is read only
                        ' after the geometry has consumed its lines.
                        Dim sism As Seismicity.ISeismicity = SeismicityFactory.getSeismicityFromName(c(0))
                        sism.LoadFromDatFile(sr, datPath)
                        Rs.SetSeismicity(sism)
                    Catch ex As Exception
                        AgregaError(Rs.NombreReg & ": " & ex.Message, mensajes)
                    End Try
                    ' Attenuation polygons: a count, then for each a line whose first field is the
                    ' name, a polygon as LeePoligono reads it, and a line with a Short value.
                    Dim numPolAte As Integer = LeeLinea(sr)
                    For k1 As Integer = 1 To numPolAte
                        Dim nombrePol As String = LeeCampos(sr)(0)
                        Dim poli As Poligono = LeePoligono(sr)
                        poli.NombrePol = nombrePol
                        Rs.SetAttenuationPolygon(k1, poli, CShort(LeeLinea(sr)))
                    Next
                    Me.AddRegion(Rs)
                Next

                seccion = "the map, city and site-effects files"
                ' After the sources come the map file, the city file, a count of site-effects grid
                ' files and one file name per line.
                fileMapa = LeeLinea(sr).Trim
                fileCiudades = LeeLinea(sr).Trim
                Dim numMallas As Integer = LeeLinea(sr)
                For i As Integer = 1 To numMallas
                    AddSiteEffectsGrid(LeeLinea(sr).Trim)
                Next
            End Using
            ' The map and city files are read after the Using block has closed the data file;
            ' "Empty" means none.
            If fileMapa <> "Empty" Then Me.Mapa.ReadMapFile(fileMapa)
            If fileCiudades <> "Empty" Then Me.CityList.ReadListFile(fileCiudades)
            Me.SetDataFile(DataFile)
            Me.SetNotSave()
        Catch ex As Exception
            AgregaError("Error reading " & seccion & " of " & IO.Path.GetFileName(DataFile) & ": " & ex.Message, mensajes)
        End Try
        Return mensajes
    End Function

    ''' <summary>
    ''' ReadLine gives Nothing at the end of the stream. Turning that into an exception stops every
    ''' caller, and its message finishes the sentence built in LeeFicheroDat's catch.
    ''' </summary>
    Private Shared Function LeeLinea(ByVal sr As IO.StreamReader) As String
        Dim linea As String = sr.ReadLine
        If linea Is Nothing Then Throw New IO.EndOfStreamException("the file ends before it")
        Return linea
    End Function

    ''' <summary>
    ''' The fields of a line written with Write/WriteLine: comma-separated, strings in quotes.
    ''' </summary>
    Private Shared Function LeeCampos(ByVal sr As IO.StreamReader) As String()
        ' TextFieldParser keeps a quoted string that contains commas as one field. Taking the line
        ' through LeeLinea makes an early end of file raise the same exception.
        Using parser As New FileIO.TextFieldParser(New IO.StringReader(LeeLinea(sr)))
            parser.SetDelimiters(",")
            Return parser.ReadFields
        End Using
    End Function

    ''' <summary>
    ''' A vertex count, then one "x,y" line per vertex (z = 0).
    ''' </summary>
    Private Shared Function LeePoligono(ByVal sr As IO.StreamReader) As Poligono
        ' The count line is converted implicitly, so a non-numeric count throws.
        Dim nver As Integer = LeeLinea(sr)
        Dim poli As New Poligono(nver)
        For i As Integer = 1 To nver
            Dim c() As String = LeeCampos(sr)
            poli.SetVertex(i, New PointType(Val(c(0)), Val(c(1)), 0))
        Next
        Return poli
    End Function

#End Region

#Region "Public members"

    ''' <summary>
    ''' Adds a source for each record of a shapefile that has the fields of CrisisShape. A source
    ''' joins the model only when its geometry and its seismicity are valid; the messages of the
    ''' others are returned.
    ''' </summary>
    Public Function AddSourcesFromShape(ByVal shapeFile As String) As ArrayList
        ' A file that cannot be opened, or that lacks the expected fields, returns its messages
        ' before any record is read. After that, each record is handled on its own, and an
        ' exception in one is reported and the loop moves on.
        Dim mensajes As New ArrayList
        Dim sh As WELTEZO.FileTypes.Shape = WELTEZO.FileTypes.Shape.getShapeOpenedToRead(shapeFile, mensajes)
        If mensajes.Count > 0 Then Return mensajes
        mensajes.AddRange(CrisisShape.ShapeIsValid(sh))
        If mensajes.Count > 0 Then
            sh.Close()
            Return mensajes
        End If
        Dim shapePath As String = IO.Path.GetDirectoryName(shapeFile)
        For i As Integer = 1 To sh.NumRecords
            sh.LeeRecord(i, Nothing)
            Dim db As WELTEZO.FileTypes.DBFRecord = sh.RecordDBF
            Dim Rs As New RegionSismo
            ' The name is read before the Try so that every message from this record can carry it.
            Rs.NombreReg = db.Valor(sh.GetFieldIndex("REGNAME")).ToString.Trim
            Try
                Rs.SetImo(0, CShort(db.Valor(sh.GetFieldIndex("IMO"))))
                Rs.Activa = CBool(db.Valor(sh.GetFieldIndex("ACTIVE")))
                Dim geometria As NewSourceGeometry.IGeometry = GeometryFactory.getGeometryFromName(db.Valor(sh.GetFieldIndex("GEOMCLASS")).ToString.Trim)
                geometria.LoadDataFromShape(CrisisShape.InitialGeometryField, sh.RecordSHP, db, shapePath)
                Dim sism As Seismicity.ISeismicity = SeismicityFactory.getSeismicityFromName(db.Valor(sh.GetFieldIndex("SEISCLASS")).ToString.Trim)
                sism.LoadParametersFromShape(CrisisShape.InitialSeismicityField, db, shapePath)
                ' Geometry and seismicity are validated together, the seismicity against the
                ' model's TimeFrames. Any message keeps the whole source out of the model.
                Dim errores As ArrayList = geometria.Validate()
                errores.AddRange(sism.Validate(TimeFrames))
                If errores.Count = 0 Then
                    Rs.SetGeometry(geometria)
                    Rs.SetSeismicity(sism)
                    Me.AddRegion(Rs)
                End If
                For Each mensaje As Object In errores
                    mensajes.Add(Rs.NombreReg & ": " & mensaje.ToString)
                Next
            Catch ex As Exception
                mensajes.Add(Rs.NombreReg & ": " & ex.Message)
            End Try
        Next
        ' The shape is closed on both the early-return path above and here.
        sh.Close()
        Return mensajes
    End Function

    ''' <summary>
    ''' Writes the sources beside the data file with the fields of CrisisShape. A shapefile holds
    ''' one shape type, so there is one per geometry class: [data file]_[ShortName].shp.
    ''' </summary>
    Public Sub ExportModelToShape()
        ' Maps a geometry short name to its open Shape. The first source of each class creates the
        ' file, and the Finally closes every file even when an exception escapes, which still
        ' reaches the caller.
        Dim shapes As New Hashtable
        Try
            For k As Integer = 1 To NumRegions()
                Dim clase As String = Reg(k).GeometryShortName
                If Not shapes.ContainsKey(clase) Then
                    Dim nuevo As New WELTEZO.FileTypes.Shape
                    ' For a data file named model and a class Area, the file is model_Area.shp,
                    ' with the shape type of a fresh geometry of that class.
                    nuevo.OpenCreate(DataFileWithoutExtension & "_" & clase & ".shp", GeometryFactory.getGeometry(clase).ShapeType, CrisisShape.CrisisFields)
                    shapes.Add(clase, nuevo)
                End If
                ' DBF fields 1 to 5 hold name, seismicity class, full geometry class, model index
                ' and active flag. WriteToShape fills the geometry and seismicity fields and
                ' shRec.
                Dim db As New WELTEZO.FileTypes.DBFRecord(True, CrisisShape.NumberOfFields)
                Dim shRec As WELTEZO.FileTypes.ShapeRecord = Nothing
                db.Valor(1) = Reg(k).NombreReg
                db.Valor(2) = Reg(k).SeismicityClass
                db.Valor(3) = Reg(k).GeometryFullClassName
                db.Valor(4) = Reg(k).Imo(0).ToString
                db.Valor(5) = Reg(k).Activa.ToString
                Reg(k).WriteToShape(CrisisShape.InitialGeometryField, CrisisShape.InitialSeismicityField, shRec, db)
                ' Slip rate (mm/yr) of the first time frame, as the .res file gives it.
                Dim tamaño As Double = Reg(k).SourceSizeForMomentRate
                ' Uses element 1 of getMomentRate, the first time frame, and overall divides it by
                ' size times 10^20. For example, a moment rate of 6e20 with size 2 gives
                ' 6e20/2e10/1e11*10 = 3. A size of zero or less leaves the field unset.
                If tamaño > 0 Then db.Valor(CrisisShape.InitialMomRateField) = Reg(k).getMomentRate(TimeFrames)(1) / (tamaño * 10 ^ 10) / 10 ^ 11 * 10
                shapes(clase).AddRecord(db, shRec)
            Next
        Finally
            For Each s As WELTEZO.FileTypes.Shape In shapes.Values
                s.Close()
            Next
        End Try
    End Sub

#End Region

End Class
