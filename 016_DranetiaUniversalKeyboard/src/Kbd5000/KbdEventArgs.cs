using System;

namespace Dranetia.UniversalKeyboard.Kbd5000
{
    /// <summary>
    /// What a unit's event carries: the unit (its product ID), for a key push or release the key's
    /// place in the input report and its value there (the value it had, for a release), and for a
    /// joystick move the report's axis values (the report after its ID byte).
    /// </summary>
    internal class KbdEventArgs : EventArgs
    {
        public KbdEventArgs(int productId, int keyIndex, byte keyValue, byte[] axes)
        {
            ProductId = productId;
            KeyIndex = keyIndex;
            KeyValue = keyValue;
            Axes = axes;
        }

        public int ProductId { get; private set; }
        public int KeyIndex { get; private set; }
        public byte KeyValue { get; private set; }
        public byte[] Axes { get; private set; }
    }
}
