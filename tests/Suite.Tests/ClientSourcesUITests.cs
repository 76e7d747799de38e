using System;
using System.ComponentModel.Design;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using Zenvito.Client.Sources;
using Zenvito.Client.Sources.UI;

namespace Suite.Tests
{
    public class ClientSourcesUITests
    {
        // A render destination whose mouse input a test can send.
        private sealed class Target : Control
        {
            public Target() { SetStyle(ControlStyles.Selectable, true); }
            public void Press(int x, int y) { OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); }
            public void Drag(int x, int y) { OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, x, y, 0)); }
            public void Release(int x, int y) { OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); }
            public void Wheel(int x, int y, int delta) { OnMouseWheel(new MouseEventArgs(MouseButtons.None, 0, x, y, delta)); }
        }

        private static IStreamRenderInfo Render(Form form, Target target)
        {
            target.Size = new Size(160, 120);
            form.Controls.Add(target);
            form.Show();
            return new RecorderCamera(1, "Lobby").Render(target);
        }

        [Fact]
        public void TimeFormat_ConvertsWithTheRecordersBias()
        {
            int changes = 0;
            EventHandler handler = (s, e) => changes++;
            ApplicationTimeFormat.SelectedTimeFormatChanged += handler;
            ApplicationTimeFormat.SelectedTimeFormatChanged += handler;
            ApplicationTimeFormat.SelectedTimeFormat = ClientTimeFormat.GMTTime;
            ApplicationTimeFormat.SelectedTimeFormat = ClientTimeFormat.GMTTime;
            ApplicationTimeFormat.SelectedTimeFormatChanged -= handler;
            ApplicationTimeFormat.SelectedTimeFormat = ClientTimeFormat.ClientLocalTime;
            Assert.Equal(1, changes);

            var recorder = SystemFactory.SetUpRecorder("127.0.0.1", 18772, "admin", "secret");
            SystemFactory.FindOrCreateSystem<IDVRSystem>("127.0.0.1", 18772, "admin", "secret").Open();
            recorder.RecorderLocalTimeBias = TimeSpan.FromHours(-5);
            DateTime noon = DateTime.UtcNow.Date.AddHours(12);
            DateTime server = ApplicationTimeFormat.ConvertTime(recorder, noon, ClientTimeFormat.GMTTime, ClientTimeFormat.ServerLocalTime);
            Assert.Equal(noon.AddHours(-5).TimeOfDay, server.TimeOfDay);
            Assert.Equal(noon, ApplicationTimeFormat.ConvertTime(recorder, server, ClientTimeFormat.ServerLocalTime, ClientTimeFormat.GMTTime));
            Assert.Equal(noon.ToLocalTime(), ApplicationTimeFormat.ConvertTime(recorder, noon, ClientTimeFormat.GMTTime, ClientTimeFormat.ClientLocalTime));

        }

        [Fact]
        public void MotionMask_PaintsAndHandsTheMaskToTheOverlay()
        {
            using (var form = new Form())
            {
                var target = new Target();
                var info = Render(form, target);
                var control = new MotionMaskControl { RenderInfo = info, Enabled = true };
                int changes = 0;
                control.MaskChanged += (s, e) => changes++;
                Assert.True(control.Visible);

                // A wide target: the 4:3 video has side bars of 40 pixels.
                target.Size = new Size(240, 120);
                target.Press(41, 1);
                target.Release(41, 1);
                Assert.True(info.VideoOverlay.GetMotionMask()[0]);
                Assert.StartsWith("10", control.MaskString);

                control.InvertMask();
                Assert.False(info.VideoOverlay.GetMotionMask()[0]);
                Assert.True(info.VideoOverlay.GetMotionMask()[1]);

                control.ClearMask();
                control.MaskString = "0011";
                int columns, rows;
                byte[] mask;
                Assert.True(control.GetMotionMask(out columns, out rows, out mask));
                Assert.Equal(16 * 12, columns * rows);
                Assert.Equal(new byte[] { 0, 0, 1, 1, 0 }, mask.Take(5));
                Assert.Equal(4, changes);

                // Set again, the same render info is hooked once: one press sets one cell.
                control.RenderInfo = info;
                control.Enabled = true;
                target.Press(41, 1);
                target.Release(41, 1);
                Assert.True(info.VideoOverlay.GetMotionMask()[0]);
                // Once disposed there is no mask to give.
                control.Dispose();
                Assert.False(control.GetMotionMask(out columns, out rows, out mask));
            }
        }

        [Fact]
        public void DigitalZoom_ZoomsWithTheWheelAndPansByDragging()
        {
            using (var form = new Form())
            {
                var target = new Target();
                var info = Render(form, target);
                using (var zoom = new DigitalZoomControl(info))
                {
                    target.Focus();
                    int x, y, z;
                    target.Wheel(40, 30, 240);
                    info.VideoOverlay.GetVisibleRegion(out x, out y, out z);
                    Assert.Equal(new[] { 25, 25, 140 }, new[] { x, y, z });

                    target.Press(80, 60);
                    target.Drag(96, 60);
                    info.VideoOverlay.GetVisibleRegion(out x, out y, out z);
                    Assert.Equal(new[] { 15, 25, 140 }, new[] { x, y, z });

                    target.Wheel(40, 30, -480);
                    info.VideoOverlay.GetVisibleRegion(out x, out y, out z);
                    Assert.Equal(new[] { 50, 50, 100 }, new[] { x, y, z });
                }
            }
        }

        [Fact]
        public void PTZUIControl_MovesTowardsThePressedPointUntilReleased()
        {
            using (var form = new Form())
            {
                var target = new Target { Size = new Size(160, 120) };
                form.Controls.Add(target);
                form.Show();
                var ptz = new PTZControl();
                using (new PTZUIControl(new RecorderCamera(3, "Gate", ptz).Render(target)))
                {
                    target.Press(0, 120);
                    Assert.Equal(new[] { -100, -100 }, new[] { ptz.Pan, ptz.Tilt });
                    target.Release(0, 120);
                    target.Press(80, 6);
                    Assert.Equal(new[] { 0, 90 }, new[] { ptz.Pan, ptz.Tilt });
                    target.Release(80, 6);
                    Assert.Equal(new[] { 0, 0 }, new[] { ptz.Pan, ptz.Tilt });
                }
            }
        }

        [Fact]
        public void OSDEditor_CopiesItsSettingsToTheOverlay()
        {
            var overlay = new VideoOverlay();
            var settings = new VideoOSDSettings();
            settings.SetOverlayPosition(VideoOverlayItems.Time, new Point(10, 20), 4);
            settings.SetOverlayColor(VideoOverlayItems.Time, VideoOverlayLayer.Shadow, true, Color.Blue);
            using (var editor = new OSDEditor())
            {
                int changes = 0;
                editor.SettingsChangedEvent += () => changes++;
                editor.VideoOverlay = overlay;
                editor.OSDSettings = settings;
                editor.EditableItems = VideoOverlayItems.Time | VideoOverlayItems.Date;

                var copied = overlay.GetOSDSettings()[VideoOverlayItems.Time];
                Assert.Equal(new Point(10, 20), copied.Position);
                Assert.Equal(4, copied.PositionFormat);
                Assert.True(copied.Visible[(int)VideoOverlayLayer.Shadow]);
                Assert.Equal(Color.Blue, copied.Colors[(int)VideoOverlayLayer.Shadow]);
                Assert.Equal(2, changes);
                var picker = (VideoOverlayItemsPicker)editor.Controls.Find("_chkEnabledItems", true).Single();
                Assert.Equal(new[] { "Date", "Time" }, picker.Items.Cast<ListViewItem>().Select(i => i.Text).OrderBy(t => t));
            }
        }

        [Fact]
        public void SelectableLabel_IsSelectedThroughItsContainerAndStaysInside()
        {
            using (var container = new ServicableContainer())
            using (var parent = new Panel { Size = new Size(400, 300) })
            {
                var probe = new System.ComponentModel.Component();
                container.Add(probe);
                var services = (IServiceContainer)probe.Site.GetService(typeof(IServiceContainer));
                var selection = new SelectionService();
                services.AddService(typeof(ISelectionService), selection);
                var label = new SelectableLabel(container) { Text = "Camera name", Size = new Size(60, 20) };
                var other = new SelectableLabel(container) { Text = "Time" };
                parent.Controls.Add(label);
                int selectedChanges = 0;
                label.IsSelectedChanged += (s, e) => selectedChanges++;

                selection.SetSelectedComponents(new object[] { label, other });
                Assert.True(label.IsSelected && label.IsPrimarySelection);
                selection.SetSelectedComponents(new object[] { other });
                Assert.False(label.IsSelected);
                Assert.Equal(2, selectedChanges);

                label.Location = new Point(-50, 1000);
                Assert.True(label.Left >= -label.Padding.Left && label.Top < 300);
                Assert.Equal(new Point(0 - label.Padding.Left, 300 - label.DisplayRectangle.Height - label.Padding.Bottom),
                    label.GetLocationClip(new Point(-5, 900), parent.DisplayRectangle));
            }
        }
    }
}
