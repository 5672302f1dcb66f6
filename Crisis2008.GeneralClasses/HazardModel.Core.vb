Imports Crisis2008.Enumeraciones.Enumeraciones

''' <summary>
''' Núcleo del modelo: constructor, nombres del fichero de datos, parámetros del cálculo,
''' colecciones 1-based (el elemento 0 no se utiliza) y estado de guardado.
''' </summary>
Partial Public Class HazardModel

    Private mvarUnits As String
    Private mvarNumIntensityPoints As Integer
    Private mvarHazardMeasure As Integer     ' Índice de cmbHazardMeasure (frmoutput)
    Private mvarDisaggregationDistance As TipoDistancia
    Private mvarTimeFrames() As Double

    ''' <summary>No data file sets SmxPercentiles: the .smx table is that of the median.</summary>
    Shared Sub New()
        SmxPercentiles = New Double() {0, 0.5}
    End Sub

    Public Sub New()
        mvarSFILE = ""
        CTimeEstimated = New WELTEZO.MiniGraph.Curva(2, Drawing.Color.Red)
        Clear()
    End Sub

    ''' <summary>
    ''' Deja el modelo vacío con los valores por omisión (el fichero de datos no cambia). Los
    ''' ficheros 2007 no traen marcos de tiempo ni periodos de retorno: quedan los de aquí.
    ''' </summary>
    Public Sub Clear()
        mvarTITGEN = ""
        mvarUnits = ""
        mvarFILERES = 1
        mvarFILEGRA = 1
        mvarFILEFUE = 0
        mvarFILESMX = 0
        mvarFILEMAP = 0
        mvarHazardMeasure = 0
        mvarDisaggregationDistance = TipoDistancia.JyB
        mvarRMAX = 500
        mvarFACT_MIN = 3
        mvarDIST_MIN = 11
        mvarMapReturnPeriods = New Double() {0, 100, 475, 975, 2475, 5000}
        ' Un marco de tiempo, del valor que frmParGlob da a uno nuevo.
        mvarTimeFrames = New Double() {0, 100}
        mvarNumIntensityPoints = 20
        ReDim Reg(0)
        ReDim AttMod(0)
        ClearOspec()
        mvarSiteEffects = New ArrayList
        ComputationalGrid = New MallaCalculo
        Mapa = New Mapita
        CityList = New Lista
        mvarB1Present = False
        mvarCurrentNTf = 0
        mvarHasChanged = True
    End Sub

#Region "Fichero de datos"
    Public Sub SetDataFile(ByVal fileName As String)
        mvarSFILE = fileName
    End Sub

    Public ReadOnly Property DataFile() As String
        Get
            Return mvarSFILE
        End Get
    End Property

    Public ReadOnly Property DataFilePath() As String
        Get
            If mvarSFILE = "" Then Return ""
            Return IO.Path.GetDirectoryName(mvarSFILE)
        End Get
    End Property

    Public ReadOnly Property DataFileWithoutExtension() As String
        Get
            Return Text.QuitaExtension(mvarSFILE)
        End Get
    End Property

    Public ReadOnly Property DataFileWithoutPath() As String
        Get
            Return IO.Path.GetFileName(mvarSFILE)
        End Get
    End Property

    Public ReadOnly Property DataFileWithoutPathAndExtension() As String
        Get
            Return IO.Path.GetFileNameWithoutExtension(mvarSFILE)
        End Get
    End Property
#End Region

#Region "Parámetros del cálculo"
    Public Property TitGen() As String
        Get
            Return mvarTITGEN
        End Get
        Set(ByVal value As String)
            If mvarTITGEN <> value Then mvarHasChanged = True
            mvarTITGEN = value
        End Set
    End Property

    Public Property Units() As String
        Get
            Return mvarUnits
        End Get
        Set(ByVal value As String)
            If mvarUnits <> value Then mvarHasChanged = True
            mvarUnits = value
        End Set
    End Property

    Public Property HazardMeasure() As Integer
        Get
            Return mvarHazardMeasure
        End Get
        Set(ByVal value As Integer)
            If mvarHazardMeasure <> value Then mvarHasChanged = True
            mvarHazardMeasure = value
        End Set
    End Property

    Public Property FileRes() As Short
        Get
            Return mvarFILERES
        End Get
        Set(ByVal value As Short)
            If mvarFILERES <> value Then mvarHasChanged = True
            mvarFILERES = value
        End Set
    End Property

    Public Property FileGra() As Short
        Get
            Return mvarFILEGRA
        End Get
        Set(ByVal value As Short)
            If mvarFILEGRA <> value Then mvarHasChanged = True
            mvarFILEGRA = value
        End Set
    End Property

    Public Property FileFue() As Short
        Get
            Return mvarFILEFUE
        End Get
        Set(ByVal value As Short)
            If mvarFILEFUE <> value Then mvarHasChanged = True
            mvarFILEFUE = value
        End Set
    End Property

    Public Property FileSmx() As Short
        Get
            Return mvarFILESMX
        End Get
        Set(ByVal value As Short)
            If mvarFILESMX <> value Then mvarHasChanged = True
            mvarFILESMX = value
        End Set
    End Property

    Public Property FileMap() As Short
        Get
            Return mvarFILEMAP
        End Get
        Set(ByVal value As Short)
            If mvarFILEMAP <> value Then mvarHasChanged = True
            mvarFILEMAP = value
        End Set
    End Property

    ''' <summary>RMAX, km.</summary>
    Public Property MaximumIntegrationDistance() As Double
        Get
            Return mvarRMAX
        End Get
        Set(ByVal value As Double)
            If mvarRMAX <> value Then mvarHasChanged = True
            mvarRMAX = value
        End Set
    End Property

    ''' <summary>FACT_MIN.</summary>
    Public Property DistanceSizeRatio() As Double
        Get
            Return mvarFACT_MIN
        End Get
        Set(ByVal value As Double)
            If mvarFACT_MIN <> value Then mvarHasChanged = True
            mvarFACT_MIN = value
        End Set
    End Property

    ''' <summary>DIST_MIN, km.</summary>
    Public Property MinimumTriangleSize() As Double
        Get
            Return mvarDIST_MIN
        End Get
        Set(ByVal value As Double)
            If mvarDIST_MIN <> value Then mvarHasChanged = True
            mvarDIST_MIN = value
        End Set
    End Property

    Public Property DisaggregationDistance() As TipoDistancia
        Get
            Return mvarDisaggregationDistance
        End Get
        Set(ByVal value As TipoDistancia)
            If mvarDisaggregationDistance <> value Then mvarHasChanged = True
            mvarDisaggregationDistance = value
        End Set
    End Property

    ''' <summary>Menor magnitud mínima de las regiones.</summary>
    Public ReadOnly Property MinimumMagnitude() As Double
        Get
            Dim m As Double = 10 ^ 20
            For i As Integer = 1 To NumRegions()
                m = Math.Min(m, Reg(i).MinimumMagnitude)
            Next
            Return m
        End Get
    End Property

    ''' <summary>Mayor magnitud máxima de las regiones.</summary>
    Public ReadOnly Property MaximumMagnitude() As Double
        Get
            Dim m As Double = -10 ^ 20
            For i As Integer = 1 To NumRegions()
                m = Math.Max(m, Reg(i).MaximumMagnitude)
            Next
            Return m
        End Get
    End Property

    ''' <summary>Periodos de retorno del mapa, 1..5.</summary>
    Public Property MapReturnPeriods() As Double()
        Get
            Return mvarMapReturnPeriods
        End Get
        Set(ByVal value As Double())
            mvarMapReturnPeriods = value
            mvarHasChanged = True
        End Set
    End Property
#End Region

#Region "Regiones y modelos de atenuación"
    ''' <summary>
    ''' Número de regiones; con seismicityName, sólo las de esa sismicidad (nombre corto), y
    ''' con onlyActive, sólo las activas.
    ''' </summary>
    Public ReadOnly Property NumRegions(Optional ByVal seismicityName As String = "", Optional ByVal onlyActive As Boolean = False) As Integer
        Get
            If seismicityName = "" And Not onlyActive Then Return UBound(Reg)
            Dim n As Integer = 0
            For i As Integer = 1 To UBound(Reg)
                If (seismicityName = "" OrElse Reg(i).SeismicityShortName = seismicityName) And (Reg(i).Activa Or Not onlyActive) Then n += 1
            Next
            Return n
        End Get
    End Property

    Public Sub AddRegion(ByVal region As RegionSismo)
        ReDim Preserve Reg(UBound(Reg) + 1)
        Reg(UBound(Reg)) = region
        mvarHasChanged = True
    End Sub

    ''' <summary>Quita la región index; las siguientes bajan un lugar (frmGeom, Delete).</summary>
    Public Sub RemoveRegion(ByVal index As Integer)
        QuitaElemento(Reg, index)
    End Sub

    ''' <summary>Quita el elemento index de un arreglo 1..N; los siguientes bajan un lugar.</summary>
    Private Sub QuitaElemento(Of T)(ByRef arreglo() As T, ByVal index As Integer)
        Dim n As Integer = UBound(arreglo)
        For i As Integer = index To n - 1
            arreglo(i) = arreglo(i + 1)
        Next
        ReDim Preserve arreglo(n - 1)
        mvarHasChanged = True
    End Sub

    Public ReadOnly Property NumAttModels() As Integer
        Get
            Return UBound(AttMod)
        End Get
    End Property

    Public Sub AddAttMod(ByVal model As NewAttenuation.AttenuationInterfaces.IAttenuationModel)
        ReDim Preserve AttMod(UBound(AttMod) + 1)
        AttMod(UBound(AttMod)) = model
        mvarHasChanged = True
    End Sub

    ''' <summary>
    ''' Quita el modelo index; los siguientes bajan un lugar y las regiones se renumeran igual
    ''' (las que usaban el modelo quitado quedan sin modelo, 0).
    ''' </summary>
    Public Sub DeleteAttMod(ByVal index As Integer)
        QuitaElemento(AttMod, index)
        For i As Integer = 1 To UBound(Reg)
            For p As Integer = 0 To Reg(i).Npolate
                Dim m As Short = Reg(i).Imo(p)
                If m = index Then
                    Reg(i).SetImo(p, 0)
                ElseIf m > index Then
                    Reg(i).SetImo(p, CShort(m - 1))
                End If
            Next
        Next
        mvarHasChanged = True
    End Sub
#End Region

#Region "Ordenadas espectrales e intensidades"
    Public ReadOnly Property NumPeriods() As Integer
        Get
            Return UBound(mvarOspec)
        End Get
    End Property

    Public ReadOnly Property Ospec(ByVal index As Integer) As Ordenadas
        Get
            Return mvarOspec(index)
        End Get
    End Property

    Public ReadOnly Property Ospecs() As Ordenadas()
        Get
            Return mvarOspec
        End Get
    End Property

    ''' <summary>Periodos de las ordenadas espectrales, 1..NumPeriods.</summary>
    Public ReadOnly Property Periods() As Double()
        Get
            Dim t(NumPeriods) As Double
            For i As Integer = 1 To NumPeriods
                t(i) = mvarOspec(i).T
            Next
            Return t
        End Get
    End Property

    Public ReadOnly Property StructuralPeriods() As Double()
        Get
            Return Periods
        End Get
    End Property

    Public Sub SetOspec(ByVal index As Integer, ByVal Amin As Double, ByVal Amax As Double, ByVal T As Double)
        mvarOspec(index).Fill(Amin, Amax, T)
    End Sub

    ''' <summary>Añade una copia de newOspec (Frminte añade el mismo objeto varias veces).</summary>
    Public Sub AddOspec(ByVal newOspec As Ordenadas)
        ReDim Preserve mvarOspec(UBound(mvarOspec) + 1)
        mvarOspec(UBound(mvarOspec)) = New Ordenadas
        mvarOspec(UBound(mvarOspec)).Iguala(newOspec)
        mvarHasChanged = True
    End Sub

    Public Sub RemoveOspec(ByVal index As Integer)
        QuitaElemento(mvarOspec, index)
    End Sub

    ''' <summary>
    ''' Sin ordenadas. El elemento 0 guarda una ordenada por omisión, la que Frminte copia al
    ''' pasar de 0 a más ordenadas.
    ''' </summary>
    Public Sub ClearOspec()
        ReDim mvarOspec(0)
        mvarOspec(0) = New Ordenadas
        mvarHasChanged = True
    End Sub

    Public Property NumIntensityPoints() As Integer
        Get
            Return mvarNumIntensityPoints
        End Get
        Set(ByVal value As Integer)
            If mvarNumIntensityPoints <> value Then mvarHasChanged = True
            mvarNumIntensityPoints = value
        End Set
    End Property
#End Region

    Private Function NumGridNodes() As Integer
        Return ComputationalGrid.TotalNumberOfSites
    End Function

#Region "Marcos de tiempo"
    Public ReadOnly Property NumTimeFrames() As Integer
        Get
            Return UBound(mvarTimeFrames)
        End Get
    End Property

    ''' <summary>Marco de tiempo index (años), 1..NumTimeFrames.</summary>
    Default Public ReadOnly Property TimeFrame(ByVal index As Integer) As Double
        Get
            Return mvarTimeFrames(index)
        End Get
    End Property

    Public ReadOnly Property TF(ByVal index As Integer) As Double
        Get
            Return mvarTimeFrames(index)
        End Get
    End Property

    ''' <summary>Marcos de tiempo (años), 1..NumTimeFrames; el elemento 0 no se utiliza.</summary>
    Public Property TimeFrames() As Double()
        Get
            Return mvarTimeFrames
        End Get
        Set(ByVal value As Double())
            mvarTimeFrames = value
            mvarHasChanged = True
        End Set
    End Property
#End Region

#Region "Mallas de efectos de sitio"
    Public ReadOnly Property NumSiteEffectsGrids() As Integer
        Get
            Return mvarSiteEffects.Count
        End Get
    End Property

    Public ReadOnly Property SiteEffectsGridNames() As ArrayList
        Get
            Return mvarSiteEffects
        End Get
    End Property

    Public Sub AddSiteEffectsGrid(ByVal fileName As String)
        mvarSiteEffects.Add(fileName)
        mvarHasChanged = True
    End Sub

    Public Sub RemoveSiteEffectsGrid(ByVal fileName As String)
        mvarSiteEffects.Remove(fileName)
        mvarHasChanged = True
    End Sub
#End Region

#Region "Estado"
    ''' <summary>Algún dato ha cambiado desde SetNotSave (mismos objetos que SetNotSave limpia).</summary>
    Public ReadOnly Property NeedsToBeSaved() As Boolean
        Get
            If mvarHasChanged Or Mapa.HasChanged Or ComputationalGrid.HasChanged Or CityList.HasChanged Then Return True
            For i As Integer = 1 To NumRegions()
                If Reg(i).HasChanged Then Return True
            Next
            For i As Integer = 1 To NumPeriods
                If mvarOspec(i).HasChanged Then Return True
            Next
            For i As Integer = 1 To NumAttModels
                If AttMod(i).HasChanged Then Return True
            Next
            Return False
        End Get
    End Property

    ''' <summary>Los resultados (.b1) de este fichero de datos existen (ReadDataFile).</summary>
    Public Property IsElaborationCompleted() As Boolean
        Get
            Return mvarB1Present
        End Get
        Set(ByVal value As Boolean)
            mvarB1Present = value
        End Set
    End Property

    ''' <summary>
    ''' El fichero parece una combinación de árbol lógico: LogicTree lo llama *_Ltc.dat y le
    ''' pone el título "Logic-tree combination ...".
    ''' </summary>
    Public ReadOnly Property MightBeLTCResult() As Boolean
        Get
            Return DataFileWithoutPathAndExtension.ToUpper.EndsWith("_LTC") Or mvarTITGEN.StartsWith("Logic-tree combination")
        End Get
    End Property

    ''' <summary>Segundos del último cálculo de la malla.</summary>
    Public ReadOnly Property TimeElapsed() As Double
        Get
            Return mvarTimeElapsed
        End Get
    End Property
#End Region

End Class
