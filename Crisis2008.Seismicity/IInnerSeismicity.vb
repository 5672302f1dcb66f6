' Defines what each seismicity model provides: its parameters in dat-file, result-file and
' shape-record form, validation, magnitude bins with probabilities, moment rates per time frame
' and a preview image. CharacteristicEarthquake implements these members, routing loaded values
' through SetParameters.
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Parametros.Interfases

Public Interface IInnerSeismicity
    Function GetParametersForDatFile() As String
    Function GetParametersForResFile() As String
    Function GetMomentRate(ByVal Tf() As Double) As Double()
    Function GetMagnitudesAndProbabilities(ByVal NMagCal As Integer, ByVal LocationParameter As Object) As List(Of MagProbs)
    Sub LoadFromDatFile(ByVal sr As System.IO.StreamReader, ByVal DatFilePath As String)
    Sub LoadParametersFromShape(ByVal Kini As Integer, ByVal dbRec As WELTEZO.FileTypes.DBFRecord, ByVal datPath As String)
    ''' <summary>
    ''' Returns error messages. In CharacteristicEarthquake an empty list means every check passed.
    ''' </summary>
    Function Validate(ByVal TimeFrames() As Double) As ArrayList
    ReadOnly Property MinimumMagnitude() As Double
    ReadOnly Property MaximumMagnitude() As Double
    ReadOnly Property Description() As String
    ReadOnly Property ShortName() As String
    Function GetImage(ByVal width As Integer, ByVal height As Integer) As System.Drawing.Bitmap
    Function Parameters() As IList(Of Crisis2008.Parametros.Interfases.IParameter)
    Sub WriteToShape(ByVal InitialField As Integer, ByRef dbfRec As WELTEZO.FileTypes.DBFRecord)

End Interface
