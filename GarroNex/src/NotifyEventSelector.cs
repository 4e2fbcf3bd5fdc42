/*
 * Lets the current user pick a notification event and, for workorder events of type 1, a workorder
 * status. The caller reads the choice through SelectedRootObjectType, SelectedEventType and
 * SelectedWorkorderStatus after the form closes. FormLoaded gets the subscriber, builds the events
 * table from it, and fills the event combo and then the status combo. Picking an event rescans
 * that shared table to set the event type and root type, and picking a status stores its ID. An
 * idle handler, attached on load and removed on closing, decides whether OK is enabled from those
 * fields.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using Infragistics.Win.UltraWinToolbars;
using GARRATO.GarroNex.BLL;
namespace GarroNex
{
	public class NotifyEventSelector : System.Windows.Forms.Form
	{
	
		//user interface configuration
		private Int32 _selectedEventType = -1;
		/// <summary>
		/// Holds default(RootObjectTypes) until an event row is matched, so it says nothing before
		/// a choice is made.
		/// </summary>
		private RootObjectTypes _selectedRootObjectType;
		/// <summary>
		/// Guid.Empty means no status has been picked yet.
		/// </summary>
		private Guid _selectedWorkorderStatus = System.Guid.Empty;
		#region controls
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager uToolbarsMgr;

		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea topDockArea;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea bottomDockArea;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea leftDockArea;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea rightDockArea;
		private Infragistics.Win.Misc.UltraButton uButton;
		private Panel pClient;
		private GARRATO.WinForm.Controls.GZUltraComboEditor ecReport;
		private Panel pStatusNoteFilter;
		private GARRATO.WinForm.Controls.GZUltraComboEditor ecWorkorderStatusFilter;
		private Infragistics.Win.Misc.UltraLabel uStatusNoteFilterLabel;
		#endregion controls
		public NotifyEventSelector()
		{
			InitializeComponent();
		}

	
		/// <summary>
		/// The designer container also owns uToolbarsMgr, because that manager was created with it
		/// in InitializeComponent.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if(components !=null)
					components.Dispose();
			}
			base.Dispose(disposing);
		}
		#region Windows Form Designer generated code
		private System.ComponentModel.IContainer components;
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.UltraWinToolbars.UltraToolbar Toolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar(global::A.W.A(100260));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolForm = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1523));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolClose = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1556));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolClose2 = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1556));
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolOk2 = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(1523));
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
			Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
			Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
			this.uToolbarsMgr = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this.pClient = new System.Windows.Forms.Panel();
			this.pStatusNoteFilter = new System.Windows.Forms.Panel();
			this.ecWorkorderStatusFilter = new GARRATO.WinForm.Controls.GZUltraComboEditor();
			this.uStatusNoteFilterLabel = new Infragistics.Win.Misc.UltraLabel();
			this.ecReport = new GARRATO.WinForm.Controls.GZUltraComboEditor();
			this.uButton = new Infragistics.Win.Misc.UltraButton();
			this.leftDockArea = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.rightDockArea = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.topDockArea = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.bottomDockArea = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			((System.ComponentModel.ISupportInitialize)(this.uToolbarsMgr)).BeginInit();
			this.pClient.SuspendLayout();
			this.pStatusNoteFilter.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ecWorkorderStatusFilter)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ecReport)).BeginInit();
			this.SuspendLayout();
			// 
			// uToolbarsMgr
			// 
			this.uToolbarsMgr.DesignerFlags = 1;
			this.uToolbarsMgr.DockWithinContainer = this;
			this.uToolbarsMgr.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			this.uToolbarsMgr.ShowFullMenusDelay = 500;
			Toolbar1.DockedColumn = 0;
			Toolbar1.DockedRow = 0;
			Toolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonToolForm,
            buttonToolClose});
			Toolbar1.Text = global::A.W.A(104933);
			this.uToolbarsMgr.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            Toolbar1});
			this.uToolbarsMgr.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			this.uToolbarsMgr.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			this.uToolbarsMgr.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			appearance1.Image = global::A.B.Cancel32;
			buttonToolClose2.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
			appearance2.Image = global::A.B.Cancel16;
			buttonToolClose2.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
			buttonToolClose2.SharedPropsInternal.Caption = global::A.W.A(1556);
			appearance5.Image = global::A.B.OK32;
			buttonToolOk2.SharedPropsInternal.AppearancesLarge.Appearance = appearance5;
			appearance6.Image = global::A.B.OK16;
			buttonToolOk2.SharedPropsInternal.AppearancesSmall.Appearance = appearance6;
			buttonToolOk2.SharedPropsInternal.Caption = global::A.W.A(1523);
			this.uToolbarsMgr.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonToolClose2,
            buttonToolOk2});
			this.uToolbarsMgr.UseLargeImagesOnToolbar = true;
			this.uToolbarsMgr.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ButtonClickHandler);
			// 
			// pClient
			// 
			this.pClient.Controls.Add(this.pStatusNoteFilter);
			this.pClient.Controls.Add(this.ecReport);
			this.pClient.Controls.Add(this.uButton);
			this.pClient.Cursor = System.Windows.Forms.Cursors.Default;
			this.pClient.Dock = System.Windows.Forms.DockStyle.Fill;
			this.pClient.Location = new System.Drawing.Point(0, 43);
			this.pClient.Name = global::A.W.A(104986);
			this.pClient.Size = new System.Drawing.Size(528, 109);
			this.pClient.TabIndex = 0;
			// 
			// pStatusNoteFilter
			// 
			this.pStatusNoteFilter.Controls.Add(this.ecWorkorderStatusFilter);
			this.pStatusNoteFilter.Controls.Add(this.uStatusNoteFilterLabel);
			this.pStatusNoteFilter.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.pStatusNoteFilter.Location = new System.Drawing.Point(0, 63);
			this.pStatusNoteFilter.Name = global::A.W.A(105047);
			this.pStatusNoteFilter.Size = new System.Drawing.Size(528, 46);
			this.pStatusNoteFilter.TabIndex = 156;
			// 
			// ecWorkorderStatusFilter
			// 
			this.ecWorkorderStatusFilter.AllowEmptySelection = false;
			this.ecWorkorderStatusFilter.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
			appearance7.BackColor = System.Drawing.SystemColors.GrayText;
			valueListItem1.Appearance = appearance7;
			valueListItem1.DataValue = new System.Guid(global::A.W.A(10217));
			valueListItem1.DisplayText = "";
			appearance11.BackColor = System.Drawing.SystemColors.GrayText;
			valueListItem2.Appearance = appearance11;
			valueListItem2.DataValue = new System.Guid(global::A.W.A(10217));
			valueListItem2.DisplayText = "";
			this.ecWorkorderStatusFilter.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2});
			this.ecWorkorderStatusFilter.LimitToList = true;
			this.ecWorkorderStatusFilter.Location = new System.Drawing.Point(2, 18);
			this.ecWorkorderStatusFilter.MaxDropDownItems = 25;
			this.ecWorkorderStatusFilter.Name = global::A.W.A(105088);
			this.ecWorkorderStatusFilter.Size = new System.Drawing.Size(630, 24);
			this.ecWorkorderStatusFilter.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
			this.ecWorkorderStatusFilter.TabIndex = 152;
			this.ecWorkorderStatusFilter.ValueChanged += new System.EventHandler(this.ecWorkorderStatusFilter_ValueChanged);
			// 
			// uStatusNoteFilterLabel
			// 
			this.uStatusNoteFilterLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.uStatusNoteFilterLabel.Location = new System.Drawing.Point(10, 0);
			this.uStatusNoteFilterLabel.Name = global::A.W.A(90353);
			this.uStatusNoteFilterLabel.Size = new System.Drawing.Size(508, 18);
			this.uStatusNoteFilterLabel.TabIndex = 151;
			this.uStatusNoteFilterLabel.Tag = "";
			this.uStatusNoteFilterLabel.Text = global::A.W.A(34250);
			this.uStatusNoteFilterLabel.WrapText = false;
			// 
			// ecReport
			// 
			this.ecReport.AllowEmptySelection = false;
			this.ecReport.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.ecReport.Location = new System.Drawing.Point(0, 28);
			this.ecReport.Name = global::A.W.A(105123);
			this.ecReport.Size = new System.Drawing.Size(528, 24);
			this.ecReport.TabIndex = 149;
			this.ecReport.ValueChanged += new System.EventHandler(this.ecReport_ValueChanged);
			// 
			// uButton
			// 
			this.uButton.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			appearance12.TextHAlignAsString = global::A.W.A(2655);
			this.uButton.Appearance = appearance12;
			this.uButton.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D;
			this.uButton.Location = new System.Drawing.Point(0, 0);
			this.uButton.Name = global::A.W.A(10373);
			this.uButton.Size = new System.Drawing.Size(528, 28);
			this.uButton.TabIndex = 148;
			this.uButton.Tag = "";
			this.uButton.Text = global::A.W.A(105164);
			this.uButton.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
			// 
			// leftDockArea
			// 
			this.leftDockArea.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.leftDockArea.BackColor = System.Drawing.SystemColors.Control;
			this.leftDockArea.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this.leftDockArea.ForeColor = System.Drawing.SystemColors.ControlText;
			this.leftDockArea.Location = new System.Drawing.Point(0, 43);
			this.leftDockArea.Name = global::A.W.A(105199);
			this.leftDockArea.Size = new System.Drawing.Size(0, 109);
			this.leftDockArea.ToolbarsManager = this.uToolbarsMgr;
			// 
			// rightDockArea
			// 
			this.rightDockArea.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.rightDockArea.BackColor = System.Drawing.SystemColors.Control;
			this.rightDockArea.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this.rightDockArea.ForeColor = System.Drawing.SystemColors.ControlText;
			this.rightDockArea.Location = new System.Drawing.Point(528, 43);
			this.rightDockArea.Name = global::A.W.A(105288);
			this.rightDockArea.Size = new System.Drawing.Size(0, 109);
			this.rightDockArea.ToolbarsManager = this.uToolbarsMgr;
			// 
			// topDockArea
			// 
			this.topDockArea.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.topDockArea.BackColor = System.Drawing.SystemColors.Control;
			this.topDockArea.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this.topDockArea.ForeColor = System.Drawing.SystemColors.ControlText;
			this.topDockArea.Location = new System.Drawing.Point(0, 0);
			this.topDockArea.Name = global::A.W.A(105379);
			this.topDockArea.Size = new System.Drawing.Size(528, 43);
			this.topDockArea.ToolbarsManager = this.uToolbarsMgr;
			// 
			// bottomDockArea
			// 
			this.bottomDockArea.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.bottomDockArea.BackColor = System.Drawing.SystemColors.Control;
			this.bottomDockArea.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this.bottomDockArea.ForeColor = System.Drawing.SystemColors.ControlText;
			this.bottomDockArea.Location = new System.Drawing.Point(0, 152);
			this.bottomDockArea.Name = global::A.W.A(105466);
			this.bottomDockArea.Size = new System.Drawing.Size(528, 0);
			this.bottomDockArea.ToolbarsManager = this.uToolbarsMgr;
			// 
			// NotifyEventSelector
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(528, 152);
			this.Controls.Add(this.pClient);
			this.Controls.Add(this.leftDockArea);
			this.Controls.Add(this.rightDockArea);
			this.Controls.Add(this.bottomDockArea);
			this.Controls.Add(this.topDockArea);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = global::A.W.A(105559);
			this.ShowInTaskbar = false;
			this.Closing += new System.ComponentModel.CancelEventHandler(this.FormClosingHandler);
			this.Load += new System.EventHandler(this.FormLoaded);
			((System.ComponentModel.ISupportInitialize)(this.uToolbarsMgr)).EndInit();
			this.pClient.ResumeLayout(false);
			this.pClient.PerformLayout();
			this.pStatusNoteFilter.ResumeLayout(false);
			this.pStatusNoteFilter.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.ecWorkorderStatusFilter)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ecReport)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion Windows Form Designer generated code
		//interface
		public RootObjectTypes SelectedRootObjectType
		{
			get
			{
				return _selectedRootObjectType;
			}
		}

		/// <summary>
		/// Returns -1 when no event row has been matched.
		/// </summary>
		public Int32 SelectedEventType
		{
			get
			{
				return _selectedEventType;
			}
		}

		public Guid SelectedWorkorderStatus
		{
			get
			{
				return _selectedWorkorderStatus;
			}
		}

		
		//form event triggers
		private GARRATO.GarroNex.BLL.NotifySubscriber _subscriber;
		/// <summary>
		/// Built once in FormLoaded. LoadEventCombo reads it to fill the combo, and
		/// ecReport_ValueChanged rescans it to map a chosen ID back to its event type and root
		/// type.
		/// </summary>
		private DataTable _eventsTable;
		private void FormLoaded(object sender, System.EventArgs e)
		{
			//set form icon
			this.Icon = global::A.B.NotificationDeliveryMethod16icon;

			//get the subscriber and events list
			_subscriber = NotifySubscriber.GetItem(User.CurrentThreadUserID);
			// _subscriber must be set first, because both this table and the status pick list
			// loaded later are built from it.
			_eventsTable = NotifyEventUIHelper.GetEventsTable(_subscriber);

			//localize all strings on this form
			Util.Localize(this);

			//load data into report combo
			LoadEventCombo();

			// Hidden until an event is picked, so no status is asked for before it applies.
			pStatusNoteFilter.Visible = false;

			// Runs after localization and combo filling, and uses the same key that
			// FormClosingHandler saves under.
			Util.LoadFormCustomization(global::A.W.A(105559), this, uToolbarsMgr, true);

			Application.Idle += new EventHandler(ApplicationIdle);
		}
		private void FormClosingHandler(object sender, System.ComponentModel.CancelEventArgs e)
		{
				// A new delegate instance still detaches the handler added in FormLoaded, because
				// delegates compare equal by target and method.
				Application.Idle -= new EventHandler(ApplicationIdle);
				Util.SaveFormCustomization(global::A.W.A(105559), this, uToolbarsMgr,true);
		}

		/// <summary>
		/// Polled on every idle cycle rather than on value change, so OK reflects the current event
		/// and status even when the status combo has not fired yet. The handler is attached in
		/// FormLoaded and detached in FormClosingHandler; without the detach, the static
		/// Application.Idle event would keep this form alive and keep running it.
		/// </summary>
		void ApplicationIdle(object sender, EventArgs e)
		{
			//does the "OK" button get enabled?
			if (_selectedRootObjectType == RootObjectTypes.Workorder && SelectedEventType == 1)
			{
				//workorder status filter
				if (_selectedWorkorderStatus == System.Guid.Empty)
				{
					uToolbarsMgr.Tools[global::A.W.A(1523)].SharedProps.Enabled = false;
				}
				else
				{
					uToolbarsMgr.Tools[global::A.W.A(1523)].SharedProps.Enabled = true;
				}
			}
			else
			{
				uToolbarsMgr.Tools[global::A.W.A(1523)].SharedProps.Enabled = true;
			}
		}


		private void ButtonClickHandler(object sender, ToolClickEventArgs e)
		{
			string key = e.Tool.Key;
			// A tool key that matches neither branch is ignored, and the form stays open.
			if (key == global::A.W.A(1556))
			{
				// cancel
				DialogResult = DialogResult.Cancel;
				Close();
			}
			else if (key == global::A.W.A(1523))
			{
				// ok
				DialogResult = DialogResult.OK;
				Close();
			}
		}

		private void LoadEventCombo()
		{
			// Each row needs a boolean flag column, a string text column and a Guid ID column; the
			// casts below throw if a value is DBNull or of another type.
			foreach (DataRow r in _eventsTable.Rows)
			{
				// Rows whose flag column is true are skipped and never offered in the combo.
				if ((bool)r[global::A.W.A(105598)] == true)
					continue;

				// The row's text is localized for display, and its Guid ID becomes the item's data
				// value, which ecReport_ValueChanged later reads back.
				string name = Util._ControlText.GetLocalizedText((string)r[global::A.W.A(105615)]);
				ecReport.Items.Add((Guid)r[global::A.W.A(9769)], name);
			}

			// The status combo is filled here, so both combos load once, together, during
			// FormLoaded.
			LoadWorkorderStatusCombo();
		}

		//load status filter combo
		private void LoadWorkorderStatusCombo()
		{

			NotifyEventWorkorderStatusPickList workorderStatusList = GARRATO.GarroNex.BLL.NotifyEventWorkorderStatusPickList.GetList(_subscriber);
			// The designer-created placeholder items are removed here, so the list holds only
			// statuses from the subscriber's pick list.
			ecWorkorderStatusFilter.Items.Clear();

			foreach (NotifyEventWorkorderStatusPickList.NotifyEventWorkorderStatusPickListInfo wostatus in workorderStatusList)
			{
				// Each status ID becomes the item's data value, which
				// ecWorkorderStatusFilter_ValueChanged stores as the selection.
				ecWorkorderStatusFilter.Items.Add(wostatus.ID, wostatus.Name);
			}
		}



		private void ecReport_ValueChanged(object sender, System.EventArgs e)
		{
			//hide any filters
			pStatusNoteFilter.Visible = false;

			//but show them according to selected
			if (ecReport.SelectedItem == null)
				return;
			// Relies on every item's data value being a Guid, which holds for the items
			// LoadEventCombo adds.
			Guid itemval = (Guid)ecReport.SelectedItem.DataValue;
			// An empty ID selection leaves the previous event type and root type in place; only
			// the status panel is hidden.
			if (itemval != System.Guid.Empty)
			{
	
				foreach (DataRow r in _eventsTable.Rows)
				{
					// The whole table is scanned with no break, so if two rows share the same ID,
					// the last match sets the event type and root type.
					if ((Guid)r[global::A.W.A(9769)] == itemval)
					{
						// This is an unboxing cast, so the event-type column must hold an Int32 or
						// it throws.
						_selectedEventType = (Int32)r[global::A.W.A(105626)];
						_selectedRootObjectType = (RootObjectTypes)r[global::A.W.A(96860)];
							
						//workorder status
						if (_selectedRootObjectType == RootObjectTypes.Workorder && SelectedEventType == 1)
						{
							// The workorder status panel shows only for a workorder event of type
							// 1, the same condition ApplicationIdle uses to require a status
							// before OK is enabled.
							pStatusNoteFilter.Visible = true;
						}
					}
				}
			}
		}

		private void ecWorkorderStatusFilter_ValueChanged(object sender, System.EventArgs e)
		{
			// The status is not cleared when a different event is picked, so
			// SelectedWorkorderStatus can still hold a value for an event that does not use it.
			if (ecWorkorderStatusFilter.SelectedItem == null)
				return;
			// A chosen item whose ID is Guid.Empty leaves OK disabled for a workorder event of
			// type 1, just as having no choice does.
			_selectedWorkorderStatus = (Guid)ecWorkorderStatusFilter.SelectedItem.DataValue;
		}
	}//eoc
}//eons
