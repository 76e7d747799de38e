using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// The playback transport of the render panel, bound to the transport of the panel's seekable
    /// source; hidden while there is none. Its buttons (those of TransportButtons but Export, and
    /// Pause) show the part's transport images, and each calls the transport.
    /// </summary>
    public class TransportBarWPF : UserControl
    {
        public static readonly DependencyProperty TransportProperty =
            DependencyProperty.Register("Transport", typeof(ITransport), typeof(TransportBarWPF),
                new FrameworkPropertyMetadata(null, (d, e) => ((TransportBarWPF)d).IsEnabled = e.NewValue != null));

        public TransportBarWPF()
        {
            IsEnabled = false;
            var buttons = new StackPanel { Orientation = Orientation.Horizontal, HorizontalAlignment = HorizontalAlignment.Center };
            Add(buttons, TransportButtons.ReverseFile.ToString(), transport => transport.CurrentPosition = TimeSpan.Zero);
            Add(buttons, TransportButtons.ReverseFast.ToString(), transport => transport.PlayFastReverse());
            Add(buttons, TransportButtons.ReversePlay.ToString(), transport => transport.Play(-1));
            Add(buttons, TransportButtons.ReverseFrame.ToString(), transport => transport.FrameReverse());
            Add(buttons, TransportButtons.Stop.ToString(), transport =>
            {
                transport.Pause();
                transport.CurrentPosition = TimeSpan.Zero;
            });
            Add(buttons, "Pause", transport => transport.Pause());
            Add(buttons, TransportButtons.ForwardFrame.ToString(), transport => transport.FrameForward());
            Add(buttons, TransportButtons.ForwardPlay.ToString(), transport => transport.Play());
            Add(buttons, TransportButtons.ForwardFast.ToString(), transport => transport.PlayFastForward());
            Add(buttons, TransportButtons.ForwardFile.ToString(), transport => transport.CurrentPosition = transport.Duration);
            Content = buttons;
        }

        public ITransport Transport
        {
            get { return (ITransport)GetValue(TransportProperty); }
            set { SetValue(TransportProperty, value); }
        }

        /// <summary>A button with the part's image of that name, calling the transport when clicked.</summary>
        private void Add(Panel buttons, string name, Action<ITransport> action)
        {
            var button = new Button { Content = new Image { Source = ImageOf(name), Stretch = Stretch.None }, ToolTip = name, Margin = new Thickness(1) };
            button.Click += (sender, e) =>
            {
                ITransport transport = Transport;
                if (transport != null)
                    action(transport);
            };
            buttons.Children.Add(button);
        }

        private static ImageSource ImageOf(string name)
        {
            var bitmap = (System.Drawing.Bitmap)Properties.Resources.ResourceManager.GetObject(name, Properties.Resources.Culture);
            using (var stream = new MemoryStream())
            {
                bitmap.Save(stream, System.Drawing.Imaging.ImageFormat.Png);
                stream.Position = 0;
                var image = new BitmapImage();
                image.BeginInit();
                image.CacheOption = BitmapCacheOption.OnLoad;
                image.StreamSource = stream;
                image.EndInit();
                return image;
            }
        }
    }
}
