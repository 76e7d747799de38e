Imports System.Runtime.InteropServices
''' <summary>
''' Describes one file named by FullFileName. Assigning a name splits it into FilePath and FileName
''' and clears the cached version. FileExists asks the cFileUtil instance, and FileVersion looks the
''' version up lazily and keeps it until the name changes.
''' </summary>
<ProgId("dsFileInfo_NET.dsFileInfo")> _
Public Class dsFileInfo
    Private mvarFileName As String
    Private mvarFilePath As String
    Private msFullFileName As String
    Private msFileVersion As String

    Private mobjFileUtil As cFileUtil

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure VS_FIXEDFILEINFO
        Public dwSignature As Integer
        Public dwStrucVersionl As Short      ' e.g. = &h0000 = 0
        Public dwStrucVersionh As Short      ' e.g. = &h0042 = .42
        Public dwFileVersionMSl As Short     ' e.g. = &h0003 = 3
        Public dwFileVersionMSh As Short     ' e.g. = &h0075 = .75
        Public dwFileVersionLSl As Short     ' e.g. = &h0000 = 0
        Public dwFileVersionLSh As Short     ' e.g. = &h0031 = .31
        Public dwProductVersionMSl As Short  ' e.g. = &h0003 = 3
        Public dwProductVersionMSh As Short  ' e.g. = &h0010 = .1
        Public dwProductVersionLSl As Short  ' e.g. = &h0000 = 0
        Public dwProductVersionLSh As Short  ' e.g. = &h0031 = .31
        Public dwFileFlagsMask As Integer    ' = &h3F for version "0.42"
        Public dwFileFlags As Integer        ' e.g. VFF_DEBUG Or VFF_PRERELEASE
        Public dwFileOS As Integer           ' e.g. VOS_DOS_WINDOWS16
        Public dwFileType As Integer         ' e.g. VFT_DRIVER
        Public dwFileSubtype As Integer      ' e.g. VFT2_DRV_KEYBOARD
        Public dwFileDateMS As Integer       ' e.g. 0
        Public dwFileDateLS As Integer       ' e.g. 0
    End Structure

    ''' <summary>
    ''' Returns 0 when the file carries no version resource. GetFileVersion uses it only as a test
    ''' before asking FileVersionInfo.
    ''' </summary>
    Private Declare Function GetFileVersionInfoSize Lib "Version.dll" Alias "GetFileVersionInfoSizeA" (ByVal lptstrFilename As String, ByRef lpdwHandle As Integer) As Integer

    ''' <summary>
    ''' An empty cache triggers a lookup. Because VB treats Nothing as equal to "", a lookup that
    ''' yields Nothing or an empty string is repeated on the next call.
    ''' </summary>
    Public Function FileVersion() As String
        If msFileVersion = "" Then
            msFileVersion = GetFileVersion()
        End If
        FileVersion = msFileVersion
    End Function

    Public Function FileExists() As Boolean
        FileExists = mobjFileUtil.FileExists(msFullFileName)
    End Function

    Public ReadOnly Property FilePath() As String
        Get
            FilePath = mvarFilePath
        End Get
    End Property

    Public ReadOnly Property FileName() As String
        Get
            FileName = mvarFileName
        End Get
    End Property

    Public Property FullFileName() As String
        Get
            FullFileName = msFullFileName
        End Get
        Set(ByVal Value As String)
            ' The cached version is cleared before parsing, so FileVersion looks up the new file
            ' instead of returning the old result.
            msFullFileName = Value
            msFileVersion = ""
            ParseMyFileName()
        End Set
    End Property

    ''' <summary>
    ''' Splits at the last backslash by scanning from the end and collecting characters until one is
    ''' found. For C:\dir\a.txt (12 characters) it collects a.txt, so FileName is a.txt and FilePath
    ''' is the first 12 - 5 = 7 characters, C:\dir\, keeping the trailing backslash. A name that
    ''' ends in a backslash gives an empty FileName, and the return value is always empty.
    ''' </summary>
    Private Function ParseMyFileName() As String
        Dim counter As Short
        ParseMyFileName = ""
        ' Check whether the full file name contains a path.
        If InStr(msFullFileName, "\") Then
            Dim strCurrentDir As String
            strCurrentDir = ""
            For counter = Len(msFullFileName) To 1 Step -1
                If Mid(msFullFileName, counter, 1) = "\" Then
                    mvarFileName = strCurrentDir
                    mvarFilePath = Mid(msFullFileName, 1, Len(msFullFileName) - Len(strCurrentDir))
                    Exit For
                End If
                strCurrentDir = Mid(msFullFileName, counter, 1) + strCurrentDir
            Next
        Else
            mvarFilePath = ""
            mvarFileName = msFullFileName
        End If
    End Function
    Private Sub Class_Initialize_Renamed()
        mobjFileUtil = New cFileUtil
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub


    Private Sub Class_Terminate_Renamed()
        mobjFileUtil = Nothing
    End Sub

    ''' <summary>
    ''' Returns the version or a message. strVersion is set before each risky step, so an error
    ''' jumps to GotError and returns the message for the step in progress, such as Error
    ''' determining version while FileVersionInfo is read. An error before strVersion is first set
    ''' returns Nothing.
    ''' </summary>
    Private Function GetFileVersion() As String
        On Error GoTo GotError

        Dim lngVerInt As Integer
        Dim lngDummy As Integer
        Dim strVersion As String

        If FileExists() Then
            strVersion = "Version Information not supported"
            lngVerInt = GetFileVersionInfoSize(msFullFileName, lngDummy)
            If lngVerInt < 1 Then
                GetFileVersion = strVersion
                Exit Function
            End If

            strVersion = "Error determining version"
            Dim vi As FileVersionInfo = FileVersionInfo.GetVersionInfo(msFullFileName)
            GetFileVersion = vi.FileVersion
        Else
            ' FilePath is empty for a bare file name, so in that case the message ends with "in ".
            GetFileVersion = "File doesn't exist in " & FilePath
        End If
        Exit Function
GotError:
        GetFileVersion = strVersion
    End Function


End Class
