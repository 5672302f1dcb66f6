''' <summary>
''' Geometry of one shapefile record: its points, from 1, split in parts (rings of a polygon, pieces
''' of a line). AddPoint before any StartPart opens the first part.
''' </summary>
Public Class ShapeRecord
    Private mvarPuntos As New List(Of PointType)
    Private mvarM As New List(Of Double)
    Private mvarPartes As New List(Of Integer)

    ''' <summary>
    ''' tipo is the shape type the record is built for; a file writes its records in its own type.
    ''' </summary>
    Public Sub New(ByVal tipo As TiposShape)
    End Sub

    ''' <summary>
    ''' The points added from now on make a new part.
    ''' </summary>
    Public Sub StartPart()
        mvarPartes.Add(mvarPuntos.Count)
    End Sub

    ''' <summary>
    ''' Adds a copy of P, with its measure M (kept by the shape types that have Z).
    ''' </summary>
    Public Sub AddPoint(ByVal P As PointType, Optional ByVal M As Double = 0.0)
        If mvarPartes.Count = 0 Then mvarPartes.Add(0)
        mvarPuntos.Add(New PointType(P))
        mvarM.Add(M)
    End Sub

    Public ReadOnly Property NumPoints() As Integer
        Get
            Return mvarPuntos.Count
        End Get
    End Property

    Public ReadOnly Property NumParts() As Integer
        Get
            Return mvarPartes.Count
        End Get
    End Property

    Public Function NumPointsOfPart(ByVal parte As Integer) As Integer
        Dim fin As Integer = If(parte < mvarPartes.Count, mvarPartes(parte), mvarPuntos.Count)
        Return fin - mvarPartes(parte - 1)
    End Function

    ''' <summary>
    ''' A copy of point i of part parte, both from 1; with parte 0, point i of the whole record.
    ''' </summary>
    Public Function GetPoint(ByVal i As Integer, ByVal parte As Integer) As PointType
        Return New PointType(mvarPuntos(Indice(i, parte)))
    End Function

    Private Function Indice(ByVal i As Integer, ByVal parte As Integer) As Integer
        If parte = 0 Then Return i - 1
        Return mvarPartes(parte - 1) + i - 1
    End Function

    Friend Function M(ByVal i As Integer) As Double
        Return mvarM(i - 1)
    End Function

    Friend Function PrimerPunto(ByVal parte As Integer) As Integer
        Return mvarPartes(parte - 1)
    End Function
End Class
