using System;
using System.Drawing;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>
	/// Progress window shown (modeless) during long operations: Ops names the operation, Step the
	/// current step. Both repaint at once, since the caller keeps the UI thread busy.
	/// </summary>
	public class Waiting : System.Windows.Forms.Form
	{
		private Label lblOps;
		private Label lblStep;

		public Waiting()
		{
			lblOps = new Label();
			lblOps.Font = new Font(SystemFonts.DefaultFont, FontStyle.Bold);
			lblOps.Location = new Point(12, 12);
			lblOps.Size = new Size(420, 22);
			lblStep = new Label();
			lblStep.Location = new Point(12, 42);
			lblStep.Size = new Size(420, 40);
			this.Controls.Add(lblOps);
			this.Controls.Add(lblStep);
			this.ClientSize = new Size(444, 92);
			this.ControlBox = false;
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.CenterScreen;
			this.TopMost = true;
			this.Text = "Please wait";
			this.Name = "Waiting";
		}

		public string Ops
		{
			set { lblOps.Text = value; this.Refresh(); }
		}

		public string Step
		{
			set { lblStep.Text = value; this.Refresh(); }
		}
	}
}
