using System;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Specifies the available playback transport buttons.
    /// </summary>
    [Flags]
    public enum TransportButtons
    {
        /// <summary>
        /// No buttons.
        /// </summary>
        None = 0,
        /// <summary>
        /// Reverse previous.
        /// </summary>
        ReverseFile = 0x01,

        /// <summary>
        /// Reverse rapid.
        /// </summary>
        ReverseFast = 0x02,

        /// <summary>
        /// Reverse play.
        /// </summary>
        ReversePlay = 0x04,

        /// <summary>
        /// Reverse frame by frame.
        /// </summary>
        ReverseFrame = 0x08,

        /// <summary>
        /// Stop.
        /// </summary>
        Stop = 0x10,

        /// <summary>
        /// Forward previous.
        /// </summary>
        ForwardFrame = 0x20,

        /// <summary>
        /// Forward rapid.
        /// </summary>
        ForwardPlay = 0x40,

        /// <summary>
        /// Forward play.
        /// </summary>
        ForwardFast = 0x80,

        /// <summary>
        /// Forward frame by frame.
        /// </summary>
        ForwardFile = 0x100,

        /// <summary>
        /// Export the currently displaying video object to StreamCollection.
        /// </summary>
        Export = 0x200
    }
}
