' A form for managing site-effects grids held in HM and drawing the model with chosen layers into
' picTs. On load it sets up help, fills comboGrids and listGrids with ConstructCombo, and enables
' each layer checkbox only when HM has that content. Add and Remove change HM's grids and then
' rebuild both lists. Draw reads the checkboxes and the checked grid names into a
' MapDrawingSettings, renders into GPic, and the Paint handler copies GPic's bitmap onto picTs.
#Region "Imported namespaces"

Imports System.Drawing
Imports System.Object
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyleElement.ToolBar
Imports WELTEZO.SiteEffects.MallaEfectosSitioSismo
Imports Crisis2008.Text.Text
Imports Crisis2008.GeneralClasses.FuncionesDibujo
Imports Crisis2008.GeneralClasses
Imports Crisis.Geometry
Imports Crisis.Graph2
Imports Crisis.Graph2.GraficaWELTEZO

#End Region

Public Class frmSiteEffects

#Region "Private vars"

    ''' <summary>
    ''' GPic holds the last rendered image: Draw replaces it with the result of DibujaModelo, and
    ''' picTs_Paint copies its BM to the screen.
    ''' </summary>
    Dim GPic As New GraficaWELTEZO

#End Region

#Region "Form event handlers"

    Private Sub CargarForma(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = "Site effects - " & NOMBRE_VER
        hlp.HelpNamespace = HelpConstants.HELPNAMESPACE
        hlp.SetHelpKeyword(Me, CInt(HelpConstants.Screen.SITEEFFECTS))
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetShowHelp(Me, True)
        ConstructCombo()
        chkGrid.Enabled = Not HM.ComputationalGrid.IsEmpty
        chkMap.Enabled = Not HM.Mapa.IsEmpty
        chkCities.Enabled = Not HM.CityList.IsEmpty
        ' IIf yields 1 or 0, which converts to the Boolean Enabled, so any positive count enables
        ' the control.
        chkSources.Enabled = IIf(HM.NumRegions > 0, 1, 0)
        listGrids.Enabled = IIf(HM.NumSiteEffectsGrids > 0, 1, 0)
    End Sub

#End Region

#Region "Private subroutines"

    ''' <summary>
    ''' Both lists are rebuilt from HM.SiteEffectsGridNames in the same order, and every grid is
    ''' re-added checked, so earlier unchecking is lost on each rebuild. For names {"A","B"},
    ''' comboGrids selects "A" and listGrids shows A and B, both checked.
    ''' </summary>
    Private Sub ConstructCombo()
        Dim nombres As ArrayList = HM.SiteEffectsGridNames
        Dim i As Integer

        comboGrids.Items.Clear()
        listGrids.Items.Clear()

        For i = 1 To nombres.Count
            comboGrids.Items.Add(nombres.Item(i - 1).ToString)
            listGrids.Items.Add(nombres.Item(i - 1).ToString, True)
        Next

        If comboGrids.Items.Count > 0 Then
            comboGrids.SelectedIndex = 0
        Else
            ' Leaving SelectedIndex at -1 when there are no grids makes RemoveGrid's guard exit
            ' instead of reading a missing item.
            comboGrids.Items.Clear()
            comboGrids.SelectedIndex = -1
            comboGrids.SelectedItem = Nothing
            comboGrids.Text = ""
            comboGrids.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Validate returns a list of error messages, and an empty list means the file is accepted. The
    ''' lists are rebuilt whether or not the grid was added.
    ''' </summary>
    Private Sub AddGrid(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        'Añade una malla de efectos de sitio
        Dim nombre As String
        Dim Mens As ArrayList
        'Obtener el nombre de la nueva malla
        Dial1.CheckFileExists = True
        Dial1.Filter = "Site-effects grids|*.FT|All files(*.*)|*.*"
        Dial1.FileName = "*.ft"
        If Dial1.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        'Comprobar si el fichero tiene entrada
        nombre = QuitaExtension(Dial1.FileName)
        Mens = WELTEZO.SiteEffects.MallaEfectosSitioSismo.Validate(nombre)
        If Mens.Count <= 0 Then
            'Añadir una nueva malla al proyecto
            HM.AddSiteEffectsGrid(nombre)
        Else
            MsgBox(ConvierteArrayListEnCadena(Mens), MsgBoxStyle.Critical, "Errors adding site-effects grid")
        End If
        ConstructCombo()

    End Sub

    ''' <summary>
    ''' Only the grid selected in comboGrids is removed; the checks in listGrids play no part.
    ''' </summary>
    Private Sub RemoveGrid() Handles cmdRemove.Click
        'Elimina una malla del proyecto. 
        Dim nombre As String, resp As Microsoft.VisualBasic.MsgBoxResult

        If comboGrids.SelectedIndex < 0 Then Exit Sub
        nombre = comboGrids.SelectedItem.ToString
        resp = MsgBox("Are you sure you want to delete grid " & nombre & " ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
        If resp = MsgBoxResult.Yes Or resp = MsgBoxResult.Ok Then
            'Eliminar la malla 
            HM.RemoveSiteEffectsGrid(nombre)
        End If
        'Actualizar combo
        ConstructCombo()
    End Sub

    Private Sub Draw()
        Dim i As Integer

        'Preparar MapDrawingSettings
        Dim MDS As New MapDrawingSettings
        ' A layer is drawn only when its checkbox is both checked and enabled, so a checked but
        ' disabled box is ignored.
        MDS.drawCities = chkCities.Checked And chkCities.Enabled
        MDS.drawSources = IIf(chkSources.Checked And chkSources.Enabled, SourcesToDraw.All, SourcesToDraw.None)
        MDS.drawMap = chkMap.Checked And chkMap.Enabled
        MDS.drawGrid = chkGrid.Checked And chkGrid.Enabled
        MDS.drawTsGrid = True
        MDS.drawSiteEffects = New ArrayList
        ' Grids are passed to the drawing by name, taken from the checked items of listGrids.
        For i = 1 To listGrids.Items.Count
            If listGrids.GetItemChecked(i - 1) = True Then
                MDS.drawSiteEffects.Add(listGrids.Items.Item(i - 1).ToString)
            End If
        Next

        Dim bb As BoundingBox = BoundingBox.Null

        'Dibujando ...
        GPic.ClearBM()
        GPic.DibujaAPictureBox(picTs)
        ' DibujaModelo returns a new drawing sized to picTs's current width and height, which
        ' replaces GPic.
        GPic = DibujaModelo(bb, picTs.Width, picTs.Height, HM, MDS, GS)
        GPic.DibujaAPictureBox(picTs)
    End Sub

#End Region

    ''' <summary>
    ''' Only the clip rectangle is copied, at the same coordinates, so bitmap pixels map one-to-one
    ''' onto picTs.
    ''' </summary>
    Private Sub picTs_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picTs.Paint
        If GPic.BM Is Nothing Then Return
        'Dibujamos el bitmap de GPic en el picturebox
        e.Graphics.DrawImage(GPic.BM, e.ClipRectangle, e.ClipRectangle, GraphicsUnit.Pixel)


    End Sub

    ''' <summary>
    ''' Redrawing happens only on this click, so checkbox changes show up on the next click.
    ''' </summary>
    Private Sub cmdDraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDraw.Click
        Draw()
    End Sub
End Class
