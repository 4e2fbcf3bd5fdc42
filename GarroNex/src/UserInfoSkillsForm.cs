/*
 * Shows and edits the skills assigned to the one user record passed to the constructor. On load it
 * checks the current user's right level for assigned skills, binds the grid to the record's
 * UserSkills collection, maps skill IDs to names through a grid value list and fills the combo
 * with the skills the record does not yet hold. Adding a skill from the combo's editor button and
 * deleting grid rows both rebuild the combo against the collection. The archive button opens a
 * list form over UserSkills.GetItems() and then rebuilds both lookups. Closing commits pending
 * grid edits before saving the form's customization.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using CSLA;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using Infragistics.Win.UltraWinEditors;

namespace GarroNex
{
    /// <summary>
    /// Skills form for embedded use by other forms
    /// </summary>
    public class UserInfoSkillsForm : System.Windows.Forms.Form
    {
        private Infragistics.Win.UltraWinGrid.UltraGrid grid;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;
        private System.Windows.Forms.Panel panel1;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cbo;
        private System.Windows.Forms.Panel pnlSkillList;
        private UltraButton ultraButton1;
        /// <summary>
        /// Set once in the constructor and never checked for null; Form_Load, LoadComboList and
        /// cbo_ButtonClick all read its UserSkills collection.
        /// </summary>
        private GARRATO.GarroNex.BLL.User _userRecord;

        public UserInfoSkillsForm(GARRATO.GarroNex.BLL.User UserToEdit)
        {

            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            _userRecord = UserToEdit;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }


        #region Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.UltraWinEditors.EditorButton editorButton1 = new Infragistics.Win.UltraWinEditors.EditorButton();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            this.grid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.pnlSkillList = new System.Windows.Forms.Panel();
            this.cbo = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.panel1 = new System.Windows.Forms.Panel();
            this.ultraButton1 = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.grid)).BeginInit();
            this.pnlSkillList.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbo)).BeginInit();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // grid
            // 
            this.grid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grid.Location = new System.Drawing.Point(0, 0);
            this.grid.Name = "grid";
            this.grid.Size = new System.Drawing.Size(456, 502);
            this.grid.TabIndex = 0;
            this.grid.AfterRowsDeleted += new System.EventHandler(this.GridAfterRowsDeleted);
            this.grid.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.GridClickCellButton);
            // 
            // pnlSkillList
            // 
            this.pnlSkillList.Controls.Add(this.grid);
            this.pnlSkillList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlSkillList.Location = new System.Drawing.Point(0, 55);
            this.pnlSkillList.Name = "pnlSkillList";
            this.pnlSkillList.Size = new System.Drawing.Size(456, 502);
            this.pnlSkillList.TabIndex = 1;
            // 
            // cbo
            // 
            this.cbo.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cbo.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            appearance1.Image = global::GarroNex.Properties.Resources.New16;
            editorButton1.Appearance = appearance1;
            this.cbo.ButtonsLeft.Add(editorButton1);
            this.cbo.Location = new System.Drawing.Point(0, 28);
            this.cbo.MaxDropDownItems = 25;
            this.cbo.Name = "cbo";
            this.cbo.Size = new System.Drawing.Size(456, 24);
            this.cbo.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
            this.cbo.TabIndex = 2;
            this.cbo.EditorButtonClick += new Infragistics.Win.UltraWinEditors.EditorButtonEventHandler(this.cbo_ButtonClick);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.ultraButton1);
            this.panel1.Controls.Add(this.cbo);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(456, 55);
            this.panel1.TabIndex = 3;
            // 
            // ultraButton1
            // 
            this.ultraButton1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance2.TextHAlignAsString = "Center";
            this.ultraButton1.Appearance = appearance2;
            this.ultraButton1.Location = new System.Drawing.Point(0, 0);
            this.ultraButton1.Name = "ultraButton1";
            this.ultraButton1.Size = new System.Drawing.Size(456, 28);
            this.ultraButton1.TabIndex = 8;
            this.ultraButton1.Tag = "";
            this.ultraButton1.Text = "SKILLS LIST ARCHIVE";
            this.ultraButton1.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.ultraButton1.Click += new System.EventHandler(this.ButtonArchive_Click);
            // 
            // UserInfoSkillsForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(456, 557);
            this.Controls.Add(this.pnlSkillList);
            this.Controls.Add(this.panel1);
            this.Name = "UserInfoSkillsForm";
            this.ShowInTaskbar = false;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.Form_Closing);
            this.Load += new System.EventHandler(this.Form_Load);
            ((System.ComponentModel.ISupportInitialize)(this.grid)).EndInit();
            this.pnlSkillList.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.cbo)).EndInit();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion


        private void Form_Load(object sender, System.EventArgs e)
        {
            this.Icon = global::GarroNex.Properties.Resources.UserSkill16icon;
            //security
            if (AyaBizUtils.Right(RootObjectTypes.UserSkillAssigned) < 2)
            {
                // A right level below 2 shows the message and closes the form, and the return
                // skips all grid setup.
                DialogResult dlr = MessageBox.Show(String.Format(Util._ControlText.GetLocalizedText("Error.Security.NotAuthorizedToRetrieve"), Util._ControlText.GetLocalizedText("User Skills")));
                this.Close();
                return;
            }

            // Binding creates the band's columns, so it has to run before the lines below look up
            // "Id" and "UserSkillID" by key.
            Util.BindField(grid, "Description", _userRecord, "UserSkills");

            Util.GridPreLocalize("UserSkillItems", grid.DisplayLayout.Bands[0]);
            Util.GridHideEditableBizObjectInternalFields(grid);
            grid.DisplayLayout.Bands[0].Columns["Id"].Hidden = true;
            grid.DisplayLayout.Bands[0].Columns["UserSkillID"].Header.Caption = Util._ControlText.GetLocalizedText("SIDELIST User skill");
            LoadValueLists();

            grid.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;
            grid.DisplayLayout.Override.AllowAddNew = AllowAddNew.Yes;
            grid.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True;
            // Existing rows cannot be edited in place, so new skills come only through the combo.
            grid.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False;
            Util.Localize(this);

            LoadComboList();

            Util.LoadFormCustomization("UserInfoSkillsForm", this, null, false);

            // Levels below 4 remove the grid's delete button and 4 or more add it; level 3, for
            // example, keeps rows visible but removes the delete button.
            if (AyaBizUtils.Right(RootObjectTypes.UserSkillAssigned) < 4)
                Util.GridRemoveDeleteButton(grid);
            else
                Util.GridAddDeleteButton(grid);
            // Passes two flags, the right level below 3 and below 4; for level 3 they are false
            // and true.
            Util.SetAccess(AyaBizUtils.Right(RootObjectTypes.UserSkillAssigned) < 3,
                            this,
                            AyaBizUtils.Right(RootObjectTypes.UserSkillAssigned) < 4);
        }

        private void Form_Closing(object sender, CancelEventArgs e)
        {
            // Commits any cell still being edited into the bound collection before the form goes
            // away.
            grid.UpdateData();
            Util.SaveFormCustomization("UserInfoSkillsForm", this, null, false);
        }

        /// <summary>
        /// Clears every value list on the layout before building the one for skills, so repeated
        /// calls from the archive button don't add duplicates.
        /// </summary>
        private void LoadValueLists()
        {
            //Clear and load the valuelists

            grid.DisplayLayout.ValueLists.Clear();

            ValueList lut = this.grid.DisplayLayout.ValueLists.Add("UserSkillLookupValue");
            GenericNVList list = GenericNVList.GetList("aUserSkill", "aID", "aName", true, true, false);
            for (int i = 0; i < list.Count; i++)
            {
                System.Collections.DictionaryEntry row = (System.Collections.DictionaryEntry)list.BindableList[i];
                // Each key is turned into a Guid through its string form; a key that is not GUID
                // text makes the Guid constructor throw a FormatException.
                ValueListItem item = lut.ValueListItems.Add(new Guid(row.Key.ToString()), row.Value.ToString());
            }

            //Link to the grid
            grid.DisplayLayout.Bands[0].Columns["UserSkillID"].ValueList = this.grid.DisplayLayout.ValueLists["UserSkillLookupValue"];
            // DropDownValidate limits the column to values in the lookup list.
            grid.DisplayLayout.Bands[0].Columns["UserSkillID"].Style = ColumnStyle.DropDownValidate;
            grid.DisplayLayout.Bands[0].Columns["UserSkillID"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
        }

        /// <summary>
        /// Rebuilds the list from scratch on every call, so it reflects the collection at that
        /// moment.
        /// </summary>
        private void LoadComboList()
        {
            //Load the combo list
            cbo.Items.Clear();
            GenericNVList list = GenericNVList.GetList("aUserSkill", "aID", "aName", true, true, false);
            for (int i = 0; i < list.Count; i++)
            {
                //Skip items user already has on their list
                if (_userRecord.UserSkills.ContainsSkill(((System.Collections.DictionaryEntry)list.BindableList[i]).Key.ToString()))
                    continue;
                System.Collections.DictionaryEntry row = (System.Collections.DictionaryEntry)list.BindableList[i];
                // Items carry the skill ID as a Guid value and the name as display text, the same
                // pairing as the grid lookup.
                ValueListItem item = cbo.Items.Add(new Guid(row.Key.ToString()), row.Value.ToString());
            }
        }

        private void cbo_ButtonClick(object sender, Infragistics.Win.UltraWinEditors.EditorButtonEventArgs e)
        {
            //First extract selected item from combo
            ValueListItem sel = this.cbo.SelectedItem;
            if (sel == null)
                return;

            // The cast is sound because LoadComboList stores only Guid values; an empty Guid adds
            // nothing.
            if (((Guid)cbo.SelectedItem.DataValue) != Guid.Empty)
            {
                //Add selected item
                UserSkillAssigned newItem = _userRecord.UserSkills.Add(_userRecord);
                // The new item is added to the user's collection first and gets its skill ID
                // afterwards; the grid shows it because it is bound to that collection.
                newItem.UserSkillID = (Guid)cbo.SelectedItem.DataValue;

                // Rebuilding checks the updated collection, so the combo no longer offers the
                // skill just added.
                LoadComboList();
            }
        }

        private void GridAfterRowsDeleted(object sender, EventArgs e)
        {
            // Rebuilds the combo against the collection as it stands after the deletion.
            LoadComboList();
        }

        private void ButtonArchive_Click(object sender, EventArgs e)
        {
            GenericListForm frlf = new GenericListForm();
            // The list form is shown modally, and both lookups are rebuilt only after it closes.
            UserSkills a = UserSkills.GetItems();
            frlf.GridDataSource = a;
            DialogResult dlr = frlf.ShowDialog();
            LoadComboList();
            this.LoadValueLists();  //Reload just in case
        }

        private void GridClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
            // Only buttons in the column keyed "_Specialcommand" act here; they delete the grid's
            // active row.
            if (e.Cell.Column.Key == "_Specialcommand")
            {
                bool b = grid.DisplayLayout.ActiveRow.Delete();
            }

        }

    }
}
