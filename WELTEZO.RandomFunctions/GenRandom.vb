''' <summary>
''' Shared base for the distribution classes: Media and DesviacionEstandar read the first two raw
''' moments through IRandom, so a subclass must also implement IRandom for them to work.
''' </summary>
<CLSCompliant(True)>
Public Class GenRandom
    Implements IRandomGeneral

    Public ReadOnly Property MiClase As String Implements IRandomGeneral.MiClase
        Get
            Return ToString()
        End Get
    End Property

    Public ReadOnly Property Media As Double Implements IRandomGeneral.Media
        Get
            Dim mee As IRandom = Me
            Return mee.Momento1
        End Get
    End Property

    Public ReadOnly Property DesviacionEstandar As Double Implements IRandomGeneral.DesviacionEstandar
        Get

            Dim mee As IRandom = Me
            ' Variance is E[X²] − E[X]², taken from the subclass's raw moments.
            Return Math.Sqrt(mee.Momento2 - mee.Momento1 ^ 2)

        End Get
    End Property
End Class
