' Base implementation of a seismicity class whose settings live in a table of IParameter objects
' keyed by name. SetParameters checks a whole batch of new values first and collects every error.
' Only if the batch is fully valid does it assign the values, and it raises mvarHasChanged when
' any value actually differs. The other members read that table, read public properties by name,
' or return a copy of the object.
Imports Crisis.Geometry
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.Parametros.Interfases

<Serializable()> Public Class BaseSeismicity
    Implements IOutterSeismicity
    ''' <summary>
    ''' Raised by SetParameters when an assigned value differs from the stored one; nothing in this
    ''' class clears it.
    ''' </summary>
    Friend mvarHasChanged As Boolean = False
    Friend mvarParameters As New Hashtable()
    ''' <summary>
    ''' The list follows Hashtable enumeration order, not insertion order; an empty table gives an
    ''' empty list.
    ''' </summary>
    Public Function getParameterArray() As ArrayList Implements IOutterSeismicity.getParameterArray
        Dim enumCol As IEnumerator
        Dim ic As ICollection = mvarParameters.Values
        enumCol = ic.GetEnumerator()
        enumCol.Reset()

        Dim resp As New ArrayList()
        While enumCol.MoveNext()
            resp.Add(enumCol.Current)
        End While
        Return resp
    End Function
    Public ReadOnly Property MyClassName() As String Implements IOutterSeismicity.MyClassName
        Get
            Return Me.ToString
        End Get
    End Property
    ''' <summary>
    ''' The key is used exactly as given, with no trimming, and an unknown key throws instead of
    ''' returning Nothing.
    ''' </summary>
    Public ReadOnly Property Parameter(ByVal key As String) As Parametros.Interfases.IParameter Implements IOutterSeismicity.Parameter
        Get
            If mvarParameters.ContainsKey(key) Then
                Return CType(mvarParameters.Item(key), Parametros.Interfases.IParameter)
            Else
                Throw New Exception("Parameter " & key & " does not exist")
            End If
        End Get
    End Property
    Public Overridable Sub SetParameters(ByVal datFilePath As String, ByVal newParameters As Hashtable) Implements IOutterSeismicity.SetParameters
        Dim defaultFileDirectoies As New List(Of String)
        defaultFileDirectoies.Add("Empty")

        ' excList gathers every failure message so one exception can report them all, and
        ' auxParameters holds the values that passed until the whole batch has been checked.
        Dim excList As New ArrayList()
        Dim auxParameters As New Hashtable()
        Dim newParameter As New DictionaryEntry

        'Respetaremos los valor actual en tanto en cuanto no tengamos uno nuevo que valide o que represente un nuevo valor por defecto si no existiera uno previo
        'En le fichero a medio camino reinaran los por defecto de los ficheros a medio camino
        For Each newParameter In newParameters
            ' Keys are trimmed before lookup, so an input key with padding spaces still matches a
            ' stored name.
            If mvarParameters.ContainsKey(Trim(newParameter.Key.ToString)) Then
                Dim parClass As IParameterClass = CType(mvarParameters(Trim(newParameter.Key.ToString)), IParameter).getParameterClass
                ' A file-type value is first replaced by an absolute path resolved against
                ' datFilePath, so both validation and the stored value use the resolved name.
                If parClass.isFile Then newParameter.Value = Crisis2008.Text.Text.getAbsoluteFileName(newParameter.Value.ToString.Trim, datFilePath, defaultFileDirectoies)
                Try
                    parClass.isValidValue(newParameter.Value, True)
                    ' This Add sits inside the Try, so two input keys that trim to the same name
                    ' add a message to excList instead of escaping.
                    auxParameters.Add(Trim(newParameter.Key.ToString), newParameter.Value)
                Catch ex As Exception
                    excList.Add(ex.Message)
                End Try
            Else
                excList.Add("Parameter " & newParameter.Key.ToString & " does not exist in seismicity class " & MyClassName)
            End If
        Next

        ' Throwing before the assignment loop means a batch with any error changes no parameter
        ' and leaves mvarHasChanged untouched.
        If excList.Count > 0 Then Throw New Crisis2008.Exceptions.CrisisException(excList)

        'Manejo los valores iniciales (auxiliares), OJO! existe un detectot de cambios
        Dim valor As DictionaryEntry
        For Each valor In auxParameters
            Dim parametro As IParameter = mvarParameters.Item(valor.Key)
            ' Equal values are still reassigned; only a real difference raises the flag.
            If Not parametro.ValueIsEqualTo(valor.Value) Then mvarHasChanged = True
            parametro.Value = valor.Value
        Next
    End Sub
    ''' <summary>
    ''' Returns the public property of that name.
    ''' </summary>
    Public Overridable Function GetSeismicityParameter(ByVal name As String) As Object Implements IOutterSeismicity.GetSeismicityParameter
        Return CallByName(Me, name, CallType.Get)
    End Function
    Public Function SuperClon() As ISeismicity Implements IOutterSeismicity.SuperClon
        ' The copy is cast to ISeismicity, which throws InvalidCastException unless the runtime
        ' type implements that interface.
        Return CType(WELTEZO.CopiaProfunda.CopiaProfunda.SuperClon(Me), ISeismicity)
    End Function
End Class
