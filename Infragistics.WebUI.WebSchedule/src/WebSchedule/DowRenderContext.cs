/*
 * Holds what the month view needs to draw its day-of-week header row. That covers the effective
 * first day of the week, the compressed-weekend, week-number and accessibility flags, and
 * localized day names cut to the chosen length. The constructor assigns IsAbbreviated, whose
 * setter builds the name table from the view's resolved culture, and GetDayName reads that table.
 */
using System;
using System.Web.UI.WebControls;

namespace Infragistics.WebUI.WebSchedule
{
    internal class DowRenderContext : DayOrientedScheduleViewRenderContext 
    {
		private DayNameFormat	nameBrevity;
		private DayOfWeek		firstDow;
		private bool			isCompressedWeekend;
		private string[]		dayNames;
		private bool			isAlternateMonth;
		private bool			hasWeekNumbers;
		private bool			section508Compliant;

		#region DowRenderContext_ctor
		internal DowRenderContext(WebMonthView view
            , WebScheduleInfo info
			, WebMonthViewRenderer renderer
            , StyleContext ctxt
            , DayOfWeek firstDow, bool isAlternateMonth) 
			: base(view, info, renderer, ctxt)
        {
			this.hasWeekNumbers			= view.WeekNumbersVisible;
			this.isCompressedWeekend	= (view.WeekendDisplayFormat == WeekendDisplayFormat.Compressed);
            // With a compressed weekend, a Sunday start is moved to Monday; any other first day is
            // kept as passed.
            this.firstDow				= ((this.isCompressedWeekend && (firstDow == DayOfWeek.Sunday))
											? DayOfWeek.Monday
											: firstDow);
            this.IsAbbreviated			= view.DayOfWeekHeaderFormat;
            this.isAlternateMonth		= isAlternateMonth;

			this.section508Compliant	= view.Section508Compliant;
        }
		#endregion //DowRenderContext_ctor

		#region HasWeekNumbers
		internal bool HasWeekNumbers
        {
            get { return this.hasWeekNumbers; }
        }
		#endregion //HasWeekNumbers

		#region IsCompressedWeekend
		internal bool IsCompressedWeekend
        {
            get { return this.isCompressedWeekend; }
        }
		#endregion //IsCompressedWeekend

		#region IsAlternate
		internal bool IsAlternate
        {
            get { return this.isAlternateMonth; }
        }
		#endregion //IsAlternate

		#region FirstDayOfWeek
		internal DayOfWeek FirstDayOfWeek
        {
            get { return this.firstDow; }
        }
		#endregion //FirstDayOfWeek

		#region IsAbbreviated
		internal DayNameFormat IsAbbreviated
        {
            get { return this.nameBrevity; }
            set
            {
                // Always localize the day names.
                dayNames = View.CultureInfoResolved.DateTimeFormat.DayNames;

                // The length comes from the enum value: FirstLetter (2) keeps 1 character and
                // FirstTwoLetters (3) keeps 2. Short switches to the culture's abbreviated names,
                // and any other format keeps the full names.
                if (value == DayNameFormat.FirstLetter || value == DayNameFormat.FirstTwoLetters)
                {
                    int length = (int)value - 1;
                    string[] temp = new string[7];
                    for (int i = 0; i < 7; i++)
                        temp[i] = dayNames[i].Substring(0, length);
                    dayNames = temp;
                }
                else if (value == DayNameFormat.Short)
                    dayNames = View.CultureInfoResolved.DateTimeFormat.AbbreviatedDayNames;

                this.nameBrevity = value;
            }
        }
		#endregion //IsAbbreviated

		#region GetDayName

		internal string GetDayName(DayOfWeek dow)
        {
            int day = (int)dow;

            // Values cast into DayOfWeek outside 0 to 6 return empty instead of indexing past the
            // seven names.
            if (day < 0 || day >= 7)
                return String.Empty;

            // With a compressed weekend, Saturday's slot carries both names joined by a slash,
            // such as Sat/Sun for short English names. Sunday returns empty, so it gets no header
            // of its own.
            if ((day == 0 || day == 6) && this.isCompressedWeekend)
            {
                if (day == 6)
                    return String.Format("{0}/{1}", this.dayNames[6],this.dayNames[0]);
                return String.Empty;
            }

            return this.dayNames[day];
        }

		#endregion //GetDayName

		#region Section508Compliant

		internal bool Section508Compliant
		{
			get
			{
				return this.section508Compliant;
			}
		}

		#endregion // Section508Compliant
	}
}
