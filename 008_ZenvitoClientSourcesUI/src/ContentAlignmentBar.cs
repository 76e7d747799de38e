using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Nine radio buttons in a 3 by 3 grid that pick a ContentAlignment.
    /// </summary>
    public class ContentAlignmentBar : UserControl
    {
        private static readonly ContentAlignment[] Alignments =
        {
            ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight,
            ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight,
            ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight,
        };

        private readonly RadioButton[] _buttons = new RadioButton[9];
        private ContentAlignment _alignment = ContentAlignment.MiddleCenter;

        public event EventHandler AlignmentChanged;

        public ContentAlignmentBar()
        {
            var grid = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 3, RowCount = 3 };
            for (int i = 0; i < 9; i++)
            {
                var button = new RadioButton
                {
                    Appearance = Appearance.Button,
                    Dock = DockStyle.Fill,
                    Margin = new Padding(1),
                    Tag = Alignments[i],
                    Checked = Alignments[i] == _alignment,
                };
                button.CheckedChanged += Button_CheckedChanged;
                _buttons[i] = button;
                grid.Controls.Add(button, i % 3, i / 3);
            }
            for (int i = 0; i < 3; i++)
            {
                grid.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 33.3F));
                grid.RowStyles.Add(new RowStyle(SizeType.Percent, 33.3F));
            }
            Controls.Add(grid);
            Size = new Size(66, 66);
        }

        [DefaultValue(ContentAlignment.MiddleCenter)]
        public ContentAlignment Alignment
        {
            get { return _alignment; }
            set
            {
                if (_alignment == value)
                    return;
                _alignment = value;
                foreach (var button in _buttons)
                    button.Checked = (ContentAlignment)button.Tag == value;
                var handler = AlignmentChanged;
                if (handler != null)
                    handler(this, EventArgs.Empty);
            }
        }

        private void Button_CheckedChanged(object sender, EventArgs e)
        {
            var button = (RadioButton)sender;
            if (button.Checked)
                Alignment = (ContentAlignment)button.Tag;
        }
    }
}
