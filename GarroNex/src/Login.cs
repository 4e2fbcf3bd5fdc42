/*
 * Collects a user name and password in a borderless dialog centered on the screen. The constructor
 * prefills both boxes and tries to bring the window to the front, and TopMost is dropped once the
 * window appears. Enter triggers OK, which copies both boxes into fields, sets LoggingIn and hides
 * the form. Escape or Cancel clears those fields and hides it. The caller reads the result through
 * three read-only properties.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using GarroNex.Properties;

namespace GarroNex
{
    /// <summary>
    /// The sign-in dialog hides instead of closing, so the caller can read Username, Password and
    /// LoggingIn afterwards.
    /// </summary>
    public class Login : System.Windows.Forms.Form
    {
        /// <summary>
        /// Win32 call that the constructor uses to bring the dialog to the front.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("User32.dll")]
        private static extern int SetForegroundWindow(IntPtr point);
        //--FIELDS ------------------------------------------------------
        private System.Windows.Forms.PictureBox pictureBoxUser;
        private System.Windows.Forms.PictureBox pictureBoxPassword;
        /// <summary>
        /// Also serves as the AcceptButton, so pressing Enter runs OnClickLogin.
        /// </summary>
        private System.Windows.Forms.Button buttonOK;
        /// <summary>
        /// Set as the CancelButton with DialogResult Cancel, so pressing Escape goes through
        /// OnClickClose.
        /// </summary>
        private System.Windows.Forms.Button buttonCancel;
        /// <summary>
        /// Masks typed characters with the system password character.
        /// </summary>
        private System.Windows.Forms.TextBox textBoxPassword;
        private System.Windows.Forms.TextBox textBoxUsername;
    
        /// <summary>
        /// Result fields, written only by the constructor, OnClickLogin and OnClickClose.
        /// </summary>
        private String m_Username;
        private String m_Password;
        private bool m_LoggingIn;

        private System.Windows.Forms.PictureBox pictureBoxSplash;
        /// <summary>
        /// Builds the controls, then sets the splash image and icon from resources before filling
        /// the boxes.
        /// </summary>
        public Login(String defUserName, String defPassword)
        {
            InitializeComponent();
            this.pictureBoxSplash.Image = (System.Drawing.Image)Resources.Splash;
            this.Icon = Resources.GarroNex5;
            textBoxPassword.Text = defPassword;
            textBoxUsername.Text = defUserName;
            // The text boxes may be prefilled, but Username and Password stay empty until OK is
            // clicked.
            m_Username = "";
            m_Password = "";
            m_LoggingIn = false;
            // Reading Handle creates the window, so it can be brought to the front before it is
            // shown. The return value is ignored.
            // Off Windows (Mono) there is no User32 to call: the entry point is not found, and the
            // window comes to the front when shown as a dialog.
            try { int retVal = SetForegroundWindow(this.Handle); }
            catch (TypeLoadException) { }
        }
        //------------------------------------------------------------------
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
        }//eoda
        //------------------------------------------------------------------
        private void InitializeComponent()
        {
            this.pictureBoxUser = new System.Windows.Forms.PictureBox();
            this.pictureBoxPassword = new System.Windows.Forms.PictureBox();
            this.buttonOK = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.textBoxPassword = new System.Windows.Forms.TextBox();
            this.textBoxUsername = new System.Windows.Forms.TextBox();
            this.pictureBoxSplash = new System.Windows.Forms.PictureBox();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxUser)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxPassword)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxSplash)).BeginInit();
            this.SuspendLayout();
            // 
            // pictureBoxUser
            // 
            this.pictureBoxUser.Image = ((System.Drawing.Image)(Resources.Login32));
            this.pictureBoxUser.Location = new System.Drawing.Point(14, 120);
            this.pictureBoxUser.Name = "pictureBoxUser";
            this.pictureBoxUser.Size = new System.Drawing.Size(68, 39);
            this.pictureBoxUser.TabIndex = 29;
            this.pictureBoxUser.TabStop = false;
            // 
            // pictureBoxPassword
            // 
            this.pictureBoxPassword.Image = ((System.Drawing.Image)(Resources.LoginPassword32));
            this.pictureBoxPassword.Location = new System.Drawing.Point(14, 166);
            this.pictureBoxPassword.Name = "pictureBoxPassword";
            this.pictureBoxPassword.Size = new System.Drawing.Size(68, 35);
            this.pictureBoxPassword.TabIndex = 28;
            this.pictureBoxPassword.TabStop = false;
            // 
            // buttonOK
            // 
            this.buttonOK.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
            this.buttonOK.Image = ((System.Drawing.Image)(Resources.OK24));
            this.buttonOK.Location = new System.Drawing.Point(386, 227);
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Size = new System.Drawing.Size(68, 41);
            this.buttonOK.TabIndex = 26;
            this.buttonOK.Click += new System.EventHandler(this.OnClickLogin);
            // 
            // buttonCancel
            // 
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
            this.buttonCancel.Image = ((System.Drawing.Image)(Resources.Cancel24));
            this.buttonCancel.Location = new System.Drawing.Point(14, 227);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(68, 41);
            this.buttonCancel.TabIndex = 25;
            this.buttonCancel.Click += new System.EventHandler(this.OnClickClose);
            // 
            // textBoxPassword
            // 
            this.textBoxPassword.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.textBoxPassword.Location = new System.Drawing.Point(82, 166);
            this.textBoxPassword.Name = "textBoxPassword";
            this.textBoxPassword.Size = new System.Drawing.Size(372, 30);
            this.textBoxPassword.TabIndex = 24;
            this.textBoxPassword.UseSystemPasswordChar = true;
            // 
            // textBoxUsername
            // 
            this.textBoxUsername.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.textBoxUsername.Location = new System.Drawing.Point(82, 120);
            this.textBoxUsername.Name = "textBoxUsername";
            this.textBoxUsername.Size = new System.Drawing.Size(372, 30);
            this.textBoxUsername.TabIndex = 23;
            // 
            // pictureBoxSplash
            // 
            this.pictureBoxSplash.Location = new System.Drawing.Point(14, 14);
            this.pictureBoxSplash.Name = "pictureBoxSplash";
            this.pictureBoxSplash.Size = new System.Drawing.Size(440, 83);
            this.pictureBoxSplash.TabIndex = 30;
            this.pictureBoxSplash.TabStop = false;
            // 
            // Login
            // 
            this.AcceptButton = this.buttonOK;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new System.Drawing.Size(469, 283);
            this.ControlBox = false;
            this.Controls.Add(this.pictureBoxSplash);
            this.Controls.Add(this.pictureBoxUser);
            this.Controls.Add(this.pictureBoxPassword);
            this.Controls.Add(this.buttonOK);
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.textBoxPassword);
            this.Controls.Add(this.textBoxUsername);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "Login";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Tag = "";
            this.Text = "Security";
            this.TopMost = true;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.LoginForm_Closing);
            this.Load += new System.EventHandler(this.OnFormLoad);
            this.Shown += new System.EventHandler(this.OnShown);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxUser)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxPassword)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxSplash)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }//eoinit
        //------------------------------------------------------------------
        private void OnDataEntered(object sender, EventArgs e)
        {
            // OK is enabled only while a user name has been typed.
            buttonOK.Enabled = (textBoxUsername.Text.Length > 0);
        }//onde
        //------------------------------------------------------------------
        private void OnClickLogin(object sender, EventArgs e)
        {
            // Values are taken as typed; the text is not trimmed or checked here.
            m_Username = textBoxUsername.Text;
            m_Password = textBoxPassword.Text;
            m_LoggingIn = true;
            // Hiding keeps the form object alive, so the entered values are still readable.
            Hide();
        }//onocl
        //------------------------------------------------------------------
        private void OnClickClose(object sender, EventArgs e)
        {
            // On cancel, the caller always gets empty strings and LoggingIn set to false.
            m_Username = "";
            m_Password = "";
            m_LoggingIn = false;
            Hide();
        }//onocc
        //------------------------------------------------------------------
        private void OnFormLoad(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Runs the first time the form is displayed.
        /// </summary>
        private void OnShown(object sender, EventArgs e)
        {
            // TopMost is set only until the form first appears. That brings it in front at startup
            // without keeping it above other windows later.
            this.TopMost = false;
        }
        private void LoginForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
        }//end of onc

        //--PROPERTIES -------------------------------------------------

        public String Username
        {
            // Empty until OK is clicked, and empty again after Cancel.
            get { return m_Username; }
        }//end of prop

        public String Password
        {
            get { return m_Password; }
        }//end of prop
        
        /// <summary>
        /// Tells a sign-in apart from a cancel, since Password can be empty in both cases.
        /// </summary>
        public bool LoggingIn
        {
            get { return m_LoggingIn; }
        }//end of prop

    }//end of class
}//end of namespace
