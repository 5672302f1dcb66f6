Imports System.Drawing
Imports WELTEZO.MiniGraph

Namespace AttenuationInterfaces
''' <summary>
''' Contract the rest of the program uses for an attenuation model: curves, spectra, drawings,
''' parameters and validation.
''' </summary>
Public Interface IOuterAttenuationModel
    ReadOnly Property IsGAF() As Boolean

    ' Used to consider the probabilistic curve(log-log) of attenuation
    ' without GAF's effects
    ''' <summary>
    ''' With a NormalVector the rupture is a plane of that normal and RuptureSize, otherwise a point;
    ''' X is given in XDistance, by default the model's own distance type.
    ''' </summary>
    Function GetProbAttenuationCurve(ByVal Period As Double, ByVal Mag As Double, ByVal depth As Double, ByVal Nr As Integer, Optional ByVal NormalVector As PointType = Nothing, Optional ByVal RuptureSize As Double = 0, Optional ByVal XDistance As TipoDistancia? = Nothing) As AttenuationClasses.ProbCurve()

    ' Used to consider the probabilistic spectrum (lin-lin)
    Function GetProbSpectrum(ByVal Magnitude As Double, ByVal Distance As Double, ByVal Depth As Double, ByVal Periods() As Double, Optional ByVal NormalVector As PointType = Nothing, Optional ByVal RuptureSize As Double = 0) As AttenuationClasses.ProbCurve()

    ''' <summary>
    ''' errors is passed ByRef, so an implementation may replace the caller's list as well as add to
    ''' it.
    ''' </summary>
    Function DrawModelCurve(ByVal Magnitude As Double, ByVal Period As Double, ByVal Depth As Double, ByVal width As Integer, ByVal height As Integer, ByRef errors As ArrayList, ByVal fileBaseName As String, ByVal NormalVector As PointType, ByVal RuptureSize As Double, ByVal XDistance As TipoDistancia) As Bitmap

    ''' <summary>
    ''' Takes the same ByRef errors list as DrawModelCurve, with one spectrum drawn over the given
    ''' Periods.
    ''' </summary>
    Function DrawSpectrum(ByVal Magnitude As Double, ByVal Distance As Double, ByVal depth As Double, ByVal Periods() As Double, ByVal width As Integer, ByVal height As Integer, ByRef errors As ArrayList, ByVal fileBaseName As String, ByVal NormalVector As PointType, ByVal RuptureSize As Double) As Bitmap

    ''' <summary>
    ''' With OnlyClasses only the kinds of geometry and seismicity are checked, not their data.
    ''' </summary>
    Function CheckCoherencyGeometrySeismicityAttenuation(ByVal source As Crisis2008.NewSourceGeometry.IGeometry, ByVal seism As Crisis2008.Seismicity.ISeismicity, ByVal OnlyClasses As Boolean) As ArrayList

    Property UserName() As String

    ''' <summary>
    ''' getParameters returns a list and getParameterHashTable a table; SetParameters takes a table.
    ''' </summary>
    Function getParameters() As ArrayList
    Function getParameterHashTable() As Hashtable

    Function SetParameters(ByVal newParameters As Hashtable) As ArrayList

    ReadOnly Property NumPeriods() As Integer

    Function IsValidPeriod(ByVal period As Double) As Boolean

    ReadOnly Property MinValidPeriod() As Double
    ReadOnly Property MaxValidPeriod() As Double

    ReadOnly Property NumParameters() As Integer

    Property HasChanged() As Boolean

    Function Validate() As ArrayList

    ReadOnly Property Description() As ArrayList

End Interface
End Namespace
