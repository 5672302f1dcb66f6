' Provides seismicity read from a text file that gives, for a set of sources, an annual Poisson
' rate for each magnitude bin in one shared bin list. Validate is the member that reads the file
' named by the single FileName parameter. It fills a 1-based magnitude array and a 1-based
' source-by-bin rate matrix. Counts, magnitude limits, the plot, probabilities and moment rate
' therefore all reflect the last Validate call. LoadFromDatFile and LoadParametersFromShape only
' set FileName; WriteToShape and the dat and res writers read it back.
Imports Crisis2008.Text
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Enumeraciones
Imports System.Drawing

Imports Crisis.Graph2
Imports WELTEZO.MiniGraph
Imports Crisis.Geometry

<Serializable()> _
Public Class GeneralizedPoisson
    Inherits BaseSeismicity
    Implements ISeismicity

    ''' <summary>
    ''' Bin magnitudes sit at indices 1..NumMagBins; Validate never writes index 0.
    ''' </summary>
    Private mvarMagnitudes() As Double
    ''' <summary>
    ''' Rates are indexed (source, bin), both from 1, and filled source by source in file order.
    ''' </summary>
    Private mvarPoissonRates(,) As Double
    Private mvarHeader As String = ""

    Public Sub New()
        Dim mivarPar As ParFile
        Dim ListExt As New ArrayList()
        ListExt.Add("*.gps")
        mivarPar = New ParFile("FileName", "Empty", "Seismicity parameters stored in file:", ListExt, False)
        mvarParameters.Add(mivarPar.Name, mivarPar)
    End Sub
    ''' <summary>
    ''' The array's upper bound equals the bin count, so UBound gives the count: 5 bins -&gt; ReDim
    ''' (5) -&gt; 5. The result is 0 before any file is read.
    ''' </summary>
    Public ReadOnly Property NumMagBins() As Integer
        Get
            If mvarMagnitudes Is Nothing Then
                Return 0
            Else
                Return UBound(mvarMagnitudes)
            End If
        End Get
    End Property

    ''' <summary>
    ''' On a 2-D array UBound returns the first dimension's upper bound, which is the source count.
    ''' </summary>
    Public ReadOnly Property NumSources() As Integer
        Get
            If mvarPoissonRates Is Nothing Then
                Return 0
            Else
                Return UBound(mvarPoissonRates)
            End If
        End Get
    End Property
    Public ReadOnly Property Magnitudes() As Double()
        Get
            Return mvarMagnitudes
        End Get
    End Property
    Private ReadOnly Property FileName() As String
        Get
            Return DirectCast(Parameter("FileName").Value.ToString, String)
        End Get
    End Property

    ''' <summary>
    ''' Plots one rate-versus-magnitude curve per source along a red-blue colour scale and stops at
    ''' 50 curves. A source is drawn only if its largest rate is positive and at least three bins
    ''' are nonzero; rates 0, 0.02, 0 have one nonzero bin and are skipped. NCurvasor counts drawn
    ''' curves only, so a skipped source takes no colour slot.
    ''' </summary>
    Public Function GetImage(ByVal width As Integer, ByVal height As Integer) As Bitmap Implements ISeismicity.GetImage
        Dim NCurvas As Integer = 50
        Dim ColorStructureGRF As ColorStructure = ColorStructure.RedBlueStructure(255)
        Dim mivarGRF As MiniGRAPH = New MiniGRAPH(2, Color.Firebrick, Color.Beige, "0.0", "0E+00", "Magnitude", "Delta Lambda")

        Dim MagProbs As List(Of MagProbs)
        Dim Mags(), Rates() As Double
        Dim MaxRate As Double
        Dim LineColor As Color

        Dim NCurvasor As Integer = 0
        For k As Integer = 1 To Me.NumSources
            ' The source index k is passed as the location parameter.
            MagProbs = Me.GetMagnitudesAndProbabilities(0, k)
            ReDim Mags(MagProbs.Count)
            ReDim Rates(MagProbs.Count)
            MaxRate = -1.0E+20
            Dim MNonZeroBins As Integer = 0
            For j As Integer = 1 To MagProbs.Count
                Mags(j) = MagProbs(j - 1).Magnitude
                Rates(j) = MagProbs(j - 1).Probabilities.PoissonRate
                MaxRate = Math.Max(MaxRate, Rates(j))
                If Rates(j) > 0.0 Then MNonZeroBins = MNonZeroBins + 1
            Next
            If MaxRate > 0.0 And MNonZeroBins >= 3 Then
                LineColor = ColorStructureGRF.GetColor(NCurvasor + 1, NCurvas, 1)
                mivarGRF.AddCurva(1, LineColor, Mags, Rates)
                NCurvasor = NCurvasor + 1
                If NCurvasor >= NCurvas Then Exit For
            End If
        Next

        Using fnt As New Font(FontFamily.GenericSansSerif, 8)
            mivarGRF.DibujaEnBM(width, height, fnt, True, True, False, False)
        End Using
        Return mivarGRF.BM
    End Function
    ''' <summary>
    ''' Reads consecutive DBF fields starting at kini, one per entry of Parameters and in that
    ''' order, mirroring WriteToShape.
    ''' </summary>
    Public Sub LoadParametersFromShape(ByVal kini As Integer, _
                                       ByVal dbrec As WELTEZO.FileTypes.DBFRecord, _
                                       ByVal datFilePath As String) _
    Implements ISeismicity.LoadParametersFromShape
        Dim hsh As New Hashtable()
        Dim k As Integer = kini
        For Each item As Parametros.Interfases.IParameter In Me.Parameters
            hsh.Add(item.Name, dbrec.Valor(k).ToString.Trim)
            k = k + 1
        Next
        Me.SetParameters(datFilePath, hsh)
    End Sub
    Public ReadOnly Property Description() As String Implements ISeismicity.Description
        Get
            Dim txt As String = ""
            txt = txt & "File name: " & DirectCast(Parameter("FileName").Value.ToString, String) & vbCrLf & vbCrLf
            txt = txt & "Number of sources: " & Me.NumSources & vbCrLf
            txt = txt & "Number of bins: " & Me.NumMagBins & vbCrLf
            Return txt
        End Get
    End Property
    Public Function GetParametersForResFile() As String Implements ISeismicity.GetParametersForResFile
        Return " " & Me.FileName
    End Function
    ''' <summary>
    ''' Builds one entry per bin of the loaded file, pairing the bin magnitude with the chosen
    ''' source's stored rate. LocationParameter must convert with CInt to a source index from 1 to
    ''' NumSources, since matrix rows start at 1.
    ''' </summary>
    Public Function GetMagnitudesAndProbabilities(ByVal NMagCal As Integer, ByVal LocationParameter As Object) As List(Of MagProbs) Implements ISeismicity.GetMagnitudesAndProbabilities
        'Devuelve las probabilidades (y sus intervalos de confianza) correspondientes a las magnitudes...
        'LocationParameter debe ser un entero indicando cual de las fuentes de series temporales se debe usar...
        'NMagCal = 0 significa que se tienen que usar las magnitudes de los bins... 
        Dim LocationIndex As Integer = CInt(LocationParameter)
        Dim MagProbs As New List(Of MagProbs)
        For i As Integer = 1 To Me.NumMagBins
            Dim mivarMagProbs As New MagProbs()
            mivarMagProbs.Magnitude = Me.mvarMagnitudes(i)
            mivarMagProbs.Probabilities = New ProbabilityInfo(True, Me.mvarPoissonRates(LocationIndex, i), Nothing)
            MagProbs.Add(mivarMagProbs)
        Next
        Return MagProbs
    End Function
    ''' <summary>
    ''' Converts each rate to moment with CteC*exp(CteD*M) and sums over all sources and bins. For
    ''' rates r1 at M1 and r2 at M2 the total is CteC*(r1*exp(CteD*M1)+r2*exp(CteD*M2)). That one
    ''' total is copied to indices 1..UBound(Tf), so the time frames do not change it.
    ''' </summary>
    Public Function GetMomentRate(ByVal Tf() As Double) As Double() Implements ISeismicity.GetMomentRate
        Dim M0Rate As Double = 0.0
        For k As Integer = 1 To Me.NumSources
            'Calculamos las tasas anuales de momento equivalentes...
            'de cada una de las fuentes
            For j As Integer = 1 To Me.NumMagBins
                M0Rate = M0Rate + mvarPoissonRates(k, j) * SeismicityFactory.CteC * Math.Exp(SeismicityFactory.CteD * mvarMagnitudes(j))
            Next
        Next
        Dim N As Integer = UBound(Tf)
        Dim RetVal(N) As Double
        For i As Integer = 1 To N
            RetVal(i) = M0Rate
        Next
        Return RetVal
    End Function
    Public Function GetParametersForDatFile() As String Implements ISeismicity.GetParametersForDatFile
        Return FileName
    End Function
    ''' <summary>
    ''' Expects one line holding the file path. A relative path is joined to the dat file's folder
    ''' with a backslash. A failure in SetParameters is rethrown as InvalidCastException with the
    ''' original message.
    ''' </summary>
    Public Sub LoadFromDatFile(ByVal sr As System.IO.StreamReader, ByVal DatFilePath As String) Implements ISeismicity.LoadFromDatFile
        Dim line As String
        line = sr.ReadLine.Trim
        If System.IO.Path.IsPathRooted(line) = False Then
            line = DatFilePath & "\" & line
        End If
        Dim hsh As New Hashtable()
        hsh.Add("FileName", line)
        Try
            Me.SetParameters(DatFilePath, hsh)

        Catch ex As Exception
            Dim msg As String = "Error reading from dat file: " & vbCrLf & ex.Message
            Throw New InvalidCastException(msg)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the last bin's magnitude. The array is Nothing until Validate has read a file.
    ''' </summary>
    Public ReadOnly Property MaximumMagnitude() As Double Implements ISeismicity.MaximumMagnitude
        Get
            Return Me.mvarMagnitudes(Me.NumMagBins)
        End Get
    End Property
    Public ReadOnly Property MinimumMagnitude() As Double Implements ISeismicity.MinimumMagnitude
        Get
            Return Me.mvarMagnitudes(1)
        End Get
    End Property

    ''' <summary>
    ''' Loads the file while validating it. The layout is one item per line: a free header line, the
    ''' source count, the bin count, the bin magnitudes, then all rates of source 1, then source 2,
    ''' and so on. Each count or value line goes through Decode, so it may carry a label before a
    ''' colon. Read or conversion errors come back as messages instead of being thrown.
    ''' </summary>
    Public Function Validate(ByVal TimeFrames() As Double) As System.Collections.ArrayList Implements ISeismicity.Validate
        Dim myArr As New ArrayList()
        If FileName = "" Then
            myArr.Add("File name of generalized Poissonian sismicity file is blank")
            Return myArr
        End If
        ' FreeFile returns an unused legacy file number, and the Finally block closes it even when
        ' parsing fails.
        Dim mvarFileID As Integer = FreeFile()
        Try

            FileOpen(mvarFileID, FileName, OpenMode.Input, OpenAccess.Read)

            'Leemos el encabezado...
            Me.mvarHeader = LineInput(mvarFileID) & vbCrLf

            Dim NumSources As Integer = CInt(Decode(LineInput(mvarFileID)))
            Dim NumMagBins As Integer = CInt(Decode(LineInput(mvarFileID)))
            Me.mvarHeader = Me.mvarHeader & "NumSources: " & NumSources.ToString & vbCrLf
            Me.mvarHeader = Me.mvarHeader & "NumBins   : " & NumMagBins.ToString & vbCrLf
            ReDim Me.mvarMagnitudes(NumMagBins)
            For k As Integer = 1 To NumMagBins
                Me.mvarMagnitudes(k) = CDbl(Decode(LineInput(mvarFileID)))
            Next

            ReDim Me.mvarPoissonRates(NumSources, NumMagBins)
            For i As Integer = 1 To NumSources
                For j As Integer = 1 To NumMagBins
                    Me.mvarPoissonRates(i, j) = CDbl(Decode(LineInput(mvarFileID)))
                Next
            Next

        Catch ex As Exception
            myArr.Add(ex.Message)
        Finally
            FileClose(mvarFileID)
        End Try

        Return myArr
    End Function

    Public Function Parameters() As System.Collections.Generic.IList(Of Parametros.Interfases.IParameter) Implements ISeismicity.Parameters
        Dim lst As New List(Of Parametros.Interfases.IParameter)
        lst.Add(Parameter("FileName"))
        Return lst
    End Function
    Public Sub WriteToShape(ByVal InitialField As Integer, ByRef DBRec As WELTEZO.FileTypes.DBFRecord) Implements ISeismicity.WriteToShape
        Dim k As Integer = InitialField
        For Each item As Parametros.Interfases.IParameter In Me.Parameters
            DBRec.Valor(k) = item.Value.ToString
            k = k + 1
        Next
    End Sub

    ''' <summary>
    ''' Returns the trimmed text after the last colon: "NumBins : 12" -&gt; "12". A line with no
    ''' colon comes back whole and trimmed. An empty line yields no items, so index -1 raises an
    ''' exception, which Validate reports.
    ''' </summary>
    Private Function Decode(ByVal line As String) As Object
        Dim sep(0) As Char
        sep(0) = CChar(":")
        Dim items As String() = line.Split(sep, StringSplitOptions.RemoveEmptyEntries)
        Dim j As Integer = UBound(items)
        Return items(j).Trim
    End Function

    Public ReadOnly Property ShortName() As String Implements ISeismicity.ShortName
        Get
            Return "Generalized Poisson"
        End Get
    End Property
End Class
