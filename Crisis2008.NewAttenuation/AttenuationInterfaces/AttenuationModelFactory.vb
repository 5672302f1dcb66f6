Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports System.IO
Imports Crisis2008.Enumeraciones

<Assembly: Runtime.CompilerServices.InternalsVisibleTo("CRISIS2012.Tests")>

Namespace AttenuationInterfaces

    ''' <summary>
    ''' Creates attenuation models by class name from the list read once when the type loads; each
    ''' call to getAttenuationModel returns a new instance.
    ''' </summary>
    Public Class AttenuationModelFactory

        Private Shared clasesValidas As Hashtable = New Hashtable
        Private Shared mvarclasesIncluidas As Hashtable = New Hashtable

        ''' <summary>
        ''' Returns an attenuation model class, given its name
        ''' </summary>
        ''' <param name="className">The class</param>
        ''' <returns>The attenuation model</returns>
        ''' <remarks></remarks>
        Public Shared Function getAttenuationModel(ByVal className As String) As IAttenuationModel
            'The specified class does not exist. Throws an exception
            If Not clasesValidas.ContainsKey(className) Then Throw New NotImplementedException("Class " & className & " does not exist")
            ' Activator.CreateInstance takes the assembly name first and the type name second, so
            ' the stored value is the assembly and the key is the type.
            Try
                Dim att As IAttenuationModel
                Dim type As String = clasesValidas(className).ToString
                Dim instance As System.Runtime.Remoting.ObjectHandle = Activator.CreateInstance(type, className)
                att = CType(instance.Unwrap(), IAttenuationModel)
                Return att
            Catch ex As Exception
                ' Any creation failure is rethrown as NotImplementedException carrying only the
                ' original message.
                Throw New NotImplementedException(ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' The number of valid model in the factory
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared ReadOnly Property Count() As Integer
            Get
                Return clasesValidas.Count
            End Get
        End Property


        ''' <summary>
        ''' Populate the hashtable with the valid classes that will be recognized when calling
        ''' getAttenuationModel()
        ''' </summary>
        ''' <remarks></remarks>
        Shared Sub New()

            ' The static constructor runs once; if it throws, every later use of this class fails
            ' with TypeInitializationException. The rooted path on the current drive is tried
            ' first, then Crisis2012.ini in the application folder.
            Dim inpath As String = ("\Crisis2012IniFiles\Crisis2008.ini")

            clasesValidas.Clear()
            mvarclasesIncluidas.Clear()

            If (Not File.Exists(inpath)) Then
                inpath = My.Application.Info.DirectoryPath & "\Crisis2012.ini"
            End If

            If (Not File.Exists(inpath)) Then
                Throw New System.InvalidCastException("File " & inpath & " does not exist. CRISIS cannot continue")
            End If

            LeeLista(inpath)

        End Sub

        ''' <summary>
        ''' Adds the classes of a list file; each row whose class cannot be created is left out
        ''' with a beep and named in the list returned.
        ''' </summary>
        Friend Shared Function LeeLista(ByVal inpath As String) As ArrayList
            Dim rechazadas As New ArrayList
            Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(inpath)
                MyReader.TextFieldType = FileIO.FieldType.Delimited
                MyReader.Delimiters = New String() {","}
                MyReader.CommentTokens = New String() {"#"}
                Dim currentRow As String()
                'Loop through all fields in the file. 
                Dim innerModel As IInnerAttenuationModel
                Dim outerModel As IOuterAttenuationModel
                ' Each data row must be "TypeName,AssemblyName"; lines starting with # and rows
                ' with any other number of fields are skipped.
                While Not MyReader.EndOfData
                    currentRow = MyReader.ReadFields()
                    If currentRow.Length <> 2 Then
                        Continue While
                    End If

                    Dim instancio As Runtime.Remoting.ObjectHandle
                    Dim minued As IAttenuationModel
                    ' A row is accepted only if its type instantiates and casts to
                    ' IAttenuationModel, IInnerAttenuationModel and IOuterAttenuationModel;
                    ' otherwise it is dropped with a beep. A repeated class name makes Add throw,
                    ' so the first row wins.
                    Try
                        instancio = Activator.CreateInstance(currentRow(1), currentRow(0))
                        minued = CType(instancio.Unwrap, IAttenuationModel)
                        innerModel = CType(minued, IInnerAttenuationModel)
                        outerModel = CType(minued, IOuterAttenuationModel)
                        clasesValidas.Add(currentRow(0), currentRow(1))
                        clasesIncluidas.Add(currentRow(0), innerModel.ShortName)
                    Catch ex As Exception
                        Beep()
                        rechazadas.Add(currentRow(0) & ": " & ex.Message)
                    End Try

                End While
            End Using
            Return rechazadas

        End Function

        ''' <summary>
        ''' Maps each accepted class name to its ShortName; the live table is returned, not a copy.
        ''' </summary>
        Public Shared ReadOnly Property clasesIncluidas() As Hashtable
            Get
                Return mvarclasesIncluidas
            End Get
        End Property
    End Class

End Namespace
