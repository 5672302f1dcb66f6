''' <summary>
''' Module holding the enumerations for distance measure, rupture geometry, site layout and tectonic
''' regime, plus a helper that maps a distance kind to a readable label.
''' </summary>
Public Module Enumeraciones

    Public Function NombreDistancia(ByVal Distancia As TipoDistancia) As String
        Select Case Distancia
            Case TipoDistancia.Focal
                Return "Focal"
            Case TipoDistancia.Epicentral
                Return "Epicentral"
            Case TipoDistancia.JyB
                Return "Joyner and Boore"
            Case TipoDistancia.Rrup
                Return "Closest to rupture area"
            ' TipoDistancia.Generalized (5) has no case here, so it returns an empty string, as
            ' does any undefined integer cast to the enum.
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Undefined is 0, so an unassigned TectonicRegime variable defaults to it.
    ''' </summary>
    Public Enum TectonicRegime
        Undefined = 0
        Stable_Continental = 1
        Subduction = 2
        Active_Shallow_Crustal = 3
        Volcanic = 4
        Other = 5
        CRISIS_Models = 6
    End Enum

    Public Enum TipoDistancia
        Focal = 1
        Epicentral = 2
        JyB = 3
        Rrup = 4
        Generalized = 5
    End Enum

    Public Enum TipoRuptura
        Point = 0
        Area = 1
        Line = 2
    End Enum

    Public Enum TipoSitios
        Malla = 0
        Lista = 1
        Malla_UTM = 2
    End Enum

End Module
