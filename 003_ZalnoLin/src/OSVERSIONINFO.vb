Imports System.Runtime.InteropServices

''' <summary>
''' The ANSI OSVERSIONINFO that GetVersionExA fills: five 4-byte fields and a 128-character
''' service-pack string, 148 bytes in all.
''' </summary>
<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
Public Structure OSVERSIONINFO
    Public dwOSVersionInfoSize As Integer
    Public dwMajorVersion As Integer
    Public dwMinorVersion As Integer
    Public dwBuildNumber As Integer
    Public dwPlatformId As Integer
    <VBFixedString(128), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> Public szCSDVersion As String
End Structure
