Namespace Interfases

    ''' <summary>Interface that will allow to communicate parameter information
    ''' to other classes, so the structure and type of the parameter can be
    ''' transparent to the other classes.
    ''' </summary>
    ''' <remarks>This class only communicates information, it does *not* check
    ''' for validity or changes in the parameter values.
    ''' </remarks>
    <CLSCompliant(True)> _
    Public Interface IParameter
        ''' <summary>
        ''' Implementations return a new instance built by their copy constructor, carrying over the
        ''' value and whether it was set.
        ''' </summary>
        Function getCopy() As IParameter
        ReadOnly Property Label() As String
        ReadOnly Property Name() As String
        Function getParameterClass() As IParameterClass
        ''' <summary>
        ''' Reads Nothing until a value has been set; the setters validate with exceptions on, so an
        ''' invalid value throws rather than being stored.
        ''' </summary>
        Property Value() As Object
        ''' <summary>Checks whether or not a parameter has been set</summary>
        ''' <returns>True if the value has been set, false if has the default value</returns>
        Function hasBeenSet() As Boolean
        ''' <summary>Checks whether the newly given value is equal to the one inside modPar</summary>
        ''' <param name="newValue">The value to check</param><returns>booleans </returns>
        Function ValueIsEqualTo(ByVal newValue As Object) As Boolean
    End Interface

    ''' <summary>Interface that allows generic manipulation of Parameter classes
    ''' </summary>   
    <CLSCompliant(True)> _
    Public Interface IParameterClass

        ''' <summary>Returns the default extensions that one might want to use for a file parameter
        ''' </summary>
        ''' <value>Only used for File parameters</value>
        ''' <returns>Default extensions, usually including also "All files, *.*"</returns>
        Function DefaultExtensions() As ArrayList

        ''' <summary>
        ''' Each parameter class here answers True to exactly one of these type checks; none of them
        ''' answers True to isBoolean or isPolygon.
        ''' </summary>
        Function isDate() As Boolean
        Function isBoolean() As Boolean
        Function isEnumerated() As Boolean
        Function isPrimitive() As Boolean
        Function isStrEnumerated() As Boolean
        Function isPolygon() As Boolean
        Function isFile() As Boolean


        '''<summary>Return available options of the parameter
        '''</summary>
        '''<value>Only used (and required) for Enumerated parameters
        '''</value>
        '''<returns>Ordinatd list of possible options, with their value ---you need to build your own control
        '''</returns>
        Function getOptions() As Hashtable

        ''' <summary>
        ''' Classes without a range return Nothing from both limit getters.
        ''' </summary>
        Function getLowerLimit() As Object
        Function getUpperLimit() As Object
        ''' <summary>Checks for the validity and possibly throws an exception if it's not  legal
        ''' </summary>
        ''' <param name="value">The value to check</param>
        ''' <param name="exceptionOnError">If set to true, an exception detailing the error will be produced</param>
        Function isValidValue(ByVal value As Object, ByVal exceptionOnError As Boolean) As Boolean
    End Interface


    ''' <summary>
    ''' Members start at 1, so an unassigned field of this type (0) matches none of them.
    ''' </summary>
    <Serializable()> _
    Public Enum TipoParametro
        TString = 1
        TDouble = 2
        TInteger = 3
        ''' <summary>
        ''' ParPrimitive validates only TString, TDouble and TInteger; a TData parameter rejects
        ''' every value.
        ''' </summary>
        TData = 4
    End Enum

End Namespace
