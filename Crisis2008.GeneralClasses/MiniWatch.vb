''' <summary>
''' Times intervals with the system millisecond tick counter: StartWatch marks the start, then
''' StopWatch replaces the stored total with the interval while AddTime adds it on.
''' </summary>
Public Class MiniWatch
    Private mvarInitialTime As Integer = 0
    Private mvarFinalTime As Integer = 0
    Private mvarAccumulatedTime As Integer = 0
    Public Sub New()

    End Sub
    Public Sub StartWatch()
        mvarInitialTime = My.Computer.Clock.TickCount
    End Sub
    Public Sub StopWatch()
        mvarFinalTime = My.Computer.Clock.TickCount
        mvarAccumulatedTime = (mvarFinalTime - mvarInitialTime)
    End Sub
    Public Sub AddTime()
        mvarFinalTime = My.Computer.Clock.TickCount
        ' Measured from the last StartWatch, so restart before each AddTime or that span counts
        ' twice.
        mvarAccumulatedTime += (mvarFinalTime - mvarInitialTime)
    End Sub

    Public ReadOnly Property SecondsElapsed() As Double
        Get
            ' The / operator returns a Double, so 2500 ms gives 2.5.
            Return mvarAccumulatedTime / 1000
        End Get
    End Property
End Class
