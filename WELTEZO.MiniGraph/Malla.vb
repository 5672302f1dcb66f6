Imports WELTEZO.FileTypes
Imports Crisis.Graph2

''' <summary>
''' A grid painted inside a MiniGRAPH: each of its Nx by Ny values fills an equal cell of the grid's
''' extent, coloured by colores on the scale from the grid's Zlo to its Zhi.
''' </summary>
Public Class Malla
    Friend mvarGrid As ModGRN
    Friend mvarColores As ColorStructure

    Public Sub New(ByVal grid As ModGRN, ByVal colores As ColorStructure)
        mvarGrid = grid
        mvarColores = colores
    End Sub
End Class
