Imports WELTEZO.FileTypes
Imports WELTEZO.RandomFunctions
Imports WELTEZO.MetadatosCAPRA
Imports Crisis.Geometry
Imports Crisis.Graph2
Imports Crisis.GeneralFunctions
Imports System.IO
Imports System.Drawing
Imports Crisis.Attenuation
Imports Crisis.GeneralClasses
Imports WELTEZO.SiteEffects

''' <summary>
''' AME of linear scenarios. The file holds the head written by WriteHead, followed by the scenario
''' records one after another.
''' </summary>
Public Class AMELineal
    Inherits AMEGeneral
    Implements IAME

    Private mvarEscLin As EscenarioLineal
    Private mvarFs As FileStream
    Private mvarPointers() As Long

    Sub New(ByVal numInt As Integer, numMom As Integer, newHazard As TipoAmenaza, newRandomType As TipoDistribucion, newMetadata As MetadatosCAPRA.MetaDatosCAPRA)
        mvarNumIntensities = numInt
        mvarNumMoments = numMom
        mvarHazardType = newHazard
        mvarRandomType = newRandomType
        mvarMetaDatos = newMetadata.SuperClon
        mvarCurrentScenarioNumber = 0
        mvarEscLin = New EscenarioLineal(numInt, numMom)
        mvarNumScenarios = 0

    End Sub

    ''' <summary>
    ''' Used before OpenRead. The head fields are filled by ReadHead.
    ''' </summary>
    Sub New()
        mvarEscLin = New EscenarioLineal(0, 0)

    End Sub

    ''' <summary>
    ''' Opens the file stream to write the AME
    ''' </summary>
    ''' <param name="Archivo">Filename</param>
    ''' <remarks>Calls to this function must be paired with calls to the Close method</remarks>
    Public Sub OpenWrite(ByVal Archivo As String)
        mvarFileName = Archivo
        mvarCurrentScenarioNumber = 0
        ' FileMode.Create truncates an existing file.
        mvarFs = New FileStream(Archivo, FileMode.Create, FileAccess.Write)
        ' The BinaryWriter is not disposed, because disposing it would close mvarFs, which
        ' AddScenario and Close still need.
        Dim bw As New BinaryWriter(mvarFs)
        ' The head written here carries the scenario count and bounds as they stand now. Close
        ' rewrites it with the final values.
        WriteHead(bw)

    End Sub

    ''' <summary>
    ''' Writes the Ame name and all its properties to a binary stream
    ''' </summary>
    ''' <param name="bw">The binary writer to the stream</param>
    Public Sub WriteHead(ByVal bw As System.IO.BinaryWriter)
        ' Field order and types here are the file format. ReadHead reads them back in exactly this
        ' order.
        bw.Write(MyClassName)
        mvarMetaDatos.escribirBinario(bw)
        ' The hazard type is stored as Int16 and the distribution type as Int32.
        bw.Write(CShort(mvarHazardType))
        bw.Write(CInt(mvarRandomType))
        bw.Write(mvarNumIntensities)
        bw.Write(mvarNumScenarios)
        bw.Write(mvarNumMoments)

    End Sub

    ''' <summary>
    ''' Reads an AME head from a binary stream
    ''' </summary>
    ''' <param name="br">The binary reader linked to that stream</param>
    ''' <remarks>The encoding must be the same as this used in WriteHead</remarks>
    Public Sub ReadHead(ByVal br As System.IO.BinaryReader)
        Dim nombre As String = br.ReadString
        ' The file must have been written by this class. Any other name is rejected before more is
        ' read.
        If nombre <> MyClassName Then
            Throw New InvalidCastException("Reading AME of the wrong class: " & nombre)
        End If

        If Not mvarMetaDatos.leerBinario(br) Then
            Throw New InvalidCastException("Errors reading metadata " & nombre)
        End If

        Dim vali As Integer
        Dim val As Short = br.ReadInt16
        mvarHazardType = val
        vali = br.ReadInt32
        mvarRandomType = CType(vali, TipoDistribucion)
        mvarNumIntensities = br.ReadInt32
        mvarNumScenarios = br.ReadInt32
        mvarNumMoments = br.ReadInt32

    End Sub

    ''' <summary>
    ''' Class to add al new linear scenario to the AME file
    ''' </summary>
    ''' <param name="newEsc">The object EscenarioLineal to add</param>
    ''' <remarks>The scenario is written to the stream opened with OpenWrite. 
    ''' The OpenWrite/AddScenario/Close sequence of calls is required
    ''' in the creation of the AME.</remarks>
    Public Sub AddScenario(ByVal newEsc As EscenarioLineal)
        Try
            ' Writes at the current stream position. Scenarios must be added one after another
            ' between OpenWrite and Close.
            newEsc.Write(mvarFs)
            mvarNumScenarios += 1

            Dim cab As New GridHeader
            ' Only the grid of intensity 1, moment 1 widens the metadata bounds.
            cab = newEsc.CurrentScenarioHeader(1, 1).SuperClon
            With mvarMetaDatos
                .WestBound = Math.Min(.WestBound, cab.Xlo)
                .EastBound = Math.Max(.EastBound, cab.Xhi)
                .NorthBound = Math.Max(.NorthBound, cab.Yhi)
                .SouthBound = Math.Min(.SouthBound, cab.Ylo)
            End With
        Catch ex As Exception
            ' Any failure, including a write error, is reported as this exception and the original
            ' cause is not kept.
            Throw New InvalidCastException("Trying to add a wrong escenario in Lineal AME v2")
        End Try
    End Sub

    Private Function GetLenghtNextScenario() As Long
        mvarEscLin.GetLengthNextScenario(Me.mvarFs)
    End Function

    ''' <summary>
    ''' Close the file stream
    ''' </summary>
    ''' <remarks>The method will close the file stream, writing the AMEhead</remarks>
    Public Sub Close() Implements IAME.Close
        If mvarFs IsNot Nothing Then
            If mvarFs.CanWrite Then 'rewrite the AMEhead
                ' The head is rewritten in place over the one written by OpenWrite. It must take
                ' exactly the same number of bytes, or the start of the first scenario is
                ' overwritten. The scenario count is a fixed Int32, and the metadata encoding must
                ' not grow when the bounds change.
                mvarFs.Position = 0
                Dim bw As New BinaryWriter(mvarFs)
                WriteHead(bw)
            End If
            mvarFs.Close()
        End If
        mvarFileName = ""
        ' The per-scenario arrays are reset to a single empty slot.
        ReDim mvarNombreEscenarios(0)
        ReDim mvarFrecuencias(0)
        ReDim mvarPointers(0)
        mvarEscLin.Close()
    End Sub

    ''' <summary>
    ''' Open the AME file reading its header and the current scenario
    ''' </summary>
    ''' <param name="Archivo">Filename</param>
    ''' <returns>True if the file is open correctly, false in other case</returns>
    ''' <remarks>The Method provides the first call to reading data from the AME and this is opened as read. 
    ''' Also, locates the file in the first scenario and the others are buffered. The first scenario is readen.</remarks>
    Public Function OpenRead(ByVal Archivo As String) As Boolean Implements IAMEParticular.OpenRead
        If Not File.Exists(Archivo) Then
            OpenRead = False
            Exit Function
        End If

        mvarFileName = Archivo
        mvarFs = New FileStream(Archivo, FileMode.Open, FileAccess.Read)
        Dim br As New BinaryReader(mvarFs)
        Try
            ReadHead(br)
        Catch
            mvarFs.Close()
            Throw
        End Try

        ' First scenario is stored as a LIndexSenario indexed 1...(numScenarios+1)
        ReDim mvarPointers(0 To mvarNumScenarios + 1)
        ReDim mvarNombreEscenarios(0 To mvarNumScenarios)
        ReDim mvarFrecuencias(0 To mvarNumScenarios)
        ' Pointers are stored as byte offset plus 1, and every seek subtracts 1. A head ending at
        ' byte 120 gives mvarPointers(1) = 121.
        mvarPointers(1) = mvarFs.Position + 1

        ' The other escenario is determined in base of its previous in the list
        For i = 1 To mvarNumScenarios
            mvarFs.Position = mvarPointers(i) - 1
            ' A new instance is made on each pass. The last one is kept and is filled by
            ' ReadScenario(1) below.
            mvarEscLin = New EscenarioLineal(NumIntensities, NumMoments)

            Dim delta As Long
            ' Reads scenario i's name and frequency into mvarEscLin and returns the record length
            ' in bytes. This is how the next record's start is found.
            delta = mvarEscLin.GetLengthNextScenario(mvarFs)
            ' mvarPointers(NumScenarios + 1) ends up marking the byte after the last scenario.
            mvarPointers(i + 1) = mvarPointers(i) + delta
            mvarNombreEscenarios(i) = mvarEscLin.Name
            mvarFrecuencias(i) = mvarEscLin.Frecuencia
        Next

        'El primer escenario siempre se carga en Current
        mvarCurrentScenarioNumber = 0
        ReadScenario(1)
        OpenRead = True

    End Function


    Public ReadOnly Property CurrentScenario As Object Implements IAME.CurrentScenario
        Get
            Return mvarEscLin
        End Get
    End Property

    Public Overrides Sub ReadScenario(NumScenario As Integer)
        ' Asking for the scenario already loaded does no I/O.
        If NumScenario = mvarCurrentScenarioNumber Then Exit Sub
        ' Out-of-range numbers are ignored silently and the current scenario stays loaded.
        If NumScenario <= 0 Or NumScenario > NumScenarios Then Exit Sub

        mvarFs.Position = mvarPointers(NumScenario) - 1
        mvarEscLin.Read(mvarFs, NumIntensities, NumMoments)
        mvarCurrentScenarioNumber = NumScenario
    End Sub

    Public Overrides Function GetOnlyScenarioGridHeader(numScenario As Integer) As GridHeader
        ' For the loaded scenario, the header of intensity 1, moment 1 is returned.
        If mvarCurrentScenarioNumber = numScenario Then
            GetOnlyScenarioGridHeader = Me.CurrentScenarioGridHeader(1, 1)
            Exit Function
        End If

        ' This moves the stream but does not change the loaded scenario. ReadScenario seeks before
        ' reading, so it is not affected.
        mvarFs.Position = mvarPointers(numScenario) - 1
        Dim br As New BinaryReader(mvarFs)
        ' Skips the string and the double that precede the grid header in each scenario record.
        br.ReadString()
        br.ReadDouble()
        Dim cab As New GridHeader
        GetOnlyScenarioGridHeader = GridHeader.Read(mvarFs)
    End Function

    Default Public Overrides ReadOnly Property CurrentScenarioGridHeader(NumIntensity As Integer, NumMoment As Integer) As GridHeader
        Get
            Return mvarEscLin.CurrentScenarioHeader(NumIntensity, NumMoment)
        End Get
    End Property

    Public Overrides Function GetIntensidad(NumScenario As Integer, NumInt As Integer, NumMoment As Integer, Posicion As PointType, Argumentos() As Double) As Double
        ' -10000 marks an invalid scenario, intensity or moment number. NaN is kept for a position
        ' outside the grid.
        If NumScenario <= 0 Or NumScenario > NumScenarios Then Return -10000
        If NumInt <= 0 Or NumInt > NumIntensities Then Return -10000
        If NumMoment <= 0 Or NumMoment > NumMoments Then Return -10000

        If NumScenario <> mvarCurrentScenarioNumber Then ReadScenario(NumScenario)

        If Not CurrentScenarioGridHeader(NumInt, NumMoment).InsideGrid(Posicion) Then Return Double.NaN

        Return mvarEscLin.GetZValueTriangular(Posicion, NumInt, NumMoment)
    End Function

    Public Overrides Function ComputeHazardMaps(ComputationGrid As Crisis2008.GeneralClasses.MallaCalculo, NumIntensity As Integer, ReturnPeriod() As Double, NumIntensityPoints As Integer, Zini As Double, Zfin As Double, SiteEffects() As MallaEfectosSitioSismo) As ModGRN()
        ' Return periods are read from index 1, and index 0 is ignored. An array declared (0 To 3)
        ' yields three maps.
        Dim NumHazardMaps As Integer = UBound(ReturnPeriod)
        If NumHazardMaps <= 0 Then Return Nothing

        Dim ords As New Ordenadas
        ' Intensity axis bounds. Zini = 0.1 and Zfin = 1 give 0.0333 to 3. With Zini <= 0 and Zfin
        ' = 1 the range is 0.003 to 3.
        Dim zmaxi As Double = 3 * Zfin
        Dim zmini As Double = Zini
        If zmini <= 0 Then
            zmini = zmaxi / 1000
        Else
            zmini = Zini / 3
        End If

        ords.Fill(zmini, zmaxi, 1)

        ' Point coordinates and counts come from scenario 1. Every scenario must have the same
        ' points in the same order.
        ReadScenario(1) ' Calculamos en escenario 1
        Dim arrayX() As Double = Me.mvarEscLin.ArregloX
        Dim arrayY() As Double = Me.mvarEscLin.ArregloY
        Dim numPoints As Integer = Me.mvarEscLin.NumPuntos
        Dim numPointsPerSection As Integer = Me.mvarEscLin.NumPuntosPorSeccion

        Dim medItln(0 To numPoints, 0 To NumIntensityPoints) As Double
        Dim randVar As New VariableAleatoria(Me.RandomVariableType)
        Dim currIntensity As Double

        For i = 1 To Me.NumScenarios

            ' Esta llamada actualiza los datos actuales con el escenario I
            ReadScenario(i)

            ' Se obtiene en esta condición el valor actual de la variable aleatoria 

            ' Se calcula la probabilidad de excedencia de las intensidades
            For j = 1 To numPoints
                ' Moment 1 is the central value and moment 2 the dispersion, so the file needs at
                ' least two moments.
                randVar.Central = Me.mvarEscLin(j, NumIntensity, 1)
                randVar.Dispersion = Me.mvarEscLin(j, NumIntensity, 2)
                For k = 1 To NumIntensityPoints
                    currIntensity = ords.IntensityLevel(k, NumIntensityPoints)
                    ' Adds each scenario's exceedance probability times its frequency.
                    ' Probabilities 0.5 and 0.9 with frequencies 0.01 and 0.002 sum to 0.0068.
                    medItln(j, k) = medItln(j, k) + randVar.ProbEx(currIntensity) * currentScenarioFrequency
                Next
            Next
            ' Progress as a percentage after each scenario. 4 scenarios give 25, 50, 75, 100.
            Me.disparaEvento(CDbl(i) / CDbl(NumScenarios) * 100)

        Next

        ' Este ciclo final realiza la Interpolación para cada periodo de retorno 
        ' y se obtiene la intensidad para ese periodo.
        Dim valsHzd(0 To numPoints, 0 To NumHazardMaps, 0 To 1) As Double
        Dim arrayInts(0 To NumIntensityPoints) As Double
        Dim arrayProbEx(0 To NumIntensityPoints) As Double
        Dim pInterp As Integer
        For j = 1 To NumHazardMaps
            If ReturnPeriod(j) > 0 Then
                For k = 1 To numPoints
                    For l = 1 To NumIntensityPoints
                        arrayProbEx(l) = medItln(k, l) ' Lista de Probabilidades de excedencia
                        arrayInts(l) = Math.Log(ords.IntensityLevel(l, NumIntensityPoints)) ' logaritmo de la serie de intensidades
                    Next
                    ' Interpolates over log intensity at the target rate 1/T. A 475-year return
                    ' period looks for about 0.0021.
                    valsHzd(k, j, 1) = Interpolation.AInterpola(arrayInts, arrayProbEx, NumIntensityPoints, 1 / ReturnPeriod(j), pInterp)
                Next
            End If

        Next

        ' Se calcula el escenario sintético, se crea una AME en disco temporal y se escribe este escenario único.

        Dim path As String = My.Application.Info.DirectoryPath & "\" & "temporal.ame"
        ' One intensity per return period and a single moment.
        Dim aux As New AMELineal(NumHazardMaps, 1, Me.HazardType, Me.RandomVariableType, New MetadatosCAPRA.MetaDatosCAPRA())
        aux.OpenWrite(path)
        Dim esc As New EscenarioLineal(arrayX, arrayY, valsHzd, numPointsPerSection, 1, "Name")
        aux.AddScenario(esc)
        aux.Close()

        ' Se abre la AME y se llena en un única vuelta los valores de intensidad por periodo de retorno
        aux = New AMELineal()
        aux.OpenRead(path)

        Dim valores(0 To NumHazardMaps) As ModGRN
        For j = 1 To NumHazardMaps
            If ReturnPeriod(j) > 0 Then
                ' The extreme initial z-limits let SetZValue narrow them to the real range.
                valores(j) = New ModGRN(Enumeraciones.TipoVariable.Aceleracion, ComputationGrid.Nlo, ComputationGrid.Nla, ComputationGrid.Loi, ComputationGrid.Lof, ComputationGrid.Lai, ComputationGrid.Laf, 1.0E+20, -1.0E+20)
                For k = 1 To ComputationGrid.Nlo
                    For m = 1 To ComputationGrid.Nla
                        Dim pos As PointType = ComputationGrid.LongLat(k, m)
                        currIntensity = aux.GetIntensidad(1, j, 1, pos, Nothing)
                        ' Grid nodes outside the synthetic scenario's grid get Zini.
                        If Double.IsNaN(currIntensity) Then currIntensity = Zini
                        valores(j).SetZValue(k, m, currIntensity)

                    Next
                Next
            Else
                ' Return periods <= 0 leave a Nothing entry, and index 0 of the result is always
                ' Nothing.
                valores(j) = Nothing
            End If
        Next

        aux.Close()
        Return valores

    End Function

    Public Overrides Function DrawPureBitMap(width As Integer, height As Integer, zoom As BoundingBox, numEscenario As Integer, numIntensity As Integer, numMoment As Integer, ce As ColorStructure) As Bitmap
        ' Loads the requested scenario only if it is not already loaded. The bitmap has a white
        ' background.
        If numEscenario <> mvarCurrentScenarioNumber Then ReadScenario(numEscenario)
        Dim grafWELTEZO As New GraficaWELTEZO(zoom, width, height, Color.White, New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular, GraphicsUnit.Point))
        Me.mvarEscLin.DrawBitMap(grafWELTEZO, numIntensity, numMoment, ce)
        Return grafWELTEZO.BM
    End Function

    Public Overrides Sub DrawBitMap(ByRef grafWELTEZO As GraficaWELTEZO, numEscenario As Integer, numIntensity As Integer, numMoment As Integer, ce As ColorStructure)
        If numEscenario <> mvarCurrentScenarioNumber Then ReadScenario(numEscenario)
        mvarEscLin.DrawBitMap(grafWELTEZO, numIntensity, numMoment, ce)

    End Sub
End Class
