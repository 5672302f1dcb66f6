Public Module basFuentes
    ''' <summary>
    ''' Divides a simple polygon of N vertices, in the plane of rows 1 (x) and 2 (y) of xy and of
    ''' either orientation, into Ntri = N - 2 triangles by cutting ears. ixy(1..N) holds the vertex
    ''' numbers; ixy3(1..3, K) receives the vertex numbers of triangle K.
    ''' </summary>
    Public Sub Deldivide(ByVal N As Short, ByVal ixy() As Short, ByVal xy(,) As Double, ByVal Ntri As Integer, ByVal ixy3(,) As Short)
        Dim Quedan As New List(Of Short)
        For K = 1 To N
            Quedan.Add(ixy(K))
        Next
        ' Sentido is +1 for a counter-clockwise ring and -1 for a clockwise one.
        Dim Sentido As Double = 0
        For K = 1 To N
            Sentido += Giro(xy, ixy(1), ixy(K), ixy(If(K = N, 1, K + 1)))
        Next
        Sentido = Math.Sign(Sentido)
        Dim T As Integer = 0
        Do While Quedan.Count > 3 And T < Ntri
            Dim nq As Integer = Quedan.Count
            Dim Oreja As Integer = 0
            For I = 0 To nq - 1
                If EsOreja(Quedan, I, xy, Sentido) Then
                    Oreja = I
                    Exit For
                End If
            Next
            T += 1
            ixy3(1, T) = Quedan((Oreja + nq - 1) Mod nq)
            ixy3(2, T) = Quedan(Oreja)
            ixy3(3, T) = Quedan((Oreja + 1) Mod nq)
            Quedan.RemoveAt(Oreja)
        Loop
        If Quedan.Count = 3 And T < Ntri Then
            T += 1
            ixy3(1, T) = Quedan(0)
            ixy3(2, T) = Quedan(1)
            ixy3(3, T) = Quedan(2)
        End If
    End Sub

    ''' <summary>
    ''' A vertex is an ear when its corner turns the way of the ring and no other vertex lies
    ''' inside or on its triangle.
    ''' </summary>
    Private Function EsOreja(ByVal Quedan As List(Of Short), ByVal I As Integer, ByVal xy(,) As Double, ByVal Sentido As Double) As Boolean
        Dim nq As Integer = Quedan.Count
        Dim a As Short = Quedan((I + nq - 1) Mod nq), b As Short = Quedan(I), c As Short = Quedan((I + 1) Mod nq)
        If Giro(xy, a, b, c) * Sentido <= 0 Then Return False
        For Each v In Quedan
            If v = a Or v = b Or v = c Then Continue For
            If Giro(xy, a, b, v) * Sentido >= 0 And Giro(xy, b, c, v) * Sentido >= 0 And Giro(xy, c, a, v) * Sentido >= 0 Then Return False
        Next
        Return True
    End Function

    Private Function Giro(ByVal xy(,) As Double, ByVal a As Short, ByVal b As Short, ByVal c As Short) As Double
        Return (xy(1, b) - xy(1, a)) * (xy(2, c) - xy(2, a)) - (xy(2, b) - xy(2, a)) * (xy(1, c) - xy(1, a))
    End Function
End Module
