Imports System.Windows.Forms
Imports CRISIS2012

''' <summary>
''' Answers, in order, the modal dialogs the program opens while a test runs (frmWelcome, message
''' boxes, file dialogs, input boxes, the program's own dialogs): a DialogResult closes the dialog with
''' that result; a String is typed as the file name of a file dialog, or in the text box of an input
''' box, which is then accepted; an Action(Of Form) is run on the dialog. Titulos keeps the caption of
''' each dialog answered.
''' </summary>
Friend Class Respuestas
    Implements IDisposable

    Private ReadOnly reloj As New Timer With {.Interval = 50}
    Private ReadOnly pendientes As Queue(Of Object)
    Private visto, respondido, propio As Form
    Public ReadOnly Titulos As New List(Of String)

    Public Sub New(ByVal ParamArray r() As Object)
        pendientes = New Queue(Of Object)(r)
        AddHandler reloj.Tick, AddressOf Responde
        reloj.Start()
    End Sub

    Private Sub Responde(ByVal sender As Object, ByVal e As EventArgs)
        ' The dialog on top. Mono keeps the DialogResult of a file dialog shown before, so a dialog
        ' is answered once while it stays open, on the tick after it shows (once its modal loop runs).
        Dim d As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal AndAlso x.Visible AndAlso x IsNot propio)
        If d Is respondido Then Exit Sub
        respondido = Nothing
        If d Is Nothing OrElse d IsNot visto Then
            visto = d
            Exit Sub
        End If
        visto = Nothing
        respondido = d
        ' The same dialog shown again (a file dialog opened twice running) is answered again.
        AddHandler d.VisibleChanged, AddressOf Oculto
        Titulos.Add(d.Text)
        ' A dialog not foreseen is cancelled, so that the test fails instead of waiting.
        Dim r As Object = If(pendientes.Count > 0, pendientes.Dequeue(), DialogResult.Cancel)
        If TypeOf r Is DialogResult Then
            d.DialogResult = CType(r, DialogResult)
        Else
            ' Mono does not tick a timer again while its handler runs: the answer comes after this
            ' tick, so that a dialog it opens is answered too.
            d.BeginInvoke(New Action(Sub() Contesta(d, r)))
        End If
    End Sub

    Private Sub Oculto(ByVal sender As Object, ByVal e As EventArgs)
        If CType(sender, Form).Visible Then Exit Sub
        RemoveHandler CType(sender, Form).VisibleChanged, AddressOf Oculto
        If sender Is respondido Then respondido = Nothing
    End Sub

    Private Shared Sub Contesta(ByVal d As Form, ByVal r As Object)
        If TypeOf r Is String Then
            ' Closing a file dialog any other way than by its accept button cancels it.
            Dim caja As Control = Controles(d).FirstOrDefault(Function(c) TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown)
            If caja Is Nothing Then caja = Controles(d).OfType(Of TextBox).First()
            caja.Text = CStr(r)
            d.AcceptButton.PerformClick()
        Else
            CType(r, Action(Of Form))(d)
        End If
    End Sub

    Private Shared Function Controles(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(h) {h}.Concat(Controles(h)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        reloj.Dispose()
        If respondido IsNot Nothing Then RemoveHandler respondido.VisibleChanged, AddressOf Oculto
    End Sub

    ''' <summary>Runs accion, answering with r the dialogs it opens; returns their captions.</summary>
    Public Shared Function Durante(ByVal accion As Action, ByVal ParamArray r() As Object) As List(Of String)
        Using resp As New Respuestas(r)
            accion()
            Return resp.Titulos
        End Using
    End Function

    ''' <summary>Shows f as the program's start does and closes frmWelcome. f stays open: closing it runs Salir, which ends the process.</summary>
    Public Shared Function Arranca(ByVal f As frmBas) As List(Of String)
        Return Durante(AddressOf f.Show, DialogResult.OK)
    End Function

    ''' <summary>Shows d as a modal dialog, as the program does, answering with r the dialogs it opens; d closes on its own.</summary>
    Public Shared Function Muestra(ByVal d As Form, ByVal ParamArray r() As Object) As List(Of String)
        Using resp As New Respuestas(r) With {.propio = d}
            d.ShowDialog()
            Return resp.Titulos
        End Using
    End Function
End Class
