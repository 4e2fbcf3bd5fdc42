/*
 * Shows a list of billing mismatches in a grid and lets the user resolve each one through a
 * per-row button. The caller must set MisMatches before the form loads, since Load binds that list
 * as the grid's data source and adds an unbound button column. InitializeRow sets each row's
 * button caption or disables the row, based on the mismatch reason. ClickCellButton opens a dialog
 * matching that reason and then saves the chosen fix to a work order, a part, the QB side, or the
 * integration object. It then deletes the row and sets ChangesMade, and closes the form once the
 * grid has no rows left.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;
using Resources;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.Misc;
using CSLA;
using Infragistics.Win;

namespace GarroNex.PlugIn.QBI
{
    /// <summary>
    /// This form is used to list and resolve problems with billing info
    /// found before invoicing.
    /// </summary>
	public class FixInvoiceProblems : System.Windows.Forms.Form
	{
        #region properties and instance variables

        /// <summary>
        /// The grid.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.UltraGrid w;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;
		/// <summary>
		/// IDs of items whose price is to be overridden
		/// </summary>
		private System.Collections.ArrayList _priceOverrides;
        /// <summary>
        /// A List of missmatches between QB and GarroNex that need to be resolved.
        /// </summary>
        private System.Collections.ArrayList _misMatches;

        /// <summary>
        /// Set when a problem was resolved
        /// </summary>
        private bool _bChangesMade;



        /// <summary>
        /// Use to check if changes were made that affect invoices
        /// so invoice form data can be refreshed
        /// </summary>
        public bool ChangesMade
        {
            // Starts false and is set to true only in ClickCellButton, after a row has been
            // resolved and deleted; nothing resets it.
            get { return _bChangesMade; }
        }

        /// <summary>
        /// Fill the collection that tracks price overrides that were just changed
        /// so invoice listing can refresh
        /// </summary>
        public ArrayList PartPriceOverrides
        {
            // Keeps the caller's list reference, so IDs added in ClickCellButton show up in the
            // caller's list. It must be set before a user picks the resolution that adds to it.
            set { _priceOverrides = value; }
        }

        /// <summary>
        /// Read only in Load, where it becomes the grid's DataSource, so it has to be assigned
        /// before the form is shown.
        /// </summary>
        public ArrayList MisMatches
        {
            set { _misMatches = value; }
        }



        #endregion

        #region constructors

        public FixInvoiceProblems()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
            // The icon is set after InitializeComponent, so it overrides anything the designer
            // set.
            this.Icon = Icons.QBI16icon;
		}

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
		protected override void Dispose( bool disposing )
		{
			// InitializeComponent never creates a container, so components stays null here and
			// only the base dispose does any work.
			if( disposing && components != null )
				components.Dispose();
			base.Dispose( disposing );
		}
        #endregion

        #region Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
		private void InitializeComponent()
		{
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            this.w = new Infragistics.Win.UltraWinGrid.UltraGrid();
            ((System.ComponentModel.ISupportInitialize)(this.w)).BeginInit();
            this.SuspendLayout();
            // 
            // w
            // 
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.w.DisplayLayout.Appearance = appearance1;
            this.w.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.w.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.w.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance7.ForeColor = System.Drawing.SystemColors.GrayText;
            this.w.DisplayLayout.GroupByBox.BandLabelAppearance = appearance7;
            this.w.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.w.DisplayLayout.GroupByBox.Hidden = true;
            appearance6.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance6.BackColor2 = System.Drawing.SystemColors.Control;
            appearance6.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance6.ForeColor = System.Drawing.SystemColors.GrayText;
            this.w.DisplayLayout.GroupByBox.PromptAppearance = appearance6;
            this.w.DisplayLayout.MaxColScrollRegions = 1;
            this.w.DisplayLayout.MaxRowScrollRegions = 1;
            appearance9.BackColor = System.Drawing.SystemColors.Window;
            appearance9.ForeColor = System.Drawing.SystemColors.ControlText;
            this.w.DisplayLayout.Override.ActiveCellAppearance = appearance9;
            appearance10.BackColor = System.Drawing.SystemColors.Highlight;
            appearance10.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.w.DisplayLayout.Override.ActiveRowAppearance = appearance10;
            this.w.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.w.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.w.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.w.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Solid;
            this.w.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance16.BackColor = System.Drawing.SystemColors.Window;
            this.w.DisplayLayout.Override.CardAreaAppearance = appearance16;
            appearance15.BorderColor = System.Drawing.Color.Silver;
            appearance15.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.w.DisplayLayout.Override.CellAppearance = appearance15;
            this.w.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.w.DisplayLayout.Override.CellPadding = 0;
            appearance18.BackColor = System.Drawing.SystemColors.Control;
            appearance18.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance18.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance18.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance18.BorderColor = System.Drawing.SystemColors.Window;
            this.w.DisplayLayout.Override.GroupByRowAppearance = appearance18;
            appearance19.TextHAlignAsString = "Left";
            this.w.DisplayLayout.Override.HeaderAppearance = appearance19;
            this.w.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.w.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance20.BackColor = System.Drawing.SystemColors.Window;
            appearance20.BorderColor = System.Drawing.Color.Silver;
            this.w.DisplayLayout.Override.RowAppearance = appearance20;
            this.w.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance21.BackColor = System.Drawing.SystemColors.ControlLight;
            this.w.DisplayLayout.Override.TemplateAddRowAppearance = appearance21;
            this.w.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.w.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.w.Dock = System.Windows.Forms.DockStyle.Fill;
            this.w.Location = new System.Drawing.Point(0, 0);
            this.w.Name = "w";
            this.w.Size = new System.Drawing.Size(632, 453);
            this.w.TabIndex = 0;
            this.w.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.ultraGrid1_InitializeRow);
            this.w.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.ultraGrid1_ClickCellButton);
            // 
            // FixInvoiceProblems
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(632, 453);
            this.Controls.Add(this.w);
            this.Name = "FixInvoiceProblems";
            this.Text = "FixInvoiceProblems";
            this.Load += new System.EventHandler(this.FixInvoiceProblems_Load);
            ((System.ComponentModel.ISupportInitialize)(this.w)).EndInit();
            this.ResumeLayout(false);

		}
        #endregion
        #region Event handing

        /// <summary>
        /// Fix up grid display formatting per row to reflect differences
        /// between GarroNex and QB
        /// </summary>
        private void ultraGrid1_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {

            //Which mismatch is it?
            switch ((Util.MisMatchReason)e.Row.Cells[StringTable.GetString(991)].Value)
            {

                // The button cell is hidden and the whole row disabled, so the user normally
                // cannot click a button here. ClickCellButton still handles this reason by showing
                // a message.
                case Util.MisMatchReason.NothingToInvoice:
                    {
                        //Nothing to do
                        e.Row.ToolTipText = StringTable.GetString(1036);
                        e.Row.Cells[StringTable.GetString(888)].Hidden = true;
                        e.Row.Activation = Activation.Disabled;
                        break;
                    }
                // The button caption comes from string 1073; the click handler offers the
                // price-resolution dialog.
                case Util.MisMatchReason.PriceDifferent:
                    {
                        //Treat it just like a price override
                        e.Row.Cells[StringTable.GetString(888)].Value = StringTable.GetString(1073);
                        break;
                    }
                // Only Client rows get the string 1113 caption, matching ClickCellButton, where
                // only the Client case sets CanImport to true. Every other object type gets string
                // 1140.
                case Util.MisMatchReason.NotLinkedToQB:
                    {
                        //Only clients can be imported
                        if ((RootObjectTypes)e.Row.Cells[StringTable.GetString(1092)].Value == RootObjectTypes.Client)
                        {
                            e.Row.Cells[StringTable.GetString(888)].Value = StringTable.GetString(1113);
                        }
                        else
                            e.Row.Cells[StringTable.GetString(888)].Value = StringTable.GetString(1140);
                        // Reasons with no case here leave the button cell without a caption, and a
                        // click on one falls to the default branch of ClickCellButton.
                        break;
                    }
            }



        }

        /// <summary>
        /// Handle click of action button for resolution
        /// on a mismatch.  Opens and handles dialog to fix them
        /// Also tells invoice form to refresh when this form is closed if
        /// changes were made.
        /// </summary>
        private void ultraGrid1_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
            // Created only in the NotLinkedToQB case, and disposed in that case's finally block on
            // every return path.
            LinkOrImportAyaObject lk;
            //Which mismatch is it?
            switch ((Util.MisMatchReason)e.Cell.Row.Cells[StringTable.GetString(991)].Value)
            {

                case Util.MisMatchReason.NothingToInvoice:
                    {
                        //Nothing to do
                        MessageBox.Show(StringTable.GetString(1149));
                        return;
                    }
                case Util.MisMatchReason.PriceDifferent:
                    {
                        FixPriceDifference fpd = new FixPriceDifference();
                        // Builds the dialog text from column 1186 as the item name. Column 920 is
                        // shown as the QB price and column 937 as the expected price, both
                        // formatted with the format string from entry 1242.
                        fpd.PriceDescription = e.Cell.Row.Cells[StringTable.GetString(1186)].Value.ToString() + " is " + ((decimal)e.Cell.Row.Cells[StringTable.GetString(920)].Value).ToString(StringTable.GetString(1242)) + " in QuickBooks, but should be " + ((decimal)e.Cell.Row.Cells[StringTable.GetString(937)].Value).ToString(StringTable.GetString(1242));
                        // Cancel returns before the row is deleted, so the problem stays listed
                        // and ChangesMade is unchanged.
                        if (fpd.ShowDialog() == DialogResult.Cancel)
                            return;
                        string resolution = fpd.SelectedResolution;
                        // The chosen resolution is matched against four strings. If none match,
                        // nothing is saved, but control still reaches the end of the method and
                        // the row is deleted.
                        if (resolution == StringTable.GetString(1292))
                        {
                            //Just set it and recalc totals in price overrides.
                            this._priceOverrides.Add((Guid)e.Cell.Row.Cells[StringTable.GetString(952)].Value);
                        }
                        else if (resolution == StringTable.GetString(1307))
                        {
                            // Column 952 holds the ID of the work order item part whose price
                            // differs.
                            Guid id = (Guid)e.Cell.Row.Cells[StringTable.GetString(952)].Value;

                            Workorder w = Workorder.GetWorkorderByRelative(RootObjectTypes.WorkorderItemPart, id);
                            // Looks through every item's parts for the matching ID. Once a part is
                            // saved, w is set to null so the check at the top of the next outer
                            // pass ends the search. The foreach keeps its own enumerator, so
                            // nulling w does not stop that enumeration.
                            foreach (WorkorderItem wi in w.WorkorderItems)
                            {
                                if (w == null)
                                    break;
                                foreach (WorkorderItemPart wip in wi.Parts)
                                {
                                    if (wip.ID == id)
                                    {
                                        // The override is set to the expected price from column
                                        // 937, and the whole work order is saved at once.
                                        wip.PriceOverride = (decimal)e.Cell.Row.Cells[StringTable.GetString(937)].Value;
                                        w.Save();
                                        w = null;
                                        break;
                                    }
                                }
                            }
                        }
                        else if (resolution == StringTable.GetString(1320))
                        {
                            //Part id needed for saving a part so find the part itself.. kinda
                            Guid id = (Guid)e.Cell.Row.Cells[StringTable.GetString(952)].Value;
                            Workorder w = Workorder.GetWorkorderByRelative(RootObjectTypes.WorkorderItemPart, id);
                            // Stays Guid.Empty if no part in the work order has the ID, in which
                            // case the Part record below is not touched.
                            Guid partId = Guid.Empty;
                            foreach (WorkorderItem wi in w.WorkorderItems)
                            {
                                if (w == null)
                                    break;
                                foreach (WorkorderItemPart wip in wi.Parts)
                                {
                                    if (wip.ID == id)
                                    {
                                        // The catalogue part ID is captured before saving, because
                                        // only the work order item part knows which Part to
                                        // update.
                                        partId = wip.PartID;
                                        wip.PriceOverride = (decimal)e.Cell.Row.Cells[StringTable.GetString(937)].Value;
                                        w.Save();
                                        w = null;
                                        break;
                                    }
                                }
                            }
                            if (partId != Guid.Empty)
                            {
                                //Retrieve the part
                                Part prt = Part.GetItem(partId);
                                // Besides the override on this work order, the part's retail price
                                // is set to the same column 937 value and saved.
                                prt.Retail = (decimal)e.Cell.Row.Cells[StringTable.GetString(937)].Value;
                                prt.Save();
                            }
                        }
                        else if (resolution == StringTable.GetString(1339))
                        {
                            // Passes column 1019 as a string key, together with the column 920
                            // price, to Util.ChangeQBItemPrice.
                            Util.ChangeQBItemPrice(e.Cell.Row.Cells[StringTable.GetString(1019)].Value.ToString(), (decimal)e.Cell.Row.Cells[StringTable.GetString(920)].Value);
                        }
                        break;
                    }
                case Util.MisMatchReason.NotLinkedToQB:
                    {
                        // try/finally disposes the dialog whether the user cancels, validation
                        // fails, an import error is shown, or a save throws.
                        lk = new LinkOrImportAyaObject();
                        try
                        {
                            lk.AyaItem = e.Cell.Row.Cells[StringTable.GetString(1186)].Value.ToString();
                            // Starts as the local item name. Cases that link to a chosen QB entry
                            // replace it with that entry's name, and it becomes the new map's
                            // Name.
                            string QBItemName = e.Cell.Row.Cells[StringTable.GetString(1186)].Value.ToString();
                            // True means a new integration map is created after the switch. The
                            // paths that already handle the link themselves clear it.
                            bool bLinkNeeded = true;

                            //What type is it?
                            switch ((RootObjectTypes)e.Cell.Row.Cells[StringTable.GetString(1092)].Value)
                            {
                                case RootObjectTypes.Client:
                                    {

                                        // Clients are the only type offered import as well as
                                        // linking, and they choose from Util.QBClients rather than
                                        // Util.QBItems.
                                        lk.CanImport = true;
                                        lk.QBItems = Util.QBClients;
                                        if (lk.ShowDialog() == DialogResult.Cancel)
                                            return;

                                        // When the choice equals string 1356, the client (ID from
                                        // column 895) is imported rather than linked to an
                                        // existing QB entry.
                                        if (lk.Choice == StringTable.GetString(1356))
                                        {
                                            StringBuilder sb;//Error message

                                            ArrayList result = new ArrayList();
                                            // ImportAyaClient reports problems by adding strings
                                            // to result. An empty list means success, so the break
                                            // skips map creation and the row is resolved.
                                            Util.ImportAyaClient((Guid)e.Cell.Row.Cells[StringTable.GetString(895)].Value, result);
                                            if (result.Count == 0)
                                            {
                                                bLinkNeeded = false;
                                                break;
                                            }
                                            // Each error message is followed by a blank line and
                                            // shown in a box whose text can be copied. The return
                                            // leaves the row in place.
                                            sb = new StringBuilder();
                                            sb.Append(StringTable.GetString(1369));
                                            foreach (string s in result)
                                            {
                                                sb.Append(s);
                                                sb.Append("\r\n\r\n");
                                            }
                                            using (CopyableMessageBox cmb = new CopyableMessageBox(sb.ToString()))
                                            {
                                                cmb.ShowDialog();
                                            }
                                            return;
                                        }
                                        else
                                        {
                                            // A selection must be non-empty and present in
                                            // Util.QBClients.Rows. Otherwise the method returns
                                            // with the row still listed and nothing saved.
                                            if (lk.SelectedQBItem == null || lk.SelectedQBItem == "" || !Util.QBClients.Rows.Contains(lk.SelectedQBItem))
                                                return;

                                            QBItemName = lk.SelectedQBItemName;
                                        }
                                        break;
                                    }
                                /*****************************************
                                *  Normal single link to item in list cases
                                ****************************************/
                                case RootObjectTypes.Part:
                                // Parts and rates share this branch: link only, chosen from
                                // Util.QBItems, and validated against that same table.
                                case RootObjectTypes.Rate:
                                    {
                                        lk.CanImport = false;
                                        lk.QBItems = Util.QBItems;
                                        if (lk.ShowDialog() == DialogResult.Cancel)
                                            return;
                                        if (lk.SelectedQBItem == null || lk.SelectedQBItem == "" || !Util.QBItems.Rows.Contains(lk.SelectedQBItem))
                                            return;

                                        QBItemName = lk.SelectedQBItemName;
                                        break;
                                    }

                                // Outside services are not linked one by one. The chosen QB item
                                // becomes the OutsideServiceChargeAs setting for the whole
                                // integration.
                                case RootObjectTypes.WorkorderItemOutsideService:
                                    {
                                        lk.CanImport = false;
                                        lk.QBItems = Util.QBItems;
                                        if (lk.ShowDialog() == DialogResult.Cancel)
                                            return;
                                        if (lk.SelectedQBItem == null || lk.SelectedQBItem == "" || !Util.QBItems.Rows.Contains(lk.SelectedQBItem))
                                            return;

                                        Util.QDat.OutsideServiceChargeAs = lk.SelectedQBItem;
                                        // The settings are serialized into the integration object
                                        // before saving. Save's result is cast back and replaces
                                        // Util.QBI, so later calls work on the saved instance.
                                        Util.QBI.AIObject = Util.QDat.XMLData;
                                        Util.QBI = (Integration)Util.QBI.Save();
                                        // Cleared only after Save returns, so a save that throws
                                        // leaves the settings marked dirty.
                                        Util.QDat.IsDirty = false;
                                        bLinkNeeded = false;
                                        break;
                                    }

                                // Same pattern as outside services, but it stores the chosen item
                                // as MiscExpenseChargeAs.
                                case RootObjectTypes.WorkorderItemMiscExpense:
                                    {
                                        lk.CanImport = false;
                                        lk.QBItems = Util.QBItems;
                                        if (lk.ShowDialog() == DialogResult.Cancel)
                                            return;
                                        if (lk.SelectedQBItem == null || lk.SelectedQBItem == "" || !Util.QBItems.Rows.Contains(lk.SelectedQBItem))
                                            return;

                                        Util.QDat.MiscExpenseChargeAs = lk.SelectedQBItem;
                                        Util.QBI.AIObject = Util.QDat.XMLData;
                                        Util.QBI = (Integration)Util.QBI.Save();
                                        Util.QDat.IsDirty = false;
                                        bLinkNeeded = false;
                                        break;
                                    }

                                // Same pattern again, this time storing the chosen item as
                                // WorkorderItemLoanChargeAs.
                                case RootObjectTypes.WorkorderItemLoan:
                                    {
                                        lk.CanImport = false;
                                        lk.QBItems = Util.QBItems;
                                        if (lk.ShowDialog() == DialogResult.Cancel)
                                            return;
                                        if (lk.SelectedQBItem == null || lk.SelectedQBItem == "" || !Util.QBItems.Rows.Contains(lk.SelectedQBItem))
                                            return;

                                        Util.QDat.WorkorderItemLoanChargeAs = lk.SelectedQBItem;
                                        Util.QBI.AIObject = Util.QDat.XMLData;
                                        Util.QBI = (Integration)Util.QBI.Save();
                                        Util.QDat.IsDirty = false;
                                        bLinkNeeded = false;
                                        break;
                                    }
                            }


                            // For Client links, Part and Rate, a map records the local object's ID
                            // (column 895) and type (column 1092). The map is tied to the chosen
                            // QB key, with the QB name and the current time as its last sync.
                            if (bLinkNeeded)
                            {
                                //Link the GarroNex object to the QuickBooks one
                                IntegrationMap newmap = Util.QBI.Maps.Add(Util.QBI);
                                newmap.RootObjectID = (Guid)e.Cell.Row.Cells[StringTable.GetString(895)].Value;
                                newmap.RootObjectType = (RootObjectTypes)e.Cell.Row.Cells[StringTable.GetString(1092)].Value;
                                newmap.ForeignID = lk.SelectedQBItem;
                                newmap.Name = QBItemName;
                                newmap.LastSync = DateTime.Now;

                                // Saving returns the stored integration object, which replaces
                                // Util.QBI so the new map is held in the current instance.
                                Util.QBI = (Integration)Util.QBI.Save();
                            }
                        }
                        finally
                        {
                            lk.Dispose();
                        }
                        break;
                    }
                // Reasons without a case return here, so their rows are never deleted.
                default:
                    return;
            }//end switch


            //Resolved so this row is no longer needed
            e.Cell.Row.Delete(false);
            // Reached only when a case ends in break; every cancel, failed validation or error
            // display returns before this point.
            _bChangesMade = true;


            //Close form if no more data
            if (this.w.Rows.Count == 0)
                Close();
        }

        /// <summary>
        /// Prepares the grid before it is shown. It adds an unbound button column, binds the
        /// mismatch list, hides the columns that hold IDs, prices and the QB key, and renames the
        /// reason column's header.
        /// </summary>
        private void FixInvoiceProblems_Load(object sender, System.EventArgs e)
        {

            // BeginUpdate and EndUpdate group the column changes and data binding into a single
            // redraw.
            w.BeginUpdate();
            // The button column is added before binding, so InitializeRow can read and set cell
            // 888 on every row as the data loads.
            UltraGridColumn ugc = w.DisplayLayout.Bands[0].Columns.Add(StringTable.GetString(888));
            w.DisplayLayout.Bands[0].Columns[StringTable.GetString(888)].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;
            w.DataSource = this._misMatches;
            // Hidden columns still hold their values, and ClickCellButton reads IDs, prices and
            // the QB key from these columns.
            w.DisplayLayout.Bands[0].Columns[StringTable.GetString(895)].Hidden = true;
            w.DisplayLayout.Bands[0].Columns[StringTable.GetString(920)].Hidden = true;
            w.DisplayLayout.Bands[0].Columns[StringTable.GetString(937)].Hidden = true;
            w.DisplayLayout.Bands[0].Columns[StringTable.GetString(952)].Hidden = true;
            // The reason column stays visible, and its header caption is taken from string 1004.
            w.DisplayLayout.Bands[0].Columns[StringTable.GetString(991)].Header.Caption = StringTable.GetString(1004);
            w.DisplayLayout.Bands[0].Columns[StringTable.GetString(1019)].Hidden = true;

            w.EndUpdate();
        }
        #endregion
    }
}
