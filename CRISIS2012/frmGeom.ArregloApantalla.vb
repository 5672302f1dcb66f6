Imports System.Math
Imports Crisis2008.NewSourceGeometry
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.Parametros.Parameters
Imports Crisis.Geometry

Partial Friend Class frmGeom
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Of the controls declared here, only btnAddSource is used in this file; WithEvents lets event
    ''' handlers be attached to all of them.
    ''' </summary>
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents GG_K2 As System.Windows.Forms.TextBox
    Public WithEvents GG_K1 As System.Windows.Forms.TextBox
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents GAP_K2 As System.Windows.Forms.TextBox
    Public WithEvents GAP_K1 As System.Windows.Forms.TextBox
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents GAP_Nz As System.Windows.Forms.TextBox
    Public WithEvents GAP_Ny As System.Windows.Forms.TextBox
    Public WithEvents GAP_Nx As System.Windows.Forms.TextBox
    Public WithEvents btnAddSource As System.Windows.Forms.Button

    ''' <summary>
    ''' Revisa parametros de las geometrias y los carga en pantalla
    ''' </summary>
    Public Sub ArregloApantalla()
        ' With no regions, the editing controls are disabled, the counters show zero, the name
        ' list and range boxes are cleared, and the method returns before anything reads
        ' HM.Reg(regActiva).
        If HM.NumRegions > 0 Then
            Me.cmdRename.Enabled = True
            Me.Newdraw.Enabled = True
            Me.cmdDel.Enabled = True
            Me.Combonom.Enabled = True
            Me.txtNV.Enabled = True
            Me.Frame2.Enabled = True
            Me.Rangeframe.Enabled = True
        Else
            Me.cmdRename.Enabled = False
            Me.Newdraw.Enabled = False
            Me.cmdDel.Enabled = False
            Me.Combonom.Enabled = False
            Me.txtNV.Enabled = False
            Me.Frame2.Enabled = False
            Me.Rangeframe.Enabled = False
            Me.TxtNreg.Text = HM.NumRegions
            Me.Txtregactiva.Text = 0
            Me.txtNV.Text = 0
            Me.Combonom.Items.Clear()
            Me.TxtNRI.Text = ""
            Me.TxtNRF.Text = ""
            Return

        End If
        Me.Frame1.Enabled = True

        Me.btnAddSource.Enabled = True
        ' cargaforma is 0 while chkViva takes the region's Activa flag and is set back to 1 right
        ' after, so any code reading the flag during that assignment sees 0.
        cargaforma = 0

        Me.chkViva.Checked = HM.Reg(regActiva).Activa

        cargaforma = 1

        Me.TxtNreg.Text = HM.NumRegions
        Me.Txtregactiva.Text = regActiva
        Dim geo As String = HM.Reg(regActiva).GeometryShortName
        TipoFuente = geo

        ' The short name must also be a tab page key, because every parameter control below is
        ' looked up on SelectedTab.
        TabGeometry.SelectTab(geo)

        Dim source As IGeometry = GeometryFactory.getGeometry(geo)

        For Each par As IParameter In HM.Reg(regActiva).getGeometryParameters
            ' Each parameter needs a control on the selected tab named with the geometry's
            ' Prefijos entry followed by the parameter name; the lookup is by that exact key.
            Dim namectrl As String = Me.Prefijos(geo).ToString & par.Name, clas As IParameterClass = par.getParameterClass
            Dim ctrl As Control = TabGeometry.SelectedTab.Controls.Item(namectrl)

            ' These are separate If checks, not ElseIf, so every kind the parameter class reports
            ' is applied to the same control.
            If clas.isBoolean Then
                CType(ctrl, CheckBox).Checked = par.Value
            End If
            If clas.isPrimitive = True Then ctrl.Text = par.Value.ToString
            If clas.isFile Then ctrl.Text = par.Value.ToString

            If clas.isPolygon Then
                Dim pol As Poligono = CType(par.Value, Poligono)
                Dim grid As DataGridView = CType(ctrl, DataGridView)

                ' RowCount is set first so that Nver rows exist; vertices are numbered from 1 and
                ' rows from 0, so vertex i fills row i-1 with x, y and z.
                grid.RowCount = pol.Nver

                For i As Integer = 1 To pol.Nver
                    With grid
                        .Item(0, i - 1).Value = pol.Vertice(i).x
                        .Item(1, i - 1).Value = pol.Vertice(i).y
                        .Item(2, i - 1).Value = pol.Vertice(i).z
                    End With
                Next
            End If

            ' The combo lists every option text and then selects the text stored under the
            ' parameter's current value as key; the list follows the Hashtable's own enumeration
            ' order.
            If clas.isEnumerated Then
                Dim enumer As ParEnumerated = CType(par, ParEnumerated)
                Dim opcs As Hashtable = enumer.getOptions
                Dim combo As ComboBox = CType(ctrl, ComboBox)

                combo.Items.Clear()
                For Each crs As DictionaryEntry In opcs
                    combo.Items.Add(crs.Value.ToString)
                Next

                combo.SelectedItem = opcs.Item(enumer.Value)
            End If
        Next

        ' The description box is optional and is filled only when the tab has a control with this
        ' name.
        Dim namedesc As String = Me.Prefijos(geo).ToString & "Description"

        If TabGeometry.SelectedTab.Controls.ContainsKey(namedesc) Then
            TabGeometry.SelectedTab.Controls.Item(namedesc).Text = HM.Reg(regActiva).GeometryDescription
        End If

        Me.txtNV.Text = HM.Reg(regActiva).NumVertex().ToString

        ' Region names are added for regions 1 to NumRegions in order, so index regActiva-1
        ' selects the active region.
        Me.Combonom.Items.Clear()
        For i As Integer = 1 To HM.NumRegions
            Me.Combonom.Items.Add(HM.Reg(i).NombreReg)
        Next
        Me.Combonom.SelectedIndex = regActiva - 1
        ' The range boxes are defaulted and clamped to 1..NumRegions; with 5 regions, a blank
        ' start becomes "1", an end of "9" becomes "5" and "0" becomes "1".
        If TxtNRI.Text = "" Then TxtNRI.Text = "1"
        If TxtNRF.Text = "" Then TxtNRF.Text = HM.NumRegions().ToString
        If CInt(TxtNRI.Text) < 1 Then TxtNRI.Text = "1"
        If CInt(TxtNRF.Text) < 1 Then TxtNRF.Text = "1"
        If CInt(TxtNRI.Text) > HM.NumRegions() Then TxtNRI.Text = HM.NumRegions().ToString
        If CInt(TxtNRF.Text) > HM.NumRegions() Then TxtNRF.Text = HM.NumRegions().ToString


        ' The city and map boxes are enabled and checked only when their data is present;
        ' otherwise they are cleared and disabled.
        If HM.CityList.IsEmpty Then
            Me.Checkcity.Checked = False
            Me.Checkcity.Enabled = False
        Else
            Me.Checkcity.Checked = True
            Me.Checkcity.Enabled = True
        End If
        If HM.Mapa.IsEmpty Then
            Me.Checkmap.Enabled = False
            Me.Checkmap.Checked = False
        Else
            Me.Checkmap.Enabled = True
            Me.Checkmap.Checked = True
        End If

    End Sub


End Class
