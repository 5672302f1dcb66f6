Imports System.IO
Imports Crisis.Geometry
Imports WELTEZO.FileTypes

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

    ''' <summary>A shape file nombre of type tipo: per row, its x, y pairs (one part) and its text fields.</summary>
    Protected Sub Shape(ByVal nombre As String, ByVal tipo As TiposShape, ByVal campos As String(), ByVal filas As Object()())
        Dim s As New Shape
        s.OpenCreate(Archivo(nombre), tipo, campos.Select(Function(c) New DBFFieldDescriptor(c, "C"c, 20, 0)))
        For Each fila As Object() In filas
            Dim r As New ShapeRecord(tipo)
            r.StartPart()
            Dim xy() As Double = CType(fila(0), Double())
            For k As Integer = 0 To xy.Length - 1 Step 2
                r.AddPoint(New PointType(xy(k), xy(k + 1), 0))
            Next
            Dim d As New DBFRecord(True, campos.Length)
            For k As Integer = 1 To campos.Length
                d.Valor(k) = fila(k)
            Next
            s.AddRecord(d, r)
        Next
        s.Close()
    End Sub
End Class
