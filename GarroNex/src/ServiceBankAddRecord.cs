/*
 * A dialog for adding or editing a ServiceBank business object. The caller passes the object
 * through ServiceBankToEdit before the form loads. On Load the form applies saved customization
 * and localization, binds five editors to the object's Description, Currency, Hours, Incidents and
 * EffectiveDate properties, and hooks the object's broken-rules list so errorProvider1 shows rule
 * messages. The Save button hands off to DoButtons, which commits and saves a valid changed
 * object, asks the user what to do with an invalid changed one, or otherwise closes with Cancel.
 * The form customization is saved again whenever the form closes.
 */
namespace GarroNex
{
    using System;
    using System.Drawing;
    using System.Windows.Forms;
    using Infragistics.Win;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinGrid;
    using Infragistics.Win.UltraWinEditors;
    using Infragistics.Win.UltraWinToolbars;
    using CSLA;
    using GARRATO.GarroNex.BLL;
    using CSLA.Core;
    using GARRATO.WinForm.Controls;
    using System.ComponentModel;
    
    /// <summary>
    /// Add new record dialog for ServiceBank
    /// </summary>
    public class ServiceBankAddRecord : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;
        private GARRATO.WinForm.Controls.GZDateTimePicker gzCreated;
        private UltraLabel ultraLabel6;
        private UltraTextEditor gzNote;
        private UltraLabel ultraLabel2;
        private UltraCurrencyEditor gzAmount;
        private UltraNumericEditor gzServiceBankDays;
        private UltraLabel ultraLabel8;
        private UltraLabel lblDays;
        private UltraNumericEditor gzServiceBankHours;
        private UltraLabel lblCreated;
        private CheckBox gzArchived;
        /// <summary>
        /// Tied to the form in InitializeComponent, and filled by Util.BrokenRuleFeedback whenever
        /// the object's broken rules change.
        /// </summary>
        private ErrorProvider errorProvider1;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnSave;

        public ServiceBankAddRecord()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // components owns errorProvider1, so disposing it here also releases the error
            // provider.
            if( disposing )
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
            this.components = new System.ComponentModel.Container();
            this.ultraLabel6 = new Infragistics.Win.Misc.UltraLabel();
            this.gzNote = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.gzAmount = new Infragistics.Win.UltraWinEditors.UltraCurrencyEditor();
            this.gzServiceBankHours = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.gzServiceBankDays = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.ultraLabel8 = new Infragistics.Win.Misc.UltraLabel();
            this.lblDays = new Infragistics.Win.Misc.UltraLabel();
            this.gzCreated = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.lblCreated = new Infragistics.Win.Misc.UltraLabel();
            this.gzArchived = new System.Windows.Forms.CheckBox();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnSave = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.gzNote)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gzAmount)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gzServiceBankHours)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gzServiceBankDays)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gzCreated)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraLabel6
            // 
            this.ultraLabel6.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel6.Location = new System.Drawing.Point(10, 9);
            this.ultraLabel6.Name = "ultraLabel6";
            this.ultraLabel6.Size = new System.Drawing.Size(232, 19);
            this.ultraLabel6.TabIndex = 133;
            this.ultraLabel6.Tag = "";
            this.ultraLabel6.Text = "@NOTE";
            // 
            // gzNote
            // 
            this.gzNote.AcceptsReturn = true;
            this.gzNote.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gzNote.Location = new System.Drawing.Point(10, 28);
            this.gzNote.Multiline = true;
            this.gzNote.Name = "gzNote";
            this.gzNote.Size = new System.Drawing.Size(242, 92);
            this.gzNote.TabIndex = 132;
            //
            // ultraLabel2
            // 
            this.ultraLabel2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel2.Location = new System.Drawing.Point(10, 138);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(242, 19);
            this.ultraLabel2.TabIndex = 136;
            this.ultraLabel2.Tag = "";
            this.ultraLabel2.Text = "@CURRENCYAMOUNT";
            // 
            // gzAmount
            // 
            this.gzAmount.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gzAmount.Location = new System.Drawing.Point(10, 157);
            this.gzAmount.MaskInput = "nnnnn,nnn.nn";
            this.gzAmount.Name = "gzAmount";
            this.gzAmount.Size = new System.Drawing.Size(242, 24);
            this.gzAmount.TabIndex = 137;
            // 
            // gzServiceBankHours
            // 
            this.gzServiceBankHours.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gzServiceBankHours.Location = new System.Drawing.Point(10, 212);
            this.gzServiceBankHours.MaskInput = "nnn,nnn,nnn";
            this.gzServiceBankHours.Name = "gzServiceBankHours";
            this.gzServiceBankHours.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Integer;
            this.gzServiceBankHours.Size = new System.Drawing.Size(242, 24);
            this.gzServiceBankHours.TabIndex = 138;
            // 
            // gzServiceBankDays
            // 
            this.gzServiceBankDays.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gzServiceBankDays.Location = new System.Drawing.Point(10, 268);
            this.gzServiceBankDays.MaskInput = "nnn,nnn,nnn";
            this.gzServiceBankDays.Name = "gzServiceBankDays";
            this.gzServiceBankDays.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Integer;
            this.gzServiceBankDays.Size = new System.Drawing.Size(242, 24);
            this.gzServiceBankDays.TabIndex = 139;
            // 
            // ultraLabel8
            // 
            this.ultraLabel8.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel8.Location = new System.Drawing.Point(10, 194);
            this.ultraLabel8.Name = "ultraLabel8";
            this.ultraLabel8.Size = new System.Drawing.Size(242, 18);
            this.ultraLabel8.TabIndex = 140;
            this.ultraLabel8.Tag = "";
            this.ultraLabel8.Text = "@HOURS";
            // 
            // lblDays
            // 
            this.lblDays.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblDays.Location = new System.Drawing.Point(10, 249);
            this.lblDays.Name = "D";
            this.lblDays.Size = new System.Drawing.Size(242, 19);
            this.lblDays.TabIndex = 141;
            this.lblDays.Tag = "";
            this.lblDays.Text = "@DAYS";
            // 
            // gzCreated
            // 
            this.gzCreated.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gzCreated.GZEnabled = true;
            this.gzCreated.GZReadOnly = false;
            this.gzCreated.Location = new System.Drawing.Point(10, 332);
            this.gzCreated.Name = "gzCreated";
            this.gzCreated.Size = new System.Drawing.Size(242, 24);
            this.gzCreated.TabIndex = 166;
            // 
            // lblCreated
            // 
            this.lblCreated.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblCreated.Location = new System.Drawing.Point(10, 314);
            this.lblCreated.Name = "E";
            this.lblCreated.Size = new System.Drawing.Size(242, 18);
            this.lblCreated.TabIndex = 167;
            this.lblCreated.Tag = "";
            this.lblCreated.Text = "@CREATED";
            // 
            // gzArchived
            // 
            this.gzArchived.Location = new System.Drawing.Point(-374, 231);
            this.gzArchived.Name = "gzArchived";
            this.gzArchived.Size = new System.Drawing.Size(129, 27);
            this.gzArchived.TabIndex = 168;
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Image = global::GarroNex.Properties.Resources.Cancel24;
            this.btnCancel.Location = new System.Drawing.Point(10, 393);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(90, 41);
            this.btnCancel.TabIndex = 170;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnSave
            // 
            this.btnSave.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSave.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnSave.Image = global::GarroNex.Properties.Resources.OK24;
            this.btnSave.Location = new System.Drawing.Point(162, 393);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(90, 41);
            this.btnSave.TabIndex = 169;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // ServiceBankAddRecord
            // 
            this.AcceptButton = this.btnSave;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(277, 452);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.gzArchived);
            this.Controls.Add(this.gzCreated);
            this.Controls.Add(this.lblCreated);
            this.Controls.Add(this.lblDays);
            this.Controls.Add(this.ultraLabel8);
            this.Controls.Add(this.gzServiceBankDays);
            this.Controls.Add(this.gzServiceBankHours);
            this.Controls.Add(this.gzAmount);
            this.Controls.Add(this.ultraLabel2);
            this.Controls.Add(this.ultraLabel6);
            this.Controls.Add(this.gzNote);
            this.MinimumSize = new System.Drawing.Size(289, 489);
            this.Name = "ServiceBankAddRecord";
            this.ShowInTaskbar = false;
            this.Text = "@BANKEDSERVICE";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.ServiceBankAddRecord_Closing);
            this.Load += new System.EventHandler(this.ServiceBankAddRecord_Load);
            ((System.ComponentModel.ISupportInitialize)(this.gzNote)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gzAmount)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gzServiceBankHours)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gzServiceBankDays)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gzCreated)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private void ServiceBankAddRecord_Load(object eventSender, System.EventArgs eventArgs)
        {
            // The wait cursor stays until the last step of Load puts back the default cursor.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            // The form is hidden while customization, localization and binding are applied, so the
            // user never sees it half-built.
            this.Visible = false;
            this.Icon = global::GarroNex.Properties.Resources.BankedService16icon;
            // The key "ServiceBankAddRecord" must match the one used in the Closing handler, or
            // saved settings would not be read back.
            Util.LoadFormCustomization("ServiceBankAddRecord", this);
            Util.Localize(this);
            BindData();
            this.Visible = true;
            // This runs only after the form is visible again.
            int EscapeP2SFlashWindow02 = new UI(this).P2SFlashWindow(UI.P2SFW.Stop);
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
        }

        private void ServiceBankAddRecord_Closing(object eventSender, System.ComponentModel.CancelEventArgs eventArgs)
        {
            // Saves the form customization on every close, whether the user saved or cancelled.
            Util.SaveFormCustomization("ServiceBankAddRecord", this);
        }

        /// <summary>
        /// Requires ServiceBankToEdit to have been set before Load, because bankedService is
        /// dereferenced here without a null check.
        /// </summary>
        private void BindData()
        {
            //CSLA forms databinding
            this.bankedService.GetBrokenRulesCollection().ListChanged += new ListChangedEventHandler(BrokenRulesCollectionChanged);
            // gzNote binds through its Text property, while the currency, numeric and date editors
            // bind through Value.
            Util.BindField(this.gzNote, "Text", this.bankedService, "Description");
            Util.BindField(this.gzAmount, "Value", this.bankedService, "Currency");
            Util.BindField(this.gzServiceBankHours, "Value", this.bankedService, "Hours");
            // The editor named for days is bound to the object's Incidents property, and the hours
            // editor to Hours.
            Util.BindField(this.gzServiceBankDays, "Value", this.bankedService, "Incidents");
            Util.BindField(this.gzCreated, "Value", this.bankedService, "EffectiveDate");
            
            //force update broken rules list
            this.BrokenRulesCollectionChanged(null, null);
        }

        /// <summary>
        /// Runs on every change to the broken-rules list, and once directly from BindData with null
        /// arguments, so it must not read sender or e.
        /// </summary>
        private void BrokenRulesCollectionChanged(object sender, ListChangedEventArgs e)
        {
            Util.BrokenRuleFeedback(this, this.bankedService, this.errorProvider1);
        }

        /// <summary>
        /// Set only through ServiceBankToEdit. The dialog edits this same object in place through
        /// the bindings and never creates one of its own.
        /// </summary>
        private GARRATO.GarroNex.BLL.ServiceBank bankedService;
        /// <summary>
        /// This property is write-only, so the form offers no way for a caller to read the object
        /// back.
        /// </summary>
        public GARRATO.GarroNex.BLL.ServiceBank ServiceBankToEdit
        {
            set { bankedService = value; }
        }

        /// <summary>
        /// Returns true only when the dialog was closed. Focusing Save first moves focus off the
        /// current editor, which lets its bound value reach the object before IsSavable and IsDirty
        /// are read.
        /// </summary>
        private bool DoButtons(RecordActionType val)
        {
            // Leaving the current editor here must happen before the switch, or a value still
            // being typed would be missing when IsSavable is checked.
            bool EscapeP2SSetForegroundWindow01 = this.btnSave.Focus();
            switch (val)
            {
                case (RecordActionType.SaveAndExit):
                    // Savable means the object is changed and has no broken rules. In that case
                    // the edit is committed and the record is stored before the dialog closes with
                    // OK.
                    if (bankedService.IsSavable == true)
                    {
                        bankedService.ApplyEdit();
                        bankedService.Save();
                        // This is set explicitly because the button's own OK result would
                        // otherwise close the form even when the save was refused.
                        this.DialogResult = DialogResult.OK;
                        Close();
                        return true;
                    }
                    else if (bankedService.IsDirty == true)
                    {
                        // Answering Yes closes the dialog without ApplyEdit or Save, so the
                        // invalid changes are not stored.
                        if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                        {
                            this.DialogResult = DialogResult.Cancel;
                            Close();
                            return true;
                        }
                        else
                        {
                            // The button click has already set the result to OK, so setting None
                            // keeps the dialog open for the user to correct the fields.
                            this.DialogResult = DialogResult.None;
                            return false;
                        }
                    }
                    else
                    {
                        // The object is unchanged, so there is nothing to save and the dialog
                        // simply closes.
                        this.DialogResult = DialogResult.Cancel;
                        Close();
                    }
                    break;
            }
            // Any action other than SaveAndExit leaves the dialog open.
            return false;
        }

        private void btnSave_Click(object eventSender, System.EventArgs eventArgs)
        {
            bool isClosed;
            // WinForms assigns the button's OK result to the form before this handler runs, so
            // DoButtons decides the final result by overwriting it.
            isClosed = this.DoButtons(RecordActionType.SaveAndExit);
        }

        private void btnCancel_Click(object eventSender, System.EventArgs eventArgs)
        {
            // Closes without ApplyEdit or Save, so nothing entered in the dialog is stored.
            this.DialogResult = DialogResult.Cancel;
            Close();
        }
    }
}
