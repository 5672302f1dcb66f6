' Holds a named date parameter bounded by an inclusive lower and upper date, and serves as its own
' type descriptor. The constructors and the Value setter pass candidates through isValidValue. A
' date outside the bounds is dropped without error and leaves the previous state, while a value
' that cannot convert to Date raises an exception. Until a date is accepted, Value reads as
' Nothing.
Imports Crisis2008.NewAttenuation.AttenuationInterfaces

Namespace Parameters
<Serializable()> Public Class ParDate
    Implements IParameterClass, IParameter

    ''' <summary>
    ''' The bounds are inclusive, so a date equal to either one is accepted.
    ''' </summary>
    Private mvarLowerLimit As Date
    Private mvarUpperLimit As Date
    Private mvarName As String
    Private mvarValue As Date
    ''' <summary>
    ''' Records whether mvarValue holds an accepted date; while it is False, Value's getter returns
    ''' Nothing.
    ''' </summary>
    Private mvarBeenSet As Boolean = False

    ''' <summary>
    ''' Copy constructor that duplicates every field, including the set flag.
    ''' </summary>
    Public Sub New(ByVal oldpar As ParDate)
        mvarLowerLimit = oldpar.mvarLowerLimit
        mvarUpperLimit = oldpar.mvarUpperLimit
        mvarName = oldpar.mvarName
        mvarValue = oldpar.mvarValue
        mvarBeenSet = oldpar.mvarBeenSet
    End Sub

    Public Sub New(ByVal newName As String, ByVal newValue As Date, ByVal lowLimit As Date, ByVal upLimit As Date)
        mvarLowerLimit = lowLimit
        mvarUpperLimit = upLimit

        ' The limits are assigned first because isValidValue compares against them; an
        ' out-of-range date leaves the parameter unset without any error.
        If isValidValue(newValue, True) Then
            mvarValue = newValue
            mvarBeenSet = True
        End If

        mvarName = newName
    End Sub

    ''' <summary>
    ''' Creates the parameter with no value, so hasBeenSet stays False until the Value setter
    ''' accepts one.
    ''' </summary>
    Public Sub New(ByVal newName As String, ByVal lowLimit As Date, ByVal upLimit As Date)
        mvarLowerLimit = lowLimit
        mvarUpperLimit = upLimit

        mvarBeenSet = False

        mvarName = newName
    End Sub

    Public Function DefaultExtensions() As System.Collections.ArrayList Implements IParameterClass.DefaultExtensions
        Return Nothing
    End Function

    Public Function getLowerLimit() As Object Implements IParameterClass.getLowerLimit
        Return mvarLowerLimit
    End Function

    Public Function getOptions() As System.Collections.Hashtable Implements IParameterClass.getOptions
        Return Nothing
    End Function

    Public Function getUpperLimit() As Object Implements IParameterClass.getUpperLimit
        Return mvarUpperLimit
    End Function

    Public Function isBoolean() As Boolean Implements IParameterClass.isBoolean
        Return False
    End Function

    Public Function isEnumerated() As Boolean Implements IParameterClass.isEnumerated
        Return False
    End Function

    Public Function isFile() As Boolean Implements IParameterClass.isFile
        Return False
    End Function

    Public Function isPrimitive() As Boolean Implements IParameterClass.isPrimitive
        Return False
    End Function

    Public Function isValidValue(ByVal value As Object, ByVal exceptionOnError As Boolean) As Boolean Implements IParameterClass.isValidValue
        Try
            ' This is an implicit conversion, so a non-date throws here, and the exception is
            ' rethrown only when exceptionOnError is True. For example, a date one day past the
            ' upper limit returns False without throwing.
            Dim dtevalue As Date = value
            If dtevalue < mvarLowerLimit Then Return False
            If dtevalue > mvarUpperLimit Then Return False
            Return True
        Catch ex As Exception
            If exceptionOnError Then Throw ex
            Return False
        End Try
    End Function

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
                Return mvarValue
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As Object)
            ' An out-of-range date is ignored here without error, so the prior value and flag
            ' remain.
            If isValidValue(Value, True) Then
                mvarValue = Value
                mvarBeenSet = True
            End If
        End Set
    End Property

    Public Function isDate() As Boolean Implements IParameterClass.isDate
        Return True
    End Function

    Public Function hasBeenSet() As Boolean Implements IParameter.hasBeenSet
        Return mvarBeenSet
    End Function

    Public Function isStrEnumerated() As Boolean Implements IParameterClass.isStrEnumerated
        Return False
    End Function
End Class
End Namespace
