''' <summary>
''' Normal distribution with mean Media and standard deviation Sigma, optionally truncated at either
''' or both ends. The constructor caches Φ at each finite standardized bound in Pmin and Pmax, which
''' otherwise stay 0 and 1. The cumulative distribution, its inverse and the moments all renormalize
''' by the retained mass Pmax − Pmin. The moments use closed forms of the truncated normal, where
''' each finite bound contributes a polynomial factor times exp(−z²/2) and an open side contributes
''' nothing. With no truncation they fall back to μ, μ² + σ² and μ³ + 3σ²μ.
''' </summary>
Public Class INormal
    Inherits GenRandom
    Implements IRandom
    Private mvarMedia As Double = 0 ' Media
    Private mvarSigma As Double = 1 ' Desviación
    Private mvarXmin As Double = Double.NegativeInfinity
    Private mvarXmax As Double = Double.PositiveInfinity
    Private mvarTruncadaIzquierda As Boolean = False
    Private mvarTruncadaDerecha As Boolean = False
    Private mvarPmin As Double = 0
    Private mvarPmax As Double = 1

    Public Sub New(ByVal Media As Double, ByVal Sigma As Double, Optional Xmin As Double = Double.NegativeInfinity, Optional Xmax As Double = Double.PositiveInfinity)
        ' Equal bounds are rejected because Pmax − Pmin would be zero. The bounds are then ordered
        ' but not clamped, since the normal covers the whole real line.
        If Xmax = Xmin Then Throw New InvalidCastException("Xmax y Xmin tienen que ser diferentes")
        If Sigma <= 0 Then Throw New InvalidCastException("Sigma tiene que ser positiva")
        mvarMedia = Media
        mvarSigma = Sigma
        mvarXmax = Math.Max(Xmax, Xmin)
        mvarXmin = Math.Min(Xmax, Xmin)
        ' Pmin is Φ((Xmin − μ)/σ); for μ = 0, σ = 1 and Xmin = 0 it is 0.5, and Pmax stays 1.
        If (Not mvarXmin = Double.NegativeInfinity) Then
            mvarTruncadaIzquierda = True
            Dim ORE As Double = (mvarXmin - Media) / Sigma
            mvarPmin = FNorAc(ORE)
        End If
        If (Not mvarXmax = Double.PositiveInfinity) Then
            mvarTruncadaDerecha = True
            Dim ORE As Double = (mvarXmax - Media) / Sigma
            mvarPmax = FNorAc(ORE)
        End If

    End Sub

    Public Function DistribucionInversa(ByVal prob As Double) As Double Implements IRandom.DistribucionInversa
        ' Maps prob into [Pmin, Pmax] and inverts the standard normal. In the half-normal case
        ' above, prob 0.5 gives PP = 0.75, UD ≈ 0.674 and the median 0.674.
        Dim PP As Double = mvarPmin + prob * (mvarPmax - mvarPmin)
        Dim UD As Double = FNorInv(PP)
        Return Me.mvarMedia + Me.mvarSigma * UD
    End Function

    Public ReadOnly Property Momento1 As Double Implements IRandom.Momento1
        Get
            If (mvarTruncadaIzquierda Or mvarTruncadaDerecha) Then
                Dim V2 As Double = mvarPmax - mvarPmin
                ' V1 is σ/(√(2π)·Z) with Z = Pmax − Pmin, so V1·exp(−z²/2) is σ·φ(z)/Z and the
                ' mean is μ + σ(φ(α) − φ(β))/Z. For the half-normal, V1 ≈ 0.798, IZ = 1 and DE =
                ' 0, giving √(2/π) ≈ 0.798.
                Dim V1 As Double = mvarSigma / Math.Sqrt(2 * Math.PI) / V2
                Dim IZ As Double = 0
                If (mvarTruncadaIzquierda) Then
                    Dim ZX As Double = (mvarXmin - mvarMedia) / mvarSigma
                    IZ = Math.Exp(-0.5 * ZX ^ 2)
                End If
                Dim DE As Double = 0
                If (mvarTruncadaDerecha) Then
                    Dim ZX As Double = (mvarXmax - mvarMedia) / mvarSigma
                    DE = Math.Exp(-0.5 * ZX ^ 2)
                End If
                Return mvarMedia + V1 * (IZ - DE)
            Else
                Return mvarMedia
            End If
        End Get
    End Property

    Public ReadOnly Property Momento2 As Double Implements IRandom.Momento2
        Get
            If (mvarTruncadaIzquierda Or mvarTruncadaDerecha) Then
                Dim V2 As Double = mvarPmax - mvarPmin
                Dim V1 As Double = mvarSigma / Math.Sqrt(2 * Math.PI) / V2
                Dim IZ As Double = 0
                If (mvarTruncadaIzquierda) Then
                    Dim ZX As Double = (mvarXmin - mvarMedia) / mvarSigma
                    ' ZX·σ + 2μ equals the bound plus μ. For the half-normal, ZX = 0 and μ = 0
                    ' make this term 0, leaving E[X²] = 1.
                    IZ = (ZX * mvarSigma + 2 * mvarMedia) * Math.Exp(-0.5 * ZX ^ 2)
                End If
                Dim DE As Double = 0
                If (mvarTruncadaDerecha) Then
                    Dim ZX As Double = (mvarXmax - mvarMedia) / mvarSigma
                    DE = (ZX * mvarSigma + 2 * mvarMedia) * Math.Exp(-0.5 * ZX ^ 2)
                End If
                Return mvarMedia ^ 2 + mvarSigma ^ 2 + V1 * (IZ - DE)
            Else
                Return mvarMedia ^ 2 + mvarSigma ^ 2
            End If
        End Get
    End Property

    Public ReadOnly Property Momento3 As Double Implements IRandom.Momento3
        Get
            If (mvarTruncadaIzquierda Or mvarTruncadaDerecha) Then
                Dim V2 As Double = mvarPmax - mvarPmin
                Dim V1 As Double = mvarSigma / Math.Sqrt(2 * Math.PI) / V2
                Dim IZ As Double = 0
                If (mvarTruncadaIzquierda) Then
                    Dim ZX As Double = (mvarXmin - mvarMedia) / mvarSigma
                    ' For the half-normal this factor is 2σ² = 2, so E[X³] = 0.798·2 ≈ 1.596.
                    IZ = (3 * mvarMedia ^ 2 + 3 * mvarSigma * mvarMedia * ZX + 2 * mvarSigma ^ 2 + ZX ^ 2 * mvarSigma ^ 2) * Math.Exp(-0.5 * ZX ^ 2)
                End If
                Dim DE As Double = 0
                If (mvarTruncadaDerecha) Then
                    Dim ZX As Double = (mvarXmax - mvarMedia) / mvarSigma
                    DE = (3 * mvarMedia ^ 2 + 3 * mvarSigma * mvarMedia * ZX + 2 * mvarSigma ^ 2 + ZX ^ 2 * mvarSigma ^ 2) * Math.Exp(-0.5 * ZX ^ 2)
                End If
                Return mvarMedia ^ 3 + 3 * mvarSigma ^ 2 * mvarMedia + V1 * (IZ - DE)
            Else
                Return mvarMedia ^ 3 + 3 * mvarSigma ^ 2 * mvarMedia
            End If
        End Get
    End Property

    Public ReadOnly Property MiNombre As String Implements IRandom.MiNombre
        Get
            Return "Normal"
        End Get
    End Property

    Public Function Distribucion(ByVal x As Double) As Double Implements IRandom.Distribucion
        If (x <= Me.mvarXmin) Then
            Return 0.0#
        ElseIf (x >= mvarXmax) Then
            Return 1.0#
        Else
            Dim VX As Double = (x - mvarMedia) / mvarSigma
            Dim Valor As Double = FNorAc(VX)
            ' Without truncation Φ is returned directly; otherwise the value is rescaled by the
            ' retained mass and clamped to [0, 1] against rounding.
            If Not (mvarTruncadaDerecha Or mvarTruncadaIzquierda) Then Return Valor
            Dim VR As Double = ((Valor - mvarPmin) / (mvarPmax - mvarPmin))
            VR = Math.Max(0, VR)
            VR = Math.Min(1, VR)
            Return VR
        End If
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
