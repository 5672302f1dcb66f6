' Computes, for a site read from two text boxes, the hypocenters that each active region
' contributes. It draws them on the seismic model map, colored by region, with a circle of the
' maximum integration distance around the site, and can write them to a comma-separated file.
' Mouse moves write the cursor coordinates into those text boxes, so a click computes for the
' point last moved over. The click rebuilds the shared Focos list and Sitio before redrawing, and
' saving reuses both, so it writes only what the last click produced.
Imports System.Drawing.Drawing2D
Imports Crisis.Geometry
Imports Crisis.Graph2
Imports Crisis2008.Enumeraciones
Imports Crisis2008.GeneralClasses.FuncionesDibujo
Imports Crisis2008.GeneralClasses
Imports Crisis2008.NewAttenuation
Imports Crisis2008.Seismicity
Imports WELTEZO.RandomFunctions

Public Class frmEventSet

#Region "Campos"
    Private G As New GraficaWELTEZO
    ''' <summary>
    ''' Hypocenters from the last click, each tagged with its region index in RegionOrigen, which
    ''' drawing and saving need to undo the region's kilo-normalization.
    ''' </summary>
    Private Focos As New List(Of Hypocenter)
    Private CE As New ColorStructure
    ''' <summary>
    ''' Site of the last computation; saving reuses it so the written distances match the event set.
    ''' </summary>
    Private Sitio As PointType
#End Region

#Region "Eventos"
    Private Sub CargaForma(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With CE
            ' Seven colors at evenly spaced levels from 0 to 1 in steps of 1/6, used by
            ' CE.GetColor when points are colored by region.
            .Colores = {Color.Red, Color.Orange, Color.Yellow, Color.Green, Color.Blue, _
                        Color.Indigo, Color.Violet}
            .Niveles = {0, 1 / 6, 1 / 3, 0.5, 2 / 3, 5 / 6, 1}
        End With
        Call DibujaModelo()
    End Sub

    ''' <summary>
    ''' Any toggle of the grid, map or city layers redraws the whole model.
    ''' </summary>
    Public Sub cambios() Handles Checkgrid.CheckStateChanged, Checkmap.CheckStateChanged, Checkcity.CheckStateChanged
        Call DibujaModelo()
    End Sub

    Private Sub CalculaEventSet(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick
        Sitio = SitioDeCalculo
        ' A new list replaces the previous event set, so results never accumulate across clicks.
        Focos = New List(Of Hypocenter)
        For rf As Integer = 1 To HM.NumRegions
            If HM.Reg(rf).Activa Then
                ' The site is moved into the region's local frame, relative to its KNPoint.
                Dim SitL As PointType = Sitio.KiloNormaliza(HM.Reg(rf).KNPoint)
                Dim Rindex As Integer = HM.Reg(rf).GetAttenuationModel(Sitio, HM.AttMod)
                Dim dtr As Enumeraciones.TipoDistancia = CType(HM.AttMod(Rindex), AttenuationInterfaces.IInnerAttenuationModel).DistanceType
                Dim rfoTemp As List(Of Hypocenter) = HM.Reg(rf).GetCRISISEventSet(SitL, Sitio, 9, _
                                                                              HM.MaximumIntegrationDistance, _
                                                                              HM.DistanceSizeRatio, HM.MinimumTriangleSize, HM.AttMod(Rindex))
                For Each foc As Hypocenter In rfoTemp
                    ' The region index is stored so the point can later be converted back with the
                    ' same region's KNPoint.
                    foc.RegionOrigen = rf
                    Focos.Add(foc)
                Next
            End If
        Next

        Call DibujaModelo()

    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim log10X As Double = Math.Round(G.PixToLogX(e.X), 5)
        Dim log10Y As Double = Math.Round(G.PixToLogY(e.Y), 5)
        txtX.Text = Format(log10X, "0.00000")
        txtY.Text = Format(log10Y, "0.00000")

    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' Nothing is saved before a click has produced events.
        If Focos.Count = 0 Then Exit Sub
        dialSave.CheckFileExists = False
        ' The default name is set only when empty, so later saves propose the last chosen file.
        If dialSave.FileName = "" Then dialSave.FileName = "EventSet1.evs"
        If dialSave.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

        Dim sw As New IO.StreamWriter(dialSave.FileName)
        For Each foc As Hypocenter In Focos
            Dim numRFoc As Integer = foc.RegionOrigen
            Dim focoGeo As PointType = foc.CentroKn.DesKiloNormaliza(HM.Reg(numRFoc).KNPoint)
            Dim numRAtt As Integer = HM.Reg(numRFoc).GetAttenuationModel(Sitio, HM.AttMod)
            Dim sitL As PointType = Sitio.KiloNormaliza(HM.Reg(numRFoc).KNPoint)
            ' Distance uses the distance type of the attenuation model assigned to this region and
            ' site.
            Dim distH As Double = foc.GetDistance(sitL, CType(HM.AttMod(numRAtt), AttenuationInterfaces.IInnerAttenuationModel).DistanceType)
            ' Median and dispersion are taken at the first period only.
            Dim vAst As VariableAleatoria = CType(HM.AttMod(numRAtt), AttenuationInterfaces.IInnerAttenuationModel).getAcceleration(HM.Periods(1), sitL, Sitio, foc)
            ' Absolute ratio of depth to distance; a depth of 20 at a distance of 40 gives 0.5.
            Dim epRelativo As Double = Math.Abs(focoGeo.z / distH)
            ' Columns: x, y, depth, distance, magnitude, median, dispersion, region, depth ratio.
            Dim str As String = focoGeo.x & "," & focoGeo.y & "," & focoGeo.z & "," & distH & "," & foc.Magnitud & "," & vAst.Central & "," & vAst.Dispersion & "," & foc.RegionOrigen & "," & epRelativo
            sw.WriteLine(str)
        Next
        sw.Close()
    End Sub
#End Region

#Region "Métodos"
    Public Sub DibujaModelo()
        'Genera los límites del modelo sísmico
        Dim Status As New MapDrawingSettings
        With Status
            Call .SetSimpleSettings(True, Checkgrid.Checked, Checkmap.Checked, Checkcity.Checked)
            .activeRegion = 0
            .initialRegion = 1
            .finalRegion = HM.NumRegions
            .plane = 1
        End With
        Dim Limites As BoundingBox = BoundingBox.Null

        'Crea una lista de focos
        Dim puntos As New List(Of PointType)
        For Each foco As Hypocenter In Focos
            Dim pr As PointType = foco.CentroKn.DesKiloNormaliza(HM.Reg(foco.RegionOrigen).KNPoint)
            ' z is overwritten with the region number so the color loop can read it; depth is not
            ' plotted.
            pr.z = foco.RegionOrigen
            puntos.Add(pr)
        Next

        G = Crisis2008.GeneralClasses.FuncionesDibujo.DibujaModelo(Limites, PictureBox1.Width, PictureBox1.Height, HM, Status, GS)

        Dim colp As Color
        For Each pr As PointType In puntos
            colp = CE.GetColor(pr.z, HM.NumRegions, 1)
            G.DibujaCirculo(pr.x, pr.y, colp, 4)
        Next

        'Dibuja el circulo de búsqueda
        If puntos.Count > 0 Then
            Dim nt As Integer = 50
            Dim va As Double = 0
            Dim vb As Double = 2 * Math.PI
            ' With 50 vertices the step is 2π/49, so vertex 1 is at 0 and vertex 50 at 2π, closing
            ' the polygon on its first point.
            Dim d As Double = (vb - va) / (nt - 1)
            Dim pol As New Poligono(0)
            For i As Integer = 1 To nt
                Dim ang As Double = va + (i - 1) * d
                ' The circle is built in kilometers around the origin, then shifted onto the site
                ' by DesKiloNormaliza.
                Dim cnt As New PointType(HM.MaximumIntegrationDistance * Math.Cos(ang), HM.MaximumIntegrationDistance * Math.Sin(ang), 0)
                Dim cntR As PointType = cnt.DesKiloNormaliza(Sitio)
                pol.AddVertex(cntR)
            Next
            G.DibujaPoligono(pol, Color.Red, Color.White, 1, False, False)
        End If

        Call G.DibujaAPictureBox(PictureBox1)
    End Sub

    Public ReadOnly Property SitioDeCalculo() As PointType
        Get
            Dim lat As Double = 0
            Dim lon As Double = 0
            ' If either box does not parse as a number, the origin (0, 0, 0) is returned.
            If Not Double.TryParse(txtY.Text, lat) Then Return New PointType(0, 0, 0)
            If Not Double.TryParse(txtX.Text, lon) Then Return New PointType(0, 0, 0)
            Return New PointType(lon, lat, 0)

        End Get
    End Property
#End Region
   
End Class
