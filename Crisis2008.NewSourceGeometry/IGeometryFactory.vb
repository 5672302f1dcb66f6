Imports Crisis2008.Geometry

''' --------------------------------------------------------------------------------
''' <summary>
''' Crea un objeto de tipo IGeometry a partir del identificador
''' correspondiente a una clase segun los parametros de Crisis
''' </summary>
''' --------------------------------------------------------------------------------
<Serializable()> Public Class IGeometryFactory

    Private Shared mvarClasesIncluidas As Hashtable

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Clases incluidas, indexadas por su nombre de identificacion
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Public Shared ReadOnly Property ClasesIncluidas() As Hashtable
        Get
            ' This returns the shared table itself, so an entry added here becomes a name
            ' getGeometryFromName accepts; its value must be a full type name.
            Return mvarClasesIncluidas
        End Get
    End Property

    Shared Sub New()
        mvarClasesIncluidas = New Hashtable
        mvarClasesIncluidas.Clear()
        mvarClasesIncluidas.Add("GeometryArea", "Crisis2008.NewSourceGeometry.GeometryArea")
        mvarClasesIncluidas.Add("GeometryLine", "Crisis2008.NewSourceGeometry.GeometryLine")
        mvarClasesIncluidas.Add("GeometrySSG", "Crisis2008.NewSourceGeometry.GeometrySSG")
        mvarClasesIncluidas.Add("GeometryGrid", "Crisis2008.NewSourceGeometry.GeometryGrid")
    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Devuelve IGeometry a partir del nombre de la clase
    ''' </summary>
    ''' <param name="className">class name</param>
    ''' <param name="msg">devuelve mensaje de error</param>
    ''' <returns>IGeometry</returns>
    ''' --------------------------------------------------------------------------------
    Public Shared Function getGeometryFromName(ByVal className As String, ByRef msg As String) As IGeometry
        Dim algoName As String = "Crisis2008.NewSourceGeometry"
        msg = ""
        ' Lookup uses the Hashtable's default case-sensitive comparison, so "geometryarea" is
        ' reported as not existing.
        If mvarClasesIncluidas.ContainsKey(className) Then
            Try
                Dim typeName As String = mvarClasesIncluidas(className).ToString
                Dim objIGeometry As IGeometry
                ' The first argument is the assembly name, so every registered type must live
                ' in an assembly named Crisis2008.NewSourceGeometry and have a public
                ' parameterless constructor; load or construction failures land in the Catch
                ' below.
                Dim objHandle As System.Runtime.Remoting.ObjectHandle = Activator.CreateInstance(algoName, typeName)
                ' A type that does not implement IGeometry throws InvalidCastException here,
                ' which is also returned through msg.
                objIGeometry = CType(objHandle.Unwrap, IGeometry)

                Return objIGeometry
            Catch ex As Exception
                msg = ex.Message
                Return Nothing
            End Try
        Else
            msg = "Class " & className & " does not exist"
            Return Nothing
        End If
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Devuelve IGeometry a partir del codigo OldSourceCode
    ''' </summary>
    ''' <param name="oldsourceCode">SourceDef1</param>
    ''' <param name="msg">devuelve mensaje de error</param>
    ''' <returns>IGeometry</returns>
    ''' --------------------------------------------------------------------------------
    Public Shared Function getGeometryFromCode(ByVal oldsourceCode As Short, ByRef msg As String) As IGeometry
        msg = ""
        Dim className As String = ""
        Select Case oldsourceCode
            ' Code 2 has no geometry and falls to Case Else together with any other unmapped
            ' value.
            Case 0
                className = "GeometryArea"
            Case 1
                className = "GeometryLine"
            Case 3
                className = "GeometrySSG"
            Case 4
                className = "GeometryGrid"
            Case Else
                msg = "Unrecognized old source code: " & oldsourceCode.ToString
                Return Nothing
        End Select

        ' msg is cleared again inside getGeometryFromName and only set on failure.
        Return getGeometryFromName(className, msg)
    End Function

End Class
