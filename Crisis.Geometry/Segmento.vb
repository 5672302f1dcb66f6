''' <summary>
''' Segment between two points, vertices 1 and 2.
''' </summary>
<Serializable(), CLSCompliant(True)> _
Public Class Segmento
    Private V1 As New PointType
    Private V2 As New PointType

    Public Sub New()
    End Sub

    Public Sub New(ByVal newV1 As PointType, ByVal newV2 As PointType)
        V1.IgualaCon(newV1)
        V2.IgualaCon(newV2)
    End Sub

    ''' <summary>
    ''' Indices are 1 and 2. Any other index returns Nothing.
    ''' </summary>
    Public ReadOnly Property Vertice(ByVal index As Integer) As PointType
        Get
            Select Case index
                Case 1
                    Return V1
                Case 2
                    Return V2
            End Select
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Centroide() As PointType
        Get
            Return (V1 + V2) / 2.0
        End Get
    End Property

    ''' <summary>
    ''' With CoordenadasEnGrados, the vertices are taken through KiloNormaliza with V1 as reference.
    ''' </summary>
    Public ReadOnly Property Length(Optional ByVal CoordenadasEnGrados As Boolean = False) As Double
        Get
            If CoordenadasEnGrados Then Return V2.KiloNormaliza(V1).Magnitud
            Return (V2 - V1).Magnitud
        End Get
    End Property

    Public Function MinDistToSite(ByVal Sitio As PointType, ByRef Pcloser As PointType) As Double
        Return Sitio.MinDistToSegment(Me, Pcloser)
    End Function

    ''' <summary>
    ''' The two vertices relative to the midpoint, and PuntoNulo (see Triangulo.SacaVectoresSegmento).
    ''' </summary>
    Public Function SacaVectoresUnitarios() As Triangulo
        Return Triangulo.LlenaConVertices(V1, V2, PointType.PuntoNulo).SacaVectoresSegmento
    End Function

    ''' <summary>
    ''' True if the segments cross in plan (x, y). Touching at an end, as adjacent sides of a
    ''' polygon do, is no crossing.
    ''' </summary>
    Public Shared Function TheseSegmentsCross(ByVal S1 As Segmento, ByVal S2 As Segmento) As Boolean
        Dim d1 As Double = Giro(S1.V1, S1.V2, S2.V1)
        Dim d2 As Double = Giro(S1.V1, S1.V2, S2.V2)
        Dim d3 As Double = Giro(S2.V1, S2.V2, S1.V1)
        Dim d4 As Double = Giro(S2.V1, S2.V2, S1.V2)
        Return d1 * d2 < 0 And d3 * d4 < 0
    End Function

    Private Shared Function Giro(ByVal A As PointType, ByVal B As PointType, ByVal C As PointType) As Double
        Return (B.x - A.x) * (C.y - A.y) - (B.y - A.y) * (C.x - A.x)
    End Function
End Class
