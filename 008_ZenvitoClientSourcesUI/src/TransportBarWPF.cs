using System.Windows;
using System.Windows.Controls;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// The playback transport of the render panel, bound to the transport of the panel's seekable
    /// source; hidden while there is none.
    /// </summary>
    public class TransportBarWPF : UserControl
    {
        public static readonly DependencyProperty TransportProperty =
            DependencyProperty.Register("Transport", typeof(ITransport), typeof(TransportBarWPF),
                new FrameworkPropertyMetadata(null, (d, e) => ((TransportBarWPF)d).IsEnabled = e.NewValue != null));

        public TransportBarWPF()
        {
            IsEnabled = false;
        }

        public ITransport Transport
        {
            get { return (ITransport)GetValue(TransportProperty); }
            set { SetValue(TransportProperty, value); }
        }
    }
}
