''' <summary>
''' Site factors of a location for the hydro-meteorological hazards: terrain roughness and topography.
''' </summary>
Public Class EfectosDeSitioHidro
    Public Rugosidad As Double
    Public Topografia As Double

    Public Sub New(ByVal rugosidad As Double, ByVal topografia As Double)
        Me.Rugosidad = rugosidad
        Me.Topografia = topografia
    End Sub

    Public Sub Iguala(ByVal e As EfectosDeSitioHidro)
        Rugosidad = e.Rugosidad
        Topografia = e.Topografia
    End Sub
End Class
