// Stand-in for Infragistics.Win.UltraWinToolTip.UltraToolTipManager over a WinForms ToolTip,
// written from its callers.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolTip
{
    public class UltraToolTipInfo
    {
        public UltraToolTipInfo() { }
        public UltraToolTipInfo(string text, ToolTipImage image, string title, DefaultableBoolean enabled) { ToolTipText = text; ToolTipTitle = title; Enabled = enabled; }
        public string ToolTipText { get; set; }
        public string ToolTipTitle { get; set; }
        public string ToolTipTextFormatted { get; set; }
        public DefaultableBoolean Enabled { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
    }
    public enum ToolTipImage { Default, None, Error, Info, Warning }

    [ToolboxItem(true)]
    public class UltraToolTipManager : Component
    {
        readonly ToolTip tip = new ToolTip();
        readonly Dictionary<Control, UltraToolTipInfo> infos = new Dictionary<Control, UltraToolTipInfo>();
        public UltraToolTipManager() { }
        public UltraToolTipManager(IContainer container) : this() { if (container != null) container.Add(this); }

        public Control ContainingControl { get; set; }
        public ToolTipDisplayStyle DisplayStyle { get; set; }
        public int InitialDelay { get { return tip.InitialDelay; } set { tip.InitialDelay = value; } }
        public int AutoPopDelay { get { return tip.AutoPopDelay; } set { tip.AutoPopDelay = value; } }
        public bool Enabled { get { return tip.Active; } set { tip.Active = value; } }
        public Appearance Appearance { get; set; } = new Appearance();

        public UltraToolTipInfo GetUltraToolTip(Control c)
        {
            UltraToolTipInfo i;
            // Unlike Infragistics, text set on the returned object reaches the tooltip only at the
            // next Get or SetUltraToolTip for that control.
            if (!infos.TryGetValue(c, out i)) { i = new UltraToolTipInfo(); infos[c] = i; }
            tip.SetToolTip(c, i.ToolTipText);
            return i;
        }
        public void SetUltraToolTip(Control c, UltraToolTipInfo info) { infos[c] = info; Refresh(c); }
        /// <summary>
        /// The title is one value on the shared ToolTip, so the last control refreshed sets it for
        /// all.
        /// </summary>
        void Refresh(Control c) { UltraToolTipInfo i = infos[c]; tip.ToolTipTitle = i.ToolTipTitle ?? string.Empty; tip.SetToolTip(c, i.Enabled == DefaultableBoolean.False ? null : i.ToolTipText); }
        public void ShowToolTip(Control c) { UltraToolTipInfo i; if (infos.TryGetValue(c, out i)) { tip.ToolTipTitle = i.ToolTipTitle ?? string.Empty; tip.Show(i.ToolTipText ?? string.Empty, c, 0, c.Height); } }
        public void ShowToolTip(Control c, Point screenPoint) { UltraToolTipInfo i; if (infos.TryGetValue(c, out i)) tip.Show(i.ToolTipText ?? string.Empty, c, c.PointToClient(screenPoint)); }
        public void HideToolTip() { foreach (Control c in infos.Keys) tip.Hide(c); }
        protected override void Dispose(bool disposing) { if (disposing) tip.Dispose(); base.Dispose(disposing); }
    }
}
