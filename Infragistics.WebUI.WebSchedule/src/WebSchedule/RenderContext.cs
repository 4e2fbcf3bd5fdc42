using System;

using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebControls;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Context used for rendering a view.
	/// </summary>
	/// <remarks>
	/// <p class="body">Concrete classes and context delegates available for use by all views but typically need to be derived for specific view classes.
	/// <br />
	/// <br />
	/// For example the MonthView has two concrete classes: <code>MonthViewRenderContext</code> which is the context used for the classic style calendar and the <code>GridMonthViewRenderContext</code>
	/// which is the context for the grid style calendar. All view property values that the control needs are passed in using context data members.</p>
	/// </remarks>
	public abstract class RenderContextBase
	{
		Infragistics.WebUI.WebControls.SmartWebControl view;
		Infragistics.WebUI.WebControls.SmartRenderer renderer;

        private delegate string ImageDirectoryAccessorDelegate();
        private ImageDirectoryAccessorDelegate getImageDirectory;
        private string cachedImagePath = string.Empty;

        protected RenderContextBase()		
        {
            this.getImageDirectory = new ImageDirectoryAccessorDelegate(GetImageDirectoryFromView);
        }

        private string GetImageDirectoryFromView()
        {
            return this.view.ImageDirectory;
        }

        private string GetImageDirectoryFromCache()
        {
            return this.cachedImagePath;
        }
        
        /// <summary>
		/// Returns or sets the <b>WebControl</b> being rendered.
		/// </summary>
		/// <value>
		/// This value should be cast to the WebControl type. ie.  WebMonthCalendar as View.
		/// <br />
		/// <br />
		/// Use any of the exposed WebMonthCalendar PropertyName methods for either displaying or changing the properties invoked in the rendering of the WebMonthCalendar.
		/// </value>
		public Infragistics.WebUI.WebControls.SmartWebControl View
		{
			get {	return this.view;}
			set {	this.view = value;}
		}

		/// <summary>
        /// Returns or sets the <b>Renderer</b> to be used in drawing the WebControl.
		/// </summary>
		/// <remarks>
		/// The Renderer creates and processes the HTML directives to be rendered for customizing the WebControl.
		/// </remarks>
		public Infragistics.WebUI.WebControls.SmartRenderer Renderer
		{
            get { return this.renderer; }
            set { this.renderer = value; }
		}

		/// <summary>
		/// Returns or sets the virtual path to the images folder that contains images for rendering.
		/// </summary>
		public string ImageDirectory
		{
            get { return this.getImageDirectory(); }
            set 
            {
                if (this.view == null || this.view.ImageDirectory != value)
                {
                    this.getImageDirectory = new ImageDirectoryAccessorDelegate(GetImageDirectoryFromCache);
                    this.cachedImagePath = value;
                }
                else
                {
                    this.getImageDirectory = new ImageDirectoryAccessorDelegate(GetImageDirectoryFromView);
                }
            }
		}

		/// <summary>
		/// Returns true if the current browser is Firefox.
		/// </summary>
		/// <remarks>
		/// Returns true if the current browser is Firefox.
		/// </remarks>
		/// <value>true if Firefox</value>
		public bool IsFirefox
		{
			get{ return view.Client.IsFirefox; }
		}

		/// <summary>
		/// Returns true if the current browser is Netscape.
		/// </summary>
		/// <remarks>
		/// Returns true if the current browser supports Netscape.
		/// </remarks>
		/// <value>true if Netscape</value>
		public bool IsNetscape
		{
			get{ return view.Client.IsNetscape; }
		}

        /// <summary>
        /// Resolves the image Url.
        /// </summary>
        /// <param name="imageFilename">The image filename.</param>
        /// <returns></returns>
        protected string ImageUrlToPath(string imageFilename)
        {
            return ((IProvideImageDirectoryResolution)this.view).ResolveImageUrl(imageFilename);
        }
	}

    internal class WebScheduleViewRenderContext : RenderContextBase
    {
        WebScheduleInfo info = null;
        StyleContext styleContext;
        TitleBarRenderHelper titleBarRC;


        System.DateTime activeDate = DateTime.MinValue;

        #region Constructors

        protected WebScheduleViewRenderContext(WebScheduleViewBase view, WebScheduleInfo info, Infragistics.WebUI.WebControls.SmartRenderer renderer, StyleContext ctxt)
        {
            this.View = view;
            this.Renderer = renderer;
            this.styleContext = ctxt;
            this.info = info;

            if (!view.IsDesignMode)
            {
                this.activeDate = info == null ? DateTime.MinValue : info.ConvertUtcToTimeZoneTime(info.ActiveDayUtc).Value.Date;
            }
            else
            {
                DateTime today = DateTime.Today;

                //Use arbitrary Date for ActiveDay to prevent a rather confusing capionheader
                //ie.  month nav button have one design date look and another when the control is rendered.
                //     in its runtime instance
                this.activeDate = new DateTime(today.Year, today.Month, (today.Day == 15)? 8 : 15);
            }

            if (view.CaptionHeaderVisible)
            {
                this.titleBarRC = view.NavigationButtonsVisible ?
                                  new TitleBarRenderHelper(view.NavigationButtonStyle) :
                                      new TitleBarRenderHelper(null);
            }
            else
            {
                this.titleBarRC = TitleBarRenderHelper.Empty;
            }

        }

        #endregion Construction


        #region Properties

        internal bool ShowCaptionHeader   { get { return this.titleBarRC.ShowCaptionHeader;   } }
        internal bool ShowNavButtons      { get { return this.titleBarRC.ShowNavButtons;      } }
        internal bool HasNavigationButtonStyle
        {
            get { return this.titleBarRC.HasNavigationButtonStyle; }
        }
        internal Infragistics.WebUI.Shared.Style NavigationButtonStyle { get { return this.titleBarRC.NavigationButtonStyle; } }
        

        /// <summary>
        /// Returns the <see cref="Infragistics.WebUI.WebSchedule.StyleContext"/> to render the view.
        /// </summary>
        public StyleContext StyleContext { get { return this.styleContext; }	}

        internal WebScheduleInfo ScheduleInfo { get { return info; } }

        protected System.Globalization.CultureInfo CultureInfo { get { return this.info.CultureInfoResolved; }}

        #endregion Properties

        #region Methods

        #region IsDayActive

        /// <summary>
        /// Method to evaluate whether a date matches the calendars set "ActiveDay."
        /// </summary>
        /// <param name="yourDate"></param>
        /// <returns>true if the yourDate is equal to ActiveDay</returns>
        public bool IsDayActive(DateTime yourDate)
        {
            return yourDate.Date == this.activeDate;
        }



        #endregion IsDayActive

        #endregion Methods

        private class TitleBarRenderHelper
        {
            public static TitleBarRenderHelper Empty = new TitleBarRenderHelper();

            private bool isCaptionHeaderVisible;
            private bool areNavigationButtonsVisible;
            private Style navigationButtonsStyle;

            private TitleBarRenderHelper() { }

            internal TitleBarRenderHelper(Style navButtonStyle)
            {
                this.areNavigationButtonsVisible = navButtonStyle != null;
                this.isCaptionHeaderVisible = true;
                this.navigationButtonsStyle = navButtonStyle;
            }

            public bool ShowCaptionHeader { get { return isCaptionHeaderVisible; } }
            public bool ShowNavButtons { get { return areNavigationButtonsVisible; } }
            public bool HasNavigationButtonStyle { get { return navigationButtonsStyle != null && !navigationButtonsStyle.IsEmpty(); } }
            public Style NavigationButtonStyle { get { return navigationButtonsStyle; } }
        }//TitleBarRenderHelper
    }
}
