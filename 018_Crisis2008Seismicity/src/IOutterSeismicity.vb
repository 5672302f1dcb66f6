Public Interface IOutterSeismicity
    Function SuperClon() As ISeismicity
    Function getParameterArray() As ArrayList
    ''' <summary>
    ''' New values are passed keyed by parameter name.
    ''' </summary>
    Sub SetParameters(ByVal datFilePath As String, ByVal newParameters As Hashtable)
    ReadOnly Property MyClassName() As String
End Interface
