''' <summary>
''' Variable types of the grids. The value is what the binary files of the program store as the
''' data type (GAF headers read it as an Int32).
''' </summary>
Public Module Enumeraciones
    Public Enum TipoVariable
        Generica = 0
        Peligrosidad
        Probabilidad
        Densidad
        Aceleracion
        Gravedad
        Indice
        Intensidad
        Potencial
        L0dimensionless
    End Enum
End Module

''' <summary>
''' How a value is taken at a point of a grid. Bilineal and Sea interpolate in the cell that holds
''' the point, Cubica over the 4 x 4 nodes around it (Catmull-Rom), VecinoMasCercano and Deltas take
''' the nearest node. Weighted is a mode of the computation grid's own SacaIndices.
''' </summary>
Public Enum TipoInterpolacion
    Bilineal = 0
    VecinoMasCercano
    Cubica
    Deltas
    Sea
    Weighted
End Enum

''' <summary>
''' Binary grid formats. Surfer6 and Surfer7 are Golden Software's binary grids; Ver3 and
''' GrillasL0YSC are the program's own: their ID (getID), then the Surfer 6 header fields (Nx, Ny as
''' Int16; Xlo, Xhi, Ylo, Yhi, Zlo, Zhi as Double) and the values, TamañoEnBytes each.
''' </summary>
Public Enum VersionesGRNSoportadas
    Surfer6 = 0
    Surfer7
    Ver3
    GrillasL0YSC
End Enum

''' <summary>
''' Shape types, as ESRI shapefile type codes. The geometries name theirs: an area is a polygon with
''' Z, a line an arc (polyline) with Z, a smoothed-seismicity source a multipoint with Z.
''' </summary>
Public Enum TiposShape
    Point = 1
    Polygon = 5
    ARCZ = 13
    Polígono_Z = 15
    stAreaPlanes = 15
    ESHP_MultiPointSourceEN = 18
End Enum

Public Module FuncionesGRN
    ''' <summary>
    ''' Bytes per value of a grid of this variable type in the binary GRN files: every type is
    ''' stored as Single.
    ''' </summary>
    Public Function TamañoEnBytes(ByVal tipo As TipoVariable) As Integer
        Return 4
    End Function

    ''' <summary>
    ''' "DSBB", the 4 characters that open a Surfer 6 binary grid.
    ''' </summary>
    Public Function Surfer6IDString() As Char()
        Return ModGRN.getID(VersionesGRNSoportadas.Surfer6)
    End Function

    ''' <summary>
    ''' Bytes of a Surfer 6 header: ID, Nx and Ny (Int16), Xlo, Xhi, Ylo, Yhi, Zlo, Zhi (Double).
    ''' </summary>
    Public Function Surfer6HeaderLength() As Integer
        Return 4 + 2 * 2 + 6 * 8
    End Function
End Module
