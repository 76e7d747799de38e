/*
 * Integer codes for general keyboard keys, numbered from 0 to 172 with no gaps. Several names
 * share one value as aliases, so either name matches the same key. The derived UKey adds
 * device-specific codes above this range.
 */
using System;

namespace Dranetia.UniversalKeyboard.Keys
{
    /// <summary>
    /// A class of constants rather than an enum, so values are plain Int32 and any integer can be
    /// stored where a key code is expected; nothing keeps a value inside the defined range.
    /// </summary>
    public class UKeyBase
    {
        /// <summary>
        /// Zero is also the default of an uninitialised Int32 field, so an unset key code reads as
        /// None.
        /// </summary>
        public const Int32 None = 0;
        public const Int32 Cancel = 1;
        public const Int32 Back = 2;
        public const Int32 Tab = 3;
        public const Int32 LineFeed = 4;
        public const Int32 Clear = 5;
        public const Int32 Return = 6;
        /// <summary>
        /// Enter repeats Return's value; with aliases like this a switch may use only one of the
        /// two as a case label, since duplicate case constants do not compile.
        /// </summary>
        public const Int32 Enter = 6;
        public const Int32 Pause = 7;
        public const Int32 CapsLock = 8;
        public const Int32 Capital = 8;
        public const Int32 HangulMode = 9;
        public const Int32 KanaMode = 9;
        public const Int32 JunjaMode = 10;
        public const Int32 FinalMode = 11;
        public const Int32 KanjiMode = 12;
        public const Int32 HanjaMode = 12;
        public const Int32 Escape = 13;
        public const Int32 ImeConvert = 14;
        public const Int32 ImeNonConvert = 15;
        public const Int32 ImeAccept = 16;
        public const Int32 ImeModeChange = 17;
        public const Int32 Space = 18;
        public const Int32 PageUp = 19;
        public const Int32 Prior = 19;
        public const Int32 PageDown = 20;
        public const Int32 Next = 20;
        public const Int32 End = 21;
        public const Int32 Home = 22;
        public const Int32 Left = 23;
        public const Int32 Up = 24;
        public const Int32 Right = 25;
        public const Int32 Down = 26;
        public const Int32 Select = 27;
        public const Int32 Print = 28;
        public const Int32 Execute = 29;
        public const Int32 Snapshot = 30;
        public const Int32 PrintScreen = 30;
        public const Int32 Insert = 31;
        public const Int32 Delete = 32;
        public const Int32 Help = 33;
        /// <summary>
        /// Digit keys are consecutive, so digit n has code 34 plus n: D7 is 34 + 7 = 41, and a code
        /// c in 34 to 43 gives digit c - 34.
        /// </summary>
        public const Int32 D0 = 34;
        public const Int32 D1 = 35;
        public const Int32 D2 = 36;
        public const Int32 D3 = 37;
        public const Int32 D4 = 38;
        public const Int32 D5 = 39;
        public const Int32 D6 = 40;
        public const Int32 D7 = 41;
        public const Int32 D8 = 42;
        public const Int32 D9 = 43;
        /// <summary>
        /// Letters run A through Z in order from 44, so a letter's code is 44 plus its zero-based
        /// alphabet position: Z is 44 + 25 = 69.
        /// </summary>
        public const Int32 A = 44;
        public const Int32 B = 45;
        public const Int32 C = 46;
        public const Int32 D = 47;
        public const Int32 E = 48;
        public const Int32 F = 49;
        public const Int32 G = 50;
        public const Int32 H = 51;
        public const Int32 I = 52;
        public const Int32 J = 53;
        public const Int32 K = 54;
        public const Int32 L = 55;
        public const Int32 M = 56;
        public const Int32 N = 57;
        public const Int32 O = 58;
        public const Int32 P = 59;
        public const Int32 Q = 60;
        public const Int32 R = 61;
        public const Int32 S = 62;
        public const Int32 T = 63;
        public const Int32 U = 64;
        public const Int32 V = 65;
        public const Int32 W = 66;
        public const Int32 X = 67;
        public const Int32 Y = 68;
        public const Int32 Z = 69;
        public const Int32 LWin = 70;
        public const Int32 RWin = 71;
        public const Int32 Apps = 72;
        public const Int32 Sleep = 73;
        /// <summary>
        /// Keypad digits follow the same pattern from 74: NumPad n is 74 + n, so NumPad9 is 83.
        /// </summary>
        public const Int32 NumPad0 = 74;
        public const Int32 NumPad1 = 75;
        public const Int32 NumPad2 = 76;
        public const Int32 NumPad3 = 77;
        public const Int32 NumPad4 = 78;
        public const Int32 NumPad5 = 79;
        public const Int32 NumPad6 = 80;
        public const Int32 NumPad7 = 81;
        public const Int32 NumPad8 = 82;
        public const Int32 NumPad9 = 83;
        public const Int32 Multiply = 84;
        public const Int32 Add = 85;
        public const Int32 Separator = 86;
        public const Int32 Subtract = 87;
        public const Int32 Decimal = 88;
        public const Int32 Divide = 89;
        /// <summary>
        /// Function key Fn is 89 + n, so F1 is 90 and F24 is 89 + 24 = 113.
        /// </summary>
        public const Int32 F1 = 90;
        public const Int32 F2 = 91;
        public const Int32 F3 = 92;
        public const Int32 F4 = 93;
        public const Int32 F5 = 94;
        public const Int32 F6 = 95;
        public const Int32 F7 = 96;
        public const Int32 F8 = 97;
        public const Int32 F9 = 98;
        public const Int32 F10 = 99;
        public const Int32 F11 = 100;
        public const Int32 F12 = 101;
        public const Int32 F13 = 102;
        public const Int32 F14 = 103;
        public const Int32 F15 = 104;
        public const Int32 F16 = 105;
        public const Int32 F17 = 106;
        public const Int32 F18 = 107;
        public const Int32 F19 = 108;
        public const Int32 F20 = 109;
        public const Int32 F21 = 110;
        public const Int32 F22 = 111;
        public const Int32 F23 = 112;
        public const Int32 F24 = 113;
        public const Int32 NumLock = 114;
        public const Int32 Scroll = 115;
        /// <summary>
        /// Left and right modifiers have separate codes in pairs, left first: Shift 116/117, Ctrl
        /// 118/119, Alt 120/121.
        /// </summary>
        public const Int32 LeftShift = 116;
        public const Int32 RightShift = 117;
        public const Int32 LeftCtrl = 118;
        public const Int32 RightCtrl = 119;
        public const Int32 LeftAlt = 120;
        public const Int32 RightAlt = 121;
        /// <summary>
        /// Browser, volume, media and launch keys occupy one unbroken run from 122 to 139.
        /// </summary>
        public const Int32 BrowserBack = 122;
        public const Int32 BrowserForward = 123;
        public const Int32 BrowserRefresh = 124;
        public const Int32 BrowserStop = 125;
        public const Int32 BrowserSearch = 126;
        public const Int32 BrowserFavorites = 127;
        public const Int32 BrowserHome = 128;
        public const Int32 VolumeMute = 129;
        public const Int32 VolumeDown = 130;
        public const Int32 VolumeUp = 131;
        public const Int32 MediaNextTrack = 132;
        public const Int32 MediaPreviousTrack = 133;
        public const Int32 MediaStop = 134;
        public const Int32 MediaPlayPause = 135;
        public const Int32 LaunchMail = 136;
        public const Int32 SelectMedia = 137;
        public const Int32 LaunchApplication1 = 138;
        public const Int32 LaunchApplication2 = 139;
        /// <summary>
        /// From here many codes carry two names, a descriptive Oem name and a numbered one, e.g.
        /// OemSemicolon and Oem1 are both 140; either compares equal.
        /// </summary>
        public const Int32 OemSemicolon = 140;
        public const Int32 Oem1 = 140;
        public const Int32 OemPlus = 141;
        public const Int32 OemComma = 142;
        public const Int32 OemMinus = 143;
        public const Int32 OemPeriod = 144;
        public const Int32 OemQuestion = 145;
        public const Int32 Oem2 = 145;
        public const Int32 OemTilde = 146;
        public const Int32 Oem3 = 146;
        public const Int32 AbntC1 = 147;
        public const Int32 AbntC2 = 148;
        public const Int32 OemOpenBrackets = 149;
        public const Int32 Oem4 = 149;
        public const Int32 OemPipe = 150;
        public const Int32 Oem5 = 150;
        public const Int32 OemCloseBrackets = 151;
        public const Int32 Oem6 = 151;
        public const Int32 OemQuotes = 152;
        public const Int32 Oem7 = 152;
        public const Int32 Oem8 = 153;
        public const Int32 OemBackslash = 154;
        public const Int32 Oem102 = 154;
        public const Int32 ImeProcessed = 155;
        /// <summary>
        /// A member named System means that, in expressions written inside this class or UKey, an
        /// unqualified System resolves to this constant first, so namespace members used in
        /// expressions there need global::System.
        /// </summary>
        public const Int32 System = 156;
        /// <summary>
        /// Each code from 157 to 170 joins two names on one value, one of them a Dbe name, e.g.
        /// OemAttn and DbeAlphanumeric are both 157.
        /// </summary>
        public const Int32 OemAttn = 157;
        public const Int32 DbeAlphanumeric = 157;
        public const Int32 OemFinish = 158;
        public const Int32 DbeKatakana = 158;
        public const Int32 DbeHiragana = 159;
        public const Int32 OemCopy = 159;
        public const Int32 DbeSbcsChar = 160;
        public const Int32 OemAuto = 160;
        public const Int32 DbeDbcsChar = 161;
        public const Int32 OemEnlw = 161;
        public const Int32 OemBackTab = 162;
        public const Int32 DbeRoman = 162;
        public const Int32 DbeNoRoman = 163;
        public const Int32 Attn = 163;
        public const Int32 CrSel = 164;
        public const Int32 DbeEnterWordRegisterMode = 164;
        public const Int32 ExSel = 165;
        public const Int32 DbeEnterImeConfigureMode = 165;
        public const Int32 EraseEof = 166;
        public const Int32 DbeFlushString = 166;
        public const Int32 Play = 167;
        public const Int32 DbeCodeInput = 167;
        public const Int32 DbeNoCodeInput = 168;
        public const Int32 Zoom = 168;
        public const Int32 NoName = 169;
        public const Int32 DbeDetermineString = 169;
        public const Int32 DbeEnterDialogConversionMode = 170;
        public const Int32 Pa1 = 170;
        public const Int32 OemClear = 171;
        /// <summary>
        /// 172 is the highest code here; values 173 to 179 are unassigned in both this class and
        /// UKey.
        /// </summary>
        public const Int32 DeadCharProcessed = 172;
    }
}
