/*
 * Shows the installed license text in a read-only multiline editor and offers three toolbar
 * commands: installing a key from the clipboard, opening a key-fetch dialog, and erasing the
 * database. The constructor records license-only mode before the controls are built, and Load then
 * fills the text and hides the erase command in that mode. All commands go through one ToolClick
 * handler keyed by tool key, and each first requires Lite mode or an administrator user. A
 * confirmed erase, a failed insert and a successful install all exit the application.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Infragistics.Win;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinToolbars;
using System.Resources;
using GARRATO.GarroNex.BLL;
using Microsoft.Win32;
using System.Security.Permissions;
using GarroNex.PlugIn;
using System.Collections.Generic;
using System.Security.Cryptography;
using Infragistics;
using System.Text.RegularExpressions;

namespace GarroNex
{
    public class GlobalxForm : System.Windows.Forms.Form
    {

        /// <summary>
        /// Set once in the constructor and read only in Load, where it hides the erase command.
        /// </summary>
        bool _licenseOnlyMode = false;//true when garronex is run to do a license install, no other resources should be initialized in this mode
        #region Windows Form Designer generated code
        public GlobalxForm(bool licenseonlymode = false)
        {
			
			
			//This call is required by the Windows Form Designer.
            _licenseOnlyMode = licenseonlymode;
			InitializeComponent();
				
			
			//Add any constructor code after InitializeComponent call
		}

		//Form overrides dispose to clean up the component list.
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
		
		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;
		
		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		private UltraTextEditor txtLicenseControl;
		private UltraToolbarsManager utmMain;
		private UltraToolbarsDockArea _0_Toolbars_Dock_Area_Left;
		private UltraToolbarsDockArea _0_Toolbars_Dock_Area_Right;
		private UltraToolbarsDockArea _0_Toolbars_Dock_Area_Top;
		private UltraToolbarsDockArea _0_Toolbars_Dock_Area_Bottom;
		/// <summary>
		/// The tool keys created here are the same strings that Load looks up and utmMain_ToolClick
		/// switches on, so renaming a key means changing all three places.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.UltraWinToolbars.UltraToolbar utbMain = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Main");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnFetchKey");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnPaste");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mnuAdminErase");
			Infragistics.Win.UltraWinToolbars.ButtonTool btnPaste = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnPaste");
			Infragistics.Win.UltraWinToolbars.ButtonTool mnuAdminErase = new Infragistics.Win.UltraWinToolbars.ButtonTool("mnuAdminErase");
			Infragistics.Win.UltraWinToolbars.ButtonTool btnFetchKey = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnFetchKey");
			this.txtLicenseControl = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.utmMain = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this._0_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._0_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._0_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._0_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			((System.ComponentModel.ISupportInitialize)(this.txtLicenseControl)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.utmMain)).BeginInit();
			this.SuspendLayout();
			// 
			// txtLicenseControl
			// 
			this.txtLicenseControl.AcceptsReturn = true;
			this.txtLicenseControl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.txtLicenseControl.Location = new System.Drawing.Point(0, 26);
			this.txtLicenseControl.Multiline = true;
			this.txtLicenseControl.Name = "txtLicenseControl";
			this.txtLicenseControl.ReadOnly = true;
			this.txtLicenseControl.Size = new System.Drawing.Size(628, 417);
			this.txtLicenseControl.TabIndex = 128;
			// 
			// utmMain
			// 
			this.utmMain.DesignerFlags = 1;
			this.utmMain.DockWithinContainer = this;
			this.utmMain.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			this.utmMain.ShowFullMenusDelay = 500;
			utbMain.DockedColumn = 0;
			utbMain.DockedRow = 0;
			utbMain.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3});
			utbMain.Text = "Main";
			this.utmMain.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            utbMain});
			this.utmMain.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			this.utmMain.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			this.utmMain.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			btnPaste.SharedPropsInternal.Caption = "btnPaste";
			btnPaste.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			mnuAdminErase.SharedPropsInternal.Caption = "mnuAdminErase";
			mnuAdminErase.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			btnFetchKey.SharedPropsInternal.Caption = "btnFetchKey";
			btnFetchKey.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			this.utmMain.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            btnPaste,
            mnuAdminErase,
            btnFetchKey});
			this.utmMain.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.utmMain_ToolClick);
			// 
			// _0_Toolbars_Dock_Area_Left
			// 
			this._0_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._0_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
			this._0_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._0_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
			this._0_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 26);
			this._0_Toolbars_Dock_Area_Left.Name = "_0_Toolbars_Dock_Area_Left";
			this._0_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 417);
			this._0_Toolbars_Dock_Area_Left.ToolbarsManager = this.utmMain;
			// 
			// _0_Toolbars_Dock_Area_Right
			// 
			this._0_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._0_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
			this._0_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._0_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
			this._0_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(628, 26);
			this._0_Toolbars_Dock_Area_Right.Name = "_0_Toolbars_Dock_Area_Right";
			this._0_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 417);
			this._0_Toolbars_Dock_Area_Right.ToolbarsManager = this.utmMain;
			// 
			// _0_Toolbars_Dock_Area_Top
			// 
			this._0_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._0_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
			this._0_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._0_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
			this._0_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
			this._0_Toolbars_Dock_Area_Top.Name = "_0_Toolbars_Dock_Area_Top";
			this._0_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(628, 26);
			this._0_Toolbars_Dock_Area_Top.ToolbarsManager = this.utmMain;
			// 
			// _0_Toolbars_Dock_Area_Bottom
			// 
			this._0_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._0_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
			this._0_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._0_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._0_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 443);
			this._0_Toolbars_Dock_Area_Bottom.Name = "_0_Toolbars_Dock_Area_Bottom";
			this._0_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(628, 0);
			this._0_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.utmMain;
			// 
			// GlobalxForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(628, 443);
			this.Controls.Add(this.txtLicenseControl);
			this.Controls.Add(this._0_Toolbars_Dock_Area_Left);
			this.Controls.Add(this._0_Toolbars_Dock_Area_Right);
			this.Controls.Add(this._0_Toolbars_Dock_Area_Bottom);
			this.Controls.Add(this._0_Toolbars_Dock_Area_Top);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "GlobalxForm";
			this.Load += new System.EventHandler(this.GlobalxForm_Load);
			((System.ComponentModel.ISupportInitialize)(this.txtLicenseControl)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.utmMain)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

        private void GlobalxForm_Load(object sender, System.EventArgs e)
		{
            this.Icon = global::GarroNex.Properties.Resources.GarroNex5;

            Util.Localize(this);

            // The same View call runs again after a successful install, so the editor shows the
            // new license before the application exits.
            this.txtLicenseControl.Text = GARRATO.GarroNex.BLL.AyaBizUtils.View();
            // Hiding through SharedProps hides the tool in every place it appears, including the
            // Main toolbar instance.
            if (_licenseOnlyMode)
                utmMain.Tools["mnuAdminErase"].SharedProps.Visible = false;
		}

		private void utmMain_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			switch(e.Tool.Key)
			{
                case "mnuAdminErase":
                    if (GARRATO.GarroNex.BLL.AyaBizUtils.Trial)
                    {
                        DialogResult result = MessageBox.Show("<message: trial database erase warning>");
                    }
                    // This gate passes when the edition is Lite or the user is an administrator;
                    // otherwise the user is prompted and nothing else happens. The other two
                    // commands use the same gate.
                    if (!GARRATO.GarroNex.BLL.AyaBizUtils.Lite && !GARRATO.GarroNex.BLL.User.IsAdmin)
                    {
                        Util.PromptAdministratorOnly();
                        return;
                    }
                    // Two separate confirmations are needed, and any answer other than Yes to
                    // either one cancels before anything is erased.
                    DialogResult result1 = Util.PromptYesNoFromLocaleKey("MsgClearNew1");
                    if (result1 != DialogResult.Yes)
                        return;
                    result1 = Util.PromptYesNoFromLocaleKey("MsgClearNew2");
                    if (result1 != DialogResult.Yes)
                        return;
                    {
                        // The cursor is not reset afterwards because the application exits right
                        // after the erase.
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                        GARRATO.GarroNex.BLL.DBManager.EraseDatabase("utilclearnewonly");
                        System.Windows.Forms.Application.Exit();
	                }
                    break;
                case "btnPaste":
                    if (!GARRATO.GarroNex.BLL.AyaBizUtils.Lite && !GARRATO.GarroNex.BLL.User.IsAdmin)
                    {
                        Util.PromptAdministratorOnly();
                        return;
                    }
                    // Non-text clipboard content is rejected with the same invalid-key prompt used
                    // for unrecognised text.
                    if (!Clipboard.GetDataObject().GetDataPresent(typeof(string)))
                    {
                        Util.PromptWithIconOKOnlyFromLocaleKey("<locale key: invalid license key>", MessageBoxIcon.Hand);
                        return;
                    }
                    {
                        string keyText = (string)Clipboard.GetDataObject().GetData(typeof(string));
                        // Keys count as single-user unless the network marker appears anywhere in
                        // the text.
                        string keyType = "<single user key type>";
                        if (keyText.Contains("<network key type>"))
                            keyType = "<network key type>";
                        bool isLegacyKey = keyText.Contains("<legacy key header>");
                        bool isBlockKey = keyText.Contains("<key block start>");
                        // The text must carry either the legacy header or the block start marker.
                        // When both are present, the block branch below is used.
                        if (!isLegacyKey && !isBlockKey)
                        {
                            Util.PromptWithIconOKOnlyFromLocaleKey("<locale key: invalid license key>", MessageBoxIcon.Hand);
                            return;
                        }

                        bool isTrialKey = false;
                        int scheduleableUsers = 0;
                        if (isBlockKey)
                        {
                            // The block between the start and end markers is trimmed, rewritten by
                            // the regex and lowercased, which is why the trial marker and the
                            // users field start marker are lowercased before they are compared.
                            string keyBlock = Regex.Replace(GARRATO.GarroNex.BLL.AyaBizUtils.ExtractString(keyText, "<key block start>", "<key block end>").Trim(), "<key block pattern>", "<key block replacement>").ToLowerInvariant();
                            if (keyBlock.Contains("<trial marker>".ToLowerInvariant()))
                                isTrialKey = true;
                            // int.Parse throws if the extracted users field is not a whole number,
                            // and nothing here catches it.
                            scheduleableUsers = int.Parse(GARRATO.GarroNex.BLL.AyaBizUtils.ExtractString(keyBlock, "<users field start>".ToLowerInvariant(), "<users field end>"));
                        }
                        else
                        {
                            isTrialKey = keyText.Contains("<legacy trial marker>");
                            scheduleableUsers = int.Parse(GARRATO.GarroNex.BLL.AyaBizUtils.ExtractString(keyText, "<legacy users field start>", "<legacy users field end>"));
                        }

                        // A trial key is refused outright when a trial was requested.
                        if (GARRATO.GarroNex.BLL.AyaBizUtils.RequestedTrial && isTrialKey)
                        {
                            MessageBox.Show("<message: trial key not accepted>", "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                            return;
                        }

                        // Network keys skip this check. Only single-user keys need the single-user
                        // connection setting.
                        if (keyType == "<single user key type>" && !GARRATO.GarroNex.BLL.AyaBizUtils.GarroNexConnectionSetting.SingleUserConnection)
                        {
                            MessageBox.Show("<message: single user key needs single user connection>", "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                            return;
                        }

                        // This asks for confirmation only when the current license is not a trial
                        // and allows more scheduleable users than the new key. For example, a
                        // current 10 against a key's 5 shows OK/Cancel, and Cancel stops the
                        // install, while 10 against 10 goes ahead without asking.
                        if (!GARRATO.GarroNex.BLL.AyaBizUtils.Trial && GARRATO.GarroNex.BLL.AyaBizUtils.ScheduleableUsers > scheduleableUsers)
                        {
                            if (MessageBox.Show("<message: key has fewer scheduleable users than current license>", "", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) != DialogResult.OK)
                                return;
                        }

                        // A false result means the key was not stored; the user is told and the
                        // application exits.
                        if (!GARRATO.GarroNex.BLL.AyaBizUtils.Insert(keyText))
                        {
                            Util.PromptWithIconOKOnlyFromLocaleKey("<locale key: license key not installed>", MessageBoxIcon.Hand);
                            System.Windows.Forms.Application.Exit();
                            return;
                        }

                        this.txtLicenseControl.Text = GARRATO.GarroNex.BLL.AyaBizUtils.View();
                        Util.PromptWithIconOKOnlyFromLocaleKey("<locale key: license key installed>", MessageBoxIcon.Asterisk);
                        System.Windows.Forms.Application.Exit();
                    }
                    break;
                case "btnFetchKey":
                    if ((!GARRATO.GarroNex.BLL.AyaBizUtils.Lite && !GARRATO.GarroNex.BLL.User.IsAdmin))
                    {
                        Util.PromptAdministratorOnly();
                        return;
                    }
		        {
		            GlobalFetchKey fk = new GlobalFetchKey();
		            // The dialog is shown modally and its result is not used.
		            fk.ShowDialog();
		        }
		        break;
		}
		}

	}
}
