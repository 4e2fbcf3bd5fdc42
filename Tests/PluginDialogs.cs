using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using GarroNex.PlugIn;
using Infragistics.Win.UltraWinToolbars;
using Xunit;

namespace GarroNex.Tests
{
    // The plug-in tests' driver of the windows a plug-in opens: a timer, pumped by the modal loops
    // of the test's own thread, answers each modal window as it shows; and the host's plug-in menu.
    static class PluginDialogs
    {
        public static IEnumerable<Control> All(Control c)
        {
            foreach (Control k in c.Controls)
            {
                yield return k;
                foreach (Control x in All(k)) yield return x;
            }
        }

        public static string Message(Form f)
        {
            FieldInfo t = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
            return f.Text + ": " + (t != null ? t.GetValue(f) : string.Join(" ", All(f).Select(c => c.Text)));
        }

        public static bool IsMessageBox(Form f) { return f.GetType().Name.Contains("MessageBox"); }

        // Presses the dialog's button with that caption (message boxes, SetBase dialogs).
        public static bool Press(Form f, string caption)
        {
            Button b = All(f).OfType<Button>().FirstOrDefault(x => x.Text.Replace("&", "") == caption);
            if (b == null) return false;
            b.PerformClick();
            return true;
        }

        public static bool Ok(Form f) { return Press(f, "OK") || Press(f, "Yes"); }

        // Runs a command; each modal window that opens goes to answer (false: not handled), then
        // message boxes are answered OK / Yes and recorded; any other window fails the test.
        public static List<string> Dialogs(Action command, Func<Form, bool> answer = null)
        {
            List<string> seen = new List<string>(), problems = new List<string>();
            HashSet<Form> handled = new HashSet<Form>();
            DateTime until = DateTime.Now.AddSeconds(120);
            Timer t = new Timer();
            t.Interval = 150;
            t.Tick += (s, e) =>
            {
                Form f = Application.OpenForms.Cast<Form>().LastOrDefault(x => x.Visible && x.Modal && !handled.Contains(x));
                if (f == null) return;
                t.Stop();
                handled.Add(f);
                try
                {
                    seen.Add(f.Name + " " + Message(f));
                    if (DateTime.Now > until || !((answer != null && answer(f)) || (IsMessageBox(f) && Ok(f))))
                    {
                        problems.Add("unexpected window " + f.Name + " " + Message(f) + " [" + string.Join("|", All(f).Select(c => c.GetType().Name + ":" + c.Text)) + "]");
                        f.Close();
                    }
                }
                catch (Exception ex)
                {
                    problems.Add(ex.ToString());
                    f.Close();
                }
                t.Start();
            };
            t.Start();
            try { command(); }
            finally { t.Stop(); t.Dispose(); }
            Assert.Empty(problems);
            return seen;
        }

        // A host window's plug-in menu as Util.PluginInsertMenu builds it (Form1: RootObjectTypes.Nothing,
        // no record; WorkorderForm: the work order's RootObjectType and the work order) with the plug-in
        // loaded; the plug-in's entry must be on it. Returns the menu's data, which PluginMenuToolClick
        // asks the plug-in's options with and PluginMenuOptionClick sends the chosen command with.
        public static Util.PluginMenuOptionData HostMenu(IGarroNexPlugin plugin, RootObjectTypes type, object record)
        {
            FieldInfo loaded = typeof(Util).GetField("GarroNexPlugins", BindingFlags.NonPublic | BindingFlags.Static);
            object before = loaded.GetValue(null);
            bool wasLoaded = Util.pluginsLoaded;
            loaded.SetValue(null, new List<IGarroNexPlugin> { plugin });
            Util.pluginsLoaded = true;
            try
            {
                using (UltraToolbarsManager tbm = new UltraToolbarsManager())
                {
                    tbm.Toolbars.Add("main");
                    Util.PluginInsertMenu(tbm, new Util.PluginMenuOptionData(true, type, record, null));
                    PopupMenuTool menu = tbm.Tools.OfType<PopupMenuTool>().Single();
                    Assert.Equal(plugin.PluginName, menu.Tools.Cast<ToolBase>().Single().SharedProps.Caption);
                    return (Util.PluginMenuOptionData)menu.SharedProps.Tag;
                }
            }
            finally { loaded.SetValue(null, before); Util.pluginsLoaded = wasLoaded; }
        }

        // The pre-flight check's status step: the plug-in's work order status dialog (type dialog)
        // as its ValidateSettings opens it, with the stored status, answered OK; the status it returns.
        public static Guid AskStatus(Type dialog, Guid stored, bool pre)
        {
            Form f = (Form)Activator.CreateInstance(dialog);
            dialog.GetProperty("SelectedStatus").SetValue(f, stored, null);
            dialog.GetProperty("PreStatus").SetValue(f, pre, null);
            Dialogs(() => f.ShowDialog(), d => d == f && Press(d, "OK"));
            Guid chosen = (Guid)dialog.GetProperty("SelectedStatus").GetValue(f, null);
            f.Dispose();
            Assert.Equal(stored, chosen);
            return chosen;
        }
    }
}
