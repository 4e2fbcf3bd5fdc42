// Stand-in for the Infragistics.Win embeddable editors (the editors a grid column or cell can use):
// EmbeddableEditorBase, EditorWithText/Mask, DateTimeEditor, CheckEditor, ControlContainerEditor and
// their owner settings. Written from their callers; the grid reads them to pick how a cell edits.
using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public class DefaultEditorOwnerSettings
    {
        public Type DataType { get; set; }
        public string MaskInput { get; set; }
        public string Format { get; set; }
        public ValueList ValueList { get; set; }
    }

    public class EmbeddableEditorOwnerBase { }

    public class DefaultEditorOwner : EmbeddableEditorOwnerBase
    {
        public DefaultEditorOwner() : this(new DefaultEditorOwnerSettings()) { }
        public DefaultEditorOwner(DefaultEditorOwnerSettings settings) { Settings = settings; }
        public DefaultEditorOwnerSettings Settings { get; private set; }
    }

    public abstract class EmbeddableEditorBase
    {
        protected EmbeddableEditorBase() : this(new DefaultEditorOwner()) { }
        protected EmbeddableEditorBase(EmbeddableEditorOwnerBase owner) { DefaultOwner = owner; }

        public EmbeddableEditorOwnerBase DefaultOwner { get; private set; }
        /// <summary>The value the editor holds while it edits (set by the host).</summary>
        public virtual object Value { get; set; }
        public bool IsInEditMode { get; internal set; }
        public object Tag { get; set; }

        public DefaultEditorOwnerSettings Settings { get { DefaultEditorOwner o = DefaultOwner as DefaultEditorOwner; return o == null ? null : o.Settings; } }
        public virtual Type DataType { get { return Settings == null ? null : Settings.DataType; } }
    }

    public class EditorWithText : EmbeddableEditorBase
    {
        public EditorWithText() { }
        public EditorWithText(EmbeddableEditorOwnerBase owner) : base(owner) { }
    }

    public class EditorWithMask : EditorWithText
    {
        public EditorWithMask() { }
        public EditorWithMask(EmbeddableEditorOwnerBase owner) : base(owner) { }

        /// <summary>Input mask for dates of the culture, e.g. "mm/dd/yyyy" from "M/d/yyyy".</summary>
        public string CalcDefaultDateMask(CultureInfo culture)
        {
            string p = culture.DateTimeFormat.ShortDatePattern;
            string sep = culture.DateTimeFormat.DateSeparator;
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            foreach (string part in p.Split(new[] { sep, "/", "-", "." }, StringSplitOptions.RemoveEmptyEntries))
            {
                if (sb.Length > 0) sb.Append(sep);
                char c = char.ToLowerInvariant(part.Trim()[0]);
                sb.Append(c == 'y' ? "yyyy" : c == 'm' ? "mm" : "dd");
            }
            return sb.ToString();
        }

        /// <summary>Input mask for times of the culture, e.g. "hh:mm tt" or "hh:mm".</summary>
        public string CalcDefaultTimeMask(CultureInfo culture)
        {
            string p = culture.DateTimeFormat.ShortTimePattern;
            string sep = culture.DateTimeFormat.TimeSeparator;
            string mask = "hh" + sep + "mm";
            if (p.Contains("s")) mask += sep + "ss";
            if (p.Contains("t")) mask += " tt";
            return mask;
        }
    }

    public class DateTimeEditor : EditorWithMask
    {
        public DateTimeEditor() { }
        public DateTimeEditor(EmbeddableEditorOwnerBase owner) : base(owner) { }
        public override Type DataType { get { return typeof(DateTime); } }
    }

    public class CheckEditor : EmbeddableEditorBase
    {
        public delegate void BeforeCheckStateChangedHandler(object sender, CancelEventArgs e);
        public delegate void AfterCheckStateChangedHandler(object sender, EventArgs e);

        public CheckEditor() { }
        public CheckEditor(EmbeddableEditorOwnerBase owner) : base(owner) { }
        public override Type DataType { get { return typeof(bool); } }
    }

    /// <summary>An editor that edits a cell with a given WinForms control laid over it.</summary>
    public class ControlContainerEditor : EmbeddableEditorBase
    {
        public ControlContainerEditor() { }
        public Control EditingControl { get; set; }
        public Control RenderingControl { get; set; }
        public string EditingControlPropertyName { get; set; }
        public string RenderingControlPropertyName { get; set; }
        public bool ApplyOwnerAppearanceToEditingControl { get; set; }
        public bool ApplyOwnerAppearanceToRenderingControl { get; set; }

        /// <summary>The value property of the editing control: the named one, or Value, or Text.</summary>
        public object ControlValue
        {
            get
            {
                if (EditingControl == null) return null;
                var p = FindValueProperty(EditingControl);
                return p == null ? EditingControl.Text : p.GetValue(EditingControl, null);
            }
            set
            {
                if (EditingControl == null) return;
                var p = FindValueProperty(EditingControl);
                if (p == null) { EditingControl.Text = value == null ? string.Empty : value.ToString(); return; }
                try
                {
                    object v = value;
                    if (v == DBNull.Value) v = null;
                    if (v != null && !p.PropertyType.IsInstanceOfType(v))
                    {
                        Type t = Nullable.GetUnderlyingType(p.PropertyType) ?? p.PropertyType;
                        if (t == typeof(string)) v = v.ToString();
                        else if (v is IConvertible && typeof(IConvertible).IsAssignableFrom(t)) v = Convert.ChangeType(v, t, CultureInfo.CurrentCulture);
                    }
                    if (v == null && p.PropertyType.IsValueType && Nullable.GetUnderlyingType(p.PropertyType) == null) return;
                    p.SetValue(EditingControl, v, null);
                }
                catch (Exception) { EditingControl.Text = value == null ? string.Empty : value.ToString(); }
            }
        }

        System.Reflection.PropertyInfo FindValueProperty(Control c)
        {
            Type t = c.GetType();
            if (!string.IsNullOrEmpty(EditingControlPropertyName)) return t.GetProperty(EditingControlPropertyName);
            try { return t.GetProperty("Value") ?? t.GetProperty("Text"); }
            catch (System.Reflection.AmbiguousMatchException)
            {
                foreach (var p in t.GetProperties()) if (p.Name == "Value" && p.DeclaringType == t) return p;
                return t.GetProperty("Text");
            }
        }
    }

    /// <summary>The text box the editors edit text in; exposed so callers can test ActiveControl.</summary>
    public class EmbeddableTextBoxWithUIPermissions : TextBox
    {
    }

    public class EmbeddableTextBox : EmbeddableTextBoxWithUIPermissions
    {
    }
}
