''' <summary>
''' Module of the MiniGraph library that 003's FuncionesDibujo imports; nothing of it is in use.
''' </summary>
Public Module MCrisGra
End Module
