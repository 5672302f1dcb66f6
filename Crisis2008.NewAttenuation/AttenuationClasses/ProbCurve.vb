Imports WELTEZO.RandomFunctions

Namespace AttenuationClasses

    ''' <summary>
    ''' Serializable, so the VariableAleatoria held in A must also be serializable for a curve to
    ''' serialize.
    ''' </summary>
    <Serializable()> Public Class ProbCurve

        'Una distribución de probabilidad
        Public X As Double               'punto X 
        Public A As VariableAleatoria   'Distribución de probabilidad en ese punto

    End Class

End Namespace
