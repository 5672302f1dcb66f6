' Stores parametric seismic hazard scenarios in a single binary file and reads them back one
' scenario at a time. On writing, OpenWrite lays down a head and the shared extra data
' (attenuation models and periods), AddScenario appends each scenario while widening the metadata
' bounds, and Close rewrites the head in place with the final scenario count. On reading, OpenRead
' parses the same head and extra data, then walks the file once to build a table of scenario start
' offsets plus each scenario's name and frequency. ReadScenario seeks through that table, and the
' intensity, header and bitmap queries load scenarios on demand.
Imports WELTEZO.HazardGrid
Imports WELTEZO.FileTypes
Imports WELTEZO.RandomFunctions
Imports System.IO
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports WELTEZO.MetadatosCAPRA
Imports Crisis.Graph2
Imports Crisis.Geometry


Public Class AMEParametrico2012
    Inherits AMEGeneral
    Implements IAME

    ''' <summary>
    ''' Holds the attenuation models and periods; every scenario object built here gets this same
    ''' instance, so they all see the models and periods from the constructor or the file.
    ''' </summary>
    Private mvarExtra As New DatosExtra2012
    Private mvarEscPar As EscenarioParametrico2012
    Private mvarFs As FileStream
    ''' <summary>
    ''' Scenario start offsets stored plus one (seek to value minus one), indexed from 1, with one
    ''' extra slot for the end of the last scenario.
    ''' </summary>
    Private mvarPointers() As Long

    Public Sub New(ByVal newMetadatos As MetaDatosCAPRA _
                   , ByVal Atmod() As Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel _
                   , ByVal Periodos() As Double)

        mvarMetaDatos = newMetadatos.SuperClon

        ' The arrays are treated as 1-based, so element 0 of Periodos and Atmod is ignored; a
        ' Periodos with upper bound 3 gives three intensities.
        mvarNumIntensities = UBound(Periodos)

        mvarCurrentScenarioNumber = 0

        Dim mvarNumAtmod As Integer = UBound(Atmod)
        mvarExtra.mvarAtMod.Clear()
        For i As Integer = 1 To mvarNumAtmod
            mvarExtra.mvarAtMod.Add(Atmod(i))
        Next

        ReDim mvarExtra.mvarPeriodo(UBound(Periodos))
        For i As Integer = 1 To UBound(Periodos)
            mvarExtra.mvarPeriodo(i) = Periodos(i)
        Next

        mvarEscPar = New EscenarioParametrico2012(mvarExtra)

        mvarRandomType = TipoDistribucion.Lognormal

    End Sub
    Public Sub New()

        mvarEscPar = New EscenarioParametrico2012(mvarExtra)
        mvarRandomType = TipoDistribucion.Lognormal

    End Sub

    ''' <summary>
    ''' Must follow OpenWrite, since the scenario is written to the stream it opened. Any failure,
    ''' whether in the write or the bounds update, surfaces as InvalidCastException.
    ''' </summary>
    Public Sub AddScenario(ByVal Esc As EscenarioParametrico2012)

        Try
            Dim esc1 As EscenarioParametrico2012 = Esc
            esc1.Write(mvarFs)
            mvarNumScenarios += 1

            ' Bounds grow from the header of intensity 1, moment 1 only, so the file extent is the
            ' union of those grids.
            mvarMetaDatos.WestBound = Math.Min(mvarMetaDatos.WestBound, esc1.CurrentScenarioHeader(1, 1).Xlo)
            mvarMetaDatos.EastBound = Math.Max(mvarMetaDatos.EastBound, esc1.CurrentScenarioHeader(1, 1).Xhi)

            mvarMetaDatos.NorthBound = Math.Max(mvarMetaDatos.NorthBound, esc1.CurrentScenarioHeader(1, 1).Yhi)
            mvarMetaDatos.SouthBound = Math.Min(mvarMetaDatos.SouthBound, esc1.CurrentScenarioHeader(1, 1).Ylo)

        Catch ex As Exception
            Throw New InvalidCastException("Trying to add a parametric scenario of the wrong type")
        End Try

    End Sub

    Public ReadOnly Property Periodos() As Double()
        Get
            Return mvarExtra.mvarPeriodo
        End Get
    End Property

    Public ReadOnly Property ModelosAtenuacion() As List(Of IAttenuationModel)
        Get
            Return mvarExtra.mvarAtMod
        End Get
    End Property

    ''' <summary>
    ''' Reads a grid header from the stream, then an Int32 that follows it, and returns that integer
    ''' as the scenario length.
    ''' </summary>
    Private Function GetLenghtNextScenario() As Long

        Dim br As New BinaryReader(mvarFs)
        Dim GridH As GridHeader = GridHeader.Read(mvarFs, 0)
        Dim esclen As Integer = br.ReadInt32

        Return esclen

    End Function
    ''' <summary>
    ''' Write AME head in File
    ''' </summary>
    ''' <param name="bw"></param>
    ''' <remarks></remarks>
    Public Sub WriteHead(ByVal bw As BinaryWriter)
        bw.Write(MyClassName)
        mvarMetaDatos.escribirBinario(bw)
        bw.Write(mvarNumIntensities)
        bw.Write(mvarNumScenarios)
    End Sub
    ''' <summary>
    ''' Read AME head in file
    ''' </summary>
    ''' <param name="br"></param>
    ''' <remarks></remarks>
    Public Sub ReadHead(ByVal br As BinaryReader)
        Dim name As String = br.ReadString
        ' Besides the current class name, the namespace-qualified name is also accepted, so files
        ' headed with either string open here.
        If name <> MyClassName And name <> "AMESVarios.AMEParametrico2012" Then
            Throw New InvalidCastException("Trying to read an AME of the wrong type: " & name)
        End If
        If Not mvarMetaDatos.leerBinario(br) Then
            Throw New InvalidCastException("Errors reading metadata: " & name)
        End If
        mvarNumIntensities = br.ReadInt32
        mvarNumScenarios = br.ReadInt32
        ' The moment count and hazard type are not stored in the head; every file read here is
        ' taken to have two moments and TipoAmenaza.Sismo.
        mvarNumMoments = 2
        mvarHazardType = TipoAmenaza.Sismo

    End Sub

    Public Sub OpenWrite(ByVal Archivo As String)
        'Abre el archivo para writing writen en un solo lugar
        mvarFileName = Archivo
        mvarCurrentScenarioNumber = 0

        ' FileMode.Create truncates any existing file. The head written next carries whatever
        ' scenario count is current; Close overwrites it later.
        mvarFs = New FileStream(Archivo, FileMode.Create, FileAccess.Write)
        Dim BW As New BinaryWriter(mvarFs)
        WriteHead(BW)

        mvarExtra.Write(BW)

    End Sub

    ''' <summary>
    ''' Puntero al último escenario
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Overloads ReadOnly Property CurrentScenario() As Object Implements IAME.CurrentScenario
        Get
            Return mvarEscPar
        End Get
    End Property
    ''' <summary>
    ''' Close writing file
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub Close() Implements IAME.Close

        If Not mvarFs Is Nothing Then
            If mvarFs.CanWrite Then
                'Write head
                mvarFs.Position = 0
                Dim BW As New BinaryWriter(mvarFs)
                WriteHead(BW)
                '---------
            End If
            mvarFs.Close()
        End If
        ' Resets the counts and tables so a later OpenRead or OpenWrite starts from empty state.
        mvarFileName = ""
        ReDim mvarPointers(-1)
        mvarNumScenarios = 0
        mvarNumIntensities = 0
        ReDim mvarNombreEscenarios(0)
        ReDim mvarFrecuencias(0)

    End Sub
    ''' <summary>
    ''' Leer un archivo
    ''' </summary>
    ''' <param name="Archivo">Nombre del archivo a leer</param>
    ''' <remarks></remarks>
    Public Function OpenRead(ByVal Archivo As String) As Boolean Implements IAME.OpenRead

        ' Dir returns an empty string for a missing file, so a missing file gives False rather
        ' than an exception.
        If Len(Dir(Archivo)) = 0 Then
            Return False
        End If

        mvarFileName = Archivo
        mvarFs = New FileStream(Archivo, FileMode.Open, FileAccess.Read)
        Dim BR As New BinaryReader(mvarFs)

        Try
            Me.ReadHead(BR)
        Catch
            mvarFs.Close()
            Throw
        End Try
        mvarExtra.Read(BR, mvarNumIntensities)

        mvarEscPar = New EscenarioParametrico2012(mvarExtra)

        ReDim mvarPointers(mvarNumScenarios + 1)
        ReDim mvarFrecuencias(mvarNumScenarios)
        ReDim mvarNombreEscenarios(mvarNumScenarios)


        ' Worked example: if the extra data ends at byte 500, pointers(1)=501 and the seek goes to
        ' 500; a scenario of length 1200 then gives pointers(2)=1701, so the next seek is to byte
        ' 1700.
        mvarPointers(1) = mvarFs.Position + 1
        Dim lLength As Long
        For i As Integer = 1 To mvarNumScenarios

            mvarFs.Position = mvarPointers(i) - 1
            lLength = mvarEscPar.GetLengthNextScenario(mvarFs)
            mvarPointers(i + 1) = mvarPointers(i) + lLength

            'Leemos Inicialmente el nombre de escenario y la frecuencia. Esto para poder hacer la matriz de suma
            mvarNombreEscenarios(i) = mvarEscPar.Name
            mvarFrecuencias(i) = mvarEscPar.Frequency

        Next

        mvarCurrentScenarioNumber = 0
        ' Resetting the current number to 0 first makes ReadScenario(1) actually load, since it
        ' skips a scenario it already holds.
        ReadScenario(1)
        mvarRandomType = TipoDistribucion.Lognormal

        Return True

    End Function
    ''' <summary>
    ''' Listar valores del escenario actual
    ''' </summary>
    ''' <param name="NumIntensity"></param>
    ''' <param name="NumMoment"></param>
    ''' <value></value>
    ''' <remarks></remarks>
    Default Public Overloads Overrides ReadOnly Property CurrentScenarioGridHeader(ByVal NumIntensity As Integer, ByVal NumMoment As Integer) As GridHeader
        Get
            Return mvarEscPar.CurrentScenarioHeader(NumIntensity, NumMoment)
        End Get
    End Property
    ''' <summary>
    ''' Lee un escenario
    ''' </summary>
    ''' <param name="NumScenario">Número de escenario</param>
    ''' <remarks></remarks>
    Public Overrides Sub ReadScenario(ByVal NumScenario As Integer)

        If NumScenario = mvarCurrentScenarioNumber Then
            Exit Sub
        End If

        ' Out-of-range numbers are ignored silently, and the previously loaded scenario stays
        ' current.
        If NumScenario <= 0 Or NumScenario > NumScenarios Then Exit Sub

        ' A fresh scenario object is created per load but shares mvarExtra, so models and periods
        ' are not read again.
        mvarEscPar = New EscenarioParametrico2012(mvarExtra)
        mvarFs.Position = mvarPointers(NumScenario) - 1
        mvarEscPar.Read(mvarFs, NumIntensities)
        mvarCurrentScenarioNumber = NumScenario

    End Sub
    Public Overrides Function GetOnlyScenarioGridHeader(ByVal numScenario As Integer) As GridHeader
        ' For the loaded scenario this returns the intensity 1, moment 1 header without touching
        ' the stream.
        If mvarCurrentScenarioNumber = numScenario Then Return Me.CurrentScenarioGridHeader(1, 1)

        ' Reads only the name, frequency and grid header at the start of the scenario record;
        ' ReadScenario seeks before reading, so the loaded scenario is not affected.
        mvarFs.Position = mvarPointers(numScenario) - 1
        Dim br As New BinaryReader(mvarFs)
        ' Skips the scenario name and frequency, which precede the grid header in each record.
        br.ReadString()
        br.ReadDouble()
        Return GridHeader.Read(mvarFs)
    End Function

    ''' <summary>
    ''' Argumentos is not used; the value comes from the scenario grid at Posicion after loading
    ''' NumScenario if needed.
    ''' </summary>
    Public Overrides Function GetIntensidad(ByVal NumScenario As Integer, ByVal NumInt As Integer, ByVal NumMoment As Integer, ByVal Posicion As PointType, ByVal Argumentos() As Double) As Double
        If NumScenario <> mvarCurrentScenarioNumber Then ReadScenario(NumScenario)
        Return mvarEscPar.GetIntensity(Posicion, NumInt, NumMoment)
    End Function

    ''' <summary>
    ''' Return the bitmap with only the values.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function DrawPureBitMap(ByVal width As Integer, ByVal height As Integer, ByVal zoom As BoundingBox, ByVal numEscenario As Integer, ByVal numIntensity As Integer, ByVal numMoment As Integer, ByVal ce As ColorStructure) As System.Drawing.Bitmap

        If numEscenario <> Me.mvarCurrentScenarioNumber Then
            ReadScenario(numEscenario)
        End If
        ' The canvas is white with an 8-point sans-serif font; the scenario draws its values onto
        ' it and the bitmap is returned.
        Dim Grafica As New GraficaWELTEZO(zoom, width, height, Color.White, New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular, GraphicsUnit.Point))
        mvarEscPar.DrawBitMap(Grafica, numIntensity, numMoment, ce)

        Return Grafica.BM


    End Function


End Class
