' Builds the WinForms panels that let a user view and edit one primitive attenuation-model
' parameter: a name label beside a text box holding the value. The abstract base lays out the two
' controls and answers the DisplayParametersModel queries, reporting itself as primitive. The
' Integer and Double subclasses filter keystrokes as they are typed. When value is read, they
' parse the text and check it against the parameter's lower and upper limits, warning in a message
' box on failure. setparameter copies the parameter's stored value into the text box; nothing here
' writes edited text back into the parameter.
Imports Crisis2008.Parametros.Parameters
Imports CRISIS2012.DisplayParameterOptions
Imports AMEC.HelpClasses


Namespace DisplayAttControls

#Region "Abstract types"
    ''' <summary>
    ''' Panel holding the name label and the value text box; subclasses decide how typed text is
    ''' filtered and converted.
    ''' </summary>
    Friend MustInherit Class DisplayAttModelPrimitiveParameter : Inherits Panel
        Implements CRISIS2012.DisplayParameterOptions.DisplayParametersModel
        Protected Label_pp As Label
        Protected WithEvents text_pp As TextBox
        Protected parameter As Crisis2008.Parametros.Parameters.ParPrimitive
        Protected mvartipo As Type
        Protected mvarvalue As Object
        ''' <summary>
        ''' Lower and upper limits as the parameter returns them, kept as Object; the Integer and
        ''' Double subclasses convert them with CDbl when validating.
        ''' </summary>
        Protected min_value As Object
        Protected max_value As Object

        Public Sub New(ByVal Param As Crisis2008.Parametros.Parameters.ParPrimitive)
            Dim dSeparationRight As Double = 10
            Me.parameter = Param
            MyBase.Name = Param.Name
            Dim ParamClass As Crisis2008.Parametros.Interfases.IParameterClass = Param.getParameterClass

            Me.min_value = Param.getLowerLimit
            Me.max_value = Param.getUpperLimit


            Me.Label_pp = New Label
            Me.text_pp = New TextBox
            Me.text_pp.AutoSize = True
            Me.text_pp.Text = Me.parameter.Value.ToString
            Me.text_pp.TextAlign = HorizontalAlignment.Left
            Me.Label_pp.AutoSize = True
            Me.Label_pp.Text = Me.parameter.Name.ToString
            Me.Label_pp.TextAlign = ContentAlignment.MiddleLeft
            Me.Controls.Add(Label_pp)
            Me.Controls.Add(text_pp)


            ' Width is label + 10 + text box + 10, and height is the taller control + 10. For
            ' example, a 60x14 label and a 100x20 box give a 180x30 panel, with the label at y 8
            ' and the box at x 70, y 5, so both sit vertically centred.
            Me.Size = New Size(Label_pp.Size.Width + dSeparationRight + Me.text_pp.Size.Width + dSeparationRight, _
                               Math.Max(Label_pp.Size.Height, Me.text_pp.Size.Height) + dSeparationRight)
            Me.Label_pp.Location = New Point(0, (Me.Height - Me.Label_pp.Height) / 2)
            Me.text_pp.Location = New Point(Me.Label_pp.Left + Me.Label_pp.Size.Width + dSeparationRight, (Me.Height - Me.text_pp.Height) / 2)

            ' Fixing the minimum at the computed size stops a parent layout from shrinking the
            ' panel below its two controls.
            Me.MinimumSize = Me.Size
        End Sub

        ''' <summary>
        ''' Runtime type of the parameter's stored value, not of the text being edited.
        ''' </summary>
        Public ReadOnly Property typePrimitive() As System.Type
            Get
                Return Me.parameter.Value.GetType
            End Get
        End Property


        ''' <summary>
        ''' Both selected and the base value return the raw text, with no parsing or limit check.
        ''' </summary>
        Public ReadOnly Property selected() As Object Implements CRISIS2012.DisplayParameterOptions.DisplayParametersModel.selected
            Get
                Return Me.text_pp.Text
            End Get
        End Property

        Private ReadOnly Property name() As String Implements CRISIS2012.DisplayParameterOptions.DisplayParametersModel.name
            Get
                Return parameter.Name
            End Get
        End Property

        ''' <summary>
        ''' Overridden by the Integer and Double subclasses to return a parsed and checked number
        ''' instead of text.
        ''' </summary>
        Public Overridable ReadOnly Property value() As Object Implements CRISIS2012.DisplayParameterOptions.DisplayParametersModel.value
            Get
                Return Me.text_pp.Text
            End Get
        End Property

#Region "control 'txtval'. Returns FALSE if it encounters the caracter 'car' in the string 'txtval'. "

        ''' <summary>
        ''' Walks the string with the 1-based Mid and returns True when car does not occur, so an
        ''' empty string gives True; the Double key filter uses it as a "not yet present" test.
        ''' </summary>
        Protected Function buscar(ByVal txtval As String, ByVal car As Char) As Boolean
            For n As Integer = 1 To txtval.Length
                If Convert.ToChar(Mid(txtval, n, 1)) = car Then
                    Return False
                End If
            Next n
            Return True
        End Function
#End Region

        ''' <summary>
        ''' Returns Nothing here; the value's runtime type is available through typePrimitive.
        ''' </summary>
        Protected ReadOnly Property tipo() As System.Type Implements DisplayParameterOptions.DisplayParametersModel.tipo
            Get
                tipo = Nothing
            End Get
        End Property

        ''' <summary>
        ''' These Private Shadows members only route the interface's size, minimum size and location
        ''' through to the Panel's own properties.
        ''' </summary>
        Private Shadows Property size() As System.Drawing.Size Implements DisplayParameterOptions.DisplayParametersModel.size
            Get
                Return MyBase.Size
            End Get
            Set(ByVal value As System.Drawing.Size)
                MyBase.Size = value
            End Set
        End Property

        Private Shadows Property MinimumSize() As System.Drawing.Size Implements DisplayParameterOptions.DisplayParametersModel.MinimumSize
            Get
                Return MyBase.MinimumSize
            End Get
            Set(ByVal value As System.Drawing.Size)
                MyBase.MinimumSize = value
            End Set
        End Property

        Private Shadows Property Location() As System.Drawing.Point Implements DisplayParameterOptions.DisplayParametersModel.Location
            Get
                Return MyBase.Location
            End Get
            Set(ByVal value As System.Drawing.Point)
                MyBase.Location = value
            End Set
        End Property

        ''' <summary>
        ''' Of the four kind flags only isprimitive is True, matching the factory's choice of these
        ''' classes for primitive parameters.
        ''' </summary>
        Protected ReadOnly Property isboolean() As Boolean Implements DisplayParameterOptions.DisplayParametersModel.isboolean
            Get
                Return False
            End Get
        End Property

        Protected ReadOnly Property isenumerated() As Boolean Implements DisplayParameterOptions.DisplayParametersModel.isenumerated
            Get
                Return False
            End Get
        End Property

        Protected ReadOnly Property isprimitive() As Boolean Implements DisplayParameterOptions.DisplayParametersModel.isprimitive
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property isFile() As Boolean Implements DisplayParameterOptions.DisplayParametersModel.isFile
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Discards any edit in the text box and shows the parameter's stored value again.
        ''' </summary>
        Protected Sub settingparameter()
            Me.text_pp.Text = Me.parameter.Value.ToString
        End Sub
        Private Sub setparameter() Implements DisplayParameterOptions.DisplayParametersModel.setparameter
            settingparameter()
        End Sub

    End Class
#End Region
    ''' <summary>
    ''' Built for primitive parameters whose value is neither Double nor Int32; the text is accepted
    ''' without key filtering or validation.
    ''' </summary>
    Friend Class DisplayAttModelPrimitiveParameterString : Inherits DisplayAttModelPrimitiveParameter

        Sub New(ByVal Param As Crisis2008.Parametros.Parameters.ParPrimitive)
            'es necesario actualizar el control del valor de entrada
            MyBase.New(Param)

        End Sub

        ''' <summary>
        ''' Not declared Overrides, so it hides the base value; access through the base class or the
        ''' interface reaches the base getter, which returns the same text.
        ''' </summary>
        Public ReadOnly Property value() As Object
            Get
                Return Me.text_pp.Text
            End Get
        End Property

    End Class
    Partial Friend Class DisplayAttModelPrimitiveParameterInteger : Inherits DisplayAttModelPrimitiveParameter

        Sub New(ByVal Param As Crisis2008.Parametros.Parameters.ParPrimitive)
            'es necesario actualizar el control del valor de entrada
            MyBase.New(Param)
        End Sub

        ''' <summary>
        ''' Digits and backspace pass, Enter is swallowed, and a + or - passes only while the box is
        ''' empty; every other character is discarded by setting Handled.
        ''' </summary>
        Private Sub MBKP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles text_pp.KeyPress
            Dim car As Char = e.KeyChar

            ' And binds tighter than Or, so this reads (digit) Or backspace.
            If car >= "0" And car <= "9" Or car = Convert.ToChar(Keys.Back) Then  'digitos de 0 a 9 y backspace
                e.Handled = False
                Exit Sub
            End If

            If car = Convert.ToChar(Keys.Enter) Then
                e.Handled = True
                Exit Sub
            End If

            If car = Convert.ToChar(Keys.Back) Then
                e.Handled = False
                Exit Sub
            End If

            'permitir + o -
            If Me.text_pp.Text.Length = 0 And (car = "+" Or car = "-") Then
                ' The sign test looks at the whole text length, so a sign is accepted only as the
                ' first character typed into an empty box.
                e.Handled = False
                Exit Sub
            End If

            e.Handled = True
        End Sub

        ''' <summary>
        ''' validate runs on every read, so an invalid entry shows a message box on each access and
        ''' yields Nothing, which callers must handle. For example, the text "-" passes the key
        ''' filter but fails TryParse and gives Nothing.
        ''' </summary>
        Public Overrides ReadOnly Property value() As Object
            Get
                If validate() Then
                    Return CInt(Me.text_pp.Text)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' True when the text is a whole number within the parameter's limits; otherwise warns the user.
        ''' </summary>
        Private Function validate() As Boolean
            Dim v As Integer
            ' Example: with limits 1 and 10, the text "12" parses but exceeds CDbl(max_value), so
            ' the warning is shown and False is returned, while "7" returns True.
            If Integer.TryParse(Me.text_pp.Text, v) AndAlso v >= CDbl(min_value) AndAlso v <= CDbl(max_value) Then Return True
            MsgBox(parameter.Name & ": an integer between " & min_value.ToString & " and " & max_value.ToString & " is expected", MsgBoxStyle.Exclamation)
            Return False
        End Function

    End Class
    Partial Friend Class DisplayAttModelPrimitiveParameterDouble : Inherits DisplayAttModelPrimitiveParameter

        Sub New(ByVal Param As Crisis2008.Parametros.Parameters.ParPrimitive)
            'es necesario actualizar el control del valor de entrada
            MyBase.New(Param)
        End Sub

        ''' <summary>
        ''' Key filter for real numbers such as "-2.5e+3". Digits and backspace pass and Enter is
        ''' swallowed. At most one "." is allowed, and only before any exponent. A sign is allowed
        ''' only at the start or right after E/e, and one E/e only after some text. The rules read
        ''' the last character of the text, not the caret position.
        ''' </summary>
        Private Sub MBKP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles text_pp.KeyPress
            Dim car As Char = e.KeyChar


            If car >= "0" And car <= "9" Or car = Convert.ToChar(Keys.Back) Then  'digitos de 0 a 9 y backspace
                e.Handled = False
                Exit Sub
            End If

            If car = Convert.ToChar(Keys.Enter) Then
                e.Handled = True
                Exit Sub
            End If

            If car = Convert.ToChar(Keys.Back) Then
                e.Handled = False
                Exit Sub
            End If

            'permitir un punto, cuando se digita un simbolo punto por primera vez
            If buscar(Me.text_pp.Text, car) And car = "." Then
                If buscar(Me.text_pp.Text, "E") And buscar(Me.text_pp.Text, "e") Then
                    ' A "." is refused once the text already holds a "." or an exponent, so "2e"
                    ' followed by "." is rejected.
                    e.Handled = False
                Else
                    e.Handled = True
                End If

                Exit Sub
            End If

            'permitir el signo + o - al inicio
            If Me.text_pp.Text.Length = 0 And (car = "+" Or car = "-") Then
                e.Handled = False
                Exit Sub
            End If

            'no permitir exponente al inicio
            If Me.text_pp.Text.Length = 0 And (car = "E" Or car = "e") Then
                ' The empty-text sign and exponent cases must stay ahead of the branches below,
                ' which read the last character with Mid and Convert.ToChar; on an empty text Mid
                ' gives an empty string and Convert.ToChar throws.
                e.Handled = True
                Exit Sub
            End If


            'permitir un exponente con el signo menos o mas despues de un numero
            If buscar(Me.text_pp.Text, "E") And buscar(Me.text_pp.Text, "e") And (car = "E" Or car = "e") Then
                ' Only a text that is exactly "." refuses the exponent; "2." followed by "e" gives
                ' "2.e", and a second E or e falls through to the final rejection.
                If Convert.ToChar(Mid(Me.text_pp.Text, Me.text_pp.Text.Length, 1)) = "." And Me.text_pp.Text.Length < 2 Then
                    e.Handled = True
                Else
                    e.Handled = False
                End If
                Exit Sub
            End If

            'permitir un signo + o - despues del exponente
            If (car = "+" Or car = "-") Then
                ' A sign is accepted only right after E or e, for example '2E' + '-' gives '2E-'.
                If Convert.ToChar(Mid(Me.text_pp.Text, Me.text_pp.Text.Length, 1)) = "E" Or _
                Convert.ToChar(Mid(Me.text_pp.Text, Me.text_pp.Text.Length, 1)) = "e" Then
                    e.Handled = False
                Else
                    e.Handled = True
                End If
                Exit Sub
            End If

            ' Letters, spaces and any other character not matched above are discarded.
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Same contract as the Integer value: a failed check shows a warning and yields Nothing,
        ''' otherwise the text is converted with CDbl.
        ''' </summary>
        Public Overrides ReadOnly Property value() As Object
            Get
                If validate() Then
                    Return CDbl(Me.text_pp.Text)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' True when the text is a number within the parameter's limits; otherwise warns the user.
        ''' </summary>
        Private Function validate() As Boolean
            Dim v As Double
            ' Example: with limits 0 and 1, the text "1e-3" parses to 0.001 and passes, while
            ' "2.5" exceeds the upper limit and triggers the warning.
            If Double.TryParse(Me.text_pp.Text, v) AndAlso v >= CDbl(min_value) AndAlso v <= CDbl(max_value) Then Return True
            MsgBox(parameter.Name & ": a number between " & min_value.ToString & " and " & max_value.ToString & " is expected", MsgBoxStyle.Exclamation)
            Return False
        End Function
        ''' <summary>
        ''' Warns as soon as the box loses focus; the result is ignored, so focus still moves and
        ''' the invalid text stays.
        ''' </summary>
        Private Sub text_pp_leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles text_pp.Leave
            validate()
        End Sub
    End Class

End Namespace
