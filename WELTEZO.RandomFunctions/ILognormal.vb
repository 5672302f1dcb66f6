''' <summary>
''' Lognormal distribution given by its median and by Sln, the standard deviation of ln X,
''' optionally truncated to a range of non-negative values. For each finite bound the constructor
''' caches the standard normal cumulative FNorAc at the standardized log bound z and at z − Sln, z −
''' 2·Sln and z − 3·Sln. The k-th moment is median^k·exp(k²·Sln²/2) times (Φ(zmax − k·Sln) − Φ(zmin
''' − k·Sln)) / (Φ(zmax) − Φ(zmin)). Both the cumulative distribution and its closed-form inverse
''' rescale between the two cached zero-shift values.
''' </summary>
Public Class ILognormal
    Inherits GenRandom
    Implements IRandom
    Private mvarMedian As Double = 0 ' Median
    Private mvarSln As Double = 0
    Private mvarXmin As Double = 0
    Private mvarXmax As Double = Double.PositiveInfinity
    Private mvarTruncadaIzquierda As Boolean = False
    Private mvarTruncadaDerecha As Boolean = False
    Private mvarPmin0 As Double = 0
    Private mvarPmin1 As Double = 0
    Private mvarPmin2 As Double = 0
    Private mvarPmin3 As Double = 0
    Private mvarPmax0 As Double = 1
    Private mvarPmax1 As Double = 1
    Private mvarPmax2 As Double = 1
    Private mvarPmax3 As Double = 1

    Public Sub New(ByVal Mediana As Double, ByVal Sln As Double, Optional Xmin As Double = 0, Optional Xmax As Double = Double.PositiveInfinity)
        If Xmax = Xmin Then Throw New InvalidCastException("Xmax y Xmin tienen que ser diferentes")
        If Sln <= 0 Then Throw New InvalidCastException("Sln tiene que ser positiva")
        If Mediana <= 0 Then Throw New InvalidCastException("La mediana tiene que ser positiva")

        ' Negative bounds become 0 and the pair is then ordered. A lower bound of 0 means no left
        ' truncation, which also avoids taking the log of 0.
        Xmin = Math.Max(Xmin, 0)
        Xmax = Math.Max(Xmax, 0)
        mvarMedian = Mediana
        mvarSln = Sln
        mvarXmax = Math.Max(Xmax, Xmin)
        mvarXmin = Math.Min(Xmax, Xmin)

        mvarTruncadaIzquierda = False
        If (Not mvarXmin = 0) Then
            mvarTruncadaIzquierda = True
            ' Standardized log bound: median 1, Sln 0.5 and Xmin = e^−1 give z = −2.
            Dim PP As Double = Math.Log(mvarXmin / Mediana) / Sln
            mvarPmin0 = FNorAc(PP)
            mvarPmin1 = FNorAc(PP - Sln)
            mvarPmin2 = FNorAc(PP - 2 * Sln)
            mvarPmin3 = FNorAc(PP - 3 * Sln)
        End If

        If (Not mvarXmax = Double.PositiveInfinity) Then
            mvarTruncadaDerecha = True
            Dim PP As Double = Math.Log(mvarXmax / Mediana) / Sln
            mvarPmax0 = FNorAc(PP)
            mvarPmax1 = FNorAc(PP - Sln)
            mvarPmax2 = FNorAc(PP - 2 * Sln)
            mvarPmax3 = FNorAc(PP - 3 * Sln)
        End If

    End Sub

    Public ReadOnly Property Momento1 As Double Implements IRandom.Momento1
        Get
            ' Without truncation the ratio is 1 and the mean is median·exp(Sln²/2), about 1.133
            ' for median 1 and Sln 0.5.
            Return mvarMedian * Math.Exp(mvarSln * mvarSln / 2.0#) * (mvarPmax1 - mvarPmin1) / (mvarPmax0 - mvarPmin0)
        End Get
    End Property

    Public ReadOnly Property Momento2 As Double Implements IRandom.Momento2
        Get
            Return Math.Exp(2.0# * mvarSln * mvarSln) * mvarMedian * mvarMedian * (mvarPmax2 - mvarPmin2) / (mvarPmax0 - mvarPmin0)
        End Get
    End Property

    Public ReadOnly Property Momento3 As Double Implements IRandom.Momento3
        Get
            Return Math.Exp(9.0# * mvarSln * mvarSln / 2.0#) * mvarMedian * mvarMedian * mvarMedian * (mvarPmax3 - mvarPmin3) / (mvarPmax0 - mvarPmin0)
        End Get
    End Property

    Public ReadOnly Property MiNombre As String Implements IRandom.MiNombre
        Get
            Return "Lognormal"
        End Get
    End Property

    Public Function Distribucion(ByVal x As Double) As Double Implements IRandom.Distribucion
        If (x <= mvarXmin) Then
            Return 0.0#
        ElseIf (x >= mvarXmax) Then
            Return 1.0#
        Else
            Dim VX As Double = Math.Log(x / mvarMedian) / mvarSln
            Dim Valor As Double = FNorAc(VX)
            If Not (mvarTruncadaDerecha Or mvarTruncadaIzquierda) Then Return Valor
            ' Same rescaling and clamping as the truncated gamma; Pmin0 and Pmax0 stay 0 and 1 on
            ' an open side.
            Dim VR As Double = ((Valor - mvarPmin0) / (mvarPmax0 - mvarPmin0))
            VR = Math.Max(0, VR)
            VR = Math.Min(1, VR)
            Return VR
        End If
    End Function

    Public Function DistribucionInversa(ByVal prob As Double) As Double Implements IRandom.DistribucionInversa
        ' Maps prob into the slice [Pmin0, Pmax0] of the untruncated normal cumulative before
        ' inverting, so the result falls within the bounds; without truncation, prob 0.5 returns
        ' the median.
        Dim PP As Double = mvarPmin0 + prob * (mvarPmax0 - mvarPmin0)
        Dim UD As Double = FNorInv(PP)
        Return mvarMedian * Math.Exp(mvarSln * UD)
    End Function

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
