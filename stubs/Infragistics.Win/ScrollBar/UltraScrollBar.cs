// Stand-in for the Infragistics.Win.UltraWinScrollBar namespace, written from its callers.
namespace Infragistics.Win.UltraWinScrollBar
{
    /// <summary>A scroll bar (the program only imports the namespace).</summary>
    public class UltraScrollBar : System.Windows.Forms.HScrollBar
    {
    }

    public enum ScrollBarViewStyle { Default, Standard, Office2007, Office2010, Office2013, Windows7, WindowsVista, XP }

    /// <summary>How a control draws its scroll bars (the grid's DisplayLayout.ScrollBarLook).</summary>
    public class ScrollBarLook
    {
        public ScrollBarViewStyle ViewStyle { get; set; }
    }
}
