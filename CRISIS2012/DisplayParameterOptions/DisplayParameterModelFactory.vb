' Chooses which display control to build for a parameter. The first overload tests the parameter's
' kind flags in the order boolean, primitive, enumerated, file. For primitives it picks the
' control by the runtime type of the current value. The second overload builds the no-parameters
' label for a model class.
Imports Crisis2008.Parametros
Imports CRISIS2012.DisplayAttControls

Namespace DisplayParameterOptions
#Region "ParameterModel"

    Friend Class DisplayParameterModelFactory
        ''' <summary>
        ''' Returns Nothing after a message box when no flag matches or when any step throws, such
        ''' as a failed cast or a value of Nothing; callers must handle Nothing.
        ''' </summary>
        Public Shared Function getDisplayParameterOptions(ByVal parameter As Crisis2008.Parametros.Interfases.IParameter) As DisplayParametersModel
            Dim paramclass As Crisis2008.Parametros.Interfases.IParameterClass = parameter
            Try
                If paramclass.isBoolean Then
                    Return New DisplayAttModelBooleanParameter(CType(parameter, Parameters.ParBoolean))
                ElseIf paramclass.isPrimitive Then
                    ' The type must match exactly: a Double value gives the Double control and an
                    ' Int32 the Integer one. Any other type, such as Single or String, falls back
                    ' to the unfiltered String control.
                    If parameter.Value.GetType.Equals(Type.GetType("System.Double")) Then
                        Return New DisplayAttModelPrimitiveParameterDouble(CType(parameter, Parameters.ParPrimitive))
                    ElseIf parameter.Value.GetType.Equals(Type.GetType("System.Int32")) Then
                        Return New DisplayAttModelPrimitiveParameterInteger(CType(parameter, Parameters.ParPrimitive))
                    Else
                        Return New DisplayAttModelPrimitiveParameterString(CType(parameter, Parameters.ParPrimitive))
                    End If
                ElseIf paramclass.isEnumerated Then
                    Return New DisplayAttModelEnumeratedParameter(CType(parameter, Parameters.ParEnumerated))
                ElseIf paramclass.isFile Then
                    Return New DisplayAttModelFileParameter(CType(parameter, Parameters.ParFile))
                Else
                    MsgBox("Error in parameter recognition. Please check parameter type and data in Model Attenuation Definition", MsgBoxStyle.Exclamation, "DisplayParameterModelFactory.getDisplayParameterOptions")
                    Return Nothing
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ERROR  DisplayParameterModelFactory.getDisplayParameterOptions")
                Return Nothing
            End Try
        End Function

        Public Shared Function getDisplayParameterOptions(ByVal ClassName As String) As DisplayParametersModel
            Return New DisplayAttModelNoneParameters(ClassName)
        End Function
    End Class

#End Region
End Namespace
