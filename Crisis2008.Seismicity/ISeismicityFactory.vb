''' <summary>
''' Creates seismicity model objects from a full type name, allowing only the names in a fixed
''' registry, and holds two shared scaling constants. The shared constructor fills the registry
''' before any shared member is used. getSeismicityFromName reports failures through msg and returns
''' Nothing instead of throwing.
''' </summary>
<Serializable()> _
Public Class ISeismicityFactory

    ''' <summary>
    '''  scaling constants for M in  LN units 
    '''  Wells and CocckeliAsperities (only interface events)
    ''' </summary>
    Public Shared CteC As Double = 1.1220184543019652E+16
    ''' <summary>
    ''' In Log units
    ''' </summary>
    Public Shared CteD As Double = 1.5 * Math.Log(10)
    ''' <summary>
    ''' Keys are full type names and values are the assembly names passed to Activator. Add throws
    ''' on a duplicate key.
    ''' </summary>
    Public Shared ClasesIncluidas As New Hashtable
    Shared Sub New()
        ClasesIncluidas.Clear()
        ClasesIncluidas.Add("Crisis2008.Seismicity.ModifiedGR", "Crisis2008.Seismicity")
        ClasesIncluidas.Add("Crisis2008.Seismicity.CharacteristicEarthquake", "Crisis2008.Seismicity")
        ClasesIncluidas.Add("Crisis2008.Seismicity.GeneralizedNP", "Crisis2008.Seismicity")
        ClasesIncluidas.Add("Crisis2008.Seismicity.GriddedSeismicity", "Crisis2008.Seismicity")
        ClasesIncluidas.Add("Crisis2008.Seismicity.GeneralizedPoisson", "Crisis2008.Seismicity")
    End Sub
    Public Shared Function getSeismicityFromName(ByVal className As String, ByRef msg As String) As ISeismicity
        msg = ""
        ' Matching is exact and case-sensitive.
        If ClasesIncluidas.Contains(className) Then
            Try
                Dim nClass As String = ClasesIncluidas(className).ToString
                ' The type needs a public parameterless constructor.
                Dim iHnd As Runtime.Remoting.ObjectHandle = Activator.CreateInstance(nClass, className)
                ' A type that does not implement ISeismicity raises InvalidCastException here,
                ' which the Catch turns into msg.
                Dim o As ISeismicity = iHnd.Unwrap()
                Return o
            Catch ex As Exception
                msg = ex.Message
                Return Nothing
            End Try

        Else
            msg = "Seismicity class " & className & " does not exist"
            Return Nothing
        End If

    End Function

End Class
