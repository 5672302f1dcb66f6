''' <summary>
''' Run dialog: once shown it validates HM and, if valid, computes the hazard for the grid.
''' Declaraciones.AvanceSitios (Handles HM.SiteIsFinished) fills the progress controls.
''' </summary>
Public Class Validar

    Private Sub CargarForma(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        hlp.HelpNamespace = HelpConstants.HELPNAMESPACE
        hlp.SetHelpKeyword(Me, CStr(6))
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetShowHelp(Me, True)

        Me.Text = "Validate and run - " & Declaraciones.NOMBRE_VER

    End Sub

    Private Sub Mostrar(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' The run starts after Shown returns: under Mono a form closed inside its Shown handler
        ' does not raise Shown again, and the next Validate and run would not run.
        Me.BeginInvoke(New MethodInvoker(AddressOf Ejecutar))
    End Sub

    Private Sub Ejecutar()

        Dim errores As ArrayList
        Dim minutos As Double

        ListLog.Items.Clear()
        pbsites.Value = 0
        PictureBox1.Image = Nothing
        cmdExit.Enabled = False
        Me.Refresh()

        errores = HM.ValidateData
        If errores.Count > 0 Then
            ListLog.Items.Add("The following " & errores.Count & " errors were found: ")
            For i As Integer = 1 To errores.Count
                ListLog.Items.Add(errores(i - 1).ToString)
            Next
            ListLog.Items.Add("Hazard computation cannot proceed")
            cmdExit.Enabled = True
            Exit Sub
        End If

        ListLog.Items.Add("No errors found in data file " & HM.DataFile)
        ListLog.Items.Add("Computing hazard...")
        cmdCancel.Enabled = True

        ' This returns only when the run ends; AvanceSitios pumps the messages so Cancel can be
        ' clicked meanwhile.
        Try
            minutos = HM.ComputeHazardForGrid(False)
        Catch ex As Exception
            cmdCancel.Enabled = False
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Hazard computation")
            Me.Close()
            Exit Sub
        End Try

        cmdCancel.Enabled = False

        Select Case minutos
            Case -1
                MsgBox("The computation was cancelled", MsgBoxStyle.Information, "Hazard computation")
            Case -2
                MsgBox("The model is not valid", MsgBoxStyle.Critical, "Hazard computation")
            Case Else
                MsgBox("Computation finished in " & Crisis2008.Text.Text.FormateaTiempo(minutos * 60), MsgBoxStyle.Information, "Hazard computation")
        End Select

        Me.Close()

    End Sub

    Private Sub Cancelar(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        If MsgBox("Are you sure you want to cancel this computation?", MsgBoxStyle.YesNo, "Canceling computation") = MsgBoxResult.No Then Exit Sub
        ' ComputeHazardForGrid checks the flag after each site and returns -1.
        HM.KillProcess = True

    End Sub

    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

End Class
