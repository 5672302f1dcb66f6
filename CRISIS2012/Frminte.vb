' Edits the intensity settings kept in HM: the number of intensity points, the units, and each
' spectral ordinate's period and minimum and maximum intensity. ArregloAPantalla copies HM into
' the controls for the active ordinate. PantallaAArreglo writes the controls back to HM. Change
' handlers return early while cargaforma is 0, so the form's own refills are ignored. Closing
' validates HM and asks before leaving with errors.
Imports Crisis2008.GeneralClasses

Partial Friend Class Frminte
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' OrdActiva is the 1-based index of the ordinate on screen; cargaforma is 0 while code fills
    ''' the controls.
    ''' </summary>
    Dim OrdActiva As Integer, cargaforma As Short

    Private Sub Salir(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        Dim i As Integer
        Dim MAvisos As String

        ' Stores pending edits first so the checks below see what is on screen.
        Call PantallaAArreglo()
        Dim ACVal As New ArrayList
        If HM.NumPeriods <= 0 Then
            ACVal.Add("The number of spectral ordinates must at least be 1")
        End If
        If HM.NumIntensityPoints < 2 Then
            ACVal.Add("The number of intensity points must be at least 2")
        End If
        For i = 1 To HM.NumPeriods
            ACVal.AddRange(HM.Ospec(i).IsValid)
        Next
        If ACVal.Count = 0 Then
            ' Attenuation commands on the main form are enabled only when there are no errors and
            ' regions exist.
            If HM.NumRegions("", False) > 0 Then
                frmBas.cmdAttenuation.Enabled = True
                frmBas.mnuAttenuation.Enabled = True
            End If
        Else
            MAvisos = "There are errors in the spectral ordinates: " & vbCrLf & Crisis2008.Text.Text.ConvierteArrayListEnCadena(ACVal) & vbCrLf & "Exit anyway?"
            ' Any answer but Yes keeps the form open.
            If MsgBox(MAvisos, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Important") <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If
        Me.Close()
    End Sub

    Public Sub PantallaAArreglo()
        HM.NumIntensityPoints = TxtNA.Text
        ' With no ordinates the fields are blank and there is none to store them in.
        If HM.NumPeriods > 0 Then HM.SetOspec(OrdActiva, TxtAO.Text, TxtAU.Text, txtT.Text)
        HM.Units = Trim(txtUnidades.Text)
        ' This must come after SetOspec, because the text fields still belong to the previous
        ' ordinate. They are saved under the old index, and then the selector's new value is
        ' adopted.
        OrdActiva = numRegActiva.Value
    End Sub
    Private Sub ArregloAPantalla()
        If HM.NumPeriods > 0 Then
            TxtNA.Text = CStr(HM.NumIntensityPoints)
            txtNT.Text = CStr(HM.NumPeriods)
            numRegActiva.Minimum = 1
            numRegActiva.Maximum = HM.NumPeriods
            numRegActiva.Value = OrdActiva
            txtT.Text = CStr(HM.Ospec(OrdActiva).T)
            TxtAO.Text = CStr(HM.Ospec(OrdActiva).Amin)
            TxtAU.Text = CStr(HM.Ospec(OrdActiva).Amax)
            txtUnidades.Text = Trim(HM.Units)
        Else
            TxtNA.Text = CStr(HM.NumIntensityPoints)
            txtNT.Text = CStr(HM.NumPeriods)
            ' With no ordinates the selector is pinned to 0 so that its Value stays inside its
            ' range.
            numRegActiva.Minimum = 0
            numRegActiva.Maximum = 0
            numRegActiva.Value = 0
            txtT.Text = ""
            TxtAO.Text = ""
            TxtAU.Text = ""
            txtUnidades.Text = Trim(HM.Units)
        End If
    End Sub

    Private Sub CargarForma(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Text = "INTENSITIES FOR EACH SPECTRAL ORDINATE - " & NOMBRE_VER
        ToolTip1.SetToolTip(TxtNA, "At least two points, which will be used to construct the exccedance rate curve")
        hlp.HelpNamespace = HELPNAMESPACE
        hlp.SetHelpKeyword(Me, help_views.INTENSITIES)
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetShowHelp(Me, True)
        OrdActiva = 1
        ' Keeps the refill below from firing ChangeNT and CambiaRegActiva.
        cargaforma = 0
        ArregloAPantalla()
        cargaforma = 1
    End Sub

    Private Sub ValidatingNa(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles TxtNA.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        ' OrElse keeps CInt from running on non-numeric text.
        If Not IsNumeric(TxtNA.Text) OrElse CInt(TxtNA.Text) < 2 Then
            MsgBox("The number of points must be at least 2", MsgBoxStyle.Critical)
            Cancel = True
        Else
            Cancel = False
        End If
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub ChangeNT(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNT.TextChanged
        Dim NuevoNT As Integer, ViejoNT As Integer
        Dim ord As Ordenadas

        If cargaforma = 0 Then Exit Sub

        NuevoNT = CInt(Val(txtNT.Text))
        ViejoNT = HM.NumPeriods
        If NuevoNT < 1 Then
            MsgBox("There must be at least one spectral ordinate", MsgBoxStyle.Critical, "Changing the number of spectral ordinates")
            Exit Sub
        End If
        If NuevoNT = ViejoNT Then Exit Sub
        ' Saves the shown fields before the list is resized, since ArregloAPantalla below
        ' overwrites them.
        If ViejoNT > 0 Then HM.SetOspec(OrdActiva, TxtAO.Text, TxtAU.Text, txtT.Text)
        If NuevoNT > ViejoNT Then
            ord = New Ordenadas
            ' New ordinates take the values of the last existing one; going from 3 to 5 adds two
            ' entries filled from ordinate 3.
            ord.Fill(HM.Ospec(ViejoNT).Amin, HM.Ospec(ViejoNT).Amax, HM.Ospec(ViejoNT).T)
            For I = ViejoNT + 1 To NuevoNT
                HM.AddOspec(ord)
            Next
        Else
            ' Removes from the highest index down; going from 5 to 3 removes 5 and then 4.
            For I = ViejoNT To NuevoNT + 1 Step -1
                HM.RemoveOspec(I)
            Next
        End If
        ' The last ordinate becomes the active one.
        OrdActiva = NuevoNT
        cargaforma = 0
        ArregloAPantalla()
        cargaforma = 1
    End Sub

    Private Sub CambiaRegActiva(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numRegActiva.ValueChanged
        If cargaforma = 0 Then Exit Sub
        ' When this fires, the fields still hold the old ordinate. They are saved under it before
        ' the new one is loaded.
        Call PantallaAArreglo()
        Call ArregloAPantalla()
    End Sub
    Private Sub ValidatingNT(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtNT.Validating
        ' Val gives 0 for non-numeric text, so such text fails the check.
        If CInt(Val(txtNT.Text)) < 1 Then
            MsgBox("There must be at least one spectral ordinate", MsgBoxStyle.Critical)
            e.Cancel = True
        Else
            e.Cancel = False
        End If
    End Sub
End Class
