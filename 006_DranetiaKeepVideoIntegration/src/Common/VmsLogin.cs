using System;
using System.Windows.Forms;
using MetroFramework.Controls;
using MetroFramework.Forms;

namespace Dranetia.Keep.VideoIntegration.Common
{
    /// <summary>
    /// Asks for the login of a video server and writes it into the Server given; OK closes the
    /// form once an address, a user and a port number are filled in.
    /// </summary>
    public class VmsLogin : MetroForm
    {
        private readonly Server _server;
        private readonly TextBox _txtServerName = new TextBox();
        private readonly TextBox _txtAddress = new TextBox();
        private readonly TextBox _txtPort = new TextBox();
        private readonly TextBox _txtUser = new TextBox();
        private readonly TextBox _txtPassword = new TextBox { UseSystemPasswordChar = true };
        private readonly RadioButton _optDigitalSentry = new RadioButton { Text = "Digital Sentry", Checked = true };
        private readonly RadioButton _optVideoXpert = new RadioButton { Text = "VideoXpert" };

        /// <summary>Whether the user wants to choose the stream of each camera (VideoXpert).</summary>
        public CheckBox chkConfigureStreams = new CheckBox { Text = "Configure camera streams", AutoSize = true };

        public VmsLogin(Server server)
        {
            _server = server;
            Text = "Video server login";
            ClientSize = new System.Drawing.Size(320, 290);
            MaximizeBox = false;
            MinimizeBox = false;
            Resizable = false;

            var layout = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, Padding = new Padding(10) };
            AddRow(layout, "Name", _txtServerName);
            AddRow(layout, "Address", _txtAddress);
            AddRow(layout, "Port", _txtPort);
            AddRow(layout, "User", _txtUser);
            AddRow(layout, "Password", _txtPassword);
            layout.Controls.Add(_optDigitalSentry);
            layout.Controls.Add(_optVideoXpert);
            layout.Controls.Add(chkConfigureStreams);
            layout.SetColumnSpan(chkConfigureStreams, 2);

            var ok = new MetroButton { Text = "OK" };
            var cancel = new MetroButton { Text = "Cancel", DialogResult = DialogResult.Cancel };
            ok.Click += Ok_Click;
            layout.Controls.Add(ok);
            layout.Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
            Controls.Add(layout);

            _txtServerName.Text = server.ServerName;
            _txtAddress.Text = server.IPAddress;
            _txtPort.Text = server.Port > 0 ? server.Port.ToString() : string.Empty;
            _txtUser.Text = server.Username;
            _txtPassword.Text = server.Password;
            _optVideoXpert.Checked = !server.IsDigitalSentry && !string.IsNullOrEmpty(server.IPAddress);
        }

        private static void AddRow(TableLayoutPanel layout, string caption, Control box)
        {
            layout.Controls.Add(new Label { Text = caption, AutoSize = true, Anchor = AnchorStyles.Left });
            box.Dock = DockStyle.Fill;
            layout.Controls.Add(box);
        }

        private void Ok_Click(object sender, EventArgs e)
        {
            int port;
            if (string.IsNullOrWhiteSpace(_txtAddress.Text) || string.IsNullOrWhiteSpace(_txtUser.Text)
                || !int.TryParse(_txtPort.Text, out port) || port <= 0)
            {
                MessageBox.Show(this, "Enter the server's address, port and user.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            _server.ServerName = _txtServerName.Text.Trim();
            _server.IPAddress = _txtAddress.Text.Trim();
            _server.Port = port;
            _server.Username = _txtUser.Text.Trim();
            _server.Password = _txtPassword.Text;
            _server.IsDigitalSentry = _optDigitalSentry.Checked;
            DialogResult = DialogResult.OK;
        }
    }
}
