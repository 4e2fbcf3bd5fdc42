// Stand-in for Telerik.Web.UI (written from its callers in ASP): date and time pickers over a text input.
using System;
using System.Collections.Specialized;
using System.Globalization;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Telerik.Web.UI
{
    /// <summary>
    /// Date, date-and-time and time pickers hold the date in a nullable field, save it as ticks in
    /// view state, and render a single text input named by the UniqueID. On post back the text is
    /// parsed first with the DateInput format (else the culture's default pattern), then loosely in
    /// the current culture. Unparsable or out-of-range text keeps the old date, and empty text
    /// clears it. A change raises SelectedDateChanged with the old and new dates.
    /// </summary>
    public class SelectedDateChangedEventArgs : EventArgs
    {
        public SelectedDateChangedEventArgs(DateTime? oldDate, DateTime? newDate) { OldDate = oldDate; NewDate = newDate; }
        public DateTime? OldDate { get; private set; }
        public DateTime? NewDate { get; private set; }
    }

    public delegate void SelectedDateChangedEventHandler(object sender, SelectedDateChangedEventArgs e);

    public class DateInputSettings
    {
        readonly RadDatePicker owner;
        public DateInputSettings() { }
        internal DateInputSettings(RadDatePicker owner) { this.owner = owner; }
        /// <summary>The date of the picker this input belongs to.</summary>
        public object DbSelectedDate
        {
            get { return owner != null ? owner.DbSelectedDate : null; }
            set { if (owner != null) owner.DbSelectedDate = value; }
        }
        public string DateFormat { get; set; }
        public string DisplayDateFormat { get; set; }
        public string EmptyMessage { get; set; }
        public bool ReadOnly { get; set; }
        public Unit Width { get; set; }
        public string CssClass { get; set; }
    }

    /// <summary>A text input holding the date; the posted text is parsed in the current culture.</summary>
    public class RadDatePicker : RadWebControl, IPostBackDataHandler
    {
        DateTime? selected;
        bool changed;
        DateTime? old;
        RadCalendar calendar;
        RadTimeView timeView;

        public RadDatePicker() : base(HtmlTextWriterTag.Span) { MinDate = new DateTime(1980, 1, 1); MaxDate = new DateTime(2099, 12, 31); }

        public DateTime? SelectedDate
        {
            get { return selected; }
            set { selected = value; }
        }

        /// <summary>Accepts a DateTime, a nullable one, DBNull or Nothing; a date outside Min/Max is taken as empty.</summary>
        public object DbSelectedDate
        {
            get { return selected.HasValue ? (object)selected.Value : null; }
            set
            {
                if (value == null || value is DBNull) { selected = null; return; }
                DateTime d;
                if (value is DateTime) d = (DateTime)value;
                else if (!DateTime.TryParse(Convert.ToString(value), out d)) { selected = null; return; }
                selected = (d < MinDate || d > MaxDate) ? (DateTime?)null : d;
            }
        }

        public DateTime MinDate { get; set; }
        public DateTime MaxDate { get; set; }
        public bool AutoPostBack { get; set; }
        public bool CausesValidation { get; set; }
        public string ValidationGroup { get; set; }
        public bool ShowPopupOnFocus { get; set; }
        public string SharedCalendarID { get; set; }
        public string SharedTimeViewID { get; set; }
        public RadCalendar SharedCalendar { get; set; }
        public RadTimeView SharedTimeView { get; set; }
        public bool EnableTyping { get; set; } = true;
        public DateInputSettings DateInput { get { return dateInput ?? (dateInput = new DateInputSettings(this)); } }
        DateInputSettings dateInput;
        public RadCalendar Calendar { get { return calendar ?? (calendar = new RadCalendar()); } }
        public RadTimeView TimeView { get { return timeView ?? (timeView = new RadTimeView()); } }
        public bool IsEmpty { get { return !selected.HasValue; } }
        public event SelectedDateChangedEventHandler SelectedDateChanged;

        public void Clear() { selected = null; }

        protected virtual string DefaultFormat { get { return CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern; } }

        protected string Format
        {
            get { return !string.IsNullOrEmpty(DateInput.DateFormat) ? DateInput.DateFormat : (!string.IsNullOrEmpty(DateInput.DisplayDateFormat) ? DateInput.DisplayDateFormat : DefaultFormat); }
        }

        protected override object SaveViewState()
        {
            return new Pair(base.SaveViewState(), selected.HasValue ? (object)selected.Value.Ticks : null);
        }

        protected override void LoadViewState(object savedState)
        {
            Pair p = (Pair)savedState;
            base.LoadViewState(p.First);
            selected = p.Second == null ? (DateTime?)null : new DateTime((long)p.Second);
        }

        public bool LoadPostData(string postDataKey, NameValueCollection postCollection)
        {
            string posted = postCollection[UniqueID];
            if (posted == null) return false;
            old = selected;
            posted = posted.Trim();
            DateTime d;
            DateTime? now;
            if (posted.Length == 0) now = null;
            else if (DateTime.TryParseExact(posted, Format, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, out d)
                  || DateTime.TryParse(posted, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, out d)) now = d;
            else now = selected;
            if (now.HasValue && (now.Value < MinDate || now.Value > MaxDate)) now = selected;
            changed = !Equals(now, selected);
            selected = now;
            return changed;
        }

        public void RaisePostDataChangedEvent()
        {
            if (SelectedDateChanged != null) SelectedDateChanged(this, new SelectedDateChangedEventArgs(old, selected));
        }

        /// <summary>
        /// Renders only a plain text input, unlike Telerik's RadDatePicker, which also renders a
        /// popup button and a calendar.
        /// </summary>
        protected override void RenderContents(HtmlTextWriter w)
        {
            w.AddAttribute(HtmlTextWriterAttribute.Type, "text");
            w.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID);
            w.AddAttribute(HtmlTextWriterAttribute.Id, ClientID + "_dateInput");
            w.AddAttribute(HtmlTextWriterAttribute.Value, selected.HasValue ? selected.Value.ToString(Format, CultureInfo.CurrentCulture) : "");
            if (!string.IsNullOrEmpty(DateInput.EmptyMessage)) w.AddAttribute("placeholder", DateInput.EmptyMessage);
            if (!Enabled) w.AddAttribute(HtmlTextWriterAttribute.Disabled, "disabled");
            if (DateInput.ReadOnly || !EnableTyping) w.AddAttribute(HtmlTextWriterAttribute.ReadOnly, "readonly");
            if (!Width.IsEmpty) w.AddStyleAttribute(HtmlTextWriterStyle.Width, Width.ToString());
            if (AutoPostBack && Page != null) w.AddAttribute(HtmlTextWriterAttribute.Onchange, Page.ClientScript.GetPostBackEventReference(this, ""));
            w.RenderBeginTag(HtmlTextWriterTag.Input);
            w.RenderEndTag();
        }

        protected override void AddAttributesToRender(HtmlTextWriter w)
        {
            if (ID != null) w.AddAttribute(HtmlTextWriterAttribute.Id, ClientID);
            if (!string.IsNullOrEmpty(CssClass)) w.AddAttribute(HtmlTextWriterAttribute.Class, CssClass);
        }
    }


    public class RadDateTimePicker : RadDatePicker
    {
        protected override string DefaultFormat
        {
            get { var f = CultureInfo.CurrentCulture.DateTimeFormat; return f.ShortDatePattern + " " + f.ShortTimePattern; }
        }
    }

    public class RadTimePicker : RadDateTimePicker
    {
        protected override string DefaultFormat { get { return CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern; } }
    }

    /// <summary>The time list a picker shares; it keeps its settings and renders nothing of its own.</summary>
    public class RadTimeView : RadWebControl
    {
        public TimeSpan StartTime { get; set; }
        public TimeSpan EndTime { get; set; } = new TimeSpan(23, 59, 59);
        public TimeSpan Interval { get; set; } = new TimeSpan(1, 0, 0);
        public int Columns { get; set; } = 3;
        public bool ShowHeader { get; set; } = true;
        public string HeaderText { get; set; }
        public string TimeFormat { get; set; }
        public string Culture { get; set; }
        protected override void Render(HtmlTextWriter writer) { }
    }

    /// <summary>The calendar a picker shares; it keeps its settings and renders nothing of its own.</summary>
    public class RadCalendar : RadWebControl
    {
        public bool ShowRowHeaders { get; set; } = true;
        public bool ShowColumnHeaders { get; set; } = true;
        public bool EnableMultiSelect { get; set; }
        public bool UseColumnHeadersAsSelectors { get; set; }
        public bool UseRowHeadersAsSelectors { get; set; }
        public bool ShowOtherMonthsDays { get; set; } = true;
        public bool EnableNavigation { get; set; } = true;
        public bool EnableMonthYearFastNavigation { get; set; } = true;
        public FirstDayOfWeek FirstDayOfWeek { get; set; }
        public DateTime FocusedDate { get; set; }
        public DateTime RangeMinDate { get; set; }
        public DateTime RangeMaxDate { get; set; }
        public string TitleFormat { get; set; }
        public DayNameFormat DayNameFormat { get; set; }
        protected override void Render(HtmlTextWriter writer) { }
    }
}
