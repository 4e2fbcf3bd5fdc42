/*
 * Modal dialog that lets the user pick a client and, outside the Lite edition, a template for a
 * work order of the type passed to the constructor. Load fetches the client pick list into m_PL,
 * and LoadCombos fills both combos from it. Find swaps m_PL for search results, while Refresh and
 * a saved edit in the client form reload the full list, each followed by LoadCombos. Picking a
 * client stores its ID and resolves a template, and an Application.Idle handler keeps OK and Find
 * enabled to match. Closing turns the result into Cancel when no client is set and copies the
 * template choice, so callers read both IDs after ShowDialog returns.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using GARRATO.WinForm.Controls;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win;

namespace GarroNex
{
	public class ClientSelector : System.Windows.Forms.Form
	{
		/// <summary>
		/// Empty means no client is chosen; Idle, Closing, butItems_Click and LoadCombos all branch
		/// on that.
		/// </summary>
		private System.Guid m_SelectedClientID = System.Guid.Empty;
		/// <summary>
		/// Written only in Closing, so it stays Empty in Lite or when no template item is selected.
		/// </summary>
		private System.Guid m_SelectedTemplate = System.Guid.Empty;
		/// <summary>
		/// Starts true and is set false at the end of each LoadCombos, and nothing sets it true
		/// again, so only selection events from the first fill are skipped.
		/// </summary>
		private bool m_LastSearchStillValid = true;
		private System.Windows.Forms.Panel pnlMain;
		private Infragistics.Win.Misc.UltraButton butItems;
		private GZUltraComboEditor cboClients;
		private System.Windows.Forms.Button butCancel;
		private System.Windows.Forms.Button butOK;
		private GZUltraComboEditor cboTemplates;
		private Infragistics.Win.Misc.UltraLabel lblInstructions;
		private System.Windows.Forms.Button butFind;
		private System.Windows.Forms.TextBox txtfind;
		private System.Windows.Forms.Button butRefresh;

		GARRATO.GarroNex.BLL.WorkorderTypes m_UsageType;
		/// <summary>
		/// Source for the client combo: either the full list or a search result, replaced before
		/// each LoadCombos call.
		/// </summary>
		private ClientPickList m_PL;
		
		public ClientSelector( WorkorderTypes WoType )
		{
			InitializeComponent();
			m_UsageType = WoType;
		}

		protected override void Dispose( bool disposing )
		{
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			this.pnlMain = new System.Windows.Forms.Panel();
			this.butItems = new Infragistics.Win.Misc.UltraButton();
			this.cboClients = new GARRATO.WinForm.Controls.GZUltraComboEditor();
			this.butCancel = new System.Windows.Forms.Button();
			this.butOK = new System.Windows.Forms.Button();
			this.cboTemplates = new GARRATO.WinForm.Controls.GZUltraComboEditor();
			this.lblInstructions = new Infragistics.Win.Misc.UltraLabel();
			this.butFind = new System.Windows.Forms.Button();
			this.txtfind = new System.Windows.Forms.TextBox();
			this.butRefresh = new System.Windows.Forms.Button();
			this.pnlMain.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.cboTemplates)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.cboClients)).BeginInit();
			this.SuspendLayout();
			// 
			// pnlMain
			// 
			this.pnlMain.Controls.Add(this.txtfind);
			this.pnlMain.Controls.Add(this.butFind);
			this.pnlMain.Controls.Add(this.lblInstructions);
			this.pnlMain.Controls.Add(this.cboTemplates);
			this.pnlMain.Controls.Add(this.butRefresh);
			this.pnlMain.Controls.Add(this.butCancel);
			this.pnlMain.Controls.Add(this.butOK);
			this.pnlMain.Controls.Add(this.cboClients);
			this.pnlMain.Controls.Add(this.butItems);
			this.pnlMain.Cursor = System.Windows.Forms.Cursors.Default;
			this.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill;
			this.pnlMain.Location = new System.Drawing.Point(0, 0);
			this.pnlMain.Name = "pnlMain";
			this.pnlMain.Size = new System.Drawing.Size(421, 323);
			this.pnlMain.TabIndex = 0;
			// 
			// butItems
			// 
			this.butItems.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			appearance1.TextHAlignAsString = "Left";
			this.butItems.Appearance = appearance1;
			this.butItems.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton;
			this.butItems.Location = new System.Drawing.Point(8, 17);
			this.butItems.Name = "butItems";
			this.butItems.Size = new System.Drawing.Size(404, 24);
			this.butItems.TabIndex = 7;
			this.butItems.Tag = "";
			this.butItems.Text = "..";
			this.butItems.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
			this.butItems.Click += new System.EventHandler(this.butItems_Click);
			// 
			// cboClients
			// 
			this.cboClients.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.cboClients.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
			appearance2.BackColor = System.Drawing.SystemColors.GrayText;
			valueListItem1.Appearance = appearance2;
			valueListItem1.DataValue = new System.Guid("79d5b990-9a8e-4bf8-855b-74f1e4d0ea38");
			valueListItem1.DisplayText = "Add new client";
			this.cboClients.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1});
			this.cboClients.LimitToList = true;
			this.cboClients.Location = new System.Drawing.Point(8, 41);
			this.cboClients.Name = "cboClients";
			this.cboClients.Size = new System.Drawing.Size(403, 21);
			this.cboClients.TabIndex = 0;
			this.cboClients.Tag = "Client";
			this.cboClients.SelectionChanged += new System.EventHandler(this.cboClients_SelectionChanged);
			// 
			// butCancel
			// 
			this.butCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.butCancel.Image = global::GarroNex.Properties.Resources.Cancel24;
			this.butCancel.Location = new System.Drawing.Point(8, 276);
			this.butCancel.Name = "butCancel";
			this.butCancel.Size = new System.Drawing.Size(75, 35);
			this.butCancel.TabIndex = 4;
			this.butCancel.Click += new System.EventHandler(this.butCancel_Click);
			// 
			// butOK
			// 
			this.butOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.butOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.butOK.Image = global::GarroNex.Properties.Resources.OK24;
			this.butOK.Location = new System.Drawing.Point(337, 276);
			this.butOK.Name = "butOK";
			this.butOK.Size = new System.Drawing.Size(75, 35);
			this.butOK.TabIndex = 6;
			this.butOK.Click += new System.EventHandler(this.butOK_Click);
			// 
			// cboTemplates
			// 
			this.cboTemplates.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.cboTemplates.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
			this.cboTemplates.Location = new System.Drawing.Point(8, 167);
			this.cboTemplates.Name = "cboTemplates";
			this.cboTemplates.Size = new System.Drawing.Size(403, 21);
			this.cboTemplates.TabIndex = 3;
			// 
			// lblInstructions
			// 
			this.lblInstructions.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.lblInstructions.Location = new System.Drawing.Point(8, 146);
			this.lblInstructions.Name = "lblInstructions";
			this.lblInstructions.Size = new System.Drawing.Size(409, 17);
			this.lblInstructions.TabIndex = 31;
			this.lblInstructions.Tag = "";
			this.lblInstructions.Text = "???";
			this.lblInstructions.WrapText = false;
			// 
			// butFind
			// 
			this.butFind.Image = global::GarroNex.Properties.Resources.SearchDatabase16;
			this.butFind.Location = new System.Drawing.Point(383, 101);
			this.butFind.Name = "butFind";
			this.butFind.Size = new System.Drawing.Size(28, 26);
			this.butFind.TabIndex = 2;
			this.butFind.Click += new System.EventHandler(this.butFind_Click);
			// 
			// txtfind
			// 
			this.txtfind.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.txtfind.Location = new System.Drawing.Point(8, 105);
			this.txtfind.Name = "txtfind";
			this.txtfind.Size = new System.Drawing.Size(355, 20);
			this.txtfind.TabIndex = 1;
			// 
			// butRefresh
			// 
			this.butRefresh.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.butRefresh.Image = global::GarroNex.Properties.Resources.Refresh24;
			this.butRefresh.Location = new System.Drawing.Point(179, 277);
			this.butRefresh.Name = "butRefresh";
			this.butRefresh.Size = new System.Drawing.Size(75, 34);
			this.butRefresh.TabIndex = 5;
			this.butRefresh.Click += new System.EventHandler(this.ButRefresh_Click);
			// 
			// ClientSelector
			// 
			this.AcceptButton = this.butOK;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.butCancel;
			this.ClientSize = new System.Drawing.Size(421, 323);
			this.Controls.Add(this.pnlMain);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "ClientSelector";
			this.ShowInTaskbar = false;
			this.Closing += new System.ComponentModel.CancelEventHandler(this.ClientSelector_Closing);
			this.Load += new System.EventHandler(this.ClientSelector_Load);
			this.pnlMain.ResumeLayout(false);
			this.pnlMain.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.cboTemplates)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.cboClients)).EndInit();
			this.ResumeLayout(false);

		}

		#region Properties
		public System.Guid SelectedClientID
		{
			get {return m_SelectedClientID;}
			// A caller can preset a client here before showing the dialog; LoadCombos then
			// reselects it if it is still listed.
			set {m_SelectedClientID = value;}
		}
		
		public System.Guid SelectedTemplateID
		{
			get {return m_SelectedTemplate;}
		}
		#endregion Properties
		
		#region UI
		private void ClientSelector_Load(object sender, System.EventArgs e)
		{
			this.Icon = global::GarroNex.Properties.Resources.Client16icon;
			
			// For any other work order type the label keeps its designer text.
			switch(m_UsageType )
			{
				case GARRATO.GarroNex.BLL.WorkorderTypes.Quote:
					lblInstructions.Text = A.W.A(10448);
					break;
				case GARRATO.GarroNex.BLL.WorkorderTypes.PreventiveMaintenance:
					lblInstructions.Text = A.W.A(10535);
					break;
				case GARRATO.GarroNex.BLL.WorkorderTypes.Service:
					lblInstructions.Text = A.W.A(6851);
					break;
			}

            Util.Localize(this);
            
			// In Lite the template controls are hidden, and LoadCombos does not fill the template
			// combo.
			lblInstructions.Visible = !AyaBizUtils.Lite;
			cboTemplates.Visible = !AyaBizUtils.Lite;
			
			// Reloads the full client list every time the dialog opens, so clients added elsewhere
			// appear.
			m_PL = ClientPickList.GetList( true );
			LoadCombos();
			// Application.Idle is a static event and holds this form until Closing unhooks it.
			Application.Idle += new EventHandler(ClientSelector_Idle);
		}

		private void ClientSelector_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			Application.Idle -= new EventHandler(ClientSelector_Idle);
			
			// OK alone is not enough: with no client chosen the result is always Cancel, so
			// callers can rely on OK meaning a client ID is set.
			if(m_SelectedClientID == System.Guid.Empty)
				DialogResult = System.Windows.Forms.DialogResult.Cancel;
				
			// The template combo is hidden in Lite, so its selection is read only in the full
			// edition.
			if(!AyaBizUtils.Lite && cboTemplates.SelectedItem != null)
                m_SelectedTemplate = (System.Guid)cboTemplates.SelectedItem.DataValue;
		}

		private void ClientSelector_Idle(object sender, EventArgs e)
		{
			// Re-evaluated on every idle pass instead of in change handlers, so OK and Find follow
			// the current selection and text.
			butOK.Enabled = (m_SelectedClientID != System.Guid.Empty);
			butFind.Enabled = (txtfind.Text.Length > 0);
		}
		#endregion Ui

		#region Event handlers
		private void butItems_Click(object sender, System.EventArgs e)
		{
			ClientInfoForm infoForm = new ClientInfoForm();
			// An already selected client is opened for editing; otherwise a new client is created,
			// which needs at least Create rights for "c".
			if(m_SelectedClientID != System.Guid.Empty)
			{
				infoForm.ClientToEdit = GARRATO.GarroNex.BLL.Client.GetItem( m_SelectedClientID );
			}
			else
			{
				// With no client selected and less than ReadWrite rights, the click does nothing.
				if(AyaBizUtils.Right("Object.Client") < (int)GARRATO.GarroNex.BLL.SecurityLevelTypes.ReadWrite)
					return;
					
				infoForm.ClientToEdit = GARRATO.GarroNex.BLL.Client.NewItem();
			}
				
			infoForm.Visible = false;
			infoForm.ShowDialog();

			// Only after changes is the list reloaded, and the edited or new client is selected
			// again by ID.
			if(infoForm.ChangesMade)
			{
				m_PL = ClientPickList.GetList( true );
				LoadCombos();

				// The edited or newly saved client is matched by ID; if it is not listed (for
				// example because it is inactive), the selection stays where LoadCombos left it.
				foreach(ValueListItem it in this.cboClients.Items)
				{
					if( (Guid)it.DataValue == infoForm.ClientToEdit.ID)
					{
						this.cboClients.SelectedItem = it;
						break;
					}
				}
			}
		}

		/// <summary>
		/// Rebuilds both combos from m_PL; callers set m_PL first.
		/// </summary>
		private void LoadCombos()
		{
			//-- Build the Clients 
			cboClients.Items.Clear();
			// The empty item sits at index 0, and sorting is off so it stays first and the list
			// order is kept.
			cboClients.Items.Add(cboClients.EmptyValueListItem);
			cboClients.SortStyle = ValueListSortStyle.None;
			foreach(ClientPickList.ClientPickListInfo ci in m_PL)
			{
				// Inactive clients are left out, so a selected inactive client cannot be
				// reselected.
				if(ci.Active)
					cboClients.Items.Add(ci.ID, ci.Name);
			}

			// Setting SelectedIndex can raise cboClients_SelectionChanged, which after the first
			// load overwrites m_SelectedClientID, so the earlier choice is saved here and
			// reapplied below.
			System.Guid keepClientID = m_SelectedClientID;
			if(cboClients.Items.Count > 0)
				cboClients.SelectedIndex = 0;
		
			// If the saved client was filtered out by a search or is inactive, the combo stays on
			// index 0.
			if(keepClientID != System.Guid.Empty)
				Util.ComboSelectGuid(cboClients, keepClientID);

			//-- And the templates if present
			cboTemplates.Items.Clear();
			
			if(!AyaBizUtils.Lite)
			{
                // Templates are fetched again on every call and filtered by the dialog's work
                // order type.
                TemplatePickList templates = TemplatePickList.GetList(m_UsageType, true);
				foreach(TemplatePickList.TemplatePickListInfo i in templates)
                {
                    cboTemplates.Items.Add(i.ID, i.Description);
                }
			}

			// Work orders resolve a template for the selected client and current user; offers take
			// the first template.
			if (m_UsageType == WorkorderTypes.Service)
			{
				// m_SelectedClientID may still be Empty here on the first load.
				Util.ComboSelectGuid(cboTemplates, TemplateServiceResolver.ResolveTemplate( m_SelectedClientID, User.CurrentThreadUserID));
			}
			else if(cboTemplates.Items.Count > 0)
				cboTemplates.SelectedIndex = 0;

            // Cleared last so selection changes raised while the combos were filled during the
            // first load are ignored by cboClients_SelectionChanged.
            this.m_LastSearchStillValid = false;
		}

		private void cboClients_SelectionChanged(object sender, System.EventArgs e)
		{
			if(m_LastSearchStillValid)
				return;
				
			if(cboClients.SelectedItem != null)
			{
				// Choosing a client also resolves that client's template.
				m_SelectedClientID = (System.Guid)cboClients.SelectedItem.DataValue;
				// The resolved template replaces any template the user picked by hand, each time
				// the client changes.
				Util.ComboSelectGuid(cboTemplates, TemplateServiceResolver.ResolveTemplate( m_SelectedClientID, User.CurrentThreadUserID));
			}
		}
		
		private void butCancel_Click(object sender, System.EventArgs e)
		{
			// Clearing the ID also makes Closing keep Cancel.
			m_SelectedClientID = System.Guid.Empty;
			DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.Close();
		}
		private void butOK_Click(object sender, System.EventArgs e)
		{
			// Closing still turns this into Cancel if no client is set, which covers Enter through
			// AcceptButton as well.
			DialogResult = System.Windows.Forms.DialogResult.OK;
			this.Close();
		}

		private void ButRefresh_Click(object sender, System.EventArgs e)
		{
			// Clearing the text also disables Find on the next idle pass.
			txtfind.Text = "";
			m_PL = ClientPickList.GetList( true );
			LoadCombos();
		}

		private void butFind_Click(object sender, System.EventArgs e)
		{
			// The search text narrows m_PL to matching clients; Refresh clears the text and
			// restores the full list.
			SearchResultList srl = SearchResultList.GetPickListForObjectType(txtfind.Text, RootObjectTypes.Client);
			// The search result's list ID limits the pick list to the matching clients.
			m_PL = ClientPickList.GetList(srl.ListPickListID, true);
			LoadCombos();
		}
		#endregion Event handlers
    }
}
