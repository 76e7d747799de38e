/*
 * Shows a list of pending streams and polls once a second until at least one of them resolves to a
 * real stream, then puts the resolved streams into its owner's render group. SetStreams fills the
 * list, stores the collection and starts the timer. Each tick rebuilds the owner's RenderGroup,
 * copying every other slot and filling this panel's slot with the resolved streams. After a
 * successful swap the panel disposes itself, which stops the polling.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using Zenvito.Client.Sources.Persistence;
using Zenvito.Client.Sources.Devices;
using System.Windows.Threading;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Interaction logic for PlaceHolderRenderPanel.xaml
    /// </summary>
    public partial class PlaceHolderRenderPanel : UserControl, IDisposable
    {
        /// <summary>
        /// Creates a new instance of <see cref="PlaceHolderRenderPanel"/>.
        /// </summary>
        public PlaceHolderRenderPanel()
        {
            InitializeComponent();

            // The timer is bound to this control's Dispatcher, so ticks run on its UI thread; it
            // stays idle until SetStreams starts it.
            Timer = new DispatcherTimer(DispatcherPriority.Normal, Dispatcher);
            Timer.Interval = TimeSpan.FromSeconds(1);
            Timer.Tick += Timer_Tick;
        }

        public void Dispose()
        {
            Dispose(true);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Only stops and unhooks the timer, so calling Dispose more than once does no
                // harm.
                Timer.Stop();
                Timer.Tick -= Timer_Tick;
            }
        }

        private void Timer_Tick(object sender, EventArgs e)
        {
            try
            {
                if (RenderPanelItem == null || RenderPanelItem.Owner == null)
                    return;

                if (Streams == null || Streams.Count == 0)
                    return;

                bool found = false;
                // This position in the owner's Items is matched against the keys of
                // RenderGroup.Items; if no key equals it, found stays false and nothing changes.
                int index = RenderPanelItem.Owner.Items.IndexOf(RenderPanelItem);
                var currentRenderGroup = RenderPanelItem.Owner.RenderGroup;
                // A fresh group is built, and the owner's group is replaced only when the whole
                // new group is assigned at once.
                var newRenderGroup = new RenderGroup(currentRenderGroup.Layout);
                foreach (var val in currentRenderGroup.Items)
                {
                    if (val.Key != index)
                    {
                        newRenderGroup.Items.Add(val.Key, new RenderGroupItem(val.Value));
                        continue;
                    }

                    var strms = new StreamCollection();
                    foreach (var s in Streams)
                    {
                        var strm = s;
                        // Placeholders are unwrapped to their Stream, and unresolved ones are
                        // skipped; with two placeholders where one is resolved, the slot gets one
                        // stream and found becomes true.
                        var place = strm as StreamPlaceHolder;
                        if (place != null)
                            strm = place.Stream;

                        if (strm != null)
                        {
                            found = true;
                            strms.Add(strm);
                        }
                    }
                    newRenderGroup.Items.Add(val.Key, new RenderGroupItem(strms));
                }

                // With nothing resolved, the group is left alone and the next tick tries again.
                if (found)
                {
                    RenderPanelItem.Owner.RenderGroup = newRenderGroup;
                    Dispose();
                }
            }
            catch (Exception) { }
        }


        public void SetStreams(StreamCollection streams)
        {
            // Halts polling while the list and stored collection are replaced, then restarts it
            // for the new streams.
            Timer.Stop();
            _streamList.Items.Clear();

            string text;
            foreach (var stream in streams)
            {
                text = null;
                // A ToString containing "(" is taken to already carry details, so only Name is
                // shown; otherwise the text becomes "stream (source)".
                if (stream.ToString().Contains("("))
                    text = stream.Name;
                else
                    text = String.Format("{0} ({1})", stream, stream.Source);

                _streamList.Items.Add(text);
            }

            Streams = streams;
            Timer.Start();
        }


        protected StreamCollection Streams { get; set; }
        protected DispatcherTimer Timer { get; set; }

        /// <summary>
        /// Gets the container item for this render panel.
        /// </summary>
        public RenderPanelItem RenderPanelItem
        {
            get
            {
                // Parent takes precedence over Tag when both hold a RenderPanelItem.
                if (Parent is RenderPanelItem)
                    return Parent as RenderPanelItem;
                else if (Tag is RenderPanelItem)
                    return Tag as RenderPanelItem;

                return null;
            }
        }
    }
}
