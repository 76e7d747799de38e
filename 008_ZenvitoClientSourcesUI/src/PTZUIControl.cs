namespace Zenvito.Client.Sources.UI
{
    using System;
    using System.Drawing;
    using System.Windows.Forms;
    using Zenvito.Client.Sources;

    /// <summary>
    /// Pan and tilt by mouse on a rendered PTZ camera: pressing the left button moves the camera
    /// towards the pressed point, faster the farther it is from the centre; releasing it stops.
    /// </summary>
    public class PTZUIControl : IDisposable
    {
        private const int MaxSpeed = 100;
        private Control _control;
        private IPTZControl _ptz;

        public PTZUIControl( IStreamRenderInfo renderInfo )
        {
            if ( renderInfo != null )
            {
                _ptz = renderInfo.PTZControl;
                _control = renderInfo.RenderDestination as Control;
            }
            if ( _control != null )
            {
                _control.MouseDown += OnMouseDown;
                _control.MouseUp += OnMouseUp;
            }
        }

        private void OnMouseDown( object sender, MouseEventArgs e )
        {
            if ( _ptz == null || e.Button != MouseButtons.Left || _control.Width == 0 || _control.Height == 0 )
                return;

            // Offsets from the centre, from -MaxSpeed to MaxSpeed, right and up positive; the
            // middle third of each axis counts as still.
            int pan = ( e.X * 2 - _control.Width ) * MaxSpeed / _control.Width;
            int tilt = ( _control.Height - e.Y * 2 ) * MaxSpeed / _control.Height;
            int panSpeed = Math.Abs( pan ) > MaxSpeed / 3 ? Math.Abs( pan ) : 0;
            int tiltSpeed = Math.Abs( tilt ) > MaxSpeed / 3 ? Math.Abs( tilt ) : 0;

            if ( panSpeed == 0 && tiltSpeed == 0 )
                _ptz.MoveStop();
            else if ( panSpeed == 0 )
                _ = tilt > 0 ? _ptz.MoveUp( tiltSpeed ) : _ptz.MoveDown( tiltSpeed );
            else if ( tiltSpeed == 0 )
                _ = pan > 0 ? _ptz.MoveRight( panSpeed ) : _ptz.MoveLeft( panSpeed );
            else if ( tilt > 0 )
                _ = pan > 0 ? _ptz.MoveUpRight( panSpeed, tiltSpeed ) : _ptz.MoveUpLeft( panSpeed, tiltSpeed );
            else
                _ = pan > 0 ? _ptz.MoveDownRight( panSpeed, tiltSpeed ) : _ptz.MoveDownLeft( panSpeed, tiltSpeed );
        }

        private void OnMouseUp( object sender, MouseEventArgs e )
        {
            if ( _ptz != null && e.Button == MouseButtons.Left )
                _ptz.MoveStop();
        }

        public void Dispose()
        {
            if ( _control != null )
            {
                _control.MouseDown -= OnMouseDown;
                _control.MouseUp -= OnMouseUp;
                _control = null;
            }
            _ptz = null;
        }
    }
}
