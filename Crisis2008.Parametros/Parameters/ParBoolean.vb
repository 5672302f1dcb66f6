' Holds a single Boolean parameter with a name, a label and a flag that records whether a value
' was ever given, and serves both as the parameter and as its own class descriptor. Value returns
' Nothing until the flag is set. The flag is set by the three-argument constructor, by copying a
' set parameter, or by assigning Value. Assignment converts with CType, so input that cannot
' become a Boolean raises the conversion error before the flag changes. As a descriptor it reports
' no limits, options or extensions, and isBoolean is its only type test that answers True.
Imports Crisis2008.Parametros.Interfases

Namespace Parameters

<Serializable()> Public Class ParBoolean
    Implements IParameter, IParameterClass

    Private mvarName As String
    Private mvarLabel As String = ""
    Private mvarValue As Boolean
    ''' <summary>
    ''' Stays False until a value is supplied, and the Value getter uses it to return Nothing
    ''' instead of the stored default of False.
    ''' </summary>
    Private mvarBeenSet As Boolean = False

    '--------------------------------------
    '      solve Interface IParameter
    '--------------------------------------


    Public Function hasBeenSet() As Boolean Implements IParameter.hasBeenSet
        Return mvarBeenSet
    End Function

    Public Function getParameterClass() As IParameterClass Implements IParameter.getParameterClass
        Return Me
    End Function

    Public ReadOnly Property Name() As String Implements IParameter.Name
        Get
            Return mvarName
        End Get
    End Property

    Public ReadOnly Property Label() As String Implements IParameter.Label
        Get
            Return mvarLabel
        End Get
    End Property

    Public Property Value() As Object Implements IParameter.Value
        Get
            ' Callers must test for Nothing, because an unset parameter does not report False.
            If mvarBeenSet Then Return mvarValue

            Return Nothing
        End Get
        Set(ByVal value As Object)
            'Run time test
            mvarValue = CType(value, Boolean)
            'Finished test. Set new value.
            mvarBeenSet = True
        End Set
    End Property
    '--------------------------------------
    '      end of solve Interface IParameter
    '--------------------------------------

    '--------------------------------------
    '      solve Interface IParameterClass
    '--------------------------------------
    Public Function getLowerLimit() As Object Implements IParameterClass.getLowerLimit
        Return Nothing  'No Lower Limit
    End Function

    Public Function getOptions() As System.Collections.Hashtable Implements IParameterClass.getOptions
        Return Nothing  'No Options
    End Function

    Public Function getUpperLimit() As Object Implements IParameterClass.getUpperLimit
        Return Nothing   'No Upper Limit
    End Function

    Public Function isBoolean() As Boolean Implements IParameterClass.isBoolean
        Return True
    End Function

    Public Function isEnumerated() As Boolean Implements IParameterClass.isEnumerated
        Return False
    End Function

    Public Function isPrimitive() As Boolean Implements IParameterClass.isPrimitive
        Return False
    End Function

    Public Function isValidValue(ByVal value As Object, ByVal exceptionOnError As Boolean) As Boolean Implements IParameterClass.isValidValue
        Try
            ' Validity means only that CType succeeds: Nothing converts to False and counts as
            ' valid, a number gives False for 0 and True otherwise, and an unconvertible string
            ' throws into the handler below.
            Dim dummy As Boolean = CType(value, Boolean)
            Return True
        Catch ex As Exception
            If exceptionOnError Then
                ' Wraps the conversion error so its message starts with the parameter name, for
                ' example "Parameter Flag. ", and the original exception type is not kept.
                Throw New Exception("Parameter " & mvarName & ". " & ex.Message)
            End If
            Return False
        End Try
    End Function
    '--------------------------------------
    '    end of solve Interface IParameterClass
    '--------------------------------------

    '--------------------------------------
    '    start solve Interface IParameterClass
    '--------------------------------------
    Public Function isFile() As Boolean Implements IParameterClass.isFile
        Return False
    End Function

    Public Function isPolygon() As Boolean Implements IParameterClass.isPolygon
        Return False
    End Function

    Public Function DefaultExtensions() As System.Collections.ArrayList Implements IParameterClass.DefaultExtensions
        Return Nothing  'No extenxions defined for booleans
    End Function

    Public Function isDate() As Boolean Implements Interfases.IParameterClass.isDate
        Return False
    End Function

    Public Function isStrEnumerated() As Boolean Implements IParameterClass.isStrEnumerated
        Return False
    End Function
    '--------------------------------------
    '    end of solve Interface IParameterClass
    '--------------------------------------


    Public Sub New(ByVal parameterName As String, ByVal newLabel As String, ByVal initialValue As Boolean)
        mvarName = parameterName
        mvarLabel = newLabel
        mvarValue = initialValue
        ' Supplying an initial value counts as setting the parameter.
        mvarBeenSet = True
    End Sub

    Public Sub New(ByVal parametrName As String, ByVal newLabel As String)
        mvarName = parametrName
        mvarLabel = newLabel
        ' mvarValue keeps its default False, but Value still returns Nothing until something is
        ' assigned.
        mvarBeenSet = False
    End Sub

    ''' <summary>
    ''' Copies every field, including the set flag, so a copy of an unset parameter stays unset;
    ''' getCopy builds its result through this constructor.
    ''' </summary>
    Public Sub New(ByVal oldParameter As ParBoolean)
        Me.mvarName = oldParameter.mvarName
        Me.mvarLabel = oldParameter.mvarLabel
        mvarValue = oldParameter.mvarValue

        Me.mvarBeenSet = oldParameter.mvarBeenSet
    End Sub


    Public Function ValueIsEqualTo(newValue As Object) As Boolean Implements Interfases.IParameter.ValueIsEqualTo
        If isValidValue(newValue, False) Then
            Dim vHere As Boolean = CType(newValue, Boolean)
            ' Compares with mvarValue even when unset, so an unset parameter matches Nothing or
            ' False: Nothing converts to False, and False equals the default of mvarValue.
            Return (vHere = mvarValue)
        End If

        Return False
    End Function


    Public Function getCopy() As Interfases.IParameter Implements Interfases.IParameter.getCopy
        Dim newCopy As New ParBoolean(Me)
        Return newCopy
    End Function
End Class

End Namespace
