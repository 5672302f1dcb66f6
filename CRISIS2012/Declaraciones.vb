' Shares one HazardModel and one GraphicSettings object across the program and turns the model's
' progress events into screen updates. Site events refresh the time labels, progress bar and an
' estimated-total-time chart on Validar, while region events advance frmDesagregar's bar.
Imports Crisis2008.GeneralClasses
Imports Crisis2008.Parametros
Imports Crisis2008.Text

Module Declaraciones

    Public NOMBRE_VER As String
    Public WithEvents HM As New HazardModel
    Public GS As New GraphicSettings
    Public Sub AvanceSitios(ByVal percentage As Double, ByVal Elapsed As Double, ByVal Remaining As Double, ByRef kill As Boolean) Handles HM.SiteIsFinished
        Validar.lblTime.Text = "Time Elapsed   : " & Text.FormateaTiempo(Elapsed)
        Validar.lblTimeRemaining.Text = "Time remaining : " & Text.FormateaTiempo(Remaining)
        Validar.lblEstimatedTotal.Text = "Estimated total: " & Text.FormateaTiempo(Elapsed + Remaining)
        Validar.lblSite.Text = "Sites computed:  " & Format(percentage, "0.00") & "%"

        'Real time estimation.
        Validar.pbsites.Value = CInt(percentage)

        Validar.pbsites.Refresh()
        ' Both axes are in minutes: 120 s elapsed and 480 s remaining add the point (2, 10).
        HM.CTimeEstimated.AddPoint(Elapsed / 60, (Elapsed + Remaining) / 60)
        Dim MGC = New WELTEZO.MiniGraph.MiniGRAPH(2, Color.Black, Color.White, "0.0", "0.0", "Time (min)", "Time (min)")
        MGC.AddCurva(HM.CTimeEstimated)
        MGC.DibujaENPictureBox(Validar.PictureBox1, True, True, False, False)
        ' Keeps the curve small by keeping only the even-indexed points, so 101 points shrink to
        ' 50.
        If HM.CTimeEstimated.NumPuntos > 100 Then
            Dim t As New List(Of Double)
            Dim v As New List(Of Double)
            For i = 2 To HM.CTimeEstimated.NumPuntos Step 2
                t.Add(HM.CTimeEstimated.X(i))
                v.Add(HM.CTimeEstimated.Y(i))
            Next
            HM.CTimeEstimated.SetValues(t, v)
        End If
        ' Lets the forms repaint and respond between progress events.
        My.Application.DoEvents()
    End Sub

    Public Sub AvanceDesagregacion(ByVal p As Double) Handles HM.DisRegionIsFinished
        frmDesagregar.ProgressBar1.Value = CInt(p)
        My.Application.DoEvents()
    End Sub

End Module
