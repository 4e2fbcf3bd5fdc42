using System;
using System.ComponentModel;
using System.Globalization;
using System.Drawing;
using System.Drawing.Design;
using System.Resources;
using System.Web.UI;

using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebControls;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Abstract base class for Day Oriented views of the WebScheduleFramework.  This class exists to share the common functionality of the <see cref="Infragistics.WebUI.WebSchedule.WebDayView">WebDayView</see> 
	/// and <see cref="Infragistics.WebUI.WebSchedule.WebTimelineView">WebTimelineView</see>.
	/// </summary>
	public abstract class DayOrientedScheduleView : WebScheduleViewBase
	{


		#region Constructor

		/// <summary>
		/// Standard constructor
		/// </summary>
		protected DayOrientedScheduleView() : base()
		{
		}

		#endregion Constructor



		#region Base Class Overrides

		#region CreateControlStyle

		///<summary>
		///Creates an empty <see cref="Infragistics.WebUI.Shared.Style">Style</see> object to hold display options.
		///</summary>
		///<returns>A <see cref="Infragistics.WebUI.Shared.Style">Style</see> object for this control.</returns>
		protected override System.Web.UI.WebControls.Style CreateControlStyle()
		{
			Infragistics.WebUI.Shared.Style style = new Infragistics.WebUI.Shared.Style(this.IsTrackingViewState);

			Size size = this.PreferredSize;
			if (size.Height > 0)
				style.Height = System.Web.UI.WebControls.Unit.Pixel(size.Height);
			if (size.Width > 0)
				style.Width = System.Web.UI.WebControls.Unit.Pixel(size.Width);

			string frameStyleId = this.GetType().Name.Replace("Web","") + "Frame";
			this.InitializeStyle(frameStyleId, style);

			return style;
		}

		#endregion CreateControlStyle

		#region InitializeStyle

		/// <summary>
		/// Initializes the visual properties of the control.
		/// </summary>
		protected override void InitializeStyles()
		{
			// Initialize any of the properties on the control if we are in design mode
			if (!this.WebAgent.EnableAppStylingResolved && this.WebAgent.IsDesignMode)
			{
				this.InitializeStyle(this.GetType().Name.Replace("Web","") + "Frame", this.ControlStyle as Infragistics.WebUI.Shared.Style);
				this.InitializeStyle(CaptionHeaderStyleId, this.CaptionHeaderStyle);
				this.InitializeStyle(DayHeaderStyleId,     this.DayHeaderStyle);
				this.InitializeStyle(TodayHeaderStyleId,   this.TodayHeaderStyle);
				this.InitializeStyle(ActiveDayHeaderStyleId, this.ActiveDayHeaderStyle);
				this.InitializeStyle(DayStyleId,           this.DayStyle);
				this.InitializeStyle(ActiveDayStyleId,     this.ActiveDayStyle);
				this.InitializeStyle(AllDayEventStyleId,   this.AllDayEventStyle);
				this.InitializeStyle(MultiDayEventArrowLeftStyleId,  this.MultiDayEventArrowLeftStyle);
				this.InitializeStyle(MultiDayEventArrowRightStyleId, this.MultiDayEventArrowRightStyle);
				this.InitializeStyle(TodayStyleId,         this.TodayStyle);
			}

			base.InitializeStyles();
		}

		#endregion InitializeStyle

		#region CreateSubObject
		/// <summary>
		/// Creates the sub object.
		/// </summary>
		/// <param name="id">The id.</param>
		/// <returns></returns>
		protected override System.Web.UI.IStateManager CreateSubObject(string id)
		{
			if (id == ActiveDayStyleId)
				return this.ActiveDayStyle;
			if (id == ActiveDayHeaderStyleId)
				return this.ActiveDayHeaderStyle;
			if (id == CaptionHeaderStyleId)
				return this.CaptionHeaderStyle;
			if (id == DayStyleId)
				return this.DayStyle;
			if (id == DayHeaderStyleId)
				return this.DayHeaderStyle;
			if (id == AllDayEventStyleId)
				return this.AllDayEventStyle;
			if (id == TodayStyleId)
				return this.TodayStyle;
			if (id == TodayHeaderStyleId)
				return this.TodayHeaderStyle;
			if (id == MultiDayEventArrowLeftStyleId)
				return this.MultiDayEventArrowLeftStyle;
			if (id == MultiDayEventArrowRightStyleId)
				return this.MultiDayEventArrowRightStyle;

			return base.CreateSubObject(id);
		}

		#endregion CreateSubObject

		/// <summary>
		/// Returns a preferred size to send to the browser for Up Level versions.
		/// This should be overridden by Views as needed.
		/// </summary>
		protected virtual Size PreferredSize
		{
			get {return Size.Empty;}
		}

		#region CreateRenderer

		/// <summary>
		/// Returns a non-null instance of an object capbable of rendering the WebControl.
		/// </summary>
		/// <returns></returns>
		protected override Infragistics.WebUI.WebControls.SmartRenderer CreateRenderer()
		{
			return new DayOrientedScheduleViewRenderer(this, this.WebAgent);
		}

		#endregion CreateRenderer

		#region RenderContents
		/// <summary>
		/// Handles the actual rendering of the view and its component parts.
		/// </summary>
		/// <param name="writer">The <b>HTMLTextWriter</b> used to output contents of the control into its implementing HTML container.</param>
		protected override void RenderContents(HtmlTextWriter writer)
		{
			if (this.renderer != null)
				this.renderer.RenderContents(writer);
		}
		#endregion RenderContents

		#endregion Base Class Overrides

		#region New Properties

		#region Non-visual Properties


		#region TimeLabelFormatString

		private const string TimeLabelFormatStringId = "TimeLabelFormatString";
		/// <summary>
		/// Specify optional .NET or custom time label format string to use when <see cref="WebScheduleInfo.TimeDisplayMode" /> is set to Formatted.
		/// </summary>
		/// <remarks>
		///		<p class="body">The .NET framework standard time format string is "tt". Custom time format strings can be used for example "ss:ss" etc.
		/// for more information on format strings look for "Standard Time Format Strings" and / or "Custom Time Format Strings" in MSDN.</p>
		/// </remarks>
		/// <seealso cref="Infragistics.WebUI.WebSchedule.WebScheduleInfo.TimeDisplayMode"/>
		[LocalizedCategory("LC_Appearance"),PersistenceMode(PersistenceMode.Attribute),LocalizedDescription("LD_WebScheduleViewBase_P_TimeLabelFormatString")]
		[DefaultValue("")]
		public string TimeLabelFormatString
		{
			get { return this.GetValue(TimeLabelFormatStringId, string.Empty); }

			set { this.SetValue(TimeLabelFormatStringId,value); }
		}

		#endregion //TimeLabelFormatString

		#region EnableMultiResourceCaption

		private const string EnableMultiResourceCaptionId = "EMRCDOSV9.2";
		/// <summary>
		/// Indicates whether or not to show the resources name(caption) of Appointment in each resource column .
		/// </summary>
        [EditorBrowsable(EditorBrowsableState.Always), LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_DayOrientedView_P_EnableMultiResourceCaption"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public bool EnableMultiResourceCaption
		{
			get
			{
				return this.GetValue(EnableMultiResourceCaptionId, this.WebScheduleInfo.EnableMultiResourceCaption);
			}
			set
			{
				this.SetValue(EnableMultiResourceCaptionId,value);
			}
		}


		#endregion //EnableMultiResourceCaption



		#endregion Non-visual Properties

		#region Styles

		#region ActiveDayStyle

		private const string ActiveDayStyleId = "ActiveDayStyle";

		///<summary>
		///Gets/sets the style to apply to the active day box in this control.
		///</summary>
		///<remarks>
		///<p class="body">The ActiveDayStyle object should be used to provide more style attributes for the
		/// active day box.</p>
		///</remarks>
		[PersistenceMode(PersistenceMode.InnerProperty), LocalizedCategory("LC_Appearance"), LocalizedDescription("LD_DayOrientedScheduleView_P_ActiveDayStyle")]
		public Infragistics.WebUI.Shared.Style ActiveDayStyle
		{
			get
			{
				Infragistics.WebUI.Shared.Style style = (this.GetSubObject(ActiveDayStyleId) as Infragistics.WebUI.Shared.Style);	
	
				if (style == null)
				{
					style = new Infragistics.WebUI.Shared.Style();
					this.InitializeStyle(ActiveDayStyleId, style);
					this.SetSubObject(ActiveDayStyleId, style);
				}

				return style;
			}
		}

		///<summary>
		///Indicates whether or not the ActiveDayStyle attribute is set or if it should be serialized.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeActiveDayStyle() { return Infragistics.WebUI.Shared.Style.HasData(this.GetSubObject(ActiveDayStyleId) as Infragistics.WebUI.Shared.Style); }

		///<summary>
		///Resets the ActiveDayStyle attribute of this <see cref="Infragistics.WebUI.WebSchedule.DayOrientedScheduleView">DayOrientedScheduleView</see>.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetActiveDayStyle() 
		{
			Infragistics.WebUI.Shared.Style style = this.GetSubObject(ActiveDayStyleId) as Infragistics.WebUI.Shared.Style;

			if (style != null) 
			{
				style.Reset();
				this.UpdateDesigner(ActiveDayStyleId);
			}
		}
		#endregion //ActiveDayStyle
		
		#region ActiveDayHeaderStyle

		private const string ActiveDayHeaderStyleId = "ActiveDayHeaderStyle";

		///<summary>
		///Returns / sets the style to apply to the Day Calendar's active day header in the Day Calendar.
		///</summary>
		///<seealso cref="Infragistics.WebUI.WebSchedule.DayOrientedScheduleView"/>
		///<remarks>
		///<p class="body">The ActiveDayHeaderStyle object should be used to provide more style attributes for the
		/// active day's header.</p>
		///</remarks>
		///<value>A <see cref="Infragistics.WebUI.Shared.Style">Style</see> object.</value>
		[LocalizedCategory("LC_Appearance"), LocalizedDescription("LD_DayOrientedScheduleView_P_ActiveDayHeaderStyle")]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		public Style ActiveDayHeaderStyle
		{
			get
			{
				Style style = (this.GetSubObject(ActiveDayHeaderStyleId) as Style);	
	
				if (style == null)
				{
					style = new Infragistics.WebUI.Shared.Style();
					this.InitializeStyle(ActiveDayHeaderStyleId, style);
					this.SetSubObject(ActiveDayHeaderStyleId, style);
				}

				return style;
			}
		}
		
		///<summary>
		///Indicates whether or not the ActiveDayHeaderStyle attribute is set or if it should be serialized.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeActiveDayHeaderStyle() { return Infragistics.WebUI.Shared.Style.HasData(this.GetSubObject(ActiveDayHeaderStyleId) as Infragistics.WebUI.Shared.Style); }

		///<summary>
		///Resets the ActiveDayHeaderStyle attribute of this <see cref="Infragistics.WebUI.WebSchedule.DayOrientedScheduleView">DayOrientedScheduleView</see>.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetActiveDayHeaderStyle() 
		{
			Style style = this.GetSubObject(ActiveDayHeaderStyleId) as Style;

			if (style != null) 
			{
				style.Reset();
				this.UpdateDesigner(ActiveDayHeaderStyleId);
			}
		}
		#endregion //ActiveDayHeaderStyle

		#region AllDayEventStyle
		private const string AllDayEventStyleId = "AllDayEventStyle";

		///<summary>
		///Returns / sets all day event styles in the corresponding view.
		///</summary>
		///<remarks>
		///<p class="body">The AllDayEventStyle provides access to additional style elements used to
		/// display the appearance of all day events.</p>
		///</remarks>
		///<value>A <see cref="Infragistics.WebUI.Shared.Style">Style</see> object.</value>
		[LocalizedCategory("LC_Appearance"), LocalizedDescription("LD_DayOrientedScheduleView_P_AllDayEventStyle")]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		public Style AllDayEventStyle
		{
			get
			{
				Infragistics.WebUI.Shared.Style style = (this.GetSubObject(AllDayEventStyleId) as Infragistics.WebUI.Shared.Style);	
	
				if (style == null)
				{
					style = new Infragistics.WebUI.Shared.Style();
					this.InitializeStyle(AllDayEventStyleId, style);
					this.SetSubObject(AllDayEventStyleId, style);
				}

				return style;
			}

		}

		///<summary>
		///Indicates whether or not the AllDayEventStyle attribute is set or if it should be serialized.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeAllDayEventStyle() { return Infragistics.WebUI.Shared.Style.HasData(this.GetSubObject(AllDayEventStyleId) as Infragistics.WebUI.Shared.Style); }

		///<summary>
		///Resets the AllDayEventStyle attribute of this <see cref="Infragistics.WebUI.WebSchedule.DayOrientedScheduleView">DayOrientedScheduleView</see>.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetAllDayEventStyle() 
		{
			Infragistics.WebUI.Shared.Style style = this.GetSubObject(AllDayEventStyleId) as Infragistics.WebUI.Shared.Style;

			if (style != null) 
			{
				style.Reset();
				this.UpdateDesigner(AllDayEventStyleId);
			}
		}
		#endregion //AllDayEventStyle

		#region CaptionHeaderStyle
		private const string CaptionHeaderStyleId = "CaptionHeaderStyle";

		///<summary>
		///Returns / sets the style to apply to the Day Calendar's caption header.
		///</summary>
		///<remarks>
		///<p class="body">The CaptionHeaderStyle object should be used to provide more style attributes for the caption 
		/// header area.</p>
		///</remarks>
		///<value>A <see cref="Infragistics.WebUI.Shared.Style">Style</see> object.</value>
		[LocalizedCategory("LC_Appearance"), LocalizedDescription("LD_DayOrientedScheduleView_P_CaptionHeaderStyle")]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		public Style CaptionHeaderStyle
		{
			get
			{
				Style style = (this.GetSubObject(CaptionHeaderStyleId) as Style);	
	
				if (style == null)
				{
					style = new Infragistics.WebUI.Shared.Style();
					this.InitializeStyle(CaptionHeaderStyleId, style);
					this.SetSubObject(CaptionHeaderStyleId, style);
				}

				return style;
			}
		}

		///<summary>
		///Indicates whether or not the CaptionHeaderStyle attribute is set or if it should be serialized.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeCaptionHeaderStyle() { return Infragistics.WebUI.Shared.Style.HasData(this.GetSubObject(CaptionHeaderStyleId) as Infragistics.WebUI.Shared.Style); }

		///<summary>
		///Resets the CaptionHeaderStyle attribute of this <see cref="Infragistics.WebUI.WebSchedule.DayOrientedScheduleView">DayOrientedScheduleView</see>.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetCaptionHeaderStyle() 
		{
			Infragistics.WebUI.Shared.Style style = this.GetSubObject(CaptionHeaderStyleId) as Infragistics.WebUI.Shared.Style;

			if (style != null) 
			{
				style.Reset();
				this.UpdateDesigner(CaptionHeaderStyleId);
			}
		}
		#endregion //CaptionHeaderStyle

		#region DayStyle

		private const string DayStyleId = "DayStyle";

		///<summary>
		///Gets/sets the style to apply to the day  box in this control.
		///</summary>
		///<remarks>
		///<p class="body">The DayStyle object should be used to provide more style attributes for the day box.</p>
		///</remarks>
		[PersistenceMode(PersistenceMode.InnerProperty), LocalizedCategory("LC_Appearance"), LocalizedDescription("LD_DayOrientedScheduleView_P_DayStyle")]
		public Infragistics.WebUI.Shared.Style DayStyle
		{
			get
			{
				Infragistics.WebUI.Shared.Style style = (this.GetSubObject(DayStyleId) as Infragistics.WebUI.Shared.Style);	
	
				if (style == null)
				{
					style = new Infragistics.WebUI.Shared.Style();
					this.InitializeStyle(DayStyleId, style);
					this.SetSubObject(DayStyleId, style);
				}

				return style;
			}
		}

		///<summary>
		///Indicates whether or not the DayStyle attribute is set or if it should be serialized.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeDayStyle() { return Infragistics.WebUI.Shared.Style.HasData(this.GetSubObject(DayStyleId) as Infragistics.WebUI.Shared.Style); }

		///<summary>
		///Resets the DayStyle attribute of this <see cref="Infragistics.WebUI.WebSchedule.DayOrientedScheduleView">DayOrientedScheduleView</see>.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetDayStyle() 
		{
			Infragistics.WebUI.Shared.Style style = this.GetSubObject(DayStyleId) as Infragistics.WebUI.Shared.Style;

			if (style != null) 
			{
				style.Reset();
				this.UpdateDesigner(DayStyleId);
			}
		}
		#endregion //DayStyle

		#region DayHeaderStyle
		private const string DayHeaderStyleId = "DayHeaderStyle";

		///<summary>
		///Returns / sets the style to apply to the Day Calendar's day header in the Day Calendar.
		///</summary>
		///<remarks>
		///<p class="body">The DayHeaderStyle object should be used to specify the look of the header for
		/// each day shown.</p>
		///</remarks>
		///<value>A <see cref="Infragistics.WebUI.Shared.Style">Style</see> object.</value>
		[LocalizedCategory("LC_Appearance"), LocalizedDescription("LD_DayOrientedScheduleView_P_DayHeaderStyle")]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		public Style DayHeaderStyle
		{
			get
			{
				Style style = (this.GetSubObject(DayHeaderStyleId) as Style);	
	
				if (style == null)
				{
					style = new Infragistics.WebUI.Shared.Style();
					this.InitializeStyle(DayHeaderStyleId, style);
					this.SetSubObject(DayHeaderStyleId, style);
				}

				return style;
			}
		}
		
		///<summary>
		///Indicates whether or not the DayHeaderStyle attribute is set or if it should be serialized.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeDayHeaderStyle() { return Infragistics.WebUI.Shared.Style.HasData(this.GetSubObject(DayHeaderStyleId) as Infragistics.WebUI.Shared.Style); }

		///<summary>
		///Resets the DayHeaderStyle attribute of this <see cref="Infragistics.WebUI.WebSchedule.DayOrientedScheduleView">DayOrientedScheduleView</see>.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetDayHeaderStyle() 
		{
			Style style = this.GetSubObject(DayHeaderStyleId) as Style;

			if (style != null) 
			{
				style.Reset();
				this.UpdateDesigner(DayHeaderStyleId);
			}
		}
		#endregion //DayHeaderStyle

		#region TodayStyle


		private const string TodayStyleId = "TodayStyle";

		///<summary>
		///Gets/sets the style to apply to the today  box in this control.
		///</summary>
		///<remarks>
		///<p class="body">The TodayStyle object should be used to provide more style attributes for the today box.</p>
		///</remarks>
		[LocalizedCategory("LC_Appearance"), LocalizedDescription("LD_DayOrientedScheduleView_P_TodayStyle"), PersistenceMode(PersistenceMode.InnerProperty)]
		public Infragistics.WebUI.Shared.Style TodayStyle
		{
			get
			{
				Infragistics.WebUI.Shared.Style style = (this.GetSubObject(TodayStyleId) as Infragistics.WebUI.Shared.Style);	
	
				if (style == null)
				{
					style = new Infragistics.WebUI.Shared.Style();
					this.InitializeStyle(TodayStyleId, style);
					this.SetSubObject(TodayStyleId, style);
				}

				return style;
			}

		}

		///<summary>
		///Indicates whether or not the TodayStyle attribute is set or if it should be serialized.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeTodayStyle() { return Infragistics.WebUI.Shared.Style.HasData(this.GetSubObject(TodayStyleId) as Infragistics.WebUI.Shared.Style); }

		///<summary>
		///Resets the TodayStyle attribute of this <see cref="Infragistics.WebUI.WebSchedule.DayOrientedScheduleView">DayOrientedScheduleView</see>.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetTodayStyle() 
		{
			Infragistics.WebUI.Shared.Style style = this.GetSubObject(TodayStyleId) as Infragistics.WebUI.Shared.Style;

			if (style != null) 
			{
				style.Reset();
				this.UpdateDesigner(TodayStyleId);
			}
		}
		#endregion //TodayStyle
		
		#region TodayHeaderStyle
		private const string TodayHeaderStyleId = "TodayHeaderStyle";

		///<summary>
		///Returns / sets the style to apply to the Day Calendar's today header in the Day Calendar.
		///</summary>
		///<seealso cref="Infragistics.WebUI.WebSchedule.DayOrientedScheduleView"/>
		///<remarks>
		///<p class="body">The TodayHeaderStyle object should be used to provide more style attributes for the
		/// today's date.</p>
		///</remarks>
		///<value>A <see cref="Infragistics.WebUI.Shared.Style">Style</see> object.</value>
		[LocalizedCategory("LC_Appearance"), LocalizedDescription("LD_DayOrientedScheduleView_P_TodayHeaderStyle")]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		public Style TodayHeaderStyle
		{
			get
			{
				Style style = (this.GetSubObject(TodayHeaderStyleId) as Style);	
	
				if (style == null)
				{
					style = new Infragistics.WebUI.Shared.Style();
					this.InitializeStyle(TodayHeaderStyleId, style);
					this.SetSubObject(TodayHeaderStyleId, style);
				}

				return style;
			}
		}
		
		///<summary>
		///Indicates whether or not the TodayHeaderStyle attribute is set or if it should be serialized.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeTodayHeaderStyle() { return Infragistics.WebUI.Shared.Style.HasData(this.GetSubObject(TodayHeaderStyleId) as Infragistics.WebUI.Shared.Style); }

		///<summary>
		///Resets the TodayHeaderStyle attribute of this <see cref="Infragistics.WebUI.WebSchedule.DayOrientedScheduleView">DayOrientedScheduleView</see>.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetTodayHeaderStyle() 
		{
			Style style = this.GetSubObject(TodayHeaderStyleId) as Style;

			if (style != null) 
			{
				style.Reset();
				this.UpdateDesigner(TodayHeaderStyleId);
			}
		}
		#endregion //TodayHeaderStyle


		#region MultiDayEventArrowLeftStyle

		private const string MultiDayEventArrowLeftStyleId = "MultiDayEventArrowLeft";

		///<summary>
		///Returns / sets the style to apply to the Day Calendar's MultiDay arrow (left) in the Day Calendar.
		///</summary>
		///<remarks>
		///<p class="body">The MultiDayEventArrowLeftStyle object should be used to provide more style attributes for the
		/// MultiDayEventArrowLeft.</p>
		///</remarks>
		[PersistenceMode(PersistenceMode.InnerProperty), LocalizedCategory("LC_Appearance"), LocalizedDescription("LD_WebMonthView_P_MultiDayEventArrowLeftStyle")]
		public Style MultiDayEventArrowLeftStyle
		{
			get
			{
				Style style = (this.GetSubObject(MultiDayEventArrowLeftStyleId) as Style);	
	
				if (style == null)
				{
					style = new Infragistics.WebUI.Shared.Style();
					this.InitializeStyle(MultiDayEventArrowLeftStyleId, style);
					this.SetSubObject(MultiDayEventArrowLeftStyleId, style);
				}

				return style;
			}
		}

		///<summary>
		///Indicates whether or not the MultiDayEventArrowLeftStyle attribute is set or if it should be serialized.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeMultiDayEventArrowLeftStyle() { return Infragistics.WebUI.Shared.Style.HasData(this.GetSubObject(MultiDayEventArrowLeftStyleId) as Infragistics.WebUI.Shared.Style); }

		///<summary>
		///Resets the MultiDayEventArrowLeftStyle attribute of this <see cref="Infragistics.WebUI.WebSchedule.DayOrientedScheduleView">DayOrientedScheduleView</see>.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetMultiDayEventArrowLeftStyle() 
		{
			Infragistics.WebUI.Shared.Style style = this.GetSubObject(MultiDayEventArrowLeftStyleId) as Infragistics.WebUI.Shared.Style;

			if (style != null) 
			{
				style.Reset();
				this.UpdateDesigner(MultiDayEventArrowLeftStyleId);
			}
		}
		#endregion //MultiDayEventArrowLeftStyle

		#region MultiDayEventArrowRightStyle
		private const string MultiDayEventArrowRightStyleId = "MultiDayEventArrowRight";

		///<summary>
		///Returns / sets the style to apply to the Day Calendar's MultiDay arrow (right) in the Day Calendar.
		///</summary>
		///<remarks>
		///<p class="body">The MultiDayEventArrowRightStyle object should be used to provide more style attributes for the
		/// MultiDayEventArrowRight.</p>
		///</remarks>
		///<value>A <see cref="Infragistics.WebUI.Shared.Style">Style</see> object.</value>
		[LocalizedCategory("LC_Appearance"), PersistenceMode(PersistenceMode.InnerProperty), LocalizedDescription("LD_WebMonthView_P_MultiDayEventArrowRightStyle")]
		public Style MultiDayEventArrowRightStyle
		{
			get
			{
				Style style = (this.GetSubObject(MultiDayEventArrowRightStyleId) as Style);	
	
				if (style == null)
				{
					style = new Infragistics.WebUI.Shared.Style();
					this.InitializeStyle(MultiDayEventArrowRightStyleId, style);
					this.SetSubObject(MultiDayEventArrowRightStyleId, style);
				}

				return style;
			}
		}
		
		///<summary>
		///Indicates whether or not the MultiDayEventArrowRightStyle attribute is set or if it should be serialized.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeMultiDayEventArrowRightStyle() { return Infragistics.WebUI.Shared.Style.HasData(this.GetSubObject(MultiDayEventArrowRightStyleId) as Infragistics.WebUI.Shared.Style); }

		///<summary>
		///Resets the MultiDayEventArrowRightStyle attribute of this <see cref="Infragistics.WebUI.WebSchedule.DayOrientedScheduleView">DayOrientedScheduleView</see>.
		///</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetMultiDayEventArrowRightStyle() 
		{
			Style style = this.GetSubObject(MultiDayEventArrowRightStyleId) as Style;

			if (style != null) 
			{
				style.Reset();
				this.UpdateDesigner(MultiDayEventArrowRightStyleId);
			}
		}
		#endregion //MultiDayEventArrowRightStyle


		/// <summary>
		/// Hidden. See <see cref="Infragistics.WebUI.WebControls.WebControlBase.AccessKey" />
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public override string AccessKey
		{
			get{return base.AccessKey;}
			set{base.AccessKey = value;}
		}

		/// <summary>
		/// Hidden. See <see cref="Infragistics.WebUI.WebControls.WebControlBase.Enabled" />
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public override bool Enabled
		{
			get { return base.Enabled;}
			set{ base.Enabled = value;}
		}
		#endregion Styles

		#region DayHeaderFormatString

		private const string DayHeaderFormatStringId = "DayHeaderFormatString";
		/// <summary>
		/// Specify optional .NET or custom date format string to use when <see cref="WebScheduleInfo.DayDisplayMode" /> is set to Formatted.
		/// </summary>
		/// <remarks>
		///		<p class="body">The .NET framework standard date format strings used here are “d” and “dddd”. However, any number for 
		///       combinations of custom "day" format strings might be used. (e.g. "dd/m" or "dddd md")</p>
		/// </remarks>
		/// <seealso cref="Infragistics.WebUI.WebSchedule.WebScheduleInfo.DayDisplayMode"/>
		[LocalizedCategory("LC_Appearance"),PersistenceMode(PersistenceMode.Attribute),LocalizedDescription("LD_DayOrientedScheduleView_P_DayHeaderFormatString")]
		[DefaultValue("")]
		public string DayHeaderFormatString
		{
			get { return this.GetValue(DayHeaderFormatStringId, string.Empty); }

			set { this.SetValue(DayHeaderFormatStringId,value); }
		}

		#endregion //DayHeaderFormatString

		#region Tag

		private object _tag;
		/// <summary>
		/// Returns or sets an object reference to any object to be associated with the current WebSchedule control.  This was added to 
		///				allow the developer more flexibility in how they want to use the WebSchedule Controls.
		/// </summary>
		/// <remarks>
		/// 		<p class="body">Similar to <see>System.Windows.Forms.WebControl.Tag</see>, this property lets the developer associate virtually any 
		///		object with the control.</p>
		/// <para class="body">This feature simplifies building the association between object references and instances of the control. One instance where this 
		///		becomes extremely useful is when creating lists of WebSchedule controls and working with them.  Then... when selecting from a list 
		///		and toggling between screen objects you do not have to do an extra search to fetch the needed control.</para>
		/// 
		/// </remarks>
		/// 
		[Browsable(false)]
		public object Tag
		{
			get { return _tag; }

			set { _tag = value; }
		}

		#endregion //Tag

		#endregion New Properties

	}
}
