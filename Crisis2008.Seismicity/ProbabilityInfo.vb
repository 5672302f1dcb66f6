''' <summary>
''' Pairs a magnitude with a ProbabilityInfo, which stores occurrence either as one Poisson rate or
''' as a non-Poisson table indexed by row and time frame. The three-argument constructor chooses the
''' form, copies the table entry by entry and records whether any entry is positive. Copia goes
''' through that constructor, so a copy shares no array with its source.
''' </summary>
Public Class MagProbs
    Public Magnitude As Double = 0.0#
    Public Probabilities As New ProbabilityInfo
End Class
<Serializable()> Public Class ProbabilityInfo
    Private mvarPoisson As Boolean = True      'Esto me ha de definir el tipo
    Private mvarDLambda As Double = 0.0#       ' Magnitud discretizada 
    Private mvarNPProbs(,) As Double
    ''' <summary>
    ''' Only a positive table entry clears this; the Poisson form does not use it.
    ''' </summary>
    Private mvarAllZero As Boolean = True

    Public Sub New()
    End Sub
    ''' <summary>
    ''' In the Poisson form NPProbs is ignored and may be Nothing; in the other form it must be a
    ''' filled two-dimensional array.
    ''' </summary>
    Public Sub New(ByVal poissonian As Boolean, ByVal DLambda As Double, ByVal NPProbs(,) As Double)
        mvarPoisson = poissonian
        If mvarPoisson Then
            mvarDLambda = DLambda
            ReDim mvarNPProbs(-1, -1)
            mvarAllZero = True
            Exit Sub
        End If
        'No Poissonian
        mvarDLambda = 0.0#
        Dim I, J As Integer
        Dim NI, NJ As Integer
        NI = UBound(NPProbs, 1)
        NJ = UBound(NPProbs, 2)
        ReDim mvarNPProbs(NI, NJ)
        For I = 0 To NI
            For J = 0 To NJ
                mvarNPProbs(I, J) = NPProbs(I, J)
                ' Zero and negative entries leave the flag set.
                If NPProbs(I, J) > 0.0 Then mvarAllZero = False
            Next J
        Next I
    End Sub
    Public ReadOnly Property AllZero() As Boolean
        Get
            If mvarPoisson Then
                ' A rate of zero or below counts as all zero.
                Return (mvarDLambda <= 0.0#)
            Else
                Return mvarAllZero
            End If
        End Get
    End Property

    Public ReadOnly Property PoissonRate() As Double
        Get
            Return Me.mvarDLambda
        End Get
    End Property
    Public ReadOnly Property NonPoissonProbabilities() As Double(,)
        Get
            Return Me.mvarNPProbs
        End Get
    End Property
    Public ReadOnly Property IsPoissonian() As Boolean
        Get
            Return mvarPoisson
        End Get
    End Property
    Public Function Copia() As ProbabilityInfo
        Return New ProbabilityInfo(mvarPoisson, mvarDLambda, mvarNPProbs)
    End Function
    Default Public ReadOnly Property EquivalentPoissonRate(ByVal numTf As Integer, ByVal TimeFrame As Double) As Double
        Get
            If mvarPoisson Then Return mvarDLambda
            'No Poissonian....
            Dim rtdo01 As Double = mvarNPProbs(0, numTf)
            ' -ln(p0)/T is the rate of a Poisson process whose chance of no event in T equals p0;
            ' for example, p(0,j)=0.9 with T=50 gives about 0.105/50 ≈ 0.0021.
            Return -Math.Log(rtdo01) / TimeFrame
        End Get
    End Property
End Class
