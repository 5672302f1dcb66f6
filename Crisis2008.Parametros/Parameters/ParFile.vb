Namespace Parameters

    'these are parameters that will be load as files

    ''' <summary>Use to define a parameter that requires as input a file (i.e. TIN filename)</summary>
    <Serializable()> _
    Public Class ParFile
        Implements Interfases.IParameter
        Implements Interfases.IParameterClass

        ReadOnly Property Label() As String Implements Interfases.IParameter.Label
            Get
                Return mvarLabel
            End Get
        End Property

#Region "  Local variables  "
        Private mvarValue As String
        Private mvarName As String
        Private mvarLabel As String = ""

        ''' <summary>
        ''' DefaultExtensions hands out this list itself, so a caller that edits it changes this
        ''' parameter's extensions.
        ''' </summary>
        Private mvarDefaultExtensions As ArrayList
        ''' <summary>
        ''' When True, a blank name or the "Empty" marker passes validation even though no such file
        ''' exists.
        ''' </summary>
        Private mvarCanBeEmpty As Boolean = False
        Private mvarBeenSet As Boolean = False
#End Region

#Region "  Instantiation  "
        ''' <summary>Copy constructor
        ''' </summary>
        ''' <param name="oldPar">Old parameter to copy from</param>
        Public Sub New(ByVal oldPar As ParFile)

            mvarCanBeEmpty = oldPar.mvarCanBeEmpty

            mvarValue = oldPar.mvarValue
            mvarName = oldPar.mvarName
            mvarLabel = oldPar.mvarLabel
            mvarBeenSet = oldPar.mvarBeenSet

            ' Extensions go into a fresh list so the copy and the original can be edited
            ' independently.
            mvarDefaultExtensions = New ArrayList
            For Each deExt As Object In oldPar.mvarDefaultExtensions
                mvarDefaultExtensions.Add(deExt)
            Next

        End Sub

        ''' <summary> New parameter to be associated to a file location and name
        ''' </summary>
        ''' <param name="newName">Name of the parameter (it should always be unique)</param>
        ''' <param name="newValue">Actual value of the parameter</param>
        ''' <param name="newLabel">Label or brief description to be shown to user</param>
        ''' <param name="newDefExtensions">Default extensions for use, including also [All files, *.*]</param>
        ''' <param name="canBeEmpty">Set to true if not a major problem if file is not valid</param>
        Public Sub New(ByVal newName As String, ByVal newValue As String, ByVal newLabel As String, _
                       ByVal newDefExtensions As ArrayList, Optional ByVal canBeEmpty As Boolean = False)
            ' The initial value is stored without validation, and the parameter counts as set even
            ' if the file does not exist or the value is Nothing.
            mvarValue = newValue
            mvarName = newName
            mvarLabel = newLabel
            mvarDefaultExtensions = New ArrayList
            ' Each extension is stored as its string form; a Nothing list throws here.
            For i As Integer = 0 To newDefExtensions.Count - 1
                mvarDefaultExtensions.Add((newDefExtensions.Item(i)).ToString)
            Next
            mvarBeenSet = True
            mvarCanBeEmpty = canBeEmpty
        End Sub
#End Region

        ''' <summary>Returns the default extensions that one might want to use for a file parameter
        ''' </summary>
        ''' <value>Only used for File parameters</value>
        ''' <returns>Default extensions, usually including also "All files, *.*"</returns>
        Function DefaultExtensions() As System.Collections.ArrayList Implements Interfases.IParameterClass.DefaultExtensions
            Return mvarDefaultExtensions
        End Function

        Function getParameterClass() As Interfases.IParameterClass Implements Interfases.IParameter.getParameterClass
            Return Me
        End Function

        ReadOnly Property Name() As String Implements Interfases.IParameter.Name
            Get
                Return mvarName
            End Get
        End Property

        ''' <summary>Returns and Sets the value of the parameter with all the necessary checks.
        ''' </summary>
        ''' <value>A string with the file name of the parameter</value>
        ''' <returns>Returns a string or Nothing if it has not been set
        ''' </returns>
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
            Set(ByVal value As Object)
                ' Throws unless the file exists or a blank is allowed, so the lines below run only
                ' for an accepted value.
                isValidValue(value, True)
                ' Blank input is stored as the marker "Empty", which isValidValue accepts back
                ' only when empty values are allowed.
                If CStr(value).Trim = "" Then
                    mvarValue = "Empty"
                Else
                    ' Non-blank values are stored untrimmed, although existence was checked on the
                    ' trimmed text: " a.txt " is kept with its spaces.
                    mvarValue = value.ToString
                End If
                mvarBeenSet = True
            End Set
        End Property


        ''' <summary>Checks whether the newly given value is equal to the one inside modPar</summary>
        ''' <param name="newValue">The value to check</param><returns>true/false </returns>
        Function ValueIsEqualTo(ByVal newValue As Object) As Boolean Implements Interfases.IParameter.ValueIsEqualTo
            ' Compares raw text with the stored text; a blank newValue, valid when blanks are
            ' allowed, also matches the stored "Empty" marker.
            If isValidValue(newValue, False) Then
                Return (CStr(newValue) = mvarValue) Or (CStr(newValue).Trim = "" And mvarValue = "Empty")
            End If
            Return False
        End Function

        Function getLowerLimit() As Object Implements Interfases.IParameterClass.getLowerLimit
            Return Nothing
        End Function

        Function getOptions() As System.Collections.Hashtable Implements Interfases.IParameterClass.getOptions
            Return Nothing
        End Function

        Function getUpperLimit() As Object Implements Interfases.IParameterClass.getUpperLimit
            Return Nothing
        End Function

        Function isBoolean() As Boolean Implements Interfases.IParameterClass.isBoolean
            Return False
        End Function

        Function isEnumerated() As Boolean Implements Interfases.IParameterClass.isEnumerated
            Return False
        End Function

        Function isPrimitive() As Boolean Implements Interfases.IParameterClass.isPrimitive
            Return False
        End Function

        Function isFile() As Boolean Implements Interfases.IParameterClass.isFile
            Return True
        End Function


        ''' <summary>Checks for the validity and possibly throws an exception if it's not  legal
        ''' </summary>
        ''' <param name="value">The value to check</param>
        ''' <param name="exceptionOnError">If set to true, an exception detailing the error will be produced</param>
        ''' <remarks>In this value HERE we check that the file exists, or that it is empty when
        ''' an empty value is allowed
        ''' </remarks>
        Function isValidValue(ByVal value As Object, ByVal exceptionOnError As Boolean) As Boolean Implements Interfases.IParameterClass.isValidValue
            Try
                ' A Nothing value fails on Trim and is handled by the Catch like any other invalid
                ' value.
                Dim aux As String = CStr(value).Trim
                ' File.Exists returns False rather than throwing for an empty or malformed path or
                ' a directory, so those fall through to the checks below. Existence is checked
                ' only at validation time.
                Dim ifile As Boolean = IO.File.Exists(aux)
                If ifile Then Return True

                'Special case in which we allow the file name to be empty
                If mvarCanBeEmpty And ((aux = "Empty") Or (aux = "")) Then Return True

                ' Thrown only to reach the Catch, which either rethrows it or turns it into False.
                Throw New Exception("File " & aux & " does not exist")

            Catch ex As Exception
                If exceptionOnError Then

                    Throw ex
                End If
                Return False
            End Try
        End Function

        Function isDate() As Boolean Implements Interfases.IParameterClass.isDate
            Return False
        End Function

        Function isPolygon() As Boolean Implements Interfases.IParameterClass.isPolygon
            Return False
        End Function

        Function hasBeenSet() As Boolean Implements Interfases.IParameter.hasBeenSet
            Return mvarBeenSet
        End Function

        Function isStrEnumerated() As Boolean Implements Interfases.IParameterClass.isStrEnumerated
            Return False
        End Function

        ''' <summary>Returns a copy of this parameter, that can then be stored in any data structure
        ''' </summary>
        ''' <returns>A copy of the parameter</returns>
        Public Function getCopy() As Interfases.IParameter Implements Interfases.IParameter.getCopy
            Dim newpar As New ParFile(Me)
            Return newpar
        End Function

    End Class

    ''' <summary>Used to define a parameter that expects a date and time</summary>
    <Serializable()> _
    Public Class ParDate
        Implements Interfases.IParameter
        Implements Interfases.IParameterClass


#Region "  Local variables  "
        Private mvarLowerLimit As Date
        Private mvarUpperLimit As Date
        Private mvarName As String
        Private mvarLabel As String = ""
        Private mvarValue As Date
        Private mvarBeenSet As Boolean = False
#End Region

#Region "  Instantiation  "
        ''' <summary>Creates a copy of the provided parameter</summary>
        Public Sub New(ByVal oldpar As ParDate)
            mvarLowerLimit = oldpar.mvarLowerLimit
            mvarUpperLimit = oldpar.mvarUpperLimit
            mvarName = oldpar.mvarName
            mvarLabel = oldpar.mvarLabel
            ' All copied fields are dates, strings or flags, so the copy shares nothing that can
            ' be changed.
            mvarValue = oldpar.mvarValue
            mvarBeenSet = oldpar.mvarBeenSet
        End Sub

        ''' <summary>Defines a new date parameter, with proper validity range limits
        ''' </summary>
        ''' <param name="newName">Unique name of the parameter</param>
        ''' <param name="newLabel">Label or simple description to be shown to user</param>
        ''' <param name="lowLimit">Lower limit of permitted value</param>
        ''' <param name="upLimit">Upper limit of permitted value</param>
        ''' <param name="newValue">optional value to set this parameter to if omitted it will have the default value</param>
        Public Sub New(ByVal newName As String, ByVal newLabel As String, _
                       ByVal lowLimit As Date, ByVal upLimit As Date, _
                       Optional ByVal newValue As Date = #12:00:00 AM#)
            mvarLowerLimit = lowLimit
            mvarUpperLimit = upLimit
            mvarName = newName
            mvarLabel = newLabel
            mvarBeenSet = False
            ' The Date default, midnight of 1 January 0001, means no initial value. An initial
            ' value outside the limits is dropped without error and the parameter stays unset.
            If newValue <> #12:00:00 AM# Then
                If isValidValue(newValue, False) Then
                    mvarValue = newValue
                    mvarBeenSet = True
                End If
            End If
        End Sub
#End Region

        ''' <summary>Returns the default extensions that one might want to use for a file parameter
        ''' </summary>
        ''' <value>Only used for File parameters</value>
        ''' <returns>Default extensions, usually including also "All files, *.*"</returns>
        Function DefaultExtensions() As System.Collections.ArrayList Implements Interfases.IParameterClass.DefaultExtensions
            Return Nothing
        End Function

        Function getLowerLimit() As Object Implements Interfases.IParameterClass.getLowerLimit
            Return mvarLowerLimit
        End Function

        Function getOptions() As System.Collections.Hashtable Implements Interfases.IParameterClass.getOptions
            Return Nothing
        End Function

        Function getUpperLimit() As Object Implements Interfases.IParameterClass.getUpperLimit
            Return mvarUpperLimit
        End Function

        Function isBoolean() As Boolean Implements Interfases.IParameterClass.isBoolean
            Return False
        End Function

        Function isEnumerated() As Boolean Implements Interfases.IParameterClass.isEnumerated
            Return False
        End Function

        Function isFile() As Boolean Implements Interfases.IParameterClass.isFile
            Return False
        End Function

        Function isPolygon() As Boolean Implements Interfases.IParameterClass.isPolygon
            Return False
        End Function

        Function isPrimitive() As Boolean Implements Interfases.IParameterClass.isPrimitive
            Return False
        End Function

        Function isValidValue(ByVal value As Object, ByVal exceptionOnError As Boolean) As Boolean Implements Interfases.IParameterClass.isValidValue
            Dim myDate As Date
            Try
                ' CDate accepts a Date or a string it can parse; anything else throws into the
                ' Catch.
                myDate = CDate(value)

                ' Both limits are inclusive. An out-of-range date is handled by the Catch like a
                ' failed conversion.
                If myDate < mvarLowerLimit Then Throw New Exception("Date " & myDate.ToString & " is below the lower limit")
                If myDate > mvarUpperLimit Then Throw New Exception("Date " & myDate.ToString & " is above the upper limit")

                Return True
            Catch ex As Exception
                If exceptionOnError Then
                    Throw ex
                End If
                Return False
            End Try
        End Function

        Function getParameterClass() As Interfases.IParameterClass Implements Interfases.IParameter.getParameterClass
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

        ''' <summary>Returns and sets the date. The date MUST be provided through Visual Basic DateTimer Picker widget format 
        ''' YYYY-MM-DD HH:MM:SS
        ''' </summary>
        ''' <value>The previously validated value</value>
        ''' <returns>Returns a date or Nothing if it has not been set</returns>
        ''' <remarks>The property calles <see cref="isValidValue"/> directly. </remarks>
        Public Property Value() As Object Implements Interfases.IParameter.Value
            Get
                ' Date is a value type, so an unset parameter would otherwise read as 1 January
                ' 0001; Nothing marks it as unset.
                If mvarBeenSet Then
                    Return mvarValue
                End If
                Return Nothing
            End Get
            Set(ByVal newValue As Object)
                ' An out-of-range date throws here, so the old value stays in place and the caller
                ' sees the error.
                If isValidValue(newValue, True) Then
                    mvarValue = CDate(newValue)
                    mvarBeenSet = True
                End If
            End Set
        End Property


        ''' <summary>Checks whether the newly given value is equal to the one inside modPar</summary>
        ''' <param name="newValue">The value to check</param><returns>true/false </returns>
        Function ValueIsEqualTo(ByVal newValue As Object) As Boolean Implements Interfases.IParameter.ValueIsEqualTo
            If isValidValue(newValue, False) Then
                ' Equality covers the full date and time, so two values that differ only in
                ' seconds are unequal.
                Return (CDate(newValue) = (mvarValue))
            End If
            Return False
        End Function

        Function isDate() As Boolean Implements Interfases.IParameterClass.isDate
            Return True
        End Function

        ''' <summary>Checks whether the parameter has been set or not
        ''' </summary>
        ''' <returns>TRUE when the value has been set, FALSE when the value is set to the default</returns>
        Public Function hasBeenSet() As Boolean Implements Interfases.IParameter.hasBeenSet
            Return mvarBeenSet
        End Function

        Function isStrEnumerated() As Boolean Implements Interfases.IParameterClass.isStrEnumerated
            Return False
        End Function

        ''' <summary>Returns a copy of this parameter, that can then be stored in any data structure
        ''' </summary>
        ''' <returns>A copy of the parameter</returns>
        Public Function getCopy() As Interfases.IParameter Implements Interfases.IParameter.getCopy
            Dim newpar As New ParDate(Me)
            Return newpar
        End Function
    End Class

    ''' <summary>Used to define an enumerated string parameter</summary>
    <Serializable()> _
    Public Class ParStrEnumerated
        Implements Interfases.IParameter
        Implements Interfases.IParameterClass

#Region "  Local variables  "
        Private mvarValue As String
        Private mvarName As String
        Private mvarLabel As String = ""
        ''' <summary>
        ''' Keys must be Strings: validation looks values up by their string form, so a key stored
        ''' as a number never matches.
        ''' </summary>
        Private mvarOptions As New Hashtable
        Private mvarBeenSet As Boolean = False
#End Region

#Region "  Instantiation  "


        ''' <summary>Parameter's copy constructor
        ''' </summary>
        ''' <param name="oldpar">The older parameter</param>
        Public Sub New(ByVal oldpar As ParStrEnumerated)

            mvarValue = oldpar.mvarValue
            mvarName = oldpar.mvarName
            mvarLabel = oldpar.mvarLabel
            mvarBeenSet = oldpar.mvarBeenSet

            ' The options are copied into a new table so the copy and the original can be changed
            ' independently; the label objects themselves are shared.
            mvarOptions = New Hashtable
            Dim de As DictionaryEntry
            For Each de In oldpar.mvarOptions
                mvarOptions.Add(de.Key, de.Value)
            Next
        End Sub

        ''' <summary>Defines a new string-enumerated parameter. The options will be a list of
        ''' ID->Label relationships, so the ID must be a valid value, but the widget
        ''' might be able to visualize by its Label. The defined ID-values pairs will be the only accepted values.
        ''' </summary>
        ''' <param name="newName">Unique name of the parameter</param>  
        ''' <param name="newLabel">Label or simple description to be shown to user</param>
        ''' <param name="newOptions">List of possible options as an associative array ID->Label where 
        ''' the ID is a String
        ''' </param>
        ''' <param name="newValue">default value, one from the list of IDs</param>
        Public Sub New(ByVal newName As String, ByVal newLabel As String, ByVal newOptions As Hashtable, ByVal newValue As String)
            mvarName = newName
            mvarLabel = newLabel
            mvarOptions.Clear()
            Dim de As DictionaryEntry
            ' Keys come from a Hashtable, so Add never meets a duplicate; a Nothing table throws.
            For Each de In newOptions
                mvarOptions.Add(de.Key, de.Value)
            Next
            ' An initial value that is not one of the keys throws, so the object is never created
            ' holding an invalid value.
            If isValidValue(newValue, True) Then
                mvarValue = newValue
                mvarBeenSet = True
            End If
        End Sub

        ''' <summary>Defines a new String Enumerated parameter, the user will not be allowed to define a starting value
        ''' </summary>
        ''' <param name="newName">Unique name of the parameter</param>
        ''' <param name="newLabel">Label or simple description to be shown to user</param>
        ''' <param name="newOptions">List of possible options as an associative array ID->Label where
        ''' the ID is a String
        ''' </param>
        Public Sub New(ByVal newName As String, ByVal newLabel As String, _
                              ByVal newOptions As Hashtable)
            mvarName = newName
            mvarLabel = newLabel
            mvarOptions.Clear()
            Dim de As DictionaryEntry

            For Each de In newOptions
                mvarOptions.Add(de.Key, de.Value)
            Next
            mvarBeenSet = False
        End Sub

#End Region

        Function getParameterClass() As Interfases.IParameterClass Implements Interfases.IParameter.getParameterClass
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

        ''' <summary>Returns and sets the parameter value</summary>
        ''' <value>The string value of the enumerated parameter, ONLY ONE OF THE
        ''' IDs VALUES ALLOWED
        ''' </value>
        ''' <returns>The current value of the parameter, as String
        ''' </returns>
        Property Value() As Object Implements Interfases.IParameter.Value
            Get
                If mvarBeenSet Then
                    Return mvarValue.ToString
                End If
                Return Nothing
            End Get
            Set(ByVal newValue As Object)
                If isValidValue(newValue, True) Then
                    ' Stored as its string form: a number 3 is accepted only if "3" is a key.
                    mvarValue = newValue.ToString
                    mvarBeenSet = True
                End If
            End Set
        End Property


        ''' <summary>Checks whether the newly given value is equal to the one inside modPar</summary>
        ''' <param name="newValue">The value to check</param><returns>booleans </returns>
        Function ValueIsEqualTo(ByVal newValue As Object) As Boolean Implements Interfases.IParameter.ValueIsEqualTo
            If isValidValue(newValue, False) Then
                Return (CStr(newValue) = mvarValue)
            End If
            Return False
        End Function

        Function getCopy() As Interfases.IParameter Implements Interfases.IParameter.getCopy
            Dim newpar As New ParStrEnumerated(Me)
            Return newpar
        End Function

        Function getLowerLimit() As Object Implements Interfases.IParameterClass.getLowerLimit
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the table itself; editing it changes which values are accepted.
        ''' </summary>
        Function getOptions() As System.Collections.Hashtable Implements Interfases.IParameterClass.getOptions
            Return mvarOptions
        End Function

        Function getUpperLimit() As Object Implements Interfases.IParameterClass.getUpperLimit
            Return Nothing
        End Function

        Function isBoolean() As Boolean Implements Interfases.IParameterClass.isBoolean
            Return False
        End Function

        Function isEnumerated() As Boolean Implements Interfases.IParameterClass.isEnumerated
            Return False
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

        Function isPolygon() As Boolean Implements Interfases.IParameterClass.isPolygon
            Return False
        End Function

        Function isValidValue(ByVal value As Object, ByVal exceptionOnError As Boolean) As Boolean Implements Interfases.IParameterClass.isValidValue
            Dim flagValid As Boolean = False
            Dim paso As String = ""
            Try
                ' A Nothing value throws on ToString and is reported through the Catch as an
                ' invalid value.
                Dim aux As String = value.ToString

                If mvarOptions.ContainsKey(aux) Then Return True
                Throw New Exception(aux & " is not a recognized valid value")
            Catch ex As Exception
                If exceptionOnError Then
                    ' Wrapped as "Parameter <name>: <reason>" so the caller can tell which
                    ' parameter failed.
                    Throw New Exception("Parameter " & mvarName & ": " & ex.Message)
                End If
                Return False
            End Try
        End Function

        Function DefaultExtensions() As System.Collections.ArrayList Implements Interfases.IParameterClass.DefaultExtensions
            Return Nothing
        End Function

        Function hasBeenSet() As Boolean Implements Interfases.IParameter.hasBeenSet
            Return mvarBeenSet
        End Function

        Function isStrEnumerated() As Boolean Implements Interfases.IParameterClass.isStrEnumerated
            Return True
        End Function
    End Class
End Namespace
