Imports Crisis.Geometry
Imports System.Math
Imports Crisis2008.Enumeraciones.Enumeraciones

<Serializable()> _
Public Class Hypocenter
    Private mvarCentroideKN As New PointType 'Las coordenadas son: Easting, Northing
    Private mvarCentroideGeo As New PointType 'Las coordenadas son: X,Y,Z en un sistema con origen en el punto más alto de la región más extensa, X=E, Y=N y Z perpendicular a X e Y. Enteramente artificial pero sirve para calcular Rrup y RJB desde el plano de ruptura.
    Private mvarE1 As New PointType 'Puntos definitorias del plano del hipocentro
    Private mvarE2 As New PointType
    Private mvarE3 As New PointType
    Private mvarPesoGeometrico As Double = 0.0#
    Private mvarTipoRuptura As TipoRuptura = TipoRuptura.Area
    Private mvarGeneralSourceIndex As Integer = 0  'Identifica a la fuente generadora a partir de una clase de geometrias  fijas y conocidas 
    Private mvarEscalaXEntreY As Double = 1.0# 'Se usa para definir la escala entre el eje factible de dilataciones para cada weight y contracciones, vale 1 si la fuente es redonda
    Public RegionOrigen As Integer = 0

    Private mvarMagnitude As Double = 0
    Private mvarRuptureSize As Double = 0
    Private mvarProbabilities As New ProbabilityInfo

    ''' <summary>
    ''' Field order here is the file format and must match ReadBinary exactly: 15 doubles for the
    ''' five points, the weight, the rupture type as Int32, the source index as Int32, then four
    ''' doubles. Only the Poisson rate of the probabilities is written.
    ''' </summary>
    Public Sub WriteBinary(ByVal bw As IO.BinaryWriter)
        bw.Write(Me.mvarCentroideKN.x)
        bw.Write(mvarCentroideKN.y)
        bw.Write(Me.mvarCentroideKN.z)

        bw.Write(mvarCentroideGeo.x)
        bw.Write(mvarCentroideGeo.y)
        bw.Write(Me.mvarCentroideGeo.z)

        bw.Write(mvarE1.x)
        bw.Write(mvarE1.y)
        bw.Write(mvarE1.z)
        bw.Write(mvarE2.x)
        bw.Write(mvarE2.y)
        bw.Write(mvarE2.z)
        bw.Write(mvarE3.x)
        bw.Write(mvarE3.y)
        bw.Write(mvarE3.z)
        bw.Write(mvarPesoGeometrico)
        bw.Write(CInt(mvarTipoRuptura))
        bw.Write(mvarGeneralSourceIndex)
        bw.Write(mvarEscalaXEntreY)

        bw.Write(mvarMagnitude)
        bw.Write(mvarRuptureSize)
        bw.Write(mvarProbabilities.PoissonRate)
    End Sub
    ''' <summary>
    ''' Reads fields in the same order WriteBinary writes them. The result always has Poissonian
    ''' probabilities built from the stored rate.
    ''' </summary>
    Public Shared Function ReadBinary(ByVal br As IO.BinaryReader) As Hypocenter
        Dim resp As New Hypocenter
        resp.mvarCentroideKN.x = br.ReadDouble
        resp.mvarCentroideKN.y = br.ReadDouble
        resp.mvarCentroideKN.z = br.ReadDouble
        resp.mvarCentroideGeo.x = br.ReadDouble
        resp.mvarCentroideGeo.y = br.ReadDouble
        resp.mvarCentroideGeo.z = br.ReadDouble

        resp.mvarE1.x = br.ReadDouble
        resp.mvarE1.y = br.ReadDouble
        resp.mvarE1.z = br.ReadDouble
        resp.mvarE2.x = br.ReadDouble
        resp.mvarE2.y = br.ReadDouble
        resp.mvarE2.z = br.ReadDouble
        resp.mvarE3.x = br.ReadDouble
        resp.mvarE3.y = br.ReadDouble
        resp.mvarE3.z = br.ReadDouble
        resp.mvarPesoGeometrico = br.ReadDouble
        Dim tipo As Integer = br.ReadInt32
        resp.mvarTipoRuptura = CType(tipo, TipoRuptura)
        resp.mvarGeneralSourceIndex = br.ReadInt32
        resp.mvarEscalaXEntreY = br.ReadDouble

        resp.mvarMagnitude = br.ReadDouble
        resp.mvarRuptureSize = br.ReadDouble
        Dim rate As Double = br.ReadDouble
        resp.mvarProbabilities = New ProbabilityInfo(True, rate, Nothing)
        Return resp
    End Function
    ''' <summary>
    ''' The copy gets its own point instances and a rebuilt ProbabilityInfo, so it holds no point or
    ''' probability object of this instance. RegionOrigen is not copied and stays 0.
    ''' </summary>
    Public Function Copia() As Hypocenter
        Dim resp As New Hypocenter()
        resp.mvarE1.IgualaCon(mvarE1)
        resp.mvarE2.IgualaCon(mvarE2)
        resp.mvarE3.IgualaCon(mvarE3)
        resp.mvarCentroideKN.IgualaCon(mvarCentroideKN)
        resp.mvarCentroideGeo.IgualaCon(mvarCentroideGeo)
        resp.mvarPesoGeometrico = Me.mvarPesoGeometrico
        resp.mvarTipoRuptura = Me.mvarTipoRuptura
        resp.mvarGeneralSourceIndex = Me.mvarGeneralSourceIndex
        resp.mvarEscalaXEntreY = Me.mvarEscalaXEntreY
        resp.mvarMagnitude = mvarMagnitude
        resp.mvarRuptureSize = mvarRuptureSize
        resp.mvarProbabilities = mvarProbabilities.Copia
        Return resp
    End Function

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Vertices 1 to 3 of the triangle become E1, E2, E3, which define the rupture plane. When
    ''' CentroideGeo is Nothing the previous value is kept; otherwise the reference passed in is
    ''' stored as is. FXEntreY = 1 means a round source.
    ''' </summary>
    Public Sub FillHypoGeometry(ByVal newT As Triangulo, ByVal newCenKn As PointType, ByVal newPeso As Double, ByVal newTipoRuptura As TipoRuptura, ByVal newSourceIndex As Integer, Optional ByVal FXEntreY As Double = 1, Optional ByVal CentroideGeo As PointType = Nothing)
        mvarE1 = New PointType(newT.Vertice(1))
        mvarE2 = New PointType(newT.Vertice(2))
        mvarE3 = New PointType(newT.Vertice(3))
        mvarCentroideKN = New PointType(newCenKn)
        If CentroideGeo IsNot Nothing Then
            mvarCentroideGeo = CentroideGeo
        End If
        mvarPesoGeometrico = newPeso
        mvarTipoRuptura = newTipoRuptura
        mvarGeneralSourceIndex = newSourceIndex
        mvarEscalaXEntreY = FXEntreY
    End Sub
    Public ReadOnly Property RuptureType() As TipoRuptura
        Get
            Return mvarTipoRuptura
        End Get
    End Property
    Public ReadOnly Property Probabilities() As ProbabilityInfo
        Get
            Return mvarProbabilities
        End Get
    End Property
    Public ReadOnly Property CentroKn() As PointType
        Get
            Return mvarCentroideKN
        End Get
    End Property
    Public ReadOnly Property CentroGeo() As PointType
        Get
            Return mvarCentroideGeo
        End Get
    End Property
    Public ReadOnly Property Peso() As Double
        Get
            Return mvarPesoGeometrico
        End Get
    End Property
    Public ReadOnly Property Magnitud() As Double
        Get
            Return mvarMagnitude
        End Get
    End Property
    Public ReadOnly Property GeneralSourceIndex() As Integer
        Get
            Return Me.mvarGeneralSourceIndex
        End Get
    End Property
    ''' <summary>
    ''' For a non-Poissonian source this returns Nothing, which as a Double is 0.
    ''' </summary>
    Public ReadOnly Property PoissonRate() As Double
        Get
            If mvarProbabilities.IsPoissonian Then
                Return mvarProbabilities.PoissonRate
            End If
            'Si no es Poissoniana, 
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property Plano() As Triangulo
        Get
            Return Triangulo.LlenaConVertices(mvarE1, mvarE2, mvarE3)
        End Get
    End Property

    ''' <summary>
    ''' Only the vertical separation counts, so a site above or below the centroid gives the same
    ''' value.
    ''' </summary>
    Public Function GetProf(ByVal SitioKn As PointType) As Double
        Return Math.Abs(mvarCentroideKN.z - SitioKn.z) ' Es la suma de la distancia del Hipocentro al zócalo (Mvarprof) más la propia diferencia de cotas; Vale la pena guardar esta distiuncion para futuros desarrollos
    End Function
    ''' <summary>
    ''' Any type other than Epicentral, JyB and Rrup gets the focal distance.
    ''' </summary>
    Public Function GetDistance(ByVal SitioKn As PointType, ByVal TipoDis As TipoDistancia) As Double
        Select Case TipoDis
            Case TipoDistancia.Epicentral
                Return GetEpicentralDistance(SitioKn)
            Case TipoDistancia.Focal
                Return Me.GetFocalDistance(SitioKn)
            Case TipoDistancia.JyB
                Return RJB(SitioKn, mvarRuptureSize, mvarTipoRuptura)
            Case TipoDistancia.Rrup
                Return RRup(SitioKn, mvarRuptureSize, mvarTipoRuptura)

            Case Else
                Return GetFocalDistance(SitioKn)
        End Select
    End Function

    'La minima distancia entre el hipocentro y el sitio tomado sobre la superficie de ruptura
    Private Function GetFocalDistance(ByVal Sitiokn As PointType) As Double
        ' Straight-line distance from the centroid to the site.
        Return (CentroKn - Sitiokn).Magnitud
    End Function

    Private Function GetEpicentralDistance(ByVal SitioKn As PointType) As Double
        ' The epicentre is moved to the site's depth, so only the horizontal offset counts.
        ' Centroid (3, 4, -10) and site (0, 0, 0) give 5.
        Dim EpiCenter As New PointType(mvarCentroideKN.x, mvarCentroideKN.y, SitioKn.z) 'El Epicentro esta sobre el sitio
        Return (SitioKn - EpiCenter).Magnitud
    End Function

    ''' <summary>
    ''' Line ruptures reuse RrupLine with the segment flattened to the site's level. Point ruptures
    ''' reduce to the epicentral distance.
    ''' </summary>
    Private Function RJB(ByVal SitioKn As PointType, ByVal RuptureSize As Double, ByVal Tipo As TipoRuptura) As Double
        Dim r As Double
        Select Case Tipo
            Case TipoRuptura.Area
                r = RJBArea(SitioKn, RuptureSize)
            Case TipoRuptura.Line
                r = RrupLine(SitioKn, RuptureSize, True)
            Case TipoRuptura.Point
                Return GetEpicentralDistance(SitioKn)
        End Select
        Return r
    End Function

    'Para hallar RJB debemos tener en cuenta la delimitacion del area de la fuente, los planos cafeteros NO delimitan la fuente
    'El calculo definitivo se puede ver en el documento  RecipeDisJB.pdfç
    Private Function RJBArea(ByVal SitioKn As PointType, ByVal RuptureRadius As Double) As Double
        Dim EjeChico, EjeGrande, arista As Double
        Dim Es As Poligono

        Dim Epicentral As Double = GetEpicentralDistance(SitioKn)
        ' A site exactly over the hypocentre returns 0.01, not 0.
        If Epicentral <= 0.0 Then
            'La traza vertical del hipocentro no toca la superficie terrestre y por tanto RJB/Rrup=0 como criterio conservador.
            Return (0.01) 'Hipocentro sobre el sitio,  expliciuto por razones legibles
        End If
        ' A rupture small against the distance is treated as a point. Radius 1 with epicentral 50
        ' gives a ratio of 0.02, so 50 is returned.
        If RuptureRadius / Epicentral < 0.025 Then
            Return (Epicentral)
        End If

        Es = New Poligono(11)
        Dim RelToRvariable As PointType
        RelToRvariable = SitioKn - mvarCentroideKN
        ' The axes keep their product equal to RuptureRadius squared, so the ellipse area stays
        ' that of the circle for any scale. R = 10 with scale 4 gives axes 20 and 5.
        EjeGrande = RuptureRadius * Sqrt(mvarEscalaXEntreY)
        EjeChico = RuptureRadius / Sqrt(mvarEscalaXEntreY)
        ' Ten vertices 36 degrees apart approximate the ellipse.
        arista = 2.0 * PI / 10.0
        'Trazo la elipse envolvente a lrTriv, esto permite luego discretizar y alcanzar cualquier precision
        'Siempre creo el 11 que cierra el poligono y si la resolucion es de 3 vertices almacenaré, 1,5 y 9 y si son 5 , 1,3,5 ..9
        Dim i As Integer
        For i = 1 To 10
            Dim Rot As New PointType
            Rot.x = EjeGrande * Cos((i - 1) * arista)
            Rot.y = EjeChico * Sin((i - 1) * arista)
            Rot.z = 0
            ' Each vertex is built in the plane's own axes and passed through AntiRota with E1 to
            ' E3. The z is then replaced by the site's relative z, so the polygon lies at the
            ' site's level.
            Dim punto As New PointType(Rot.AntiRota(mvarE1, mvarE2, mvarE3))
            'Los expreso en un sistema en Las coordendas nuevas
            punto.z = RelToRvariable.z
            Es.SetVertex(i, punto)
        Next i
        ' Vertex 11 repeats vertex 1, so edges j to j+1 for j = 1 to 10 close the ring. A site
        ' inside the ring gets 0.01.
        Es.SetVertex(11, Es.Vertice(1))

        'Respondo ahora a 2 preguntas: Estoy debajo de la superficie de ruptura, si es asÃ­ ya hemos acabado
        'Estoy por fuera de la envolvente, en si es asÃ­ me queda encontrar el punto m?s cercano a la envolvente. 
        'Me quedo con el m?nimo y ya. Era complicado no ?

        If Es.InsidePol(RelToRvariable) Then Return (0.01)  'No puedo usar RJButm ya que no estoy sobre el plano de la fuente

        'Hay que acabarlo con un poli?on de distancia 0 al sitio lo que implica sumar la distancia epicentral
        'He de encontrar el punto mas cercano
        Dim Pmaso As New PointType
        ' Sentinel far above any real distance. The minimum over the ten edges is kept, and the
        ' closest point written into Pmaso is not used.
        Dim RJB As Double = 1.0E+20
        Dim j As Integer
        Dim Terna As Double
        For j = 1 To 10
            ' The site and the vertices share the centroid as origin, because both are relative to
            ' mvarCentroideKN.
            Terna = RelToRvariable.MinDistToSegment(New Crisis.Geometry.Segmento(Es.Vertice(j), Es.Vertice(j + 1)), Pmaso)
            If Terna < RJB Then RJB = Terna
        Next j
        Return (RJB)
    End Function

    ''' <summary>
    ''' A point rupture reduces to the focal distance.
    ''' </summary>
    Private Function RRup(ByVal SitioKn As PointType, ByVal RuptureSize As Double, ByVal TipoSource As TipoRuptura) As Double
        Select Case TipoSource
            Case TipoRuptura.Area
                Return RrupArea(SitioKn, RuptureSize)
            Case TipoRuptura.Line
                Return RrupLine(SitioKn, RuptureSize, False)
            Case TipoRuptura.Point
                Return GetFocalDistance(SitioKn)
        End Select

    End Function

    'Rrup en una strucutre area 
    'Rrup es a la superficie de ruptura. Luego muchos otros sitios para los cuales RUp=Profundidad van a quedar olvidados
    'Para sitios dentro de la traza de la elipse hemos de ver si estamos dentro del area involucrada por el plano (dTas... valdria tambien para quitar tildes) 
    'o si por el contrario podemos buscar distancia a su plano directamente.
    'Para sitios que tengan otro punto de vista hay que buscar el punto mas cercano de la elipse envolvente. entonces ya lo podemos mirar.
    Private Function RrupArea(ByVal SitioKn As PointType, ByVal RuptureRadius As Double) As Double
        ' DistFocal holds the focal distance, and a coincident site returns 0.0
        ' rather than 0.01.
        Dim DistFocal As Double = GetFocalDistance(SitioKn)
        If DistFocal <= 0.0 Then
            'La traza vertical del hipocentro no toca la superficie terrestre y por tanto RJB/Rrup=0 como criterio conservador.
            Return (0.0) 'Hipocentro sobre el sitio,  expl?cito por razones legibles
        End If
        If RuptureRadius / DistFocal < 0.025 Then
            Return (DistFocal)
        End If

        Dim Sitio As New PointType(SitioKn - mvarCentroideKN)
        'Genero un Punto nulo que representará el hipocentro rotado respecto al hipocentro
        Dim HypoRot As New PointType(mvarCentroideKN - mvarCentroideKN)
        Dim SitioRot As PointType = Sitio.Rota(mvarE1, mvarE2, mvarE3)
        Dim HypoRotado As PointType = HypoRot.Rota(mvarE1, mvarE2, mvarE3)
        Dim EjeGrande As Double = RuptureRadius * Sqrt(mvarEscalaXEntreY)
        Dim EjeChico As Double = RuptureRadius / Sqrt(mvarEscalaXEntreY)
        'Ya llevo los 2 en en el sistema x,y que coinciden con los planos de la elipse

        Dim Expresion As Double = ((SitioRot.x - HypoRotado.x) / EjeGrande) ^ 2.0 + ((SitioRot.y - HypoRotado.y) / EjeChico) ^ 2.0
        ' Expresion <= 1 means the site projects inside the ellipse. The answer is then its offset
        ' normal to the plane. With axes 20 and 5, a site at (10, 2) gives 0.25 + 0.16 = 0.41,
        ' which is inside.
        If Expresion <= 1.0 Then Return (Abs(SitioRot.z)) 'Estoy dentro del area y por tanto responde a Rrup<=Profundidad
        'Estoy fuera de la traza de la elipse, por tanto, la distancia mas cercana en sus ejes principales lo es tambien sobre toda la elipse
        'Dos puntos : Rúbito,1/ Sqrt(expresion)
        Dim u As Double = 1.0 / Sqrt(Expresion)
        Dim L1, L2 As PointType

        L1 = (SitioRot - HypoRotado) * u + HypoRotado
        L2 = (SitioRot - HypoRotado) * -u + HypoRotado

        'El z hay que ponerlo a 0
        L1.z = 0 : L2.z = 0
        Dim d1, d2 As Double
        d1 = (L1 - SitioRot).Magnitud
        d2 = (L2 - SitioRot).Magnitud
        Return Math.Min(d1, d2)
    End Function

    ''' <summary>
    ''' The segment is centred on the midpoint of E1-E2 and is RuptureLength long along that edge.
    ''' Edge 20 and length 10 give RatioLado 0.25, so the segment runs from 0.25 to 0.75 of the
    ''' edge. With CalculaJB its ends take the site's z relative to the centroid.
    ''' </summary>
    Private Function RrupLine(ByVal SitioKn As PointType, ByVal RuptureLength As Double, ByVal CalculaJB As Boolean) As Double
        Dim e12, L1, L2 As PointType
        Dim Distancia As Double = If(CalculaJB, GetEpicentralDistance(SitioKn), GetFocalDistance(SitioKn))
        If Distancia <= 0.0 Then
            'La traza vertical del hipocentro no toca la superficie terrestre y por tanto RJB/Rrup=0 como criterio conservador.
            Return (0.01) 'Hipocentro sobre el sitio,  explícito por razones legibles
        End If
        ' The same point-source shortcut as in RJBArea.
        If RuptureLength / Distancia < 0.025 Then
            Return (Distancia)
        End If

        e12 = mvarE2 - mvarE1
        Dim anchura As Double = e12.Magnitud
        Dim RatioLado As Double = (RuptureLength / 2) / anchura
        Dim Sup As Double = 0.5 + RatioLado
        Dim Inf As Double = 0.5 - RatioLado
        L1 = e12 * Sup + mvarE1
        L2 = e12 * Inf + mvarE1
        Dim W As PointType = SitioKn - mvarCentroideKN
        If CalculaJB Then
            L1.z = W.z : L2.z = W.z
        End If
        Dim mnpto0 As New PointType()
        Return W.MinDistToSegment(New Segmento(L1, L2), mnpto0)
    End Function

    'Configuracion
    Public Sub SetGeneralSourceIndex(ByVal newIndex As Integer)
        Me.mvarGeneralSourceIndex = newIndex
    End Sub
    Public Sub SetPeso(ByVal newPeso As Double)
        mvarPesoGeometrico = newPeso
    End Sub
    Public Sub SetRuptureSize(ByVal size As Double)
        Me.mvarRuptureSize = size
    End Sub
    Public Sub SetMagnitude(ByVal mag As Double)
        mvarMagnitude = mag
    End Sub
    ''' <summary>
    ''' A new instance is always stored, and the constructor copies a non-Poisson array element by
    ''' element, so later changes to newProbs do not reach this hypocentre.
    ''' </summary>
    Public Sub SetProbabilities(ByVal newProbs As ProbabilityInfo)
        If newProbs.IsPoissonian Then
            mvarProbabilities = New ProbabilityInfo(True, newProbs.PoissonRate, Nothing)
        Else
            mvarProbabilities = New ProbabilityInfo(False, 0, newProbs.NonPoissonProbabilities)
        End If
    End Sub
    Public Sub SetPoissonProbabilities(ByVal Rate As Double)
        mvarProbabilities = New ProbabilityInfo(True, Rate, Nothing)
    End Sub

    ''' <summary>
    ''' Index 0 of the result is left at 0, and TimeFrames is read from index 1. Poisson:
    ''' exp(-rate*T*p), so rate 0.01, T 50, p 0.2 gives exp(-0.1) = 0.905. Non-Poisson: the number
    ''' of frames comes from the array's second dimension. Row 0 enters unweighted and row i is
    ''' weighted by (1 - p)^i. The sum is capped at 1, then raised to Peso.
    ''' </summary>
    Public Function NonExccedanceProbabilityInTExpo(ByVal TimeFrames() As Double, ByVal IntensityExceedanceProbability As Double) As Double()
        If mvarProbabilities.IsPoissonian Then
            Dim NTF As Integer = UBound(TimeFrames)
            Dim resp(NTF) As Double
            For i As Integer = 1 To NTF
                resp(i) = Math.Exp(-mvarProbabilities.PoissonRate * TimeFrames(i) * IntensityExceedanceProbability)
            Next i
            Return resp
        Else
            'No Poissonian
            Dim p(,) As Double = mvarProbabilities.NonPoissonProbabilities
            Dim p1 As Double = 1.0 - IntensityExceedanceProbability
            Dim IMax As Integer = UBound(p, 1)
            Dim NTF As Integer = UBound(p, 2)
            Dim protPer(NTF) As Double
            For j As Integer = 1 To NTF
                Dim rtdo As Double = p(0, j)
                For i As Integer = 1 To IMax
                    rtdo += (p1 ^ i) * p(i, j)
                Next i
                rtdo = Math.Min(rtdo, 1.0#)
                protPer(j) = rtdo ^ Peso
            Next j
            Return protPer
        End If
    End Function

End Class
