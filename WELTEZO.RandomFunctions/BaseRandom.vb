' Gives the distribution classes their mean and standard deviation by viewing the object as
' IRandom and reading its raw moments, so each subclass must also implement IRandom.
Imports System.Math
<CLSCompliant(True)> Public Class BaseRandom
    Implements IRandomGeneral

    ''CLSCompliant. Return the name of the class
    Public ReadOnly Property MiClase() As String Implements IRandomGeneral.MiClase
        Get
            Return Me.ToString()
        End Get
    End Property
    Public ReadOnly Property Media() As Double Implements IRandomGeneral.Media
        Get
            Dim RV As IRandom = Me
            Return RV.Momento1
        End Get
    End Property

    Public ReadOnly Property DesviacionEstandar() As Double Implements IRandomGeneral.DesviacionEstandar
        Get
            Dim RV As IRandom = Me
            ' Variance is E[X²] minus E[X]²; moments 0.5 and 0.3 give sqrt(0.05) ≈ 0.224.
            Return Math.Sqrt(RV.Momento2 - (RV.Momento1 ^ 2))
        End Get
    End Property
End Class
