using System.Collections;
using System.Text;
using System.Web.UI;

using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebControls;

namespace Infragistics.WebUI.WebDialog
{
    /// <summary>
    /// Custom renderer for the WebDialogManager control
    /// </summary>
    public class WebDialogManagerRenderer : SmartRenderer
    {
        /// <summary>
        /// Create a new instance of the full featured WebDialogManager renderer
        /// </summary>
        /// <param name="smartWebControl">SmartWebControl for the control being rendered</param>
        /// <param name="webAgent">WebAgent object created by the control</param>
        public WebDialogManagerRenderer( SmartWebControl smartWebControl, WebAgent webAgent ) :  base(smartWebControl, webAgent)
        {
        }

        /// <summary>
        /// Add public properties for the script library to evaluate
        /// </summary>
        /// <param name="propertyList">ArrayList of properties to be manipulated</param>
        protected override void RenderControlProperties(ArrayList propertyList, StringBuilder buffer)
        {
            WebDialogManager manager = (WebDialogManager)this.smartWebControl;

            if (manager.ContentUrl != null)
                propertyList.Add(manager.ContentUrl.ToString());
            else
                propertyList.Add(string.Empty);

            if (manager.Caption != null)
                propertyList.Add(manager.Caption.ToString());
            else
                propertyList.Add(string.Empty);

            propertyList.Add(manager.FormWidth);
            propertyList.Add(manager.FormHeight);
            propertyList.Add(manager.Modality);

            base.RenderControlProperties(propertyList, buffer);
        }

        /// <summary>
        /// Add public properties to the script library for the design head mode of the control
        /// </summary>
        /// <param name="writer"></param>
        public override void RenderContents(HtmlTextWriter writer)
        {
            // Only enter this code if this component is in design time
            if(Page.Site != null && Page.Site.DesignMode)
            {
                writer.Write("WebDialogManager");
            }
        }
    }
}
