' Holds a start and end index with their matching periods, and reports whether both ends fall on
' the same index.
Namespace AttenuationClasses
    Public Class ResTInter
        Public InitialIndex As Integer = 0
        Public FinalIndex As Integer = 0
        Public InitialPeriod As Double = 0
        Public FinalPeriod As Double = 0
        Public Sub New(ByVal Kini As Integer, ByVal Kfin As Integer, ByVal Tini As Double, ByVal Tfin As Double)
            InitialIndex = Kini
            FinalIndex = Kfin
            InitialPeriod = Tini
            FinalPeriod = Tfin
        End Sub
        Public ReadOnly Property EqualPeriods() As Boolean
            Get
                ' Only the indices are compared, not the periods, so Kini=3 and Kfin=3 gives True
                ' even when Tini and Tfin differ.
                If InitialIndex = FinalIndex Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property
    End Class

End Namespace
