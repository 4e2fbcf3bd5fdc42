// Stand-ins for the Infragistics.Win.Misc controls over the standard WinForms controls: UltraLabel
// (Label), UltraButton and UltraDropDownButton (Button), UltraDesktopAlert (a small popup window).
// Written from their callers.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    public enum SplitButtonDisplayStyle { Default, Split, DropDownButtonOnly }
    public enum AnimationStyle { Default, None, Fade, Scroll, Random }
    public enum MultipleWindowDisplayStyle { Default, Tiled, Cascade, Stacked }

    static class AppearanceApplier
    {
        internal static void Apply(Control c, Appearance a, Action<Image> setImage, Action<ContentAlignment> setAlign)
        {
            if (a == null) return;
            if (!a.BackColor.IsEmpty) c.BackColor = a.BackColor;
            if (!a.ForeColor.IsEmpty) c.ForeColor = c.Enabled || a.ForeColorDisabled.IsEmpty ? a.ForeColor : a.ForeColorDisabled;
            if (!a.FontData.IsDefault) c.Font = a.FontData.Apply(c.Font);
            if (setImage != null && a.Image is Image) setImage((Image)a.Image);
            if (setAlign != null && (a.TextHAlign != HAlign.Default || a.TextVAlign != VAlign.Default)) setAlign(a.TextContentAlignment);
        }
    }

    [ToolboxItem(true)]
    public class UltraLabel : Label
    {
        Appearance appearance, hotTrack;
        public UltraLabel() { AutoSize = false; }

        public Appearance Appearance
        {
            get { if (appearance == null) { appearance = new Appearance(); appearance.PropertyChanged += (s, e) => ApplyAppearance(); } return appearance; }
            set { appearance = value; if (value != null) value.PropertyChanged += (s, e) => ApplyAppearance(); ApplyAppearance(); }
        }
        /// <summary>
        /// HotTrackAppearance is kept but never applied in this stub, unlike Infragistics, which
        /// shows it while the mouse is over the label.
        /// </summary>
        public Appearance HotTrackAppearance { get { if (hotTrack == null) hotTrack = new Appearance(); return hotTrack; } set { hotTrack = value; } }
        void ApplyAppearance() { AppearanceApplier.Apply(this, appearance, i => { Image = i; ImageAlign = ContentAlignment.MiddleLeft; }, a => TextAlign = a); }

        public UIElementBorderStyle BorderStyleOuter { get; set; }
        public UIElementBorderStyle BorderStyleInner { get; set; }
        public new UIElementBorderStyle BorderStyle { get { return borderStyle; } set { borderStyle = value; base.BorderStyle = value == UIElementBorderStyle.None || value == UIElementBorderStyle.Default ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.FixedSingle; } }
        UIElementBorderStyle borderStyle;
        /// <summary>
        /// WrapText is stored without effect in this stub, so a label with AutoSize off still
        /// wraps, whereas Infragistics keeps the text on one line when WrapText is false.
        /// </summary>
        public bool WrapText { get; set; } = true;
        public Size ImageSize { get; set; }
        public Color BackColorInternal { get { return BackColor; } set { BackColor = value; } }
        public bool UseAppStyling { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public DefaultableBoolean UseHotTracking { get; set; }
        public string StyleSetName { get; set; }
        protected override void OnEnabledChanged(EventArgs e) { base.OnEnabledChanged(e); ApplyAppearance(); }
    }

    [ToolboxItem(true)]
    public class UltraButton : Button
    {
        Appearance appearance, hotTrack, pressed;
        public UltraButton() { UseVisualStyleBackColor = true; }

        public Appearance Appearance
        {
            get { if (appearance == null) { appearance = new Appearance(); appearance.PropertyChanged += (s, e) => ApplyAppearance(); } return appearance; }
            set { appearance = value; if (value != null) value.PropertyChanged += (s, e) => ApplyAppearance(); ApplyAppearance(); }
        }
        public Appearance HotTrackAppearance { get { if (hotTrack == null) hotTrack = new Appearance(); return hotTrack; } set { hotTrack = value; } }
        public Appearance PressedAppearance { get { if (pressed == null) pressed = new Appearance(); return pressed; } set { pressed = value; } }
        /// <summary>
        /// Only Appearance reaches the button: HotTrackAppearance and PressedAppearance are kept
        /// but never applied in this stub, while Infragistics shows them on hover and while the
        /// button is pressed.
        /// </summary>
        protected virtual void ApplyAppearance()
        {
            AppearanceApplier.Apply(this, appearance, i => { Image = i; if (!string.IsNullOrEmpty(Text)) { ImageAlign = appearance.ImageHAlign == HAlign.Right ? ContentAlignment.MiddleRight : appearance.ImageHAlign == HAlign.Center ? ContentAlignment.MiddleCenter : ContentAlignment.MiddleLeft; TextImageRelation = TextImageRelation.ImageBeforeText; } }, a => TextAlign = a);
        }

        /// <summary>
        /// ButtonStyle, ShowFocusRect and ShowOutline are stored without effect in this stub, so
        /// the standard Button still draws its own style and focus cue.
        /// </summary>
        public UIElementButtonStyle ButtonStyle { get; set; }
        public bool ShowFocusRect { get; set; } = true;
        public bool ShowOutline { get; set; } = true;
        public Size ImageSize { get; set; }
        public bool WrapText { get; set; } = true;
        public bool UseAppStyling { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public DefaultableBoolean UseHotTracking { get; set; }
        public string StyleSetName { get; set; }
        public bool AcceptsFocus { get { return GetStyle(ControlStyles.Selectable); } set { SetStyle(ControlStyles.Selectable, value); } }
        protected override void OnEnabledChanged(EventArgs e) { base.OnEnabledChanged(e); ApplyAppearance(); }
    }

    /// <summary>A button that shows a popup from its PopupItemProvider (a toolbars manager) by key.</summary>
    [ToolboxItem(true)]
    public class UltraDropDownButton : UltraButton
    {
        public object PopupItemProvider { get; set; }
        public string PopupItemKey { get; set; }
        public object PopupItem { get; set; }
        public DefaultableBoolean RightAlignPopup { get; set; }
        public SplitButtonDisplayStyle Style { get; set; }
        public event CancelEventHandler DroppingDown;
        public event EventHandler ClosedUp;

        const int ArrowWidth = 16;

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            int x = Width - ArrowWidth + 4, y = Height / 2 - 2;
            e.Graphics.FillPolygon(SystemBrushes.ControlText, new[] { new Point(x, y), new Point(x + 7, y), new Point(x + 3, y + 4) });
            if (Style == SplitButtonDisplayStyle.Split || Style == SplitButtonDisplayStyle.Default)
                e.Graphics.DrawLine(SystemPens.ControlDark, Width - ArrowWidth, 4, Width - ArrowWidth, Height - 5);
        }

        protected override void OnMouseUp(MouseEventArgs mevent)
        {
            bool onArrow = mevent.X >= Width - ArrowWidth;
            if (mevent.Button == MouseButtons.Left && (Style == SplitButtonDisplayStyle.DropDownButtonOnly || onArrow)) { DropDown(); return; }
            base.OnMouseUp(mevent);
        }

        protected override void OnClick(EventArgs e)
        {
            if (Style == SplitButtonDisplayStyle.DropDownButtonOnly) return;
            base.OnClick(e);
        }

        /// <summary>Shows the popup: PopupItem when it is a control or menu, else the provider's tool by key.</summary>
        public void DropDown()
        {
            CancelEventArgs c = new CancelEventArgs();
            if (DroppingDown != null) DroppingDown(this, c);
            if (c.Cancel) return;
            Point screen = PointToScreen(new Point(RightAlignPopup == DefaultableBoolean.True ? Width : 0, Height));
            object item = PopupItem;
            if (item == null && PopupItemProvider != null && !string.IsNullOrEmpty(PopupItemKey))
            {
                PropertyInfo tools = PopupItemProvider.GetType().GetProperty("Tools");
                object coll = tools == null ? null : tools.GetValue(PopupItemProvider, null);
                if (coll != null)
                {
                    PropertyInfo indexer = coll.GetType().GetProperty("Item", new[] { typeof(string) });
                    try { item = indexer == null ? null : indexer.GetValue(coll, new object[] { PopupItemKey }); } catch (TargetInvocationException) { item = null; }
                }
            }
            if (item is ContextMenuStrip) ((ContextMenuStrip)item).Show(screen);
            else if (item is Control)
            {
                ToolStripDropDown dd = new ToolStripDropDown();
                dd.Items.Add(new ToolStripControlHost((Control)item));
                dd.Closed += (s, e) => { if (ClosedUp != null) ClosedUp(this, EventArgs.Empty); };
                dd.Show(screen);
                return;
            }
            else if (item != null)
            {
                MethodInfo show = item.GetType().GetMethod("ShowPopup", new[] { typeof(Point) });
                if (show != null) show.Invoke(item, new object[] { screen });
            }
            // ClosedUp is raised as soon as a menu or popup has been shown, because
            // ContextMenuStrip.Show returns at once, whereas Infragistics raises it when the
            // dropdown closes. Only the hosted-control branch above waits for its Closed event.
            if (ClosedUp != null) ClosedUp(this, EventArgs.Empty);
        }
    }

    public class DesktopAlertLinkClickedEventArgs : EventArgs
    {
        public DesktopAlertLinkClickedEventArgs(UltraDesktopAlertWindowInfo info) { WindowInfo = info; }
        public UltraDesktopAlertWindowInfo WindowInfo { get; private set; }
        public bool CloseWindow { get; set; }
        public string LinkRef { get; set; }
    }
    public delegate void DesktopAlertLinkClickedHandler(object sender, DesktopAlertLinkClickedEventArgs e);

    public class UltraDesktopAlertShowWindowInfo
    {
        public UltraDesktopAlertShowWindowInfo() { }
        public UltraDesktopAlertShowWindowInfo(string caption, string text) { Caption = caption; Text = text; }
        public string Caption { get; set; }
        public string Text { get; set; }
        public string FooterText { get; set; }
        public Image Image { get; set; }
        public object Data { get; set; }
        public string Key { get; set; }
        public bool PinButtonVisible { get; set; }
        public bool Pinned { get; set; }
        public Point ScreenPosition { get; set; }
    }

    public class UltraDesktopAlertWindowInfo
    {
        internal UltraDesktopAlertWindowInfo(UltraDesktopAlertShowWindowInfo info, Form window) { Data = info.Data; Key = info.Key; Caption = info.Caption; Text = info.Text; Window = window; }
        public object Data { get; private set; }
        public string Key { get; private set; }
        public string Caption { get; private set; }
        public string Text { get; private set; }
        internal Form Window { get; private set; }
        public void Close() { if (Window != null && !Window.IsDisposed) Window.Close(); }
    }

    /// <summary>A small window in the screen's lower right corner that shows a caption and text for a while.</summary>
    [ToolboxItem(true)]
    public class UltraDesktopAlert : Component, ISupportInitialize
    {
        public UltraDesktopAlert() { AutoClose = DefaultableBoolean.True; AutoCloseDelay = 7000; }
        public UltraDesktopAlert(IContainer container) : this() { if (container != null) container.Add(this); }

        /// <summary>
        /// The animation and multiple-window styles are stored but ignored in this stub. Windows
        /// appear without animation, and every window without a ScreenPosition opens at the same
        /// lower-right spot on top of earlier ones, where Infragistics would animate them and
        /// arrange them apart.
        /// </summary>
        public AnimationStyle AnimationStyleShow { get; set; }
        public AnimationStyle AnimationStyleAutoClose { get; set; }
        public MultipleWindowDisplayStyle MultipleWindowDisplayStyle { get; set; }
        public DefaultableBoolean AutoClose { get; set; }
        public int AutoCloseDelay { get; set; }
        public bool PinButtonVisible { get; set; }
        public DefaultableBoolean AllowMove { get; set; }
        public DefaultableBoolean TreatCaptionAsLink { get; set; }
        public DefaultableBoolean TreatFooterTextAsLink { get; set; }
        public DefaultableBoolean TreatTextAsLink { get; set; } = DefaultableBoolean.True;
        public DefaultableBoolean DropDownButtonVisible { get; set; }
        public Size WindowSize { get; set; } = new Size(300, 110);
        /// <summary>
        /// These appearances and PinButtonVisible are never applied to the window in this stub.
        /// </summary>
        public Appearance Appearance { get; set; } = new Appearance();
        public Appearance CaptionAppearance { get; set; } = new Appearance();
        public Appearance TextAppearance { get; set; } = new Appearance();
        public event DesktopAlertLinkClickedHandler DesktopAlertLinkClicked;
        public event EventHandler DesktopAlertClosed;

        public void BeginInit() { }
        public void EndInit() { }

        readonly System.Collections.Generic.List<UltraDesktopAlertWindowInfo> open = new System.Collections.Generic.List<UltraDesktopAlertWindowInfo>();
        /// <summary>Whether a window shown with this key is still open.</summary>
        public bool IsOpen(string key) { return GetWindowInfo(key) != null; }
        public UltraDesktopAlertWindowInfo GetWindowInfo(string key)
        {
            open.RemoveAll(w => w.Window == null || w.Window.IsDisposed);
            return open.Find(w => w.Key == key);
        }

        public UltraDesktopAlertWindowInfo Show(string caption, string text) { return Show(new UltraDesktopAlertShowWindowInfo(caption, text)); }
        public UltraDesktopAlertWindowInfo Show(UltraDesktopAlertShowWindowInfo info)
        {
            Form f = new Form { FormBorderStyle = FormBorderStyle.FixedToolWindow, ControlBox = true, ShowInTaskbar = false, TopMost = true, StartPosition = FormStartPosition.Manual, Size = WindowSize, Text = info.Caption ?? string.Empty };
            UltraDesktopAlertWindowInfo wi = new UltraDesktopAlertWindowInfo(info, f);
            Point fixedAt = Point.Empty;
            LinkLabel l = new LinkLabel { Dock = DockStyle.Fill, Text = (info.Text ?? string.Empty) + (string.IsNullOrEmpty(info.FooterText) ? string.Empty : "\n\n" + info.FooterText), Padding = new Padding(info.Image != null ? 40 : 6, 6, 6, 6) };
            // Any click on the text area raises DesktopAlertLinkClicked, whatever the TreatAsLink
            // settings, and LinkRef stays null. In Infragistics the event is raised only for a
            // part that is treated as a link.
            l.Click += (s, e) => { DesktopAlertLinkClickedEventArgs a = new DesktopAlertLinkClickedEventArgs(wi) { CloseWindow = true }; if (DesktopAlertLinkClicked != null) DesktopAlertLinkClicked(this, a); if (a.CloseWindow) f.Close(); };
            f.Controls.Add(l);
            if (info.Image != null) f.Controls.Add(new PictureBox { Image = info.Image, Location = new Point(4, 6), Size = new Size(32, 32), SizeMode = PictureBoxSizeMode.Zoom });
            Rectangle wa = Screen.PrimaryScreen.WorkingArea;
            f.Location = info.ScreenPosition.IsEmpty ? new Point(wa.Right - f.Width - 8, wa.Bottom - f.Height - 8) : info.ScreenPosition;
            open.Add(wi);
            f.FormClosed += (s, e) => { open.Remove(wi); if (DesktopAlertClosed != null) DesktopAlertClosed(this, EventArgs.Empty); };
            if (AllowMove == DefaultableBoolean.False) f.Move += (s, e) => { if (fixedAt != Point.Empty && f.Location != fixedAt) f.Location = fixedAt; };
            if (AutoClose != DefaultableBoolean.False && AutoCloseDelay > 0 && !info.Pinned)
            {
                Timer t = new Timer { Interval = AutoCloseDelay };
                t.Tick += (s, e) => { t.Stop(); t.Dispose(); if (!f.IsDisposed) f.Close(); };
                t.Start();
            }
            f.Show();
            fixedAt = f.Location;
            return wi;
        }
    }

    public enum TextRenderingMode { Default, GDI, GDIPlus }
}
