using System.Drawing;
using System.Windows.Forms;

namespace GarroNex
{
    /// <summary>
    /// The splash screen shown while the program starts: the splash picture in a borderless window
    /// in the middle of the screen.
    /// </summary>
    public class Splish : Form
    {
        private PictureBox pictureBoxSplash;

        public Splish()
        {
            this.pictureBoxSplash = new PictureBox();
            this.pictureBoxSplash.Dock = DockStyle.Fill;
            this.pictureBoxSplash.SizeMode = PictureBoxSizeMode.StretchImage;
            this.pictureBoxSplash.Image = GarroNex.Properties.Resources.Splash;
            this.Controls.Add(this.pictureBoxSplash);
            this.ClientSize = new Size(400, 250);
            this.FormBorderStyle = FormBorderStyle.None;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ShowInTaskbar = false;
            this.Text = "GarroNex";
        }
    }
}
