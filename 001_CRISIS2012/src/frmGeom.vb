Imports Crisis.Graph2
Imports WELTEZO.RandomFunctions

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmGeom
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' ToolTip1 is not WithEvents, so no Handles clause can attach to its events.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these fields. Assigning a new control to one of them
    ''' moves those handlers to the new instance. Public exposes the controls to any code that holds
    ''' the form.
    ''' </summary>
    Public WithEvents chkViva As System.Windows.Forms.CheckBox
    Public WithEvents Optselection As System.Windows.Forms.RadioButton
    Public WithEvents Optrange As System.Windows.Forms.RadioButton
    Public WithEvents Optregactiva As System.Windows.Forms.RadioButton
    Public WithEvents TxtNRF As System.Windows.Forms.TextBox
    Public WithEvents TxtNRI As System.Windows.Forms.TextBox
    Public WithEvents Rangeframe As System.Windows.Forms.GroupBox
    Public WithEvents Checkcity As System.Windows.Forms.CheckBox
    Public WithEvents Checkmap As System.Windows.Forms.CheckBox
    Public WithEvents Checkgrid As System.Windows.Forms.CheckBox
    Public WithEvents checkTrian As System.Windows.Forms.CheckBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Combonom As System.Windows.Forms.ComboBox
    Public WithEvents Newdraw As System.Windows.Forms.Button
    Public WithEvents cmdExit As System.Windows.Forms.Button
    Public WithEvents TxtNreg As System.Windows.Forms.Label
    Public WithEvents txtNV As System.Windows.Forms.Label
    Public WithEvents Txtregactiva As System.Windows.Forms.Label
    Friend WithEvents btnGridChoose As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lbl28 As System.Windows.Forms.Label
    Friend WithEvents GA_Behavior As System.Windows.Forms.ComboBox
    Friend WithEvents btnDelGridZ As System.Windows.Forms.Button
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents GG_AnglePathZ As System.Windows.Forms.TextBox
    Friend WithEvents btnDelGridY As System.Windows.Forms.Button
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents GG_AnglePathY As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblCiudad As System.Windows.Forms.Label
    Friend WithEvents chkEventSet As System.Windows.Forms.CheckBox
    Friend WithEvents AreaPlanes As System.Windows.Forms.TabPage
    Friend WithEvents btnGAPChoose As System.Windows.Forms.Button
    Friend WithEvents GAP_Vertex As System.Windows.Forms.DataGridView
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents comboSourceTypes As System.Windows.Forms.ComboBox
    Friend WithEvents Area_Long As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Area_Lat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Area_Prof As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Line_Long As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Line_Lat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Line_Depth As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Five GraficaWELTEZO objects, one named after each of the five picture boxes. Each is created
    ''' once with the form and lives as long as it does.
    ''' </summary>
    Dim G_PicFuente As New GraficaWELTEZO
    Dim G_PicActual As New GraficaWELTEZO
    Dim G_PicGlobal As New GraficaWELTEZO
    Dim G_PicHx As New GraficaWELTEZO
    Dim G_PicHy As New GraficaWELTEZO

    ''' <summary>
    ''' A class-level Dim is Private. Both values start at 0 and, as Short, can hold only -32768 to
    ''' 32767.
    ''' </summary>
    Dim regActiva, cargaforma As Short


    ''' <summary>
    ''' The Hashtable is non-generic, so its keys and values are Object with no compile-time type
    ''' check. Reading a key that is absent returns Nothing instead of throwing.
    ''' </summary>
    Dim Prefijos As New Hashtable

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this constructor by default.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' Field initializers, including the five GraficaWELTEZO objects and the Hashtable, run right
        ' after this base call, so they already exist when InitializeComponent runs.
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only on an explicit Dispose call. On the finalizer path the contained
        ' components may already have been finalized, so they are left alone.
        If Disposing Then
            ' The container may be Nothing, and calling Dispose on it would then throw a
            ' NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's own window handle and child controls are
        ' released either way.
        MyBase.Dispose(Disposing)
    End Sub

End Class
