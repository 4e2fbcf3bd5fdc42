/*
 * Sets a user's login and password. The caller assigns UserToChangePassword, and the form writes
 * to that object only when the toolbar's login button is clicked. Loading restores the saved
 * layout, localizes the captions, puts the user's display name in front of the title and starts
 * polling on Application.Idle; closing stops the polling and saves the layout. The polling enables
 * the login button only while its input rule holds. ToolClick handles the two toolbar buttons by
 * key and sets DialogResult before closing.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinExplorerBar;
using GARRATO.WinForm.Controls;
using GARRATO.GarroNex.BLL;
using GARRATO.Profile;

namespace GarroNex
{
	/// <summary>
	/// Summary description for UserInfoChangePassword.
	/// </summary>
	public class UserInfoChangePassword : System.Windows.Forms.Form
	{
		/// <summary>
		/// Holds the two button tools, and the toolbar refers to them by key, which is why OnIdle
		/// and ToolClick look them up by the same strings.
		/// </summary>
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager _tools;
		private System.Windows.Forms.Panel panel1;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _dockTop;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _dockBottom;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _dockLeft;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _dockRight;
		private Infragistics.Win.Misc.UltraLabel uLConfirmCaption;
		/// <summary>
		/// Set through UserToChangePassword before load; Load reads its name, and the login button
		/// writes Login and Password to it.
		/// </summary>
		private GARRATO.GarroNex.BLL.User user;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor _confirmPassword;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor _newPassword;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor _login;
		private Infragistics.Win.Misc.UltraLabel uLNewPassword;
		private Infragistics.Win.Misc.UltraLabel uLConfirmPassword;
		private System.ComponentModel.IContainer components;
		public UserInfoChangePassword()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// disposing is false when this runs from the finalizer, and there the managed
			// components must not be touched.
			if( disposing )
			{
				if (components != null) 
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
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar(@"ToolbarsManager");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool(@"UC_Login");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool(@"UC_Cancel");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool(@"UC_Cancel");
			Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool(@"UC_Login");
			Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
			this._tools = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this.panel1 = new System.Windows.Forms.Panel();
			this._newPassword = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.uLNewPassword = new Infragistics.Win.Misc.UltraLabel();
			this._confirmPassword = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.uLConfirmCaption = new Infragistics.Win.Misc.UltraLabel();
			this._login = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.uLConfirmPassword = new Infragistics.Win.Misc.UltraLabel();
			this._dockTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._dockBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._dockLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._dockRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			((System.ComponentModel.ISupportInitialize)(this._tools)).BeginInit();
			this.panel1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._newPassword)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._confirmPassword)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._login)).BeginInit();
			this.SuspendLayout();
			// 
			// _tools
			// 
			this._tools.DesignerFlags = 1;
			this._tools.DockWithinContainer = this;
			this._tools.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			this._tools.ShowFullMenusDelay = 500;
			ultraToolbar1.DockedColumn = 0;
			ultraToolbar1.DockedRow = 0;
			ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																										  buttonTool4,
																										  buttonTool6});
			ultraToolbar1.Text = "Tools";
			this._tools.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
																								   ultraToolbar1});
			this._tools.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			appearance6.Image = global::A.B.Cancel32;
			buttonTool8.SharedPropsInternal.AppearancesLarge.Appearance = appearance6;
			appearance8.Image = global::A.B.Cancel16;
			buttonTool8.SharedPropsInternal.AppearancesSmall.Appearance = appearance8;
			buttonTool8.SharedPropsInternal.Caption = "UC_Cancel";
			appearance10.Image = global::A.B.OK32;
			buttonTool10.SharedPropsInternal.AppearancesLarge.Appearance = appearance10;
			appearance12.Image = global::A.B.OK16;
			buttonTool10.SharedPropsInternal.AppearancesSmall.Appearance = appearance12;
			buttonTool10.SharedPropsInternal.Caption = "UC_Login";
			this._tools.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																							buttonTool8,
																							buttonTool10});
			this._tools.UseLargeImagesOnToolbar = true;
			this._tools.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this._Tools_ToolClick);
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this._newPassword);
			this.panel1.Controls.Add(this.uLNewPassword);
			this.panel1.Controls.Add(this._confirmPassword);
			this.panel1.Controls.Add(this.uLConfirmCaption);
			this.panel1.Controls.Add(this._login);
			this.panel1.Controls.Add(this.uLConfirmPassword);
			this.panel1.Cursor = System.Windows.Forms.Cursors.Default;
			this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panel1.Location = new System.Drawing.Point(0, 43);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(360, 201);
			this.panel1.TabIndex = 0;
			// 
			// _newPassword
			// 
			this._newPassword.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this._newPassword.Location = new System.Drawing.Point(3, 138);
			this._newPassword.Name = "_newPassword";
			this._newPassword.PasswordChar = '*';
			this._newPassword.Size = new System.Drawing.Size(355, 24);
			this._newPassword.TabIndex = 97;
			// 
			// uLNewPassword
			// 
			this.uLNewPassword.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
			this.uLNewPassword.Location = new System.Drawing.Point(0, 120);
			this.uLNewPassword.Name = "uLNewPassword";
			this.uLNewPassword.Size = new System.Drawing.Size(346, 18);
			this.uLNewPassword.TabIndex = 98;
			this.uLNewPassword.Tag = "";
			this.uLNewPassword.Text = "UC_NPW";
			this.uLNewPassword.WrapText = false;
			// 
			// _confirmPassword
			// 
			this._confirmPassword.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this._confirmPassword.Location = new System.Drawing.Point(3, 83);
			this._confirmPassword.Name = "_newLogin";
			this._confirmPassword.PasswordChar = '*';
			this._confirmPassword.Size = new System.Drawing.Size(355, 24);
			this._confirmPassword.TabIndex = 95;
			// 
			// uLConfirmCaption
			// 
			this.uLConfirmCaption.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
			this.uLConfirmCaption.Location = new System.Drawing.Point(0, 65);
			this.uLConfirmCaption.Name = "uLConfirmCaption";
			this.uLConfirmCaption.Size = new System.Drawing.Size(346, 18);
			this.uLConfirmCaption.TabIndex = 96;
			this.uLConfirmCaption.Tag = "";
			this.uLConfirmCaption.Text = "UC_CPW";
			this.uLConfirmCaption.WrapText = false;
			// 
			// _login
			// 
			this._login.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this._login.Location = new System.Drawing.Point(3, 18);
			this._login.Name = "_confirmPassword";
			this._login.Size = new System.Drawing.Size(355, 24);
			this._login.TabIndex = 93;
			// 
			// uLConfirmPassword
			// 
			this.uLConfirmPassword.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None;
			this.uLConfirmPassword.Location = new System.Drawing.Point(0, 0);
			this.uLConfirmPassword.Name = "uLConfirmPassword";
			this.uLConfirmPassword.Size = new System.Drawing.Size(355, 18);
			this.uLConfirmPassword.TabIndex = 94;
			this.uLConfirmPassword.Tag = "";
			this.uLConfirmPassword.Text = "UC_Login";
			this.uLConfirmPassword.WrapText = false;
			// 
			// _dockTop
			// 
			this._dockTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._dockTop.BackColor = System.Drawing.SystemColors.Control;
			this._dockTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._dockTop.ForeColor = System.Drawing.SystemColors.ControlText;
			this._dockTop.Location = new System.Drawing.Point(0, 43);
			this._dockTop.Name = "_dockTop";
			this._dockTop.Size = new System.Drawing.Size(0, 201);
			this._dockTop.ToolbarsManager = this._tools;
			// 
			// _dockBottom
			// 
			this._dockBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._dockBottom.BackColor = System.Drawing.SystemColors.Control;
			this._dockBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._dockBottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._dockBottom.Location = new System.Drawing.Point(360, 43);
			this._dockBottom.Name = "_dockBottom";
			this._dockBottom.Size = new System.Drawing.Size(0, 201);
			this._dockBottom.ToolbarsManager = this._tools;
			// 
			// _dockLeft
			// 
			this._dockLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._dockLeft.BackColor = System.Drawing.SystemColors.Control;
			this._dockLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._dockLeft.ForeColor = System.Drawing.SystemColors.ControlText;
			this._dockLeft.Location = new System.Drawing.Point(0, 0);
			this._dockLeft.Name = "_dockLeft";
			this._dockLeft.Size = new System.Drawing.Size(360, 43);
			this._dockLeft.ToolbarsManager = this._tools;
			// 
			// _dockRight
			// 
			this._dockRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._dockRight.BackColor = System.Drawing.SystemColors.Control;
			this._dockRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._dockRight.ForeColor = System.Drawing.SystemColors.ControlText;
			this._dockRight.Location = new System.Drawing.Point(0, 244);
			this._dockRight.Name = "_dockRight";
			this._dockRight.Size = new System.Drawing.Size(360, 0);
			this._dockRight.ToolbarsManager = this._tools;
			// 
			// UserInfoChangePassword
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(360, 244);
			this.Controls.Add(this.panel1);
			this.Controls.Add(this._dockTop);
			this.Controls.Add(this._dockBottom);
			this.Controls.Add(this._dockRight);
			this.Controls.Add(this._dockLeft);
			this.Name = "UserInfoChangePassword";
			this.ShowInTaskbar = false;
			this.Text = "窗体标题";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.UserInfoChangePassword_Closing);
			this.Load += new System.EventHandler(this.UserInfoChangePassword_Load);
			((System.ComponentModel.ISupportInitialize)(this._tools)).EndInit();
			this.panel1.ResumeLayout(false);
			this.panel1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this._newPassword)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._confirmPassword)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._login)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		public User UserToChangePassword
		{
			get
			{
				return user;
			}
			set
			{
				user = value;
			}
		}

		private void UserInfoChangePassword_Load(object sender, System.EventArgs e)
		{
			// The same key is used on save, so layout is restored from the last session.
			Util.LoadFormCustomization("UserInfoChangePassword", this, _tools,true);
			this.Icon = global::A.B.SecurityGroup16icon;
			Util.Localize(this);
			// Runs after Localize so the user's display name is prefixed to the already translated
			// caption; user must be set before the form loads or this throws.
			this.Text=user.Name(Util.GlobalSettings.DefaultScheduleableUserNameDisplayFormat)+"-"+this.Text;

			// OnIdle runs each time the message queue empties, so the login button's state follows
			// every keystroke without a change handler on each editor.
			System.Windows.Forms.Application.Idle += new EventHandler(OnIdle);
		}

		private void UserInfoChangePassword_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Idle is static, so the handler must be detached on close or the closed form stays
			// referenced and OnIdle keeps running against it.
			System.Windows.Forms.Application.Idle -= new EventHandler(OnIdle);
			Util.SaveFormCustomization("UserInfoChangePassword",this,_tools,true);
		}
		private void OnIdle(object sender,EventArgs e)
		{
			// Tools are looked up by key, so this string must match the key given to the tool in
			// InitializeComponent.
			SharedProps props1=_tools.Tools["UC_Login"].SharedProps;
			// Save is enabled only with a non-empty login and identical password entries; two
			// empty password fields count as matching, so a blank password can be saved.
			props1.Enabled = _login.Text != "" ? _confirmPassword.Text == _newPassword.Text : false;
		}

		private void _Tools_ToolClick(Object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			// The cases match the tool keys created in InitializeComponent; any other key is
			// ignored.
			switch(e.Tool.Key)
			{
				case "UC_Cancel":
					// Cancel closes without touching the user, so the caller can tell from
					// DialogResult whether anything was assigned.
					this.DialogResult=DialogResult.Cancel;
					this.Close();
					break;
				case "UC_Login":
					// Only here are the user's login and password changed; Cancel leaves the user
					// object untouched.
					user.Login=_login.Text;
					// The password comes from the new-password box; the confirm box only gates the
					// button through OnIdle.
					user.Password=_newPassword.Text;
					// OK signals that Login and Password were assigned; this method itself calls
					// no save on the user.
					this.DialogResult=DialogResult.OK;
					this.Close();
					break;
				default:
					break;
			}
		}
	}
}
