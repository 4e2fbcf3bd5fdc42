/*
 * Shows a fixed-size confirmation dialog: a caller-supplied DataTable appears in a read-only grid,
 * with bold caller-supplied text beneath it, and the dialog closes as OK or Cancel. The caller
 * must set DTRows and ToLabel before the form loads, because Form1_Load copies them into the grid
 * and label only once.
 */
namespace GarroNex.PlugIn.QBOI
{
    using Infragistics.Win;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinGrid;
    using System;
    using System.ComponentModel;
    using System.Data;
    using System.Drawing;
    using System.Windows.Forms;

    public class LinkAyaObjectToQBConfirm : Form
    {
        /// <summary>
        /// Set as the CancelButton, so Escape closes the dialog as Cancel.
        /// </summary>
        private System.Windows.Forms.Button btnCancel;
        /// <summary>
        /// Set as the AcceptButton with DialogResult OK, so Enter also closes the dialog as OK.
        /// </summary>
        private System.Windows.Forms.Button btnOk;
        private UltraGrid dataGrid1;
        private UltraLabel lblTo;
        private System.ComponentModel.Container components;
        private DataTable dtRows;
        private string strToLabel = "";

        public LinkAyaObjectToQBConfirm()
        {
            this.InitializeComponent();
            this.btnCancel.Image = Util.AyaImage(313);
            this.btnOk.Image = Util.AyaImage(330);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            this.dataGrid1 = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.btnOk = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.lblTo = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize) this.dataGrid1).BeginInit();
            base.SuspendLayout();
            appearance.BackColor = SystemColors.Window;
            appearance.BorderColor = SystemColors.InactiveCaption;
            this.dataGrid1.DisplayLayout.Appearance = appearance;
            this.dataGrid1.DisplayLayout.AutoFitStyle = AutoFitStyle.ResizeAllColumns;
            this.dataGrid1.DisplayLayout.BorderStyle = UIElementBorderStyle.Solid;
            this.dataGrid1.DisplayLayout.CaptionVisible = DefaultableBoolean.False;
            appearance2.BackColor = SystemColors.ActiveBorder;
            appearance2.BackColor2 = SystemColors.ControlDark;
            appearance2.BackGradientStyle = GradientStyle.Vertical;
            appearance2.BorderColor = SystemColors.Window;
            this.dataGrid1.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = SystemColors.GrayText;
            this.dataGrid1.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.dataGrid1.DisplayLayout.GroupByBox.BorderStyle = UIElementBorderStyle.Solid;
            appearance4.BackColor = SystemColors.ControlLightLight;
            appearance4.BackColor2 = SystemColors.Control;
            appearance4.BackGradientStyle = GradientStyle.Horizontal;
            appearance4.ForeColor = SystemColors.GrayText;
            this.dataGrid1.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.dataGrid1.DisplayLayout.MaxColScrollRegions = 1;
            this.dataGrid1.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = SystemColors.Window;
            appearance5.ForeColor = SystemColors.ControlText;
            this.dataGrid1.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = SystemColors.Highlight;
            appearance6.ForeColor = SystemColors.HighlightText;
            this.dataGrid1.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.dataGrid1.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
            this.dataGrid1.DisplayLayout.Override.AllowColMoving = AllowColMoving.NotAllowed;
            this.dataGrid1.DisplayLayout.Override.AllowColSizing = AllowColSizing.None;
            this.dataGrid1.DisplayLayout.Override.AllowColSwapping = AllowColSwapping.NotAllowed;
            this.dataGrid1.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
            this.dataGrid1.DisplayLayout.Override.AllowRowFiltering = DefaultableBoolean.False;
            this.dataGrid1.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False;
            this.dataGrid1.DisplayLayout.Override.BorderStyleCell = UIElementBorderStyle.Dotted;
            this.dataGrid1.DisplayLayout.Override.BorderStyleRow = UIElementBorderStyle.Dotted;
            appearance7.BackColor = SystemColors.Window;
            this.dataGrid1.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = Color.Silver;
            appearance8.FontData.BoldAsString = "False";
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.dataGrid1.DisplayLayout.Override.CellAppearance = appearance8;
            this.dataGrid1.DisplayLayout.Override.CellClickAction = CellClickAction.EditAndSelectText;
            this.dataGrid1.DisplayLayout.Override.CellPadding = 0;
            appearance9.BackColor = SystemColors.Control;
            appearance9.BackColor2 = SystemColors.ControlDark;
            appearance9.BackGradientAlignment = GradientAlignment.Element;
            appearance9.BackGradientStyle = GradientStyle.Horizontal;
            appearance9.BorderColor = SystemColors.Window;
            this.dataGrid1.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            appearance10.TextHAlignAsString = "Left";
            this.dataGrid1.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.dataGrid1.DisplayLayout.Override.HeaderStyle = HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = SystemColors.Window;
            appearance11.BorderColor = Color.Silver;
            this.dataGrid1.DisplayLayout.Override.RowAppearance = appearance11;
            this.dataGrid1.DisplayLayout.Override.RowSelectors = DefaultableBoolean.False;
            this.dataGrid1.DisplayLayout.Override.RowSizing = RowSizing.Fixed;
            this.dataGrid1.DisplayLayout.Override.SelectTypeCell = SelectType.None;
            this.dataGrid1.DisplayLayout.Override.SelectTypeCol = SelectType.None;
            this.dataGrid1.DisplayLayout.Override.SelectTypeRow = SelectType.None;
            appearance12.BackColor = SystemColors.ControlLight;
            this.dataGrid1.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.dataGrid1.DisplayLayout.ScrollBounds = ScrollBounds.ScrollToLastItem;
            this.dataGrid1.DisplayLayout.ScrollStyle = ScrollStyle.Immediate;
            this.dataGrid1.Dock = DockStyle.Top;
            this.dataGrid1.Location = new Point(0, 0);
            this.dataGrid1.Name = "dataGrid1";
            this.dataGrid1.Size = new Size(0x1e1, 0xde);
            this.dataGrid1.TabIndex = 0;
            this.dataGrid1.Text = "To be Linked / Matched";
            this.btnOk.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnOk.BackColor = SystemColors.Control;
            this.btnOk.DialogResult = DialogResult.OK;
            this.btnOk.Location = new Point(0x170, 0x15e);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new Size(0x66, 0x28);
            this.btnOk.TabIndex = 30;
            this.btnOk.UseVisualStyleBackColor = false;
            this.btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.btnCancel.BackColor = SystemColors.Control;
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(0xb, 0x15e);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(0x66, 40);
            this.btnCancel.TabIndex = 0x1d;
            this.btnCancel.UseVisualStyleBackColor = false;
            this.lblTo.BackColorInternal = SystemColors.Window;
            this.lblTo.Font = new Font("Arial", 8.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            this.lblTo.Location = new Point(11, 0xf3);
            this.lblTo.Name = "lblTo";
            this.lblTo.Size = new Size(0x1cb, 0x29);
            this.lblTo.TabIndex = 0x1f;
            this.lblTo.Text = "Test";
            base.AcceptButton = this.btnOk;
            this.AutoScaleBaseSize = new Size(6, 15);
            base.CancelButton = this.btnCancel;
            base.ClientSize = new Size(0x1e1, 0x18c);
            base.ControlBox = false;
            base.Controls.Add(this.lblTo);
            base.Controls.Add(this.btnOk);
            base.Controls.Add(this.btnCancel);
            base.Controls.Add(this.dataGrid1);
            base.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            base.Name = "LinkAyaObjectToQBConfirm";
            this.Text = "Confirm";
            base.Load += new EventHandler(this.Form1_Load);
            ((System.ComponentModel.ISupportInitialize) this.dataGrid1).EndInit();
            base.ResumeLayout(false);
        }

        /// <summary>
        /// Also re-enables the grid caption, which is off at design time, so the grid's Text
        /// appears above the rows.
        /// </summary>
        private void Form1_Load(object sender, EventArgs e)
        {
            Util.SetControlBackQBOIColor(this);
            this.dataGrid1.DataSource = this.dtRows;
            this.lblTo.Text = this.strToLabel;
            this.dataGrid1.DisplayLayout.CaptionVisible = DefaultableBoolean.True;
            this.dataGrid1.DisplayLayout.CaptionAppearance.TextHAlign = Infragistics.Win.HAlign.Left;
        }

        /// <summary>
        /// Write-only; after load, a new table is stored but the grid is not rebound to it.
        /// </summary>
        public DataTable DTRows
        {
            set
            {
                this.dtRows = value;
            }
        }

        public string ToLabel
        {
            set
            {
                this.strToLabel = value;
            }
        }
    }
}
