' Builds and queries seismic hazard results stored in per-period binary ".bN" files next to the
' model data file, and checks the model before and after computation. GetHazardGrids reads one
' time frame from every period file into the mvarMapGrids cache, indexed by period and intensity
' point. ComputeHazardGrd, GetProbabilities and the two fixed-level interpolation functions all
' read through that cache, so each first calls GetHazardGrids with its time frame.
' ValidateCanCreateHazardMaps checks those files against the size their layout implies, and
' ComputeHazardGrd returns Nothing while it reports any problem. The other validation routines
' collect readable messages in ArrayLists, and SetNotSave clears the change flags on the model and
' its parts.
Option Strict Off

Imports System.IO
Imports System.Xml.Serialization
Imports Crisis.Geometry
Imports Crisis2008.NewAttenuation
Imports Crisis2008.NewSourceGeometry
Imports WELTEZO.SiteEffects
Imports WELTEZO.FileTypes
Partial Public Class HazardModel



#Region "IO"
#Region "Identificador"

    ''' <summary>
    ''' Run title; ValidateData reports an error when it is blank or only spaces.
    ''' </summary>
    Private mvarTITGEN As String 'Título campaña
    ''' <summary>
    ''' Model data file path; GetHazardGrids drops its extension and appends ".b" plus the period
    ''' number to find each result file.
    ''' </summary>
    Private mvarSFILE As String
#End Region
#Region "Model parametes"




#End Region
#Region "References to Objects External to the Hazard Model"
    ''' <summary>
    ''' Excluded from XML serialization, so it has to be assigned after loading; SetNotSave
    ''' dereferences it and CityList without a Nothing check.
    ''' </summary>
    <XmlIgnore()> Public Mapa As Mapita        ' Mapa del Modelo
    <XmlIgnore()> Public CityList As Lista
#End Region


#End Region
#Region "Compute Hazard Maps"
    ''' <summary>
    ''' Cleared by SetNotSave together with the flags of every region, spectral ordinate,
    ''' attenuation model, map, grid and city list.
    ''' </summary>
    Private mvarHasChanged As Boolean  'True cuando los datos han sido modificados
    ''' <summary>
    ''' Cache of result grids indexed (period, intensity point) from 1; index 0 in both dimensions
    ''' stays unused. It holds one time frame at a time and is refilled by GetHazardGrids.
    ''' </summary>
    Private mvarMapGrids(,) As WELTEZO.FileTypes.ModGRN


    ''' <summary>
    ''' Builds a grid over the computational grid for one period and time frame. At each node it
    ''' interpolates the stored values against log intensity. With fixedProbability, Level is a
    ''' probability and each node gets an intensity (AInterpola); otherwise Level is an intensity
    ''' and each node gets a probability (Acte). The grid's upper and lower Z limits are set to the
    ''' largest and smallest node results.
    ''' </summary>
    Public Function ComputeHazardGrd(ByVal numPeriod As Integer, ByVal numTimeFrame As Integer, ByVal Level As Double, _
                                     ByVal fixedProbability As Boolean, Optional ByVal fileName As String = "") As ModGRN

        ''..... Calcula el grid de peligro para el setPeriod y Timeframe, Nf dados.
        ''..... Dice si hay que interpolar en probabilidad o en intensidad
        ''..... Si el fichero de salida es vacío, no crea el fichero grid
        Dim mapaPeligro As ModGRN
        Dim ni(,) As Integer
        Dim res As Double, ZMAX As Double, ZMIN As Double
        Dim ii As Integer, jj As Integer
        Dim z() As Double, Im() As Double
        Dim i As Integer, j As Integer, k As Integer, kk As Integer

        ' Returns Nothing with no grid nodes, with any result-file problem, or with a period or
        ' time frame outside 1..count, so indexing into the cache below stays in range.
        If NumGridNodes() = 0 Or ValidateCanCreateHazardMaps.Count > 0 Or numPeriod < 1 Or numPeriod > Me.NumPeriods Or numTimeFrame < 1 Or numTimeFrame > Me.NumTimeFrames Then Return Nothing

        ' Fills mvarMapGrids for this time frame unless that time frame is already loaded.
        GetHazardGrids(numTimeFrame)


        mapaPeligro = New ModGRN(WELTEZO.FileTypes.Enumeraciones.TipoVariable.Peligrosidad, ComputationalGrid.Nx, ComputationalGrid.Ny, _
                ComputationalGrid.Loi, ComputationalGrid.Lof, ComputationalGrid.Lai, ComputationalGrid.Laf, 0, 0)


        ' Receives the bin index that the interpolation reports for each node; it is not used
        ' after the loop.
        ReDim ni(ComputationalGrid.Nx, ComputationalGrid.Ny)
        ' Sentinels beyond any real value, so the first node result replaces both extremes.
        ZMIN = 1.0E+20
        ZMAX = -1.0E+20
        For ii = 1 To ComputationalGrid.Nx
            For jj = 1 To ComputationalGrid.Ny
                ' Sized NumIntensityPoints + 1 because the interpolation arrays are read from
                ' index 1.
                ReDim z(NumIntensityPoints), Im(NumIntensityPoints)
                For k = 1 To NumIntensityPoints
                    ' Interpolation is done in natural-log intensity, so intensity levels must be
                    ' positive.
                    Im(k) = Math.Log(Me.Ospec(numPeriod).IntensityLevel(k, NumIntensityPoints))
                    z(k) = mvarMapGrids(numPeriod, k).GetZ(ii, jj)
                Next
                If fixedProbability Then
                    'Interpolamos para obtener la intensidad
                    res = Interpolation.AInterpola(Im, z, NumIntensityPoints, Level, ni(ii, jj))
                Else 'Para probabilidad entonces interpolamos probabilidad
                    res = Interpolation.Acte(Im, z, NumIntensityPoints, Level, ni(ii, jj))
                End If
                mapaPeligro.SetZValue(ii, jj, res)
                ZMIN = Math.Min(res, ZMIN)
                ZMAX = Math.Max(res, ZMAX)
            Next jj
        Next ii

        mapaPeligro.SetZhi(ZMAX)
        mapaPeligro.SetZlo(ZMIN)

        ' An empty file name returns the grid without writing it.
        If fileName <> "" Then
            mapaPeligro.WriteToFile(fileName)
        End If


        Return mapaPeligro
    End Function

    ''' <summary>
    ''' Loads, for time frame nTf, the value at every node and intensity point of every period from
    ''' its ".bN" file. Each file holds, node after node (x outer, y inner), NumTimeFrames blocks of
    ''' NumIntensityPoints 4-byte singles. If nTf equals the time frame last loaded, nothing is
    ''' read, so changes to the files or counts are not seen until a different time frame is
    ''' requested.
    ''' </summary>
    Public Sub GetHazardGrids(ByVal nTf As Integer)
        Dim pFile As String
        Dim iPer As Integer, iInt As Integer
        Dim iNx As Integer, iNy As Integer
        Dim nMaps As Integer
        Dim AddOffset As Long
        Dim i As System.IO.BinaryReader
        Dim buffdata As IO.FileStream

        If Me.mvarCurrentNTf = nTf Then Exit Sub
        ' Discards the previous cache before reading; if a file fails to open, mvarCurrentNTf is
        ' left unchanged and the next call starts again.
        ReDim mvarMapGrids(Me.NumPeriods, Me.NumIntensityPoints)


        For iPer = 1 To Me.NumPeriods
            For iInt = 1 To Me.NumIntensityPoints
                mvarMapGrids(iPer, iInt) = New ModGRN(WELTEZO.FileTypes.Enumeraciones.TipoVariable.Peligrosidad, ComputationalGrid.Nx, ComputationalGrid.Ny, _
                ComputationalGrid.Loi, ComputationalGrid.Lof, ComputationalGrid.Lai, ComputationalGrid.Laf, 0, 0)
            Next iInt
            ' The file name is the model data file without its extension plus ".b" and the
            ' period number, for example "model.b3".
            pFile = Text.QuitaExtension(mvarSFILE) & ".b" & Trim(iPer)

            ' Opened read-only with read sharing, so other readers of the same result file are not
            ' blocked.
            buffdata = New IO.FileStream(pFile, FileMode.Open, FileAccess.Read, FileShare.Read)
            'abro el buffer
            i = New BinaryReader(buffdata)
            Try


            ' Bytes per node record: every time frame's intensity values at 4 bytes each.
            nMaps = Me.NumTimeFrames * Me.NumIntensityPoints
            AddOffset = nMaps * 4
            For iNx = 1 To ComputationalGrid.Nx
                For iNy = 1 To ComputationalGrid.Ny
                    ' Example with Ny = 10, 2 time frames and 20 intensity points: a record is 160
                    ' bytes, and node (2, 3) starts at ((1 × 10) + 2) × 160 = 1920.
                    buffdata.Position = ((iNx - 1) * ComputationalGrid.Ny + iNy - 1) * AddOffset
                    ' Skips earlier time frames within the node record; in the example, nTf = 2
                    ' adds 20 × 4 = 80, giving position 2000.
                    buffdata.Position += (nTf - 1) * Me.NumIntensityPoints * 4

                    ' The NumIntensityPoints singles of one time frame are contiguous, so they are
                    ' read in order with no further seeking.
                    For iInt = 1 To Me.NumIntensityPoints
                        mvarMapGrids(iPer, iInt).SetZValue(iNx, iNy, i.ReadSingle)
                    Next iInt
                Next iNy
            Next iNx
            Finally
                ' Runs even when a read fails, so the file handle is released before the exception
                ' leaves the method.
                buffdata.Close()
                i.Close()
            End Try
        Next iPer
        ' Recorded only after all periods load, which is what lets the early exit above skip a
        ' repeated request.
        Me.mvarCurrentNTf = nTf
    End Sub
    ''' <summary>
    ''' Checks that each period's result file exists and has exactly the size GetHazardGrids
    ''' expects. Example: 20 intensity points, 2 time frames and a 50 × 40 grid need 20 × 2 × 50 ×
    ''' 40 × 4 = 320000 bytes. An empty list means hazard maps can be built.
    ''' </summary>
    Public Function ValidateCanCreateHazardMaps() As ArrayList
        Dim iPer As Integer
        Dim pfile As String
        Dim fileSize As Long
        Dim str As String

        Dim errores As New ArrayList
        str = Me.DataFileWithoutExtension

        fileSize = Me.NumIntensityPoints * Me.NumTimeFrames * ComputationalGrid.Nx * ComputationalGrid.Ny * 4
        For iPer = 1 To Me.NumPeriods
            pfile = str & ".b" & Trim(iPer)
            If Not My.Computer.FileSystem.FileExists(pfile) Then
                errores.Add("File " & pfile & " does not exist")
            Else
                If My.Computer.FileSystem.GetFileInfo(pfile).Length <> fileSize Then
                    errores.Add("Although file " & pfile & " exists, it does not have the right size")
                End If
            End If
        Next iPer
        Return errores
    End Function

    ''' <summary>
    ''' Returns the stored value at each intensity point for one site, period and time frame, in an
    ''' array indexed from 1. On a mesh grid the value is bilinearly interpolated at the site. On a
    ''' site list the nearest listed site's value is returned as is.
    ''' </summary>
    Public Function GetProbabilities(ByVal Site As PointType, ByVal numPeriod As Integer, ByVal numTimeFrame As Integer) As Double()
        ' Leemos las probabilidades de los ficheros
        Dim IndexForSite As Integer
        Dim iInt As Integer
        Dim res() As Double


        'Leo el grid de Hazard y obtengo 
        GetHazardGrids(numTimeFrame)

        'Leo las probabilidades

        If ComputationalGrid.TipoSites = Crisis2008.Enumeraciones.Enumeraciones.TipoSitios.Lista Then
            ' List sites are stored as a grid of NumSites x 1, so the nearest listed site is
            ' used with column 1. There is no limit on how far away it may be.
            IndexForSite = ComputationalGrid.Site_List.ClosestSiteIndex(Site)
        End If

        ' Index 0 stays unused, which matches the 1-based arrays the interpolation routines take.
        ReDim res(Me.NumIntensityPoints)
        For iInt = 1 To Me.NumIntensityPoints
            If ComputationalGrid.TipoSites = Crisis2008.Enumeraciones.Enumeraciones.TipoSitios.Malla Then
                res(iInt) = mvarMapGrids(numPeriod, iInt).GetZValue(Site, WELTEZO.FileTypes.TipoInterpolacion.Bilineal)

            Else
                ' Column 1 because list grids have a single column; the row is the nearest site
                ' found above.
                res(iInt) = mvarMapGrids(numPeriod, iInt).GetZ(IndexForSite, 1)
            End If
        Next


        Return res

    End Function


#End Region


#Region "Methods to validate the hazzard model"

    ''' <summary>
    ''' Reports every region whose magnitude range falls outside the valid range of any GMPE it
    ''' uses. Index 0 of Imo is the region's general model and indices 1..Npolate are its
    ''' attenuation polygons, so all are checked. Separately, each GMPE is flagged when the
    ''' integration distance exceeds its valid distance.
    ''' </summary>
    Public Function ValidateGMPERange() As ArrayList

        Dim returnArray As New ArrayList
        Dim pRegion As Integer, pInd As Integer, gmpe As Integer
        Dim errHead As String
        For pRegion = 1 To Me.NumRegions("", False)
            errHead = "Region " & pRegion & ",  " & Me.Reg(pRegion).NombreReg & ": "
            For pInd = 0 To Me.Reg(pRegion).Npolate
                gmpe = Me.Reg(pRegion).Imo(pInd)
                If Me.Reg(pRegion).MinimumMagnitude < AttMod(gmpe).MinimumValidMagnitude Then returnArray.Add(errHead & _
                    "The minimum magnitude in the region is smaller than the minimum valid magnitude of GMPE " & AttMod(gmpe).UserName & " (" & _
                    Me.Reg(pRegion).MinimumMagnitude & " < " & AttMod(gmpe).MinimumValidMagnitude & ")")
                If Me.Reg(pRegion).MaximumMagnitude > AttMod(gmpe).MaximumValidMagnitude Then returnArray.Add(errHead & _
                    "The maximum magnitude in the region is larger than the maximum valid magnitude of GMPE " & AttMod(gmpe).UserName & " (" & _
                    Me.Reg(pRegion).MaximumMagnitude & " > " & AttMod(gmpe).MaximumValidMagnitude & ")")
            Next pInd
        Next pRegion
        For pInd = 1 To Me.NumAttModels
            ' One kilometre of slack: with a valid distance of 500, Rmax = 501 passes and 501.5 is
            ' reported.
            If Me.MaximumIntegrationDistance > AttMod(pInd).MaximumValidDistance + 1.0 Then returnArray.Add("The integration distance Rmax is greater than the maximum valid distance of GMPE " & _
                                   AttMod(pInd).UserName & " (" & _
                                   Me.MaximumIntegrationDistance & " > " & AttMod(pInd).MaximumValidDistance & ")")
        Next
        Return returnArray
    End Function
#End Region

#Region "Interpolation"

    ''' <summary>
    ''' Reads the site's values, builds log intensity levels for the period, and returns the
    ''' intensity at which the stored curve reaches the given probability level. Nbin is passed by
    ''' reference to the interpolation routine and carries its result back to the caller.
    ''' </summary>
    Public Function GetIntensityForFixedProbability(ByVal site As PointType, ByVal level As Double, ByVal numPeriod As Integer, _
                                        ByVal numTimeFrame As Integer, ByRef Nbin As Integer) As Double
        ' Devuelve el nivel de intensidad para un nivel de probabilidad fijado.
        Dim ConditionalProbability() As Double
        Dim IntensityLevels() As Double
        Dim iInt As Integer


        'Leo las probabilidades
        ConditionalProbability = Me.GetProbabilities(site, numPeriod, numTimeFrame)
        ReDim IntensityLevels(Me.NumIntensityPoints)
        For iInt = 1 To Me.NumIntensityPoints
            IntensityLevels(iInt) = Math.Log(Me.Ospec(numPeriod).IntensityLevel(iInt, Me.NumIntensityPoints))
        Next
        ' Interpolamos
        GetIntensityForFixedProbability = Interpolation.AInterpola(IntensityLevels, ConditionalProbability, Me.NumIntensityPoints, level, Nbin)

    End Function


    ''' <summary>
    ''' Same inputs as GetIntensityForFixedProbability, but Level is an intensity and the value
    ''' returned is interpolated from the stored curve at that intensity by Acte.
    ''' </summary>
    Public Function GetProbabilityForFixedIntensity(ByVal site As PointType, ByVal level As Double, ByVal numPeriod As Integer, _
                                                    ByVal numTimeFrame As Integer, ByRef Nbin As Integer) As Double
        ' Devuelve la probabilidad para un nivel de intensidad fijado.
        Dim ConditionalProbability() As Double
        Dim IntensityLevels() As Double
        Dim iInt As Integer


        'Leo las probabilidades
        ConditionalProbability = Me.GetProbabilities(site, numPeriod, numTimeFrame)
        ReDim IntensityLevels(Me.NumIntensityPoints)
        For iInt = 1 To Me.NumIntensityPoints
            IntensityLevels(iInt) = Math.Log(Me.Ospec(numPeriod).IntensityLevel(iInt, Me.NumIntensityPoints))
        Next
        ' Interpolamos
        GetProbabilityForFixedIntensity = Interpolation.Acte(IntensityLevels, ConditionalProbability, Me.NumIntensityPoints, level, Nbin)

    End Function




#End Region

#Region "Data for site effects"
    ''' <summary>
    ''' Site-effects grid files in search order; each entry is turned into a path with ToString.
    ''' </summary>
    Private mvarSiteEffects As ArrayList


    ''' <summary>
    ''' Opens each site-effects grid in list order and returns the first that contains the site.
    ''' Grids that do not contain it are closed; the returned grid is left open, so the caller must
    ''' close it. Returns Nothing when no grids are configured or none contains the site.
    ''' </summary>
    Public Function SiteEffectsGridForSite(ByVal Site As PointType) As MallaEfectosSitioSismo

        'Para cada Malla buscamos una que contenga al sitio
        If Me.NumSiteEffectsGrids <= 0 Then Return Nothing


        For Each Fich In Me.mvarSiteEffects
            Dim pMalla As New MallaEfectosSitioSismo
            pMalla.OpenRead(Fich.ToString)


            'Una vez leida  tomamos el vector de probabilidades
            If pMalla.ContainsSite(Site) Then Return pMalla
            pMalla.Close()


        Next

        Return Nothing

    End Function
#End Region

#Region "Write Routines"
    ''' <summary>
    ''' Deletes each period's result file, named the same way ValidateCanCreateHazardMaps looks for
    ''' it; missing files are skipped.
    ''' </summary>
    Public Sub DeleteBFiles()
        Dim iPer As Integer
        Dim file As String

        For iPer = 1 To Me.NumPeriods
            file = Me.DataFileWithoutExtension & ".b" & CStr(iPer)
            If IO.File.Exists(file) Then IO.File.Delete(file)
        Next iPer
    End Sub
#End Region
#Region "GrillaCalculo"
    ''' <summary>
    ''' Obtiene el fichero absoluto a partir de uno relativo al del modelo
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAbsoluteFileName(ByVal fileName As String) As String
        ' Rooted paths are returned unchanged; otherwise "sites.txt" becomes DataFilePath &
        ' "\sites.txt".
        If IO.Path.IsPathRooted(fileName) Then
            Return fileName
        Else
            Return DataFilePath & "\" & fileName
        End If
    End Function
#End Region


    ''' <summary>
    ''' Marks the model and all its parts as unchanged. Regions, spectral ordinates and attenuation
    ''' models are walked by their 1-based counts, and Mapa, ComputationalGrid and CityList must all
    ''' be set.
    ''' </summary>
    Public Sub SetNotSave()
        Dim pInd As Integer

        Me.mvarHasChanged = False

        For pInd = 1 To Me.NumRegions("", False)
            Me.Reg(pInd).HasChanged = False
        Next
        For pInd = 1 To Me.NumPeriods
            Me.mvarOspec(pInd).HasChanged = False
        Next
        For pInd = 1 To Me.NumAttModels
            Me.AttMod(pInd).HasChanged = False
        Next
        Me.Mapa.HasChanged = False
        Me.ComputationalGrid.HasChanged = False
        Me.CityList.HasChanged = False
    End Sub


#Region "Validate"
    ''' <summary>
    ''' Collects every consistency problem that would prevent a hazard run, as readable messages,
    ''' without stopping at the first. It covers the title and counts, source geometry, attenuation
    ''' assignment and validity, spectral ordinates, integration distance, seismicity per time
    ''' frame, and region coherence. It also checks the computational grid and the site-effects
    ''' grids. An empty list means the data are complete.
    ''' </summary>
    Public Function ValidateData() As ArrayList
        'CONSISTENCIA DE DATOS PARA PODER OBTENER PELIGROSIDAD

        Dim aL As New ArrayList
        Dim returnArray As New ArrayList
        Dim s() As String
        'Validaciones del Hazard Model

        If Trim(Me.mvarTITGEN) = "" Then aL.Add(" There is not name of the run")

        If Me.NumRegions("", False) < 1 Then aL.Add(" There are no seismic sources")
        If Me.NumAttModels < 1 Then aL.Add("There are no attenuation models")
        If Me.NumPeriods < 1 Then aL.Add("The number of spectral ordinates must be at least one")
        If Me.NumTimeFrames < 1 Then aL.Add("The number of time frames must be at least one")
        If Me.NumIntensityPoints < 2 Then aL.Add("The number of levels of intensity for which seismic hazard will be computed, must be at least 2")
        Dim pFuente As Integer
        Dim pPoli As Integer
        Dim pGMPE As Integer
        Dim lcReg As ArrayList
        For pFuente = 1 To Me.NumRegions("", False)
            lcReg = New ArrayList
            lcReg = Me.Reg(pFuente).ValidateGeometry
            If lcReg.Count > 0 Then
                aL.Add("Source " & pFuente & "  " & Me.Reg(pFuente).NombreReg)
                aL.AddRange(lcReg)

            End If
        Next
        Dim strError As String
        'Validaciones de las regiones
        'validamos que exista un modelo general de atenuación
        For pFuente = 1 To Me.NumRegions("", False)
            ' Imo(0) is the region's general attenuation model; a value of 0 or less means none is
            ' assigned.
            If Me.Reg(pFuente).Imo(0) <= 0 Then
                aL.Add("There is not a general attenuation model assigned to source " & pFuente)
            End If
            For pPoli = 1 To Me.Reg(pFuente).Npolate
                If Me.Reg(pFuente).AttenuationPolygon(pPoli).Nver < 3 Then aL.Add("Attenuation polygon " & pPoli & " in region " & Me.Reg(pFuente).NombreReg & " has less than 3 vertex")
                ' Polygon models must be valid 1-based indices into AttMod; general models are
                ' only checked for being positive.
                If Me.Reg(pFuente).Imo(pPoli) <= 0 Or Me.Reg(pFuente).Imo(pPoli) > NumAttModels Then aL.Add("Attenuation polygon " & pPoli & " in region " & Me.Reg(pFuente).NombreReg & " has not been assigned a valid attenuation model")
            Next pPoli
        Next pFuente

        '   Consistencia y datos mínimos del atenuador 
        Dim errores As ArrayList
        Dim p As Integer
        For pGMPE = 1 To Me.NumAttModels
            errores = New ArrayList
            errores = Me.AttMod(pGMPE).Validate
            ' Period and dimension checks run only for a model whose own validation passed, since
            ' those checks call into the model.
            If errores.Count > 0 Then
                For p = 0 To errores.Count - 1
                    aL.Add(errores.Item(p).ToString)
                Next
            Else
                For p = 1 To Me.NumPeriods
                    If Not Me.AttMod(pGMPE).IsValidPeriod(Me.Ospec(p).T) Then
                        aL.Add("Period " & Me.Ospec(p).T & " is not valid for attenuation model " & Me.AttMod(pGMPE).UserName & " (class " & AttMod(pGMPE).ToString & ")")
                        aL.Add("For this attenuation model, period must be between " & AttMod(pGMPE).MinValidPeriod & " and " & AttMod(pGMPE).MaxValidPeriod)
                    End If
                Next
                ' Every model's physical dimension is compared with model 1's, so all models must
                ' share one dimension.
                If Not CType(Me.AttMod(pGMPE), AttenuationInterfaces.IInnerAttenuationModel).PhysicalDimension.Equals(CType(Me.AttMod(1), AttenuationInterfaces.IInnerAttenuationModel).PhysicalDimension) Then
                    aL.Add("Dimension of attenuation model " & pGMPE & " (" & CType(Me.AttMod(pGMPE), AttenuationInterfaces.IInnerAttenuationModel).PhysicalDimension.name & ") is not compatible with that of attenuation model 1 (" & CType(Me.AttMod(1), AttenuationInterfaces.IInnerAttenuationModel).PhysicalDimension.name & ")")
                End If
            End If
        Next
        'CONSISTENCIA DE LAS ORDENADAS ESPECTRALES

        For pFuente = 1 To NumPeriods
            Dim lista As ArrayList = Me.mvarOspec(pFuente).IsValid
            For p = 1 To lista.Count
                aL.Add("Errors in spectral ordinate " & pFuente & ": " & lista(p - 1).ToString)
            Next p
        Next pFuente
        If Me.mvarRMAX = 0 Then aL.Add("The parameter controlling the spatial integration process can´t be zero")

        Dim lc As New ArrayList
        For pFuente = 1 To Me.NumRegions("", False)
            lc = Me.Reg(pFuente).ValidateSeismicity(Me.TimeFrames)
            If lc.Count > 0 Then
                For Each strError In lc
                    aL.Add("Region " & pFuente & ": " & strError)
                Next strError
            End If
        Next pFuente


        'Consistencia de las regiones: ¿Hay sismicidad para ese GMPE y ese rango de periodos?
        '¿Tiene la misma dimensión física que  el atenuador general de esa región?
        For pFuente = 1 To Me.NumRegions("", False)
            errores = New ArrayList
            errores = Me.Reg(pFuente).CheckCoherencyGeometrySeismicityAttenuation(Me.AttMod)
            For p = 1 To errores.Count
                aL.Add("Region " & pFuente & ": " & errores(p - 1).ToString)
            Next
        Next

        'Consitencia del grid de cálculo
        ReDim s(0)
        ' The loop below starts at 1, so element 0 of the grid's result is never reported.
        s = Me.ComputationalGrid.Validate()
        For p = 1 To UBound(s)
            aL.Add(s(p))
        Next

        'Consistencia de los ficheros para efectos locales
        For Each Fich In Me.mvarSiteEffects

            ' Structural errors are checked first; the grid is opened to compare periods only when
            ' there are none.
            Dim errors = WELTEZO.SiteEffects.MallaEfectosSitioSismo.Validate(Fich.ToString)

            If errors.Count > 0 Then
                aL.Add("Errors in site effects grid " & Fich.ToString)
                For pError = 1 To errors.Count
                    aL.Add("  " & errors.Item(pError - 1).ToString)
                Next pError
            Else
                Dim aMs As New MallaEfectosSitioSismo
                aMs.OpenRead(Fich.ToString)
                'Verificamos que los periodos estén dentro del rango
                For p = 1 To Me.NumPeriods
                    ' Each model period must lie between the grid's first and last period,
                    ' Periodo(1) and Periodo(NumPeriodos); values outside that span are reported.
                    If Me.Periods(p) < aMs.Periodo(1) Then aL.Add("Period " & p & " = " & Me.Periods(p) & " is smaller than the minimum period of site-effects grid " & Fich.ToString & " (" & aMs.Periodo(1) & ")")
                    If Me.Periods(p) > aMs.Periodo(aMs.NumPeriodos) Then aL.Add("Period " & p & " = " & Me.Periods(p) & " is larger than the maximum period of site-effects grid " & Fich.ToString & " (" & aMs.Periodo(aMs.NumPeriodos) & ")")
                Next

                'Cerramos la malla
                aMs.Close()
            End If
        Next

        Return aL

    End Function

#End Region

End Class
