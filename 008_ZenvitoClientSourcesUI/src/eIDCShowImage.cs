using System.Windows.Controls;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// The render destination of an eIDC data channel: the stream renders its images into this
    /// control's Image.
    /// </summary>
    public class eIDCShowImage : UserControl
    {
        public eIDCShowImage()
        {
            Content = new Image();
        }
    }
}
