' Lets the user pick a map file and a city list file, loads them into HM.Mapa and HM.CityList, and
' draws both into picMapa. Draw_Click joins the bounds of both layers, fits them to the picture
' box, renders them into G_PicMapa and pushes that bitmap to the control; Load and each successful
' file change call it. The loaders return arrays whose entries from index 1 up are error messages,
' so an upper bound of 0 means success. Mouse moves convert pixels back to logical coordinates
' through G_PicMapa.
Imports Crisis.Geometry
Imports Crisis.Graph2
Imports Crisis2008.Seismicity
Imports Crisis2008.GeneralClasses
Imports System.Runtime.InteropServices

Friend Class frmDatosMapa
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the last rendered picture; Draw_Click replaces it, and the mouse and paint handlers do
    ''' nothing while its BM is Nothing.
    ''' </summary>
    Private G_PicMapa As New GraficaWELTEZO()


    'condiciones para graficar la caja que contiene el mapa ("cajote") y las ciudades añadidas
    Public Function EscalaMap(ByVal CuadroOriginal As RectangleF) As RectangleF
        'Devuelve un rectangulo que tiene el mismo punto medio que el original

        Dim x1 As Double, x2 As Double, _
            y1 As Double, y2 As Double
        Dim dx As Double, Dy As Double, _
              HW As Double, HH As Double
        Dim xc As Double, yc As Double
        Dim rap_imagen As Double, _
              rap_cuadot As Double

        ' Picture box width over height; the box below is widened or heightened until its own
        ' width over height equals this.
        rap_imagen = picMapa.Width / picMapa.Height
        rap_cuadot = 1 / rap_imagen

        'Toma los valores extremos del cuadtot (tiene altura ancho)
        x1 = CuadroOriginal.Left
        x2 = CuadroOriginal.Right
        y1 = CuadroOriginal.Top
        y2 = CuadroOriginal.Bottom

        'Toma el centro y el ancho-alto
        xc = (x2 + x1) / 2 : yc = (y2 + y1) / 2
        ' Adds a 10% margin around the original extent before the aspect correction.
        HW = 1.1 * Math.Abs(x2 - x1) : HH = 1.1 * Math.Abs(y2 - y1)

        'Crea un cuadro con la escala correcta con el mismo centro
        x2 = xc + HW / 2 : y2 = yc + HH / 2
        x1 = xc - HW / 2 : y1 = yc - HH / 2
        ' A zero-width or zero-height extent, such as a single point, is opened to 2 units around
        ' its centre so the ratio test below never divides by zero.
        If x1 = x2 Then
            x2 = x1 + 1
            x1 = x1 - 1
        End If

        If y1 = y2 Then
            y2 = y1 + 1
            y1 = y1 - 1
        End If

        HH = Math.Abs(y2 - y1)
        HW = Math.Abs(x2 - x1)

        ' Only the short side grows, so the padded box still contains the original. Example: a
        ' 400x200 box gives ratio 2; a 0..10 square becomes -0.5..10.5 with the margin, then x
        ' spreads by 11 to -6..16, giving 22x11.
        If HW / HH < rap_imagen Then
            Dim new_HW As Double
            new_HW = rap_imagen * HH
            Dim Dif_X As Double
            Dif_X = Math.Abs(new_HW - HW)
            x1 = x1 - Dif_X / 2
            x2 = x2 + Dif_X / 2

        Else
            Dim new_HH As Double
            new_HH = rap_cuadot * HW
            Dim Dif_Y As Double
            Dif_Y = Math.Abs(new_HH - HH)
            y1 = y1 - Dif_Y / 2
            y2 = y2 + Dif_Y / 2
        End If

        Return RectangleF.FromLTRB(CSng(x1), CSng(y1), CSng(x2), CSng(y2))
    End Function

    Private Sub Draw_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Draw.Click
        Dim MDSettings As New Crisis2008.GeneralClasses.MapDrawingSettings
        ' The map and city layers are drawn only when they hold data.
        MDSettings.SetSimpleSettings(False, False, Not HM.Mapa.IsEmpty, Not HM.CityList.IsEmpty)

        ' The union starts from the Null box so it is grown only by the map and city bounds joined
        ' below.
        Dim miCuadro As BoundingBox = BoundingBox.Null()
        Dim RotatedRectangle As RectangleF = HM.Mapa.Bounds
        Dim rb As New BoundingBox(RotatedRectangle.Left,
                                  RotatedRectangle.Right,
                                  RotatedRectangle.Top,
                                  RotatedRectangle.Bottom)
        miCuadro.JoinWith(rb)

        RotatedRectangle = HM.CityList.Bounds
        Dim rb2 As New BoundingBox(RotatedRectangle.Left,
                                   RotatedRectangle.Right,
                                   RotatedRectangle.Top,
                                   RotatedRectangle.Bottom)
        miCuadro.JoinWith(rb2)

        ' Fits the union to the picture box size in pixels before drawing.
        miCuadro = AjustaZoom(miCuadro, picMapa.Width, picMapa.Height)

        ' Replaces G_PicMapa, so the coordinate conversions used on mouse move follow this latest
        ' box.
        G_PicMapa = DibujaModelo(miCuadro, picMapa.Width, picMapa.Height, HM, MDSettings, GS)

        G_PicMapa.DibujaAPictureBox(picMapa)

        ' The labels show the adjusted box, not the raw data bounds.
        lblymin.Text = Format(miCuadro.Ymin, "##0.0## ")
        lblymax.Text = Format(miCuadro.Ymax, "##0.0## ")
        lblxmin.Text = Format(miCuadro.Xmin, "##0.0## ")
        lblxmax.Text = Format(miCuadro.Xmax, "##0.0## ")

    End Sub
    Private Sub Exit_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click

        ' Both files are read again from the text boxes; if either read reports errors, the form
        ' closes only when the user answers Yes.
        If UBound(HM.Mapa.ReadMapFile(txtmapafile.Text)) > 0 Then If MsgBox("There is not a map file. Are you sure?", CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), "Important") <> MsgBoxResult.Yes Then Exit Sub
        If UBound(HM.CityList.ReadListFile(Txtcityfile.Text)) > 0 Then If MsgBox("There is not a city file. Are you sure?", CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), "Important") <> MsgBoxResult.Yes Then Exit Sub

        Me.Close()
    End Sub

    Private Sub frmMapa_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Text = "MAPS - " & NOMBRE_VER
        hlp.HelpNamespace = HelpConstants.HELPNAMESPACE
        hlp.SetHelpKeyword(Me, CStr(10))
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetShowHelp(Me, True)
        ' The text boxes mirror whatever is already loaded, so reopening the form shows the
        ' current files.
        If Not HM.Mapa.IsEmpty Then
            Me.txtmapafile.Text = HM.Mapa.FileName
        Else
            txtmapafile.Text = ""
        End If
        If Not HM.CityList.IsEmpty Then
            Me.Txtcityfile.Text = HM.CityList.FileName
        Else
            Txtcityfile.Text = ""
        End If
        ' Called directly for the first drawing; the string sender is not used by Draw_Click.
        Draw_Click("Desde load", New EventArgs) 'Se dibuja el cuadro 
    End Sub

    Private Sub picMapa_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picMapa.MouseMove
        Dim miX As Double, miy As Double
        If G_PicMapa.BM Is Nothing Then
            Exit Sub
        End If
        ' Logical coordinates come from the scale of the last drawing.
        miX = G_PicMapa.PixToLogX(eventArgs.X)
        miy = G_PicMapa.PixToLogY(eventArgs.Y)
        ToolTip1.SetToolTip(picMapa, CStr(miX) & ", " & CStr(miy))

        ' The text DibujaLista returns for the cursor position goes to lblciudad.
        lblciudad.Text = DibujaLista(HM.CityList, miX, miy, G_PicMapa,
                          GS.Ciudad, GS.Ciudad_Activa, 0)


        ' Pushes the bitmap again so any change made to G_PicMapa during the list call shows.
        G_PicMapa.DibujaAPictureBox(picMapa)
    End Sub

    Private Sub Txtcityfile_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Txtcityfile.DoubleClick
        Dim ListaFallas() As String
        Dim n, i As Integer
        cmdialog3Open.Filter = "Shape files|*.shp|Text files (*.asc)|*.asc|All files|*.*"
        cmdialog3Open.CheckFileExists = True
        If cmdialog3Open.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

        ' Picking the same file again skips reloading and redrawing.
        If cmdialog3Open.FileName = Txtcityfile.Text Then Exit Sub
        Txtcityfile.Text = cmdialog3Open.FileName
        ListaFallas = HM.CityList.ReadListFile(Txtcityfile.Text)

        ' No errors: redraw with the new list and stop here.
        If UBound(ListaFallas) = 0 Then Draw_Click("Cambio a Cityfile", New EventArgs) : Exit Sub

        ' On failure the box is cleared and each error is shown in its own message box.
        Txtcityfile.Text = ""
        For i = 1 To UBound(ListaFallas)
            MsgBox(ListaFallas(i), MsgBoxStyle.Critical, "Reading list file")
        Next i
    End Sub

    Private Sub txtmapafile_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtmapafile.DoubleClick
        Dim ListFaults() As String
        Dim n, i As Integer
        Dim mistring As String

        'Dialogo
        cmdialog3Open.Filter = "Shape files|*.shp|Text files (*.asc)|*.ASC|All files(*.*)|*.*"
        cmdialog3Open.CheckFileExists = True
        If cmdialog3Open.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If cmdialog3Open.FileName = txtmapafile.Text Then Exit Sub

        txtmapafile.Text = cmdialog3Open.FileName
        ListFaults = HM.Mapa.ReadMapFile(txtmapafile.Text)

        ' Map errors are joined into one message, one per line, instead of one box each.
        If UBound(ListFaults) > 0 Then
            txtmapafile.Text = ""
            mistring = ""
            For i = 1 To UBound(ListFaults)
                mistring = mistring & ListFaults(i) & vbCrLf
            Next i
            MsgBox(mistring, MsgBoxStyle.Critical, "Reading map file")
        Else
            Draw_Click("Cambio a Mapafile", New EventArgs)
        End If

    End Sub

    Private Sub picMapa_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picMapa.Paint
        If G_PicMapa.BM Is Nothing Then Exit Sub
        ' Copies only the invalidated area, taking the same pixel rectangle from the bitmap, which
        ' matches the control's pixel layout.
        e.Graphics.DrawImage(G_PicMapa.BM, e.ClipRectangle, e.ClipRectangle, GraphicsUnit.Pixel)


    End Sub
End Class
