using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using CPPCli;
using MetroFramework.Forms;
using Newtonsoft.Json;
using Feenics.Keep.Windows.Contracts.VideoPlayer;
using Dranetia.Keep.VideoIntegration.VideoXpert;

namespace Dranetia.Keep.VideoIntegration.Common
{
    /// <summary>
    ///     Displays camera streams and allows users to specify the stream
    ///     each camera will use during video playback
    /// </summary>
    public class StreamConfiguration : MetroForm
    {
        /// <summary>
        ///     Streams for each camera
        /// </summary>
        public FlowLayoutPanel pnlCameraStreams;

        /// <summary>
        ///     Cancel button
        /// </summary>
        private global::MetroFramework.Controls.MetroButton btnCancel;

        /// <summary>
        ///     OK button
        /// </summary>
        private global::MetroFramework.Controls.MetroButton btnOK;
        
        /// <summary>
        ///     Container for storing a collection of component.
        /// </summary>
        private IContainer _components;

        /// <summary>
        ///     Initializes a new instance of the StreamConfiguration class
        /// </summary>
        public StreamConfiguration()
        {
            InitializeComponent();
        }

        /// <summary>
        ///     Sets the stream index which the camera is configured for playback
        /// </summary>
        /// <param name="cam">Camera to configure</param>
        /// <param name="sender">Event sender</param>
        private void SetCameraMetadata(Camera cam, object sender)
        {
            // A fresh metadata object is used only when the camera has none. Otherwise the stored
            // JSON is read back, so fields other than Index survive the rewrite.
            var metadata = new CameraMetadata();
            if (cam.Metadata == null)
            {
                var comboBox = (ComboBox)sender;
                // SelectedValue is the chosen StreamId because the combo box binds with
                // ValueMember "StreamId". The stored Index is therefore the stream's position in
                // the camera's data interface list.
                var index = (int)comboBox.SelectedValue;
                metadata.Index = index;
                cam.Metadata = JsonConvert.SerializeObject(metadata);
            }
            else
            {
                metadata = JsonConvert.DeserializeObject<CameraMetadata>(cam.Metadata);
                var comboBox = (ComboBox)sender;
                var index = (int)comboBox.SelectedValue;
                metadata.Index = index;
                cam.Metadata = JsonConvert.SerializeObject(metadata);
            }
        }

        /// <summary>
        ///     The user pressed the OK button
        /// </summary>
        /// <param name="sender">The Object that sent the message</param>
        /// <param name="e">Event arguments</param>
        private void btnOK_Click(object sender, EventArgs e)
        {
            // Setting DialogResult closes a dialog shown with ShowDialog. Stream choices are
            // already written to each Camera as the selection changes, so Cancel does not undo
            // them.
            DialogResult = DialogResult.OK;
        }

        /// <summary>
        ///     The user pressed the CANCEL button
        /// </summary>
        /// <param name="sender">The Object that sent the message</param>
        /// <param name="e">Event arguments</param>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        ///     Adds the provided streams to the panel for configuration
        /// </summary>
        /// <param name="dataSources">Data sources whose streams are displayed</param>
        /// <param name="cam">Current Camera Object</param>
        public void SelectStream(List<DataSource> dataSources, Camera cam)
        {
            // Each call adds one row for one camera to the panel, so call it once per camera.
            var streamConfig = new StreamConfigurationControl();
            var vxStreams = new List<VxStreams>();
            streamConfig.lblCameraName.Tag = cam.Id;
            streamConfig.lblCameraName.Text = cam.CommonName;
            // With no data sources, or no match for the camera id, the combo box is bound to an
            // empty list.
            var dataSource = dataSources?.Find(x => x.Id == cam.Id);
            var dataInterfaces = dataSource?.DataInterfaces;
            // count numbers only interfaces with a blank encoding id, giving Stream1, Stream2 and
            // so on. streamId numbers every interface from 0 in list order.
            int count = 0;
            int streamId = 0;

            if (dataInterfaces != null)
            {
                foreach (var datainterface in dataInterfaces)
                {
                    var vxStream = new VxStreams();
                    string encodingId = String.Empty;
                    string resolution = String.Empty;
                    string md_unicast = String.Empty;

                    if (!String.IsNullOrWhiteSpace(datainterface.DataEncodingId))
                    {
                        encodingId = datainterface.DataEncodingId;
                    }
                    else
                    {
                        encodingId = "Stream" + ++count;
                    }
                    // Resolution is left out unless both dimensions are non-zero.
                    if (datainterface.XResolution != 0 && datainterface.YResolution != 0)
                    {
                        resolution = "_" + datainterface.XResolution + "x" + datainterface.YResolution;
                    }
                    if (datainterface.SupportsMulticast)
                        md_unicast = "_Multicast";
                    else
                        md_unicast = "_Unicast";
                    // For example, protocol RTSP, encoding H264, 1920x1080 and multicast give
                    // "RTSP_H264_1920x1080_Multicast".
                    vxStream.StreamMode = datainterface.Protocol + "_" + encodingId + resolution + md_unicast;
                    vxStream.StreamId = streamId++;
                    vxStreams.Add(vxStream);
                }
            }

            streamConfig.cmbStreamName.DataSource = vxStreams;
            streamConfig.cmbStreamName.ValueMember = "StreamId";
            streamConfig.cmbStreamName.DisplayMember = "StreamMode";

            // The handler is attached after binding, so binding the list writes no metadata. Only
            // a later selection change stores the index.
            streamConfig.cmbStreamName.SelectedIndexChanged += (sender, args) =>
            {
                //Update camera Metadata
                SetCameraMetadata(cam, sender);
            };

            streamConfig.cmbStreamName.Refresh();

            pnlCameraStreams.Controls.Add(streamConfig);
            pnlCameraStreams.Refresh();
        }

        /// <summary>
        ///     Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">Identifies if component code should be disposed</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && _components != null)
                _components.Dispose();

            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        ///     Required method for Designer support - do not modify
        ///     the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            pnlCameraStreams = new FlowLayoutPanel();
            btnOK = new global::MetroFramework.Controls.MetroButton();
            btnCancel = new global::MetroFramework.Controls.MetroButton();
            SuspendLayout();
            // 
            // pnlCameraStreams
            // 
            pnlCameraStreams.AutoScroll = true;
            pnlCameraStreams.Location = new System.Drawing.Point(24, 63);
            pnlCameraStreams.Name = "pnlCameraStreams";
            pnlCameraStreams.Size = new System.Drawing.Size(618, 296);
            pnlCameraStreams.TabIndex = 0;
            // 
            // btnOK
            // 
            btnOK.Location = new System.Drawing.Point(378, 384);
            btnOK.Name = "btnOK";
            btnOK.Size = new System.Drawing.Size(75, 23);
            btnOK.TabIndex = 1;
            btnOK.Text = "OK";
            btnOK.UseSelectable = true;
            btnOK.Click += btnOK_Click;
            // 
            // btnCancel
            // 
            btnCancel.Location = new System.Drawing.Point(465, 384);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new System.Drawing.Size(75, 23);
            btnCancel.TabIndex = 2;
            btnCancel.Text = "Cancel";
            btnCancel.UseSelectable = true;
            btnCancel.Click += btnCancel_Click;
            // 
            // StreamConfiguration
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            AutoSize = true;
            ClientSize = new System.Drawing.Size(665, 430);
            Controls.Add(btnCancel);
            Controls.Add(btnOK);
            Controls.Add(pnlCameraStreams);
            MaximizeBox = false;
            Movable = false;
            Name = "StreamConfiguration";
            Resizable = false;
            Style = global::MetroFramework.MetroColorStyle.Green;
            Text = "Stream Configuration";
            ResumeLayout(false);
        }
        #endregion
    }
}
