Option Explicit On
Option Strict On

Imports WELTEZO.FileTypes
Imports System
Imports System.Drawing
Imports System.IO
Imports WELTEZO.RandomFunctions
Imports WELTEZO.MetadatosCAPRA
Imports Crisis.Attenuation.Attenuation
Imports Crisis.Geometry
Imports Crisis.GeneralClasses.Clases
Imports Crisis.Graph2
Imports Crisis.GeneralFunctions.Interpolation
Imports Crisis.GeneralFunctions.Text


''' <summary>Clase que implementa una amenaza en formato WELTEZO</summary>
Public Class HazardGridAntiguo
    ''' <summary>Tamaño (en bytes) dedicado para almaceanar el nombre del escenario</summary>
    Public Const NumBytesNombre As Integer = 40
    ''' <summary>
    ''' Base of the powers of ten that bound the intensity axis in ComputeHazardMapsNormal.
    ''' </summary>
    Private Const Base10 As Double = 10.0
    ''' <summary>Tipo de variable intercambiada</summary>
    Private mvarVariableType As Enumeraciones.TipoVariable
    ''' <summary>Tipo de amenaza</summary>
    Private mvarHazardType As TipoAmenaza
    ''' <summary>Modo de la amenaza</summary>
    Private mvarModo As TipoAME
    ''' Type of RV that lives in the grids
    Private mvarRandomType As TipoDistribucion
    ''' <summary>Number of Intensities</summary>
    Private mvarNumIntensities As Integer
    ''' <summary>Number of Scenarios</summary>
    Private mvarNumScenarios As Integer
    ''' <summary>Number of Moments</summary>
    Private mvarNumMoments As Integer
    ''' <summary>Frecuency of occurence of each scenario</summary>
    Private mvarFrequency() As Double
    ''' <summary>Name of each scenario</summary>
    Private mvarScenarioName() As String
    ''' <summary>Byte pointers in the file for each grid in the AME file</summary>
    ''' <remarks>after the last grid, a reference to the end of the file is stored, thus
    ''' there should be 1 more pointer than grids in the file</remarks>
    Private mvarPointers() As Long
    ''' <summary>File name</summary>
    Private mvarFile As String
    ''' <summary>File is active</summary>
    Private mvarActive As Boolean
    ''' <summary>Stream to open a file</summary>
    Private mvarFs As FileStream
    ''' <summary>Number of the scenario read in memory</summary>
    Private mvarCurrentScenario As Integer
    ''' <summary>Los grids importantes</summary>
    ''' <remarks></remarks>
    Private ScenarioGrids(,) As ModGRN
    ''' <summary>Matriz que almacena los parámetros a la Vanmarcke y Gruudmann</summary>
    Private Parametros(,) As Double
    ''' <summary>Los modelos de atenuación en un AME paramétrico</summary>
    Private mvarAtMod() As ModeloAtenuacion
    ''' <summary>Los periodos correspondientes a un AME Paramétrico</summary>
    Private mvarPeriodo() As Double
    ''' <summary>Sismo paramétrico</summary>
    Private mvarSismoPar As New SismoParametrico
    ''' <summary>Los metadatos del archvio AME</summary>
    Public MetaDatos As New MetadatosCAPRA.MetaDatosCAPRA

    ''' <summary>Modo de la amenaza</summary>
    Public ReadOnly Property Modo() As TipoAME
        Get
            Modo = mvarModo
        End Get
    End Property

    ''' <summary>Nombre del archivo</summary>
    Public ReadOnly Property FileName() As String
        Get
            FileName = mvarFile
        End Get
    End Property

    ''' <summary>Tipo de Amenaza del evento</summary>
    Public ReadOnly Property HazardType() As TipoAmenaza
        Get
            HazardType = mvarHazardType
        End Get
    End Property

    ''' <summary>Numero de intensidades en el archivo</summary>
    Public ReadOnly Property NumIntensities() As Integer
        Get
            NumIntensities = mvarNumIntensities
        End Get
    End Property

    ''' <summary>Número de escenarios en el archivo AME</summary>
    Public ReadOnly Property NumScenarios() As Integer
        Get
            NumScenarios = mvarNumScenarios
        End Get
    End Property
    ''' <summary>Número de momentos en el archivo AME</summary>
    Public ReadOnly Property NumMoments() As Integer
        Get
            NumMoments = mvarNumMoments
        End Get
    End Property

    ''' <summary>Returns the frequency of a given scenario/index</summary>
    Default Public ReadOnly Property Frequency(index As Integer) As Double
        Get
            ' Scenario numbers are 1-based; index 0 exists in the arrays but is never used.
            ' Out-of-range numbers give 0 rather than an exception.
            If (index > 0) And (index <= NumScenarios) Then
                Frequency = mvarFrequency(index)
            Else
                Frequency = 0
            End If
        End Get
    End Property

    ''' <summary>Returns the name of a given scenario/index</summary>
    Public ReadOnly Property ScenarioName(index As Integer) As String
        Get
            ' Out-of-range numbers give Nothing rather than an exception.
            If (index > 0) And (index <= NumScenarios) Then
                ScenarioName = mvarScenarioName(index)
            Else
                ScenarioName = Nothing
            End If
        End Get
    End Property

    ''' <summary>Tipo de variable aleatoria contenida en los grids</summary>
    Public ReadOnly Property RandomVariableType() As TipoDistribucion
        Get
            RandomVariableType = mvarRandomType
        End Get
    End Property

    ''' <summary>Número del escenario presente</summary>
    Public ReadOnly Property CurrentScenario() As Integer
        Get
            CurrentScenario = mvarCurrentScenario
        End Get
    End Property

    ''' <summary>
    ''' Returns the header of the current scenario of an AME non-parametric hazard
    ''' </summary>
    ''' <param name="NumIntensity">Number of intensity for which the header is required</param>
    ''' <param name="NumMoment">Number of the moment for which the header is required</param>
    ''' <remarks></remarks>
    Public ReadOnly Property CurrentScenarioGridHeader(NumIntensity As Integer, NumMoment As Integer) As GridHeader
        Get
            ' A parametric scenario has one header for all intensities and moments, so the
            ' numbers passed in are ignored in that mode.
            Select Case mvarModo
                Case TipoAME.Parametrico
                    CurrentScenarioGridHeader = mvarSismoPar.Encabezado
                Case TipoAME.Normal, TipoAME.Lineal
                    CurrentScenarioGridHeader = ScenarioGrids(NumIntensity, NumMoment).MyGridHeader
                Case Else
                    CurrentScenarioGridHeader = Nothing
            End Select
        End Get
    End Property

    ''' <summary>Indica si el archive está activo o no</summary>
    Public Property Active() As Boolean
        Get
            Active = mvarActive
        End Get
        Set(ByVal Value As Boolean)
            mvarActive = Value
        End Set
    End Property

    ''' <summary>Los modelos de atenuación de un AME paramétrico</summary>
    Public ReadOnly Property AttenuationModels() As ModeloAtenuacion()
        Get
            If mvarModo = TipoAME.Parametrico Then
                AttenuationModels = mvarAtMod
            Else
                AttenuationModels = Nothing
            End If
        End Get
    End Property

    ''' <summary>Los periodos de un AME paramétrico</summary>
    Public ReadOnly Property Periodos() As Double()
        Get
            If mvarModo = TipoAME.Parametrico Then
                Periodos = mvarPeriodo
            Else
                Periodos = Nothing
            End If
        End Get
    End Property

    ''' <summary>Retorna el escenario paramétrico propiamente dicho</summary>
    Public ReadOnly Property EscenarioParametrico() As SismoParametrico
        Get
            If mvarModo = TipoAME.Parametrico Then
                EscenarioParametrico = mvarSismoPar
            Else
                EscenarioParametrico = Nothing
            End If
        End Get
    End Property

    ''' <summary>Retorna el tipo de variable almacenada en el AME</summary>
    Public ReadOnly Property VariableType() As Enumeraciones.TipoVariable
        Get
            VariableType = mvarVariableType
        End Get
    End Property

    ''' <summary>Permite consultar una intensidad en particular del mapa (solamente intensidades)</summary>
    ''' <param name="NumScenario">Número de escenario</param>
    ''' <param name="NumInt">Número de la intensidad</param>
    ''' <param name="NumMoment">Número del momento</param>
    ''' <param name="Posicion">Punto en el que se desea el valor</param>
    ''' <param name="Argumentos">Un vector con las coordenadas adicionales, si es un arreglo de dimensiones netadd como PointType</param>
    ''' <remarks></remarks>
    Public Function GetIntensidad(ByVal NumScenario As Integer, ByVal NumInt As Integer, ByVal NumMoment As Integer, ByVal Posicion As PointType, Argumentos() As Double) As Double
        ' -10000 marks an invalid scenario, intensity or moment number, while a point outside
        ' the grid returns 0.
        If (NumScenario <= 0) Or (NumScenario > NumScenarios) Then
            GetIntensidad = -10000
        ElseIf (NumInt <= 0) Or (NumInt > NumIntensities) Then
            GetIntensidad = -10000
        ElseIf (NumMoment <= 0) Or (NumMoment > NumMoments) Then
            GetIntensidad = -10000
        Else
            ' Asking for another scenario reloads ScenarioGrids and moves the stream position,
            ' so a loop that alternates scenarios rereads the file each time.
            If NumScenario <> mvarCurrentScenario Then
                ReadScenario(NumScenario)
            End If

            If ScenarioGrids(NumInt, NumMoment).InsideGrid(Posicion) Then
                Select Case mvarModo
                    Case TipoAME.Parametrico, TipoAME.Normal
                        GetIntensidad = ScenarioGrids(NumInt, NumMoment).GetZValue(Posicion, TipoInterpolacion.lineal)
                    Case TipoAME.Lineal
                        ' Linear files cannot be queried by position; only GetIntensidadIJ
                        ' reads their cells.
                        Throw New InvalidCastException("Ya no se soporta esto")
                End Select
            Else
                GetIntensidad = 0
            End If
        End If
    End Function

    ''' <summary>Returns an arraý with the values of intensity in a grid containing the values of the given 
    ''' intensity
    ''' </summary>
    ''' <param name="Grid">The array that will hold the intensity values</param>
    ''' <param name="numScenario">Number of the scenario being considered</param>
    ''' <param name="numIntensity">Number of intensity being considered</param>
    ''' <param name="numMoment">Number of moment being considered</param>
    ''' <remarks></remarks>
    Public Sub GetIntensityGrid(ByRef Grid(,) As Double, ByVal numScenario As Integer, ByVal numIntensity As Integer,
                                ByVal numMoment As Integer)
        ' Unlike GetIntensidad, invalid numbers throw here instead of returning -10000.
        If (numScenario <= 0) Or (numScenario > NumScenarios) Then _
            Throw New IndexOutOfRangeException("An invalid scenario number was requested")
        If (numIntensity <= 0) Or (numIntensity > NumIntensities) Then _
            Throw New IndexOutOfRangeException("An invalid intensity measure was requested")
        If (numMoment <= 0) Or (numMoment > NumMoments) Then _
            Throw New IndexOutOfRangeException("An invalid moment number was requested")

        If numScenario <> mvarCurrentScenario Then
            ReadScenario(numScenario)
        End If

        Dim myGridHeader As GridHeader =
            CurrentScenarioGridHeader(NumIntensity:=numIntensity, NumMoment:=numMoment)
        ' The grid is sized 0..Nx by 0..Ny. Row and column 0 stay 0, and only the 1-based
        ' cells are filled.
        ReDim Grid(myGridHeader.Nx, myGridHeader.Ny)
        For ix As Integer = 1 To myGridHeader.Nx
            For jy As Integer = 1 To myGridHeader.Ny
                Grid(ix, jy) = GetIntensidadIJ(numScenario, numIntensity, numMoment, ix, jy)
            Next jy
        Next ix
    End Sub

    ''' <summary>Permite consultar una intensidad en particular del mapa (solamente intensidades)</summary>
    ''' <param name="NumScenario">Número de escenario</param>
    ''' <param name="NumInt">Número de la intensidad</param>
    ''' <param name="NumMoment">Número del momento</param>
    ''' <param name="IXColumn">Columna de la intensidad buscada</param>
    ''' <param name="JYRow">Fila de la intensidad buscada</param>
    Public Function GetIntensidadIJ(ByVal NumScenario As Integer, ByVal NumInt As Integer,
                                    ByVal NumMoment As Integer, ByVal IXColumn As Integer, ByVal JYRow As Integer) As Double
        If (NumScenario <= 0) Or (NumScenario > NumScenarios) Then
            GetIntensidadIJ = -10000
        ElseIf (NumInt <= 0) Or (NumInt > NumIntensities) Then
            GetIntensidadIJ = -10000
        ElseIf (NumMoment <= 0) Or (NumMoment > NumMoments) Then
            GetIntensidadIJ = -10000
        Else
            If NumScenario <> mvarCurrentScenario Then
                ReadScenario(NumScenario)
            End If

            ' Cells outside 1..Nx or 1..Ny return 0, the same value GetIntensidad gives
            ' outside the grid.
            If (IXColumn <= 0) Or (IXColumn > ScenarioGrids(NumInt, NumMoment).Nx) Then
                GetIntensidadIJ = 0
            ElseIf (JYRow <= 0) Or (JYRow > ScenarioGrids(NumInt, NumMoment).Ny) Then
                GetIntensidadIJ = 0
            Else 'Buscamos la intensidad
                Select Case mvarModo
                    Case TipoAME.Parametrico, TipoAME.Normal, TipoAME.Lineal
                        GetIntensidadIJ = CDbl(ScenarioGrids(NumInt, NumMoment).GetZ(IXColumn, JYRow))
                End Select
            End If
        End If
    End Function

    ''' <summary>Sets the values equal to those in the given AME (copy of AME)</summary>
    ''' <param name="newHG">AME to be copied</param>
    ''' <remarks>Only values for the variables, no methods</remarks>
    Public Sub IgualaCon(ByVal newHG As HazardGridAntiguo)
        mvarVariableType = newHG.mvarVariableType
        mvarHazardType = newHG.mvarHazardType
        mvarRandomType = newHG.mvarRandomType
        mvarNumIntensities = newHG.mvarNumIntensities
        mvarNumScenarios = newHG.mvarNumScenarios
        mvarNumMoments = newHG.mvarNumMoments
        mvarModo = newHG.mvarModo

        'Arrays
        Dim i, j, ncols, nfilas As Integer

        nfilas = UBound(newHG.mvarFrequency)
        ReDim mvarFrequency(nfilas)
        ReDim mvarScenarioName(nfilas)
        ReDim mvarPointers(nfilas)
        ' Element 0 of each array is not copied.
        For i = 1 To nfilas
            mvarFrequency(i) = newHG.mvarFrequency(i)
            mvarScenarioName(i) = newHG.mvarScenarioName(i)
            mvarPointers(i) = newHG.mvarPointers(i)
        Next i
        mvarFile = newHG.mvarFile
        ' The copy shares the FileStream of newHG, so reading or closing through either object
        ' moves or closes the same stream.
        mvarFs = newHG.mvarFs
        mvarCurrentScenario = newHG.mvarCurrentScenario

        If mvarModo = TipoAME.Parametrico Then
            'Caso del AME Paramétrico
            ReDim mvarAtMod(UBound(newHG.mvarAtMod))
            For i = 1 To UBound(mvarAtMod)
                mvarAtMod(i) = New ModeloAtenuacion
                mvarAtMod(i) = newHG.mvarAtMod(i)
            Next i

            ReDim mvarPeriodo(UBound(newHG.mvarPeriodo))
            For i = 1 To UBound(newHG.mvarPeriodo)
                mvarPeriodo(i) = newHG.mvarPeriodo(i)
            Next i
            mvarSismoPar.IgualaCon(newHG.mvarSismoPar)
        Else
            'Los grids
            If Not newHG.ScenarioGrids Is Nothing Then
                nfilas = UBound(newHG.ScenarioGrids, 1)
                ncols = UBound(newHG.ScenarioGrids, 2)
                ReDim ScenarioGrids(nfilas, ncols)
                For i = 1 To nfilas
                    For j = 1 To ncols
                        ' Each grid is a new ModGRN built from the type and header of the
                        ' source grid.
                        ScenarioGrids(i, j) = New ModGRN(newHG.ScenarioGrids(i, j).Tipo, newHG.ScenarioGrids(i, j).MyGridHeader)
                    Next
                Next
            End If
        End If

    End Sub

    ''' <summary>Opens an HG ames file for writing non-parametric hazard grid</summary>
    ''' <param name="Archivo">File to be opened</param>
    ''' <param name="newVariableType">Type of variable handled in the AME</param>
    ''' <param name="newHazardtype">Type of hazard chosen (see enum)</param>
    ''' <param name="newRandomType">Type of variable contained in this ames</param>
    ''' <param name="newNumIntenisities">Number of intensities in this hazard</param>
    ''' <param name="newNumScenarios">Number of scenarios in this hazard</param>
    ''' <param name="newNumMoments">Number of scenarios in this hazard</param>
    ''' <param name="newFrec">Frequency of ocurrence of each scenario</param>
    ''' <param name="newName">Names of the scenarios</param>
    ''' <param name="newMetadatos">Un objeto de Metadatos CAPRA que respalda el archivo AME</param>
    ''' <remarks></remarks>
    Public Sub OpenWrite(ByVal Archivo As String, ByVal newVariableType As Enumeraciones.TipoVariable,
                         ByVal newHazardtype As TipoAmenaza,
        ByVal newRandomType As TipoDistribucion, ByVal newNumIntenisities As Integer,
            ByVal newNumScenarios As Integer, ByVal newNumMoments As Integer,
            ByVal newFrec() As Double, ByVal newName() As String,
            newMetadatos As MetadatosCAPRA.MetaDatosCAPRA)

        'Hacemos copia profunda de los metadatos
        MetaDatos = newMetadatos.SuperClon

        mvarVariableType = newVariableType
        mvarModo = TipoAME.Normal
        mvarHazardType = newHazardtype
        mvarRandomType = newRandomType
        mvarNumIntensities = newNumIntenisities
        mvarNumScenarios = newNumScenarios
        mvarNumMoments = newNumMoments

        ' newFrec and newName are read 1-based, so each needs at least NumScenarios + 1
        ' elements.
        ReDim mvarFrequency(mvarNumScenarios)
        ReDim mvarScenarioName(mvarNumScenarios)
        For i As Integer = 1 To mvarNumScenarios
            mvarFrequency(i) = newFrec(i)
            mvarScenarioName(i) = newName(i)
        Next i
        mvarCurrentScenario = 0

        ' The header is written at once, so counts, frequencies and names must be final before
        ' this call. Grids follow through AddGRN.
        WriteBase(Archivo)

    End Sub

    ''' <summary>Opens an HG ames file for writing a LINEAL hazard grid</summary>
    ''' <param name="Archivo">File to be opened</param>
    ''' <param name="newVariableType">Type of variable handled in the AME (p.e. Acc, SA, Sd)</param>
    ''' <param name="newHazardtype">Type of hazard chosen (see enum)</param>
    ''' <param name="newRandomType">Type of variable contained in this ames</param>
    ''' <param name="newNumIntenisities">Number of intensities in this hazard</param>
    ''' <param name="newNumScenarios">Number of scenarios in this hazard</param>
    ''' <param name="newNumMoments">Number of scenarios in this hazard</param>
    ''' <param name="newFrec">Frequency of occurrence of each scenario</param>
    ''' <param name="newName">Names of the scenarios</param>
    ''' <param name="newMetadatos">Un objeto de Metadatos CAPRA que respalda el archivo AME</param>
    ''' <remarks></remarks>
    Public Sub OpenWriteLineal(ByVal Archivo As String, ByVal newVariableType As Enumeraciones.TipoVariable,
                               ByVal newHazardtype As TipoAmenaza,
                                   ByVal newRandomType As TipoDistribucion,
                                   ByVal newNumIntenisities As Integer,
                                   ByVal newNumScenarios As Integer, ByVal newNumMoments As Integer,
                                   ByVal newFrec() As Double, ByVal newName() As String,
                                   newMetadatos As MetadatosCAPRA.MetaDatosCAPRA)

        'Hacemos copia profunda de los metadatos
        MetaDatos = newMetadatos.SuperClon

        mvarVariableType = newVariableType
        ' Linear mode makes AddGRN reject any grid whose Ny is not 3.
        mvarModo = TipoAME.Lineal
        mvarHazardType = newHazardtype
        mvarRandomType = newRandomType
        mvarNumIntensities = newNumIntenisities
        mvarNumScenarios = newNumScenarios
        mvarNumMoments = newNumMoments

        ReDim mvarFrequency(mvarNumScenarios)
        ReDim mvarScenarioName(mvarNumScenarios)
        For i As Integer = 1 To mvarNumScenarios
            mvarFrequency(i) = newFrec(i)
            mvarScenarioName(i) = newName(i)
        Next i
        mvarCurrentScenario = 0

        WriteBase(Archivo)

    End Sub

    ''' <summary>Opens an HG ames file for writing a PARAMETRIC hazard grid</summary>
    ''' <param name="Archivo">File to be opened</param>
    ''' <param name="newVariableType">Type of variable handled in the AME (p.e. Acc, SA, Sd)</param>
    ''' <param name="newHazardtype">Type of hazard chosen (see enum)</param>
    ''' <param name="newRandomType">Type of variable contained in this ames</param>
    ''' <param name="newNumScenarios">Number of scenarios in this hazard</param>
    ''' <param name="newNumMoments">Number of scenarios in this hazard</param>
    ''' <param name="newFrec">Frequency of ocurrence of each scenario</param>
    ''' <param name="newName">Names of the scenarios</param>
    ''' <param name="AtMod">Los modelos de atenuación a escribir</param>
    ''' <param name="newMetadatos">Un objeto de Metadatos CAPRA que respalda el archivo AME</param>
    ''' <remarks></remarks>
    Public Sub OpenWriteParametrico(ByVal Archivo As String, ByVal newVariableType As Enumeraciones.TipoVariable,
                                        ByVal newHazardtype As TipoAmenaza,
                                   ByVal newRandomType As TipoDistribucion,
                                   ByVal newNumScenarios As Integer, ByVal newNumMoments As Integer,
                                   ByVal newFrec() As Double, ByVal newName() As String,
                                   ByVal AtMod() As ModeloAtenuacion, ByVal Periodos() As Double,
                                   ByVal newMetadatos As MetadatosCAPRA.MetaDatosCAPRA)

        ' Parametric files are defined only for earthquakes, and OpenRead rejects other hazard
        ' types in this mode through AMECoherente.
        If newHazardtype <> TipoAmenaza.Sismo Then _
            Throw New InvalidCastException("La amenaza paramétrica sólo se ha definido para sismo")

        'Hacemos copia profunda de los metadatos
        MetaDatos = newMetadatos.SuperClon

        mvarVariableType = newVariableType
        mvarModo = TipoAME.Parametrico
        mvarHazardType = newHazardtype
        mvarRandomType = newRandomType
        ' The intensity count is the number of periods, which is also how many Doubles
        ' OpenRead reads back after the models.
        mvarNumIntensities = UBound(Periodos)
        mvarNumScenarios = newNumScenarios
        mvarNumMoments = newNumMoments

        ReDim mvarFrequency(mvarNumScenarios)
        ReDim mvarScenarioName(mvarNumScenarios)
        For i As Integer = 1 To mvarNumScenarios
            mvarFrequency(i) = newFrec(i)
            mvarScenarioName(i) = newName(i)
        Next i
        mvarCurrentScenario = 0

        'Llenando el encabezado con los datos genéricos de arriba:
        WriteBase(Archivo)

        'Llenando los modelos de atenuación:
        Dim tamaño As Integer

        tamaño = UBound(AtMod)
        ReDim mvarAtMod(tamaño)
        For i As Integer = 1 To tamaño
            mvarAtMod(i) = New ModeloAtenuacion
            mvarAtMod(i).Initialize(0, 0, 0)
            mvarAtMod(i) = AtMod(i)
        Next i

        ' The write order is header, attenuation models, periods, then one record per scenario
        ' from AddSismoPar or AddSismoParFromCRISIS. OpenRead reads in that same order.
        WriteModelos()

        'Llenando los períodos:
        ReDim mvarPeriodo(UBound(Periodos))
        For i As Integer = 1 To UBound(Periodos)
            mvarPeriodo(i) = Periodos(i)
        Next i
        WritePeriodos()

    End Sub

    ''' <summary>Adds a grid to a previously opened AME file (writing mode)</summary>
    ''' <param name="G">New GridHeader to be added</param>
    ''' <remarks></remarks>
    Public Sub AddGRN(ByVal G As FileTypes.ModGRN)
        If mvarModo = TipoAME.Parametrico Then _
            Throw New InvalidCastException("Método no implementado para amenaza paramétrica")

        ' Linear files keep three rows per grid: ComputeHazardMapsLineal puts MuLn in row 1,
        ' SgLn in row 2 and the hazard value in row 3.
        If mvarModo = TipoAME.Lineal And Not G.Ny = 3 Then _
            Throw New InvalidCastException("Tratando de escribir un AME lineal con Ny<>3")

        ' Grids are appended at the current stream position in GRN version 2 format. With no
        ' index in the file, their order and size define where OpenRead expects them.
        G.WriteNextGRN(mvarFs, VersionesGRNSoportadas.GRN_Ver2)
    End Sub

    ''' <summary>Cast and adds a sismo de CRISIS to the current AME</summary>
    ''' <param name="Cabeza">The Grid header corresponding to the scenario</param>
    ''' <param name="Magnitud">The magnitude of the quake</param>
    ''' <param name="Foco"></param>
    ''' <param name="Origen">The corresponding epicenter value</param>
    ''' <param name="Region">The corresponding region</param>
    ''' <remarks>Solamente para amenazas paramétricas</remarks>
    Public Sub AddSismoParFromCRISIS(ByVal Cabeza As GridHeader, ByVal Magnitud As Double, ByVal Foco As ParamJB,
                                     ByVal Origen As PointType, ByVal Region As RegionSismo)
        If Not (mvarModo = TipoAME.Parametrico And mvarHazardType = TipoAmenaza.Sismo) Then _
            Throw New InvalidCastException("Método implementado solamente para sismo paramétrico")

        ' The BinaryWriter is left open, because closing it would also close mvarFs.
        Dim out As New BinaryWriter(mvarFs)
        out.Write(ModGRN.getID(VersionesGRNSoportadas.GRN_Ver2))

        out.Write(Cabeza.Nx)
        out.Write(Cabeza.Ny)
        out.Write(Cabeza.Xlo)
        out.Write(Cabeza.Xhi)
        out.Write(Cabeza.Ylo)
        out.Write(Cabeza.Yhi)
        out.Write(Cabeza.Zlo)
        out.Write(Cabeza.Zhi)

        'Hay que calcular el tamaño de la cabecera antigua:
        Dim tamaño As Integer
        tamaño = ModGRN.Surfer6HeaderLength
        tamaño += 4 '4 bytes para guardar el control de versión
        tamaño += 4 + 4 '2 shorts metidos en 2 líneas
        tamaño += 3 * 8 'Magnitud y tres coordenadas del foco
        tamaño += 3 * 3 * 8 'Los ejes del Foco
        tamaño += 3 * 8 'El origen
        tamaño += 4
        'todos los parámetros tipo del rectángulo sísmico, las coordenadas del epicentro y 
        'los indicadores del Imo para cada elemento del rectángulo sísmico
        tamaño += 16
        tamaño += 4
        tamaño += 4
        For i As Integer = 1 To Region.Npolate 'Cada uno de los polígonos que conforman el Rectángulo
            tamaño += 4
            For j As Integer = 1 To Region.PolAte(i).Nver 'Cada uno de los vértices
                tamaño += 8 * 2
            Next j
            tamaño += 4 'Pa'l Imo!
        Next i

        ' OpenRead adds this value to the start position of the scenario to find the next one.
        ' tamaño must therefore equal every byte written for the scenario, from the GRN
        ' identifier to the last Imo, and any field added or removed below must be added to or
        ' removed from this sum.
        out.Write(tamaño)

        out.Write(Magnitud)
        out.Write(Foco.Centro.x)
        out.Write(Foco.Centro.y)
        out.Write(Foco.Centro.z)
        For i As Integer = 1 To 3 'Cada Eje
            out.Write(Foco.VectorUnitario(i).x)
            out.Write(Foco.VectorUnitario(i).y)
            out.Write(Foco.VectorUnitario(i).z)
        Next i
        out.Write(Origen.x)
        out.Write(Origen.y)
        out.Write(Origen.z)

        ' Imo(0) is written alone before the polygons, and Imo(1..Npolate) follows the
        ' vertices of each polygon.
        out.Write(CInt(Region.TipoFuente))
        out.Write(Region.Rrup_K1)
        out.Write(Region.Rrup_K2)
        out.Write(CInt(Region.Imo(0)))

        out.Write(CInt(Region.Npolate))
        For i As Integer = 1 To Region.Npolate 'Cada uno de los polígonos que conforman el Rectángulo
            out.Write(Region.PolAte(i).Nver)
            For j As Integer = 1 To Region.PolAte(i).Nver 'Cada uno de los vértices
                out.Write(Region.PolAte(i).Vertice(j).x)
                out.Write(Region.PolAte(i).Vertice(j).y)
            Next j
            out.Write(CInt(Region.Imo(i)))
        Next i


    End Sub

    ''' <summary>Cast and adds a sismo paramétrico existente to the current AME</summary>
    ''' <param name="newSismoPar">Un sismo paramétrico cuya configuración se escribe en el AME</param>
    ''' <remarks>Solamente para amenazas paramétricas</remarks>
    Public Sub AddSismoPar(newSismoPar As SismoParametrico)
        If Not (mvarModo = TipoAME.Parametrico And mvarHazardType = TipoAmenaza.Sismo) Then _
            Throw New InvalidCastException("Método implementado solamente para sismo paramétrico")

        newSismoPar.Write(mvarFs)
    End Sub

    ''' <summary>Opens an HG ames file for reading</summary>
    ''' <param name="Archivo">File to be opened</param>
    ''' <returns>Boolean indicating if the file is valid</returns>
    ''' <remarks>If the file is valid, great. If not, hell breaks loose (exceptions)</remarks>
    Public Function OpenRead(ByVal Archivo As String) As Boolean
        ' A missing file returns False without changing any field, while a file that is
        ' present but malformed throws.
        If Not IO.File.Exists(Archivo) Then
            OpenRead = False
            Exit Function
        End If

        Dim j As Integer
        Dim buff(NumBytesNombre - 1) As Char
        Dim Name As String
        Dim mvarHead As New GridHeader
        Dim MyGRName(NumBytesNombre - 1) As Byte

        mvarFile = Archivo
        ' The stream stays open for the life of the object, and every scenario change seeks in
        ' it.
        mvarFs = New FileStream(Archivo, FileMode.Open, FileAccess.Read)
        Try
        Dim WorkReader As New BinaryReader(mvarFs)


        Dim i As Integer
        Dim AuxInt As Integer
        Dim tmpInt As Integer
        Dim tmpShort As Short
        Dim tmpLong As Long

        ' Header layout, which must stay in step with WriteBase: Int32 variable type, Int16
        ' hazard type, Int16 mode, Int32 distribution type, Int32 counts of intensities,
        ' scenarios and moments, then for each scenario a Double frequency and a
        ' NumBytesNombre-byte name.
        tmpInt = WorkReader.ReadInt32()
        mvarVariableType = CType(tmpInt, Enumeraciones.TipoVariable)

        tmpShort = WorkReader.ReadInt16
        mvarHazardType = CType(tmpShort, TipoAmenaza)
        tmpShort = WorkReader.ReadInt16
        mvarModo = CType(tmpShort, TipoAME)

        'Revisando la coherencia:
        If Not AMECoherente() Then _
            Throw New InvalidCastException("Sólo se ha implementado la amenaza paramétrica de sismo")

        tmpInt = WorkReader.ReadInt32
        mvarRandomType = CType(tmpInt, TipoDistribucion)

        mvarNumIntensities = WorkReader.ReadInt32()
        mvarNumScenarios = WorkReader.ReadInt32()
        mvarNumMoments = WorkReader.ReadInt32()
        ' Each scenario record is 8 bytes of frequency plus NumBytesNombre bytes of name. A
        ' count larger than the bytes left in the file is rejected before any array is sized
        ' from it; with 4800 bytes left, at most 100 scenarios are accepted.
        If mvarNumIntensities < 0 OrElse mvarNumMoments < 0 OrElse
           Not CabeEnArchivo(mvarNumScenarios, 8 + NumBytesNombre) Then _
            Throw New InvalidCastException("El archivo AME tiene un encabezado inválido")
        ReDim mvarFrequency(mvarNumScenarios)
        ReDim mvarScenarioName(mvarNumScenarios)

        For i = 1 To mvarNumScenarios
            mvarFrequency(i) = WorkReader.ReadDouble()
            MyGRName = WorkReader.ReadBytes(NumBytesNombre)
            Name = ""
            ' Zero bytes become spaces, so every name comes back NumBytesNombre characters
            ' long, and the zero padding written by WriteBase returns as trailing spaces.
            ' Every other byte maps to one character through Chr.
            For j = 1 To NumBytesNombre
                If MyGRName(j - 1) = 0 Then
                    Name = Name & " "
                Else
                    Name = Name & Chr(MyGRName(j - 1))
                End If
            Next j
            mvarScenarioName(i) = Name
        Next i

        ' Every non-parametric scenario holds NumIntensities × NumMoments grids, each at least
        ' one Surfer 6 header long. For example, 2 intensities, 2 moments and 10 scenarios
        ' need room for 40 headers. Parametric files skip this check because their scenarios
        ' are not stored as grids.
        If mvarModo <> TipoAME.Parametrico AndAlso mvarNumScenarios > 0 AndAlso
           Not CabeEnArchivo(CLng(mvarNumIntensities) * CLng(mvarNumMoments),
                             CLng(ModGRN.Surfer6HeaderLength()) * CLng(mvarNumScenarios)) Then _
            Throw New InvalidCastException("El archivo AME tiene un encabezado inválido")

        If mvarModo = TipoAME.Parametrico Then
            ' The built-in attenuation models are initialized before the models stored in the
            ' file are read.
            For i = 1 To ModeloAtenuacion.NUM_MODBI
                ModeloAtenuacion.MODBI(i).Initialize(i)
            Next i

            Dim Advertencias As New ArrayList
            Advertencias = LeeModelos()

            ' Any warning from the attenuation models closes the file and reports False
            ' instead of throwing. This includes an exception that LeeModelos caught while
            ' reading.
            If Advertencias.Count > 0 Then
                Close()
                OpenRead = False
                Exit Function
            End If

            ' The periods follow the models with no count of their own. Their number is the
            ' intensity count from the header, at 8 bytes each.
            If Not CabeEnArchivo(mvarNumIntensities, 8) Then _
                Throw New InvalidCastException("El archivo AME tiene un encabezado inválido")

            ReDim mvarPeriodo(mvarNumIntensities)
            For i = 1 To mvarNumIntensities
                mvarPeriodo(i) = WorkReader.ReadDouble()
            Next
        End If

        ' Pointers are kept one higher than the stream position, and every seek subtracts 1.
        ' Pointer(i) is the start of scenario i, and pointer(NumScenarios + 1) is the end of
        ' the last one.
        tmpLong = mvarFs.Position + 1

        ReDim mvarPointers(mvarNumScenarios + 1)
        mvarPointers(1) = tmpLong
        For i = 1 To mvarNumScenarios
            mvarFs.Position = mvarPointers(i) - 1
            mvarHead = GridHeader.Read(mvarFs)
            If (mvarModo = TipoAME.Lineal) And (Not mvarHead.Ny = 3) Then
                Throw New InvalidCastException("En una amenaza lineal, Ny no es igual a 3")
            End If

            If mvarModo = TipoAME.Parametrico Then
                ' In a parametric file, the Int32 right after the grid header is the byte
                ' length of the whole scenario, counted from the scenario start. It is the
                ' only way to reach the next scenario, so whatever writes a scenario must
                ' store that exact length.
                AuxInt = WorkReader.ReadInt32
                mvarPointers(i + 1) = mvarPointers(i) + AuxInt
            Else
                ' Non-parametric scenarios have no index in the file, so the next pointer is
                ' computed from the first grid header alone. Every grid of a scenario must
                ' therefore share its Nx and Ny. The numeric value of the variable type serves
                ' as bytes per cell: with Nx = 100, Ny = 50 and a type value of 4, each grid
                ' takes Surfer6HeaderLength + 20000 bytes, times NumIntensities × NumMoments
                ' grids per scenario.
                tmpLong = ModGRN.Surfer6HeaderLength() +
                          CLng(mvarHead.Nx) * CLng(mvarHead.Ny) * CInt(mvarVariableType)
                mvarPointers(i + 1) = mvarPointers(i) + mvarNumIntensities * mvarNumMoments * tmpLong
            End If

        Next

        'Dando valores por defecto al escenario que hay en memoria
        ReadScenario(NumScenario:=1)
        Catch
            mvarFs.Close()
            Throw
        End Try

        OpenRead = True

    End Function

    ''' <summary>Closes the HG ame file currently open / resets all values</summary>
    Public Sub Close()
        mvarVariableType = CType(0, Enumeraciones.TipoVariable)
        mvarHazardType = TipoAmenaza.Vacia
        mvarRandomType = CType(0, TipoDistribucion)
        mvarNumIntensities = 0
        mvarNumScenarios = 0
        mvarNumMoments = 0
        ReDim mvarFrequency(0)
        ReDim mvarScenarioName(0)
        ReDim mvarPointers(0)
        mvarFile = ""
        mvarFs.Close()
        mvarSismoPar.Close()
    End Sub

    ''' <summary>Updates the Bounds of the grid and writes it in the current file/ ie, this
    ''' must be called right before closing the file
    ''' </summary>
    ''' <remarks><b>Must be used ONLY if the AME is open for writing, and</b>
    ''' <i>after</i> all the grids have been written</remarks>
    Public Sub UpdateBounds(ByVal newBounds As BoundingBox)
        If mvarFs Is Nothing Then _
            Throw New InvalidCastException("Error trying to update bounds of an AME not opened for writing")
        If Not mvarFs.CanWrite Then _
            Throw New InvalidCastException("Error trying to update bounds of an AME not opened for writing")

        ' Min and Max put the bounds in order whichever way round the box was given.
        MetaDatos.WestBound = Math.Min(newBounds.Xmax, newBounds.Xmin)
        MetaDatos.EastBound = Math.Max(newBounds.Xmax, newBounds.Xmin)
        MetaDatos.SouthBound = Math.Min(newBounds.Ymax, newBounds.Ymin)
        MetaDatos.NorthBound = Math.Max(newBounds.Ymax, newBounds.Ymin)

        ' The metadata is written at the end of the file, after the grids.
        mvarFs.Position = mvarFs.Length
        Dim MyWriter As New BinaryWriter(mvarFs)
        MetaDatos.escribirBinario(MyWriter)
        ' Closing the BinaryWriter also closes mvarFs, so nothing can be written after this
        ' call; this is why it must be the last step.
        MyWriter.Close()
    End Sub
    ''' <summary>Sets the current scenario of the AME</summary>
    ''' <param name="NumScenario">Number of the scenario to be read</param>
    ''' <remarks>Esa es la función que se llama SetHazardType en la documentación del DLL</remarks>
    Public Sub ReadScenario(ByVal NumScenario As Integer, Optional ByVal preparaKriging As Boolean = True)
        ' Asking for the scenario already in memory does nothing. An out-of-range number
        ' leaves the grids and CurrentScenario unchanged.
        If NumScenario = mvarCurrentScenario Then Exit Sub
        If (NumScenario <= 0) Or (NumScenario > NumScenarios) Then Exit Sub

        Select Case mvarModo
            Case TipoAME.Parametrico
                'Leyendo los parámetros en memoria:
                Dim WorkReader As New IO.BinaryReader(mvarFs)

                ReDim ScenarioGrids(mvarNumIntensities, mvarNumMoments)
                mvarFs.Position = mvarPointers(NumScenario) - 1
                mvarSismoPar.Lee(mvarFs)

                ' A parametric scenario stores no grid values. Each cell is computed here from
                ' the quake, the attenuation models and the periods, so changing scenario
                ' costs Nx × Ny evaluations for each intensity and moment.
                For i As Integer = 1 To mvarNumIntensities 'For each IM
                    For j As Integer = 1 To mvarNumMoments 'For each moment
                        'Leemos el encabezado
                        Dim LimX As Short = CurrentScenarioGridHeader(i, j).Nx
                        Dim LimY As Short = CurrentScenarioGridHeader(i, j).Ny
                        ScenarioGrids(i, j) = New ModGRN(Enumeraciones.TipoVariable.Sismo_Paramétrico,
                                                         LimX, LimY,
                                                         mvarSismoPar.Encabezado.Xlo, mvarSismoPar.Encabezado.Xhi,
                                                         mvarSismoPar.Encabezado.Ylo, mvarSismoPar.Encabezado.Yhi,
                                                         0, 0)
                        ScenarioGrids(i, j).ResizeGrid()


                        'Esto hace que el tema sea movidico...
                        Dim minZ As Double = 1.0E+20
                        Dim maxZ As Double = -1.0E+20
                        For x As Integer = 1 To ScenarioGrids(i, j).Nx
                            For y As Integer = 1 To ScenarioGrids(i, j).Ny
                                Dim myPos As PointType = ScenarioGrids(i, j).GetCoordinates(x, y)
                                Dim tmpI As Double = mvarSismoPar.GetIntensidad(myPos, i, j, mvarAtMod, mvarPeriodo)
                                ScenarioGrids(i, j).SetZValue(x, y, tmpI)
                                minZ = Math.Min(tmpI, minZ)
                                maxZ = Math.Max(tmpI, maxZ)
                            Next y
                        Next x
                        ' Zlo and Zhi are set from the computed cells, since the grid was
                        ' created with 0 for both.
                        ScenarioGrids(i, j).SetZhi(maxZ)
                        ScenarioGrids(i, j).SetZlo(minZ)
                    Next j
                Next i

            Case TipoAME.Normal
                Dim WorkReader As New IO.BinaryReader(mvarFs)

                ReDim ScenarioGrids(mvarNumIntensities, mvarNumMoments)
                ' Grids are read back with intensity as the outer loop and moment as the inner
                ' one, so AddGRN must be called in that same order for each scenario.
                mvarFs.Position = mvarPointers(NumScenario) - 1
                For i As Integer = 1 To mvarNumIntensities 'For each IM
                    For j As Integer = 1 To mvarNumMoments 'For each moment
                        ScenarioGrids(i, j) = New ModGRN(mvarVariableType)
                        ScenarioGrids(i, j).ReadNextBinaryGRN(mvarFs)
                    Next j
                Next i

            Case TipoAME.Lineal
                ReDim ScenarioGrids(mvarNumIntensities, mvarNumMoments)

                Dim WorkReader As New IO.BinaryReader(mvarFs)
                mvarFs.Position = mvarPointers(NumScenario) - 1
                For i As Integer = 1 To mvarNumIntensities 'For each IM
                    For j As Integer = 1 To mvarNumMoments 'For each moment
                        ScenarioGrids(i, j) = New ModGRN(mvarVariableType)
                        ScenarioGrids(i, j).ReadNextBinaryGRN(mvarFs)
                    Next j
                Next i
        End Select


        ' CurrentScenario changes only after every grid of the new scenario has been built.
        mvarCurrentScenario = NumScenario
    End Sub

    ''' <summary>Compute hazard maps with the specified return period in years</summary>
    ''' <param name="ComputationGrid">Grid in which the hazard maps will be generated</param>
    ''' <param name="NumIntensity">Number of the intensity for which the maps will be computed</param>
    ''' <param name="ReturnPeriod">Return periods for which the maps will be generated('s)</param>
    ''' <param name="NumIntensityPoints">Number of points in the discretization of the intensity axis</param>
    ''' <param name="zini">Minimum allowed value for the computation (gain in computing time if
    ''' being relatively high - <= 0 - goes for CAV/PGA instead of Sa)
    ''' </param>
    Public Function ComputeHazardMaps(ByVal ComputationGrid As MallaCalculo, ByVal NumIntensity As Integer,
                        ByVal ReturnPeriod() As Double, ByVal NumIntensityPoints As Integer,
                        ByVal Zini As Double, ByVal Zfin As Double) As ModGRN()

        ' Parametric files take the same path as normal ones, because ReadScenario has already
        ' turned their scenarios into grids.
        Select Case mvarModo
            Case TipoAME.Parametrico, TipoAME.Normal
                Return ComputeHazardMapsNormal(ComputationGrid, NumIntensity, ReturnPeriod, NumIntensityPoints, Zini, Zfin)
            Case TipoAME.Lineal
                Return ComputeHazardMapsLineal(ComputationGrid, NumIntensity, ReturnPeriod, NumIntensityPoints, Zini, Zfin)
            Case Else
                Throw New InvalidCastException("No se reconoce el mode del AME")
        End Select
    End Function

    ''' <summary>Returns the Bounds of the AME file/ the zlo and zhi values are taken from the metadata of the
    ''' AME file (also the date extent, so make sure the metadata is consistend with the file)</summary>
    ''' <param name="NumIntensity">The number of the intensity to be initialized</param>
    ''' <param name="NumMoment">The number of the moment to be initialized</param>
    ''' <remarks></remarks>
    Public Function GetBoundsXYZ(ByVal NumIntensity As Integer, ByVal NumMoment As Integer) As GridHeader
        GetBoundsXYZ = New GridHeader

        'Primero nos aseguramos de que en esta carga no haya paramétricas
        If mvarModo = TipoAME.Parametrico Then
            Throw New InvalidCastException("Método no implementado para amenaza paramétrica")
        End If

        ' Every scenario is loaded to take the union of their extents, and then the scenario
        ' that was in memory is loaded again. If none was loaded (0), the last scenario stays
        ' in memory.
        Dim ActualScenario As Integer = mvarCurrentScenario
        Dim minX As Double = 1.0E+20 : Dim maxX As Double = -1.0E+20
        Dim minY As Double = 1.0E+20 : Dim maxY As Double = -1.0E+20
        Dim minZ As Double = 1.0E+20 : Dim maxZ As Double = -1.0E+20
        Dim nX As Short = 0 : Dim nY As Short = 0

        For i As Integer = 1 To NumScenarios
            ReadScenario(i, preparaKriging:=False)

            GetBoundsXYZ = CurrentScenarioGridHeader(NumIntensity, NumMoment)
            minX = Math.Min(minX, GetBoundsXYZ.Xlo)
            minY = Math.Min(minY, GetBoundsXYZ.Ylo)
            maxX = Math.Max(maxX, GetBoundsXYZ.Xhi)
            maxY = Math.Max(maxY, GetBoundsXYZ.Yhi)
            minZ = Math.Min(minZ, GetBoundsXYZ.Zlo)
            maxZ = Math.Max(maxZ, GetBoundsXYZ.Zhi)
            ' Nx and Ny are the largest found in any scenario.
            nX = Math.Max(nX, GetBoundsXYZ.Nx)
            nY = Math.Max(nY, GetBoundsXYZ.Ny)
        Next i

        ReadScenario(ActualScenario, preparaKriging:=True)

        ' With no scenarios, the result keeps 1E+20 and -1E+20 as its bounds and 0 cells.
        Return New GridHeader(nX, nY, minX, maxX, minY, maxY, minZ, maxZ)

    End Function

    ''' <summary>Draws the specified intensity in a region</summary>
    ''' <param name="grafWELTEZO">Grafica de WELTEZO en donde se va a dibujar este modelo</param>
    ''' <param name="numEscenario">Number of Scenario to be read</param>
    ''' <param name="numIntensity">Number of Intensity to be plotted</param>
    ''' <param name="numMoment">Number of moment to be read</param>
    ''' <remarks></remarks>
    Public Sub DrawBitMap(ByRef grafWELTEZO As GraficaWELTEZO, ByVal numEscenario As Integer, ByVal numIntensity As Integer, ByVal numMoment As Integer)
        ' Drawing a scenario other than the current one loads it, which changes
        ' CurrentScenario for later calls.
        If (Me.CurrentScenario <> numEscenario) Then ReadScenario(numEscenario)
        Select Case mvarModo
            Case TipoAME.Parametrico, TipoAME.Normal
                grafWELTEZO.DibujaGRN(ScenarioGrids(numIntensity, numMoment),
                                  ColorStructure.DefaultStructure(Byte.MaxValue), 0)
            Case TipoAME.Lineal
                Dim distanciaAME As Double

                'Necesito calcular las coordenadas X y Y de desplazamiento de la imagen GRN
                distanciaAME = CDbl(ScenarioGrids(numIntensity, numMoment).Ancho)

                'Aquí se calcula con respecto a X (que es la referencia en el dibujo:
                Dim scale As Double = grafWELTEZO.EscalaLogica.Width / distanciaAME

            Case Else

        End Select
    End Sub

#Region "Funciones Privadas"

    ''' <summary>Returns the hazard maps for each given period in the array for AMEs in linear mode</summary>
    ''' <param name="ComputationGrid">The GRID in which the maps will be computed</param>
    ''' <param name="NumIntensity">Number of the Intensity for which the maps will be computed</param>
    ''' <param name="ReturnPeriod">Array with the return periods for which the maps will be created
    ''' </param>
    ''' <param name="NumIntensityPoints">Number of the intervals in which the axis of the 
    ''' intensity will be discretized</param>
    ''' <param name="zini">The minimum allowed value for the Hazard Map</param>
    ''' <returns>An array of ModGrn's - one for each non-zero return period in ReturnPeriod</returns>
    Private Function ComputeHazardMapsLineal(ByVal ComputationGrid As MallaCalculo, ByVal NumIntensity As Integer,
                        ByVal ReturnPeriod() As Double, ByVal NumIntensityPoints As Integer,
                        ByVal Zini As Double, ByVal Zfin As Double) As ModGRN()
        Dim MRLin() As ModGRN
        Dim n As Integer = UBound(ReturnPeriod)
        Dim intensidad As Double
        If n <= 0 Then Return Nothing

        'En particular, para este modelo debo definir:
        'Copié para la parte Lineal los MISMOS valores que se empleaban para el Parámetrico!
        Dim MiOrdenada As Ordenadas = New Ordenadas ''¿qué voy a hacer con esto?
        ' Linear mode uses a plain range. ZMAX is three times Zfin, and ZMIN is a thousandth
        ' of ZMAX when Zini is 0 or less, otherwise a third of Zini. Zfin = 2 gives ZMAX = 6
        ' and ZMIN = 0.006.
        Dim ZMAX As Double = 3 * Zfin
        Dim ZMIN As Double
        If Zini <= 0 Then
            ZMIN = ZMAX / 1000
        Else
            ZMIN = Zini / 3
        End If

        MiOrdenada.Llena(ZMIN, ZMAX, 1, "Nothing")
        ' ¿NO JODA? NINGÚN TABULADO QUIERE TANTO NÚMERO DE INTERVALOS! CON LO 100 SOBRA Y BASTA!
        ' DEBERÍAN RECOPILAR ALGO ASÍ EN LAS ABSOLUTE CONTROLS!!!
        Ordenadas.SetNA(NumIntensityPoints)
        ReadScenario(1, preparaKriging:=True)
        Dim myGridHeader As GridHeader = CurrentScenarioGridHeader(NumIntensity, 1)
        ' The column count and the MuLn and SgLn rows come from scenario 1 alone, so every
        ' scenario must share its Nx.
        Dim nLong As Integer = myGridHeader.Nx
        Dim MuLn As Double()
        Dim SgLn As Double()
        Dim Ni As Integer

        ReDim MuLn(nLong)
        ReDim SgLn(nLong)
        For ilong As Integer = 1 To nLong
            MuLn(ilong) = GetIntensidadIJ(1, NumIntensity, 1, ilong, 1)
            SgLn(ilong) = GetIntensidadIJ(1, NumIntensity, 1, ilong, 2)
        Next
        Dim EProb As Double(,)
        ReDim EProb(nLong, NumIntensityPoints)
        Dim lognor As New VariableAleatoria(RandomVariableType) 'Prepara un lognormal para calcular las tasas de excedencia
        For k As Integer = 1 To NumScenarios
            'Aquí no se está diferenciando entre escenarios normales y poissonianos (me refiero en cuanto a la media)

            For NumLong As Integer = 1 To nLong 'Aquí se está asumiendo que todos los grids están definidos con el mismo NumLat y NumLons?? x qué??
                ' Row 3 holds the value for each column, with moment 1 supplying the central
                ' value and moment 2 the dispersion.
                lognor.Central = GetIntensidadIJ(k, NumIntensity, 1, NumLong, 3)
                lognor.Dispersion = GetIntensidadIJ(k, NumIntensity, 2, NumLong, 3)

                For j As Integer = 1 To NumIntensityPoints 'For each intensity
                    Dim tmpIntensity As Double = MiOrdenada.IntensityLevel(j)

                    'The annual probability of failure, given this scenario is:
                    EProb(NumLong, j) = EProb(NumLong, j) + (lognor.ProbEx(tmpIntensity) * Me.Frequency(k))
                Next j
            Next NumLong 'For each grid point

        Next k 'For each scenario

        Dim m(,) As Double
        ReDim m(nLong, n)

        Dim ZI(NumIntensityPoints) As Double, Z1(NumIntensityPoints) As Double
        Dim MaxRP(n) As Double, MinRP(n) As Double
        For k As Integer = 1 To n
            MaxRP(k) = -1.0E+20
            MinRP(k) = 1.0E+20

            'Integrating for the different return periods:
            If ReturnPeriod(k) > 0 Then
                For i As Integer = 1 To nLong
                    'Preparando vectores para la integración:
                    For j As Integer = 1 To NumIntensityPoints
                        ZI(j) = EProb(i, j)
                        Z1(j) = Math.Log(MiOrdenada.IntensityLevel(j))
                    Next j

                    'Integrando para encontrar la intensidad que se asocia con el período de retorno

                    m(i, k) = AInterpola(Z1, ZI, NumIntensityPoints, 1 / ReturnPeriod(k), Ni)
                    MaxRP(k) = Math.Max(MaxRP(k), m(i, k))
                    MinRP(k) = Math.Min(MinRP(k), m(i, k))
                Next i
            End If
        Next k 'For each return period

        'Al final hay que armar el despelote
        Dim saAME As New HazardGridAntiguo
        Dim NombreArchivoTemporal As String
        With My.Application.Info
            ' The intermediate file is always temporal.ame in the application directory, and
            ' it is recreated on every call.
            NombreArchivoTemporal = .DirectoryPath & "\temporal.ame"
        End With

        Dim PER(n) As Double
        Dim NPER(n) As String
        For i As Integer = 1 To n
            PER(i) = ReturnPeriod(i)
            NPER(i) = CStr(ReturnPeriod(i))
        Next

        ' The intermediate file holds one scenario per return period, with the period as its
        ' frequency and its text as its name, and one intensity and one moment each.
        saAME.OpenWriteLineal(NombreArchivoTemporal, mvarVariableType, mvarHazardType, mvarRandomType, 1, n, 1, PER,
                                 NPER, New MetadatosCAPRA.MetaDatosCAPRA)

        Dim MyMrN As ModGRN
        For i As Integer = 1 To n
            ' Each grid keeps the geometry of scenario 1, with the min and max found for its
            ' return period as Zlo and Zhi.
            MyMrN = New ModGRN(mvarVariableType, myGridHeader.Nx, myGridHeader.Ny, myGridHeader.Xlo, myGridHeader.Xhi, myGridHeader.Ylo, myGridHeader.Yhi, MinRP(i), MaxRP(i))
            For [Long] As Integer = 1 To nLong
                MyMrN.SetZValue([Long], 1, MuLn([Long]))
                MyMrN.SetZValue([Long], 2, SgLn([Long]))
                MyMrN.SetZValue([Long], 3, m([Long], i))
            Next [Long]
            saAME.AddGRN(MyMrN)
        Next i
        saAME.Close()

        saAME = New HazardGridAntiguo
        saAME.OpenRead(NombreArchivoTemporal)
        Try

        ReDim MRLin(n)

        For i As Integer = 1 To n
            If ReturnPeriod(i) > 0 Then
                MRLin(i) = New ModGRN(FileTypes.Enumeraciones.TipoVariable.SD, ComputationGrid.Nlo, ComputationGrid.Nla,
                                      ComputationGrid.Loi, ComputationGrid.Lof, ComputationGrid.Lai, ComputationGrid.Laf, 0, 0)
                ZMIN = 1.0E+20
                ZMAX = -1.0E+20
                For [Long] As Integer = 1 To ComputationGrid.Nlo
                    For lati As Integer = 1 To ComputationGrid.Nla
                        Dim punto As PointType = ComputationGrid.LongLat([Long], lati)

                        intensidad = saAME.GetIntensidad(i, 1, 1, punto, Nothing)
                        MRLin(i).SetZValue([Long], lati, intensidad)
                        ZMIN = Math.Min(ZMIN, intensidad)
                        ZMAX = Math.Max(ZMAX, intensidad)
                    Next
                Next 'final del Long
                MRLin(i).SetZlo(ZMIN)
                MRLin(i).SetZhi(ZMAX)
            Else 'The RP = 0
                MRLin(i) = Nothing
            End If
        Next i
        Finally
            saAME.Close()
        End Try
        ComputeHazardMapsLineal = MRLin
    End Function

    ''' <summary>Returns the hazard maps for each given period in the array</summary>
    ''' <param name="ComputationGrid">The GRID in which the maps will be computed</param>
    ''' <param name="NumIntensity">Number of the Intensity for which the maps will be computed</param>
    ''' <param name="ReturnPeriod">Array with the return periods for which the maps will be created
    ''' </param>
    ''' <param name="NumIntensityPoints">Number of the intervals in which the axis of the 
    ''' intensity will be discretized</param>
    ''' <param name="Zini">The minimum allowed value for the Hazard Map</param>
    ''' <returns>An array of ModGrn's - one for each non-zero return period in ReturnPeriod</returns>
    ''' <remarks></remarks>
    Private Function ComputeHazardMapsNormal(ByVal ComputationGrid As MallaCalculo, ByVal NumIntensity As Integer,
                        ByVal ReturnPeriod() As Double, ByVal NumIntensityPoints As Integer,
                        ByVal Zini As Double, ByVal Zfin As Double) As ModGRN()

        'Declaraciones
        Dim Z As Double

        Dim ZI(NumIntensityPoints) As Double, Z1(NumIntensityPoints) As Double
        Dim n As Integer
        Dim Zmax As Double, ZMIN As Double
        Dim MiOrdenada As Ordenadas
        Dim miPunto As New PointType
        Dim lognor As New VariableAleatoria
        Dim Ni As Integer
        Dim MRLin() As ModGRN
        Dim TE(,,) As Double


        ReDim TE(ComputationGrid.Nlo, ComputationGrid.Nla, NumIntensityPoints)
        Array.Clear(TE, 0, TE.Length)
        n = UBound(ReturnPeriod)
        ' A return-period array whose upper bound is 0 gives Nothing instead of an array.
        If n <= 0 Then Return Nothing

        'En particular, para este modelo debo definir:
        Zmax = Base10 ^ (CInt(Math.Log10(Zfin)) + 1)
        ' The intensity axis spans whole powers of ten, and CInt rounds log10 to the nearest
        ' integer. Zfin = 980 gives log10 of 2.99, rounded to 3, so Zmax = 10^4 = 10000. Zini
        ' = 0 then gives ZMIN = 1, while Zini = 5 gives log10 of 0.70, rounded to 1, so ZMIN =
        ' 10^0 = 1.
        If Zini = 0 Then
            ZMIN = Zmax / 10000
        Else
            ZMIN = Base10 ^ (CInt(Math.Log10(Zini)) - 1)
        End If
        MiOrdenada = New Ordenadas
        MiOrdenada.Llena(ZMIN, Zmax, 1, "Nothing")

        ' ¿NO JODA? NINGÚN TABULADO EXIGE TANTO NÚMERO DE INTERVALOS! CON LO 100 SOBRA Y BASTA!
        ' DEBERÍAN RECOPILAR ALGO ASÍ EN LAS ABSOLUTE CONTROLS!!!
        Ordenadas.SetNA(NumIntensityPoints)

        'Procedimiento
        lognor.Tipo = RandomVariableType
        ' Each scenario is loaded in turn, so after this loop the last scenario is the one in
        ' memory.
        For k As Integer = 1 To NumScenarios
            ReadScenario(k, preparaKriging:=True)

            For lon As Integer = 1 To ComputationGrid.Nlo
                For lat As Integer = 1 To ComputationGrid.Nla
                    'Hay que ir aquí creando cada uno de los puntos y proyectándolos:
                    miPunto = ComputationGrid.LongLat(lon, lat)

                    'For each scenario and grid point
                    lognor.Central = GetIntensidad(k, NumIntensity, 1, miPunto, Nothing)
                    ' Points with no positive central value add no rate, and that includes
                    ' points outside the scenario grid, which return 0.
                    If lognor.Central > 0 Then
                        ' Moment 2 is read as the dispersion, so the file needs at least two
                        ' moments; with only one, GetIntensidad returns -10000 here.
                        lognor.Dispersion = GetIntensidad(k, NumIntensity, 2, miPunto, Nothing)

                        ' TE accumulates the annual exceedance rate, the sum over scenarios of
                        ' the scenario frequency times the probability of exceeding Z. Two
                        ' scenarios with frequencies 0.01 and 0.002 and exceedance
                        ' probabilities 0.5 and 0.9 give 0.005 + 0.0018 = 0.0068.
                        For j As Integer = 1 To NumIntensityPoints 'For each intensity
                            Z = MiOrdenada.IntensityLevel(j)

                            'The annual probability of failure, given this scenario is:
                            'Change arrays from survived probability to unconditional exceddance's aprob
                            TE(lon, lat, j) = TE(lon, lat, j) + (lognor.ProbEx(Z) * Me.Frequency(k))
                        Next j
                    End If
                Next lat
            Next lon
        Next k 'For each scenario

        'Integrating:
        ReDim MRLin(n)
        For k As Integer = 1 To n
            ' A return period of 0 or less leaves Nothing in its slot. Slot 0 is never used,
            ' so the result has n + 1 entries.
            If ReturnPeriod(k) > 0 Then
                'Getting Max and min Values for plotting
                MRLin(k) = New ModGRN(Enumeraciones.TipoVariable.SD, ComputationGrid.Nlo, ComputationGrid.Nla,
                                      ComputationGrid.Loi, ComputationGrid.Lof, ComputationGrid.Lai,
                                      ComputationGrid.Laf,
                                      0, 0)
                ZMIN = 1.0E+20
                Zmax = -1.0E+20
                'The contour ZZZ contains the values for which the review period is reached
                For lon As Integer = 1 To ComputationGrid.Nlo
                    For lat As Integer = 1 To ComputationGrid.Nla

                        'Preparando vectores para la integración:
                        For j As Integer = 1 To NumIntensityPoints
                            ' The rate curve is interpolated against the log of the intensity
                            ' levels to find the intensity whose rate is 1 / ReturnPeriod. A
                            ' 475-year map looks for a rate of about 0.0021.
                            ZI(j) = TE(lon, lat, j)
                            Z1(j) = Math.Log(MiOrdenada.IntensityLevel(j))
                        Next j

                        'Integrando para encontrar la intensidad que se asocia con el período de retorno:
                        Z = AInterpola(Z1, ZI, NumIntensityPoints, 1 / ReturnPeriod(k), Ni)
                        MRLin(k).SetZValue(lon, lat, Z)
                        ZMIN = Math.Min(ZMIN, Z)
                        Zmax = Math.Max(Zmax, Z)
                    Next lat
                Next lon
                MRLin(k).SetZlo(ZMIN)
                MRLin(k).SetZhi(Zmax)
            Else 'The RP = 0
                MRLin(k) = Nothing
            End If
        Next k 'For each return period
        ComputeHazardMapsNormal = MRLin
    End Function

    Private Sub FillParametros(ByVal newParametros(,) As Double)
        Dim NFI As Integer, NCO As Integer
        Dim i As Integer, j As Integer

        NFI = UBound(Parametros, 1)
        NCO = UBound(Parametros, 2)
        ReDim Parametros(NFI, NCO)
        For i = 1 To NFI
            For j = 1 To NCO
                Parametros(i, j) = newParametros(i, j)
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Maps Z linearly into 0..1 between Zmin and Zmax and clamps it. It then blends the two
    ''' reference colours of the band that Z falls in, with alpha 200.
    ''' </summary>
    Private Function SacaColor(ByVal Z As Double, ByVal Zmax As Double,
                       ByVal Zmin As Double) As System.Drawing.Color
        Dim ZZ As Double
        Dim DelRojo As Double, DelVerde As Double, DelAzul As Double, Delta As Double
        Dim i As Integer
        Dim rr As Byte, gg As Byte, bb As Byte
        Dim Alfa As Byte
        Dim MaxColors As Integer, MaxFranjas As Integer
        Dim Ec As Integer
        Dim ColorRef(,) As Integer
        Dim Franjas() As Double


        Alfa = 200

        MaxColors = 6
        ReDim ColorRef(MaxColors, 3)
        ColorRef(1, 1) = 255
        ColorRef(1, 2) = 255
        ColorRef(1, 3) = 255
        ColorRef(2, 1) = 0
        ColorRef(2, 2) = 200
        ColorRef(2, 3) = 200
        ColorRef(3, 1) = 0
        ColorRef(3, 2) = 128
        ColorRef(3, 3) = 128 \ 2
        ColorRef(4, 1) = 255
        ColorRef(4, 2) = 255
        ColorRef(4, 3) = 0
        ColorRef(5, 1) = 255
        ColorRef(5, 2) = 128
        ColorRef(5, 3) = 0
        ColorRef(6, 1) = 255
        ColorRef(6, 2) = 0
        ColorRef(6, 3) = 0

        MaxFranjas = 6
        ReDim Franjas(MaxFranjas)
        Franjas(1) = 0.0
        Franjas(2) = 0.1
        Franjas(3) = 0.3
        Franjas(4) = 0.6
        Franjas(5) = 0.8
        Franjas(6) = 1.0

        Ec = MaxFranjas - 1
        ZZ = (Z - Zmin) / (Zmax - Zmin)
        If ZZ < 0 Then ZZ = 0
        If ZZ > 1 Then ZZ = 1
        ' The loop stops at the first band whose upper edge reaches ZZ. ZZ = 0 stops at i = 2,
        ' so i - 1 is never below 1.
        For i = 2 To Ec + 1
            If ZZ <= Franjas(i) Then Exit For
        Next i
        DelRojo = (ColorRef(i, 1) - ColorRef(i - 1, 1)) / (Franjas(i) - Franjas(i - 1))
        DelVerde = (ColorRef(i, 2) - ColorRef(i - 1, 2)) / (Franjas(i) - Franjas(i - 1))
        DelAzul = (ColorRef(i, 3) - ColorRef(i - 1, 3)) / (Franjas(i) - Franjas(i - 1))
        ' Z = 0.45 with Zmin 0 and Zmax 1 falls halfway through the 0.3 to 0.6 band, so the
        ' colour is halfway between (0, 128, 64) and (255, 255, 0). CByte rounds 127.5 and
        ' 191.5 to even, giving (128, 192, 32).
        rr = CByte(ColorRef(i - 1, 1) + DelRojo * (ZZ - Franjas(i - 1)))
        gg = CByte(ColorRef(i - 1, 2) + DelVerde * (ZZ - Franjas(i - 1)))
        bb = CByte(ColorRef(i - 1, 3) + DelAzul * (ZZ - Franjas(i - 1)))
        SacaColor = Color.FromArgb(Alfa, rr, gg, bb)
    End Function

    Private Sub DibujaSismoParametrico(ByVal g As GraficaWELTEZO, ByVal numIntensity As Integer, ByVal numMoment As Integer)
        'Necesito el header del Grid que es:
        Dim mvarHeader As GridHeader = Me.CurrentScenarioGridHeader(NumIntensity:=numIntensity, NumMoment:=numMoment)

        'todos estos son para graficar
        Dim bb As Integer, nn As Integer
        Dim v As Double, zmax As Double, zmin As Double
        Dim myColor As Color
        Dim Punto As New PointType

        'Si es paramétrico hay que calcular los extremos cada vez:
        If Me.mvarModo = TipoAME.Parametrico Then
            zmin = 1.0E+20
            zmax = -1.0E+20
            For x As Integer = 1 To mvarHeader.Nx
                For y As Integer = 1 To mvarHeader.Ny
                    v = Me.GetIntensidadIJ(Me.mvarCurrentScenario, numIntensity, numMoment, x, y)
                    zmin = Math.Min(v, zmin)
                    zmax = Math.Max(v, zmax)
                Next y
            Next x
        Else
            zmin = mvarHeader.Zlo
            zmax = mvarHeader.Zhi
        End If

        'poniendo el mapa:
        If g.BM Is Nothing Then g.BM = New Bitmap(g.EscalaPixels.Width, g.EscalaPixels.Height)
        For bb = 0 To g.EscalaPixels.Width - 1
            For nn = 0 To g.EscalaPixels.Height - 1
                Punto.x = g.PixToLogX(bb)
                Punto.y = g.PixToLogY(nn)
                ' Pixels outside the grid keep whatever the bitmap already holds. The bitmap
                ' is created only when g.BM is Nothing, so an earlier drawing stays
                ' underneath.
                If mvarHeader.InsideGrid(Punto) Then
                    v = Me.GetIntensidad(Me.mvarCurrentScenario, numIntensity, numMoment, Punto, Nothing)
                    myColor = SacaColor(v, zmax, zmin)
                    g.BM.SetPixel(bb, nn, myColor)
                End If
            Next nn
        Next bb

    End Sub


    ''' <summary>
    ''' Creates or truncates the file and writes the header that OpenRead expects. The stream
    ''' stays open for AddGRN and the parametric writers.
    ''' </summary>
    Private Sub WriteBase(ByVal Archivo As String)
        mvarFile = Archivo
        mvarFs = New FileStream(Archivo, FileMode.Create, FileAccess.Write)
        Dim Writer As New BinaryWriter(mvarFs)

        Dim i As Integer
        Dim BinName() As Byte

        ' Mode and hazard type are written as Int16 and the other fields as Int32, matching
        ' the reads in OpenRead.
        Writer.Write(CInt(mvarVariableType))
        Writer.Write(CShort(mvarHazardType))
        Writer.Write(CShort(mvarModo))
        Writer.Write(CInt(mvarRandomType))
        Writer.Write(mvarNumIntensities)
        Writer.Write(mvarNumScenarios)
        Writer.Write(mvarNumMoments)
        For i = 1 To mvarNumScenarios
            Writer.Write(mvarFrequency(i))
            ReDim BinName(NumBytesNombre - 1)
            ' Names longer than NumBytesNombre characters are cut, and shorter ones are padded
            ' with zero bytes, which OpenRead reads back as spaces. Each character is stored
            ' as one byte.
            For j As Integer = 1 To Math.Min(NumBytesNombre, mvarScenarioName(i).Length)
                BinName(j - 1) = CByte(Asc(Mid(mvarScenarioName(i), j, 1)))
            Next j
            Writer.Write(BinName)
        Next i
    End Sub

    ''' <summary>Se encarga de escribir los modelos de atenuación</summary>
    ''' <remarks>
    ''' <list type="bullet">
    ''' <item>Asume que el AME está dispuesto para escritura</item>
    ''' </list></remarks>
    Private Sub WriteModelos()

        'Primero el número de modelos
        Dim out As New BinaryWriter(mvarFs)
        ' Each model is stored as an Int32 type, the four Doubles of Parametros, WAmaxBI,
        ' CoefUnidades, the name as a length-prefixed string, and a binary table only when
        ' TipoBuiltIn is 0. LeeModelos must read the same fields in the same order.
        Dim NumModels As Integer
        NumModels = UBound(mvarAtMod)
        out.Write(NumModels)
        'Y ahora cada punta de modelos:
        For i As Integer = 1 To NumModels
            out.Write(CInt(mvarAtMod(i).TipoBuiltIn))
            For j As Integer = 0 To 3
                out.Write(mvarAtMod(i).Parametros(j))
            Next j
            out.Write(mvarAtMod(i).WAmaxBI)
            out.Write(mvarAtMod(i).CoefUnidades)

            'Me aseguro de que el nombre siempre aunque tenga tabla quede sólo el nombre
            'sin el path!
            out.Write(QuitaPath(mvarAtMod(i).NombreModelo))
            If mvarAtMod(i).TipoBuiltIn = 0 Then 'escribe una tabla binaria!
                mvarAtMod(i).WriteTablaBinaria(out)
            End If

        Next i
    End Sub

    ''' <summary>Se encargar de leer la información de los modelos de atenuación existentes en el archivo</summary>
    ''' <returns>Un Collection con las inconsistencias encontradas en el proceso</returns>
    Private Function LeeModelos() As ArrayList
        Dim advert As New ArrayList
        Try
            Dim NumModels As Integer
            Dim AdvComp(1) As Ordenadas

            'creando una ordenada artificial para comparar con la de las tablas
            AdvComp(1).Llena(1, 1000, 0.3, "nada")
            Dim WorkReader As New BinaryReader(mvarFs)
            Dim TmpAdv As ArrayList
            Dim i As Integer, k As Integer

            'Estoy asumiendo que al momento de invocar este procedimiento ya el FileStream
            'está donde debe ir:

            'Primero el número de Modelos:
            NumModels = WorkReader.ReadInt32
            ' Each model needs at least 53 bytes: an Int32, six Doubles and the single length
            ' byte of the name string. This exception is raised inside the Try, so it comes
            ' back as a warning and OpenRead reports False rather than throwing.
            If Not CabeEnArchivo(NumModels, 4 + 6 * 8 + 1) Then _
                Throw New InvalidCastException("Número de modelos de atenuación inválido")

            ReDim mvarAtMod(NumModels)
            For i = 1 To NumModels
                mvarAtMod(i) = New ModeloAtenuacion
                mvarAtMod(i).Initialize(0, 0, 0)
                ' The type is stored in the file as Int32 but kept as Short.
                mvarAtMod(i).TipoBuiltIn = CShort(WorkReader.ReadInt32)
                mvarAtMod(i).Parametros(0) = WorkReader.ReadDouble
                mvarAtMod(i).Parametros(1) = WorkReader.ReadDouble
                mvarAtMod(i).Parametros(2) = WorkReader.ReadDouble
                mvarAtMod(i).Parametros(3) = WorkReader.ReadDouble
                mvarAtMod(i).WAmaxBI = WorkReader.ReadDouble
                mvarAtMod(i).CoefUnidades = WorkReader.ReadDouble

                Dim workstring As String = WorkReader.ReadString
                mvarAtMod(i).NombreModelo = workstring

                TmpAdv = mvarAtMod(i).LlenaTablaAtenuacionBinaria(WorkReader, AdvComp)

                If TmpAdv.Count > 0 Then
                    For k = 0 To TmpAdv.Count - 1
                        advert.Add(TmpAdv(k))
                    Next k
                End If
            Next i
            LeeModelos = advert
        Catch exc As Exception
            ' Any exception while reading becomes a warning, and the models read before it
            ' stay in mvarAtMod.
            advert.Add(exc.Message)
            LeeModelos = advert
        End Try
    End Function

    ''' <summary>Se encarga de escribir el arreglo de los períodos asociados</summary>
    ''' <remarks>
    ''' <list type="bullet">
    ''' <item>Asume que el AME ya está dispuesto para escritura, e, invocado este método, se escriben
    ''' en el hazard los modelos de atenuación después de este método, la cabecera debe haber sido escrita</item>
    '''     </list></remarks>
    Private Sub WritePeriodos()
        Dim out As New BinaryWriter(mvarFs)
        ' No count is written before the periods. OpenRead reads NumIntensities Doubles, and
        ' OpenWriteParametrico set that count from this same array.
        For i As Integer = 1 To UBound(mvarPeriodo)
            out.Write(mvarPeriodo(i))
        Next i
    End Sub

    ''' <summary>Booleana que determina la coherencia interna de un archivo opteniendo la información en los
    ''' campos que corresponden al tipo de amenaza, el modo y el método de integración a utilizar</summary>
    ''' <returns>Booleana indicando si la amenaza tiene un modo coherente con el tipo de integración en
    ''' memoria y el tipo de amenaza de los escenarios</returns>
    ''' <remarks></remarks>
    Private Function CabeEnArchivo(ByVal cantidad As Long, ByVal bytesPorElemento As Long) As Boolean
        ' Returns True when cantidad elements of bytesPorElemento bytes each fit in what is
        ' left after the current position. With 1000 bytes left and 48 bytes each, up to 20
        ' elements fit. Zero always fits, negatives never do, and Math.Max keeps the divisor
        ' at least 1.
        If cantidad < 0 Then Return False
        If cantidad = 0 Then Return True
        Return cantidad <= (mvarFs.Length - mvarFs.Position) \ Math.Max(1L, bytesPorElemento)
    End Function

    ''' <summary>
    ''' A parametric file is coherent only for earthquake hazard. Every other mode is accepted
    ''' whatever the hazard type.
    ''' </summary>
    Private Function AMECoherente() As Boolean
        Select Case Me.mvarModo
            Case TipoAME.Parametrico
                If mvarHazardType = TipoAmenaza.Sismo Then
                    Return True
                Else
                    Return False
                End If
            Case Else
                Return True
        End Select
    End Function
#End Region


End Class
