/*
 * Shows CAPRA metadata in a modal form, read-only unless editing is allowed, and returns true only
 * when an editable dialog closes with OK.
 */
using System;
using System.Windows.Forms;

namespace WELTEZO.EditMDCapra
{
    public class CAPRAMDEdition
    {
        public static bool Display(ref WELTEZO.MetadatosCAPRA.MetaDatosCAPRA MetaData, bool allowEdit)
        {
            frmDisplay oFrmDisplay = new frmDisplay();
            try
            {
                if (!allowEdit)
                {
                    oFrmDisplay.desHabilitarControles();
                }
                oFrmDisplay.mostrarDatosFormulario(MetaData);
                oFrmDisplay.ShowDialog();
                // A read-only dialog closed with OK still returns false and leaves MetaData
                // untouched.
                if (allowEdit & oFrmDisplay.DialogResult == DialogResult.OK)
                {
                    // Through ref, the caller's variable now points to a clone of the form's copy.
                    MetaData = oFrmDisplay.locMetaDatos.SuperClon();
                    oFrmDisplay.Dispose();
                    return true;
                }
                else
                {
                    oFrmDisplay.Dispose();
                    return false;
                }
            }
            catch (Exception)
            {
                // Any exception yields false.
                oFrmDisplay.Dispose();
                return false;
            }
        }
    }
}
