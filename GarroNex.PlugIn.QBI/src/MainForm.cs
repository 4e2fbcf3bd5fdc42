/*
 * Shows a grid of work orders in the pre-invoice status, each with a Ready flag from
 * Util.ScanLinksOK, and turns the selected ready rows into invoices through Util.Invoice. FillGrid
 * rebuilds the list and refills the shared misMatches list, which the fix dialog then receives
 * together with partPriceOverrides. The map, settings and refresh tools rebuild the list
 * afterwards, and the fix tool does so only when it reports changes. An Abort result from the map
 * dialog closes this window. Util.bMainWindowOpen is true while the window is open.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Resources;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>
	/// The plug-in's main window: lists the work orders waiting in the pre-invoice status, marks
	/// which can be invoiced, and invoices the selected ones (one invoice per client, or one per
	/// work order). Its tools open the map, the invoice problem fixer and the settings, and
	/// refresh the caches and the list.
	/// </summary>
	public class MainForm : System.Windows.Forms.Form
	{
		private ToolStrip toolStrip;
		private DataGridView grid;
		private Label messageLabel;
		private ToolStripButton btnFixProblems;
		/// <summary>
		/// The table behind the grid; ID and ClientID stay hidden but are read back when invoicing.
		/// </summary>
		private DataTable workorders;
		/// <summary>
		/// Filled by Util.ScanLinksOK during FillGrid and handed to the fix dialog, which works on
		/// these same list objects.
		/// </summary>
		private ArrayList misMatches = new ArrayList();
		private ArrayList partPriceOverrides = new ArrayList();

		public MainForm()
		{
			workorders = new DataTable("Workorders");
			workorders.Columns.Add("ID", typeof(Guid));
			workorders.Columns.Add("ClientID", typeof(Guid));
			workorders.Columns.Add("Client", typeof(string));
			workorders.Columns.Add("Number", typeof(int));
			workorders.Columns.Add("Date", typeof(string));
			workorders.Columns.Add("Status", typeof(string));
			workorders.Columns.Add("Project", typeof(string));
			workorders.Columns.Add("Ready", typeof(bool));

			toolStrip = new ToolStrip();
			toolStrip.Items.Add(new ToolStripButton("Invoice selected", null, delegate { InvoiceSelected(false); }));
			toolStrip.Items.Add(new ToolStripButton("Invoice each separately", null, delegate { InvoiceSelected(true); }));
			btnFixProblems = new ToolStripButton("Fix invoice problems", null, delegate { FixProblems(); });
			toolStrip.Items.Add(btnFixProblems);
			toolStrip.Items.Add(new ToolStripSeparator());
			toolStrip.Items.Add(new ToolStripButton("Map", null, delegate { ShowMap(); }));
			// The list is rebuilt after the settings dialog because FillGrid filters by
			// Util.QDat.PreWOStatus.
			toolStrip.Items.Add(new ToolStripButton("Settings", null, delegate { Util.ValidateSettings(true); FillGrid(); }));
			// Both caches are reloaded before FillGrid re-runs the link checks.
			toolStrip.Items.Add(new ToolStripButton("Refresh caches", null, delegate { Util.PopulateQBListCache(); Util.PopulateAyaListCache(); FillGrid(); }));
			toolStrip.Items.Add(new ToolStripButton("Refresh list", null, delegate { FillGrid(); }));
			toolStrip.Items.Add(new ToolStripSeparator());
			toolStrip.Items.Add(new ToolStripButton("Close", null, delegate { Close(); }));

			grid = new DataGridView();
			grid.Dock = DockStyle.Fill;
			grid.ReadOnly = true;
			grid.AllowUserToAddRows = false;
			grid.AllowUserToDeleteRows = false;
			grid.RowHeadersVisible = false;
			grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
			grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
			grid.DataSource = workorders;
			// Runs after every rebind, so the ID columns stay hidden each time the table is
			// refilled.
			grid.DataBindingComplete += delegate
			{
				grid.Columns["ID"].Visible = false;
				grid.Columns["ClientID"].Visible = false;
			};

			messageLabel = new Label();
			messageLabel.Dock = DockStyle.Fill;
			messageLabel.Padding = new Padding(12);
			messageLabel.Visible = false;

			Panel panel = new Panel();
			panel.Dock = DockStyle.Fill;
			panel.Controls.Add(grid);
			// The grid and the message label share the panel, and FillGrid shows exactly one of
			// them.
			panel.Controls.Add(messageLabel);
			this.Controls.Add(panel);
			this.Controls.Add(toolStrip);
			this.ClientSize = new Size(640, 520);
			this.StartPosition = FormStartPosition.CenterScreen;
			this.Icon = Icons.QBI16icon;
			this.Name = "MainForm";
			this.Load += new EventHandler(MainForm_Load);
			this.Closing += new System.ComponentModel.CancelEventHandler(MainForm_Closing);
		}

		private void MainForm_Load(object sender, EventArgs e)
		{
			Util.bMainWindowOpen = true;
			this.Text = "QuickBooks - " + Util.QCompanyName;
			// Nothing can be invoiced before anything is linked, so the map comes first.
			if (Util.QBI.Maps.Count == 0)
			{
				MessageBox.Show("Nothing is linked to QuickBooks yet: link or export the clients, rates and parts to invoice first.", this.Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
				ShowMap();
				// ShowMap may have closed this form; if that disposed it, loading stops here.
				if (IsDisposed)
					return;
			}
			FillGrid();
		}

		private void MainForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			Util.bMainWindowOpen = false;
		}

		private void ShowMap()
		{
			Map map = new Map();
			DialogResult r = map.ShowDialog();
			map.Dispose();
			// The map returns Abort after it has updated part prices, and this window then closes
			// instead of refreshing.
			if (r == DialogResult.Abort)
			{
				Close();
				return;
			}
			FillGrid();
		}

		private void FixProblems()
		{
			FixInvoiceProblems fix = new FixInvoiceProblems();
			fix.MisMatches = misMatches;
			fix.PartPriceOverrides = partPriceOverrides;
			fix.ShowDialog();
			// ChangesMade is read before Dispose, and the list is rebuilt only when the fixer
			// changed something.
			bool changed = fix.ChangesMade;
			fix.Dispose();
			if (changed)
				FillGrid();
		}

		/// <summary>Reloads the billable work orders and checks each one's links.</summary>
		private void FillGrid()
		{
			if (IsDisposed)
				return;
			Waiting w = new Waiting();
			w.Show();
			w.Ops = "Checking work orders";
			try
			{
				// Each refresh starts the mismatch list empty, so the fix tool is enabled only for
				// problems found in this pass.
				misMatches.Clear();
				workorders.Clear();
				foreach (WorkorderServiceBillableList.WorkorderServiceBillableListInfo i in WorkorderServiceBillableList.GetList(Util.QDat.PreWOStatus, true))
				{
					w.Step = "Work order " + i.ServiceNumber;
					// ScanLinksOK decides the Ready flag and receives the lists that problems are
					// recorded in.
					bool ready = Util.ScanLinksOK(i.ID, misMatches, partPriceOverrides);
					workorders.Rows.Add(i.ID, i.ClientID, i.Client, i.ServiceNumber, i.ServiceDate == null ? "" : i.ServiceDate.ToString(), i.Status, i.Project, ready);
				}
			}
			finally
			{
				w.Close();
			}
			btnFixProblems.Enabled = misMatches.Count > 0;
			bool any = workorders.Rows.Count > 0;
			grid.Visible = any;
			messageLabel.Visible = !any;
			if (!any)
				messageLabel.Text = "There are no work orders waiting to be invoiced. Work orders are listed here while they are in the pre-invoice status chosen in the settings.";
		}

		/// <summary>
		/// Invoices the ready work orders among the selected rows: one invoice per client, or one
		/// per work order when separate is set. Rows that aren't ready are reported, not invoiced.
		/// </summary>
		private void InvoiceSelected(bool separate)
		{
			ArrayList errors = new ArrayList();
			Dictionary<Guid, ArrayList> byClient = new Dictionary<Guid, ArrayList>();
			List<Guid> clientOrder = new List<Guid>();
			// Selected rows are grouped by ClientID. clientOrder keeps the order in which each
			// client was first met, because the dictionary alone does not promise an order.
			foreach (DataGridViewRow gr in grid.SelectedRows)
			{
				DataRow row = ((DataRowView)gr.DataBoundItem).Row;
				// Rows that are not ready go straight to the error list and take no part in the
				// grouping.
				if (!(bool)row["Ready"])
				{
					errors.Add("Work order " + row["Number"] + " can't be invoiced until its problems are fixed");
					continue;
				}
				Guid client = (Guid)row["ClientID"];
				if (!byClient.ContainsKey(client))
				{
					byClient[client] = new ArrayList();
					clientOrder.Add(client);
				}
				byClient[client].Add((Guid)row["ID"]);
			}

			Waiting w = new Waiting();
			w.Show();
			w.Ops = "Invoicing";
			try
			{
				foreach (Guid client in clientOrder)
				{
					ArrayList ids = byClient[client];
					// Separate mode makes one Util.Invoice call per work order; otherwise one call
					// covers all of a client's work orders. For example, three selected orders for
					// one client give three calls in separate mode and one call otherwise.
					if (separate)
					{
						foreach (Guid id in ids)
						{
							w.Step = "Creating invoice";
							// errors is passed along with the IDs, and whatever it holds
							// afterwards is shown below.
							Util.Invoice(new ArrayList { id }, errors);
						}
					}
					else
					{
						w.Step = "Creating invoice for " + ids.Count + " work order(s)";
						Util.Invoice(ids, errors);
					}
				}
			}
			finally
			{
				w.Close();
			}

			// Errors are shown in a box whose text can be copied, and the list is rebuilt whether
			// or not anything failed.
			if (errors.Count != 0)
			{
				StringBuilder sb = new StringBuilder();
				sb.Append("Some work orders were not invoiced:\r\n\r\n");
				foreach (string s in errors)
				{
					sb.Append(s);
					sb.Append("\r\n");
				}
				CopyableMessageBox box = new CopyableMessageBox(sb.ToString());
				box.ShowDialog();
				box.Dispose();
			}
			FillGrid();
		}
	}
}
