using System;
using System.Web.UI;
using System.Globalization;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Shared.Render;

namespace Infragistics.WebUI.WebSchedule
{
	internal class MultiResourceViewCaption : UIElement
	{
		#region Constructor
		internal MultiResourceViewCaption( RenderContextBase context, out IUIHierarchyNode node )
			: base( context, out node )
		{
			_nfi = new NumberFormatInfo();
			_nfi.NumberDecimalDigits = 2;
			_nfi.NumberDecimalSeparator = ".";
		}
		#endregion Constructor

		#region Protected Methods
		#region Render
		public override void Render(HtmlTextWriter writer)
		{
			// Get passed RenderContextBase object
			_rcBase = Target as RenderContextBase;

			if ( _rcBase == null )
				return;

			// Get the view
			_view = _rcBase.View as WebScheduleViewBase;

			if ( _view == null )
				return;

			// Write div ubject starting tag
			writer.AddAttribute( "uie", "MRC" );
			writer.AddStyleAttribute( HtmlTextWriterStyle.Overflow, "hidden" );
			writer.AddStyleAttribute( HtmlTextWriterStyle.WhiteSpace, "nowrap" );
			writer.AddStyleAttribute( HtmlTextWriterStyle.Height, "auto" );
			writer.RenderBeginTag( HtmlTextWriterTag.Div );

			// Calculate button percent - if unassigned resource is enabled, then buttons can be 100 symetrical
			// sized percents (1/7th,1/7th,1/7&,1/7th,1/7th,1/7th,1/7th).  But if Unassigned resource is not
			// enabled, then buttons can be
			// 1/6th,1/6th,1/6th,1/6th,1/6th,1/6th .  To make up the difference, exclude unassigned.
			if ( _view.webScheduleInfo.EnableUnassignedResource )
				_btnPercent = 100.0 / (double)_view.WebScheduleInfo.VisibleResources.Count;
			else
				_btnPercent = 100.0 / (double)(_view.WebScheduleInfo.VisibleResources.Count - 1);

			_btnPercent = Math.Round( _btnPercent, 2 );

			// Iterate over resources
			foreach ( Resource res in _view.WebScheduleInfo.VisibleResources )
			{
				// Render buttons
				if ( _view.WebScheduleInfo.EnableUnassignedResource || !res.IsUnassigned )
					RenderButton( writer, res );
			}

			// Close div object tag
			writer.RenderEndTag();
		}
		#endregion Render
		#endregion Protected Methods

		#region Private/Internal Methods
		private void RenderButton( HtmlTextWriter writer, Resource resource )
		{
			// Button start tag
			writer.AddAttribute( "uie", string.Format( "RBUT{0}", resource.Key ) );
			writer.AddAttribute( HtmlTextWriterAttribute.Tabindex, "-1" );

			// HideFocus
			writer.AddAttribute( "hidefocus", "true" );

			// Disabled
			if ( !_view.Enabled )
				writer.AddAttribute( HtmlTextWriterAttribute.Disabled, "true" );

			writer.AddAttribute( HtmlTextWriterAttribute.Type, "button" );

			// Render style
			Style mergeStyle = _view.ResourceButtonStyle;

			// Merge in resource style
			if ( resource.HasStyle )
				mergeStyle = AppendStyle( mergeStyle, resource.Style );

			// Merge in custom looping style
			if ( resource.LoopedStyle != null )
				mergeStyle = AppendStyle( mergeStyle, resource.LoopedStyle );

			// Is this the active resource ?
			if ( resource.Key.Equals( _view.webScheduleInfo.ActiveResource.Key ) )
				mergeStyle = AppendStyle( mergeStyle, _view.ResourceButtonActiveStyle );
			else
				mergeStyle = AppendStyle( mergeStyle, _view.FadedAppointmentStyle );

			RenderStyle( writer, mergeStyle );

			// Button Size (width only!)
			writer.AddStyleAttribute( HtmlTextWriterStyle.Width, string.Format( _nfi, "{0:0.00}%", _btnPercent ) );

			// Label type stuff
			writer.AddStyleAttribute( HtmlTextWriterStyle.WhiteSpace, "nowrap" );
			writer.AddStyleAttribute( HtmlTextWriterStyle.Overflow, "hidden" );

			// Render tooltip
			writer.AddAttribute( HtmlTextWriterAttribute.Title, resource.Name );

			writer.RenderBeginTag( HtmlTextWriterTag.Button );

			// Label start tag
			writer.RenderBeginTag( HtmlTextWriterTag.Label );
			writer.WriteEncodedText( resource.Name );

			// Label close tag
			writer.RenderEndTag();

			// Close button tag
			writer.RenderEndTag();
		}
		#endregion // Private/Internal Methods

        #region Private/Internal Variables

        private WebScheduleViewBase _view;
		private RenderContextBase   _rcBase;
		private double					_btnPercent;
		private NumberFormatInfo		_nfi;
		#endregion Private/Internal Variables
	}
}
