/*
 * Implements an on-screen-display editor control: a preview panel shows a frame from the attached
 * IVideoOverlay behind one movable SelectableLabel per enabled overlay item, and tabs let the user
 * pick items, font, alignment and layer colours. VideoOSDSettings holds the state. Replacing or
 * resizing rebuilds the labels through GenerateSelectionLabels, selecting a label loads its
 * descriptor into the tabs through PushSettingsToUI, and edits or label moves are written back to
 * the settings, announced by SettingsChangedEvent and copied to the overlay by
 * PushSettingsToOverlay. Positions and font heights are kept as percentages of the preview panel.
 * One _bindingSuspended flag keeps the handlers from reacting to changes the code makes itself.
 */
namespace Zenvito.Client.Sources.UI {
    using Properties;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.ComponentModel.Design;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;
    using Zenvito.Client.UI.Windows;

    /// <summary>
    /// Positions and font sizes go through the preview panel's size and window handle, so the panel
    /// must be laid out before settings are converted.
    /// </summary>
    public class OSDEditor : UserControl {
        /// <summary>
        /// Starts vertical: preview above, tabs below, until the Orientation setter changes it.
        /// </summary>
        private Orientation _orientation = Orientation.Vertical;

        public delegate void SettingsChangedEventHandler();

        /// <summary>
        /// Raised after the user changes colours, fonts or positions, and after every label
        /// rebuild, before the overlay is updated.
        /// </summary>
        public event SettingsChangedEventHandler SettingsChangedEvent;

        private IVideoOverlay _overlay;
        private VideoOSDSettings _osdSettings;
        private ISelectionService _selectionService;
        /// <summary>
        /// Re-entrancy guard shared by every handler. Code that writes to the tab controls sets it
        /// first, so the change events those writes raise return at once instead of writing back
        /// into the settings.
        /// </summary>
        private bool _bindingSuspended;
        /// <summary>
        /// True only until the first frame has been fitted. That first fit letterboxes the preview
        /// panel to the frame's aspect ratio; later frames are stretched to the panel as it then
        /// is.
        /// </summary>
        private bool mScale = true;
        /// <summary>
        /// Requests a fresh frame from the overlay on the next SetBackgroundImage; set on a new
        /// overlay and on every resize, cleared once a frame is fetched.
        /// </summary>
        private bool mGetBackgrounImage = true;

        private TabPage uxPageFont;
        private TabPage uxPageText;
        private ColorPicker _colorPicker;
        private FontComboBox _cmbFont;
        private ContentAlignmentBar _cntAlignment;
        private MaskedTextBox _txtFontSize;
        private Panel picVideoSample;
        private TabPage uxPageItems;
        private VideoOverlayItemsPicker _chkEnabledItems;
        private CheckBox _chkBackgroundVisible;
        private ColorCheckBox _chkBackgroundColor;
        private CheckBox _chkShadowVisible;
        private ColorCheckBox _chkShadowColor;
        private CheckBox _chkTextVisible;
        private ColorCheckBox _chkTextColor;
        private TextBox _lblSelectedItem;
        private TabControl uxTabs;

        // handle container as other controls require it e.g.  ColorCheckBox
        private ServicableContainer components = new ServicableContainer();

        /// <summary>
        /// The control is added to components only long enough to get a Site, through which the
        /// IServiceContainer is found and a SelectionService is registered. Labels later built with
        /// this container reach that service, and the editor follows selection through
        /// SelectionChanged.
        /// </summary>
        public OSDEditor() {
            components.Add( this, this.Name );

            var container = Site.GetService( typeof ( IServiceContainer ) ) as IServiceContainer;
            _selectionService = new SelectionService();
            _selectionService.SelectionChanged += new EventHandler( SelectionService_SelectionChanged );
            container.AddService( typeof ( ISelectionService ), _selectionService );

            components.Remove( this );

            InitializeComponent();

            // Created after InitializeComponent; the OSDSettings getter also rebuilds it if it is
            // null.
            _osdSettings = new VideoOSDSettings();
        }

        /// <summary>
        /// Hidden from designer serialization because the overlay is a runtime object.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibility( System.ComponentModel.DesignerSerializationVisibility.Hidden )]
        public IVideoOverlay VideoOverlay {
            get { return _overlay; }
            // Setting the same instance again does nothing. A new overlay marks the frame for
            // refetch, loads its settings (which rebuilds the labels), then runs
            // EnabledItems_Changed to sync the picker. Null clears and disposes the preview image.
            set {
                if ( _overlay == value )
                    return;

                _overlay = value;
                if ( value != null ) {
                    mGetBackgrounImage = true;
                    OSDSettings = _overlay.GetOSDSettings();
                    EnabledItems_Changed( _chkEnabledItems, EventArgs.Empty );
                } else
                    SetBackgroundImage();
            }
        }

        [System.ComponentModel.DesignerSerializationVisibility( System.ComponentModel.DesignerSerializationVisibility.Hidden )]
        public VideoOSDSettings OSDSettings {
            get {
                if ( _osdSettings == null )
                    _osdSettings = new VideoOSDSettings();
                return _osdSettings;
            }
            // Null is replaced by default settings, so the getter never returns null. Every
            // assignment rebuilds the preview labels, even when the same object is assigned again.
            set {
                if ( value == null )
                    _osdSettings = new VideoOSDSettings();
                else
                    _osdSettings = value;

                OnSettingsChanged( EventArgs.Empty );
            }
        }

        /// <summary>
        /// Switches every preview label between showing its display name from BrowsableItems and
        /// being hidden with empty text. Other controls in the panel are skipped. The panel is
        /// refreshed once at the end.
        /// </summary>
        public void ShowLabels( bool show ) {
            foreach ( var _control in picVideoSample.Controls ) {
                var _selectableLabel = _control as SelectableLabel;

                if ( _selectableLabel != null ) {
                    VideoOverlayItems _item = ( VideoOverlayItems )_selectableLabel.Tag;

                    if ( show ) {
                        _selectableLabel.Text = Zenvito.Client.Sources.VideoOverlay.BrowsableItems[_item];
                        _selectableLabel.Visible = true;
                    } else {
                        _selectableLabel.Visible = false;
                        _selectableLabel.Text = string.Empty;
                    }
                }
            }

            picVideoSample.Refresh();
        }

        /// <summary>
        /// Exposes the preview panel. Its Handle is also the window the point-to-pixel conversions
        /// are measured against.
        /// </summary>
        public Control VideoHandle {
            get { return picVideoSample; }
        }

        [System.ComponentModel.DesignerSerializationVisibility( System.ComponentModel.DesignerSerializationVisibility.Hidden )]
        [System.ComponentModel.Browsable( false )]
        public VideoOverlayItems EditableItems {
            get { return _chkEnabledItems.VisibleItems; }
            set { _chkEnabledItems.VisibleItems = value; }
        }

        public Orientation Orientation {
            get { return _orientation; }
            // Only a real change triggers OnSizeChanged, which lays the two halves out again and
            // rebuilds the labels.
            set {
                if ( Orientation != value ) {
                    _orientation = value;
                    OnSizeChanged( EventArgs.Empty );
                }
            }
        }

        #region Overrides

        /// <summary>
        /// Disposing components also releases the SelectableLabels created with it. The field is
        /// nulled so a second Dispose skips it.
        /// </summary>
        protected override void Dispose( bool disposing ) {
            if ( disposing ) {
                if ( components != null ) {
                    components.Dispose();
                    components = null;
                }

            }
            base.Dispose( disposing );
        }

        /// <summary>
        /// Rebuilds the labels and sets the picker's checked items with the guard raised, so the
        /// picker's ValueChanged does not run EnabledItems_Changed and rebuild a second time.
        /// </summary>
        protected virtual void OnSettingsChanged( EventArgs e ) {
            _bindingSuspended = true;
            GenerateSelectionLabels( OSDSettings.EnabledItems );

            _chkEnabledItems.Value = OSDSettings.EnabledItems;

            _bindingSuspended = false;
        }

        /// <summary>
        /// Splits the control, less a 5 px margin, between the preview and the tabs. For example, a
        /// horizontal 650x300 control gives editorWidth floor(640/2)=320 and editorHeight 290: the
        /// preview at (5,5) and the tabs at (325,5), both 320x290. Negative sizes are clamped to 0.
        /// </summary>
        protected override void OnSizeChanged( EventArgs e ) {
            base.OnSizeChanged( e );

            if ( Orientation == Orientation.Horizontal ) {
                int editorWidth = ( int )Math.Max( Math.Floor( ( Width - 10 ) / 2d ), 0 );
                int editorHeight = Math.Max( Height - 10, 0 );

                picVideoSample.Location = new Point( 5, 5 );
                picVideoSample.Size = new Size( editorWidth, editorHeight );
                uxTabs.Location = new Point( Math.Max( Width - 5 - editorWidth, 0 ), 5 );
                uxTabs.Size = new Size( editorWidth, editorHeight );
            }
            else if ( Orientation == Orientation.Vertical ) {
                int editorWidth = Math.Max( Width - 10, 0 );
                int editorHeight = ( int )Math.Max( Math.Floor( ( Height - 10 ) / 2d ), 0 );

                picVideoSample.Location = new Point( 5, 5 );
                picVideoSample.Size = new Size( editorWidth, editorHeight );
                uxTabs.Location = new Point( 5, Math.Max( Height - 5 - editorHeight, 0 ) );
                uxTabs.Size = new Size( editorWidth, editorHeight );
            }

            // Each resize fetches a new frame and rebuilds all labels, because label positions and
            // font sizes are derived from the new panel size.
            mGetBackgrounImage = true;
            OnSettingsChanged( e );
        }

        #endregion

        #region Implementation

        /// <summary>
        /// Loads one label's descriptor into the tab controls, or resets them and disables the font
        /// inputs when lbl is null. Writes happen with the guard raised so the controls' change
        /// events are ignored. The colour picker shows the colour of whichever layer checkbox is
        /// active.
        /// </summary>
        private void PushSettingsToUI( SelectableLabel lbl ) {
            // push settings to UI
            _bindingSuspended = true;

            _chkEnabledItems.Value = OSDSettings.EnabledItems;

            if ( lbl == null ) {
                _lblSelectedItem.Text = Resources.OSDEditor_NoItemSelected;
                _txtFontSize.Text = string.Empty;
                _txtFontSize.Enabled = false;
                _cmbFont.SelectedFontName = string.Empty;
                _cmbFont.Enabled = false;
                _cntAlignment.Alignment = ContentAlignment.MiddleCenter;
                _chkBackgroundColor.Value = Color.Transparent;
                _chkBackgroundVisible.Checked = false;
                _chkShadowColor.Value = Color.Gray;
                _chkShadowVisible.Checked = false;
                _chkTextColor.Value = Color.Black;
                _chkTextVisible.Checked = false;
                _colorPicker.SelectedColor = Color.White;
            }
            else {
                VideoOverlayItems item = ( VideoOverlayItems )lbl.Tag;
                VideoOverlayDescriptor overlayDescriptor = OSDSettings[item];

                var fontFamily = GetFontFamilyFrom( overlayDescriptor );

                float currentFontSize = ConvertPercentageToFontSize( overlayDescriptor.FontHeight, picVideoSample.Height, fontFamily, FontStyle.Regular );
                // The format pads to two integer digits and one decimal, so 8.5 shows as "08.5"
                // and 13.5 as "13.5". Zero shows as "00.0", which Font_Changed treats as no size.
                string _finalFontSize = string.Format( "{0:0#.0;##.0}", currentFontSize );

                _txtFontSize.Text = _finalFontSize;

                _cmbFont.SelectedFontName = fontFamily.Name;
                _cmbFont.Enabled = true;
                _txtFontSize.Enabled = true;
                _lblSelectedItem.Text = lbl.Text;
                _cntAlignment.Alignment = ConvertGDIFormatToContentAlignment( overlayDescriptor.PositionFormat );
                _chkBackgroundColor.Value = overlayDescriptor.Colors[(int)VideoOverlayLayer.Background];
                _chkBackgroundVisible.Checked = overlayDescriptor.Visible[(int)VideoOverlayLayer.Background];
                _chkShadowColor.Value = overlayDescriptor.Colors[(int)VideoOverlayLayer.Shadow];
                _chkShadowVisible.Checked = overlayDescriptor.Visible[(int)VideoOverlayLayer.Shadow];
                _chkTextColor.Value = overlayDescriptor.Colors[(int)VideoOverlayLayer.Text];
                _chkTextVisible.Checked = overlayDescriptor.Visible[(int)VideoOverlayLayer.Text];

                VideoOverlayLayer currentLayer = GetCurrentLayer();
                switch ( currentLayer ) {
                case VideoOverlayLayer.Background:
                    _colorPicker.SelectedColor = _chkBackgroundColor.Value;
                    break;
                case VideoOverlayLayer.Shadow:
                    _colorPicker.SelectedColor = _chkShadowColor.Value;
                    break;
                case VideoOverlayLayer.Text:
                    _colorPicker.SelectedColor = _chkTextColor.Value;
                    break;
                }

            }

            // Also fetches a new frame if a resize or new overlay asked for one.
            SetBackgroundImage();

            _bindingSuspended = false;
        }

        /// <summary>
        /// Looks for an installed family whose name matches exactly and falls back to the generic
        /// monospace family when none matches. This gives the font size conversion a non-null
        /// family.
        /// </summary>
        private static System.Drawing.FontFamily GetFontFamilyFrom( VideoOverlayDescriptor descriptor) {
            foreach ( FontFamily currentFamily in FontFamily.Families ) {
                    if ( currentFamily.Name == descriptor.FontName )
                          return currentFamily;
            }
            return FontFamily.GenericMonospace;
        }

        /// <summary>
        /// Copies the whole settings object to the overlay; without an overlay the changes stay
        /// only in the editor.
        /// </summary>
        private void PushSettingsToOverlay() {
            var videoOverlay = VideoOverlay;
            if ( videoOverlay != null ) {
                OSDSettings.CopyTo( videoOverlay );
            }
        }

        /// <summary>
        /// Builds the label for one item from its descriptor: font, clipped position, alignment and
        /// the three layer colours and visibility flags. It then adds the label to the preview and
        /// marks the item enabled in both the settings and the overlay.
        /// </summary>
        private void CreateSelectableLabel( VideoOverlayItems item ) {
            // create
            SelectableLabel _itemLabel = new SelectableLabel( components );
            _itemLabel.Tag = item;

            // The All value only sets its bits in EnabledItems and gets no label, so combined
            // flags cannot produce a duplicate label.
            if ( _itemLabel.Tag.Equals( VideoOverlayItems.All ) ) {
                _osdSettings.EnabledItems |= item;
                return;
            }

            _itemLabel.LocationChanged += new EventHandler( Item_PositionChanged );
            _itemLabel.Text = Zenvito.Client.Sources.VideoOverlay.BrowsableItems[item];

            VideoOverlayDescriptor overlayDescriptor = OSDSettings[item];

            _itemLabel.Font = CreateFont( picVideoSample.Height, overlayDescriptor.FontName, overlayDescriptor.FontHeight );
            // The stored position is a percentage of the panel, e.g. (50,25) on 320x180 gives
            // (160,45). GetLocationClip, using half the label's width and height, keeps the result
            // within the panel's display rectangle.
            _itemLabel.Location = _itemLabel.GetLocationClip( ConvertPercentageToLocation( overlayDescriptor.Position, picVideoSample.Size ), picVideoSample.DisplayRectangle, _itemLabel.Width / 2, _itemLabel.Height / 2 );

            _itemLabel.TextAlignment = ConvertGDIFormatToContentAlignment( overlayDescriptor.PositionFormat );

            _itemLabel.BackgroundColor = overlayDescriptor.Colors[(int)VideoOverlayLayer.Background];
            _itemLabel.BackgroundVisible = overlayDescriptor.Visible[(int)VideoOverlayLayer.Background];
            _itemLabel.ShadowColor = overlayDescriptor.Colors[(int)VideoOverlayLayer.Shadow];
            _itemLabel.ShadowVisible = overlayDescriptor.Visible[(int)VideoOverlayLayer.Shadow];
            _itemLabel.TextColor = overlayDescriptor.Colors[(int)VideoOverlayLayer.Text];
            _itemLabel.TextVisible = overlayDescriptor.Visible[(int)VideoOverlayLayer.Text];

            picVideoSample.Controls.Add( _itemLabel );

            // update enabled items
            _osdSettings.EnabledItems |= item;

            if ( VideoOverlay != null )
                VideoOverlay.EnabledItems |= item;
        }

        /// <summary>
        /// The point size is worked out from the resolved family, but the Font is built from the
        /// requested family name.
        /// </summary>
        private Font CreateFont( int totalHeight, string familyName, int fontHeight ) {
            var fontFamily = GetFontFamily( familyName );
            var _currentFontSize = ConvertPercentageToFontSize( fontHeight, totalHeight, fontFamily, FontStyle.Regular );

            return new Font( familyName, _currentFontSize );
        }

        private static FontFamily GetFontFamily( string familyName ) {
            foreach ( FontFamily currentFamily in FontFamily.Families ) {
                if ( currentFamily.Name == familyName )
                      return currentFamily;
            }
            return FontFamily.GenericMonospace;
        }

        /// <summary>
        /// Background wins over shadow, and text is the fallback when neither is checked.
        /// LayerColor_CheckChanged keeps only one checkbox checked.
        /// </summary>
        private VideoOverlayLayer GetCurrentLayer() {
            if ( _chkBackgroundColor.Checked )
                return VideoOverlayLayer.Background;
            if ( _chkShadowColor.Checked )
                return VideoOverlayLayer.Shadow;

            return VideoOverlayLayer.Text;
        }

        /// <summary>
        /// With an overlay and a pending request, this takes the current frame, fits it to the
        /// panel and swaps it in. The old image is disposed only after the swap, so the panel never
        /// holds a disposed image. With no overlay, the image is cleared and disposed.
        /// </summary>
        private void SetBackgroundImage() {
            var videoOverlay = VideoOverlay;
            double _aspectRatio = 0;
            if ( videoOverlay != null && mGetBackgrounImage ) {
                Bitmap _bmp = null;
                videoOverlay.GetCurrentImage( false, ref _bmp, ref _aspectRatio );

                var _scaledBitmap = ScaleCurrentImageInView( _bmp, _aspectRatio, picVideoSample );
                // Cleared after the first fit, so later frames keep the panel's size and location
                // instead of shrinking and shifting it again.
                mScale = false;
                var _tmpOldImage = picVideoSample.BackgroundImage;

                picVideoSample.BackgroundImage = _scaledBitmap;

                if ( _tmpOldImage != null )
                    _tmpOldImage.Dispose();

                mGetBackgrounImage = false;
            }
            else if ( videoOverlay == null ) {
                Image _oldImage = picVideoSample.BackgroundImage;
                picVideoSample.BackgroundImage = null;
                if ( _oldImage != null )
                    _oldImage.Dispose();
            }
        }

        /// <summary>
        /// Makes the three colour checkboxes act like radio buttons and loads the chosen layer's
        /// colour into the picker. Unchecking the active one checks the text layer instead, so one
        /// layer always stays selected. The picker is updated with the guard raised, so
        /// LayerColor_Changed does not treat it as an edit.
        /// </summary>
        private void LayerColor_CheckChanged( object sender, EventArgs e ) {
            if ( _bindingSuspended )
                return;

            _bindingSuspended = true;

            bool _isLayerChecked = false;
            // OSD settings color tab
            Color layerColor = Color.White;
            if ( sender == _chkBackgroundColor ) {
                _chkShadowColor.Checked = false;
                _chkTextColor.Checked = false;
                layerColor = _chkBackgroundColor.Value;
                _isLayerChecked = _chkBackgroundColor.Checked;
            }
            else if ( sender == _chkShadowColor ) {
                _chkBackgroundColor.Checked = false;
                _chkTextColor.Checked = false;
                layerColor = _chkShadowColor.Value;
                _isLayerChecked = _chkShadowColor.Checked;
            }
            else if ( sender == _chkTextColor ) {
                _chkBackgroundColor.Checked = false;
                _chkShadowColor.Checked = false;
                layerColor = _chkTextColor.Value;
                _isLayerChecked = _chkTextColor.Checked;
            }


            if ( !_isLayerChecked )
                _chkTextColor.Checked = true;


            _colorPicker.SelectedColor = layerColor;

            _bindingSuspended = false;

        }

        /// <summary>
        /// Handles a visibility checkbox or a colour picked for the active layer. It works out
        /// which layer changed, copies all six colour and visibility values to every selected
        /// label, and stores only that layer's change in the settings.
        /// </summary>
        private void LayerColor_Changed( object sender, EventArgs e ) {
            if ( _bindingSuspended )
                return;

            _bindingSuspended = true;

            VideoOverlayLayer layer = VideoOverlayLayer.Text;
            bool layerVisible = false;
            Color layerColor = Color.Transparent;

            if ( sender == _chkBackgroundVisible ) {
                layer = VideoOverlayLayer.Background;
                layerVisible = _chkBackgroundVisible.Checked;
                layerColor = _chkBackgroundColor.Value;
            }
            else if ( sender == _chkShadowVisible ) {
                layer = VideoOverlayLayer.Shadow;
                layerVisible = _chkShadowVisible.Checked;
                layerColor = _chkShadowColor.Value;
            } else if ( sender == _chkTextVisible ) {
                layer = VideoOverlayLayer.Text;
                layerVisible = _chkTextVisible.Checked;
                layerColor = _chkTextColor.Value;
            }
            else if ( sender == _colorPicker ) {
                layer = GetCurrentLayer();
                layerColor = _colorPicker.SelectedColor;
                switch ( layer ) {
                case VideoOverlayLayer.Background:
                    _chkBackgroundColor.Value = layerColor;
                    layerVisible = _chkBackgroundVisible.Checked;
                    break;
                case VideoOverlayLayer.Shadow:
                    _chkShadowColor.Value = layerColor;
                    layerVisible = _chkShadowVisible.Checked;
                    break;
                case VideoOverlayLayer.Text:
                    _chkTextColor.Value = layerColor;
                    layerVisible = _chkTextVisible.Checked;
                    break;
                }
            }

            // Collects the flags of all selected items so one SetOverlayColor call covers the
            // whole selection. Nothing is stored or announced when no label is selected.
            VideoOverlayItems itemToColor = ( VideoOverlayItems )0;
            foreach ( var lbl in GetSelectedLabels() ) {
                lbl.TextVisible = _chkTextVisible.Checked;
                lbl.ShadowVisible = _chkShadowVisible.Checked;
                lbl.BackgroundVisible = _chkBackgroundVisible.Checked;

                lbl.TextColor = _chkTextColor.Value;
                lbl.ShadowColor = _chkShadowColor.Value;
                lbl.BackgroundColor = _chkBackgroundColor.Value;

                itemToColor |= ( VideoOverlayItems )lbl.Tag;
            }

            if ( itemToColor != (VideoOverlayItems)0 ) {
                OSDSettings.SetOverlayColor( itemToColor, layer, layerVisible, layerColor );

                if ( SettingsChangedEvent != null ) {
                    SettingsChangedEvent();
                }

                // push settings
                PushSettingsToOverlay();
            }

            _bindingSuspended = false;
        }

        #region Font Methods

        private int ConvertFontSizeToFontHeight( string fontSizeText ) {

            int _finalHeight = 0;

            try {
                float fontSize = float.Parse( "08.0" );
                IntPtr handle = VideoHandle.Handle;
                float _currentSize = ScreenProperties.YPointsToPixels( handle, fontSize );
                _finalHeight = ( int )Math.Round( ( _currentSize / ( float )picVideoSample.Height ) * 100, 0 );
            } catch ( Exception ) {

            }

            return _finalHeight;
        }

        /// <summary>
        /// Runs on a font-size edit or a new font choice. The size text is parsed and a font is
        /// built and applied to all selected labels. Its height, as a percentage of the panel, is
        /// then stored with the family name. Text that float.Parse rejects throws before anything
        /// changes, and the catch absorbs it.
        /// </summary>
        private void Font_Changed( object sender, EventArgs e ) {
            if ( _bindingSuspended )
                return;

            _bindingSuspended = true;

            // Skips the zero size PushSettingsToUI would display, and the case where no font is
            // chosen yet.
            if ( _txtFontSize.Text != "00.0" && _cmbFont.SelectedIndex >= 0 ) {
                try {
                    float fontSize = float.Parse( _txtFontSize.Text );
                    var font = new Font( _cmbFont.SelectedItem as FontFamily, fontSize );
                    VideoOverlayItems itemToChange = ( VideoOverlayItems )0;

                    foreach ( var lbl in GetSelectedLabels() ) {
                        lbl.Font =  font;
                        itemToChange |= ( VideoOverlayItems )lbl.Tag;
                    }

                    if ( itemToChange != ( VideoOverlayItems ) 0 ) {
                          OSDSettings.SetOverlayFont( itemToChange, ConvertFontSizeToPercentage( font, picVideoSample.Height ), font.FontFamily.Name );

                          if ( SettingsChangedEvent != null ) {
                               SettingsChangedEvent();
                          }

                          PushSettingsToOverlay();
                    }
                } catch ( Exception ) {

                }
            }

            _bindingSuspended = false;
        }

        #endregion

        /// <summary>
        /// Rebuilds the labels only when the picker's checked items differ from the settings, so a
        /// repeat notification costs nothing.
        /// </summary>
        private void EnabledItems_Changed( object sender, EventArgs e ) {
            if ( _bindingSuspended )
                return;

            _bindingSuspended = true;

            var _currentEnabledItems = _chkEnabledItems.Value;
            if ( _currentEnabledItems != OSDSettings.EnabledItems ) {
                OSDSettings.EnabledItems = _currentEnabledItems;
                GenerateSelectionLabels( _currentEnabledItems );
            }

            _bindingSuspended = false;
        }

        /// <summary>
        /// Runs on a label move and on an alignment change. The label's ClientLocation becomes a
        /// panel percentage, e.g. (160,45) on 320x180 gives (50,25), truncated. It is stored with
        /// the bar's alignment converted to an integer format.
        /// </summary>
        private void Item_PositionChanged( object sender, EventArgs e ) {
            if ( _bindingSuspended )
                return;

            _bindingSuspended = true;

            // From the alignment bar, the position stored again is that of the selected label.
            SelectableLabel _currentLabel = ( sender == _cntAlignment ? _selectionService.PrimarySelection : sender ) as SelectableLabel;
            if ( _currentLabel != null ) {
                VideoOverlayItems _item = ( VideoOverlayItems )_currentLabel.Tag;

                var clientLocation = _currentLabel.ClientLocation;
                Point _pos = ConvertLocationToPercentage( clientLocation, picVideoSample.Size );

                var _format = ConvertContentAlignmentToGDIFormat( _cntAlignment.Alignment );

                _osdSettings.SetOverlayPosition( _item, _pos, _format );

                if ( SettingsChangedEvent != null ) {
                    SettingsChangedEvent();
                }

                PushSettingsToOverlay();
            }

            _bindingSuspended = false;
        }

        /// <summary>
        /// Ignored while the code is rebuilding or loading controls. Otherwise it loads the primary
        /// selection into the tabs, or resets them when that selection is not a label.
        /// </summary>
        private void SelectionService_SelectionChanged( object sender, EventArgs e ) {
            if ( _bindingSuspended )
                return;

            var _currentLabel = _selectionService.PrimarySelection as SelectableLabel;
            if ( _currentLabel != null ) {
                PushSettingsToUI( _currentLabel );
            }
            else {
                PushSettingsToUI( null );
            }
        }

        /// <summary>
        /// Gets all selected instances of <see cref="SelectableLabel"/>
        /// </summary>
        /// <returns>Enumeration of selected <see cref="SelectableLabel"/> instances</returns>
        private IEnumerable<SelectableLabel> GetSelectedLabels() {
            List<SelectableLabel> _labels = new List<SelectableLabel>();

            foreach ( object _selectedComponent in _selectionService.GetSelectedComponents() ) {
                if ( _selectedComponent is SelectableLabel ) {
                    _labels.Add( _selectedComponent as SelectableLabel );
                }
            }

            return _labels;
        }

        /// <summary>
        /// Clears the selection, removes and disposes every preview label, and creates one label
        /// per flag set in items. It then announces the change, copies the settings to the overlay
        /// and resets the tabs to the no-selection state.
        /// </summary>
        private void GenerateSelectionLabels( VideoOverlayItems items ) {
            _selectionService.SetSelectedComponents( null, SelectionTypes.Replace );

            // clear current
            picVideoSample.SuspendLayout();
            // Disposing a WinForms control removes it from its parent's Controls, so index 0 keeps
            // advancing and the loop ends once the panel is empty.
            while ( picVideoSample.Controls.Count > 0 ) {
                Control _lbl = picVideoSample.Controls[0];
                _lbl.Dispose();
                components.Remove( _lbl );
                _lbl = null;
            }

            // generate
            foreach ( VideoOverlayItems _currentItem in Enum.GetValues( typeof ( VideoOverlayItems ) ) ) {
                // Skips None, the value whose integer is -1, and the Font|Background combination.
                // Any other value is kept when all its bits are in items.
                if ( _currentItem != VideoOverlayItems.None &&
                    ( int )_currentItem != -1 &&
                    _currentItem != ( VideoOverlayItems.Font | VideoOverlayItems.Background ) &&
                    ( items & _currentItem ) == _currentItem ) {
                    // create labels
                    CreateSelectableLabel( _currentItem );
                }
            }
            picVideoSample.ResumeLayout();

            if ( SettingsChangedEvent != null ) {
                SettingsChangedEvent();
            }

            PushSettingsToOverlay();

            // refresh UI
            PushSettingsToUI( null );
        }

        /// <summary>
        /// Converts a stored percentage of totalHeight to pixels and then to points through
        /// ScreenProperties on the preview panel's handle. For example, 10% of 180 is 18 pixels. A
        /// null family returns 10.
        /// </summary>
        private float ConvertPercentageToFontSize( int percentage, int totalHeight, FontFamily family, FontStyle style ) {
            if ( family == null )
                return 10;

            IntPtr handle = VideoHandle.Handle;
            float pixels = ( percentage / 100.0f ) * totalHeight;
            float points = ScreenProperties.YPixelsToPoints( handle, pixels );
            return points;
        }

        /// <summary>
        /// The inverse conversion: points to pixels, then a rounded percentage of totalHeight. A
        /// null family returns 15. style is not used.
        /// </summary>
        private int ConvertFontSizeToPercentage( float fontSize, int totalHeight, FontFamily family, FontStyle style ) {
            if ( family == null )
                return 15;

            IntPtr handle = VideoHandle.Handle;
            float pixels = ScreenProperties.YPointsToPixels( handle, fontSize );
            return ( int )Math.Round( ( pixels / totalHeight ) * 100.0, 0 );
        }

        private int ConvertFontSizeToPercentage( Font f, int totalHeight ) {
            return this.ConvertFontSizeToPercentage( f.Size, totalHeight, f.FontFamily, f.Style );
        }

        /// <summary>
        /// Inverse of ConvertContentAlignmentToGDIFormat, despite the constant names. The low bits
        /// pick the column (0 left, 1 centre, 2 right) and 4 or 8 pick the middle or bottom row.
        /// For example, 9 has bit 1 set, no 4 and has 8, so it gives BottomCenter.
        /// </summary>
        private ContentAlignment ConvertGDIFormatToContentAlignment( int format ) {
            const int vertical_top = 0x00000001;
            const int vertical_center = 0x00000002;
            const int horizontal_left = 0x00000004;
            const int horizontal_right = 0x00000008;

            if ( ( format & vertical_top ) == vertical_top ) {
                if ( ( format & horizontal_left ) == horizontal_left )
                    return ContentAlignment.MiddleCenter;
                if ( ( format & horizontal_right ) == horizontal_right )
                    return ContentAlignment.BottomCenter;

                return ContentAlignment.TopCenter;
            }
            else if ( ( format & vertical_center ) == vertical_center ) {
                if ( ( format & horizontal_left ) == horizontal_left )
                    return ContentAlignment.MiddleRight;
                if ( ( format & horizontal_right ) == horizontal_right )
                    return ContentAlignment.BottomRight;

                return ContentAlignment.TopRight;
            }
            else {
                if ( ( format & horizontal_left ) == horizontal_left )
                    return ContentAlignment.MiddleLeft;
                if ( ( format & horizontal_right ) == horizontal_right )
                    return ContentAlignment.BottomLeft;

                return ContentAlignment.TopLeft;
            }
        }

        /// <summary>
        /// Encodes the column in the low bits and the row as 4 or 8, e.g. BottomCenter gives 8|1 =
        /// 9. Values with no case give 0, the same as TopLeft.
        /// </summary>
        private int ConvertContentAlignmentToGDIFormat( ContentAlignment alignment ) {
            const int vertical_top = 0x00000000;
            const int vertical_center = 0x00000000;
            const int horizontal_left = 0x00000001;
            const int horizontal_right = 0x00000002;
            const int horizontal_center = 0x00000004;
            const int vertical_bottom = 0x00000008;

            int result = 0;
            switch ( alignment ) {
            case ContentAlignment.TopLeft:
                result = vertical_top | vertical_center;
                break;
            case ContentAlignment.TopCenter:
                result = vertical_top | horizontal_left;
                break;
            case ContentAlignment.TopRight:
                result = vertical_top | horizontal_right;
                break;
            case ContentAlignment.MiddleLeft:
                result = horizontal_center | vertical_center;
                break;
            case ContentAlignment.MiddleCenter:
                result = horizontal_center | horizontal_left;
                break;
            case ContentAlignment.MiddleRight:
                result = horizontal_center | horizontal_right;
                break;
            case ContentAlignment.BottomLeft:
                result = vertical_bottom | vertical_center;
                break;
            case ContentAlignment.BottomCenter:
                result = vertical_bottom | horizontal_left;
                break;
            case ContentAlignment.BottomRight:
                result = vertical_bottom | horizontal_right;
                break;
            }
            return result;
        }

        private Point ConvertPercentageToLocation( Point percentage, Size size ) {
            int x = ( int )( ( size.Width * percentage.X ) / 100.0 );
            int y = ( int )( ( size.Height * percentage.Y ) / 100.0 );
            return new Point( x, y );
        }

        private Point ConvertLocationToPercentage( Point location, Size size ) {
            int x = ( int )( 100 * ( ( float )location.X / ( float )size.Width ) );
            int y = ( int )( 100 * ( ( float )location.Y / ( float )size.Height ) );
            return new Point( x, y );
        }

        /// <summary>
        /// With mScale, the image is fitted inside the control while keeping aspectRatio and
        /// centring it. For example, 320x290 at 16/9: 320/1.78 is not above 290, so the height
        /// becomes 180 and Y=(290-180)/2=55. The control is then resized to 320x180 and moved down
        /// 55. Without mScale, the frame is stretched to the control's full size.
        /// </summary>
        private Image ScaleCurrentImageInView( Bitmap aOriginalBitmap, double aAspectRatio, Control aControl ) {
            if ( aOriginalBitmap != null && aAspectRatio != 0.0 ) {
                Rectangle _availableWindowRect = new Rectangle( 0, 0, aControl.Width, aControl.Height );
                if ( mScale ) {
                    if ( _availableWindowRect.Width / aAspectRatio > _availableWindowRect.Height ) {
                        _availableWindowRect.Width = ( int )( _availableWindowRect.Height * aAspectRatio );
                        if ( aControl.Width > _availableWindowRect.Width )
                            _availableWindowRect.X = ( aControl.Width - _availableWindowRect.Width ) / 2;
                    }
                    else {
                        _availableWindowRect.Height = ( int )( _availableWindowRect.Width / aAspectRatio );
                        if ( aControl.Height > _availableWindowRect.Height )
                            _availableWindowRect.Y = ( aControl.Height - _availableWindowRect.Height ) / 2;
                    }
                }

                var _scaledBitmap = new Bitmap( _availableWindowRect.Width, _availableWindowRect.Height, aOriginalBitmap.PixelFormat );
                _scaledBitmap.SetResolution( aOriginalBitmap.HorizontalResolution, aOriginalBitmap.VerticalResolution );
                Graphics _gfx = Graphics.FromImage( _scaledBitmap );
                _gfx.InterpolationMode = InterpolationMode.HighQualityBicubic;
                _gfx.DrawImage( aOriginalBitmap, new Rectangle( 0, 0, _availableWindowRect.Width, _availableWindowRect.Height ), new Rectangle( 0, 0, aOriginalBitmap.Width, aOriginalBitmap.Height ), GraphicsUnit.Pixel );
                _gfx.Dispose();
                // Takes ownership of the source bitmap and disposes it once it has been drawn into
                // the scaled copy.
                aOriginalBitmap.Dispose();

                if ( mScale ) {
                    aControl.Width = _availableWindowRect.Width;
                    aControl.Height = _availableWindowRect.Height;
                    aControl.Location = new Point( aControl.Location.X + _availableWindowRect.X, aControl.Location.Y + _availableWindowRect.Y );
                }

                return _scaledBitmap;
            }
            else {
                // A missing frame or a zero aspect ratio yields no image, and SetBackgroundImage
                // then clears the panel's image.
                return null;
            }
        }

        #endregion

        #region WinForms Designer Generated

        /// <summary>
        /// Besides layout, wires the handlers. The picker triggers EnabledItems_Changed and the
        /// alignment bar triggers Item_PositionChanged. Font and size trigger Font_Changed, the
        /// three colour checkboxes LayerColor_CheckChanged, and the visibility checkboxes and
        /// colour picker LayerColor_Changed.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( OSDEditor ) );
            this.uxTabs = new System.Windows.Forms.TabControl();
            this.uxPageItems = new System.Windows.Forms.TabPage();
            this._chkEnabledItems = new Zenvito.Client.Sources.UI.VideoOverlayItemsPicker();
            this.uxPageFont = new System.Windows.Forms.TabPage();
            this._lblSelectedItem = new System.Windows.Forms.TextBox();
            this._cntAlignment = new Zenvito.Client.Sources.UI.ContentAlignmentBar();
            this._cmbFont = new Zenvito.Client.Sources.UI.FontComboBox();
            this._txtFontSize = new System.Windows.Forms.MaskedTextBox();
            this.uxPageText = new System.Windows.Forms.TabPage();
            this._colorPicker = new Zenvito.Client.UI.Windows.ColorPicker();
            this._chkBackgroundColor = new Zenvito.Client.Sources.UI.ColorCheckBox();
            this._chkBackgroundVisible = new System.Windows.Forms.CheckBox();
            this._chkShadowColor = new Zenvito.Client.Sources.UI.ColorCheckBox();
            this._chkShadowVisible = new System.Windows.Forms.CheckBox();
            this._chkTextColor = new Zenvito.Client.Sources.UI.ColorCheckBox();
            this._chkTextVisible = new System.Windows.Forms.CheckBox();
            this.picVideoSample = new System.Windows.Forms.Panel();
            System.Windows.Forms.Label lblEnabledItems = new System.Windows.Forms.Label();
            System.Windows.Forms.Label label1 = new System.Windows.Forms.Label();
            System.Windows.Forms.Label lblPt = new System.Windows.Forms.Label();
            System.Windows.Forms.Label lblAlignment = new System.Windows.Forms.Label();
            System.Windows.Forms.Label lblFont = new System.Windows.Forms.Label();
            System.Windows.Forms.Label lblFontSize = new System.Windows.Forms.Label();
            System.Windows.Forms.Label lblTextColor = new System.Windows.Forms.Label();
            this.uxTabs.SuspendLayout();
            this.uxPageItems.SuspendLayout();
            this.uxPageFont.SuspendLayout();
            this.uxPageText.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblEnabledItems
            // 
            resources.ApplyResources( lblEnabledItems, "lblEnabledItems" );
            lblEnabledItems.ForeColor = System.Drawing.Color.Black;
            lblEnabledItems.Name = "lblEnabledItems";
            // 
            // label1
            // 
            resources.ApplyResources( label1, "label1" );
            label1.Name = "label1";
            // 
            // lblPt
            // 
            resources.ApplyResources( lblPt, "lblPt" );
            lblPt.ForeColor = System.Drawing.Color.Black;
            lblPt.Name = "lblPt";
            // 
            // lblAlignment
            // 
            resources.ApplyResources( lblAlignment, "lblAlignment" );
            lblAlignment.Name = "lblAlignment";
            // 
            // lblFont
            // 
            resources.ApplyResources( lblFont, "lblFont" );
            lblFont.Name = "lblFont";
            // 
            // lblFontSize
            // 
            resources.ApplyResources( lblFontSize, "lblFontSize" );
            lblFontSize.ForeColor = System.Drawing.Color.Black;
            lblFontSize.Name = "lblFontSize";
            // 
            // lblTextColor
            // 
            resources.ApplyResources( lblTextColor, "lblTextColor" );
            lblTextColor.Name = "lblTextColor";
            // 
            // uxTabs
            // 
            this.uxTabs.Controls.Add( this.uxPageItems );
            this.uxTabs.Controls.Add( this.uxPageFont );
            this.uxTabs.Controls.Add( this.uxPageText );
            resources.ApplyResources( this.uxTabs, "uxTabs" );
            this.uxTabs.MinimumSize = new System.Drawing.Size( 320, 240 );
            this.uxTabs.Multiline = true;
            this.uxTabs.Name = "uxTabs";
            this.uxTabs.SelectedIndex = 0;
            // 
            // uxPageItems
            // 
            this.uxPageItems.Controls.Add( lblEnabledItems );
            this.uxPageItems.Controls.Add( this._chkEnabledItems );
            resources.ApplyResources( this.uxPageItems, "uxPageItems" );
            this.uxPageItems.Name = "uxPageItems";
            this.uxPageItems.UseVisualStyleBackColor = true;
            // 
            // _chkEnabledItems
            // 
            this._chkEnabledItems.Activation = System.Windows.Forms.ItemActivation.OneClick;
            resources.ApplyResources( this._chkEnabledItems, "_chkEnabledItems" );
            this._chkEnabledItems.BackColor = System.Drawing.Color.Transparent;
            this._chkEnabledItems.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._chkEnabledItems.CheckBoxes = true;
            this._chkEnabledItems.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            this._chkEnabledItems.Name = "_chkEnabledItems";
            this._chkEnabledItems.Sorting = System.Windows.Forms.SortOrder.Ascending;
            this._chkEnabledItems.UseCompatibleStateImageBehavior = false;
            this._chkEnabledItems.View = System.Windows.Forms.View.List;
            this._chkEnabledItems.ValueChanged += new System.EventHandler( this.EnabledItems_Changed );
            // 
            // uxPageFont
            // 
            this.uxPageFont.Controls.Add( this._lblSelectedItem );
            this.uxPageFont.Controls.Add( label1 );
            this.uxPageFont.Controls.Add( this._cntAlignment );
            this.uxPageFont.Controls.Add( this._cmbFont );
            this.uxPageFont.Controls.Add( lblPt );
            this.uxPageFont.Controls.Add( this._txtFontSize );
            this.uxPageFont.Controls.Add( lblAlignment );
            this.uxPageFont.Controls.Add( lblFont );
            this.uxPageFont.Controls.Add( lblFontSize );
            resources.ApplyResources( this.uxPageFont, "uxPageFont" );
            this.uxPageFont.Name = "uxPageFont";
            this.uxPageFont.UseVisualStyleBackColor = true;
            // 
            // _lblSelectedItem
            // 
            resources.ApplyResources( this._lblSelectedItem, "_lblSelectedItem" );
            this._lblSelectedItem.Name = "_lblSelectedItem";
            this._lblSelectedItem.ReadOnly = true;
            // 
            // _cntAlignment
            // 
            this._cntAlignment.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources( this._cntAlignment, "_cntAlignment" );
            this._cntAlignment.Name = "_cntAlignment";
            this._cntAlignment.AlignmentChanged += new System.EventHandler( this.Item_PositionChanged );
            // 
            // _cmbFont
            // 
            resources.ApplyResources( this._cmbFont, "_cmbFont" );
            this._cmbFont.DisplayMember = "FontName";
            this._cmbFont.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable;
            this._cmbFont.DropDownHeight = 264;
            this._cmbFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._cmbFont.DropDownWidth = 150;
            this._cmbFont.FontSize = 12F;
            this._cmbFont.Name = "_cmbFont";
            this._cmbFont.SelectedFontName = "";
            this._cmbFont.ValueMember = "Name";
            this._cmbFont.SelectedIndexChanged += new System.EventHandler( this.Font_Changed );
            // 
            // _txtFontSize
            // 
            resources.ApplyResources( this._txtFontSize, "_txtFontSize" );
            this._txtFontSize.Name = "_txtFontSize";
            this._txtFontSize.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals;
            this._txtFontSize.TextChanged += new System.EventHandler( this.Font_Changed );
            // 
            // uxPageText
            // 
            this.uxPageText.Controls.Add( lblTextColor );
            this.uxPageText.Controls.Add( this._colorPicker );
            this.uxPageText.Controls.Add( this._chkBackgroundColor );
            this.uxPageText.Controls.Add( this._chkBackgroundVisible );
            this.uxPageText.Controls.Add( this._chkShadowColor );
            this.uxPageText.Controls.Add( this._chkShadowVisible );
            this.uxPageText.Controls.Add( this._chkTextColor );
            this.uxPageText.Controls.Add( this._chkTextVisible );
            resources.ApplyResources( this.uxPageText, "uxPageText" );
            this.uxPageText.Name = "uxPageText";
            this.uxPageText.UseVisualStyleBackColor = true;
            // 
            // _colorPicker
            // 
            resources.ApplyResources( this._colorPicker, "_colorPicker" );
            this._colorPicker.ColorSelectorRadius = 3.5F;
            this._colorPicker.MinimumSize = new System.Drawing.Size( 1, 1 );
            this._colorPicker.Name = "_colorPicker";
            this._colorPicker.SelectedColor = System.Drawing.Color.FromArgb( ( ( int )( ( ( byte )( 255 ) ) ) ), ( ( int )( ( ( byte )( 255 ) ) ) ), ( ( int )( ( ( byte )( 255 ) ) ) ) );
            this._colorPicker.ColorChanged += new System.EventHandler( this.LayerColor_Changed );
            // 
            // _chkBackgroundColor
            // 
            this._chkBackgroundColor.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources( this._chkBackgroundColor, "_chkBackgroundColor" );
            this._chkBackgroundColor.Name = "_chkBackgroundColor";
            this._chkBackgroundColor.UseVisualStyleBackColor = false;
            this._chkBackgroundColor.Value = System.Drawing.Color.Transparent;
            this._chkBackgroundColor.CheckedChanged += new System.EventHandler( this.LayerColor_CheckChanged );
            // 
            // _chkBackgroundVisible
            // 
            resources.ApplyResources( this._chkBackgroundVisible, "_chkBackgroundVisible" );
            this._chkBackgroundVisible.Name = "_chkBackgroundVisible";
            this._chkBackgroundVisible.UseVisualStyleBackColor = true;
            this._chkBackgroundVisible.CheckedChanged += new System.EventHandler( this.LayerColor_Changed );
            // 
            // _chkShadowColor
            // 
            resources.ApplyResources( this._chkShadowColor, "_chkShadowColor" );
            this._chkShadowColor.Name = "_chkShadowColor";
            this._chkShadowColor.UseVisualStyleBackColor = true;
            this._chkShadowColor.Value = System.Drawing.Color.Gray;
            this._chkShadowColor.CheckedChanged += new System.EventHandler( this.LayerColor_CheckChanged );
            // 
            // _chkShadowVisible
            // 
            resources.ApplyResources( this._chkShadowVisible, "_chkShadowVisible" );
            this._chkShadowVisible.Name = "_chkShadowVisible";
            this._chkShadowVisible.UseVisualStyleBackColor = true;
            this._chkShadowVisible.CheckedChanged += new System.EventHandler( this.LayerColor_Changed );
            // 
            // _chkTextColor
            // 
            resources.ApplyResources( this._chkTextColor, "_chkTextColor" );
            this._chkTextColor.Name = "_chkTextColor";
            this._chkTextColor.Tag = "";
            this._chkTextColor.UseVisualStyleBackColor = true;
            this._chkTextColor.Value = System.Drawing.Color.Black;
            this._chkTextColor.CheckedChanged += new System.EventHandler( this.LayerColor_CheckChanged );
            // 
            // _chkTextVisible
            // 
            resources.ApplyResources( this._chkTextVisible, "_chkTextVisible" );
            this._chkTextVisible.Name = "_chkTextVisible";
            this._chkTextVisible.Tag = "";
            this._chkTextVisible.UseVisualStyleBackColor = true;
            this._chkTextVisible.CheckedChanged += new System.EventHandler( this.LayerColor_Changed );
            // 
            // picVideoSample
            // 
            resources.ApplyResources( this.picVideoSample, "picVideoSample" );
            this.picVideoSample.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.picVideoSample.Name = "picVideoSample";
            // 
            // OSDEditor
            // 
            this.Controls.Add( this.uxTabs );
            this.Controls.Add( this.picVideoSample );
            this.ForeColor = System.Drawing.Color.Black;
            this.Name = "OSDEditor";
            resources.ApplyResources( this, "$this" );
            this.uxTabs.ResumeLayout( false );
            this.uxPageItems.ResumeLayout( false );
            this.uxPageItems.PerformLayout();
            this.uxPageFont.ResumeLayout( false );
            this.uxPageFont.PerformLayout();
            this.uxPageText.ResumeLayout( false );
            this.uxPageText.PerformLayout();
            this.ResumeLayout( false );

        }

        #endregion
    }
}
