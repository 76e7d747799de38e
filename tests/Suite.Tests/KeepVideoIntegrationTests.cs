using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using CPPCli;
using Dranetia.Keep.VideoIntegration.Common;
using Dranetia.Keep.VideoIntegration.DigitalSentry;
using Dranetia.Keep.VideoIntegration.VideoXpert;
using Newtonsoft.Json;
using Xunit;
using Zenvito.Client.Sources;
using System.Windows.Forms.Integration;
using Feenics.Keep.Windows.Contracts.VideoPlayer;
using Camera = Feenics.Keep.Windows.Contracts.VideoPlayer.Camera;

// Mono's WinForms is not safe for controls made on several threads at once, and these tests pump
// the message loop of theirs: the test classes run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Suite.Tests
{
    public class KeepVideoIntegrationTests
    {
        [Fact]
        public void StreamConfiguration_WritesTheChosenStreamIntoTheCameraMetadata()
        {
            var source = new DataSource { Id = "7" };
            source.DataInterfaces.Add(new DataInterface { Protocol = DataInterface.StreamProtocols.Http });
            source.DataInterfaces.Add(new DataInterface { Protocol = DataInterface.StreamProtocols.RtspSdp, DataEncodingId = "H264", XResolution = 1920, YResolution = 1080, SupportsMulticast = true });
            var camera = new Camera { Id = "7", CommonName = "Lobby_VX_", Metadata = JsonConvert.SerializeObject(new CameraMetadata { UniqueKey = "admin|127.0.0.1" }) };
            var other = new Camera { Id = "8", CommonName = "Dock_VX_" };

            using (var form = new StreamConfiguration())
            {
                form.SelectStream(new List<DataSource> { source }, camera);
                form.SelectStream(new List<DataSource> { source }, other);
                form.Show();
                var rows = form.pnlCameraStreams.Controls.OfType<StreamConfigurationControl>().ToList();
                Assert.Equal(2, rows.Count);
                var streams = (List<VxStreams>)rows[0].cmbStreamName.DataSource;
                Assert.Equal(new[] { "Http_Stream1_Unicast", "RtspSdp_H264_1920x1080_Multicast" }, streams.Select(s => s.StreamMode));
                Assert.Empty((List<VxStreams>)rows[1].cmbStreamName.DataSource);

                rows[0].cmbStreamName.SelectedIndex = 1;
                var metadata = JsonConvert.DeserializeObject<CameraMetadata>(camera.Metadata);
                Assert.Equal(1, metadata.Index);
                Assert.Equal("admin|127.0.0.1", metadata.UniqueKey);
                Assert.Null(other.Metadata);
            }
        }

        [Fact]
        public async System.Threading.Tasks.Task DigitalSentry_ConnectsAndImportsTheRecordersCameras()
        {
            var recorder = SystemFactory.SetUpRecorder("127.0.0.1", 18600, "operator", "secret");
            recorder.Cameras.Add(new RecorderCamera(1, "Lobby", new PTZControl()));
            recorder.Cameras.Add(new RecorderCamera(2, "Dock"));

            // The host gets no view: a WinForms control would take over this thread's
            // synchronization context, and nothing pumps it here.
            var host = new WindowsFormsHost();
            Assert.Throws<ArgumentException>(() => new DigitalSentryControl("127.0.0.1", "operator", "wrong", 18600, host, "Site1"));
            Assert.Throws<ArgumentException>(() => new DigitalSentryControl("127.0.0.1", "operator", "secret", 18609, host, "Site1"));
            using (var control = new DigitalSentryControl("127.0.0.1", "operator", "secret", 18600, host, "Site1"))
            {
                var cameras = await control.ImportCamerasAsync();
                Assert.Equal(new[] { "Lobby_DS_Site1", "Dock_DS_Site1" }, cameras.Select(c => c.CommonName));
                Assert.Equal(new[] { "1", "2" }, cameras.Select(c => c.Id));
                Assert.Equal(new[] { true, false }, cameras.Select(c => c.IsPTZ));
                Assert.Equal("operator|127.0.0.1", JsonConvert.DeserializeObject<CameraMetadata>(cameras[0].Metadata).UniqueKey);

                // Nothing is rendering yet: the snapshot is empty and the transport has no rate.
                await control.SetCameraAsync(cameras[1]);
                Assert.Empty(control.TakeSnapshot());
                Assert.Equal(0, control.Forward());
                await control.SetCameraAsync(new Camera { Id = "9" });
                Assert.Null(control.TakeSnapshot());
            }
        }

        [Fact]
        public void DigitalSentry_PlaysLiveAndRecordedVideoAndMovesThePTZHead()
        {
            var ptz = new PTZControl();
            SystemFactory.SetUpRecorder("127.0.0.1", 18601, "operator", "secret").Cameras.Add(new RecorderCamera(1, "Lobby", ptz));
            var host = new WindowsFormsHost { Child = new VideoViewForm() };
            // Searches complete on the UI thread's message loop, as in the host; DoEvents pumps it.
            var context = SynchronizationContext.Current;
            SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());

            using (var control = new DigitalSentryControl("127.0.0.1", "operator", "secret", 18601, host))
            {
                control.SetCameraAsync(new Camera { Id = "1" });
                control.Live();
                Assert.Contains(StreamRenderInfoCollection.Instance, r => r.RenderDestination == host.Child);
                control.PanTilt(PanTiltType.UpLeft);
                Assert.Equal(-40, ptz.Pan);
                Assert.Equal(40, ptz.Tilt);
                control.Zoom(ZoomType.In);
                Assert.Equal(1, ptz.Zoom);
                control.Zoom(ZoomType.Stop);
                Assert.Equal(0, ptz.Zoom);

                DateTime start = DateTime.Now.AddHours(-1);
                control.Playback(start, start.AddMinutes(10));
                Assert.True(SpinWait.SpinUntil(() => { Application.DoEvents(); return control.Forward() != 0; }, 5000));
                Assert.Equal(4, control.Forward());
                Assert.Equal(-2, control.Rewind());

                DateTime seek = start.AddMinutes(5);
                control.Seek(seek);
                Assert.True(SpinWait.SpinUntil(() => { Application.DoEvents(); return control.PlaybackPosition() == seek; }, 5000));
                Assert.Single(StreamRenderInfoCollection.Instance, r => r.RenderDestination == host.Child);
                control.ExportClip(System.IO.Path.Combine(System.IO.Path.GetTempPath(), "lobby.mp4"));
            }
            SynchronizationContext.SetSynchronizationContext(context);
        }

        [Fact]
        public void VideoXpert_StopsAtTheLicenceRefusal()
        {
            Assert.Throws<ArgumentException>(() => new VideoXpertControl("127.0.0.1", "admin", "secret", 443, new WindowsFormsHost()));
        }
    }
}
