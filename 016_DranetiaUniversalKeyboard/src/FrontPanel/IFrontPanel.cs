using System;


namespace Dranetia.UniversalKeyboard.FrontPanel
{
    /// <summary>
    /// Enumeration of the states of a button light.
    /// </summary>
    public enum LightStates : int
    {
        /// <summary>
        /// The lamp is off.
        /// </summary>
        Off,

        /// <summary>
        /// The lamp is ON.
        /// </summary>
        On,

        /// <summary>
        /// The lamp will flash on its own.
        /// </summary>
        Blink
    }

    /// <summary>
    /// Interface to communicate with a USB keyboard
    /// </summary>
    public interface IFrontPanel
    {
        /// <summary>
        /// Controls the color and state of a back lit button,
        /// </summary>
        /// <param name="lightNumber">Button number.</param>
        /// <param name="color">Color wanted.</param>
        /// <param name="state">ON, OFF or BLINK.</param>
        void SetLight(byte lightNumber, byte color, LightStates state);

        /// <summary>
        /// Turns ON all lamps of the pod.
        /// </summary>
        /// <param name="color">Color wanted.</param>
        void AllLightsOn(byte color);

        /// <summary>
        /// Turns OFF all the lamps of the pod.
        /// </summary>
        void AllLightsOff();

        /// <summary>
        /// Makes all the lamps of the panel blink.
        /// </summary>
        /// <param name="color">Color wanted.</param>
        void AllLightsBlink(byte color);

        /// <summary>
        /// Gets the number of lights on the pod.
        /// </summary>
        int LightCount{get;}

        /// <summary>
        /// Gets the number of colors the pod supports.
        /// </summary>
        int MaxColor{get;}

        /// <summary>
        /// Puts the Keypad in a mode where it can be programed.  Releasing this pointer
        /// will cause the keypad to reset.
        /// </summary>
        void SwitchToDownload();

        /// <summary>
        /// Gets the temperature of the requested device on the pod.
        /// </summary>
        /// <param name="index">Index of temperature device (use TempIndex).</param>
        /// <returns>Temperature in celsius.</returns>
        float GetTemperature(int index);

        /// <summary>
        /// Gets the name of the device connected to the index.
        /// </summary>
        /// <param name="index">Index of the temperature device in question.</param>
        /// <returns>Name of the device.</returns>
        string GetTemperatureNameFromIndex(int index);

        /// <summary>
        /// Sends a special function code to the panel, which does not return a value.
        /// </summary>
        /// <param name="function">Function number.</param>
        void SendSpecialFunction(UInt32 function);

        /// <summary>
        /// Sends a special function code to the panel with two data fields.
        /// </summary>
        /// <param name="function">Function code.</param>
        /// <param name="data1">First data field.</param>
        /// <param name="data2">Second data field.</param>
        void SendSpecialFunction2(UInt32 function, UInt32 data1, UInt32 data2);
    };
}
