// Stand-in for the Infragistics.Win.UltraWinScrollBar namespace (imported by the program; no member of it is called).
namespace Infragistics.Win.UltraWinScrollBar
{
    /// <summary>A scroll bar (the program only imports the namespace).</summary>
    public class UltraScrollBar : System.Windows.Forms.HScrollBar
    {
    }
}
