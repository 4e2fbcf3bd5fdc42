namespace GarroNex
{
    /// <summary>
    /// Command handler of the second report editor (ReportEditor2). Like SaveCommandHandler it
    /// takes the designer's own save and close commands, so that the report is stored in the
    /// database by the editor's toolbar and never written to a file.
    /// </summary>
    public class SaveCommandHandler2 : SaveCommandHandler
    {
        public SaveCommandHandler2(DevExpress.XtraReports.UserDesigner.XRDesignPanel panel)
            : base(panel)
        {
        }
    }
}
