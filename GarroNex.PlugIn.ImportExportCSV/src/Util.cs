// The plug-in's shared helpers (missing from the shipped sources, written from their callers in
// ImportExportCSV.cs and the import and export code): the host's resource manager, the licensed
// mode flag, the duplicate-import options kept in the plug-in's Integration record, and the
// look-ups the imports use.
using System;
using System.Resources;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;

namespace GarroNex.PlugIn.ImportExportCSV
{
    internal static class Util
    {
        //Resource manager handed over by the host
        public static ResourceManager AyaRes;

        //Copied from the plug-in class after its licence check in Initialize
        public static bool LicensedMode;

        //The plug-in's Integration record keeps the duplicate-import options (IECSVData.XMLData)
        public static readonly Guid IntegrationID = new Guid("{46BC31D2-3132-4b43-8789-120604573A08}");
        public static Integration IEI;
        public static IECSVData Options;

        /// <summary>
        /// Makes sure the duplicate-import options are loaded before a command runs:
        /// read from the plug-in's Integration record when one exists, defaults otherwise.
        /// </summary>
        public static void DupeCheck()
        {
            if (Options != null) return;
            Options = new IECSVData();
            if (Integration.IntegrationExists(IntegrationID))
            {
                IEI = Integration.GetItem(IntegrationID);
                if (IEI.AIObject != null && IEI.AIObject.ToString() != "")
                    Options.XMLData = IEI.AIObject.ToString();
            }
            Options.IsDirty = false;
        }

        /// <summary>
        /// Lets the user choose which fields a duplicate record gets overwritten with, and keeps
        /// the choice in the plug-in's Integration record.
        /// </summary>
        public static void ShowOptionsDialog()
        {
            DupeCheck();
            using (Form f = new Form())
            {
                f.Text = "Duplicate import options";
                f.Size = new System.Drawing.Size(420, 520);
                f.StartPosition = FormStartPosition.CenterParent;
                PropertyGrid pg = new PropertyGrid();
                pg.Dock = DockStyle.Fill;
                pg.SelectedObject = Options;
                Panel p = new Panel();
                p.Dock = DockStyle.Bottom;
                p.Height = 36;
                Button ok = new Button();
                ok.Text = "OK";
                ok.DialogResult = DialogResult.OK;
                ok.Location = new System.Drawing.Point(230, 6);
                Button cancel = new Button();
                cancel.Text = "Cancel";
                cancel.DialogResult = DialogResult.Cancel;
                cancel.Location = new System.Drawing.Point(310, 6);
                p.Controls.Add(ok);
                p.Controls.Add(cancel);
                f.Controls.Add(pg);
                f.Controls.Add(p);
                f.AcceptButton = ok;
                f.CancelButton = cancel;
                string before = Options.XMLData;
                if (f.ShowDialog() != DialogResult.OK)
                {
                    Options.XMLData = before;
                    Options.IsDirty = false;
                    return;
                }
            }
            SaveOptions();
        }

        /// <summary>
        /// Stores the options in the plug-in's Integration record when they changed.
        /// </summary>
        public static void SaveOptions()
        {
            if (Options == null || !Options.IsDirty) return;
            if (IEI == null)
            {
                IEI = Integration.NewItem(IntegrationID);
                IEI.Active = true;
                IEI.Name = "ImportExport.csv";
                IEI.AppVersion = "7.6";
            }
            IEI.AIObject = Options.XMLData;
            IEI = (Integration)IEI.Save();
            Options.IsDirty = false;
        }

        /// <summary>
        /// True when a duplicate record may be overwritten with the fields the options name.
        /// </summary>
        public static bool UpdateDuplicates(bool anyFieldChosen)
        {
            return LicensedMode && Options != null && anyFieldChosen;
        }

        //Empty text counts as nothing given
        public static bool Has(string s)
        {
            return !string.IsNullOrEmpty(s);
        }

        public static string Truncate(int length, string s)
        {
            if (s == null) return "";
            return s.Length > length ? s.Substring(0, length) : s;
        }

        public static decimal ToDecimal(string s)
        {
            decimal d;
            if (!Has(s)) return 0;
            if (decimal.TryParse(s, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture, out d)) return d;
            if (decimal.TryParse(s, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, out d)) return d;
            throw new FormatException("\"" + s + "\" is not a number");
        }

        public static bool ToBool(string s)
        {
            if (!Has(s)) return false;
            switch (s.Trim().ToLowerInvariant())
            {
                case "1": case "true": case "yes": case "y": case "x":
                    return true;
            }
            return false;
        }

        /// <summary>
        /// The message of the innermost exception, which is where the business layer puts the reason.
        /// </summary>
        public static string CrackException(Exception ex)
        {
            while (ex.InnerException != null) ex = ex.InnerException;
            return ex.Message;
        }
    }
}
