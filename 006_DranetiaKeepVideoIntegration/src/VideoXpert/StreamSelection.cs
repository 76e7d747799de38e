using System.Collections.Generic;
using System.Windows.Forms;
using MetroFramework.Controls;
using MetroFramework.Forms;
using SDK = CPPCli;

namespace Dranetia.Keep.VideoIntegration.VideoXpert
{
    /// <summary>
    /// Lets the user pick one of a camera's streams; SelectedInterface is null unless OK is pressed
    /// with a stream chosen.
    /// </summary>
    public class StreamSelection : MetroForm
    {
        private readonly ListBox _streams = new ListBox { Dock = DockStyle.Fill, FormattingEnabled = true };

        public StreamSelection(List<SDK.DataInterface> dataInterfaces)
        {
            Text = "Select a stream";
            ClientSize = new System.Drawing.Size(360, 240);
            foreach (var dataInterface in dataInterfaces)
                _streams.Items.Add(dataInterface);
            _streams.Format += (sender, e) =>
            {
                var item = (SDK.DataInterface)e.ListItem;
                e.Value = string.Format("{0} {1} {2}x{3}", item.Protocol, item.DataEncodingId, item.XResolution, item.YResolution);
            };
            if (_streams.Items.Count > 0)
                _streams.SelectedIndex = 0;

            var ok = new MetroButton { Text = "OK", Dock = DockStyle.Bottom };
            ok.Click += (sender, e) =>
            {
                SelectedInterface = _streams.SelectedItem as SDK.DataInterface;
                DialogResult = DialogResult.OK;
            };
            Controls.Add(_streams);
            Controls.Add(ok);
            AcceptButton = ok;
        }

        public SDK.DataInterface SelectedInterface { get; private set; }
    }
}
