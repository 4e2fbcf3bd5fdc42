/*
 * Shows a grid of invoice mismatch records and lets the user resolve each one through a button
 * cell. The caller sets MisMatches (the grid's data source) and PartPriceOverrides before showing
 * the form. Load binds the list and hides internal columns, and InitializeRow labels each row's
 * button by its mismatch reason. A click opens a dialog for that reason and applies the choice to
 * work orders, parts, a QB item price or the integration maps held in Util. It then deletes the
 * row, sets ChangesMade and closes the form once the grid is empty.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

using Intuit.Ipp.Core;
using Intuit.Ipp.Data;
using Intuit.Ipp.DataService;
using Intuit.Ipp.Security;
using Intuit.Ipp.QueryFilter;
using Intuit.Ipp.Exception;

//Garronex includes
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinGrid;
using A;

namespace GarroNex.PlugIn.QBOI
{
	/// <summary>
	/// Lists invoice problems and lets the user resolve them.
	/// </summary>
	public class FixInvoiceProblems : System.Windows.Forms.Form
	{
		/// <summary>
		/// Bound to misMatches in Load; its hidden cells carry the IDs and prices the click handler
		/// reads back.
		/// </summary>
		private Infragistics.Win.UltraWinGrid.UltraGrid grid;
		private System.ComponentModel.Container components;

		public FixInvoiceProblems()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			//Set form image
			this.Icon = NB.QBI16icon;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Components are released only on the Dispose path, not from a finalizer; the base
			// call below runs either way.
			if(disposing)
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
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
			this.grid = new Infragistics.Win.UltraWinGrid.UltraGrid();
			((System.ComponentModel.ISupportInitialize)(this.grid)).BeginInit();
			this.SuspendLayout();
			// 
			// grid
			// 
			appearance1.BackColor = System.Drawing.SystemColors.Window;
			appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			this.grid.DisplayLayout.Appearance = appearance1;
			this.grid.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.grid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance2.BorderColor = System.Drawing.SystemColors.Window;
			this.grid.DisplayLayout.GroupByBox.Appearance = appearance2;
			appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
			this.grid.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
			this.grid.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.grid.DisplayLayout.GroupByBox.Hidden = true;
			appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance4.BackColor2 = System.Drawing.SystemColors.Control;
			appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
			this.grid.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
			this.grid.DisplayLayout.MaxColScrollRegions = 1;
			this.grid.DisplayLayout.MaxRowScrollRegions = 1;
			appearance5.BackColor = System.Drawing.SystemColors.Window;
			appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
			this.grid.DisplayLayout.Override.ActiveCellAppearance = appearance5;
			appearance6.BackColor = System.Drawing.SystemColors.Highlight;
			appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
			this.grid.DisplayLayout.Override.ActiveRowAppearance = appearance6;
			this.grid.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
			this.grid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			this.grid.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
			this.grid.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.grid.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			appearance7.BackColor = System.Drawing.SystemColors.Window;
			this.grid.DisplayLayout.Override.CardAreaAppearance = appearance7;
			appearance8.BorderColor = System.Drawing.Color.Silver;
			appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
			this.grid.DisplayLayout.Override.CellAppearance = appearance8;
			this.grid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			this.grid.DisplayLayout.Override.CellPadding = 0;
			appearance9.BackColor = System.Drawing.SystemColors.Control;
			appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance9.BorderColor = System.Drawing.SystemColors.Window;
			this.grid.DisplayLayout.Override.GroupByRowAppearance = appearance9;
			appearance10.TextHAlignAsString = "Left";
			this.grid.DisplayLayout.Override.HeaderAppearance = appearance10;
			this.grid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
			this.grid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance11.BackColor = System.Drawing.SystemColors.Window;
			appearance11.BorderColor = System.Drawing.Color.Silver;
			this.grid.DisplayLayout.Override.RowAppearance = appearance11;
			this.grid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
			appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
			this.grid.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
			this.grid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			this.grid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.grid.Dock = System.Windows.Forms.DockStyle.Fill;
			this.grid.Location = new System.Drawing.Point(0, 0);
			this.grid.Name = "grid";
			this.grid.Size = new System.Drawing.Size(632, 453);
			this.grid.TabIndex = 0;
			this.grid.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.grid_InitializeRow);
			this.grid.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.grid_ClickCellButton);
			// 
			// FixInvoiceProblems
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(632, 453);
			this.Controls.Add(this.grid);
			this.Name = "FixInvoiceProblems";
			this.Text = "FixInvoiceProblems";
			this.Load += new System.EventHandler(this.FixInvoiceProblems_Load);
			((System.ComponentModel.ISupportInitialize)(this.grid)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion
		#region public properties 
		/// <summary>
		/// Write-only and kept by reference: the price resolution QB.A(2671) adds the row's work
		/// order item part Guid to this list, so it must be set to a list before that choice is
		/// made.
		/// </summary>
		public ArrayList PartPriceOverrides
		{
			set { partPriceOverrides = value; }
		}
		private ArrayList partPriceOverrides = null;

		/// <summary>
		/// Must be set before the form loads, because Load binds this list as the grid's data
		/// source and then looks up its columns by key.
		/// </summary>
		public ArrayList MisMatches
		{
			set
			{
				misMatches = value;
			}
		}
		private ArrayList misMatches = null;
		#endregion

		/// <summary>
		/// Starts false and turns true after any row is resolved and removed, so the caller can
		/// check it after the dialog closes.
		/// </summary>
		public bool ChangesMade
		{
			get { return changesMade; }
		}
		private bool changesMade = false;

		#region Events
		private void FixInvoiceProblems_Load(object sender, System.EventArgs e)
		{
			Text = QB.A(2212);
			Util.SetControlBackQBOIColor(this);
			grid.BeginUpdate();
			// The unbound button column is added before binding; the band's other columns are
			// looked up after DataSource is set.
			UltraGridColumn col = this.grid.DisplayLayout.Bands[0].Columns.Add(QB.A(2267));
			this.grid.DisplayLayout.Bands[0].Columns[QB.A(2267)].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;
			this.grid.DataSource = misMatches;

			// These columns stay in the band but hidden because grid_ClickCellButton reads their
			// values (Guids and decimals) from each row.
			this.grid.DisplayLayout.Bands[0].Columns[QB.A(2274)].Hidden = true;
			this.grid.DisplayLayout.Bands[0].Columns[QB.A(2299)].Hidden = true;
			this.grid.DisplayLayout.Bands[0].Columns[QB.A(2316)].Hidden = true;
			this.grid.DisplayLayout.Bands[0].Columns[QB.A(2331)].Hidden = true;
			grid.DisplayLayout.Bands[0].Columns[QB.A(2370)].Header.Caption = QB.A(2383);
			grid.DisplayLayout.Bands[0].Columns[QB.A(2398)].Hidden = true;
			this.grid.EndUpdate();
		}

		private void grid_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
		{
			// Runs as each row is initialized; the reason cell, cast to Util.MisMatchReason, picks
			// the button text or hides the button.
			switch ((Util.MisMatchReason)e.Row.Cells[QB.A(2370)].Value)
			{
				case Util.MisMatchReason.PriceDifferent:
					e.Row.Cells[QB.A(2267)].Value = QB.A(2452);
					break;
				case Util.MisMatchReason.NotLinkedToQB:

					// For unlinked objects the button text depends on whether the row's root
					// object type is Client, matching the import option offered for clients in the
					// click handler.
					if ((RootObjectTypes)e.Row.Cells[QB.A(2471)].Value == RootObjectTypes.Client)
						e.Row.Cells[QB.A(2267)].Value = QB.A(2492);
					else
						e.Row.Cells[QB.A(2267)].Value = QB.A(2519);
					break;
				case Util.MisMatchReason.NothingToInvoice:
					// Rows with nothing to invoice get a tooltip and no visible button.
					e.Row.ToolTipText = QB.A(2415);
					e.Row.Cells[QB.A(2267)].Hidden = true;


					break;


			}
		}
		private void grid_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
		{

			// Every branch is chosen by the same reason cell that InitializeRow used.
			switch ((Util.MisMatchReason)e.Cell.Row.Cells[QB.A(2370)].Value)
			{
				case Util.MisMatchReason.PriceDifferent:
					FixPriceDifference fpd = new FixPriceDifference();
					fpd.PriceDescription = e.Cell.Row.Cells[QB.A(2565)].Value.ToString() + QB.A(2574) +
						((decimal)e.Cell.Row.Cells[QB.A(2299)].Value).ToString(QB.A(2621)) + QB.A(2624)
						+ ((decimal)e.Cell.Row.Cells[QB.A(2316)].Value).ToString(QB.A(2621));
					// Cancel leaves the row in the grid and changes nothing.
					if (fpd.ShowDialog() == DialogResult.Cancel)
						return;
					string resolution = fpd.SelectedResolution;
					// Any resolution other than Cancel, including one matching none of these four
					// values, still deletes the row and sets changesMade below.
					if (resolution == QB.A(2671))
					{
						partPriceOverrides.Add((Guid)e.Cell.Row.Cells[QB.A(2331)].Value);
					}
					else if (resolution == QB.A(2686))
					{
						//set the price override on the work order item part
						Guid woItemPartID = (Guid)e.Cell.Row.Cells[QB.A(2331)].Value;
						// Work order is fetched by the part row's Guid; the loops below stop after
						// the first matching part.
						GARRATO.GarroNex.BLL.Workorder w = GARRATO.GarroNex.BLL.Workorder.GetWorkorderByRelative(RootObjectTypes.WorkorderItemPart, woItemPartID);
						foreach (WorkorderItem wi in w.WorkorderItems)
						{
							// Setting w to null after the save only ends the outer loop here. The
							// inner break exits only the inner loop, and the enumerator was taken
							// before w changed.
							if (w == null) break;
							foreach (WorkorderItemPart wip in wi.Parts)
							{
								if (wip.ID == woItemPartID)
								{
									wip.PriceOverride = (decimal)e.Cell.Row.Cells[QB.A(2316)].Value;
									w.Save();
									w = null;
									break;
								}
							}
						}
					}
					else if (resolution == QB.A(2699))
					{
						//set the price override on the work order item part and the part's retail price
						Guid woItemPartID = (Guid)e.Cell.Row.Cells[QB.A(2331)].Value;
						GARRATO.GarroNex.BLL.Workorder w = GARRATO.GarroNex.BLL.Workorder.GetWorkorderByRelative(RootObjectTypes.WorkorderItemPart, woItemPartID);
						// Guid.Empty marks "no matching part found", so the part's retail price is
						// only updated when the loop found and saved the work order item part.
						Guid partID = Guid.Empty;
						foreach (WorkorderItem wi in w.WorkorderItems)
						{
							if (w == null) break;
							foreach (WorkorderItemPart wip in wi.Parts)
							{
								if (wip.ID == woItemPartID)
								{
									partID = wip.PartID;
									wip.PriceOverride = (decimal)e.Cell.Row.Cells[QB.A(2316)].Value;
									w.Save();
									w = null;
									break;
								}
							}
						}
						if (partID != Guid.Empty)
						{
							GARRATO.GarroNex.BLL.Part p = GARRATO.GarroNex.BLL.Part.GetItem(partID);
							p.Retail = (decimal)e.Cell.Row.Cells[QB.A(2316)].Value;
							p.Save();
						}
					}
					else if (resolution == QB.A(2718))
					{
						// The QB item price is set to the value from column QB.A(2299), while the
						// two previous branches write the value from QB.A(2316).
						Util.ChangeQBItemPrice(e.Cell.Row.Cells[QB.A(2398)].Value.ToString(), (decimal)e.Cell.Row.Cells[QB.A(2299)].Value);
					}
					// False suppresses the grid's delete confirmation prompt.
					e.Cell.Row.Delete(false);
					changesMade = true;
					if (grid.Rows.Count == 0)
					{
						this.Close();
					}
					break;
				case Util.MisMatchReason.NotLinkedToQB:
					//open the combos for finding the matches
					LinkOrImportAyaObject linkDlg = new LinkOrImportAyaObject();

					// The finally block disposes linkDlg on every path, including the early
					// returns that leave the row unresolved.
					try
					{
						//format caption:
						linkDlg.AyaItem = e.Cell.Row.Cells[QB.A(2565)].Value.ToString();
						//accumulate original name for link later
						string itemName = e.Cell.Row.Cells[QB.A(2565)].Value.ToString();
						bool addMap = true;

						switch ((RootObjectTypes)e.Cell.Row.Cells[QB.A(2471)].Value)
						{
							case RootObjectTypes.WorkorderItemLoan:
								linkDlg.CanImport = false;
								linkDlg.QBItems = Util.QBItems;
								if (linkDlg.ShowDialog() == DialogResult.Cancel)
									return;
								if (linkDlg.SelectedQBItem == null || linkDlg.SelectedQBItem == "") return;
								// DataRowCollection.Contains searches by the table's primary key,
								// so the selected value must be a key in that table.
								if (!Util.QBItems.Rows.Contains(linkDlg.SelectedQBItem)) return;

								//Save in maps here also
								Util.QDat.WorkorderItemLoanChargeAs = linkDlg.SelectedQBItem;
								// The charge-as setting lives in QDat's XML, so it is copied into
								// the integration object and saved. Save returns the stored
								// object, which replaces the one in Util, and IsDirty is cleared
								// to match.
								Util.QBOIntegration.AIObject = Util.QDat.XMLData;
								Util.QBOIntegration = (GARRATO.GarroNex.BLL.Integration)Util.QBOIntegration.Save();
								Util.QDat.IsDirty = false;
								addMap = false;
								break;

							case RootObjectTypes.WorkorderItemMiscExpense:
								linkDlg.CanImport = false;
								linkDlg.QBItems = Util.QBItems;
								if (linkDlg.ShowDialog() == DialogResult.Cancel)
									return;
								if (linkDlg.SelectedQBItem == null || linkDlg.SelectedQBItem == "") return;
								if (!Util.QBItems.Rows.Contains(linkDlg.SelectedQBItem)) return;

								//Save in maps here also
								Util.QDat.MiscExpenseChargeAs = linkDlg.SelectedQBItem;
								Util.QBOIntegration.AIObject = Util.QDat.XMLData;
								Util.QBOIntegration = (GARRATO.GarroNex.BLL.Integration)Util.QBOIntegration.Save();
								Util.QDat.IsDirty = false;
								addMap = false;
								break;

							case RootObjectTypes.Client:
								//client with no mapping object, an import may be possible
								linkDlg.CanImport = true;

								//clients are in a separate list due to their unique properties
								linkDlg.QBItems = Util.QBClients;

								if (linkDlg.ShowDialog() == DialogResult.Cancel)
									return;


								// An import creates the client from the row's Guid instead of
								// linking it, so no map is added here.
								if (linkDlg.Choice == QB.A(2735))
								{
									//import the client, any problems are returned in the list
									System.Collections.ArrayList errors = new System.Collections.ArrayList();

									Util.ImportAyaClient((Guid)e.Cell.Row.Cells[QB.A(2274)].Value, errors);

									if (errors.Count > 0)
									{
										StringBuilder sb = new StringBuilder();
										sb.Append(QB.A(2748));
										foreach (object o in errors)
										{
											sb.Append((string)o);
											sb.Append(QB.A(2807));
										}
										CopyableMessageBox cmb = new CopyableMessageBox(sb.ToString());
										cmb.ShowDialog();
										cmb.Dispose();
										// On import errors the messages are shown, one after each
										// QB.A(2748) prefix entry, and the row stays in the grid
										// for another attempt.
										return;
									}
									addMap = false;
									break;
								}

								if (linkDlg.SelectedQBItem == null || linkDlg.SelectedQBItem == "") return; //user selected 'nothing' or didn't make a valid choice
								if (!Util.QBClients.Rows.Contains(linkDlg.SelectedQBItem)) return;  //invalid choice
								// For maps, the QB item's own name replaces the row's name taken
								// above.
								itemName = linkDlg.SelectedQBItemName;//name of the selected QB item for the map

								break;

							case RootObjectTypes.Rate:
								linkDlg.CanImport = false;
								linkDlg.QBItems = Util.QBItems;
								if (linkDlg.ShowDialog() == DialogResult.Cancel)
									return;
								if (linkDlg.SelectedQBItem == null || linkDlg.SelectedQBItem == "") return; //user selected 'nothing' or didn't make a valid choice
								if (!Util.QBItems.Rows.Contains(linkDlg.SelectedQBItem)) return;  //invalid choice
								itemName = linkDlg.SelectedQBItemName;//name of the selected QB item for the map

								break;
							case RootObjectTypes.Part:
								linkDlg.CanImport = false;
								linkDlg.QBItems = Util.QBItems;
								if (linkDlg.ShowDialog() == DialogResult.Cancel)
									return;
								if (linkDlg.SelectedQBItem == null || linkDlg.SelectedQBItem == "") return; //user selected 'nothing' or didn't make a valid choice
								if (!Util.QBItems.Rows.Contains(linkDlg.SelectedQBItem)) return;  //invalid choice
								itemName = linkDlg.SelectedQBItemName;//name of the selected QB item for the map

								break;
							case RootObjectTypes.WorkorderItemOutsideService:
								linkDlg.CanImport = false;
								linkDlg.QBItems = Util.QBItems;
								if (linkDlg.ShowDialog() == DialogResult.Cancel)
									return;
								if (linkDlg.SelectedQBItem == null || linkDlg.SelectedQBItem == "") return; //user selected 'nothing' or didn't make a valid choice
								if (!Util.QBItems.Rows.Contains(linkDlg.SelectedQBItem)) return;  //invalid choice
								Util.QDat.OutsideServiceChargeAs = linkDlg.SelectedQBItem;
								//Save in maps here also
								Util.QBOIntegration.AIObject = Util.QDat.XMLData;
								Util.QBOIntegration = (GARRATO.GarroNex.BLL.Integration)Util.QBOIntegration.Save();
								Util.QDat.IsDirty = false;
								addMap = false;

								break;

						}

						// Only client, rate and part links reach here with addMap true. The other
						// handled types stored their choice in QDat and already saved the
						// integration.
						if (addMap)
						{
							//Save in maps
							IntegrationMap m = Util.QBOIntegration.Maps.Add(Util.QBOIntegration);
							m.RootObjectID = (Guid)e.Cell.Row.Cells[QB.A(2274)].Value; //need a map for the new object
							m.RootObjectType = (RootObjectTypes)e.Cell.Row.Cells[QB.A(2471)].Value;
							m.ForeignID = linkDlg.SelectedQBItem;
							m.Name = itemName;//<-name of QB item
							// The map records the row's object Guid and type against the selected
							// QB item ID, then the integration is saved and reassigned as above.
							m.LastSync = DateTime.Now;
							Util.QBOIntegration = (Integration)Util.QBOIntegration.Save();
						}




						//Remove it from visible list
						e.Cell.Row.Delete(false);
						// Reached only after a successful link, import or settings save; every
						// early return skips the delete.
						changesMade = true; //indicate that changes were made
						if (grid.Rows.Count == 0)
						{
							Close();
						}
					}
					finally
					{
						linkDlg.Dispose();
					}
					break;
				case Util.MisMatchReason.NothingToInvoice:
					// Shown without deleting the row, so the mismatch stays listed.
					MessageBox.Show(QB.A(2528));
					break;




			}

		}
		#endregion


	}

}
