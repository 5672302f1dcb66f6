''' <summary>
''' Help > About: program name and version of the running assembly; OK closes it.
''' </summary>
Public Class frmabout

    Private Sub frmabout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblPrograma.Text = My.Application.Info.AssemblyName
        lblTexto.Text = "Version " & My.Application.Info.Version.ToString
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
