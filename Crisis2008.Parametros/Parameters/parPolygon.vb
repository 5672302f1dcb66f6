' Holds a polygon-valued parameter and checks candidate polygons against a minimum vertex count
' and, unless complex shapes are allowed, against IsComplex. Both constructors call IgualaCon on
' the private instance instead of storing the caller's object. The copy constructor behind getCopy
' also carries over the limits and the set flag. Assigning Value validates with exceptions enabled
' and then stores the given object itself, so the caller and the parameter share one Poligono.
' ValueIsEqualTo is a reference test on that stored object. As a descriptor, isPolygon is its only
' type test that answers True, and it returns empty option and extension collections.
Imports Crisis.Geometry
Imports Crisis2008.Parametros.Interfases

Namespace Parameters

<Serializable()> Public Class ParPolygon
    Implements Interfases.IParameter, Interfases.IParameterClass

    Private mvarName As String = ""
    Private mvarLabel As String = ""
    ''' <summary>
    ''' Starts as its own instance built with 0, which the constructors then update in place through
    ''' IgualaCon.
    ''' </summary>
    Private mvarPoligono As New Poligono(0)
    Private mvarBeenSet As Boolean = False
    ''' <summary>
    ''' When False, isValidValue rejects any polygon for which IsComplex reports true.
    ''' </summary>
    Private mvarCanBeComplex As Boolean
    ''' <summary>
    ''' Clamped to at least 0 by the value constructor; the copy constructor takes the source's
    ''' value as it is.
    ''' </summary>
    Private mvarMinNumberVertex As Integer

    Public Sub New(ByVal oldParameter As ParPolygon)
        mvarName = oldParameter.mvarName
        mvarLabel = oldParameter.mvarLabel

        ' Calls IgualaCon on this object's own Poligono instead of taking the source's reference.
        mvarPoligono.IgualaCon(oldParameter.mvarPoligono)
        mvarBeenSet = oldParameter.mvarBeenSet
        mvarCanBeComplex = oldParameter.mvarCanBeComplex
        mvarMinNumberVertex = oldParameter.mvarMinNumberVertex

    End Sub

    Public Sub New(ByVal newName As String, ByVal newLabel As String, ByVal newValue As Poligono, ByVal minNumberOfVertex As Integer, Optional ByVal canBeComplex As Boolean = False)
        mvarPoligono.IgualaCon(newValue)
        mvarName = newName
        mvarLabel = newLabel
        mvarBeenSet = True
        mvarCanBeComplex = canBeComplex
        ' The initial polygon is stored without going through isValidValue. A negative minimum
        ' such as -3 becomes 0, so the vertex check then accepts any count.
        mvarMinNumberVertex = Math.Max(minNumberOfVertex, 0)
    End Sub

    '--------------------------------------
    '      solve Interface IParameter
    '--------------------------------------
    Public Function getParameterClass() As Interfases.IParameterClass Implements Interfases.IParameter.getParameterClass
        Return Me
    End Function

    Public Function hasBeenSet() As Boolean Implements Interfases.IParameter.hasBeenSet
        Return mvarBeenSet
    End Function

    Public ReadOnly Property Name() As String Implements Interfases.IParameter.Name
        Get
            Return mvarName
        End Get
    End Property

    Public ReadOnly Property Label() As String Implements Interfases.IParameter.Label
        Get
            Return mvarLabel
        End Get
    End Property

    Public Property Value() As Object Implements Interfases.IParameter.Value
        Get
            ' Returns the stored instance itself, not a copy, so a caller who changes it changes
            ' the parameter's value too.
            If mvarBeenSet Then Return mvarPoligono

            Return Nothing
        End Get
        Set(ByVal value As Object)
            'Run time test
            getParameterClass.isValidValue(value, True)
            'Finished test. Set new value.
            mvarPoligono = CType(value, Poligono)
            ' Only reached after isValidValue passes, because a failed check throws before
            ' mvarPoligono is replaced.
            mvarBeenSet = True
        End Set
    End Property
    '--------------------------------------
    '      end of solve Interface IParameter
    '--------------------------------------

    Public Function ValueIsEqualTo(newValue As Object) As Boolean Implements Interfases.IParameter.ValueIsEqualTo
        If isValidValue(newValue, False) Then
            Dim usingThis As Poligono = CType(newValue, Poligono)
            ' A separate Poligono with the same vertices gives False. Values that fail validation
            ' also give False instead of throwing.
            Return usingThis Is mvarPoligono    'True only if both variables point to the same object
        End If

        Return False

    End Function


    Public Function DefaultExtensions() As System.Collections.ArrayList Implements Interfases.IParameterClass.DefaultExtensions
        ' Returns a new empty list rather than Nothing, so callers can enumerate it without a null
        ' check.
        Return New ArrayList() 'no extensions defined For polygons
    End Function

    Public Function getLowerLimit() As Object Implements Interfases.IParameterClass.getLowerLimit
        Return Nothing
    End Function

    Public Function getOptions() As System.Collections.Hashtable Implements Interfases.IParameterClass.getOptions
        ' Returns an empty table rather than Nothing, so callers can enumerate it without a null
        ' check.
        Return New Hashtable()
    End Function

    Public Function getUpperLimit() As Object Implements Interfases.IParameterClass.getUpperLimit
        Return Nothing
    End Function

    Public Function isBoolean() As Boolean Implements Interfases.IParameterClass.isBoolean
        Return False
    End Function

    Public Function isDate() As Boolean Implements Interfases.IParameterClass.isDate
        Return False
    End Function

    Public Function isEnumerated() As Boolean Implements Interfases.IParameterClass.isEnumerated
        Return False
    End Function

    Public Function isFile() As Boolean Implements Interfases.IParameterClass.isFile
        Return False
    End Function

    Public Function isPolygon() As Boolean Implements Interfases.IParameterClass.isPolygon
        Return True
    End Function

    Public Function isPrimitive() As Boolean Implements Interfases.IParameterClass.isPrimitive
        Return False
    End Function

    Public Function isStrEnumerated() As Boolean Implements Interfases.IParameterClass.isStrEnumerated
        Return False
    End Function


    Public Function isValidValue(ByVal value As Object, ByVal exceptionOnError As Boolean) As Boolean Implements Interfases.IParameterClass.isValidValue
        Try
            ' Only ArgumentException and its subclasses are caught below. A value of another type
            ' makes CType throw InvalidCastException, and that escapes even when exceptionOnError
            ' is False.
            Dim usingThis As Poligono = CType(value, Poligono)

            'Check the minimum number of vertex
            If usingThis.Nver < mvarMinNumberVertex Then
                ' With a minimum of 3, a polygon whose Nver is 2 fails here.
                ' ArgumentOutOfRangeException derives from ArgumentException, so the handler below
                ' catches it.
                Throw New ArgumentOutOfRangeException("Polygon.Nver", "Polygon requires at least " & mvarMinNumberVertex & " vertex. Currently has only " & usingThis.Nver & ".")
            End If

            'If complex polygons are not allowed then check it.
            If Not mvarCanBeComplex Then
                Dim whereThere As String = ""
                ' whereThere is passed to IsComplex, and its content after the call becomes the
                ' exception message.
                If usingThis.IsComplex(whereThere) Then
                    Throw New ArgumentException(whereThere)
                End If
            End If

        Catch ex As ArgumentException
            If exceptionOnError Then
                ' Rethrows the caught object, either the vertex-count error or the complexity
                ' error, to the caller.
                Throw ex
            End If

            Return False
        End Try

        ' Reached when both checks pass or the complexity check is skipped.
        Return True

    End Function

    Public Function getCopy() As Interfases.IParameter Implements Interfases.IParameter.getCopy
        Dim newCopy As New ParPolygon(Me)
        Return newCopy
    End Function
End Class


End Namespace
