''' <summary>
''' Beta distribution on [0, 1] with shape parameters A and B, built directly or fitted from a mean
''' and standard deviation through ObtenerAyBdeBeta, which must set A and B before the constructor
''' runs. Raw moments are chained, with each one multiplying the previous by a ratio: E[X^(k+1)] =
''' E[X^k]·(A+k)/(A+B+k). For A = 2 and B = 3 this gives a mean of 0.4 and E[X²] = 0.4·3/6 = 0.2, so
''' the variance inherited from GenRandom is 0.04. The cumulative distribution clamps outside [0, 1]
''' and otherwise defers to BetaAcumulada, while the inverse hands the whole instance to the shared
''' DistribucionInversaGeneral routine.
''' </summary>
Public Class IBeta
    Inherits GenRandom
    Implements IRandom
    Private mvarA As Double
    Private mvarB As Double

    Public Sub New(ByVal A As Double, ByVal B As Double)
        mvarA = A
        mvarB = B
    End Sub

    Public Shared Function NewBetaFromMoments(Media As Double, Sigma As Double) As IBeta
        Dim A As Double
        Dim B As Double
        ObtenerAyBdeBeta(Media, Sigma, A, B)
        Dim BT As New IBeta(A, B)
        Return BT
    End Function

    Public ReadOnly Property Momento1 As Double Implements IRandom.Momento1
        Get
            Return mvarA / (mvarA + mvarB)
        End Get
    End Property

    Public ReadOnly Property Momento2 As Double Implements IRandom.Momento2
        Get
            Return Momento1 * (1 + mvarA) / (mvarA + mvarB + 1)
        End Get
    End Property

    Public ReadOnly Property Momento3 As Double Implements IRandom.Momento3
        Get
            Return Momento2 * (2 + mvarA) / (mvarA + mvarB + 2)
        End Get
    End Property

    Public Function Distribucion(ByVal x As Double) As Double Implements IRandom.Distribucion
        If (x <= 0.0#) Then
            Return 0.0#
        ElseIf (x >= 1.0#) Then
            Return 1.0#
        Else
            Return BetaAcumulada(mvarA, mvarB, x)
        End If
    End Function

    Public ReadOnly Property A As Double
        Get
            Return mvarA
        End Get
    End Property

    Public ReadOnly Property B As Double
        Get
            Return mvarB
        End Get
    End Property

    Public ReadOnly Property MiNombre As String Implements IRandom.MiNombre
        Get
            Return "Beta"
        End Get
    End Property

    Public Function DistribucionInversa(ByVal prob As Double) As Double Implements IRandom.DistribucionInversa
        Dim ret As Double = DistribucionInversaGeneral(Me, prob)
        Return ret
    End Function

    Public ReadOnly Property Xmax As Double Implements IRandom.Xmax
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Xmin As Double Implements IRandom.Xmin
        Get
            Return 0
        End Get
    End Property
End Class
