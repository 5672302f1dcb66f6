' Declares the contract for a seismic source geometry, split into two halves. IOutterGeometry
' covers loading from a parameter table, parameter lookup and change tracking. IInerGeometry
' covers shape data, drawing, reading and writing the 2008 and 2012 dat formats and shapefiles,
' validation, cloning and closest-site or hypocenter queries. IGeometry joins both halves and adds
' a centroid, and TipoPlano names the drawing planes.
Imports WELTEZO.FileTypes
Imports Crisis.Geometry
Imports Crisis2008.Seismicity
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis.Graph2
Imports System.Drawing
Imports Crisis2008.DivisionRecursiva
Imports Crisis2008.Parametros.Interfases

Public Interface IOutterGeometry
    Sub LoadData(ByVal newParameters As Hashtable, ByVal datFilePath As String)
    ReadOnly Property MyClassName As String
    Function getParameterArray() As ArrayList
    ReadOnly Property HasChanged() As Boolean
    ReadOnly Property Parameter(ByVal key As String) As IParameter
    ''' <summary>
    ''' The value stored under name; a class may also answer names that are not parameters (the
    ''' grid answers "GridHeader").
    ''' </summary>
    Function getParameter(ByVal name As String) As Object
End Interface 'IOutterGeometry

Public Interface IInerGeometry
    ReadOnly Property ShapeType As TiposShape
    ReadOnly Property RuptureType As Crisis2008.Enumeraciones.Enumeraciones.TipoRuptura
    ReadOnly Property KNPoint As PointType
    ReadOnly Property NumVertex As Integer
    ReadOnly Property Bounds As BoundingBox3D
    ''' <summary>
    ''' iplane is passed as a Short, while TipoPlano holds the plane numbers 1 to 3, so callers
    ''' convert the enum value when calling.
    ''' </summary>
    Sub Draw(ByRef G As GraficaWELTEZO, ByVal iplane As Short, ByVal alive As Boolean, ByVal lineColor As Color, ByVal fillColor As Color, ByVal triangulated As Boolean, ByVal drawCircles As Boolean)
    Sub LoadFrom2008DatFile(ByVal sr As IO.StreamReader, ByVal DatFilePath As String, treatAsFault As Boolean, breaksAlways As Boolean, ByVal K1 As Double, ByVal K2 As Double)
    Sub LoadFrom2012DatFile(ByVal sr As IO.StreamReader, ByVal DatFilePath As String)
    Sub WriteToShape(ByVal initialFiledIndex As Integer, ByRef SHPRecord As ShapeRecord, ByRef DBRec As DBFRecord)
    Sub LoadDataFromShape(ByVal initialFieldIndex As Integer, ByVal SHPRec As ShapeRecord, DBFRec As DBFRecord, ByVal shapePath As String)
    Function Validate() As ArrayList
    Function WriteToResFile() As ArrayList
    Function WriteToDatFile() As ArrayList
    ''' <summary>
    ''' SuperClon returns the combined IGeometry type even though it is declared on the inner half.
    ''' </summary>
    Function SuperClon() As IGeometry
    Function SourceSizeForSlipRate() As Double
    Function RuptureSize(ByVal magnitude As Double) As Double
    Function getClosestSite(ByVal siteKn As PointType, ByVal distanceType As TipoDistancia) As PointType
    Function getClosestHypocenter(ByVal siteKn As PointType) As Hypocenter
    Function getUniformFocii(ByVal Site As PointType, ByVal SiteKn As PointType, ByVal RMax As Double, ByVal TamMin As Double, ByVal FactMin As Double, ByVal eachPointWithFullWeight As Boolean) As Generic.List(Of Hypocenter)


    ReadOnly Property Description() As String
    ''' <summary>
    ''' GeometryFactory keys its class table on this value and throws when two listed classes return
    ''' the same ShortName, so each implementing class needs a distinct one.
    ''' </summary>
    ReadOnly Property ShortName() As String
    ReadOnly Property Parameters As Generic.IList(Of IParameter)


End Interface 'IInerGeometry

''' <summary>
''' A source geometry: both halves above plus the centroid in km coordinates.
''' </summary>
Public Interface IGeometry
    Inherits IOutterGeometry, IInerGeometry
    ReadOnly Property KNCentroid As PointType
End Interface 'IGeometry

''' <summary>
''' Drawing planes, numbered as the iplane argument of Draw.
''' </summary>
Public Enum TipoPlano
    planoXY = 1
    planoXZ = 2
    planoYZ = 3
End Enum
