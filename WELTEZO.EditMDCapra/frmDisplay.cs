/*
 * Builds a Windows Forms dialog in code: one labelled text box for each name in Campos, plus a
 * three-column grid of intensities. mostrarDatosFormulario must run before the form is shown. It
 * clones the metadata and fills the controls through reflection. OK writes the text back into that
 * clone, and desHabilitarControles turns the dialog into a viewer.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using WELTEZO.MetadatosCAPRA;

namespace WELTEZO.EditMDCapra
{
    /// <summary>
    /// Form of CAPRAMDEdition: one box per metadata value and a grid with the description and units of
    /// each intensity. It edits locMetaDatos, a copy of the metadata shown.
    /// </summary>
    public class frmDisplay : Form
    {
        public MetaDatosCAPRA locMetaDatos;

        /// <summary>
        /// The order here sets the layout order. Each name must match a public property of
        /// MetaDatosCAPRA, because Propiedad looks properties up by this exact name.
        /// </summary>
        private static readonly string[] Campos = { "Title", "Abstract", "IndividualName", "Organization",
            "PositionName", "Phone", "Fax", "Address", "City", "AdministrativeArea", "ZipCode", "Country", "Email",
            "KeyWord", "AccessConstrains", "UseConstrains", "Language", "CharacterSet", "Url",
            "NorthBound", "SouthBound", "WestBound", "EastBound" };

        private readonly Dictionary<string, TextBox> txtCampos = new Dictionary<string, TextBox>();
        private DataGridView grdIntensidades;
        private Button btnOK;
        private Button btnCancel;

        public frmDisplay()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            TableLayoutPanel tabla = new TableLayoutPanel();
            FlowLayoutPanel botones = new FlowLayoutPanel();
            grdIntensidades = new DataGridView();
            btnOK = new Button();
            btnCancel = new Button();
            SuspendLayout();

            tabla.Dock = DockStyle.Fill;
            tabla.AutoScroll = true;
            tabla.ColumnCount = 4;
            for (int c = 0; c < 2; c++)
            {
                tabla.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 130F));
                tabla.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            }
            foreach (string campo in Campos)
            {
                Label lbl = new Label();
                lbl.Text = Regex.Replace(campo, "(?<=[a-z])(?=[A-Z])", " ");
                lbl.AutoSize = true;
                lbl.Anchor = AnchorStyles.Left;
                TextBox txt = new TextBox();
                txt.Name = "txt" + campo;
                txt.Dock = DockStyle.Fill;
                if (campo == "Abstract")
                {
                    txt.Multiline = true;
                    txt.ScrollBars = ScrollBars.Vertical;
                    txt.Height = 80;
                }
                txtCampos.Add(campo, txt);
                tabla.Controls.Add(lbl);
                tabla.Controls.Add(txt);
                if (campo == "Title" || campo == "Abstract" || campo == "Url")
                {
                    tabla.SetColumnSpan(txt, 3);
                }
            }
            Label lblInt = new Label();
            lblInt.Text = "Intensities";
            lblInt.AutoSize = true;
            grdIntensidades.Name = "grdIntensidades";
            grdIntensidades.Dock = DockStyle.Fill;
            grdIntensidades.MinimumSize = new System.Drawing.Size(0, 140);
            grdIntensidades.AllowUserToAddRows = false;
            grdIntensidades.AllowUserToDeleteRows = false;
            grdIntensidades.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            grdIntensidades.Columns.Add("colIntensidad", "Intensity");
            grdIntensidades.Columns.Add("colDescripcion", "Description");
            grdIntensidades.Columns.Add("colUnidades", "Units");
            grdIntensidades.Columns[0].ReadOnly = true;
            tabla.Controls.Add(lblInt);
            tabla.Controls.Add(grdIntensidades);
            tabla.SetColumnSpan(grdIntensidades, 3);

            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            btnOK.Text = "OK";
            btnOK.Click += new EventHandler(btnOK_Click);
            botones.Dock = DockStyle.Bottom;
            botones.FlowDirection = FlowDirection.RightToLeft;
            botones.Height = 36;
            botones.Controls.Add(btnCancel);
            botones.Controls.Add(btnOK);

            ClientSize = new System.Drawing.Size(880, 600);
            Controls.Add(tabla);
            Controls.Add(botones);
            CancelButton = btnCancel;
            StartPosition = FormStartPosition.CenterParent;
            Text = "CAPRA metadata";
            ResumeLayout(false);
        }

        /// <summary>Makes the form read-only.</summary>
        public void desHabilitarControles()
        {
            foreach (TextBox txt in txtCampos.Values)
            {
                txt.ReadOnly = true;
            }
            grdIntensidades.ReadOnly = true;
        }

        /// <summary>Shows a copy of the metadata, kept in locMetaDatos.</summary>
        public void mostrarDatosFormulario(MetaDatosCAPRA MetaData)
        {
            // Edits go to this clone, so Cancel leaves the caller's object unchanged. After OK,
            // the caller reads the result from locMetaDatos.
            locMetaDatos = MetaData.SuperClon();
            foreach (string campo in Campos)
            {
                object valor = Propiedad(campo).GetValue(locMetaDatos, null);
                txtCampos[campo].Text = valor is double ? ((double)valor).ToString("R", CultureInfo.InvariantCulture) : (string)valor;
            }
            grdIntensidades.Rows.Clear();
            // Intensities are numbered from 1, so grid row k-1 holds intensity k.
            for (int k = 1; k <= locMetaDatos.NumInt; k++)
            {
                MDIntensidades mdi = locMetaDatos.get_Intensidades(k);
                grdIntensidades.Rows.Add(k, mdi.Descripcion, mdi.Unidades);
            }
        }

        private static PropertyInfo Propiedad(string campo)
        {
            return typeof(MetaDatosCAPRA).GetProperty(campo);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            foreach (string campo in Campos)
            {
                PropertyInfo prop = Propiedad(campo);
                try
                {
                    // If a later field throws FormatException, the fields before it have already
                    // been written to locMetaDatos.
                    prop.SetValue(locMetaDatos, Convert.ChangeType(txtCampos[campo].Text, prop.PropertyType, CultureInfo.InvariantCulture), null);
                }
                catch (FormatException)
                {
                    MessageBox.Show(campo + " must be a number", Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    txtCampos[campo].Focus();
                    return;
                }
            }
            // This relies on the grid still having NumInt rows in their original order, which
            // holds because users cannot add or delete rows.
            for (int k = 1; k <= locMetaDatos.NumInt; k++)
            {
                MDIntensidades mdi = new MDIntensidades();
                // Convert.ToString turns an empty (null) cell into an empty string.
                mdi.Descripcion = Convert.ToString(grdIntensidades.Rows[k - 1].Cells[1].Value);
                mdi.Unidades = Convert.ToString(grdIntensidades.Rows[k - 1].Cells[2].Value);
                locMetaDatos.set_Intensidades(k, mdi);
            }
            // Setting DialogResult closes the modal dialog. btnOK has no DialogResult of its own,
            // so a failed conversion keeps the dialog open.
            DialogResult = DialogResult.OK;
        }
    }
}
