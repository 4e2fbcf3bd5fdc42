/*
 * Shows a list of invoice mismatch records in a grid and lets the user resolve each one through a
 * button cell in its row. The caller must assign MisMatches before the form loads, because Load
 * binds the grid to that list; it must also assign PartPriceOverrides before any price row is
 * resolved. The price-resolution handler adds to that list, so the caller reads the added IDs
 * afterwards. Each resolved row is deleted from the grid and sets ChangesMade, and the form closes
 * itself once no rows remain.
 */
#region Using directives
using System;
using System.Collections;
using System.Text;

using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Xml.Serialization;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;

using PeachtreeAccounting;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinStatusBar;

using CSLA;
using GARRATO.GarroNex.BLL;

using GarroNex.PlugIn;
#endregion Using directives

namespace GarroNex.PlugIn.PTI
{
  public class FixInvoiceProblems: System.Windows.Forms.Form
  {
    private Infragistics.Win.UltraWinGrid.UltraGrid grid;
    private System.ComponentModel.Container components;
    /// <summary>
    /// Receives workorder item part IDs when the user picks the resolution that records an override
    /// instead of changing stored prices; the caller owns and reads this list.
    /// </summary>
    private System.Collections.ArrayList partPriceOverrides;
    /// <summary>
    /// Mismatch records bound to the grid; deleting a grid row removes it from this list through
    /// the binding.
    /// </summary>
    private System.Collections.ArrayList misMatches;
    /// <summary>
    /// Set once any row is resolved and never reset, so the caller can tell whether anything was
    /// saved.
    /// </summary>
    private bool changesMade;

    public FixInvoiceProblems()
    {
      InitializeComponent();
      Icon = Properties.Resources.PTI16icon;
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing && components != null)
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Windows Form Designer generated code
		private void InitializeComponent()
    {
            Infragistics.Win.Appearance Appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance Appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance Appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance Appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance Appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance Appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance Appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance Appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance Appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance Appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance Appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance Appearance12 = new Infragistics.Win.Appearance();
            this.grid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            ((System.ComponentModel.ISupportInitialize)(this.grid)).BeginInit();
            this.SuspendLayout();
            // 
            // grid
            // 
            Appearance1.BackColor = System.Drawing.SystemColors.Window;
            Appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.grid.DisplayLayout.Appearance = Appearance1;
            this.grid.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.grid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            Appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            Appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            Appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.grid.DisplayLayout.GroupByBox.Appearance = Appearance2;
            Appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.grid.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance3;
            this.grid.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.grid.DisplayLayout.GroupByBox.Hidden = true;
            Appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            Appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            Appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.grid.DisplayLayout.GroupByBox.PromptAppearance = Appearance4;
            this.grid.DisplayLayout.MaxColScrollRegions = 1;
            this.grid.DisplayLayout.MaxRowScrollRegions = 1;
            Appearance5.BackColor = System.Drawing.SystemColors.Window;
            Appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.grid.DisplayLayout.Override.ActiveCellAppearance = Appearance5;
            Appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            Appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.grid.DisplayLayout.Override.ActiveRowAppearance = Appearance6;
            this.grid.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.grid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.grid.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.grid.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.grid.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            Appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.grid.DisplayLayout.Override.CardAreaAppearance = Appearance7;
            Appearance8.BorderColor = System.Drawing.Color.Silver;
            Appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.grid.DisplayLayout.Override.CellAppearance = Appearance8;
            this.grid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.grid.DisplayLayout.Override.CellPadding = 0;
            Appearance9.BackColor = System.Drawing.SystemColors.Control;
            Appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            Appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            Appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this.grid.DisplayLayout.Override.GroupByRowAppearance = Appearance9;
            Appearance10.TextHAlignAsString = A.HB.A(875);
            this.grid.DisplayLayout.Override.HeaderAppearance = Appearance10;
            this.grid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.grid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            Appearance11.BackColor = System.Drawing.SystemColors.Window;
            Appearance11.BorderColor = System.Drawing.Color.Silver;
            this.grid.DisplayLayout.Override.RowAppearance = Appearance11;
            this.grid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            Appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            this.grid.DisplayLayout.Override.TemplateAddRowAppearance = Appearance12;
            this.grid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.grid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.grid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grid.Location = new System.Drawing.Point(0, 0);
            this.grid.Name = A.HB.A(884);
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
            this.Name = A.HB.A(893);
            this.Text = A.HB.A(893);
            this.Load += new System.EventHandler(this.FixInvoiceProblems_Load);
            ((System.ComponentModel.ISupportInitialize)(this.grid)).EndInit();
            this.ResumeLayout(false);
        }
		#endregion
		public System.Collections.ArrayList PartPriceOverrides
    {
      set
      {
        partPriceOverrides = value;
      }
    }

    public System.Collections.ArrayList MisMatches
    {
      set
      {
        misMatches = value;
      }
    }

    public bool ChangesMade
    {
      get
      {
        return changesMade;
      }
    }

    /// <summary>
    /// Adds the unbound button column before binding so every row gets a button cell, then hides
    /// the ID and price columns, which the handlers still read.
    /// </summary>
    private void FixInvoiceProblems_Load(object sender, EventArgs e)
    {
      grid.BeginUpdate();
      grid.DisplayLayout.Bands[0].Columns.Add(A.HB.A(930));
      grid.DisplayLayout.Bands[0].Columns[A.HB.A(930)].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;
      grid.DataSource = misMatches;
      grid.DisplayLayout.Bands[0].Columns[A.HB.A(937)].Hidden = true;
      grid.DisplayLayout.Bands[0].Columns[A.HB.A(962)].Hidden = true;
      grid.DisplayLayout.Bands[0].Columns[A.HB.A(979)].Hidden = true;
      grid.DisplayLayout.Bands[0].Columns[A.HB.A(994)].Hidden = true;
      grid.DisplayLayout.Bands[0].Columns[A.HB.A(1033)].Header.Caption = A.HB.A(1046);
      grid.DisplayLayout.Bands[0].Columns[A.HB.A(1061)].Hidden = true;
      grid.EndUpdate();
    }

    private void grid_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
    {
      // The mismatch reason decides whether the row's button is shown and what it is labelled.
      switch ((Util.MisMatchReason) e.Row.Cells[A.HB.A(1033)].Value)
      {
        case Util.MisMatchReason.NothingToInvoice:
          e.Row.ToolTipText = A.HB.A(1078);
          // Nothing can be done for this reason, so the button is hidden and the row made
          // read-only.
          e.Row.Cells[A.HB.A(930)].Hidden = true;
          e.Row.Activation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
          return;
        case Util.MisMatchReason.PriceDifferent:
          e.Row.Cells[A.HB.A(930)].Value = A.HB.A(1115);
          return;
        case Util.MisMatchReason.NotLinkedToPT:
          // For unlinked records the label depends on the object type: clients get one caption,
          // every other type another.
          switch ((RootObjectTypes) e.Row.Cells[A.HB.A(1134)].Value)
          {
            case RootObjectTypes.Client:
              e.Row.Cells[A.HB.A(930)].Value = A.HB.A(1155);
              break;
            default:
              e.Row.Cells[A.HB.A(930)].Value = A.HB.A(1182);
              break;
          }
          break;
      }
    }

    private void grid_ClickCellButton(object sender, CellEventArgs e)
    {
      // Dispatches on the same reason column that InitializeRow used, so each row's button runs
      // the action its label implies.
      switch ((Util.MisMatchReason) e.Cell.Row.Cells[A.HB.A(1033)].Value)
      {
        case Util.MisMatchReason.NothingToInvoice:
          MessageBox.Show(A.HB.A(1191));
          break;
        case Util.MisMatchReason.PriceDifferent:
          FixPriceDifference priceDialog = new FixPriceDifference();
          // The description joins the item name with the two hidden decimal price columns, each
          // formatted with the same format string.
          priceDialog.PriceDescription = e.Cell.Row.Cells[A.HB.A(1228)].Value.ToString() + A.HB.A(1237) + ((decimal) e.Cell.Row.Cells[A.HB.A(962)].Value).ToString(A.HB.A(1284)) + A.HB.A(1287) + ((decimal) e.Cell.Row.Cells[A.HB.A(979)].Value).ToString(A.HB.A(1284));
          if (priceDialog.ShowDialog() == DialogResult.Cancel)
          {
            return;
          }
          string resolution = priceDialog.SelectedResolution;
          // The dialog returns one of four resolution strings, compared in turn; a value matching
          // none still deletes the row below.
          if (resolution == A.HB.A(1332))
          {
            // Only records the part ID; nothing is saved here, and the caller is expected to apply
            // the override from the list.
            partPriceOverrides.Add((System.Guid) e.Cell.Row.Cells[A.HB.A(994)].Value);
          }
          else if (resolution == A.HB.A(1347))
          {
            System.Guid workorderItemPartID = (System.Guid) e.Cell.Row.Cells[A.HB.A(994)].Value;
            // Loads the whole workorder that owns this part line, because the part is only
            // reachable through its items.
            Workorder workorder = Workorder.GetWorkorderByRelative(RootObjectTypes.WorkorderItemPart, workorderItemPartID);
            foreach (WorkorderItem item in workorder.WorkorderItems)
            {
              // Setting workorder to null after the save is how the outer loop stops: the inner
              // break leaves only the parts loop, and this check ends the outer one on the next
              // item.
              if (workorder == null)
              {
                break;
              }
              foreach (WorkorderItemPart itemPart in item.Parts)
              {
                if (itemPart.ID == workorderItemPartID)
                {
                  // The override takes the price from the column at A.HB.A(979), not the one at
                  // A.HB.A(962).
                  itemPart.PriceOverride = (decimal) e.Cell.Row.Cells[A.HB.A(979)].Value;
                  workorder.Save();
                  workorder = null;
                  break;
                }
              }
            }
          }
          else if (resolution == A.HB.A(1360))
          {
            System.Guid workorderItemPartID = (System.Guid) e.Cell.Row.Cells[A.HB.A(994)].Value;
            Workorder workorder = Workorder.GetWorkorderByRelative(RootObjectTypes.WorkorderItemPart, workorderItemPartID);
            // Stays empty unless the part line is found, which keeps the catalogue update below
            // from running with no part.
            System.Guid partID = System.Guid.Empty;
            foreach (WorkorderItem item in workorder.WorkorderItems)
            {
              if (workorder == null)
              {
                break;
              }
              foreach (WorkorderItemPart itemPart in item.Parts)
              {
                if (itemPart.ID == workorderItemPartID)
                {
                  partID = itemPart.PartID;
                  itemPart.PriceOverride = (decimal) e.Cell.Row.Cells[A.HB.A(979)].Value;
                  workorder.Save();
                  workorder = null;
                  break;
                }
              }
            }
            // Also writes the same price as the catalogue part's retail price, so later workorders
            // pick it up and not just this line.
            if (partID != System.Guid.Empty)
            {
              Part part = Part.GetItem(partID);
              part.Retail = (decimal) e.Cell.Row.Cells[A.HB.A(979)].Value;
              part.Save();
            }
          }
          else if (resolution == A.HB.A(1379))
          {
            // Changes the price on the accounting side, using the other price column, and leaves
            // the workorder untouched.
            Util.ChangePTItemPrice(e.Cell.Row.Cells[A.HB.A(1061)].Value.ToString(), (decimal) e.Cell.Row.Cells[A.HB.A(962)].Value);
          }
          // Delete(false) removes the row without a confirmation prompt; cancelling the dialog
          // earlier returned before this, so the row stays.
          e.Cell.Row.Delete(false);
          changesMade = true;
          // When the last mismatch is resolved there is nothing left to show, so the form closes
          // itself.
          if (grid.Rows.Count == 0)
          {
            Close();
            return;
          }
          break;
        case Util.MisMatchReason.NotLinkedToPT:
          // The using block disposes the link dialog on every path, including the early returns
          // when the user cancels or picks nothing valid.
          using (LinkOrImportAyaObject linkDialog = new LinkOrImportAyaObject())
          {
            linkDialog.AyaItem = e.Cell.Row.Cells[A.HB.A(1228)].Value.ToString();
            string itemName = e.Cell.Row.Cells[A.HB.A(1228)].Value.ToString();
            bool createMap = true;
            switch ((RootObjectTypes) e.Cell.Row.Cells[A.HB.A(1134)].Value)
            {
              case RootObjectTypes.WorkorderItemOutsideService:
                linkDialog.CanImport = false;
                linkDialog.PTItems = Util.PTItems;
                if (linkDialog.ShowDialog() == DialogResult.Cancel)
                {
                  return;
                }
                // A selection counts only if it is non-empty and present as a key in the PTItems
                // rows; otherwise the row is left unresolved.
                if (linkDialog.SelectedPTItem == null || linkDialog.SelectedPTItem == "" || !Util.PTItems.Rows.Contains(linkDialog.SelectedPTItem))
                {
                  return;
                }
                // Outside services, loans and misc expenses are not mapped one by one; a single
                // charge-as setting is stored in the integration data and saved, so no map is
                // created.
                Util.PDat.OutsideServiceChargeAs = linkDialog.SelectedPTItem;
                Util.PTI.AIObject = Util.PDat.XMLData;
                // The cast result of Save replaces Util.PTI, and the settings object is marked
                // clean so it is not treated as having unsaved changes.
                Util.PTI = (Integration) Util.PTI.Save();
                Util.PDat.IsDirty = false;
                createMap = false;
                break;
              case RootObjectTypes.WorkorderItemLoan:
                linkDialog.CanImport = false;
                linkDialog.PTItems = Util.PTItems;
                if (linkDialog.ShowDialog() == DialogResult.Cancel)
                {
                  return;
                }
                if (linkDialog.SelectedPTItem == null || linkDialog.SelectedPTItem == "" || !Util.PTItems.Rows.Contains(linkDialog.SelectedPTItem))
                {
                  return;
                }
                Util.PDat.WorkorderItemLoanChargeAs = linkDialog.SelectedPTItem;
                Util.PTI.AIObject = Util.PDat.XMLData;
                Util.PTI = (Integration) Util.PTI.Save();
                Util.PDat.IsDirty = false;
                createMap = false;
                break;
              case RootObjectTypes.WorkorderItemMiscExpense:
                linkDialog.CanImport = false;
                linkDialog.PTItems = Util.PTItems;
                if (linkDialog.ShowDialog() == DialogResult.Cancel)
                {
                  return;
                }
                if (linkDialog.SelectedPTItem == null || linkDialog.SelectedPTItem == "" || !Util.PTItems.Rows.Contains(linkDialog.SelectedPTItem))
                {
                  return;
                }
                Util.PDat.MiscExpenseChargeAs = linkDialog.SelectedPTItem;
                Util.PTI.AIObject = Util.PDat.XMLData;
                Util.PTI = (Integration) Util.PTI.Save();
                Util.PDat.IsDirty = false;
                createMap = false;
                break;
              case RootObjectTypes.Client:
                linkDialog.CanImport = true;
                linkDialog.PTItems = Util.PTClients;
                if (linkDialog.ShowDialog() == DialogResult.Cancel)
                {
                  return;
                }
                // Clients alone may be imported rather than linked; a successful import skips map
                // creation, on the assumption that the import links the client itself.
                if (linkDialog.Choice == A.HB.A(1396))
                {
                  ArrayList errors = new ArrayList();
                  Util.ImportAyaClient((System.Guid) e.Cell.Row.Cells[A.HB.A(937)].Value, errors);
                  // Any import error leaves the row in place and lists the messages in a copyable
                  // box.
                  if (errors.Count != 0)
                  {
                    StringBuilder sb = new StringBuilder();
                    sb.Append(A.HB.A(1409));
                    foreach (object error in errors)
                    {
                      sb.Append((string) error);
                      sb.Append(A.HB.A(1468));
                    }
                    CopyableMessageBox messageBox = new CopyableMessageBox(sb.ToString());
                    messageBox.ShowDialog();
                    messageBox.Dispose();
                    return;
                  }
                  createMap = false;
                  break;
                }
                if (linkDialog.SelectedPTItem == null || linkDialog.SelectedPTItem == "" || !Util.PTClients.Rows.Contains(linkDialog.SelectedPTItem))
                {
                  return;
                }
                // For a link, the map takes the accounting record's name, not the name shown in
                // the grid.
                itemName = linkDialog.SelectedPTItemName;
                break;
              case RootObjectTypes.Rate:
                linkDialog.CanImport = false;
                linkDialog.PTItems = Util.PTItems;
                if (linkDialog.ShowDialog() == DialogResult.Cancel)
                {
                  return;
                }
                if (linkDialog.SelectedPTItem == null || linkDialog.SelectedPTItem == "" || !Util.PTItems.Rows.Contains(linkDialog.SelectedPTItem))
                {
                  return;
                }
                itemName = linkDialog.SelectedPTItemName;
                break;
              case RootObjectTypes.Part:
                linkDialog.CanImport = false;
                linkDialog.PTItems = Util.PTItems;
                if (linkDialog.ShowDialog() == DialogResult.Cancel)
                {
                  return;
                }
                if (linkDialog.SelectedPTItem == null || linkDialog.SelectedPTItem == "" || !Util.PTItems.Rows.Contains(linkDialog.SelectedPTItem))
                {
                  return;
                }
                itemName = linkDialog.SelectedPTItemName;
                break;
              default:
                break;
            }
            // Clients, rates and parts, and any other type that reaches here, get an integration
            // map tying the record's ID and type to the selected foreign key, saved at once.
            if (createMap)
            {
              IntegrationMap map = Util.PTI.Maps.Add(Util.PTI);
              map.RootObjectID = (System.Guid) e.Cell.Row.Cells[A.HB.A(937)].Value;
              map.RootObjectType = (RootObjectTypes) e.Cell.Row.Cells[A.HB.A(1134)].Value;
              map.ForeignID = linkDialog.SelectedPTItem;
              map.Name = itemName;
              map.LastSync = System.DateTime.Now;
              Util.PTI = (Integration) Util.PTI.Save();
            }
            // Reached only after a successful link, import or setting change; every failure path
            // returned before this.
            e.Cell.Row.Delete(false);
            changesMade = true;
            if (grid.Rows.Count == 0)
            {
              Close();
            }
          }
          break;
        default:
          return;
      }
    }
  }
}
