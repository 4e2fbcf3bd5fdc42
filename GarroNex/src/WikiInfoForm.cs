/*
 * Shows and edits one wiki page's rich-text content alongside a grid of the page's attached files.
 * Assigning WikiPageToEdit loads the stored HTML as RTF into rtfContent, applies rights to the
 * controls and binds the attachment grid. Load dereferences the page, so the page must be assigned
 * before the form is shown. On save, UpdateRecordFromForm stores each distinct embedded picture as
 * its own attached file, keyed by picture hash in _AttachedImages, replaces the picture with a
 * link, converts the result to HTML and stores it. UploadAndCleanUp then deletes embedded-image
 * files missing from that map. In edit mode an idle handler restyles links about three seconds
 * after typing stops, and rtfHidden serves as scratch space for per-character styling and pasting.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.IO;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using System.Drawing;

using GARRATO.GarroNex.BLL;
using CSLA.Core;

namespace GarroNex
{
    /// <summary>
    /// DocumentEditor View
    /// </summary>
    public partial class WikiInfoForm : System.Windows.Forms.Form
    {

        #region Windows Controls and Form Functions

        //toolbar

        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbarsManager;
        private System.Windows.Forms.Panel panelMain;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaLeft;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaRight;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaTop;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaBottom;
        private System.Windows.Forms.ErrorProvider errorProvider;
        private System.Windows.Forms.CheckBox chkHidden;
        /// <summary>
        /// Main editor; its Modified flag decides whether UpdateRecordFromForm rewrites the stored
        /// content.
        /// </summary>
        private ExtendedRichTextBox rtfContent;
        private System.Windows.Forms.Splitter splitter;
        private Infragistics.Win.UltraWinGrid.UltraGrid gridAttachments;
        private System.Windows.Forms.ToolStrip toolStripFormat;
        private System.Windows.Forms.ToolStripButton btnBold;
        private System.Windows.Forms.ToolStripButton btnItalic;
        private System.Windows.Forms.ToolStripButton btnUnderline;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton btnColor;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton btnAlignLeft;
        private System.Windows.Forms.ToolStripButton btnAlignCenter;
        private System.Windows.Forms.ToolStripButton btnAlignRight;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripButton btnBullets;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripButton btnKeyCommand1;
        private System.Windows.Forms.ToolStripButton btnKeyCommand2;
        private System.Windows.Forms.ToolStripButton btnPaste;
        /// <summary>
        /// Invisible scratch editor. SetControlFontStyle and btnPaste load RTF into it so they can
        /// work on a fragment without touching rtfContent.
        /// </summary>
        public ExtendedRichTextBox rtfHidden;
        private System.Windows.Forms.ColorDialog colorDialog;
        private System.Windows.Forms.ToolStripComboBox cbFontName;
        private System.Windows.Forms.ToolStripComboBox cbFontSize;
        private System.Windows.Forms.ToolStripButton btnInsertImage;
        private System.Windows.Forms.OpenFileDialog openFileDialog;
        private System.Windows.Forms.SaveFileDialog saveFileDialog;
        private System.Windows.Forms.PrintDialog printDialog;
        /// <summary>
        /// Shared by the print, page setup and preview dialogs, so they all print the same document
        /// through printDocument_PrintPage.
        /// </summary>
        private System.Drawing.Printing.PrintDocument printDocument;
        private System.Windows.Forms.PageSetupDialog pageSetupDialog;
        private System.Windows.Forms.PrintPreviewDialog printPreviewDialog;



        /// <summary>
        /// Clean up form
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            // When disposing is true, the container is disposed, which also releases the toolbars
            // manager and error provider built on it.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Owns the components created with it in InitializeComponent: the toolbars manager and the
        /// error provider.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Builds the layout. Most toolbar tools are created twice under the same key: one instance
        /// goes on UltraToolbar1 and the other goes into toolbarsManager.Tools with its caption and
        /// images. Drag events on both the form and rtfContent go to the same two handlers.
        /// chkHidden sits at a negative X, outside the visible area, yet InitializeControls still
        /// binds it to the page.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WikiInfoForm));
            Infragistics.Win.UltraWinToolbars.UltraToolbar UltraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar(A.W.A(48747));
            Infragistics.Win.UltraWinToolbars.ButtonTool DeleteTool = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(48764));
            Infragistics.Win.UltraWinToolbars.PopupMenuTool PopupMenuToolHelp1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(A.W.A(48777));
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolRecordHistory = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(48816));
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolAuditLogHelp1 = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(1468));
            Infragistics.Win.UltraWinToolbars.ButtonTool SaveChangesAndExitTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(5012));
            Infragistics.Win.UltraWinToolbars.ButtonTool DeleteAndExitTool = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(5049));
            Infragistics.Win.UltraWinToolbars.ButtonTool DeleteAndExitTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(5049));
            Infragistics.Win.Appearance Appearance140 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance Appearance141 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool SaveChangesAndExitTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(5012));
            Infragistics.Win.UltraWinToolbars.PopupMenuTool PopupMenuToolHelp1file = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(A.W.A(48777));
            Infragistics.Win.Appearance Appearance120 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance Appearance121 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolForTestingHelp1aboutfile = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(4691));
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolForTestingHelp1opengeneralHelpfile = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(48853));
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolForTestingHelp1websiteHelpfile = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(48906));
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolForTestingHelp1aboutfile1 = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(4691));
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolForTestingHelp1opengeneralHelpfile1 = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(48853));
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolForTestingHelp1websiteHelpfile1 = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(48906));
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolRecordHistoryfile = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(48816));
            Infragistics.Win.Appearance Appearance142 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance Appearance143 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolSaveAndNewfile = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(48764));
            Infragistics.Win.Appearance Appearance144 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance Appearance145 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolAuditLogHelp1file = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(1468));
            Infragistics.Win.Appearance Appearance146 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance Appearance147 = new Infragistics.Win.Appearance();
            this.panelMain = new System.Windows.Forms.Panel();
            this.rtfHidden = new ExtendedRichTextBox();
            this.splitter = new System.Windows.Forms.Splitter();
            this.rtfContent = new GarroNex.ExtendedRichTextBox();
            this.gridAttachments = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.toolStripFormat = new System.Windows.Forms.ToolStrip();
            this.btnBold = new System.Windows.Forms.ToolStripButton();
            this.btnItalic = new System.Windows.Forms.ToolStripButton();
            this.btnUnderline = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.btnColor = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.btnAlignLeft = new System.Windows.Forms.ToolStripButton();
            this.btnAlignCenter = new System.Windows.Forms.ToolStripButton();
            this.btnAlignRight = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.btnBullets = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.btnKeyCommand1 = new System.Windows.Forms.ToolStripButton();
            this.btnKeyCommand2 = new System.Windows.Forms.ToolStripButton();
            this.btnPaste = new System.Windows.Forms.ToolStripButton();
            this.cbFontName = new System.Windows.Forms.ToolStripComboBox();
            this.cbFontSize = new System.Windows.Forms.ToolStripComboBox();
            this.btnInsertImage = new System.Windows.Forms.ToolStripButton();
            this.dockAreaLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.toolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.dockAreaRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.dockAreaTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.dockAreaBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.chkHidden = new System.Windows.Forms.CheckBox();
            this.colorDialog = new System.Windows.Forms.ColorDialog();
            this.openFileDialog = new System.Windows.Forms.OpenFileDialog();
            this.saveFileDialog = new System.Windows.Forms.SaveFileDialog();
            this.printDialog = new System.Windows.Forms.PrintDialog();
            this.printDocument = new System.Drawing.Printing.PrintDocument();
            this.pageSetupDialog = new System.Windows.Forms.PageSetupDialog();
            this.printPreviewDialog = new System.Windows.Forms.PrintPreviewDialog();
            this.panelMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridAttachments)).BeginInit();
            this.toolStripFormat.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.rtfHidden);
            this.panelMain.Controls.Add(this.splitter);
            this.panelMain.Controls.Add(this.rtfContent);
            this.panelMain.Controls.Add(this.gridAttachments);
            this.panelMain.Controls.Add(this.toolStripFormat);
            this.panelMain.Cursor = System.Windows.Forms.Cursors.Default;
            this.panelMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelMain.Location = new System.Drawing.Point(0, 27);
            this.panelMain.Name = A.W.A(48953);
            this.panelMain.Size = new System.Drawing.Size(694, 550);
            this.panelMain.TabIndex = 0;
            // 
            // rtfHidden
            // 
            this.rtfHidden.BackColor = System.Drawing.Color.White;
            this.rtfHidden.Font = new System.Drawing.Font(A.W.A(39849), 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rtfHidden.Location = new System.Drawing.Point(300, 174);
            this.rtfHidden.Name = A.W.A(49000);
            this.rtfHidden.ScrollPos = new System.Drawing.Point(0, 0);
            this.rtfHidden.Size = new System.Drawing.Size(120, 111);
            this.rtfHidden.TabIndex = 37;
            this.rtfHidden.Text = "";
            this.rtfHidden.Visible = false;
            // 
            // splitter
            // 
            this.splitter.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.splitter.Location = new System.Drawing.Point(0, 362);
            this.splitter.Name = A.W.A(49019);
            this.splitter.Size = new System.Drawing.Size(694, 3);
            this.splitter.TabIndex = 12;
            this.splitter.TabStop = false;
            // 
            // rtfContent
            // 
            this.rtfContent.AllowDrop = true;
            this.rtfContent.BackColor = System.Drawing.Color.White;
            this.rtfContent.Dock = System.Windows.Forms.DockStyle.Fill;
            this.rtfContent.Font = new System.Drawing.Font(A.W.A(39849), 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rtfContent.Location = new System.Drawing.Point(0, 26);
            this.rtfContent.Name = A.W.A(49038);
            this.rtfContent.ScrollPos = new System.Drawing.Point(0, 0);
            this.rtfContent.Size = new System.Drawing.Size(694, 339);
            this.rtfContent.TabIndex = 11;
            this.rtfContent.Text = "";
            this.rtfContent.DragDrop += new System.Windows.Forms.DragEventHandler(this.WikiInfoForm_DragDrop);
            this.rtfContent.DragEnter += new System.Windows.Forms.DragEventHandler(this.WikiPageForm_DragEnter);
            this.rtfContent.LinkClicked += new System.Windows.Forms.LinkClickedEventHandler(this.rtfContent_LinkClicked);
            this.rtfContent.SelectionChanged += new System.EventHandler(this.rtfContent_SelectionChanged);
            this.rtfContent.Enter += new System.EventHandler(this.rtfContent_Enter);
            this.rtfContent.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.rtfContent_KeyPress);
            // 
            // gridAttachments
            // 
            this.gridAttachments.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.gridAttachments.Location = new System.Drawing.Point(0, 365);
            this.gridAttachments.Name = A.W.A(9303);
            this.gridAttachments.Size = new System.Drawing.Size(694, 185);
            this.gridAttachments.TabIndex = 13;
            this.gridAttachments.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.gridAttachments_InitializeRow);
            this.gridAttachments.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gridAttachments_ClickCellButton);
            // 
            // toolStripFormat
            // 
            this.toolStripFormat.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnBold,
            this.btnItalic,
            this.btnUnderline,
            this.toolStripSeparator1,
            this.btnColor,
            this.toolStripSeparator2,
            this.btnAlignLeft,
            this.btnAlignCenter,
            this.btnAlignRight,
            this.toolStripSeparator3,
            this.btnBullets,
            this.toolStripSeparator4,
            this.btnKeyCommand1,
            this.btnKeyCommand2,
            this.btnPaste,
            this.cbFontName,
            this.cbFontSize,
            this.btnInsertImage});
            this.toolStripFormat.Location = new System.Drawing.Point(0, 0);
            this.toolStripFormat.Name = A.W.A(49051);
            this.toolStripFormat.Size = new System.Drawing.Size(694, 26);
            this.toolStripFormat.TabIndex = 36;
            this.toolStripFormat.Text = A.W.A(49051);
            // 
            // btnBold
            // 
            this.btnBold.CheckOnClick = true;
            this.btnBold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnBold.Image = ((System.Drawing.Image)(resources.GetObject(A.W.A(49072))));
            this.btnBold.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnBold.Name = A.W.A(49123);
            this.btnBold.Size = new System.Drawing.Size(23, 23);
            this.btnBold.Click += new System.EventHandler(this.btnBold_Click);
            // 
            // btnItalic
            // 
            this.btnItalic.CheckOnClick = true;
            this.btnItalic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnItalic.Image = ((System.Drawing.Image)(resources.GetObject(A.W.A(49162))));
            this.btnItalic.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnItalic.Name = A.W.A(49217);
            this.btnItalic.Size = new System.Drawing.Size(23, 23);
            this.btnItalic.Click += new System.EventHandler(this.btnItalic_Click);
            // 
            // btnUnderline
            // 
            this.btnUnderline.CheckOnClick = true;
            this.btnUnderline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnUnderline.Image = ((System.Drawing.Image)(resources.GetObject(A.W.A(49260))));
            this.btnUnderline.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnUnderline.Name = A.W.A(49321);
            this.btnUnderline.Size = new System.Drawing.Size(23, 23);
            this.btnUnderline.Click += new System.EventHandler(this.btnUnderline_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = A.W.A(49370);
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 26);
            // 
            // btnColor
            // 
            this.btnColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnColor.Image = ((System.Drawing.Image)(resources.GetObject(A.W.A(49409))));
            this.btnColor.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnColor.Name = A.W.A(49464);
            this.btnColor.Size = new System.Drawing.Size(23, 23);
            this.btnColor.Click += new System.EventHandler(this.btnColor_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = A.W.A(49507);
            this.toolStripSeparator2.Size = new System.Drawing.Size(6, 26);
            // 
            // btnAlignLeft
            // 
            this.btnAlignLeft.CheckOnClick = true;
            this.btnAlignLeft.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnAlignLeft.Image = ((System.Drawing.Image)(resources.GetObject(A.W.A(49544))));
            this.btnAlignLeft.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnAlignLeft.Name = A.W.A(49605);
            this.btnAlignLeft.Size = new System.Drawing.Size(23, 23);
            this.btnAlignLeft.Click += new System.EventHandler(this.btnAlignLeft_Click);
            // 
            // btnAlignCenter
            // 
            this.btnAlignCenter.CheckOnClick = true;
            this.btnAlignCenter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnAlignCenter.Image = ((System.Drawing.Image)(resources.GetObject(A.W.A(49654))));
            this.btnAlignCenter.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnAlignCenter.Name = A.W.A(49719);
            this.btnAlignCenter.Size = new System.Drawing.Size(23, 23);
            this.btnAlignCenter.Click += new System.EventHandler(this.btnAlignCenter_Click);
            // 
            // btnAlignRight
            // 
            this.btnAlignRight.CheckOnClick = true;
            this.btnAlignRight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnAlignRight.Image = ((System.Drawing.Image)(resources.GetObject(A.W.A(49772))));
            this.btnAlignRight.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnAlignRight.Name = A.W.A(49835);
            this.btnAlignRight.Size = new System.Drawing.Size(23, 23);
            this.btnAlignRight.Click += new System.EventHandler(this.btnAlignRight_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = A.W.A(49886);
            this.toolStripSeparator3.Size = new System.Drawing.Size(6, 26);
            // 
            // btnBullets
            // 
            this.btnBullets.CheckOnClick = true;
            this.btnBullets.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnBullets.Image = ((System.Drawing.Image)(resources.GetObject(A.W.A(49925))));
            this.btnBullets.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnBullets.Name = A.W.A(49982);
            this.btnBullets.Size = new System.Drawing.Size(23, 23);
            this.btnBullets.Click += new System.EventHandler(this.btnBullets_Click);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = A.W.A(50027);
            this.toolStripSeparator4.Size = new System.Drawing.Size(6, 26);
            // 
            // btnKeyCommand1
            // 
            this.btnKeyCommand1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnKeyCommand1.Image = ((System.Drawing.Image)(resources.GetObject(A.W.A(50066))));
            this.btnKeyCommand1.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnKeyCommand1.Name = A.W.A(50115);
            this.btnKeyCommand1.Size = new System.Drawing.Size(23, 23);
            this.btnKeyCommand1.Click += new System.EventHandler(this.btnKeyCommand1_Click);
            // 
            // btnKeyCommand2
            // 
            this.btnKeyCommand2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnKeyCommand2.Image = ((System.Drawing.Image)(resources.GetObject(A.W.A(50152))));
            this.btnKeyCommand2.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnKeyCommand2.Name = A.W.A(50203);
            this.btnKeyCommand2.Size = new System.Drawing.Size(23, 23);
            this.btnKeyCommand2.Click += new System.EventHandler(this.btnKeyCommand2_Click);
            // 
            // btnPaste
            // 
            this.btnPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnPaste.Image = ((System.Drawing.Image)(resources.GetObject(A.W.A(50242))));
            this.btnPaste.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnPaste.Name = A.W.A(50295);
            this.btnPaste.Size = new System.Drawing.Size(23, 23);
            this.btnPaste.Click += new System.EventHandler(this.btnPaste_Click);
            // 
            // cbFontName
            // 
            this.cbFontName.Name = A.W.A(50336);
            this.cbFontName.Size = new System.Drawing.Size(145, 26);
            this.cbFontName.SelectedIndexChanged += new System.EventHandler(this.cbFontName_SelectedIndexChanged);
            // 
            // cbFontSize
            // 
            this.cbFontSize.Name = A.W.A(50351);
            this.cbFontSize.Size = new System.Drawing.Size(145, 26);
            this.cbFontSize.SelectedIndexChanged += new System.EventHandler(this.cbFontSize_SelectedIndexChanged);
            // 
            // btnInsertImage
            // 
            this.btnInsertImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnInsertImage.Image = ((System.Drawing.Image)(resources.GetObject(A.W.A(50366))));
            this.btnInsertImage.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnInsertImage.Name = A.W.A(50413);
            this.btnInsertImage.Size = new System.Drawing.Size(23, 23);
            this.btnInsertImage.Click += new System.EventHandler(this.btnInsertImage_Click);
            // 
            // dockAreaLeft
            // 
            this.dockAreaLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockAreaLeft.BackColor = System.Drawing.SystemColors.Control;
            this.dockAreaLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.dockAreaLeft.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockAreaLeft.Location = new System.Drawing.Point(0, 27);
            this.dockAreaLeft.Name = A.W.A(50448);
            this.dockAreaLeft.Size = new System.Drawing.Size(0, 550);
            this.dockAreaLeft.ToolbarsManager = this.toolbarsManager;
            // 
            // toolbarsManager
            // 
            this.toolbarsManager.DesignerFlags = 1;
            this.toolbarsManager.DockWithinContainer = this;
            this.toolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.toolbarsManager.ShowFullMenusDelay = 500;
            UltraToolbar1.DockedColumn = 0;
            UltraToolbar1.DockedRow = 0;
            UltraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            DeleteTool,
            PopupMenuToolHelp1,
            ButtonToolRecordHistory,
            ButtonToolAuditLogHelp1,
            SaveChangesAndExitTool1,
            DeleteAndExitTool});
            UltraToolbar1.Settings.ShowToolTips = Infragistics.Win.DefaultableBoolean.False;
            UltraToolbar1.Text = A.W.A(48747);
            this.toolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            UltraToolbar1});
            this.toolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.toolbarsManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.toolbarsManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            Appearance140.Image = global::A.B.Delete32;
            DeleteAndExitTool1.SharedPropsInternal.AppearancesLarge.Appearance = Appearance140;
            Appearance141.Image = global::A.B.Delete16;
            DeleteAndExitTool1.SharedPropsInternal.AppearancesSmall.Appearance = Appearance141;
            DeleteAndExitTool1.SharedPropsInternal.Caption = A.W.A(5049);
            SaveChangesAndExitTool2.SharedPropsInternal.Caption = A.W.A(5012);
            SaveChangesAndExitTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            Appearance120.Image = global::A.B.Print32;
            PopupMenuToolHelp1file.SharedPropsInternal.AppearancesLarge.Appearance = Appearance120;
            Appearance121.Image = global::A.B.Print16;
            PopupMenuToolHelp1file.SharedPropsInternal.AppearancesSmall.Appearance = Appearance121;
            PopupMenuToolHelp1file.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.DefaultForToolType;
            PopupMenuToolHelp1file.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ButtonToolForTestingHelp1aboutfile,
            ButtonToolForTestingHelp1opengeneralHelpfile,
            ButtonToolForTestingHelp1websiteHelpfile});
            ButtonToolForTestingHelp1aboutfile1.SharedPropsInternal.Caption = A.W.A(4691);
            ButtonToolForTestingHelp1opengeneralHelpfile1.SharedPropsInternal.Caption = A.W.A(48853);
            ButtonToolForTestingHelp1websiteHelpfile1.SharedPropsInternal.Caption = A.W.A(48906);
            Appearance142.Image = global::A.B.Edit32;
            ButtonToolRecordHistoryfile.SharedPropsInternal.AppearancesLarge.Appearance = Appearance142;
            Appearance143.Image = global::A.B.Edit16;
            ButtonToolRecordHistoryfile.SharedPropsInternal.AppearancesSmall.Appearance = Appearance143;
            ButtonToolRecordHistoryfile.SharedPropsInternal.ToolTipTitle = A.W.A(48816);
            Appearance144.Image = global::A.B.Upload32;
            ButtonToolSaveAndNewfile.SharedPropsInternal.AppearancesLarge.Appearance = Appearance144;
            Appearance145.Image = global::A.B.Upload16;
            ButtonToolSaveAndNewfile.SharedPropsInternal.AppearancesSmall.Appearance = Appearance145;
            ButtonToolSaveAndNewfile.SharedPropsInternal.Caption = A.W.A(48764);
            Appearance146.Image = global::A.B.RecordHistory32;
            ButtonToolAuditLogHelp1file.SharedPropsInternal.AppearancesLarge.Appearance = Appearance146;
            Appearance147.Image = global::A.B.RecordHistory16;
            ButtonToolAuditLogHelp1file.SharedPropsInternal.AppearancesSmall.Appearance = Appearance147;
            ButtonToolAuditLogHelp1file.SharedPropsInternal.Caption = A.W.A(1468);
            this.toolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            DeleteAndExitTool1,
            SaveChangesAndExitTool2,
            PopupMenuToolHelp1file,
            ButtonToolForTestingHelp1aboutfile1,
            ButtonToolForTestingHelp1opengeneralHelpfile1,
            ButtonToolForTestingHelp1websiteHelpfile1,
            ButtonToolRecordHistoryfile,
            ButtonToolSaveAndNewfile,
            ButtonToolAuditLogHelp1file});
            this.toolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.toolbarsManager_ToolClick);
            // 
            // dockAreaRight
            // 
            this.dockAreaRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockAreaRight.BackColor = System.Drawing.SystemColors.Control;
            this.dockAreaRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.dockAreaRight.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockAreaRight.Location = new System.Drawing.Point(694, 27);
            this.dockAreaRight.Name = A.W.A(50523);
            this.dockAreaRight.Size = new System.Drawing.Size(0, 550);
            this.dockAreaRight.ToolbarsManager = this.toolbarsManager;
            // 
            // dockAreaTop
            // 
            this.dockAreaTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockAreaTop.BackColor = System.Drawing.SystemColors.Control;
            this.dockAreaTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.dockAreaTop.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockAreaTop.Location = new System.Drawing.Point(0, 0);
            this.dockAreaTop.Name = A.W.A(50600);
            this.dockAreaTop.Size = new System.Drawing.Size(694, 27);
            this.dockAreaTop.ToolbarsManager = this.toolbarsManager;
            // 
            // dockAreaBottom
            // 
            this.dockAreaBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockAreaBottom.BackColor = System.Drawing.SystemColors.Control;
            this.dockAreaBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.dockAreaBottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockAreaBottom.Location = new System.Drawing.Point(0, 577);
            this.dockAreaBottom.Name = A.W.A(50673);
            this.dockAreaBottom.Size = new System.Drawing.Size(694, 0);
            this.dockAreaBottom.ToolbarsManager = this.toolbarsManager;
            // 
            // errorProvider
            // 
            this.errorProvider.ContainerControl = this;
            // 
            // chkHidden
            // 
            this.chkHidden.Location = new System.Drawing.Point(-336, 28);
            this.chkHidden.Name = A.W.A(1614);
            this.chkHidden.Size = new System.Drawing.Size(185, 27);
            this.chkHidden.TabIndex = 6;
            // 
            // openFileDialog
            // 
            this.openFileDialog.FileName = A.W.A(50752);
            // 
            // printDialog
            // 
            this.printDialog.Document = this.printDocument;
            this.printDialog.UseEXDialog = true;
            // 
            // printDocument
            // 
            this.printDocument.BeginPrint += new System.Drawing.Printing.PrintEventHandler(this.printDocument_BeginPrint);
            this.printDocument.PrintPage += new System.Drawing.Printing.PrintPageEventHandler(this.printDocument_PrintPage);
            // 
            // pageSetupDialog
            // 
            this.pageSetupDialog.Document = this.printDocument;
            // 
            // printPreviewDialog
            // 
            this.printPreviewDialog.AutoScrollMargin = new System.Drawing.Size(0, 0);
            this.printPreviewDialog.AutoScrollMinSize = new System.Drawing.Size(0, 0);
            this.printPreviewDialog.ClientSize = new System.Drawing.Size(400, 300);
            this.printPreviewDialog.Document = this.printDocument;
            this.printPreviewDialog.Enabled = true;
            this.printPreviewDialog.Icon = ((System.Drawing.Icon)(resources.GetObject(A.W.A(50783))));
            this.printPreviewDialog.Name = A.W.A(50832);
            this.printPreviewDialog.Visible = false;
            // 
            // WikiInfoForm
            // 
            this.AllowDrop = true;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(694, 577);
            this.Controls.Add(this.chkHidden);
            this.Controls.Add(this.panelMain);
            this.Controls.Add(this.dockAreaLeft);
            this.Controls.Add(this.dockAreaRight);
            this.Controls.Add(this.dockAreaBottom);
            this.Controls.Add(this.dockAreaTop);
            this.Name = A.W.A(50871);
            this.Text = A.W.A(4828);
            this.Closing += new System.ComponentModel.CancelEventHandler(this.WikiInfoForm_Closing);
            this.Load += new System.EventHandler(this.WikiInfoForm_Load);
            this.DragDrop += new System.Windows.Forms.DragEventHandler(this.WikiInfoForm_DragDrop);
            this.DragEnter += new System.Windows.Forms.DragEventHandler(this.WikiPageForm_DragEnter);
            this.panelMain.ResumeLayout(false);
            this.panelMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridAttachments)).EndInit();
            this.toolStripFormat.ResumeLayout(false);
            this.toolStripFormat.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        /// <summary>
        /// EditMode is stored after the field initializers have run, so _NoEditRights has already
        /// been computed from the user's rights. _AttachedImages starts empty for every form
        /// instance.
        /// </summary>
        public WikiInfoForm(bool EditMode)
        {
            InitializeComponent();
            _EditMode = EditMode;
            _AttachedImages = new Dictionary<int, Guid>();
        }


        /// <summary>
        /// Hides the form while menus, localization and saved layout are applied, then shows it. It
        /// reads _Page through InitializeControls and the plugin menu, so WikiPageToEdit must
        /// already be set.
        /// </summary>
        private void WikiInfoForm_Load(object sender, System.EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;
            Visible = false;
            Icon = global::A.B.Wiki16icon;

            InitializeControls();

            int SplitPosition = 0;
            // A saved split position of 0 means nothing was stored. A form 600 pixels high then
            // gets a split of 60.
            Util.LoadFormCustomization(A.W.A(50896), this, toolbarsManager, false, ref SplitPosition);
            if (SplitPosition != 0)
            {
                splitter.SplitPosition = SplitPosition;
            }
            else
            {
                splitter.SplitPosition = (int)(Height * .10);
            }

            Util.PluginInsertMenu(toolbarsManager, new Util.PluginMenuOptionData(true, RootObjectTypes.WikiPage, _Page, null));
            Util.LocalizeHelperInsertMenu(toolbarsManager, this);
            Util.Localize(this);

            Cursor.Current = Cursors.Default;

            // Only edit mode polls for link restyling. WikiInfoForm_Closing removes this same
            // handler.
            if (_EditMode)
            {
                Application.Idle += new EventHandler(Application_Idle);
            }

            Visible = true;

            // Runs again after load because the page setter may have run before the controls were
            // laid out.
            EnableControlsAccordingToRights();

            //Font Names Combo box
            foreach (System.Drawing.FontFamily F in System.Drawing.FontFamily.Families)
                cbFontName.Items.Add(F.Name);
            //Font Sizes combobox
            for (Int32 I = 6; I <= 150; I++)
                cbFontSize.Items.Add(I);
            // Sizes are added as boxed Int32 values, and EnableDisableToolbarButtons selects by
            // Convert.ToInt32. A caret font of 8.25pt therefore selects item 8, and a size outside
            // 6 to 150 matches no item.
            cbFontSize.SelectedText = A.W.A(50913);
        }

        /// <summary>
        /// In edit mode, unless a record action already closed the form, PromptToSave runs. A false
        /// result (Cancel, or refusing to drop an invalid edit) keeps the form open.
        /// </summary>
        private void WikiInfoForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            //Can't exit without data saving in edit mode
            //unless the form was already closed by a record action
            if (_EditMode && !_PreviouslyClosedWithoutQuestion && !ProcessRecordAction(RecordActionType.PromptToSave))
            {
                e.Cancel = true;
                return;
            }

            //remove the unbound delete button column before saving the grid layout

            if (!_NoEditRights)
                gridAttachments.DisplayLayout.Bands[0].Columns.Remove(A.W.A(37621));

            // Commits any pending cell edit before the grid layout is saved.
            this.gridAttachments.UpdateData();
            Util.SaveGridLayout(A.W.A(50918), A.W.A(2), A.W.A(37594), gridAttachments);


            if (_EditMode)
            {
                // Removing with a new delegate works because delegates for the same target and
                // method compare equal.
                Application.Idle -= new EventHandler(Application_Idle);
            }
            Util.SaveFormCustomization(A.W.A(50896), this, toolbarsManager, false, splitter.SplitPosition);

        }

        /// <summary>
        /// Runs from the page setter and from Load. A right above 1 is the minimum for the grid,
        /// above 2 enables one toolbar tool, and below 3 sets _NoEditRights. View mode always
        /// forces read-only, so the save tool, the format strip and editing are available only in
        /// edit mode on a page the user can edit.
        /// </summary>
        private void EnableControlsAccordingToRights()
        {
            // Minimum rights to edit a record
            Boolean HasRightsToEditAtMinimum = AyaBizUtils.Right(A.W.A(50943)) > 1;

            // _ReadOnly was already set from the page's edit check in the setter. This only
            // tightens it, and never clears it.
            if (!_EditMode)
                _ReadOnly = true;

            // This tool is hidden in every mode and for every user.
            toolbarsManager.Tools[A.W.A(5049)].SharedProps.Visible = false;

            // The attachment grid is shown only in view mode and only with the minimum right. Edit
            // mode never shows it.
            if (!HasRightsToEditAtMinimum || _EditMode)
            {
                gridAttachments.Visible = false;
            }
            else
            {
                gridAttachments.DisplayLayout.Override.AllowDelete = (_NoEditRights ? DefaultableBoolean.False : DefaultableBoolean.True);
            }

            toolbarsManager.Tools[A.W.A(5012)].SharedProps.Visible = !_ReadOnly;
            toolStripFormat.Visible = !_ReadOnly;
            rtfContent.ReadOnly = _ReadOnly;

            //Application specifics
            toolbarsManager.Tools[A.W.A(48816)].SharedProps.Visible = (!_EditMode ? WikiPage.CanEditWikiPage(_Page.ExactRootObjectType, _Page.RootObjectID) : false);

            toolbarsManager.Tools[A.W.A(48764)].SharedProps.Visible = (AyaBizUtils.Right(A.W.A(50943)) > 2 && !_EditMode);

        }


        ///<summary>
        ///Initial Control Databinding
        ///</summary>
        private void InitializeControls()
        {
            // Set up error provider to enumerate broken rules.
            _Page.GetBrokenRulesCollection().ListChanged += BrokenRulesChanged;

            // Bind the fields in the form to the underlying data
            Util.BindField(chkHidden, A.W.A(4041), _Page, A.W.A(4056));
            // Called directly once so existing broken rules show without waiting for a list
            // change, which is why the handler accepts null arguments.
            BrokenRulesChanged(null, null);
        }

        /// <summary>
        /// Enumerate all new broken rules and show errors.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void BrokenRulesChanged(object sender, System.ComponentModel.ListChangedEventArgs e)
        {
            // Refreshes the error icons on the bound controls from the page's current broken
            // rules.
            Util.BrokenRuleFeedback(this, _Page, errorProvider);
        }

        ///<summary>
        ///Initial Grid Databinding
        ///</summary>
        private void InitializeGrid()
        {
            //Grid columns for this type record only
            //----------------------------------------------------------------
            Util.FetchGridLayout(A.W.A(50918), A.W.A(2), gridAttachments);
            //hide all columns to start
            foreach (UltraGridColumn c in this.gridAttachments.DisplayLayout.Bands[0].Columns)
                c.Hidden = true;

            //Show the appropriate columns
            gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(50979)].Hidden = false;
            gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(51004)].Hidden = false;
            gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(51055)].Hidden = false;
            gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(51102)].Hidden = false;

            //Set column properties that are not positional
            gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(50979)].CellAppearance.Image = null;

            // The button style makes clicks on this column raise gridAttachments_ClickCellButton,
            // which opens the file record. SetupGridRow also reads this column's value as a file
            // name for the icon.
            gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(50979)].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;

            // Sorting on this column uses Util.AYStringToDateComparer instead of the default
            // comparison of cell values.
            gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(51055)].SortComparer = new Util.AYStringToDateComparer();

            gridAttachments.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;

            //localize column captions
            Util.LocalizeGrid(this.gridAttachments);

            Infragistics.Win.UltraWinGrid.UltraGridColumn DeleteColumn;

            //Add "delete" button column
            //bound to nothing - there's icons on each row for indicating delete
            if (!_NoEditRights)
            {
                // An unbound column exists only for users with edit rights. WikiInfoForm_Closing
                // removes it under the same condition so it is not written into the saved layout.
                DeleteColumn = gridAttachments.DisplayLayout.Bands[0].Columns.Add(A.W.A(37621), "");
                gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(37621)].Header.Caption = "";
                gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(37621)].Style = ColumnStyle.Button;
                gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(37621)].CellButtonAppearance.Image = global::A.B.Delete16;
                gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(37621)].CellButtonAppearance.ImageHAlign = HAlign.Center;
                gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(37621)].CellButtonAppearance.ImageVAlign = VAlign.Middle;
                gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(37621)].Header.Appearance.Image = global::A.B.Delete16;
                gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(37621)].Header.Appearance.ImageHAlign = HAlign.Center;
                // Width, MinWidth and MaxWidth are all fixed at 24 so the icon column cannot be
                // resized.
                gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(37621)].Width = 24;                             //with icons, don't resize!
                gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(37621)].MinWidth = 24;
                gridAttachments.DisplayLayout.Bands[0].Columns[A.W.A(37621)].MaxWidth = 24;

                gridAttachments.DisplayLayout.Bands[0].Override.RowSelectors = DefaultableBoolean.False;
            }
        }


        /// <summary>
        /// Files of type EmbeddedWikiImage are the stored copies of pictures inside the page
        /// content. They are hidden so the grid lists only ordinary attachments, and they get no
        /// icon.
        /// </summary>
        private void gridAttachments_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            if ((AyaFileType)e.Row.Cells[A.W.A(51149)].Value == AyaFileType.EmbeddedWikiImage)
            {
                e.Row.Hidden = true;
                return;
            }


            SetupGridRow(e.Row);
        }
        /// <summary>
        /// Takes the extension from the name cell (for example "report.pdf" gives ".pdf") and shows
        /// the small system icon for that type. Any exception is swallowed, so the row simply shows
        /// no icon.
        /// </summary>
        private void SetupGridRow(Infragistics.Win.UltraWinGrid.UltraGridRow tr)
        {
            try
            {
                String sExtension = Path.GetExtension(tr.Cells[A.W.A(50979)].Value.ToString());
                System.Drawing.Icon i = null;
                i = Util.IconHandler.IconFromExtension(sExtension, Util.IconSize.Small);
                //if icon grabbed successfully fill in the cell
                if(i!=null)
                    tr.Cells[A.W.A(50979)].Appearance.Image = i.ToBitmap();
            }
            catch
            {
                //just supress rather than complicate everything else
                //bail out of icon formatting and move to next
            }
        }
        /// <summary>
        /// The clicked row's list object supplies the file's ID. The name column opens that file
        /// record. The delete column deletes the file after confirmation.
        /// </summary>
        private void gridAttachments_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
            AyaFileList.AyaFileListInfo u = (AyaFileList.AyaFileListInfo)e.Cell.Row.ListObject;

            if (e.Cell.Column.Key == A.W.A(50979))
            {
                Util.EditRecord(RootObjectTypes.AyaFile, u.LT_O_AyaFile.Value);
                return;
            }

            //delete button
            if (e.Cell.Column.Key == A.W.A(37621))
            {
                if (Util.PromptForDelete() == DialogResult.Yes)
                {
                    GARRATO.GarroNex.BLL.AyaFile.DeleteItem(u.LT_O_AyaFile.Value);
                    // After a delete, the grid is rebound to a freshly fetched list. InitializeRow
                    // then runs again for every row.
                    gridAttachments.DataSource = GARRATO.GarroNex.BLL.AyaFileList.GetList(_Page.ID);
                }
            }
        }


        /// <summary>
        /// Idle fires whenever the message queue empties, so this throttle matters.
        /// rtfContent_KeyPress resets _LastSampleTime, so with a key pressed at 10.0 s an idle at
        /// 12 s returns and one at 13.1 s calls FormatData. FormatData still acts only if
        /// _HandleLinks was set.
        /// </summary>
        private void Application_Idle(object sender, EventArgs e)
        {
            if (!_EditMode)
                return;

            //don't go faster than this sample interval
            if (DateTime.Now - _LastSampleTime <= TimeSpan.FromSeconds(3))
                return;

            _LastSampleTime = DateTime.Now;
            FormatData();
        }


        #region Page Data Properties


        /// <summary>
        /// Wiki page being edited
        /// </summary>
        public GARRATO.GarroNex.BLL.WikiPage WikiPageToEdit
        {
            get
            {
                return _Page;
            }
            // Setting this loads the page into the form. If the page belongs to a record whose
            // link may not be shown, a message is shown, the form closes and the rest is skipped.
            // Otherwise it sets read-only from the page's edit check, applies rights, sets the
            // title, loads and link-styles the content, and binds the attachment grid.
            set
            {
                _Page = value;

                if (_Page.ExactRootObjectType != RootObjectTypes.Nothing)
                {
                    //If this page is associated to an invalid link
                    //close the form 
                    if (!GARRATO.GarroNex.BLL.WikiPage.ShowWikiLink(_Page.ExactRootObjectType, _Page.RootObjectID))
                    {
                        DialogResult R = MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText(A.W.A(51166)), Util._ControlText.GetLocalizedText(A.W.A(51239))));
                        this.Close();
                        return;
                    }

                }
                _ReadOnly = !WikiPage.CanEditWikiPage(_Page.ExactRootObjectType, _Page.RootObjectID);

                EnableControlsAccordingToRights();

                // The title is the localized label, a separator, and the name of the record the
                // page belongs to.
                this.Text = Util._ControlText.GetLocalizedText(A.W.A(51239)) + A.W.A(9762) + GARRATO.GarroNex.BLL.NameFetcher.GetItem(new TypeAndID(_Page.ExactRootObjectType, _Page.RootObjectID)).RecordName;

                if (_Page.HasContent)
                {
                    // The stored HTML is converted to RTF. Link styling runs at once rather than
                    // waiting for the idle timer, which only polls in edit mode.
                    rtfContent.Rtf = FormatContentFromDBForView();
                    _HandleLinks = true;
                    FormatData();
                }
                // Cleared after loading and link styling, so those changes do not count as user
                // edits in ProcessRecordAction.
                rtfContent.Modified = false;
                this.gridAttachments.DataSource = GARRATO.GarroNex.BLL.AyaFileList.GetList(_Page.ID);
                InitializeGrid();
            }
        }

        /// <summary>
        /// True once any save or delete has succeeded, so the caller can tell whether data changed
        /// while the form was open.
        /// </summary>
        public bool ChangesMade
        {
            get
            {
                return _ChangesMade;
            }
        }

        /// <summary>
        /// Perform the action requested
        /// </summary>
        /// <param name="Action"></param>
        /// <returns></returns>
        private bool ProcessRecordAction(RecordActionType Action)
        {
            // Text edits are not tracked by the business object itself. Copying the editor's
            // Modified flag into HasDirtyContent lets IsDirty and IsSavable account for them.
            if (rtfContent.Modified)
                _Page.HasDirtyContent = true;

            //deal with the action
            switch (Action)
            {
                case RecordActionType.DeleteAndExit:
                    DialogResult R = Util.PromptForDelete();
                    if (R == DialogResult.Yes)
                    {
                        try
                        {
                            GARRATO.GarroNex.BLL.WikiPage.DeleteItem(_Page.ID);
                        }
                        catch (Exception anx)
                        {
                            Util.ReportSQLError(anx);
                            return false;
                        }
                        // The flag is set before Close so the Closing handler skips the save
                        // prompt.
                        _PreviouslyClosedWithoutQuestion = true;
                        this.Close();
                        _ChangesMade = true;
                        return true;
                    }
                    return false;
                case RecordActionType.SaveAndExit:
                    // Savable means dirty and valid. Dirty but not savable means broken rules, and
                    // the user may close and discard. Neither means nothing to save, so the form
                    // just closes.
                    if (_Page.IsSavable)
                    {
                        UpdateRecordFromForm();

                        _Page.ApplyEdit();
                        _Page.Save();

                        UploadAndCleanUp();

                        rtfContent.Modified = false;
                        _PreviouslyClosedWithoutQuestion = true;
                        _ChangesMade = true;
                        this.Close();
                        return true;
                    }
                    else if (_Page.IsDirty)
                    {//Implies that it's invalid because of broken rules requiring save cancel, user choice
                        R = Util.PromptForBrokenRulesCancelSave();
                        if (R == DialogResult.Yes)
                        {
                            _PreviouslyClosedWithoutQuestion = true;
                            this.Close();
                            return true;
                        }
                        return false;
                    }
                    else
                    {
                        _PreviouslyClosedWithoutQuestion = true;
                        this.Close();
                        return true;
                    }

                // Saves and keeps the form open. A page that is not savable still returns true.
                case RecordActionType.SaveOnly:
                    if (_Page.IsSavable)
                    {
                        FormatData();
                        UpdateRecordFromForm();
                        _Page.ApplyEdit();

                        // Save returns a new page object, which replaces _Page. InitializeControls
                        // below re-hooks the broken-rules feedback to it.
                        _Page = (GARRATO.GarroNex.BLL.WikiPage)_Page.Save();

                        UploadAndCleanUp();

                        rtfContent.Modified = false;
                        InitializeControls();
                        _ChangesMade = true;
                        return true;
                    }
                    else
                        return true;

                // Returns true when there is nothing to save, when the user answers No, when the
                // save succeeds, or when the user accepts dropping an invalid edit. Only Cancel,
                // or refusing that drop, returns false.
                case RecordActionType.PromptToSave:
                    if (_Page.IsDirty)
                    {
                        DialogResult R1 = Util.PromptForSave();
                        switch (R1)
                        {
                            case DialogResult.Cancel:
                                return false;

                            case DialogResult.Yes:
                                UpdateRecordFromForm();

                                if (_Page.IsSavable)
                                {
                                    _Page.ApplyEdit();
                                    _Page.Save();
                                    UploadAndCleanUp();
                                    _ChangesMade = true;
                                    return true;
                                }
                                else if (_Page.IsDirty)
                                {
                                    //Implies that it's invalid because of broken rules
                                    R1 = Util.PromptForBrokenRulesCancelSave();
                                    if ((R1 == DialogResult.Yes))
                                    {
                                        return true;
                                    }
                                    else
                                        return false;
                                }
                                // Reached when Yes was chosen but the page turned out neither
                                // savable nor dirty after the update. The outer code then returns
                                // true.
                                break;
                        }
                    }
                    return true;

                // Save-and-new is not handled here and always reports failure, as does any other
                // action.
                case RecordActionType.SaveAndNew:
                default:
                    return false;
            }
        }


        #endregion

        #region Class and Form Level Vars

        /// <summary>
        /// Does nothing unless the editor was modified. Embedded pictures are first turned into
        /// links to stored image files, then one fixed string is replaced by the string that also
        /// begins each image link, and the RTF is converted to HTML, trimmed and stored.
        /// </summary>
        private void UpdateRecordFromForm()
        {
            if (rtfContent.Modified)
            {
                string S = rtfContent.Rtf;
                S = ConvertForDBFromRtf(S);
                S = S.Replace(A.W.A(51260), A.W.A(51281));
                string content = ConvertForDBFromHtml(S);
                _Page.SetContent(content.Trim());
            }
        }

        /// <summary>
        /// File drops are accepted, as copies, only in view mode and only for users with edit
        /// rights. Edit mode and other data are refused.
        /// </summary>
        private void WikiPageForm_DragEnter(object sender, DragEventArgs e)
        {
            if (_EditMode)
            {
                e.Effect = DragDropEffects.None;
                return;
            }
            if (_NoEditRights)
            {
                e.Effect = DragDropEffects.None;
                return;
            }

            if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                e.Effect = DragDropEffects.Copy;
                return;
            }
            e.Effect = DragDropEffects.None;
            return;
        }

        #endregion

        #region Toolbar
        /// <summary>
        /// Mirrors the caret's formatting in the toolbar. _NoEventHandlerActions suppresses the
        /// combo and button handlers while their values are set here, so syncing does not reformat
        /// text. With text selected and a single font, nothing changes.
        /// </summary>
        private void EnableDisableToolbarButtons()
        {
            _NoEventHandlerActions = true;
            // SelectionFont is null when the selection spans more than one font. All style buttons
            // are then cleared and both combos show no selection.
            if (rtfContent.SelectionFont != null)
            {
                if (rtfContent.SelectedText == "")
                {
                    //This is to show what the formatting will be when they start typing
                    // over insertion point

                    btnBold.Checked = rtfContent.SelectionFont.Bold;
                    btnItalic.Checked = rtfContent.SelectionFont.Italic;
                    btnUnderline.Checked = rtfContent.SelectionFont.Underline;
                    switch (rtfContent.SelectionAlignment)
                    {
                        case HorizontalAlignment.Left:
                            btnAlignLeft.Checked = true;
                            btnAlignCenter.Checked = false;
                            btnAlignRight.Checked = false;
                            break;
                        case HorizontalAlignment.Center:
                            btnAlignLeft.Checked = false;
                            btnAlignCenter.Checked = true;
                            btnAlignRight.Checked = false;
                            break;
                        case HorizontalAlignment.Right:
                            btnAlignLeft.Checked = false;
                            btnAlignCenter.Checked = false;
                            btnAlignRight.Checked = true;
                            break;
                        default:
                            btnAlignLeft.Checked = false;
                            btnAlignCenter.Checked = false;
                            btnAlignRight.Checked = false;
                            break;
                    }
                    btnBullets.Checked = rtfContent.SelectionBullet;
                    // The caret's font becomes the default that the font combo handlers pair with
                    // a new name or size.
                    _DefaultFontName = rtfContent.SelectionFont.Name;
                    _DefaultFontSize = rtfContent.SelectionFont.SizeInPoints;
                    cbFontName.SelectedItem = _DefaultFontName;
                    cbFontSize.SelectedItem = Convert.ToInt32(_DefaultFontSize);
                }
            }
            else
            {
                btnBold.Checked = false;
                btnItalic.Checked = false;
                btnUnderline.Checked = false;
                btnAlignLeft.Checked = false;
                btnAlignCenter.Checked = false;
                btnAlignRight.Checked = false;
                cbFontName.SelectedIndex = -1;
                cbFontSize.SelectedIndex = -1;
            }
            _NoEventHandlerActions = false;
        }
        /// <summary>
        /// Adds or removes one style bit per character so that mixed family and size are kept.
        /// Setting SelectionFont on the whole range would flatten them. For Arial 10 bold followed
        /// by Times 12, adding italic gives Arial 10 bold italic and Times 12 italic.
        /// </summary>
        private void SetControlFontStyle(FontStyle NewStyle, bool Addit)
        {
            //get only selected text
            //place into Hidden rich text box just to get selection
            rtfHidden.Rtf = rtfContent.SelectedRtf;

            // The scratch box holds only the selected fragment, so its text length is the number
            // of characters to restyle.
            int nPos = rtfHidden.Text.Length;
            int SelLength = rtfContent.SelectionLength;
            int SelStart = rtfContent.SelectionStart;

            for (int i = 0; i < nPos; i++)
            {
                rtfHidden.Select(i, 1);
                Font Selection = rtfHidden.SelectionFont;
                FontStyle FS = Selection.Style;

                if (Addit)
                {
                    FS |= NewStyle;
                }
                else
                {
                    FS &= ~NewStyle;
                }
                rtfHidden.SelectionFont = new Font(Selection.FontFamily, Selection.Size, FS);
            }
            // Select all text in the temporary Rich Text Box
            rtfHidden.Select(0, rtfHidden.Text.Length);
            // Writing the restyled fragment back replaces the selection and moves the caret.
            // Because the text length is unchanged, the original range can be reselected.
            rtfContent.SelectedRtf = rtfHidden.SelectedRtf;
            rtfContent.Select(SelStart, SelLength);
            rtfContent.Focus();

        }

        #region event handlers
        private void rtfContent_Enter(object sender, System.EventArgs e)
        {
            EnableDisableToolbarButtons();
        }

        private void rtfContent_SelectionChanged(object sender, System.EventArgs e)
        {
            EnableDisableToolbarButtons();
        }
        /// <summary>
        /// Skipped while the toolbar is being synced. The new Font has regular style, so bold,
        /// italic and underline in the selection are replaced along with the family.
        /// </summary>
        private void cbFontName_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (!_NoEventHandlerActions)
            {
                _DefaultFontName = Convert.ToString(cbFontName.SelectedItem);
                rtfContent.SelectionFont = new Font(_DefaultFontName, _DefaultFontSize);
            }
        }


        private void cbFontSize_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (_NoEventHandlerActions)
                return;

            // Items are integers, so 12 becomes "12" and then 12f. The new size pairs with the
            // cached font name.
            _DefaultFontSize = float.Parse(Convert.ToString(cbFontSize.SelectedItem));
            rtfContent.SelectionFont = new Font(_DefaultFontName, _DefaultFontSize);
        }

        /// <summary>
        /// CheckOnClick has already flipped Checked when Click fires, so Checked is the state the
        /// user asked for.
        /// </summary>
        private void btnBold_Click(object sender, System.EventArgs e)
        {
            if (!_NoEventHandlerActions)
            {
                if (btnBold.Checked)
                {
                    SetControlFontStyle(FontStyle.Bold, true);
                }
                else
                {
                    SetControlFontStyle(FontStyle.Bold, false);
                }
                // Syncs the button to the real result, since a mixed selection may not end up
                // fully bold. A selection of more than one font has no selection font, and the
                // button keeps the state the click gave it.
                if (rtfContent.SelectionFont != null)
                    btnBold.Checked = rtfContent.SelectionFont.Bold;
            }
        }

        /// <summary>
        /// Same flow as btnBold_Click, applied to the italic bit.
        /// </summary>
        private void btnItalic_Click(object sender, System.EventArgs e)
        {
            if (!_NoEventHandlerActions)
            {
                if (btnItalic.Checked)
                {
                    SetControlFontStyle(FontStyle.Italic, true);
                }
                else
                {
                    SetControlFontStyle(FontStyle.Italic, false);
                }
                if (rtfContent.SelectionFont != null)
                    btnItalic.Checked = rtfContent.SelectionFont.Italic;
            }
        }

        /// <summary>
        /// Same flow as btnBold_Click, applied to the underline bit.
        /// </summary>
        private void btnUnderline_Click(object sender, System.EventArgs e)
        {
            if (!_NoEventHandlerActions)
            {
                if (btnUnderline.Checked)
                {
                    SetControlFontStyle(FontStyle.Underline, true);
                }
                else
                {
                    SetControlFontStyle(FontStyle.Underline, false);
                }
                if (rtfContent.SelectionFont != null)
                    btnUnderline.Checked = rtfContent.SelectionFont.Underline;
            }
        }

        /// <summary>
        /// The dialog opens on the current selection colour. Cancelling leaves the colour
        /// unchanged.
        /// </summary>
        private void btnColor_Click(object sender, System.EventArgs e)
        {
            colorDialog.Color = rtfContent.SelectionColor;
            DialogResult R = colorDialog.ShowDialog();
            if (R == DialogResult.OK)
                rtfContent.SelectionColor = colorDialog.Color;
        }

        /// <summary>
        /// Alignment applies to the paragraphs in the selection. Resyncing afterwards keeps exactly
        /// one alignment button checked.
        /// </summary>
        private void btnAlignLeft_Click(object sender, System.EventArgs e)
        {
            rtfContent.SelectionAlignment = HorizontalAlignment.Left;
            EnableDisableToolbarButtons();
        }

        private void btnAlignCenter_Click(object sender, System.EventArgs e)
        {
            rtfContent.SelectionAlignment = HorizontalAlignment.Center;
            EnableDisableToolbarButtons();
        }

        private void btnAlignRight_Click(object sender, System.EventArgs e)
        {
            rtfContent.SelectionAlignment = HorizontalAlignment.Right;
            EnableDisableToolbarButtons();
        }

        /// <summary>
        /// Toggles bullets for the selected paragraphs, then resyncs the button state.
        /// </summary>
        private void btnBullets_Click(object sender, System.EventArgs e)
        {
            if (rtfContent.SelectionBullet)
                rtfContent.SelectionBullet = false;
            else
                rtfContent.SelectionBullet = true;
            EnableDisableToolbarButtons();
        }

        /// <summary>
        /// Sends a fixed key sequence to the control with focus, then resyncs the toolbar with the
        /// result.
        /// </summary>
        private void btnKeyCommand1_Click(object sender, System.EventArgs e)
        {
            SendKeys.Send(A.W.A(51304));
            EnableDisableToolbarButtons();
        }

        private void btnKeyCommand2_Click(object sender, System.EventArgs e)
        {
            SendKeys.Send(A.W.A(51317));
            EnableDisableToolbarButtons();
        }

        /// <summary>
        /// Checks the clipboard in order: bitmap, then RTF, then plain text, and pastes only the
        /// first match.
        /// </summary>
        private void btnPaste_Click(object sender, System.EventArgs e)
        {
            //check if image put into clipboard, if so, paste it
            IDataObject iData = Clipboard.GetDataObject();
            if (iData.GetDataPresent(DataFormats.Bitmap))
            {
                Image i = (Bitmap)Clipboard.GetDataObject().GetData(DataFormats.Bitmap);
                // The bitmap is stored as an attached image file before it is inserted. It is then
                // disposed because InsertImage has already copied it into the editor.
                Guid NewAttachedImageID = InsertBitmapToGridAndSetupRow(A.W.A(336),i);
                rtfContent.InsertImage(i);
                i.Dispose();
            }
            //otherwise paste as text or rich text
            else if (iData.GetDataPresent(DataFormats.Rtf))
            {
                // Rich text is loaded into the scratch box first, and the RTF read back from it
                // replaces the editor selection.
                rtfHidden.Rtf = (String)iData.GetData(DataFormats.Rtf);
                string s = rtfHidden.Rtf;
                rtfContent.SelectedRtf = s;
            }
            else if (iData.GetDataPresent(DataFormats.Text))
            {
                // Pasted text may contain link patterns, so link styling runs immediately.
                rtfContent.InsertTextAsRtf((String)iData.GetData(DataFormats.Text));
                _HandleLinks = true;
                FormatData();
            }
        }
        /// <summary>
        /// Insert an attached image into the grid and setup that new grids' row
        /// </summary>
        /// <param name="FullFilename"></param>
        /// <param name="i"></param>
        /// <returns>Attached image guid for link binding</returns>
        private Guid InsertBitmapToGridAndSetupRow(String FullFilename, Image i)
        {
            // Stores the picture as a PNG attached file of type EmbeddedWikiImage owned by this
            // page, saving at once, and returns the saved file's ID. It does not touch the grid or
            // _AttachedImages. At save, UploadAndCleanUp deletes embedded-image files whose IDs
            // are not in that map.
            AyaFile t = AyaFile.NewItem();
            t.RootObjectID = _Page.ID;
            t.RootObjectType = RootObjectTypes.WikiPage;
            if(String.IsNullOrEmpty(FullFilename))
            {
                t.Name = A.W.A(51336) + _NextAttachedImageNum.ToString()+ A.W.A(51347);
            }
            else
            {
                  // With a file name, the stored name is the base name plus a fixed suffix. For
                  // example, a path ending in logo.jpg gives "logo" plus the suffix.
                  t.Name = Path.GetFileNameWithoutExtension(FullFilename) + A.W.A(51347);
            }
             MemoryStream M = new MemoryStream();
             i.Save(M, System.Drawing.Imaging.ImageFormat.Png);
             t.FileType = AyaFileType.EmbeddedWikiImage;
             t.SetContent(M);
             t = (GARRATO.GarroNex.BLL.AyaFile)t.Save();
             M.Dispose();
             // Counts up from 10 for each stored image, so generated names differ within one form.
             _NextAttachedImageNum++;
             return t.ID;
        }
        /// <summary>
        /// Insert an attached image into the grid and setup that new rows
        /// </summary>
        /// <param name="i"></param>
        /// <returns>Attached image guid for link binding</returns>
        private Guid InsertImageFileToGrid(Image i)
        {
            // Same storage as InsertBitmapToGridAndSetupRow, but the name always comes from the
            // counter. ConvertForDBFromRtf uses it for pictures not yet in _AttachedImages.
            AyaFile t = AyaFile.NewItem();
            t.RootObjectID = _Page.ID;
            t.RootObjectType = RootObjectTypes.WikiPage;
            t.Name = A.W.A(51336) + _NextAttachedImageNum.ToString() + A.W.A(51347);
            MemoryStream M = new MemoryStream();
            i.Save(M, System.Drawing.Imaging.ImageFormat.Png);
            t.FileType = AyaFileType.EmbeddedWikiImage;
            t.SetContent(M);
            t = (GARRATO.GarroNex.BLL.AyaFile)t.Save();
            M.Dispose();
            _NextAttachedImageNum++;
            return t.ID;
        }
        /// <summary>
        /// Converts the page's stored HTML to RTF, keeping images, then passes the result through
        /// FormatRtf before it is loaded into the editor.
        /// </summary>
        private string FormatContentFromDBForView()
        {
            SautinSoft.HtmlToRtf.Converter c = new SautinSoft.HtmlToRtf.Converter();

            c.Serial = A.W.A(51356);
            c.OutputTextFormat = SautinSoft.HtmlToRtf.eOutputTextFormat.Rtf;
            c.PreserveImages = true;
            string Out = c.ConvertString(_Page.GetContentAsString);
            return FormatRtf(Out);

        }

        /// <summary>
        /// Convert from RTF to HTML format
        /// </summary>
        /// <param name="RTFToConvert"></param>
        /// <returns>Content for DB as HTML</returns>
        private string ConvertForDBFromHtml(string RTFToConvert)
        {

            // Despite the name, the input is RTF and the output is HTML 4.01. It is the last step
            // of UpdateRecordFromForm.
            SautinSoft.RtfToHtml.Converter conv = new SautinSoft.RtfToHtml.Converter();

            conv.Serial = A.W.A(51379);
            conv.OutputFormat = SautinSoft.RtfToHtml.eOutputFormat.HTML_401;

            return conv.ConvertString(RTFToConvert);

        }
        /// <summary>
        /// Replace embedded images in RTF with links to attached image files
        /// </summary>
        /// <param name="rtfIn"></param>
        /// <returns></returns>
        private string ConvertForDBFromRtf(string rtfIn)
        {
            // The converter runs only to extract the embedded pictures into Images. Its text
            // output is not used.
            SautinSoft.RtfToHtml.Converter c = new SautinSoft.RtfToHtml.Converter();

            c.Serial = A.W.A(51379);
            c.OutputFormat = SautinSoft.RtfToHtml.eOutputFormat.XHTML_10;
            c.ImageStyle.PreserveImages = true;
            c.ImageStyle.ImagesFormat = SautinSoft.RtfToHtml.eImageFormat.Jpeg;
            c.ImageStyle.IncludeImageInHtml = false;

            //run the converter only to extract the embedded images
            System.Collections.ArrayList Images = new System.Collections.ArrayList();
            string rtfout = c.ConvertString(rtfIn, Images);
            List<int> ImageCodes = new List<int>();


            //parse to find out what image codes the embedded images in the RTF have and copy that order into a list
            int i = 0;
            
            // Each regex match over the raw RTF is assumed to line up with Images at the same
            // index i. A new picture at match i takes its bitmap from Images[i].
            System.Text.RegularExpressions.MatchCollection Matches = AyaBizUtils.rxRtfPics.Matches(rtfIn);
           System.Guid currentAttachedImageGuid = System.Guid.Empty;
            StringBuilder WorkingString = new StringBuilder();
            int curStringPos = 0;
            foreach (System.Text.RegularExpressions.Match m in Matches)
            {
                // The key is the hash of the picture's RTF text with one fixed substring removed.
                // Identical picture data therefore gives the same key, and a picture used twice
                // maps to one stored file.
                int CurrentAttachedImageHashCode = m.Value.Replace(A.W.A(335), "").GetHashCode();
                if (!ImageCodes.Contains(CurrentAttachedImageHashCode))
                    ImageCodes.Add(CurrentAttachedImageHashCode);
                //Does the image exist in the AttachedImages list?
                //Yes? use existing guid
                if (_AttachedImages.ContainsKey(CurrentAttachedImageHashCode))
                {
                    currentAttachedImageGuid = _AttachedImages[CurrentAttachedImageHashCode];
                }
                //No? Create and add a hashcode key/guid value pair associated with the 
                //hashcode of the image so that  can be reused if its used again
                else
                {
                    // Only a picture not yet in the map gets a new stored file. Its ID is recorded
                    // so later matches and later saves reuse it.
                    Image img = ((SautinImage)Images[i]).Img;
                    currentAttachedImageGuid = InsertImageFileToGrid(img);
                    _AttachedImages.Add(CurrentAttachedImageHashCode, currentAttachedImageGuid);
                }

                // Copies the RTF between the previous match and this one, then writes a link
                // carrying the file's GUID in place of the picture.
                WorkingString.Append(rtfIn.Substring(curStringPos, m.Index - curStringPos));
                //Append link to the attached image to output string
                 WorkingString.Append(A.W.A(51281) +currentAttachedImageGuid.ToString() + A.W.A(51402));
                // Resumes one character past the end of the match. For a match at 100 with length
                // 50, copying resumes at 151.
                curStringPos = m.Index + m.Length +1;
                i++;
            }

            // Appends any text after the last picture. With no matches, the whole input is copied
            // unchanged.
            if(curStringPos<rtfIn.Length)
                WorkingString.Append(rtfIn.Substring(curStringPos));

            //go thru _AttachedImages list and remove any keypairs where the image hashcodes are NOT in the list and delete the attached file
            List<int>RemoveList = new List<int>();
            // Any mapped picture whose key no longer appears in the content has its stored file
            // deleted. Keys are collected first and removed in a second loop, because a Dictionary
            // cannot be changed while it is being enumerated.
            foreach (KeyValuePair<int,Guid> item in _AttachedImages)
            {
                if(!ImageCodes.Contains(item.Key))
                {
                    GARRATO.GarroNex.BLL.AyaFile.DeleteItem(item.Value);
                    RemoveList.Add(item.Key);
                }

            }
            //now remove those extra entries from the AttachedImages list
            foreach(int i2 in RemoveList)
            {
                bool removed = _AttachedImages.Remove(i2);
            }

            return WorkingString.ToString();
        }

        /// <summary>
        /// The dialog is reconfigured on every use. FilterIndex is 1-based, so 4 preselects the
        /// fourth filter entry.
        /// </summary>
        private void btnInsertImage_Click(object sender, System.EventArgs e)
        {
            openFileDialog.Multiselect = false;
            openFileDialog.Title=A.W.A(31114);
            openFileDialog.Filter = A.W.A(51466);
            openFileDialog.FilterIndex = 4;
            openFileDialog.FileName = A.W.A(51636);
            DialogResult R = openFileDialog.ShowDialog();
            if (R != DialogResult.OK)
                return;
            if (openFileDialog.FileName == "")
                return;

            // Any failure in loading or storing the file is shown to the user as a message box,
            // and the editor is left unchanged.
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                string FileName = openFileDialog.FileName;
                Image i = Image.FromFile(FileName);
                // The chosen file's name becomes the stored name, as described in
                // InsertBitmapToGridAndSetupRow.
                Guid NewAttachedImageID = InsertBitmapToGridAndSetupRow(FileName, i);
                rtfContent.InsertImage(i);
                i.Dispose();
            }
            catch (Exception anx)
            {
                DialogResult R2 = MessageBox.Show(anx.Message);
            }
        }

        #endregion
        #endregion



        /// <summary>
        /// Runs after each successful save. It fetches the page's files and deletes every
        /// EmbeddedWikiImage file whose ID is not a value in _AttachedImages. Ordinary attachments
        /// are kept.
        /// </summary>
        private void UploadAndCleanUp()
        {
            //clean up leftover attached images that were created but not
            //used and should be removed from db

            GARRATO.GarroNex.BLL.AyaFileList L = GARRATO.GarroNex.BLL.AyaFileList.GetList(_Page.ID);
            foreach (GARRATO.GarroNex.BLL.AyaFileList.AyaFileListInfo item in L)
            {
                if (item.FileType == AyaFileType.EmbeddedWikiImage)
                    if (!_AttachedImages.ContainsValue(item.LT_O_AyaFile.Value))
                        GARRATO.GarroNex.BLL.AyaFile.DeleteItem(item.LT_O_AyaFile.Value);
            }
        }
        /// <summary>
        /// Returns the distinct hash codes of every picture match in the current editor RTF, in
        /// first-seen order. The whole match text is hashed, with no substring removed.
        /// </summary>
        private List<int> GetImageCodesFromFields()
        {
            List<Int32> ImageCodes = new List<int>();
            System.Text.RegularExpressions.MatchCollection Matches = AyaBizUtils.rxRtfPics.Matches(rtfContent.Rtf);
            foreach (System.Text.RegularExpressions.Match m in Matches)
            {
                int i = m.Value.GetHashCode();
                if (!ImageCodes.Contains(i))
                    ImageCodes.Add(i);
            }
            return ImageCodes;
        }


        /// <summary>
        /// Does work only when _HandleLinks is set, and clears it first so each request runs once.
        /// The user's selection and scroll position are saved around the restyling and restored
        /// afterwards.
        /// </summary>
        private void FormatData()
        {
            //acts on all links found in the text when the format flag is set

            if (!_HandleLinks)
                return;
            _HandleLinks = false;

            int pos = rtfContent.SelectionStart;
            int len = rtfContent.SelectionLength;

            //Save position and length and scroll pos
            Point p = rtfContent.ScrollPos;

            // Matches are taken from a snapshot of the text. In view mode a replaced link changes
            // the text length, so the record links are walked from the last to the first, which
            // leaves the indexes of those still to come in line with the control.
            string s = rtfContent.Text;
            // Suppresses repainting while selections move around for styling. EndUpdate and
            // Invalidate below repaint once.
            rtfContent.BeginUpdate();

            MatchCollection m = null;
            m = AyaBizUtils.rxAyaWOLinks.Matches(s);

            // Work order links are only styled in place and do not change the text, so walking
            // them forward keeps their indexes valid.
            foreach (Match ma in m)
            {
                rtfContent.Select(ma.Index, ma.Length);
                rtfContent.SetSelectionLink(true);
            }

            m = AyaBizUtils.rxAyaLinks.Matches(s);
            for (int i = m.Count - 1; i >= 0; i--)
            {
                Match ma = m[i];
                // In view mode each record link is replaced by the record's name as a link to the
                // same target. If parsing or the name lookup fails, the raw text is styled as a
                // link instead. Edit mode always keeps the raw text.
                if (!_EditMode)
                {
                    //need to strip the aya links and replace with a readable description of the URL
                    try
                    {
                        TypeAndID tid = TypeAndID.ParseAyaURL(ma.Value);
                        String realname = NameFetcher.GetItem(tid).RecordName;
                        rtfContent.Select(ma.Index, ma.Length);
                        rtfContent.SelectedText = "";   //delete old link, sadly it's the only way
                        //insert name link
                        rtfContent.InsertLink(realname, ma.Value);

                    }
                    catch
                    {
                        //something went wrong parsing the url/id/record name fetch etc
                        //just do as is
                        rtfContent.Select(ma.Index, ma.Length);
                        rtfContent.SetSelectionLink(true);
                    }
                }
                else
                {
                    rtfContent.Select(ma.Index, ma.Length);
                    rtfContent.SetSelectionLink(true);
                }
            }
            // In view mode, replacing links can change text length, so the restored range may not
            // cover exactly the same characters.
            rtfContent.Select(pos, len);

            rtfContent.ScrollPos = p;
            rtfContent.EndUpdate();
            rtfContent.Invalidate();
        }
        /// <summary>
        /// Edit mode only. It marks links for restyling and restarts the three-second quiet period
        /// that Application_Idle waits for.
        /// </summary>
        private void rtfContent_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (!_EditMode)
                return;
            _HandleLinks = true;


            _LastSampleTime = DateTime.Now;
        }

        #region Print
        /// <summary>
        /// Resets the position so every print or preview starts at the first character.
        /// </summary>
        private void printDocument_BeginPrint(object sender, System.Drawing.Printing.PrintEventArgs e)
        {
            _CurCharPos = 0;
        }

        private void printDocument_PrintPage(object sender, System.Drawing.Printing.PrintPageEventArgs e)
        {
            // Print returns the index of the first character that did not fit. With 5000
            // characters and 2200 fitting on page one, it returns 2200 and another page is
            // requested.
            _CurCharPos = rtfContent.Print(_CurCharPos, rtfContent.TextLength, e);

            // Check for more pages

            if (_CurCharPos < rtfContent.TextLength)
            {
                e.HasMorePages = true;
            }
            else
            {
                e.HasMorePages = false;
            }
        }
        #endregion

        /// <summary>
        /// Launch link or if aya link open the linked record
        /// </summary>
        private void rtfContent_LinkClicked(object sender, System.Windows.Forms.LinkClickedEventArgs e)
        {

            // Record links open the parsed record, or do nothing when parsing gives null. Work
            // order links are looked up next. Any other link is opened as a web link.
            if (AyaBizUtils.rxAyaLinks.IsMatch(e.LinkText))
            {
                //open record or error
                Cursor.Current = Cursors.WaitCursor;
                TypeAndID tid = TypeAndID.ParseAyaURL(AyaBizUtils.rxAyaLinks.Match(e.LinkText).Value);
                if (tid != null)
                {
                    Util.EditRecord(tid);
                }
                return;
            }

            if (AyaBizUtils.rxAyaWOLinks.IsMatch(e.LinkText))
            {
                Match m = AyaBizUtils.rxAyaWOLinks.Match(e.LinkText);
                Cursor.Current = Cursors.WaitCursor;
                Guid guid = Guid.Empty;
                String WOLabel = Util._ControlText.GetLocalizedText(A.W.A(36365));
                WorkorderTypes WOtype = WorkorderTypes.Service;
                // Group 1 selects the work order type, with service as the default. Group 2 is the
                // number, which is turned into an internal ID.
                String WOURLMarker = m.Groups[1].Value.ToLowerInvariant();
                if (WOURLMarker == A.W.A(51647))
                {
                    WOtype = WorkorderTypes.Quote;
                    WOLabel = Util._ControlText.GetLocalizedText(A.W.A(36467));
                }
                else if (WOURLMarker == A.W.A(51660))
                {
                    WOtype = WorkorderTypes.PreventiveMaintenance;
                    WOLabel = Util._ControlText.GetLocalizedText(A.W.A(36402));
                }

                guid = WorkorderInternalIDFetcher.GetItem(m.Groups[2].Value, WOtype);
                if (guid != Guid.Empty)
                {
                    // The work order opens only when it exists and lies in the user's region.
                    // Otherwise the same not-found message is shown.
                    if (AyaBizUtils.InYourRegion(ObjectRegionIDFetcher.ObjectRegion(new TypeAndID(RootObjectTypes.Workorder, guid))))
                    {
                        Util.EditRecord(RootObjectTypes.Workorder, guid);
                        return;
                    }
                }

                //If there was an error or the searched for URL digit
                //wasn't found as a WO then report the error.
                MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText(A.W.A(51667)), m.Groups[2].Value), WOLabel, MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            else
            {
                //open web page
                try
                {
                    Uri webLink;
                    if (TryGetWebLink(e.LinkText, out webLink))
                    {
                        // Only links that TryGetWebLink accepts are launched. Any failure to start
                        // the process is ignored.
                        System.Diagnostics.Process p = System.Diagnostics.Process.Start(webLink.AbsoluteUri);
                    }
                }
                catch
                {
                    //sink exceptions here
                }
            }
        }

        private static bool TryGetWebLink(string linkText, out Uri uri)
        {
            string text = linkText == null ? "" : linkText.Trim();
            if (text.StartsWith("www.", StringComparison.OrdinalIgnoreCase))
                text = Uri.UriSchemeHttp + Uri.SchemeDelimiter + text;
            if (!Uri.TryCreate(text, UriKind.Absolute, out uri))
                return false;
            return uri.Scheme == Uri.UriSchemeHttp || uri.Scheme == Uri.UriSchemeHttps
                || uri.Scheme == Uri.UriSchemeFtp || uri.Scheme == Uri.UriSchemeMailto;
        }

        private void InsertLink_Click(object sender, System.EventArgs e)
        {
            // Inserts a fixed display text and target as a link at the caret.
            rtfContent.InsertLink(A.W.A(51730), A.W.A(51789));
        }


        /// <summary>
        /// Starts true so the first FormatData call after loading acts. Key presses, pasted text
        /// and loading the page set it again.
        /// </summary>
        private bool _HandleLinks = true;
        /// <summary>
        /// Time of the last key press or idle formatting run, used by the three-second throttle.
        /// </summary>
        private DateTime _LastSampleTime = DateTime.Now;
        /// <summary>
        /// True only while EnableDisableToolbarButtons sets control values, so the handlers ignore
        /// the changes it causes.
        /// </summary>
        private bool _NoEventHandlerActions = false;

        private int _CurCharPos;       // Print control. Keeps track of 
        // the character that is
        // to be printed next.

        //Numbering for attached image names so they are unique
        private int _NextAttachedImageNum = 10;

        /// <summary>
        /// Set through WikiPageToEdit, and replaced with the returned object by SaveOnly.
        /// </summary>
        private GARRATO.GarroNex.BLL.WikiPage _Page;
        /// <summary>
        /// The constructor overwrites this. Edit mode enables the format strip, the idle link
        /// polling and the save prompt on closing.
        /// </summary>
        private bool _EditMode = true;
        private bool _ChangesMade = false;

        /// <summary>
        /// Starts true and is recomputed in the page setter. View mode always forces it back to
        /// true.
        /// </summary>
        private bool _ReadOnly = true;

        /// <summary>
        /// Computed once when the form is constructed. A right below 3 means no delete column, no
        /// attachment deletes and no drops.
        /// </summary>
        private bool _NoEditRights = (AyaBizUtils.Right(A.W.A(50943)) < 3);


        /// <summary>
        /// Paired with _DefaultFontSize when a new font name or size is chosen. The caret's font
        /// replaces it whenever the toolbar is synced.
        /// </summary>
        private string _DefaultFontName = A.W.A(51882);
        /// <summary>
        /// Size in points used with the font combo until the caret's font replaces it.
        /// </summary>
        private float _DefaultFontSize = 10;

        /// <summary>
        /// used for toggling close notification
        /// </summary>
        private bool _PreviouslyClosedWithoutQuestion = false;

        /// <summary>
        /// Attached images keyed by hashvalue and guid value of ayafile created
        /// </summary>
        private Dictionary<int , Guid> _AttachedImages;
    }
}
