Namespace DisplayParameterOptions

    ''' <summary>
    ''' What DisplayAttModel needs from each parameter editor control: the parameter's name and
    ''' edited value, its kind, its size and place in the panel, and setparameter to show the model's value.
    ''' </summary>
    Friend Interface DisplayParametersModel
        ReadOnly Property selected() As Object
        ReadOnly Property name() As String
        ReadOnly Property value() As Object
        ReadOnly Property tipo() As System.Type
        Property size() As System.Drawing.Size
        Property MinimumSize() As System.Drawing.Size
        Property Location() As System.Drawing.Point
        ReadOnly Property isboolean() As Boolean
        ReadOnly Property isenumerated() As Boolean
        ReadOnly Property isprimitive() As Boolean
        ReadOnly Property isFile() As Boolean
        Sub setparameter()
    End Interface

End Namespace
