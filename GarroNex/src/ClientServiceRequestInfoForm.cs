/*
 * Shows a client service request read-only and lets the user accept it into a new or existing
 * workorder or reject it. The caller assigns ClientServiceRequestToEdit before showing the form;
 * Load then fills the unit list, binds the fields, builds the heading, applies saved layout,
 * plugins and localization, and sets which toolbar buttons are visible. Toolbar clicks go to
 * RecordAction or to the request's accept and reject methods, and every path ends in Close. The
 * Closing handler prompts to save unless IgnoreAcceptRejectPrompt was set first, and the Idle
 * handler keeps the window caption in step with the request title.
 */
using System;
using System.Linq;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Text;
using Infragistics.Win.UltraWinToolbars;
using GARRATO.GarroNex.BLL;


namespace GarroNex
{
    public partial class ClientServiceRequestInfoForm : System.Windows.Forms.Form
    {
        /// <summary>
        /// Set to true just before each Close that follows a finished action, so the Closing
        /// handler skips the save prompt and does not run RecordAction a second time.
        /// </summary>
        private bool IgnoreAcceptRejectPrompt;
        /// <summary>
        /// The request being shown; it must be set before Load runs, since Load reads its members
        /// and would throw NullReferenceException on null. SaveOnly replaces it with the object
        /// returned by Save.
        /// </summary>
        private ClientServiceRequest m_csrToEdit;
        /// <summary>
        /// Becomes true after any successful save and is exposed through ChangesMade.
        /// </summary>
        private bool m_bSaved;


        public ClientServiceRequestInfoForm()
        {
            //This call is required by the Win Form Designer.
            InitializeComponent();
        }




        //Overrides dispose so it can clean up the component list.
        protected override void Dispose( bool disposing )
        {
            // Only an explicit Dispose releases managed parts; components holds the toolbar
            // manager and error provider the designer created with it.
            if( disposing )
            {
                if( components != null )
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region OnLoad

        /// <summary>
        /// Runs the setup steps in a fixed order: the unit item is inserted before binding so the
        /// bound UnitID has a matching list entry, and the heading needs the bound request.
        /// </summary>
        private void ClientServiceRequestInfoForm_Load(object sender, System.EventArgs e)
        {
            //NOTE: any help topic adjustments should be done BEFORE anything else because this one makes the call if no urlHelpString is specified
            m_HelpProvider.HelpNamespace = Util.BaseHelpUrl + @"/ClientServiceRequests.htm";

            // The form is hidden while it is built and shown again at the end, so the user does
            // not see controls being filled and localized.
            Cursor.Current = Cursors.WaitCursor;

            this.Visible = false;
            this.Icon = global::GarroNex.Properties.Resources.CSR16icon;

            //=============================================================================
            //Security check
            if (AyaBizUtils.Right(Const.ClientServiceRequestObjectName) < 2)
            {
                // With a right value below 2 the form shows the denial message and closes before
                // anything reads the request.
                MessageBox.Show(String.Format(Util._ControlText.GetLocalizedText("Security access deny message {0}"), Util._ControlText.GetLocalizedText(Const.ClientServiceRequestObjectName)));
                Close();
                return;
            }

            UnitOptionInsert();
            BindFields();

            #region Form Settings from Registry
            //get any custom setting from last invocation
            Util.LoadFormCustomization(Const.ClientServiceRequestInfoSettingsKeyName, this, m_Toolbars_Manager, false);
            #endregion

            #region Plugins & Generic info functions
            //Insert PLUGINS toolbar buttons
            Util.PluginInsertMenu(m_Toolbars_Manager, new Util.PluginMenuOptionData(
            true, //want lookup
            RootObjectTypes.ClientServiceRequest,  //lookup type
            this.ClientServiceRequestToEdit,
            null
            ));
            #endregion

            //language localizer
            Util.LocalizeHelperInsertMenu(m_Toolbars_Manager, this);
            // Access rights are set after the saved customization, plugins and localization, so
            // the button visibility they choose is applied last.
            Util.Localize(this);
            #region UI Settings based on access rights

            SetupAccessRights();

            #endregion

            Cursor.Current = Cursors.Default;

            // Call idle event now so record count and other control state-based stuff 
            // gets setup right away
            OnIdle(this, EventArgs.Empty);

            // The direct call above sets the caption at once; this subscription then refreshes it
            // on every idle pass until the Closing handler removes it.
            Application.Idle += new EventHandler(OnIdle);

            Visible = true;
        }

        #endregion

        #region OnClosing

        /// <summary>
        /// Setting e.Cancel keeps the form open when the save prompt is cancelled or the user
        /// declines to discard invalid changes; only a completed close unhooks Idle and saves the
        /// layout.
        /// </summary>
        private void ClientServiceRequestInfoForm_Closing(object sender, CancelEventArgs e)
        {
            //If they did not click accept, cancel, or delete then prompt to save
            if (!IgnoreAcceptRejectPrompt)
            {
                if (!RecordAction(RecordActionType.PromptToSave))
                {
                    e.Cancel = true;
                    return;
                }
            }
            //clean up event handlers to prevent memory leaks
            Application.Idle -= new EventHandler(OnIdle);
            //Save form settings to the registry
            Util.SaveFormCustomization(Const.ClientServiceRequestInfoSettingsKeyName, this, m_Toolbars_Manager, false);
        }
        #endregion



        #region ClientServiceRequestInfoForm_SizeChanged
        /// <summary>
        /// Resizes the body panel to half the display width and two thirds of its height with
        /// integer division. For a 632 by 597 area, the width becomes 632 / 2 = 316 and the height
        /// becomes (597 / 3) * 2 = 199 * 2 = 398.
        /// </summary>
        private void ClientServiceRequestInfoForm_SizeChanged(object sender, EventArgs e)
        {
            int iScreenWidth = 0;

            int iTwoThirds;
            Rectangle r = this.DisplayRectangle;
            // Dividing before multiplying truncates first, so a height of 100 gives 33 * 2 = 66,
            // not 66.
            iTwoThirds = (r.Height / 3) * 2;
            iScreenWidth = this.DisplayRectangle.Width / 2;



          
            m_pnlBody.Width = iScreenWidth;
            m_pnlBody.Height = iTwoThirds;

            
        }
        #endregion


        #region Toolbar Handler

        /// <summary>
        /// Dispatches on the tool key; a false result from RecordAction returns early and leaves
        /// the form open.
        /// </summary>
        private void m_Toolbars_Manager_ToolClick(object sender, ToolClickEventArgs e)
        {

            switch (e.Tool.Key)
            {
                case "Save_and_Exit":
                    if (RecordAction(RecordActionType.SaveAndExit) == false)
                        return;

                    break;

                case "Request_History":
                    RecordHistoryForm f_RH;
                    // Passes the creator, modifier and created and modified stamps to a modal
                    // history dialog, which is disposed once it closes.
                    f_RH = new RecordHistoryForm(this.ClientServiceRequestToEdit.Creator,
                    this.ClientServiceRequestToEdit.Modifier, this.ClientServiceRequestToEdit.Created,
                    this.ClientServiceRequestToEdit.Modified);
                    f_RH.ShowDialog();
                    f_RH.Dispose();

                    break;


                case "Save_and_New":
                    if (RecordAction(RecordActionType.SaveAndNew) == false)
                        return;

                    break;

                case "Save_Changes":
                    if (RecordAction(RecordActionType.SaveOnly) == false)
                        return;

                    break;

                case "Exit":
                    Close();
                    break;

                case "Delete_and_Exit":
                    if (RecordAction(RecordActionType.DeleteAndExit) == false)
                        return;

                    break;

                #region "Accept to new Workorder"
                // AcceptToNewWorkorder returns the workorder it creates, which opens modally; this
                // form closes without a prompt once that editor is dismissed.
                case "Accept_to_new":
                    //Acceptance process automaticall returns the new workorder
                    Workorder newWo = this.ClientServiceRequestToEdit.AcceptToNewWorkorder();
                    WorkorderForm wof = new WorkorderForm();
                    wof.WorkorderToEdit = newWo;
                    wof.ShowDialog();
                    wof.Dispose();
                    IgnoreAcceptRejectPrompt=true;
                    Close();


                    break;

                #endregion

                #region "Accept to existing Workorder"
                case "Accept_to_existing":

                    //First have the operator select / search for an existing workorder
                    WorkorderSelector wos = new WorkorderSelector();
                    wos.ClientID = this.ClientServiceRequestToEdit.ClientID;
                    // Guid.Empty is passed so no workorder is excluded from the selector's list.
                    wos.DoNotShowWorkorderID = Guid.Empty;
                    System.Windows.Forms.DialogResult res = wos.ShowDialog();

                    if (res == System.Windows.Forms.DialogResult.Cancel)
                        return;

                    // An OK result with no selection is treated like a cancel, and the request
                    // stays unchanged.
                    if (wos.SelectedWorkorderID == Guid.Empty)
                    {
                        //Nothing selected
                        return;
                    }

                    // The request is accepted into the chosen workorder, which then opens in its
                    // own modal editor before this form closes.
                    Workorder wo = this.ClientServiceRequestToEdit.AcceptToWorkorder( wos.SelectedWorkorderID);
                    wos.Dispose();
                    WorkorderForm wof2 = new WorkorderForm();
                    wof2.WorkorderToEdit = wo;
                    DialogResult dlgres = wof2.ShowDialog();
                    wof2.Dispose();
                    IgnoreAcceptRejectPrompt = true;
                    Close();

                    break;

			#endregion


				#region "Reject"
				// Rejects the request, then closes without the save prompt.
				case "Reject":

                    this.ClientServiceRequestToEdit.Reject();
                    IgnoreAcceptRejectPrompt = true;
                    Close();


                    break;
                #endregion
         }

        }
        #endregion

        #region  SetupAccessRights
        /// <summary>
        /// The five record buttons are always hidden, so the form only offers history, accept and
        /// reject. Accept needs an editable request; Reject also needs a status other than
        /// Declined, so a declined request cannot be rejected again.
        /// </summary>
        private void SetupAccessRights()
        {

            bool bReadOnly = (!this.ClientServiceRequestToEdit.IsEditable);

            m_Toolbars_Manager.Tools["Delete_and_Exit"].SharedProps.Visible = false;
            m_Toolbars_Manager.Tools["Save_and_Exit"].SharedProps.Visible = false;
            m_Toolbars_Manager.Tools["Save_and_New"].SharedProps.Visible = false;       //Always remove this button - it isn't necessary for this small editor form
            m_Toolbars_Manager.Tools["Save_Changes"].SharedProps.Visible = false; 
            m_Toolbars_Manager.Tools["Exit"].SharedProps.Visible = false;

            m_Toolbars_Manager.Tools["Accept_to_new"].SharedProps.Visible = !bReadOnly; 
            m_Toolbars_Manager.Tools["Accept_to_existing"].SharedProps.Visible = !bReadOnly; 
            m_Toolbars_Manager.Tools["Reject"].SharedProps.Visible = !bReadOnly && this.ClientServiceRequestToEdit.Status!=ClientServiceRequestStatus.Declined; 


        }
        #endregion


        #region BindFields

        /// <summary>
        /// Also runs again after SaveOnly so that the controls bind to the object Save returned.
        /// </summary>
        private void BindFields()
        {

            //BrokenRules processing
            this.ClientServiceRequestToEdit.GetBrokenRulesCollection().ListChanged += new System.ComponentModel.ListChangedEventHandler(DataListChanged);



            // The title, details, client reference, requester and unit are bound to read-only
            // editors, so this form never changes those values itself.
            Util.BindField(uteTitle, "Text", this.ClientServiceRequestToEdit,
            nameof(ClientServiceRequest.Title));

            Util.BindField(uteNotesReadOnly, "Text", this.ClientServiceRequestToEdit,
            nameof(ClientServiceRequest.Details));

            Util.BindField(uteLocation, "Text", this.ClientServiceRequestToEdit,
            nameof(ClientServiceRequest.ClientRef));

            Util.BindField(uteSn, "Text", this.ClientServiceRequestToEdit,
            nameof(ClientServiceRequest.RequestedBy));


            Util.BindField(gzuceUnit, "Value", this.ClientServiceRequestToEdit,
            nameof(ClientServiceRequest.UnitID));


            FormatStatementHeading();

            // The hidden checkbox, placed off-screen at a negative x, mirrors IsDirty through
            // binding.
            Util.BindField(m_ChangesPendingFlag, "Checked", this.ClientServiceRequestToEdit,
            "IsDirty");


            //call the list changed event to validate form and display info
            DataListChanged(null, null);
        }
        #endregion

        #region DataListChanged
        /// <summary>
        /// Redraws the error provider markers from the request's broken rules whenever that rule
        /// list changes.
        /// </summary>
        private void DataListChanged(object sender, System.ComponentModel.ListChangedEventArgs e)
        {
            Util.BrokenRuleFeedback(this, this.ClientServiceRequestToEdit, this.m_ErrorProvider);
        }
        #endregion

        #region Other general routines
        public ClientServiceRequest ClientServiceRequestToEdit
        {
            get { return this.m_csrToEdit; }
            set { this.m_csrToEdit = value; }
        }

        /// <summary>
        /// Reports whether a save happened while the form was open, not whether unsaved edits
        /// remain.
        /// </summary>
        public bool ChangesMade
        {
            get { return this.m_bSaved; }
        }

        #region RecordAction

        /// <summary>
        /// Returns true when the action completed or there was nothing to do, and false when the
        /// caller should stop. For PromptToSave, false means cancel the close.
        /// </summary>
        private bool RecordAction(RecordActionType inAction)
        {
            // Moving focus to the label first takes it off any editor before the IsSavable and
            // IsDirty checks.
            this.ulTitle.Focus();
            DialogResult res;
            switch (inAction)
            {
                case RecordActionType.SaveAndExit:
                    if (((CSLA.BusinessBase)this.m_csrToEdit).IsSavable)
                    {
                        ((CSLA.BusinessBase)this.m_csrToEdit).ApplyEdit();
                        ((CSLA.BusinessBase)this.m_csrToEdit).Save();
                        // The flag is set before Close so the Closing handler does not prompt for
                        // the save just made.
                        IgnoreAcceptRejectPrompt = true;
                        this.m_bSaved = true;
                        Close();
                        return true;
                    }
                    else
                    {
                        if (((CSLA.BusinessBase)this.m_csrToEdit).IsDirty)
                        {
                            // The request is dirty but cannot be saved; anything but Yes to
                            // discarding keeps the form open.
                            if (Util.PromptForBrokenRulesCancelSave()
                            != DialogResult.Yes)
                            {
                                return false;
                            }
                        }

                        IgnoreAcceptRejectPrompt = true;
                        Close();
                        return true;
                    }

                case RecordActionType.SaveOnly:
                    if (((CSLA.BusinessBase)this.m_csrToEdit).IsSavable)
                    {
                        ((CSLA.BusinessBase)this.m_csrToEdit).ApplyEdit();
                        // Save returns a new object that replaces the field; the old one would no
                        // longer match the stored record.
                        this.m_csrToEdit = (GARRATO.GarroNex.BLL.ClientServiceRequest)((CSLA.BusinessBase)this.m_csrToEdit).Save();

                        //refresh form
                        BindFields();
                        this.m_bSaved = true;
                        return true;
                    }
                    else
                    {
                        // An unsavable request is still reported as success, so nothing is saved
                        // and the form stays open.
                        return true;
                    }

                case RecordActionType.PromptToSave:
                    // A clean request closes at once. With a dirty one, Cancel stops the close, No
                    // falls through to true and closes without saving, and Yes saves when
                    // possible.
                    if (((CSLA.BusinessBase)this.m_csrToEdit).IsDirty)
                    {
                        res = Util.PromptForSave();

                        if (res == DialogResult.Cancel)
                            return false;

                        if (res == DialogResult.Yes)
                        {
                            if (((CSLA.BusinessBase)this.m_csrToEdit).IsSavable)
                            {
                                ((CSLA.BusinessBase)this.m_csrToEdit).ApplyEdit();
                                ((CSLA.BusinessBase)this.m_csrToEdit).Save();
                                this.m_bSaved = true;
                                return true;
                            }
                            else
                            {
                                // The outer check already ensured IsDirty, so this branch always
                                // asks whether to drop the invalid changes; Yes closes and No
                                // keeps the form open.
                                if (((CSLA.BusinessBase)this.m_csrToEdit).IsDirty)
                                {
                                    if (Util.PromptForBrokenRulesCancelSave()
                                    == DialogResult.Yes)
                                    {
                                        return true;
                                    }
                                    else
                                    {
                                        return false;
                                    }
                                }
                            }
                        }
                    }
                    return true;

                case RecordActionType.SaveAndNew:
                    #region "Save and New"
                    //SAVE AND NEW code doesn't really make a lot of sense for the ClientServiceRequest business object so
                    //it isn't implemented.
                    #endregion
                    break;
            }

            // SaveAndNew reaches here and returns false, so ToolClick ends without closing.
            return false;
        }

        #endregion

        #endregion

        #region Options and formatting

        #region UnitOptionInsert()
        /// <summary>
        /// Adds the single list item for the current UnitID with its looked-up name, so the
        /// read-only combo can show a name for the bound value.
        /// </summary>
        private void UnitOptionInsert()
        {
            #region Bind the unit dropdown since that same value list item won't exist until it is used, insert it here
            gzuceUnit.Items.Add(this.m_csrToEdit.UnitID, UnitNameFetcher.GetUnitNameFromUnitID
            (this.m_csrToEdit.UnitID));
            #endregion
        }
        #endregion

        #region FormatStatementHeading
        /// <summary>
        /// Builds text of the form "&lt;reported text&gt;:&lt;client name&gt;
        /// &lt;on&gt;:&lt;created&gt; &lt;status&gt;:&lt;status name&gt; ", with no space after
        /// each colon and a trailing space.
        /// </summary>
        private void FormatStatementHeading()
        {
            //Format statement heading
            StringBuilder sbHeading = new StringBuilder();
            sbHeading.Append(Util._ControlText.GetLocalizedText("Reported by {0}"));
            sbHeading.Append(":");  //label
            sbHeading.Append(NameFetcher.GetItem(RootObjectTypes.Client, ClientServiceRequestToEdit.ClientID).RecordName);//Client name
            sbHeading.Append(" ");
            sbHeading.Append(Util._ControlText.GetLocalizedText("on"));
            sbHeading.Append(":");  //label
            sbHeading.Append(this.ClientServiceRequestToEdit.Created);
            sbHeading.Append(" ");
            sbHeading.Append(Util._ControlText.GetLocalizedText("status"));
            sbHeading.Append(":");  //label
            sbHeading.Append(Util.GetNonBizName(nameof(ClientServiceRequestStatus),(int)ClientServiceRequestToEdit.Status));
            sbHeading.Append(" ");


            this.ulStatementHeading.Text = sbHeading.ToString();

            //Format headline with the priority
            this.ulHeadline.Text = Util.GetNonBizName(nameof(ClientServiceRequestPriority), (int)ClientServiceRequestToEdit.Priority);
            // Only NotUrgent, ASAP and Emergency get a colour; any other priority leaves the
            // headline colour unchanged.
            switch (ClientServiceRequestToEdit.Priority)
            {
                case ClientServiceRequestPriority.NotUrgent:
                    this.ulHeadline.Appearance.ForeColor = Color.Green;
                    break;
                case ClientServiceRequestPriority.ASAP:
                    this.ulHeadline.Appearance.ForeColor = Color.Orange;
                    break;
                case ClientServiceRequestPriority.Emergency:
                    this.ulHeadline.Appearance.ForeColor = Color.Red;
                    break;
            }
        }
        #endregion

        #region ProcessCmdKey - captures hot key ESCAPE for cancel
        /// <summary>
        /// Keys pressed with no modifier go straight to the base class, so Util.HotKeys is checked
        /// only when a modifier is held. A CloseForm result closes the form and returns true to
        /// consume the key.
        /// </summary>
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {

            if (System.Windows.Forms.Control.ModifierKeys == Keys.None)
            {
                return base.ProcessCmdKey(ref msg, keyData);
            }

            HotKeyAction hka = Util.HotKeys(keyData);
            switch (hka)
            {
                case HotKeyAction.CloseForm:
                    Close();
                    return true;

                default:
                    break;
            }


            return base.ProcessCmdKey(ref msg, keyData);
        }

        #endregion

        #endregion  //regions options and formatting

        #region Other general routines

        #region SetFormTitle
        private void SetFormTitle()
        {
            this.Text = this.m_csrToEdit.Title;
        }
        #endregion

        #region OnIdle
        /// <summary>
        /// Called on every application idle pass, so the caption follows changes to the request
        /// title.
        /// </summary>
        private void OnIdle(object sender, EventArgs e)
        {
            SetFormTitle();
        }
        #endregion

        #endregion


    }
}
