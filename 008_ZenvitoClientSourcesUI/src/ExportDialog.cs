namespace Zenvito.Client.Sources.UI
{
    using System;
    using System.Windows.Forms;
    using Zenvito.Client.Sources;

    /// <summary>
    /// Shows that a search is exporting to its file and closes itself when the export has ended.
    /// </summary>
    public class ExportDialog : Form
    {
        private readonly Label _label = new Label { Dock = DockStyle.Fill, TextAlign = System.Drawing.ContentAlignment.MiddleCenter };
        private readonly Timer _timer = new Timer { Interval = 250 };

        public ExportDialog()
        {
            Text = "Export";
            ClientSize = new System.Drawing.Size( 320, 80 );
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            Controls.Add( _label );
            _timer.Tick += ( sender, e ) =>
            {
                if ( Search == null || !Search.IsExporting )
                    Close();
            };
        }

        public Search Search { get; set; }

        protected override void OnShown( EventArgs e )
        {
            base.OnShown( e );
            _label.Text = "Exporting to " + Search?.ExportFileName;
            _timer.Start();
        }

        protected override void OnFormClosed( FormClosedEventArgs e )
        {
            _timer.Dispose();
            base.OnFormClosed( e );
        }
    }
}
