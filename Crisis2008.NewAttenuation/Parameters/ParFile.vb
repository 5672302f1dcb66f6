' Holds a named parameter that names a file path, together with a list of default extensions, and
' serves as its own type descriptor. Unlike ParDate and ParStrEnumerated, neither the constructors
' nor the Value setter check the path; isValidValue, which tests that the file exists, must be
' called separately. Value reads as Nothing until a path is supplied.
Imports Crisis2008.NewAttenuation.AttenuationInterfaces

Namespace Parameters
<serializable()> _
Public Class ParFile
    Implements IParameterClass, IParameter

    Private mvarValue As String
    Private mvarName As String
    ''' <summary>
    ''' Extensions are stored as strings, and DefaultExtensions hands out this same list, so a
    ''' caller's edits change it.
    ''' </summary>
    Private mvarDefaultExtensions As ArrayList
    Private mvarBeenSet As Boolean = False

    ''' <summary>
    ''' Copy constructor that rebuilds the extension list so the copy and the original do not share
    ''' one list, though the elements are added as they stand.
    ''' </summary>
    Public Sub New(ByVal oldPar As ParFile)
        mvarValue = oldPar.mvarValue
        mvarName = oldPar.mvarName
        mvarBeenSet = oldPar.mvarBeenSet

        mvarDefaultExtensions = New ArrayList
        Dim extension As Object

        For Each extension In oldPar.mvarDefaultExtensions
            mvarDefaultExtensions.Add(extension)
        Next

    End Sub

    ''' <summary>
    ''' Stores newValue as given, without a check, and marks it set; newDefExtensions must not be
    ''' Nothing, and each item is converted with ToString.
    ''' </summary>
    Public Sub New(ByVal newName As String, ByVal newValue As String, ByVal newDefExtensions As ArrayList)
        mvarValue = newValue
        mvarName = newName

        mvarDefaultExtensions = New ArrayList
        Dim i As Integer

        For i = 0 To newDefExtensions.Count - 1
            mvarDefaultExtensions.Add(newDefExtensions(i).ToString)
        Next

        mvarBeenSet = True
    End Sub

    ''' <summary>
    ''' Works like the constructor above but takes no value, so hasBeenSet is False until Value is
    ''' assigned.
    ''' </summary>
    Public Sub New(ByVal newName As String, ByVal newDefExtensions As ArrayList)
        mvarName = newName

        mvarDefaultExtensions = New ArrayList
        Dim i As Integer

        For i = 0 To newDefExtensions.Count - 1
            mvarDefaultExtensions.Add(newDefExtensions(i).ToString)
        Next

        mvarBeenSet = False
    End Sub

    Public Function DefaultExtensions() As System.Collections.ArrayList Implements IParameterClass.DefaultExtensions
        Return mvarDefaultExtensions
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
            ' Any object is accepted and turned into text; assigning Nothing raises an exception
            ' from ToString.
            mvarValue = Value.ToString
            mvarBeenSet = True
        End Set
    End Property

    Public Function getLowerLimit() As Object Implements IParameterClass.getLowerLimit
        Return Nothing
    End Function

    Public Function getOptions() As System.Collections.Hashtable Implements IParameterClass.getOptions
        Return Nothing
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
        Return True
    End Function

    Public Function isValidValue(ByVal value As Object, ByVal exceptionOnError As Boolean) As Boolean Implements IParameterClass.isValidValue
        Try
            ' Only the file's existence is checked, not its extension. A missing file raises the
            ' message below, which is caught and then either rethrown or turned into False. For
            ' example, a path to a deleted file with exceptionOnError False returns False.
            Dim strFile As String = value
            If Not IO.File.Exists(strFile) Then Throw New Exception("File " & strFile & " does not exist")
            Return True
        Catch ex As Exception
            If exceptionOnError Then Throw ex
            Return False
        End Try
    End Function

    Public Function isDate() As Boolean Implements IParameterClass.isDate
        Return False
    End Function

    Public Function hasBeenSet() As Boolean Implements IParameter.hasBeenSet
        Return mvarBeenSet
    End Function

    Public Function isStrEnumerated() As Boolean Implements IParameterClass.isStrEnumerated
        Return False
    End Function
End Class
End Namespace
