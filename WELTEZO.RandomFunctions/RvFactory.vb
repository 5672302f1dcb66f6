' Builds distribution objects from a full class name. A shared table maps each supported class
' name to its assembly name and is filled once by the shared constructor. Creation goes through
' Activator.CreateInstance and ObjectHandle.Unwrap. Failures are reported through msg with Nothing
' returned, instead of an exception.
Imports System.Runtime.Remoting
Public Class RvFactory
    Private Shared ClasesIncluidas As New Hashtable

    Public Shared Function getRandomVariableFromName(ByVal className As String, ByRef msg As String) As IRandom
        msg = ""
        ' Names must match a table key exactly, and Hashtable keys here are case-sensitive.
        If ClasesIncluidas.Contains(className) Then
            Dim o As ObjectHandle
            Dim RV As IRandom
            ' Any exception while loading, constructing, unwrapping or converting to IRandom is
            ' caught and its message placed in msg.
            Try
                Dim Ensamblado As String = ClasesIncluidas.Item(className).ToString
                o = Activator.CreateInstance(Ensamblado, className)
                RV = o.Unwrap
                Return RV
            Catch ex As Exception
                msg = ex.Message : Return Nothing
            End Try
        Else
            msg = "Random-variable class " + className + " does not exist"
            Return Nothing
        End If
    End Function

    Shared Sub New()
        ' Hashtable.Add throws on a duplicate key, so each name may be listed only once.
        ClasesIncluidas.Clear()
        ClasesIncluidas.Add("WELTEZO.RandomFunctions.RvBeta", "WELTEZO.RandomFunctions")
        ClasesIncluidas.Add("WELTEZO.RandomFunctions.RvGamma", "WELTEZO.RandomFunctions")
        ClasesIncluidas.Add("WELTEZO.RandomFunctions.RvLognormal", "WELTEZO.RandomFunctions")
        ClasesIncluidas.Add("WELTEZO.RandomFunctions.RvNormal", "WELTEZO.RandomFunctions")
        ClasesIncluidas.Add("WELTEZO.RandomFunctions.RvTruncatedNormal", "WELTEZO.RandomFunctions")
        ClasesIncluidas.Add("WELTEZO.RandomFunctions.IStudent3", "WELTEZO.RandomFunctions")
    End Sub
End Class
