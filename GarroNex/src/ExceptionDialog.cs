/*
 * Shows an error text read-only and returns Abort or Ignore as its DialogResult, with a Copy item
 * that puts the text on the clipboard. When Fatal is true the Ignore item is hidden. Closing
 * through the window frame without choosing an item yields Abort.
 */
namespace GarroNex
{
    using System;
    using System.Drawing;
    using System.ComponentModel;
    using System.Windows.Forms;

    /// <summary>
    /// ExceptionDialog window
    /// </summary>
    public class ExceptionDialog : System.Windows.Forms.Form
    {
        private System.Windows.Forms.TextBox textBox1;
        private System.Windows.Forms.MainMenu mainMenu1;
        private System.Windows.Forms.MenuItem menuItem1;
        private System.Windows.Forms.MenuItem menuItem2;
        private System.Windows.Forms.MenuItem menuItem3;
        private System.ComponentModel.IContainer components;
        private string _ExText = "";
        private bool bFatal = false;
        /// <summary>
        /// OnAbort and OnIgnore set this flag before Close, so ExceptionDlg_Closing can tell an
        /// item click from a close through the frame.
        /// </summary>
        private bool ButtonPressed = false;

        public ExceptionDialog(string Display, bool Fatal)
        {
            InitializeComponent();
            _ExText = Display;
            bFatal = Fatal;
        }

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

        #region Designer stuff
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ExceptionDialog));

            this.textBox1 = new System.Windows.Forms.TextBox();
            this.mainMenu1 = new System.Windows.Forms.MainMenu(this.components);
            this.menuItem1 = new System.Windows.Forms.MenuItem();
            this.menuItem2 = new System.Windows.Forms.MenuItem();
            this.menuItem3 = new System.Windows.Forms.MenuItem();
            this.SuspendLayout();
            // 
            // textBox1
            // 
            this.textBox1.AcceptsReturn = true;
            this.textBox1.AcceptsTab = true;
            this.textBox1.BackColor = System.Drawing.Color.White;
            this.textBox1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textBox1.Font = new System.Drawing.Font(global::A.W.A(12177), 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.textBox1.ForeColor = System.Drawing.Color.Black;
            this.textBox1.Location = new System.Drawing.Point(0, 0);
            this.textBox1.Multiline = true;
            this.textBox1.Name = global::A.W.A(56810);
            this.textBox1.ReadOnly = true;
            this.textBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.textBox1.Size = new System.Drawing.Size(569, 406);
            this.textBox1.TabIndex = 0;
            // 
            // mainMenu1
            // 
            this.mainMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] { this.menuItem1, this.menuItem2, this.menuItem3 });
            // 
            // menuItem1
            // 
            this.menuItem1.Index = 0;
            this.menuItem1.Text = global::A.W.A(56829);
            this.menuItem1.Click += new System.EventHandler(this.OnAbort);
            // 
            // menuItem2
            // 
            this.menuItem2.Index = 1;
            this.menuItem2.Text = global::A.W.A(56842);
            this.menuItem2.Click += new System.EventHandler(this.OnIgnore);
            // 
            // menuItem3
            // 
            this.menuItem3.Index = 2;
            this.menuItem3.Text = global::A.W.A(56857);
            this.menuItem3.Click += new System.EventHandler(this.OnCopy);
            // 
            // ExceptionDialog
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(569, 406);
            this.Controls.Add(this.textBox1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject(global::A.W.A(55526))));
            this.MaximizeBox = false;
            this.Menu = this.mainMenu1;
            this.MinimizeBox = false;
            this.Name = global::A.W.A(56876);
            this.ShowInTaskbar = false;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.ExceptionDlg_Closing);
            this.Load += new System.EventHandler(this.ExceptionDlg_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private void OnAbort(object sender, System.EventArgs e)
        {
            DialogResult = DialogResult.Abort;
            ButtonPressed = true;
            Close();
        }

        private void OnIgnore(object sender, System.EventArgs e)
        {
            DialogResult = DialogResult.Ignore;
            ButtonPressed = true;
            Close();
        }

        private void OnCopy(object sender, System.EventArgs e)
        {
            // Copies the string passed to the constructor, which is the same text the box shows.
            Clipboard.SetDataObject(_ExText);
        }

        private void ExceptionDlg_Load(object sender, System.EventArgs e)
        {
            // A fatal error leaves Abort as the only way to dismiss the dialog with a result.
            menuItem2.Visible = !bFatal;
            textBox1.Text = _ExText;
            // Places the caret at position 1 with nothing selected, so the text is not shown fully
            // highlighted.
            textBox1.Select(1, 0);
        }

        private void ExceptionDlg_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (!ButtonPressed)
            {
                //Closed via "X", default behavior is Abort
                DialogResult = DialogResult.Abort;
            }
        }
    }
}
