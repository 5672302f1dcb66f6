''' <summary>
''' Represents a triangle of three PointType vertices and provides its centroid, area, four-way
''' midpoint subdivision, height interpolation, point-in-triangle test, slenderness check and
''' closest-point distance. Results are built as new Triangulo objects through LlenaConVertices,
''' which copies values into each new triangle's vertex fields. MinDistToSite relies on
''' SacaVectoresUnitarios for a local frame: it moves the query point and vertices to the centroid,
''' rotates them, and tests containment with InsideTriangulo. If the point is outside, it falls back
''' to the three edge distances.
''' </summary>
<CLSCompliant(True)> <Serializable()>
Public Class Triangulo
    ''' <summary>
    ''' Each vertex field is created with the object, so LlenaConVertices and Iguala can copy into
    ''' it with IgualaCon instead of replacing it.
    ''' </summary>
    Private V1 As New PointType
    Private V2 As New PointType
    Private V3 As New PointType
    ''' <summary>
    ''' Indexes are 1-based; any index other than 1, 2 or 3 falls through the Select and yields
    ''' Nothing.
    ''' </summary>
    Default Public ReadOnly Property Vertice(ByVal Index As Short) As PointType
        Get
            Select Case Index
                Case 1
                    Return V1
                Case 2
                    Return V2
                Case 3
                    Return V3
            End Select
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property Centroide() As PointType
        Get
            ' Mean of the three vertices; for (0,0,0), (3,0,0) and (0,3,0) this gives (1,1,0).
            Return (V1 + V2 + V3) / 3.0F
        End Get
    End Property
    ''' <summary>
    ''' Takes the &amp; product of the two edges leaving V1 and halves its magnitude. In degree mode
    ''' the same formula runs on a copy whose vertices were passed through KiloNormaliza relative to
    ''' V1.
    ''' </summary>
    Public ReadOnly Property Area(Optional ByVal CoordenadasEnGrados As Boolean = False) As Single
        Get
            If CoordenadasEnGrados Then
                Dim Triangulin As New Triangulo
                Triangulin.Iguala(KiloNormalizaTriangulo(V1))
                Return ((Triangulin.V2 - Triangulin.V1) & (Triangulin.V3 - Triangulin.V1)).Magnitud / 2.0
            Else
                Return ((V2 - V1) & (V3 - V1)).Magnitud / 2.0
            End If
        End Get
    End Property
    ''' <summary>
    ''' Values are copied into fresh fields, so later changes to the arguments do not reach the
    ''' returned triangle.
    ''' </summary>
    Public Shared Function LlenaConVertices(ByVal newV1 As PointType, ByVal newV2 As PointType, ByVal newV3 As PointType) As Triangulo
        Dim returnTriangulin As New Triangulo
        returnTriangulin.V1.IgualaCon(newV1)
        returnTriangulin.V2.IgualaCon(newV2)
        returnTriangulin.V3.IgualaCon(newV3)
        Return returnTriangulin
    End Function
    ''' <summary>
    ''' The array is declared with bound 4, so slot 0 stays Nothing and the four pieces sit at 1 to
    ''' 4, with the central piece at 2. For V1=(0,0), V2=(2,0) and V3=(0,2), the midpoints are
    ''' P12=(1,0), P23=(1,1) and P13=(0,1).
    ''' </summary>
    Public Function DivideEn4() As Triangulo()
        Dim P12, P13, P23 As New PointType, Triangulin(4) As Triangulo
        P12 = (V1 + V2) / 2.0F
        P23 = (V2 + V3) / 2.0F
        P13 = (V1 + V3) / 2.0F
        Triangulin(1) = LlenaConVertices(V1, P12, P13)
        Triangulin(2) = LlenaConVertices(P12, P23, P13)
        Triangulin(3) = LlenaConVertices(P12, V2, P23)
        Triangulin(4) = LlenaConVertices(P23, V3, P13)
        Return Triangulin
    End Function
    ''' <summary>
    ''' Pcloser is an output: it receives the closest point found, and the return value is its
    ''' distance to PSitio.
    ''' </summary>
    Public Function MinDistToSite(ByVal PSitio As PointType, ByRef Pcloser As PointType) As Double
        Dim Rotador As New Triangulo, Centro, PC, PV1, PV2, PV3, Planesito As New PointType, PSitioRotado As New PointType
        Dim MinDistSofar, MinED12, MinED23, MinED13 As Double
        Dim InsideRotado As New Triangulo, PColVert As New PointType, PCol12, PCol23 As New PointType
        Rotador = SacaVectoresUnitarios()
        Centro = Me.Centroide()
        PSitioRotado = PSitio - Centro
        PV1 = V1 - Centro
        PV2 = V2 - Centro
        PV3 = V3 - Centro

        ' The site and the vertices are first shifted by the centroid and then rotated into the
        ' frame from SacaVectoresUnitarios, so the containment test works in that local frame.
        Planesito = PSitioRotado.Rota(Rotador.V1, Rotador.V2, Rotador.V3)
        PV1 = PV1.Rota(Rotador.V1, Rotador.V2, Rotador.V3)
        PV2 = PV2.Rota(Rotador.V1, Rotador.V2, Rotador.V3)
        PV3 = PV3.Rota(Rotador.V1, Rotador.V2, Rotador.V3)

        InsideRotado = LlenaConVertices(PV1, PV2, PV3)
        If InsideRotado.InsideTriangulo(Planesito) Then
            ' The rotated x and y are kept and z is zeroed. The result is then undone with
            ' AntiRota and by adding Centro back.
            PC = New PointType(Planesito.x, Planesito.y, 0.0)
            Pcloser = PC.AntiRota(Rotador.V1, Rotador.V2, Rotador.V3)
            Pcloser = Pcloser + Centro
            Return (Pcloser - PSitio).Magnitud
        End If

        ' The three outputs hold the closest points on edges V1V2, V2V3 and V3V1 in that order,
        ' despite their names.
        MinED12 = PSitio.MinDistToSegment(New Segmento(V1, V2), PColVert)
        MinED23 = PSitio.MinDistToSegment(New Segmento(V2, V3), PCol12)
        MinED13 = PSitio.MinDistToSegment(New Segmento(V3, V1), PCol23)

        Pcloser.IgualaCon(PColVert)
        MinDistSofar = MinED12
        ' Strict comparisons mean that on equal distances the earlier edge wins.
        If MinED23 < MinDistSofar Then
            Pcloser.IgualaCon(PCol12)
            MinDistSofar = MinED23
        End If
        If MinED13 < MinDistSofar Then
            Pcloser.IgualaCon(PCol23)
            MinDistSofar = MinED13
        End If
        Return MinDistSofar
    End Function
    ''' <summary>
    ''' With a = V1−C and b = V2−C, it returns normalized b, normalized (a&amp;b)&amp;b and
    ''' normalized a&amp;b as the three frame axes.
    ''' </summary>
    Public Function SacaVectoresUnitarios() As Triangulo
        Dim Centro, Vector12, Vector13, Vector23, VectorIn12, VectorIn23 As New PointType
        Dim VectorOut12, VectorIn123, VectorOut23 As New PointType
        VectorIn12 = New PointType
        VectorIn23 = New PointType
        Centro.IgualaCon(Centroide)
        Vector12 = V1 - Centro
        Vector13 = V2 - Centro
        Vector23 = V3 - Centro

        VectorIn12 = Vector12 & Vector13
        VectorIn23 = VectorIn12 & Vector13

        VectorOut12 = Vector13.Normaliza
        VectorIn123 = VectorIn23.Normaliza
        VectorOut23 = VectorIn12.Normaliza

        Return LlenaConVertices(VectorOut12, VectorIn123, VectorOut23)
    End Function
    ''' <summary>
    ''' Uses only V1 and V2. For V1=(0,0,0) and V2=(4,0,0), the midpoint is (2,0,0) and the axes are
    ''' (−2,0,0) and (2,0,0), unnormalized, with PuntoNulo third.
    ''' </summary>
    Public Function SacaVectoresSegmento() As Triangulo
        Dim PCentro, PEjeX, PEjeY As New PointType
        PCentro = V1 + (V2 - V1) / 2.0F
        PEjeX.IgualaCon(V1 - PCentro)
        PEjeY.IgualaCon(V2 - PCentro)
        Return LlenaConVertices(PEjeX, PEjeY, PointType.PuntoNulo)
    End Function
    ''' <summary>
    ''' Each vertex is passed through KiloNormaliza with the same reference P0; Area passes V1.
    ''' </summary>
    Public Function KiloNormalizaTriangulo(ByRef P0 As PointType) As Triangulo
        Dim Tnor As New Triangulo
        Tnor.V1 = V1.KiloNormaliza(P0)
        Tnor.V2 = V2.KiloNormaliza(P0)
        Tnor.V3 = V3.KiloNormaliza(P0)

        Return Tnor
    End Function
    Public Sub Iguala(ByVal T As Triangulo)
        Me.V1.IgualaCon(T.V1)
        Me.V2.IgualaCon(T.V2)
        Me.V3.IgualaCon(T.V3)
    End Sub
    ''' <summary>
    ''' Solves the xy offset from V1 by Cramer's rule as CoefFi·edge12 + CoefSigma·edge13 and
    ''' applies the same weights to z. For V1=(0,0,0), V2=(1,0,1) and V3=(0,1,2), the point
    ''' (0.5,0.5) gives 0.5·1 + 0.5·2 = 1.5. Points outside the triangle are extrapolated.
    ''' </summary>
    Public Function CalculaH(ByVal x As Double, ByVal y As Double) As Double
        Dim IPRule1x As Double = V2.x - V1.x
        Dim IPRule1y As Double = V2.y - V1.y
        Dim IPRule1z As Double = V2.z - V1.z
        Dim IPRule2x As Double = V3.x - V1.x
        Dim IPRule2y As Double = V3.y - V1.y
        Dim IPRule2z As Double = V3.z - V1.z
        Dim sdx As Double = x - V1.x
        Dim sdy As Double = y - V1.y
        Dim AreaBase, CoefFi, CoefSigma, tmp As Double

        AreaBase = IPRule1x * IPRule2y - IPRule2x * IPRule1y
        ' Vertices that are collinear in xy give a zero determinant, and the method returns −1000.
        If AreaBase = 0.0 Then Return -1000
        CoefFi = (sdx * IPRule2y - sdy * IPRule2x) / AreaBase
        CoefSigma = (-sdx * IPRule1y + sdy * IPRule1x) / AreaBase

        tmp = V1.z + CoefFi * IPRule1z + CoefSigma * IPRule2z
        Return tmp
    End Function

    Public Function InsideTriangulo(ByVal Sitio As PointType) As Boolean
        ' Poligono is indexed from 1 here, matching the vertex order V1, V2, V3.
        Dim p As New Poligono(3)
        p(1).IgualaCon(V1)
        p(2).IgualaCon(V2)
        p(3).IgualaCon(V3)
        Return p.InsidePol(Sitio)
    End Function
    Public Function IsSlender(ByVal minimumAngle As Double, ByVal plano As Short) As Boolean
        'plano 0:xyz 1:xy 2:xz 3:yz
        Dim x(3), y(3), z(3) As Double, P12, P13, P23 As PointType, NewTri As Triangulo
        Dim PC1, PC2, PC3 As PointType, Angulo1, Angulo2, Angulo3 As Double
        Dim minimumAngleRad As Double = minimumAngle / 180.0 * Math.PI
        ' For plano 2 and 3 the negated z becomes the second coordinate. Any other plano value
        ' leaves every coordinate at 0.
        Select Case plano
            Case 0
                x(1) = Vertice(1).x
                x(2) = Vertice(2).x
                x(3) = Vertice(3).x
                y(1) = Vertice(1).y
                y(2) = Vertice(2).y
                y(3) = Vertice(3).y
                z(1) = Vertice(1).z
                z(2) = Vertice(2).z
                z(3) = Vertice(3).z
            Case 1
                x(1) = Vertice(1).x
                x(2) = Vertice(2).x
                x(3) = Vertice(3).x
                y(1) = Vertice(1).y
                y(2) = Vertice(2).y
                y(3) = Vertice(3).y
                z(1) = 0.0
                z(2) = 0.0
                z(3) = 0.0
            Case 2
                x(1) = Vertice(1).x
                x(2) = Vertice(2).x
                x(3) = Vertice(3).x
                y(1) = -Vertice(1).z
                y(2) = -Vertice(2).z
                y(3) = -Vertice(3).z
                z(1) = 0.0
                z(2) = 0.0
                z(3) = 0.0
            Case 3
                x(1) = Vertice(1).y
                x(2) = Vertice(2).y
                x(3) = Vertice(3).y
                y(1) = -Vertice(1).z
                y(2) = -Vertice(2).z
                y(3) = -Vertice(3).z
                z(1) = 0.0
                z(2) = 0.0
                z(3) = 0.0
        End Select

        PC1 = New PointType(x(1), y(1), z(1))
        PC2 = New PointType(x(2), y(2), z(2))
        PC3 = New PointType(x(3), y(3), z(3))
        NewTri = LlenaConVertices(PC1, PC2, PC3)

        P12 = (NewTri.Vertice(2) - NewTri.Vertice(1)).Normaliza
        P13 = (NewTri.Vertice(3) - NewTri.Vertice(1)).Normaliza
        Angulo1 = Math.Acos(P12.Dot(P13))

        P23 = (NewTri.Vertice(3) - NewTri.Vertice(2)).Normaliza
        P12 = (NewTri.Vertice(1) - NewTri.Vertice(2)).Normaliza
        Angulo2 = Math.Acos(P23.Dot(P12))

        ' The third angle comes from the angle sum. For (0,0), (10,0) and (0,1) the angles are
        ' 90°, about 5.71° and about 84.29°, so a 20° minimum reports slender.
        Angulo3 = Math.PI - Angulo1 - Angulo2

        If Angulo1 < minimumAngleRad Or Angulo2 < minimumAngleRad Or Angulo3 < minimumAngleRad Then
            Return True
        End If

        Return False
    End Function
End Class
