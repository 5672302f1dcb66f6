Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Deep copy of serializable objects.
''' </summary>
Public Class CopiaProfunda
    ''' <summary>
    ''' Copy of obj and of everything it refers to, made by binary serialization, so obj's
    ''' class and every object it holds must be Serializable.
    ''' </summary>
    Public Shared Function SuperClon(Of T)(ByVal obj As T) As T
        Using ms As New MemoryStream
            Dim bf As New BinaryFormatter
            bf.Serialize(ms, obj)
            ms.Position = 0
            Return CType(bf.Deserialize(ms), T)
        End Using
    End Function
End Class
