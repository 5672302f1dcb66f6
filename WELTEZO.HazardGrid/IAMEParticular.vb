''' <summary>
''' Pairs opening an AME file for reading with closing it, for each concrete AME format.
''' </summary>
<CLSCompliant(True)>
Public Interface IAMEParticular
    ''' <summary>
    ''' AMELineal returns False for a missing file and rethrows header-read errors.
    ''' </summary>
    Function OpenRead(ByVal Archivo As String) As Boolean
    Sub Close()

End Interface
