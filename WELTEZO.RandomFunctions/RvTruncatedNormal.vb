''' <summary>
''' Variable aleatoria Normal (Gaussiana).
''' </summary>
''' <remarks></remarks>
Public Class RvNormal
    Implements IRandom
    Private mvarMedia As Double = 0.0#
    Private mvarSigma As Double = 1.0#

    ''' <summary>
    ''' Generador de números aleatorios normal
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()

    End Sub

    ''' <summary>
    ''' Devuelve la desviacion estandar de la distribucion normal
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DesviacionEstandar() As Double Implements IRandom.DesviacionEstandar
        Get
            Return mvarSigma
        End Get
    End Property

    ''' <summary>
    ''' Devuelve la media de la distribucion normal
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Media() As Double Implements IRandom.Media
        Get
            Return mvarMedia
        End Get
    End Property

    Public ReadOnly Property MiClase As String Implements IRandom.MiClase
        Get
            Return Me.ToString
        End Get
    End Property

    ''' <summary>
    ''' Distribucion acumulada. Devuelve la probabilidad de que salga un numero menor o igual que x
    ''' </summary>
    ''' <param name="x"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Distribucion(ByVal x As Double) As Double Implements WELTEZO.RandomFunctions.IRandom.Distribucion
        Dim z As Double = (x - mvarMedia) / (mvarSigma)
        Return VariableAleatoria.FNorAc(z)
    End Function

    ''' <summary>
    ''' Dada una probabilidad (entre 0 y 1), devuelve un numero aleatorio consistente con su distribucion de probabilidades.
    ''' Como la distribucion normal no tiene inversa analítica, se utiliza un
    ''' método aproximado.
    ''' </summary>
    ''' <param name="prob"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DistribucionInversa(ByVal prob As Double) As Double Implements WELTEZO.RandomFunctions.IRandom.DistribucionInversa
        Dim z As Double = VariableAleatoria.FNorInv(prob)
        Return mvarMedia + mvarSigma * z
    End Function

    Public ReadOnly Property MiNombre As String Implements IRandom.MiNombre
        Get
            Return "Normal"
        End Get
    End Property

    Public ReadOnly Property Momento1 As Double Implements IRandom.Momento1
        Get
            Return mvarMedia
        End Get
    End Property

    Public ReadOnly Property Momento2 As Double Implements IRandom.Momento2
        Get
            ' Raw second moment E[X²] = mu² + sigma²; mean 2 and sigma 1 give 5.
            Return mvarMedia ^ 2 + mvarSigma ^ 2
        End Get
    End Property

    Public ReadOnly Property Momento3 As Double Implements IRandom.Momento3
        Get
            ' Raw third moment E[X³] = mu³ + 3*sigma²*mu; mean 2 and sigma 1 give 14.
            Return mvarMedia ^ 3 + 3 * (mvarSigma ^ 2) * mvarMedia
        End Get
    End Property

    Public ReadOnly Property ProbabilidadExcedencia(x As Double) As Double Implements IRandom.ProbabilidadExcedencia
        Get
            Return 1.0# - Me.Distribucion(x)
        End Get
    End Property

    Public ReadOnly Property RosenbluethDensity() As ProbabilityConcentration() Implements IRandom.RosenbluethDensity
        Get
            If Me.DesviacionEstandar = 0 Then
                ' With zero spread, all mass sits at the mean. Element 1 gets weight 1 at the mean
                ' and element 2 gets weight 0; element 0 is not filled.
                Dim miSalida(2) As ProbabilityConcentration
                miSalida(1) = ProbabilityConcentration.Nueva(Me.Media, 1)
                miSalida(2) = ProbabilityConcentration.Nueva(Me.Media, 0)
                Return miSalida
            Else
                ' The two-point concentration is fitted from the three raw moments, so Momento1 to
                ' Momento3 must stay raw moments, not central ones.
                Return VariableAleatoria.DosConc(Me.Momento1, Me.Momento2, Me.Momento3)
            End If
        End Get
    End Property

    Public ReadOnly Property Xmax As Double Implements IRandom.Xmax
        Get
            Return Double.PositiveInfinity
        End Get
    End Property

    Public ReadOnly Property Xmin As Double Implements IRandom.Xmin
        Get
            Return Double.NegativeInfinity
        End Get
    End Property
End Class

''' <summary>
''' Variable aleatoria Normal Truncada
''' </summary>
''' <remarks></remarks>
Public Class RvTruncatedNormal
    Inherits BaseRandom
    Implements IRandom

    Private mvarMedia As Double = 0.0#
    Private mvarSigma As Double = 1.0#
    Private mvarXmin As Double = Double.NegativeInfinity
    Private mvarXmax As Double = Double.PositiveInfinity
    Private mvarTruncadaIzquierda As Boolean = False
    Private mvarTruncadaDerecha As Boolean = False
    Private mvarPmin As Double = 0
    Private mvarPmax As Double = 1

    ''' <summary>
    ''' Genera una variable aleatoria truncada
    ''' </summary>
    ''' <param name="Media">Media de la distribución normal original</param>
    ''' <param name="Sigma">Desviación estándar de la distribución Normal original</param>
    ''' <param name="Xmin">Mínimo valor para la VA resultante (ver también Truncada izquierda)</param>
    ''' <param name="Xmax">Máximo valor para la VA resultante (ver también Truncada derecha)</param>
    ''' <remarks></remarks>
    Sub New(ByVal Media As Double, ByVal Sigma As Double, Optional ByVal Xmin As Double = Double.NegativeInfinity, Optional ByVal Xmax As Double = Double.PositiveInfinity)
        Dim z As Double
        If Xmax = Xmin Then Throw New InvalidCastException("Xmax y Xmin tienen que ser diferentes")
        If Sigma <= 0 Then Throw New InvalidCastException("Sigma tiene que ser positiva")

        mvarMedia = Media
        mvarSigma = Sigma
        ' Bounds given in reverse order are swapped instead of rejected. Equal bounds are refused
        ' above because they leave no probability mass.
        mvarXmax = Math.Max(Xmax, Xmin) 'Me aseguro que siempre mvarXmin es menor que mvarXmax
        mvarXmin = Math.Min(Xmax, Xmin)

        'Si tenemos limite por a izquierdas, calculamos el valor de la probabilidad acumulada correspondiente
        If mvarXmin <> Double.NegativeInfinity Then
            mvarTruncadaIzquierda = True
            z = (mvarXmin - Media) / Sigma
            ' Pmin and Pmax are the untruncated normal CDF at each bound. Their difference is the
            ' kept mass that every rescaling divides by. For mean 0, sigma 1 and Xmin = -1, Pmin =
            ' 0.1587.
            mvarPmin = VariableAleatoria.FNorAc(z)
        End If

        'Si tenemos limite por a derechas, calculamos el valor de la probabilidad acumulada correspondiente
        If mvarXmax <> Double.PositiveInfinity Then
            mvarTruncadaDerecha = True
            z = (mvarXmax - Media) / Sigma
            mvarPmax = VariableAleatoria.FNorAc(z)
        End If

    End Sub

    ''' <summary>
    ''' Dada una probabilidad (entre 0 y 1), devuelve un numero aleatorio consistente con su distribucion de probabilidades.
    ''' </summary>
    ''' <param name="prob"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DistribucionInversa(ByVal prob As Double) As Double Implements WELTEZO.RandomFunctions.IRandom.DistribucionInversa
        ' Maps prob linearly into the slice [Pmin, Pmax] of the untruncated normal, so the inverse
        ' stays between the bounds. With mean 0, sigma 1 and Xmin = -1, Pmin = 0.1587; prob 0.5
        ' gives pr = 0.5794 and a result of about 0.2.
        Dim pr As Double = mvarPmin + prob * (mvarPmax - mvarPmin)
        Dim z As Double = VariableAleatoria.FNorInv(pr)
        Return mvarMedia + mvarSigma * z
    End Function

    Public ReadOnly Property Momento1 As Double Implements IRandom.Momento1
        Get

            If mvarTruncadaIzquierda Or mvarTruncadaDerecha Then
                Dim pdif As Double = mvarPmax - mvarPmin
                ' Untruncated sides add nothing: their T term stays 0, and the Pmin 0 or Pmax 1
                ' defaults keep pdif equal to the mass kept between the bounds. The result is mu +
                ' sigma*(phi(zL) - phi(zU))/pdif. With Xmin = mu and no upper bound, pdif = 0.5
                ' and the mean is mu + 0.798*sigma.
                Dim C As Double = mvarSigma / System.Math.Sqrt(2 * Math.PI) / pdif


                Dim Tizq As Double = 0
                If mvarTruncadaIzquierda Then
                    Dim ZL As Double = (mvarXmin - mvarMedia) / mvarSigma
                    Tizq = Math.Exp(-0.5 * ZL ^ 2)
                End If

                'Excluimos el tramo a derechas si es necesario...
                Dim Tder As Double = 0
                If mvarTruncadaDerecha Then
                    Dim ZU As Double = (mvarXmax - mvarMedia) / mvarSigma
                    Tder = Math.Exp(-0.5 * ZU ^ 2)
                End If

                'M1...
                Return mvarMedia + C * (Tizq - Tder)

            Else
                'Aquí la función no esta truncada, así que el M1 es la media 
                Return mvarMedia
            End If
        End Get
    End Property


    Public ReadOnly Property Momento2 As Double Implements IRandom.Momento2
        Get

            If mvarTruncadaIzquierda Or mvarTruncadaDerecha Then
                Dim pdif As Double = mvarPmax - mvarPmin
                Dim C As Double = mvarSigma / System.Math.Sqrt(2 * Math.PI) / pdif
                'Excluimos el tramo a izquierdas si es necesario...
                Dim Tizq As Double = 0
                If mvarTruncadaIzquierda Then
                    Dim ZL As Double = (mvarXmin - mvarMedia) / mvarSigma
                    ' Each bound term is (2*mu + sigma*z)*exp(-z²/2), which comes from E[X²] = mu²
                    ' + 2*mu*sigma*E[Z] + sigma²*E[Z²]. For mu = 0, sigma = 1 and Xmin = 0 this
                    ' term is 0, so the half-normal keeps M2 = 1.
                    Tizq = (ZL * mvarSigma + 2 * mvarMedia) * Math.Exp(-0.5 * ZL ^ 2)
                End If

                'Excluimos el tramo a derechas si es necesario...
                Dim Tder As Double = 0
                If mvarTruncadaDerecha Then
                    Dim ZU As Double = (mvarXmax - mvarMedia) / mvarSigma
                    Tder = (ZU * mvarSigma + 2 * mvarMedia) * Math.Exp(-0.5 * ZU ^ 2)
                End If

                'M2...
                Return mvarMedia ^ 2 + mvarSigma ^ 2 + C * (Tizq - Tder)

            Else
                'Aquí la función no esta truncada, así que el M2 es el de la normal original
                Return mvarMedia ^ 2 + mvarSigma ^ 2
            End If

        End Get
    End Property

    Public ReadOnly Property Momento3 As Double Implements IRandom.Momento3
        Get
            If mvarTruncadaIzquierda Or mvarTruncadaDerecha Then
                Dim pdif As Double = mvarPmax - mvarPmin
                Dim C As Double = mvarSigma / System.Math.Sqrt(2 * Math.PI) / pdif

                'Excluimos el tramo a izquierdas si es necesario...
                Dim Tizq As Double = 0
                If mvarTruncadaIzquierda Then
                    Dim ZL As Double = (mvarXmin - mvarMedia) / mvarSigma
                    ' Bound term of the raw third moment, expanded from (mu + sigma*Z)³. For mu =
                    ' 0, sigma = 1 and Xmin = 0 the term is 2, and C*2 = 1.596, which is the
                    ' half-normal third moment.
                    Tizq = (3 * mvarMedia ^ 2 + 3 * mvarSigma * mvarMedia * ZL + 2 * mvarSigma ^ 2 + ZL ^ 2 * mvarSigma ^ 2) * _
                             Math.Exp(-0.5 * ZL ^ 2)
                End If

                'Excluimos el tramo a derechas si es necesario...
                Dim Tder As Double = 0
                If mvarTruncadaDerecha Then
                    Dim ZU As Double = (mvarXmax - mvarMedia) / mvarSigma
                    Tder = (3 * mvarMedia ^ 2 + 3 * mvarSigma * mvarMedia * ZU + 2 * mvarSigma ^ 2 + ZU ^ 2 * mvarSigma ^ 2) * _
                             Math.Exp(-0.5 * ZU ^ 2)
                End If

                'M3...
                Return mvarMedia ^ 3 + 3 * mvarSigma ^ 2 * mvarMedia + C * (Tizq - Tder)

            Else
                'Aquí la función no esta truncada, así que el M3 es el de la normal original
                Return mvarMedia ^ 3 + 3 * mvarSigma ^ 2 * mvarMedia
            End If

        End Get
    End Property

    Public ReadOnly Property MiNombre As String Implements IRandom.MiNombre
        Get
            Return "Truncated Normal"
        End Get
    End Property

    Public Function Distribucion(ByVal x As Double) As Double Implements WELTEZO.RandomFunctions.IRandom.Distribucion
        Dim z As Double
        Dim P As Double
        Dim Pnorm As Double

        'Calculamos TRANSFORMADA ESTANDAR
        If x <= mvarXmin Then Return 0
        If x >= mvarXmax Then Return 1


        z = (x - mvarMedia) / mvarSigma
        'Acumulada normal
        Pnorm = VariableAleatoria.FNorAc(z)



        'Si no esta truncada, no hay que hacer ninguna modificación de la probabilidad acumulada para obtener el
        'número aleatorio
        If Not (mvarTruncadaIzquierda Or mvarTruncadaDerecha) Then Return Pnorm
        'Si está truncada, se reescala la acumulada entre los limites
        P = (Pnorm - mvarPmin) / (mvarPmax - mvarPmin)
        'Ajustes de limites
        P = System.Math.Max(0, P)
        ' Clamping keeps rounding in the rescaled CDF from leaving [0, 1].
        P = System.Math.Min(1, P)
        Return P

    End Function

    ''' <summary>
    ''' Devuelve la probabilidad de que salga un numero mayor que X.
    ''' </summary>
    ''' <param name="x">Valor en el que se quiere calcular la excedencia</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ProbabilidadExcedencia(ByVal x As Double) As Double Implements IRandom.ProbabilidadExcedencia
        Get
            Return 1.0# - Me.Distribucion(x)
        End Get
    End Property

    ''' <summary>
    ''' Devuelve el extremo superior de la distribución 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Xmax As Double Implements IRandom.Xmax
        Get
            Return mvarXmax
        End Get
    End Property

    ''' <summary>
    ''' Devuelve el extremo inferior de la distribución
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Xmin As Double Implements IRandom.Xmin
        Get
            Return mvarXmin
        End Get
    End Property

    Public ReadOnly Property RosenbluethDensity() As ProbabilityConcentration() Implements IRandom.RosenbluethDensity
        Get
            If Me.DesviacionEstandar = 0 Then
                ' Same degenerate case as in RvNormal: all weight at the mean in element 1, none
                ' in element 2, and element 0 left unfilled.
                Dim miSalida(2) As ProbabilityConcentration
                miSalida(1) = ProbabilityConcentration.Nueva(Me.Media, 1)
                miSalida(2) = ProbabilityConcentration.Nueva(Me.Media, 0)
                Return miSalida
            Else
                Return VariableAleatoria.DosConc(Me.Momento1, Me.Momento2, Me.Momento3)
            End If
        End Get
    End Property
End Class
