''' <summary>
''' Edits the global parameters kept in Declaraciones.HM: three scalar settings, a list of time
''' frames and the map return periods. On load, it copies those values into text boxes and two
''' grids, then fills a table with one row per return period and one column per time frame, each
''' cell holding a probability of exceedance. Editing either grid, or inserting or deleting a
''' time-frame row, rebuilds that table. The exit button checks every input, shows all errors in one
''' message, and writes back and closes only when there are none.
''' </summary>
Friend Class frmParGlob
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' True while the form loads or CalculaPE writes cells, so the CellValueChanged handler ignores
    ''' changes the code itself makes.
    ''' </summary>
    Dim cargando As Boolean = True

    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        Dim SavevarArray As New ArrayList
        Dim sngTF(), PReturn() As Double
        Dim i, j As Integer
        Dim Rcat, Rcar, FacMin As Double

        ' Text that is not a number leaves 0, which the positivity check then rejects.
        If IsNumeric(TxtRMAX.Text) Then Rcat = CDbl(TxtRMAX.Text)
        If Rcat <= 0.0# Then
            SavevarArray.Add("Maximum integration distance must be positive")
        End If
        If IsNumeric(txtFacMin.Text) Then FacMin = CDbl(txtFacMin.Text)
        If FacMin <= 0.0# Then
            SavevarArray.Add("Minimum ratio must be positive")
        End If
        If IsNumeric(txtRmin.Text) Then Rcar = CDbl(txtRmin.Text)
        If Rcar <= 0.0# Then
            SavevarArray.Add("Minimum triangle size must be positive")
        End If

        ' Arrays are 1-based with element 0 unused: three grid rows give indices 0..3, filled at
        ' 1..3.
        ReDim sngTF(gridTF.RowCount)
        For i = 1 To gridTF.RowCount
            sngTF(i) = gridTF.Item("Tf", i - 1).Value
            If sngTF(i) < 0.0# Then
                SavevarArray.Add("Time frame number " & i & " must be positive")
            End If
        Next i
        ' Exactly five return periods are read, from the first five rows of gridRP.
        ReDim PReturn(5)
        For j = 1 To 5
            PReturn(j) = gridRP.Item("MapReturnPeriod", j - 1).Value
            If PReturn(j) < 0.0# Then
                SavevarArray.Add("Return period number " & j & " must be positive")
            End If
        Next

        ' HM is updated only when every check passed, so it never receives a partial set of
        ' values.
        If SavevarArray.Count = 0 Then

            Declaraciones.HM.MaximumIntegrationDistance = Rcat
            Declaraciones.HM.DistanceSizeRatio = FacMin
            Declaraciones.HM.MinimumTriangleSize = Rcar
            Declaraciones.HM.TimeFrames = sngTF
            Declaraciones.HM.MapReturnPeriods = PReturn
            Me.Close()
        Else
            MsgBox(Crisis2008.Text.Text.ConvierteArrayListEnCadena(SavevarArray), MsgBoxStyle.Critical, "Invalid values")
        End If
        cargando = False

    End Sub

    Private Sub frminteg_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Set before EscribeTF so filling the grids does not trigger CalculaPE early; CalculaPE
        ' then runs once explicitly after both grids are full.
        cargando = True
        Me.Text = "GLOBAL PARAMETERS - " & Declaraciones.NOMBRE_VER

        'habilita el men? de ayuda.
        hlp.HelpNamespace = HelpConstants.HELPNAMESPACE
        hlp.SetHelpKeyword(Me, CStr(3))
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetShowHelp(Me, True)

        TxtRMAX.Text = CStr(Declaraciones.HM.MaximumIntegrationDistance)
        txtFacMin.Text = CStr(Declaraciones.HM.DistanceSizeRatio)
        txtRmin.Text = CStr(Declaraciones.HM.MinimumTriangleSize)
        EscribeTF()
        CalculaPE()
        cargando = False

    End Sub

    Private Sub InsertRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertRow.Click
        ' With no current row, or the first row selected, the new row is appended. Otherwise it
        ' goes right after the current row. Either way it starts at 100 and adds a column to the
        ' table.
        If gridTF.CurrentRow Is Nothing OrElse gridTF.CurrentRow.Index = 0 Then
            gridTF.Rows.Add()
            gridTF.Item("Tf", gridTF.RowCount - 1).Value = 100
        Else
            gridTF.Rows.Insert(gridTF.CurrentRow.Index + 1, New Object() {})
            gridTF.Item("Tf", gridTF.CurrentRow.Index + 1).Value = 100
        End If
        CalculaPE()
    End Sub

    Private Sub DeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteRow.Click
        ' At least one time-frame row is always kept.
        If gridTF.RowCount = 1 Then Exit Sub
        gridTF.Rows.Remove(gridTF.CurrentRow)
        CalculaPE()
    End Sub

    ''' <summary>
    ''' Escribe los valores contenidos en la estructura de integracion en la grilla.
    ''' </summary>
    Private Sub EscribeTF()
        Dim j, i As Integer
        gridTF.RowCount = Declaraciones.HM.NumTimeFrames
        For j = 1 To Declaraciones.HM.NumTimeFrames
            gridTF.Item("Tf", j - 1).Value = Declaraciones.HM.TimeFrame(j)
        Next
        ' Because element 0 is unused, UBound equals the number of return periods.
        gridRP.RowCount = UBound(Declaraciones.HM.MapReturnPeriods)
        For i = 1 To UBound(Declaraciones.HM.MapReturnPeriods)
            gridRP.Item("MapReturnPeriod", i - 1).Value = Declaraciones.HM.MapReturnPeriods(i)
        Next
    End Sub

    Private Sub gridTF_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridTF.MouseClick
        If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub

        mnuEditar.Show(gridTF, e.Location)
    End Sub

    ''' <summary>
    ''' Rebuilds gridRP from column 1 onward, leaving column 0 for the return period. Column k shows
    ''' PE = 1 - exp(-Tf/T) for time frame k and return period T. For example, Tf = 50 and T = 475
    ''' give 1 - exp(-0.105), which is about 0.0999.
    ''' </summary>
    Public Sub CalculaPE()
        Dim lamda, Tf, sngPE As Double
        Dim j, k As Integer

        cargando = True
        ' One result column per time-frame row, plus the return-period column.
        gridRP.ColumnCount = gridTF.RowCount + 1
        For k = 1 To gridRP.ColumnCount - 1
            gridRP.Columns(k).HeaderText = "PE in " & gridTF.Item("Tf", k - 1).Value.ToString & " years"
            gridRP.Columns(k).ReadOnly = True
        Next k

        For j = 1 To gridRP.RowCount
            lamda = gridRP.Item("MapReturnPeriod", j - 1).Value
            For k = 1 To gridTF.RowCount
                Tf = gridTF.Item("Tf", k - 1).Value
                sngPE = 1 - Math.Exp(-Tf / lamda)
                ' The value is stored as formatted text, not as a number.
                gridRP.Item(k, j - 1).Value = Format(sngPE, "scientific")
            Next
        Next
        cargando = False
    End Sub

    Private Sub gridRP_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gridRP.CellValueChanged, gridTF.CellValueChanged
        ' Only user edits in either grid get past this check and refresh the table.
        If cargando Then Exit Sub
        Call CalculaPE()
    End Sub

End Class
