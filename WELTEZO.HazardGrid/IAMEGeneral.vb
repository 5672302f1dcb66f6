Imports WELTEZO.FileTypes
Imports WELTEZO.MetadatosCAPRA
Imports System.Runtime.InteropServices
Imports Crisis.Geometry
Imports Crisis.Graph2
Imports Crisis.Attenuation
Imports Crisis.GeneralClasses
Imports WELTEZO.SiteEffects

''' <summary>
''' Defines all the methods and properties that belongs to a CRISIS WELTEZO amenaza file, where the amenaza may be the expression of
''' normal, lineal o parametric scenarios. 
''' </summary>
''' <remarks>Implementing an IAMEGeneral would provide the COM visibility to CAPRA models</remarks>
<CLSCompliant(True)>
Public Interface IAMEGeneral

    ''' <summary>
    ''' Returns true if the AME is meant to be used
    ''' </summary>
    Property Active() As Boolean

    ''' <summary>
    ''' Returns the class name
    ''' </summary>
    ReadOnly Property MyClassName() As String

    ''' <summary>
    ''' Returns the hazard type 
    ''' </summary>
    ''' <returns>TipoAmenaza</returns>
    ReadOnly Property HazardType() As TipoAmenaza

    ''' <summary>
    ''' Returns the random variable type of the AME
    ''' </summary>
    ''' <returns>TipoDistribucion</returns>
    ''' <remarks>Logarithmic normal is preferred</remarks>
    ReadOnly Property RandomVariableType() As TipoDistribucion

    ''' <summary>
    ''' Returns the number of intensity levels stored in the AME
    ''' </summary>
    ''' <returns>Intensity levels</returns>
    ''' <remarks>For LOGNORMAL random variable NumIntensities should be 1 and NumMoments is 2; only the mean and the std should be stored</remarks>
    ReadOnly Property NumIntensities() As Integer

    ''' <summary>
    ''' Returns the number of scenarios stored in the AME
    ''' </summary>
    ''' <returns>Number of scenarios</returns>
    ReadOnly Property NumScenarios() As Integer

    ''' <summary>
    ''' Returns the number of moments used to define the random variable type (previusly defined)
    ''' </summary>
    ''' <returns>Number of moments</returns>
    ''' <remarks>All the intensity levels must store the same number of moments</remarks>
    ReadOnly Property NumMoments() As Integer
    ''' <summary>
    ''' Returns the metadata associated with the amenaza file
    ''' </summary>
    ''' <returns>MetaDatosCAPRA</returns>
    ''' <remarks>The metadata has variable length in fields and number of fields. Users can provide their own metadata</remarks>
    ReadOnly Property Metadata() As MetadatosCAPRA.MetaDatosCAPRA

    ''' <summary>
    ''' It might be used to display the metadata contained in the AME associated with the IAME object
    ''' </summary>
    ''' <remarks>For internal purposes only</remarks>
    Sub DisplayMetadata()

    ''' <summary>
    ''' Returns the filename (physical address) of the IAME object
    ''' </summary>
    ''' <returns>The filename of the IAME object</returns>
    ReadOnly Property FileName() As String

    ''' <summary>
    ''' Returns the current number of the scenario readen in the IAME
    ''' </summary>
    ''' <returns>The current scenario number</returns>
    ''' <remarks>For internal usage only</remarks>
    ReadOnly Property CurrentScenarioNumber() As Integer

    ''' <summary>
    ''' Returns the frequency of the current scenario
    ''' </summary>
    ''' <returns>The current scenario frequency</returns>
    ''' <remarks>Frequency can not be zero</remarks>
    ReadOnly Property currentScenarioFrequency() As Double

    ''' <summary>
    ''' Returns the name of the current scenario
    ''' </summary>
    ''' <returns>The current scenario name</returns>
    ''' <remarks>All scenarios must have a name</remarks>
    ReadOnly Property currentScenarioName() As String

    ''' <summary>
    ''' Returns the frequency value stores in the NumScenario of the IAME
    ''' </summary>
    ''' <param name="index">The scenario number to read the frequency </param>
    ''' <returns>The scenario frequency</returns>
    ReadOnly Property Frequency(ByVal index As Integer) As Double

    ''' <summary>
    ''' Returns the name of the scenario NumScenario of the IAME
    ''' </summary>
    ReadOnly Property ScenarioName(ByVal index As Integer) As String

    ''' <summary>
    ''' Returns the value of the intensity/moment stored at a point position for a specific scenario (needs to be readen)
    ''' </summary>
    ''' <param name="NumScenario">Scenario number</param>
    ''' <param name="NumInt">Intensity level <=NumIntensities</param>
    ''' <param name="NumMoment">Moment <=NumMoments</param>
    ''' <param name="Posicion">Cartesian ((Longitude,Latitude))Position respect the origin of the grid where a scenario is defined</param>
    ''' <param name="Argumentos">THIS is currently NOT used. The scheme needs an additional argument to evaluate the fragility curve</param>
    ''' <returns>The value of the intensity/moment at the selected position</returns>
    Function GetIntensidad(ByVal NumScenario As Integer, ByVal NumInt As Integer, ByVal NumMoment As Integer, ByVal Posicion As PointType, ByVal Argumentos() As Double) As Double

    ''' <summary>
    ''' Returns the grid header of the NumScenario readen in the IAME. The intensity level and moment control which header is to be returned
    ''' </summary>
    ''' <param name="NumIntensity">The intensity level which grid is wanted <=NumIntensities</param>
    ''' <param name="NumMoment">The intensity moment which grid is wanted <=NumMoments</param>
    ''' <returns>The intensity/moment grid header</returns>
    ReadOnly Property CurrentScenarioGridHeader(ByVal NumIntensity As Integer, ByVal NumMoment As Integer) As GridHeader

    ''' <summary>
    ''' Procedures to read a given scenario in the IAME. This methods should be called to read as well the first scenario (that is readen automatically with the associated OpenRead call)
    ''' </summary>
    ''' <param name="NumScenario">The scenario number to be readen</param>
    ''' <remarks>Read scenarios can provide their CurrentScenarioGridHeader and their intensity grids</remarks>
    Sub ReadScenario(ByVal NumScenario As Integer)

    ''' <summary>
    ''' Returns the cabecera of the NumScenario if the scenario is readen. 
    ''' </summary>
    ''' <param name="numScenario">The number of scenario which header is wanted </param>
    ''' <returns>The bounds for the current scenario and the intensity/moment that is prefixed in the CurrentScenario</returns>
    ''' <remarks>Call to prefix the XY boundaries of the IAME scenario</remarks>
    Function GetOnlyScenarioGridHeader(numScenario As Int32) As FileTypes.GridHeader

    ''' <summary>
    ''' Obtain the intensity grid from amenaza by evaluating it at each point of the grid and returns the value in the NumScenario, NumIntensity and NumMoment 
    ''' </summary>
    ''' <param name="Grid">An array of size nx*ny which NumIntensity and NumMoment of the amenaza is stored at the end of the call</param>
    ''' <param name="numScenario">The scenario number so to locate the vectors to be filled</param>
    ''' <param name="numIntensity">The intensity level of the grid</param>
    ''' <param name="numMoment">The intensity moment of the grid</param>
    ''' <remarks>If low resolution IAME is used ONLY an approximation of the Grid values can be obtained</remarks>
    Sub GetIntensityGrid(ByRef Grid(,) As Double, ByVal numScenario As Integer, ByVal numIntensity As Integer, ByVal numMoment As Integer)

    ''' <summary>
    ''' Obtain a ModGRN object from the  NumIntensity and NumMoment of the amenaza is stored at the end of the call
    ''' </summary>
    ''' <param name="numScenario">The scenario number so to locate the vectors to be obtained</param>
    ''' <param name="numIntensity">The intensity level of the grid</param>
    ''' <param name="numMoment">The intensity moment of the grid</param>
    ''' <remarks>This call just protect the user for dealing the DTM field from a GRN in v2</remarks>
    Function GetIntensityGRN(ByVal numScenario As Integer, ByVal numIntensity As Integer, ByVal numMoment As Integer) As ModGRN

    ''' <summary>
    ''' Calculates the intensity maps from the IAME stores in the IAMEGeneral object and for the ReturnPeriod array, at the given intensity level and moment.
    ''' </summary>
    ''' <param name="ComputationGrid">An uniform grid for whom the IAME stores a value</param>
    ''' <param name="NumIntensity">The desired intensity level</param>
    ''' <param name="ReturnPeriod">The array of the return periods for which the intensity maps are to be calculated</param>
    ''' <param name="NumIntensityPoints">The discretization level for the hazard curve</param>
    ''' <param name="SiteEffects">Collection of Site Effects maps. It could be nothing in a first instance</param>
    ''' <returns>An array of ModGRN objects for all the return periods, in the same order they where ask to compute.</returns>
    ''' <remarks>An unique ModGrn is returned per return period so to avoid overwhelming the user's computer resources. Site effects (if any) are applied to all the return period scenarios</remarks>
    Function ComputeHazardMaps(ByVal ComputationGrid As Crisis2008.GeneralClasses.MallaCalculo, ByVal NumIntensity As Integer, ByVal ReturnPeriod() As Double, ByVal NumIntensityPoints As Integer,
                               ByVal Zini As Double, ByVal Zfin As Double, ByVal SiteEffects() As MallaEfectosSitioSismo) As ModGRN()

    ''' <summary>
    ''' Returns the grid header boundaries for one intensity/momente an all the scenarios of the amenaza
    ''' </summary>
    ''' <param name="NumIntensity">The number of the intensity level</param>
    ''' <param name="NumMoment">The intensity moment of the grid</param>
    ''' <returns>The gridheader with the scales and XY limits of all the NumIntensity and NumMoment grid</returns>
    ''' <remarks>Call to prefix the XY boundaries of the IAMEGeneral object</remarks>
    Function GetBoundsXYZ(ByVal NumIntensity As Integer, NumMoment As Integer) As GridHeader


    ''' <summary>
    ''' Returns the Bounding Box of the XY points defined in the amenaza
    ''' </summary>
    ''' <returns>The bounding box</returns>
    ''' <remarks>The bounds should be always regular and in the WGS84 system</remarks>
    ReadOnly Property BoundsXY() As BoundingBox

    ''' <summary>
    ''' Returns the bit map correspondign to the specified scenario amenaza value
    ''' </summary>
    ''' <param name="zoom">This is the KiloNormaliza Bounding box</param>
    ''' <param name="numEscenario">Numero del escenario a graficar</param>
    ''' <param name="numIntensity">Numero de la intensidad a graficar</param>
    ''' <param name="numMoment">Numero del momento de intensidad a graficar</param>
    ''' <param name="ce">Estructura con la configuracion de colores a mapear</param>
    ''' <returns>The bitmap with the representation of the desired scenario</returns>
    Function DrawPureBitMap(width As Integer, height As Integer, zoom As BoundingBox, numEscenario As Integer, numIntensity As Integer, numMoment As Integer, ce As ColorStructure) As Drawing.Bitmap

    ''' <summary>
    ''' Draw the AME values in a Crisis Graphical structure. The image is always limited into the limits of best resolution. 
    ''' When scale is not respected the image is kept square
    ''' </summary>
    ''' <param name="numEscenario">The scenario number to display</param>
    ''' <param name="numIntensity">The intensity level to display</param>
    ''' <param name="numMoment">The intensity moment to display </param>
    ''' <param name="ce">El objeto color map que se aplicara a mis datos</param>
    ''' <remarks>The output file can be saved as a bitmap format and can be readen</remarks>
    Sub DrawBitMap(ByRef grafWELTEZO As GraficaWELTEZO, numEscenario As Integer, numIntensity As Integer, numMoment As Integer, ce As ColorStructure)

    ''' <summary>
    ''' AMELineal's ComputeHazardMaps passes i / NumScenarios * 100 to disparaEvento after scenario
    ''' i, so a listener sees the progress climb to 100 at the last scenario.
    ''' AMELineal.GetIntensidad returns -10000 for out-of-range scenario, intensity or moment
    ''' numbers and NaN outside the grid, so callers must test for both.
    ''' </summary>
    Event TerminoEscenarioAmenaza(avanceEnPorc As Double)
End Interface
