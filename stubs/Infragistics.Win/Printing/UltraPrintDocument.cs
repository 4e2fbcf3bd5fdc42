// Stand-in for the Infragistics.Win.Printing namespace (imported by the program's forms; no member of it is called).
namespace Infragistics.Win.Printing
{
    /// <summary>A print document (the program only imports the namespace).</summary>
    public class UltraPrintDocument : System.Drawing.Printing.PrintDocument
    {
    }
}
