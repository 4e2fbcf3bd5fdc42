/*
 * Lets the user edit one user's assigned certifications in a grid bound directly to that user's
 * UserCertifications collection, so grid edits change that object in place. A combo above the grid
 * offers only the certifications not yet assigned. Picking one and pressing the combo's button
 * adds it to the collection. Deleting rows, adding a certification, or closing the master-list
 * dialog reruns ReBuildCertifications so the combo stays the complement of the assigned set.
 * OnLoad checks the USER right before any binding happens and closes the form if the right is
 * below 2.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using GARRATO.Profile;
using GARRATO.WinForm.Controls;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinGrid;

namespace GarroNex
{
	/// <summary>
    /// Summary description for UserInfoCertificationsForm.
	/// </summary>
	public class UserInfoCertificationsForm : System.Windows.Forms.Form
    {
        private Infragistics.Win.UltraWinGrid.UltraGrid grd;
        private System.ComponentModel.Container components;
        private System.Windows.Forms.Panel panel3;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor ultraComboEditor_ServiceWorkOrder;
        private System.Windows.Forms.Panel panelTop;
        private GARRATO.WinForm.Controls.GZDateTimePicker gzDateTimePicker2;
        private Infragistics.Win.Misc.UltraButton btn1;
        /// <summary>
        /// The user whose certification collection is bound to the grid and changed in place; it is
        /// set in the constructor and read only from OnLoad onward.
        /// </summary>
        private User _editMe;
        /// <summary>
        /// Created in OnLoad around the hidden gzDateTimePicker2, and shared by both date columns.
        /// </summary>
        private Infragistics.Win.ControlContainerEditor editorDateTime;

		public UserInfoCertificationsForm(GARRATO.GarroNex.BLL.User UserToEdit)
		{
            InitializeComponent();
            // Only stores the user; binding waits for OnLoad, after the controls exist.
            _editMe = UserToEdit;
        }
		protected override void Dispose( bool disposing )
		{
			if( disposing )
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
			base.Dispose( disposing );
        }
        /// <summary>
        /// Builds the layout: the top panel holds btn1 (0,0) above the combo (0,28), and the grid
        /// fills the rest. It also wires the grid, combo, button, Load and Closing events.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.UltraWinEditors.EditorButton editorButton1 = new Infragistics.Win.UltraWinEditors.EditorButton();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            this.grd = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.panel3 = new System.Windows.Forms.Panel();
            this.ultraComboEditor_ServiceWorkOrder = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.panelTop = new System.Windows.Forms.Panel();
            this.btn1 = new Infragistics.Win.Misc.UltraButton();
            this.gzDateTimePicker2 = new GARRATO.WinForm.Controls.GZDateTimePicker();
            ((System.ComponentModel.ISupportInitialize)(this.grd)).BeginInit();
            this.panel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraComboEditor_ServiceWorkOrder)).BeginInit();
            this.panelTop.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gzDateTimePicker2)).BeginInit();
            this.SuspendLayout();
            // 
            // grd
            // 
            this.grd.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grd.Location = new System.Drawing.Point(0, 0);
            this.grd.Name = "grd";
            this.grd.Size = new System.Drawing.Size(592, 318);
            this.grd.TabIndex = 0;
            this.grd.AfterRowsDeleted += new System.EventHandler(this.OnAfterRowsDeleted);
            this.grd.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.OnClickCellButton);
            this.panel3.Controls.Add(this.grd);
            this.panel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel3.Location = new System.Drawing.Point(0, 55);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(592, 318);
            this.panel3.TabIndex = 1;
            this.ultraComboEditor_ServiceWorkOrder.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraComboEditor_ServiceWorkOrder.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            editorButton1.Appearance = appearance1;
            appearance1.Image = global::GarroNex.Properties.Resources.New16;
            this.ultraComboEditor_ServiceWorkOrder.ButtonsLeft.Add(editorButton1);
            this.ultraComboEditor_ServiceWorkOrder.Location = new System.Drawing.Point(0, 28);
            this.ultraComboEditor_ServiceWorkOrder.MaxDropDownItems = 25;
            this.ultraComboEditor_ServiceWorkOrder.Name = "ultraComboEditor_ServiceWorkOrder";
            this.ultraComboEditor_ServiceWorkOrder.Size = new System.Drawing.Size(592, 24);
            this.ultraComboEditor_ServiceWorkOrder.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
            this.ultraComboEditor_ServiceWorkOrder.TabIndex = 2;
            this.ultraComboEditor_ServiceWorkOrder.EditorButtonClick += new Infragistics.Win.UltraWinEditors.EditorButtonEventHandler(this.OnEditorButtonClick);
            this.panelTop.Controls.Add(this.btn1);
            this.panelTop.Controls.Add(this.ultraComboEditor_ServiceWorkOrder);
            this.panelTop.Controls.Add(this.gzDateTimePicker2);
            this.panelTop.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelTop.Location = new System.Drawing.Point(0, 0);
            this.panelTop.Name = "panelTop";
            this.panelTop.Size = new System.Drawing.Size(592, 55);
            this.panelTop.TabIndex = 3;
            this.btn1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance2.TextHAlignAsString = "Center";
            this.btn1.Appearance = appearance2;
            this.btn1.Location = new System.Drawing.Point(0, 0);
            this.btn1.Name = "btn1";
            this.btn1.Size = new System.Drawing.Size(592, 28);
            this.btn1.TabIndex = 152;
            this.btn1.Tag = "";
            this.btn1.Text = "";
            this.btn1.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.btn1.Click += new System.EventHandler(this.OnClickNewCertification);
            this.gzDateTimePicker2.GZEnabled = true;
            this.gzDateTimePicker2.GZReadOnly = false;
            this.gzDateTimePicker2.Location = new System.Drawing.Point(557, 0);
            this.gzDateTimePicker2.Name = "gzDateTimePicker2";
            this.gzDateTimePicker2.Size = new System.Drawing.Size(38, 24);
            this.gzDateTimePicker2.TabIndex = 151;
            this.gzDateTimePicker2.Visible = false;
            base.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            base.ClientSize = new System.Drawing.Size(592, 373);
            base.Controls.Add(this.panel3);
            base.Controls.Add(this.panelTop);
            base.Name = "UserInfoCertificationsForm";
            base.ShowInTaskbar = false;
            base.Closing += new System.ComponentModel.CancelEventHandler(this.OnClosing);
            base.Load += new System.EventHandler(this.OnLoad);
            ((System.ComponentModel.ISupportInitialize)(this.grd)).EndInit();
            this.panel3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraComboEditor_ServiceWorkOrder)).EndInit();
            this.panelTop.ResumeLayout(false);
            this.panelTop.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gzDateTimePicker2)).EndInit();
            this.ResumeLayout(false);
        }

        private void OnLoad(object sender, System.EventArgs e)
        {
            Icon = global::GarroNex.Properties.Resources.UserCertificate16icon;
            // With a USER right below 2 the form shows the message and closes before any grid
            // binding or customization loading happens.
            if (AyaBizUtils.Right(Modules.USER) < 2)
            {
                System.Windows.Forms.DialogResult result = System.Windows.Forms.MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText(Messages.DONOTHAVERIGHTSTOACCESSTHISFUNCTION), Util._ControlText.GetLocalizedText("certifications")));
                Close();
                return;
            }
            // A single container editor lends the hidden date picker to each date cell while it is
            // being edited.
            editorDateTime = new Infragistics.Win.ControlContainerEditor();
            editorDateTime.EditingControl = gzDateTimePicker2;

            Util.BindField(grd, UserCertificationAssigned.FIELD_NAME_UserCertificationAssignedID, _editMe, User.FIELD_NAME_UserCertifications);
            Util.GridPreLocalize(UserCertificationAssigned.ML_CONTEXT, grd.DisplayLayout.Bands[0]);
            Util.GridHideEditableBizObjectInternalFields(grd);
            // The certification ID stays hidden; users choose through the name column's value
            // list, built next.
            grd.DisplayLayout.Bands[0].Columns[UserCertificationAssigned.FIELD_NAME_UserCertificationID].Hidden= true;
            BuildValueListForCertificationsColumn();
            grd.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;
            grd.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes;
            grd.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True;
            grd.DisplayLayout.Bands[0].Columns[UserCertificationAssigned.FIELD_NAME_UserCertificationName].CellActivation = Activation.Disabled;
            grd.DisplayLayout.Bands[0].Columns[UserCertificationAssigned.FIELD_NAME_CertificationAcquired].Editor = editorDateTime;
            grd.DisplayLayout.Bands[0].Columns[UserCertificationAssigned.FIELD_NAME_CertificationExpires].Editor = editorDateTime;

            grd.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True;
            GarroNex.Util.Localize(this);
            grd.DisplayLayout.Bands[0].Columns[UserCertificationAssigned.FIELD_NAME_UserCertificationName].Header.Caption = Util._ControlText.GetLocalizedText("Certification");
            // Must follow the binding, because it reads _editMe.UserCertifications to filter the
            // combo.
            ReBuildCertifications();
            
            GarroNex.Util.LoadFormCustomization("UserInfoCertificationsForm", this, null, false);

            // Delete buttons appear only for a right above 3; Util.SetAccess then gets two flags:
            // whether the right is below 3 and whether it is below 4.
            if (AyaBizUtils.Right(Modules.USER) > 3)
            {
                Util.GridAddDeleteButton(grd);
            }
            else
            {
                Util.GridRemoveDeleteButton(grd);
            }
            Util.SetAccess(AyaBizUtils.Right(Modules.USER) < 3, this, AyaBizUtils.Right(Modules.USER) < 4);

        }
        private void OnClosing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Commits any cell still in edit mode to the bound collection before the form goes
            // away.
            grd.UpdateData();
            GarroNex.Util.SaveFormCustomization("UserInfoCertificationsForm", this, null, false);
        }

        private void BuildValueListForCertificationsColumn()
        {
            // Clearing every value list first lets a rebuild after the master-list dialog replace
            // the old list instead of adding a duplicate key.
            grd.DisplayLayout.ValueLists.Clear();
            Infragistics.Win.ValueList vl = grd.DisplayLayout.ValueLists.Add("selectcertifications");
            GARRATO.GarroNex.BLL.GenericNVList gnvList = GARRATO.GarroNex.BLL.GenericNVList.GetList(AyaBizUtils.GlobalDataNamespace + ".UserCertifications", "UserCertificationID", "Name", true, true, false);
            int i = 0;
            for (; i < gnvList.Count; i++)
            {
                // Each key string is parsed into a Guid; a key that is not in Guid format throws a
                // FormatException here.
                vl.ValueListItems.Add(new Guid(((System.Collections.DictionaryEntry)gnvList.BindableList[i]).Key.ToString()), ((System.Collections.DictionaryEntry)gnvList.BindableList[i]).Value.ToString());
            }
            grd.DisplayLayout.Bands[0].Columns[UserCertificationAssigned.FIELD_NAME_UserCertificationName].ValueList = grd.DisplayLayout.ValueLists["selectcertifications"];
            grd.DisplayLayout.Bands[0].Columns[UserCertificationAssigned.FIELD_NAME_UserCertificationName].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            grd.DisplayLayout.Bands[0].Columns[UserCertificationAssigned.FIELD_NAME_UserCertificationName].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

        }
        /// <summary>
        /// Fills the combo with the full certification list minus those already in the user's
        /// collection. For example, with four certifications and one assigned, three items remain.
        /// </summary>
        private void ReBuildCertifications()
        {
            ultraComboEditor_ServiceWorkOrder.Items.Clear();
            GARRATO.GarroNex.BLL.GenericNVList all = GARRATO.GarroNex.BLL.GenericNVList.GetList(AyaBizUtils.GlobalDataNamespace + ".UserCertifications", "UserCertificationID", "Name", true, true, false);
            int i = 0;
            for (; i < all.Count;i++ )
            {
                if (!_editMe.UserCertifications.ContainsCertification(((System.Collections.DictionaryEntry)all.BindableList[i]).Key.ToString()))
                {
                    ultraComboEditor_ServiceWorkOrder.Items.Add(new Guid(((System.Collections.DictionaryEntry)all.BindableList[i]).Key.ToString()), ((System.Collections.DictionaryEntry)all.BindableList[i]).Value.ToString());
                }
            }
        }
        private void OnEditorButtonClick(object sender, Infragistics.Win.UltraWinEditors.EditorButtonEventArgs e)
        {
            // With nothing selected, the button does nothing.
            if (ultraComboEditor_ServiceWorkOrder.SelectedItem == null )
            {
                    return;
            }
            if ((Guid)ultraComboEditor_ServiceWorkOrder.SelectedItem.DataValue != Guid.Empty)
            {
                // A certification assigned here leaves the combo after the rebuild, which blocks
                // picking it twice.
                UserCertificationAssigned cli = _editMe.UserCertifications.Add(_editMe);
                cli.UserCertificationID = (Guid)ultraComboEditor_ServiceWorkOrder.SelectedItem.DataValue;
                ReBuildCertifications();
            }
        }
        private void OnAfterRowsDeleted(object sender, System.EventArgs e)
        {
            // Returns the deleted certifications to the combo.
            ReBuildCertifications();
        }

        private void OnClickNewCertification(object sender, System.EventArgs e)
        {
            GenericListForm dlg = new GenericListForm();
            UserCertifications oo = UserCertifications.GetItems();
            dlg.GridDataSource = oo;
            dlg.ShowDialog();
            // The master list may have changed in the dialog, so both the combo and the grid's
            // name value list are rebuilt from it.
            ReBuildCertifications();
            this.BuildValueListForCertificationsColumn();
        }

        private void OnClickCellButton(object sender, CellEventArgs e)
        {
            // Only a cell button in the column keyed Utility.STRING_NEW deletes the active row.
            if (e.Cell.Column.Key == Utility.STRING_NEW)
            {
                grd.DisplayLayout.ActiveRow.Delete();
            }
        }
    }
}
