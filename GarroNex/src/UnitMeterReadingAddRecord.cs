/*
 * Lets the user enter the date, value and description of one unit meter reading, with the editors
 * bound straight to the UnitMeterReading object the caller supplies. On load the form hides
 * itself, restores its saved layout, localizes its captions, binds the three editors and shows
 * broken-rule feedback, then becomes visible again; the layout is saved again on closing. Save
 * stores the reading only when it is savable. A changed but invalid reading asks whether to leave
 * without saving, and an unchanged one just closes with Cancel.
 */
namespace GarroNex
{
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinEditors;
    using GARRATO.GarroNex.BLL;

    /// <summary>
    /// Enters one meter reading of a unit. Written from its caller (UnitMeterReadingForm), which
    /// sets UnitMeterReadingToEdit to a new reading and refreshes its list when this returns OK;
    /// laid out like its sibling ServiceBankAddRecord.
    /// </summary>
    public class UnitMeterReadingAddRecord : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;
        private UltraLabel lblMeterDate;
        private GARRATO.WinForm.Controls.GZDateTimePicker gzMeterDate;
        private UltraLabel lblMeter;
        private UltraNumericEditor gzMeter;
        private UltraLabel lblDescription;
        private UltraTextEditor gzDescription;
        private ErrorProvider errorProvider1;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnSave;

        /// <summary>
        /// The reading being edited, set only through the write-only UnitMeterReadingToEdit; the
        /// form never creates a reading of its own.
        /// </summary>
        private UnitMeterReading meterReading;

        public UnitMeterReadingAddRecord()
        {
            this.InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        public UnitMeterReading UnitMeterReadingToEdit
        {
            set { meterReading = value; }
        }

        #region Windows Form Designer generated code
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.lblMeterDate = new UltraLabel();
            this.gzMeterDate = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.lblMeter = new UltraLabel();
            this.gzMeter = new UltraNumericEditor();
            this.lblDescription = new UltraLabel();
            this.gzDescription = new UltraTextEditor();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnSave = new System.Windows.Forms.Button();
            this.SuspendLayout();
            AnchorStyles across = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.lblMeterDate.Anchor = across;
            this.lblMeterDate.Location = new System.Drawing.Point(10, 9);
            this.lblMeterDate.Name = "lblMeterDate";
            this.lblMeterDate.Size = new System.Drawing.Size(242, 19);
            this.lblMeterDate.Text = "@METERDATE";
            this.gzMeterDate.Anchor = across;
            this.gzMeterDate.Location = new System.Drawing.Point(10, 28);
            this.gzMeterDate.Name = "gzMeterDate";
            this.gzMeterDate.Size = new System.Drawing.Size(242, 24);
            this.gzMeterDate.TabIndex = 1;
            this.lblMeter.Anchor = across;
            this.lblMeter.Location = new System.Drawing.Point(10, 62);
            this.lblMeter.Name = "lblMeter";
            this.lblMeter.Size = new System.Drawing.Size(242, 19);
            this.lblMeter.Text = "@METER";
            this.gzMeter.Anchor = across;
            this.gzMeter.Location = new System.Drawing.Point(10, 81);
            this.gzMeter.Name = "gzMeter";
            this.gzMeter.Size = new System.Drawing.Size(242, 24);
            this.gzMeter.TabIndex = 2;
            this.lblDescription.Anchor = across;
            this.lblDescription.Location = new System.Drawing.Point(10, 115);
            this.lblDescription.Name = "lblDescription";
            this.lblDescription.Size = new System.Drawing.Size(242, 19);
            this.lblDescription.Text = "@DESCRIPTION";
            this.gzDescription.AcceptsReturn = true;
            this.gzDescription.Anchor = across;
            this.gzDescription.Location = new System.Drawing.Point(10, 134);
            this.gzDescription.Multiline = true;
            this.gzDescription.Name = "gzDescription";
            this.gzDescription.Size = new System.Drawing.Size(242, 92);
            this.gzDescription.TabIndex = 3;
            this.errorProvider1.ContainerControl = this;
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(10, 240);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(90, 32);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "@CANCEL";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            this.btnSave.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.btnSave.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnSave.Location = new System.Drawing.Point(162, 240);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(90, 32);
            this.btnSave.TabIndex = 4;
            this.btnSave.Text = "@SAVE";
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            this.AcceptButton = this.btnSave;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(264, 284);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.gzDescription);
            this.Controls.Add(this.lblDescription);
            this.Controls.Add(this.gzMeter);
            this.Controls.Add(this.lblMeter);
            this.Controls.Add(this.gzMeterDate);
            this.Controls.Add(this.lblMeterDate);
            this.MinimumSize = new System.Drawing.Size(280, 320);
            this.Name = "UnitMeterReadingAddRecord";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "@UNITMETERREADING";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.UnitMeterReadingAddRecord_Closing);
            this.Load += new System.EventHandler(this.UnitMeterReadingAddRecord_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        private void UnitMeterReadingAddRecord_Load(object sender, System.EventArgs e)
        {
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            // Hidden while customization, localization and binding run, so the user does not see
            // the layout and captions change; it is shown again at the end.
            this.Visible = false;
            // Uses the same key as the save on closing, so the layout restored is the one saved
            // last time.
            Util.LoadFormCustomization("UnitMeterReadingAddRecord", this, null, false);
            Util.Localize(this);
            BindData();
            this.Visible = true;
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
        }

        private void UnitMeterReadingAddRecord_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            Util.SaveFormCustomization("UnitMeterReadingAddRecord", this, null, false);
        }

        /// <summary>UnitMeterReadingToEdit must be set before the form loads.</summary>
        private void BindData()
        {
            // Every change to the broken-rules list reruns the feedback, so the error icons follow
            // the bound fields as the user edits them.
            this.meterReading.GetBrokenRulesCollection().ListChanged += new ListChangedEventHandler(BrokenRulesCollectionChanged);
            Util.BindField(this.gzMeterDate, "Value", this.meterReading, "MeterDate");
            Util.BindField(this.gzMeter, "Value", this.meterReading, "Meter");
            Util.BindField(this.gzDescription, "Text", this.meterReading, "Description");
            // Called once directly so that rules the new reading already breaks show before the
            // user edits anything.
            this.BrokenRulesCollectionChanged(null, null);
        }

        private void BrokenRulesCollectionChanged(object sender, ListChangedEventArgs e)
        {
            Util.BrokenRuleFeedback(this, this.meterReading, this.errorProvider1);
        }

        private void btnSave_Click(object sender, System.EventArgs e)
        {
            // Focus moves off the current editor so its value reaches the reading first.
            this.btnSave.Focus();
            if (meterReading.IsSavable)
            {
                meterReading.ApplyEdit();
                meterReading.Save();
                // DialogResult is set before Close so the caller sees OK and reloads its list.
                this.DialogResult = DialogResult.OK;
                Close();
            }
            else if (meterReading.IsDirty)
            {
                // Broken rules: the user either leaves without saving or stays to fix them.
                if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
                {
                    this.DialogResult = DialogResult.Cancel;
                    Close();
                }
                else
                {
                    // btnSave's DialogResult of OK is applied to the form before this handler
                    // runs, so setting None here is what keeps the modal form open.
                    this.DialogResult = DialogResult.None;
                }
            }
            else
            {
                // Nothing was changed, so the form closes as Cancel and the caller has nothing new
                // to reload.
                this.DialogResult = DialogResult.Cancel;
                Close();
            }
        }

        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            Close();
        }
    }
}
