// The import dialogs' common part (the shipped sources hold none of the eleven Import* forms):
// choose a CSV file (first row a header, fields optionally quoted), run the import, read the log.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using FileHelpers;
using GARRATO.GarroNex.BLL;

namespace GarroNex.PlugIn.ImportExportCSV
{
    /// <summary>
    /// Result of one import run: one line per added, updated, skipped or failed row.
    /// </summary>
    internal class ImportLog
    {
        public int Added, Updated, Skipped, Errors;
        public StringBuilder Text = new StringBuilder();

        public void Add(int line, string name) { Added++; Text.AppendLine("Line " + line + ": added " + name); }
        public void Update(int line, string name) { Updated++; Text.AppendLine("Line " + line + ": updated " + name); }
        public void Skip(int line, string name) { Skipped++; Text.AppendLine("Line " + line + ": " + name + " already exists, skipped"); }
        public void Error(int line, string message) { Errors++; Text.AppendLine("Line " + line + ": ERROR " + message); }
        public void Warn(int line, string message) { Text.AppendLine("Line " + line + ": warning " + message); }
        public string Summary
        {
            get { return "Added " + Added + ", updated " + Updated + ", skipped " + Skipped + ", errors " + Errors; }
        }
    }

    internal abstract class ImportForm : Form
    {
        protected TextBox txtFile;
        protected Button btnBrowse;
        protected Button btnImport;
        protected Button btnClose;
        protected TextBox txtLog;
        protected Label lblColumns;

        /// <summary>
        /// Derived import forms pass their title and FileHelpers record type here. recordType is
        /// used only to build the column list shown to the user, so it matches what is parsed only
        /// if Import reads the same type through Read&lt;T&gt;.
        /// </summary>
        protected ImportForm(string title, Type recordType)
        {
            Text = "Import " + title;
            Name = GetType().Name;
            ClientSize = new Size(560, 380);
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = false;

            Label lblFile = new Label();
            lblFile.Text = "CSV file:";
            lblFile.Location = new Point(8, 12);
            lblFile.AutoSize = true;

            txtFile = new TextBox();
            txtFile.Name = "txtFile";
            txtFile.Location = new Point(70, 8);
            txtFile.Width = 400;
            txtFile.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;

            btnBrowse = new Button();
            btnBrowse.Name = "btnBrowse";
            btnBrowse.Text = "...";
            btnBrowse.Location = new Point(478, 7);
            btnBrowse.Width = 30;
            btnBrowse.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            btnBrowse.Click += new EventHandler(btnBrowse_Click);

            lblColumns = new Label();
            lblColumns.Name = "lblColumns";
            lblColumns.Location = new Point(8, 38);
            lblColumns.Size = new Size(544, 44);
            lblColumns.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            // GetFileHeader builds the header text from the record type's field layout. It is
            // computed once, when the form is constructed.
            lblColumns.Text = "Columns in this order, first row is a header:\r\n" + new FileHelperEngine(recordType).GetFileHeader();

            txtLog = new TextBox();
            txtLog.Name = "txtLog";
            txtLog.Multiline = true;
            txtLog.ReadOnly = true;
            txtLog.ScrollBars = ScrollBars.Both;
            txtLog.WordWrap = false;
            txtLog.Location = new Point(8, 86);
            txtLog.Size = new Size(544, 250);
            // The log box is anchored on all four sides so it grows with the window, while the
            // file row stays at the top and the buttons stay at the bottom right.
            txtLog.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;

            btnImport = new Button();
            btnImport.Name = "btnImport";
            btnImport.Text = "Import";
            btnImport.Location = new Point(396, 346);
            btnImport.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnImport.Click += new EventHandler(btnImport_Click);

            btnClose = new Button();
            btnClose.Name = "btnClose";
            btnClose.Text = "Close";
            btnClose.Location = new Point(477, 346);
            btnClose.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            // Close ends ShowDialog with Cancel, and being the CancelButton it also answers the
            // Escape key. Import has no DialogResult, so the form stays open after a run and the
            // log can be read.
            btnClose.DialogResult = DialogResult.Cancel;

            Controls.AddRange(new Control[] { lblFile, txtFile, btnBrowse, lblColumns, txtLog, btnImport, btnClose });
            CancelButton = btnClose;
        }

        private void btnBrowse_Click(object sender, EventArgs e)
        {
            using (OpenFileDialog ofd = new OpenFileDialog())
            {
                ofd.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*";
                if (ofd.ShowDialog(this) == DialogResult.OK)
                    txtFile.Text = ofd.FileName;
            }
        }

        private void btnImport_Click(object sender, EventArgs e)
        {
            string file = txtFile.Text.Trim();
            // A blank or missing path puts a message in the log box and returns before any
            // ImportLog or wait cursor is set up.
            if (file == "" || !System.IO.File.Exists(file))
            {
                txtLog.Text = "Choose an existing CSV file first";
                return;
            }
            ImportLog log = new ImportLog();
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                Import(file, log);
            }
            catch (Exception ex)
            {
                // An exception that escapes Import ends the whole run, not just one row. It is
                // counted as a single error, and the lines logged before it are still shown.
                log.Text.AppendLine("Import stopped: " + Util.CrackException(ex));
                log.Errors++;
            }
            finally
            {
                // Restoring the cursor in finally means it is reset even when Import throws.
                Cursor.Current = Cursors.Default;
            }
            // The log box is filled once, after the run ends, with the summary line last, for
            // example "Added 3, updated 0, skipped 1, errors 2".
            txtLog.Text = log.Text.ToString() + log.Summary;
        }

        /// <summary>
        /// Reads every row of the file into this form's record type and imports it.
        /// </summary>
        protected abstract void Import(string file, ImportLog log);

        /// <summary>
        /// Reads the rows after the header; a row the layout can't take is logged, the rest go on.
        /// Each record comes with its line number in the file.
        /// </summary>
        protected List<KeyValuePair<int, T>> Read<T>(string file, ImportLog log) where T : class
        {
            FileHelperEngine<T> engine = new FileHelperEngine<T>();
            // This skips the header row, so the header line is never parsed as data.
            engine.Options.IgnoreFirstLines = 1;
            // With SaveAndContinue, a row that does not fit the layout is recorded in ErrorManager
            // instead of throwing, and reading goes on with the next row.
            engine.ErrorManager.ErrorMode = ErrorMode.SaveAndContinue;
            List<KeyValuePair<int, T>> l = new List<KeyValuePair<int, T>>();
            // Records are collected through AfterReadRecord so each one keeps its line number. The
            // array returned by ReadFile is not used.
            engine.AfterReadRecord += (s, ev) => l.Add(new KeyValuePair<int, T>(ev.LineNumber, ev.Record));
            engine.ReadFile(file);
            // Parse errors are logged before the caller handles any record, so their lines appear
            // in the log ahead of the lines for good rows.
            foreach (ErrorInfo err in engine.ErrorManager.Errors)
                log.Error(err.LineNumber, err.ExceptionInfo.Message);
            return l;
        }

        /// <summary>
        /// Runs one row's import; what the business layer throws is logged against the row.
        /// </summary>
        protected static void Row(int line, ImportLog log, Action a)
        {
            try
            {
                // Each row runs inside its own catch, so one failing row is logged as an error and
                // the loop moves on to the next row.
                a();
            }
            catch (Exception ex)
            {
                log.Error(line, Util.CrackException(ex));
            }
        }

        /// <summary>
        /// The ID of a named record that a column refers to; a name given but not found is logged.
        /// </summary>
        protected static Guid Lookup(string name, string what, Func<string, Guid> find, int line, ImportLog log)
        {
            // A blank name means no reference and returns Guid.Empty without logging. A name that
            // find cannot resolve also returns Guid.Empty, but it logs a warning. Callers
            // therefore get the same value in both cases.
            if (!Util.Has(name)) return Guid.Empty;
            Guid id = find(name);
            if (id == Guid.Empty)
                log.Warn(line, what + " \"" + name + "\" not found, left empty");
            return id;
        }

        /// <summary>
        /// Imports name (and description) rows into one of the editable pick lists: an empty name is
        /// an error, a name already in the list is skipped, each new item is saved with the list.
        /// </summary>
        protected void ImportNamedList<TColl, TItem>(string file, ImportLog log, Func<TColl> fetch, Func<TColl, TItem> add,
            Func<TItem, string> name, Action<TItem, FHNameDescription> set)
            where TColl : CSLA.BusinessCollectionBase
            where TItem : CSLA.BusinessBase
        {
            foreach (KeyValuePair<int, FHNameDescription> kv in Read<FHNameDescription>(file, log))
            {
                int line = kv.Key;
                FHNameDescription r = kv.Value;
                Row(line, log, delegate
                {
                    if (!Util.Has(r.Name))
                    {
                        log.Error(line, "Name is empty");
                        return;
                    }
                    // fetch is called again for every row. Each row is therefore compared with the
                    // list as fetch returns it at that point, after the saves made for earlier
                    // rows.
                    TColl coll = fetch();
                    foreach (TItem existing in (IEnumerable)coll)
                    {
                        // The match ignores case under the current culture, so "high" is skipped
                        // when "High" exists. Names are not trimmed, so " High" would be treated
                        // as a new name.
                        if (string.Equals(name(existing), r.Name, StringComparison.CurrentCultureIgnoreCase))
                        {
                            log.Skip(line, r.Name);
                            return;
                        }
                    }
                    // add supplies the new item for this collection, and set copies the row's name
                    // and description onto it.
                    TItem item = add(coll);
                    set(item, r);
                    // When the item breaks any rule, the broken rules are logged as this row's
                    // error and Save is not reached for it.
                    if (!item.IsValid)
                    {
                        log.Error(line, r.Name + ": " + item.GetBrokenRulesString());
                        return;
                    }
                    // The whole collection is saved once per added row. If Save throws, Row
                    // catches it and logs it against this line, and no added entry is written.
                    coll.Save();
                    log.Add(line, r.Name);
                });
            }
        }
    }
}
