''' <summary>
''' Point or vector in 3-D: x, y in degrees (longitude, latitude) or km, z in km.
''' </summary>
<Serializable(), CLSCompliant(True)> _
Public Class PointType
    Public x As Double
    Public y As Double
    Public z As Double

    ''' <summary>
    ''' Km per degree of a great circle (Earth radius 6371 km).
    ''' </summary>
    Private Const KmPorGrado As Double = 111.19

    Public Sub New()
    End Sub

    Public Sub New(ByVal P As PointType)
        IgualaCon(P)
    End Sub

    Public Sub New(ByVal newX As Double, ByVal newY As Double, Optional ByVal newZ As Double = 0)
        x = newX : y = newY : z = newZ
    End Sub

    Public Shared ReadOnly Property PuntoNulo() As PointType
        Get
            Return New PointType(0, 0, 0)
        End Get
    End Property

    Public Sub IgualaCon(ByVal P As PointType)
        x = P.x : y = P.y : z = P.z
    End Sub

#Region "Operators"
    Public Shared Operator +(ByVal P1 As PointType, ByVal P2 As PointType) As PointType
        Return New PointType(P1.x + P2.x, P1.y + P2.y, P1.z + P2.z)
    End Operator

    Public Shared Operator -(ByVal P1 As PointType, ByVal P2 As PointType) As PointType
        Return New PointType(P1.x - P2.x, P1.y - P2.y, P1.z - P2.z)
    End Operator

    Public Shared Operator *(ByVal P As PointType, ByVal k As Double) As PointType
        Return New PointType(P.x * k, P.y * k, P.z * k)
    End Operator

    Public Shared Operator /(ByVal P As PointType, ByVal k As Double) As PointType
        Return New PointType(P.x / k, P.y / k, P.z / k)
    End Operator

    ''' <summary>
    ''' Cross product P1 x P2.
    ''' </summary>
    Public Shared Operator &(ByVal P1 As PointType, ByVal P2 As PointType) As PointType
        Return New PointType(P1.y * P2.z - P1.z * P2.y, P1.z * P2.x - P1.x * P2.z, P1.x * P2.y - P1.y * P2.x)
    End Operator

    Public Shared Operator =(ByVal P1 As PointType, ByVal P2 As PointType) As Boolean
        Return P1.x = P2.x And P1.y = P2.y And P1.z = P2.z
    End Operator

    Public Shared Operator <>(ByVal P1 As PointType, ByVal P2 As PointType) As Boolean
        Return Not P1 = P2
    End Operator
#End Region

    Public Function Dot(ByVal P As PointType) As Double
        Return x * P.x + y * P.y + z * P.z
    End Function

    Public Function Magnitud() As Double
        Return Math.Sqrt(Dot(Me))
    End Function

    ''' <summary>
    ''' Unit vector of the same direction; this point is left unchanged.
    ''' </summary>
    Public Function Normaliza() As PointType
        Return Me / Magnitud()
    End Function

    ''' <summary>
    ''' Coordinates in the base ex, ey, ez (orthonormal): the dot products with each axis.
    ''' </summary>
    Public Function Rota(ByVal ex As PointType, ByVal ey As PointType, ByVal ez As PointType) As PointType
        Return New PointType(Dot(ex), Dot(ey), Dot(ez))
    End Function

    ''' <summary>
    ''' Inverse of Rota: x ex + y ey + z ez.
    ''' </summary>
    Public Function AntiRota(ByVal ex As PointType, ByVal ey As PointType, ByVal ez As PointType) As PointType
        Return ex * x + ey * y + ez * z
    End Function

    ''' <summary>
    ''' Km coordinates relative to P0 (degrees): equirectangular projection with the scale of
    ''' longitude at the latitude of P0. z is kept.
    ''' </summary>
    Public Function KiloNormaliza(ByVal P0 As PointType) As PointType
        Return New PointType((x - P0.x) * KmPorGrado * Math.Cos(P0.y * Math.PI / 180.0), (y - P0.y) * KmPorGrado, z)
    End Function

    ''' <summary>
    ''' Inverse of KiloNormaliza: degrees from km coordinates relative to P0.
    ''' </summary>
    Public Function DesKiloNormaliza(ByVal P0 As PointType) As PointType
        Return New PointType(x / (KmPorGrado * Math.Cos(P0.y * Math.PI / 180.0)) + P0.x, y / KmPorGrado + P0.y, z)
    End Function

    ''' <summary>
    ''' Distance to the closest point of the segment, which is returned in PClose.
    ''' </summary>
    Public Function MinDistToSegment(ByVal S As Segmento, ByRef PClose As PointType) As Double
        Dim d As PointType = S.Vertice(2) - S.Vertice(1)
        Dim L2 As Double = d.Dot(d)
        Dim t As Double = 0
        If L2 > 0 Then t = Math.Max(0.0, Math.Min(1.0, (Me - S.Vertice(1)).Dot(d) / L2))
        PClose = S.Vertice(1) + d * t
        Return (Me - PClose).Magnitud
    End Function

    ''' <summary>
    ''' Unit vectors of the plane normal to this vector: 1 horizontal (strike), 2 = 3 x 1 and 3 the
    ''' normal. A vertical normal gives the x, y, z axes.
    ''' </summary>
    Public Function GetUnitVectorsFromNormal() As Triangulo
        Dim n As PointType = Normaliza()
        Dim e1 As New PointType(-n.y, n.x, 0)
        If e1.Magnitud = 0 Then e1 = New PointType(1, 0, 0) Else e1 = e1.Normaliza
        Return Triangulo.LlenaConVertices(e1, n & e1, n)
    End Function
End Class
