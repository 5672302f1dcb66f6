Public Interface IOutterSeismicity
    Function SuperClon() As ISeismicity
    Function getParameterArray() As ArrayList
    ''' <summary>
    ''' New values are passed keyed by parameter name.
    ''' </summary>
    Sub SetParameters(ByVal datFilePath As String, ByVal newParameters As Hashtable)
    ReadOnly Property MyClassName() As String
    ReadOnly Property Parameter(ByVal key As String) As Crisis2008.Parametros.Interfases.IParameter
    ''' <summary>
    ''' Model data that are not parameters, by name (e.g. NumSources, Magnitudes, GrHeader).
    ''' </summary>
    Function GetSeismicityParameter(ByVal name As String) As Object
End Interface
