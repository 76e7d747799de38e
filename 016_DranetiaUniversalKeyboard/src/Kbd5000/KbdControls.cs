namespace Dranetia.UniversalKeyboard.Kbd5000
{
    /// <summary>
    /// Output reports that set the lamps of a keyboard unit. A report is the report ID (0), the
    /// command (1, set lamps), the lamp group (0xFF all lamps of the unit, 0x01 the joystick's iris
    /// and focus lamps), the colour (0 none, 1 green, 2 yellow) and the lamp state (a LightStates
    /// value: 0 off, 1 on, 2 blink).
    /// </summary>
    internal static class KbdControls
    {
        private const byte REPORT_ID = 0;
        private const byte SET_LAMPS = 1;
        private const byte ALL_LAMPS = 0xFF;
        private const byte IRIS_FOCUS_LAMPS = 0x01;
        private const byte GREEN = 1;
        private const byte YELLOW = 2;

        public enum Preset
        {
            JoyStickLightsOn,
            KeyPadLightsOn,
            ShuttleLightsOn,
            JoyIrisFocusLightsOff,
            LightsOff,
        }

        public static byte[] CreateOutputReport(Preset preset)
        {
            switch (preset)
            {
                case Preset.JoyStickLightsOn:
                case Preset.KeyPadLightsOn:
                    return Report(ALL_LAMPS, GREEN, FrontPanel.LightStates.On);
                case Preset.ShuttleLightsOn:
                    return Report(ALL_LAMPS, YELLOW, FrontPanel.LightStates.Blink);
                case Preset.JoyIrisFocusLightsOff:
                    return Report(IRIS_FOCUS_LAMPS, 0, FrontPanel.LightStates.Off);
                default:
                    return Report(ALL_LAMPS, 0, FrontPanel.LightStates.Off);
            }
        }

        private static byte[] Report(byte lamps, byte color, FrontPanel.LightStates state)
        {
            return new byte[] { REPORT_ID, SET_LAMPS, lamps, color, (byte)state };
        }
    }
}
