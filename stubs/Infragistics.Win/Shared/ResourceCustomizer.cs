// Stand-in for Infragistics.Shared.ResourceCustomizer: holds the replacement texts a program sets
// for the controls' built-in strings (prompts, dialog texts), keyed by resource name. Written from
// its callers; the controls ask GetCustomizedString before using a text of their own.
using System.Collections.Generic;

namespace Infragistics.Shared
{
    public class ResourceCustomizer
    {
        readonly Dictionary<string, string> strings = new Dictionary<string, string>();
        public void SetCustomizedString(string name, string value) { if (name != null) strings[name] = value; }
        public string GetCustomizedString(string name) { string v; return name != null && strings.TryGetValue(name, out v) ? v : null; }
        public void ResetCustomizedString(string name) { if (name != null) strings.Remove(name); }
        public void ResetAllCustomizedStrings() { strings.Clear(); }
    }
}

namespace Infragistics.Win.UltraWinGrid
{
    /// <summary>The grid's customizable strings.</summary>
    public static class Resources
    {
        public static Infragistics.Shared.ResourceCustomizer Customizer { get; } = new Infragistics.Shared.ResourceCustomizer();
    }
}
