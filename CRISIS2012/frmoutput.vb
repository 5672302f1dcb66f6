''' <summary>
''' Dialog that edits the HM output-file settings: on load it copies the 0/1 flags and the
''' hazard-measure index from HM into the checkboxes and combo box, and on exit it writes them back
''' and closes.
''' </summary>
Friend Class frmoutput
    Inherits System.Windows.Forms.Form

    Private Sub Cmdexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmdexit.Click
        HM.FileSmx = IIf(CheckFileSmx.Checked, 1, 0)
        HM.FileGra = IIf(Checkfilegra.Checked, 1, 0)
        HM.FileFue = IIf(Checkfilefue.Checked, 1, 0)
        HM.FileMap = IIf(CheckFileMap.Checked, 1, 0)
        ' FileRes is set to 1 on every exit, whatever the controls show.
        HM.FileRes = 1
        ' SelectedIndex is -1 when no item is chosen, so HazardMeasure can be stored as -1.
        HM.HazardMeasure = Me.cmbHazardMeasure.SelectedIndex

        Me.Close()
    End Sub
    Private Sub frmoutput_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Text = "Output files" & " - " & NOMBRE_VER
        Me.hlp.HelpNamespace = HelpConstants.HELPNAMESPACE
        Me.hlp.SetHelpKeyword(Me, 15)
        Me.hlp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.hlp.SetShowHelp(Me, True)
        ' Only a value of exactly 1 checks a box; any other value leaves it unchecked.
        CheckFileSmx.Checked = IIf(HM.FileSmx = 1, True, False)
        Checkfilegra.Checked = IIf(HM.FileGra = 1, True, False)
        Checkfilefue.Checked = IIf(HM.FileFue = 1, True, False)
        CheckFileMap.Checked = IIf(HM.FileMap = 1, True, False)
        ' A value outside -1 up to the item count minus one throws ArgumentOutOfRangeException, so
        ' HazardMeasure must fit the combo's items.
        Me.cmbHazardMeasure.SelectedIndex = HM.HazardMeasure

    End Sub
End Class
