using System;
using Infragistics.Win.UltraWinEditors;

namespace GARRATO.WinForm.Controls
{
    /// <summary>
    /// The program's date and time editor: a date-time editor with the program's read-only and
    /// enabled switches (GZReadOnly, GZEnabled), which the forms set from the user's rights.
    /// </summary>
    public class GZDateTimePicker : UltraDateTimeEditor
    {
        private bool _gzReadOnly = false;
        private bool _gzEnabled = true;

        public GZDateTimePicker()
        {
        }

        /// <summary>Read-only: the value shows but cannot be changed.</summary>
        public bool GZReadOnly
        {
            get { return _gzReadOnly; }
            set
            {
                _gzReadOnly = value;
                ReadOnly = value || !_gzEnabled;
            }
        }

        /// <summary>Enabled for input; false also makes the editor read-only.</summary>
        public bool GZEnabled
        {
            get { return _gzEnabled; }
            set
            {
                _gzEnabled = value;
                ReadOnly = _gzReadOnly || !value;
            }
        }
    }
}
