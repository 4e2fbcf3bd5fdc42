/*
 * Renderer base bound to a schedule control. It passes construction and PreRender through to
 * SmartRenderer and writes no content of its own.
 */
#region Using directives
using Infragistics.WebUI.WebControls;


using System.Resources;
using System.CodeDom;

using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.Design;
using Infragistics.WebUI.Shared;
#endregion Using directives

namespace Infragistics.WebUI.WebSchedule
{
	internal class WebScheduleRendererBase : SmartRenderer
	{
		#region Constructor
		internal WebScheduleRendererBase( WebScheduleInfo scheduleControl, WebAgent webAgent  )
			: base( scheduleControl, webAgent )
		{
		}

		/// <summary>
		/// Null when the renderer's control is not a WebScheduleInfo, since the cast uses as.
		/// </summary>
		public WebScheduleInfo ScheduleControl
		{
			get { return smartWebControl as WebScheduleInfo; }
		}

		#endregion Constructor

		#region Base Class Overrides

		#region PreRender

		/// <summary>
		/// Gets notification during the PreRender lifecycle phase. 
		/// </summary>
		public override void PreRender()
		{
			base.PreRender();
		}

		#endregion PreRender

		#region RenderContents
		/// <summary>
		/// Writes nothing to the output.
		/// </summary>
		public override void RenderContents(HtmlTextWriter output)
		{
		}
		#endregion RenderContents

		#endregion Base Class Overrides	
	}
}
