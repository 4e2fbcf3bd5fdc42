/*
 * Edits one Client business object through editors bound directly to its properties. Building the
 * form lays out labelled editor rows, a row of buttons and a toolbar. Loading checks rights, fills
 * the four lookup combos from the client's current IDs, binds the editors, localizes captions and
 * then enables or disables editing by rights level. Every toolbar action that saves, deletes or
 * leaves goes through PromptToSave, which may replace m_ClientToEdit with the saved object and
 * sets m_bClosing and m_bChangesMade. OnClosing_form reads m_bClosing to decide whether the user
 * still has to be asked about unsaved edits.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using GARRATO.WinForm.Controls;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinToolbars;

namespace GarroNex
{
    /// <summary>
    /// The client editor. Written from its callers, which set ClientToEdit (a fetched or a new
    /// client), show it as a dialog and read ChangesMade and ClientToEdit afterwards; its
    /// toolbar, rights check, bindings and save paths follow its sibling HeadOfficeInfoForm.
    /// </summary>
    public class ClientInfoForm : System.Windows.Forms.Form
    {
        /// <summary>
        /// Owns the toolbars manager and error provider constructed with it, and is disposed with
        /// the form in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private UltraToolbarsManager toolbarsManager;
        private UltraToolbarsDockArea dockAreaTop;
        private TableLayoutPanel editorPanel;
        private ErrorProvider errorProvider;
        private HelpProvider helpProvider;
        private UltraTextEditor txtName;
        private UltraTextEditor txtAccountNumber;
        private UltraTextEditor txtContact;
        private UltraTextEditor txtPhone1;
        private UltraTextEditor txtPhone2;
        private UltraTextEditor txtEmail;
        private UltraTextEditor txtWebAddress;
        private GZUltraComboEditor cbHeadOffice;
        private GZUltraComboEditor cbRegion;
        private GZUltraComboEditor cbClientGroup;
        private GZUltraComboEditor cbContract;
        private GZDateTimePicker dtContractExpires;
        private UltraCheckEditor chkActive;
        private UltraCheckEditor chkBillHeadOffice;
        private UltraCheckEditor chkUsesBanking;
        private UltraCheckEditor chkSendNotifications;
        private UltraTextEditor txtNotes;
        private UltraTextEditor txtTechNotes;
        private UltraTextEditor txtPopUpNotes;
        private FlowLayoutPanel buttonPanel;
        private UltraButton btnGoToAddress;
        private UltraButton btnMailToAddress;
        private UltraButton btnServiceBank;
        private UltraButton btnClientNotes;
        private UltraButton btnWebAddress;

        /// <summary>
        /// The client being edited. After a save it is replaced by the object Save returns, and
        /// after Save and New by a fresh client, so code must read it again rather than keep an
        /// earlier reference.
        /// </summary>
        private Client m_ClientToEdit;
        /// <summary>
        /// Set after a successful save or delete and never reset. It stays true for the rest of the
        /// form's life, even if later edits are discarded.
        /// </summary>
        private bool m_bChangesMade;
        /// <summary>
        /// Tells OnClosing_form that the close was started by a path that already dealt with the
        /// record, so no save prompt is shown. Closes that do not set it, such as the toolbar Close
        /// button or the window's close box, still get the prompt.
        /// </summary>
        private bool m_bClosing;

        /// <summary>
        /// Only builds the controls; nothing reads ClientToEdit until the form loads.
        /// </summary>
        public ClientInfoForm()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        #region Form public properties
        /// <summary>
        /// Must be assigned before the form loads. OnLoad_form, fillComboBoxes, initBindings and
        /// initAuthorization all read it without a null check.
        /// </summary>
        public Client ClientToEdit
        {
            get { return m_ClientToEdit; }
            set { m_ClientToEdit = value; }
        }

        /// <summary>True once the client was saved or deleted here.</summary>
        public bool ChangesMade
        {
            get { return m_bChangesMade; }
        }
        #endregion

        #region Windows Form Designer generated code
        /// <summary>
        /// Each toolbar key becomes a ButtonTool in the manager, captioned with the key, plus a
        /// second ButtonTool with the same key on the toolbar. The two print tools go first, so the
        /// nine keys give the manager 11 tools and the toolbar 10. ToolClick switches on these
        /// keys. Editor rows appear in the order they are added, and the button panel takes column
        /// 1 of the row after the last editor. The fill panel is added before the top dock area so
        /// docking gives the toolbar its strip first.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            toolbarsManager = new UltraToolbarsManager(components);
            dockAreaTop = new UltraToolbarsDockArea();
            editorPanel = new TableLayoutPanel();
            errorProvider = new ErrorProvider(components);
            helpProvider = new HelpProvider();
            buttonPanel = new FlowLayoutPanel();

            UltraToolbar mainToolbar = new UltraToolbar("Toolbar_PrimaryEditor");
            PopupMenuTool printButton = new PopupMenuTool("PrintButton");
            ListTool reportList = new ListTool("ReportsGenericButtonList");
            string[] keys = { "ToolbarButtonSaveAndExit", "ToolbarButtonDocuments", "ToolbarButtonWiki", "ToolbarButtonTimestamp",
                "ToolbarButtonFollowUp", "ToolbarButtonSaveAndNew", "ToolbarButtonSave", "ToolbarButtonDelete", "ToolbarButtonClose" };
            ToolBase[] managerTools = new ToolBase[keys.Length + 2];
            ToolBase[] toolbarTools = new ToolBase[keys.Length + 1];
            printButton.SharedPropsInternal.Caption = "PrintButton";
            printButton.Tools.AddRange(new ToolBase[] { new ListTool("ReportsGenericButtonList") });
            reportList.DisplayCheckmark = false;
            managerTools[0] = printButton;
            managerTools[1] = reportList;
            toolbarTools[0] = new PopupMenuTool("PrintButton");
            for (int i = 0; i < keys.Length; i++)
            {
                ButtonTool b = new ButtonTool(keys[i]);
                b.SharedPropsInternal.Caption = keys[i];
                managerTools[i + 2] = b;
                toolbarTools[i + 1] = new ButtonTool(keys[i]);
            }
            mainToolbar.DockedColumn = 0;
            mainToolbar.DockedRow = 0;
            mainToolbar.NonInheritedTools.AddRange(toolbarTools);
            mainToolbar.Text = "Toolbar_PrimaryEditor";
            ((System.ComponentModel.ISupportInitialize)(toolbarsManager)).BeginInit();
            SuspendLayout();
            toolbarsManager.DockWithinContainer = this;
            toolbarsManager.Tools.AddRange(managerTools);
            toolbarsManager.Toolbars.AddRange(new UltraToolbar[] { mainToolbar });
            toolbarsManager.ToolClick += new ToolClickEventHandler(toolbarsManager_ToolClick);
            dockAreaTop.DockedPosition = DockedPosition.Top;
            dockAreaTop.Dock = DockStyle.Top;
            dockAreaTop.Name = "ClientInfoForm_Toolbars_Dock_Area_Top";
            dockAreaTop.ToolbarsManager = toolbarsManager;

            editorPanel.Dock = DockStyle.Fill;
            editorPanel.AutoScroll = true;
            editorPanel.ColumnCount = 2;
            editorPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 150));
            editorPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
            editorPanel.Padding = new Padding(8);
            editorPanel.Name = "editorPanel";

            txtName = AddText("Client.Label.Name", false);
            txtAccountNumber = AddText("Client.Label.AccountNumber", false);
            txtContact = AddText("Client.Label.Contact", false);
            txtPhone1 = AddText("Client.Label.Phone1", false);
            txtPhone2 = AddText("Client.Label.Phone2", false);
            txtEmail = AddText("Client.Label.Email", false);
            txtWebAddress = AddText("Client.Label.WebAddress", false);
            cbHeadOffice = AddCombo("Client.Label.HeadOfficeID");
            cbHeadOffice.NeedMoreData += new NeedMoreDataHandler(OnFillHeadOfficeList);
            cbRegion = AddCombo("O.Region");
            cbRegion.NeedMoreData += new NeedMoreDataHandler(OnFillRegionList);
            cbClientGroup = AddCombo("Client.Label.ClientGroupID");
            cbClientGroup.NeedMoreData += new NeedMoreDataHandler(OnFillClientGroupList);
            cbContract = AddCombo("Client.Label.ContractID");
            cbContract.NeedMoreData += new NeedMoreDataHandler(OnFillContractList);
            dtContractExpires = new GZDateTimePicker();
            dtContractExpires.Name = "dtContractExpires";
            AddRow("Client.Label.ContractExpires", dtContractExpires);
            chkActive = AddCheck("Client.Label.Active");
            chkBillHeadOffice = AddCheck("Client.Label.BillHeadOffice");
            chkUsesBanking = AddCheck("Client.Label.UsesBanking");
            chkSendNotifications = AddCheck("Client.Label.SendNotifications");
            txtNotes = AddText("Client.Label.Notes", true);
            txtTechNotes = AddText("Client.Label.TechNotes", true);
            txtPopUpNotes = AddText("Client.Label.PopUpNotes", true);

            btnGoToAddress = AddButton("Client.Label.GoToAddress", new EventHandler(btnGoToAddress_Click));
            btnMailToAddress = AddButton("Client.Label.MailToAddress", new EventHandler(btnMailToAddress_Click));
            btnServiceBank = AddButton("ServiceBank", new EventHandler(btnServiceBank_Click));
            btnClientNotes = AddButton("ClientNotes", new EventHandler(btnClientNotes_Click));
            btnWebAddress = AddButton("Client.Label.WebAddress", new EventHandler(btnWebAddress_Click));
            buttonPanel.AutoSize = true;
            buttonPanel.Dock = DockStyle.Fill;
            editorPanel.Controls.Add(buttonPanel, 1, editorPanel.RowCount);
            editorPanel.RowCount++;

            errorProvider.ContainerControl = this;
            ClientSize = new Size(640, 700);
            Controls.Add(editorPanel);
            Controls.Add(dockAreaTop);
            Name = "ClientInfoForm";
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Text = "ClientInfoForm";
            Load += new EventHandler(OnLoad_form);
            Closing += new System.ComponentModel.CancelEventHandler(OnClosing_form);
            ((System.ComponentModel.ISupportInitialize)(toolbarsManager)).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// Puts the label in column 0 and the editor in column 1 of the next free row, then
        /// increments RowCount. The label's Text and Tag both start as the lookup key. OnLoad_form
        /// later overwrites Text with the localized string, while Tag keeps the key it was looked
        /// up from.
        /// </summary>
        private void AddRow(string labelKey, Control editor)
        {
            UltraLabel label = new UltraLabel();
            label.Text = labelKey;
            label.Tag = labelKey;
            label.Dock = DockStyle.Fill;
            editor.Dock = DockStyle.Fill;
            editorPanel.Controls.Add(label, 0, editorPanel.RowCount);
            editorPanel.Controls.Add(editor, 1, editorPanel.RowCount);
            editorPanel.RowCount++;
        }

        /// <summary>
        /// Multiline editors also accept Enter as a new line and get a fixed height of 60.
        /// Single-line editors keep the default height.
        /// </summary>
        private UltraTextEditor AddText(string labelKey, bool multiline)
        {
            UltraTextEditor t = new UltraTextEditor();
            if (multiline)
            {
                t.Multiline = true;
                t.AcceptsReturn = true;
                t.Height = 60;
            }
            AddRow(labelKey, t);
            return t;
        }

        /// <summary>
        /// The combo starts empty. fillComboBoxes fills it on load, and the NeedMoreData handler
        /// the caller attaches refills it when the combo asks.
        /// </summary>
        private GZUltraComboEditor AddCombo(string labelKey)
        {
            GZUltraComboEditor c = new GZUltraComboEditor();
            AddRow(labelKey, c);
            return c;
        }

        private UltraCheckEditor AddCheck(string labelKey)
        {
            UltraCheckEditor c = new UltraCheckEditor();
            AddRow(labelKey, c);
            return c;
        }

        /// <summary>
        /// Buttons go into the flow panel rather than a table row. Their Text holds the lookup key
        /// until OnLoad_form replaces it with the localized text, and that lookup reads Text, so it
        /// works only once per form.
        /// </summary>
        private UltraButton AddButton(string textKey, EventHandler click)
        {
            UltraButton b = new UltraButton();
            b.Text = textKey;
            b.AutoSize = true;
            b.Click += click;
            buttonPanel.Controls.Add(b);
            return b;
        }
        #endregion

        #region Load and close
        /// <summary>
        /// The form stays hidden while it is prepared and is shown only at the end. Order matters:
        /// the combos are filled with the client's current IDs before the editors are bound to
        /// those IDs, and initAuthorization runs last, after bindings exist.
        /// </summary>
        private void OnLoad_form(object sender, EventArgs e)
        {
            helpProvider.HelpNamespace = Util.BaseHelpUrl + "/GarroNex_User_Guide.htm#Planning/Client_business_information.htm";
            Cursor.Current = Cursors.WaitCursor;
            Visible = false;

            // Rights below read-only close the form straight away.
            if (AyaBizUtils.Right("Object.Client") < 2)
            {
                // Below rights level 2, shows the denied message with the localized object name.
                // It marks the close as handled so OnClosing_form does not offer to save, and
                // stops loading.
                MessageBox.Show(String.Format(Util._ControlText.GetLocalizedText("AccessDeniedMessage"), Util._ControlText.GetLocalizedText("Client")));
                m_bClosing = true;
                Close();
                return;
            }

            fillComboBoxes();
            initBindings();
            Util.LoadFormCustomization("ClientInfoForm", this, toolbarsManager, false);
            Util.PluginInsertMenu(toolbarsManager, new Util.PluginMenuOptionData(true, RootObjectTypes.Client, m_ClientToEdit, null));
            Util.LocalizeHelperInsertMenu(toolbarsManager, this);
            // Labels are found by type and relocalized from their Tag. The button panel shares the
            // table but is not a label, so its buttons are handled by the next loop.
            foreach (Control c in editorPanel.Controls)
                if (c is UltraLabel)
                    c.Text = Util._ControlText.GetLocalizedText((string)c.Tag);
            foreach (Control c in buttonPanel.Controls)
                c.Text = Util._ControlText.GetLocalizedText(c.Text);
            Util.Localize(this);

            // Reports need rights level 2 or more. Below that the print menu is hidden; otherwise
            // its list is filled with the summary and detailed client report keys.
            if (AyaBizUtils.Right("Object.Report") < 2)
                toolbarsManager.Tools["PrintButton"].SharedProps.Visible = false;
            else
                Util.ReportFillList(toolbarsManager.Tools["ReportsGenericButtonList"], ClientList.ReportKey, ClientListDetailed.ReportKey);

            initAuthorization();
            Cursor.Current = Cursors.Default;
            Visible = true;
        }

        /// <summary>
        /// For example, the user edits the name and clicks the window's close box. m_bClosing is
        /// false, so PromptToSave asks, and choosing Cancel sets e.Cancel and the form stays open.
        /// Form customization is saved on every close that is not cancelled.
        /// </summary>
        private void OnClosing_form(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Paths that already saved, discarded or deleted set m_bClosing first.
            if (!m_bClosing && m_ClientToEdit != null)
            {
                if (!PromptToSave(RecordActionType.PromptToSave))
                {
                    e.Cancel = true;
                    return;
                }
            }
            Util.SaveFormCustomization("ClientInfoForm", this, toolbarsManager, false);
        }

        /// <summary>Read-only below rights level 3, as the business object allows.</summary>
        private void initAuthorization()
        {
            // By level: 2 gives a read-only form with all three save tools disabled; 3 allows
            // editing and saving but not deleting; 4 and above also enable Delete, but only while
            // IsNew is false.
            bool bReadOnly = AyaBizUtils.Right("Object.Client") < 3;
            // The button panel is skipped, so its buttons stay enabled on a read-only form.
            // EditAddress passes its own read-only flag to the address editor.
            foreach (Control c in editorPanel.Controls)
                if (!(c is UltraLabel) && c != buttonPanel)
                    c.Enabled = !bReadOnly;
            toolbarsManager.Tools["ToolbarButtonSave"].SharedProps.Enabled = !bReadOnly;
            toolbarsManager.Tools["ToolbarButtonSaveAndNew"].SharedProps.Enabled = !bReadOnly;
            toolbarsManager.Tools["ToolbarButtonSaveAndExit"].SharedProps.Enabled = !bReadOnly;
            toolbarsManager.Tools["ToolbarButtonDelete"].SharedProps.Enabled = AyaBizUtils.Right("Object.Client") > 3 && !m_ClientToEdit.IsNew;
        }
        #endregion

        #region Bindings and lists
        private void initBindings()
        {
            // Runs again after each save and for each new record, because m_ClientToEdit is then a
            // different object whose broken-rules list needs its own handler.
            m_ClientToEdit.GetBrokenRulesCollection().ListChanged += new System.ComponentModel.ListChangedEventHandler(OnErrChanged_object);
            Util.BindField(txtName, "Text", m_ClientToEdit, "Name");
            Util.BindField(txtAccountNumber, "Text", m_ClientToEdit, "AccountNumber");
            Util.BindField(txtContact, "Text", m_ClientToEdit, "Contact");
            Util.BindField(txtPhone1, "Text", m_ClientToEdit, "Phone1");
            Util.BindField(txtPhone2, "Text", m_ClientToEdit, "Phone2");
            Util.BindField(txtEmail, "Text", m_ClientToEdit, "Email");
            Util.BindField(txtWebAddress, "Text", m_ClientToEdit, "WebAddress");
            Util.BindField(cbHeadOffice, "Value", m_ClientToEdit, "HeadOfficeID");
            Util.BindField(cbRegion, "Value", m_ClientToEdit, "RegionID");
            Util.BindField(cbClientGroup, "Value", m_ClientToEdit, "ClientGroupID");
            Util.BindField(cbContract, "Value", m_ClientToEdit, "ContractID");
            Util.BindField(dtContractExpires, "Value", m_ClientToEdit, "ContractExpires");
            Util.BindField(chkActive, "Checked", m_ClientToEdit, "Active");
            Util.BindField(chkBillHeadOffice, "Checked", m_ClientToEdit, "BillHeadOffice");
            Util.BindField(chkUsesBanking, "Checked", m_ClientToEdit, "UsesBanking");
            Util.BindField(chkSendNotifications, "Checked", m_ClientToEdit, "SendNotifications");
            Util.BindField(txtNotes, "Text", m_ClientToEdit, "Notes");
            Util.BindField(txtTechNotes, "Text", m_ClientToEdit, "TechNotes");
            Util.BindField(txtPopUpNotes, "Text", m_ClientToEdit, "PopUpNotes");
            // Called once by hand so rules already broken on a new or invalid client are shown
            // before the user types anything.
            OnErrChanged_object(null, null);
            // The caption uses the name as loaded or saved. It changes only when initBindings runs
            // again, not while the name is typed.
            Text = Util._ControlText.GetLocalizedText("Client") + " " + m_ClientToEdit.Name;
        }

        private void OnErrChanged_object(object sender, System.ComponentModel.ListChangedEventArgs e)
        {
            // Runs on every change to the client's broken-rules list and marks the editors through
            // errorProvider.
            Util.BrokenRuleFeedback(this, m_ClientToEdit, errorProvider);
        }

        private void fillComboBoxes()
        {
            // The first fill passes true with the client's current ID, while the NeedMoreData
            // handlers below pass false with Guid.Empty. Each list keeps the same final flag in
            // both places: true for Region and Contract, false for HeadOffice and ClientGroup.
            Util.FillGZComboBoxWithNameIDList("HeadOffice", cbHeadOffice, true, m_ClientToEdit.HeadOfficeID, false);
            Util.FillGZComboBoxWithNameIDList("Region", cbRegion, true, m_ClientToEdit.RegionID, true);
            Util.FillGZComboBoxWithNameIDList("ClientGroup", cbClientGroup, true, m_ClientToEdit.ClientGroupID, false);
            Util.FillGZComboBoxWithNameIDList("Contract", cbContract, true, m_ClientToEdit.ContractID, true);
        }
        private void OnFillHeadOfficeList()
        {
            Util.FillGZComboBoxWithNameIDList("HeadOffice", cbHeadOffice, false, System.Guid.Empty, false);
        }
        private void OnFillRegionList()
        {
            Util.FillGZComboBoxWithNameIDList("Region", cbRegion, false, System.Guid.Empty, true);
        }
        private void OnFillClientGroupList()
        {
            Util.FillGZComboBoxWithNameIDList("ClientGroup", cbClientGroup, false, System.Guid.Empty, false);
        }
        private void OnFillContractList()
        {
            Util.FillGZComboBoxWithNameIDList("Contract", cbContract, false, System.Guid.Empty, true);
        }
        #endregion

        #region Toolbar and buttons
        /// <summary>
        /// Keys not listed here, such as PrintButton itself, do nothing when clicked.
        /// </summary>
        private void toolbarsManager_ToolClick(object sender, ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                case "ToolbarButtonSaveAndExit":
                    PromptToSave(RecordActionType.SaveAndExit);
                    break;
                case "ToolbarButtonSave":
                    PromptToSave(RecordActionType.SaveOnly);
                    break;
                case "ToolbarButtonSaveAndNew":
                    PromptToSave(RecordActionType.SaveAndNew);
                    break;
                case "ToolbarButtonDelete":
                    PromptToSave(RecordActionType.DeleteAndExit);
                    break;
                case "ToolbarButtonClose":
                    // Close does not set m_bClosing, so OnClosing_form still asks about unsaved
                    // edits.
                    Close();
                    break;
                case "ToolbarButtonDocuments":
                    DocsForm docsf = new DocsForm();
                    // The documents form edits the client's own Docs collection, with Client as
                    // both the root and exact object type.
                    docsf.DocsToEdit = m_ClientToEdit.Docs;
                    docsf.RootObjectID = m_ClientToEdit.ID;
                    docsf.ExactObjectType = docsf.RootObjectType = RootObjectTypes.Client;
                    docsf.ShowDialog();
                    break;
                case "ToolbarButtonTimestamp":
                    RecordHistoryForm rhf = new RecordHistoryForm(m_ClientToEdit.Creator, m_ClientToEdit.Modifier, m_ClientToEdit.Created, m_ClientToEdit.Modified);
                    rhf.ShowDialog();
                    rhf.Dispose();
                    break;
                case "ToolbarButtonFollowUp":
                    FollowUpSelector fu = new FollowUpSelector(m_ClientToEdit.ID, RootObjectTypes.Client);
                    fu.ShowDialog();
                    fu.Dispose();
                    break;
                case "ToolbarButtonWiki":
                    Util.OpenWikiPage(RootObjectTypes.Client, m_ClientToEdit.ID, false);
                    break;
                case "ReportsGenericButtonList":
                    // Offers to save first so the report is built from stored data.
                    PromptToSave(RecordActionType.PromptToSave);
                    // The clicked tool decides between the summary and detailed report. Either way
                    // the list is built for this client's ID alone, and the report list is
                    // refilled afterwards.
                    if (Util.ReportHandleToolClickIsSummary(e.Tool))
                        Util.ReportHandleToolClick(e.Tool, ClientList.ReportKey, ClientList.GetListForSingleItem(m_ClientToEdit.ID));
                    else
                        Util.ReportHandleToolClick(e.Tool, ClientListDetailed.ReportKey, ClientListDetailed.GetListForSingleItem(m_ClientToEdit.ID));
                    Util.ReportFillList(toolbarsManager.Tools["ReportsGenericButtonList"], ClientList.ReportKey, ClientListDetailed.ReportKey);
                    break;
            }
        }

        private void EditAddress(bool physical)
        {
            // The third argument makes the address editor read-only below rights level 3, matching
            // initAuthorization, because the button that opens it stays enabled.
            AddressForm af = new AddressForm(physical, false, AyaBizUtils.Right("Object.Client") < 3);
            // Passing true edits GoToAddress and offers MailToAddress as the one to copy from;
            // false swaps the two.
            af.AddressToEdit = physical ? m_ClientToEdit.GoToAddress : m_ClientToEdit.MailToAddress;
            af.CopyToAddressToEdit = physical ? m_ClientToEdit.MailToAddress : m_ClientToEdit.GoToAddress;
            af.ShowDialog();
        }

        private void btnGoToAddress_Click(object sender, EventArgs e)
        {
            EditAddress(true);
        }

        private void btnMailToAddress_Click(object sender, EventArgs e)
        {
            EditAddress(false);
        }

        private void btnServiceBank_Click(object sender, EventArgs e)
        {
            ServiceBankForm sbf = new ServiceBankForm();
            sbf.ObjectType = RootObjectTypes.Client;
            // The service bank form is opened for this client by object type and ID.
            sbf.ObjectID = m_ClientToEdit.ID;
            sbf.ShowDialog();
        }

        private void btnClientNotes_Click(object sender, EventArgs e)
        {
            ClientNotesForm cnf = new ClientNotesForm();
            cnf.ClientID = m_ClientToEdit.ID;
            cnf.ShowDialog();
        }

        private void btnWebAddress_Click(object sender, EventArgs e)
        {
            // Reads WebAddress from the client object, not from txtWebAddress.
            Util.OpenWebURL(m_ClientToEdit.WebAddress);
        }
        #endregion

        #region Save
        /// <summary>
        /// Runs one record action; returns true when the caller may go on (close, continue) and
        /// false when the user stays on the form.
        /// </summary>
        private bool PromptToSave(RecordActionType action)
        {
            // Moving focus commits the editor being typed in.
            editorPanel.Focus();
            // Every path that closes sets m_bClosing first, so OnClosing_form does not prompt
            // again. m_bChangesMade is set only when something was stored or deleted.
            switch (action)
            {
                case RecordActionType.DeleteAndExit:
                    // Any answer but Yes leaves the record and the form as they are.
                    if (Util.PromptForDelete() != DialogResult.Yes)
                        return false;
                    try
                    {
                        // Deletes by ID, so unsaved edits on the form are dropped. If the delete
                        // throws, the error is reported and the form stays open.
                        Client.DeleteItem(m_ClientToEdit.ID);
                    }
                    catch (Exception ex)
                    {
                        Util.ReportSQLError(ex);
                        return false;
                    }
                    m_bClosing = true;
                    m_bChangesMade = true;
                    Close();
                    return true;

                case RecordActionType.SaveAndExit:
                    if (m_ClientToEdit.IsSavable)
                    {
                        // ApplyEdit comes before Save, and Save's return value replaces the field,
                        // so ClientToEdit hands callers the saved object.
                        m_ClientToEdit.ApplyEdit();
                        m_ClientToEdit = (Client)m_ClientToEdit.Save();
                        m_bClosing = true;
                        m_bChangesMade = true;
                        Close();
                        return true;
                    }
                    // Not savable but dirty means broken rules. Yes to the discard prompt closes
                    // without saving and leaves ChangesMade false; any other answer keeps the user
                    // on the form.
                    if (m_ClientToEdit.IsDirty)
                    {
                        if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                        {
                            m_bClosing = true;
                            Close();
                            return true;
                        }
                        return false;
                    }
                    // Nothing was changed, so the form simply closes.
                    m_bClosing = true;
                    Close();
                    return true;

                case RecordActionType.SaveAndNew:
                    if (m_ClientToEdit.IsSavable)
                    {
                        m_ClientToEdit.ApplyEdit();
                        // Save's return value is not kept because NewRecord replaces
                        // m_ClientToEdit straight after.
                        m_ClientToEdit.Save();
                        m_bChangesMade = true;
                        NewRecord();
                        return true;
                    }
                    // As with Save and Exit, invalid edits are dropped only if the user answers
                    // Yes; a clean record moves to a new one at once.
                    if (m_ClientToEdit.IsDirty && Util.PromptForBrokenRulesCancelSave() != DialogResult.Yes)
                        return false;
                    NewRecord();
                    return true;

                // Returns true even when the record cannot be saved; in that case nothing is
                // stored and no message is shown here.
                case RecordActionType.SaveOnly:
                    if (m_ClientToEdit.IsSavable)
                    {
                        m_ClientToEdit.ApplyEdit();
                        m_ClientToEdit = (Client)m_ClientToEdit.Save();
                        // Rebinds to the saved object and reruns initAuthorization, which checks
                        // IsNew again on that object for the Delete button.
                        initBindings();
                        initAuthorization();
                        m_bChangesMade = true;
                    }
                    return true;

                // A clean record returns true at once. If dirty, Cancel returns false, No returns
                // true without saving, and Yes saves a valid record or else asks whether to drop
                // the invalid edits and returns that answer.
                case RecordActionType.PromptToSave:
                    if (m_ClientToEdit.IsDirty)
                    {
                        DialogResult dr = Util.PromptForSave();
                        if (dr == DialogResult.Cancel)
                            return false;
                        if (dr == DialogResult.Yes)
                        {
                            if (m_ClientToEdit.IsSavable)
                            {
                                m_ClientToEdit.ApplyEdit();
                                m_ClientToEdit = (Client)m_ClientToEdit.Save();
                                initBindings();
                                m_bChangesMade = true;
                                return true;
                            }
                            return Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes;
                        }
                    }
                    return true;

                // Any other action does nothing and keeps the user on the form.
                default:
                    return false;
            }
        }

        private void NewRecord()
        {
            try
            {
                // If NewItem throws, the field still holds the previous client and its bindings
                // stay as they were.
                m_ClientToEdit = Client.NewItem();
                // The combos are refilled for the new client's IDs before binding, and
                // initAuthorization then disables Delete because the client is new.
                fillComboBoxes();
                initBindings();
                initAuthorization();
            }
            catch (Exception ex)
            {
                // Any failure in these steps is shown with its message and source, and the form
                // stays open.
                MessageBox.Show(ex.Message + "\r\n" + ex.Source);
            }
        }
        #endregion
    }
}
