using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// A checked list of the overlay items in VisibleItems; Value holds the checked ones.
    /// </summary>
    public class VideoOverlayItemsPicker : ListView
    {
        private VideoOverlayItems _visibleItems;
        private VideoOverlayItems _value;
        private bool _filling;

        public event EventHandler ValueChanged;

        private bool _transparent;

        public VideoOverlayItemsPicker()
        {
            VisibleItems = VideoOverlayItems.All;
        }

        /// <summary>
        /// A transparent background shows the parent's background colour, which a list view can't
        /// draw through on every platform.
        /// </summary>
        public override System.Drawing.Color BackColor
        {
            get { return base.BackColor; }
            set
            {
                _transparent = value.A < 255;
                base.BackColor = _transparent ? (Parent != null ? Parent.BackColor : System.Drawing.SystemColors.Window) : value;
            }
        }

        protected override void OnParentBackColorChanged(EventArgs e)
        {
            if (_transparent && Parent != null)
                base.BackColor = Parent.BackColor;
            base.OnParentBackColorChanged(e);
        }

        protected override void OnParentChanged(EventArgs e)
        {
            if (_transparent && Parent != null)
                base.BackColor = Parent.BackColor;
            base.OnParentChanged(e);
        }

        /// <summary>The items offered; each becomes one checkable entry.</summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public VideoOverlayItems VisibleItems
        {
            get { return _visibleItems; }
            set
            {
                _visibleItems = value;
                Fill();
            }
        }

        /// <summary>The checked items.</summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public VideoOverlayItems Value
        {
            get { return _value; }
            set
            {
                if (_value == value)
                    return;
                _value = value;
                _filling = true;
                foreach (ListViewItem item in Items)
                    item.Checked = (value & (VideoOverlayItems)item.Tag) == (VideoOverlayItems)item.Tag;
                _filling = false;
                OnValueChanged(EventArgs.Empty);
            }
        }

        protected virtual void OnValueChanged(EventArgs e)
        {
            var handler = ValueChanged;
            if (handler != null)
                handler(this, e);
        }

        protected override void OnItemChecked(ItemCheckedEventArgs e)
        {
            base.OnItemChecked(e);
            if (_filling)
                return;
            var item = (VideoOverlayItems)e.Item.Tag;
            Value = e.Item.Checked ? _value | item : _value & ~item;
        }

        private void Fill()
        {
            _filling = true;
            Items.Clear();
            foreach (var entry in VideoOverlay.BrowsableItems)
            {
                if (entry.Key == VideoOverlayItems.All || (_visibleItems & entry.Key) != entry.Key)
                    continue;
                Items.Add(new ListViewItem(entry.Value) { Tag = entry.Key, Checked = (_value & entry.Key) == entry.Key });
            }
            _filling = false;
        }
    }
}
