using System;
using System.Windows;
using System.Windows.Controls;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// The playback time line of the render panel, over the transport of the panel's seekable
    /// source; UserSpecifiedDuration, when set, overrides the length it shows.
    /// </summary>
    public class TrackBarWPF : UserControl, IDisposable
    {
        private readonly Slider _slider = new Slider { Minimum = 0, Maximum = 1 };

        public TrackBarWPF()
        {
            Content = _slider;
            IsEnabled = false;
        }

        public ITransport Transport { get; set; }

        public TimeSpan? UserSpecifiedDuration { get; set; }

        /// <summary>Enables the time line while there is a transport to follow.</summary>
        public void Refresh()
        {
            IsEnabled = Transport != null;
        }

        public void Dispose()
        {
            Transport = null;
        }
    }
}
