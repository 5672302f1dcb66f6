Imports System.Reflection
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' Class to generate AME objects
''' </summary>
Public Class AMEFactory

    ''' <summary>
    ''' Class to store the IAME valid classes as ClassNAme(String),AssemblyNAme(String)
    ''' </summary>
    Private Shared clasesValidas As New Collections.Hashtable

    ''' <summary>
    ''' Generate an object of the registered class named in the AME file
    ''' </summary>
    ''' <param name="filename">The AME file</param>
    ''' <returns>IAME object of the class named in the AME file</returns>
    Public Shared Function getAME(ByVal filename As String) As IAME
        Dim result As IAME
        Dim nombreClase As String = ""

        ' A missing file raises InvalidCastException rather than FileNotFoundException, so callers
        ' that catch only InvalidCastException also handle this case.
        If Not File.Exists(filename) Then Throw New System.InvalidCastException("AME file " & filename & " does not exist. An IAME object cannot be generated")

        Dim filestream As New FileStream(filename, FileMode.Open, FileAccess.Read)
        Dim brfile As BinaryReader
        brfile = New BinaryReader(filestream)
        Try
            ' BinaryReader.ReadString expects a length-prefixed string. If the file starts with
            ' plain text this may return garbage or throw; on a throw the name becomes empty and
            ' the text fallback below is used.
            nombreClase = brfile.ReadString
        Catch ex As Exception
            nombreClase = ""
        End Try

        ' The binary stream is closed before the StreamReader below reopens the same file.
        filestream.Close()

        ' Any name containing "xml" is sent to the AMESVarios.AMETortuga class, whatever else the
        ' name holds.
        If nombreClase.Contains("xml") Then
            nombreClase = "AMESVarios.AMETortuga"
        End If

        If clasesValidas.Contains(nombreClase) Then
            ' The table maps full type name to assembly name, so CreateInstance loads the assembly
            ' by that name.
            result = Activator.CreateInstance(clasesValidas(nombreClase).ToString, nombreClase).Unwrap
        Else
            ' Fallback for files whose first line is the class name in plain text.
            Dim varAME As New IO.StreamReader(filename, False)
            nombreClase = If(varAME.ReadLine, "")
            varAME.Close()

            If clasesValidas.Contains(nombreClase) Then
                result = Activator.CreateInstance(clasesValidas(nombreClase).ToString, nombreClase).Unwrap
            Else
                Throw New System.InvalidCastException("AME object of this class is not supported: " & Trim(nombreClase))
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Number of AME-interface classes
    ''' </summary>
    Public Shared ReadOnly Property Count As Integer
        Get
            Return clasesValidas.Count
        End Get
    End Property

    ''' <summary>
    ''' Class to return the implementing classes as AME valid
    ''' </summary>
    Public Shared ReadOnly Property ClasesAdmitidas As Collections.Hashtable
        Get
            Return clasesValidas
        End Get
    End Property

    ''' <summary>
    ''' Static constructor that registers the class factory and other things
    ''' </summary>
    Shared Sub New()

        clasesValidas.Clear()

        Dim da = My.Computer.FileSystem.GetDirectoryInfo(My.Application.Info.DirectoryPath)
        ' A file matching both patterns is listed twice. Its types are then offered twice, and the
        ' second Add throws on the duplicate key and is swallowed, so the first registration wins.
        Dim dlls1 = da.GetFiles("*AME*.dll")
        Dim dlls2 = da.GetFiles("*WELTEZO*.dll")

        Dim dlls As New ArrayList()
        For i = 0 To UBound(dlls1)
            dlls.Add(dlls1(i))
        Next
        For i = 0 To UBound(dlls2)
            dlls.Add(dlls2(i))
        Next

        For i = 0 To dlls.Count - 1
            Dim outName As String = ""
            Dim types() As Type
            Try
                outName = Path.GetFileNameWithoutExtension(dlls(i).ToString)
                ' Assembly.Load takes the file name without extension, so this only works when the
                ' assembly name equals the file name in the application directory.
                types = [Assembly].Load(outName).GetTypes()
            Catch ex As Exception
                ' An assembly that fails to load contributes no types.
                ReDim types(-1)
            End Try

            For j = 0 To UBound(types)
                Dim MyType As Type = types(j)
                If MyType.IsClass And MyType.IsPublic Then
                    Try
                        ' A type is registered only if it has a public parameterless constructor
                        ' and the instance converts to IAME. Any failure skips the type. The
                        ' instance is created only for this test and is discarded.
                        Dim ame As IAME = Activator.CreateInstance(outName, MyType.FullName).Unwrap
                        clasesValidas.Add(MyType.FullName, outName)
                    Catch ex As Exception
                        ' no se puede generar, no importa por que...
                    End Try
                End If
            Next
        Next
        ' Lets the throwaway test instances be finalized and collected.
        System.GC.WaitForPendingFinalizers()
        System.GC.Collect()

    End Sub

End Class
