Imports System.IO

''' <summary>A test class's own folder, made before each test and deleted after it.</summary>
Public MustInherit Class CarpetaDePrueba
    Implements IDisposable

    Protected ReadOnly carpeta As String = Path.Combine(Path.GetTempPath(), "crisis-tests-" & Guid.NewGuid.ToString("N"))

    Protected Sub New()
        Directory.CreateDirectory(carpeta)
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(carpeta, True)
    End Sub

    Protected Function Archivo(ByVal nombre As String) As String
        Return Path.Combine(carpeta, nombre)
    End Function

    ''' <summary>A copy of the README's example model (examples/minimal.dat) named nombre in the folder.</summary>
    Protected Function Ejemplo(ByVal nombre As String) As String
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "minimal.dat"), Archivo(nombre), True)
        Return Archivo(nombre)
    End Function
End Class
