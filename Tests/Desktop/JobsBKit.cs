using System;
using System.Reflection;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using GarroNex;
using Infragistics.Win.UltraWinToolbars;
using Xunit;

namespace GarroNex.Tests.Desktop
{
    // Drivers the JobsB tests share: open a modal screen as the program does and act on it once it
    // shows, enter a value into a bound control, click a toolbar tool or see whether it shows, read
    // the error a form's error provider shows for a control.
    static class JobsBKit
    {
        /// <summary>
        /// Runs open on the UI thread (it shows a modal T, e.g. Util.EditRecord); once T shows, act
        /// runs on it, then the form is closed (prompts answered No) unless act closed it. Other dialogs
        /// go to the fixture's watcher. Returns what open returned; rethrows what act threw.
        /// </summary>
        public static R Modal<T, R>(DesktopFixture fx, Func<R> open, Action<T> act, Func<Form, bool> match = null) where T : Form
        {
            Exception err = null;
            bool seen = false, done = false, closing = false;
            int tries = 0, waits = 0;
            int errors = fx.UiErrors.Count, dialogs = fx.Dialogs.Count;
            R r = default(R);
            try { r = fx.Ui(() =>
            {
                // The watcher's timer does not tick again while its handler runs, so the form is
                // driven and closed from posted calls, and the dialogs these open stay answered.
                fx.OnDialog = f =>
                {
                    if (!(match != null ? match(f) : f is T)) return false;
                    // A form whose Load failed never raises Shown: it is driven after a few ticks.
                    if (!seen && !Shown(f) && ++waits < 10) return true;
                    if (!seen)
                    {
                        seen = true;
                        f.BeginInvoke((MethodInvoker)delegate
                        {
                            try { act((T)f); } catch (Exception ex) { err = ex; }
                            done = true;
                        });
                    }
                    // A form whose closing handler keeps failing is disposed after a few tries.
                    else if (done && !closing && !f.IsDisposed && f.Visible)
                    {
                        closing = true;
                        f.BeginInvoke((MethodInvoker)delegate
                        {
                            try
                            {
                                if (++tries > 8) f.Dispose();
                                else f.DialogResult = DialogResult.Cancel;
                            }
                            finally { closing = false; }
                        });
                    }
                    return true;
                };
                fx.DialogAnswer = DialogResult.No;
                try { return open(); }
                finally { fx.OnDialog = null; fx.DialogAnswer = DialogResult.Cancel; }
            }); }
            catch (TimeoutException ex)
            {
                throw new TimeoutException(typeof(T).Name + (seen ? " shown" : " not shown") + (done ? ", driven" : "") + ": " + ex.Message + Errors(fx, errors));
            }
            Assert.True(seen, typeof(T).Name + " did not show" + Dialogs(fx, dialogs) + Errors(fx, errors));
            if (err != null) throw new InvalidOperationException(typeof(T).Name + ": " + err.Message + Errors(fx, errors) + Dialogs(fx, dialogs), err);
            return r;
        }

        /// <summary>True once a form has finished loading and shown (Mono's Form keeps this in shown_raised).</summary>
        static bool Shown(Form f)
        {
            FieldInfo fi = typeof(Form).GetField("shown_raised", BindingFlags.Instance | BindingFlags.NonPublic);
            return fi == null || (bool)fi.GetValue(f);
        }

        /// <summary>Asserts that the UI thread had no error since the given count.</summary>
        public static void NoErrorsSince(DesktopFixture fx, int from)
        {
            Assert.True(fx.UiErrors.Count == from, "UI errors:" + Errors(fx, from));
        }

        /// <summary>The UI thread's errors since the given count, for a failure's message.</summary>
        static string Errors(DesktopFixture fx, int from)
        {
            string s = "";
            lock (fx.UiErrors)
                for (int i = from; i < fx.UiErrors.Count; i++) s += "\n UI error: " + fx.UiErrors[i];
            return s;
        }

        /// <summary>The dialogs the watcher closed since the given count, for a failure's message.</summary>
        static string Dialogs(DesktopFixture fx, int from)
        {
            string s = "";
            lock (fx.Dialogs)
                for (int i = from; i < fx.Dialogs.Count; i++) s += "\n dialog: " + fx.Dialogs[i];
            return s;
        }

        /// <summary>Opens a record's editor through Util.EditRecord, as the program does, and drives it.</summary>
        public static void Edit<T>(DesktopFixture fx, RootObjectTypes type, Guid id, Action<T> act) where T : Form
        {
            Assert.True(Modal<T, bool>(fx, () => Util.EditRecord(type, id), act));
        }

        /// <summary>A control a form holds in a field.</summary>
        public static Control C(Form f, string field)
        {
            return DesktopFixture.Field<Control>(f, field);
        }

        /// <summary>What a control shows, with its binding state when it shows nothing (for a failure's message).</summary>
        public static string Shows(Control c)
        {
            if (c.Text != "") return c.Text;
            string s = "(empty; created " + c.IsHandleCreated + ", visible " + c.Visible + ", bindings " + c.DataBindings.Count;
            foreach (Binding b in c.DataBindings) s += " " + b.PropertyName + "->" + b.BindingMemberInfo.BindingField + " binding " + b.IsBinding;
            return s + ")";
        }

        /// <summary>Asserts that a control shows a text.</summary>
        public static void Showing(string expected, Control c)
        {
            string s = Shows(c);
            Assert.True(expected == s, "expected \"" + expected + "\", shows " + s);
        }

        /// <summary>Every text a form shows: its controls' texts and the cells of its grids.</summary>
        public static string AllText(Form f)
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            foreach (Control c in DesktopFixture.All(f))
            {
                sb.Append(c.Text).Append('\n');
                DataGridView g = c as DataGridView;
                if (g != null)
                    foreach (DataGridViewRow r in g.Rows)
                        foreach (DataGridViewCell cell in r.Cells) sb.Append(cell.FormattedValue).Append('\t');
            }
            return sb.ToString();
        }

        /// <summary>Types a value into a bound control's property and lets its bindings write it to the record.</summary>
        public static void Enter(Control c, string property, object value)
        {
            c.GetType().GetProperty(property).SetValue(c, value, null);
            foreach (Binding b in c.DataBindings)
                if (b.PropertyName == property) b.WriteValue();
        }

        /// <summary>Clicks the tool with this key on the form's toolbars manager that holds it.</summary>
        public static void Tool(Form f, string key)
        {
            typeof(ToolBase).GetMethod("RaiseClick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(FindTool(f, key), new object[] { null });
        }

        /// <summary>Whether the form shows the tool with this key (its rights and state allow it).</summary>
        public static bool ToolShown(Form f, string key)
        {
            return FindTool(f, key).SharedProps.Visible;
        }

        static ToolBase FindTool(Form f, string key)
        {
            foreach (FieldInfo fi in f.GetType().GetFields(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public))
            {
                UltraToolbarsManager m = fi.GetValue(f) as UltraToolbarsManager;
                if (m != null && m.Tools.Exists(key)) return m.Tools[key];
            }
            throw new ArgumentException("No tool " + key + " on " + f.GetType().Name);
        }

        /// <summary>The error the form's error providers show for a control ("" when none).</summary>
        public static string Error(Form f, Control c)
        {
            foreach (FieldInfo fi in f.GetType().GetFields(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public))
            {
                ErrorProvider ep = fi.GetValue(f) as ErrorProvider;
                if (ep != null && !string.IsNullOrEmpty(ep.GetError(c))) return ep.GetError(c);
            }
            return "";
        }

        /// <summary>The message the program shows for a broken rule's description (Util.BrokenRuleMsg).</summary>
        public static string RuleMsg(string description)
        {
            return (string)DesktopFixture.Call(typeof(Util), "BrokenRuleMsg", description);
        }

        /// <summary>Saves an inventory adjustment of a part in the default warehouse (its first stock there).</summary>
        public static PartInventoryAdjustment Adjust(Part p, decimal quantity)
        {
            PartInventoryAdjustment a = PartInventoryAdjustment.NewItem();
            a.DateAdjusted = DateTime.Now;
            a.ReasonForAdjustment = Name("count");
            PartInventoryAdjustmentItem i = a.Items.Add(a);
            i.PartID = p.ID;
            i.PartWarehouseID = PartWarehouse.DefaultWarehouseID;
            i.QuantityAdjustment = quantity;
            return (PartInventoryAdjustment)a.Save();
        }

        /// <summary>A unique text for a test's record.</summary>
        public static string Name(string what)
        {
            return "JB " + what + " " + Guid.NewGuid().ToString("N").Substring(0, 8);
        }
    }
}
