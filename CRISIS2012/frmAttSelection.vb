' Lets the user pick one attenuation model and set its parameters, either for a new entry or for
' an existing one in HM.AttMod. The constructor builds one display control per class listed by
' AttenuationModelFactory, ordered by tectonic region, and lays them out in PanelModelos. When
' editing, it copies the stored model's parameters and user name into the matching control.
' Accepting pushes the control's values into its model and validates it, then either lists the
' errors or writes the model back to HM and closes.
Imports Crisis2008.NewAttenuation.AttenuationInterfaces

Public Class frmAttSelection

    ''' <summary>
    ''' Declared with upper bound Count, so it holds one slot more than there are factory classes;
    ''' GenerarMenuModelos fills the slots from 0 in sorted order.
    ''' </summary>
    Friend Modelos(AttenuationModelFactory.Count) As DisplayAttControls.DisplayAttModel

    ''' <summary>
    ''' Guards GenerarMenuModelos so the controls are created only on its first call; later calls
    ''' just place them again.
    ''' </summary>
    Private modelo_create As Boolean = True

    Private modmaxtam As Integer
    Private ind As Integer

    Public Sub New(ByVal index As Integer)
        MyBase.New()

        'Llamada requerida por el Diseñador de Windows Forms.
        ind = index
        InitializeComponent()

        ' Must follow InitializeComponent, because the controls it builds receive panelParametros,
        ' lblBD, UserName and PanelModelos from the designer.
        GenerarMenuModelos()

        ' A positive index edits the existing HM.AttMod entry; otherwise the first model in sorted
        ' order is preselected for a new one.
        If index > 0 Then
            ' cargar modelo 
            Dim d As Integer
            d = GetModelIndex(CType(HM.AttMod(index), Crisis2008.NewAttenuation.AttenuationInterfaces.IInnerAttenuationModel).ShortName)
            ' The stored model's parameters are copied into the display control's own model, which
            ' is the instance that Accept later stores in HM.
            CType(Modelos(d).GetAttenuationModel, Crisis2008.NewAttenuation.AttenuationInterfaces.IOuterAttenuationModel).SetParameters(CType(HM.AttMod(index), Crisis2008.NewAttenuation.AttenuationInterfaces.IOuterAttenuationModel).getParameterHashTable)

            CType(Modelos(d).GetAttenuationModel, Crisis2008.NewAttenuation.AttenuationInterfaces.IOuterAttenuationModel).UserName = CType(HM.AttMod(index), Crisis2008.NewAttenuation.AttenuationInterfaces.IOuterAttenuationModel).UserName

            UserName.Text = CType(HM.AttMod(index), Crisis2008.NewAttenuation.AttenuationInterfaces.IOuterAttenuationModel).UserName
            Modelos(d).Checked = True
            Modelos(d).settingparameters()
        Else
            Modelos(0).Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Linear search over the filled slots by ShortName; a class name with no matching control
    ''' raises IndexOutOfRangeException.
    ''' </summary>
    Private Function GetModelIndex(ByVal nomClase As String) As Integer
        Dim i As Integer

        For i = 0 To AttenuationModelFactory.Count - 1
            If Modelos(i).ShortName = nomClase Then
                Return i
            End If
        Next
        Throw New System.IndexOutOfRangeException("Algo anda mal en GetModelIndex")

    End Function

    Friend Function Display(ByVal i As Integer, ByVal Modelo As DisplayAttControls.DisplayAttModel, ByRef panel As Panel) As DisplayAttControls.DisplayAttModel

        Modelo.Location = Modelo.CalculateLocation(panel, i, AttenuationModelFactory.Count)

        panel.Controls.Add(Modelo)

        Return Modelo

    End Function

    ''' <summary>
    ''' Scans from slot 0 and returns the first control whose selected flag is set.
    ''' </summary>
    Private ReadOnly Property ModelSelected() As Integer
        Get
            Dim i As Integer
            i = 0
            While Not Modelos(i).selected
                i = i + 1
            End While

            Return i
        End Get
    End Property

    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        Dim s As String
        Dim i As Integer

        Modelos(ModelSelected).NewValuesAttModel()

        ' Runs after NewValuesAttModel, so it checks the values just read from the controls.
        Dim errores As ArrayList = Modelos(ModelSelected).Validate

        If errores.Count > 0 Then
            s = "The following errors were found in the attenuation model: " & ControlChars.NewLine
            For i = 0 To errores.Count - 1
                s = s & errores(i).ToString & ControlChars.NewLine
            Next
            MsgBox(s, MsgBoxStyle.Critical, Modelos(ModelSelected).ShortName)
        Else
            ' Same index test as the constructor: a positive index replaces the edited entry,
            ' anything else appends a new model.
            If ind > 0 Then
                HM.AttMod(ind) = Modelos(ModelSelected).GetAttenuationModel
            Else
                HM.AddAttMod(Modelos(ModelSelected).GetAttenuationModel)
            End If
            Me.Close()
        End If

    End Sub

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keys each class by its tectonic region, two spaces and its hashtable value, so the list
    ''' groups models by region and then by that text; the class key becomes the entry's value. Two
    ''' classes that give the same text make SortedList.Add throw ArgumentException.
    ''' </summary>
    Private Function ModelSorted(ByVal HT As Hashtable) As SortedList
        Dim Sl As New SortedList
        Dim d As DictionaryEntry
        Dim s As String
        Dim am As Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel
        Sl.Clear()

        For Each d In HT
            am = AttenuationModelFactory.getAttenuationModel(d.Key.ToString)

            s = CType(am, Crisis2008.NewAttenuation.AttenuationInterfaces.IInnerAttenuationModel).TectonicRegion.ToString + ";  " + d.Value.ToString
            Sl.Add(s, d.Key.ToString)

        Next

        Return Sl
    End Function

    Private Sub GenerarMenuModelos()
        Dim ModSorted As SortedList
        Dim d As DictionaryEntry

        If modelo_create Then
            Dim i As Integer
            i = 0
            ModSorted = New SortedList
            ModSorted = ModelSorted(AttenuationModelFactory.clasesIncluidas)
            modmaxtam = 0
            For Each d In ModSorted
                Modelos(i) = New DisplayAttControls.DisplayAttModel(d.Value.ToString, panelParametros, lblBD, UserName)
                If modmaxtam < Modelos(i).Text.Length Then modmaxtam = Modelos(i).Text.Length
                i = i + 1
            Next
            ' For a longest caption of 12 characters this gives 5*12+20 = 80.
            modmaxtam = 5 * modmaxtam + 20

            modelo_create = False
        End If

        ' Runs on every call, placing each control from its slot number and the factory count.
        For i As Integer = 0 To AttenuationModelFactory.Count - 1
            Modelos(i) = Display(i, Modelos(i), PanelModelos)

        Next

    End Sub

    Private Sub GenerarDisplayModelos()

        Modelos(ModelSelected).SizeAndLocationParameters()

    End Sub

End Class
