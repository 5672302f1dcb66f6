Public Class frmCuadrito

  Private Sub frmCuadrito_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    Dim pclient As Point = Me.Location
    Dim psc As Point = Me.PointToScreen(e.Location)
    Dim off As New Point
    ' Using the smaller coordinate as the corner keeps the size positive when the cursor moves up
    ' or left.
    off.X = IIf(pclient.X < psc.X, pclient.X, psc.X)
    off.Y = IIf(pclient.Y < psc.Y, pclient.Y, psc.Y)
    Me.Location = off
    Me.Width = Math.Abs(pclient.X - psc.X)
    Me.Height = Math.Abs(pclient.Y - psc.Y)

  End Sub
End Class
