/*
 * A WPF user control whose list of streams is a read-only dependency property, filled with a fresh
 * observable collection when the control is constructed.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Audio render panel implementation
    /// </summary>
    public partial class AudioRenderPanel : UserControl
    {
        public AudioRenderPanel()
        {
            InitializeComponent();
            System.Collections.ObjectModel.ObservableCollection<IStream> streams = new System.Collections.ObjectModel.ObservableCollection<IStream>();
            // Because the property is registered read-only, only code holding the private key can
            // replace the list. Callers change its contents instead, as
            // AudioRenderExtension.RenderRange does by clearing and refilling it.
            SetValue(StreamsPropertyKey, streams);
        }
        public IList<IStream> Streams
        {
            get
            {
                return GetValue(StreamsProperty) as IList<IStream>;
            }
        }
        private static readonly DependencyPropertyKey StreamsPropertyKey = DependencyProperty.RegisterReadOnly("Streams", typeof(IList<IStream>), typeof(AudioRenderPanel), new FrameworkPropertyMetadata((IList<IStream>)null, FrameworkPropertyMetadataOptions.AffectsRender));
        public static readonly DependencyProperty StreamsProperty = StreamsPropertyKey.DependencyProperty;
    }
}
