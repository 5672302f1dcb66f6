' Modal dialog that collects the choices for saving a hazard map: an output file name, a format,
' which structural periods to include, and one or more exceedance probabilities with their return
' periods. Inicia fills both grids from the shared hazard data and from frmPeligro, then blocks in
' ShowDialog. OK or Cancel closes the form after writing a format code into Tag, with 0 meaning
' cancelled. The caller reads Tag, mvarSM_FileName and mvarSM_FileExt after Inicia returns.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms

Friend Class F_Salvar
    Inherits System.Windows.Forms.Form

    Private mvarFileName, mvarFileExt As String

    ''' <summary>
    ''' The grids are filled before ShowDialog so the user sees them on opening. optBing is disabled
    ''' only when Tipo equals 1.
    ''' </summary>
    Public Sub Inicia(ByVal Tipo As Crisis2008.Enumeraciones.Enumeraciones.TipoSitios)
        If Tipo = 1 Then
            optBing.Enabled = False
        Else
            optBing.Enabled = True
        End If
        'se escriben los valores de Te
        Call EscribeTe()

        Call EscribeTr()

        ShowDialog()
    End Sub

    Private Sub CargaForma(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        txtArchivo.Text = ""

        optBMP.Checked = True

        '
        ' This control's HelpNamespace, HelpKeyword
        ' and HelpNavigator properties are set to
        ' assign Help to the context menu command 'Context Help.'
        ' This allows access to Help through context sensitivity.
        '
        hlp.HelpNamespace = HelpConstants.HELPNAMESPACE
        hlp.SetHelpKeyword(CType(Me, System.Windows.Forms.Control), CStr(14))
        hlp.SetHelpNavigator(CType(Me, System.Windows.Forms.Control), HelpNavigator.TopicId)
        hlp.SetShowHelp(CType(Me, System.Windows.Forms.Control), True)

    End Sub

    ''' <summary>
    ''' A double-click on the file box opens the save dialog with a wildcard name and default
    ''' extension that match the chosen format.
    ''' </summary>
    Private Sub Text1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtArchivo.DoubleClick
        Dim Result As DialogResult

        DialSave.CheckPathExists = True
        If optBMP.Checked = True Then
            DialSave.FileName = "*.bmp"
            DialSave.DefaultExt = "bmp"
        End If
        If optSurfer.Checked = True Then
            DialSave.FileName = "*.grd"
            DialSave.DefaultExt = "grd"
        End If
        If optXYZ.Checked = True Then
            DialSave.FileName = "*.xyz"
            DialSave.DefaultExt = "xyz"
        End If

        Result = DialSave.ShowDialog()
        ' When the dialog is cancelled, the earlier file name and mvarFileName are kept.
        If Result = System.Windows.Forms.DialogResult.Cancel Then
        Else
            txtArchivo.Text = DialSave.FileName
            'verifica el nombre del archivo sin la extensión ni el path y se guarda en mvarFileName
            mvarFileName = System.IO.Path.GetFileName(txtArchivo.Text)
            ' The match ignores case and drops every occurrence of the extension. For example,
            ' with DefaultExt bmp, "Mapa.BMP" becomes "Mapa".
            mvarFileName = VB.Replace(mvarFileName, "." + DialSave.DefaultExt, "", , , VB.CompareMethod.Text)
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Tag = "0"
        Me.Close()
    End Sub

    ''' <summary>
    ''' The checks run in order: a file name is required, then at least one period. Either failure
    ''' returns without closing, so Tag keeps its earlier value.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim I As Integer
        Dim Cont As Integer
        Dim Selec As Byte

        Selec = 0
        If txtArchivo.Text = "" Then
            MsgBox("A file name must be given", 48, "Saving map file")
            Exit Sub
        End If
        Cont = 0
        'para determinar el número de Te seleccionados
        For I = 1 To DGridTe.RowCount
            If CBool(DGridTe.Item("Seleccion", I - 1).Value) Then
                Cont += 1
            End If
        Next I
        If Cont = 0 Then
            MsgBox("Select a structural period", 48, "Saving map file")
            Exit Sub
        End If
        If optBMP.Checked Then
            Selec = 1
            mvarFileExt = ".bmp"
        End If
        If optSurfer.Checked Then
            Selec = 2
            mvarFileExt = ".grd"
        End If
        If optXYZ.Checked Then
            Selec = 3
            mvarFileExt = ".xyz"
        End If
        ' The Bing option sets code 4 without assigning mvarFileExt, so that field keeps whatever
        ' value it already held.
        If optBing.Checked Then
            Selec = 4
        End If

        'Devuelve el tipo de archivo seleccionado como STRING para poder construir el array de archivos. 

        Me.Tag = CStr(Selec)
        ' Close ends ShowDialog in Inicia; a dialog is not disposed on closing, so Tag and the
        ' file name properties stay readable by the caller. (Under Mono, Hide would end it but
        ' leave frmPeligro disabled.)
        Me.Close()

    End Sub

    Private Sub DGridPE_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DGridPE.MouseClick
        If Not e.Button = MouseButtons.Right Then
            Exit Sub
        End If
        mnuEditar.Show(DGridPE, e.Location)
    End Sub

    ''' <summary>
    ''' With no current row, or with the first row current, a row is added at the end. Otherwise the
    ''' new row goes right after the current row.
    ''' </summary>
    Private Sub InsertRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertRow.Click
        If DGridPE.CurrentRow Is Nothing OrElse DGridPE.CurrentRow.Index = 0 Then
            DGridPE.Rows.Add()
        Else
            DGridPE.Rows.Insert(DGridPE.CurrentRow.Index + 1)
        End If
    End Sub

    ''' <summary>
    ''' The first row, filled by EscribeTr, cannot be deleted, and neither can the only remaining
    ''' row.
    ''' </summary>
    Private Sub DeleteRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteRow.Click

        If DGridPE.CurrentRow.Index = 0 Then
            Exit Sub
        End If
        If DGridPE.RowCount = 1 Then
            Exit Sub
        End If
        DGridPE.Rows.Remove(DGridPE.CurrentRow)
    End Sub

    ''' <summary>
    ''' Return period is Tr = -T / ln(1 - PE), where T is the time frame chosen in
    ''' frmPeligro.ComboTF. For example, with T = 50 and PE = 0.1: -50 / -0.10536 = 474.56 years. PE
    ''' must be strictly between 0 and 1 to give a finite positive value.
    ''' </summary>
    Public Sub EscribeTr()
        DGridPE.RowCount = 1
        DGridPE.Item("PE", 0).Value = My.Forms.frmPeligro.SelectedLevel
        DGridPE.Item("Tr", 0).Value = VB.Format(-Declaraciones.HM.TimeFrames(My.Forms.frmPeligro.ComboTF.SelectedIndex + 1) / Math.Log(1 - CDbl(DGridPE.Item("PE", 0).Value)), "0.00") + " years"
    End Sub

    ''' <summary>
    ''' Adds one row per period from the 1-based Periods array. Every period starts out selected.
    ''' </summary>
    Public Sub EscribeTe()
        Dim I As Integer
        DGridTe.RowCount = Declaraciones.HM.NumPeriods
        For I = 1 To Declaraciones.HM.NumPeriods
            DGridTe.Item("Te", I - 1).Value = "T= " + VB.Format(Declaraciones.HM.Periods(I), "0.000 ") + "s"
            DGridTe.Item("Seleccion", I - 1).Value = True
        Next I
    End Sub

    Public ReadOnly Property mvarSM_FileName() As String
        Get
            mvarSM_FileName = mvarFileName
        End Get
    End Property
    Public ReadOnly Property mvarSM_FileExt() As String
        Get
            mvarSM_FileExt = mvarFileExt
        End Get
    End Property

    ''' <summary>
    ''' Recomputes Tr with the same formula as EscribeTr, for the row just edited. If PE does not
    ''' convert to a number, the Tr cell is left as it was and a message is shown.
    ''' </summary>
    Private Sub DGridPE_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGridPE.CellEndEdit
        Dim PExc As Double

        Try
            PExc = CDbl(DGridPE.Item("PE", e.RowIndex).Value)
            DGridPE.Item("Tr", e.RowIndex).Value = VB.Format(-Declaraciones.HM.TimeFrames(My.Forms.frmPeligro.ComboTF.SelectedIndex + 1) / Math.Log(1 - CDbl(DGridPE.Item("PE", e.RowIndex).Value)), "0.00") + " years"
        Catch ex As Exception
            MsgBox("El valor introducido en la fila no es númerido", MsgBoxStyle.Critical, "Saving map file")
        End Try

    End Sub

End Class
