using System.Windows.Forms;

namespace GARRATO.WinForm.Controls
{
    /// <summary>The modes a record form can be in.</summary>
    public enum GARRATOMode
    {
        Browse = 0,
        Edit = 1,
        New = 2
    }

    /// <summary>Form helper of the control library: answers which mode a form is in.</summary>
    public class GARRATOUtil
    {
        private readonly Form _form;

        public GARRATOUtil(Form form)
        {
            _form = form;
        }

        /// <summary>
        /// The given mode as a number when the form is open for input (enabled and not disposed),
        /// otherwise -1.
        /// </summary>
        public int GetActiveMode(GARRATOMode mode)
        {
            if (_form == null || _form.IsDisposed || !_form.Enabled)
                return -1;
            return (int)mode;
        }
    }
}
