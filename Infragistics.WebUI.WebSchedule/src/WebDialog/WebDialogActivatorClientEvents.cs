using System.ComponentModel;

using Infragistics.WebUI.WebControls;

namespace Infragistics.WebUI.WebDialog
{
	/// <summary>
	/// Represents client side events of the WebDialogActivator control.
	/// </summary>
	public class WebDialogActivatorClientEvents : SmartClientEvents
	{		
		#region Constructors
		
		internal WebDialogActivatorClientEvents ( object owner, bool trackViewState ) : base( owner, trackViewState ) 
		{
		}

		#endregion //Constructors

		#region constants
		private static readonly string[] clientNames = new string[] { "DialogLoading", "DialogLoaded", "DialogValidating", "DialogValidated", "DialogClosing", "DialogClosed" };

		#endregion //constants

		#region Properties

		#region DialogLoading
		/// <summary>
		/// Name of the JavaScript function to be exceuted when the element is loading.
		/// </summary>
		[LocalizedDescription("LC_WebDialogActivator_P_DialogLoading")]
		[DefaultValue( "" )]
		[NotifyParentProperty( true )]
		public string DialogLoading
		{
			get
			{
				return base.GetValue( clientNames[0], string.Empty );
			}

			set
			{
				base.SetValue( clientNames[0], value );
			}
		}		
		#endregion DialogLoading

		#region DialogLoaded
		/// <summary>
		/// Name of the JavaScript function to be exceuted when the element is loaded.
		/// </summary>
		[LocalizedDescription("LC_WebDialogActivator_P_DialogLoaded")]
		[DefaultValue( "" )]
		[NotifyParentProperty( true )]
		public string DialogLoaded
		{
			get
			{
				return base.GetValue( clientNames[1], string.Empty );
			}

			set
			{
				base.SetValue( clientNames[1], value );
			}
		}		
		#endregion DialogLoaded

		#region DialogValidating
		/// <summary>
		/// Name of the JavaScript function to be exceuted when the dialog element is validating information.
		/// </summary>
		[LocalizedDescription("LC_WebDialogActivator_P_DialogValidating")]
		[DefaultValue( "" )]
		[NotifyParentProperty( true )]
		public string DialogValidating
		{
			get
			{
				return base.GetValue( clientNames[2], string.Empty );
			}

			set
			{
				base.SetValue( clientNames[2], value );
			}
		}
		#endregion DialogValidating

		#region DialogValidated
		/// <summary>
		/// Name of the JavaScript function to be exceuted when the dialog element is validated.
		/// </summary>
		[LocalizedDescription("LC_WebDialogActivator_P_DialogValidated")]
		[DefaultValue( "" )]
		[NotifyParentProperty( true )]
		public string DialogValidated
		{
			get
			{
				return base.GetValue( clientNames[3], string.Empty );
			}

			set
			{
				base.SetValue( clientNames[3], value );
			}
		}
		#endregion DialogValidated

		#region DialogClosing
		/// <summary>
		/// Name of the JavaScript function to be exceuted when the dialog element is closing.
		/// </summary>
		[LocalizedDescription("LC_WebDialogActivator_P_DialogClosing")]
		[DefaultValue( "" )]
		[NotifyParentProperty( true )]
		public string DialogClosing
		{
			get
			{
				return base.GetValue( clientNames[4], string.Empty );
			}

			set
			{
				base.SetValue( clientNames[4], value );
			}
		}
		#endregion DialogClosing

		#region DialogClosed
		/// <summary>
		/// Name of the JavaScript function to be exceuted when the dialog element is closed.
		/// </summary>
		[LocalizedDescription("LC_WebDialogActivator_P_DialogClosed")]
		[DefaultValue( "" )]
		[NotifyParentProperty( true )]
		public string DialogClosed
		{
			get
			{
				return base.GetValue( clientNames[5], string.Empty );
			}

			set
			{
				base.SetValue( clientNames[5], value );
			}
		}
		#endregion DialogClosed

		#endregion //Properties

        #region Base Class Overridden Methods

		#region GetClientEventNameList
		protected override string[] GetClientEventNameList()
		{
			return clientNames;
		}
		#endregion GetClientEventNameList

        #endregion //Base Class Overridden Methods
	}
}
