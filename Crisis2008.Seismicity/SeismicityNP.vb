Imports Crisis2008.Enumeraciones
Imports Crisis2008.Text

''' <summary>
''' A non-Poissonian seismicity structure
''' </summary>
<Serializable()> _
Public Structure SeismicityNP

    Private mvarTotSrc As Integer
    Private mvarNbins As Integer
    Private mvarNs As Integer
    Private mvarNTf As Integer

    Private mvarMag() As Double
    Private mvarTf() As Double
    Private mvarFile As String

    ''' <summary>
    ''' Gets or sets the name of the file containing the non-Poisson rates
    ''' </summary>
    Public Property File As String
        Get
            Return mvarFile
        End Get
        Set(ByVal value As String)
            mvarFile = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the number of earthquake scenarios
    ''' </summary>
    Public ReadOnly Property NumS As Integer
        Get
            Return mvarNs
        End Get
    End Property

    ''' <summary>
    ''' Returns the number of magnitude-distance bins
    ''' </summary>
    Public ReadOnly Property NumBins As Integer
        Get
            Return mvarNbins
        End Get
    End Property

    ''' <summary>
    ''' Returns the number of points in the grid
    ''' </summary>
    Public ReadOnly Property NumPuntos As Integer
        Get
            Return mvarTotSrc
        End Get
    End Property

    ''' <summary>
    ''' Returns the mid point of a magnitude bin
    ''' </summary>
    Default Public ReadOnly Property Magnitud(ByVal index As Integer) As Double
        Get
            Return mvarMag(index)
        End Get
    End Property

    ''' <summary>
    ''' Returns the time frame at a given index
    ''' </summary>
    Public ReadOnly Property TimeFrame(ByVal index As Integer) As Double
        Get
            Return mvarTf(index)
        End Get
    End Property

    ''' <summary>
    ''' Validates the data in the file and returns a text with the errors
    ''' found in the file
    ''' </summary>
    ''' <param name="regionName">Name of the region in which the file was invoked</param>
    ''' <param name="Tf">Array of time frames in years</param>
    Public Function Valida(ByVal regionName As String, ByVal Tf() As Double) As String()
        ' Element 0 is left empty; messages start at index 1, so a length-1 array means no
        ' errors.
        Dim errores(0) As String

        ' In Visual Basic a Nothing string also equals "", so an unset name is caught here.
        If Me.File = "" Then
            ReDim errores(1)
            errores(1) = "File name of non-Poissoninan sismicity file is blank in region " & regionName
            Return errores
        End If

        Dim msg As String = ReadHeader()
        If msg <> "" Then
            ReDim errores(1)
            errores(1) = msg
            Return errores
        End If

        If Not Tf Is Nothing Then
            ' Tf is indexed from 1, so its upper bound is its number of time frames.
            If mvarNTf <> UBound(Tf) Then
                Crisis2008.Text.Text.AgregaError("The number of time frames in seismicty file " & Me.mvarFile _
                    & " (" & CStr(mvarNTf) & ") is different than the number of time frames given to the hazard model in the Global Parameters form", errores)
            Else
                For i As Integer = 1 To mvarNTf
                    If Tf(i) <> mvarTf(i) Then
                        Crisis2008.Text.Text.AgregaError("The value of time frame " & CStr(i) & " in seismicty file " & Me.mvarFile _
                            & " (" & CStr(mvarTf(i)) & ") is different than that given to the hazard model in the Global Parameters form (" & CStr(Tf(i)) & ")", errores)
                    End If
                Next
            End If
        End If

        Return errores
    End Function

    ''' <summary>
    ''' Reads the file header information and returns an empty string if successful
    ''' or an error message otherwise
    ''' </summary>
    Public Function ReadHeader() As String

        If Not IO.File.Exists(mvarFile) Then
            Return "Generalized seismicity file " & mvarFile & " does not exist"
        End If

        Try
            Using file1 As New IO.FileStream(mvarFile, IO.FileMode.Open, IO.FileAccess.Read)
            Using lector As New IO.BinaryReader(file1)

            ' The header is four Int32 counts in this order, followed by Nbins magnitudes and
            ' NTf time frames as doubles.
            mvarTotSrc = lector.ReadInt32()
            mvarNbins = lector.ReadInt32()
            mvarNTf = lector.ReadInt32()
            mvarNs = lector.ReadInt32()

            ' Arrays are 1-based here; element 0 of mvarMag and mvarTf is never filled.
            ReDim mvarMag(mvarNbins)
            For i As Integer = 1 To mvarNbins
                mvarMag(i) = lector.ReadDouble()
            Next

            ReDim mvarTf(mvarNTf)
            For i As Integer = 1 To mvarNTf
                mvarTf(i) = lector.ReadDouble()
            Next

            file1.Close()
            lector.Close()
            End Using
            End Using

            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Returns the probability of non-Poissonian earthquake scenarios at a given
    ''' source and magnitude-distance bin
    ''' </summary>
    Public Function NonPoissonProb(ByVal numSrc As Integer, ByVal numBin As Integer, ByRef AllZero As Boolean) As Double(,)

        Using file1 As New IO.FileStream(mvarFile, IO.FileMode.Open, IO.FileAccess.Read)
        Using lector As New IO.BinaryReader(file1)

        ' Row and column 0 are not read from the file; scenarios and time frames use indices
        ' from 1.
        Dim prob(mvarNs, mvarNTf) As Double
        Dim sum As Double
        AllZero = True

        ' Depends on ReadHeader having set the counts. Scenarios of one time frame are stored
        ' consecutively and time frames follow each other, so one seek then sequential reads
        ' cover all NTf*Ns values.
        file1.Position = GetPointer(numSrc, numBin, 1, 1)

        For w As Integer = 1 To mvarNTf

            sum = 0
            For s As Integer = 1 To mvarNs
                prob(s, w) = lector.ReadDouble()
                sum = sum + prob(s, w)
            Next

            ' Row 0 holds the probability that no scenario occurs in this time frame, 1 minus
            ' the scenario sum.
            prob(0, w) = 1 - sum
            ' AllZero stays True only when no time frame has a positive scenario sum.
            If sum > 0 Then AllZero = False
        Next

        file1.Close()
        lector.Close()

        Return prob
        End Using
        End Using

    End Function

    ''' <summary>
    ''' Returns the pointer (number of bytes) to a probability at a given magnitude-distance bin, 
    ''' time frame and earthquake scenario
    ''' </summary>
    Private Function GetPointer(ByVal numSitio As Integer, ByVal numMag As Integer, ByVal numTf As _
       Integer, ByVal numS As Integer) _
       As Long

        ' Data records are ordered by source, then magnitude-distance bin, then time frame,
        ' then scenario, each an 8-byte double, so one source spans Nbins*NTf*Ns doubles.
        Dim offSite As Long = 8 * mvarNbins * mvarNTf * mvarNs
        Dim offMag As Long = 8 * mvarNTf * mvarNs
        Dim offTf As Long = 8 * mvarNs
        Dim offS As Long = 8

        ''El encabezado tiene 16 bytes 
        Dim pointer As Long
        ' Skips four Int32 counts (16 bytes) plus the magnitude and time-frame doubles; e.g.
        ' Nbins=2, NTf=3 gives 16+8*5=56, and with Ns=4 source 2, bin 1 starts at 56+192=248.
        pointer = 16 + 8 * (mvarNbins + mvarNTf)
        pointer = pointer + offSite * (numSitio - 1)
        pointer = pointer + offMag * (numMag - 1)
        pointer = pointer + offTf * (numTf - 1)
        pointer = pointer + offS * (numS - 1)

        Return pointer
    End Function

End Structure
