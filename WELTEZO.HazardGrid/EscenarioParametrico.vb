' Computes ground-motion intensity maps for one parametric earthquake scenario from a source
' geometry, a magnitude, soil-type polygons and the attenuation models and periods held in a
' DatosExtraParametrico. GetIntensity finds the polygon containing a point to pick its soil type.
' It then gets a source distance and depth from the focus and asks that soil's attenuation model
' for a random variable, returning its central value or its dispersion. GeneraCabezas calls
' GetIntensity to set each grid header's Z range, so it must run only after the focus, polygons,
' soils and attenuation data are in place; the full constructor and Read both call it last. Read
' and Write exchange a binary scenario record, while DatosExtraParametrico reads and writes the
' shared models and periods separately.
Option Explicit On
Imports System.IO
Imports System.Drawing
Imports WELTEZO.FileTypes
Imports Crisis.Attenuation.Attenuation
Imports Crisis.GeneralFunctions.Enumerations
Imports Crisis.GeneralClasses.Clases
Imports WELTEZO.RandomFunctions
Imports Crisis.Geometry

Public Class EscenarioParametrico

    ''' <summary>
    ''' Indexed (intensity, moment), both from 1; row and column 0 stay empty. Only GeneraCabezas
    ''' fills it, and GetIntensity needs the matching entry before it can answer.
    ''' </summary>
    Private mvarCabeza(,) As GridHeader  'cabecera de los distintos grids 
    Private mvarFoco As ParamJB          'Foco del terremoto
    Private mvarOrigen As PointType      'Vector que determina la posición de la fuente
    Private mvarMagnitud As Double       'Magnitud terremoto principal
    Private mvarTipoFuente As TipoSource 'Tipo de distancia: Puntual........etc
    Private mvarK1, mvarK2 As Double     'Coeficientes para el rigidez (radio) de la fuente.
    ''' <summary>
    ''' mvarImo(0) is the soil type used outside every polygon, and mvarImo(i) pairs with
    ''' mvarPolate(i) for i from 1. Each value is an index into Atenua.mvarAtMod.
    ''' </summary>
    Private mvarImo() As Short           'Tipo de suelo medio de cada uno de los polígonos
    ''' <summary>
    ''' Polygons sit at 1..UBound; slot 0 is never used for lookup or writing.
    ''' </summary>
    Private mvarPolate() As Poligono 'Polígonos que delimitan los tipos de suelo

    Private Atenua As New DatosExtraParametrico
    ''' <summary>
    ''' Equals the upper bound of the period array, so it counts periods stored at 1..n.
    ''' </summary>
    Private mvarNumIntensities As Integer
    'nombre del fichero y frecuencia
    Private mvarFrequency As Double = 0.0#
    Private mvarName As String = ""
    ''' <summary>
    ''' Also clears the DatosExtraParametrico passed in, which any other scenario given the same
    ''' object also sees.
    ''' </summary>
    Public Sub Close()
        ReDim mvarImo(0)
        ReDim mvarCabeza(0, 0)
        Atenua.Close()
    End Sub
    ''' <summary>
    ''' Builds no grid headers, because bounds of (-1, -1) give an empty array.
    ''' CurrentScenarioHeader and GetIntensity therefore fail until Read or GeneraCabezas runs.
    ''' </summary>
    Sub New(ByVal newExtraData As DatosExtraParametrico)
        mvarNumIntensities = UBound(newExtraData.mvarPeriodo)
        ReDim mvarCabeza(-1, -1)
        mvarFoco = New ParamJB
        mvarOrigen = New PointType
        mvarMagnitud = 0
        mvarTipoFuente = 2
        mvarK1 = 0
        mvarK2 = 0
        Atenua = newExtraData

        ReDim mvarImo(0)
        mvarImo(0) = 0
        ReDim mvarPolate(0)
        mvarPolate(0) = New Poligono(0)
    End Sub
    ''' <summary>
    ''' Imo needs entries 0..NPolAte and PolAte needs entries 1..NPolAte; slot 0 of PolAte is not
    ''' read.
    ''' </summary>
    Sub New(ByVal grdHeader As GridHeader, _
            ByVal foco As ParamJB, _
            ByVal newOrigen As PointType, _
            ByVal newMag As Double, _
            ByVal newTipo As TipoSource, _
            ByVal newK1 As Double, _
            ByVal newK2 As Double, _
            ByVal NPolAte As Integer, _
            ByVal Imo() As Short, _
            ByVal PolAte() As Poligono, _
            ByVal newExtraData As DatosExtraParametrico, _
            ByVal newFrecuency As Double, _
            ByVal newName As String)
        mvarFrequency = newFrecuency
        mvarName = newName
        mvarNumIntensities = UBound(newExtraData.mvarPeriodo)
        mvarFoco = New ParamJB
        mvarFoco.IgualaCon(foco)
        mvarOrigen = New PointType(newOrigen)
        mvarMagnitud = newMag
        mvarTipoFuente = newTipo
        mvarK1 = newK1
        mvarK2 = newK2
        Atenua = newExtraData

        ReDim mvarPolate(NPolAte)
        ReDim mvarImo(NPolAte)
        Dim i As Integer

        For i = 0 To NPolAte
            mvarImo(i) = Imo(i)
        Next i
        For i = 1 To NPolAte
            mvarPolate(i) = New Poligono(PolAte(i))
        Next i
        ' Must stay last, since GeneraCabezas evaluates intensities using every field set above.
        GeneraCabezas(grdHeader)
    End Sub
    Public ReadOnly Property Frequency() As Double
        Get
            Return mvarFrequency
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            Return mvarName
        End Get
    End Property
    Public Function CurrentScenarioHeader(ByVal numIntensity As Integer, ByVal numMoment As Integer) As GridHeader
        Return mvarCabeza(numIntensity, numMoment)
    End Function
    ''' <summary>
    ''' Sizes the bitmap to the pixel scale if none exists. It then evaluates the intensity at each
    ''' pixel's logical coordinates, so the cost is one GetIntensity call per pixel. Colours are
    ''' scaled between the header's Zlo and Zhi.
    ''' </summary>
    Public Sub DrawBitMap(ByRef g As Crisis.Graph2.GraficaWELTEZO, ByVal numIntensity As Integer, ByVal numMoment As Integer, ByVal clr As Crisis.Graph2.ColorStructure)
        If g.BM Is Nothing Then g.BM = New Bitmap(g.EscalaPixels.Width, g.EscalaPixels.Height)
        Dim currentHeader As GridHeader = Me.CurrentScenarioHeader(numIntensity, numMoment)
        Dim Z As Double
        Dim posi As New PointType
        Dim C As Color
        For i As Integer = 0 To g.EscalaPixels.Width - 1
            For j As Integer = 0 To g.EscalaPixels.Height - 1
                posi.x = g.PixToLogX(i)
                posi.y = g.PixToLogY(j)
                Z = GetIntensity(posi, numIntensity, numMoment)
                C = clr.GetColor(Z, currentHeader.Zhi, currentHeader.Zlo)
                g.BM.SetPixel(i, j, C)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns 0 for any point outside the grid. The polygon lookup uses the raw position, while
    ''' distance and depth use the position made relative to mvarOrigen by KiloNormaliza.
    ''' </summary>
    Public Function GetIntensity(ByVal Position As PointType, ByVal numIntensity As Integer, ByVal numMoment As Integer) As Double
        Dim Coordenadastransformadas As New PointType
        If mvarCabeza(numIntensity, numMoment).InsideGrid(Position) Then
            Coordenadastransformadas = New PointType(Position.KiloNormaliza(mvarOrigen))
            Dim In_IMO As Integer
            Dim IM As Integer
            ' A result of 0 or less means the point is in no polygon, so the background soil in
            ' mvarImo(0) applies.
            In_IMO = Poligono.InsideArrayOfPolygons(Position, mvarPolate, False)
            If In_IMO <= 0 Then
                IM = mvarImo(0)
            Else
                IM = mvarImo(In_IMO)
            End If
            ' The distance depends on the source type, K1 and K2, and on the distance type of the
            ' chosen soil's model. Points on different soils can therefore measure distance
            ' differently.
            Dim DistFuente As Double = mvarFoco.SacaRDCalaca(mvarTipoFuente, mvarK1, mvarK2, Atenua.mvarAtMod(IM).TipoDis, Coordenadastransformadas, mvarMagnitud)
            Dim Prof As Double = mvarFoco.SacaProf(Coordenadastransformadas)
            Dim Z As VariableAleatoria = Atenua.mvarAtMod(IM).Calaca(Atenua.mvarPeriodo(numIntensity), mvarMagnitud, DistFuente, Prof)
            ' Moment 1 gives the central value and 2 the dispersion. Other moment numbers throw
            ' only for points inside the grid; outside it, 0 is returned first.
            Select Case numMoment
                Case 1
                    Return Z.Central
                Case 2
                    Return Z.Dispersion
                Case Else
                    Throw New IndexOutOfRangeException("No hay momento mayor que 2 en sismo paramétrico")
            End Select
        Else
            Return 0#
        End If
    End Function
    ''' <summary>
    ''' Reallocates the caller's array to (Nx, Ny) and fills 1..Nx by 1..Ny, so row and column 0
    ''' stay 0.
    ''' </summary>
    Public Sub GetIntensityGrid(ByRef grid(,) As Double, ByVal numIntensity As Integer, ByVal numMoment As Integer)

        Dim currentHeader As GridHeader = mvarCabeza(numIntensity, numMoment)
        ReDim grid(currentHeader.Nx, currentHeader.Ny)
        For i As Integer = 1 To currentHeader.Nx
            For j As Integer = 1 To currentHeader.Ny
                Dim posi As PointType = currentHeader.GetCoordinates(i, j)
                grid(i, j) = Me.GetIntensity(posi, numIntensity, numMoment)
            Next
        Next

    End Sub
    Public ReadOnly Property NumIntensities() As Integer
        Get
            Return mvarNumIntensities
        End Get
    End Property
    ''' <summary>
    ''' Fixed at two, matching the central value and dispersion cases in GetIntensity.
    ''' </summary>
    Public ReadOnly Property NumMoments() As Integer
        Get
            Return 2
        End Get
    End Property
    ''' <summary>
    ''' Fields are read in the same order Write stores them. numIntensities must not exceed the
    ''' upper bound of Atenua.mvarPeriodo, because GeneraCabezas looks up a period for each
    ''' intensity.
    ''' </summary>
    Public Sub Read(ByRef fs As System.IO.FileStream, ByVal numIntensities As Integer)

        Dim Vertice1 As New PointType
        Dim Vertice2 As New PointType
        Dim Vertice3 As New PointType
        Dim Vertice4 As New PointType
        Dim Triangulo As New Triangulo
        Dim cabe As GridHeader

        mvarNumIntensities = numIntensities

        Dim br As New BinaryReader(fs)
        mvarName = br.ReadString
        mvarFrequency = br.ReadDouble
        cabe = GridHeader.Read(fs)


        ' In Write's layout, the Int32 right after the grid header is the record size sizeCab;
        ' GetLengthNextScenario returns this same field.
        Dim idVersion As Integer = br.ReadInt32 'Int32 MinorVersion


        mvarMagnitud = br.ReadDouble
        ' Vertice1 is read from where Write stores the focus centre, and Vertice2 to Vertice4 from
        ' where it stores the three unit vectors.
        Vertice1.x = br.ReadDouble
        Vertice1.y = br.ReadDouble
        Vertice1.z = br.ReadDouble

        Vertice2.x = br.ReadDouble
        Vertice2.y = br.ReadDouble
        Vertice2.z = br.ReadDouble

        Vertice3.x = br.ReadDouble
        Vertice3.y = br.ReadDouble
        Vertice3.z = br.ReadDouble

        Vertice4.x = br.ReadDouble
        Vertice4.y = br.ReadDouble
        Vertice4.z = br.ReadDouble

        Triangulo = Triangulo.LlenaConVertices(Vertice2, Vertice3, Vertice4)
        mvarFoco = New ParamJB(Triangulo, Vertice1, 0, 0, 1, 1)

        mvarOrigen.x = br.ReadDouble
        mvarOrigen.y = br.ReadDouble
        mvarOrigen.z = br.ReadDouble

        mvarTipoFuente = CType(br.ReadInt32, TipoSource)

        mvarK1 = br.ReadDouble
        mvarK2 = br.ReadDouble

        Dim tipoBA1 As Integer
        Dim tipoBA2 As Integer

        ' Background soil type, narrowed to Short for mvarImo(0).
        tipoBA1 = br.ReadInt32
        Dim NP As Integer = br.ReadInt32
        ' Each polygon needs at least 8 bytes: its vertex count and its soil type as two Int32
        ' values. For example, NP = 10 requires at least 80 bytes left in the stream.
        CompruebaCuenta(NP, 8, fs)

        ReDim mvarPolate(NP)
        ReDim mvarImo(NP)

        Dim is_ As Short
        is_ = tipoBA1
        mvarImo(0) = is_


        Dim Poligonos As Integer
        Dim X, Y As Double
        For pl As Integer = 1 To NP
            Poligonos = br.ReadInt32
            ' Each vertex is two doubles, 16 bytes.
            CompruebaCuenta(Poligonos, 16, fs)
            mvarPolate(pl) = New Poligono(Poligonos)
            For npl As Integer = 1 To Poligonos
                X = br.ReadDouble
                Y = br.ReadDouble
                ' Vertices are numbered from 1, matching the loops in Write.
                mvarPolate(pl).AddVertice(npl, New PointType(X, Y))
            Next
            tipoBA2 = br.ReadInt32
            mvarImo(pl) = tipoBA2
        Next

        ' Runs last for the same reason as in the full constructor: header Z ranges come from
        ' GetIntensity.
        GeneraCabezas(cabe)

    End Sub

    ''' <summary>
    ''' Rejects negative counts before any array is allocated. On seekable streams it also rejects
    ''' counts whose minimum size exceeds the bytes remaining. CLng keeps the product from
    ''' overflowing Int32; for example, 300,000,000 × 8 = 2.4e9. On streams that cannot seek, only
    ''' the negative check applies.
    ''' </summary>
    Private Shared Sub CompruebaCuenta(ByVal cuenta As Integer, ByVal bytesPorElemento As Integer, ByVal s As Stream)
        If cuenta < 0 OrElse (s.CanSeek AndAlso CLng(cuenta) * bytesPorElemento > s.Length - s.Position) Then
            Throw New InvalidDataException("Número de elementos no válido en el fichero de escenario")
        End If
    End Sub

    ''' <summary>
    ''' Gives every (intensity, moment) pair a clone of gh. Zhi is set to the intensity at the grid
    ''' centre and Zlo to the intensity at the (Xlo, Ylo) corner. For Xlo = 0, Xhi = 100, Ylo = 0
    ''' and Yhi = 50, the samples are taken at (50, 25) and (0, 0). These are two sample values, not
    ''' searched extremes.
    ''' </summary>
    Public Sub GeneraCabezas(ByVal gh As GridHeader)
        Dim cruz As New PointType
        cruz.x = (gh.Xhi + gh.Xlo) / 2
        cruz.y = (gh.Yhi + gh.Ylo) / 2
        cruz.z = 0
        ReDim mvarCabeza(NumIntensities, NumMoments)
        For pe As Integer = 1 To NumIntensities
            For mo As Integer = 1 To NumMoments

                mvarCabeza(pe, mo) = New GridHeader
                ' The clone must be stored before GetIntensity below, because GetIntensity tests
                ' InsideGrid on this very entry.
                mvarCabeza(pe, mo) = gh.SuperClon
                Dim lhZ As Double
                Dim llZ As Double
                lhZ = Me.GetIntensity(cruz, pe, mo)
                Dim minRD As New PointType(gh.Xlo, gh.Ylo, 0)
                llZ = Me.GetIntensity(minRD, pe, mo)

                mvarCabeza(pe, mo).SetZhi(lhZ)
                mvarCabeza(pe, mo).SetZlo(llZ)
            Next
        Next
    End Sub
    ''' <summary>
    ''' The grid fields come from header (1, 1), so its Zlo and Zhi, those of intensity 1 and moment
    ''' 1, are the ones saved.
    ''' </summary>
    Public Sub Write(ByRef fs As FileStream)
        Dim bw As New System.IO.BinaryWriter(fs)
        Dim posIni As Long = fs.Position
        bw.Write(mvarName)
        bw.Write(Me.Frequency)
        ' Byte length of the name, including its length prefix, and the frequency.
        Dim tam As Long = fs.Position - posIni

        bw.Write(ModGRN.getID(FileTypes.VersionesGRNSoportadas.VersionGrande))
        bw.Write(mvarCabeza(1, 1).Nx)
        bw.Write(mvarCabeza(1, 1).Ny)
        bw.Write(mvarCabeza(1, 1).Xlo)
        bw.Write(mvarCabeza(1, 1).Xhi)
        bw.Write(mvarCabeza(1, 1).Ylo)
        bw.Write(mvarCabeza(1, 1).Yhi)
        bw.Write(mvarCabeza(1, 1).Zlo)
        bw.Write(mvarCabeza(1, 1).Zhi)

        Dim sizeCab As Integer
        ' Adds up the record size field by field. In order: the size field itself (4), magnitude
        ' (8), centre (3×8), three unit vectors (3×3×8), origin (3×8), source type (4), K1 and K2
        ' (2×8), background soil (4) and polygon count (4).
        sizeCab = CType(tam + ModGRN.Surfer6HeaderLength, Integer)
        sizeCab += 4
        sizeCab += 8
        sizeCab += 3 * 8
        sizeCab += 3 * 3 * 8
        sizeCab += 3 * 8
        sizeCab += 4
        sizeCab += 2 * 8
        sizeCab += 4
        sizeCab += 4                    'Info de la fuente

        ' Per polygon: a count (4), 16 per vertex and a soil type (4). For example, a triangle
        ' adds 4 + 48 + 4 = 56.
        For i As Integer = 1 To NumPolate
            sizeCab += 4
            For j As Integer = 1 To Me.NumVertices(i)
                sizeCab += 2 * 8
            Next
            sizeCab += 4                'Info de suelos
        Next
        bw.Write(sizeCab)
        bw.Write(mvarMagnitud)
        bw.Write(mvarFoco.Centro.x)
        bw.Write(mvarFoco.Centro.y)
        bw.Write(mvarFoco.Centro.z)
        For i As Integer = 1 To 3
            bw.Write(mvarFoco.VectorUnitario(i).x)
            bw.Write(mvarFoco.VectorUnitario(i).y)
            bw.Write(mvarFoco.VectorUnitario(i).z)
        Next
        bw.Write(mvarOrigen.x)
        bw.Write(mvarOrigen.y)
        bw.Write(mvarOrigen.z)
        bw.Write(CType(mvarTipoFuente, Integer))

        bw.Write(mvarK1)
        bw.Write(mvarK2)
        ' Widened to Int32 because Read takes soil types back with ReadInt32.
        bw.Write(CType(mvarImo(0), Integer))

        bw.Write(NumPolate)
        For i As Integer = 1 To NumPolate
            bw.Write(NumVertices(i))

            For j As Integer = 1 To NumVertices(i)
                bw.Write(mvarPolate(i).Vertice(j).x)
                bw.Write(mvarPolate(i).Vertice(j).y)
            Next
            bw.Write(CType(mvarImo(i), Integer))
        Next


    End Sub
    ''' <summary>
    ''' Uses UBound, so a polygon array holding only slot 0 reports 0 polygons.
    ''' </summary>
    Public ReadOnly Property NumPolate() As Integer
        Get
            If mvarPolate Is Nothing Then
                Return 0
            Else
                Return UBound(mvarPolate)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns 0 when there are no polygons or the index is above the count.
    ''' </summary>
    Default Public ReadOnly Property NumVertices(ByVal polygonIndex As Integer) As Integer
        Get
            If Me.NumPolate <= 0 Or polygonIndex > Me.NumPolate Then
                Return 0
            End If
            Return mvarPolate(polygonIndex).Nver
        End Get
    End Property
    Public ReadOnly Property Magnitud() As Double
        Get
            Return mvarMagnitud
        End Get
    End Property
    Public ReadOnly Property Foco() As ParamJB
        Get
            Return mvarFoco
        End Get
    End Property
    Public ReadOnly Property Origen() As PointType
        Get
            Return mvarOrigen
        End Get
    End Property
    Public ReadOnly Property TipoFuente() As TipoSource
        Get
            Return mvarTipoFuente
        End Get
    End Property
    Public ReadOnly Property K1() As Double
        Get
            Return mvarK1
        End Get
    End Property
    Public ReadOnly Property K2() As Double
        Get
            Return mvarK2
        End Get
    End Property
    Public ReadOnly Property Imo(ByVal index As Integer) As Integer
        Get
            Return mvarImo(index)
        End Get
    End Property

    ''' <summary>
    ''' Reads the name, frequency and grid header, then returns the size field Write stores as
    ''' sizeCab, leaving the stream just past it. It also overwrites mvarName and mvarFrequency.
    ''' </summary>
    Public Function GetLengthNextScenario(ByRef fs As FileStream) As Int64
        Dim br As New BinaryReader(fs)
        Dim cabeza As New GridHeader
        Dim str As String = br.ReadString
        Dim frec As Double = br.ReadDouble
        mvarName = str
        mvarFrequency = frec
        cabeza = GridHeader.Read(fs)
        Return br.ReadInt32()
    End Function
End Class

''' <summary>
''' Holds attenuation models indexed by soil type and spectral periods indexed by intensity, both
''' from 1.
''' </summary>
Public Class DatosExtraParametrico


    Friend Parametros(,) As Double
    Friend mvarAtMod() As ModeloAtenuacion
    Friend mvarPeriodo() As Double
    
    Sub New()
        ReDim mvarAtMod(0)
        ReDim mvarPeriodo(0)
    End Sub
    ''' <summary>
    ''' Only elements 1..UBound are copied; slot 0 of each array is left at its default.
    ''' </summary>
    Sub New(ByVal atMod() As ModeloAtenuacion, ByVal newPeriodos() As Double)
        Dim i As Integer
        Dim n As Integer
        i = UBound(atMod)
        ReDim mvarAtMod(i)
        For j As Integer = 1 To i
            mvarAtMod(j) = New ModeloAtenuacion
            mvarAtMod(j) = atMod(j)
        Next j

        n = UBound(newPeriodos)
        ReDim mvarPeriodo(n)
        For k As Integer = 1 To n
            mvarPeriodo(k) = newPeriodos(k)
        Next k
    End Sub
    Public Sub Close()
        ReDim Parametros(0, 0)
        ReDim mvarAtMod(0)
        ReDim mvarPeriodo(0)
    End Sub
    ''' <summary>
    ''' Reads the models first, then exactly numIntensities doubles, matching Write. It returns
    ''' False before reading any period if any model reported errors, which leaves the stream
    ''' partway through the record and mvarPeriodo unchanged.
    ''' </summary>
    Public Function Read(ByVal br As BinaryReader, ByVal numIntensities As Integer) As Boolean
        Dim errs As New ArrayList
        errs = LeeModelos(br)
        If errs.Count > 0 Then Return False 'Hay modelos con error 
        ReDim mvarPeriodo(numIntensities)
        For i As Integer = 1 To numIntensities
            mvarPeriodo(i) = br.ReadDouble
        Next
        Return True
    End Function
    Public Sub Write(ByVal bw As BinaryWriter)
        WriteModelos(bw)
        WritePeriodos(bw)
    End Sub

    Private Sub WriteModelos(ByVal bw As BinaryWriter)
        ' The count is written first, and LeeModelos reads it back to size mvarAtMod.
        Dim numMod As Integer = UBound(mvarAtMod)
        bw.Write(numMod)
        For j As Integer = 1 To numMod
            ' Per-model layout: an Int32 type, four parameters, WAmaxBI and CoefUnidades as
            ' doubles, the name string, and then a table only for the Tabla type.
            bw.Write(CType(mvarAtMod(j).TipoBuiltIn, Integer))
            For ii As Integer = 0 To 3
                bw.Write(mvarAtMod(j).Parametros(ii))
            Next
            bw.Write(mvarAtMod(j).WAmaxBI)
            bw.Write(mvarAtMod(j).CoefUnidades)

            ' Only the file name is stored; the directory part is dropped.
            bw.Write(Crisis.GeneralFunctions.Text.QuitaPath(mvarAtMod(j).NombreModelo))
            If mvarAtMod(j).TipoBuiltIn = ModeloBuiltInAtenuacion.Tabla Then
                mvarAtMod(j).WriteTablaBinaria(bw)
            End If

        Next
    End Sub
    Private Function LeeModelos(ByVal br As BinaryReader) As ArrayList
        Dim err As New ArrayList
        Dim ordenadasDefecto(1) As Ordenadas
        ordenadasDefecto(1).Llena(1.0#, 1000.0#, 0.3, "nada")

        Dim numMod As Integer = br.ReadInt32
        Dim s As Stream = br.BaseStream
        ' Each model takes at least 53 bytes: 4 for the type, 6 × 8 for the doubles, and at least
        ' 1 for the string length prefix. CLng avoids overflow in the multiplication.
        If numMod < 0 OrElse (s.CanSeek AndAlso CLng(numMod) * 53 > s.Length - s.Position) Then
            Throw New InvalidDataException("Número de modelos no válido en el fichero de escenario")
        End If
        ReDim mvarAtMod(numMod)
        For j As Integer = 1 To numMod
            mvarAtMod(j) = New ModeloAtenuacion
            mvarAtMod(j).Initialize()
            mvarAtMod(j).TipoBuiltIn = br.ReadInt32
            mvarAtMod(j).Parametros(0) = br.ReadDouble
            mvarAtMod(j).Parametros(1) = br.ReadDouble
            mvarAtMod(j).Parametros(2) = br.ReadDouble
            mvarAtMod(j).Parametros(3) = br.ReadDouble
            mvarAtMod(j).WAmaxBI = br.ReadDouble
            mvarAtMod(j).CoefUnidades = br.ReadDouble

            Dim str As String = br.ReadString
            mvarAtMod(j).NombreModelo = str
            Dim a As ArrayList
            ' Errors from each model's table are collected, and reading continues through all
            ' remaining models.
            a = mvarAtMod(j).LlenaTablaAtenuacionBinaria(br, ordenadasDefecto)
            If a.Count > 0 Then
                For k As Integer = 0 To a.Count - 1
                    err.Add(a.Item(k))
                Next
            End If
        Next
        Return err
    End Function
    Private Sub WritePeriodos(ByVal bw As BinaryWriter)

        ' No count is written, so Read relies on its caller to supply numIntensities.
        Dim numPer As Integer = UBound(mvarPeriodo)
        For j As Integer = 1 To numPer
            bw.Write(mvarPeriodo(j)) 'double
        Next

    End Sub
End Class
