Imports System.IO
Imports System.Windows.Forms
Imports CRISIS2012
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Xunit

''' <summary>
''' Answers, in order, the modal dialogs the program opens while a test runs (frmWelcome, message
''' boxes, file dialogs): a DialogResult closes the dialog with that result; a String is typed as the
''' file name of a file dialog, which is then accepted. Titulos keeps the caption of each dialog answered.
''' </summary>
Friend Class Respuestas
    Implements IDisposable

    Private ReadOnly reloj As New Timer With {.Interval = 50}
    Private ReadOnly pendientes As Queue(Of Object)
    Private visto, respondido As Form
    Public ReadOnly Titulos As New List(Of String)

    Public Sub New(ByVal ParamArray r() As Object)
        pendientes = New Queue(Of Object)(r)
        AddHandler reloj.Tick, AddressOf Responde
        reloj.Start()
    End Sub

    Private Sub Responde(ByVal sender As Object, ByVal e As EventArgs)
        ' The dialog on top. Mono keeps the DialogResult of a file dialog shown before, so a dialog
        ' is answered once while it stays open, on the tick after it shows (once its modal loop runs).
        Dim d As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
        If d Is respondido Then Exit Sub
        respondido = Nothing
        If d Is Nothing OrElse d IsNot visto Then
            visto = d
            Exit Sub
        End If
        visto = Nothing
        respondido = d
        Titulos.Add(d.Text)
        ' A dialog not foreseen is cancelled, so that the test fails instead of waiting.
        Dim r As Object = If(pendientes.Count > 0, pendientes.Dequeue(), DialogResult.Cancel)
        If TypeOf r Is String Then
            ' Closing a file dialog any other way than by its accept button cancels it. The click
            ' comes after this tick, so that a dialog it opens is answered too.
            CajaDeNombre(d).Text = CStr(r)
            d.BeginInvoke(New Action(AddressOf d.AcceptButton.PerformClick))
        Else
            d.DialogResult = CType(r, DialogResult)
        End If
    End Sub

    Private Shared Function CajaDeNombre(ByVal c As Control) As ComboBox
        For Each h As Control In c.Controls
            If TypeOf h Is ComboBox AndAlso CType(h, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then Return CType(h, ComboBox)
            If CajaDeNombre(h) IsNot Nothing Then Return CajaDeNombre(h)
        Next
        Return Nothing
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        reloj.Dispose()
    End Sub

    ''' <summary>Shows f as the program's start does and closes frmWelcome. f stays open: closing it runs Salir, which ends the process.</summary>
    Public Shared Function Arranca(ByVal f As frmBas) As List(Of String)
        Using r As New Respuestas(DialogResult.OK)
            f.Show()
            Return r.Titulos
        End Using
    End Function
End Class

<Collection("frmBas")>
Public Class StartupTests

    <Fact>
    Public Sub StartShowsTheWelcomeThenFrmBasInTheNewStateWithEveryModelListed()
        ' My.Application makes this default instance the main form.
        Dim f As frmBas = Global.CRISIS2012.My.MyProject.Forms.frmBas
        Assert.Equal({"Welcome"}, Respuestas.Arranca(f))
        Try
            Assert.EndsWith("(Untitled)", f.Text)
            ' Items tagged S are on, items tagged O off until a model is opened.
            Assert.True(f.mnuOpen.Enabled And f.cmdOpen.Enabled And f.mnuAddShape.Enabled)
            Assert.False(f.mnuExportShape.Enabled Or f.mnuResultados.Enabled Or f.cmdSeismicity.Enabled Or f.cmdHazard.Enabled)
            ' Every model of the list gets its block in ATClasses.txt, written beside the program.
            Dim carpeta As String = Path.GetDirectoryName(GetType(frmBas).Assembly.Location)
            Dim bloques As Integer = File.ReadAllLines(Path.Combine(carpeta, "ATClasses.txt")).Count(Function(l) l = "." & vbTab & ".")
            Assert.Equal(AttenuationModelFactory.Count, bloques)
            Assert.True(File.Exists(Path.Combine(carpeta, "GAFCombinations.res")) And File.Exists(Path.Combine(carpeta, "NoGAFCombinations.res")))
        Finally
            f.Hide()
        End Try
    End Sub

End Class
