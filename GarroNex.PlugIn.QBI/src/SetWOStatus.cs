/*
 * A dialog for picking a work-order status from a combo box that Load fills. The first entry is
 * Guid.Empty, labelled as allowed or prohibited for any status according to PreStatus. After it
 * come the rows of the aWorkorderStatus list, keyed by Guid. Callers set SelectedStatus and
 * PreStatus before the form loads, because both are only read in Load. After the form closes with
 * OK, the chosen Guid is read back through SelectedStatus.
 */
using System;

using System.ComponentModel;

using System.Drawing;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBI
{
	public class SetWOStatus : global::GarroNex.PlugIn.QBI.SetBase
	{
		private global::Infragistics.Win.UltraWinEditors.UltraComboEditor ucoSRStatus;
		private global::Infragistics.Win.Misc.UltraLabel ultraLabel1;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public SetWOStatus()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if( components != null )
					components.Dispose();
			}
			base.Dispose( disposing );
		}


		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.ucoSRStatus = new global::Infragistics.Win.UltraWinEditors.UltraComboEditor();
			this.ultraLabel1 = new global::Infragistics.Win.Misc.UltraLabel();
			((System.ComponentModel.ISupportInitialize)(this.ucoSRStatus)).BeginInit();
			this.SuspendLayout();
			// 
			// ucoSRStatus
			// 
			this.ucoSRStatus.LimitToList = true;
			this.ucoSRStatus.Location = new System.Drawing.Point(32, 312);
			this.ucoSRStatus.Name = "ucoSRStatus";
			this.ucoSRStatus.Size = new System.Drawing.Size(557, 24);
			this.ucoSRStatus.TabIndex = 29;
			// 
			// ultraLabel1
			// 
			this.ultraLabel1.Location = new System.Drawing.Point(32, 293);
			this.ultraLabel1.Name = "ultraLabel1";
			this.ultraLabel1.Size = new System.Drawing.Size(557, 19);
			this.ultraLabel1.TabIndex = 30;
			// 
			// SetWOStatus
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(637, 408);
			this.Controls.Add(this.ultraLabel1);
			this.Controls.Add(this.ucoSRStatus);
			this.Name = "SetWOStatus";
			this.Text = "";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.SetWOStatus_Closing);
			this.Load += new System.EventHandler(this.SetWOStatus_Load);
			this.Controls.SetChildIndex(this.ucoSRStatus, 0);
			this.Controls.SetChildIndex(this.ultraLabel1, 0);
			((System.ComponentModel.ISupportInitialize)(this.ucoSRStatus)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		private Guid _status = Guid.Empty;
		/// <summary>
		/// Startup status
		/// </summary>
		public Guid SelectedStatus
		{
			get
			{
				// Reads the combo's current item rather than _status, so this works only after
				// Load has filled and selected an item.
				return (Guid)ucoSRStatus.SelectedItem.DataValue;
			}
			set
			{
				// The value is only stored here and is applied in Load when a list row's Guid
				// matches it.
				_status = value;
			}

		}
		private bool _prestat = true;
		public bool PreStatus
		{
			set
			{
				_prestat = value;
			}
		}
		private void SetWOStatus_Load(object sender, System.EventArgs e)
		{
			ultraLabel1.Text = Util.LocaleText.GetLocalizedText("Select a pre-status");
			GARRATO.GarroNex.BLL.GenericNVList SROStatuses = GARRATO.GarroNex.BLL.GenericNVList.GetList(
				"aWorkorderStatus", "aID", "aName", true, false, false);

			// The Guid.Empty entry is selected first as the default and stays selected unless a
			// list row matches _status.
			if (_prestat)
				ucoSRStatus.SelectedItem = ucoSRStatus.Items.Add(Guid.Empty, "ALLOWED [for any WO status]");
			else
				ucoSRStatus.SelectedItem = ucoSRStatus.Items.Add(Guid.Empty, "PROHIBITED [for any WO status]");

			foreach (System.Collections.DictionaryEntry de in SROStatuses.BindableList)
			{
				// Keys are parsed as Guid, so a key in any other format throws FormatException.
				Guid guid = new Guid(de.Key.ToString());
				Infragistics.Win.ValueListItem vli = ucoSRStatus.Items.Add(guid, de.Value.ToString());
				if (_status == guid)
					ucoSRStatus.SelectedItem = vli;
			}
		}

		private void SetWOStatus_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
		}
		public override void btnOK_Click(Object sender, System.EventArgs e)
		{
			// ClosingHandled is set before Close because Close raises the Closing event.
			ClosingHandled = true;
			DialogResult = DialogResult.OK;
			Close();
		}

	
	}
}
