Imports Crisis.Geometry
Imports Crisis2008.Seismicity
Imports Crisis2008.Enumeraciones.Enumeraciones

''' <summary>
''' Recursive division of a source into foci around a site (km coordinates). An element (triangle
''' or segment) is split while its size is larger than TamMin and its distance to the site is less
''' than FactMin times its size; triangles split in four at the edge midpoints, segments in two.
''' Each remaining element gives one focus at its centroid whose weight is its share of the whole
''' source (area or length), so the weights of a source add up to 1. Foci farther than Rmax from
''' the site are left out. Size is the square root of the area for triangles and the length for
''' segments; distance is measured from the site to the element's centroid.
''' </summary>
Public Class DivisionRecursiva
    Private mvarSiteKn As PointType
    Private mvarRmax As Double
    Private mvarTamMin As Double
    Private mvarFactMin As Double
    Private mvarTipoRuptura As TipoRuptura

    Public Sub New(ByVal SiteKn As PointType, ByVal Rmax As Double, ByVal TamMin As Double, ByVal FactMin As Double, ByVal TipoRuptura As TipoRuptura)
        mvarSiteKn = SiteKn
        mvarRmax = Rmax
        mvarTamMin = TamMin
        mvarFactMin = FactMin
        mvarTipoRuptura = TipoRuptura
    End Sub

    ''' <summary>
    ''' Foci of an area given as triangles (empty slots, such as index 0, are skipped). With a
    ''' NormalVector every focus takes the plane normal to it; otherwise each takes the plane of
    ''' its own triangle.
    ''' </summary>
    Public Function GetUniformFocii(ByVal Triangulos() As Triangulo, ByVal NormalVector As PointType) As List(Of Hypocenter)
        Dim Focos As New List(Of Hypocenter)
        Dim AreaTotal As Double = 0
        For Each T As Triangulo In Triangulos
            If T IsNot Nothing Then AreaTotal += Area(T)
        Next
        For Each T As Triangulo In Triangulos
            If T IsNot Nothing Then DivideTriangulo(T, NormalVector, AreaTotal, Focos)
        Next
        Return Focos
    End Function

    ''' <summary>
    ''' Foci of a line given as segments (empty slots, such as index 0, are skipped). Each focus
    ''' takes the plane of its segment: the ends relative to the midpoint.
    ''' </summary>
    Public Function GetUniformFocii(ByVal Segmentos() As Segmento) As List(Of Hypocenter)
        Dim Focos As New List(Of Hypocenter)
        Dim LongTotal As Double = 0
        For Each S As Segmento In Segmentos
            If S IsNot Nothing Then LongTotal += S.Length
        Next
        For Each S As Segmento In Segmentos
            If S IsNot Nothing Then DivideSegmento(S, LongTotal, Focos)
        Next
        Return Focos
    End Function

    ''' <summary>
    ''' Foci of a set of points (vertices 1 to Nver), each with the plane of the same index. Points
    ''' cannot be divided: each one within Rmax is a focus whose source index is its vertex number,
    ''' with weight 1 if eachPointWithFullWeight, otherwise 1 / Nver.
    ''' </summary>
    Public Function GetUniformFocii(ByVal Puntos As Poligono, ByVal Planos() As Triangulo, ByVal eachPointWithFullWeight As Boolean) As List(Of Hypocenter)
        Dim Focos As New List(Of Hypocenter)
        Dim Peso As Double = 1.0
        If Not eachPointWithFullWeight Then Peso = 1.0 / Puntos.Nver
        For i As Integer = 1 To Puntos.Nver
            If (Puntos.Vertice(i) - mvarSiteKn).Magnitud <= mvarRmax Then
                Dim Foco As New Hypocenter
                Foco.FillHypoGeometry(Planos(i), Puntos.Vertice(i), Peso, mvarTipoRuptura, i)
                Focos.Add(Foco)
            End If
        Next
        Return Focos
    End Function

    Private Sub DivideTriangulo(ByVal T As Triangulo, ByVal NormalVector As PointType, ByVal AreaTotal As Double, ByVal Focos As List(Of Hypocenter))
        Dim Centro As PointType = T.Centroide
        Dim Dist As Double = (Centro - mvarSiteKn).Magnitud
        Dim Tam As Double = Math.Sqrt(Area(T))
        If Tam > mvarTamMin And Dist < mvarFactMin * Tam Then
            Dim Hijos() As Triangulo = T.DivideEn4
            For i As Integer = 1 To 4
                DivideTriangulo(Hijos(i), NormalVector, AreaTotal, Focos)
            Next
        ElseIf Dist <= mvarRmax Then
            Dim Plano As Triangulo
            If NormalVector Is Nothing Then
                Plano = T.SacaVectoresUnitarios
            Else
                Plano = NormalVector.GetUnitVectorsFromNormal
            End If
            Dim Foco As New Hypocenter
            Foco.FillHypoGeometry(Plano, Centro, Area(T) / AreaTotal, mvarTipoRuptura, 1)
            Focos.Add(Foco)
        End If
    End Sub

    Private Sub DivideSegmento(ByVal S As Segmento, ByVal LongTotal As Double, ByVal Focos As List(Of Hypocenter))
        Dim Centro As PointType = S.Centroide
        Dim Dist As Double = (Centro - mvarSiteKn).Magnitud
        Dim Tam As Double = S.Length
        If Tam > mvarTamMin And Dist < mvarFactMin * Tam Then
            DivideSegmento(New Segmento(S.Vertice(1), Centro), LongTotal, Focos)
            DivideSegmento(New Segmento(Centro, S.Vertice(2)), LongTotal, Focos)
        ElseIf Dist <= mvarRmax Then
            Dim Foco As New Hypocenter
            Foco.FillHypoGeometry(S.SacaVectoresUnitarios, Centro, Tam / LongTotal, mvarTipoRuptura, 1)
            Focos.Add(Foco)
        End If
    End Sub

    ''' <summary>
    ''' Area in double precision (Triangulo.Area is Single, which would blur the weights).
    ''' </summary>
    Private Shared Function Area(ByVal T As Triangulo) As Double
        Return ((T.Vertice(2) - T.Vertice(1)) & (T.Vertice(3) - T.Vertice(1))).Magnitud / 2.0
    End Function
End Class
