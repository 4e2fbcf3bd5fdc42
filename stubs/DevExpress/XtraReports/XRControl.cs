// A stand-in for DevExpress XtraReports' report controls and bands, written from the project's callers.
// Controls hold the settings a layout stores (name, text, size, bound field); bands hold controls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;

namespace DevExpress.XtraReports.UI
{
    public enum BandKind
    {
        None, TopMargin, ReportHeader, PageHeader, GroupHeader, Detail, DetailReport,
        GroupFooter, ReportFooter, PageFooter, BottomMargin
    }

    public class XRControl : Component
    {
        private XRControlCollection controls;
        private string text = "";

        public XRControl()
        {
            controls = new XRControlCollection(this);
        }

        public string Name { get; set; }

        public virtual string Text
        {
            get { return text; }
            set { text = value ?? ""; }
        }

        public int Left { get; set; }
        public int Top { get; set; }
        public int Width { get; set; }
        public virtual int Height { get; set; }
        /// <summary>
        /// Font and both colors are plain stored values in this stub, null or empty until set,
        /// whereas in XtraReports a control that does not set them takes them from its parent.
        /// </summary>
        public Font Font { get; set; }
        public Color ForeColor { get; set; }
        public Color BackColor { get; set; }
        public bool Visible { get; set; } = true;

        /// <summary>Field of the data source shown by this control ("" = shows Text).</summary>
        public string DataField { get; set; } = "";

        public XRControl Parent { get; internal set; }

        public XRControlCollection Controls { get { return controls; } }

        public XtraReport RootReport
        {
            get
            {
                XRControl c = this;
                while (c.Parent != null) c = c.Parent;
                return c as XtraReport;
            }
        }
    }

    public class XRControlCollection : IEnumerable
    {
        private readonly XRControl owner;
        private readonly List<XRControl> items = new List<XRControl>();

        internal XRControlCollection(XRControl owner) { this.owner = owner; }

        public int Count { get { return items.Count; } }
        public XRControl this[int index] { get { return items[index]; } }

        public XRControl this[string name]
        {
            get { return items.Find(c => c.Name == name); }
        }

        public int Add(XRControl c)
        {
            if (c.Parent != null && c.Parent != owner) c.Parent.Controls.Remove(c);
            c.Parent = owner;
            items.Add(c);
            return items.Count - 1;
        }

        public void AddRange(XRControl[] controls)
        {
            foreach (XRControl c in controls) Add(c);
        }

        public void Remove(XRControl c)
        {
            if (items.Remove(c)) c.Parent = null;
        }

        public void Clear()
        {
            foreach (XRControl c in items) c.Parent = null;
            items.Clear();
        }

        internal List<XRControl> List { get { return items; } }

        public IEnumerator GetEnumerator() { return items.ToArray().GetEnumerator(); }
    }

    /// <summary>
    /// These controls add nothing to XRControl here, so what the library's classes do beyond it,
    /// such as a label growing to fit its text or page info showing page numbers, is absent.
    /// </summary>
    public class XRLabel : XRControl { }
    public class XRPageInfo : XRControl { }
    public class XRLine : XRControl { }
    public class XRPanel : XRControl { }

    public abstract class Band : XRControl
    {
        public abstract BandKind BandKind { get; }
    }

    public class TopMarginBand : Band { public override BandKind BandKind { get { return BandKind.TopMargin; } } }
    public class BottomMarginBand : Band { public override BandKind BandKind { get { return BandKind.BottomMargin; } } }
    public class ReportHeaderBand : Band { public override BandKind BandKind { get { return BandKind.ReportHeader; } } }
    public class ReportFooterBand : Band { public override BandKind BandKind { get { return BandKind.ReportFooter; } } }
    public class PageHeaderBand : Band { public override BandKind BandKind { get { return BandKind.PageHeader; } } }
    public class PageFooterBand : Band { public override BandKind BandKind { get { return BandKind.PageFooter; } } }
    public class GroupHeaderBand : Band { public override BandKind BandKind { get { return BandKind.GroupHeader; } } }
    public class GroupFooterBand : Band { public override BandKind BandKind { get { return BandKind.GroupFooter; } } }
    public class DetailBand : Band { public override BandKind BandKind { get { return BandKind.Detail; } } }

    /// <summary>The bands of a report (or detail report): the Band children of its Controls.</summary>
    public class BandCollection : IEnumerable
    {
        private readonly XtraReportBase owner;

        internal BandCollection(XtraReportBase owner) { this.owner = owner; }

        private List<Band> Bands
        {
            get
            {
                List<Band> l = new List<Band>();
                foreach (XRControl c in owner.Controls.List)
                    if (c is Band) l.Add((Band)c);
                return l;
            }
        }

        public int Count { get { return Bands.Count; } }
        public Band this[int index] { get { return Bands[index]; } }

        public Band this[BandKind kind]
        {
            get { return Bands.Find(b => b.BandKind == kind); }
        }

        public Band this[string name]
        {
            get { return Bands.Find(b => b.Name == name); }
        }

        public int Add(Band band)
        {
            owner.Controls.Add(band);
            return Bands.IndexOf(band);
        }

        public void Remove(Band band) { owner.Controls.Remove(band); }

        public IEnumerator GetEnumerator() { return Bands.GetEnumerator(); }
    }
}
