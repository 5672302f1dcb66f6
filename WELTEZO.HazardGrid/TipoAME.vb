''' <summary>
''' Format of the scenarios held in an AME file.
''' </summary>
Public Enum TipoAME
    Normal = 0          ' LEE los formatos normal y lineal
    Parametrico = 1     ' Lee el formato paramétrico
    Lineal = 2          ' Lee el formato lineal
End Enum
