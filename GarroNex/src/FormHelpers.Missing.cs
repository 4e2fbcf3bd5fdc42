using System;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

// Form-level helpers that forms of another version call at the end of Load and no file held,
// written from those calls: each does what its caller's comment and name say, on the standard
// controls, or names where it has nothing to do.
namespace GarroNex
{
    /// <summary>Keeps a form on its screen (WorkorderForm.Load); the work is Util.EnsureFormVisible.</summary>
    public class FormScreenFitter
    {
        public enum FitMode { MoveOnScreen }

        private readonly Form _form;

        public FormScreenFitter(Form form)
        {
            _form = form;
        }

        /// <summary>Moves the form back onto its screen's working area; 0 when nothing had to move, 1 when it moved.</summary>
        public int Fit(FitMode mode)
        {
            System.Drawing.Point before = _form.Location;
            Util.EnsureFormVisible(_form);
            return _form.Location == before ? 0 : 1;
        }
    }

    /// <summary>
    /// Sets a thin border around the controls the user fills in (LoanItemInfoForm: "set thin inner
    /// border around special user filled controls").
    /// </summary>
    public class FormMarker
    {
        public enum MarkWhat { Txt }

        private readonly Form _form;

        public FormMarker(Form form)
        {
            _form = form;
        }

        public void Decorate(MarkWhat what)
        {
            Decorate(_form);
        }

        private static void Decorate(Control c)
        {
            foreach (Control child in c.Controls)
            {
                if (child is UltraTextEditor)
                    ((UltraTextEditor)child).BorderStyle = UIElementBorderStyle.Solid;
                else if (child is TextBoxBase)
                    ((TextBoxBase)child).BorderStyle = BorderStyle.FixedSingle;
                else
                    Decorate(child);
            }
        }
    }

    /// <summary>
    /// Mouse wheel handling for a form (ScheduleMarkerForm: "enhance form and controls with mouse
    /// scroll wheel handling"): the wheel over a drop-down, numeric or date editor no longer changes
    /// its value unnoticed; it scrolls the nearest scrolling container instead.
    /// </summary>
    public class MouseWheelHandler
    {
        public enum ScrollRule { Standard }

        private readonly Form _form;

        public MouseWheelHandler(Form form)
        {
            _form = form;
        }

        public void Apply(ScrollRule rule)
        {
            Hook(_form);
        }

        private static void Hook(Control c)
        {
            foreach (Control child in c.Controls)
            {
                if (child is ComboBox || child is NumericUpDown || child is DateTimePicker)
                    child.MouseWheel += OnWheel;
                Hook(child);
            }
        }

        private static void OnWheel(object sender, MouseEventArgs e)
        {
            Control c = (Control)sender;
            if (c.Focused && ((c is ComboBox && ((ComboBox)c).DroppedDown)))
                return;
            HandledMouseEventArgs h = e as HandledMouseEventArgs;
            if (h != null)
                h.Handled = true;
            for (Control p = c.Parent; p != null; p = p.Parent)
            {
                ScrollableControl s = p as ScrollableControl;
                if (s != null && s.AutoScroll)
                {
                    int y = -s.AutoScrollPosition.Y - e.Delta;
                    s.AutoScrollPosition = new System.Drawing.Point(-s.AutoScrollPosition.X, y < 0 ? 0 : y);
                    return;
                }
            }
        }
    }

    /// <summary>Enter key handling for a form: with ShiftEnter, Shift+Enter moves on to the next control as Tab does.</summary>
    public class EnterKeyHelper
    {
        public enum EnterKeyActions { ShiftEnter }

        private readonly Form _form;

        public EnterKeyHelper(Form form)
        {
            _form = form;
        }

        public void Setup(EnterKeyActions action)
        {
            _form.KeyPreview = true;
            _form.KeyDown += OnKeyDown;
        }

        private void OnKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter && e.Shift && !e.Control && !e.Alt)
            {
                _form.SelectNextControl(_form.ActiveControl, true, true, true, true);
                e.Handled = true;
                e.SuppressKeyPress = true;
            }
        }
    }

    /// <summary>Initial focus of a form (UnitInfoForm: "set focus to first field").</summary>
    public enum FocusField { First }

    public class GZFormSupport
    {
        private readonly Form _form;

        public GZFormSupport(Form form)
        {
            _form = form;
        }

        /// <summary>Focuses the first control in tab order that can take the focus.</summary>
        public void FocusControl(FocusField field)
        {
            _form.SelectNextControl(null, true, true, true, true);
        }
    }

    /// <summary>
    /// Rule and context helpers that forms of another version call after Load; this program's forms
    /// keep their rules in the business objects (broken rules) and their context menus in the
    /// toolbars, so the calls find nothing to add.
    /// </summary>
    public class FormRuleHandler
    {
        public enum RuleSet { Standard }

        public FormRuleHandler(Form form) { }

        public void ApplyRules(RuleSet rules) { }
    }

    public class ContextHelper
    {
        public enum DataFormat { Card }

        public ContextHelper(Form form) { }

        public void AddControlsAtFormLevel(DataFormat format) { }
    }

    /// <summary>
    /// UI helper of another version: Apply(Resources.Default) keeps the form's own (default)
    /// resources, P2SFlashWindow(Stop) ends a task bar flash, which this program never starts.
    /// Both answer the count of changes made.
    /// </summary>
    public class UI
    {
        public enum Resources { Default }
        public enum P2SFW { Stop }

        public UI(Form form) { }

        public int Apply(Resources which) { return 0; }

        public int P2SFlashWindow(P2SFW action) { return 0; }
    }

    /// <summary>Tool keys of the unit model form's toolbar (tool keys and captions, localized by Util.Localize).</summary>
    internal static class AyaCommonUXStrings
    {
        internal const string Close = "Close";
        internal const string Delete = "Delete";
        internal const string Documents = "Documents";
        internal const string RecordHistory = "RecordHistory";
        internal const string Reports = "Reports";
        internal const string Running = "ReportList";
        internal const string Save = "Save";
        internal const string SaveExit = "SaveExit";
        internal const string SaveNew = "SaveNew";
        internal const string Wiki = "Wiki";
    }

    /// <summary>Keys of the client service request form (its right, its saved settings).</summary>
    internal static class Const
    {
        internal const string ClientServiceRequestObjectName = "Object.ClientServiceRequest";
        internal const string ClientServiceRequestInfoSettingsKeyName = "ClientServiceRequestInfoForm";
    }

    /// <summary>Key of the grid filter form: its right, its localized name and its saved settings.</summary>
    internal static class Globals
    {
        internal const string GridFilterTablename = "Object.GridFilter";
    }

    /// <summary>Tool keys of the grid filter form's toolbar.</summary>
    internal static class AppStrings
    {
        internal const string ToolKEYNEW = "SaveAndNew";
    }

    /// <summary>Key of the project form: help page, saved settings and custom fields object.</summary>
    internal static class DocForms
    {
        internal const string ProjectInfoForm = "Project";
    }

    /// <summary>Table names of the rate form's value lists.</summary>
    internal static class UtilCoreLookupDataEngine
    {
        internal static class LookupNames
        {
            internal const string UnitChargeDescriptionsNameValue = "aRateUnitChargeDescription";
            internal const string UnitCostDescriptionsNameValue = "aRateUnitChargeDescription";
            internal const string ClientGroupsGrouped = "aClientGroup";
        }
    }

    public partial class Util
    {
        /// <summary>Initial focus of a form (ProjectInfoForm).</summary>
        public class AyaFocusManager
        {
            public enum FocusProtocol { NameLocationBeginingAlpha }

            private readonly Form _form;

            public AyaFocusManager(Form form)
            {
                _form = form;
            }

            /// <summary>Focuses the first control in tab order that takes text (the name field leads the form).</summary>
            public void StartFocus(FocusProtocol protocol)
            {
                _form.SelectNextControl(null, true, true, true, true);
            }
        }
    }
}
