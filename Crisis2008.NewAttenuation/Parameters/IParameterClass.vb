' Describes a parameter's kind through boolean tests, and exposes its limits, options and file
' extensions and a check for candidate values.
Namespace Parameters
Public Interface IParameterClass

    Function DefaultExtensions() As ArrayList
    Function isDate() As Boolean
    Function isBoolean() As Boolean
    Function isEnumerated() As Boolean
    Function isPrimitive() As Boolean
    Function isStrEnumerated() As Boolean
    Function isFile() As Boolean

    Function getOptions() As Hashtable
    Function getLowerLimit() As Object
    Function getUpperLimit() As Object

    ''' <summary>
    ''' exceptionOnError chooses throwing over returning False.
    ''' </summary>
    Function isValidValue(ByVal value As Object, ByVal exceptionOnError As Boolean) As Boolean

End Interface
End Namespace
