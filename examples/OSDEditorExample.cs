using System;
using System.Drawing;
using System.Windows.Forms;
using Zenvito.Client.Sources;
using Zenvito.Client.Sources.UI;

namespace Examples
{
    // 008: an OSD editor on a form over an overlay that keeps what it is given (the stand-in of a
    // rendered camera's overlay); prints the settings the editor hands to the overlay.
    internal static class OSDEditorExample
    {
        public static int Run(string[] args)
        {
            var overlay = new VideoOverlay();
            var settings = new VideoOSDSettings();
            settings.SetOverlayPosition(VideoOverlayItems.CameraName, new Point(5, 5), 0);
            settings.SetOverlayPosition(VideoOverlayItems.Time, new Point(70, 90), 8);
            settings.SetOverlayColor(VideoOverlayItems.Time, VideoOverlayLayer.Shadow, true, Color.Gray);

            using (var form = new Form { ClientSize = new Size(650, 250), Text = "OSD" })
            using (var editor = new OSDEditor { Dock = DockStyle.Fill })
            {
                editor.SettingsChangedEvent += () => Console.WriteLine("settings changed");
                form.Controls.Add(editor);
                form.Shown += (sender, e) =>
                {
                    editor.VideoOverlay = overlay;
                    editor.OSDSettings = settings;
                    form.Close();
                };
                Application.Run(form);
            }

            VideoOSDSettings result = overlay.GetOSDSettings();
            foreach (VideoOverlayItems item in result.Items)
            {
                VideoOverlayDescriptor d = result[item];
                Console.WriteLine("{0}: at {1}% format {2}, font {3} {4}%, shadow {5} {6}", item, d.Position, d.PositionFormat,
                    d.FontName, d.FontHeight, d.Visible[(int)VideoOverlayLayer.Shadow] ? "on" : "off", d.Colors[(int)VideoOverlayLayer.Shadow].Name);
            }
            return 0;
        }
    }
}
