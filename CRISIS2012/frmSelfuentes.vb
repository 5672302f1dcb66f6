' Lets the user choose which regions held by HM are selected, with one grid row per region. Row
' index i maps to HM.Reg(i + 1). Load copies each region's name and IsSelected flag into the grid,
' with "OK" marking a selected region. Cell clicks and the two buttons change only the grid text.
' Only Cmdexit writes the marks back to HM, so closing the form any other way discards them.
Imports Crisis2008.NewSourceGeometry
Friend Class frmSelfuentes
    Inherits System.Windows.Forms.Form
    Dim cargaforma As Short

    Private Sub Cmdexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmdexit.Click
        For Each myrow As DataGridViewRow In Grid.Rows
            ' Any text other than "OK", including an empty cell, clears the flag.
            HM.Reg(myrow.Index() + 1).IsSelected = IIf(CStr(myrow.Cells("Selected").Value) = "OK", True, False)
        Next
        Me.Close()
    End Sub

    Private Sub frmselfuentes_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        cargaforma = 0

        ' With no regions there are no rows to show, so the form closes right away.
        If HM.NumRegions() < 1 Then
            MsgBox("There are no sources yet", MsgBoxStyle.Information, "Important")
            Me.Close()
            Exit Sub
        End If

        Grid.RowCount = HM.NumRegions
        For Each myrow As DataGridViewRow In Grid.Rows
            myrow.Cells("SourceNumber").Value = myrow.Index() + 1
            myrow.Cells("SourceName").Value = HM.Reg(myrow.Index() + 1).NombreReg
            myrow.Cells("Selected").Value = IIf(HM.Reg(myrow.Index() + 1).IsSelected = True, "OK", "")
        Next
        cargaforma = 1
    End Sub

    Private Sub Grid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid.CellClick
        ' Header clicks report a RowIndex of -1.
        If e.RowIndex < 0 Then Exit Sub

        Dim valor As String = Grid("Selected", e.RowIndex).Value
        ' An empty or unset cell becomes "OK", so every click flips the mark.
        Grid("Selected", e.RowIndex).Value = IIf(valor = "OK", "", "OK")
    End Sub

    Private Sub cmdClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearAll.Click
        For Each myrow As DataGridViewRow In Grid.Rows
            myrow.Cells("Selected").Value = ""
        Next
    End Sub

    Private Sub cmdMarkAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMarkAll.Click
        For Each myrow As DataGridViewRow In Grid.Rows
            myrow.Cells("Selected").Value = "OK"
        Next
    End Sub
End Class
