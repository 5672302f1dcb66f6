' Keeps a geometry's named parameters in a hashtable keyed by name and applies bulk updates to
' them. LoadData checks every incoming entry first and gathers all problems into one
' CrisisException. Only when no entry fails does it write the values, setting HasChanged when any
' value actually differs. Derived geometries fill mvarParametros in their constructors and read it
' back through Parameter and getParameter.
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.Text
Imports System.Math
Imports Crisis2008.Exceptions

<Serializable()> Public Class BaseGeometry
  Implements IOutterGeometry

  ''' <summary>
  ''' Filled by derived classes: keys are the parameter names, values are the IParameter objects.
  ''' </summary>
  Friend mvarParametros As New Hashtable
  Private mvarHasChanged As Boolean = False
  ''' <summary>
  ''' Incoming keys are trimmed before lookup, and file-type values are turned into absolute paths
  ''' against datFilePath before they are validated.
  ''' </summary>
  Public Sub LoadData(newParameters As Hashtable, datFilePath As String) Implements IOutterGeometry.LoadData
    Dim FilePaths As Generic.List(Of String) = New Generic.List(Of String) From {"Empty"}

    Dim myObject As Object
    Dim myLoadParameters As ArrayList = New ArrayList
    Dim myOrderedPars As Hashtable = New Hashtable
    Dim myValue As DictionaryEntry
    Dim myEnum As IDictionaryEnumerator = newParameters.GetEnumerator()
    While myEnum.MoveNext()
      myObject = myEnum.Current
      myValue = CType(myObject, DictionaryEntry)
      If mvarParametros.ContainsKey(Trim(myValue.Key.ToString)) Then
        Dim oClass As IParameterClass = DirectCast(mvarParametros(Trim(myValue.Key.ToString)), IParameter).getParameterClass
        If oClass.isFile Then myValue.Value = getAbsoluteFileName(myValue.Value.ToString.Trim, datFilePath, FilePaths)
        Try
          oClass.isValidValue(myValue.Value, True)
          myOrderedPars.Add(Trim(myValue.Key.ToString), myValue.Value)
        Catch ex As Exception
          myLoadParameters.Add(ex.Message)
        End Try
      Else
        myLoadParameters.Add("Parameter " & myValue.Key.ToString & " does not exist in seismicity class " & Me.MyClassName)
      End If
    End While
    ' Throwing here, before the second loop, means one bad entry leaves every stored parameter
    ' untouched, and the caller gets all messages at once.
    If myLoadParameters.Count > 0 Then
      Throw New CrisisException(myLoadParameters)
    End If
    Dim myIEnum As IDictionaryEnumerator = myOrderedPars.GetEnumerator()
    While myIEnum.MoveNext()
      myObject = myIEnum.Current
      Dim item As DictionaryEntry = myObject
      Dim myPar As IParameter = mvarParametros(item.Key)
      ' An entry equal to the current value does not raise HasChanged, so reloading identical data
      ' reports no change.
      If myPar.ValueIsEqualTo(item.Value) = False Then
        mvarHasChanged = True
      End If
      myPar.Value = item.Value
    End While
  End Sub

  Public ReadOnly Property MyClassName As String Implements IOutterGeometry.MyClassName
    Get
      Return Me.ToString()
    End Get
  End Property

  Public ReadOnly Property Parameter(key As String) As IParameter Implements IOutterGeometry.Parameter
    Get
      ' Unknown keys raise a plain Exception rather than returning Nothing, and getParameter
      ' behaves the same way because it goes through here.
      If mvarParametros.ContainsKey(key) Then
        Return mvarParametros(key)
      Else
        Throw New Exception("Parameter " & key & " does not exist")
      End If
    End Get
  End Property

  Public Overridable Function getParameter(ByVal name As String) As Object Implements IOutterGeometry.getParameter
    Return Parameter(name).Value
  End Function

  Public ReadOnly Property HasChanged() As Boolean Implements IOutterGeometry.HasChanged
    Get
      Return mvarHasChanged
    End Get
  End Property

  ''' <summary>
  ''' The order follows Hashtable enumeration, which is not the order the parameters were added.
  ''' </summary>
  Public Function getParameterArray() As System.Collections.ArrayList Implements IOutterGeometry.getParameterArray
    Dim myParametros As System.Collections.ArrayList
    Dim dEnum As IDictionaryEnumerator
    Dim DE As DictionaryEntry
    myParametros = New ArrayList
    dEnum = mvarParametros.GetEnumerator
    While dEnum.MoveNext
      DE = CType(dEnum.Current, DictionaryEntry)
      myParametros.Add(DE.Value)
    End While
    Return myParametros
  End Function
End Class
