using Infragistics.WebUI;
using WebControls=Infragistics.WebUI.WebControls;            
using System.Web.UI;
using System.Web.UI.WebControls;
using System.ComponentModel;
using System;








namespace Infragistics.WebUI.WebDialog
{
	/// <summary>
	/// WebDialogManager component
	/// </summary>
	[ToolboxItem( false ),			
	ParseChildren(true), 	
	ToolboxData("<{0}:WebDialogManager runat=server></{0}:WebDialogManager>"),
	DefaultProperty(""), 
	DefaultEvent("")]
	internal class WebDialogManager : WebControls.SmartWebControl
	{

		#region Private, Internal and Protected Constants
		private const string ContentUrlId = "ContentUrl";
		private const string NameId = "Name";
		private const string CaptionId = "Caption";
		private const string FormWidthId = "FormWidth";
		private const string FormHeightId = "FormHeight";
		private const string ModalityId = "Modality";
		#endregion //Private, Internal and Protected Constants

        #region Member Variables

        private string defaultContentUrl;
		private string defaultName;
		private string defaultCaption;
		private int defaultFormWidth;
		private int defaultFormHeight;
		private DialogModality defaultModality = DialogModality.SingleInstanceModal;

        #endregion //Member Variables

		#region Constructor		

		public WebDialogManager() : base ()
		{
		}	
		#endregion //Constructor

		#region Base Class Overridden Methods

		#region CreateSubObject
		protected override System.Web.UI.IStateManager CreateSubObject( string id )
		{
			if ( id == "ClientEvents" )
				return this.ClientEvents;

			return base.CreateSubObject( id );
		}
		#endregion //CreateSubObject

		#region CreateRenderer		
		protected override Infragistics.WebUI.WebControls.SmartRenderer CreateRenderer() 
		{
			return new WebDialogManagerRenderer( this, this.WebAgent );
		}
		#endregion //CreateRenderer

		#region OnPreRender
		protected override void OnPreRender( EventArgs e )
		{
			base.OnPreRender( e );
			
			this.EnsureRenderer();
			this.renderer.PreRender();
		}
		#endregion //OnPreRender
		
		#region RenderContents
		/// <summary>
		/// Renders the dialog html
		/// </summary>
		/// <param name="writer"></param>
		protected override void RenderContents( System.Web.UI.HtmlTextWriter writer )
		{			
			this.EnsureRenderer();
			this.renderer.RenderPostDataField( writer );
			this.renderer.RenderContents( writer );			
			this.renderer.RenderControlCreate( writer, "WebDialogManager" );
		}		
		#endregion //RenderContents				
		#endregion //Base Class Overridden Methods

		#region Properties

		#region Behavior

		#region ContentUrl

		/// <summary>
		/// Gets or sets the link to an external web form to be used as a Dialog form.
		/// </summary>
		[LocalizedCategory( "Behavior" )]	
		[LocalizedDescription("LC_WebDialogManager_P_ContentUrl")]
		[NotifyParentProperty(true)]	
		public string ContentUrl
		{
			get
			{
				return base.GetValue( ContentUrlId, this.defaultContentUrl );
			}

			set
			{
				base.SetValue(ContentUrlId, value );
			}
		}

		#endregion //ContentUrl
		
		#endregion //Behavior

		#region Appearance

		#region Name
		/// <summary>
		/// Gets or sets the name of the Dialog to be used for identification.
		/// </summary>
		[LocalizedCategory( "Appearance" )]	
		[LocalizedDescription("LC_WebDialogManager_P_Name")]
		[NotifyParentProperty(true)]	
		[DefaultValue("")]
		public string Name
		{
			get
			{
                return base.GetValue( NameId, this.defaultName );
			}

			set
			{
                base.SetValue(NameId, value );
			}
		}

		#endregion //Name
		
		#region Caption
		/// <summary>
		/// Gets or sets the caption of the current Dialog.
		/// </summary>
		[LocalizedCategory( "Appearance" )]	
		[LocalizedDescription("LC_WebDialogManager_P_Caption")]
		[NotifyParentProperty(true)]	
		[DefaultValue("")]
		public string Caption
		{
			get
			{
				return base.GetValue( CaptionId, this.defaultCaption );
			}

			set
			{
				base.SetValue(CaptionId, value );
			}
		}

		#endregion //Caption
		
		#region FormWidth
		/// <summary>
		/// Gets or sets the width in pixels of the Dialog to be used when rendering.
		/// </summary>
		[LocalizedCategory( "Appearance" )]	
		[LocalizedDescription("LC_WebDialogManager_P_FormWidth")]
		[NotifyParentProperty(true)]	
		public int FormWidth
		{
			get
			{ 
				return base.GetValue( FormWidthId, this.defaultFormWidth );
			}

			set
			{
				base.SetValue(FormWidthId, value );
			}
		}
		#endregion FormWidth
		
		#region FormHeight
		/// <summary>
		/// Gets or sets the height in pixels of the Dialog to be used when rendering.
		/// </summary>
		[LocalizedCategory( "Appearance" )]	
		[LocalizedDescription("LC_WebDialogManager_P_FormHeight")]
		[NotifyParentProperty(true)]	
		public int FormHeight
		{
			get
			{ 
				return base.GetValue( FormHeightId, this.defaultFormHeight );
			}

			set
			{
				base.SetValue(FormHeightId, value );
			}
		}
		#endregion FormHeight
		
		#endregion //Appearance

		#region FormModal

		/// <summary>
		/// It defines the modality of the Dialog element.
		/// </summary>
		[LocalizedCategory( "Behavior" )]	
		[LocalizedDescription("The mode of the Dialog")]
		[NotifyParentProperty(true)]	
		public DialogModality Modality
		{
			get
			{ 
				return (DialogModality)(base.GetValue( ModalityId, this.defaultModality ));
			}

			set
			{
				base.SetValue(ModalityId, value );
			}
		}		
		#endregion FormModal

		#region ClientEvents

		/// <summary>
		/// Returns a <see cref="WebDialogManagerClientEvents">WebDialogManagerClientEvents</see> object containing information about the client side events that can be defined.
		/// </summary>
		[ LocalizedDescription("LC_WebDialogManager_P_ClientEvents")]
		[NotifyParentProperty(true)]	
		[TypeConverter(typeof(ExpandableObjectConverter)),
		PersistenceMode(PersistenceMode.InnerProperty)]
		public WebDialogManagerClientEvents ClientEvents
		{
			get
			{
				WebDialogManagerClientEvents clientEvents = this.GetSubObject( "ClientEvents" ) as WebDialogManagerClientEvents;

				if ( clientEvents == null )
				{
					clientEvents = new WebDialogManagerClientEvents( this, this.IsTrackingViewState );
					this.SetSubObject( "ClientEvents", clientEvents );
				}

				return clientEvents;
			}
		}
		
		#endregion //ClientEvents



		#endregion Properties

		#region GetControlType
		public override System.Type GetControlType()
		{
			return typeof( WebDialogManager );
		}
		#endregion //GetControlType
	}
}
