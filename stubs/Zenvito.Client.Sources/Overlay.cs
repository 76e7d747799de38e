// Stand-in for the client SDK's video overlay: the on-screen display (OSD) items drawn over video,
// their fonts, positions and colours, the visible region of a digital zoom and the motion mask.
// The renderer that draws them is not here; VideoOverlay keeps what it is given.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace Zenvito.Client.Sources
{
    [Flags]
    public enum VideoOverlayItems
    {
        None = 0,
        CameraName = 0x01,
        Date = 0x02,
        Time = 0x04,
        Font = 0x08,
        Background = 0x10,
        MotionMask = 0x20,
        All = CameraName | Date | Time | Font | Background,
    }

    /// <summary>The layers of an overlay item; the value indexes VideoOverlayDescriptor.Colors and Visible.</summary>
    public enum VideoOverlayLayer
    {
        Background = 0,
        Shadow = 1,
        Text = 2,
        UserContent = 3,
    }

    /// <summary>
    /// How one overlay item is drawn: position (percent of the picture), alignment format, font
    /// (name and height in percent of the picture height), and a colour and visibility per layer.
    /// </summary>
    public class VideoOverlayDescriptor
    {
        public VideoOverlayDescriptor()
        {
            FontName = FontFamily.GenericMonospace.Name;
            FontHeight = 5;
            Colors = new[] { Color.Transparent, Color.Gray, Color.White, Color.FromArgb(150, Color.Red) };
            Visible = new[] { false, false, true, true };
        }

        public Point Position { get; set; }
        public int PositionFormat { get; set; }
        public string FontName { get; set; }
        public int FontHeight { get; set; }
        public Color[] Colors { get; private set; }
        public bool[] Visible { get; private set; }

        public VideoOverlayDescriptor Clone()
        {
            var copy = (VideoOverlayDescriptor)MemberwiseClone();
            copy.Colors = (Color[])Colors.Clone();
            copy.Visible = (bool[])Visible.Clone();
            return copy;
        }
    }

    /// <summary>The OSD of a camera: the enabled items and a descriptor per item.</summary>
    public class VideoOSDSettings
    {
        private readonly Dictionary<VideoOverlayItems, VideoOverlayDescriptor> _descriptors = new Dictionary<VideoOverlayItems, VideoOverlayDescriptor>();

        public VideoOverlayItems EnabledItems { get; set; }

        /// <summary>The descriptor of the item, made with default values on first use.</summary>
        public VideoOverlayDescriptor this[VideoOverlayItems item]
        {
            get
            {
                VideoOverlayDescriptor descriptor;
                if (!_descriptors.TryGetValue(item, out descriptor))
                    _descriptors[item] = descriptor = new VideoOverlayDescriptor();
                return descriptor;
            }
        }

        public IEnumerable<VideoOverlayItems> Items { get { return _descriptors.Keys; } }

        public void SetOverlayColor(VideoOverlayItems item, VideoOverlayLayer layer, bool visible, Color color)
        {
            this[item].Colors[(int)layer] = color;
            this[item].Visible[(int)layer] = visible;
        }

        public void SetOverlayFont(VideoOverlayItems item, int fontHeight, string fontName)
        {
            this[item].FontHeight = fontHeight;
            this[item].FontName = fontName;
        }

        public void SetOverlayPosition(VideoOverlayItems item, Point position, int format)
        {
            this[item].Position = position;
            this[item].PositionFormat = format;
        }

        /// <summary>Hands the enabled items and every item's font, position and colours to the overlay.</summary>
        public void CopyTo(IVideoOverlay overlay)
        {
            overlay.EnabledItems = EnabledItems;
            foreach (var entry in _descriptors)
            {
                overlay.SetOverlayFont(entry.Key, entry.Value.FontHeight, entry.Value.FontName);
                overlay.SetOverlayPosition(entry.Key, entry.Value.Position, entry.Value.PositionFormat);
                foreach (VideoOverlayLayer layer in Enum.GetValues(typeof(VideoOverlayLayer)))
                    overlay.SetOverlayColor(entry.Key, layer, entry.Value.Visible[(int)layer], entry.Value.Colors[(int)layer]);
            }
        }

        public VideoOSDSettings Clone()
        {
            var copy = new VideoOSDSettings { EnabledItems = EnabledItems };
            foreach (var entry in _descriptors)
                copy._descriptors[entry.Key] = entry.Value.Clone();
            return copy;
        }
    }

    public interface IVideoOverlay
    {
        VideoOverlayItems EnabledItems { get; set; }
        bool IgnoreAspectRatio { get; set; }
        VideoOSDSettings GetOSDSettings();
        void SetOverlayColor(VideoOverlayItems item, VideoOverlayLayer layer, bool visible, Color color);
        void GetOverlayColor(VideoOverlayItems item, VideoOverlayLayer layer, out bool visible, out Color color);
        void SetOverlayFont(VideoOverlayItems item, int fontHeight, string fontName);
        void SetOverlayPosition(VideoOverlayItems item, Point position, int format);
        void SetVisibleRegion(int x, int y, int zoom);
        void GetVisibleRegion(out int x, out int y, out int zoom);
        void SetMotionMask(Mask mask);
        Mask GetMotionMask();
        void GetRawMotionMask(ref int columns, ref int rows, ref Array mask);
        void GetCurrentImage(bool original, ref Bitmap image, ref double aspectRatio);
    }

    /// <summary>
    /// The overlay of a rendered camera. There is no renderer here, so it only keeps what it is
    /// given: the OSD settings, the visible region (centre in percent and zoom in percent, 50, 50,
    /// 100 showing the whole picture) and the motion mask; it has no current image.
    /// </summary>
    public class VideoOverlay : IVideoOverlay
    {
        /// <summary>The items an OSD editor offers, with their display names.</summary>
        public static readonly IDictionary<VideoOverlayItems, string> BrowsableItems = new Dictionary<VideoOverlayItems, string>
        {
            { VideoOverlayItems.CameraName, "Camera name" },
            { VideoOverlayItems.Date, "Date" },
            { VideoOverlayItems.Time, "Time" },
            { VideoOverlayItems.Font, "Text" },
            { VideoOverlayItems.Background, "Background" },
            { VideoOverlayItems.MotionMask, "Motion mask" },
            { VideoOverlayItems.All, "All" },
        };

        private readonly VideoOSDSettings _settings = new VideoOSDSettings();
        private int _x = 50, _y = 50, _zoom = 100;
        private Mask _mask = new Mask();

        public VideoOverlayItems EnabledItems
        {
            get { return _settings.EnabledItems; }
            set { _settings.EnabledItems = value; }
        }

        public bool IgnoreAspectRatio { get; set; }

        public VideoOSDSettings GetOSDSettings()
        {
            return _settings.Clone();
        }

        public void SetOverlayColor(VideoOverlayItems item, VideoOverlayLayer layer, bool visible, Color color)
        {
            _settings.SetOverlayColor(item, layer, visible, color);
        }

        public void GetOverlayColor(VideoOverlayItems item, VideoOverlayLayer layer, out bool visible, out Color color)
        {
            visible = _settings[item].Visible[(int)layer];
            color = _settings[item].Colors[(int)layer];
        }

        public void SetOverlayFont(VideoOverlayItems item, int fontHeight, string fontName)
        {
            _settings.SetOverlayFont(item, fontHeight, fontName);
        }

        public void SetOverlayPosition(VideoOverlayItems item, Point position, int format)
        {
            _settings.SetOverlayPosition(item, position, format);
        }

        public void SetVisibleRegion(int x, int y, int zoom)
        {
            _x = x;
            _y = y;
            _zoom = zoom;
        }

        public void GetVisibleRegion(out int x, out int y, out int zoom)
        {
            x = _x;
            y = _y;
            zoom = _zoom;
        }

        public void SetMotionMask(Mask mask)
        {
            _mask = mask.Clone();
        }

        public Mask GetMotionMask()
        {
            return _mask.Clone();
        }

        public void GetRawMotionMask(ref int columns, ref int rows, ref Array mask)
        {
            columns = _mask.Columns;
            rows = _mask.Rows;
            var bytes = new byte[_mask.Count];
            for (int i = 0; i < bytes.Length; i++)
                bytes[i] = (byte)(_mask[i] ? 1 : 0);
            mask = bytes;
        }

        public void GetCurrentImage(bool original, ref Bitmap image, ref double aspectRatio)
        {
            image = null;
            aspectRatio = 0;
        }
    }

    /// <summary>
    /// A motion mask: a grid of Columns by Rows cells, each set (watched for motion) or not. Cells
    /// are numbered row by row. Changing the grid size clears it.
    /// </summary>
    public class Mask
    {
        private int _columns = 16;
        private int _rows = 12;
        private bool[] _cells = new bool[16 * 12];

        public int Columns
        {
            get { return _columns; }
            set { Resize(value, _rows); }
        }

        public int Rows
        {
            get { return _rows; }
            set { Resize(_columns, value); }
        }

        public int Count
        {
            get { return _cells.Length; }
        }

        public bool this[int index]
        {
            get { return _cells[index]; }
            set { _cells[index] = value; }
        }

        /// <summary>The cell at column X, row Y.</summary>
        public bool this[Point cell]
        {
            get { return _cells[cell.Y * _columns + cell.X]; }
            set { _cells[cell.Y * _columns + cell.X] = value; }
        }

        /// <summary>The cell under a point of the video rectangle; points outside go to the nearest cell.</summary>
        public int GetIndex(PointF location, RectangleF videoRect)
        {
            if (videoRect.Width <= 0 || videoRect.Height <= 0)
                return 0;
            int column = (int)((location.X - videoRect.X) * _columns / videoRect.Width);
            int row = (int)((location.Y - videoRect.Y) * _rows / videoRect.Height);
            column = Math.Max(0, Math.Min(_columns - 1, column));
            row = Math.Max(0, Math.Min(_rows - 1, row));
            return row * _columns + column;
        }

        public void Set(PointF location, RectangleF videoRect)
        {
            _cells[GetIndex(location, videoRect)] = true;
        }

        public void Unset(PointF location, RectangleF videoRect)
        {
            _cells[GetIndex(location, videoRect)] = false;
        }

        public void Clear()
        {
            Array.Clear(_cells, 0, _cells.Length);
        }

        public void Invert()
        {
            for (int i = 0; i < _cells.Length; i++)
                _cells[i] = !_cells[i];
        }

        public Mask Clone()
        {
            var copy = (Mask)MemberwiseClone();
            copy._cells = (bool[])_cells.Clone();
            return copy;
        }

        /// <summary>Follows the grid and its cells, so a changed mask hashes differently.</summary>
        public override int GetHashCode()
        {
            int hash = _columns * 397 ^ _rows;
            for (int i = 0; i < _cells.Length; i++)
                if (_cells[i])
                    hash = hash * 31 + i + 1;
            return hash;
        }

        public override bool Equals(object obj)
        {
            var other = obj as Mask;
            return other != null && other._columns == _columns && other._rows == _rows && other._cells.SequenceEqual(_cells);
        }

        private void Resize(int columns, int rows)
        {
            if (columns == _columns && rows == _rows)
                return;
            _columns = columns;
            _rows = rows;
            _cells = new bool[columns * rows];
        }
    }
}
