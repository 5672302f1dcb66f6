' Provides the radio button that stands for one attenuation model, together with the editor
' controls for that model's parameters: a group box of option buttons, a check box, or a label
' with a text box. The constructor loads the model by class name and builds one editor per
' parameter, ordered by kind. When the button becomes checked it writes the model description to a
' shared label, lays the editors out in a shared panel and adds them to it. NewValuesAttModel
' sends only the edited values and the user name back to the model, and settingparameters copies
' model values back into the editors. Every instance given the same panel clears and refills it on
' selection, so the panel shows only the model that was checked last.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Linq
Imports CRISIS2012.ImputOptions
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports CRISIS2012.CrisisMainForm
Imports CRISIS2012.DisplayParameterOptions
Imports Crisis2008.Parametros.Interfases
Imports System.Windows
Imports CRISIS2012.DisplayParameterOptions.DisplayParameterModelFactory
Imports Crisis2008.Parametros.Parameters
Imports CRISIS2012.DisplayAttControls
Namespace DisplayAttControls
    '---------------------------------------------------------------------------------------------------------------------------
    Friend Class DisplayAttModel
        Inherits RadioButton
        'Nivel Modelo
        Private AttModel As IAttenuationModel
        ''' <summary>
        ''' Editors in the order produced by ParametersOrder, with enumerated ones first. The array
        ''' always has at least one slot; when the model has no parameters, slot 0 holds a
        ''' placeholder built from the short name.
        ''' </summary>
        Private Parameters() As DisplayParametersModel
        ''' <summary>
        ''' Panel shared with the caller; it is cleared and refilled each time this button becomes
        ''' checked, and its ClientSize drives the layout in SizeAndLocationParameters.
        ''' </summary>
        Private WithEvents PanelAttModel As Panel
        ''' <summary>
        ''' Receives BriefDescription whenever this button becomes checked.
        ''' </summary>
        Private WithEvents labelBF As Label
        ''' <summary>
        ''' Only its Text is read, in NewValuesAttModel, where it becomes the model's UserName.
        ''' </summary>
        Private UserName As TextBox

        ''' <summary>
        ''' One radio button per model of the factory; selecting it shows the model's description in
        ''' lblBD and its parameter editors in panelParametros.
        ''' </summary>
        Public Sub New(ByVal className As String, ByVal panelParametros As Panel, ByVal lblBD As Label, ByVal UserName As TextBox)
            MyBase.New()
            ' The model must exist first because Text, NumParameters and the editors all read from
            ' it. GetParametros has to run after Text is set, since the placeholder for a model
            ' with no parameters is built from Me.Text.
            AttModel = AttenuationModelFactory.getAttenuationModel(className)
            PanelAttModel = panelParametros
            labelBF = lblBD
            Me.UserName = UserName
            ' Name keeps the class name while Text shows the model's short name beside the button.
            Me.Name = className
            Me.Text = AttModel.ShortName
            Me.AutoSize = True
            GetParametros()
        End Sub
        '-----------------------------------------------------------------------------------------------------------


        Sub GetParametros()
            Dim parameter_pp As IParameter
            Dim claves As SortedList
            Dim al_parametros As New ArrayList, i, j As Integer
            Dim de As DictionaryEntry

            ' The array is sized to NumParameters but never below one slot, so a model with zero
            ' parameters still gets Parameters(0) for the placeholder.
            al_parametros = (AttModel.getParameters)
            ReDim Parameters(Math.Max(Me.NumParameters - 1, 0))
            If Me.NumParameters = 0 Then
                Parameters(0) = DisplayParameterModelFactory.getDisplayParameterOptions(Me.Text)
                Exit Sub
            Else
                j = 0
                ' j is the output slot and i is the position in the model's list. Example: a list
                ' [file F, enumerated E] gives keys "AE"→1 and "CF"→0, so Parameters(0) edits E
                ' and Parameters(1) edits F.
                claves = Me.ParametersOrder(al_parametros)
                For Each de In claves
                    ' Looking up claves(de.Key) returns the same stored index as de.Value.
                    i = CInt(claves(de.Key))
                    Parameters(j) = DisplayParameterModelFactory.getDisplayParameterOptions(CType(al_parametros(CInt(i)), IParameter))
                    j = j + 1
                Next
            End If
        End Sub
        '----------------------------------------------------------------------------------------
        ReadOnly Property selected() As Boolean
            Get
                Return Me.Checked
            End Get
        End Property

        '----------------------------------------------------------------------------------------------
        '<comment> Obtiene un nombre corto para el modelo que gestiona


        ''' <summary>Nombre Corto del modelo<c>ShortName</c>
        '''</summary>
        ReadOnly Property ShortName() As String
            Get
                Return Me.AttModel.ShortName
            End Get
        End Property

        '-----------------------------------------------------------------------------------
        '<comment> calcula la posicion a la que se realizará la transición, como la adecuada segun el factor de escala del sistema
        Function CalculateLocation(panel As Panel, i As Integer, max As Integer) As Point
            Dim location As New Point
            ' X is fixed at 5 and Y starts at 50, stepping by this button's own height; i=1 gives
            ' Y=50, and i=3 with a height of 24 gives 50+2*24=98.
            Dim factor_escala = 50
            location.X = 5
            location.Y = factor_escala + (i - 1) * Me.Height
            Return location

        End Function

        Public ReadOnly Property NumParameters() As Integer
            Get
                ' Comes from the model, so it equals the length of Parameters except when zero,
                ' where the array still has its placeholder slot.
                Return Me.AttModel.NumParameters
            End Get
        End Property
        Private Function SizeEnumParameters() As Size
            '----------------------------------------------------------------------------------------
            '<comment> obtiene el tamaño definitivo que deben de tener todos los parametros enumerados
            '          el tamaño será igual al que tiene el mayor elemento de todos
            Dim i As New Integer
            Dim persize As New Size(0, 0)
            i = 0
            ' Scans only the leading run of enumerated editors, which works because
            ' ParametersOrder puts them first, and stops at the first other kind. AndAlso keeps
            ' the element from being read once i passes the upper bound. Widths and heights are
            ' maximised separately: boxes of 80x100 and 60x140 give 80x140. If the first editor is
            ' not enumerated, the result stays 0x0.
            While i <= UBound(Parameters) AndAlso Parameters(i).isenumerated = True
                persize.Height = Math.Max(Me.Parameters(i).size.Height, persize.Height)
                persize.Width = Math.Max(Me.Parameters(i).size.Width, persize.Width)
                i = i + 1
            End While
            Return persize

        End Function
        '-------------------------------------------------------------------------------------------
        '<comment> genera un string en el que se especifica un breve comentario de la atenuacion que procesa
        Public ReadOnly Property BriefDescription() As String
            Get
                Dim totalstring As String = ""
                Dim str As String
                ' Each description line is followed by "; ", so lines "A" and "B" give "A; B; "
                ' and an empty description gives "".
                For Each str In AttModel.Description
                    totalstring = totalstring + str + "; "
                Next
                Return totalstring
            End Get
        End Property
        '-----------------------------------------------------------------------------------------


        Friend Sub SizeAndLocationParameters()
            '---------------------------------------------------------------------------------------
            '<comment> Da el tamaño y la posición a los parámetros para situlos en PanelAttModel
            '          Situados siempre debajo del último enumerado
            '          En primer lugar para el caso Parameters.Count=0 da una location al primero de los parameters
            Dim factor_escala = 20
            '---------------------------------------------------------------
            Dim numradiobuttons As Integer
            Dim VisibleHeight As Integer
            Dim VisibleWidth As Integer
            Dim parsize As Size
            Dim maxrange_hor As Integer
            Dim maxrange_vert As Integer
            Dim current_hor As Integer
            Dim current_vert As Integer
            Dim i As Integer
            If Me.NumParameters = 0 Then
                ' Placeholder case: the single editor goes at 20,20 and the panel size is not
                ' consulted.
                Me.Parameters(0).Location = New Point(factor_escala, factor_escala)
            Else
                VisibleHeight = Me.PanelAttModel.ClientSize.Height
                VisibleWidth = Me.PanelAttModel.ClientSize.Width
                parsize = SizeEnumParameters()
                ' Despite its name, this holds the pixel height of the tallest enumerated box and
                ' is used as the row height.
                numradiobuttons = parsize.Height
                current_hor = factor_escala
                current_vert = 0
                maxrange_vert = numradiobuttons
                For i = 0 To Me.NumParameters - 1
                    If Parameters(i).isenumerated = True Then
                        ' Enumerated boxes flow left to right from x=20 with 20-pixel gaps and
                        ' wrap when the next one would pass the visible width. Example with width
                        ' 300, row height 100 and three boxes 120 wide: they go to (20,0) and
                        ' (160,0), then 300+120>300 wraps the third to (20,120), and maxrange_vert
                        ' becomes 220.
                        If current_hor + Parameters(i).size.Width > VisibleWidth Then
                            current_hor = factor_escala
                            current_vert = current_vert + numradiobuttons + factor_escala
                            maxrange_vert = maxrange_vert + numradiobuttons + factor_escala
                        End If
                        Parameters(i).Location = New Point(current_hor, current_vert)
                        ' Every enumerated box is stretched to the common row height, which fires
                        ' its Resize handler so its option buttons are spread again.
                        Parameters(i).size = New Size(Parameters(i).size.Width, numradiobuttons)
                        current_hor = current_hor + factor_escala + Parameters(i).size.Width
                    End If
                Next
                current_hor = factor_escala
                ' Other editors are stacked at x=20, starting 20 pixels below the enumerated rows,
                ' each directly under the one before with no gap; in the example above the first
                ' one starts at y=240.
                current_vert = maxrange_vert + factor_escala
                For i = 0 To Me.NumParameters - 1
                    If Parameters(i).isenumerated = False Then
                        Parameters(i).Location = New Point(current_hor, current_vert)
                        current_vert = current_vert + Parameters(i).size.Height
                    End If

                Next
            End If
        End Sub
        '----------------------------------------------------------------------------------------------
        '<comment> Si se ha seleccionado 


        Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.CheckedChanged

            If Me.Checked Then

                labelBF.Text = Me.BriefDescription
                ' The full layout runs only when the panel size differs from the size at the last
                ' layout. lastsize starts as an empty size, so the first selection lays out unless
                ' the panel is 0x0; otherwise the editors keep their positions and are only
                ' re-added. Unchecking does nothing here, because the newly checked sibling clears
                ' the panel.
                If Me.PanelAttModel.Size <> lastsize Then
                    Me.PanelAttModel.Controls.Clear()
                    SizeAndLocationParameters()
                    Me.SetInPannel()
                    lastsize = PanelAttModel.Size
                Else
                    SetInPannel()
                End If

            End If
        End Sub

        Public Sub NewValuesAttModel()
            Dim id_temp As New Collections.Hashtable
            id_temp.Clear()
            Dim i As Integer
            For i = 0 To NumParameters - 1
                ' The model's current value is compared with Equals against the editor's value.
                ' That value is the option key for enumerated editors, a Boolean for check boxes
                ' and the text for file editors, so a value of another type counts as changed.
                ' Unchanged values are skipped, so only edits are sent.
                If AttModel.Parameter(Me.Parameters(i).name).Value.Equals(Me.Parameters(i).value) Then
                Else
                    ' Hashtable.Add throws if two editors share a name and both have changed.
                    id_temp.Add(Me.Parameters(i).name, Me.Parameters(i).value)
                End If

            Next

            ' Called even when the table is empty.
            AttModel.SetParameters(id_temp)
            AttModel.UserName = Me.UserName.Text

        End Sub
        Public ReadOnly Property Validate() As ArrayList
            Get
                ' Delegates to the model, so the result reflects only what has already been pushed
                ' by NewValuesAttModel.
                Return AttModel.Validate
            End Get
        End Property
        Public Function GetAttenuationModel() As IAttenuationModel
            ' Returns the live model, so the caller sees whatever NewValuesAttModel has written
            ' into it.
            Return AttModel
        End Function

        Private Function ParametersOrder(ByVal parametersAL As ArrayList) As SortedList

            Dim i As Integer
            '---------------------------------------------------------------------------------------------------------
            'Objetivo: Saber el orden en base a los parámetros PHY1,...,PHY4,PHY5,PHY6
            'Datos de partida: ArrayList con los parameters del modelo incluidos en orden secuencia
            'Planteamiento: Esta función simplemente se limita a organizar el array List de forma que en primer lugar
            '               se sitúen los parámetros enumerados y posteriormente se sitúan los que no son enumerados
            '----------------------------------------------------------------------------------------------------------

            Dim Claves As New SortedList
            Dim htparam As IParameterClass        'Este parámetro no es distribuido porque puede ser de 4 tipos 
            i = 0
            Claves.Clear()
            ' Each list index is stored under a kind prefix plus the parameter name. SortedList
            ' keeps keys sorted, so enumeration yields A (enumerated), B (boolean), C (file) and D
            ' (primitive) parameters, alphabetical within each kind. A parameter with none of the
            ' four flags gets no key, and two of the same kind with the same name make Add throw.
            For i = 0 To parametersAL.Count - 1
                htparam = parametersAL(i)                            'Esta es una forma de hacer la función TYPEOF
                If htparam.isEnumerated Then
                    ' The typed variables only expose Name through the concrete class; the
                    ' conversion is checked at run time and fails if the object is not of that
                    ' class.
                    Dim PP As ParEnumerated = htparam                     'Garantiza la coherencia de tipos y el acceso a las 
                    Claves.Add("A" + PP.Name, i)                        'Interface
                ElseIf htparam.isBoolean Then
                    Dim PP As ParBoolean = htparam                        'Garantiza la coherencia de tipos y el acceso a las 
                    Claves.Add("B" + PP.Name, i)                        'Interface
                ElseIf htparam.isPrimitive Then
                    Dim PP As ParPrimitive = htparam                      'Garantiza la coherencia de tipos y el acceso a las 
                    Claves.Add("D" + PP.Name, i)                        'Interface
                ElseIf htparam.isFile Then
                    Dim PP As ParFile = htparam                           'Garantiza la coherencia de tipos y el acceso a las 
                    Claves.Add("C" + PP.Name, i)
                End If
            Next
            Return Claves
        End Function
        Friend Sub settingparameters()
            Dim i As Integer
            'parámetros
            For i = 0 To NumParameters - 1
                ' This is the reverse of NewValuesAttModel: each editor reloads from its own
                ' parameter's Value. setparameter is private in each editor class but still
                ' callable through the interface, and with zero parameters the loop does not run.
                Parameters(i).setparameter()        'Set en los valores de forma visible del contenedor de tipos
            Next
        End Sub
        Friend Sub SetInPannel()

            '------------------------------------------------------------------------------------------------------------
            '<comment> Introduce a los parámetros del modelo en el panelAttModel elemento de particion de CRISIS2012.GUI
            '----------------------------------------------------------------------------------------------------------
            Dim i As Integer
            ' Clearing first means the panel holds only this model's editors. The upper bound
            ' Max(...,0) makes the placeholder get added when the model has no parameters.
            PanelAttModel.Controls.Clear()
            For i = 0 To Math.Max(Me.NumParameters - 1, 0)
                Me.PanelAttModel.Controls.Add(Me.Parameters(i))
            Next

        End Sub
        ''' <summary>
        ''' Panel size at the last full layout, compared in the CheckedChanged handler; its initial
        ''' value is the empty size.
        ''' </summary>
        Private lastsize As Size         'Para controlar el tamaño que existia con anterioridad
    End Class
    '------------------------------------------------------------------------------------------------------------------------------------
    Friend Class DisplayAttModelEnumeratedParameter

        Inherits GroupBox
        Implements DisplayParametersModel
        'Nivel Parameter
        Dim radiobuttons As RadioButton()
        ''' <summary>
        ''' claves and values run parallel to radiobuttons: index i is the key and the displayed
        ''' text of button i.
        ''' </summary>
        Dim claves As Object()
        Dim values As Object()
        ''' <summary>
        ''' Height at the last spacing pass, so that only height changes re-space the buttons.
        ''' </summary>
        Dim last_size As Size
        Dim parameter As ParEnumerated

        ''' <summary>
        ''' A group box named after the parameter, with one radio button per option (ordered by key)
        ''' and the button of the current value checked.
        ''' </summary>
        Public Sub New(ByVal param As ParEnumerated)
            MyBase.New()
            parameter = param
            MyBase.Name = parameter.Name
            Me.Text = parameter.Name
            ' Copying the options into a SortedList orders them by key, so buttons follow key
            ' order whatever order the source used. At least one option is needed, because the
            ' code below checks element 0 or later.
            Dim opciones As New SortedList(parameter.getOptions)
            ReDim radiobuttons(opciones.Count - 1), claves(opciones.Count - 1), values(opciones.Count - 1)
            ' The caption width is the starting minimum, so the box is never narrower than its own
            ' title.
            Dim ancho As Integer = TextRenderer.MeasureText(Me.Text, Me.Font).Width
            For i As Integer = 0 To opciones.Count - 1
                claves(i) = opciones.GetKey(i)
                values(i) = opciones.GetByIndex(i)
                radiobuttons(i) = New RadioButton
                radiobuttons(i).AutoSize = True
                radiobuttons(i).Text = values(i).ToString
                Me.Controls.Add(radiobuttons(i))
                ancho = Math.Max(ancho, radiobuttons(i).PreferredSize.Width)
            Next
            ' IndexOf gives -1 when the current value is not among the keys, and Max turns that
            ' into the first button. Checking one button clears its siblings because they share
            ' this group box.
            radiobuttons(Math.Max(Array.IndexOf(claves, parameter.Value), 0)).Checked = True
            ' Example: three options with the widest item at 90 give a box of 110x100. MinimumSize
            ' keeps the panel layout from shrinking it below that.
            Me.Size = New Size(ancho + 20, 20 * (opciones.Count + 2))
            Me.MinimumSize = Me.Size
            ' This ensures the buttons are spread at least once; if the Resize handler already ran
            ' at this height, the guard makes the call do nothing.
            Redistribucion()
        End Sub
        '----------------------------------------------------------------------------------------------------------------------------
        '<comment>  Devuelve el Parameter seleccionado
        Public ReadOnly Property selected() As Object Implements DisplayParametersModel.selected
            Get
                Dim i As Integer = 0
                ' Walks forward to the first checked button and relies on one always being
                ' checked, which the constructor and Setparameter keep true. The index comes back
                ' boxed as Object.
                While radiobuttons(i).Checked = False
                    i = i + 1
                End While
                Return i

            End Get
        End Property
        '----------------------------------------------------------------------------------------------------------------------------
        '<comment>  Devuelve el valor seleccionado para el parameter


        Public ReadOnly Property name() As String Implements DisplayParametersModel.name
            Get
                Return Me.parameter.Name
            End Get
        End Property
        Public ReadOnly Property value() As Object Implements DisplayParametersModel.value
            Get
                ' Returns the option key, not the displayed text, because the model is compared
                ' and updated by key.
                Return claves(selected)
            End Get
        End Property
        Public ReadOnly Property tipo() As System.Type Implements DisplayParametersModel.tipo
            Get
                Return Me.GetType
            End Get
        End Property
        '----------------------------------------------------------------------------------------------------------------------------
        '<comment>  para dar o para obtener el tamaño del objeto
        Public Shadows Property size() As System.Drawing.Size Implements DisplayParametersModel.size
            Get
                Return MyBase.Size
            End Get
            Set(ByVal Value As System.Drawing.Size)
                MyBase.Size = Value

            End Set
        End Property
        Public Shadows Property MinimumSize() As System.Drawing.Size Implements DisplayParametersModel.MinimumSize
            Get
                Return MyBase.MinimumSize
            End Get
            Set(ByVal Value As System.Drawing.Size)
                MyBase.MinimumSize = Value

            End Set
        End Property
        Public Shadows Property Location() As System.Drawing.Point Implements DisplayParametersModel.Location
            Get
                Return MyBase.Location
            End Get
            Set(ByVal Value As System.Drawing.Point)
                MyBase.Location = Value

            End Set
        End Property
        '----------------------------------------------------------------------------------------------------------------------------
        '<comment> Es un objeto que contiene una enumeración 


        Public ReadOnly Property isboolean() As Boolean Implements DisplayParametersModel.isboolean
            Get
                Return False
            End Get
        End Property
        '----------------------------------------------------------------------------------------------------------------------------
        '<comment> Es un objeto que contiene una enumeración 

        Public ReadOnly Property isenumerated() As Boolean Implements DisplayParametersModel.isenumerated
            Get
                Return True
            End Get
        End Property
        '----------------------------------------------------------------------------------------------------------------------------

        Public Shadows ReadOnly Property isprimitive() As Boolean Implements DisplayParametersModel.isprimitive
            Get
                Return False
            End Get
        End Property
        '----------------------------------------------------------------------------------------------------------------------------
        '<comment> Es un objeto que contiene una enumeración 


        Public ReadOnly Property isFile() As Boolean Implements DisplayParametersModel.isFile
            Get
                Return False
            End Get
        End Property
        '----------------------------------------------------------------------------------------------------------------------------
        '<comment> Introduce un valor de parameter mediante la selección en el 


        Private Sub Setparameter() Implements DisplayParametersModel.setparameter

            ' Unlike the constructor there is no fallback here: the model's value must be one of
            ' the keys, since a result of -1 cannot index a button.
            Dim pos As Integer = Array.IndexOf(claves, Me.parameter.Value)
            radiobuttons(pos).Checked = True

        End Sub
        Private Sub Redistribucion() Handles Me.Resize
            ' Width changes are ignored; only a new height re-spaces the buttons.
            If last_size.Height <> Me.Size.Height Then
                Dim i As Integer
                Dim maxval As Integer = UBound(radiobuttons)
                ' The free height is split into count+2 steps, rounded on conversion to Integer
                ' and never below 20. Example with three options, client height 100 and button
                ' height 17: (100-17)/5=16.6 rounds to 17 and is raised to 20.
                Dim separacion As Integer = (Me.ClientSize.Height - radiobuttons(0).Size.Height) / (maxval + 3)
                separacion = Math.Max(separacion, 20)
                For i = 0 To maxval
                    ' Buttons are placed bottom-up, so index 0 sits lowest; in the example above
                    ' buttons 0, 1 and 2 land at y=60, 40 and 20.
                    radiobuttons(i).Location = New Point(5, separacion * (maxval + 1 - i))
                Next
                last_size = Me.Size
            End If

        End Sub

    End Class
    '------------------------------------------------------------------------------------------------------------------------------------
    Friend Class DisplayAttModelBooleanParameter
        Inherits CheckBox
        Implements DisplayParametersModel
        '--------------------------------------------------------------------------------------------
        Dim Parameter As Crisis2008.Parametros.Parameters.ParBoolean
        Public Sub New(ByVal param As ParBoolean)

            MyBase.New()
            Parameter = param
            Me.AutoSize = True
            ' Triples the default height to give the check box vertical room in the stacked
            ' layout, and MinimumSize pins that size.
            Me.Size = New Size(Size.Width, Size.Height * 3)
            MinimumSize = Me.Size
            Me.Text = Parameter.Name
            MyBase.Name = Parameter.Name
            Me.TextAlign = Drawing.ContentAlignment.MiddleLeft
            ' CBool converts the stored value and throws if it is not convertible to Boolean.
            Me.Checked = CBool(Parameter.Value)
        End Sub
        '----------------------------------------------------------------------------------------------------------------------------
        Public ReadOnly Property selected() As Object Implements DisplayParametersModel.selected
            Get
                Return Me.Checked
            End Get
        End Property
        '----------------------------------------------------------------------------------------------------------------------------
        '<comment>  Devuelve el valor seleccionado para el parameter
        Public ReadOnly Property name() As String Implements DisplayParametersModel.name
            Get
                Return Me.Parameter.Name
            End Get
        End Property
        Public ReadOnly Property value() As Object Implements DisplayParametersModel.value
            Get
                ' The Boolean returned here is what NewValuesAttModel compares with the model's
                ' value using Equals.
                Return Me.Checked
            End Get
        End Property
        Public ReadOnly Property tipo() As System.Type Implements DisplayParametersModel.tipo
            Get
                ' Unlike the other two editor kinds, this one reports no type.
                Return Nothing
            End Get
        End Property
        '----------------------------------------------------------------------------------------------------------------------------
        '<comment>  para dar o para obtener el tamaño del objeto
        Public Shadows Property size() As System.Drawing.Size Implements DisplayParametersModel.size
            Get
                Return MyBase.Size
            End Get
            Set(ByVal Value As System.Drawing.Size)
                MyBase.Size = Value

            End Set
        End Property
        Public Shadows Property MinimumSize() As System.Drawing.Size Implements DisplayParametersModel.MinimumSize
            Get
                Return MyBase.MinimumSize
            End Get
            Set(ByVal Value As System.Drawing.Size)
                MyBase.MinimumSize = Value

            End Set
        End Property
        Public Shadows Property Location() As System.Drawing.Point Implements DisplayParametersModel.Location
            Get
                Return MyBase.Location
            End Get
            Set(ByVal Value As System.Drawing.Point)
                MyBase.Location = Value

            End Set
        End Property
        '----------------------------------------------------------------------------------------------------------------------------


        Public ReadOnly Property isboolean() As Boolean Implements DisplayParametersModel.isboolean
            Get
                Return True
            End Get
        End Property
        '----------------------------------------------------------------------------------------------------------------------------


        Public ReadOnly Property isenumerated() As Boolean Implements DisplayParametersModel.isenumerated
            Get
                Return False
            End Get
        End Property
        '----------------------------------------------------------------------------------------------------------------------------

        Public Shadows ReadOnly Property isprimitive() As Boolean Implements DisplayParametersModel.isprimitive
            Get
                Return False
            End Get
        End Property
        '----------------------------------------------------------------------------------------------------------------------------


        Public ReadOnly Property isFile() As Boolean Implements DisplayParametersModel.isFile
            Get
                Return False
            End Get
        End Property
        '----------------------------------------------------------------------------------------------------------------------------
        '<comment> Introduce un valor de parameter mediante la selección en el 


        Private Sub setparameter() Implements DisplayParametersModel.setparameter

            ' Reloads the check state from the parameter, reversing what the user may have
            ' changed.
            Me.Checked = CBool(Parameter.Value)

        End Sub

    End Class
    Class DisplayAttModelFileParameter
        Inherits Panel
        Implements DisplayParametersModel
        Public Sub New(ByVal Param As ParFile)
            Me.parameter = Param
            MyBase.Name = parameter.Name
            Dim param1 As IParameterClass = Param.getParameterClass

            Label_pp = New Label()
            text_pp = New TextBox()

            ' The text box starts with the parameter's current value as text.
            text_pp.Text = parameter.Value.ToString
            Label_pp.Text = parameter.Name.ToString
            Me.Label_pp.AutoSize = True
            Label_pp.TextAlign = Drawing.ContentAlignment.MiddleLeft
            ' The panel is made 1.5 times the combined widths and 1.2 times the combined heights
            ' of the label and text box. For example, 100x23 and 100x20 give 300 wide and 51.6,
            ' which rounds to 52 high.
            Me.Size = New Size(1.5 * (Label_pp.Size.Width + text_pp.Size.Width), 1.2 * (Label_pp.Size.Height + text_pp.Size.Height))
            ' The label height is set to about 90 percent of the text box height, so a 20-pixel
            ' box gives 20-2=18.
            Label_pp.Size = New Size(Label_pp.Size.Width, text_pp.Size.Height - CInt(0.1 * text_pp.Size.Height))
            ' Centres the label vertically in the panel's client area.
            Label_pp.Location = New Point(0, (Me.ClientSize.Height - Label_pp.Size.Height) / 2)
            Me.Controls.Add(Me.Label_pp)
            Me.Controls.Add(Me.text_pp)
            Me.MinimumSize = Me.Size
            ' The text box sits 5 pixels right of the label, on the same top line, and fills the
            ' remaining panel width.
            text_pp.Location = New Point(Label_pp.Location.X + Label_pp.Width + 5, Label_pp.Location.Y)
            text_pp.Width = Me.Width - Label_pp.Width - 5

        End Sub
        Protected Label_pp As Label
        Protected WithEvents text_pp As TextBox
        '-------------------------------------------------------------------------------------------
        '<comment> tipo primitivo con el cual se trabaja en el parameter
        Public ReadOnly Property typePrimitive() As Type
            Get
                ' Runtime type of the stored value, so it fails if Value is Nothing.
                Return Me.parameter.Value.GetType
            End Get
        End Property
        '-------------------------------------------------------------------------------------------
        '<comment> Para acceder al valor elegido en el gui tratado de forma visual
        Public ReadOnly Property selected() As Object Implements DisplayParametersModel.selected
            Get
                ' The raw text box contents are returned; text typed by hand is not validated
                ' here, unlike the double-click path.
                Return Me.text_pp.Text
            End Get
        End Property


        Protected parameter As ParFile
        Protected mvartipo As Type
        Protected mvarvalue As Object
        Private ReadOnly Property name As String Implements DisplayParametersModel.name
            Get
                Return Me.parameter.Name
            End Get
        End Property
        '--------------------------------------------------------------------------------------------
        '<comment>  devuelve el valor del parameter tratado
        Public Overridable ReadOnly Property value() As Object Implements DisplayParametersModel.value
            Get
                ' Returns the raw text, which NewValuesAttModel compares with the model's value.
                Return Text_pp.Text
            End Get
        End Property
        '--------------------------------------------------------------------------------------------
        '<comment>  realiza una busqueda de un carácter
        Protected Function buscar(ByVal txtval As String, ByVal car As Char) As Boolean

            ' Returns False as soon as car appears and True when it is absent; Mid is 1-based.
            ' Example: buscar("a.b", "."c) returns False.
            For i = 1 To txtval.Length
                If Convert.ToChar(Mid(txtval, i, 1)) = car Then Return False
            Next i
            Return True
        End Function
        Protected ReadOnly Property tipo() As System.Type Implements DisplayParametersModel.tipo
            Get
                Return Me.GetType
            End Get
        End Property
        '----------------------------------------------------------------------------------------------------------------------------
        '<comment>  para dar o para obtener el tamaño del objeto
        Private Shadows Property size() As System.Drawing.Size Implements DisplayParametersModel.size
            Get
                ' Private, yet still reachable through the interface, which is how the panel
                ' layout reads and sets this editor's size.
                Return MyBase.Size
            End Get
            Set(ByVal Value As System.Drawing.Size)
                MyBase.Size = Value
            End Set
        End Property
        Private Shadows Property MinimumSize() As System.Drawing.Size Implements DisplayParametersModel.MinimumSize
            Get
                Return MyBase.MinimumSize
            End Get
            Set(ByVal Value As System.Drawing.Size)
                MyBase.MinimumSize = Value
            End Set
        End Property
        Private Shadows Property Location() As System.Drawing.Point Implements DisplayParametersModel.Location
            Get
                Return MyBase.Location
            End Get
            Set(ByVal Value As System.Drawing.Point)
                MyBase.Location = Value
            End Set
        End Property

        '----------------------------------------------------------------------------------------------------------------------------
        Protected ReadOnly Property isboolean() As Boolean Implements DisplayParametersModel.isboolean
            Get
                Return False
            End Get
        End Property
        '----------------------------------------------------------------------------------------------------------------------------
        Protected ReadOnly Property isenumerated() As Boolean Implements DisplayParametersModel.isenumerated
            Get
                Return False
            End Get
        End Property
        '----------------------------------------------------------------------------------------------------------------------------
        Protected ReadOnly Property isprimitive() As Boolean Implements DisplayParametersModel.isprimitive
            Get
                Return False
            End Get
        End Property
        '----------------------------------------------------------------------------------------------------------------------------
        '<comment> Si es un parámetro de fichero que debe de someterse por tanto a condiciones de control especiales
        Public ReadOnly Property isFile() As Boolean Implements DisplayParametersModel.isFile
            Get
                Return True
            End Get
        End Property
        Protected Sub settingparameter()
            ' Overwrites any unsaved typing with the stored value.
            Text_pp.Text = parameter.Value.ToString

        End Sub
        Private Sub Setparameter1() Implements DisplayParametersModel.setparameter
            ' Interface entry point used by settingparameters, delegating to the protected method.
            Me.settingparameter()
        End Sub

        Private Sub TextDoubleClick(sender As Object, e As EventArgs) Handles text_pp.DoubleClick
            ' Double-clicking the text box opens a file picker restricted to existing files.
            Dim file As New OpenFileDialog
            With file
                .CheckFileExists = True
                .ShowReadOnly = False
                Dim extensiones = parameter.DefaultExtensions
                ' Each extension becomes a "name|pattern" pair and the pairs are joined with "|".
                ' If the extensions are *.txt and *.csv, the filter reads "*.txt Files
                ' |*.txt|*.csv Files |*.csv". The first extension also pre-fills the file name.
                If extensiones.Count > 0 Then
                    .FileName = extensiones(0).ToString
                    .Filter = ""
                    Dim filter As String = ""
                    Dim filter1 As String = ""
                    Dim i As Boolean = True
                    For Each str As Object In extensiones
                        If i = True Then
                            filter1 = str.ToString + " Files |" + str.ToString
                            i = False
                        Else
                            filter1 = "|" + str.ToString + " Files |" + str.ToString
                        End If
                        filter += filter1
                    Next
                    .Filter = filter
                Else
                    .FileName = ""
                    .Filter = ""
                End If

                ' The chosen path is shown even when it is rejected, but only a value accepted by
                ' isValidValue is written to the parameter's Value.
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    text_pp.Text = file.FileName
                    If parameter.isValidValue(text_pp.Text, False) Then
                        parameter.Value = text_pp.Text
                    Else
                        MsgBox("Wrong value for a file name")
                    End If

                End If

            End With
        End Sub
    End Class
End Namespace
