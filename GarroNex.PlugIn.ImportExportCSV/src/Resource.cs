// The plug-in's icons (the shipped sources hold no resource file): blank placeholders.
using System.Drawing;

namespace GarroNex.PlugIn.ImportExportCSV
{
    internal class Resource
    {
        private static Image mImportExportCSV16;
        private static Image mImportExportCSV32;

        internal static Image ImportExportCSV16
        {
            get { return mImportExportCSV16 ?? (mImportExportCSV16 = new Bitmap(16, 16)); }
        }

        internal static Image ImportExportCSV32
        {
            get { return mImportExportCSV32 ?? (mImportExportCSV32 = new Bitmap(32, 32)); }
        }
    }
}
