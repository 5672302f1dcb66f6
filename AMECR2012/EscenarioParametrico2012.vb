Imports Crisis.Geometry
Imports Crisis2008
Imports WELTEZO.HazardGrid
Imports WELTEZO.FileTypes
Imports Crisis.Graph2
Imports WELTEZO.RandomFunctions
Imports Crisis2008.NewAttenuation
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.AttenuationModels
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.Parametros.Interfases

Public Class EscenarioParametrico2012
    'Escenario de probabildiad de candidad de accion
    Dim mvarCabeza(,) As GridHeader ' para cada intensidad (variable regionalizada) y para cada momento
    Dim mvarFoco As New Seismicity.Hypocenter    'foco

    Dim mvarOrigen As New PointType ' origen del sistema de coordenadas asociadas a la fuente sísmica
    Dim mvarImo() As Int16 ' ' indices que deben aplicarse a cada uno de los poligonos
    Dim mvarPolate() As Poligono ' poligonos que definen el territorio Españoles y el Europeo

    Dim Atenua As New DatosExtra2012

    Private mvarNumIntensities As Integer

    Private mvarFrequency As Double = 0.0#
    Private mvarName As String = ""

    Public Sub New(ByVal newExtraData As DatosExtra2012)
        ' mvarPeriodo is 1-based with slot 0 unused, so its upper bound is the number of
        ' intensities.
        mvarNumIntensities = UBound(newExtraData.mvarPeriodo)
        ' Headers stay empty until GeneraCabezas runs through Read, so no intensity can be queried
        ' before that.
        ReDim mvarCabeza(-1, -1)
        mvarFoco = New Seismicity.Hypocenter
        mvarOrigen = New PointType
        Atenua = newExtraData

        '''''''''''''' nuevo 28/08/2010
        '''' Esto lo tenemos que hacer así, porque quizá no esta cargado en este momento
        ReDim mvarImo(0)
        ' One placeholder slot and no real polygons, so NumPolate is 0 and every point takes
        ' mvarImo(0).
        mvarImo(0) = 0
        ReDim mvarPolate(0)
        mvarPolate(0) = New Poligono(0)
    End Sub

    Public Sub New(ByVal grdHeader As GridHeader, ByVal foco As Seismicity.Hypocenter, ByVal newOrigen As PointType, ByVal NPolAte As Integer, ByVal Imo() As Int16, ByVal PolAte() As Poligono, ByVal newExtraData As DatosExtra2012, ByVal newFrecuency As Double, ByVal newName As String)
        mvarNumIntensities = UBound(newExtraData.mvarPeriodo)
        mvarFoco = foco.Copia
        mvarOrigen = New PointType(newOrigen)
        Atenua = newExtraData
        mvarFrequency = newFrecuency
        mvarName = newName

        ' Polygons occupy 1..NPolAte and slot 0 of mvarPolate is left unset. mvarImo(0) holds the
        ' index used outside all of them.
        ReDim mvarPolate(NPolAte)
        ReDim mvarImo(NPolAte)
        Dim canal As Integer
        For canal = 0 To NPolAte
            mvarImo(canal) = Imo(canal)
        Next
        For canal = 1 To NPolAte
            mvarPolate(canal) = New Poligono(PolAte(canal))
        Next
        'construye las cabezas para mantener la ocmpatibilidad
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
    Public Function CurrentScenarioHeader(NumIntensity As Integer, numMoment As Integer) As GridHeader
        Return mvarCabeza(NumIntensity, numMoment)
    End Function
    Public Sub DrawBitMap(ByRef g As GraficaWELTEZO, NumIntensity As Integer, numMoment As Integer, clr As Crisis.Graph2.ColorStructure)
        If g.BM Is Nothing Then g.BM = New System.Drawing.Bitmap(g.EscalaPixels.Width, g.EscalaPixels.Height)
        Dim color As System.Drawing.Color
        Dim thisheader As GridHeader = Me.CurrentScenarioHeader(NumIntensity, numMoment)

        Dim LogPoint As New PointType
        ' One model evaluation per pixel, Width x Height in all. An existing bitmap is reused and
        ' drawn over.
        For i = 0 To g.EscalaPixels.Width - 1
            For j = 0 To g.EscalaPixels.Height - 1
                LogPoint.x = g.PixToLogX(i)
                LogPoint.y = g.PixToLogY(j)
                Dim value As Double = Me.GetIntensity(LogPoint, NumIntensity, numMoment)


                color = clr.GetColor(value, thisheader.Zhi, thisheader.Zlo)
                g.BM.SetPixel(i, j, color)
            Next
        Next
    End Sub
    Public Function GetIntensity(ByVal Position As PointType, ByVal numIntensity As Integer, ByVal numMoment As Integer) As Double
        Dim thisheader As GridHeader = mvarCabeza(numIntensity, numMoment)

        ' Points outside the grid return 0 without evaluating any model.
        If thisheader.InsideGrid(Position) Then
            Dim PosRelativa As New PointType(Position.KiloNormaliza(mvarOrigen))
            Dim canal As Integer
            Dim ATE As Int16
            canal = Poligono.InsideArrayOfPolygons(Position, mvarPolate, False)
            ' Points outside every polygon take mvarImo(0).
            If canal <= 0 Then ATE = mvarImo(0) Else ATE = mvarImo(canal)
            ' Imo=0 lo asignamos al modelo uno por compatibilidad
            If ATE = 0 Then ATE = 1

            Dim T_OAM As Double = Atenua.mvarPeriodo(numIntensity)
            ' Values in mvarImo are 1-based model numbers while mvarAtMod is a 0-based list, so
            ' number k selects mvarAtMod(k - 1).
            Dim Performance As VariableAleatoria = Atenua.mvarAtMod(ATE - 1).getAcceleration(T_OAM, PosRelativa, Position, mvarFoco)
            Select Case numMoment
                Case 1
                    Return Performance.Central
                Case 2
                    Return Performance.Dispersion
                Case Else
                    Throw New IndexOutOfRangeException("No hay momento mayor que 2 en sismo paramétrico")
            End Select
        End If
        Return 0
    End Function

    Public Sub GetIntensityGrid(ByRef grid(,) As Double, numIntensity As Integer, numMoment As Integer)
        Dim head As GridHeader = mvarCabeza(numIntensity, numMoment)

        ' Row and column 0 stay at 0. Values fill 1..Nx by 1..Ny.
        ReDim grid(head.Nx, head.Ny)
        For x = 1 To head.Nx
            For y = 1 To head.Ny
                Dim PP As PointType = head.GetCoordinates(x, y)
                grid(x, y) = GetIntensity(PP, numIntensity, numMoment)
            Next
        Next
    End Sub

    Public ReadOnly Property NumIntensities() As Integer
        Get
            Return mvarNumIntensities
        End Get
    End Property
    Public ReadOnly Property NumMoments() As Integer
        Get
            Return 2
        End Get
    End Property


    ''' <summary>
    ''' Fields are read in exactly the order Write emits them. The number of intensities is not
    ''' stored in the file and must come from the caller. The Int32 after the grid header is the
    ''' scenario length and is not used here.
    ''' </summary>
    Public Sub Read(ByRef fs As System.IO.FileStream, numIntensities As Integer)
        mvarNumIntensities = numIntensities
        Dim br As New System.IO.BinaryReader(fs)
        mvarName = br.ReadString()
        mvarFrequency = br.ReadDouble()

        Dim alpha As GridHeader = GridHeader.Read(fs)
        Dim TP As Integer = br.ReadInt32 '' total de recuadros 1 + Nº patios (antes de 29/08/2010 solo había 1)
        mvarFoco = Crisis2008.Seismicity.Hypocenter.ReadBinary(br)
        Dim Imo As Int16 '' índice asocaido al úlitmo polígono que se leó (puede valer cero)
        Imo = br.ReadInt16()
        mvarOrigen.x = br.ReadDouble
        mvarOrigen.y = br.ReadDouble
        mvarOrigen.z = br.ReadDouble
        Dim NPolAte As Integer = br.ReadInt32
        ReDim mvarPolate(NPolAte)
        ReDim mvarImo(NPolAte)
        '19/11/2010 
        'Imo=0 lo asignamos al poligono uno (el territorio Español) por comptibilidad
        mvarImo(0) = Imo

        For j = 1 To NPolAte
            Dim NVer As Integer = br.ReadInt32
            mvarPolate(j) = New Poligono(NVer)
            For v = 1 To NVer
                Dim x As Double = br.ReadDouble()
                Dim y As Double = br.ReadDouble
                mvarPolate(j).SetVertex(v, New PointType(x, y, 0))
            Next
            mvarImo(j) = br.ReadInt16()
        Next

        ' Zlo and Zhi are recomputed from the attenuation models, so Atenua must already hold
        ' every model that mvarImo refers to.
        GeneraCabezas(alpha)
    End Sub
    Public Sub GeneraCabezas(ByVal gh As GridHeader)
        ' construye las cabezas de los grids para que sea compatible con el programa principal
        Dim fuente As New PointType
        fuente.x = (gh.Xhi + gh.Xlo) / 2
        fuente.y = (gh.Yhi + gh.Ylo) / 2
        fuente.z = 0
        ' Index 0 in both dimensions is unused. Headers live at 1..NumIntensities and 1..2, where
        ' 1 is the central value and 2 the dispersion.
        ReDim mvarCabeza(NumIntensities, NumMoments)
        For j = 1 To NumIntensities
            ' Strong motion grid:
            For k = 1 To NumMoments
                mvarCabeza(j, k) = New GridHeader
                ' The header must be in place before GetIntensity runs below, because GetIntensity
                ' reads mvarCabeza(j, k) to test whether the point lies in the grid.
                mvarCabeza(j, k) = gh.SuperClon()
                ' The intensity at the grid centre becomes the upper end of the colour scale used
                ' by DrawBitMap.
                Dim Zhi As Double = GetIntensity(fuente, j, k)
                Dim test As New PointType(gh.Xlo, gh.Ylo, 0)
                Dim Zlo As Double = GetIntensity(test, j, k)
                mvarCabeza(j, k).SetZhi(Zhi)
                mvarCabeza(j, k).SetZlo(Zlo)
            Next
        Next
    End Sub
    Public Sub Write(ByRef fs As System.IO.FileStream)
        Dim bw As New System.IO.BinaryWriter(fs)
        Dim longitud As Long
        Dim offset As Integer
        Dim posini As Long = fs.Position

        ' nombre
        bw.Write(mvarName)
        bw.Write(Me.Frequency)
        longitud = fs.Position - posini

        ' cabecera surfer estándar
        bw.Write(Surfer6IDString)
        ' Only header (1, 1) is written. Every header is a clone of the same grid and differs only
        ' in Zlo/Zhi, which Read recomputes.
        bw.Write(mvarCabeza(1, 1).Nx)
        bw.Write(mvarCabeza(1, 1).Ny)
        bw.Write(mvarCabeza(1, 1).Xlo)
        bw.Write(mvarCabeza(1, 1).Xhi)
        bw.Write(mvarCabeza(1, 1).Ylo)
        bw.Write(mvarCabeza(1, 1).Yhi)
        bw.Write(mvarCabeza(1, 1).Zlo)
        bw.Write(mvarCabeza(1, 1).Zhi)

        offset = longitud
        offset += Surfer6HeaderLength()
        offset += 4 ' 1 int para guardar la longitud de la cabecera
        ' Fixed byte count for what mvarFoco.WriteBinary writes, 36 four-byte values plus 6 more,
        ' 168 bytes in all. If the hypocenter format changes, this must change too, or the stored
        ' length and the closing assertion no longer match.
        offset += (4 * 36) + (6 * 4) ' cabecera adicional de sismo en el escenario
        offset += 2 ' mvarImo
        offset += (8 * 3) ' 8(bytes en double).3(x, y, z de origen)
        offset += 4 ' int para guardar el numero de recuadros (este incluido)
        ' Each polygon adds 4 bytes for its vertex count, 16 per vertex and 2 for its index. A
        ' 5-vertex polygon adds 4 + 80 + 2 = 86 bytes.
        For j = 1 To NumPolate
            offset += 4 ' int para guardar la cantidad de vertices de cada recuadro
            For i = 1 To Me(j)
                offset += (2 * 8) ' for xy. 2 (derecha e izda). 8(bytes en double) 
            Next
            offset += 2 ' para guardar mvarImo por cada recuadro
        Next
        ' This Int32 must equal the bytes written from posini to the end, itself included, as the
        ' assertion checks. GetLengthNextScenario returns it so a reader can skip a whole
        ' scenario.
        bw.Write(offset)

        mvarFoco.WriteBinary(bw)
        bw.Write(mvarImo(0))
        bw.Write(mvarOrigen.x)
        bw.Write(mvarOrigen.y)
        bw.Write(mvarOrigen.z)

        bw.Write(NumPolate)
        For j = 1 To NumPolate
            bw.Write(Me(j))
            '' antes de 29/08/2010 no existían el resto de recuadros y mImo 
            For i = 1 To Me(j)
                bw.Write(mvarPolate(j).Vertice(i).x)
                bw.Write(mvarPolate(j).Vertice(i).y)
            Next
            bw.Write(mvarImo(j))
        Next

        Debug.Assert(offset = (fs.Position - posini))
    End Sub

    ReadOnly Property NumPolate() As Integer
        Get
            If mvarPolate Is Nothing Then Return 0
            Return UBound(mvarPolate)
        End Get
    End Property
    Default ReadOnly Property NumVertices(ByVal polygonIndex As Integer) As Integer
        Get
            'Para un índice de recuadro dado retorna el número de vértices
            If NumPolate <= 0 Or polygonIndex > NumPolate Then Return 0
            Return mvarPolate(polygonIndex).Nver
        End Get
    End Property
    ReadOnly Property Magnitud As Double
        Get
            Return mvarFoco.Magnitud
        End Get
    End Property
    ReadOnly Property Foco As Seismicity.Hypocenter
        Get
            Return mvarFoco
        End Get
    End Property
    ReadOnly Property Origen() As PointType
        Get
            Return mvarOrigen
        End Get
    End Property
    ReadOnly Property Imo(ByVal index As Integer) As Integer
        Get
            Return mvarImo(index)
        End Get
    End Property
    Function GetLengthNextScenario(ByRef fs As System.IO.FileStream) As Long
        '' devuelve el tamaño del siguiente escenario
        Dim br As New System.IO.BinaryReader(fs)
        Dim thisHeader As New GridHeader
        ' Overwrites this scenario's name and frequency, and leaves the stream just after the
        ' length Int32 rather than at the start of the scenario.
        mvarName = br.ReadString
        mvarFrequency = br.ReadDouble
        thisHeader = GridHeader.Read(fs)
        Dim thislenght As Integer
        thislenght = br.ReadInt32 ' para saltarlo longitud total del escenario
        Return thislenght
    End Function
End Class

Public Class DatosExtra2012
    Friend mvarAtMod As New List(Of IAttenuationModel) '' modelos de atenuación usado para cada patio
    Friend mvarPeriodo() As Double

    Public Sub New()
        ReDim mvarPeriodo(0)
    End Sub

    Public Sub New(ByVal atMod As IAttenuationModel(), ByVal newPeriodos As Double())
        Dim numPatios As Integer
        numPatios = UBound(atMod)
        ' Entry 0 of atMod is skipped, so atMod(1) becomes mvarAtMod(0), matching the k - 1 lookup
        ' in GetIntensity.
        For index = 1 To numPatios
            mvarAtMod.Add(atMod(index))
        Next

        Dim mvNumIntensities As Integer = UBound(newPeriodos)
        ReDim mvarPeriodo(mvNumIntensities)
        For index = 1 To mvNumIntensities
            mvarPeriodo(index) = newPeriodos(index)
        Next
    End Sub

    Function Read(ByVal br As System.IO.BinaryReader, numIntensities As Integer) As Boolean
        '' lee las atenuaciones de los patios y el vector de periodos
        Dim ListaMensajes As New ArrayList
        ListaMensajes = LeeModelos(br)
        If ListaMensajes.Count > 0 Then
            Read = False
        Else
            ' Periods follow the models directly in the stream and their count is not stored, so
            ' numIntensities must match what WritePeriodos wrote.
            ReDim mvarPeriodo(numIntensities)
            For index = 1 To numIntensities
                mvarPeriodo(index) = br.ReadDouble
            Next
            Read = True
        End If
    End Function

    Sub Write(ByVal bw As System.IO.BinaryWriter)
        ' guarda las atenuaciones de los patios y el vector de periodos
        WriteModelos(bw)
        WritePeriodos(bw)
    End Sub

    Private Sub WriteModelos(ByVal bw As System.IO.BinaryWriter)
        ' arreglo necesario para escribir los modelos de atenuacion
        ' de los patios en el archivo binario
        ' ES NECESARIO SABER LOS PERIODOS 

        Dim numPatios As Integer
        numPatios = mvarAtMod.Count() '' numero de patios se conoce
        ' Each model is written as its type name, its user name, one name/value string pair per
        ' parameter, then the table block for an AttenuationTable. LeeModelos reads exactly
        ' NumParameters pairs, so getParameters must yield that many.
        bw.Write(numPatios)
        For index = 0 To numPatios - 1
            bw.Write(mvarAtMod(index).ToString()) '' tipo de modelo de atenuacion de este patio
            bw.Write(mvarAtMod(index).UserName) '' nombre del patio

            For Each p As IParameter In mvarAtMod(index).getParameters
                bw.Write(p.Name)
                bw.Write(p.Value.ToString())
            Next

            ' The comparison relies on ToString returning the full type name, as Object.ToString
            ' does unless overridden.
            If mvarAtMod(index).ToString() = "Crisis2008.NewAttenuation.AttenuationClasses.AttenuationTable" Then
                Dim tTable As AttenuationTable
                tTable = mvarAtMod(index)
                tTable.WriteTablaBinaria(bw)
            End If
        Next
    End Sub

    Private Function LeeModelos(ByVal br As System.IO.BinaryReader) As ArrayList
        ' lee los modelos de atenuación
        ' los almacena en el arreglo de ILeeModelosAtenuación (mvarAtMode)
        ' guarda los mensajes de error en la lista retMenError
        Dim retMenError As New ArrayList

        '' muy importante
        '' es necesario nombrar el elemento de una colección para construir los objetos
        mvarAtMod.Clear()
        Dim numPatios As Integer
        numPatios = br.ReadInt32() ' numero de patios se conoce
        For index = 1 To numPatios
            Dim nameModelo As String ' nombre del modelo de atenuacion de este patio
            Dim nameUser As String ' nombre del patio
            Dim thisAtMod As IAttenuationModel ' guarda el modelo de atenuacion de este patio
            nameModelo = br.ReadString()
            nameUser = br.ReadString()
            thisAtMod = AttenuationModelFactory.getAttenuationModel(nameModelo)
            thisAtMod.UserName = nameUser
            Dim params As New Hashtable()
            Dim lastParam As IParameter

            ' lee parametros
            For idx = 1 To thisAtMod.NumParameters
                Dim namePar As String
                Dim valuePar As String
                namePar = br.ReadString()
                valuePar = br.ReadString()
                lastParam = thisAtMod.Parameter(namePar)
                ' Hashtable.Add throws if a parameter name repeats.
                params.Add(namePar, valuePar)
            Next
            thisAtMod.SetParameters(params)
            If thisAtMod.ToString = "Crisis2008.NewAttenuation.AttenuationClasses.AttenuationTable" Then
                ' For a table model the factory instance is replaced by a new AttenuationTable
                ' filled only from the table block.
                Dim tTabla As New AttenuationTable ' guarda la tabla de MLunif
                tTabla.ReadTablaBinaria(br)
                mvarAtMod.Add(tTabla)
            Else
                mvarAtMod.Add(thisAtMod)
            End If
        Next
        Return retMenError
    End Function

    Private Sub WritePeriodos(ByVal bw As System.IO.BinaryWriter)
        ' escribe el vector de periodos
        For ii = 1 To UBound(mvarPeriodo)
            bw.Write(mvarPeriodo(ii))
        Next
    End Sub
End Class
