''' <summary>
''' Plane a map is drawn in; the values are the plane numbers the drawing code passes (1 = plan view).
''' </summary>
Public Enum GraphicPlaneEnum
    XY = 1
    XZ = 2
    YZ = 3
End Enum

''' <summary>
''' Fill style of a shape (solid = 0, as in the VB6 picture box).
''' </summary>
Public Enum FillStyle
    sdSolid = 0
End Enum
