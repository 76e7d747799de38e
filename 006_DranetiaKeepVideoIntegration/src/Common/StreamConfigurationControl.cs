using System.ComponentModel;
using System.Windows.Forms;
using MetroFramework.Controls;

namespace Dranetia.Keep.VideoIntegration.Common
{
    /// <summary>
    ///     A user-defined control that displays a camera name and a combo box for selection of camera stream.
    /// </summary>
    public class StreamConfigurationControl : UserControl
    {
        /// <summary>
        ///     The camera name label
        /// </summary>
        public MetroLabel lblCameraName;

        /// <summary>
        ///     The camera streaming options
        /// </summary>
        public MetroComboBox cmbStreamName;

        /// <summary>
        ///     The container
        /// </summary>
        private IContainer _components = null;

        /// <summary>
        ///     Initializes a new instance of the <see cref="StreamConfigurationControl" /> class.
        /// </summary>
        public StreamConfigurationControl()
        {
            // The label and combo box are public so StreamConfiguration can set the camera name,
            // tag the label with the camera id and bind the stream list.
            InitializeComponent();
        }

        /// <summary>
        ///     Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">Identifies if component code should be disposed</param>
        protected override void Dispose(bool disposing)
        {
            // The label and combo box sit in Controls and are released by base.Dispose, not
            // through _components.
            if (disposing && _components != null)
            {
                _components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        ///     Required method for Designer support - do not modify
        ///     the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            lblCameraName = new MetroLabel();
            cmbStreamName = new MetroComboBox();
            SuspendLayout();
            // 
            // lblCameraName
            // 
            lblCameraName.Location = new System.Drawing.Point(15, 5);
            lblCameraName.Name = "lblCameraName";
            lblCameraName.Size = new System.Drawing.Size(282, 19);
            lblCameraName.TabIndex = 5;
            lblCameraName.Text = "Camera Name";
            // 
            // cmbStreamName
            // 
            cmbStreamName.FormattingEnabled = true;
            cmbStreamName.ItemHeight = 23;
            cmbStreamName.Location = new System.Drawing.Point(312, 3);
            cmbStreamName.Name = "cmbStreamName";
            cmbStreamName.Size = new System.Drawing.Size(280, 29);
            cmbStreamName.TabIndex = 6;
            cmbStreamName.UseSelectable = true;
            // 
            // StreamConfigurationControl
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(cmbStreamName);
            Controls.Add(lblCameraName);
            Name = "StreamConfigurationControl";
            Size = new System.Drawing.Size(604, 30);
            ResumeLayout(false);
        }

        #endregion
    }
}
