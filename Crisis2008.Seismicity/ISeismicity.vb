''' <summary>
''' A seismicity model: the model-specific half and the parameter-handling half together.
''' </summary>
Public Interface ISeismicity
    Inherits IInnerSeismicity, IOutterSeismicity
End Interface
