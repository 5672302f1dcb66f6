''' <summary>
''' Gamma distribution with shape a and rate r, optionally truncated to [Xmin, Xmax] within the
''' non-negative axis. The constructor validates the parameters and normalizes the bounds. For each
''' finite bound it caches the cumulative gamma at r times that bound for shapes a through a+3.
''' Distribucion rescales the untruncated value GammaAcumulada(r·x, a) between the cached shape-a
''' values. Each k-th moment multiplies the untruncated moment a(a+1)…(a+k−1)/r^k by the shape-(a+k)
''' probability inside the bounds, divided by the shape-a probability inside them. The inverse goes
''' through the shared DistribucionInversaGeneral routine.
''' </summary>
Public Class IGamma
    Inherits GenRandom
    Implements IRandom
    Private mvarR As Double = 1
    Private mvarA As Double = 1
    Private mvarXmax As Double = Double.PositiveInfinity
    Private mvarXmin As Double = 0
    Private mvarTruncadaIzquierda As Boolean = False
    Private mvarTruncadaDerecha As Boolean = False
    ''' <summary>
    ''' Cached cumulative values at r·Xmin for shapes a, a+1, a+2 and a+3; they stay 0 without left
    ''' truncation, so they drop out of every ratio.
    ''' </summary>
    Private mvarPmin0 As Double = 0
    Private mvarPmin1 As Double = 0
    Private mvarPmin2 As Double = 0
    Private mvarPmin3 As Double = 0
    ''' <summary>
    ''' Cached cumulative values at r·Xmax for the same four shapes; they stay 1 without right
    ''' truncation, so untruncated moments reduce to a/r, a(a+1)/r² and a(a+1)(a+2)/r³.
    ''' </summary>
    Private mvarPmax0 As Double = 1
    Private mvarPmax1 As Double = 1
    Private mvarPmax2 As Double = 1
    Private mvarPmax3 As Double = 1

    Public Sub New(ByVal a As Double, ByVal r As Double, Optional Xmin As Double = 0, Optional Xmax As Double = Double.PositiveInfinity)
        ' All three checks throw InvalidCastException; equal bounds would leave a zero-width range
        ' and a zero denominator Pmax0 − Pmin0 in the moments.
        If Xmax = Xmin Then Throw New InvalidCastException("Xmax y Xmin tienen que ser diferentes")
        If a <= 0 Then Throw New InvalidCastException("a tiene que ser positiva")
        If r <= 0 Then Throw New InvalidCastException("r tiene que ser positiva")
        ' Negative bounds are lifted to 0, the start of the gamma support, and the assignments
        ' below put the pair in order, so Xmin = 5 and Xmax = 2 give the range [2, 5].
        Xmin = Math.Max(Xmin, 0)
        Xmax = Math.Max(Xmax, 0)
        mvarA = a
        mvarR = r
        mvarXmax = Math.Max(Xmax, Xmin)
        mvarXmin = Math.Min(Xmax, Xmin)

        mvarTruncadaIzquierda = False
        ' Left truncation is switched on only when the lower bound ends up above 0.
        If (Not mvarXmin = 0) Then
            mvarTruncadaIzquierda = True
            Dim PP As Double = r * mvarXmin
            mvarPmin0 = GammaAcumulada(PP, a)
            mvarPmin1 = GammaAcumulada(PP, a + 1)
            mvarPmin2 = GammaAcumulada(PP, a + 2)
            mvarPmin3 = GammaAcumulada(PP, a + 3)
        End If

        If (Not mvarXmax = Double.PositiveInfinity) Then
            mvarTruncadaDerecha = True
            Dim PP As Double = r * mvarXmax
            mvarPmax0 = GammaAcumulada(PP, a)
            mvarPmax1 = GammaAcumulada(PP, a + 1)
            mvarPmax2 = GammaAcumulada(PP, a + 2)
            mvarPmax3 = GammaAcumulada(PP, a + 3)
        End If

    End Sub


    ''' <summary>
    ''' This method is not Shared, so it needs an existing instance. Mean a/r and variance a/r² give
    ''' a = (m/σ)² and r = m/σ²; for m = 4 and σ = 2 that is a = 4 and r = 1.
    ''' </summary>
    Public Function GetNewGammaFromMoments(ByVal Media As Double, ByVal Sigma As Double) As IGamma
        If Sigma <= 0 Then Throw New InvalidCastException("Sigma tiene que ser positiva")
        If Media <= 0 Then Throw New InvalidCastException("La media tiene que ser positiva")
        Dim an As Double = ((Media / Sigma) ^ 2)
        Dim rn As Double = Media / Sigma ^ 2
        Return New IGamma(an, rn, 0, Double.PositiveInfinity)
    End Function

    Public Function Distribucion(ByVal x As Double) As Double Implements IRandom.Distribucion
        If (x <= mvarXmin) Then
            Return 0.0#
        ElseIf (x >= mvarXmax) Then
            Return 1.0#
        Else
            Dim RX As Double = mvarR * x
            Dim Dd As Double = GammaAcumulada(RX, mvarA)

            If Not (mvarTruncadaDerecha Or mvarTruncadaIzquierda) Then Return Dd
            ' In the truncated case the result is (F(x) − F(Xmin)) / (F(Xmax) − F(Xmin)), clamped
            ' to [0, 1] against rounding.
            Dim VR As Double = ((Dd - mvarPmin0) / (mvarPmax0 - mvarPmin0))
            VR = Math.Max(0, VR)
            VR = Math.Min(1, VR)
            Return VR
        End If
    End Function

    Public Function DistribucionInversa(ByVal prob As Double) As Double Implements IRandom.DistribucionInversa
        Dim ret As Double = DistribucionInversaGeneral(Me, prob)
        Return ret
    End Function

    Public ReadOnly Property MiNombre As String Implements IRandom.MiNombre
        Get
            Return "Gamma"
        End Get
    End Property

    Public ReadOnly Property Momento1 As Double Implements IRandom.Momento1
        Get
            Return mvarA / mvarR * (mvarPmax1 - mvarPmin1) / (mvarPmax0 - mvarPmin0)
        End Get
    End Property

    Public ReadOnly Property Momento2 As Double Implements IRandom.Momento2
        Get
            Return mvarA * (mvarA + 1) / mvarR ^ 2 * (mvarPmax2 - mvarPmin2) / (mvarPmax0 - mvarPmin0)
        End Get
    End Property

    Public ReadOnly Property Momento3 As Double Implements IRandom.Momento3
        Get
            Return mvarA * (mvarA + 1) * (mvarA + 2) / mvarR ^ 3 * (mvarPmax3 - mvarPmin3) / (mvarPmax0 - mvarPmin0)
        End Get
    End Property

    Public ReadOnly Property Xmax As Double Implements IRandom.Xmax
        Get
            Return Me.mvarXmax
        End Get
    End Property

    Public ReadOnly Property Xmin As Double Implements IRandom.Xmin
        Get
            Return Me.mvarXmin
        End Get
    End Property
End Class
