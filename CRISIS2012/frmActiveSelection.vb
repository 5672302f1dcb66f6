''' <summary>
''' Lets the user view and toggle an alive flag for each region in HM, shown as Yes/No text in a
''' grid. Load fills one row per region, mapping grid row i to HM.Reg(i + 1); cell clicks and the
''' two bulk buttons change only the grid. Flags are written back to HM only by the exit button, so
''' closing the form any other way discards edits.
''' </summary>
Friend Class frmActiveSelection

#Region "Variables de trabajo"
    ''' <summary>
    ''' Set to 0 when loading starts and to 1 once the grid is filled.
    ''' </summary>
    Dim cargaForma As Short = 0
#End Region


#Region "Seccion de inicializacion y cierre"
    'Inicio y carga de la forma
    Private Sub CargarForma(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim RowGrid As DataGridViewRow

        cargaForma = 0

        ' With no regions the form closes at once and the grid is never filled.
        If HM.NumRegions < 1 Then
            MsgBox("There are not sources yet", MsgBoxStyle.Information, "Important")
            Me.Close()
        Else
            'Cambia el texto de la forma
            Me.Text = "SET SOURCE ALIVE PROPERTY - " & NOMBRE_VER

            'Se carga la lista de fuentes

            Grid.RowCount = HM.NumRegions

            For Each RowGrid In Grid.Rows
                ' HM.Reg is indexed from 1, so grid row 0 shows region 1.
                RowGrid.Cells("Number").Value = RowGrid.Index + 1
                RowGrid.Cells("Nombre").Value = HM.Reg(RowGrid.Index + 1).NombreReg
                RowGrid.Cells("Alive").Value = IIf(HM.Reg(RowGrid.Index + 1).Activa, "Yes", "No")
            Next

            cargaForma = 1

        End If
    End Sub

#End Region


#Region "Botones de accion"
    'Verificacion datos y salida
    Private Sub Salir(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        Dim RowGrid As DataGridViewRow

        For Each RowGrid In Grid.Rows
            ' Any value other than the exact text "Yes" is stored as False.
            HM.Reg(RowGrid.Index + 1).Activa = IIf(CStr(RowGrid.Cells("Alive").Value) = "Yes", True, False)
        Next

        Me.Close()
    End Sub


    Private Sub Grid_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid.CellClick
        Dim Actual As String

        ' Header clicks give RowIndex -1 and are ignored; a click on any column of a data row
        ' toggles Alive.
        If e.RowIndex < 0 Then Exit Sub

        Actual = Grid("Alive", e.RowIndex).Value
        ' A blank value, or anything other than "Yes", becomes "Yes".
        Grid("Alive", e.RowIndex).Value = IIf(Actual = "Yes", "No", "Yes")
    End Sub

    Private Sub cmdClearAll_Click(sender As Object, e As System.EventArgs) Handles cmdClearAll.Click
        Dim RowGrid As DataGridViewRow

        For Each RowGrid In Grid.Rows
            RowGrid.Cells("Alive").Value = "No"
        Next
    End Sub

    Private Sub cmdMarkAll_Click(sender As Object, e As System.EventArgs) Handles cmdMarkAll.Click
        Dim RowGrid As DataGridViewRow

        For Each RowGrid In Grid.Rows
            RowGrid.Cells("Alive").Value = "Yes"
        Next
    End Sub

#End Region


End Class
