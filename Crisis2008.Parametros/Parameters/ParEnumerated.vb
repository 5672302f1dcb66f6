Namespace Parameters

    ''' <summary>Defines a parameter that takes integer values from a list of options
    ''' </summary>
    <Serializable()> _
    Public Class ParEnumerated
        Implements Interfases.IParameter
        Implements Interfases.IParameterClass

#Region "  Local variables  "
        Private mvarValue As Integer
        Private mvarName As String
        Private mvarLabel As String = ""
        ''' <summary>
        ''' Keys must be boxed Integers: lookup uses the Integer from CInt, which never equals a
        ''' Long, Short or String key with the same number.
        ''' </summary>
        Private mvarOptions As New Hashtable
        Private mvarBeenSet As Boolean = False
#End Region

#Region "  Instantiation  "

        ''' <summary>Copy constructor
        ''' </summary>
        ''' <param name="oldPar">Parameter to copy from</param>
        Public Sub New(ByVal oldPar As ParEnumerated)
            mvarValue = oldPar.mvarValue
            mvarName = oldPar.mvarName
            mvarLabel = oldPar.mvarLabel
            mvarBeenSet = oldPar.mvarBeenSet

            mvarOptions = New Hashtable
            Dim de As DictionaryEntry
            For Each de In oldPar.mvarOptions
                mvarOptions.Add(de.Key, de.Value)
            Next
        End Sub

        ''' <summary>Creates a new Enumerated parameter, with a list of options.
        ''' </summary>
        ''' <param name="newName">Unique name of the parameter</param>
        ''' <param name="newOptions">set of possible values and their associated labels</param>
        ''' <param name="newValue">optional new valued, provided it is one of the options</param>
        ''' <param name="newLabel">optional label or description</param>
        Public Sub New(ByVal newName As String, ByVal newOptions As Hashtable, Optional ByVal newValue As Integer = -1, Optional ByVal newLabel As String = "")
            mvarName = newName
            mvarLabel = newLabel
            mvarOptions.Clear()
            Dim de As DictionaryEntry
            For Each de In newOptions
                mvarOptions.Add(de.Key, de.Value)
            Next
            ' -1 means no initial value, so -1 cannot be set from here even if it is an option;
            ' the Value setter can still set it.
            If newValue = -1 Then
                mvarBeenSet = False
            Else
                ' An initial value that is not an option throws, so the object is never created
                ' holding it.
                If isValidValue(newValue, True) Then
                    mvarValue = newValue
                    mvarBeenSet = True
                Else
                    mvarBeenSet = False
                End If
            End If
        End Sub
#End Region

        ''' <summary>Enqueries the parameterClass of this instance</summary>
        ''' <returns>The Parameter Class for this instance (the instance itself)</returns>
        Public Function getParameterClass() As Interfases.IParameterClass Implements Interfases.IParameter.getParameterClass
            Return Me
        End Function

        ReadOnly Property Name() As String Implements Interfases.IParameter.Name
            Get
                Return mvarName
            End Get
        End Property

        ReadOnly Property Label() As String Implements Interfases.IParameter.Label
            Get
                Return mvarLabel
            End Get
        End Property

        ''' <summary>Returns and sets the value of the paramter. The value
        ''' It can only be one of the Options returned by <see cref="#getOptions"></see>
        ''' </summary>
        ''' <value>Modifies the current value of the parameter</value>
        ''' <returns>Returns the current value of the parameter</returns>
        ''' <remarks>The setting operates through <see cref="isValidValue"></see>
        ''' with the exception flag set to true, so it will throw an exception in case
        ''' of an invalid value
        ''' </remarks>
        Property Value() As Object Implements Interfases.IParameter.Value
            Get
                If mvarBeenSet Then
                    Return mvarValue
                End If
                Return Nothing
            End Get
            Set(ByVal newValue As Object)
                If isValidValue(newValue, True) Then
                    ' Stored as an Integer whatever was given: the string "3" is kept as 3.
                    mvarValue = CInt(newValue)
                    mvarBeenSet = True
                End If
            End Set
        End Property


        ''' <summary>Checks whether the newly given value is equal to the one inside modPar</summary>
        ''' <param name="newValue">The value to check</param><returns>true/false </returns>
        Function ValueIsEqualTo(ByVal newValue As Object) As Boolean Implements Interfases.IParameter.ValueIsEqualTo
            If isValidValue(newValue, False) Then
                Return (CInt(newValue) = mvarValue)
            End If
            Return False
        End Function

        Function getCopy() As Interfases.IParameter Implements Interfases.IParameter.getCopy
            Dim newpar As New ParEnumerated(Me)
            Return newpar
        End Function

        ''' <summary>Returns the minimum permitted value</summary>
        ''' <value>Only for use for primitive integer and double values</value>
        ''' <returns>The minimum permitted value.</returns>
        ''' <remarks>The current class does not perform validity check, that is done
        ''' by <see cref="#isValidvalue"></see>
        ''' </remarks>
        Function getLowerLimit() As Object Implements Interfases.IParameterClass.getLowerLimit
            Return Nothing
        End Function

        ''' <summary>For enumerated parameters, returns a hashtable with the relevant information
        ''' </summary>
        ''' <value>Only for use for enumerated parameters</value>
        ''' <returns>HashTable, with the keys to use, and the associated values
        ''' for proper visualization
        ''' </returns>
        Function getOptions() As System.Collections.Hashtable Implements Interfases.IParameterClass.getOptions
            ' Returns the table itself; editing it changes which values are accepted.
            Return mvarOptions
        End Function

        ''' <summary>Returns the maximum-permitted value
        ''' </summary>
        ''' <value>Only for use in primitive integer and double values</value>
        ''' <returns>The maximum permitted value</returns>
        ''' <remarks>The current class does not perform validity check, that is done
        ''' by <see cref="#isValidvalue"></see>
        ''' </remarks>
        Function getUpperLimit() As Object Implements Interfases.IParameterClass.getUpperLimit
            Return Nothing
        End Function

        Function isBoolean() As Boolean Implements Interfases.IParameterClass.isBoolean
            Return False
        End Function

        Function isEnumerated() As Boolean Implements Interfases.IParameterClass.isEnumerated
            Return True
        End Function

        Function isPrimitive() As Boolean Implements Interfases.IParameterClass.isPrimitive
            Return False
        End Function

        Function isFile() As Boolean Implements Interfases.IParameterClass.isFile
            Return False
        End Function

        Function isDate() As Boolean Implements Interfases.IParameterClass.isDate
            Return False
        End Function

        Function isStrEnumerated() As Boolean Implements Interfases.IParameterClass.isStrEnumerated
            Return False
        End Function


        Public Function isValidValue(ByVal value As Object, ByVal exceptionOnError As Boolean) As Boolean Implements Interfases.IParameterClass.isValidValue
            Dim flagValid As Boolean = False
            Dim paso As String = ""
            Try
                ' Conversion runs first: text that CInt cannot parse throws into the Catch, and
                ' the separator check below applies only to strings.
                Dim aux As Integer = CInt(value)
                If CDbl(value) <> aux Then Throw New Exception(value.ToString & " is not a properly formatted integer value. Please do not use decimal separator")
                If TypeOf value Is String Then
                    Dim dsep As String = Various.OurDecimalSeparator
                    Dim valstr As String = CStr(value).Trim
                    ' Rejects a string containing whichever of "." and "," is not the decimal
                    ' separator from Various.OurDecimalSeparator; with "." as separator, "1,000"
                    ' fails here.
                    Select Case dsep
                        Case "."
                            If valstr.Contains(",") Then Throw New Exception(valstr & " is not a properly formatted integer value. Please do not use decimal separator")
                        Case ","
                            If valstr.Contains(".") Then Throw New Exception(valstr & " is not a properly formatted integer value. Please do not use decimal separator")
                    End Select
                End If


                If mvarOptions.ContainsKey(aux) Then Return True
                Throw New Exception(aux & " is not a recognized valid value")
            Catch ex As Exception
                If exceptionOnError Then
                    ' Wrapped as "Parameter <name>: <reason>", the same form as ParStrEnumerated.
                    Throw New Exception("Parameter " & mvarName & ": " & ex.Message)
                End If
                Return False
            End Try
        End Function


        ''' <summary> We return NOthing because this is not required and has no meaning in this class 
        ''' </summary>
        Function DefaultExtensions() As System.Collections.ArrayList Implements Interfases.IParameterClass.DefaultExtensions
            Return Nothing
        End Function

        Function isPolygon() As Boolean Implements Interfases.IParameterClass.isPolygon
            Return False
        End Function

        Function hasBeenSet() As Boolean Implements Interfases.IParameter.hasBeenSet
            Return mvarBeenSet
        End Function
    End Class
End Namespace
