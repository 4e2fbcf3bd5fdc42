/*
 * Builds and renders the all-day event section of the day view. The constructor appends one
 * AllDayEventAreaUie child per visible day. Render either writes those children as one plain row
 * or, when multi-day event banners are enabled, lays each activity out as a cell spanning its
 * days. GetAppInfo supplies the row count for that layout, and DayViewFrameUie also reads it to
 * size the time-slot label cell. GetTasksLayouted assigns each activity a banner row and day span,
 * then flags previous/next arrows for activities that reach past the visible range.
 */
namespace Infragistics.WebUI.WebSchedule
{
    using Infragistics.WebUI.Shared;
    using Infragistics.WebUI.Shared.Render;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Web;
    using System.Web.UI;
    using System.Web.UI.WebControls;

    /// <summary>
    /// Represents a UIE that renders the all-day event section.
    /// </summary>
    internal class AllDayEventSectionUie : Infragistics.WebUI.WebSchedule.DayViewUieBase
    {
        #region AllDayEventSectionUie constructor

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="context">Information about the current day view.</param>
        /// <param name="target">Target object of the UIE.</param>
        /// <param name="node">Node in a UI element hierarchy.</param>
        public AllDayEventSectionUie(
			DayViewRenderContext context, 
			object target, 
			out IUIHierarchyNode node) : base(context, target, out node)
        {
			IUIHierarchyNode childNode;

			IUIHierarchyBuilder nodeBuilder = this.Implementation.GetHierarchyBuilder();
			for (int day = 0; day < context.VisibleDays.Length; day++)
			{
				Infragistics.WebUI.WebSchedule.AllDayEventAreaUie uie = new Infragistics.WebUI.WebSchedule.AllDayEventAreaUie(
					context,
					day,
					out childNode);
 
				// Only the last area of a view with two or more days is flagged, and only when the
				// view is not full height; a single-day view never gets the flag. DayHeadersUie
				// flags the last day header by the same rule.
				if (day > 0 && day + 1 == context.VisibleDays.Length && 
					!this.Context.IsFullHeight)
				{
					uie.ExtraTD = true;
				}

				// Children are appended in day order, so a child's position equals its index into
				// VisibleDays; GetTasksLayouted relies on this when it counts days while walking
				// the children.
				nodeBuilder.AppendChild(node, childNode);
			}
        }

        #endregion // AllDayEventSectionUie constructor

        #region Methods Overrides

        #region Render

        /// <summary>
        /// Renders the UIE.
        /// </summary>
        /// <param name="sink">Output stream associated with the HTML TextWriter class that renders HTML content on the client.</param>
        public override void Render(HtmlTextWriter sink)
        {
			WebScheduleInfo webScheduleInfo = this.Context.WebScheduleInfo;

			if (webScheduleInfo.EnableMultiDayEventBanner)
			{
				Infragistics.WebUI.WebSchedule.AppointmentsInfo appInfo = this.GetAppInfo();

				// No rendered day holds any activity, so the section falls back to the same single
				// plain row used when banners are off.
				if (appInfo.MaxTasks == 0)
				{
					sink.RenderBeginTag(HtmlTextWriterTag.Tr);
                    base.Render(sink);
                    sink.RenderEndTag();
                    return;
                }

				// The layout is built before any row is written because it also sets the arrow
				// flags that RenderNoTr later draws.
				List<TaskLayout> tasks = this.GetTasksLayouted();

				for (int row = 0; row < appInfo.MaxTasks; row++)
				{
					// AllDayEventAreaStyle
					Infragistics.WebUI.Shared.Style style = this.Context.View.AllDayEventAreaStyle;
					sink.AddAttribute("uie", "_ADA");
					base.RenderStyle(sink, style);
					sink.RenderBeginTag(HtmlTextWriterTag.Tr);

					// Each day column in a row gets one of three results: the start cell of a task
					// in this row, nothing if an earlier cell's colspan already covers it, or an
					// empty filler cell. For example, a task in row 0 with StartDay 1 and Days 3
					// writes one cell with colspan 3 at day 1, and days 2 and 3 write nothing.
					for (int day = 0; day < appInfo.Days; day++)
					{
						bool existAppointment = false;

						for (int taskIndex = 0; taskIndex < tasks.Count; taskIndex++)
						{
							TaskLayout task = (TaskLayout)tasks[taskIndex];

							if (task.Row == row)
							{
								if (task.StartDay == day)
								{
									// Queued on the writer, the colspan attaches to the next tag
									// that RenderNoTr begins.
									sink.AddAttribute(HtmlTextWriterAttribute.Colspan, task.Days.ToString());
									if (task.HierarchyNode.Node is AllDayEventUie)
									{
										((AllDayEventUie)task.HierarchyNode.Node).RenderNoTr(sink);
										existAppointment = true;
									}
								}
								else if (day > task.StartDay && day < task.StartDay + task.Days)
								{
									existAppointment = true;
								}
							}
						}
						if (!existAppointment)
						{
							sink.RenderBeginTag(HtmlTextWriterTag.Td);
							sink.Write("&nbsp;");
							sink.RenderEndTag();
							continue;
						}
					}
					sink.RenderEndTag();
				}

				return;
			}

			// Banner mode is off, so the base renderer writes every day area inside a single row.
			sink.RenderBeginTag(HtmlTextWriterTag.Tr);
            base.Render(sink);
            sink.RenderEndTag();
        }

        #endregion // Render

		#region GetTasksLayouted

		/// <summary>
		/// Walks the day children in order and builds one TaskLayout per run of consecutive days
		/// for an activity key. Row holds the banner row, StartDay the first day index, and Days
		/// the run length. Arrow flags are set on the nodes that begin a layout.
		/// </summary>
		private List<TaskLayout> GetTasksLayouted()
		{
			List<TaskLayout> tasks = new List<TaskLayout>();

			// This counts every child, including ones ShouldRenderChild rejects, so it stays
			// aligned with VisibleDays.
			int day = 0;

			// Keyed by activity key: hashFirst keeps the node that began the first layout for a
			// key, and hashLast the node that began the latest one.
			Hashtable hashFirst = new Hashtable();
			Hashtable hashLast = new Hashtable();

			foreach (IUIHierarchyNode node in this.Container.ChildNodes)
			{
				UIElement element = node.Node;

				if (this.ShouldRenderChild(element))
				{
					// Get the last row
					int lastRow = -1;
					foreach (TaskLayout task in tasks)
						if (lastRow < task.Row)
							lastRow = task.Row;

					// The array covers rows 0 to the highest row used so far, and it marks which
					// rows are taken on this day.
					bool[] rows = new bool[lastRow + 1];

					// First pass: an activity that continues an unfinished layout extends it by
					// one day and reserves its row, so new activities cannot take that row.
					foreach (IUIHierarchyNode nodeTask in element.Container.ChildNodes)
					{
						foreach (TaskLayout task in tasks)
						{
							if (((Activity)task.HierarchyNode.Node.Target).Key == ((Activity)nodeTask.Node.Target).Key && !task.Finished)
							{
								task.Days++;
								rows[task.Row] = true;
							}
						}
					}


					// Second pass: a continuing layout is finished once its activity ends by the
					// start of the next day. A new activity goes to the first free row.
					foreach (IUIHierarchyNode nodeTask in element.Container.ChildNodes)
					{
						bool exist = false;

						foreach (TaskLayout task in tasks)
						{
							if (((Activity)task.HierarchyNode.Node.Target).Key == ((Activity)nodeTask.Node.Target).Key && !task.Finished)
							{
								exist = true;

								Activity ActivityTask = (Activity)nodeTask.Node.Target;

								// With day midnight at D, an activity ending at D plus one day or
								// earlier stops here and is not extended tomorrow.
								if (ActivityTask.EndDateTime.CompareTo(this.Context.VisibleDays[day].AddDays(1)) <= 0)
								{
									task.Finished = true;
								}
							}
						}

						if (!exist)
						{
							//Find empty row
							int row = -1;
							int nRows = 0;
							for (; nRows < rows.Length; nRows++)
							{
								if (!rows[nRows])
								{
									row = nRows;
									break;
								}
							}

							// No free row was found, so the new row is one past the end and the
							// array grows by one. For example, [true,false,true] gives row 1,
							// while [true,true] gives row 2 and an array of length 3.
							if (row == -1)
								row = nRows;

							if (row == rows.Length)
							{
								bool[] temp = new bool[row+1];
								for (int i = 0; i < rows.Length; i++)
									temp[i] = rows[i];

								rows = temp;
							}

							rows[row] = true;

							TaskLayout task = new TaskLayout();
							task.Row = row;
							task.StartDay = day;
							task.Days = 1;
							task.HierarchyNode = nodeTask;

							tasks.Add(task);

							Activity activity = (Activity)nodeTask.Node.Target;

							if (activity.EndDateTime.CompareTo(this.Context.VisibleDays[day].AddDays(1)) <= 0)
							{
								task.Finished = true;
							}

							object ActivityKey = activity.Key;

							if (ActivityKey != null)
							{
								if (!hashFirst.ContainsKey(ActivityKey))
								{
									hashFirst.Add(ActivityKey, nodeTask);
								}

								// Hashtable.Add throws on a duplicate key, so the old entry is
								// removed before the latest node is stored.
								if (hashLast.ContainsKey(ActivityKey))
								{
									hashLast.Remove(ActivityKey);
								}

								hashLast.Add(ActivityKey, nodeTask);
							}


						}
					}
				}

				day++;
			}

			foreach (IUIHierarchyNode node in hashFirst.Values)
			{
				Activity activity = node.Node.Target as Activity;

				// update the previous arrow
				if (activity != null)
				{
					// A previous arrow goes on the first node of an activity that starts before
					// the first visible day.
					SmartDate start = this.Context.VisibleDays[0];
					if (activity.StartDateTime.CompareTo(start) < 0)
					{
						AllDayEventUie uie = node.Node as AllDayEventUie;

						if (uie != null)
							uie.PrevArrow = true;
					}
				}
			}

			foreach (IUIHierarchyNode node in hashLast.Values)
			{
				Activity activity = node.Node.Target as Activity;

				// update the next arrow
				if (activity != null)
				{
					// This is the last second of the last visible day; an activity ending later
					// gets a next arrow on its latest starting node.
					SmartDate end = this.Context.VisibleDays[this.Context.VisibleDays.Length - 1].AddDays(1).AddSeconds(-1);
					if (activity.EndDateTime.CompareTo(end) > 0)
					{
						AllDayEventUie uie = node.Node as AllDayEventUie;

						if (uie != null)
							uie.NextArrow = true;
					}
				}
			}

			return tasks;
		}

		#endregion //GetTasksLayouted
 
		#region GetAppInfo

		/// <summary>
		/// Gets the number of days and the largest number of activities on a single day.
		/// </summary>
		public Infragistics.WebUI.WebSchedule.AppointmentsInfo GetAppInfo()
		{
			// Collects the distinct keys on one day and is cleared after each rendered day, so
			// MaxTasks is a per-day maximum. Keys A, A and B on one day count as 2.
			ArrayList arrayTasks = new ArrayList();
			Infragistics.WebUI.WebSchedule.AppointmentsInfo appInfo = new Infragistics.WebUI.WebSchedule.AppointmentsInfo();

			foreach(IUIHierarchyNode elementNode in this.Container.ChildNodes)
			{
				// Days counts every child, while MaxTasks considers only children that
				// ShouldRenderChild accepts.
				appInfo.Days++;

				UIElement element = elementNode.Node; 

				if (this.ShouldRenderChild(element))
				{
					foreach (IUIHierarchyNode nodeTask in element.Container.ChildNodes)
					{
						string key = ((Activity)nodeTask.Node.Target).Key;
						if (!arrayTasks.Contains(key))
						{
							arrayTasks.Add(key);
						}
					}

					if (appInfo.MaxTasks < arrayTasks.Count)
					{
						appInfo.MaxTasks = arrayTasks.Count;
					}

					arrayTasks.Clear();
				}
			}


			return appInfo;
		}

		#endregion //GetAppInfo
 
        #endregion // Methods Overrides
    }

	#region AppointmentsInfo

	/// <summary>
	/// Result of GetAppInfo; both counts start at zero and are filled by that method.
	/// </summary>
	internal class AppointmentsInfo
	{
		public int MaxTasks; 
		public int Days; 	

		public AppointmentsInfo()
		{
			this.MaxTasks = 0;
			this.Days = 0;
		}

	}

	#endregion //AppointmentsInfo

	#region TaskLayout

	/// <summary>
	/// Banner placement of one activity run. Finished stops later days from extending it, and
	/// HierarchyNode is the node of its first day, which is the node rendered.
	/// </summary>
	internal class TaskLayout
	{
		public int Row;
		public int StartDay;
		public int Days;
		public bool Finished;
		public IUIHierarchyNode HierarchyNode;
	} 
	
	#endregion //TaskLayout
}
