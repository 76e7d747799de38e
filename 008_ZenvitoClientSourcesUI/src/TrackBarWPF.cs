using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// The playback time line of the render panel, over the transport of the panel's seekable
    /// source: its slider follows the transport's position over the transport's duration
    /// (UserSpecifiedDuration, when set, overrides that length), and moving the slider seeks.
    /// </summary>
    public class TrackBarWPF : UserControl, IDisposable
    {
        private readonly Slider _slider = new Slider { Minimum = 0, Maximum = 1, IsMoveToPointEnabled = true };
        private readonly DispatcherTimer _timer = new DispatcherTimer { Interval = TimeSpan.FromMilliseconds(250) };
        private bool _following;
        private ITransport _transport;

        public TrackBarWPF()
        {
            Content = _slider;
            IsEnabled = false;
            _timer.Tick += (sender, e) => Follow();
            _slider.ValueChanged += Slider_ValueChanged;
        }

        public ITransport Transport
        {
            get { return _transport; }
            set
            {
                _transport = value;
                Refresh();
            }
        }

        public TimeSpan? UserSpecifiedDuration { get; set; }

        /// <summary>Enables the time line, and follows the transport, while there is one.</summary>
        public void Refresh()
        {
            IsEnabled = Transport != null;
            if (IsEnabled)
            {
                Follow();
                _timer.Start();
            }
            else
                _timer.Stop();
        }

        private void Follow()
        {
            ITransport transport = Transport;
            if (transport == null || _slider.IsMouseCaptureWithin)
                return;
            _following = true;
            _slider.Maximum = Math.Max((UserSpecifiedDuration ?? transport.Duration).TotalSeconds, 0);
            _slider.Value = Math.Min(transport.CurrentPosition.TotalSeconds, _slider.Maximum);
            _following = false;
        }

        private void Slider_ValueChanged(object sender, RoutedPropertyChangedEventArgs<double> e)
        {
            ITransport transport = Transport;
            if (!_following && transport != null)
                transport.CurrentPosition = TimeSpan.FromSeconds(e.NewValue);
        }

        public void Dispose()
        {
            Transport = null;
        }
    }
}
