Imports Crisis.Geometry
Imports Crisis2008.Seismicity
Imports Crisis2008.Parametros.Interfases
Imports WELTEZO.RandomFunctions

Namespace AttenuationInterfaces
''' <summary>
''' A whole attenuation model, as the program holds it: both halves plus the members that the
''' model classes and their users reach through it.
''' </summary>
Public Interface IAttenuationModel
    Inherits IInnerAttenuationModel, IOuterAttenuationModel

    ''' <summary>
    ''' The model at its I-th tabulated period (1-based), in its original units, neither
    ''' converted nor truncated; getAcceleration interpolates between two of these.
    ''' </summary>
    Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As PointType, ByVal hypocenter As Hypocenter) As VariableAleatoria

    ''' <summary>
    ''' The truncation the model applies, as text.
    ''' </summary>
    ReadOnly Property TruncationCoefficients() As String

    ReadOnly Property Parameter(ByVal key As String) As IParameter

End Interface
End Namespace
