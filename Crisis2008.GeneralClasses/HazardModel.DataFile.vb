' Persists a HazardModel to disk in two forms: a line-oriented text data file written with the VB
' file-number I/O functions, and an XML image built as an HMXml graph and handled by
' XmlSerializer. SaveDataFile writes its sections in a fixed order: flags, title, counts, spectral
' ordinates, time frames, grid, attenuation models, regions, map, cities and site effects. A
' reader must consume them in that same order. ReadDataFile picks a reader from the first line's
' format marker, then records whether a companion .b1 file exists. Both save paths refuse to write
' when checkIfB1Exists is set and that .b1 file is present, and on success they call SetNotSave
' and clear IsElaborationCompleted.
Imports Crisis.Geometry
Imports System.Xml.Serialization

Partial Public Class HazardModel

#Region "Data Fields for Serialization"
    ''' <summary>
    ''' Set by ReadDataFile: True only when the read reported no errors and the .b1 file beside the
    ''' data file could be opened and closed.
    ''' </summary>
    Private mvarB1Present As Boolean
    ''' <summary>
    ''' Output flags stored as Short; SaveDataFile writes them as numbers, and ExportToXml turns any
    ''' nonzero value into True.
    ''' </summary>
    Private mvarFILEGRA As Short
    Private mvarFILEFUE As Short
    Private mvarFILERES As Short
    Private mvarFILESMX As Short
    Private mvarFILEMAP As Short

#End Region

#Region "Xml Serializable Fields"

#End Region

#Region "Additional Data Fields Not Serialized"
    ''' <summary>
    ''' SaveDataFile writes indices 1 through 5 only; index 0 is not written.
    ''' </summary>
    Private mvarMapReturnPeriods() As Double 'Return periods for the hazard map
#End Region

    ''' <summary>
    ''' Returns "" on success, otherwise the reason nothing was written or the exception text. With
    ''' allowSaveInvalidModel False, any ValidateData error blocks the save.
    ''' </summary>
    Public Function SaveDataFile(checkIfB1Exists As Boolean, Optional allowSaveInvalidModel As Boolean = True) As String
        'Salva a fichero de datos
        Dim archivo As String
        Dim NF As Integer
        Dim ExcepMessage As String

        ' Checked before any file is opened, so a refused save leaves the existing data file
        ' untouched.
        If checkIfB1Exists Then
            Dim b1name = DataFileWithoutExtension + ".b1"
            If IO.File.Exists(b1name) Then
                Return "File cannot be saved because an elaboration has already been made with file " + DataFile
            End If
        End If

        If Not allowSaveInvalidModel Then
            Dim errors = ValidateData()
            If errors.Count > 0 Then
                ' Each error is trimmed and indented two spaces on its own line, so errors " bad a
                ' " and "b" give the header, then "  bad a" and "  b".
                Dim errorMessage = "The model has the following errors, so it cannot be saved:" & ControlChars.NewLine
                For Each linea As String In errors
                    errorMessage = errorMessage & "  " & linea.Trim & ControlChars.NewLine
                Next
                Return errorMessage
            End If
        End If

        archivo = DataFile
        NF = FreeFile()
        Try
            ' OpenMode.Output replaces whatever the file held.
            FileOpen(NF, archivo, OpenMode.Output)
            ' The "CRISIS2012" marker in this header is what ReadDataFile looks for to choose
            ' Read2012DataFile.
            PrintLine(NF, "[CRISIS2012 format. Be careful when editing this file by hand]")
            ' WriteLine separates the fields with commas and quotes strings; the order of these
            ' thirteen values is the layout the reader expects.
            WriteLine(NF, mvarFILERES, mvarFILEGRA, mvarFILEFUE, ComputationalGrid.TipoSites, mvarFILESMX, mvarFILEMAP, HazardMeasure, mvarMapReturnPeriods(1), mvarMapReturnPeriods(2), mvarMapReturnPeriods(3), mvarMapReturnPeriods(4), mvarMapReturnPeriods(5), DisaggregationDistance)
            PrintLine(NF, TitGen)
            ' Counts are written before the sections they size, so a reader knows how many records
            ' follow.
            WriteLine(NF, NumRegions(), NumAttModels, NumPeriods, NumIntensityPoints, NumTimeFrames)
            ' Write puts period, Amin and Amax on one line as delimited fields, and PrintLine
            ' appends Units unquoted and ends the line.
            For k = 1 To NumPeriods
                Write(NF, mvarOspec(k).T)
                Write(NF, mvarOspec(k).Amin)
                Write(NF, mvarOspec(k).Amax)
                PrintLine(NF, Units)
            Next
            WriteLine(NF, mvarRMAX, mvarFACT_MIN, mvarDIST_MIN)
            ' All but the last time frame use Write to stay on one line, and the final WriteLine
            ' ends it; with NumTimeFrames = 1 the loop is skipped and only TF(1) is written.
            For i = 1 To NumTimeFrames - 1
                Write(NF, Me.TF(i))
            Next 'i
            WriteLine(NF, Me.TF(NumTimeFrames))
            ' A grid writes its origin, spacing and counts; any other site type writes only the
            ' site list's file name.
            If ComputationalGrid.TipoSites = Enumeraciones.Enumeraciones.TipoSitios.Malla Then
                WriteLine(NF, ComputationalGrid.Loi, ComputationalGrid.Lai, ComputationalGrid.Dlo, ComputationalGrid.Dla, ComputationalGrid.Nlo, ComputationalGrid.Nla)
            Else
                PrintLine(NF, ComputationalGrid.Site_List.FileName)
            End If
            ' Polygon count, then for each polygon its vertex count and its vertices, all 1-based.
            WriteLine(NF, ComputationalGrid.NPolGrid)
            For ip = 1 To ComputationalGrid.NPolGrid
                WriteLine(NF, ComputationalGrid(ip).Nver)
                For kp = 1 To ComputationalGrid(ip).Nver
                    WriteLine(NF, ComputationalGrid(ip).Vertice(kp).x, ComputationalGrid(ip).Vertice(kp).y)
                Next
            Next
            ' Each model gives its user name, its ToString text, then one name,value line per
            ' parameter with the value written as text.
            For imod = 1 To NumAttModels
                PrintLine(NF, AttMod(imod).UserName)
                PrintLine(NF, AttMod(imod).ToString)
                For Each par As Parametros.Interfases.IParameter In AttMod(imod).getParameters
                    WriteLine(NF, par.Name, par.Value.ToString)
                Next

            Next
            For k = 1 To NumRegions()
                PrintLine(NF, Reg(k).NombreReg)
                ' The fields are joined with commas by hand, so unlike WriteLine the class names
                ' are not quoted; Imo(0) is the region's general attenuation model, and the empty
                ' PrintLine ends the line.
                Print(NF, Reg(k).SeismicityClass & "," & Reg(k).GeometryFullClassName & "," & CType(Reg(k).Imo(0), Integer).ToString & "," & Reg(k).Activa.ToString & "")
                PrintLine(NF, "")
                ' The region supplies its own geometry lines, written one per element.
                Dim datos = Reg(k).WriteGeometryToDat
                For Each linea As String In datos
                    PrintLine(NF, linea)
                Next
                PrintLine(NF, Reg(k).getSeismicityParametersInLine)
                WriteLine(NF, Reg(k).Npolate)
                ' Each special attenuation polygon writes name, vertex count and vertices, then
                ' its model index Imo(k1); Imo runs 1-based alongside the polygons, with index 0
                ' for the general model.
                For k1 = 1 To Reg(k).Npolate
                    Dim polpep As Poligono = Reg(k).AttenuationPolygon(k1)
                    WriteLine(NF, polpep.NombrePol)
                    WriteLine(NF, polpep.Nver)
                    For ipep = 1 To polpep.Nver
                        WriteLine(NF, polpep.Vertice(ipep).x, polpep.Vertice(ipep).y)
                    Next
                    WriteLine(NF, Reg(k).Imo(k1))
                Next
            Next
            ' "Empty" stands for no file here and for the city list below.
            If Not Mapa.IsEmpty Then
                PrintLine(NF, Mapa.FileName)
            Else
                PrintLine(NF, "Empty")
            End If
            If Not CityList.IsEmpty Then
                PrintLine(NF, CityList.FileName)
            Else
                PrintLine(NF, "Empty")
            End If
            ' Count first, then one line per site effects grid from its ToString.
            PrintLine(NF, NumSiteEffectsGrids)
            For Each LineaSite In mvarSiteEffects
                PrintLine(NF, LineaSite.ToString)
            Next
            ' SetNotSave and the IsElaborationCompleted reset run only after a complete write; the
            ' Catch also closes the file number.
            FileClose(NF)
            SetNotSave()
            IsElaborationCompleted = False
            ExcepMessage = ""
        Catch ex As Exception
            FileClose(NF)
            ' The file may be left partly written, and the model's state flags are not changed.
            ExcepMessage = ex.Message
        End Try

        Return ExcepMessage

    End Function

    ''' <summary>
    ''' Returns the error array; an upper bound of 0 or less is taken as no errors when setting
    ''' mvarB1Present.
    ''' </summary>
    Public Function ReadDataFile(DataFile As String) As String()
        'Lee el fichero de datos
        Dim errores(0) As String
        Dim NF As Integer
        Dim aux As String

        NF = FreeFile()
        ' A missing file is reported through errores without opening anything.
        If Not My.Computer.FileSystem.FileExists(DataFile) Then
            Text.Text.AgregaError("Can't find file " + DataFile, errores)
            Return errores
        End If
        FileOpen(NF, DataFile, OpenMode.Input)
        ' Only the first line is read here; if that fails the file is closed and the exception
        ' goes to the caller.
        Try
            aux = LineInput(NF)
        Catch
            FileClose(NF)
            Throw
        End Try
        ' The file is closed before each reader because each one is given the path, not the file
        ' number. A first line with neither marker is read as the oldest format.
        If InStr(aux, "CRISIS2012") > 0 Then
            FileClose(NF)
            errores = Read2012DataFile(DataFile)
        ElseIf InStr(aux, "CRISIS2008") > 0 Then
            FileClose(NF)
            errores = Read2008DataFile(DataFile)
        Else
            FileClose(NF)
            errores = Read2007DataFile(DataFile)
        End If
        ' The .b1 check runs only after a read without errors; opening and closing the file
        ' confirms it can be opened, and any exception leaves mvarB1Present False.
        If UBound(errores) <= 0 Then
            Dim b1name = DataFileWithoutExtension + ".b1"
            If IO.File.Exists(b1name) Then
                Dim NF1 = FreeFile()
                Try
                    FileOpen(NF1, b1name, OpenMode.Input)
                    FileClose(NF1)
                    mvarB1Present = True
                Catch ex As Exception
                    FileClose(NF1)
                    mvarB1Present = False
                End Try
            Else
                mvarB1Present = False
            End If
        Else
            mvarB1Present = False
        End If
        Return errores
    End Function

    ''' <summary>
    ''' Opens [data file].[extension] (lower case) for output, replacing it; returns the file number.
    ''' </summary>
    Public Function OpenCRISISFile(ByVal extension As String) As Integer
        ' The caller owns the returned file number and must close it with FileClose.
        Dim NF As Integer = FreeFile()
        FileOpen(NF, DataFileWithoutExtension & "." & LCase(extension), OpenMode.Output)
        Return NF
    End Function

    ''' <summary>
    ''' Writes the model as an HMXml graph, the inverse of ImportFromXML. Returns "" on success,
    ''' otherwise the message, as SaveDataFile does.
    ''' </summary>
    Public Function ExportToXml(ByVal fileName As String, ByVal checkIfB1Exists As Boolean) As String
        ' Same guard and message as SaveDataFile.
        If checkIfB1Exists AndAlso IO.File.Exists(DataFileWithoutExtension + ".b1") Then
            Return "File cannot be saved because an elaboration has already been made with file " + DataFile
        End If
        Dim imagen As New HMXml
        imagen.GeneralTitle = TitGen
        imagen.FileRES = mvarFILERES <> 0
        imagen.FileGRA = mvarFILEGRA <> 0
        imagen.FileFUE = mvarFILEFUE <> 0
        imagen.FileSMX = mvarFILESMX <> 0
        imagen.ComputationGrid = ComputationalGrid
        imagen.NumIntenisityPoints = NumIntensityPoints
        imagen.Units = Units
        imagen.SpectralOrdinates = mvarOspec
        imagen.Rmax = mvarRMAX
        imagen.FactMin = mvarFACT_MIN
        imagen.MinimumSize = mvarDIST_MIN
        imagen.TimeFrames = TimeFrames
        imagen.AttenuationModels = New List(Of XAttModel)
        ' AttMod is 1-based while the list is 0-based, so model i becomes list entry i - 1.
        For i As Integer = 1 To NumAttModels
            imagen.AttenuationModels.Add(New XAttModel(AttMod(i).UserName, AttMod(i).ToString, AttMod(i).getParameters))
        Next
        imagen.Regions = New List(Of RegionXML)
        For k As Integer = 1 To NumRegions()
            Dim r As New RegionXML
            r.Name = Reg(k).NombreReg
            r.SeismicityClass = Reg(k).SeismicityClass
            r.SeismicityParameters = ParametrosXml(Reg(k).getSeismicityParameters)
            r.GeometryClass = Reg(k).GeometryFullClassName
            r.GeometryParameters = ParametrosXml(Reg(k).getGeometryParameters)
            r.GeneralAttenuationModel = Reg(k).Imo(0)
            r.Active = Reg(k).Activa
            ' ToHazardModel takes each polygon's model from its Atributo.
            Dim poligonos(Reg(k).Npolate) As Poligono
            For p As Integer = 1 To Reg(k).Npolate
                poligonos(p) = New Poligono(Reg(k).AttenuationPolygon(p))
                poligonos(p).Atributo = Reg(k).Imo(p)
            Next
            r.SpecialAttenuationPolygons = poligonos
            imagen.Regions.Add(r)
        Next
        ' Same "Empty" convention as the text data file.
        imagen.MapFile = If(Mapa.IsEmpty, "Empty", Mapa.FileName)
        imagen.CityFile = If(CityList.IsEmpty, "Empty", CityList.FileName)
        imagen.SiteEffectsGrids = mvarSiteEffects
        Try
            ' StreamWriter replaces the file, and Using closes it even when Serialize throws; the
            ' model's state changes only after a successful write.
            Using sw As New IO.StreamWriter(fileName)
                Dim serializer As New XmlSerializer(GetType(HMXml))
                serializer.Serialize(sw, imagen)
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try
        SetNotSave()
        IsElaborationCompleted = False
        Return ""
    End Function

    ''' <summary>
    ''' RegionXML and ToHazardModel know primitive and polygon parameters: any parameter that is
    ''' not a polygon goes as its text.
    ''' </summary>
    Private Shared Function ParametrosXml(ByVal parametros As IList(Of Parametros.Interfases.IParameter)) As ArrayList
        ' The ArrayList mixes XParamPolygon and XParamPrimitive entries, in the same order as the
        ' parameters.
        Dim lista As New ArrayList
        For Each par As Parametros.Interfases.IParameter In parametros
            ' Polygon parameters are cast to Poligono and kept as geometry; every other parameter
            ' is stored through XParamPrimitive.
            If par.getParameterClass.isPolygon Then
                lista.Add(New XParamPolygon(par.Name, CType(par.Value, Poligono)))
            Else
                lista.Add(New XParamPrimitive(par.Name, par.Value))
            End If
        Next
        Return lista
    End Function

    ''' <summary>
    ''' Reads a model written by ExportToXml. What could not be read or is not valid goes to errors.
    ''' </summary>
    Public Shared Function ImportFromXML(ByVal fileName As String, ByRef errors As ArrayList) As HazardModel
        Dim imagen As HMXml
        ' If the file cannot be deserialized, errors is replaced by a new list holding one message
        ' and a new empty HazardModel is returned, so the caller always receives a model.
        Try
            Using sr As New IO.StreamReader(fileName)
                Dim serializer As New XmlSerializer(GetType(HMXml))
                imagen = CType(serializer.Deserialize(sr), HMXml)
            End Using
        Catch ex As Exception
            errors = New ArrayList
            errors.Add("Error reading " & fileName & ": " & ex.Message)
            Return New HazardModel
        End Try
        ' ToHazardModel gets the same errors reference for conversion problems, and SetNotSave
        ' then leaves the loaded model in the state it would have after a save.
        Dim HM As HazardModel = imagen.ToHazardModel(fileName, errors)
        HM.SetNotSave()
        Return HM
    End Function

End Class
