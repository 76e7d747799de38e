using System;
using System.Runtime.InteropServices;

namespace Dranetia.UniversalKeyboard
{
    /// <summary>
    /// Communications interface for COM interop
    /// </summary>
    [Guid("63C9BF8D-44F8-45ed-B7A6-C9FC8DBD5B28")]
    [ComVisible(true)]
    public interface ICFrontPanel
    {
        /// <summary>
        /// Test if the front panel exists.
        /// </summary>
        /// <returns>True if it exists, otherwise false.</returns>
        bool FrontPanelExists();
    };
}
