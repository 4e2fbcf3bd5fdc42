using System;
using System.Collections.Generic;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using GarroNex;
using Xunit;

namespace GarroNex.Tests.Desktop
{
    // Shared fixture of the desktop tests (run under Xvfb: scripts/build-and-test.sh starts an X server
    // of its own). It takes the test database and administrator login of DatabaseFixture
    // and runs one UI thread (STA, with its own message loop) on which every form is created and
    // driven: call Ui(() => ...) from a test. On that thread a watcher answers the modal dialogs
    // that the program opens (message boxes, its own dialogs): a test may drive a dialog through
    // OnDialog (return true when handled); any other is closed with DialogAnswer and its caption and
    // text recorded in Dialogs. Exceptions that escape event handlers on the UI thread are kept in
    // UiErrors.
    //
    // MainWindow() opens the main window as the program's start leaves it after a successful login
    // (Form1.Login), from behind the licence check: with no key in the database Form1's
    // CheckPGPValid refuses and exits before the main window shows, so the window's jobs are driven
    // from a Form1 set up by the steps that precede that check.
    public class DesktopFixture : IDisposable
    {
        public readonly DatabaseFixture Db = new DatabaseFixture();
        readonly Thread uiThread;
        Control marshal;
        readonly ManualResetEvent ready = new ManualResetEvent(false);
        Form1 main;

        /// <summary>Caption and text ("caption: text") of each dialog the watcher closed, oldest first.</summary>
        public readonly List<string> Dialogs = new List<string>();
        /// <summary>Exceptions that reached Application.ThreadException on the UI thread.</summary>
        public readonly List<Exception> UiErrors = new List<Exception>();
        /// <summary>Forgets the UI errors and dialogs recorded so far (call at a test's start).</summary>
        public void Clear()
        {
            lock (UiErrors) UiErrors.Clear();
            lock (Dialogs) Dialogs.Clear();
        }
        /// <summary>A test's driver for modal dialogs; returns true when it has handled (closed) the dialog.</summary>
        public Func<Form, bool> OnDialog;
        /// <summary>The answer the watcher gives dialogs nobody drives.</summary>
        public DialogResult DialogAnswer = DialogResult.Cancel;

        public DesktopFixture()
        {
            uiThread = new Thread(UiLoop);
            uiThread.SetApartmentState(ApartmentState.STA);
            uiThread.IsBackground = true;
            uiThread.Name = "Desktop UI";
            uiThread.Start();
            if (!ready.WaitOne(60000)) throw new TimeoutException("UI thread did not start");
        }

        void UiLoop()
        {
            Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException);
            Application.ThreadException += (s, e) => { lock (UiErrors) UiErrors.Add(e.Exception); };
            Db.Use();
            marshal = new Control();
            marshal.CreateControl();
            IntPtr h = marshal.Handle;
            System.Windows.Forms.Timer watcher = new System.Windows.Forms.Timer();
            watcher.Interval = 150;
            watcher.Tick += delegate { AnswerDialogs(); };
            watcher.Start();
            ready.Set();
            Application.Run();
        }

        void AnswerDialogs()
        {
            List<Form> open = new List<Form>();
            foreach (Form f in Application.OpenForms) open.Add(f);
            foreach (Form f in open)
            {
                // Application.OpenForms holds the forms of every thread: answer only this thread's.
                if (!f.Modal || f.IsDisposed || f.InvokeRequired) continue;
                // a dialog whose Load failed stays modal but never shows: end it
                if (!f.Visible) { f.DialogResult = DialogAnswer; continue; }
                if (OnDialog != null && OnDialog(f)) continue;
                lock (Dialogs) Dialogs.Add(f.Text + ": " + DialogText(f));
                f.DialogResult = DialogAnswer;
            }
        }

        /// <summary>The text a dialog shows: a message box's message, else the text of its labels.</summary>
        public static string DialogText(Form f)
        {
            // Mono's MessageBox is a Form that keeps its message in a private field.
            FieldInfo fi = f.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic);
            if (fi != null) return (string)fi.GetValue(f);
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            foreach (Control c in All(f))
                if (c is Label || c is TextBoxBase) sb.Append(c.Text).Append(' ');
            return sb.ToString().Trim();
        }

        /// <summary>Every control under c, depth first.</summary>
        public static IEnumerable<Control> All(Control c)
        {
            foreach (Control k in c.Controls)
            {
                yield return k;
                foreach (Control g in All(k)) yield return g;
            }
        }

        /// <summary>Runs f on the UI thread as the administrator and returns its result; rethrows what it throws.</summary>
        public T Ui<T>(Func<T> f)
        {
            T result = default(T);
            Exception error = null;
            IAsyncResult ar = marshal.BeginInvoke((MethodInvoker)delegate
            {
                try { Db.Use(); result = f(); }
                catch (Exception ex) { error = ex; }
            });
            if (!ar.AsyncWaitHandle.WaitOne(180000)) throw new TimeoutException("UI call did not finish; dialogs: " + string.Join(" | ", Dialogs));
            if (error != null) throw new TargetInvocationException(error.Message, error);
            return result;
        }

        public void Ui(Action a)
        {
            Ui<object>(() => { a(); return null; });
        }

        /// <summary>Lets the UI thread handle its pending events for about ms milliseconds.</summary>
        public void Pump(int ms)
        {
            DateTime end = DateTime.Now.AddMilliseconds(ms);
            Ui(() => { while (DateTime.Now < end) { Application.DoEvents(); Thread.Sleep(20); } });
        }

        /// <summary>The hidden string n as the program reads it (A.W.A(n), internal to the program).</summary>
        public static string Hidden(int n)
        {
            return (string)typeof(Form1).Assembly.GetType("A.W").GetMethod("A", BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, new object[] { n });
        }

        /// <summary>A private or internal field of an object (or of a type, for a static field).</summary>
        public static T Field<T>(object o, string name, Type t = null)
        {
            t = t ?? o.GetType();
            return (T)t.GetField(name, BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public).GetValue(o);
        }

        static void SetStatic(Type t, string name, object value)
        {
            t.GetField(name, BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public).SetValue(null, value);
        }

        /// <summary>Calls a private or internal method of an object (or of a type, for a static method).</summary>
        public static object Call(object o, string name, params object[] args)
        {
            Type t = o as Type ?? o.GetType();
            foreach (MethodInfo m in t.GetMethods(BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public))
                if (m.Name == name && m.GetParameters().Length == args.Length)
                    return m.Invoke(o is Type ? null : o, args);
            throw new MissingMethodException(t.Name, name);
        }

        /// <summary>
        /// The main window after the administrator's login, opened once (on the UI thread) and kept:
        /// Form1 with Util initialised from it and the session settings, plug-ins, customisation,
        /// localisation and first view that Form1.Login sets up after AyaBizUtils.Login, before its
        /// licence check; then shown, with the plug-in menu inserted as Form1_Load does.
        /// </summary>
        public Form1 MainWindow()
        {
            if (main != null && !main.IsDisposed) return main;
            Ui(() =>
            {
                Form1 f = new Form1();
                // Form1_Load runs the login dialog and the licence check (see the start's tests).
                f.Load -= (EventHandler)Delegate.CreateDelegate(typeof(EventHandler), f, "Form1_Load");
                Util.InitUtil(f);
                SetStatic(typeof(Util), "_MainForm", f);

                User u = User.GetItem(User.CurrentThreadUserID);
                Util.CurrentUserDefaultPartWarehouseID = u.DefaultWarehouseID;
                Util.CurrentUserIsAdminType = u.UserType == UserTypes.Administrator;
                SetStatic(typeof(Util), "_ControlText", LocalizedTextTable.Load(u.DefaultLanguage));
                AyaBizUtils.GlobalSettings = null;
                Util.GlobalSettings = AyaBizUtils.GlobalSettings;
                Util.RegionalSettings = GARRATO.GarroNex.BLL.Region.GetItem(u.RegionID);
                AyaBizUtils.RegionalSettings = Util.RegionalSettings;
                Util.LoadPluginsEx();
                SetStatic(typeof(Util), "_FormSettings", UIUserFormSettings.GetItems(User.CurrentThreadUserID));
                SetStatic(typeof(Util), "_FormSettingsDefault", UIUserFormSettings.GetItems(User.AdministratorID));
                SetStatic(typeof(Util), "_GridLayouts", UIUserGridLastViews.GetItems(User.CurrentThreadUserID));

                var tbm = Field<Infragistics.Win.UltraWinToolbars.UltraToolbarsManager>(f, "toolbarsManager");
                Util.LoadFormCustomization(Hidden(67427), f, tbm, false);
                Util.LocalizeInfragistics();
                Util.LocalizeHelperInsertMenu(tbm, f);
                Util.Localize(f);
                Util.Localize(Field<Infragistics.Win.UltraWinDock.UltraDockManager>(f, "dockManager"));

                // No saved last view for the administrator: the first visible group, as Login falls back to.
                var bar = f.UltraExplorerBar1;
                for (int i = 0; i < bar.Groups.Count; i++)
                    if (bar.Groups[i].Visible)
                    {
                        bar.SelectedGroup = bar.Groups[i];
                        Call(f, "SelectAndPrepGroup", bar.SelectedGroup.Key, "");
                        break;
                    }
                f.Status("");
                Call(f, "Login", false);
                f.Show();
                Util.PluginInsertMenu(tbm, new Util.PluginMenuOptionData(true, RootObjectTypes.Nothing, null, null));
                main = f;
            });
            Pump(300);
            return main;
        }

        /// <summary>
        /// The program's start as Main runs it (MyApp: splash, Form1 as main form, its Load with the
        /// login dialog and the checks after login), on a thread of its own with no one signed in,
        /// until the program ends its message loop or timeoutMs passes. driver answers its dialogs
        /// (the login dialog first); others are closed as the fixture's watcher does. Returns the
        /// dialogs shown ("caption: text"). When done (given the dialogs so far) answers true, the
        /// start's message loop is ended there.
        /// </summary>
        public List<string> RunStart(Func<Form, bool> driver, Func<List<string>, bool> done, int timeoutMs)
        {
            List<string> seen = new List<string>();
            Exception error = null;
            Thread t = new Thread(() =>
            {
                try
                {
                    Thread.CurrentPrincipal = new System.Security.Principal.GenericPrincipal(new System.Security.Principal.GenericIdentity(""), new string[0]);
                    System.Windows.Forms.Timer w = new System.Windows.Forms.Timer();
                    w.Interval = 150;
                    bool ending = false;
                    w.Tick += delegate
                    {
                        List<Form> open = new List<Form>();
                        foreach (Form f in Application.OpenForms) open.Add(f);
                        // once done, every tick ends the dialogs and the message loops left
                        if (ending || (done != null && done(seen)))
                        {
                            ending = true;
                            foreach (Form f in open)
                                if (f.Modal && !f.InvokeRequired) f.DialogResult = DialogResult.Cancel;
                            Application.ExitThread();
                            return;
                        }
                        foreach (Form f in open)
                        {
                            if (!f.Modal || !f.Visible || f.IsDisposed || f.InvokeRequired) continue;
                            lock (seen) seen.Add(f.Text + ": " + DialogText(f));
                            if (driver != null && driver(f)) continue;
                            f.DialogResult = DialogAnswer;
                        }
                    };
                    w.Start();
                    new clsMain.MyApp().Run(new string[0]);
                    w.Stop();
                    w.Dispose();
                }
                catch (Exception ex) { error = ex; }
            });
            t.SetApartmentState(ApartmentState.STA);
            t.IsBackground = true;
            t.Start();
            if (!t.Join(timeoutMs)) throw new TimeoutException("The start did not end; dialogs: " + string.Join(" | ", seen));
            if (error != null && !(error is NullReferenceException) && !(error is ObjectDisposedException))
                throw new TargetInvocationException(error.Message, error);
            return seen;
        }

        /// <summary>Fills the program's login dialog and presses its OK button; false for another dialog.</summary>
        public static bool SignIn(Form f, string user, string password)
        {
            if (!(f is GarroNex.Login)) return false;
            Field<TextBox>(f, "textBoxUsername").Text = user;
            Field<TextBox>(f, "textBoxPassword").Text = password;
            Field<Button>(f, "buttonOK").PerformClick();
            return true;
        }

        // Closes the windows the tests left open and ends the UI thread's loop before the run ends,
        // so that none paints (and reads the database) while the runner shuts down.
        public void Dispose()
        {
            try
            {
                if (marshal != null && uiThread.IsAlive)
                    marshal.BeginInvoke((MethodInvoker)delegate
                    {
                        List<Form> open = new List<Form>();
                        foreach (Form f in Application.OpenForms) if (!f.InvokeRequired) open.Add(f);
                        foreach (Form f in open) f.Dispose();
                        Application.ExitThread();
                    });
                uiThread.Join(30000);
            }
            catch { }
        }
    }

    [CollectionDefinition("Desktop")]
    public class DesktopCollection : ICollectionFixture<DesktopFixture>
    {
    }
}
