' Holds a named text parameter whose value must be one of the keys of an options table, and serves
' as its own type descriptor. Each constructor copies the options into a private Hashtable. Values
' are checked with isValidValue before being stored, and an unknown value raises an exception that
' names the parameter. Value reads as Nothing until a value is accepted.
Imports Crisis2008.NewAttenuation.AttenuationInterfaces

Namespace Parameters
<Serializable()> _
Public Class ParStrEnumerated
    Implements IParameterClass, IParameter

    Private mvarValue As String
    Private mvarName As String
    ''' <summary>
    ''' The option keys are the valid values; the entries' values are kept, but this class's checks
    ''' never read them.
    ''' </summary>
    Private mvarOptions As New Hashtable
    Private mvarBeenSet As Boolean = False

#Region " Public Methods and Properties "

    ''' <summary>
    ''' Copy constructor that copies the options entry by entry into a new table, so later additions
    ''' to either table do not reach the other.
    ''' </summary>
    Public Sub New(ByVal oldpar As ParStrEnumerated)
        mvarValue = oldpar.mvarValue
        mvarName = oldpar.mvarName
        mvarBeenSet = oldpar.mvarBeenSet

        mvarOptions = New Hashtable
        Dim enumer As IDictionaryEnumerator
        Dim option1 As DictionaryEntry

        enumer = oldpar.mvarOptions.GetEnumerator
        Do While enumer.MoveNext
            option1 = enumer.Current
            mvarOptions.Add(option1.Key, option1.Value)
        Loop
    End Sub

    ''' <summary>
    ''' mvarName is set before validation so that any error message names the parameter; an invalid
    ''' newValue throws, and construction fails.
    ''' </summary>
    Public Sub New(ByVal newName As String, ByVal newOptions As Hashtable, ByVal newValue As String)
        mvarName = newName

        mvarOptions.Clear()
        Dim enumer As IDictionaryEnumerator
        Dim option1 As DictionaryEntry

        enumer = newOptions.GetEnumerator
        Do While enumer.MoveNext
            option1 = enumer.Current
            mvarOptions.Add(option1.Key, option1.Value)
        Loop

        If isValidValue(newValue, True) Then
            mvarValue = newValue
            mvarBeenSet = True
        End If
    End Sub

    ''' <summary>
    ''' Builds the option table without choosing a value, so hasBeenSet stays False.
    ''' </summary>
    Public Sub New(ByVal newName As String, ByVal newOptions As Hashtable)
        mvarName = newName
        mvarOptions.Clear()
        Dim enumer As IDictionaryEnumerator
        Dim option1 As DictionaryEntry

        enumer = newOptions.GetEnumerator
        Do While enumer.MoveNext
            option1 = enumer.Current
            mvarOptions.Add(option1.Key, option1.Value)
        Loop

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

    Property Value() As Object Implements IParameter.Value
        Get
            If mvarBeenSet Then
                Return mvarValue.ToString
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As Object)
            ' An invalid value throws rather than being skipped, so a failed assignment leaves the
            ' old value and flag unchanged.
            If isValidValue(Value, True) Then
                mvarValue = Value.ToString
                mvarBeenSet = True
            End If
        End Set
    End Property

    Public Function getLowerLimit() As Object Implements IParameterClass.getLowerLimit
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the live table, so any change a caller makes alters which values are accepted from
    ''' then on.
    ''' </summary>
    Public Function getOptions() As System.Collections.Hashtable Implements IParameterClass.getOptions
        Return mvarOptions
    End Function

    Public Function getUpperLimit() As Object Implements IParameterClass.getUpperLimit
        Return Nothing
    End Function

    Public Function isBoolean() As Boolean Implements IParameterClass.isBoolean
        Return False
    End Function

    Public Function isEnumerated() As Boolean Implements IParameterClass.isEnumerated
        Return False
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
        Dim result As Boolean = False
        Dim msg As String = ""

        Try
            ' The lookup uses the value's text in this object's own Hashtable, which compares
            ' string keys case-sensitively: with keys "Rock" and "Soil", "Soil" passes and "soil"
            ' fails. Non-string keys never match. Nothing throws on ToString and is handled like
            ' an unknown value.
            Dim strValue As String = value.ToString
            Dim valueExists As Boolean = mvarOptions.ContainsKey(strValue)
            If valueExists Then Return True
            Throw New Exception(strValue & " is not a recognized valid value")
        Catch ex As Exception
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
        Return True
    End Function

#End Region

End Class
End Namespace
