' Reads a non-Poisson seismicity model from a binary file. For each source, magnitude bin and time
' frame, the file gives the probabilities of 1 to Ns events. ReadHeader fills the counts,
' magnitudes and time frames, and GetPointer turns a (source, bin, frame, count) index into a byte
' offset. GetMagnitudesAndProbabilities uses both to read one source's block and adds the
' zero-event probability as the complement. GetMomentRate and Validate call ReadHeader themselves,
' while the other readers rely on header fields left by an earlier call. The file name is the only
' parameter, set from shape records or a .dat line.
Option Strict On

Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Enumeraciones
Imports Crisis2008.Text
Imports WELTEZO.FileTypes

Imports Crisis.Geometry
Imports Crisis2008.Exceptions
Imports System.ComponentModel

''' <summary>
''' Seismicity Model with arbitrary probability functions for each source and
''' each magnitude.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class GeneralizedNP
    Inherits BaseSeismicity
    Implements ISeismicity

    ''' <summary>
    ''' Header counts stay zero until ReadHeader succeeds: total sources, magnitude bins, time
    ''' frames and the largest event count stored per record.
    ''' </summary>
    Private mvarTotSrc As Integer = 0
    Private mvarNbins As Integer = 0
    Private mvarNs As Integer = 0
    Private mvarNTf As Integer = 0

    ''' <summary>
    ''' Both arrays are 1-based, since ReDim(n) makes n+1 slots and slot 0 is left unused at zero.
    ''' </summary>
    Private mvarMag() As Double
    Private mvarTf() As Double

    ''' <summary>
    '''     Creates a new GeneralizedNP Seismicity Model whose data are read from a file.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        Dim a As ParFile
        ' Registers the single parameter under the key "FileName", which the FileName property,
        ' Parameters and LoadFromDatFile all look up, limited to *.nps files.
        a = New ParFile("FileName", "Empty", "Seismicity parameters stored in file:", New ArrayList(New String() {"*.nps"}), False)
        mvarParameters.Add(a.Name, a)
    End Sub

    Private ReadOnly Property FileName() As String
        Get
            Return Parameter("FileName").Value.ToString()
        End Get
    End Property

    Public ReadOnly Property NumS() As Integer
        Get
            Return mvarNs
        End Get
    End Property

    Public ReadOnly Property NumBins() As Integer
        Get
            Return mvarNbins
        End Get
    End Property

    Public ReadOnly Property NumPuntos() As Integer
        Get
            Return mvarTotSrc
        End Get
    End Property

    Public ReadOnly Property Magnitudes() As Double()
        Get
            Return mvarMag
        End Get
    End Property

    ''' <summary>
    ''' The index is 1-based like the array it reads, so index 0 returns the unused slot.
    ''' </summary>
    Default Public ReadOnly Property Magnitud(ByVal index As Integer) As Double
        Get
            Return mvarMag(index)
        End Get
    End Property


    Public ReadOnly Property TimeFrame(ByVal index As Integer) As Double
        Get
            Return mvarTf(index)
        End Get
    End Property

    ''' <summary>
    ''' NumSources and NumMagBins, the names the other file-based model uses, give NumPuntos and
    ''' NumBins.
    ''' </summary>
    Public Overrides Function GetSeismicityParameter(ByVal name As String) As Object
        Select Case name
            Case "NumSources" : Return NumPuntos
            Case "NumMagBins" : Return NumBins
        End Select
        Return MyBase.GetSeismicityParameter(name)
    End Function

    Private Function ReadHeader() As String


        ' Errors come back as message text rather than exceptions, and an empty string means
        ' success; callers test against "".
        If Not IO.File.Exists(FileName) Then
            Return "Generalized seismicity file " & FileName & " does not exist"
        End If

        'read header information
        Dim br As IO.BinaryReader
        Dim fs As IO.FileStream = Nothing
        Try
            fs = New System.IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
            br = New System.IO.BinaryReader(fs)

            ' Header layout is four Int32 counts, then Nbins magnitudes and NTf time frames as
            ' Doubles, which is the size GetPointer skips.
            mvarTotSrc = br.ReadInt32
            mvarNbins = br.ReadInt32
            mvarNTf = br.ReadInt32
            mvarNs = br.ReadInt32

            ReDim mvarMag(mvarNbins)

            For i As Integer = 1 To mvarNbins
                mvarMag(i) = br.ReadDouble
            Next

            ReDim mvarTf(mvarNTf)

            For i As Integer = 1 To mvarNTf
                mvarTf(i) = br.ReadDouble
            Next

            fs.Close()
            br.Close()

            Return ""

        Catch ex As Exception
            ' On failure the counts read so far stay in the fields, so a partial header may
            ' remain.
            If fs IsNot Nothing Then fs.Close()
            Return ex.Message
        End Try

    End Function

    Private Function GetPointer(ByVal numSitio As Integer, ByVal numMag As Integer, ByVal numTf As Integer, ByVal numS As Integer) As Long

        Dim SrcTot As Long
        Dim TF As Long
        Dim NSize As Long
        Dim SSize As Long

        'cabecera
        Dim Pointer As Long = 4L + 4L + 4L + 4 + 8 * (mvarNbins + mvarNTf)

        ' Records are ordered by source, then magnitude bin, then time frame, with event count
        ' innermost, each as an 8-byte Double. With Nbins=5, NTf=2 and Ns=3, SrcTot=240, TF=48 and
        ' NSize=24, so (2,3,1,1) lands at 72+240+96=408.
        SrcTot = 8 * mvarNbins * mvarNTf * mvarNs

        TF = 8 * mvarNTf * mvarNs

        NSize = 8 * mvarNs

        SSize = 8

        Pointer += SrcTot * (numSitio - 1)
        Pointer += TF * (numMag - 1)
        Pointer += NSize * (numTf - 1)
        Pointer += SSize * (numS - 1)


        Return Pointer

    End Function

    ''' <summary>
    ''' Writes a reduced description (only parameters) about the seismicity object to a DBF Record.
    ''' </summary>
    ''' <param name="InitialField">Index of the first field in registry used to store information.</param>
    ''' <param name="DBRec">DBRecord object on which store the description information.</param>
    ''' <remarks>
    ''' This procedure is used to export Seismicity Data objects to a shape file.
    ''' </remarks>
    Public Sub WriteToShape(ByVal InitialField As Integer, ByRef DBRec As DBFRecord) Implements Crisis2008.Seismicity.ISeismicity.WriteToShape
        Dim k As Integer

        k = InitialField
        ' Fields are written in the order Parameters returns; LoadParametersFromShape reads them
        ' back in that same order, so the two must stay aligned.
        For Each a As IParameter In Me.Parameters
            DBRec.Valor(k) = a.Value.ToString()
            k += 1
        Next
    End Sub

    Public Function GetImage(ByVal width As Integer, ByVal height As Integer) As System.Drawing.Bitmap Implements ISeismicity.GetImage

        Dim cs As Crisis.Graph2.ColorStructure
        cs = Crisis.Graph2.ColorStructure.RedBlueStructure(255)

        Dim c As System.Drawing.Color

        Dim i As Integer
        Dim j As Integer

        Dim lecLoop As List(Of MagProbs)
        Dim tsunamis As Integer

        Dim probExcedencia() As Double
        Dim m() As Double

        Dim Mgraph As WELTEZO.MiniGraph.MiniGRAPH = New WELTEZO.MiniGraph.MiniGRAPH(2, Drawing.Color.Firebrick, Drawing.Color.Beige, "0.0", "0E+00", "Magnitude", "Pr(>=1 events)")

        ' At most the first ten sources are drawn, and each gets its own colour along the red-blue
        ' scale.
        tsunamis = Math.Min(Me.NumPuntos, 10)

        ' Only the first time frame is used for the remark and the curves.
        Mgraph.SetRemark("Pr(>=1 events) in " & Format(Me.TimeFrame(1), "0") & " years")

        For j = 1 To tsunamis
            ' Source numbers passed as the location are 1-based, matching GetPointer's subtraction
            ' of one.
            lecLoop = Me.GetMagnitudesAndProbabilities(0, j)

            ReDim m(lecLoop.Count)
            ReDim probExcedencia(lecLoop.Count)

            For i = 1 To lecLoop.Count
                m(i) = lecLoop(i - 1).Magnitude

                ' One minus the (0, 1) entry gives the chance of at least one event in the first
                ' time frame, as the axis label states.
                probExcedencia(i) = 1.0# - lecLoop(i - 1).Probabilities.NonPoissonProbabilities(0, 1)

            Next

            c = cs.GetColor(j, tsunamis, 1.0#)
            Mgraph.AddCurva(1, c, m, probExcedencia)

        Next

        ' The font is disposed as soon as drawing into the bitmap is done.
        Using fnt As New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 8.0!)
            Mgraph.DibujaEnBM(width, height, fnt, True, True, False, False)
        End Using

        Return Mgraph.BM
    End Function

    ''' <summary>
    ''' Loads the seismicity parameters from a dbrecord object (for shape import purposes).
    ''' </summary>
    ''' <param name="kini">First field to read in the dbrecord.</param>
    ''' <param name="dbrec">dbRecord object.</param>
    ''' <remarks>
    ''' Parameters need to be written in the databese using function WriteToShape
    ''' </remarks>
    Public Sub LoadParametersFromShape(ByVal kini As Integer, ByVal dbrec As DBFRecord, ByVal datFilePath As String) Implements Crisis2008.Seismicity.ISeismicity.LoadParametersFromShape
        Dim Keys As New Hashtable
        Dim i As Integer

        i = kini

        For Each a As IParameter In Me.Parameters
            ' Values are trimmed and keyed by parameter name before SetParameters applies them.
            Keys.Add(a.Name, dbrec.Valor(i).ToString().Trim)
            i += 1
        Next

        Me.SetParameters(datFilePath, Keys)
    End Sub

    ''' <summary>
    ''' Returns a detailed description of the seismicity object.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Description() As String Implements Crisis2008.Seismicity.ISeismicity.Description
        Get
            Dim s As String = ""

            s &= "File name: " & Parameter("FileName").Value.ToString() & vbCrLf & vbCrLf
            s &= "Number of sources:     " & Me.NumPuntos & vbCrLf
            s &= "Number of bins:        " & Me.NumBins & vbCrLf
            s &= "Number of events (s) : " & Me.NumS & vbCrLf

            Return s
        End Get
    End Property

    ''' <summary>
    ''' Parameters to be written in the results files.
    ''' </summary>
    Public Function GetParametersForResFile() As String Implements ISeismicity.GetParametersForResFile
        Return " " & Me.FileName
    End Function


    Public Function GetMagnitudesAndProbabilities(ByVal NMagCal As Integer, ByVal LocationParameter As Object) As System.Collections.Generic.List(Of MagProbs) Implements ISeismicity.GetMagnitudesAndProbabilities

        Dim Numero As Integer
        Dim Probs(,) As Double

        ' CInt turns the location into the 1-based source number used for seeking.
        Numero = CInt(LocationParameter)

        'leer el archivo
        Dim br As IO.BinaryReader
        Dim fs As IO.FileStream

        ' The file is reopened on every call without rereading the header, so the counts and
        ' magnitudes must already match this file.
        fs = New System.IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
        br = New System.IO.BinaryReader(fs)


        ' Rows 1..Ns hold the probability of that many events and row 0 the zero-event complement;
        ' columns are time frames 1..NTf.
        ReDim Probs(mvarNs, mvarNTf)

        Dim lec As New List(Of MagProbs)

        Try
        For imag As Integer = 1 To Me.NumBins

            Dim MP As New MagProbs
            MP.Magnitude = Me.Magnitud(imag)

            Dim suma As Double

            ' One seek per bin is enough because all frames and counts of a bin follow each other
            ' in the file, frame by frame.
            fs.Position = GetPointer(Numero, imag, 1, 1)
            For itf As Integer = 1 To Me.mvarNTf
                suma = 0
                For isre As Integer = 1 To mvarNs

                    Probs(isre, itf) = br.ReadDouble
                    suma += Probs(isre, itf)

                Next
                ' The zero-event probability is the complement of the stored ones; for example,
                ' 0.1, 0.05 and 0.01 leave 0.84.
                Probs(0, itf) = 1.0# - suma
            Next

            MP.Probabilities = New ProbabilityInfo(False, 0, Probs)
            lec.Add(MP)

        Next

        Finally
        ' The stream is closed even when a read fails, and the exception still propagates to the
        ' caller.
        fs.Close()
        br.Close()
        End Try

        Return lec

    End Function

    Public Function GetMomentRate(ByVal Tf() As Double) As Double() Implements ISeismicity.GetMomentRate

        ' The header is reread so that the counts and time frames match the current file; a
        ' failure becomes an InvalidOperationException carrying the message.
        Dim headerError As String = Me.ReadHeader()
        If headerError <> "" Then
            Throw New System.InvalidOperationException(headerError)
        End If

        Dim ReturnValue(mvarNTf) As Double

        For source As Integer = 1 To Me.NumPuntos
            Dim md As List(Of MagProbs)
            md = Me.GetMagnitudesAndProbabilities(0, source)

            For Each mp As MagProbs In md
                ' Each magnitude contributes CteC*exp(CteD*M) per event, using the constants from
                ' SeismicityFactory.
                Dim rate As Double = SeismicityFactory.CteC * Math.Exp(SeismicityFactory.CteD * mp.Magnitude)
                If mp.Probabilities.AllZero = False Then

                    For isre As Integer = 1 To mvarNs
                        For itf As Integer = 1 To mvarNTf
                            ' Weighting by event count s gives the expected number of events; for
                            ' example, P(1)=0.1 and P(2)=0.05 add 0.2 events times the rate.
                            ReturnValue(itf) += mp.Probabilities.NonPoissonProbabilities(isre, itf) * isre * rate
                        Next
                    Next

                End If
            Next
        Next

        For itf As Integer = 1 To mvarNTf
            ' Each total is divided by the length of its time frame from the file, giving an
            ' amount per unit of that length.
            ReturnValue(itf) /= Me.TimeFrame(itf)
        Next

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Paramters to be written in the .DAT file.
    ''' </summary>
    ''' <remarks>
    ''' This function omits the path name of the file with data in order to avoid problems
    ''' with relative/absolute paths.
    ''' </remarks>
    Public Function GetParametersForDatFile() As String Implements ISeismicity.GetParametersForDatFile
        Return FileName
    End Function

    Public Sub LoadFromDatFile(ByVal sr As IO.StreamReader, ByVal DatFilePath As String) Implements ISeismicity.LoadFromDatFile
        Dim KeysLine As String
        Dim SKeysValues As Hashtable

        ' Quotes become spaces and are trimmed away, so a quoted name and a bare name give the
        ' same path.
        KeysLine = sr.ReadLine.Replace("""", " ").Trim

        'test if the path is relative to absolute
        If IO.Path.IsPathRooted(KeysLine) = False Then
            ' A relative name is joined to the .dat folder with a backslash.
            KeysLine = DatFilePath & "\" & KeysLine
        End If

        SKeysValues = New Hashtable
        SKeysValues.Add("FileName", KeysLine)

        Try
            Me.SetParameters(DatFilePath, SKeysValues)
        Catch ex As Exception
            Dim s As String
            s = "Error reading from dat file: " & vbCrLf & ex.Message
            ' Any failure is rethrown as InvalidCastException with a prefix, and the original type
            ' is dropped.
            Throw New System.InvalidCastException(s)
        End Try

    End Sub

    Public ReadOnly Property MaximumMagnitude() As Double Implements ISeismicity.MaximumMagnitude
        Get
            ' With zero bins no loop runs and -1E+20 is returned; the minimum likewise returns
            ' 1E+20.
            Dim mmax As Double = -1.0E+20

            For i As Integer = 1 To Me.NumBins
                mmax = Math.Max(mmax, Me.Magnitud(i))
            Next

            Return mmax

        End Get
    End Property

    Public ReadOnly Property MinimumMagnitude() As Double Implements ISeismicity.MinimumMagnitude
        Get
            Dim mmin As Double = 1.0E+20

            For i As Integer = 1 To Me.NumBins
                mmin = Math.Min(mmin, Me.Magnitud(i))
            Next

            Return mmin
        End Get
    End Property

    Public Function Validate(ByVal TimeFrames() As Double) As ArrayList Implements ISeismicity.Validate
        Dim ReturnValue As New ArrayList
        Dim s As String

        ' A blank name is reported alone, and the header is not read.
        If Me.FileName = "" Then
            ReturnValue.Add("File name of non-Poissoninan sismicity file is blank")
            Return ReturnValue
        End If

        s = Me.ReadHeader
        If s <> "" Then
            ReturnValue.Add(s)
            Return ReturnValue
        End If

        If TimeFrames Is Nothing = False Then
            ' UBound is compared with NTf, so TimeFrames is expected to be 1-based with an unused
            ' slot 0; the values are then compared by exact equality.
            If mvarNTf <> UBound(TimeFrames) Then
                ReturnValue.Add("The number of time frames in seismicty file " & FileName & " (" & mvarNTf & ") is different than the number of time frames given to the hazard model in the Global Parameters form")
            Else
                For i As Integer = 1 To mvarNTf
                    If TimeFrames(i) <> mvarTf(i) Then
                        ReturnValue.Add("The value of time frame " & i & " in seismicty file " & FileName & " (" & mvarTf(i) & ") is different than that given to the hazard model in the Global Parameters form (" & TimeFrames(i) & ")")
                    End If
                Next
            End If
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' A new list holding only the FileName parameter is built on each call.
    ''' </summary>
    Public Function Parameters() As System.Collections.Generic.IList(Of Crisis2008.Parametros.Interfases.IParameter) Implements Crisis2008.Seismicity.ISeismicity.Parameters
        Dim ReturnValue As List(Of IParameter)
        ReturnValue = New List(Of IParameter)
        ReturnValue.Add(Me.Parameter("FileName"))

        Return ReturnValue
    End Function

    Public ReadOnly Property ShortName As String Implements ISeismicity.ShortName
        Get
            Return "Generalized NP"
        End Get
    End Property
End Class
