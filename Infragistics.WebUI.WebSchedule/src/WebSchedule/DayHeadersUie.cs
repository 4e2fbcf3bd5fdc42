namespace Infragistics.WebUI.WebSchedule
{
	using Infragistics.WebUI.Shared;
	using Infragistics.WebUI.Shared.Render;
	using System.Web;
	using System.Web.UI;

    /// <summary>
    /// Represents a UIE that renders the row of day headers.
    /// </summary>
    internal class DayHeadersUie : Infragistics.WebUI.WebSchedule.DayViewUieBase
    {
        #region DayHeadersUie constructor

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="context">Information about the current day view.</param>
        /// <param name="visibleDays">Number of visible days.</param>
        /// <param name="node">Node in a UI element hierarchy.</param>
        public DayHeadersUie(
			DayViewRenderContext context, 
			int visibleDays, 
			out IUIHierarchyNode node) 
			: base(context, visibleDays, out node)
        {
			IUIHierarchyNode childNode;

			IUIHierarchyBuilder nodeBuilder = this.Implementation.GetHierarchyBuilder();
			for (int day = 0; day < visibleDays; day++)
			{
				Infragistics.WebUI.WebSchedule.DayHeaderUie uie = new Infragistics.WebUI.WebSchedule.DayHeaderUie(
					context,
					this.Context.VisibleDays[day],
					out childNode);
				uie.Index = day;
 
				if (day > 0 && day + 1 == visibleDays && 
					!this.Context.IsFullHeight)
				{
					uie.ExtraTD = true;
				}

				if (this.Context.VisibleDays[day].Value.Year == this.Context.View.WebScheduleInfo.TimeZoneToday.Value.Year &&
					this.Context.VisibleDays[day].Value.DayOfYear == this.Context.View.WebScheduleInfo.TimeZoneToday.DayOfYear)
					uie.IsToday = true;

				nodeBuilder.AppendChild(node, childNode);
			}
        }

        #endregion // DayHeadersUie constructor
    }
}
