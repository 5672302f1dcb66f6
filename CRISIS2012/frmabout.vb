''' <summary>
''' Help > About: the welcome box showing the name and version of the running assembly; OK closes it.
''' </summary>
Public Class frmabout
    Inherits frmWelcome

    Private Sub frmabout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = "About CRISIS"
        lblPrograma.Text = My.Application.Info.AssemblyName
        lblTexto.Text = "Version " & My.Application.Info.Version.ToString
    End Sub
End Class
