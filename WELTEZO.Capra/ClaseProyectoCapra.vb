' Holds a loss-analysis project: hazard files with one vulnerability set each, exposure
' shapefiles, base maps, seismic site-effect grids, an optional reducer polygon and, per hazard,
' flags saying which time groups (temporalidades) it belongs to. Lee, SaveData and SaveAgro move
' the project to and from a plain text file made of counted sections. ComputeRisk loads each
' active exposure file into compact in-memory records and weighted point sets. It then evaluates
' every time group scenario by scenario and writes one risk shapefile per exposure file. At the
' end it folds all groups into loss-rate curves and worst-scenario lists in Resultados. Most
' arrays are 1-based with slot 0 unused, and their counts are read from UBound.
Imports WELTEZO.LossFunctions
Imports WELTEZO.HazardGrid
Imports Crisis.Geometry
Imports WELTEZO.FileTypes
Imports System.Windows.Forms


Public Class ClaseProyectoCapra
    ''' <summary>
    ''' Hazards, 1-based; slot 0 is kept empty so that the count equals UBound. Vulnerabilidad and
    ''' mvarTemporalidades run parallel to it, so the same index names one hazard in all three.
    ''' </summary>
    Public Peligro() As IAME
    Public Vulnerabilidad() As VulnerabilidadCapra
    ''' <summary>
    ''' Seismic site-effect grids, 1-based; GetSeismicAmplification searches them in index order, so
    ''' the first grid containing a site decides its factor.
    ''' </summary>
    Public MicroZona() As WELTEZO.SiteEffects.MallaEfectosSitioSismo
    ''' <summary>
    ''' Exposure file paths, 1-based, stored without the .shp/.dbf extension when loaded through
    ''' Lee; ExpoActiva holds one flag per entry at the same index, and ComputeRisk skips files
    ''' whose flag is False.
    ''' </summary>
    Public Exposicion() As String
    Public ExpoActiva() As Boolean
    Public MapasBaseVect() As String
    Public MapasBaseRast() As String
    ''' <summary>
    ''' Risk shapefiles produced by the last ComputeRisk, which empties this list before it starts.
    ''' </summary>
    Public MapasRiesgo() As String
    ''' <summary>
    ''' Free-text description, read from and written to the DESCRIPCIÓN section of the project file.
    ''' </summary>
    Public mvarProposito As String = ""
    ''' <summary>
    ''' Set by ComputeRisk to Probabilista for all scenarios or to Escenario N for a single one,
    ''' before the risk metadata is built from this project.
    ''' </summary>
    Public mvarTipoAnalisis As String = "Probabilista"
    ''' <summary>
    ''' Exposure shapefile currently being processed; CargaUnArchivoExpo, GeneraTablaDBFORiginal and
    ''' EvaluaRiesgoTemporalidad all read it, so it must be open while those run.
    ''' </summary>
    Private mvarExpo As Shape
    ''' <summary>
    ''' Risk shapefile being created for the current exposure file; EvaluaUnaTemporalidad looks up
    ''' its PF_T and PH_T field positions by name.
    ''' </summary>
    Private mvarRiesgo As Shape
    ''' <summary>
    ''' Compact copy of each exposure record, indexed like the features. Valor(0) is 1 when the
    ''' record takes part in the calculation and 0 when it lies outside the reducer polygon.
    ''' Valor(1) and Valor(2) hold VALFIS and VALHUM, and the SE_ fields follow in the order given
    ''' by GeneraTablaDBFCompacto.
    ''' </summary>
    Private mvarExpoRAM() As DBFRecord
    ''' <summary>
    ''' One risk record per exposure feature: field 1 is the feature number and the rest are the
    ''' PF/PRF/PH/PRU fields of each time group, accumulated across scenarios by
    ''' EvaluaRiesgoTemporalidad.
    ''' </summary>
    Private mvarRiesgoRAM() As DBFRecord
    ''' <summary>
    ''' Points into which each exposure feature is subdivided; the Z coordinate of each point
    ''' carries its weight, which later scales the feature's exposed values.
    ''' </summary>
    Private mvarMultiPunto() As ShapeRecord
    ''' <summary>
    ''' File number of the log opened by ComputeRisk; it is also passed to the shape subdivision
    ''' while exposure is loaded.
    ''' </summary>
    Private IFileLog As Integer
    Private Resultados As ResultadosCapra
    ''' <summary>
    ''' Path of the optional reducer polygon; when it is non-empty, only exposure features with at
    ''' least one subdivision point inside the polygon are evaluated.
    ''' </summary>
    Private mvarNombrePolReductor As String
    Private mvarPolReductor As New Shape
    Private mvarFileName As String
    ''' <summary>
    ''' One set of time-group flags per hazard, 1-based like Peligro; the lists may differ in
    ''' length, and NumTemporalidades takes the longest.
    ''' </summary>
    Private mvarTemporalidades() As Temporalidad
    ''' <summary>
    ''' 0 means every time group is evaluated; a positive value restricts ComputeRisk to that group.
    ''' </summary>
    Private mvarActiveTempo As Integer = 0

    ''' <summary>
    ''' The progress events are Shared, so handlers receive them from every instance of the class;
    ''' the arguments are percentages of the current stage.
    ''' </summary>
    Public Shared Event TerminoAmenaza(ByVal AvanceEnPorcentaje As Double)
    Public Shared Event TerminoEscenario(ByVal AvanceEnPorcentaje As Double)
    Public Shared Event TerminoEscribirRegistroRiesgo(ByVal AvanceEnPorcentaje As Double)
    Public Shared Event TerminoLeerRegistro(ByVal AvanceEnPorcentaje As Double)
    Public Shared Event TerminoProcesarExposicion(ByVal AvanceEnPorcentaje As Double)
    ''' <summary>
    ''' Carries status text, such as the scenario being evaluated or the file being written.
    ''' </summary>
    Public Shared Event Mensaje(ByVal Texto As String)

    ''' <summary>
    ''' Sizes each list to hold the given count in slots 1..n. The slots start empty, yet the Num*
    ''' properties already report n because they read UBound. ExpoActiva and the time-group flags
    ''' are not sized here.
    ''' </summary>
    Public Sub New(ByVal numAmenazas As Integer,
                   ByVal numArchExp As Integer,
                   ByVal numMapaBaseVectorial As Integer,
                   ByVal numMapasBaseRaster As Integer,
                   ByVal numMapasRiesgo As Integer,
                   ByVal numMicrozonas As Integer)
        ReDim Peligro(numAmenazas)
        ReDim Vulnerabilidad(numAmenazas)
        ReDim Exposicion(numArchExp)
        ReDim MapasBaseVect(numMapaBaseVectorial)
        ReDim MapasBaseRast(numMapasBaseRaster)
        ReDim MapasRiesgo(numMapasRiesgo)
        ReDim MicroZona(numMicrozonas)
    End Sub

    ''' <summary>
    ''' Empty project: every list has only the unused slot 0, so all counts read 0.
    ''' </summary>
    Public Sub New()
        ReDim Peligro(0)
        ReDim Vulnerabilidad(0)
        ReDim Exposicion(0)
        ReDim MapasBaseVect(0)
        ReDim MapasBaseRast(0)
        ReDim MapasRiesgo(0)
        ReDim MicroZona(0)
    End Sub

    ''' <summary>
    ''' Returns the project to empty. It releases open files through Close, closes each hazard and
    ''' clears each vulnerability before dropping them, then resets the file lists, results, reducer
    ''' polygon and time groups. Hazards are closed through the IAMEParticular interface, so each
    ''' stored hazard must implement it.
    ''' </summary>
    Public Sub Clear()
        Close()

        For i As Integer = 1 To NumAmenazas
            CType(Peligro(i), IAMEParticular).Close()
        Next
        ReDim Peligro(0)

        For i As Integer = 1 To NumVulnera
            Vulnerabilidad(i).Clear()
        Next
        ReDim Vulnerabilidad(0)

        ReDim Exposicion(0)
        ReDim ExpoActiva(0)
        ReDim MapasBaseVect(0)
        ReDim MapasBaseRast(0)
        ReDim MapasRiesgo(0)
        Resultados = New ResultadosCapra(0, 0)
        mvarNombrePolReductor = ""
        ' An array with upper bound -1 makes NumTemporalidades return 0, since the hazard count is
        ' already 0 by then.
        ReDim mvarTemporalidades(-1)
    End Sub

    ''' <summary>
    ''' Releases what a calculation holds: the open exposure and risk shapefiles, the in-memory
    ''' records, the site-effect grids and the log file. The site-effect list is emptied here, so a
    ''' project must add its microzones again after Close.
    ''' </summary>
    Public Sub Close()
        '------------------------------------------
        If Not mvarExpo Is Nothing Then
            mvarExpo.Close()
        End If
        If Not mvarRiesgo Is Nothing Then
            mvarRiesgo.Close()
        End If

        '------------------------------------------ 
        If Not mvarExpoRAM Is Nothing Then
            ReDim mvarExpoRAM(-1)
        End If
        If Not mvarRiesgoRAM Is Nothing Then
            ReDim mvarRiesgoRAM(-1)
        End If
        If Not mvarMultiPunto Is Nothing Then
            ReDim mvarMultiPunto(-1)
        End If

        '-------------------------------------------- 
        If Not MicroZona Is Nothing Then
            For i As Integer = 1 To NumMicroZonasSismicas
                MicroZona(i).Close()
            Next
        End If

        ReDim MicroZona(0)

        FileClose(IFileLog)

        '---------------------------------------------

        If mvarNombrePolReductor <> "" And mvarPolReductor.NumRecords > 0 Then
            ' The reducer polygon is closed only when a name is set and it holds records.
            mvarPolReductor.Close()
        End If
    End Sub

    ''' <summary>
    ''' Drops time groups that no hazard uses and renumbers the rest. The flags are first copied
    ''' into a full hazards-by-groups matrix, where a group beyond a hazard's own list reads False.
    ''' Every hazard's list is then rebuilt from only the columns in which at least one hazard is
    ''' True. Example: hazard 1 = [True, False, False] and hazard 2 = [False, False, True] become
    ''' [True, False] and [False, True]. If no column survives, every hazard gets a single True
    ''' group.
    ''' </summary>
    Public Sub CompactaTemporalidad()
        ' With no hazards there is nothing to compact, and a single group is kept as it is.
        If NumAmenazas <= 0 Or NumTemporalidades <= 1 Then Exit Sub

        Dim TempoTemp(NumAmenazas, NumTemporalidades) As Boolean
        For Indexa As Integer = 1 To NumAmenazas
            For Indext As Integer = 1 To NumTemporalidades
                TempoTemp(Indexa, Indext) = Temporalidad(Indexa, Indext)
            Next
        Next

        Dim TienenTemp() As Boolean = New Boolean(NumTemporalidades) {}
        For Indext As Integer = 1 To NumTemporalidades
            TienenTemp(Indext) = False
            For Indexa As Integer = 1 To NumAmenazas
                If TempoTemp(Indexa, Indext) Then
                    TienenTemp(Indext) = True
                    Exit For
                End If
            Next
        Next

        ' The count is taken before the lists are cleared, since NumTemporalidades is computed
        ' from their current lengths and would read 0 afterwards.
        Dim Cuenta As Integer = NumTemporalidades
        For Indexa As Integer = 1 To NumAmenazas
            mvarTemporalidades(Indexa).Clear()
        Next

        Dim Temp As Integer = 0
        For Indext As Integer = 1 To Cuenta
            If TienenTemp(Indext) Then
                Temp += 1
                For Indexa As Integer = 1 To NumAmenazas
                    mvarTemporalidades(Indexa).Add(TempoTemp(Indexa, Indext))
                Next
            End If
        Next

        If Temp = 0 Then
            For Indexa As Integer = 1 To NumAmenazas
                mvarTemporalidades(Indexa).Add(True)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Stores a copy of the given flags for one 1-based hazard, so later changes to the caller's
    ''' object do not reach the project. Throws for a hazard index outside 1..NumAmenazas.
    ''' </summary>
    Public Sub SetTemporalidad(ByVal numAmenaza As Integer,
                               ByVal tempo As Temporalidad)
        If numAmenaza <= 0 Or numAmenaza > NumAmenazas() Then
            Throw New System.IndexOutOfRangeException("Se ha tratado de recuperar la temporalidad asociada a una amenaza que no existe")
        End If

        mvarTemporalidades(numAmenaza) = New Temporalidad(tempo.Count)

        For i As Integer = 1 To tempo.Count
            mvarTemporalidades(numAmenaza).SetValue(i, tempo.Item(i))
        Next

    End Sub

    ''' <summary>
    ''' Appends a hazard with its vulnerability and time-group flags at the same new index in the
    ''' three parallel arrays. No check is made here that its scenarios match other hazards;
    ''' ValidarTemporalidad does that at calculation time.
    ''' </summary>
    Public Sub AddAmenaza(ByVal Ame As IAME, ByVal Vul As VulnerabilidadCapra, ByVal tempo As Temporalidad)
        Dim NI As Integer = NumAmenazas()

        ReDim Preserve Peligro(NI + 1)
        Peligro(NI + 1) = Ame

        ReDim Preserve Vulnerabilidad(NI + 1)
        Vulnerabilidad(NI + 1) = Vul

        ReDim Preserve mvarTemporalidades(NI + 1)
        mvarTemporalidades(NI + 1) = New Temporalidad
        mvarTemporalidades(NI + 1) = tempo

    End Sub

    ''' <summary>
    ''' Drops hazards, vulnerabilities and time-group flags without closing them; Clear is the
    ''' variant that closes each hazard first.
    ''' </summary>
    Public Sub RemoveAllHazards()
        ReDim Peligro(0)
        ReDim Vulnerabilidad(0)
        ReDim mvarTemporalidades(0)
    End Sub

    ''' <summary>
    ''' Appends an exposure path and marks it active; ExpoActiva grows together with Exposicion, so
    ''' both keep the same index.
    ''' </summary>
    Public Sub AddExpo(ByVal newExpoFile As String)
        Dim nextExpo As Integer = NumArchivosExpo()

        ReDim Preserve Exposicion(nextExpo + 1)
        ReDim Preserve ExpoActiva(nextExpo + 1)
        Exposicion(nextExpo + 1) = newExpoFile
        ExpoActiva(nextExpo + 1) = True

    End Sub

    Public Sub RemoveAllExpos()
        ReDim Exposicion(0)
        ReDim ExpoActiva(0)
    End Sub

    ''' <summary>
    ''' Appends a produced risk shapefile path; ComputeRisk calls it once per exposure file written.
    ''' </summary>
    Public Sub AddMapaRiesgo(ByVal newRiskMapFile As String)
        Dim NumMapa As Integer = NumArchivosRiesgo()

        ReDim Preserve MapasRiesgo(NumMapa + 1)
        MapasRiesgo(NumMapa + 1) = newRiskMapFile
    End Sub

    Public Sub AddMapaVectorial(ByVal newMapFile As String)
        Dim nextshape As Integer = NumMapasVectoriales()

        ReDim Preserve MapasBaseVect(nextshape + 1)
        MapasBaseVect(nextshape + 1) = newMapFile
    End Sub

    Public Sub RemoveAllMapasVectoriales()
        ReDim MapasBaseVect(0)
    End Sub

    Public Sub AddRaster(ByVal newRasterFile As String)
        Dim nextRaster As Integer = NumMapasRaster()

        ReDim Preserve MapasBaseRast(nextRaster + 1)
        MapasBaseRast(nextRaster + 1) = newRasterFile
    End Sub

    Public Sub RemoveAllMapasRaster()
        ReDim MapasBaseRast(0)
    End Sub

    ''' <summary>
    ''' Replaces the vulnerability of an existing 1-based hazard; throws for indices outside
    ''' 1..NumAmenazas.
    ''' </summary>
    Private Sub SetVulnerabilidad(ByVal NumAmenaza As Integer, ByVal Vul As VulnerabilidadCapra)
        If NumAmenaza <= 0 Or NumAmenaza > NumAmenazas() Then
            Throw New System.IndexOutOfRangeException("Se ha hecho referencia a una amenaza que no existe")
        End If

        Vulnerabilidad(NumAmenaza) = Vul
    End Sub

    ''' <summary>
    ''' Appends a seismic site-effect grid; its position sets its priority in
    ''' GetSeismicAmplification.
    ''' </summary>
    Public Sub AddMicroZonaSismo(ByVal newZona As WELTEZO.SiteEffects.MallaEfectosSitioSismo)
        Dim NI As Integer = NumMicroZonasSismicas()

        ReDim Preserve MicroZona(NI + 1)
        MicroZona(NI + 1) = newZona
    End Sub

    ''' <summary>
    ''' Closes each site-effect grid before dropping them all.
    ''' </summary>
    Public Sub RemoveAllMicrozones()
        For i As Integer = 1 To NumMicroZonasSismicas
            MicroZona(i).Close()
        Next

        ReDim MicroZona(0)
    End Sub

    ''' <summary>
    ''' Only stores the path; Lee checks that the file opens and holds polygons, but this setter
    ''' does not.
    ''' </summary>
    Public Sub SetNombrePoligonoReductor(ByVal fileName As String)
        mvarNombrePolReductor = fileName
    End Sub

    ''' <summary>
    ''' Default property: returns the base file of the 1-based site-effect grid, or an empty string
    ''' for any index outside 1..NumMicroZonasSismicas.
    ''' </summary>
    Default Public ReadOnly Property ArchivoEfectosDeSitio(ByVal index As Integer) As String
        Get
            If (index > 0) And (index <= NumMicroZonasSismicas) Then
                Return MicroZona(index).ArchivoBase
            Else
                Return ""
            End If
        End Get
    End Property


    ''' <summary>
    ''' Number of values in the TipoAmenaza enumeration, minus one.
    ''' </summary>
    Public Shared Function GetNumeroAmenazasEnCatalogo() As Integer
        Dim Tipos As System.Array

        Tipos = System.Enum.GetValues(GetType(WELTEZO.HazardGrid.TipoAmenaza))
        Return Tipos.Length - 1
    End Function

    ''' <summary>
    ''' Builds the risk metadata from this whole project. Any exception becomes a message in the
    ''' returned list instead of stopping the calculation.
    ''' </summary>
    Private Function WriteRiskMetadata() As ArrayList
        Dim errList As New ArrayList

        Try
            Dim MetadatosRiesgo As New MetadatosCPR(Me)
        Catch ex As Exception
            errList.Add(ex.Message)
        End Try

        Return errList
    End Function

    ''' <summary>
    ''' Checks that a time group can be evaluated. The group must exist and at least one hazard must
    ''' exist. All active hazards flagged for the group must have the same number of scenarios and
    ''' the same frequency for each scenario, because EvaluaRiesgoTemporalidad takes both from the
    ''' first of them. Returns an empty list when the group is valid.
    ''' </summary>
    Private Function ValidarTemporalidad(ByVal numTemp As Integer) As ArrayList
        Dim errArray As New ArrayList

        'Se valida el número de temporalidad 
        If numTemp < 0 Or numTemp > NumTemporalidades Then
            errArray.Add("Error. No existe la temporalidad " & CStr(numTemp))
            Return errArray
        End If

        'Debe existir al menos una amenaza
        If NumAmenazas <= 0 Then
            errArray.Add("Error. No existe ninguna amenaza")
            Return errArray
        End If

        'Se lee todas las amenazas que pertenecen a esta temporalidad
        Dim numAmenazasTemp As Integer = 0
        Dim IAmenazasTemp() As Integer = New Integer(0) {}
        For i As Integer = 1 To NumAmenazas
            If Temporalidad(i, numTemp) And Peligro(i).Active Then
                numAmenazasTemp += 1
                ReDim Preserve IAmenazasTemp(numAmenazasTemp)
                IAmenazasTemp(numAmenazasTemp) = i
            End If
        Next
        If numAmenazasTemp = 0 Then
            errArray.Add("La temporalidad " & CStr(numTemp) & " no incluye ninguna amenaza activa")
            Return errArray
        End If

        ' A single hazard has nothing to be compared with.
        If numAmenazasTemp = 1 Then
            Return errArray
        End If


        'Se seleccionan las dos primeras amenazas para comparar el número y la frecuencia de los escenarios
        Dim Iame1 As Integer = IAmenazasTemp(1)
        ' Every other hazard is compared with the first one. Example: scenario counts of 100, 100
        ' and 90 give one message for the third hazard, and its frequencies are then not compared.
        Dim NumEscenarios1 As Integer = Peligro(Iame1).NumScenarios
        For i As Integer = 2 To numAmenazasTemp
            Dim Iame2 As Integer = IAmenazasTemp(i)
            Dim NumEscenarios2 As Integer = Peligro(Iame2).NumScenarios

            'Se compara el número de escenarios
            If NumEscenarios2 <> NumEscenarios1 Then
                errArray.Add("No. de escenarios base: " & NumEscenarios1 & " ; No. de escenarios amenaza " &
                             Iame2 & ": " & NumEscenarios2)
                Continue For
            End If

            'Se compara la frecuencia de los escenarios
            Dim Problema As Boolean = False
            For j As Integer = 1 To NumEscenarios1
                Dim Freq1 As Double = Peligro(Iame1).Frequency(j)
                Dim Freq2 As Double = Peligro(Iame2).Frequency(j)
                ' Frequencies must be exactly equal as doubles; the first mismatch is enough to
                ' report the pair.
                If Freq1 <> Freq2 Then
                    Problema = True
                    Exit For
                End If
            Next

            If Problema Then
                errArray.Add("Existen algunas frecuencias de escenario diferentes entre las amenazas " & _
                             Iame2 & " y " & Iame1)
            End If
        Next

        Return errArray
    End Function

    ''' <summary>
    ''' Loads a project text file and appends its content to this project. Each section header is
    ''' split on spaces and its last token is taken as the count, so AMENAZAS followed by padding
    ''' and 3 reads as 3. That header is then followed by 3 hazard paths, 3 vulnerability paths and
    ''' 3 time-group lines, in that order. POL_REDUCTOR and DESCRIPCIÓN take exactly the next line,
    ''' and unknown headers are ignored. Returns the gathered error messages starting at index 1;
    ''' slot 0 holds no message.
    ''' </summary>
    Public Function Lee(ByVal Archivo As String) As String()
        Dim Handle As Integer = FreeFile()
        Dim NumAme, Index As Integer
        Dim Tipo(0) As String 'identificación de la variable
        Dim NomArchVul(0) As String
        Dim NomArchExpos(0) As String
        Dim NomVectorial(0) As String
        Dim NomMicroZonas(0) As String
        Dim S As String = ""
        Dim StrData() As String
        Dim Amenazas(0) As String
        Dim Nexpo As Integer
        Dim NumVect As Integer
        Dim NumPeligros As Integer
        Const sep As Char = " "
        Dim IFileAme(0) As String
        Dim StrTempo As String = ""
        Dim Errores(0) As String
        Dim vulnera As New VulnerabilidadCapra
        Dim Polygon As New Shape
        Dim Variable As New ModGRN()
        Dim ExpoActiva(0) As Integer
        Dim NumRaster As Integer
        Dim RiskFiles(0) As String
        Dim RasterFileNames(0) As String
        Dim SEFiles(0) As String
        Dim NumSE As Integer
        Dim ArrayTempo As New System.Collections.ArrayList

        Try
            FileOpen(Handle, Archivo, OpenMode.Input)

            Do
                StrData = Split(LineInput(Handle), sep)
                NumAme = UBound(StrData)

                Select Case UCase$(StrData(0))
                    Case "AMENAZAS"
                        NumPeligros = CInt(StrData(NumAme))
                        ReDim Amenazas(NumPeligros)
                        ReDim NomArchVul(NumPeligros)
                        For I = 1 To NumPeligros
                            S = LineInput(Handle)
                            Amenazas(I) = S
                        Next

                        For I = 1 To NumPeligros
                            S = LineInput(Handle)
                            NomArchVul(I) = S
                        Next

                        For I = 1 To NumPeligros
                            ArrayTempo.Add(LineInput(Handle))
                        Next

                    Case "MAPAS_VECTORIALES"
                        NumVect = CInt(StrData(NumAme))
                        ReDim NomVectorial(NumVect)
                        For I = 1 To NumVect
                            S = LineInput(Handle)
                            NomVectorial(I) = S
                        Next
                    Case "EXPOSICIÓN"
                        Nexpo = CInt(StrData(NumAme))
                        ReDim NomArchExpos(Nexpo)
                        For I = 1 To Nexpo
                            S = LineInput(Handle)
                            NomArchExpos(I) = S
                        Next
                    Case "MAPAS_RASTER"
                        NumRaster = CInt(StrData(NumAme))
                        ReDim RasterFileNames(NumRaster)
                        For I = 1 To NumRaster
                            S = LineInput(Handle)
                            RasterFileNames(I) = S
                        Next
                    Case "EFSIT_SISMO"
                        NumSE = CInt(StrData(NumAme))
                        ReDim SEFiles(NumSE)
                        For I = 1 To NumSE
                            S = LineInput(Handle)
                            SEFiles(I) = S
                        Next

                    Case "POL_REDUCTOR"
                        StrTempo = LineInput(Handle)

                    Case "DESCRIPCIÓN"
                        mvarProposito = LineInput(Handle)

                End Select

            Loop Until EOF(Handle)
            FileClose(Handle)

            'los archivos vectoriales
            For I = 1 To NumVect
                ' A path is added only if it opens. Otherwise it becomes a message, and the rest
                ' of the project still loads.
                If Polygon.OpenRead(NomVectorial(I)) Then
                    AddMapaVectorial(NomVectorial(I))
                    Polygon.Close()
                Else
                    AddErrorUU("Imposible leer archivo " & NomVectorial(I), Errores)
                End If
            Next

            'los archivos raster
            For I = 1 To NumRaster
                ' Only .GRD/.GRN grids and .BMP/.JPG/.JPEG images are checked and added; a raster
                ' with any other extension is dropped without a message.
                Dim ext As String = UCase(IO.Path.GetExtension(RasterFileNames(I)))
                If ext = ".GRD" OrElse ext = ".GRN" Then
                    Dim variable2 As New ModGRN(FileTypes.Enumeraciones.TipoVariable.VBNumericMatrix)
                    If variable2.ReadGRNFromFile(RasterFileNames(I)) = "" Then
                        AddRaster(RasterFileNames(I))
                    Else
                        AddErrorUU("Imposible leer archivo " & RasterFileNames(I), Errores)
                    End If

                    variable2.Clear()
                ElseIf ext = ".BMP" OrElse ext = ".JPG" OrElse ext = ".JPEG" Then
                    Try
                        ' The image is opened and disposed only to prove that it is readable.
                        Dim D As New System.Drawing.Bitmap(RasterFileNames(I))
                        D.Dispose()
                        AddRaster(RasterFileNames(I))
                    Catch excep As Exception
                        AddErrorUU("Imposible leer archivo " & RasterFileNames(I), Errores)
                    End Try
                End If
            Next

            'se leen las amenazas y se añaden al proyecto
            For I = 1 To NumPeligros
                Dim ameOK As Boolean = True
                ' A hazard is added only if both its file and its vulnerability file load.
                ' Otherwise it is skipped, and the hazards after it move down one index.
                Dim ame As IAME = AMEFactory.getAME(Amenazas(I))

                If Not CType(ame, IAMEParticular).OpenRead(Amenazas(I)) Then
                    ameOK = False
                    AddErrorUU("Error al abrir el archivo de amenaza " & Amenazas(I), Errores)
                End If

                vulnera = New VulnerabilidadCapra
                If Not vulnera.Lee(NomArchVul(I)) Then
                    AddErrorUU("Imposible leer archivo " & NomArchVul(I), Errores)
                    ameOK = False
                End If

                'se leen las temporalidades asignadas a la amenaza
                Dim tempo As New Temporalidad
                StrData = Split(CStr(ArrayTempo(I - 1)), " ")

                Dim UBoundTempo As Integer = UBound(StrData)
                For Index = 0 To UBoundTempo
                    If StrData(Index) <> "" And StrData(Index) <> "," Then
                        tempo.Add(CBool(StrData(Index)))
                    End If
                Next

                If ameOK Then
                    AddAmenaza(ame, vulnera, tempo)
                Else
                    AddErrorUU("No se añadió la amenaza " & Amenazas(I), Errores)
                End If

            Next

            'se añaden archivos de exposición
            For I = 1 To Nexpo
                ' Exposure files are validated after the hazards are loaded, because the required
                ' SE_ fields depend on the hazard list.
                ArrayTempo = ValidaArchivoExposicion(NomArchExpos(I))

                If ArrayTempo.Count <= 0 Then
                    Dim ext As String = LCase(IO.Path.GetExtension(NomArchExpos(I)))
                    ' A .shp or .dbf path is reduced to its base name, so the stored entry names
                    ' the shapefile as a whole; ComputeRisk names result files by appending to it.
                    If ext = ".shp" Or ext = ".dbf" Then
                        NomArchExpos(I) = IO.Path.GetDirectoryName(NomArchExpos(I)) & _
                                          "\" & _
                                          IO.Path.GetFileNameWithoutExtension(NomArchExpos(I))
                    End If
                    AddExpo(NomArchExpos(I))
                Else
                    For i1 As Integer = 1 To ArrayTempo.Count
                        AddErrorUU(CStr(ArrayTempo(i1 - 1)), Errores)
                    Next
                End If
            Next

            'se añaden archivos de microzonajes
            For I = 1 To NumSE
                Dim zona As New WELTEZO.SiteEffects.MallaEfectosSitioSismo
                ArrayTempo.Clear()
                ' OpenRead returns its own list of problems; an empty list means the grid is
                ' usable.
                ArrayTempo = zona.OpenRead(SEFiles(I))

                If ArrayTempo.Count <= 0 Then
                    AddMicroZonaSismo(zona)
                Else
                    For i1 As Integer = 1 To ArrayTempo.Count
                        AddErrorUU(CStr(ArrayTempo(i1 - 1)), Errores)
                    Next
                End If
            Next

            'se valida resto de proyecto
            If StrTempo <> "" Then
                ' The reducer polygon is kept only if it opens and is of polygon type. Otherwise
                ' the name is cleared, so no filtering happens.
                Dim Poly As New Shape
                If Poly.OpenRead(StrTempo) Then
                    If Poly.ShapeType <> ShapeTypes.SHPTPOLYGON Then
                        Poly.Close()
                        mvarNombrePolReductor = ""
                        AddErrorUU("El polígono reductor " & StrTempo & " no contiene polígonos", Errores)
                    Else
                        mvarNombrePolReductor = StrTempo
                        Poly.Close()
                    End If
                Else
                    mvarNombrePolReductor = ""
                    AddErrorUU("No pudo abrirse el polígono reductor " & StrTempo, Errores)
                End If
            End If

            ' The project file name is recorded only when loading finished without an exception.
            mvarFileName = Archivo

            Return Errores
        Catch excep As Exception
            ' An exception stops loading. Whatever was added before it stays in the project, and
            ' the exception message is appended to the list.
            FileClose(Handle)

            AddErrorUU("Leyendo proyecto: " & excep.Message, Errores)
            Return Errores
        End Try
    End Function

    ''' <summary>
    ''' Returns the problems found in one exposure shapefile, empty when it is usable. The file must
    ''' open and be of point, polyline or polygon type, with or without Z. It must contain VALFIS,
    ''' VALHUM and one SE_ field per loaded hazard. An unsupported type still lets the field check
    ''' run, so both kinds of message may appear. A field index of 0 is taken as a missing field.
    ''' </summary>
    Public Function ValidaArchivoExposicion(ByVal FileName As String) As ArrayList
        Dim mensajes As New ArrayList
        Dim shpTemp As New Shape
        Dim shpFileName As String = FileName

        If Not shpTemp.OpenRead(shpFileName) Then
            mensajes.Add("Imposible leer archivo " & shpFileName)
            Return mensajes
        End If

        'se verifica el tipo del archivo
        Select Case shpTemp.ShapeType
            Case ShapeTypes.SHPTPOINT
            Case ShapeTypes.SHPTARC
            Case ShapeTypes.SHPTPOLYGON
            Case ShapeTypes.SHPTPOINTZ
            Case ShapeTypes.SHPTARCZ
            Case ShapeTypes.SHPTPOLYGONZ
            Case Else
                mensajes.Add("El archivo de exposición " & shpFileName & " no es del tipo punto, polilínea o polígono")
        End Select

        'Se verifica que contenga los campos obligatorios
        Dim camposOBL() As String = Me.NombreCamposObligatorios
        For i As Integer = 1 To UBound(camposOBL)
            If shpTemp.GetFieldIndex(camposOBL(i)) = 0 Then
                mensajes.Add("No existe el campo " & camposOBL(i) & " en el archivo " & shpFileName)
            End If
        Next
        shpTemp.Close()

        Return mensajes
    End Function

    ''' <summary>
    ''' Writes the results of the last ComputeRisk for one loss class; PMLByHazard is passed through
    ''' unchanged.
    ''' </summary>
    Public Sub WriteResults(ByVal resultsFile As String,
                            ByVal clase As ClaseDePerdida,
                            Optional ByVal PMLByHazard As Boolean = True)
        Resultados.EscribeResultados(resultsFile, clase, PMLByHazard)
    End Sub

    ''' <summary>
    ''' Saves only exposure files, base maps and the reducer polygon, without hazards, site effects
    ''' or description; Lee accepts such a file because each section is optional. Header text is
    ''' padded with spaces so that the count stays the last token.
    ''' </summary>
    Public Sub SaveAgro(ByVal Archivo As String)
        'salva proyecto
        Dim Handle As Integer

        Handle = FreeFile()
        FileOpen(Handle, Archivo, OpenMode.Output, OpenAccess.Write)

        PrintLine(Handle, "EXPOSICIÓN         " & CStr(NumArchivosExpo()))
        For i As Integer = 1 To NumArchivosExpo()
            PrintLine(Handle, Exposicion(i))
        Next

        PrintLine(Handle, "MAPAS_VECTORIALES  " & CStr(NumMapasVectoriales))
        For i As Integer = 1 To NumMapasVectoriales
            PrintLine(Handle, MapasBaseVect(i))
        Next

        PrintLine(Handle, "MAPAS_RASTER       " & CStr(NumMapasRaster))
        For i As Integer = 1 To NumMapasRaster
            PrintLine(Handle, MapasBaseRast(i))
        Next

        If PoligonoReductor <> "" Then
            PrintLine(Handle, "POL_REDUCTOR")
            PrintLine(Handle, PoligonoReductor)
        End If

        mvarFileName = Archivo

        FileClose(Handle)
    End Sub

    ''' <summary>
    ''' Writes the full project in the section format Lee reads. Each hazard's time-group line lists
    ''' NumTemporalidades values, written as CInt of the flag (-1 for True, 0 for False). A hazard
    ''' with a shorter list gets 0 for the missing groups, because Temporalidad returns False past
    ''' its end.
    ''' </summary>
    Public Sub SaveData(ByVal Archivo As String)
        'salva proyecto
        Dim Handle As Integer

        Handle = FreeFile()
        FileOpen(Handle, Archivo, OpenMode.Output, OpenAccess.Write)

        'se guardan las amenazas
        PrintLine(Handle, "AMENAZAS           " & CStr(NumAmenazas))
        For i As Integer = 1 To NumAmenazas
            PrintLine(Handle, Peligro(i).FileName)
        Next

        For i As Integer = 1 To NumAmenazas
            PrintLine(Handle, Vulnerabilidad(i).FileName)
        Next

        For i As Integer = 1 To NumAmenazas
            For j As Integer = 1 To NumTemporalidades
                Print(Handle, CInt(Temporalidad(i, j)))
            Next
            PrintLine(Handle, " ")
        Next

        'se guardan las exposiciones
        PrintLine(Handle, "EXPOSICIÓN         " & CStr(NumArchivosExpo()))
        For i As Integer = 1 To NumArchivosExpo()
            PrintLine(Handle, Exposicion(i))
        Next

        PrintLine(Handle, "MAPAS_VECTORIALES  " & CStr(NumMapasVectoriales))
        For i As Integer = 1 To NumMapasVectoriales
            PrintLine(Handle, MapasBaseVect(i))
        Next

        PrintLine(Handle, "MAPAS_RASTER       " & CStr(NumMapasRaster))
        For i As Integer = 1 To NumMapasRaster
            PrintLine(Handle, MapasBaseRast(i))
        Next

        If PoligonoReductor <> "" Then
            PrintLine(Handle, "POL_REDUCTOR")
            PrintLine(Handle, PoligonoReductor)
        End If

        'se guardan las microzonas
        PrintLine(Handle, "EFSIT_SISMO       " & CStr(NumMicroZonasSismicas))
        For i As Integer = 1 To NumMicroZonasSismicas
            PrintLine(Handle, MicroZona(i).ArchivoBase)
        Next

        PrintLine(Handle, "DESCRIPCIÓN")
        PrintLine(Handle, mvarProposito)

        ' After saving, the project is bound to the new file name.
        mvarFileName = Archivo

        FileClose(Handle)
    End Sub

    ''' <summary>
    ''' Required exposure fields, 1-based: VALFIS, VALHUM, then SE_ plus DBHazardName for every
    ''' loaded hazard, active or not. Two hazards of the same type produce the same name twice.
    ''' Example: hazards SISMO and INUNDACION give VALFIS, VALHUM, SE_SISMO and SE_INUNDA.
    ''' </summary>
    Private Function NombreCamposObligatorios() As String()
        Dim Text() As String
        Dim CuantosCampos As Integer

        'los campos obligatorios son: 
        ' VALFIS: Valor Físico de la exposición
        ' VALHUM: Valor Humano de la exposición
        ' SE_XXXXX = Sistema estructural ante el peligro 
        'XXXXX 

        CuantosCampos = 2 + NumAmenazas()
        ReDim Text(CuantosCampos)
        Text(1) = "VALFIS"
        Text(2) = "VALHUM"
        For i As Integer = 3 To CuantosCampos
            Text(i) = "SE_" & DBHazardName(Peligro(i - 2).HazardType)
        Next

        NombreCamposObligatorios = Text
    End Function

    ''' <summary>
    ''' Maps each distinct required field name to its position in the open exposure shapefile, so
    ''' mvarExpo must be open; duplicate names from hazards of the same type are stored once.
    ''' </summary>
    Private Function GeneraTablaDBFORiginal() As Hashtable
        Dim Camp() As String
        Dim Tabla As New Hashtable

        'Se adiciona campos originales
        Camp = NombreCamposObligatorios()
        For i As Integer = 1 To UBound(Camp)
            If Not Tabla.ContainsKey(Camp(i)) Then
                Tabla.Add(Camp(i), mvarExpo.GetFieldIndex(Camp(i)))
            End If
        Next

        Return Tabla
    End Function

    ''' <summary>
    ''' Field layout of the compact exposure records: VALFIS at 1, VALHUM at 2, then each distinct
    ''' SE_ field numbered from 3 in hazard order. Example: hazards SISMO, VIENTO, SISMO give
    ''' SE_SISMO = 3 and SE_VIENTO = 4. These positions index mvarExpoRAM, the Multipunto file and
    ''' the CampoSE array used by EvaluaRiesgoTemporalidad.
    ''' </summary>
    Private Function GeneraTablaDBFCompacto() As Hashtable
        Dim OBLFields As String()
        Dim Tabla As New Hashtable
        Dim CountField As Integer

        ' Se incluyen las claves: VALFIS y VALHUM
        ' Y los campos 
        CountField = 2
        Tabla.Add("VALFIS", 1)
        Tabla.Add("VALHUM", 2)

        OBLFields = NombreCamposObligatorios()
        For i As Integer = 1 To UBound(OBLFields)
            Select Case OBLFields(i)
                Case "VALFIS", "VALHUM"
                Case Else
                    If Not Tabla.ContainsKey(OBLFields(i)) Then
                        CountField += 1
                        Tabla.Add(OBLFields(i), CountField)
                    End If
            End Select
        Next

        Return Tabla
    End Function

    ''' <summary>
    ''' Risk field layout per hazard type: OID at 1, then for each distinct hazard type four
    ''' consecutive fields, PF_, PRF_, PH_ and PRU_, each followed by the name after SE_. Example:
    ''' SE_SISMO alone gives OID 1, PF_SISMO 2, PRF_SISMO 3, PH_SISMO 4 and PRU_SISMO 5.
    ''' </summary>
    Private Function GeneraTablaDBFRiesgo() As Hashtable
        Dim OBLFields As String()
        Dim Tabla As New Hashtable
        Dim CountField As Integer

        ' Se incluyen las claves: OID 
        CountField = 1
        Tabla.Add("OID", 1)

        OBLFields = NombreCamposObligatorios()
        For i As Integer = 1 To UBound(OBLFields)
            Select Case OBLFields(i)
                Case "VALFIS", "VALHUM"
                Case Else
                    Dim sufijo As String
                    Dim nameCampoR As String
                    Dim nameCampoRU1 As String
                    Dim nameCampoH As String
                    Dim nameCampoHU As String

                    ' Mid from position 4 strips the three characters SE_.
                    sufijo = Mid(OBLFields(i), 4)
                    nameCampoR = "PF_" & sufijo
                    nameCampoRU1 = "PRF_" & sufijo
                    nameCampoH = "PH_" & sufijo
                    nameCampoHU = "PRU_" & sufijo

                    If Not Tabla.ContainsKey(nameCampoR) Then
                        CountField += 1
                        Tabla.Add(nameCampoR, CountField)
                        CountField += 1
                        Tabla.Add(nameCampoRU1, CountField)
                        CountField += 1
                        Tabla.Add(nameCampoH, CountField)
                        CountField += 1
                        Tabla.Add(nameCampoHU, CountField)
                    End If
            End Select
        Next

        Return Tabla
    End Function

    ''' <summary>
    ''' Risk file layout used by ComputeRisk: OID at 1, four fields per time group, then PMAXF and
    ''' PMAXH. Group i gets PF_Ti at 4i-2, PRF_Ti at 4i-1, PH_Ti at 4i and PRU_Ti at 4i+1. With 2
    ''' groups the fields run to PRU_T2 at 9, then PMAXF at 10 and PMAXH at 11.
    ''' EvaluaRiesgoTemporalidad relies on PRF following PF and PRU following PH, since it writes
    ''' relative values at the PF and PH positions plus one.
    ''' </summary>
    Private Function GeneraTablaDBFRiesgoTemporalidad() As Hashtable
        Dim OBLFields As String()
        Dim Tabla As New Hashtable
        Dim CountField As Integer

        ' Se incluyen las claves: OID 
        CountField = 1
        Tabla.Add("OID", 1)
        For i As Integer = 1 To NumTemporalidades
            Dim nameCampoRF As String
            Dim nameCampoRUF As String
            Dim nameCampoHF As String
            Dim nameCampoHUF As String

            nameCampoRF = "PF_T" + CStr(i)
            nameCampoRUF = "PRF_T" + CStr(i)
            nameCampoHF = "PH_T" + CStr(i)
            nameCampoHUF = "PRU_T" + CStr(i)

            If Not Tabla.ContainsKey(nameCampoRF) Then
                CountField += 1
                Tabla.Add(nameCampoRF, CountField)
                CountField += 1
                Tabla.Add(nameCampoRUF, CountField)
                CountField += 1
                Tabla.Add(nameCampoHF, CountField)
                CountField += 1
                Tabla.Add(nameCampoHUF, CountField)
            End If
        Next

        CountField += 1
        Tabla.Add("PMAXF", CountField)
        CountField += 1
        Tabla.Add("PMAXH", CountField)

        Return Tabla
    End Function


    ''' <summary>
    ''' Builds the field descriptors for the Multipunto file, each placed at its compact position;
    ''' slot 0 stays unset. Value fields are floats of width 15 with 2 decimals, and SE_ fields are
    ''' 10-character text.
    ''' </summary>
    Private Function GeneraCamposDBFCompacto() As DBFFieldDescriptor()
        Dim CamposDBF() As DBFFieldDescriptor
        Dim Tabla As Hashtable
        Dim FieldType As Char
        Dim FieldLen As Byte
        Dim FieldDec As Byte

        Tabla = GeneraTablaDBFCompacto()
        ReDim CamposDBF(Tabla.Count)

        For Each Dato As DictionaryEntry In Tabla
            Select Case CStr(Dato.Key)
                Case "VALFIS", "VALHUM"
                    FieldType = "F"
                    FieldLen = 15
                    FieldDec = 2
                Case Else
                    FieldType = "C"
                    FieldLen = 10
                    FieldDec = 0
            End Select
            CamposDBF(CInt(Dato.Value)) =
                New DBFFieldDescriptor(CStr(Dato.Key), FieldType, FieldLen, FieldDec)
        Next

        Return CamposDBF
    End Function

    ''' <summary>
    ''' Turns a name-to-position table into descriptors placed at each position. OID is a 10-digit
    ''' integer and every other field a float of width 15 with 4 decimals; slot 0 stays unset.
    ''' </summary>
    Private Function GeneraCamposDBFRiesgo(ByVal Ht As Hashtable) As DBFFieldDescriptor()
        Dim CamposDBF() As DBFFieldDescriptor

        ReDim CamposDBF(Ht.Count)

        Dim FieldType As Char
        Dim FieldLen As Byte
        Dim FieldDec As Byte
        Dim Pos As Integer
        For Each Dato As DictionaryEntry In Ht
            Pos = CInt(Dato.Value)
            Select Case CStr(Dato.Key)
                Case "OID"
                    FieldType = "N"
                    FieldLen = 10
                    FieldDec = 0
                Case Else
                    FieldType = "F"
                    FieldLen = 15
                    FieldDec = 4
            End Select
            CamposDBF(Pos) =
             New DBFFieldDescriptor(CStr(Dato.Key), FieldType, FieldLen, FieldDec)
        Next

        Return CamposDBF
    End Function


    ''' <summary>
    ''' Combines the per-file, per-group results into project results; Res is indexed (exposure
    ''' file, time group) as built by ComputeRisk. For each group it checks that all active exposure
    ''' files produced the same number of scenarios. It then builds one scenario list whose losses
    ''' are summed over files, with frequency and name taken from the first active file. It tracks
    ''' the largest exposed physical and human values, builds a 50-point loss axis from each and
    ''' asks PMLFunctions.BetaAnu for the rates at every point. Finally it stores the worst
    ''' scenarios per loss class.
    ''' </summary>
    Private Sub CalculaResultadosGeneralesTempo(ByVal Res(,) As ResultadosAmenaza)
        Dim MaxLoss As Double
        Dim MaxLossHuman As Double
        Dim PresentNAM As Boolean
        Dim NAMUniforme As Boolean
        Dim NumPointsFor1Decade As Integer = 50
        Dim LogLoss As Double
        Dim dLogLoss As Double
        Dim MinIML As Double = 0.2
        Dim Loss As Double
        Dim Medidas() As Double
        Dim NumEscenarios As Integer
        Dim BaseTempClave As Integer

        Resultados = New ResultadosCapra(Me.NumTemporalidades, NumPointsFor1Decade)

        'Se obtienen los resultados compactos 

        MaxLoss = -1.0E+20
        MaxLossHuman = -1.0E+20

        For IndexTempo As Integer = 1 To Me.NumTemporalidades

            Resultados.PerdidasPorAmenaza(IndexTempo) = New ResultadosAmenaza(0, 0)

            'Se verifica que todos los archivos de exposición tengan el mismo número de escenarios
            'y se captura el número de escenarios 
            PresentNAM = True
            NAMUniforme = True
            NumEscenarios = 0
            BaseTempClave = 0
            For IndexExpo As Integer = 1 To Me.NumArchivosExpo
                If Not ExpoActiva(IndexExpo) Then
                    Continue For
                End If

                If NAMUniforme Then
                    NumEscenarios = Res(IndexExpo, IndexTempo).NumEscenarios
                    NAMUniforme = False
                    BaseTempClave = IndexExpo
                ElseIf NumEscenarios <> Res(IndexExpo, IndexTempo).NumEscenarios Then
                    PresentNAM = False
                End If
            Next

            ' On a scenario-count mismatch, a message box is shown and the method returns. Groups
            ' already processed stay in Resultados, while the loss curves and worst scenarios are
            ' not computed.
            If Not PresentNAM Then
                MsgBox("Inconsistencia en el número de escenarios, temporalidad" & CStr(IndexTempo), MsgBoxStyle.Critical, "Escribiendo resultados")
                Exit Sub
            End If

            Resultados.PerdidasPorAmenaza(IndexTempo) =
                New ResultadosAmenaza(NumEscenarios, 0)

            'Se calcula la distribución de probabilidad de las pérdidas
            'sin considerar amplificación de sitio
            For Esce As Integer = 1 To NumEscenarios
                Dim PerFiscasUnionAsociadas As New ResultadosEscenario(Res(BaseTempClave, IndexTempo).Frecuencia(Esce),
                                                                        Res(BaseTempClave, IndexTempo).NombreEscenario(Esce),
                                                                        0)

                For IndexExpo As Integer = 1 To Me.NumArchivosExpo
                    If ExpoActiva(IndexExpo) Then

                        PerFiscasUnionAsociadas.AgregaPerdidaDePoliza(Res(IndexExpo, IndexTempo).Perdida(Esce))

                        MaxLoss = Math.Max(MaxLoss, Res(IndexExpo, IndexTempo).Perdida(Esce).Total.Expuesto)
                        MaxLossHuman = Math.Max(MaxLossHuman, Res(IndexExpo, IndexTempo).Perdida(Esce).Humana.Expuesto)

                    End If

                Next

                Resultados.PerdidasPorAmenaza(IndexTempo).AgregaEscenario(Esce, PerFiscasUnionAsociadas)
            Next
        Next

        ' The axis runs on a log scale from one millionth of the largest exposed value to 80% of
        ' it. Example: MaxLoss = 1e9 gives points from 1000 to 8e8, each about 1.32 times the
        ' previous one, since (8e8/1000)^(1/49) ≈ 1.32. A maximum of zero or less is replaced by
        ' 100, giving an axis from 1e-4 to 80.
        If MaxLoss <= 0 Then MaxLoss = 100
        Dim MaxLoss1000Milliones As Double = MaxLoss / 1.0E+06


        MaxLoss = MaxLoss * 0.8
        LogLoss = System.Math.Log(MaxLoss1000Milliones)

        dLogLoss = (System.Math.Log(MaxLoss) - LogLoss) / (NumPointsFor1Decade - 1)
        ReDim Medidas(NumTemporalidades)
        For IndexLoss As Integer = 1 To NumPointsFor1Decade
            Loss = LogLoss + (IndexLoss - 1) * dLogLoss
            Loss = System.Math.Exp(Loss)
            Resultados.PerdidaAbscisasFis(IndexLoss) = Loss
            ' The returned array is read at positions 0..NumTemporalidades and copied into the
            ' rate table row for this loss value.
            Medidas = PMLFunctions.BetaAnu(Loss, ClaseDePerdida.Fisica, Resultados.PerdidasPorAmenaza, MinIML)

            For i As Integer = 0 To NumTemporalidades
                Resultados.PerdidaTasasFis(IndexLoss, i) = Medidas(i)
            Next
        Next

        ' The human-loss axis is built the same way, from the largest exposed human value.
        If MaxLossHuman <= 0 Then MaxLossHuman = 100
        Dim MaxLossHuman1000Milliones As Double = MaxLossHuman / 1.0E+06

        MaxLossHuman = MaxLossHuman * 0.8
        LogLoss = System.Math.Log(MaxLossHuman1000Milliones)

        dLogLoss = (System.Math.Log(MaxLossHuman) - LogLoss) / (NumPointsFor1Decade - 1)
        ReDim Medidas(NumTemporalidades)
        For IndexLoss As Integer = 1 To NumPointsFor1Decade
            Loss = LogLoss + (IndexLoss - 1) * dLogLoss
            Loss = System.Math.Exp(Loss)
            Resultados.PerdidaAbscisasHum(IndexLoss) = Loss
            Medidas = PMLFunctions.BetaAnu(Loss, ClaseDePerdida.Humana, Resultados.PerdidasPorAmenaza, MinIML)
            For i As Integer = 0 To NumTemporalidades
                Resultados.PerdidaTasasHum(IndexLoss, i) = Medidas(i)
            Next
        Next

        ' Five scenarios are requested per active time group for each loss class.
        Resultados.PeoresFisica = PeoresEscenarios(5, ClaseDePerdida.Fisica)
        Resultados.PeoresHumana = PeoresEscenarios(5, ClaseDePerdida.Humana)

    End Sub

    ''' <summary>
    ''' Collects the N largest scenarios by risk from each active time group and sorts them all
    ''' together with ComparadorEscenariosParciales. The list is not cut back to N, so with 3 active
    ''' groups and N = 5 it can hold up to 15 entries.
    ''' </summary>
    Private Function PeoresEscenarios(ByVal N As Integer, ByVal clase As ClaseDePerdida) As ArrayList
        Dim Lista As New ArrayList
        Dim Comparador As ComparadorEscenariosParciales

        For IndexTempo As Integer = 1 To NumTemporalidades()
            If Resultados.PerdidasPorAmenaza(IndexTempo).Activa Then
                Dim ListaAmenaza As ArrayList =
                    Resultados.PerdidasPorAmenaza(IndexTempo).GetMayoresEscenarios(clase, N, IndexTempo, Criterio.Riesgo)
                Lista.AddRange(ListaAmenaza)
            End If
        Next

        Comparador = New ComparadorEscenariosParciales(Criterio.Riesgo, clase)
        Lista.Sort(Comparador)

        Return Lista
    End Function


    ''' <summary>
    ''' Loads the open exposure file mvarExpo into memory and writes the Multipunto shapefile. Each
    ''' feature is subdivided with minimum size TamMin into weighted points, and its fields are
    ''' copied into a compact record laid out by GeneraTablaDBFCompacto. When a reducer polygon is
    ''' set, a feature counts only if one of its points falls inside it. Active features add their
    ''' VALFIS and VALHUM to SumaValores. A structural system with no vulnerability entry for an
    ''' active hazard yields a message in the returned list.
    ''' </summary>
    Private Function CargaUnArchivoExpo(ByVal TamMin As Double,
                                        ByRef SumaValores As PrimaMultiple) As ArrayList
        Dim IndexSE As Integer
        Dim ObjShape As New ObjectSubdivision
        Dim PerdidasAcumuladas As New ArrayList
        Dim SumaFis As Double = 0.0
        Dim SumaHum As Double = 0.0

        ' The reducer polygon stays open for the whole loop over features and is closed after it.
        If mvarNombrePolReductor <> "" Then
            mvarPolReductor.OpenRead(mvarNombrePolReductor)
        End If


        'se generan las tablas
        Dim TablaOriginal As Hashtable = GeneraTablaDBFORiginal()
        Dim TablaCompact As Hashtable = GeneraTablaDBFCompacto()

        'se genera el shape que contiene la exposición en forma compacta
        ReDim mvarExpoRAM(mvarExpo.NumRecords)
        ' Both arrays hold one entry per feature at the same 1-based index;
        ' EvaluaRiesgoTemporalidad walks them together.
        ReDim mvarMultiPunto(mvarExpo.NumRecords)
        For I As Integer = 1 To mvarExpo.NumRecords
            'se lee el registro
            mvarExpo.LeeRecord(I, Nothing)

            'se crea el registro compacto
            mvarExpoRAM(I) = New DBFRecord(mvarExpo.RecordDBF.DeletionFlag, TablaCompact.Count)
            mvarMultiPunto(I) = New ShapeRecord(8)

            'se poligonaliza el archivo de exposición para generar el archivo de puntos
            ObjShape.Initialize(TamMin)
            ObjShape.Subdivide(mvarExpo.RecordSHP, IFileLog)

            ' Without a reducer polygon every feature counts. With one, the flag starts False and
            ' turns True at the first point that falls inside it.
            Dim IntersectaPolReductor As Boolean = CBool(IIf(mvarNombrePolReductor = "", True, False))

            'Se agregan los puntos al multipunto y se recupera la información almacenada en el archivo DBF
            'original
            For IndexPoint As Integer = 1 To ObjShape.NumPoints
                If mvarNombrePolReductor <> "" Then
                    If mvarPolReductor.InsideShape(ObjShape.Point(IndexPoint).Posicion) Then IntersectaPolReductor = True
                End If

                ' The weight travels as the point's Z value, which EvaluaRiesgoTemporalidad
                ' multiplies into the exposed values.
                ObjShape.Point(IndexPoint).Posicion.z = ObjShape.Point(IndexPoint).Peso
                mvarMultiPunto(I).AddPoint(ObjShape.Point(IndexPoint).Posicion, 0.0)
            Next

            'Se revisa que exista algo en el recordDBF
            If IntersectaPolReductor Then
                SumaFis += CDbl(mvarExpo.GetCurrentValueOfField("VALFIS", True))
                SumaHum += CDbl(mvarExpo.GetCurrentValueOfField("VALHUM", True))

                'se guarda la exposición
                For Each llave As DictionaryEntry In TablaOriginal
                    ' Each required field is copied from its original position to its compact
                    ' position. For example, VALHUM always lands at position 2, wherever it sits
                    ' in the source file.
                    Dim PosOri As Integer = CInt(llave.Value)
                    Dim PosComp As Integer = CInt(TablaCompact(llave.Key))
                    mvarExpoRAM(I).Valor(PosComp) = mvarExpo.RecordDBF.Valor(PosOri)
                Next

                ' Flag read by EvaluaRiesgoTemporalidad: 1 evaluates the feature, while 0 marks it
                ' inactive and gives -1 in its risk fields.
                mvarExpoRAM(I).Valor(0) = 1

                For IndexAme As Integer = 1 To NumAmenazas()
                    If Peligro(IndexAme).Active Then
                        IndexSE = CInt(TablaCompact("SE_" & DBHazardName(Peligro(IndexAme).HazardType)))
                        Dim Sist As String = Trim(CStr(mvarExpoRAM(I).Valor(IndexSE)))
                        ' A missing structural system is only reported. The feature stays active,
                        ' and that hazard adds no loss for it.
                        If Vulnerabilidad(IndexAme).GetElemento(Sist) Is Nothing Then
                            PerdidasAcumuladas.Add("Registro: " & Format(I, "0000000") & _
                                                   "; Archivo: " & mvarExpo.FileName & _
                                                   " no tiene sistema estructural para amenaza " &
                                                   Peligro(IndexAme).HazardType.ToString())
                        End If
                    End If
                Next
            Else
                mvarExpoRAM(I).Valor(0) = 0
            End If

            RaiseEvent TerminoLeerRegistro(I / mvarExpo.NumRecords * 100.0)
        Next

        If mvarNombrePolReductor <> "" Then
            mvarPolReductor.Close()
        End If

        'se graba el archivo Multipunto que se utilizará más adelante para el cálculo del riesgo
        Dim MultiPunto As New Shape
        RaiseEvent Mensaje("Escribiendo multipunto")
        Dim fieldDBF() As DBFFieldDescriptor = GeneraCamposDBFCompacto()
        ' The file is written to the application folder under a fixed name, so each exposure file
        ' processed replaces the previous one.
        MultiPunto.OpenCreate(My.Application.Info.DirectoryPath & "\Multipunto", ShapeTypes.SHPTMULTIPOINT, fieldDBF)
        Dim NumRegistros As Integer = UBound(mvarExpoRAM)

        For I As Integer = 1 To NumRegistros
            MultiPunto.AddRecord(mvarExpoRAM(I), mvarMultiPunto(I))
            RaiseEvent TerminoLeerRegistro(I / NumRegistros * 100.0)
        Next
        MultiPunto.Close()

        SumaValores = New PrimaMultiple(SumaFis, 0.0, SumaHum)

        Return PerdidasAcumuladas
    End Function

    ''' <summary>
    ''' True when the value is blank after trimming.
    ''' </summary>
    Private Function FieldIsEmpty(ByVal field As Object) As Boolean
        Dim Temp As String = Trim(CStr(field))

        If Temp = "" Then
            FieldIsEmpty = True
            Exit Function
        End If

        FieldIsEmpty = False
    End Function

    ''' <summary>
    ''' Blank text becomes 0.0; otherwise CDbl converts it and throws on non-numeric text. Used for
    ''' the VALFIS and VALHUM values of compact records.
    ''' </summary>
    Private Function GetDouble(ByVal field As Object) As Double
        Dim Temp As String = Trim(CStr(field))

        If Temp = "" Then
            GetDouble = 0.0
            Exit Function
        End If

        GetDouble = CDbl(Temp)
    End Function

    ''' <summary>
    ''' Same as GetDouble, but converts with CInt.
    ''' </summary>
    Private Function GetInteger(ByVal field As Object) As Integer
        Dim Temp As String = Trim(CStr(field))

        If Temp = "" Then
            GetInteger = 0
            Exit Function
        End If

        GetInteger = CInt(Temp)
    End Function

    ''' <summary>
    ''' Closes every site-effect grid but keeps them in the list.
    ''' </summary>
    Private Sub CloseSiteEffects()
        For IndexZonaTempo As Integer = 1 To Me.NumMicroZonasSismicas
            MicroZona(IndexZonaTempo).Close()
        Next
    End Sub
    ''' <summary>
    ''' Seismic amplification factor for one site. It is 1.0 when there are no site-effect grids or
    ''' when none of them contains the site. Otherwise the first grid, in list order, whose
    ''' fundamental-period grid contains the site returns getFTInterLevel for Amax and the intensity
    ''' measure numMedInt.
    ''' </summary>
    Private Function GetSeismicAmplification(ByVal Site As PointType,
                                             ByVal Amax As Double,
                                             ByVal numMedInt As Integer) As Double
        If NumMicroZonasSismicas <= 0 Then
            Return 1.0
        End If

        For IndexZonaTempo As Integer = 1 To Me.NumMicroZonasSismicas
            If MicroZona(IndexZonaTempo).PeriodoFundamental.InsideGrid(Site) Then
                Return MicroZona(IndexZonaTempo).getFTInterLevel(Site, 1, Amax, numMedInt)
            End If
        Next

        Return 1.0
    End Function

    ''' <summary>
    ''' Appends one message after the current upper bound, so the original slot 0 is never filled.
    ''' Example: starting from Errores(0), two calls leave three slots, with messages at 1 and 2.
    ''' </summary>
    Private Shared Sub AddErrorUU(ByVal newerror As String, ByRef errorArray() As String)
        Dim NumErr As Integer = UBound(errorArray) + 1
        ReDim Preserve errorArray(NumErr)
        errorArray(NumErr) = newerror
    End Sub


    ''' <summary>
    ''' Calcula el riesgo contenido dentro de un archivo determinado para un número de 
    ''' amenazas específico.
    ''' </summary>
    ''' <param name="Iames">Vector con el índice de las amenazas que se quiere estudiar</param>
    ''' <param name="Escenario">Número de escenario. Un valor distinto de 0 implica que debe estudiar
    ''' un escenario específico</param>
    ''' <param name="CampoSE">Vector de enteros con los campos de Sistema Estructural. El orden
    ''' de los nombres debe ser el mismo que el de las amenazas</param>
    ''' <param name="CampoPrimaFisica">Número de campo donde se almacenará el valor de la 
    ''' prima física.</param>
    ''' <param name="CampoPrimaHumana">Número de campo donde se almacenará el valor de la 
    ''' prima humana.</param>
    ''' <remarks></remarks>
    Private Function EvaluaRiesgoTemporalidad(ByVal Iames() As Integer,
                                              ByVal Escenario As Integer,
                                              ByVal CampoSE() As Integer,
                                              ByVal CampoPrimaFisica As Integer,
                                              ByVal CampoPrimaHumana As Integer) As ResultadosAmenaza

        '=============================================================
        'Se extraen todas las variables globales 
        Dim ReferenceHazard As Integer = Iames(1)
        ' The first hazard of the group is the reference: its scenario count, frequencies and
        ' names drive the loop. ValidarTemporalidad has already checked that these match the other
        ' hazards.
        Dim NumScenarios As Integer = Peligro(ReferenceHazard).NumScenarios

        ' UBound of mvarExpoRAM equals the number of exposure features, since CargaUnArchivoExpo
        ' sized it to NumRecords.
        Dim NumberOfPolicies As Integer = UBound(mvarExpoRAM)
        Dim NumberOfHazards As Integer = UBound(Iames)

        Dim LoopIndex As Integer
        Dim ResultadosAmenaza As New ResultadosAmenaza(NumScenarios, NumberOfPolicies)

        Dim FirstScenario As Integer = 0
        Dim LastScenario As Integer = 0
        ' Escenario 0 runs every scenario of the reference hazard. Any other value runs only that
        ' scenario, which makes FirstScenario equal LastScenario.
        If Escenario = 0 Then
            FirstScenario = 1
            LastScenario = NumScenarios
        Else
            FirstScenario = Escenario
            LastScenario = Escenario
        End If

        For IndexScenario As Integer = FirstScenario To LastScenario
            Dim ResultadosEscenario As New ResultadosEscenario(Peligro(ReferenceHazard).Frequency(IndexScenario),
                                                               Peligro(ReferenceHazard).ScenarioName(IndexScenario),
                                                               NumberOfPolicies)

            'Se verifica que el área basal del escenario intersecte algún archivo de exposición 
            'En caso de que lo intersecte, se hace el cálculo 
            Dim EsceIntersecta As Boolean = False
            ' A scenario is read only when its grid extent for at least one hazard overlaps the
            ' exposure file's bounds. Otherwise it is recorded with no losses, which avoids
            ' reading grids that cannot touch the exposure.
            For i As Integer = 1 To NumberOfHazards
                Dim iame As Integer = Iames(i)
                Dim Intersect As Boolean = _
                    mvarExpo.Bounds.Intersects(Peligro(
                                               iame).GetOnlyScenarioGridHeader(IndexScenario).ToBoundingBox)
                EsceIntersecta = EsceIntersecta Or Intersect
            Next

            If EsceIntersecta Then
                'Se lee el escenario correspondiente
                For i As Integer = 1 To NumberOfHazards
                    Dim iame As Integer = Iames(i)
                    ' ReadScenario is called for every hazard before any feature is evaluated,
                    ' because the per-point lookups use each hazard's current scenario.
                    Peligro(iame).ReadScenario(IndexScenario)
                Next

                RaiseEvent TerminoLeerRegistro(0)

                For IndexPO As Integer = 1 To NumberOfPolicies
                    ' Inactive features get -1 in both loss fields for each scenario instead of an
                    ' accumulated sum.
                    If CInt(mvarExpoRAM(IndexPO).Valor(0)) <= 0 Then
                        '=================================================
                        'Si la póliza no está activa se marca con -1
                        mvarRiesgoRAM(IndexPO).Valor(CampoPrimaFisica) = -1
                        mvarRiesgoRAM(IndexPO).Valor(CampoPrimaHumana) = -1
                    Else
                        ' Positions 1 and 2 of the compact record are VALFIS and VALHUM.
                        Dim LambdaF As Double = GetDouble(mvarExpoRAM(IndexPO).Valor(1))
                        Dim LambdaH As Double = GetDouble(mvarExpoRAM(IndexPO).Valor(2))

                        '---------------------------------------------------
                        'arma el arreglo de SE para la exposición individual
                        Dim TablaSE(NumberOfHazards) As VulnerabilityItem
                        For iame As Integer = 1 To NumberOfHazards
                            Dim Iame2 As Integer = Iames(iame)
                            Dim SistEst As String =
                                Trim(CStr(mvarExpoRAM(IndexPO).Valor(CampoSE(iame))))
                            Dim PuntSE As VulnerabilityItem =
                                Vulnerabilidad(Iame2).GetElemento(SistEst)

                            If PuntSE IsNot Nothing Then

                                TablaSE(iame) = New VulnerabilityItem

                                TablaSE(iame).IgualaCon(PuntSE)

                            End If

                        Next

                        '==================================================
                        'se crea la pérdida bruta absoluta total (cien por ciento)
                        Dim PerBrutMulti(NumberOfHazards) As PerdidaIndividualMultiple

                        ' One accumulated loss per hazard, summed over all points of the feature.
                        For iame As Integer = 1 To NumberOfHazards

                            Dim Iame2 As Integer = Iames(iame)

                            'inicializa valor nulo
                            PerBrutMulti(iame) = New PerdidaIndividualMultiple

                            If TablaSE(iame) Is Nothing Then
                                Continue For
                            End If

                            Dim instrumMedInt As Integer = TablaSE(iame).IntensityMeasure
                            Dim NumPointMulti As Integer = mvarMultiPunto(IndexPO).NumPoints

                            'se crea la perdida individual de cada punto
                            For LoopIndex = 1 To NumPointMulti
                                Dim PerdidaIndivi As PerdidaIndividualMultiple = New PerdidaIndividualMultiple
                                Dim Site As PointType = mvarMultiPunto(IndexPO).GetPoint(LoopIndex, 0)
                                Dim sitePeso As Double = Site.Z

                                ' Points outside the hazard's current grid for this intensity
                                ' measure add nothing, and so do points whose mean intensity is
                                ' NaN.
                                If Not Peligro(Iame2).CurrentScenarioGridHeader(instrumMedInt, 1).InsideGrid(Site) Then
                                    Continue For
                                End If

                                Dim RandVarFisica As New WELTEZO.RandomFunctions.VariableAleatoria
                                ' Component 1 of the intensity is the mean and component 2 the
                                ' dispersion of the random variable passed to the vulnerability.
                                RandVarFisica.Central = Peligro(Iame2).GetIntensidad(IndexScenario, instrumMedInt, 1, Site, Nothing)

                                If Double.IsNaN(RandVarFisica.Central) Then
                                    Continue For
                                End If

                                RandVarFisica.Dispersion = Peligro(Iame2).GetIntensidad(IndexScenario, instrumMedInt, 2, Site, Nothing)
                                RandVarFisica.Tipo = Peligro(Iame2).RandomVariableType()


                                ' For seismic hazards the mean intensity is multiplied by the site
                                ' amplification, which is looked up from intensity measure 1 at
                                ' the same site. Other hazards are used without amplification.
                                If Peligro(Iame2).HazardType = WELTEZO.HazardGrid.TipoAmenaza.SISMO Then
                                    'Se aplica la amplificación sísmica por efectos de sitio
                                    Dim RandVarAmaxFisica As New WELTEZO.RandomFunctions.VariableAleatoria
                                    RandVarAmaxFisica.Central = Peligro(Iame2).GetIntensidad(IndexScenario, 1, 1, Site, Nothing)

                                    Dim seismicAmplification As Double =
                                            GetSeismicAmplification(Site, _
                                                                    RandVarAmaxFisica.Central, _
                                                                    instrumMedInt)
                                    RandVarFisica.Central *= seismicAmplification
                                End If


                                ' Exposed values are shared among points by weight. Example:
                                ' VALFIS 200000 and a point weight of 0.25 give 50000 exposed at
                                ' that point.
                                Dim exposFI As Double = LambdaF * sitePeso
                                Dim exposHU As Double = LambdaH * sitePeso


                                'Se almacena la pérdida individual 
                                PerdidaIndivi = TablaSE(iame).CalPerBruta(RandVarFisica,
                                                                          exposFI,
                                                                          exposHU)
                                PerBrutMulti(iame) += PerdidaIndivi
                            Next
                        Next

                        '=================================================
                        'Se rompe primero el cero y se obtiene el primer nivel de riesgo en las dos clases de pérdida
                        Dim PerBruta As PerdidaIndividualMultiple =
                         PerdidaIndividualMultiple.CombinaVariasAmenazas(PerBrutMulti)

                        ' The per-hazard losses are first merged into a single loss for the
                        ' feature, and that loss is added to this scenario's results.
                        ResultadosEscenario.AgregaPerdidaIndividual(PerBruta)


                        'Se calcula la prima multiple asociada a esta poliza
                        Dim LocalPrimaMultiple As New PrimaMultiple()
                        LocalPrimaMultiple.AgregaIndividualMultiple(PerBruta)


                        ' When only one scenario is run (a chosen scenario, or a hazard with one
                        ' scenario), the premium is divided by the scenario frequency here and
                        ' multiplied by it again when accumulated. The risk field therefore holds
                        ' the scenario loss itself. Example: a loss of 1000 at frequency 0.01
                        ' gives a premium of 100000 and adds 1000 to PF_T.
                        If FirstScenario = LastScenario Then
                            LocalPrimaMultiple *= 1.0 / Peligro(ReferenceHazard).currentScenarioFrequency
                        End If

                        ResultadosEscenario.SetEPEdificio(IndexPO, LocalPrimaMultiple, 1.0, 1.0)

                        'Se actualiza el archivo de riesgo
                        mvarRiesgoRAM(IndexPO).Valor(CampoPrimaFisica) =
                                                         CDbl(mvarRiesgoRAM(IndexPO).Valor(CampoPrimaFisica)) +
                                                         LocalPrimaMultiple.Total * Peligro(ReferenceHazard).currentScenarioFrequency

                        ' Across scenarios PF_T accumulates loss times frequency. Example: losses
                        ' of 1000 and 5000 at frequencies 0.01 and 0.002 give 10 + 10 = 20, and
                        ' with VALFIS 100000 the next field, PRF_T, becomes 0.0002. The relative
                        ' field is recomputed from the running sum after each scenario and is
                        ' skipped when the value is 0.
                        If LambdaF > 0 Then
                            mvarRiesgoRAM(IndexPO).Valor(CampoPrimaFisica + 1) =
                                                             CDbl(mvarRiesgoRAM(IndexPO).Valor(CampoPrimaFisica)) / LambdaF
                        End If

                        mvarRiesgoRAM(IndexPO).Valor(CampoPrimaHumana) =
                                                         CDbl(mvarRiesgoRAM(IndexPO).Valor(CampoPrimaHumana)) +
                                                        LocalPrimaMultiple.Humana * Peligro(ReferenceHazard).currentScenarioFrequency
                        If LambdaH > 0 Then
                            mvarRiesgoRAM(IndexPO).Valor(CampoPrimaHumana + 1) =
                                                             CDbl(mvarRiesgoRAM(IndexPO).Valor(CampoPrimaHumana)) / LambdaH
                        End If
                    End If

                    ' Progress is reported every 500 features, and again at 100% once the loop
                    ' ends.
                    If IndexPO Mod 500 = 0 Then
                        RaiseEvent TerminoLeerRegistro(IndexPO / NumberOfPolicies * 100.0)
                    End If
                Next
                RaiseEvent TerminoLeerRegistro(100.0)

            End If
            RaiseEvent TerminoLeerRegistro(100.0)
            ' Scenario progress is relative to the evaluated range. Example: scenarios 1 to 4
            ' report 25, 50, 75 and 100.
            RaiseEvent TerminoEscenario((IndexScenario - FirstScenario + 1) / (LastScenario - FirstScenario + 1) * 100.0)
            RaiseEvent Mensaje("Escenario " & IndexScenario & " /" & LastScenario)

            ResultadosAmenaza.AgregaEscenario(IndexScenario, ResultadosEscenario)
        Next

        Return ResultadosAmenaza
    End Function

    ''' <summary>
    ''' Marked obsolete as an error, so any call fails to compile; it returns an empty list.
    ''' </summary>
    <Obsolete("Está función debe sustituirse por ComputeRisk", True)>
    Public Function ComputeRiskTemporalidad(ByVal TamMin As Double,
                                            Optional ByVal Escenario As Integer = 0) As ArrayList

        Return New ArrayList()
    End Function


    ''' <summary>
    ''' Escenario 0 means all scenarios. Each active exposure file gets an &lt;exposure&gt;_Riesgo
    ''' or _Escenario N file with the exposure shapes, and all results are combined at the end.
    ''' Returns the messages gathered on loading, validation and metadata writing. A time group that fails validation
    ''' leaves its risk fields at zero.
    ''' </summary>
    Public Function ComputeRisk(ByVal TamMin As Double,
                            Optional ByVal Escenario As Integer = 0) As ArrayList


        'Variable que resume las pérdidas ocurridas por agrupación de polizas
        Dim PerdidasAcumuladas As New ArrayList
        Dim TodasPerdidasAcumuladas As New ArrayList

        'campos DBF que se utilizan para escribir el archivo de resultados
        Dim CamposDBF() As DBFFieldDescriptor = New DBFFieldDescriptor(0) {}

        'se abre el archivo donde se escribe la bitácora
        IFileLog = FreeFile()
        ' The log goes to the application folder and stays open for the whole calculation;
        ' CargaUnArchivoExpo and EvaluaUnaTemporalidad write to it through IFileLog.
        FileOpen(IFileLog, My.Application.Info.DirectoryPath & "\CAPRA.log", OpenMode.Output, OpenAccess.Write)
        ' Previous risk maps are dropped. The groups are then compacted before the result matrix
        ' is sized, since compaction can lower NumTemporalidades.
        ReDim MapasRiesgo(0)

        'Se compacta las temporalidades
        CompactaTemporalidad()

        'Se crea los resultados abstractos
        Dim rea(NumArchivosExpo, NumTemporalidades) As WELTEZO.LossFunctions.ResultadosAmenaza


        ' Every cell starts as an empty result, so inactive exposure files and skipped groups
        ' still hold an object for CalculaResultadosGeneralesTempo.
        For Expo As Integer = 1 To NumArchivosExpo()
            For Tempo As Integer = 1 To NumTemporalidades()
                rea(Expo, Tempo) = New WELTEZO.LossFunctions.ResultadosAmenaza(0, 0)
            Next
        Next

        'Se crean los campos que se utilizan para generar los archivos compactos de resultados
        Dim TablaCompact As Hashtable = GeneraTablaDBFCompacto()

        'bucle para la primera epoca (existente) segun expocisiones
        PrintLine(IFileLog, "Inicio cálculo", TAB(50), DateAndTime.Timer)
        ' Each active exposure file goes through the same steps. It is loaded into memory and its
        ' risk shapefile is created. Every selected group is evaluated into the in-memory risk
        ' records, and those records are then written with the exposure shapes.
        For I As Integer = 1 To NumArchivosExpo
            If ExpoActiva(I) Then
                RaiseEvent Mensaje("Leyendo archivo de exposición")
                Application.DoEvents()

                mvarExpo = New Shape()    'lee archivo de exposición
                mvarExpo.OpenRead(Exposicion(I))

                Dim SumaValores As New PrimaMultiple()
                PerdidasAcumuladas = CargaUnArchivoExpo(TamMin, SumaValores)
                TodasPerdidasAcumuladas.AddRange(PerdidasAcumuladas)

                PrintLine(IFileLog, "Cargo archivo Expo " & CStr(I), TAB(50), DateAndTime.Timer)
                mvarRiesgo = New Shape

                Dim CadNom As String
                ' Example: an exposure base name edif gives edif_Riesgo for all scenarios, or
                ' edif_Escenario 3 for scenario 3.
                If Escenario = 0 Then
                    CadNom = CStr(Exposicion(I)) & "_Riesgo"
                Else
                    CadNom = CStr(Exposicion(I)) & "_Escenario " & Trim$(CStr(Escenario))
                End If

                ' The risk shapefile must exist before the groups are evaluated, since
                ' EvaluaUnaTemporalidad finds its PF_T and PH_T positions by name.
                CamposDBF = GeneraCamposDBFRiesgo(GeneraTablaDBFRiesgoTemporalidad())
                mvarRiesgo.OpenCreate(CadNom, mvarExpo.ShapeType, CamposDBF)

                'crea registros en RAM
                ReDim mvarRiesgoRAM(mvarExpo.NumRecords)
                ' Each record starts with its feature number in OID and zeros elsewhere, and
                ' EvaluaRiesgoTemporalidad then accumulates into these fields.
                For Num As Integer = 1 To mvarExpo.NumRecords
                    mvarRiesgoRAM(Num) = New DBFRecord(True, mvarRiesgo.NumCampos)
                    mvarRiesgoRAM(Num).Valor(1) = Num
                    For NumCampo As Integer = 2 To mvarRiesgo.NumCampos
                        mvarRiesgoRAM(Num).Valor(NumCampo) = 0
                    Next
                Next

                'Se calcula las PML por temporalidad 
                RaiseEvent Mensaje("Calculando riesgo")
                For Tempo As Integer = 1 To NumTemporalidades
                    ' With ActiveTempo at 0 every group is evaluated. Otherwise only the chosen
                    ' group is, and the others keep empty results.
                    If ActiveTempo = 0 Or ActiveTempo = Tempo Then
                        rea(I, Tempo).Activa = True
                        rea(I, Tempo) = EvaluaUnaTemporalidad(Tempo,
                                                                 TablaCompact, Escenario,
                                                                 TodasPerdidasAcumuladas)
                    Else
                        rea(I, Tempo).Activa = False
                    End If

                    RaiseEvent TerminoAmenaza(CDbl(Tempo) / CDbl(NumTemporalidades) * 100)
                Next

                'Escritura de los archivos de riesgo
                RaiseEvent Mensaje("Escribiendo archivo de riesgo " & CStr(I))
                Application.DoEvents()
                ' Records are written in feature order with each original shape, so risk feature k
                ' matches exposure feature k.
                For IndexR As Integer = 1 To mvarExpo.NumRecords()
                    mvarExpo.LeeRecordSHP(IndexR)
                    mvarRiesgo.AddRecord(mvarRiesgoRAM(IndexR), mvarExpo.RecordSHP)
                    RaiseEvent TerminoEscribirRegistroRiesgo(IndexR / mvarExpo.NumRecords * 100.0)
                Next
                AddMapaRiesgo(mvarRiesgo.FileName)
                mvarRiesgo.Close()
                mvarExpo.Close()    ' 20080916

                PrintLine(IFileLog, "Escribo archivo de riesgo " & CStr(I), TAB(50), DateAndTime.Timer)

                ' The analysis type is set before the metadata is built, and any metadata error
                ' message joins the returned list.
                mvarTipoAnalisis = IIf(Escenario = 0, "Probabilista", "Escenario " & Escenario).ToString()
                TodasPerdidasAcumuladas.AddRange(WriteRiskMetadata())

            End If
            RaiseEvent TerminoProcesarExposicion(CDbl(I) / CDbl(NumArchivosExpo()) * 100)
        Next 'mapa de exposición

        RaiseEvent Mensaje("Cálculo terminado")
        PrintLine(IFileLog, "Cálculo terminado ", TAB(50), DateAndTime.Timer)
        FileClose(IFileLog)

        ' Combined curves and worst scenarios are computed once, after all exposure files have
        ' been processed.
        CalculaResultadosGeneralesTempo(rea)

        Return TodasPerdidasAcumuladas

    End Function

    ''' <summary>
    ''' Out-of-range values, including any value above the current group count, are stored as 0,
    ''' which means all groups. Example: with 3 groups, setting 5 stores 0.
    ''' </summary>
    Public Property ActiveTempo() As Integer
        Get
            Return mvarActiveTempo
        End Get
        Set(ByVal Value As Integer)
            If Value <= 0 Then
                mvarActiveTempo = 0
            ElseIf Value > NumTemporalidades Then
                mvarActiveTempo = 0
            Else
                mvarActiveTempo = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Evalúa el riesgo para una temporalidad específica
    ''' </summary>
    ''' <param name="indexTemp">Indice de temporalidad</param>
    ''' <param name="Escenario">Escenario. Si es cero evalúa todos los escenarios</param>
    ''' <param name="TablaCampos">Tabla con los índices de los campos de los archivos DBF compactos</param>
    ''' <param name="errores">Colección de mensajes de error generados durante el proceso.
    ''' Esta variable es necesaria porque esta función se puede evalar de forma asincrónica</param>
    ''' <remarks></remarks>
    Private Function EvaluaUnaTemporalidad(ByVal indexTemp As Integer,
                                           ByVal TablaCampos As Hashtable,
                                           ByVal Escenario As Integer,
                                           ByRef errores As ArrayList) As ResultadosAmenaza
        ' This empty result is returned when validation fails. The group's fields in the risk file
        ' then keep the zeros set by ComputeRisk, and the messages go to errores.
        Dim Res As New ResultadosAmenaza(0, 0)

        Dim Err As ArrayList = ValidarTemporalidad(indexTemp)

        'Se evalúa riesgo para la temporalidad, se obtiene los resultados y se escribe 
        'el archivo de riesgo

        If Err.Count = 0 Then
            'Se capturan los identificadores de las amenazas, los identificadores de los sistemas
            'estructurales
            Dim IAmenazas() As Integer = New Integer(0) {}
            ' IAmenazas lists the active hazards flagged for this group, and ISA holds the compact
            ' position of each one's SE_ field in the same order, as EvaluaRiesgoTemporalidad
            ' expects.
            Dim ISA() As Integer = New Integer(0) {}
            Dim numame As Integer = 0
            For i As Integer = 1 To NumAmenazas
                If Temporalidad(i, indexTemp) And Peligro(i).Active Then
                    numame += 1
                    ReDim Preserve IAmenazas(numame)
                    ReDim Preserve ISA(numame)
                    IAmenazas(numame) = i
                    ISA(numame) = CInt(TablaCampos("SE_" & DBHazardName(Peligro(i).HazardType)))
                End If
            Next

            RaiseEvent Mensaje("Calculando riesgo para temporalidad " & CStr(indexTemp))

            Application.DoEvents()

            'Se obtiene los índices de las amenazas concernientes a la temporalidad
            Dim IFa As Integer = mvarRiesgo.GetFieldIndex("PF_T" & indexTemp)
            ' PF_T and PH_T give this group's physical and human loss fields; each relative field
            ' sits at the next position.
            Dim IHu As Integer = mvarRiesgo.GetFieldIndex("PH_T" & indexTemp)


            'Se evalúa el riesgo 
            Res = EvaluaRiesgoTemporalidad(IAmenazas, Escenario, ISA, IFa, IHu)

            'Se escribe los resultados en el archivo de bitácora 
            PrintLine(IFileLog, "Evalúo temporalidad " & CStr(indexTemp), TAB(50), DateAndTime.Timer)

        Else
            errores.AddRange(Err)
            PrintLine(IFileLog, "Errores en la temporalidad " & CStr(indexTemp), TAB(50), DateAndTime.Timer)
        End If

        Return Res
    End Function

    ''' <summary>
    ''' Parametriza los nombres de los campos de la base de datos
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DBHazardName(ByVal tipo As TipoAmenaza) As String
        Get
            ' These names make up the SE_ field names required in exposure files, so changing one
            ' changes which field is read. A type not listed here throws.
            Select Case tipo
                Case TipoAmenaza.SISMO
                    Return "SISMO"
                Case TipoAmenaza.VIENTO
                    Return "VIENTO"
                Case TipoAmenaza.DESLIZAMIENTO
                    Return "DESLIZ"
                Case TipoAmenaza.OLEAJE
                    Return "MAREA"
                Case TipoAmenaza.LLUVIAN
                    Return "LLUVIAN"
                Case TipoAmenaza.LLUVIAH
                    Return "LLUVIAH"
                Case TipoAmenaza.VOLCANICA
                    Return "VOLCANC"
                Case TipoAmenaza.TSUNAMI
                    Return "TSUNAMI"
                Case TipoAmenaza.DESLSUP
                    Return "DESLIZS"
                Case TipoAmenaza.DESLLAT
                    Return "DESLIZL"
                Case TipoAmenaza.INUNDACION
                    Return "INUNDA"
                Case TipoAmenaza.SOCAVACION
                    Return "SOCAVA"
                Case TipoAmenaza.VOLCANL
                    Return "VOLCANL"
                Case TipoAmenaza.VOLCANF
                    Return "VOLCANF"
                Case TipoAmenaza.Otros
                    Return "OTROS"
                Case Else
                    Throw New System.IndexOutOfRangeException("Clave de amenaza fuera de rango (desde DBHAzardName)")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored flags of a 1-based hazard; throws outside 1..NumAmenazas.
    ''' </summary>
    Public ReadOnly Property Temporalidades(ByVal numAmenaza As Integer) As Temporalidad
        Get
            If numAmenaza <= 0 Or numAmenaza > NumAmenazas() Then
                Throw New System.IndexOutOfRangeException("Se ha tratado de recuperar la temporalidad asociada a una amenaza que no existe")
            End If

            Return mvarTemporalidades(numAmenaza)
        End Get
    End Property

    ''' <summary>
    ''' A group beyond the hazard's own list reads False, which lets lists of different lengths be
    ''' treated as one matrix. A hazard index out of range throws.
    ''' </summary>
    Public ReadOnly Property Temporalidad(ByVal numAmenaza As Integer,
                                          ByVal numTemporalidad As Integer) As Boolean
        Get
            If numAmenaza <= 0 Or numAmenaza > NumAmenazas() Then
                Throw New System.IndexOutOfRangeException("Se ha tratado de recuperar la temporalidad asociada a una amenaza que no existe")
            End If

            If numTemporalidad > mvarTemporalidades(numAmenaza).Count Then
                Return False
            End If

            Return mvarTemporalidades(numAmenaza).Item(numTemporalidad)
        End Get

    End Property

    ''' <summary>
    ''' Length of the longest hazard flag list, and 0 when there are none. Example: lists of 2 and 3
    ''' flags give 3.
    ''' </summary>
    Public ReadOnly Property NumTemporalidades() As Integer
        Get
            If mvarTemporalidades Is Nothing Then
                Return 0
            End If

            Dim Num As Integer = 0
            For Index As Integer = 1 To NumAmenazas()
                Num = Math.Max(mvarTemporalidades(Index).Count, Num)
            Next

            Return Num
        End Get

    End Property

    Public ReadOnly Property PoligonoReductor() As String
        Get
            Return mvarNombrePolReductor
        End Get
    End Property

    Public ReadOnly Property NumMicroZonasSismicas() As Integer
        Get
            If MicroZona Is Nothing Then
                Return 0
            End If
            Return UBound(MicroZona)
        End Get
    End Property

    Public ReadOnly Property NumVulnera() As Integer
        Get
            If Vulnerabilidad Is Nothing Then
                Return 0
            End If
            Return UBound(Vulnerabilidad)
        End Get
    End Property

    ''' <summary>
    ''' Counts equal UBound because slot 0 is unused; a list that was never allocated counts as 0.
    ''' </summary>
    Public ReadOnly Property NumAmenazas() As Integer
        Get
            If Peligro Is Nothing Then
                Return 0
            End If
            Return UBound(Peligro)
        End Get
    End Property

    Public ReadOnly Property NumArchivosExpo() As Integer
        Get
            If Exposicion Is Nothing Then
                Return 0
            End If
            Return UBound(Exposicion)
        End Get
    End Property

    Public ReadOnly Property NumArchivosRiesgo() As Integer
        Get
            If MapasRiesgo Is Nothing Then
                Return 0
            End If
            Return UBound(MapasRiesgo)
        End Get
    End Property

    Public ReadOnly Property NumMapasVectoriales() As Integer
        Get
            If MapasBaseVect Is Nothing Then
                Return 0
            End If
            Return UBound(MapasBaseVect)
        End Get
    End Property

    Public ReadOnly Property NumMapasRaster() As Integer
        Get
            If MapasBaseRast Is Nothing Then
                Return 0
            End If
            Return UBound(MapasBaseRast)
        End Get
    End Property

    Public Property FileName As String
        Get
            Return mvarFileName
        End Get
        Set(value As String)
            mvarFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Results of the last ComputeRisk; Clear replaces them with an empty object.
    ''' </summary>
    Public ReadOnly Property ResultadosRiesgo As ResultadosCapra
        Get
            Return Resultados
        End Get
    End Property


End Class
