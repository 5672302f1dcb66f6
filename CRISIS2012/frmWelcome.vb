''' <summary>
''' Shown once by frmBas at start-up, after NOMBRE_VER is set; OK closes it.
''' </summary>
Public Class frmWelcome

    Private Sub frmWelcome_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblPrograma.Text = NOMBRE_VER
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
