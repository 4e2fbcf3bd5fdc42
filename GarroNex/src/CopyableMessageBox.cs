/*
 * Shows a string in a topmost, centered window whose multiline, vertically scrolling text box
 * fills the form, so the text can be selected and copied. The constructor stores the string, and
 * the Load handler puts it into the box.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
	/// <summary>
	/// Summary description for CopyableMessageBox.
	/// </summary>
	public class CopyableMessageBox : System.Windows.Forms.Form
	{
		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GarroNex.CopyableMessageBox));
			this.m_TextBox = new System.Windows.Forms.TextBox();
			this.SuspendLayout();
			// 
			// m_TextBox
			// 
			this.m_TextBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_TextBox.Location = new System.Drawing.Point(0, 0);
			this.m_TextBox.Multiline = true;
			this.m_TextBox.Name = "m_TextBox";
			this.m_TextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this.m_TextBox.Size = new System.Drawing.Size(488, 357);
			this.m_TextBox.TabIndex = 0;
			// 
			// CopyableMessageBox
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(488, 357);
			this.Controls.Add(this.m_TextBox);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "CopyableMessageBox";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "GarroNex";
			this.TopMost = true;
			this.Load += new System.EventHandler(this.CopyableMessageBox_Load);
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion
		private System.Windows.Forms.TextBox m_TextBox;
		string m_Display="";
		private System.ComponentModel.Container components = null;

		public CopyableMessageBox(string Display)
		{
			InitializeComponent();
			m_Display=Display;
			
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
				if(components != null)
					components.Dispose();
			base.Dispose( disposing );
		}
		
		/// <summary>
		/// Wired to Load in InitializeComponent, so the text appears when the form is first shown.
		/// </summary>
		private void CopyableMessageBox_Load(object sender, System.EventArgs e)
		{
			m_TextBox.Text=m_Display;
		}

	}
}
