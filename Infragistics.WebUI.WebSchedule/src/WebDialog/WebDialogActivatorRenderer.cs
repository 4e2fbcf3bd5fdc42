using System;
using System.Collections;
using System.Text;


using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebControls;

namespace Infragistics.WebUI.WebDialog
{
	/// <summary>
	/// Renders the client side initialization of the WebDialogActivator.
	/// </summary>
	public class WebDialogActivatorRenderer : SmartRenderer
	{
		public WebDialogActivatorRenderer( SmartWebControl smartWebControl, WebAgent webAgent ) : base( smartWebControl, webAgent )
		{
		}

		#region RenderContents
		public override void RenderContents( System.Web.UI.HtmlTextWriter writer )
		{
			
		}		
		#endregion //RenderContents

		#region RenderControlProperties
		/// <summary>
		/// This method is used to collect the minimal list of values necessary for the initialization of the dialog activator
		/// </summary>
		/// <param name="propertyList">Ordered list of object to be serialized</param>
		/// <param name="buffer">StringBuffer</param>
		protected override void RenderControlProperties( ArrayList propertyList, StringBuilder buffer ) 
		{
			if( ((WebDialogActivator)this.smartWebControl).ContentUrl != null )
				propertyList.Add( ((WebDialogActivator)this.smartWebControl).ContentUrl.ToString() );
			else
				propertyList.Add( String.Empty );
			if( ((WebDialogActivator)this.smartWebControl).Caption != null )
				propertyList.Add( ((WebDialogActivator)this.smartWebControl).Caption.ToString() );
			else
				propertyList.Add( String.Empty );
			propertyList.Add( ((WebDialogActivator)this.smartWebControl).FormWidth );
			propertyList.Add( ((WebDialogActivator)this.smartWebControl).FormHeight );
			propertyList.Add( ((WebDialogActivator)this.smartWebControl).Modality );

			base.RenderControlProperties( propertyList, buffer );
		}
		#endregion //RenderControlProperties
	}
}
