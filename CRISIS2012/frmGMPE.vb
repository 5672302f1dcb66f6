' Plots the ground-motion models held in HM side by side so they can be compared, in one of three
' modes: a response spectrum over all periods, intensity against distance for one period, or
' intensity against magnitude for one period. Inicia keeps the models that pass a probe, puts them
' in the grid, prepares the controls, draws once and shows the form modally. Every later control
' change goes through Dibuja, which checks the text inputs and calls the routine for the checked
' mode. Each routine rebuilds G_PicAtt from the grid rows whose Draw box is ticked. For every
' model it plots the value at the chosen percentile of that model's distribution.
Imports System.Windows.forms
Imports CRISIS2012.Declaraciones
Imports Crisis.Geometry
Imports Crisis2008.Parametros.HazardModel
Imports Crisis2008.NewSourceGeometry
Imports System.Math
Imports WELTEZO.RandomFunctions
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports WELTEZO.MiniGraph
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.Seismicity

#Region "Clase para gestionar la asignación de eventos a las fuentes sismogenéticas"

Public Class frmGMPE

#Region "Declaraciones"

    ''' <summary>
    ''' Holds the last graph built. Resize and copy reuse it without recomputing, and every draw
    ''' routine replaces it.
    ''' </summary>
    Private G_PicAtt As MiniGRaph


    ''' <summary>
    ''' Stays True only until Inicia starts. It keeps the handlers that check it from redrawing
    ''' while the designer sets up controls.
    ''' </summary>
    Private cargando As Boolean = True
#End Region

#Region "Inicialización"

    ''' <summary>
    ''' Entry point for the form. It returns without showing anything when there are no models or no
    ''' periods.
    ''' </summary>
    Public Sub Inicia()

        cargando = False

        If HM.NumAttModels <= 0 Then
            Exit Sub
        End If

        If HM.NumPeriods <= 0 Then
            Exit Sub
        End If

        ' Separate from i because models that fail ModelIsValid get no row. The ID column keeps
        ' the 1-based model index so the draw routines can find HM.AttMod again.
        Dim It As Integer = -1

        DataGridView1.RowCount = 0
        For i As Integer = 1 To HM.NumAttModels
            If ModelIsValid(HM.AttMod(i)) Then
                DataGridView1.Rows.Add()
                It += 1
                DataGridView1.Item("ID", It).Value = i
                DataGridView1.Item("Nombre", It).Value = HM.AttMod(i).UserName
                DataGridView1.Item("Distance", It).Value = DirectCast(HM.AttMod(i), IInnerAttenuationModel).DistanceType
                ' Models with no sigma-truncation parameter throw here. Attenuation tables then
                ' show their own truncation coefficients, and any other model shows N/A.
                Try
                    DataGridView1.Item("Truncation", It).Value = HM.AttMod(i).Parameter(BaseAttenuation.SigmaTruncationName).Value
                Catch
                    If DirectCast(HM.AttMod(i), IInnerAttenuationModel).ShortName = "Attenuation Table" Then
                        Dim TAM As AttenuationTable = DirectCast(HM.AttMod(i), AttenuationTable)
                        DataGridView1.Item("Truncation", It).Value = TAM.TruncationCoefficients
                    Else
                        DataGridView1.Item("Truncation", It).Value = "N/A"
                    End If
                End Try

                DataGridView1.Item("Draw", It).Value = True

                ' Each colour cell gets its own copy of the default style. The swatch uses the
                ' same index-based colour as the model's curve.
                Dim MySty As DataGridViewCellStyle = New DataGridViewCellStyle(DataGridView1.DefaultCellStyle)
                MySty.BackColor = ColorModeloAtenuacion(i)
                DataGridView1.Item("MiColor", It).Style = MySty

            End If
        Next


        'The table has been filled

        If DataGridView1.Rows.Count <= 0 Then
            MsgBox("No valid models to display in this screen", MsgBoxStyle.Critical, "Reading attenuation models")
            Exit Sub
        End If


        ' Matches the 1-based HM.Ospec index that NumPeriod returns.
        numIt.Minimum = 1
        numIt.Maximum = HM.NumPeriods
        numIt.Value = 1

        ComboDistance.Items.Clear()
        ' Lists every distance measure except Generalized. The setter below then selects JyB, so
        ' the getter later finds a match.
        Dim DistanceNames() As String = [Enum].GetNames(GetType(TipoDistancia))
        For Each DisName As String In DistanceNames
            If DisName <> TipoDistancia.Generalized.ToString() Then
                ComboDistance.Items.Add(DisName)
            End If
        Next
        DistanceType = TipoDistancia.JyB

        ' Drawing happens before ShowDialog so the graph is ready when the form appears.
        ' ShowDialog blocks until the form closes.
        Dibuja()
        Me.ShowDialog()

    End Sub

#End Region

#Region "Rutinas privadas para dibujo"

    Private Sub Dibuja()

        ' PrimerModelo is 0 when no row is ticked. In that case a fixed 0–1 placeholder with a
        ' note replaces the graph.
        If PrimerModelo = 0 Then
            G_PicAtt = New MiniGRAPH(1, Color.LightCoral, Color.Beige, "0.000", "0.0", "", "")
            G_PicAtt.SetScale(0, 1, 3, 0, 1, 3)
            G_PicAtt.SetRemark("No models to display")
            G_PicAtt.DibujaENPictureBox(picAtt, False, False, False, False)

            Exit Sub
        End If


        ' The text is checked here because the properties convert it with CDbl. Magnitude is
        ' skipped in magnitude mode because DibujaMag sets magnitudes itself. Distance and the
        ' normal vector use Val, so text that is not a number reads as 0.
        If Not IsNumeric(txtPercentile.Text) OrElse Not IsNumeric(txtDepth.Text) OrElse
            (Not optMag.Checked AndAlso Not IsNumeric(txtMag.Text)) Then
            MsgBox("Magnitude, percentile and depth must be numbers", MsgBoxStyle.Exclamation, "Drawing attenuation models")
            Exit Sub
        End If

        If optSpectrum.Checked Then
            DibujaEspectro()
        End If

        If optCurve.Checked Then
            DibujaCurvaAtenuacion()
        End If

        If optMag.Checked Then
            DibujaMag()
        End If
    End Sub
    ''' <summary>
    ''' Asks each ticked model for its probabilistic spectrum at the typed magnitude, distance and
    ''' depth over all HM.Periods. The rupture radius comes from RuptureSize.
    ''' </summary>
    Private Sub DibujaEspectro()
        G_PicAtt = New MiniGRAPH(1, Color.LightCoral, Color.Beige, "0.000", "0.0", "T (sec)", "Intensity")
        For Each Mirow As DataGridViewRow In DataGridView1.Rows
            If CBool(Mirow.Cells("Draw").Value) Then

                Dim Ia As Integer = CInt(Mirow.Cells("ID").Value)
                Dim Res() As ProbCurve = DirectCast(HM.AttMod(Ia), IOuterAttenuationModel).GetProbSpectrum(Magnitud, DistanciaX, Profundidad,
                    HM.Periods, NormalVector, Me.RuptureSize(Magnitud))

                'Here we fill the array with period response
                Dim Dim1 As Integer = UBound(Res, 1)
                ' Sized to UBound, so index 0 stays zero and only elements 1 through Dim1 are
                ' filled from Res.
                Dim PerOrd(Dim1) As Double
                Dim Medias(Dim1) As Double
                For i As Integer = 1 To Dim1
                    PerOrd(i) = Res(i).X
                    ' The percentile becomes a probability. For example, 84 gives
                    ' InverseCDF(0.84), the intensity that the model's distribution leaves
                    ' unexceeded with probability 0.84.
                    Medias(i) = Res(i).A.InverseCDF(Percentil / 100)
                Next

                Dim MiCurv As New Curva(2, ColorModeloAtenuacion(Ia))
                MiCurv.SetValues(PerOrd, Medias, 0)
                MiCurv.Name = HM.AttMod(Ia).UserName
                G_PicAtt.AddCurva(MiCurv)

            End If
        Next

        ' The label is fixed because OpcionCurva turns off the distance combo in spectrum mode.
        Dim DistName As String = "Epicentral distance"

        G_PicAtt.SetRemark(String.Format("Spectrum for M={0}, {1}={2} Km, H={3} Km", Magnitud, DistName, DistanciaX, Profundidad))

        G_PicAtt.DibujaENPictureBox(picAtt, True, True, chkLogX.Checked, chkLogY.Checked)

    End Sub
    ''' <summary>
    ''' Plots intensity against distance at period HM.Ospec(NumPeriod).T for the typed magnitude and
    ''' depth. The distance measure chosen in the combo is passed to each model.
    ''' </summary>
    Private Sub DibujaCurvaAtenuacion()
        G_PicAtt = New MiniGRAPH(1, Color.LightCoral, Color.Beige, "0.0", "0", "undefined", "Intensity")

        G_PicAtt.SetRemark("Intensity for T=" & Format(HM.Ospec(NumPeriod).T, "0.000") & " seg")

        For Each Mirow As DataGridViewRow In DataGridView1.Rows
            If CBool(Mirow.Cells("Draw").Value) Then

                Dim Ia As Integer = CInt(Mirow.Cells("ID").Value)
                Dim Res() As ProbCurve = DirectCast(HM.AttMod(Ia), IOuterAttenuationModel).GetProbAttenuationCurve(HM.Ospec(NumPeriod).T,
                    Magnitud, Profundidad, 30, NormalVector, Me.RuptureSize(Magnitud), DistanceType)

                'Here we fill the array with period response
                Dim Dim1 As Integer = UBound(Res, 1)
                Dim PerOrd() As Double
                ReDim PerOrd(Dim1)
                Dim Medias() As Double
                ReDim Medias(Dim1)
                For i As Integer = 1 To Dim1
                    PerOrd(i) = Res(i).X
                    Medias(i) = Res(i).A.InverseCDF(Percentil / 100)
                Next

                Dim MiCurv As New Curva(2, ColorModeloAtenuacion(Ia))
                MiCurv.SetValues(PerOrd, Medias, 0)
                MiCurv.Name = HM.AttMod(Ia).UserName
                G_PicAtt.AddCurva(MiCurv)

            End If
        Next

        ' The axis title is set after the curves. It replaces the "undefined" placeholder with the
        ' selected distance measure.
        G_PicAtt.setTitutloX(DistanceType.ToString() & " (Km)")
        G_PicAtt.DibujaENPictureBox(picAtt, True, True, chkLogX.Checked, chkLogY.Checked)
    End Sub
    ''' <summary>
    ''' Builds one hypocentre at (DistanciaX, 0, Profundidad), oriented by the normal vector, and
    ''' evaluates it from a site at the origin. For each model, its magnitude and rupture size are
    ''' changed at every sample.
    ''' </summary>
    Private Sub DibujaMag()
        G_PicAtt = New MiniGRAPH(1, Color.LightCoral, Color.Beige, "0.0", "0", "Magnitude", "Intensity")

        Dim myDist As PointType
        Dim MySourceFault As Hypocenter
        Dim myDist2 As String
        Dim NumSamples As Integer = 20
        Dim Origen As PointType
        Dim vUnitarios As Triangulo = NormalVector.GetUnitVectorsFromNormal()
        myDist = New PointType(DistanciaX, 0, Profundidad)
        Origen = New PointType(0, 0, 0)
        MySourceFault = New Hypocenter()
        MySourceFault.FillHypoGeometry(vUnitarios, myDist, 1, TipoRuptura.Area, 0, 1, Nothing)

        For Each Mirow As DataGridViewRow In DataGridView1.Rows
            If CBool(Mirow.Cells("Draw").Value) Then
                Dim Ia As Integer = CInt(Mirow.Cells("ID").Value)
                ' These hold indices 0 to NumSamples. Index 0 is left at zero, and samples fill 1
                ' to NumSamples.
                Dim HypX(NumSamples) As Double
                Dim coordX(NumSamples) As Double
                ' Spreads NumSamples magnitudes evenly over the model's valid range, ends
                ' included. For example, a range of 5 to 8 gives dx = 3/19 ≈ 0.158, so sample 1 is
                ' 5.0 and sample 20 is 8.0.
                Dim dx As Double = (DirectCast(HM.AttMod(Ia), IInnerAttenuationModel).MaximumValidMagnitude -
                                    DirectCast(HM.AttMod(Ia), IInnerAttenuationModel).MinimumValidMagnitude) / (NumSamples - 1)

                For i As Integer = 1 To NumSamples
                    HypX(i) = DirectCast(HM.AttMod(Ia), IInnerAttenuationModel).MinimumValidMagnitude + (i - 1) * dx
                    MySourceFault.SetMagnitude(HypX(i))
                    MySourceFault.SetRuptureSize(Me.RuptureSize(HypX(i)))

                    ' A model that does not cover the selected period gets a flat curve at zero
                    ' instead of being asked for an acceleration.
                    If DirectCast(HM.AttMod(Ia), IOuterAttenuationModel).IsValidPeriod(HM.Ospec(NumPeriod).T) Then
                        Dim MyAcc As VariableAleatoria = DirectCast(HM.AttMod(Ia), IInnerAttenuationModel).getAcceleration(HM.Ospec(NumPeriod).T, Origen, Origen, MySourceFault)
                        coordX(i) = MyAcc.InverseCDF(Percentil / 100)
                    Else
                        coordX(i) = 0
                    End If

                Next

                Dim MiCurv As New Curva(2, ColorModeloAtenuacion(Ia))
                MiCurv.SetValues(HypX, coordX, 0)
                MiCurv.Name = HM.AttMod(Ia).UserName
                G_PicAtt.AddCurva(MiCurv)

            End If
        Next
        myDist2 = "Epicentral distance"

        G_PicAtt.SetRemark(String.Format("Intensity for T={0} seg, {1}={2} Km, H={3} Km", Format(HM.Ospec(NumPeriod).T, "0.000"), myDist2, DistanciaX, Profundidad))

        G_PicAtt.DibujaENPictureBox(picAtt, True, True, chkLogX.Checked, chkLogY.Checked)
    End Sub
    ''' <summary>
    ''' The colour depends only on the model index modulo 10, so models 1 and 11 are both red. Case
    ''' Else catches remainder 9.
    ''' </summary>
    Private Function ColorModeloAtenuacion(I As Integer) As Color
        Select Case I Mod 10
            Case 0
                Return Color.Aquamarine
            Case 1
                Return Color.Red
            Case 2
                Return Color.Orange
            Case 3
                Return Color.Gold
            Case 4
                Return Color.Green
            Case 5
                Return Color.Blue
            Case 6
                Return Color.Indigo
            Case 7
                Return Color.Violet
            Case 8
                Return Color.Black

            Case Else
                Return Color.Tomato

        End Select
    End Function
    ''' <summary>
    ''' Probes the model with fixed inputs: a spectrum at M6, 100 km and 10 km depth for periods 0,
    ''' 0.1 and 0.2, and an attenuation curve at its lowest valid period and magnitude with JyB
    ''' distance. The model is accepted only if neither call returns Nothing.
    ''' </summary>
    Private Function ModelIsValid(Ia As IAttenuationModel) As Boolean
        Dim MagMedias() As ProbCurve = DirectCast(Ia, IOuterAttenuationModel).GetProbSpectrum(6, 100, 10, New Double() {0, 0.1, 0.2}, Nothing, 0)
        If MagMedias Is Nothing Then
            Return False
        End If

        Dim MagMedias2() As ProbCurve = DirectCast(Ia, IOuterAttenuationModel).GetProbAttenuationCurve(DirectCast(Ia, IOuterAttenuationModel).MinValidPeriod, DirectCast(Ia, IInnerAttenuationModel).MinimumValidMagnitude, 10, 5, Nothing, 0, TipoDistancia.JyB)
        If MagMedias2 Is Nothing Then
            Return False
        End If

        Return True

    End Function

#End Region

#Region "Proiedades"

    ''' <summary>
    ''' CDbl throws on text that is not a number. That is why Dibuja checks these boxes before any
    ''' draw routine reads them.
    ''' </summary>
    Public ReadOnly Property Magnitud() As Double
        Get
            Return CDbl(txtMag.Text)
        End Get
    End Property
    Public ReadOnly Property Percentil() As Double
        Get
            Return CDbl(txtPercentile.Text)
        End Get
    End Property
    Public ReadOnly Property Profundidad() As Double
        Get
            Return CDbl(txtDepth.Text)
        End Get
    End Property
    Public ReadOnly Property NumPeriod() As Integer
        Get
            Return CInt(numIt.Value)
        End Get
    End Property
    ''' <summary>
    ''' Returns the ID of the first ticked row, or 0 when none is ticked. IDs start at 1, so 0
    ''' cannot be mistaken for a model.
    ''' </summary>
    Public ReadOnly Property PrimerModelo() As Integer
        Get
            For Each Mirow As DataGridViewRow In DataGridView1.Rows
                If CBool(Mirow.Cells("Draw").Value) Then
                    Return CInt(Mirow.Cells("ID").Value)
                End If
            Next
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' A zero vector, including one from three non-numeric boxes, becomes (0, 0, 1). The rupture
    ''' then always has a usable orientation.
    ''' </summary>
    Public ReadOnly Property NormalVector() As PointType
        Get
            Dim RpVector As New PointType()
            RpVector.x = Val(txtUx.Text)
            RpVector.y = Val(txtUy.Text)
            RpVector.z = Val(txtUz.Text)
            If RpVector.Magnitud() = 0 Then RpVector.z = 1
            Return RpVector
        End Get
    End Property
    ''' <summary>
    ''' Negative coefficients are clamped to 0. The same applies to K2.
    ''' </summary>
    Public ReadOnly Property K1() As Double
        Get
            Return Math.Max(Val(txtK1.Text), 0)
        End Get
    End Property
    Public ReadOnly Property K2() As Double
        Get
            Return Math.Max(Val(txtK2.Text), 0)
        End Get
    End Property
    Public ReadOnly Property DistanciaX() As Double
        Get
            Return Val(txtDistX.Text)
        End Get
    End Property
    ''' <summary>
    ''' Treats exp(K1 + K2·M) as the rupture area and returns the radius of a circle of that area.
    ''' For example, K1 = 0, K2 = 1 and M = 2 give an area of e² ≈ 7.389 and a radius of
    ''' sqrt(7.389/π) ≈ 1.53. Because the property is Default, Me(mag) reads the same value.
    ''' </summary>
    Default Public ReadOnly Property RuptureSize(mag As Double) As Double
        Get
            Dim RuptArea As Double = Exp(K1 + K2 * mag)
            Return Sqrt(RuptArea / PI)
        End Get
    End Property
    Private Property DistanceType As TipoDistancia
        Get
            ' Matches the combo text to an enum name and falls back to JyB when nothing matches.
            For Each DisName As Object In [Enum].GetValues(GetType(TipoDistancia))
                Dim Versionado As TipoDistancia = CType(DisName, TipoDistancia)
                If Versionado.ToString = ComboDistance.SelectedItem.ToString Then
                    Return Versionado
                End If
            Next
            Return TipoDistancia.JyB
        End Get
        Set(value As TipoDistancia)
            ' SelectedItem finds the entry only when the name is already in Items, which is why
            ' Inicia fills the combo before setting this.
            ComboDistance.SelectedText = value.ToString
            ComboDistance.SelectedItem = value.ToString
        End Set

    End Property
#End Region

#Region "Rutinas de control de eventos"

    Private Sub Salir(sender As Object, e As EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub BotonDibujar(sender As Object, e As EventArgs) Handles cmdDraw.Click
        Dibuja()
    End Sub
    ''' <summary>
    ''' Repaints the existing graph at the new size only after the resize finishes. The models are
    ''' not recomputed.
    ''' </summary>
    Private Sub CambiaTamaño(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        If G_PicAtt Is Nothing Then Exit Sub

        G_PicAtt.DibujaENPictureBox(picAtt, True, True, chkLogX.Checked, chkLogY.Checked)

    End Sub
    Private Sub CambiaPeriodo(sender As Object, e As EventArgs) Handles numIt.ValueChanged
        Dibuja()
    End Sub
    Private Sub CambiaEscalaLog(sender As Object, e As EventArgs) Handles chkLogY.CheckedChanged, chkLogX.CheckedChanged
        Dibuja()
    End Sub

    ''' <summary>
    ''' Turns on only the inputs the chosen mode uses. The spectrum covers all periods, the
    ''' attenuation curve sweeps distance, and the magnitude plot sweeps magnitude.
    ''' </summary>
    Private Sub OpcionCurva(sender As Object, e As EventArgs) Handles optSpectrum.CheckedChanged, optCurve.CheckedChanged, optMag.CheckedChanged
        If optSpectrum.Checked Then
            txtMag.Enabled = True
            txtDistX.Enabled = True
            numIt.Enabled = False
            ComboDistance.Enabled = False
        End If

        If optCurve.Checked Then
            txtMag.Enabled = True
            txtDistX.Enabled = False
            numIt.Enabled = True
            ComboDistance.Enabled = True
        End If

        If optMag.Checked Then
            txtMag.Enabled = False
            txtDistX.Enabled = True
            numIt.Enabled = True
            ComboDistance.Enabled = False
        End If

        If cargando Then Exit Sub
        Dibuja()
    End Sub
    ''' <summary>
    ''' Copies the graph's points as text: a mode title, then for each curve its name and one "x ,
    ''' y" line per point in scientific format. A blank line separates the curves.
    ''' </summary>
    Private Sub CopiarCurvas(sender As Object, e As EventArgs) Handles btnCopiar.Click

        If G_PicAtt Is Nothing Then Exit Sub
        If G_PicAtt.NumCurvas <= 0 Then Exit Sub

        Dim temp As String = ""
        If optCurve.Checked Then
            temp = "Attenuation curves"
        End If
        If optSpectrum.Checked Then temp = "Response spectra"
        If optMag.Checked Then temp = "Magnitude scaling"
        temp &= ControlChars.NewLine
        For i As Integer = 1 To G_PicAtt.NumCurvas
            temp &= G_PicAtt.Curve(i).Name & ControlChars.NewLine
            For j As Integer = 1 To G_PicAtt.Curve(i).NumPuntos
                Dim Mix As String = Format$(G_PicAtt.Curve(i).X(j), "scientific")
                Dim Miy As String = Format$(G_PicAtt.Curve(i).Y(j), "scientific")

                temp &= Mix & " , " & Miy & ControlChars.NewLine
            Next
            temp &= ControlChars.NewLine
        Next


        ' Clipboard access can fail while another process holds the clipboard, so the failure is
        ' reported instead of thrown.
        Try
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(temp)
        Catch ex As Exception
            MsgBox("Copy to clipboard failed. Please, try again", MsgBoxStyle.Critical, "Copying to clipboard")
            Exit Sub
        Finally
            temp = ""
        End Try


    End Sub
    Private Sub CambiaDistancia(sender As Object, e As EventArgs) Handles ComboDistance.SelectedValueChanged
        If cargando Then Exit Sub
        Dibuja()
    End Sub
    ''' <summary>
    ''' A checkbox edit normally stays pending until the cell loses focus. Committing on the dirty
    ''' state lets Dibuja see the new Draw value at once.
    ''' </summary>
    Private Sub CambiaCheckBoxModelo(sender As Object, e As EventArgs) Handles DataGridView1.CurrentCellDirtyStateChanged
        If DataGridView1.IsCurrentCellDirty Then
            DataGridView1.CommitEdit(DataGridViewDataErrorContexts.Commit)
            If cargando Then Exit Sub
            Dibuja()
        End If

    End Sub

#End Region
End Class

#End Region
