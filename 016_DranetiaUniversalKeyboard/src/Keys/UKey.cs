/*
 * Key codes for the camera-control and playback keys, added on top of the general key codes
 * inherited from UKeyBase.
 */
using System;
using Dranetia.UniversalKeyboard.Keys;

namespace Dranetia.UniversalKeyboard.Keys
{
   /// <summary>
   /// Constants of UKeyBase are reachable through this class name too, so UKey.A and UKey.FocusNear
   /// can be used side by side; codes here run from 180 to 218, clear of the base's 0 to 172, and
   /// 193 is not assigned.
   /// </summary>
   public class UKey : UKeyBase
    {
        /// <summary>
        /// As const values these are copied into every assembly that reads them, so changing a
        /// number means rebuilding those callers too.
        /// </summary>
        public const Int32 FocusNear = 180;  // {FTN}
        public const Int32 FocusFar = 181;   // {FTF}
        public const Int32 IrisOpen = 182;   // {IRO}
        public const Int32 IrisClose = 183;  // {IRC}
        public const Int32 LayoutZoom = 184; // {ZL}
        public const Int32 Layout1x1 = 185;  // {L1}
        public const Int32 Layout2x2 = 186;  // {L4}
        public const Int32 Layout3x3 = 187;  // {L9}
        public const Int32 Layout4x4 = 188;  // {L16}

        public const Int32 AuxOn = 189;      // {AON}
        public const Int32 AuxOff = 190;     // {AOF}
        public const Int32 Ack = 191;        // {ACK}
        public const Int32 Prev = 192;       // {PREV}

        public const Int32 Hold = 194;       // {HLD}
        public const Int32 Pattern = 195;    // {PAT}
        public const Int32 Preset = 196;     // {PRE}
        public const Int32 Macro = 197;      // {MAC}
        public const Int32 Monitor = 198;    // {MON}
        public const Int32 Camera = 199;     // {CAM}
        public const Int32 PresetSet = 200;  // {PRS}
        public const Int32 PatternSet = 201; // {PTS}

        /// <summary>
        /// The four dynamic keys are consecutive, so DynN is 201 plus N, e.g. Dyn3 is 204.
        /// </summary>
        public const Int32 Dyn1 = 202;       // {DYN1}
        public const Int32 Dyn2 = 203;       // {DYN2}
        public const Int32 Dyn3 = 204;       // {DYN3}
        public const Int32 Dyn4 = 205;       // {DYN4}

        public const Int32 JSel = 206;       // {JSEL}
        public const Int32 Live = 207;       // {LIVE}
        public const Int32 Record = 208;     // {REC}
        public const Int32 PlayPause = 209;  // {PLY}
        public const Int32 LMenu = 210;      // {LMENU}
        public const Int32 RMenu = 211;      // {RMENU}

        public const Int32 FastFwd = 212;    // {FWD}
        public const Int32 FastRvs = 213;    // {REV}
        public const Int32 FrameFwd = 214;   // {FRWD}
        public const Int32 FrameRvs = 215;   // {FREV}
        public const Int32 JoystickStop = 216; // {JSTOP}

        public const Int32 ZoomIn = 217;     // {ZIN}
        public const Int32 ZoomOut = 218;    // {ZOUT}
    }
}
