Option Explicit On 
Option Strict On

Imports Crisis2008.Text.Text
Imports Crisis.Geometry
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports WELTEZO.FileTypes

''' <summary>
''' Property setters do not raise HasChanged. Only LlenaMalla, SetType, ClearLista and the polygon
''' add/remove methods do.
''' </summary>
Public Class MallaCalculo

  'Es la malla de puntos donde se van a calcular los movimientos del terreno, los de licuación 
  'o los factores de seguro de una estructura. Puede estar definida por una malla rectangular de puntos
  'o por una lista explícita.
  Private mvarTipoSites As TipoSitios 'Define el tipo de malla: rectangular o lista
  Private mvarLoi As Double 'Define Longitud Inicial de la malla rectangular
  Private mvarLai As Double 'Define Latitud Inicial de la malla rectangular
  Private mvarNlo As Short 'Define Número de Longitudes (Columnas o puntos a lo largo de la dirección Este - Oeste)
  Private mvarNla As Short 'Define Número de Latitudes (Filas o puntos a lo largo de la dirección Norte - Sur)
  Private mvarDla As Double 'Define Delta Latitud, tamaño del paso entre una latitud y la siguiente, en sentido Sur Norte
  Private mvarDlo As Double 'Define Delta Longitud, tamaño del paso entre una longitud y la siguiente en sentido Oeste-Este
  Private mvarSiteList As Lista

  ' User should take care to alert objects making use of this property when this one has changed 
  ' Also, this property should never be set to false before all users have been alerted
  Private mvarHasChanged As Boolean


  'DO NOT NAME THESE PROPERTIES! MAKES NO SENSE
  Private mvarPolGrid() As Poligono ' Lista de poligonos que definen la malla

  ''' <summary>
  ''' HasChanged is excluded from the XML by XmlIgnore.
  ''' </summary>
  Public Sub ExportToXml(fileName As String)
    Dim writer As New System.Xml.Serialization.XmlSerializer(GetType(MallaCalculo))
    Dim file As New System.IO.StreamWriter(fileName)
    writer.Serialize(file, Me)
    file.Close()
  End Sub

  ''' <summary> Returns a list of strings describing the difernce, if any. Merely an equality check</summary>
  ''' <param name="otherMalla"></param>
  ''' <returns>An empty array if equal, and a list with descriptions if different</returns>
  ''' <remarks>I do not see this as very important as is now, since the validations look very different if it is a
  ''' list or a grid. This could be more useful if it returned a similarity index</remarks>
  Public Function IsEqualTo(ByVal otherMalla As MallaCalculo) As ArrayList
    ' Floating values are compared exactly. A type mismatch returns at once, and polygon checks
    ' run only when the counts match.
    Dim lst As New ArrayList

    If Me.IsEmpty Then
      lst.Add("Calling instance is empty")
      Return lst
    End If

    If otherMalla.IsEmpty Then
      lst.Add("Argument is empty")
      Return lst
    End If

    If Me.TipoSites <> otherMalla.TipoSites Then
      lst.Add("Mallas are not of the same type (Malla/Lista)")
      Return lst
    End If

    Select Case Me.TipoSites
      Case TipoSitios.Malla
        If Me.Loi <> otherMalla.Loi Then lst.Add("Initial longitude has not the right value")
        If Me.Lai <> otherMalla.Lai Then lst.Add("Initial latitude has not the right value")
        If Me.Dlo <> otherMalla.Dlo Then lst.Add("Longitude increment has not the right value")
        If Me.Dla <> otherMalla.Dla Then lst.Add("Latitude increment has not the right value")
        If Me.Nlo <> otherMalla.Nlo Then lst.Add("Number of longitude lines has not the right value")
        If Me.Nla <> otherMalla.Nla Then lst.Add("Number of latitude lines has not the right value")
      Case TipoSitios.Lista
        If Me.Site_List.FileName <> otherMalla.Site_List.FileName Then lst.Add("Site list is not the correct one")
    End Select

    If Me.NPolGrid <> otherMalla.NPolGrid Then
      lst.Add("Calling and argument instances do not have the same number of reduction polygons")
      Return lst
    End If

    For i As Integer = 1 To Me.NPolGrid
      If Me(i) <> otherMalla(i) Then lst.Add("Polygons with index " & i.ToString & " are different in both instances")
    Next

    Return lst

  End Function

  ''' <summary>
  ''' Polygons are rebuilt as new objects, not shared with newGrid. HasChanged is cleared because
  ''' this copy now matches its source.
  ''' </summary>
  Public Sub IgualaCon(ByVal newGrid As MallaCalculo)
    mvarTipoSites = newGrid.mvarTipoSites
    mvarLoi = newGrid.mvarLoi
    mvarLai = newGrid.mvarLai
    mvarNlo = newGrid.mvarNlo
    mvarNla = newGrid.mvarNla
    mvarDla = newGrid.mvarDla
    mvarDlo = newGrid.mvarDlo
    mvarSiteList.IgualaCon(newGrid.mvarSiteList)
    Dim nPol As Integer = UBound(newGrid.mvarPolGrid)
    ReDim mvarPolGrid(nPol)
    For i As Integer = 1 To nPol
      mvarPolGrid(i) = New Poligono(newGrid(i))
    Next
    mvarHasChanged = False
  End Sub

  ''' <summary>
  ''' Starts as a single point at (0,0). HasChanged is true so users treat a new grid as changed.
  ''' </summary>
  Public Sub New()

    mvarTipoSites = TipoSitios.Malla
    mvarLoi = 0
    mvarLai = 0
    mvarNla = 1
    mvarNlo = 1
    mvarDla = 0
    mvarDlo = 0
    ' VB6 Doesn't throw errors when calling file members without it being initialized
    mvarSiteList = New Lista
    ReDim mvarPolGrid(0)
    mvarHasChanged = True

  End Sub

  Public Sub New(ByVal newType As TipoSitios)

    mvarTipoSites = newType
    mvarLoi = 0
    mvarLai = 0
    mvarNla = 1
    mvarNlo = 1
    mvarDla = 0
    mvarDlo = 0
    mvarSiteList = New Lista
    ReDim mvarPolGrid(0)
    mvarHasChanged = True

  End Sub

  ''' <summary>
  ''' Only the fields of the chosen type are compared for change. Choosing Lista resets the grid to
  ''' one point, and choosing Malla clears the list file.
  ''' </summary>
  Public Sub LlenaMalla(ByVal Tipo As TipoSitios, ByVal LongIni As Double, ByVal LatIni As Double, _
                        ByVal NLong As Short, ByVal NLat As Short, ByVal DLong As Double, _
                        ByVal DLat As Double, ByVal ArchLista As String)

    If mvarTipoSites <> Tipo Then mvarHasChanged = True

    Select Case Tipo

      Case TipoSitios.Malla

        If mvarLoi <> LongIni Then mvarHasChanged = True
        If mvarLai <> LatIni Then mvarHasChanged = True
        If mvarNlo <> NLong Then mvarHasChanged = True
        If mvarNla <> NLat Then mvarHasChanged = True
        If mvarDlo <> DLong Then mvarHasChanged = True
        If mvarDla <> DLat Then mvarHasChanged = True

        mvarTipoSites = TipoSitios.Malla
        mvarLoi = LongIni
        mvarLai = LatIni
        mvarNlo = NLong
        mvarNla = NLat
        mvarDlo = DLong
        mvarDla = DLat
        mvarSiteList.SetFile("")

      Case TipoSitios.Lista

        If mvarSiteList.FileName <> ArchLista Then mvarHasChanged = True

        mvarTipoSites = TipoSitios.Lista
        mvarLoi = 0
        mvarLai = 0
        mvarNlo = 1
        mvarNla = 1
        mvarDlo = 0
        mvarDla = 0
        mvarSiteList.SetFile(ArchLista)

    End Select

  End Sub

  Public Sub ClearLista()
    mvarSiteList.Clear()
    mvarHasChanged = True
  End Sub

  <Xml.Serialization.XmlIgnore()> Public Property HasChanged() As Boolean
    Get
      Return mvarHasChanged
    End Get
    Set(ByVal value As Boolean)
      mvarHasChanged = value
    End Set
  End Property

  Public Property TipoSites() As TipoSitios
    Get
      TipoSites = mvarTipoSites
    End Get
    Set(ByVal Value As TipoSitios)
      mvarTipoSites = Value
    End Set
  End Property

  Public Property Nlo() As Short
    Get
      Nlo = mvarNlo
    End Get
    Set(ByVal Value As Short)
      mvarNlo = Value
    End Set
  End Property

  Public Property Nla() As Short
    Get
      Nla = mvarNla
    End Get
    Set(ByVal Value As Short)
      mvarNla = Value
    End Set
  End Property

  Public Property Loi() As Double
    Get
      Loi = mvarLoi
    End Get
    Set(ByVal Value As Double)
      mvarLoi = Value
    End Set
  End Property

  Public Property Lai() As Double
    Get
      Lai = mvarLai
    End Get
    Set(ByVal Value As Double)
      mvarLai = Value
    End Set
  End Property

  Public Property Dlo() As Double
    Get
      Dlo = mvarDlo
    End Get
    Set(ByVal Value As Double)
      mvarDlo = Value
    End Set
  End Property

  Public Property Dla() As Double
    Get
      Dla = mvarDla
    End Get
    Set(ByVal Value As Double)
      mvarDla = Value
    End Set
  End Property

  Public Property ListFilename() As String
    Get
      ListFilename = mvarSiteList.FileName
    End Get
    Set(ByVal Value As String)
      mvarSiteList.SetFile(Value)
    End Set
  End Property

  ''' <summary>
  ''' Assigning the array stores the caller's array itself. Slot 0 is unused and HasChanged is not
  ''' raised.
  ''' </summary>
  Public Property ReductionPoligons() As Poligono()
    Get
      ReductionPoligons = mvarPolGrid
    End Get
    Set(ByVal Value As Poligono())
      mvarPolGrid = Value
    End Set
  End Property

  ''' <summary>
  ''' Polygons are numbered from 1 to NPolGrid.
  ''' </summary>
  Default Public ReadOnly Property PolGrid(ByVal index As Integer) As Poligono
    Get
      If index < 1 Or index > Me.NPolGrid Then
        Throw New IndexOutOfRangeException("Invalid ID for a grid-reduction polygon")
      End If
      Return mvarPolGrid(index)
    End Get
  End Property

  Public ReadOnly Property Site_List() As Lista
    Get
      Site_List = mvarSiteList
    End Get
  End Property


  ''' <summary>
  ''' A list is handled as an Nx by 1 grid, one column per site.
  ''' </summary>
  Public ReadOnly Property Ny() As Short
    Get
      If TipoSites() = TipoSitios.Lista Then
        Return 1
      Else
        Return Me.Nla
      End If
    End Get
  End Property

  Public ReadOnly Property Nx() As Short
    Get
      If TipoSites() = TipoSitios.Lista Then
        ' CShort throws OverflowException above 32767 sites.
        Return CShort(Me.Site_List.NumberOfSites)
      Else
        Return Me.Nlo
      End If
    End Get
  End Property

  ''' <summary>
  ''' Slot 0 is unused, so UBound is the polygon count.
  ''' </summary>
  Public ReadOnly Property NPolGrid() As Integer
    'Retorna el numero de poligonos definidos en la malla PolGrid()
    Get
      If mvarPolGrid Is Nothing Then Return 0
      NPolGrid = UBound(mvarPolGrid)
    End Get
  End Property

  Public Function IsEmpty() As Boolean

    ' A grid from either constructor has Nla = Nlo = 1, so it is not reported empty.
    If mvarTipoSites = 0 Then

      If mvarDla = 0 And mvarDlo = 0 And mvarNla = 0 And mvarNlo = 0 Then
        IsEmpty = True
      Else
        IsEmpty = False
      End If

    Else

      If mvarSiteList.NumberOfSites <= 0 Then
        IsEmpty = True
      Else
        IsEmpty = False
      End If

    End If

  End Function

  Public Function PuntoFueCalculado(ByVal Sitio As PointType) As Boolean
    'Retorna como verdadero si el sitio pertenece a la malla o lista especificada
    'y si ademas se encuentra dentro de alguno de los poligonos reductores
    'que conforman la malla.

    If mvarTipoSites = TipoSitios.Lista Then

      ' For a list, membership is not checked. Only the polygon test decides, and 0 counts as
      ' outside.
      If Me.DentroPoligonosReductores(Sitio) = 0 Then
        Return False
      Else
        Return True
      End If

    Else

      If Not Me.PerteneceMalla(Sitio) Then
        Return False
      Else
        If Me.DentroPoligonosReductores(Sitio) = 0 Then
          Return False
        Else
          Return True
        End If
      End If

    End If

  End Function

  Public Sub SetType(ByVal tipo As TipoSitios)
    If mvarTipoSites <> tipo Then
      mvarHasChanged = True
    End If
    mvarTipoSites = tipo
  End Sub

  ''' <summary>
  ''' Appends at index N+1, so earlier indices keep their polygons.
  ''' </summary>
  Public Sub AddPolygon()

    'Adiciona un poligono de reducción a la malla
    Dim N As Integer = Me.NPolGrid
    ReDim Preserve mvarPolGrid(N + 1)
    mvarPolGrid(N + 1) = New Poligono(0)
    mvarHasChanged = True

  End Sub

  Public Sub AddPolygon(newPol As Poligono)

    'Adiciona un poligono de reducción a la malla
    Dim N As Integer = Me.NPolGrid
    ReDim Preserve mvarPolGrid(N + 1)
    ' The stored polygon is a new object filled from newPol, not newPol itself.
    mvarPolGrid(N + 1) = New Poligono(0)
    mvarPolGrid(N + 1).IgualaCon(newPol)
    mvarHasChanged = True

  End Sub

  ''' <summary>
  ''' Later polygons are shifted down by copying their contents, then the last slot is dropped. With
  ''' N=3, removing 2 copies 3 into 2 and shrinks to 2.
  ''' </summary>
  Public Sub RemovePolygon(ByVal index As Integer)

    'Remueve de la Malla de calculo un poligono de reducción
    Dim I As Integer
    Dim N As Integer = Me.NPolGrid

    For I = index + 1 To N
      mvarPolGrid(I - 1).IgualaCon(mvarPolGrid(I))
    Next I
    ReDim Preserve mvarPolGrid(N - 1)
    mvarHasChanged = True

  End Sub

  ''' <summary>
  ''' Nodes are 1-based. With Loi=-100 and Dlo=0.5, I=3 gives -99.
  ''' </summary>
  Public Function Longitud(ByVal I As Integer) As Double
    'Retorna la longitud del punto I-ésimo de la Malla
    Return mvarLoi + (I - 1) * mvarDlo
  End Function

  Public Function Latitud(ByVal J As Integer) As Double
    'Retorna la latitud del punto J-ésimo de la Malla
    Return mvarLai + (J - 1) * mvarDla
  End Function

  Public Function LongLat(ByVal ILon As Integer, ByVal ILat As Integer) As PointType

    Dim Lat, [Long] As Double

    If Me.TipoSites = TipoSitios.Malla Then
      [Long] = Me.Longitud(ILon)
      Lat = Me.Latitud(ILat)
    Else
      ' For a list, ILon is the site number and ILat is ignored.
      [Long] = Site_List(ILon).Posicion.x
      Lat = Site_List(ILon).Posicion.y
    End If
    Return New PointType([Long], Lat, 0)
  End Function

  Public ReadOnly Property Laf() As Double
    Get
      ' With Lai=15, Nla=5 and Dla=0.25, Laf is 16.
      Return mvarLai + (mvarNla - 1) * mvarDla 'Latitud final de la Malla
    End Get
  End Property

  Public ReadOnly Property Lof() As Double
    Get
      Return mvarLoi + (mvarNlo - 1) * mvarDlo 'Longitud final de la Malla
    End Get
  End Property

  Public ReadOnly Property TotalNumberOfSites() As Integer
    'Number of sitios totales of the Malla
    Get
      If mvarTipoSites = TipoSitios.Malla Then
        ' Widening to Integer before multiplying keeps Short*Short from overflowing, for example
        ' 200*200=40000.
        Return CInt(mvarNlo) * mvarNla
      Else
        Return CInt(mvarSiteList.NumberOfSites)
      End If
    End Get
  End Property

  Public Function PerteneceMalla(ByVal sitio As PointType) As Boolean

    If Not PerteneceEnX(sitio.x) Then
      Return False
    End If

    If Not PerteneceEnY(sitio.y) Then
      Return False
    End If

    Return True

  End Function

  Public Function PerteneceEnX(ByVal x As Double) As Boolean
    'Retorna si "x" pertenece a la coordenada x de la malla
    If (x - mvarLoi) * (x - Lof) > 0 Then Return False
    Return True
  End Function

  Public Function PerteneceEnY(ByVal y As Double) As Boolean
    'Retorna si "y" pertenece a la coordenada y de la malla
    If ((y - mvarLai) * (y - Laf)) > 0 Then Return False
    Return True
  End Function

  Public Function DentroPoligonosReductores(ByVal sitio As PointType) As Integer
    'Retorna -1 si el sitio no pertenece a ninguno de los poligonos
    'Retorna el indice del poligono si el sitio cae dentro de alguno de los
    'poligonos reductores

    Return Poligono.InsideArrayOfPolygons(sitio, Me.mvarPolGrid, False)

  End Function

  Public Function SacaIndices(ByVal P0 As PointType, ByVal Tipo As TipoInterpolacion) As System.Drawing.Point

    Dim Kini, Lini As Integer
    If Me.TipoSites = TipoSitios.Lista Then

      Select Case Tipo
        ' For a list these two modes need an exact coordinate match. No match returns (-1,-1).
        Case TipoInterpolacion.VecinoMasCercano, TipoInterpolacion.Bilineal

          'caso interpolación por la vecindad más cercana

          For i As Integer = 1 To Site_List.NumberOfSites
            If Site_List(i).Posicion.x = P0.x And Site_List(i).Posicion.y = P0.y Then
              Return New System.Drawing.Point(i, 1)
            End If
          Next
          Return New System.Drawing.Point(-1, -1)
        Case TipoInterpolacion.Weighted
          Dim Dist, DistMin As Double
          Dim Isel As Integer
          ' An empty list leaves Isel at 0.
          DistMin = 1.0E+20
          For i As Integer = 1 To Site_List.NumberOfSites
            Dist = Site_List(i).Posicion.KiloNormaliza(P0).Magnitud
            If Dist < DistMin Then
              DistMin = Dist
              Isel = i
            End If
          Next I

          'caso interpolación ponderada por la vecindad más cercana
          Return New System.Drawing.Point(Isel, 1)

      End Select

    Else

      '*****usar el lat/long del sitio a partir de la malla señalada por meLIb
      Select Case Tipo
        Case TipoInterpolacion.Bilineal

          If Me.mvarDlo = 0 Then
            Kini = 1
          Else
            ' Int floors to the lower-left node of the cell. With Loi=0, Dlo=0.5 and x=1.2, Kini
            ' is 3. It is clamped to Nlo-1 so the cell K..K+1 exists.
            Kini = CInt(Int((P0.x - mvarLoi) / Me.mvarDlo) + 1)
          End If
          If Me.mvarDla = 0 Then 'la malla es un punto
            Lini = 1
          Else
            Lini = CInt(Int((P0.y - mvarLai) / Me.mvarDla) + 1)
          End If

          If Kini < 1 Then Kini = 1
          If Lini < 1 Then Lini = 1
          If Kini >= mvarNlo Then Kini = mvarNlo - 1
          If Lini >= mvarNla Then Lini = mvarNla - 1

          Return New System.Drawing.Point(Kini, Lini)

        Case TipoInterpolacion.Weighted, TipoInterpolacion.VecinoMasCercano


          '## considerar caso Dx=0 => Kmin; caso Dy=0 => Lmin
          '## (puede suceder para Espectros Poissonianos o Tc mínimos)
          '##
          '## Kmin /Dx = Smin - Xo
          '## Kmax /Dx = Smax - Xo
          '## Lmin /Dy = Ymin - Yo
          '## Lmax /Dy = Ymax - Yo
          '## ; Rango (Xo,Yo) dentro del cuadrado (Smin,Ymin) x (Smax,Ymax)

          If Me.mvarDlo = 0 Then
            Kini = 1
          Else
            ' CInt rounds to the nearest node, with halves going to even. With Loi=0 and Dlo=0.5,
            ' x=1.2 gives 3 and x=1.3 gives 4. It is clamped to 1..Nlo.
            Kini = CInt((P0.x - mvarLoi) / Me.mvarDlo) + 1
          End If
          If Me.mvarDla = 0 Then 'la malla es un punto
            Lini = 1
          Else
            Lini = CInt((P0.y - mvarLai) / Me.mvarDla) + 1
          End If

          If Kini < 1 Then Kini = 1
          If Lini < 1 Then Lini = 1
          If Kini >= Me.mvarNlo Then Kini = mvarNlo
          If Lini >= Me.mvarNla Then Lini = mvarNla

          Return New System.Drawing.Point(Kini, Lini)

      End Select

    End If

  End Function

  ''' <summary>
  ''' Needs nonzero Dlo and Dla. W(1..4) weight nodes (K,L), (K+1,L), (K+1,L+1), (K,L+1), and they
  ''' sum to 1. W(0) is unused.
  ''' </summary>
  Public Function SacaPesos4pts(ByVal X As Double, ByVal Y As Double, ByRef Kini As Integer, _
  ByRef Lini As Integer) As Double()

    Dim Nx, Mx, Ny, My As Double
    Dim W(4) As Double

    Nx = (X - mvarLoi) / Me.mvarDlo
    Kini = CInt(Int(Nx) + 1)
    If Kini > mvarNlo - 1 Then Kini = mvarNlo - 1
    ' Mx is the fractional position in the cell. For Nx=2.4, Kini=3, Mx=0.4 and the complement is
    ' 0.6. At the last node, Mx reaches 1.
    Mx = Nx - Kini + 1
    Nx = 1 - Mx

    Ny = (Y - mvarLai) / Me.mvarDla
    Lini = CInt(Int(Ny) + 1)
    If Lini > mvarNla - 1 Then Lini = mvarNla - 1
    My = Ny - Lini + 1
    Ny = 1 - My

    W(1) = Nx * Ny
    W(2) = Mx * Ny
    W(3) = Mx * My
    W(4) = Nx * My

    Return W

  End Function

  Public Function Validate() As String()

    Dim Err(0) As String
    Dim retErr() As String
    Dim i As Integer
    Dim errPnt As String

    If Me.TipoSites = TipoSitios.Malla Then
      If mvarNla < 1 Then
        AgregaError("Wrong number of lines of the grid of sites, in the latitude direction", Err)
      End If
      ' A single line in a direction may have a zero increment.
      If mvarNla > 1 Then
        If mvarDla <= 0 Then AgregaError("Wrong latitude increment in the grid of sites", Err)
      End If
      If mvarNlo < 1 Then
        AgregaError("Wrong number of lines of the grid of sites, in the longitude direction", Err)
      End If
      If mvarNlo > 1 Then
        If mvarDlo <= 0 Then AgregaError("Wrong longitude increment in the grid of sites", Err)
      End If

    Else
      retErr = mvarSiteList.ReadListFile("MySelf")
      If UBound(retErr) > 0 Then
        For i = 1 To UBound(retErr)
          AgregaError(retErr(i), Err)
        Next i
      End If
    End If

    For i = 1 To Me.NPolGrid
      errPnt = ""
      ' Validation changes the polygon: a closing vertex equal to the first one is dropped before
      ' the complexity check.
      If Me.PolGrid(i).FirstVertex = Me.PolGrid(i).LastVertex Then Me.PolGrid(i).RemoveVertice(Me.PolGrid(i).Nver)
      If Me.PolGrid(i).IsComplex(errPnt) Then
        AgregaError("Reduction polygon " & i & " of the computation grid has an error: " & errPnt, Err)
      End If
    Next i

    Return Err

  End Function

  Public Function SitioToString(ByVal Ilon As Integer, ByVal Ilat As Integer) As String

    Dim k As PointType
    k = LongLat(Ilon, Ilat)
    SitioToString = ""
    SitioToString = NumberRightJustified(k.x, "#0.0000", 10) & "   " & NumberRightJustified(k.y, "#0.0000", 10)

    If Me.TipoSites = TipoSitios.Lista Then
      ' For a list, Ilon is the site number.
      SitioToString = SitioToString & "  " & Me.Site_List(Ilon).Ciudad & "  " & Me.Site_List(Ilon).Estado
    End If

  End Function

  Public Function GetBounds() As BoundingBox

    If IsEmpty() Then
      Return BoundingBox.Null
    End If

    If TipoSites = TipoSitios.Malla Then
      GetBounds = BoundingBox.Null
      ' Min and Max keep the box ordered when the increments are negative.
      GetBounds.Xmin = Math.Min(Loi, Lof)
      GetBounds.Xmax = Math.Max(Loi, Lof)
      GetBounds.Ymin = Math.Min(Lai, Laf)
      GetBounds.Ymax = Math.Max(Lai, Laf)
    Else
      Return Site_List.GetBounds()
    End If

  End Function

End Class
