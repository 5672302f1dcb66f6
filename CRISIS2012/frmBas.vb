' Main window of the hazard program. At load it checks that attenuation, dimension and geometry
' classes are registered, and it runs a coherency check over every pairing of seismicity and
' geometry. It also writes diagnostic text files next to the executable, and it quits if anything
' failed. After that, the toolbar and menu handlers open the editing dialogs around the shared
' model HM, which the new, open and import operations replace. InicializaBotones must run after
' each replacement so that the items tagged for the new state become enabled. Saving and opening
' choose between XML and the DAT format from the file extension.
Imports Crisis2008.GeneralClasses
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.Seismicity
Imports Crisis2008.NewSourceGeometry
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.Text
Imports Crisis2008.Constants
Imports Crisis2008.Enumeraciones.Enumeraciones


Friend Class frmBas
    Inherits System.Windows.Forms.Form

    Dim Seguro As Integer
    ''' <summary>
    ''' Startup problems gathered by LoadBase; any entry makes it show them all in one message box
    ''' and end the program.
    ''' </summary>
    Dim loadErrors As New ArrayList

    Public Sub AcercaDe(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAbout.Click
        frmabout.Show()
    End Sub

    Public Sub Salir(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExit.Click

        ' The prompt appears whether or not the model has unsaved changes, and End then stops the
        ' program immediately, without any further form events.
        If MsgBox("Save this data file?", vbQuestion + vbYesNo, "Important") = vbYes Then
            SalvarArchivo(mnuSave, New EventArgs)
        End If
        End

    End Sub

    Private Sub LoadBase(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        Dim at1 As Crisis2008.ExtraGMPE.Arroyoetal10 = New Crisis2008.ExtraGMPE.Arroyoetal10
        Dim at2 As WELTEZO.AtenuacionDF.Reyes1999 = New WELTEZO.AtenuacionDF.Reyes1999
        Dim at3 As WELTEZO.ClasesAtenuacion.Garcia05LV = New WELTEZO.ClasesAtenuacion.Garcia05LV

        Dim numParametros As Integer

        ' The help file is expected beside the executable; the path is kept globally so
        ' cmdHelp_Click opens the same file.
        HelpConstants.HELPNAMESPACE = My.Application.Info.DirectoryPath + "\Crisis2008HelpFile.chm"
        hlp.HelpNamespace = HelpConstants.HELPNAMESPACE

        'This next line makes the table of contents appear on the left side of the screen closed. Users can
        'click on books to open them and pages(actual help text) to view the help for specific topics.
        hlp.SetHelpNavigator(Me, HelpNavigator.TableOfContents)
        'This next line will cause the Help file to be activated when the F1 key is pressed.
        hlp.SetShowHelp(Me, True)

        Label2.Text = UCase(My.Application.Info.AssemblyName)
        Label1.Text = "PROGRAM FOR COMPUTING SEISMIC HAZARD"
        Me.Text = Label2.Text

        ' leer fichero .INI y crear el modelo
        HM = New HazardModel

        ' The fresh model is flagged as saved; AbrirArchivo asks to save only when NeedsToBeSaved
        ' is set.
        HM.SetNotSave()

        Dim myHT As Hashtable, entry As DictionaryEntry, ph As Exception

        If Crisis2008.NewAttenuation.AttenuationInterfaces.AttenuationModelFactory.Count = 0 Then
            loadErrors.Add("Error reading CRISIS2008.ini. No attenuation classes exist")
        Else
            ' The hashtable is keyed by each entry's value, which the message below treats as the
            ' short name. Hashtable.Add throws on a repeated key, so each duplicate adds one
            ' message, and the table is discarded afterwards.
            myHT = New Hashtable

            For Each entry In Crisis2008.NewAttenuation.AttenuationInterfaces.AttenuationModelFactory.clasesIncluidas
                Try
                    myHT.Add(entry.Value, entry)
                Catch ex As Exception
                    loadErrors.Add("The following short name of an attenuation model is repeated: " + entry.Value.ToString)
                End Try
            Next

            ' The two diagnostic writers run only when at least one attenuation model is
            ' registered; they swallow their own exceptions, so they never add to loadErrors.
            WriteClassInfo()
            WriteAttenuationCurves()
        End If

        If Crisis2008.NewAttenuation.DimensionClasses.DimensionClassFactory.Count = 0 Then loadErrors.Add("Error reading CRISIS2008.dim. No dimension classes exist")

        ' Reading ClasesIncluidas may throw; the inner exception's message is reported rather than
        ' the wrapper's.
        Try
            If Crisis2008.NewSourceGeometry.GeometryFactory.ClasesIncluidas.Count = 0 Then loadErrors.Add("Error reading CRISISGeometries.ini. No geometry classes exist")
        Catch ex As Exception
            loadErrors.Add(ex.InnerException.Message)
        End Try

        numParametros = Crisis2008.GeneralClasses.RuptureParameters.NumParameters
        Try
            ' Exceptions caught per pair inside VerificaCoherencia come back as a list of
            ' messages; an exception escaping the function becomes a single message here.
            loadErrors.AddRange(VerificaCoherencia())
        Catch ex As Exception
            loadErrors.Add(ex.Message)
        End Try


        ' Any collected error is fatal: all messages are joined into one box and End stops the
        ' program before the welcome dialog is shown.
        If loadErrors.Count > 0 Then
            MsgBox(ConvierteArrayListEnCadena(loadErrors), MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Initialization errors (coherency). CRISIS cannot continue")
            End
        Else

            ' NOMBRE_VER uses only the major and minor version numbers and is the prefix for every
            ' later title change, so it must be set before them.
            NOMBRE_VER = UCase(My.Application.Info.AssemblyName) & " Ver " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor

            My.Forms.frmWelcome.ShowDialog()
            Me.Text = NOMBRE_VER & "- (Untitled)"
            ' Starts in the "Nuevo" state, so only items tagged "S" or "N" are enabled.
            InicializaBotones("Nuevo")
        End If
    End Sub

    Private Sub CerrarForma(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Closing the window by any means goes through Salir, so the save prompt appears there
        ' too.
        Salir(mnuExit, New EventArgs)
    End Sub
    Public Sub NuevoModelo(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuNew.Click

        Dim responseD As MsgBoxResult
        ' Unlike AbrirArchivo, this prompts without checking NeedsToBeSaved, and cancelling the
        ' save dialog does not stop the reset below.
        responseD = MsgBox("Save this data file?", vbQuestion + vbYesNo, "Important")
        If responseD = vbYes Then
            SalvarArchivo(mnuSave, New EventArgs)
        End If

        InicializaBotones("Nuevo")

        ' The shared model is replaced, so every dialog opened afterwards sees the empty model.
        HM = New HazardModel
        Me.Text = NOMBRE_VER & " - (Untitled)"

    End Sub

    Private Sub SalvarArchivo(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSave.Click, cmdSave.Click
        Dim respuesta As String
        Dim extension, Exportado As String

        ' The dialog starts from the current file name and its extension, so a model opened from
        ' .xml defaults to XML again.
        CMDialog1Save.DefaultExt = System.IO.Path.GetExtension(HM.DataFile)
        CMDialog1Save.CheckPathExists = True
        CMDialog1Save.Filter = "*.DAT|*.DAT|*.xml|*.xml|All files(*.*)|*.*"
        CMDialog1Save.FileName = HM.DataFile
        ' Cancel leaves both the model and its file name unchanged.
        If CMDialog1Save.ShowDialog() = DialogResult.Cancel Then Exit Sub

        ' The new name is set before saving, so the save writes to it and the title below shows
        ' it.
        HM.SetDataFile(CMDialog1Save.FileName)
        extension = System.IO.Path.GetExtension(CMDialog1Save.FileName)
        Exportado = ""
        ' The extension decides the format: only .xml, in any letter case since it is upper-cased,
        ' goes to the XML exporter, while .DAT, any other extension or none goes to SaveDataFile.
        ' Both return an error text that is empty on success.
        Select Case UCase(extension)
            Case ".XML"
                Exportado = HM.ExportToXml(CMDialog1Save.FileName, False)
            Case Else
                Exportado = HM.SaveDataFile(False, True)
        End Select
        ' A non-empty result is shown as an error, but the title is still updated to the new file
        ' name.
        If Exportado <> "" Then MsgBox(Exportado, MsgBoxStyle.Critical, "Errors saving data file")
        Me.Text = NOMBRE_VER & " - " & HM.DataFileWithoutPathAndExtension

    End Sub

    ''' <summary>
    ''' Each of the following handlers opens one dialog modally from My.Forms, which holds a default
    ''' instance per form, so the same form object is reused on each opening.
    ''' </summary>
    Private Sub cmdMap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMapa.Click, cmdMap.Click
        My.Forms.frmDatosMapa.ShowDialog()
    End Sub
    Private Sub cmdGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGrid.Click, cmdGrid.Click
        My.Forms.points.ShowDialog()
    End Sub
    Private Sub cmdGeometry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGeometry.Click, cmdGeometry.Click
        My.Forms.frmGeom.ShowDialog()
    End Sub

    Private Sub cmdGlobal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGlobal.Click, cmdGlobal.Click
        My.Forms.frmParGlob.ShowDialog()
    End Sub
    Private Sub cmdSeismicity_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSeismicity.Click, cmdSeismicity.Click
        My.Forms.frmDS.ShowDialog()
    End Sub

    Private Sub cmdAttenuation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAttenuation.Click, cmdAttenuation.Click
        My.Forms.frmatte.ShowDialog()
    End Sub
    Private Sub cmdOrdinates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOrdinates.Click, cmdOrdinates.Click
        My.Forms.Frminte.ShowDialog()
    End Sub
    Private Sub cmdValidate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuValidate.Click, cmdValidate.Click
        My.Forms.Validar.ShowDialog()
    End Sub

    Private Sub cmdHazard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHazardMaps.Click, cmdHazard.Click
        My.Forms.frmPeligro.ShowDialog()
    End Sub

    Private Sub cmdDesagregar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDesagregar.Click, mnuDisaggregationCharts.Click
        My.Forms.frmDesagregar.ShowDialog()
    End Sub

    Private Sub AbrirArchivo(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOpen.Click, mnuOpen.Click
        Dim filename_xml As ArrayList
        Dim respuesta As String
        Dim respuesta_arreglo() As String
        Dim responseD As MsgBoxResult
        Dim extension, extensionacomparar, Exportado As String

        If HM.NeedsToBeSaved Then
            ' The prompt is shown only when the model reports unsaved changes; Cancel abandons the
            ' open, and any answer other than Yes continues without saving.
            responseD = MsgBox("Save this data file?", MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Important")
            Select Case responseD
                Case MsgBoxResult.Yes
                    SalvarArchivo(mnuSave, New EventArgs)
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If

        ' Passing Nothing as sender skips the open dialog and the loading entirely, so only the
        ' save prompt above takes effect.
        If Not sender Is Nothing Then
            CMDialog1Open.Filter = "*.DAT|*.DAT|*.xml|*.xml|All files(*.*)|*.*"
            CMDialog1Open.CheckFileExists = True
            If CMDialog1Open.ShowDialog() = DialogResult.Cancel Then Exit Sub
            extension = System.IO.Path.GetExtension(CMDialog1Open.FileName)
            Exportado = ""
            HM.SetDataFile(CMDialog1Open.FileName)

            ' XML import builds a new model and fills filename_xml with problem messages. The DAT
            ' path reads into a fresh model and returns an array of messages. In both cases an
            ' empty joined string means success.
            Select Case UCase(extension)
                Case ".XML"
                    filename_xml = New ArrayList
                    HM = HazardModel.ImportFromXML(CMDialog1Open.FileName, filename_xml)
                    Exportado = (ConvierteArrayListEnCadena(filename_xml))
                Case Else
                    HM = New HazardModel
                    respuesta_arreglo = HM.ReadDataFile(CMDialog1Open.FileName)
                    Exportado = ConvierteArregloEnCadena(respuesta_arreglo)
            End Select
            ' On failure the partly read model is discarded and the window falls back to the
            ' untitled "Nuevo" state, so no half-loaded data stays in HM.
            If Exportado = "" Then
                InicializaBotones("Open")
                Me.Text = NOMBRE_VER & " - " & HM.DataFileWithoutPathAndExtension
            Else
                MsgBox(Exportado, MsgBoxStyle.Critical, "Data file")
                HM = New HazardModel
                InicializaBotones("Nuevo")
                Me.Text = NOMBRE_VER
            End If
        End If
    End Sub
    Private Sub mnuOutputFiles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOutputFiles.Click
        My.Forms.frmoutput.ShowDialog()
    End Sub
    Private Sub cmdOpenBatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOpenBatch.Click, mnuOpenBatch.Click
        My.Forms.frmBatch.ShowDialog()
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click, mnuIndex.Click
        ' Opens the help file configured in LoadBase at its table of contents.
        Help.ShowHelp(Me, HelpConstants.HELPNAMESPACE, HelpNavigator.TableOfContents)
    End Sub

    Private Sub cmdCapra_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCapra.Click

        My.Forms.frmCAPRA.ShowDialog()

    End Sub

    Private Sub cmdSiteEffects_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSiteEffects.Click, SiteEffectsToolStripMenuItem.Click
        My.Forms.frmSiteEffects.ShowDialog()
    End Sub

    Private Sub SupportedGMPEToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupportedGMPEToolStripMenuItem.Click
        frmSupportedGMPE.Show()
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGMPE.Click
        frmGMPE.Inicia()
    End Sub

    Private Sub SupportedDimensionsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupportedDimensionsToolStripMenuItem.Click

        Dim Mensaje As String = ""
        Dim Lista As New ArrayList
        Dim nombre As DictionaryEntry
        Dim uba As Integer
        Dim cDimension() As String
        Dim ss As String

        ' Keys are dotted class names, and only the part after the last dot is listed; for example
        ' a key "A.B.Length" shows as "Length". The names are sorted alphabetically and joined one
        ' per line.
        For Each nombre In DimensionClassFactory.nombresValidos
            cDimension = nombre.Key.ToString.Split(".")
            uba = UBound(cDimension)
            Lista.Add(cDimension(uba))
        Next
        Lista.Sort()
        For Each ss In Lista
            Mensaje = Mensaje & ss & vbCrLf
        Next
        MsgBox(Mensaje, MsgBoxStyle.Information, "Supported Dimensions")

    End Sub

    Private Sub AddFromShape(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddShape.Click
        Dim resp As ArrayList

        CMDialog1Open.CheckFileExists = True
        CMDialog1Open.Filter = "Shape files|*.shp"
        CMDialog1Open.FileName = "*.shp"

        If CMDialog1Open.ShowDialog() = DialogResult.Cancel Then Exit Sub
        ' Import errors are reported, yet the buttons are enabled whenever the model ends up with
        ' at least one region, so a partly successful import still becomes editable.
        resp = HM.AddSourcesFromShape(CMDialog1Open.FileName)
        If resp.Count > 0 Then MsgBox(ConvierteArrayListEnCadena(resp), MsgBoxStyle.Critical, "Importing from shape file")
        If HM.NumRegions > 0 Then
            InicializaBotones("Open")
            Me.Text = NOMBRE_VER & " - " & HM.DataFileWithoutPathAndExtension
        End If

    End Sub

    Private Sub ExportToShape(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExportShape.Click
        Dim errors As ArrayList
        Dim response As String
        ' Export is attempted only when validation returns no errors. Otherwise only the error
        ' count is shown, with singular or plural wording, and the details are left to the
        ' validation dialog.
        errors = HM.ValidateData()

        If errors.Count = 0 Then
            HM.ExportModelToShape()
            MsgBox("Succesful export!", MsgBoxStyle.Information, "Exporting to shape")
        Else
            response = ""
            If errors.Count = 1 Then
                response = "There is 1 error than prevents CRISIS from exporting this model to a shape file. Please validate the model to see details of the errors"
            Else
                response = "There are " & errors.Count & " errors than prevent CRISIS from exporting this model to a shape file. Please validate the model to see details of the errors"
            End If
            MsgBox(response, MsgBoxStyle.Critical, "Exporting to shape")
        End If

    End Sub

    ''' <summary>
    ''' Checks every registered seismicity class against every registered geometry class using two
    ''' attenuation instances. The first instance's results go to GAFCombinations.res and the
    ''' second's to NoGAFCombinations.res, both beside the executable, one line per pair as
    ''' seismicity:geometry:result, with "OK" when a check returns no messages. Only exceptions are
    ''' returned to the caller.
    ''' </summary>
    Public Function VerificaCoherencia() As ArrayList

        Dim fich1, fich2 As System.IO.StreamWriter
        Dim cadv As String
        Dim resp, resp2, Respuesta As ArrayList
        Dim ATBaseG As Crisis2008.NewAttenuation.AttenuationClasses.General
        Dim ATBaseUC As Crisis2008.NewAttenuation.AttenuationClasses.AbrahamsonAndSilva97
        Dim DLeft, DRight, NumSeismicities, Cont1, Cont, NumAttenuation, i1, NumDimension As Integer
        Dim SeismicityName, GeometryName, st, st1, st2 As String
        Dim Seismicity As Crisis2008.Seismicity.ISeismicity
        Dim Geometry As Crisis2008.NewSourceGeometry.IGeometry
        Dim GAF As Boolean
        Dim entrygeo, entryseis As DictionaryEntry
        Dim Exito As Boolean

        Exito = True
        cadv = (My.Application.Info.DirectoryPath)

        ' If either file cannot be created, Exito becomes false; all checks still run, but nothing
        ' is written.
        Try
            fich1 = New System.IO.StreamWriter(cadv & "\NoGAFCombinations.res", False)
            fich2 = New System.IO.StreamWriter(cadv & "\GAFCombinations.res", False)
            fich1.WriteLine("No GAF models")
            fich2.WriteLine("GAF Models")
            Exito = True
        Catch ex As Exception
            Exito = False
            If fich2 IsNot Nothing Then fich2.Close()
            If fich1 IsNot Nothing Then fich1.Close()
        End Try
        Respuesta = New ArrayList
        ATBaseG = New Crisis2008.NewAttenuation.AttenuationClasses.General
        ATBaseUC = New Crisis2008.NewAttenuation.AttenuationClasses.AbrahamsonAndSilva97

        ' For n seismicity classes and m geometry classes this makes n·m pairs and two checks per
        ' pair. Each check has its own Try, so a failure in one does not skip the other, and its
        ' message names the geometry and seismicity involved.
        For Each entryseis In Crisis2008.Seismicity.SeismicityFactory.ClasesIncluidas

            SeismicityName = entryseis.Key.ToString
            Seismicity = Crisis2008.Seismicity.SeismicityFactory.getSeismicity(SeismicityName)

            For Each entrygeo In Crisis2008.NewSourceGeometry.GeometryFactory.ClasesIncluidas

                GeometryName = entrygeo.Key.ToString
                Geometry = Crisis2008.NewSourceGeometry.GeometryFactory.getGeometry(GeometryName)
                Try
                    resp = ATBaseG.CheckCoherencyGeometrySeismicityAttenuation(Geometry, Seismicity, False)
                    st = ConvierteArrayListEnCadena(resp)
                    If st = "" Then st = "OK"
                    If Exito Then
                        fich2.WriteLine(SeismicityName + ":" + GeometryName + ":" + st)
                    End If
                Catch ex As Exception
                    Respuesta.Add(ex.Message + ". Geo: " + GeometryName + ". Seis: " + SeismicityName)
                End Try

                Try
                    ' The same check on the second instance; its results form the non-GAF listing.
                    resp2 = CType(ATBaseUC, BaseAttenuation).CheckCoherencyGeometrySeismicityAttenuation(Geometry, Seismicity, False)
                    st2 = ConvierteArrayListEnCadena(resp2)
                    If st2 = "" Then st2 = "OK"
                    If Exito Then
                        fich1.WriteLine(SeismicityName + ":" + GeometryName + ":" + st2)
                    End If
                Catch ex As Exception
                    Respuesta.Add(ex.Message + ". Geo: " + GeometryName + ". Seis: " + SeismicityName)
                End Try
            Next
        Next
        ' The writers are closed only when both were opened successfully; their output is not
        ' guaranteed to be complete on disk before this point.
        If Exito Then fich2.Close()
        If Exito Then fich1.Close()
        Return Respuesta

    End Function

    ''' <summary>
    ''' Enables items for a state named by the upper-cased first letter of Tipo, so "Nuevo" gives
    ''' "N" and "Open" gives "O". An item is enabled when its Tag is "S", meaning every state, or
    ''' that letter. Otherwise it is disabled, including when it has no Tag, because CStr of Nothing
    ''' is an empty string.
    ''' </summary>
    Sub InicializaBotones(ByVal Tipo As String)

        Dim pp As String

        pp = UCase(Mid(Tipo, 1, 1))

        Dim r As ToolStripItem
        Dim t1 As ToolStripMenuItem
        Dim st1 As ToolStripItem
        ' Only ToolStripButtons on the toolbar are changed; separators and other kinds of items
        ' keep their state.
        For Each r In ToolStrip1.Items
            If TypeOf r Is ToolStripButton Then
                If CStr(r.Tag) = "S" Or CStr(r.Tag) = pp Then
                    r.Enabled = True
                Else
                    r.Enabled = False
                End If
            End If
        Next
        For Each r In MainMenu1.Items
            If TypeOf r Is ToolStripMenuItem Then
                If CStr(r.Tag) = "S" Or CStr(r.Tag) = pp Then
                    r.Enabled = True
                Else
                    r.Enabled = False
                End If
                t1 = r
                ' Only one level of drop-down items is processed; menu items nested deeper keep
                ' whatever state they had.
                If t1.DropDownItems.Count > 0 Then
                    For Each st1 In t1.DropDownItems
                        If TypeOf st1 Is ToolStripMenuItem Then
                            If CStr(st1.Tag) = "S" Or CStr(st1.Tag) = pp Then
                                st1.Enabled = True
                            Else
                                st1.Enabled = False
                            End If
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes ATClasses.txt beside the executable with one block per registered attenuation model.
    ''' Each block holds the model's ranges, units, dimension, residual distribution and names, then
    ''' every parameter with its possible values, and ends with a "." line. The same model object is
    ''' used through its three interfaces. An exception anywhere ends the listing silently, and
    ''' Finally still closes the file.
    ''' </summary>
    Private Sub WriteClassInfo()
        Dim numArchivo As Integer = FreeFile()
        Dim myHT As Hashtable, entry As DictionaryEntry
        Dim att As IInnerAttenuationModel, attouter As IOuterAttenuationModel, attmain As IAttenuationModel
        Dim LP As ArrayList
        Dim Mayor, Menor As Double
        Dim cadena As String
        Dim ep As Exception
        Dim obj As Object
        Dim par As Crisis2008.Parametros.Interfases.IParameter
        Dim cla As Crisis2008.Parametros.Interfases.IParameterClass
        Dim ht0 As Hashtable
        Dim entr As DictionaryEntry

        Try
            myHT = AttenuationModelFactory.clasesIncluidas
            FileOpen(numArchivo, My.Application.Info.DirectoryPath + "\ATClasses.txt", OpenMode.Output)

            For Each entry In myHT
                attmain = AttenuationModelFactory.getAttenuationModel(entry.Key.ToString)
                att = attmain
                attouter = attmain
                Menor = 0.0
                Mayor = 0.0
                cadena = ""
                ' Some models throw when asked for their period range; those are written as "N/A"
                ' instead of stopping the listing.
                Try
                    Menor = attouter.MinValidPeriod
                    Mayor = attouter.MaxValidPeriod
                    cadena = Menor & " to " & Mayor & " (sec)"
                Catch ex As Exception
                    cadena = "N/A"
                End Try
                LP = attouter.getParameters
                PrintLine(numArchivo, "Class name" & vbTab & att.ToString)
                PrintLine(numArchivo, "Distance metric" & vbTab & att.DistanceType.ToString)
                PrintLine(numArchivo, "Valid distance range" & vbTab & att.MinimumValidDistance & " to " & att.MaximumValidDistance & " Km")
                PrintLine(numArchivo, "Valid magnitude range" & vbTab & att.MinimumValidMagnitude & " to " & att.MaximumValidMagnitude)
                PrintLine(numArchivo, "Valid period range" & vbTab & cadena)
                PrintLine(numArchivo, "Original units" & vbTab & att.OriginalUnits.ToString)
                PrintLine(numArchivo, "Intensity dimension" & vbTab & att.PhysicalDimension.ToString)
                PrintLine(numArchivo, "Residual distribution" & vbTab & att.ResidualDistribution.ToString)
                PrintLine(numArchivo, "Short name" & vbTab & att.ShortName)
                PrintLine(numArchivo, "Brief description" & vbTab & att.BriefDescription)
                PrintLine(numArchivo, "Number of parameters" & vbTab & LP.Count)
                For Each obj In LP
                    par = CType(obj, Crisis2008.Parametros.Interfases.IParameter)
                    PrintLine(numArchivo, "Parameter name" & vbTab & par.Name)
                    cla = par.getParameterClass
                    If cla.isBoolean Then PrintLine(numArchivo, "Possible values" & vbTab & "True or False")
                    If cla.isPrimitive Then PrintLine(numArchivo, "Possible values" & vbTab & cla.getLowerLimit.ToString & " to " & cla.getUpperLimit.ToString)
                    If cla.isFile Then PrintLine(numArchivo, "Possible values" & vbTab & "A valid file name")
                    ' The options of an enumerated parameter are printed on one line, each
                    ' followed by "; ", and the empty PrintLine then ends that line.
                    If cla.isEnumerated Then
                        Print(numArchivo, "Possible values" & vbTab)
                        ht0 = cla.getOptions
                        For Each entr In ht0
                            Print(numArchivo, entr.Value.ToString & "; ")
                        Next

                        PrintLine(numArchivo, "")
                    End If
                Next
                PrintLine(numArchivo, "." & vbTab & ".")
            Next

        Catch ex As Exception
        Finally
            FileClose(numArchivo)
        End Try

    End Sub

    ''' <summary>
    ''' Writes ATTest.txt with sample attenuation curves for each model whose period query succeeds,
    ''' trying every combination of its boolean and enumerated parameter values. Parameters named
    ''' "Units coefficient" or "Sigma truncation" are left out, and primitive parameters stay fixed
    ''' at their current value. As in WriteClassInfo, any exception silently stops the whole run and
    ''' Finally closes the file.
    ''' </summary>
    Private Sub WriteAttenuationCurves()
        Dim numArchivo As Integer = FreeFile()
        Dim Cont As Integer = 0
        Dim myHT As Hashtable, entry As DictionaryEntry
        Dim att As IInnerAttenuationModel
        Dim attouter As IOuterAttenuationModel
        Dim attmain As IAttenuationModel
        Dim mayor, menor As Double
        Dim ex As Exception
        Dim cadena As String
        Dim Exito As Boolean
        Dim NumParameters, NumCombin As Long
        Dim Matrix(,) As String
        Dim NumRows, NumColumns, Contp As Integer
        Dim LP As ArrayList
        Dim Pars(,) As Crisis2008.Parametros.Interfases.IParameter
        Dim obj As Object
        Dim numValores As Integer
        Dim par As Crisis2008.Parametros.Interfases.IParameter
        Dim cla As Crisis2008.Parametros.Interfases.IParameterClass
        Dim Enu As Crisis2008.Parametros.Parameters.ParEnumerated
        Dim obj2 As Object
        Dim par2 As Crisis2008.Parametros.Interfases.IParameter
        Dim cla2 As Crisis2008.Parametros.Interfases.IParameterClass
        Dim jp As Integer
        Dim Enu2 As Crisis2008.Parametros.Parameters.ParEnumerated
        Dim ht0 As Hashtable
        Dim Muestra As Integer
        Dim entr As DictionaryEntry
        Dim parPrim As Crisis2008.Parametros.Parameters.ParPrimitive
        Dim parPrim1(), Numparametros1(), Numparametros2() As Integer
        Dim ht1, ht2 As Hashtable
        Dim Numparametros, ik As Long
        Dim Exito1 As Boolean
        Dim par1 As Integer
        Dim limites() As Double
        Dim valor1, valor2 As Integer
        Dim entry1, entryPar As DictionaryEntry
        Dim Descripcion As String
        Dim pcurve() As ProbCurve
        Dim numpuntos, ik1, NumNBases As Integer
        Dim ep As Exception
        Dim Valores() As Object

        Cont = 0

        Try
            FileOpen(numArchivo, My.Application.Info.DirectoryPath + "\ATTest.txt", OpenMode.Output)
            For Each entry In Crisis2008.NewAttenuation.AttenuationInterfaces.AttenuationModelFactory.clasesIncluidas

                attmain = AttenuationModelFactory.getAttenuationModel(entry.Key.ToString)
                att = attmain
                attouter = attmain
                ' Models whose period query throws are skipped entirely.
                Exito = False
                Try
                    menor = attouter.MinValidPeriod
                    mayor = attouter.MinValidPeriod
                    Exito = True
                Catch ex1 As Exception
                    Exito = False
                End Try

                If Exito Then
                    Contp = 0
                    LP = CType(attmain, Crisis2008.NewAttenuation.AttenuationInterfaces.IOuterAttenuationModel).getParameters
                    ' First pass: Contp counts the parameters that vary, and NumColumns becomes
                    ' the largest number of values any of them has (2 for a boolean, the option
                    ' count for an enumerated one, 1 for a primitive).
                    NumColumns = 0
                    For Each obj In LP
                        numValores = 0
                        par = CType(obj, Crisis2008.Parametros.Interfases.IParameter)
                        If par.Name <> "Units coefficient" And par.Name <> "Sigma truncation" Then
                            Contp = Contp + 1
                            cla = par.getParameterClass
                            If cla.isBoolean Then numValores = 2
                            If cla.isEnumerated Then
                                Enu = CType(par, Crisis2008.Parametros.Parameters.ParEnumerated)
                                numValores = Enu.getOptions.Count
                            End If
                            If cla.isPrimitive Then numValores = 1
                            If numValores >= NumColumns Then NumColumns = numValores
                        End If
                    Next
                    ' Both tables have one row per parameter and one column per value; ReDim
                    ' bounds are inclusive, so one extra row and column exist. Slots a parameter
                    ' does not fill stay Nothing, and that later marks a combination as invalid.
                    ReDim Pars(Contp, NumColumns)
                    ReDim Matrix(Contp, NumColumns)
                    NumRows = -1
                    For Each obj2 In LP
                        par2 = CType(obj2, Crisis2008.Parametros.Interfases.IParameter)
                        If par2.Name <> "Units coefficient" And par2.Name <> "Sigma truncation" Then
                            cla2 = par2.getParameterClass
                            If cla2.isBoolean Then
                                NumRows = NumRows + 1
                                Pars(NumRows, 0) = New Crisis2008.Parametros.Parameters.ParBoolean(par2.Name, par2.Name, True)
                                Pars(NumRows, 1) = New Crisis2008.Parametros.Parameters.ParBoolean(par2.Name, par2.Name, False)
                                Matrix(NumRows, 0) = "True"
                                Matrix(NumRows, 1) = "False"
                            End If
                            If cla2.isEnumerated Then
                                Enu2 = CType(par2, Crisis2008.Parametros.Parameters.ParEnumerated)
                                ht0 = Enu2.getOptions
                                ' Each enumerated option becomes its own parameter object
                                ' selecting that option's key, with its display text stored in
                                ' Matrix at the same position.
                                jp = -1
                                NumRows = NumRows + 1
                                For Each entr In ht0
                                    jp = jp + 1
                                    Muestra = CType(entr.Key, Integer)
                                    Pars(NumRows, jp) = New Crisis2008.Parametros.Parameters.ParEnumerated(Enu2.Name, ht0, Muestra, "")
                                    Matrix(NumRows, jp) = entr.Value.ToString
                                Next
                            End If
                            If cla2.isPrimitive Then
                                NumRows = NumRows + 1
                                parPrim = CType(par2, Crisis2008.Parametros.Parameters.ParPrimitive)
                                ' A primitive parameter gets a single copy with its current value
                                ' and limits, so it is never varied.
                                Pars(NumRows, 0) = New Crisis2008.Parametros.Parameters.ParPrimitive(parPrim.Name, parPrim.ParameterType, parPrim.Value, CType(parPrim.getLowerLimit, Double), CType(parPrim.getUpperLimit, Double), Nothing)
                                Matrix(NumRows, 0) = "Real value"
                            End If
                        End If
                    Next
                    ' Each parameter is treated as one digit in base NumColumns, giving
                    ' NumColumns^Contp candidates. For example, a boolean and a three-option
                    ' enumerated parameter give NumColumns 3 and 9 candidates. The 3 candidates
                    ' that pick column 2 for the boolean hit a Nothing slot and are skipped,
                    ' leaving 6.
                    NumParameters = NumColumns ^ Contp
                    For Numparametros = 0 To NumParameters - 1

                        ' parPrim1(k) is the column chosen for parameter row k-1; index 0 is
                        ' unused.
                        parPrim1 = ParDecode(Numparametros, Contp, NumColumns)
                        ht1 = New Hashtable
                        ht2 = New Hashtable
                        Exito1 = True
                        For par1 = 1 To Contp
                            If Pars(par1 - 1, parPrim1(par1)) Is Nothing Then
                                Exito1 = False
                                Exit For
                            Else
                                ' ht1 holds the values applied to the model, and ht2 keeps the
                                ' matching display text for the report.
                                ht1.Add(Pars(par1 - 1, parPrim1(par1)).Name, Pars(par1 - 1, parPrim1(par1)).Value)
                                If Matrix(par1 - 1, parPrim1(par1)) = "" Then Stop
                                ht2.Add(Pars(par1 - 1, parPrim1(par1)).Name, Matrix(par1 - 1, parPrim1(par1)))
                            End If
                        Next

                        If Exito1 Then
                            ' The model is reconfigured with this combination before its
                            ' parameters and curves are printed. Parameters absent from ht2, such
                            ' as the two excluded ones, print an empty value text followed by
                            ' their own value in parentheses.
                            CType(attmain, IOuterAttenuationModel).SetParameters(ht1)
                            Cont = Cont + 1
                            PrintLine(numArchivo, "Class name:     " + CType(attmain, IInnerAttenuationModel).ShortName)
                            PrintLine(numArchivo, "Original units: " + CType(attmain, IInnerAttenuationModel).OriginalUnits)
                            PrintLine(numArchivo, "Combination:    " + Cont.ToString)
                            PrintLine(numArchivo, "Parameters: ")
                            For Each entryPar In CType(attmain, IOuterAttenuationModel).getParameterHashTable
                                cadena = ""
                                If ht2.ContainsKey(entryPar.Key) Then cadena = ht2.Item(entryPar.Key).ToString
                                PrintLine(numArchivo, "  Name: " + entryPar.Key.ToString + ", Value=" + cadena + " (" + entryPar.Value.ToString + ")")
                            Next
                            PrintLine(numArchivo, " ")
                            numpuntos = 20
                            limites = {5.0, 6.0, 7.0}
                            ' The loop runs from index 1 to UBound, which is 2, so curves are
                            ' printed for magnitudes 6.0 and 7.0. Each curve uses the model's
                            ' minimum valid period, the value 10.0 and 20 points.
                            For NumNBases = 1 To UBound(limites)
                                pcurve = CType(attmain, IOuterAttenuationModel).GetProbAttenuationCurve(CType(attmain, IOuterAttenuationModel).MinValidPeriod, limites(NumNBases), 10.0, numpuntos)
                                PrintLine(numArchivo, "Magnitude= " + limites(NumNBases).ToString)
                                ' Each point prints its central value and dispersion in the
                                ' 0.000E+00 format, one point per line, with indexes running from
                                ' 1 to numpuntos.
                                For ik1 = 1 To numpuntos
                                    Print(numArchivo, Format(pcurve(ik1).A.Central, "0.000E+00") + "  ")
                                    Print(numArchivo, Format(pcurve(ik1).A.Dispersion, "0.000E+00") + "  ")
                                    PrintLine(numArchivo, "  ")
                                Next
                            Next
                            PrintLine(numArchivo, "  ")
                        End If
                    Next
                End If
            Next

        Catch ep1 As Exception
        Finally
            FileClose(numArchivo)
        End Try

    End Sub

    ''' <summary>
    ''' Splits number into numpar base-nBase digits, least significant first, stored in PD(1) to
    ''' PD(numpar) while PD(0) stays 0. For example, number 5 with numpar 2 and nBase 3 gives 5 mod
    ''' 3 = 2 and 5 \ 3 = 1, then 1 mod 3 = 1, so PD is {0, 2, 1}. Higher digits beyond numpar are
    ''' dropped, and a zero nBase makes Mod throw.
    ''' </summary>
    Private Function ParDecode(ByVal number As Long, ByVal numpar As Integer, ByVal nBase As Integer) As Integer()

        Dim PD() As Integer
        ReDim PD(numpar)
        Dim Dividendo, c As Long
        Dim Numero, k As Integer

        Dividendo = number
        For k = 1 To numpar
            Numero = Dividendo Mod nBase
            Dividendo = Dividendo \ nBase
            PD(k) = Numero
        Next
        Return PD

    End Function

    Private Sub cmdEventSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEventSet.Click
        frmEventSet.ShowDialog()
    End Sub
End Class
