using System.Drawing;
using System.Windows.Forms;

namespace Dranetia.Keep.VideoIntegration.Common
{
    /// <summary>
    /// The surface video is rendered on, hosted in the player's WindowsFormsHost.
    /// </summary>
    public class VideoViewForm : Form
    {
        public VideoViewForm()
        {
            TopLevel = false;
            FormBorderStyle = FormBorderStyle.None;
            BackColor = Color.Black;
            BackgroundImageLayout = ImageLayout.Center;
        }
    }
}
