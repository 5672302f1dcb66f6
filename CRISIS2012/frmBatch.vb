' Builds, edits, saves and runs a logic-tree combination, which is a list of data-file branches
' with integer weights held in a LogicTree object. The grid is refilled by WriteBranches after
' every change to the tree. The CArgando flag makes the grid's validation and change handlers
' ignore cell writes made while the form loads or the grid is refilled. Running the tree saves it
' first, then either lists the returned errors or loads the resulting "_Ltc.dat" file into the
' main form. Events raised by the tree update the log, progress bar and labels, and Cancel sets
' KillProcess on the running tree.
Imports Crisis2008.GeneralClasses

Public Class frmBatch

    ''' <summary>
    ''' Because of WithEvents, Mensaje, Avance and CalculaCRISIS follow whichever LogicTree is
    ''' currently assigned, so replacing lt also moves the event wiring to the new instance.
    ''' </summary>
    Dim WithEvents lt As LogicTree
    ''' <summary>
    ''' Starts True so the cell handlers do nothing until loading ends, and WriteBranches sets it
    ''' again while it fills cells.
    ''' </summary>
    Dim CArgando As Boolean = True

#Region "Carga Forma"

    Private Sub CargarForma(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        hlp.HelpNamespace = HelpConstants.HELPNAMESPACE
        hlp.SetHelpKeyword(Me, CStr(8))
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetShowHelp(Me, True)

        Me.Text = "BATCH RUN - " & Declaraciones.NOMBRE_VER

        ' The tree must exist before WriteBranches, because WriteBranches reads lt.NumBranches.
        lt = New LogicTree
        WriteBranches()
        ListLog.Items.Clear()

        CArgando = False

    End Sub

#End Region

#Region "Botones Barra"

    Private Sub Salir(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExit.Click

        lt = New LogicTree
        Me.Close()

    End Sub

    Private Sub Calcular(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunToolStripButton.Click

        ' A tree with no file name does nothing when run. Otherwise the current branches are
        ' written back to that file before combining.
        If lt.FileName.Length = 0 Then Exit Sub
        lt.SaveToFile()

        cmdCancel.Enabled = True

        ListLog.Items.Clear()
        ListLog.Refresh()

        ' This call blocks the form until it returns. The Cancel button can still react only
        ' because Avance pumps messages with DoEvents on each progress event.
        Dim errors As ArrayList = lt.ComputeCombinationV3(chkForce.Checked)

        cmdCancel.Enabled = False

        If (errors.Count > 0) Then

            ListLog.Items.Add("*****************************************************************************************")
            ListLog.Items.Add("The following " & errors.Count & " errors were found: ")
            ' The loop counts from 1, so the list is indexed with i - 1.
            For i As Integer = 1 To errors.Count
                ListLog.Items.Add(errors(i - 1).ToString)
            Next
            ListLog.Items.Add("******************************************************************************************")
            ListLog.Items.Add("Logic-tree combination cannot proceed")

        Else

            ' Builds the output name by appending "_Ltc.dat" to QuitaExtension's result for the
            ' tree's file name.
            Dim DFile As String = Crisis2008.Text.Text.QuitaExtension(lt.FileName) & "_Ltc.dat"

            Call Declaraciones.HM.ReadDataFile(DFile)

            Call frmBas.InicializaBotones("Open")
            frmBas.Text = NOMBRE_VER & " - " & HM.DataFileWithoutPathAndExtension

        End If

    End Sub

    Private Sub Cancelar(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Does nothing when no tree exists or none is running. Otherwise it asks the user before
        ' setting KillProcess.
        If (lt Is Nothing) Then
        ElseIf (Not lt.IsRunning) Then
            Exit Sub
        ElseIf MsgBox("Are you sure you want to cancel this Logic-tree combination?", MsgBoxStyle.YesNo, "Canceling LTC") = MsgBoxResult.No Then
            Exit Sub
        Else
            lt.KillProcess = True
        End If

    End Sub

    Private Sub Abrir(ByVal sender As Object, ByVal e As System.EventArgs) Handles AbrirToolStripButton.Click

        If Confirm("open a new file") = MsgBoxResult.No Then Exit Sub

        OpenDial.Filter = "*.LTC|*.LTC|All files(*.*)|*.*"
        OpenDial.Filter = "*.LTC|*.LTC|All files(*.*)|*.*"
        OpenDial.CheckFileExists = True
        Dim ret As DialogResult = OpenDial.ShowDialog()

        ' The DialogResult is compared with vbCancel; both have the value 2.
        If ret = vbCancel Then
            Exit Sub
        End If
        Try
            ' If reading fails, the form closes instead of keeping the previous tree.
            lt = LogicTree.ReadFile(OpenDial.FileName)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Errors in LTC file")
            Me.Close()
            Exit Sub
        End Try

        WriteBranches()
        ListLog.Items.Clear()

    End Sub

    Private Function Confirm(ByVal msg As String) As MsgBoxResult

        ' A tree without a file name counts as having nothing to lose, so no question is asked.
        If lt.FileName = "" Then Return MsgBoxResult.Yes
        Return MsgBox("Are you sure you want to " & msg & "?", MsgBoxStyle.YesNo, "Please confirm:")

    End Function

    Private Sub Nuevo(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click

        If Confirm("create a new file") = MsgBoxResult.No Then Exit Sub

        lt = New LogicTree
        DataGridView1.RowCount = 0
        ListLog.Items.Clear()

    End Sub

    Private Sub Guardar(ByVal sender As Object, ByVal e As System.EventArgs) Handles GuardarToolStripButton.Click

        SaveDial.Filter = "*.LTC|*.LTC|All files(*.*)|*.*"
        SaveDial.CheckPathExists = True
        SaveDial.DefaultExt = "LTC"
        SaveDial.FileName = lt.FileName
        Dim ret As DialogResult = SaveDial.ShowDialog()

        If ret = vbCancel Then
            Exit Sub
        End If

        lt.SaveToFile(SaveDial.FileName, True)

    End Sub

#End Region

#Region "Add/Remove branches"

    Private Sub AddBranch(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PegarToolStripButton.Click

        OpenDial.Filter = "*.DAT|*.DAT|All files(*.*)|*.*"
        OpenDial.CheckFileExists = True

        Dim ret As DialogResult = OpenDial.ShowDialog()

        If ret = vbCancel Then
            Exit Sub
        End If
        Try
            ' A new branch always starts with weight 1. If adding fails, the error is shown and
            ' the grid is still refilled.
            lt.addBranch(OpenDial.FileName, 1, -1)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Impossible to add branch")
        End Try

        WriteBranches()

    End Sub

    Private Sub RemoveBranch(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CortarToolStripButton.Click

        ' With nothing selected, nothing is removed.
        If Me.SelectedBranch = "" Then Exit Sub

        lt.removeBranch(Me.SelectedBranch)
        WriteBranches()

    End Sub

#End Region

#Region "Weigth Modification"

    Private Sub ValidaPeso(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating

        If CArgando Then Exit Sub
        ' Only column 1 is checked; CambiaPeso reads the "Weight" column for that same index.
        If e.ColumnIndex <> 1 Then Exit Sub

        DataGridView1.Enabled = False

        ' Val reads the leading number and CInt rounds it to even. So "2.6" gives 3, "0.4" gives 0
        ' and is rejected, and "abc" gives 0 and is rejected.
        Dim nw As Integer = CInt(Val(e.FormattedValue))

        If nw <= 0 Then
            MsgBox("Weight must be a non negative integer", MsgBoxStyle.Critical, "Changing branch weight")
            e.Cancel = True
        End If

        DataGridView1.Enabled = True

    End Sub

    Private Sub CambiaPeso(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged

        If CArgando Then Exit Sub
        If e.ColumnIndex <> 1 Then Exit Sub

        DataGridView1.Enabled = False

        ' The weight is changed by removing the branch and adding it back under the same file
        ' name. The branch is taken from the first selected cell's row.
        Dim NewWeight As Integer = CInt(Val(DataGridView1.Item("Weight", e.RowIndex).Value))
        Dim fn As String = SelectedBranch
        lt.removeBranch(fn)
        lt.addBranch(fn, NewWeight, -1)
        WriteBranches()

        DataGridView1.Enabled = True

    End Sub

#End Region

#Region "Dg Configuration"

    ''' <summary>
    ''' Returns "" when the grid is empty or no cell is selected. returnWeight switches the result
    ''' from the DataFile column to the Weight column.
    ''' </summary>
    Private ReadOnly Property SelectedBranch(Optional ByVal returnWeight As Boolean = False) As String
        Get
            If DataGridView1.RowCount = 0 Then Return ""
            If DataGridView1.SelectedCells.Count = 0 Then Return ""
            Dim fila As Integer = DataGridView1.SelectedCells(0).RowIndex
            If returnWeight Then
                Return DataGridView1.Item("Weight", fila).Value.ToString
            Else
                Return DataGridView1.Item("DataFile", fila).Value.ToString
            End If
        End Get
    End Property

    Private Sub WriteBranches()

        If lt.NumBranches <= 0 Then
            DataGridView1.RowCount = 0
            Exit Sub
        End If

        DataGridView1.Enabled = False
        ' Without this flag, each value written below would fire CambiaPeso, which removes and
        ' re-adds branches while they are being listed.
        CArgando = True

        DataGridView1.RowCount = lt.NumBranches
        Dim e As IEnumerator = lt.GetEnumerator()
        Dim i As Integer = 0
        While e.MoveNext
            Dim lte As LogicTree.LogicTreeElement = e.Current
            DataGridView1.Item("DataFile", i).Value = lte.FileName
            DataGridView1.Item("Weight", i).Value = lte.Weigth
            ' Probabilities are shown with three decimals, so 0.33333 appears as "0.333".
            DataGridView1.Item("Probability", i).Value = Format(lte.Probability, "0.000")
            i = i + 1
        End While

        CArgando = False
        DataGridView1.Enabled = True

    End Sub

#End Region

#Region "CALLBACKS FROM LOGICTREE MODULE"

    Public Sub Mensaje(ByVal msg As String) Handles lt.ProgressMsg

        ListLog.Items.Add(msg)
        ' Selecting the newest item keeps the log scrolled to the latest message.
        ListLog.SelectedIndex = ListLog.Items.Count() - 1

    End Sub

    Public Sub Avance(ByVal pct As Double, ByVal timeElapsed As Double, ByVal timeRemaining As Double) Handles lt.ProgressSites

        ' CInt rounds the percentage for the progress bar, so 99.6 shows as 100.
        pbsites.Value = CInt(pct)
        lblSite.Text = "Sites completed: " & Format(pct, "0.00") & "%"
        lblTime.Text = "Time elapsed: " & Format(timeElapsed, "0.00") & " min"
        lblTimeRemaining.Text = "Time remaining: " & Format(timeRemaining, "0.00") & " min"
        ' Lets the form repaint and handle clicks, such as Cancel, while the combination is
        ' running.
        Call My.Application.DoEvents()

    End Sub

    Public Sub CalculaCRISIS(ByVal datfilename As String) Handles lt.StartModelExecution

        ' Shows the name of the data file whose model run is starting.
        txtnom.Text = datfilename

    End Sub

#End Region

End Class
