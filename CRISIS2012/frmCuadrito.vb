''' <summary>
''' Rubber-band rectangle form: the first mouse move fixes an anchor at its location, and later
''' moves stretch it between anchor and cursor.
''' </summary>
Public Class frmCuadrito

  Private pAncla As Nullable(Of Point)

  Private Sub frmCuadrito_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    If Not pAncla.HasValue Then pAncla = Me.Location
    Dim pclient As Point = pAncla.Value
    Dim psc As Point = Me.PointToScreen(e.Location)
    Dim off As New Point
    ' Top-left takes the smaller coordinates, so dragging in any direction works.
    off.X = IIf(pclient.X < psc.X, pclient.X, psc.X)
    off.Y = IIf(pclient.Y < psc.Y, pclient.Y, psc.Y)
    Me.Location = off
    Me.Width = Math.Abs(pclient.X - psc.X)
    Me.Height = Math.Abs(pclient.Y - psc.Y)

  End Sub
End Class
