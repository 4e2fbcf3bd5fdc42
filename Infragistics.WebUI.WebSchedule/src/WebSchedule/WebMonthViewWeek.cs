/*
 * Lays out and renders one week of a month grid as a run of HTML table rows: a header row, one row
 * per stacked multi-day banner, the row of day cells, and two closing rows. The constructor adds
 * children in a fixed order, and Render, GetTasksLayouted and GetAppInfo find them by index, so
 * all four must change together. The order is: optional week number, one header per column, one
 * day cell per column, then a held-back Sunday header and cell for a compressed weekend. During
 * RenderWithArrows, GetTasksLayouted assigns banner rows and records each activity's first and
 * latest node in the lent tables, which then drive the previous and next arrows.
 */
#region Using directives

using System;
using System.Collections;
using System.Collections.Generic;
using System.Web.UI;

using Infragistics.WebUI.WebSchedule;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Shared.Render;

#endregion // Using directives

namespace Infragistics.WebUI.WebSchedule
{	
	internal class WebMonthViewWeek : UIElement
	{
		private MonthWeekRenderContext rc;
		/// <summary>
		/// Keyed by activity DataKey. These hold nodes only while RenderWithArrows runs and are
		/// null otherwise, so a plain Render records no occurrences.
		/// </summary>
		private Hashtable firstOccurence;
		private Hashtable lastOccurence;
		private bool firstWeek;
		private bool lastWeek;

		/// <summary>
		/// Positions matter: the week number is at index 0 when present, the headers follow, and
		/// the day cells come after them.
		/// </summary>
		internal WebMonthViewWeek( MonthWeekRenderContext context, Object target ) : base( context )
		{
			rc = context;

			if ( context.HasWeekNumbers )
			{
				WebMonthViewWeekNumber number = new WebMonthViewWeekNumber(context, rc.WeekNumber);
				this.Children.Add( number );
			}			
			
			DateTime fDate = context.FirstDate;
			for(int i = 0; i < rc.DaysPerWeek; i++)
			{
				WebMonthViewDayHeader header = new WebMonthViewDayHeader( context.GetMonthDayRenderContext( fDate ), target );
				this.Children.Add( header );
				// With a compressed weekend, the Saturday header stands for the weekend column, so
				// the date jumps to Monday and no Sunday header is made here.
				if (fDate.DayOfWeek == System.DayOfWeek.Saturday && context.IsWeekendCompressed)
				{
					fDate = fDate.AddDays(2);
				}
				else
				{
					fDate = fDate.AddDays(1);
				}
			}

			fDate = context.FirstDate;
			WebMonthViewDayHeader wkndHeader = null;
			WebMonthViewCompressedDay wkndDay = null;

			// Each pass uses up one of DaysPerWeek columns. For example, a Monday start with 6
			// days and a compressed weekend gives five day areas for Monday to Friday plus one
			// compressed Saturday cell.
			for(int d = 0; d < rc.DaysPerWeek; d++)
			{	
				if (fDate.DayOfWeek == DayOfWeek.Sunday && context.IsWeekendCompressed)
				{
					fDate = fDate.AddDays(1.0);
					continue;
				}
				else if (fDate.DayOfWeek == System.DayOfWeek.Saturday && context.IsWeekendCompressed)
				{
					// The Sunday header and cell are kept aside and appended after every day cell.
					// Render expects them at index and index + 1 once it has passed the day row.
					WebMonthViewCompressedDay compDay =
						new WebMonthViewCompressedDay(context.GetMonthDayRenderContext(fDate), target);

					this.Children.Add(compDay);
					wkndHeader = new WebMonthViewDayHeader(context.GetMonthDayRenderContext(fDate.AddDays(1.0)), target );
					wkndDay = new WebMonthViewCompressedDay( context.GetMonthDayRenderContext(fDate.AddDays(1.0)), target );
					fDate = fDate.AddDays(2);
					continue;
				}
				else
				{
					WebMonthViewDayArea dayArea = new WebMonthViewDayArea( context.GetMonthDayRenderContext( fDate ), target );
					this.Children.Add( dayArea );
				}
				
				fDate = fDate.AddDays(1.0);				
			}
			
			if (wkndHeader != null && wkndDay != null)
			{
				this.Children.Add( wkndHeader );
				this.Children.Add( wkndDay );
			}
		}

		/// <summary>
		/// Lends the shared tables and the first/last flags for one Render call. The tables are
		/// dropped afterwards; the flags keep their values.
		/// </summary>
		public void RenderWithArrows( HtmlTextWriter sink, Hashtable fo, Hashtable lo, bool fw, bool lw )
		{
			this.firstOccurence = fo;
			this.lastOccurence = lo;
			this.firstWeek = fw;
			this.lastWeek = lw;
			this.Render( sink );
			this.firstOccurence = null;
			this.lastOccurence = null;
		}

		/// <summary>
		/// Writes 4 + MaxTasks rows in all (header, banners, day row, two closing rows), or 4 when
		/// banners are off. WebMonthViewWeekNumber uses the same count as its rowspan, so the two
		/// must stay in step.
		/// </summary>
		public override void Render( HtmlTextWriter sink )
		{

			if ( this.rc.IsFirstWeek )
			{
				// HtmlTextWriter attaches pending attributes to the next begin tag, so the id and
				// uie marker land on the header Tr.
				sink.AddAttribute( HtmlTextWriterAttribute.Id, ((Control)this.rc.View).ClientID + "_FirstWeek" );
			}

			sink.AddAttribute( "uie", "DAYHEADERS" );
			sink.RenderBeginTag( HtmlTextWriterTag.Tr );

			int index = 0;

			// render week number if necessary

			if ( this.rc.HasWeekNumbers )
			{
				this.Children[0].Render( sink );
				index++;
			}

			// After the loop below, index points at the first day cell, which the banner rows and
			// the day row rely on.
			int end = index + rc.DaysPerWeek;
			int i;

			for ( i = index; i < end; i++ )
			{

				// render each day header

				this.Children[i].Render( sink );

				// move index

				index++;
			}

			sink.RenderEndTag();

			// render all day events

			if ( this.rc.ScheduleInfo.EnableMultiDayEventBanner )
			{
				// lay the task out in the different rows

				List<TaskLayout> tasks = this.GetTasksLayouted( index );

				// get the apps info for the row up to now

				AppointmentsInfo fo = this.GetAppInfo();

				// update the firstOccurence and lastOccurence if rendering with arrows


				if ( rc.ScheduleInfo.EnableMultiDayEventArrows )
				{
					// Here firstOccurence holds the nodes recorded by GetTasksLayouted just above.
					// Those whose activity starts before this week's FirstDate get a previous
					// arrow.
					if ( this.firstWeek && this.firstOccurence != null )
					{
						DateTime first = this.rc.FirstDate;
						foreach( IUIHierarchyNode node in this.firstOccurence.Values )
						{
							ActivityProxy ap = node.Node.Target as ActivityProxy;

							if ( ap != null )
							{
								if ( ap.Start.CompareTo( first ) < 0 )
								{
									AppointmentUIElement aue = node.Node as AppointmentUIElement;
									if ( aue != null )
									{
										aue.PrevArrow = true;
									}
								}
							}
						}
					}

					if ( this.lastWeek && this.lastOccurence != null )
					{
						SmartDate sd = new SmartDate ( this.rc.FirstDate );
						// The cut-off is FirstDate plus DaysPerWeek + 1 days, less one second. An
						// activity ending after it gets a next arrow on its latest recorded node.
						SmartDate last = sd.AddDays( this.rc.DaysPerWeek + 1 ).AddSeconds(-1);
						foreach( IUIHierarchyNode node in this.lastOccurence.Values )
						{
							ActivityProxy ap = node.Node.Target as ActivityProxy;

							if ( ap != null )
							{
								if ( ap.End.CompareTo( last.Value ) > 0 )
								{
									if (this.rc.IsWeekendCompressed)
									{
										// DayOfWeek numbers Sunday 0 and Saturday 6. With a Monday
										// start (1) and 6 days, the sum is 6 and 6 % 6 is 0, so
										// the row ends on the compressed Saturday. In that case
										// the banners get no arrow here; the Sunday cell's
										// appointments get it further down.
										int lastDay = ((int)this.rc.FirstDayOfWeek + this.rc.DaysPerWeek - 1) % 6;
										if (lastDay != 0)
										{
											AppointmentUIElement aue = node.Node as AppointmentUIElement;
											if ( aue != null )
											{
												aue.NextArrow = true;
											}
										}
									}
									else
									{
										AppointmentUIElement aue = node.Node as AppointmentUIElement;
										if ( aue != null )
										{
											aue.NextArrow = true;
										}
									}									
								}
							}
						}
					}
				}

				// One row per banner level. Each column emits a cell (possibly spanning several
				// columns), emits nothing when covered by a span from the left, or emits a filler
				// cell.
				for ( int row = 0; row < fo.MaxTasks; row++ )
				{
					// start row

					sink.RenderBeginTag( HtmlTextWriterTag.Tr );


					for ( int day = 0; day < fo.Days; day++ )
					{
						bool rendered = false;

						for ( int j = 0; j < tasks.Count; j++ )
						{
							TaskLayout task = tasks[j];

							if ( task.Row == row )
							{
								// Only a task's starting column writes its cell, with a colspan
								// equal to the days the layout counted.
								if ( task.StartDay == day )
								{
									//verify that this is a true all day event, which it should be or the row computaion is wrong
									//80673 - 'All day events are displayed in the incorrect location'
									if (task.HierarchyNode.Node is AllDayUIElement)
									{
										// colspan

										sink.AddAttribute(HtmlTextWriterAttribute.Colspan, task.Days + "");
									

										// render
										WebMonthViewDayArea dC = this.Children[index + day] as WebMonthViewDayArea;
										// The day cell may be a plain day area or the compressed
										// Saturday cell. Whichever matches opens and closes the
										// cell around the banner, and a bare Td is the fallback.
										WebMonthViewCompressedDay cC = this.Children[index + day] as WebMonthViewCompressedDay;

										if (dC == null)
											cC = this.Children[index + day] as WebMonthViewCompressedDay;

										
										if (dC != null)
										{
											dC.RenderBegin( sink, true );
											((AllDayUIElement)task.HierarchyNode.Node).Render(sink);
											dC.RenderEnd( sink);
										}
										else if (cC != null)
										{
											cC.RenderBegin( sink, true );
											((AllDayUIElement)task.HierarchyNode.Node).Render(sink);
											cC.RenderEnd( sink);
										}
										else
										
										{
											sink.RenderBeginTag(HtmlTextWriterTag.Td);
											((AllDayUIElement)task.HierarchyNode.Node).Render(sink);
											sink.RenderEndTag();
										
										}

										rendered = true;
									}
								}
								else if ( ( day > task.StartDay ) && ( day < task.StartDay + task.Days ) ) 
								{
									// Covered columns emit nothing because the starting cell's
									// colspan already fills them.
									rendered = true;
								}
							}
						}

						// An empty slot still gets a cell holding a non-breaking space, so each
						// banner row keeps the full column count.
						if ( !rendered )
						{
							if (this.Children[index + day] is WebMonthViewDayArea )
							{
								WebMonthViewDayArea a = (WebMonthViewDayArea)this.Children[index + day];
								a.RenderBegin(sink, true);
								sink.Write("&nbsp;");
								a.RenderEnd( sink);
							}
							else if(this.Children[index + day] is WebMonthViewCompressedDay)
							{
								WebMonthViewCompressedDay b = (WebMonthViewCompressedDay)this.Children[index + day];
								b.RenderBegin(sink, true);
								sink.Write("&nbsp;");
								b.RenderEnd( sink);
							}
							else
							{								
								sink.RenderBeginTag( HtmlTextWriterTag.Td );
								sink.Write( "&nbsp;" );
								sink.RenderEndTag();
							}
						}
					}

					// end row

					sink.RenderEndTag();
				}
			}

			// index is advanced past every day cell, which in a compressed week leaves it on the
			// held-back Sunday header.
			sink.RenderBeginTag( HtmlTextWriterTag.Tr );

			end = index + rc.DaysPerWeek;
			for ( i = index; i < end; i++ )
			{
				this.Children[i].Render( sink );
				index++;
			}

			sink.RenderEndTag();

			if ( rc.IsWeekendCompressed )
			{

				sink.AddAttribute( "uie", "DAYHEADERS" );
				sink.RenderBeginTag( HtmlTextWriterTag.Tr );

				Children[index].Render( sink );

				sink.RenderEndTag();

				sink.RenderBeginTag( HtmlTextWriterTag.Tr );

				if ( rc.ScheduleInfo.EnableMultiDayEventBanner && rc.ScheduleInfo.EnableMultiDayEventArrows )
				{
					SmartDate sd = new SmartDate( this.rc.FirstDate );

					if ( this.lastWeek )
					{
						SmartDate last = sd.AddDays( this.rc.DaysPerWeek + 1 ).AddSeconds(-1);
						// When the last column is Saturday, appointments inside the Sunday cell
						// that end after the cut-off get the next arrow.
						int lastDay = ((int)this.rc.FirstDayOfWeek + this.rc.DaysPerWeek - 1) % 6;
						if (lastDay == 0)
						{
							IUIHierarchyNode children = this.Children[index+1].Container;
							if ( children.HasChildNodes )
							{
								foreach( IUIHierarchyNode node in children.ChildNodes )
								{
									ActivityProxy ap = node.Node.Target as ActivityProxy;

									if ( ap != null )
									{
										if ( ap.End.CompareTo( last.Value ) > 0 )
										{
											AppointmentUIElement aue = node.Node as AppointmentUIElement;
											if ( aue != null )
											{
												aue.NextArrow = true;
											}
																	
										}
									}
								}
							}
						}
					}
				}

				Children[index + 1].Render( sink );

				sink.RenderEndTag();
			}
			else
			{
				// Two placeholder rows are still written: one with a hidden cell (the display
				// style attaches to the Td) and one empty row. This keeps the row count the week
				// number's rowspan assumes.
				sink.RenderBeginTag( HtmlTextWriterTag.Tr );
				sink.AddStyleAttribute("display", "none");
				sink.RenderBeginTag( HtmlTextWriterTag.Td );
				sink.Write( "&nbsp;" );
				sink.RenderEndTag();
				sink.RenderEndTag();
				sink.RenderBeginTag( HtmlTextWriterTag.Tr );
				sink.RenderEndTag();
			}
			

			
		}

		/// <summary>
		/// Scans the day cells left to right from startindex, with col counting columns from 0. An
		/// activity continuing from the previous column lengthens its entry and keeps its row. A
		/// new one takes the lowest row not held that day by a continuing entry or by one already
		/// placed. Every child's Target must be an ActivityProxy, because the casts are unchecked.
		/// The list is new on each call, so the layout restarts at row 0 every week.
		/// </summary>
		private List<TaskLayout> GetTasksLayouted( int startindex )
		{

			List<TaskLayout> layout = new List<TaskLayout>();
			int col = 0;

			if ( rc.ScheduleInfo.EnableMultiDayEventBanner )
			{
				// for every day in the week

				for ( int j = startindex; j < startindex + rc.DaysPerWeek; j++ )
				{

					// get the value

					IUIHierarchyNode day = this.Children[j].Container;

					// check if the day contains any tasks

					if ( day.HasChildNodes )
					{

						// determine the max row

						int max = -1;

						foreach( TaskLayout task in layout )
						{
							if ( max < task.Row )
							{
								max = task.Row;
							}
						}

						// initialize rows

						bool[] rows = new bool[max + 1];

						// for all existing tasks

						foreach( IUIHierarchyNode task in day.ChildNodes )
						{

							// see if the task already exists

							foreach( TaskLayout t in layout )
							{

								// First pass: extend every unfinished entry whose activity appears
								// today and reserve its row before any new task is placed.
								if (((ActivityProxy)t.HierarchyNode.Node.Target).DataKey == ((ActivityProxy)task.Node.Target).DataKey && !t.Finished )
								{
									// update

									t.Days++;							
									rows[t.Row] = true;
								}

							}								

						}

						// for all tasks

						foreach( IUIHierarchyNode task in day.ChildNodes )
						{


							// see if the task already exists

							bool found = false;
							foreach( TaskLayout t in layout )
							{

								if ( ((ActivityProxy)t.HierarchyNode.Node.Target).DataKey == ((ActivityProxy)task.Node.Target).DataKey && !t.Finished )
								{

									// record

									found = true;

									// completed?

									TimeSpan difference = new TimeSpan( ((ActivityProxy)task.Node.Target).End.Ticks - ((ActivityProxy)task.Node.Target).Start.Ticks);
									// The span in days comes from elapsed time. Start Mon 09:00 to
									// End Wed 10:00 is 2 days 1 hour, so end is 3 and the entry is
									// finished once Days reaches 3 on Wednesday. A finished entry
									// is no longer matched.
									int end = difference.Days + 1;

									if ( t.Days == end ) 
									{
										t.Finished = true;
									}

								}

							}


							if ( !found )
							{

								
								// find an empty row

								int row = -1;
								int k;

								for ( k = 0; k < rows.Length; k++ )
								{
									if ( !rows[k] )
									{
										row = k;
										break;
									}
								}

								if ( row == -1 )
								{
									row = k;
								}

								// When no slot was free, k equals rows.Length, so the array grows
								// by one to hold the new row.
								if ( row == rows.Length )
								{
									bool[] temp = new bool[row + 1];
									for ( k = 0; k < rows.Length; k++ )
									{
										temp[k] = rows[k];
									}
									rows = temp;
								}

							
								rows[row] = true;

								// add the task to the layout instance

								TaskLayout t = new TaskLayout();

								t.Row = row;
								t.StartDay = col;
								t.Days = 1;
								t.HierarchyNode = task;

								layout.Add( t );

								// compute end

								TimeSpan difference = new TimeSpan( ((ActivityProxy)task.Node.Target).End.Ticks - ((ActivityProxy)task.Node.Target).Start.Ticks);
								int end = difference.Days + 1;

								// completed?

								if ( t.Days == end ) 
								{
									t.Finished = true;
								}

								// update occurences

								Object dataKey = ((ActivityProxy)task.Node.Target).DataKey;

								// Hashtable rejects null keys. firstOccurence keeps the earliest
								// node per DataKey, while lastOccurence is overwritten so it ends
								// with the latest one. Both tables are shared across weeks.
								if ( dataKey != null )
								{
									if ( this.firstOccurence != null && !this.firstOccurence.ContainsKey(dataKey))
									{
										this.firstOccurence.Add( dataKey, task );
									}
									if ( this.lastOccurence != null )
									{
										if ( this.lastOccurence.ContainsKey(dataKey))
										{
											this.lastOccurence.Remove(dataKey);
										}
										this.lastOccurence.Add( dataKey, task );
									}
								}

							}

						}

					}

					col++;

				}
			}

			return layout;
		}

		/// <summary>
		/// For each day cell, counts the distinct DataKeys of all-day elements that
		/// ShouldRenderChild accepts. MaxTasks is the largest such count, and Days ends equal to
		/// DaysPerWeek.
		/// </summary>
		public AppointmentsInfo GetAppInfo()
		{
			int index = 0;
			if ( this.rc.HasWeekNumbers )
			{
				index++;
			}
			// This loop only moves index past the headers onto the first day cell.
			int end = index + rc.DaysPerWeek;
			for (int i = index; i < end; i++ )
			{
				index++;
			}

			ArrayList alreadyRendered = new ArrayList();

			AppointmentsInfo fo = new AppointmentsInfo();

			for ( int m = index; m < index + this.rc.DaysPerWeek; m++ )
			{
				foreach( IUIHierarchyNode node in this.Children[m].Container.ChildNodes )
				{
					UIElement child = node.Node;

					if ( this.ShouldRenderChild( child ) )
					{
						if ( child is AllDayUIElement )
						{
							ActivityProxy ap = (ActivityProxy)((AllDayUIElement)child).Target;

							if (!alreadyRendered.Contains( ap.DataKey ))
							{
								alreadyRendered.Add(ap.DataKey);
							}
						}					
					}

				}

				// A DataKey repeated within one day counts once, and clearing the list keeps each
				// day's count separate.
				if ( fo.MaxTasks < alreadyRendered.Count )
				{
					fo.MaxTasks = alreadyRendered.Count;
				}

				alreadyRendered.Clear();
				
				fo.Days++;
			}

			return fo;
		}

	}
}
