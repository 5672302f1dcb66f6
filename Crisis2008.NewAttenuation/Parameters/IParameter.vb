' Minimal view of a named parameter whose value may be unset.
Namespace Parameters
Public Interface IParameter
    ReadOnly Property Name() As String
    Function getParameterClass() As IParameterClass
    Property Value() As Object
    Function hasBeenSet() As Boolean
End Interface
End Namespace
