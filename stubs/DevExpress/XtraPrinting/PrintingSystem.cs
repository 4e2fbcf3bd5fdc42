// A stand-in for DevExpress XtraPrinting's printing system and watermark, written from the project's callers.
// The printing system holds the rendered document (the report's data as plain tables) and which
// preview commands are shown.
using System.Collections.Generic;
using System.Drawing;

namespace DevExpress.XtraPrinting
{
    public enum CommandVisibility { None = 0, Menu = 1, Toolbar = 2, All = 3 }

    public enum PrintingSystemCommand
    {
        None = 0, Print = 1, PrintDirect = 2, PageSetup = 3, Find = 4, ExportFile = 5, SendFile = 6,
        ExportPdf = 7, ExportHtm = 8, ExportTxt = 9, ExportCsv = 10, ExportXls = 11, ExportRtf = 12
    }

    public class PrintingSystem : System.ComponentModel.Component
    {
        private readonly Dictionary<PrintingSystemCommand, CommandVisibility> visibility = new Dictionary<PrintingSystemCommand, CommandVisibility>();

        internal ReportDocument Document { get; set; }

        public void SetCommandVisibility(PrintingSystemCommand command, CommandVisibility visibility)
        {
            this.visibility[command] = visibility;
        }

        public CommandVisibility GetCommandVisibility(PrintingSystemCommand command)
        {
            CommandVisibility v;
            return this.visibility.TryGetValue(command, out v) ? v : CommandVisibility.All;
        }
    }
}

namespace DevExpress.XtraPrinting.Drawing
{
    public class PageWatermark
    {
        private string text = "";

        public string Text { get { return text; } set { text = value ?? ""; } }
        public Font Font { get; set; }
        public Color ForeColor { get; set; }
        public int TextTransparency { get; set; }
        public bool ShowBehind { get; set; } = true;
    }
}
