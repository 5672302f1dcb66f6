' Loads a generalized attenuation model from a binary GAF file and serves ground-motion
' intensities from gridded scenarios. Each pair of source and magnitude bin has its own scenario.
' The constructor registers the file parameter. Validate calls OpenRead, which parses the header
' through LeeCabeza and records the byte offset of every scenario. Lookups such as getAcceleration
' and DrawModelCurve map a source and magnitude to a general index, then call ReadScenario, which
' reopens the file, seeks to the stored offset and caches that one scenario in
' mvarCurrentScenario. OpenRead must therefore have run first, and every caller of the instance
' shares the single cached scenario.
Imports Crisis2008.NewSourceGeometry
Imports Crisis2008.Seismicity
Imports WELTEZO.FileTypes
Imports WELTEZO.FileTypes.Enumeraciones
Imports Crisis.Geometry
Imports System.IO
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports WELTEZO.RandomFunctions
Imports WELTEZO.MiniGraph
Imports Crisis.Graph2

Namespace AttenuationClasses
    ''' <summary>
    ''' Serializable: the header counts, the offset table and the cached scenario grids are all
    ''' fields, so a serialized instance carries whatever scenario was last loaded.
    ''' </summary>
    <Serializable()> _
    Public Class General
        Inherits BaseAttenuation
        Implements AttenuationInterfaces.IAttenuationModel

#Region "Private vars"

        ''' <summary>
        ''' Data type read from the header. LeeCabeza accepts only the six listed TipoVariable
        ''' values, and OpenRead uses it through TamañoEnBytes to size each grid value when
        ''' computing scenario offsets.
        ''' </summary>
        Private mvarDataType As TipoVariable
        ''' <summary>
        ''' Residual distribution from the header. LeeCabeza rejects anything other than LogNormal,
        ''' and getAcceleration copies it into every result it returns.
        ''' </summary>
        Private mvarRandomType As TipoDistribucion

        ''' <summary>
        ''' Number of sources in the file. Together with mvarNumMagnitudes it fixes how many
        ''' scenarios the file holds and how general indices are built.
        ''' </summary>
        Private mvarNumSources As Integer
        Private mvarNumMagnitudes As Integer
        ''' <summary>
        ''' LeeCabeza requires exactly 2: moment 1 holds the central value and moment 2 holds the
        ''' dispersion, as GetGrid and getAcceleration read them.
        ''' </summary>
        Private mvarNumMoments As Integer

        ''' <summary>
        ''' Byte offsets built by OpenRead, sized NumScenarios + 1. Entry k is where scenario k + 1
        ''' starts, so ReadScenario seeks to entry generalNumber - 1, and the last entry is the
        ''' position just past the final scenario.
        ''' </summary>
        Private mvarPointers() As Long
        ''' <summary>
        ''' Magnitude of each bin, 1-based. Index 0 is allocated by ReDim but never filled.
        ''' </summary>
        Private mvarMag() As Double
        ''' <summary>
        ''' Trimmed 40-character identifier of each scenario, indexed by general index starting at
        ''' 1.
        ''' </summary>
        Private mvarScenarioName() As String

        ''' <summary>
        ''' General index of the scenario held in mvarCurrentScenario. 0 means nothing is cached,
        ''' because valid general indices start at 1.
        ''' </summary>
        Private mvarCurrenScenarioNumber As Integer = 0
        Private mvarCurrentScenario As New GeneralScenario
        ''' <summary>
        ''' Holds the grids of one scenario so that repeated lookups for the same source and
        ''' magnitude do not reopen the file.
        ''' </summary>
        <Serializable()> _
        Private Class GeneralScenario
            ''' <summary>
            ''' 1-based by period, then moment. For example, Grid(3, 2) is the dispersion grid of
            ''' the third period.
            ''' </summary>
            Public Grid(,) As ModGRN     ' *** Grid(#Periods,#Moments) 
            Public LowMag As Double
            Public UpMag As Double
        End Class

        ''' <summary>
        ''' Description, units and dimension keep these defaults until LeeCabeza reads them from a
        ''' file header.
        ''' </summary>
        Private mvarDescription As String = "Not available"
        Private mvarUnits As String = "Not available"
        Private mvarDimension As DimensionClasses.Dimensione = New DimensionClasses.Acceleration

#End Region

        ''' <summary>
        ''' Registers one file parameter, with the *.gaf filter, under the key "Generalized
        ''' attenuation file". FileName, ReadHeader and OpenRead all look it up by that exact key.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            mvarUserName = ""
            Dim p As Parameters.ParFile
            Dim a As New ArrayList

            a.Add("*.gaf")
            p = New Parameters.ParFile("Generalized attenuation file", "Empty", "Generalized attenuation file", a)
            mvarParameters.Add(p.Name, p)

        End Sub

        Public Overrides ReadOnly Property IsGAF() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides Function GetProbAttenuationCurve(ByVal Period As Double, _
                                                       ByVal Mag As Double, _
                                                       ByVal depth As Double, _
                                                       ByVal Nr As Integer, _
                                                       Optional ByVal NormalVector As PointType = Nothing, _
                                                       Optional ByVal RuptureSize As Double = 0, _
                                                       Optional ByVal XDistance As TipoDistancia? = Nothing) As ProbCurve()
            Return Nothing
        End Function

        Public Overrides Function GetProbSpectrum(ByVal Magnitude As Double, _
                                                  ByVal Distance As Double, _
                                                  ByVal Depth As Double, _
                                                  ByVal Periods As Double(), _
                                                  Optional ByVal NormalVector As PointType = Nothing, _
                                                  Optional ByVal RuptureSize As Double = 0) As ProbCurve()
            Return Nothing
        End Function

        Public Overrides Function DrawSpectrum(ByVal Magnitude As Double, _
                                               ByVal Distance As Double, _
                                               ByVal depth As Double, _
                                               ByVal Periods() As Double, _
                                               ByVal width As Integer, _
                                               ByVal height As Integer, _
                                               ByRef errors As ArrayList, _
                                               ByVal fileBaseName As String, _
                                               ByVal NormalVector As PointType, _
                                               ByVal RuptureSize As Double) As System.Drawing.Bitmap

            ' No spectrum can be derived from a grid-based model, so this draws an empty 0-to-2
            ' frame with an explanatory remark. If a base name is given, the image is also saved
            ' with the suffix "-SPC.bmp".
            Dim myGraph As New WELTEZO.MiniGraph.MiniGRAPH(2, Drawing.Color.Chocolate, Drawing.Color.Beige, "0", "0", "Period", "Intensity")
            With myGraph
                .SetScale(0, 1, 2, 0, 1, 2)
                .SetRemark("Graph not avalilable for generalized attenuation models")
                .DibujaEnBM(width, height, New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 8, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point), False, False, False, False)
                If fileBaseName <> "" Then .BM.Save(fileBaseName & "-SPC.bmp", Drawing.Imaging.ImageFormat.Bmp)
            End With

            ' The placeholder image counts as success, so no error messages are left for the
            ' caller.
            errors.Clear()

            Return myGraph.BM

        End Function

        Public Overrides Function DrawModelCurve(ByVal Magnitude As Double, _
                                                 ByVal Periodo As Double, _
                                                 ByVal Depth As Double, _
                                                 ByVal width As Integer, _
                                                 ByVal height As Integer, _
                                                 ByRef errors As ArrayList, _
                                                 ByVal fileBaseName As String, _
                                                 ByVal NormalVector As PointType, _
                                                 ByVal RuptureSize As Double, _
                                                 ByVal XDistance As TipoDistancia) As System.Drawing.Bitmap


            errors.Clear()

            Try
                ' Moment 1 is requested, so the map shows central values, not dispersions.
                Dim num As Integer = 1
                Dim myGam As General = Me
                Dim m As Integer = 1
                ' Finds the magnitude bin nearest to the requested magnitude, with no tolerance.
                ' Because the test is strict, a tie keeps the earlier bin: with bins 5.0 and 6.0
                ' and a request of 5.5, bin 1 is used.
                Dim min As Double = 10.0 ^ 20
                Dim diff As Double
                For nm As Integer = 1 To myGam.mvarNumMagnitudes
                    diff = Math.Abs(mvarMag(nm) - Magnitude)
                    If diff < min Then
                        min = diff
                        m = nm
                    End If
                Next
                Dim bb As BoundingBox = BoundingBox.Null
                ' Indexed 1 to mvarNumSources like the sources themselves. Slot 0 stays empty.
                Dim myGrn(mvarNumSources) As ModGRN

                ' Running z range over all sources, later forced onto every grid so that one color
                ' scale is shared and sources can be compared.
                Dim zLo As Double = 10.0 ^ 20, zHi As Double = -10.0 ^ 20

                For s As Integer = 1 To myGam.mvarNumSources
                    myGrn(s) = myGam.GetGrid(s, m, Periodo, num)
                    If myGrn(s) Is Nothing Then
                        errors.Add("Grid for source " & s & " could not be drawn. Error produced by method GetGrid")
                    Else
                        ' The drawing extent is the union of all source grid extents.
                        bb.JoinWith(myGrn(s).MyGridHeader.ToBoundingBox)
                        zLo = Math.Min(zLo, myGrn(s).Zlo)
                        zHi = Math.Max(zHi, myGrn(s).Zhi)
                    End If
                Next

                ' Drawing is aborted entirely if any source grid failed, and the collected
                ' messages are returned through errors.
                If errors.Count > 0 Then Return Nothing

                ' Adjusts the union box to the bitmap's aspect ratio before it is used as the
                ' plotting window.
                Dim bbz As BoundingBox = bb.AjustaZoom(width, height)

                Dim graf As New Crisis.Graph2.GraficaWELTEZO(bbz, width, height, Drawing.Color.White, New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 8, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point))
                With graf
                    .ClearBM()
                    For s As Integer = 1 To myGam.mvarNumSources
                        ' Every grid gets the same z limits so that a given value maps to the same
                        ' color in every source.
                        myGrn(s).SetZlo(zLo)
                        myGrn(s).SetZhi(zHi)
                        .DibujaGRN(myGrn(s), ColorStructure.DefaultStructure(255), 120)
                    Next
                    ' The bitmap is saved with the suffix "-ATN.bmp" only when a base name is
                    ' supplied. It is returned either way.
                    If fileBaseName <> "" Then .BM.Save(fileBaseName & "-ATN.bmp", Drawing.Imaging.ImageFormat.Bmp)
                    Return .BM
                End With

            Catch ex As Exception
                ' Any exception, including the IndexOutOfRangeException thrown by GetGrid for a
                ' bad period or moment, is turned into a message and a Nothing result.
                errors.Add("Impossible to plot the attenuation curves. Reason: " & ex.Message)
                Return Nothing
            End Try


        End Function

        Public Overrides Function CheckCoherencyGeometrySeismicityAttenuation(ByVal source As NewSourceGeometry.IGeometry, ByVal seism As Seismicity.ISeismicity, ByVal OnlyClasses As Boolean) As ArrayList

            Dim res As New ArrayList

            ' Only GeneralizedNP or GeneralizedPoisson seismicity with Area or Line geometry can
            ' pass. Other known combinations return a message, and unknown class names throw
            ' InvalidCastException instead. Seismicity and geometry names are matched with their
            ' namespace.
            Select Case seism.MyClassName

                Case "Crisis2008.Seismicity.ModifiedGR"
                    Select Case source.MyClassName

                        Case "Crisis2008.NewSourceGeometry.GeometryArea"
                            res.Add("When using a GAF, occurrence probabilities cannot be computed from a Modified GR model that specifies uniform probabilities for the whole area or line")

                        Case "Crisis2008.NewSourceGeometry.GeometryLine"
                            res.Add("When using a GAF, occurrence probabilities cannot be computed from a Modified GR model that specifies uniform probabilities for the whole area or line")

                        Case "Crisis2008.NewSourceGeometry.GeometrySSG"
                            res.Add("When using a GAF, occurrence probabilities cannot be computed from a Modified GR model that specifies uniform probabilities for the whole area or line")

                        Case "Crisis2008.NewSourceGeometry.GeometryGrid"
                            res.Add("When using a GAF, occurrence probabilities cannot be computed from a Modified GR model that specifies uniform probabilities for the whole area or line")

                        Case Else
                            Throw New InvalidCastException("The following Seis/Geom combination has not been programed: " & source.MyClassName & " / " & seism.MyClassName)

                    End Select

                Case "Crisis2008.Seismicity.CharacteristicEarthquake"
                    Select Case source.MyClassName

                        Case "Crisis2008.NewSourceGeometry.GeometryArea"
                            res.Add("When using a GAF, occurrence probabilities cannot be computed from a CE model that specifies uniform probabilities for the whole area or line")

                        Case "Crisis2008.NewSourceGeometry.GeometryLine"
                            res.Add("When using a GAF, occurrence probabilities cannot be computed from a CE model that specifies uniform probabilities for the whole area or line")

                        Case "Crisis2008.NewSourceGeometry.GeometrySSG"
                            res.Add("When using a GAF, occurrence probabilities cannot be computed from a CE model that specifies uniform probabilities for the whole area or line")

                        Case "Crisis2008.NewSourceGeometry.GeometryGrid"
                            res.Add("When using a GAF, occurrence probabilities cannot be computed from a CE model that specifies uniform probabilities for the whole area or line")

                        Case Else
                            Throw New InvalidCastException("The following Seis/Geom combination has not been programed: " & source.MyClassName & " / " & seism.MyClassName)

                    End Select

                Case "Crisis2008.Seismicity.GeneralizedNP"
                    Select Case source.MyClassName

                        ' When OnlyClasses is set, only the class combination is checked and the
                        ' file contents are not compared with the seismicity data.
                        Case "Crisis2008.NewSourceGeometry.GeometryArea"
                            If OnlyClasses Then Exit Select
                            Dim NumSources As Integer = seism.GetSeismicityParameter("NumSources")
                            Dim NumMagBins As Integer = seism.GetSeismicityParameter("NumMagBins")
                            Dim Magnitudes() As Double = seism.GetSeismicityParameter("Magnitudes")
                            ' A source-count mismatch is reported but does not stop the magnitude
                            ' check that follows.
                            If mvarNumSources <> NumSources Then res.Add("Number of sources in generalized attenuation file does not coincide with number of sources in seismicity data")
                            ' Magnitudes are compared bin by bin only when the bin counts agree,
                            ' so that both 1-based arrays can be indexed with the same range.
                            If mvarNumMagnitudes <> NumMagBins Then
                                res.Add("Number of magnitudes in generalized attenuation file does not coincide with number of magnitude bins in seismicity data")
                            Else
                                ' Bins match within 0.01. For example, 6.50 against 6.505 passes,
                                ' while 6.50 against 6.52 adds a message for that bin.
                                Dim magtol As Double = 1.0E-02
                                For ma As Integer = 1 To mvarNumMagnitudes
                                    If Math.Abs(mvarMag(ma) - Magnitudes(ma)) > magtol Then res.Add("Magnitude associated to bin " & ma & " is not equal in generalized attenuation file and generalized seismicity file")
                                Next
                            End If

                        Case "Crisis2008.NewSourceGeometry.GeometryLine"
                            ' Same checks as the Area case: Line geometry is validated in exactly
                            ' the same way.
                            If OnlyClasses Then Exit Select
                            Dim NumSources As Integer = seism.GetSeismicityParameter("NumSources")
                            Dim NumMagBins As Integer = seism.GetSeismicityParameter("NumMagBins")
                            Dim Magnitudes() As Double = seism.GetSeismicityParameter("Magnitudes")
                            If mvarNumSources <> NumSources Then res.Add("Number of sources in generalized attenuation file does not coincide with number of sources in seismicity data")
                            If mvarNumMagnitudes <> NumMagBins Then
                                res.Add("Number of magnitudes in generalized attenuation file does not coincide with number of magnitude bins in seismicity data")
                            Else
                                Dim magtol As Double = 1.0E-02
                                For ma As Integer = 1 To mvarNumMagnitudes
                                    If Math.Abs(mvarMag(ma) - Magnitudes(ma)) > magtol Then res.Add("Magnitude associated to bin " & ma & " is not equal in generalized attenuation file and generalized seismicity file")
                                Next
                            End If

                        Case "Crisis2008.NewSourceGeometry.GeometrySSG"
                            res.Add("When using a GAF, only Area or Line geometries are admisible")

                        Case "Crisis2008.NewSourceGeometry.GeometryGrid"
                            res.Add("When using a GAF, only Area or Line geometries are admisible")

                        Case Else
                            Throw New InvalidCastException("The following Seis/Geom combination has not been programed: " & source.MyClassName & " / " & seism.MyClassName)

                    End Select

                Case "Crisis2008.Seismicity.GeneralizedPoisson"
                    Select Case source.MyClassName

                        Case "Crisis2008.NewSourceGeometry.GeometryArea"
                            ' Generalized Poisson seismicity is checked exactly like
                            ' GeneralizedNP: source count first, then magnitudes within 0.01.
                            If OnlyClasses Then Exit Select
                            Dim NumSources As Integer = seism.GetSeismicityParameter("NumSources")
                            Dim NumMagBins As Integer = seism.GetSeismicityParameter("NumMagBins")
                            Dim Magnitudes() As Double = seism.GetSeismicityParameter("Magnitudes")
                            If mvarNumSources <> NumSources Then res.Add("Number of sources in generalized attenuation file does not coincide with number of sources in seismicity data")
                            If mvarNumMagnitudes <> NumMagBins Then
                                res.Add("Number of magnitudes in generalized attenuation file does not coincide with number of magnitude bins in seismicity data")
                            Else
                                Dim magtol As Double = 1.0E-02
                                For ma As Integer = 1 To mvarNumMagnitudes
                                    If Math.Abs(mvarMag(ma) - Magnitudes(ma)) > magtol Then res.Add("Magnitude associated to bin " & ma & " is not equal in generalized attenuation file and generalized seismicity file")
                                Next
                            End If

                        Case "Crisis2008.NewSourceGeometry.GeometryLine"
                            If OnlyClasses Then Exit Select
                            Dim NumSources As Integer = seism.GetSeismicityParameter("NumSources")
                            Dim NumMagBins As Integer = seism.GetSeismicityParameter("NumMagBins")
                            Dim Magnitudes() As Double = seism.GetSeismicityParameter("Magnitudes")
                            If mvarNumSources <> NumSources Then res.Add("Number of sources in generalized attenuation file does not coincide with number of sources in seismicity data")
                            If mvarNumMagnitudes <> NumMagBins Then
                                res.Add("Number of magnitudes in generalized attenuation file does not coincide with number of magnitude bins in seismicity data")
                            Else
                                Dim magtol As Double = 1.0E-02
                                For ma As Integer = 1 To mvarNumMagnitudes
                                    If Math.Abs(mvarMag(ma) - Magnitudes(ma)) > magtol Then res.Add("Magnitude associated to bin " & ma & " is not equal in generalized attenuation file and generalized seismicity file")
                                Next
                            End If

                        Case "Crisis2008.NewSourceGeometry.GeometrySSG"
                            res.Add("When using a GAF, only Area or Line geometries are admisible")

                        Case "Crisis2008.NewSourceGeometry.GeometryGrid"
                            res.Add("When using a GAF, only Area or Line geometries are admisible")

                        Case Else
                            Throw New InvalidCastException("The following Seis/Geom combination has not been programed: " & source.MyClassName & " / " & seism.MyClassName)

                    End Select

                Case "Crisis2008.Seismicity.GriddedSeismicity"

                    Select Case source.MyClassName

                        Case "Crisis2008.NewSourceGeometry.GeometryArea"
                            res.Add("When using a GAF, occurrence probabilities cannot be computed from a Gridded Seismicity model")

                        Case "Crisis2008.NewSourceGeometry.GeometryLine"
                            res.Add("When using a GAF, occurrence probabilities cannot be computed from a Gridded Seismicity model")

                        Case "Crisis2008.NewSourceGeometry.GeometrySSG"
                            res.Add("When using a GAF, occurrence probabilities cannot be computed from a Gridded Seismicity model")

                        Case "Crisis2008.NewSourceGeometry.GeometryGrid"
                            res.Add("When using a GAF, occurrence probabilities cannot be computed from a Gridded Seismicity model")

                        Case Else
                            Throw New InvalidCastException("The following Seis/Geom combination has not been programed: " & source.MyClassName & " / " & seism.MyClassName)

                    End Select

                Case Else

                    Throw New InvalidCastException("The following Seis/Geom combination has not been programed: " & source.MyClassName & " / " & seism.MyClassName)

            End Select

            Return res

        End Function

        ''' <summary>
        ''' Adds the messages from OpenRead to the base validation. As a side effect, each call
        ''' re-reads the header, rebuilds the scenario offset table and empties the scenario cache.
        ''' </summary>
        Public Overrides Function Validate() As System.Collections.ArrayList

            ' Copies the messages from OpenRead into the base list one by one, so the base list
            ' becomes the single result.
            Dim res As ArrayList = MyBase.Validate

            With Me
                Dim res1 As ArrayList = .OpenRead
                Dim NumErrors As Integer = res1.Count
                For i As Integer = 1 To NumErrors
                    res.Add(res1.Item(i - 1).ToString)
                Next
            End With

            Return res

        End Function

        Public ReadOnly Property Magnitudes() As Double()
            Get
                Return mvarMag
            End Get
        End Property

        ''' <summary>
        ''' Returns an empty string when the parameter is not registered, instead of failing. It is
        ''' used both to open scenarios and to label error messages.
        ''' </summary>
        Private ReadOnly Property FileName() As String
            Get
                If mvarParameters.ContainsKey("Generalized attenuation file") Then
                    Return Parameter("Generalized attenuation file").Value.ToString
                Else
                    Return ""
                End If
            End Get
        End Property

        ''' <summary>
        ''' Opens the file only to parse its header through LeeCabeza, without building the scenario
        ''' offsets that OpenRead computes.
        ''' </summary>
        Private Function ReadHeader() As ArrayList

            Dim res As New ArrayList
            Dim nf As String = Parameter("Generalized attenuation file").Value.ToString

            If Not IO.File.Exists(nf) Then
                res.Add("Generalized attenuation file " & nf & " does not exist")
                Return res
            End If

            Try
                Dim fs As New IO.FileStream(nf, FileMode.Open, FileAccess.Read)
                Dim err As String = LeeCabeza(fs)
                If err <> "" Then res.Add(err)
                fs.Close()
                Return res
            Catch ex As Exception
                res.Add("Unexpected error reading generalized attenuation file: " & ex.Message)
                Return res
            End Try

        End Function

        ''' <summary>
        ''' Reads the header in this fixed order: description, units and dimension as strings, then
        ''' the data type, random type, period count, source count, magnitude count and moment
        ''' count, then the period values and the magnitude values. It stops at the first invalid
        ''' field and returns that message, or "" on success. Fields read before the failure keep
        ''' their new values.
        ''' </summary>
        Private Function LeeCabeza(ByVal fs As IO.FileStream) As String

            Try

                ' The reader is not disposed, so the caller's stream stays open and positioned at
                ' the end of the header. OpenRead relies on that position for the first scenario.
                Dim br As New BinaryReader(fs)

                mvarDescription = br.ReadString
                mvarUnits = br.ReadString

                Dim dimension As String = br.ReadString
                ' An unrecognised dimension name is rejected, and the previous mvarDimension is
                ' kept.
                Dim myDimension As DimensionClasses.Dimensione = DimensionClasses.DimensionClassFactory.getDimension(dimension)
                If myDimension Is Nothing Then
                    Dim msg As String = "The following is not a valid dimension for intensities of GM models: " & dimension
                    Return msg
                Else
                    mvarDimension = myDimension
                End If

                mvarDataType = br.ReadInt32

                Select Case mvarDataType

                    Case TipoVariable.Aceleracion, TipoVariable.Densidad, TipoVariable.Gravedad, _
                         TipoVariable.Indice, TipoVariable.Intensidad, TipoVariable.Potencial
                    Case Else
                        Return "Invalid data type in GAF file " & FileName & " : " & mvarDataType
                End Select

                mvarRandomType = br.ReadUInt32
                Select Case mvarRandomType
                    Case TipoDistribucion.LogNormal
                    Case Else
                        Return "Invalid random type in GAF file " & FileName & " : " & mvarRandomType
                End Select

                Dim NumPeriodos As Integer = br.ReadInt32
                ' Each count must be at least 1, because every later loop runs from 1 to the
                ' count.
                If NumPeriodos < 1 Then
                    Return "Invalid number of periods in GAF file " & FileName & " : " & NumPeriodos
                End If

                mvarNumSources = br.ReadInt32
                If mvarNumSources < 1 Then
                    Return "Invalid number of sources in GAF file " & FileName & " : " & mvarNumSources
                End If

                mvarNumMagnitudes = br.ReadInt32
                If mvarNumMagnitudes < 1 Then
                    Return "Invalid number of magnitudes in GAF file " & FileName & " : " & mvarNumMagnitudes
                End If

                mvarNumMoments = br.ReadInt32
                If mvarNumMoments <> 2 Then
                    Return "Invalid number of moments in GAF file " & FileName & " : " & mvarNumMoments
                End If

                ' Arrays are sized count + 1 and filled from index 1, so index 0 is never used.
                ReDim mvarPeriodo(NumPeriodos)
                For p As Integer = 1 To NumPeriodos
                    mvarPeriodo(p) = br.ReadDouble
                Next

                ReDim mvarMag(mvarNumMagnitudes)
                For m As Integer = 1 To mvarNumMagnitudes
                    mvarMag(m) = br.ReadDouble
                Next

                Return ""

            Catch ex As Exception
                Return ex.Message
            End Try

        End Function

        ''' <summary>
        ''' Maps a source and magnitude bin to a 1-based general index, with magnitudes varying
        ''' fastest. With 5 magnitudes, source 2 and bin 3 give (2 - 1) * 5 + 3 = 8, whose data
        ''' start at mvarPointers(7).
        ''' </summary>
        Private Function GetGeneralIndex(ByVal numSource As Integer, ByVal numMag As Integer) As Integer
            If numSource < 0 Or numSource > mvarNumSources Then Throw New IndexOutOfRangeException("An attempt has been made to read an unexistent earthquake scenario")
            If numMag < 0 Or numMag > mvarNumMagnitudes Then Throw New IndexOutOfRangeException("An attempt has been made to read an unexistent earthquake scenario")
            Return ((numSource - 1) * mvarNumMagnitudes) + numMag
        End Function

        ''' <summary>
        ''' Loads every period and moment grid of one scenario into mvarCurrentScenario, unless that
        ''' scenario is already cached. Each load reopens the file, so access that alternates
        ''' between scenarios rereads from disk every time.
        ''' </summary>
        Private Sub ReadScenario(ByVal numSource As Integer, ByVal numMag As Integer)

            Dim generalNumber As Integer = GetGeneralIndex(numSource, numMag)

            If generalNumber = mvarCurrenScenarioNumber Then Exit Sub
            Dim fs As New IO.FileStream(FileName, FileMode.Open, FileAccess.Read)
            Try
            Dim br As New IO.BinaryReader(fs)

            ' Seeks to the start of the scenario, which OpenRead computed. mvarPointers must
            ' already be built.
            fs.Position = mvarPointers(generalNumber - 1)

            ' Skips the 40-character identifier. The name itself was already stored by OpenRead.
            Dim id As Char() = br.ReadChars(40)

            mvarCurrenScenarioNumber = 0
            ReDim mvarCurrentScenario.Grid(NumPeriods, mvarNumMoments)

            ' Grids are stored period by period, with both moments of one period next to each
            ' other, and must be read in that order.
            For p As Integer = 1 To NumPeriods
                For m As Integer = 1 To mvarNumMoments
                    mvarCurrentScenario.Grid(p, m) = New ModGRN
                    mvarCurrentScenario.Grid(p, m).ReadNextBinaryGRN(fs)
                Next
            Next

            Finally
                fs.Close()
            End Try

            ' The cache is marked as holding this scenario only after all of its grids were read.
            mvarCurrenScenarioNumber = generalNumber

        End Sub

        ''' <summary>
        ''' One scenario per pair of source and magnitude bin. For example, 4 sources and 6 bins
        ''' give 24 scenarios.
        ''' </summary>
        Private ReadOnly Property NumScenarios() As Integer
            Get
                Return mvarNumSources * mvarNumMagnitudes
            End Get
        End Property

        ''' <summary>
        ''' Builds a grid of either the central value (numMom = 1) or the dispersion (numMom = 2)
        ''' for one source, one magnitude bin and any valid period, blending the two stored periods
        ''' chosen by SacaPeriodosInterpolacion.
        ''' </summary>
        Private Function GetGrid(ByVal numSource As Integer, ByVal numMag As Integer, ByVal Periodo As Double, ByVal numMom As Integer) As ModGRN

            If numMom < 1 Or numMom > mvarNumMoments Then Throw New IndexOutOfRangeException("An attempt has been made to reach an unexistent moment")
            If Not IsValidPeriod(Periodo) Then Throw New IndexOutOfRangeException("An attempt has been made to reach an invalid period")
            ReadScenario(numSource, numMag)

            Dim p2 As Integer
            Dim p1 As Integer
            Dim w2 As Double
            Dim w1 As Double

            SacaPeriodosInterpolacion(Periodo, w1, w2, p1, p2)

            ' The result reuses the layout of the first period's central grid. Every node of that
            ' layout is evaluated by cubic interpolation in each stored grid at that node's
            ' coordinates, so the other grids do not need the same node layout.
            Dim grnres As New ModGRN(TipoVariable.Densidad, mvarCurrentScenario.Grid(1, 1).MyGridHeader)
            ' The z range starts inverted at plus and minus 10^20, so that the values written
            ' below can narrow it.
            grnres.SetZlo(10 ^ 20)
            grnres.SetZhi(-10 ^ 20)

            Dim px As PointType
            Dim result As VariableAleatoria
            Dim para1 As New VariableAleatoria
            Dim para2 As New VariableAleatoria

            For i As Integer = 1 To mvarCurrentScenario.Grid(1, 1).Nx
                For j As Integer = 1 To mvarCurrentScenario.Grid(1, 1).Ny
                    px = mvarCurrentScenario.Grid(1, 1).GetCoordinates(i, j)
                    para1.Central = mvarCurrentScenario.Grid(p1, 1).GetZValue(px, TipoInterpolacion.Cubica)
                    para1.Dispersion = mvarCurrentScenario.Grid(p1, 2).GetZValue(px, TipoInterpolacion.Cubica)
                    para2.Central = mvarCurrentScenario.Grid(p2, 1).GetZValue(px, TipoInterpolacion.Cubica)
                    para2.Dispersion = mvarCurrentScenario.Grid(p2, 2).GetZValue(px, TipoInterpolacion.Cubica)
                    ' The two periods' central values and dispersions are combined with the
                    ' weights w1 and w2. Both moments are always computed, and only the requested
                    ' one is stored.
                    result = InterExtraPolate(Periodo, para1, w1, para2, w2)
                    If numMom = 1 Then    ' *** Central value
                        grnres.SetZValue(i, j, result.Central)
                    Else  ' *** dispersion or sigma 
                        grnres.SetZValue(i, j, result.Dispersion)
                    End If
                Next
            Next

            Return grnres

        End Function

        ''' <summary>
        ''' Parses the header, then walks every scenario once to record where each one starts. It
        ''' returns the error messages, and an empty list on success.
        ''' </summary>
        Private Function OpenRead() As ArrayList

            Dim res As New ArrayList
            Dim nf As String = Parameter("Generalized attenuation file").Value.ToString

            If Not IO.File.Exists(nf) Then
                res.Add("Generalized attenuation file " & nf & " does not exist")
                Return res
            End If

            Dim fs As New IO.FileStream(nf, FileMode.Open, FileAccess.Read)
            Dim br As New IO.BinaryReader(fs)

            ' LeeCabeza reads through its own reader on the same stream, so afterwards fs.Position
            ' is the first byte after the header, which is where scenario 1 begins.
            Dim err As String = LeeCabeza(fs)

            If err <> "" Then
                res.Add(err)
                fs.Close()
                Return res
            End If

            Try

                ReDim mvarPointers(NumScenarios)
                ReDim mvarScenarioName(NumScenarios)
                ' The cache array is sized here, but its grids are only filled by ReadScenario.
                ReDim mvarCurrentScenario.Grid(NumPeriods, mvarNumMoments)

                ' *** We calculate pointers to every scenario
                mvarPointers(0) = fs.Position

                ' Each pass seeks to the scenario start, reads its identifier and first grid
                ' header, and then jumps over the whole scenario arithmetically instead of reading
                ' every grid.
                For s As Integer = 1 To NumScenarios

                    fs.Position = mvarPointers(s - 1)
                    Dim id As Char() = br.ReadChars(40)

                    mvarScenarioName(s) = ""
                    For l As Integer = 0 To 39
                        mvarScenarioName(s) = mvarScenarioName(s) & id(l).ToString
                    Next

                    mvarScenarioName(s) = mvarScenarioName(s).Trim

                    Dim grn As New ModGRN

                    grn.ReadNextBinaryGRN(fs)

                    ' Scenario size equals 40 identifier bytes plus, for every period and moment,
                    ' a Surfer 6 header and Nx * Ny values, taken from the first grid. For
                    ' example, with a 10 × 20 grid, values of 4 bytes, 3 periods and 2 moments,
                    ' the size is 40 + (Surfer6HeaderLength + 800) * 6. The 40 matches the
                    ' characters read above only when each character occupies one byte.
                    Dim dif As Long = 40 + (ModGRN.Surfer6HeaderLength + CLng(grn.Nx) * grn.Ny * TamañoEnBytes(mvarDataType)) * NumPeriods * mvarNumMoments
                    mvarPointers(s) = mvarPointers(s - 1) + dif
                Next

                fs.Close()

                ' The old cache refers to offsets that may have changed, so it is emptied after
                ' the offset table is rebuilt.
                mvarCurrenScenarioNumber = 0

            Catch ex As Exception
                fs.Close()
                ' On an exception the stream is closed and the cache cleared, and res is returned
                ' with the error message.
                mvarCurrenScenarioNumber = 0
                res.Add("Unexpected error reading generalized attenuation file: " & ex.Message)
            End Try

            Return res

        End Function

        ''' <summary>
        ''' Looks up a scenario identifier through the same source and magnitude mapping that
        ''' ReadScenario uses.
        ''' </summary>
        Private ReadOnly Property ScenarioName(ByVal nSource As Integer, ByVal nMag As Integer) As String
            Get
                Dim gi As Integer = GetGeneralIndex(nSource, nMag)
                Return mvarScenarioName(gi)
            End Get
        End Property

        Public ReadOnly Property NumSources() As Integer
            Get
                Return mvarNumSources
            End Get
        End Property

        Private ReadOnly Property NumMoments() As Integer
            Get
                Return mvarNumMoments
            End Get
        End Property

        Private ReadOnly Property NumMagnitudes() As Integer
            Get
                Return mvarNumMagnitudes
            End Get
        End Property

        Public Sub SetHeader(ByVal newNumSources As Integer, ByVal newMagnitudes() As Double, ByVal newPeriods() As Double, ByVal newMoments As Integer)

        End Sub

        ''' <summary>
        ''' Returns the first bin within 0.01 of mag immediately. Otherwise it returns the nearest
        ''' bin, and 0 if there are no bins. With bins 5.0, 5.5 and 6.0, a request of 5.505 returns
        ''' bin 2 at once, and 5.7 also returns bin 2, because 0.2 is less than 0.3.
        ''' </summary>
        Private Function GetClosestMagnitudeIndex(ByVal mag As Double) As Integer

            Dim closestDIstance As Double = 10 ^ 20
            Dim res As Integer = 0
            Dim d As Double
            For im As Integer = 1 To NumMagnitudes
                d = Math.Abs(mvarMag(im) - mag)
                If d <= 0.01 Then Return im
                If d < closestDIstance Then
                    closestDIstance = d
                    res = im
                End If
            Next

            Return res

        End Function

        Public ReadOnly Property TectonicRegion() As Enumeraciones.TectonicRegime Implements AttenuationInterfaces.IAttenuationModel.TectonicRegion
            Get
                Return TectonicRegime.CRISIS_Models
            End Get
        End Property

        Public ReadOnly Property ShortName() As String Implements AttenuationInterfaces.IAttenuationModel.ShortName
            Get
                Return "General Attenuation Model"
            End Get
        End Property

        Public ReadOnly Property DistanceType() As Enumeraciones.TipoDistancia Implements AttenuationInterfaces.IAttenuationModel.DistanceType
            Get
                Return TipoDistancia.Generalized
            End Get
        End Property

        ''' <summary>
        ''' Returns the intensity distribution at one site for one hypocenter. The hypocenter's
        ''' source index and its nearest magnitude bin select the scenario. The site in degrees is
        ''' the point looked up in the grids, and the period is blended between two stored periods.
        ''' </summary>
        Public Function getAcceleration(ByVal Period As Double, ByVal Site As PointType, SiteInDegrees As PointType, ByVal hypocenter As Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria Implements AttenuationInterfaces.IAttenuationModel.getAcceleration


            Dim iMag As Integer = GetClosestMagnitudeIndex(hypocenter.Magnitud)

            ' This may reload the cached scenario, so calls that alternate between sources or
            ' magnitudes reread the file each time.
            ReadScenario(hypocenter.GeneralSourceIndex, iMag)

            ' *** We interpolate the parameters

            Dim result As New VariableAleatoria

            ' Sites outside the first period's central grid skip interpolation, and the result
            ' keeps the values a new VariableAleatoria starts with.
            If mvarCurrentScenario.Grid(1, 1).InsideGrid(SiteInDegrees) Then

                Dim p1 As Integer, p2 As Integer
                Dim w1 As Double, w2 As Double
                ' The output variables are given in reverse order compared with GetGrid, but the
                ' call below pairs each weight with the grid of its own period in the same way, so
                ' the result is the same blend.
                SacaPeriodosInterpolacion(Period, w2, w1, p2, p1)

                Dim para1 As New VariableAleatoria
                Dim para2 As New VariableAleatoria

                para2.Central = mvarCurrentScenario.Grid(p2, 1).GetZValue(SiteInDegrees, TipoInterpolacion.Cubica)
                para2.Dispersion = mvarCurrentScenario.Grid(p2, 2).GetZValue(SiteInDegrees, TipoInterpolacion.Cubica)

                para1.Central = mvarCurrentScenario.Grid(p1, 1).GetZValue(SiteInDegrees, TipoInterpolacion.Cubica)
                para1.Dispersion = mvarCurrentScenario.Grid(p1, 2).GetZValue(SiteInDegrees, TipoInterpolacion.Cubica)

                result = InterExtraPolate(Period, para2, w2, para1, w1)

            End If

            ' The distribution type is set on every result, including results for sites outside
            ' the grid.
            result.Tipo = mvarRandomType

            Dim fact As Double = UnitsCoefficient

            ' The central value and the dispersion are both divided by UnitsCoefficient.
            Select Case mvarRandomType

                Case TipoDistribucion.LogNormal
                    result.Central /= fact
                    result.Dispersion /= fact

            End Select

            Return result

        End Function

        ''' <summary>
        ''' Fixed validity limits: the grids define where the model applies, so distance and
        ''' magnitude are bounded only by these constants.
        ''' </summary>
        Public ReadOnly Property MinimumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
            Get
                Return 0.1
            End Get
        End Property

        Public ReadOnly Property OriginalUnits() As String Implements AttenuationInterfaces.IAttenuationModel.OriginalUnits
            Get
                Return mvarUnits
            End Get
        End Property

        Public ReadOnly Property MaximumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
            Get
                Return 10 ^ 20
            End Get
        End Property

        Public ReadOnly Property MaximumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
            Get
                Return 10 ^ 20
            End Get
        End Property

        Public ReadOnly Property MinimumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
            Get
                Return -10 ^ 20
            End Get
        End Property

        Public Overloads ReadOnly Property BriefDescription() As String Implements AttenuationInterfaces.IAttenuationModel.BriefDescription
            Get
                Return mvarDescription
            End Get
        End Property

        Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements AttenuationInterfaces.IAttenuationModel.ResidualDistribution
            Get
                Return mvarRandomType
            End Get
        End Property

        Public ReadOnly Property PhysicalDimension() As DimensionClasses.Dimensione Implements AttenuationInterfaces.IAttenuationModel.PhysicalDimension
            Get
                Return mvarDimension
            End Get
        End Property
    End Class

End Namespace
