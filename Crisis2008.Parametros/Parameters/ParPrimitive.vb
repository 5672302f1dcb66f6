Namespace Parameters

    ''' <summary>Representation of primitives (String|Real|Integer) parameters for which we can set limits. It allows
    ''' explicit accessing to the methods and properties and to the parameter vaulue.
    ''' </summary>
    <Serializable()> _
    Public Class ParPrimitive
        Implements Interfases.IParameter
        Implements Interfases.IParameterClass

        ReadOnly Property Label() As String Implements Interfases.IParameter.Label
            Get
                Return mvarLabel
            End Get
        End Property

#Region "  Local variables  "
        Private mvarName As String
        Private mvarLabel As String = ""
        Private mvarValue As Object
        ''' <summary>
        ''' Limits are held as Double for both numeric types and stay 0 for TString, where they are
        ''' never read.
        ''' </summary>
        Private mvarLowerLimit As Double
        Private mvarUpperLimit As Double
        Private mvarParType As Interfases.TipoParametro
        Private mvarBeenSet As Boolean = False
#End Region

#Region "  Instantiation  "

        ''' <summary>Copy constructor
        ''' </summary>
        ''' <param name="oldParameter">The older parameter</param>
        Public Sub New(ByVal oldParameter As ParPrimitive)
            mvarName = oldParameter.mvarName
            mvarLabel = oldParameter.mvarLabel
            ' The stored object is copied as given, unconverted; the getter converts it on read.
            mvarValue = oldParameter.mvarValue
            mvarLowerLimit = oldParameter.mvarLowerLimit
            mvarUpperLimit = oldParameter.mvarUpperLimit
            mvarParType = oldParameter.mvarParType
            mvarBeenSet = oldParameter.hasBeenSet
        End Sub

        ''' <summary>Creates a new parameter of primitive type, along its definition (type, valid range, default value and so on)
        ''' </summary>
        ''' <param name="newName">The unique name to be given to the parameter</param>
        ''' <param name="newType">The type of parameter as 
        ''' <see cref="Crisis2008.Parametros.Interfases.TipoParametro"></see></param>
        ''' <param name="newValue">Optional default values (otherwise it will be initialized to a value that is invalid)</param>
        ''' <param name="lowLimit">Lower valid limit for integer and real parameters.</param>
        ''' <param name="upLimit">Upper valid limit for integer and real parameters.</param>
        ''' <param name="newLabel">Label or concise description of the parameter; if omitted the name is used</param>
        ''' <exception cref="Exception">If newValue is given, it cannot be
        ''' outside of the limits (either above the Upper limit or below the lower limit), or otherwise
        ''' it is a malformed string for a real or integer number. Note that it is possible that there 
        ''' are no limits if lowLimit is set to -1E+20 and upLimit is set to 1E+20</exception>
        Public Sub New(ByVal newName As String, ByVal newType As Interfases.TipoParametro, Optional ByVal newValue As Object = Nothing, _
                       Optional ByVal lowLimit As Double = -1.0E+20, Optional ByVal upLimit As Double = 1.0E+20, _
                       Optional ByVal newLabel As String = Nothing)

            mvarName = newName
            ' Only a Nothing label falls back to the name; an empty string is kept as given.
            If newLabel Is Nothing Then
                mvarLabel = newName
            Else
                mvarLabel = newLabel
            End If

            mvarParType = newType
            ' Limits are stored only for numeric types; for other types the limit getters return
            ' Nothing.
            Select Case newType
                Case Interfases.TipoParametro.TDouble, Interfases.TipoParametro.TInteger
                    mvarLowerLimit = lowLimit
                    mvarUpperLimit = upLimit
                Case Else
            End Select

            If newValue Is Nothing Then
                mvarBeenSet = False
            Else
                ' Validated with exceptions on, so a malformed or out-of-range initial value
                ' throws; only a TData type is rejected without an exception and left unset.
                If isValidValue(newValue, True) Then
                    mvarValue = newValue
                    mvarBeenSet = True
                Else
                    mvarBeenSet = False
                End If
            End If
        End Sub

#End Region

        ''' <summary>Returns the minimum permitted value</summary>
        ''' <value>Only for use for primitive integer and double values</value>
        ''' <returns>The minimum permitted value.</returns>
        ''' <remarks>The current class does not perform validity check, that is done
        ''' by <see cref="#isValidvalue"></see>
        ''' </remarks>
        Function getLowerLimit() As Object Implements Interfases.IParameterClass.getLowerLimit
            Select Case mvarParType
                Case Interfases.TipoParametro.TInteger, Interfases.TipoParametro.TDouble
                    Return mvarLowerLimit
                Case Else
                    'by default we do not have limits
                    Return Nothing
            End Select
        End Function

        ''' <summary>For enumerated parameters, returns a hashtable with the relevant information
        ''' </summary>
        ''' <value>Only for use for enumerated parameters</value>
        ''' <returns>HashTable, with the keys to use, and the associated values
        ''' for proper visualization
        ''' </returns>
        Function getOptions() As System.Collections.Hashtable Implements Interfases.IParameterClass.getOptions
            Return Nothing
        End Function

        ''' <summary>Returns the maximum-permitted value
        ''' </summary>
        ''' <value>Only for use in primitive integer and double values</value>
        ''' <returns>The maximum permitted value</returns>
        ''' <remarks>The current class does not perform validity check, that is done
        ''' by <see cref="#isValidvalue"></see>
        ''' </remarks>
        Function getUpperLimit() As Object Implements Interfases.IParameterClass.getUpperLimit
            Select Case mvarParType
                Case Interfases.TipoParametro.TInteger, Interfases.TipoParametro.TDouble
                    Return mvarUpperLimit
                Case Else
                    'if by default we have no limits
                    Return Nothing
            End Select
        End Function


        Function isBoolean() As Boolean Implements Interfases.IParameterClass.isBoolean
            Return False
        End Function

        Function isFile() As Boolean Implements Interfases.IParameterClass.isFile
            Return False
        End Function

        ''' <summary>Checks that the parameter is NOT an enumerated type (which includes enumerated, strenumerated, polygon, file and 3Dpolygon parameters)
        ''' </summary>
        ''' <returns>False for a Primitive parameter</returns>
        ''' <remarks> This is done throuhg <see cref="#isEnumerated">isEnumerated()</see>
        ''' </remarks>
        Function isEnumerated() As Boolean Implements Interfases.IParameterClass.isEnumerated
            Return False
        End Function

        ''' <summary>Checks whether the parameter is primitive or not. ALL PARAMETERS NOT ENUMERATED are primitive
        ''' </summary>
        ''' <returns>TRUE if the parameter is NOT an enumerated type (which includes enumerated, strenumerated, polygon, file and 3Dpolygon)
        ''' This is done throuhg <see cref="#isEnumerated">isEnumerated()</see></returns>
        Function isPrimitive() As Boolean Implements Interfases.IParameterClass.isPrimitive
            Return True
        End Function

        ''' <summary>Checks if the value passed is valid for the type and the limits of the parameter</summary>
        ''' <param name="value">The value to check for validity</param>
        ''' <param name="exceptionOnError">If set to true, an exception detailing the error will be produced</param>
        ''' <returns>Boolean</returns>
        Function isValidValue(ByVal value As Object, ByVal exceptionOnError As Boolean) As Boolean Implements Interfases.IParameterClass.isValidValue
            Dim flagValid As Boolean = False
            Dim paso As String = ""
            Try
                Select Case mvarParType

                    'A string value is always valid, no further checks can be performed
                    Case Interfases.TipoParametro.TString
                        ' The converted string is not inspected, so any convertible value passes.
                        Dim auxStr As String = CStr(value)
                        Return True

                    'an integer value can be compared with the limits
                    Case Interfases.TipoParametro.TInteger
                        ' Conversion comes first, so unparsable text throws here; the separator
                        ' check below applies only to strings.
                        Dim auxInteger As Integer = CInt(value)
                        If CDbl(value) <> auxInteger Then Throw New Exception(value.ToString & " is not a properly formatted integer value. Please do not use decimal separator")
                        If TypeOf value Is String Then
                            Dim dsep As String = Various.OurDecimalSeparator
                            Dim valstr As String = CStr(value).Trim
                            ' Rejects a string containing whichever of "." and "," is not the
                            ' decimal separator.
                            Select Case dsep
                                Case "."
                                    If valstr.Contains(",") Then Throw New Exception(valstr & " is not a properly formatted double value. Please use " & dsep & " as decimal separator")
                                Case ","
                                    If valstr.Contains(".") Then Throw New Exception(valstr & " is not a properly formatted double value. Please use " & dsep & " as decimal separator")
                            End Select
                        End If

                        ' Integer limits are rounded half to even before comparing: a lower limit
                        ' of 2.5 rounds to 2, so 2 passes although it is below 2.5, and an upper
                        ' limit of 3.5 rounds to 4.
                        If auxInteger < Math.Round(mvarLowerLimit) Then Throw New Exception(auxInteger & " is smaller that its permitted lower value (" & mvarLowerLimit.ToString & ")")
                        If auxInteger > Math.Round(mvarUpperLimit) Then Throw New Exception(auxInteger & " is larger that its permitted upper value (" & mvarUpperLimit.ToString & ")")
                        Return True

                        'A real value can be checked for the limits
                    Case Interfases.TipoParametro.TDouble
                        Dim auxDbl As Double = CDbl(value)
                        If TypeOf value Is String Then
                            Dim dsep As String = Various.OurDecimalSeparator
                            Dim valstr As String = CStr(value).Trim
                            Select Case dsep
                                Case "."
                                    If valstr.Contains(",") Then Throw New Exception(valstr & " is not a properly formatted double value. Please use " & dsep & " as decimal separator")
                                Case ","
                                    If valstr.Contains(".") Then Throw New Exception(valstr & " is not a properly formatted double value. Please use " & dsep & " as decimal separator")
                            End Select
                        End If


                        ' Both limits are inclusive; the default limits of -1E+20 and 1E+20 leave
                        ' any Double in normal use unrestricted.
                        If auxDbl < CDbl(mvarLowerLimit) Then Throw New Exception(auxDbl & " is smaller that its permitted lower value (" & mvarLowerLimit.ToString & ")")
                        If auxDbl > CDbl(mvarUpperLimit) Then Throw New Exception(auxDbl & " is larger that its permitted upper value (" & mvarUpperLimit.ToString & ")")
                        Return True
                    ' Returns False without throwing even when exceptionOnError is True, so the
                    ' setter ignores a TData value without error.
                    Case Else
                        Return False
                End Select
            Catch ex As Exception
                ' Wrapped as "Parameter <name>=<reason>".
                If exceptionOnError Then Throw New Exception("Parameter " & mvarName & "=" & ex.Message)
                Return False
            End Try
        End Function

        ''' <summary> We return NOthing because this is not required and has no meaning in this class 
        ''' </summary>
        Function DefaultExtensions() As System.Collections.ArrayList Implements Interfases.IParameterClass.DefaultExtensions
            Return Nothing
        End Function

        Function getParameterClass() As Interfases.IParameterClass Implements Interfases.IParameter.getParameterClass
            Return Me
        End Function

        ReadOnly Property Name() As String Implements Interfases.IParameter.Name
            Get
                Return mvarName
            End Get
        End Property

        ''' <summary>Returns and sets the value of the parameter</summary>
        ''' <value>Should be of the type Integer when instance is TInteger, Double for TDouble and String for TString</value>
        ''' <returns>The current value when it has been set, Nothing if it has not been set</returns>
        ''' <remarks>The setting operates through <see cref="isValidValue"></see>
        ''' with the exception flag set to true, so it will throw an exception in case
        ''' of an invalid value
        ''' </remarks>
        Property Value() As Object Implements Interfases.IParameter.Value
            Get
                If Not mvarBeenSet Then Return Nothing
                Select Case mvarParType
                    Case Interfases.TipoParametro.TDouble
                        ' The stored object is converted on every read: the string "3" set on a
                        ' TInteger reads back as the Integer 3.
                        Return CDbl(mvarValue)
                    Case Interfases.TipoParametro.TInteger
                        Return CInt(mvarValue)
                    Case Interfases.TipoParametro.TString
                        Return CStr(mvarValue)
                    Case Else
                        Return Nothing
                End Select
            End Get
            Set(ByVal value As Object)
                If isValidValue(value, True) Then
                    ' Stores the object as given, not converted to the parameter type.
                    mvarValue = value
                    mvarBeenSet = True
                End If
            End Set
        End Property

        ''' <summary>Checks whether the newly given value is equal to the one inside modPar</summary>
        ''' <param name="newValue">The value to check</param><returns>true/false </returns>
        Function ValueIsEqualTo(ByVal newValue As Object) As Boolean Implements Interfases.IParameter.ValueIsEqualTo
            If mvarBeenSet AndAlso isValidValue(newValue, False) Then
                Select Case mvarParType
                    Case Interfases.TipoParametro.TDouble
                        ' Compares converted values, so for a TInteger a stored "3" equals a new
                        ' 3; doubles must match exactly.
                        Return (CDbl(mvarValue) = CDbl(newValue))
                    Case Interfases.TipoParametro.TInteger
                        Return (CInt(mvarValue) = CInt(newValue))
                    Case Interfases.TipoParametro.TString
                        Return (CStr(mvarValue) = CStr(newValue))
                    Case Else
                        Return False
                End Select
            End If
            Return False
        End Function

        ''' <summary>Returns a copy of this parameter, that can then be stored in any data structure
        ''' </summary>
        ''' <returns>A copy of the parameter</returns>
        Public Function getCopy() As Interfases.IParameter Implements Interfases.IParameter.getCopy
            Dim newpar As New ParPrimitive(Me)
            Return newpar
        End Function

        ''' <summary>
        ''' Available only on ParPrimitive, not through the interfaces.
        ''' </summary>
        ReadOnly Property ParameterType() As Interfases.TipoParametro
            Get
                Return mvarParType
            End Get
        End Property

        ''' <summary>Checks whether the parameter has been already set or not
        ''' </summary>
        ''' <returns>TRUE if the value has been set, FALSE if it's the default</returns>
        Public Function hasBeenSet() As Boolean Implements Interfases.IParameter.hasBeenSet
            Return mvarBeenSet
        End Function
        Public Function isPolygon() As Boolean Implements Interfases.IParameterClass.isPolygon
            Return False
        End Function
        Public Function isDate() As Boolean Implements Interfases.IParameterClass.isDate
            Return False
        End Function

        ''' <summary>Checks whether the parameter is String enumerated or not.
        ''' </summary>
        ''' <returns>False for a primitive  true parameter</returns>
        Public Function isStrEnumerated() As Boolean Implements Interfases.IParameterClass.isStrEnumerated
            Return False
        End Function

    End Class
End Namespace
