' Defines three kinds of model parameter (boolean, primitive and enumerated), and each one
' implements both IParameter and IParameterClass and returns itself from getParameterClass. Each
' keeps a name, a value and a flag that records whether the value has been set, and Value reads
' back Nothing until that flag is True. The setters and value-taking constructors of ParPrimitive
' and ParEnumerated pass the value through isValidValue with exceptionOnError True, so a bad value
' throws an exception that carries the parameter name instead of being stored. The ParBoolean
' setter converts the value directly instead. Copy constructors carry over the set flag, so a copy
' of an unset parameter stays unset.
Namespace Parameters

    ''' <summary>
    ''' Boolean parameter with no limits, options or file extensions; only the conversion to Boolean
    ''' decides validity.
    ''' </summary>
    <Serializable()> Public Class ParBoolean
        Implements IParameter, IParameterClass


        'Specifies whether a parameter must be considered or not
#Region "Attributes"
        Private mvarName As String
        Private mvarValue As Boolean
        ''' <summary>
        ''' Separates "never set" from a real False: the field mvarValue defaults to False, so only
        ''' this flag tells the two apart.
        ''' </summary>
        Private mvarBeenSet As Boolean = False
#End Region
        ''' <summary>
        ''' Reads the other instance's private fields directly, so the copy has the same set state
        ''' as the source.
        ''' </summary>
        Public Sub New(ByVal oldParameter As ParBoolean)
            mvarName = oldParameter.mvarName
            mvarValue = oldParameter.mvarValue
            mvarBeenSet = oldParameter.mvarBeenSet
        End Sub

        ''' <summary>
        ''' Supplying a value counts as setting it, so hasBeenSet is True from construction.
        ''' </summary>
        Public Sub New(ByVal parameterName As String, ByVal initialValue As Boolean)
            mvarName = parameterName
            mvarValue = initialValue
            mvarBeenSet = True
        End Sub

        ''' <summary>
        ''' Leaves mvarValue at its default False but unset, so Value returns Nothing until a value
        ''' is assigned.
        ''' </summary>
        Public Sub New(ByVal parametrName As String)
            mvarName = parametrName
            mvarBeenSet = False
        End Sub

        'Return true if somebody has set its value
        Public Function hasBeenSet() As Boolean Implements IParameter.hasBeenSet
            Return mvarBeenSet
        End Function

        'Returns the IParameterClass.
        'This means that each parameter must implement both IParameter and IParameterClass
        Public Function getParameterClass() As IParameterClass Implements IParameter.getParameterClass
            Return Me
        End Function

        'Name of the parameter. 
        Public ReadOnly Property Name() As String Implements IParameter.Name
            Get
                Return mvarName
            End Get
        End Property

        'Get or set the parameter value
        Public Property Value() As Object Implements IParameter.Value
            Get
                ' Returns Nothing instead of False while unset, so callers can tell a missing
                ' value from a false one.
                If mvarBeenSet Then Return mvarValue
                Return Nothing
            End Get
            Set(ByVal value As Object)
                ' Does not call isValidValue, so a value that cannot become Boolean throws from
                ' CType without the parameter name and leaves the flag as it was.
                mvarValue = CType(value, Boolean)
                mvarBeenSet = True
            End Set
        End Property

        'There are no lower limits if the parameter is boolean so always nothing is returned
        Public Function getLowerLimit() As Object Implements IParameterClass.getLowerLimit
            Return Nothing
        End Function

        'Only enumerated parameters have options, primitive and boolean parameters have not
        Public Function getOptions() As System.Collections.Hashtable Implements IParameterClass.getOptions
            Return Nothing
        End Function

        'There are no upper limits if the parameter is boolean so always nothing is returned
        Public Function getUpperLimit() As Object Implements IParameterClass.getUpperLimit
            Return Nothing
        End Function

        'It's always boolean because this is a boolean class
        Public Function isBoolean() As Boolean Implements IParameterClass.isBoolean
            Return True
        End Function

        'It's never enumerated because this is a boolean class
        Public Function isEnumerated() As Boolean Implements IParameterClass.isEnumerated
            Return False
        End Function

        'It's never primitive because this is a boolean class
        Public Function isPrimitive() As Boolean Implements IParameterClass.isPrimitive
            Return False
        End Function

        'Check if value is valid.
        Public Function isValidValue(ByVal value As Object, ByVal exceptionOnError As Boolean) As Boolean Implements IParameterClass.isValidValue
            Try
                ' Validity is just whether CType succeeds: True, "True" or 0 pass, while "abc"
                ' fails.
                Dim x As Boolean = CType(value, Boolean)
            Catch ex As Exception
                ' exceptionOnError chooses between throwing with the parameter name prefixed and
                ' quietly returning False.
                If exceptionOnError Then Throw New Exception("Parameter " & mvarName & ". " & ex.Message)
                Return False
            End Try
            Return True
        End Function

        Public Function isFile() As Boolean Implements IParameterClass.isFile
            Return False
        End Function

        Public Function DefaultExtensions() As System.Collections.ArrayList Implements IParameterClass.DefaultExtensions
            Return Nothing
        End Function

        Public Function isDate() As Boolean Implements IParameterClass.isDate
            Return False
        End Function

        Public Function isStrEnumerated() As Boolean Implements IParameterClass.isStrEnumerated
            Return False
        End Function
    End Class

    'Model parameter used as input for attenuation modeling
    <Serializable()> Public Class ParPrimitive
        Implements IParameterClass, IParameter

#Region "Attributes"
        Private mvarName As String
        ''' <summary>
        ''' Holds the value exactly as given, for example the string "3.5". The Value getter
        ''' converts it to the declared type on every read.
        ''' </summary>
        Private mvarValue As Object
        ''' <summary>
        ''' The limits are assigned only for Doble and Entero and otherwise stay 0; getLowerLimit
        ''' and getUpperLimit then return Nothing instead of these fields.
        ''' </summary>
        Private mvarLowerLimit As Double
        Private mvarUpperLimit As Double
        Private mvarParType As TipoParametro
        Private mvarBeenSet As Boolean = False
#End Region

#Region "Initialization"

        ''' <summary>
        ''' Copies the limits and type as well as the value, so the copy validates new values the
        ''' same way as the source.
        ''' </summary>
        Public Sub New(ByVal oldParameter As ParPrimitive)
            mvarName = oldParameter.mvarName
            mvarValue = oldParameter.mvarValue
            mvarLowerLimit = oldParameter.mvarLowerLimit
            mvarUpperLimit = oldParameter.mvarUpperLimit
            mvarParType = oldParameter.mvarParType
            mvarBeenSet = oldParameter.hasBeenSet
        End Sub

        ''' <summary>
        ''' The default limits of ±1e20 leave the value effectively unbounded. Because isValidValue
        ''' is called with exceptionOnError True, an invalid initial value makes the constructor
        ''' throw rather than produce an unset parameter.
        ''' </summary>
        Public Sub New(ByVal newName As String, ByVal newType As TipoParametro, ByVal newValue As Object, Optional ByVal lowLimit As Double = -1.0E+20, Optional ByVal upLimit As Double = 1.0E+20)
            mvarName = newName
            mvarParType = newType
            ' The limits must be stored before the isValidValue call below, because validation
            ' compares against them.
            Select Case newType
                Case TipoParametro.Doble, TipoParametro.Entero
                    mvarLowerLimit = lowLimit
                    mvarUpperLimit = upLimit
            End Select
            If isValidValue(newValue, True) Then
                mvarValue = newValue
                mvarBeenSet = True
            End If
        End Sub

        ''' <summary>
        ''' Declares the type and limits only; Value returns Nothing until something assigns it.
        ''' </summary>
        Public Sub New(ByVal newName As String, ByVal newType As TipoParametro, Optional ByVal lowLimit As Double = -1.0E+20, Optional ByVal upLimit As Double = 1.0E+20)
            mvarName = newName
            mvarParType = newType
            Select Case newType
                Case TipoParametro.Doble, TipoParametro.Entero
                    mvarLowerLimit = lowLimit
                    mvarUpperLimit = upLimit
            End Select
            mvarBeenSet = False
        End Sub
#End Region

#Region " IParameterClass "
        Public Function getLowerLimit() As Object Implements IParameterClass.getLowerLimit
            Select Case mvarParType
                Case TipoParametro.Doble, TipoParametro.Entero
                    Return mvarLowerLimit
                Case Else
                    Return Nothing
            End Select
        End Function

        Public Function getOptions() As System.Collections.Hashtable Implements IParameterClass.getOptions
            Return Nothing
        End Function

        Public Function getUpperLimit() As Object Implements IParameterClass.getUpperLimit
            Select Case mvarParType
                Case TipoParametro.Doble, TipoParametro.Entero
                    Return mvarUpperLimit
                Case Else
                    Return Nothing
            End Select
        End Function

        Public Function isBoolean() As Boolean Implements IParameterClass.isBoolean
            Return False
        End Function

        Public Function isFile() As Boolean Implements IParameterClass.isFile
            Return False
        End Function

        Public Function isEnumerated() As Boolean Implements IParameterClass.isEnumerated
            Return False
        End Function

        Public Function isPrimitive() As Boolean Implements IParameterClass.isPrimitive
            Return True
        End Function

#Region " Check validity "

        ''' <summary>
        ''' Validates against mvarParType. For a type other than Cadena, Entero or Doble, no case
        ''' runs and the function returns False without throwing, even when exceptionOnError is
        ''' True.
        ''' </summary>
        Public Function isValidValue(ByVal value As Object, ByVal exceptionOnError As Boolean) As Boolean Implements IParameterClass.isValidValue
            Try
                Select Case mvarParType
                    Case TipoParametro.Cadena
                        ' Any value that converts to String is accepted, with no limits.
                        Dim strValue As String = CType(value, String)
                        Return True

                    Case TipoParametro.Entero
                        ' CType rounds to an Integer, so comparing the rounded value with the
                        ' Double form catches fractional input. For example, 2.5 rounds to 2, 2.5
                        ' <> 2, and the value is rejected.
                        Dim int_value As Integer = CType(value, Integer)
                        If CType(value, Double) <> int_value Then Throw New Exception(value.ToString & " is not a properly formatted integer value. Please do not use decimal separator")
                        ' For string input, the string must not contain the separator opposite to
                        ' the local decimal separator. With "." as the local separator, "1,5" is
                        ' rejected here even if the conversion above accepted it.
                        If TypeOf (value) Is String Then
                            Dim sepDecimal As String = Various.OurDecimalSeparator()
                            Dim cad As String = CType(value, String).Trim
                            Select Case sepDecimal
                                Case "."
                                    If cad.Contains(",") Then Throw New Exception(cad + " is not a properly formatted double value. Please use " + sepDecimal + " as decimal separator")
                                Case ","
                                    If cad.Contains(".") Then Throw New Exception(cad + " is not a properly formatted double value. Please use " + sepDecimal + " as decimal separator")
                            End Select
                        End If
                        ' The bounds are inclusive: a value equal to mvarLowerLimit or
                        ' mvarUpperLimit passes. With limits 1 and 10, the value 0 fails here and
                        ' 10 passes.
                        If int_value < mvarLowerLimit Then Throw New Exception(int_value & " is smaller that its permitted lower value (" & mvarLowerLimit.ToString & ")")
                        If int_value > mvarUpperLimit Then Throw New Exception(int_value & " is larger that its permitted upper value (" & mvarUpperLimit.ToString & ")")
                        Return True
                    Case TipoParametro.Doble
                        ' A string that does not parse as a number throws here and is reported
                        ' through the Catch below.
                        Dim doble_value As Double = CType(value, Double)
                        If TypeOf (value) Is String Then
                            Dim sepDecimal As String = Various.OurDecimalSeparator()
                            Dim cad As String = CType(value, String).Trim
                            Select Case sepDecimal
                                Case "."
                                    If cad.Contains(",") Then Throw New Exception(cad + " is not a properly formatted double value. Please use " + sepDecimal + " as decimal separator")
                                Case ","
                                    If cad.Contains(".") Then Throw New Exception(cad + " is not a properly formatted double value. Please use " + sepDecimal + " as decimal separator")
                            End Select
                        End If
                        ' The same inclusive bounds as the integer branch, compared as Double
                        ' values.
                        If doble_value < mvarLowerLimit Then Throw New Exception(doble_value & " is smaller that its permitted lower value (" & mvarLowerLimit.ToString & ")")
                        If doble_value > mvarUpperLimit Then Throw New Exception(doble_value & " is larger that its permitted upper value (" & mvarUpperLimit.ToString & ")")
                        Return True
                End Select
            Catch ex As Exception
                ' Every failure reaches this point, whether from a conversion or an explicit
                ' throw. The message becomes "Parameter <name>. <reason>".
                If exceptionOnError Then Throw New Exception("Parameter " & mvarName & ". " & ex.Message)
                Return False
            End Try
        End Function
#End Region

        Public Function DefaultExtensions() As System.Collections.ArrayList Implements IParameterClass.DefaultExtensions
            Return Nothing
        End Function

        Public Function getParameterClass() As IParameterClass Implements IParameter.getParameterClass
            Return Me
        End Function
#End Region

#Region " IParameter "
        Public ReadOnly Property Name() As String Implements IParameter.Name
            Get
                Return mvarName
            End Get
        End Property

        Public Property Value() As Object Implements IParameter.Value
            Get
                ' Converts on every read, so a Doble parameter stored as the string "3.5" returns
                ' the Double 3.5.
                If Not mvarBeenSet Then Return Nothing
                Select Case mvarParType
                    Case TipoParametro.Doble
                        Return CType(mvarValue, Double)
                    Case TipoParametro.Entero
                        Return CType(mvarValue, Integer)
                    Case TipoParametro.Cadena
                        Return CType(mvarValue, String)
                    Case Else
                        Return Nothing
                End Select
            End Get
            Set(ByVal value As Object)
                ' Validation throws on a bad value, so the stored raw object is always one that
                ' passed isValidValue.
                If isValidValue(value, True) Then
                    mvarValue = value
                    mvarBeenSet = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' Not part of either interface; exposes the declared type to callers that hold a
        ''' ParPrimitive directly.
        ''' </summary>
        Public ReadOnly Property ParameterType() As TipoParametro
            Get
                Return mvarParType
            End Get
        End Property

        Public Function isDate() As Boolean Implements IParameterClass.isDate
            Return False
        End Function

        Public Function hasBeenSet() As Boolean Implements IParameter.hasBeenSet
            Return mvarBeenSet
        End Function

        Public Function isStrEnumerated() As Boolean Implements IParameterClass.isStrEnumerated
            Return False
        End Function


#End Region

    End Class

    'Enumerated parameter
    <Serializable()> Public Class ParEnumerated
        Implements IParameter, IParameterClass

        ''' <summary>
        ''' The selected option, which is one of the keys of mvarOptions once set.
        ''' </summary>
        Private mvarValue As Integer
        Private mvarName As String               'Name for this parameter
        ''' <summary>
        ''' The keys are the allowed integer values. isValidValue looks them up with a boxed
        ''' Integer, so keys stored as another numeric type do not match.
        ''' </summary>
        Private mvarOptions As Hashtable       'List of possible values for this class.
        Private mvarBeenSet As Boolean = False

        ''' <summary>
        ''' Rebuilds the option table entry by entry, so adding or removing options on the copy
        ''' leaves the original's table unchanged.
        ''' </summary>
        Public Sub New(ByVal oldPar As ParEnumerated)
            MyBase.New()
            mvarOptions = New Hashtable
            mvarValue = oldPar.mvarValue
            mvarName = oldPar.mvarName
            mvarBeenSet = oldPar.mvarBeenSet
            mvarOptions = New Hashtable
            For Each de As DictionaryEntry In oldPar.mvarOptions
                mvarOptions.Add(de.Key, de.Value)
            Next
        End Sub

        ''' <summary>
        ''' The options are copied before validation because isValidValue checks membership in
        ''' mvarOptions. A newValue that is not a key makes the constructor throw.
        ''' </summary>
        Public Sub New(ByVal newName As String, ByVal newOptions As Hashtable, ByVal newValue As Integer)
            MyBase.New()
            mvarOptions = New Hashtable
            mvarName = newName
            mvarOptions.Clear()
            For Each de As DictionaryEntry In newOptions
                mvarOptions.Add(de.Key, de.Value)
            Next
            If isValidValue(CInt(newValue), True) Then
                mvarValue = newValue
                mvarBeenSet = True
            End If
        End Sub

        ''' <summary>
        ''' Options only. mvarValue stays 0 but Value returns Nothing until a valid key is assigned.
        ''' </summary>
        Public Sub New(ByVal newName As String, ByVal newOptions As Hashtable)
            mvarOptions = New Hashtable
            mvarName = newName
            mvarOptions.Clear()
            For Each de As DictionaryEntry In newOptions
                mvarOptions.Add(de.Key, de.Value)
            Next
            mvarBeenSet = False
        End Sub

        Public Function getParameterClass() As IParameterClass Implements IParameter.getParameterClass
            Return Me
        End Function

        Public ReadOnly Property Name() As String Implements IParameter.Name
            Get
                Return mvarName
            End Get
        End Property

        Public Property Value() As Object Implements IParameter.Value
            Get
                If mvarBeenSet Then Return mvarValue
                Return Nothing
            End Get
            Set(ByVal value As Object)
                If isValidValue(value, True) Then
                    ' Stored as an Integer after validation, so a valid string such as "2" is kept
                    ' as 2.
                    mvarValue = CType(value, Integer)
                    mvarBeenSet = True
                End If
            End Set
        End Property

        Public Function getLowerLimit() As Object Implements IParameterClass.getLowerLimit
            Return Nothing
        End Function

        Public Function getOptions() As System.Collections.Hashtable Implements IParameterClass.getOptions
            ' Returns the table this parameter holds, not a copy, so changes made by the caller
            ' alter which values are valid.
            Return mvarOptions
        End Function

        Public Function getUpperLimit() As Object Implements IParameterClass.getUpperLimit
            Return Nothing
        End Function

        Public Function isBoolean() As Boolean Implements IParameterClass.isBoolean
            Return False
        End Function

        Public Function isEnumerated() As Boolean Implements IParameterClass.isEnumerated
            Return True
        End Function

        Public Function isPrimitive() As Boolean Implements IParameterClass.isPrimitive
            Return False
        End Function

        Public Function isFile() As Boolean Implements IParameterClass.isFile
            Return False
        End Function

        Public Function isDate() As Boolean Implements IParameterClass.isDate
            Return False
        End Function

        Public Function isValidValue(ByVal value As Object, ByVal exceptionOnError As Boolean) As Boolean Implements IParameterClass.isValidValue

            Try
                ' CType rounds non-integer numbers. With options {1, 2, 3}, the value 2.7 becomes
                ' 3 and is accepted, while 4 is rejected below.
                Dim intVal As Integer = CType(value, Integer)
                ' Strings containing the separator opposite to the local decimal separator are
                ' refused before the option lookup.
                If TypeOf (value) Is String Then
                    Dim sepDecimal As String = Various.OurDecimalSeparator()
                    Dim cad As String = CType(value, String).Trim
                    Select Case sepDecimal
                        Case "."
                            If cad.Contains(",") Then Throw New Exception(cad + " is not a properly formatted integer value. Please do not use decimal separator")
                        Case ","
                            If cad.Contains(".") Then Throw New Exception(cad + " is not a properly formatted integer value. Please do not use decimal separator")
                    End Select
                End If
                ' Membership in the option keys is the only range rule; there are no numeric
                ' limits.
                If mvarOptions.ContainsKey(intVal) Then Return True
                Throw New Exception(intVal & " is not a recognized valid value")
            Catch ex As Exception
                ' The message becomes "Parameter <name>: <reason>", with a colon where the other
                ' parameter classes use a period.
                If exceptionOnError Then Throw New Exception("Parameter " & mvarName & ": " & ex.Message)
                Return False
            End Try


        End Function

        Public Function DefaultExtensions() As System.Collections.ArrayList Implements IParameterClass.DefaultExtensions
            Return Nothing
        End Function

        Public Function hasBeenSet() As Boolean Implements IParameter.hasBeenSet
            Return mvarBeenSet
        End Function

        Public Function isStrEnumerated() As Boolean Implements IParameterClass.isStrEnumerated
            Return False
        End Function
    End Class

End Namespace
