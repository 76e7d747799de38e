Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' Shared helpers, Win32 declarations and constants of the configuration objects. Quoting, address
''' checks and version checks are dalteVia's (modMain); this module hands on to it.
''' </summary>
Module modGlobals

    ''' <summary>
    ''' Set whenever the systems are reloaded; the time the API debug output was last checked.
    ''' </summary>
    Public gdteLastAPIDebugCheck As Date

    ' The VB6 colour constants (BGR order).
    Public Const vbRed As Integer = &HFF
    Public Const vbBlue As Integer = &HFF0000

    Public Structure SYSTEMTIME
        Dim wYear As Short
        Dim wMonth As Short
        Dim wDayOfWeek As Short
        Dim wDay As Short
        Dim wHour As Short
        Dim wMinute As Short
        Dim wSecond As Short
        Dim wMilliseconds As Short
    End Structure

    Public Structure FILETIME
        Dim dwLowDateTime As Integer
        Dim dwHightDateTime As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Public Structure TIME_ZONE_INFORMATION
        Dim Bias As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Dim StandardName As String
        Dim StandardDate As SYSTEMTIME
        Dim StandardBias As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Dim DaylightName As String
        Dim DaylightDate As SYSTEMTIME
        Dim DaylightBias As Integer
    End Structure

    Public Structure PROCESS_INFORMATION
        Dim hProcess As Integer
        Dim hThread As Integer
        Dim dwProcessId As Integer
        Dim dwThreadId As Integer
    End Structure

    Public Structure STARTUPINFO
        Dim cb As Integer
        Dim lpReserved As String
        Dim lpDesktop As String
        Dim lpTitle As String
        Dim dwX As Integer
        Dim dwY As Integer
        Dim dwXSize As Integer
        Dim dwYSize As Integer
        Dim dwXCountChars As Integer
        Dim dwYCountChars As Integer
        Dim dwFillAttribute As Integer
        Dim dwFlags As Integer
        Dim wShowWindow As Short
        Dim cbReserved2 As Short
        Dim lpReserved2 As Integer
        Dim hStdInput As Integer
        Dim hStdOutput As Integer
        Dim hStdError As Integer
    End Structure

    ''' <summary>
    ''' A VB6 Currency, the 64-bit FILETIME of the recorder's results scaled by 10000.
    ''' </summary>
    Public Structure MungeCurr
        Dim Value As Decimal
    End Structure

    ''' <summary>
    ''' The two 32-bit halves of a 64-bit time.
    ''' </summary>
    Public Structure Munge2Long
        Dim LoValue As Integer
        Dim HiValue As Integer
    End Structure

    ''' <summary>
    ''' The database's compression type ids (CompressionType table).
    ''' </summary>
    Public Enum ctNames
        ctWavelet = 1
        ctIVEX = 2
        ctMJpeg = 3
        ctAnalogMpeg4 = 4
    End Enum

    Public Enum DSCompressionTypeId
        dsVideoCompTypeWavelet = 1
        dsVideoCompTypeXpeg = 2
    End Enum

    ''' <summary>
    ''' StorageLocations.StorageType: 0 is a local drive, 1 a network share.
    ''' </summary>
    Public Enum enuStorageLocationStorageType
        enuStorageType_UNC = 1
    End Enum

    Public Declare Function GetVersionEx Lib "kernel32" Alias "GetVersionExA" (ByRef lpVersionInformation As OSVERSIONINFO) As Integer
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Public Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer
    Public Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer
    Public Declare Function WaitForInputIdle Lib "user32" (ByVal hProcess As Integer, ByVal dwMilliseconds As Integer) As Integer
    Public Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
    Public Declare Function CreateProcessBynum Lib "kernel32" Alias "CreateProcessA" (ByVal lpApplicationName As String, ByVal lpCommandLine As String, ByVal lpProcessAttributes As Integer, ByVal lpThreadAttributes As Integer, ByVal bInheritHandles As Boolean, ByVal dwCreationFlags As Integer, ByVal lpEnvironment As Integer, ByVal lpCurrentDirectory As String, ByRef lpStartupInfo As STARTUPINFO, ByRef lpProcessInformation As PROCESS_INFORMATION) As Integer
    Public Declare Function FileTimeToSystemTime Lib "kernel32" (ByRef lpFileTime As FILETIME, ByRef lpSystemTime As SYSTEMTIME) As Integer

    Public Function FixQuotes(ByVal StringToFix As String) As String
        FixQuotes = dalteVia.modMain.FixQuotes(StringToFix)
    End Function

    Public Function IPAddressIsValid(ByVal strValue As String) As Boolean
        IPAddressIsValid = dalteVia.modMain.IPAddressIsValid(strValue)
    End Function

    ''' <summary>
    ''' Writes to the debug output when ASI_DEBUG is on.
    ''' </summary>
    Public Sub DebugMessage(ByVal Message As String)
        If ASI_DEBUG Then Debug.WriteLine(Message)
    End Sub

    ''' <summary>
    ''' 1 when this computer writes dates month first (as the US does), 2 otherwise.
    ''' </summary>
    Public Function CalcComputerUSDateFormat() As Integer
        Dim sPattern As String = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.ToUpperInvariant()
        If sPattern.IndexOf("M"c) >= 0 And sPattern.IndexOf("M"c) < sPattern.IndexOf("D"c) Then
            CalcComputerUSDateFormat = 1
        Else
            CalcComputerUSDateFormat = 2
        End If
    End Function

    ''' <summary>
    ''' A new camera entry with the same values, so that a saved copy is not changed with the original.
    ''' </summary>
    Public Function CameraSpecialCopy(ByVal Camera As dsCameraSpecial) As dsCameraSpecial
        Dim objCopy As New dsCameraSpecial
        With objCopy
            .IsIPCamera = Camera.IsIPCamera
            .CameraOrder = Camera.CameraOrder
            .PTZPreset = Camera.PTZPreset
            .CameraID = Camera.CameraID
            .CameraPortName = Camera.CameraPortName
        End With
        CameraSpecialCopy = objCopy
    End Function

    ''' <summary>
    ''' True when the array has been given at least one element.
    ''' </summary>
    Public Function ArrayHasBoundsTest(ByRef arrTest() As String) As Boolean
        ArrayHasBoundsTest = Not arrTest Is Nothing AndAlso UBound(arrTest) >= LBound(arrTest)
    End Function

    Public Function ArrayHasBoundsTestLong(ByRef arrTest() As Integer) As Boolean
        ArrayHasBoundsTestLong = Not arrTest Is Nothing AndAlso UBound(arrTest) >= LBound(arrTest)
    End Function

    ''' <summary>
    ''' The 64-bit FILETIME of a high and a low half as a VB6 Currency (the value over 10000).
    ''' </summary>
    Public Function ConvertFileTimeToCurrency(ByVal HighValue As Integer, ByVal LowValue As Integer) As Decimal
        ConvertFileTimeToCurrency = CDec((CLng(HighValue) << 32) Or (CLng(LowValue) And &HFFFFFFFFL)) / 10000D
    End Function

    ''' <summary>
    ''' The reverse of ConvertFileTimeToCurrency: the high and low halves of the FILETIME.
    ''' </summary>
    Public Function ConvertCurrencyToFileTime(ByVal Value As Decimal) As Munge2Long
        Dim bTime() As Byte = System.BitConverter.GetBytes(Decimal.ToOACurrency(Value))
        ConvertCurrencyToFileTime.HiValue = System.BitConverter.ToInt32(bTime, 4)
        ConvertCurrencyToFileTime.LoValue = System.BitConverter.ToInt32(bTime, 0)
    End Function

End Module
