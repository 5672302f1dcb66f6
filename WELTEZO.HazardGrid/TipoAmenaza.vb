''' <summary>
''' AMELineal stores this value as Int16 in the file head, so the numbers must not be changed or
''' reused, or existing files read as another hazard.
''' </summary>
<CLSCompliant(True)>
Public Enum TipoAmenaza
    Vacia = 0
    Sismo = 1
    Viento = 2
    Deslizamiento = 3
    MareaDeTormenta = 4
    LluviaNoHuracanada = 5
    LluviaHuracanada = 6
    VolcánCenizas = 7
    Tsunami = 8
    DeslizamientoSismo = 9
    DeslizamientoLluvia = 10
    Inundación = 11
    Socavación = 12
    VolcánLava = 13
    VolcánFlujos = 14
    Otros = 15
    Granizo = 16
End Enum  ' Los ID de los diferentes tipos disponibles que debería soportar un AME
