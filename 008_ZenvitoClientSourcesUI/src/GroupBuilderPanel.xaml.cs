/*
 * Lists one text line per stream of a group in the _streamList control.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace Zenvito.Client.Sources.UI
{
    public partial class GroupBuilderPanel : UserControl
    {
        public GroupBuilderPanel()
        {
            InitializeComponent();
        }

        public void SetStreams(StreamCollection streams)
        {
            // Clearing first makes each call replace the list rather than append to it.
            _streamList.Items.Clear();
            string entry;

            foreach (IStream stream in streams)
            {
                entry = null;

                // A ToString that already contains "(" is shown as the stream name alone.
                // Otherwise the source is appended, so a stream "Cam 1" from source "Server A"
                // shows as "Cam 1 (Server A)".
                if (stream.ToString().Contains("("))
                {
                    entry = stream.Name;
                }
                else
                {
                    entry = string.Format("{0} ({1})", stream, stream.Source);
                }

                _streamList.Items.Add(entry);
            }
        }
    }
}
