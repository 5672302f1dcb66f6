' Holds two serializable settings containers for map drawing. One holds the colors for map, city,
' source, attenuation polygon, curve and microzone elements. The other holds flags and indices
' that choose which layers and regions are drawn. Being Serializable lets instances be saved and
' restored whole, with their public field values.
Imports WELTEZO.RandomFunctions
Imports Crisis.Graph2
Imports Crisis2008.NewGrid

#Region "Graphic Settings"

<Serializable()> Public Class GraphicSettings

   'Colores de Dibujo
   Public Relleno_Mapa As Color = Color.LightGray
   Public Frontera_Mapa As Color = Color.Black
   Public Ciudad As Color = Color.LightGreen
   Public Ciudad_Activa As Color = Color.Red
   Public Sitio_de_Calculo As Color = Color.DarkRed
   Public Fuente As Color = Color.Blue
   Public Fuente_Activa As Color = Color.Red
   Public Poligono_Atenuacion As Color = Color.Violet
   Public Poligono_Atenuacion_Activo As Color = Color.Magenta

   Public Curva_Media As Color = Color.Coral
   Public Curva_Plus As Color = Color.DarkGreen
   ''' <summary>
   ''' An alpha of 128 out of 255 keeps the yellow about half transparent, so the map stays visible
   ''' beneath microzone borders.
   ''' </summary>
   Public Frontera_Microzona As Color = Color.FromArgb(128, Color.Yellow.R, Color.Yellow.G, Color.Yellow.B)

End Class

#End Region

#Region "Map drawing settings"

<Serializable()> Public Class MapDrawingSettings

   Public drawCities As Boolean = True
   Public drawMap As Boolean = True
   Public drawGrid As Boolean = True
   Public drawSources As SourcesToDraw = SourcesToDraw.All
   Public drawSiteEffects As New ArrayList
   Public drawTsGrid As Boolean = False
   Public initialRegion As Short = 1
   Public finalRegion As Short = 1
   Public activeRegion As Short = 1
   Public drawHazardMap As Boolean = False
   Public drawAttenuationPolYgons As Boolean = False

   Public drawGridReductionPolygons As Boolean = False
   Public activeReductionPolygon As Integer = 0
   Public plane As Short = 1
   Public drawTriangles As Boolean = False
   Public drawVertex As Boolean = False
   Public drawCoordinates As Boolean = False

   Public Sub SetSimpleSettings(ByVal sources As Boolean, ByVal grid As Boolean, ByVal map As Boolean, ByVal cities As Boolean)

      ' IIf evaluates both branches and returns Object, so CInt turns the chosen enum value back
      ' into an integer before it is stored in the SourcesToDraw field; false gives
      ' SourcesToDraw.None.
      drawSources = CInt(IIf(sources, SourcesToDraw.All, SourcesToDraw.None))
      drawGrid = grid
      drawMap = map
      drawCities = cities

   End Sub

   ''' <summary>
   ''' Counts the entries in drawSiteEffects; an empty list gives 0.
   ''' </summary>
   Public ReadOnly Property NumSiteEffectsGridsToDraw() As Integer
      Get
         Return drawSiteEffects.Count
      End Get
   End Property

End Class

#End Region
