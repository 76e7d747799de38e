using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// A drop-down of the installed font families, each drawn in its own font at FontSize.
    /// </summary>
    public class FontComboBox : ComboBox
    {
        private float _fontSize = 12F;

        public FontComboBox()
        {
            foreach (FontFamily family in FontFamily.Families)
                Items.Add(family);
        }

        /// <summary>The point size the families are drawn in.</summary>
        [DefaultValue(12F)]
        public float FontSize
        {
            get { return _fontSize; }
            set { _fontSize = value; }
        }

        /// <summary>The name of the selected family; "" when none is selected or the name is not installed.</summary>
        [DefaultValue("")]
        public string SelectedFontName
        {
            get
            {
                var family = SelectedItem as FontFamily;
                return family != null ? family.Name : string.Empty;
            }
            set
            {
                int index = -1;
                for (int i = 0; i < Items.Count; i++)
                    if (((FontFamily)Items[i]).Name == value)
                        index = i;
                SelectedIndex = index;
            }
        }

        protected override void OnMeasureItem(MeasureItemEventArgs e)
        {
            e.ItemHeight = (int)Math.Ceiling(FontSize * 96 / 72) + 4;
            base.OnMeasureItem(e);
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index >= 0)
            {
                var family = (FontFamily)Items[e.Index];
                FontStyle style = family.IsStyleAvailable(FontStyle.Regular) ? FontStyle.Regular : FontStyle.Bold;
                using (var font = new Font(family, FontSize, style))
                using (var brush = new SolidBrush(e.ForeColor))
                {
                    e.Graphics.DrawString(family.Name, font, brush, e.Bounds);
                }
            }
            e.DrawFocusRectangle();
            base.OnDrawItem(e);
        }
    }
}
