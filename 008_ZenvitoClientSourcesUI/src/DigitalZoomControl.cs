/*
 * Lets the user zoom and pan a video overlay digitally, using the mouse wheel and a left-button
 * drag on a render control. Setting the render info hooks mouse handlers onto the control and
 * reads the overlay's current visible region into the zoom and center fields. The wheel and drag
 * handlers change the center (in percent) and the zoom, then SetVisibleRegion sends them to the
 * overlay and reads back what it applied. Dispose unhooks the handlers, resets the overlay to
 * center at zoom 100 and restores the saved cursor.
 */
namespace Zenvito.Client.Sources.UI
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;
    using Zenvito.Client.Sources;

	public class DigitalZoomControl : IDisposable
	{
        private bool _pan = false;
        private bool _mousePressed = false;
        private Control _control;
        private IVideoOverlay _overlay;
        private Cursor _currentCursor = null;
        /// <summary>
        /// Zoom in percent, where 100 means no magnification; wheel steps never push it below 100.
        /// </summary>
        private int _zoom = 100;
        private int maxZoom = 100000;
        /// <summary>
        /// Center of the visible region in percent of the full picture, with 50,50 being the
        /// middle.
        /// </summary>
        private Point _percentage= new Point( 50, 50 );
        /// <summary>
        /// Last pointer position during a pan, in percent of the control's client area; each move
        /// pans by the difference from it.
        /// </summary>
        Point ptMouseDown = new Point( 50, 50 );

        public DigitalZoomControl()
        {
        }

        public DigitalZoomControl( IStreamRenderInfo renderInfo )
		{
			if ( renderInfo != null )
			{
                RenderTarget = renderInfo.RenderDestination as Control;
				Overlay = renderInfo.VideoOverlay;
			}
		}

		public IStreamRenderInfo RenderInfo
		{
			set
			{
				if ( value != null )
				{
                    RenderTarget = value.RenderDestination as Control;
					Overlay = value.VideoOverlay;

				}
				else
				{
					RenderTarget = null;
					Overlay = null;
				}
			}
		}

        private Control RenderTarget
        {
            get { return _control; }
            set
            {
                // The equality check stops handlers from being hooked twice on the same control,
                // and handlers come off the old control before the new one is stored.
                if ( !object.Equals( RenderTarget, value ) )
                {
                    UnhookEventHandlers( this.RenderTarget );

                    _control = value;

                    HookupEventHandlers( this.RenderTarget );

                    if ( _control != null )
                    {
                        // The saved cursor lets MouseUp and Dispose put it back after the hand
                        // cursor shown while panning.
                        _currentCursor = _control.Cursor;
                    }
                    else
                    {
                        _currentCursor = null;
                    }
                }
            }
        }

		private IVideoOverlay Overlay
		{
			get
			{
				return _overlay;
			}

			set
			{
				_overlay = value;
				if ( Overlay != null )
				{
					int x;
					int y;
					int zoom;
					
                    // A newly set overlay's existing region replaces the defaults, so zooming
                    // continues from its current state.
                    Overlay.GetVisibleRegion( out x, out y, out zoom );

					_percentage.X = x;
					_percentage.Y = y;
					_zoom = zoom;
				}
			}
		}

        public bool Focused
        {
            get { return RenderTarget != null && RenderTarget.Focused; }
        }

		private void HookupEventHandlers( Control value )
		{
            if ( value == null )
            {
                return;
            }
            value.MouseEnter += new EventHandler( RenderTarget_MouseEnter );
            value.MouseWheel += new MouseEventHandler( RenderTarget_MouseWheel );
            value.MouseDown += new MouseEventHandler( RenderTarget_MouseDown );
            value.MouseUp += new MouseEventHandler( RenderTarget_MouseUp );
            value.MouseMove += new MouseEventHandler( RenderTarget_MouseMove );
            value.MouseLeave += new EventHandler( RenderTarget_MouseLeave );
		}

		private void UnhookEventHandlers( Control value )
		{
            if ( value == null )
            {
                return;
            }
            value.MouseEnter -= new EventHandler( RenderTarget_MouseEnter );
            value.MouseWheel -= new MouseEventHandler( RenderTarget_MouseWheel );
            value.MouseDown -= new MouseEventHandler( RenderTarget_MouseDown );
            value.MouseUp -= new MouseEventHandler( RenderTarget_MouseUp );
            value.MouseMove -= new MouseEventHandler( RenderTarget_MouseMove );
            value.MouseLeave -= new EventHandler( RenderTarget_MouseLeave );			
		}

		void RenderTarget_MouseLeave( object sender, EventArgs e )
		{
			_pan = false;
			_mousePressed = false;
            if( RenderTarget != null )
			{
				RenderTarget.Capture = false;
			}
		}
 
		void RenderTarget_MouseWheel( object sender, MouseEventArgs e )
		{
            if ( Focused && Overlay != null )
			{
				// Each 120-unit notch changes zoom by a fifth of its current value; at 200, one
				// notch up gives 240 and one down gives 160. Integer division makes a delta under
				// 120 change nothing.
				int increment = ( _zoom / 5 ) * Math.Abs(e.Delta / 120);
				_zoom += ( e.Delta > 0) ? increment : -increment;
				_zoom = Math.Max( 100, _zoom );

				Point pt = new Point( 0, 0 );			    
				pt = GetPercentagePoint( new Point( e.X, e.Y ), RenderTarget.ClientRectangle );

				int x1 = 0;
				int y1 = 0;
				int z1 = 0;
                Overlay.GetVisibleRegion( out x1, out y1, out z1 ); 
				
				// When already zoomed, the pointer's offset from the middle is scaled by 100/zoom
				// and added to the current center. For center 50, zoom 200 and pointer at 70%, the
				// new center is 50 + 20*100/200 = 60. Otherwise the pointer point becomes the
				// center directly.
				if ( z1 > 100 )
				{
					_percentage.X = x1 +( ( pt.X - 50) * 100 ) / z1;
					_percentage.Y = y1 + ( ( pt.Y - 50) * 100 ) / z1;
				}
				else
                {
                    _percentage.X = pt.X;
                    _percentage.Y = pt.Y;
                }

				SetVisibleRegion();
			}
		}

		void RenderTarget_MouseEnter( object sender, EventArgs e )
		{
			RenderPanelItem owner = null;

		    Control ctrl = this.RenderTarget;

		    if ( ctrl != null )
		    {
		        owner = ctrl.Tag as RenderPanelItem;

		        // Focus is taken only for a RenderPanelItem selected in its owner, since wheel
		        // zoom and panning need focus.
		        if ( owner != null && owner.Owner.SelectedItems.Contains( owner ) )
		        {
		            RenderTarget.Focus();
		        }
		    }
		    return;
		}

		void RenderTarget_MouseDown( object sender, MouseEventArgs e )
		{
			if ( ( e.Button & MouseButtons.Left )== MouseButtons.Left )
			{
				// The press is recorded even without focus, but a pan starts only on a focused
				// control.
				_mousePressed = true;
                if ( this.Focused )
				{
					_pan = true;
					RenderTarget.Capture = true;
					ptMouseDown = GetPercentagePoint( new Point( e.X, e.Y ), RenderTarget.ClientRectangle );
					RenderTarget.Cursor = Cursors.Hand;					
				}
			}
		}

		void RenderTarget_MouseUp( object sender, MouseEventArgs e )
		{
			if ( ( e.Button & MouseButtons.Left )== MouseButtons.Left )
			{
                // A click that did not start a pan gives the control focus, so the next drag or
                // wheel takes effect.
                if ( _pan == false && RenderTarget != null )
				{
					RenderTarget.Focus();
				}

				_pan = false;
				RenderTarget.Capture = false;
				RenderTarget.Cursor = _currentCursor;
			}
		}

		void RenderTarget_MouseMove( object sender, MouseEventArgs e )
		{       
			if ( _pan & _mousePressed )
			{
				Point pt = new Point( 0, 0 );			    
				pt = GetPercentagePoint( new Point( e.X, e.Y ), RenderTarget.ClientRectangle );

                // Subtracting the delta makes the picture follow the pointer, and resetting
                // ptMouseDown after each step keeps deltas from adding up.
                int deltaX = pt.X - ptMouseDown.X;
                int deltaY = pt.Y - ptMouseDown.Y;

                _percentage.X -= deltaX;
                _percentage.Y -= deltaY;

                SetVisibleRegion();

                ptMouseDown = GetPercentagePoint( new Point( e.X, e.Y ), RenderTarget.ClientRectangle );
			}
		}

		private Point GetPercentagePoint( Point pt, Rectangle bounds )
		{
			if ( bounds != Rectangle.Empty )
			{
				// Truncated percent of width and height; x 160 in a width of 640 gives 25. Points
				// outside the bounds are not clamped.
				Point p = new Point( (int) ( 100f * ( (float) ( pt.X - bounds.Left ) / bounds.Width ) ), (int) ( 100f * ( ( (float) ( pt.Y - bounds.Top ) / bounds.Height ) ) ) );
				return p;
			}
			return Point.Empty;	
		}
        
        private void SetVisibleRegion()
		{
            if ( Overlay != null )
			{
                // At zoom 100 or below, the center is forced back to the middle.
                if ( _zoom <= 100 )
                {
                    //Fix the zoom focus to the screen center
                    _percentage.X = 50;
                    _percentage.Y = 50;
                    _zoom = 100;
                }
				// A zoom at or above maxZoom is not sent, and the read-back below then restores
				// the overlay's own zoom.
				if ( _zoom < maxZoom )
				{
					Overlay.SetVisibleRegion( _percentage.X, _percentage.Y, _zoom );
				}

				int x = 0;
				int y = 0;
				int z = 0;

				// Reading back keeps the fields equal to whatever region the overlay actually
				// applied.
				Overlay.GetVisibleRegion( out x, out y, out z );
				_percentage.X = x;
				_percentage.Y = y;
				_zoom = z;
			}
		}
        
        public void Dispose()
        {
            if ( RenderTarget != null )
            {
                UnhookEventHandlers( RenderTarget );
            }

            if ( Overlay != null )
            {
                try
                {
                    // A failed reset is ignored so the remaining cleanup still runs.
                    Overlay.SetVisibleRegion( 50, 50, 100 );
                }
                catch(Exception)
                { }
            }

            Overlay = null;

            if ( RenderTarget != null && _currentCursor != null )
            {
                RenderTarget.Cursor = _currentCursor;
            }

            // Setting null also runs the setter's unhook on the current control.
            RenderTarget = null;
            _currentCursor = null;
        }
	}
}
