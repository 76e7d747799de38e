using System;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Interface for the callback that allows the presentation layer to
    /// be notified of joystick input even when not focused.
    /// </summary>
    public interface IPTZJoystickInputCallback
    {
        /// <summary>
        /// Called when the joystick position changes.
        /// </summary>
        /// <param name="joyid">The joystick id.</param>
        /// <param name="x">The joystick x position.</param>
        /// <param name="y">The joystick y position.</param>
        /// <param name="z">The joystick z position.</param>
        /// <param name="buttons">Button values.</param>
        /// <returns>True if processed, false otherwise.</returns>
        bool OnJoystickPosition(int joyid, int x, int y, int z, UInt32 buttons);

        /// <summary>
        /// Called when a joystick button is pressed.
        /// </summary>
        /// <param name="joyid">The joystick id.</param>
        /// <param name="btnid">The button id.</param>
        /// <returns>True if processed, false otherwise.</returns>
        bool OnJoystickButtonDown(int joyid, int btnid);

        /// <summary>
        /// Called when a joystick button is released.
        /// </summary>
        /// <param name="joyid">The joystick id.</param>
        /// <param name="btnid">The button id.</param>
        /// <returns>True if proessed, false otherwise.</returns>
        bool OnJoystickButtonUp(int joyid, int btnid);
    }
}
