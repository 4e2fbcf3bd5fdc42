/*
 * A modal dialog that asks how to resolve a time-and-material price difference. The caller sets
 * PriceDescription before showing it. Load copies that text into the header label and preselects
 * the first option. After the dialog closes, the caller reads SelectedResolution to get the chosen
 * action's data value, and checks DialogResult, which the OK and Cancel buttons set.
 */
using System;
using System.Drawing;
using System.Windows;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;

namespace GarroNex.PlugIn.QBOI
{
	/// <summary>
	/// Summary description for FixPriceDifference.
	/// </summary>
	public class FixPriceDifference : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Button oOK;
		private System.Windows.Forms.Button oCancel;
		private Infragistics.Win.Misc.UltraLabel lblPriceDescription;
		private UltraOptionSet grpResolutionAction;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// This is only copied into the label during Load, so it must be set before the form is
		/// shown.
		/// </summary>
		private string _priceDescription;

		public FixPriceDifference()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			
			oCancel.Image = Util.AyaImage( Resources.ResImages.iCancel );
			oOK.Image = Util.AyaImage( Resources.ResImages.iAccept );
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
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
			Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
			Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem4 = new Infragistics.Win.ValueListItem();
			this.oOK = new System.Windows.Forms.Button();
			this.oCancel = new System.Windows.Forms.Button();
			this.lblPriceDescription = new Infragistics.Win.Misc.UltraLabel();
			this.grpResolutionAction = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
			((System.ComponentModel.ISupportInitialize)(this.grpResolutionAction)).BeginInit();
			this.SuspendLayout();
			// 
			// oOK
			// 
			this.oOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.oOK.BackColor = System.Drawing.SystemColors.Control;
			this.oOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.oOK.Location = new System.Drawing.Point(520, 220);
			this.oOK.Name = "oOK";
			this.oOK.Size = new System.Drawing.Size(102, 40);
			this.oOK.TabIndex = 32;
			this.oOK.UseVisualStyleBackColor = false;
			// 
			// oCancel
			// 
			this.oCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.oCancel.BackColor = System.Drawing.SystemColors.Control;
			this.oCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.oCancel.Location = new System.Drawing.Point(14, 221);
			this.oCancel.Name = "oCancel";
			this.oCancel.Size = new System.Drawing.Size(102, 40);
			this.oCancel.TabIndex = 31;
			this.oCancel.UseVisualStyleBackColor = false;
			// 
			// lblPriceDescription
			// 
			appearance9.TextVAlignAsString = "Middle";
			this.lblPriceDescription.Appearance = appearance9;
			this.lblPriceDescription.BackColorInternal = System.Drawing.SystemColors.Window;
			this.lblPriceDescription.Dock = System.Windows.Forms.DockStyle.Top;
			this.lblPriceDescription.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblPriceDescription.Location = new System.Drawing.Point(0, 0);
			this.lblPriceDescription.Name = "lblPriceDescription";
			this.lblPriceDescription.Size = new System.Drawing.Size(630, 89);
			this.lblPriceDescription.TabIndex = 34;
			this.lblPriceDescription.Text = "Resolution options";
			// 
			// grpResolutionAction
			// 
			this.grpResolutionAction.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
			this.grpResolutionAction.Dock = System.Windows.Forms.DockStyle.Top;
			this.grpResolutionAction.ItemOrigin = new System.Drawing.Point(5, 5);
			valueListItem1.DataValue = "update";
			valueListItem1.DisplayText = "Update the price in QuickBooks for this item";
			valueListItem2.DataValue = "ignore";
			valueListItem2.DisplayText = "Ignore the price differences until the next time the order is synced";
			valueListItem3.DataValue = "discard";
			valueListItem3.DisplayText = "Entirely discard your temporary price changes";
			valueListItem4.DataValue = "new";
			valueListItem4.DisplayText = "Make the new price a different price item in QuickBooks";
			this.grpResolutionAction.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3,
            valueListItem4});
			this.grpResolutionAction.ItemSpacingVertical = 8;
			this.grpResolutionAction.Location = new System.Drawing.Point(0, 89);
			this.grpResolutionAction.Name = "grpResolutionAction";
			this.grpResolutionAction.Size = new System.Drawing.Size(630, 121);
			this.grpResolutionAction.TabIndex = 35;

			// 
			// FixPriceDifference
			// 
			this.AcceptButton = this.oOK;
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.CancelButton = this.oCancel;
			this.ClientSize = new System.Drawing.Size(630, 275);
			this.ControlBox = false;
			this.Controls.Add(this.grpResolutionAction);
			this.Controls.Add(this.lblPriceDescription);
			this.Controls.Add(this.oOK);
			this.Controls.Add(this.oCancel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
			this.MinimumSize = new System.Drawing.Size(642, 306);
			this.Name = "FixPriceDifference";
			this.Text = "Resolve Time and Material Price Difference";
			this.Load += new System.EventHandler(this.FixPriceDifference_Load);
			((System.ComponentModel.ISupportInitialize)(this.grpResolutionAction)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		private void FixPriceDifference_Load(object sender, System.EventArgs e)
		{
			Util.SetControlBackQBOIColor(this);
			// If PriceDescription was never set, this replaces the designer text "Resolution
			// options" with null.
			lblPriceDescription.Text = _priceDescription;

			// Preselecting "update" means CheckedItem has a value when SelectedResolution reads
			// it.
			grpResolutionAction.CheckedItem = grpResolutionAction.Items[0];
		}

		public string PriceDescription
		{
			set { _priceDescription = value; }
		}

		public string SelectedResolution
		{
			// Yields "update", "ignore", "discard" or "new", whether the dialog ended with OK or
			// Cancel.
			get { return grpResolutionAction.CheckedItem.DataValue.ToString(); }
		}
	}
}
