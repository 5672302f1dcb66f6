' Shows a placeholder for an attenuation model that needs no parameters: a bold label naming the
' model class, answering every DisplayParametersModel query with a neutral result. It reports no
' kind flag as True, gives an empty name and Nothing for value and tipo, and its setparameter does
' nothing. Callers can therefore place and size it like the other parameter controls without
' special handling.
Namespace DisplayAttControls

    Friend Class DisplayAttModelNoneParameters : Inherits Label
        Implements CRISIS2012.DisplayParameterOptions.DisplayParametersModel

        Public Sub New(ByVal ClassName As String)
            MyBase.New()
            ' The two line breaks with a space between them leave a blank line before the class
            ' name.
            Me.Text = "There are no parameters required to define attenuation model " & vbCrLf & " " & vbCrLf & ClassName
            Me.Font = New Font("arial", 14, FontStyle.Bold, GraphicsUnit.Pixel)
            Me.AutoSize = True
            ' Fixes the current size as the minimum so a layout cannot shrink the message.
            Me.MinimumSize = Me.Size
        End Sub

        Public ReadOnly Property selected() As Object Implements CRISIS2012.DisplayParameterOptions.DisplayParametersModel.selected
            Get
                ' A fixed message stands in for a choice, since there is nothing to select.
                selected = "No hay parametros disponibles"
            End Get
        End Property

        Public ReadOnly Property name() As String Implements CRISIS2012.DisplayParameterOptions.DisplayParametersModel.name
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property value() As Object Implements CRISIS2012.DisplayParameterOptions.DisplayParametersModel.value
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property tipo() As System.Type Implements DisplayParameterOptions.DisplayParametersModel.tipo
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Like Location and MinimumSize, this only passes through to the Label's own property.
        ''' </summary>
        Public Property size() As System.Drawing.Size Implements DisplayParameterOptions.DisplayParametersModel.size
            Get
                Return MyBase.Size
            End Get
            Set(ByVal value As System.Drawing.Size)
                MyBase.Size = value
            End Set
        End Property

        Public Shadows Property Location() As System.Drawing.Point Implements DisplayParameterOptions.DisplayParametersModel.Location
            Get
                Return MyBase.Location
            End Get
            Set(ByVal value As System.Drawing.Point)
                MyBase.Location = value
            End Set
        End Property

        Public Shadows Property MinimumSize() As System.Drawing.Size Implements DisplayParameterOptions.DisplayParametersModel.MinimumSize
            Get
                Return MyBase.MinimumSize
            End Get
            Set(ByVal value As System.Drawing.Size)
                MyBase.MinimumSize = value
            End Set
        End Property

        Public ReadOnly Property isboolean() As Boolean Implements DisplayParameterOptions.DisplayParametersModel.isboolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property isenumerated() As Boolean Implements DisplayParameterOptions.DisplayParametersModel.isenumerated
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property isprimitive() As Boolean Implements DisplayParameterOptions.DisplayParametersModel.isprimitive
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property isFile() As Boolean Implements DisplayParameterOptions.DisplayParametersModel.isFile
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' There is nothing to refresh, so the call has no effect.
        ''' </summary>
        Private Sub setparameter() Implements DisplayParameterOptions.DisplayParametersModel.setparameter

        End Sub
    End Class
End Namespace
