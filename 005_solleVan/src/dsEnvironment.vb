' Holds the client's environment settings: values kept in memory (colors, resolution, cache size,
' paths, host identity) and properties that read or write a single registry value on every access.
' After construction, PopulateEnvironment_Registry loads stored values into memory, falls back to
' the constructor defaults and writes a few missing values back, then seeds per-user decoder
' defaults. The Save methods and the registry-backed setters persist changes. Many getters repair
' the registry while reading, by calling their own setter with the default when the stored value
' is missing or not numeric. The class also finds helper executables by file version, finds the
' temp folder, opens pages in the associated browser and resolves the machine's IPv4 address.
Option Explicit

Imports System
Imports System.Runtime.InteropServices

''' <summary>
''' Exposed to COM under the given ProgId, so late-bound clients create it by that name through the
''' public parameterless constructor. One instance carries both the cached settings and the live
''' registry accessors.
''' </summary>
<ProgId("dsEnvironment_NET.dsEnvironment")> Public Class dsEnvironment
    ''' <summary>
    ''' ANSI temp-path call. It fills the caller's buffer and returns the number of characters
    ''' written, not counting the terminating null. It returns the required size when the buffer is
    ''' too small and 0 on failure, and TempDirectory handles all three cases.
    ''' </summary>
    Private Declare Function GetTempPath Lib "kernel32" Alias "GetTempPathA" (ByVal nBufferLength As Int32, ByVal lpBuffer As String) As Int32

    Private Const FORMAT_MESSAGE_FROM_SYSTEM As Short = &H1000S

    ''' <summary>
    ''' Display methods for video. Each numeric value equals the code stored in the RecordedGraph or
    ''' LiveGraph registry value. Only 0 and 2 are valid for recorded video, while 0, 4 and 5 are
    ''' valid for live video, as the two display-method setters enforce.
    ''' </summary>
    Public Enum enumVideoMethod
        dsVideoRVCTL = 0
        dsVideoDSGenericGraph = 2
        dsVideoLiveGenericGraph = 4
        dsVideoLiveICS = 5
    End Enum
    ''' <summary>
    ''' Fallbacks for the display-method getters, used whenever the stored graph code is missing,
    ''' unreadable or unknown. They are instance fields, so every instance starts from the same
    ''' pair.
    ''' </summary>
    Private DEFAULT_RECORDED_GRAPH As enumVideoMethod = enumVideoMethod.dsVideoDSGenericGraph
    Private DEFAULT_LIVE_GRAPH As enumVideoMethod = enumVideoMethod.dsVideoLiveGenericGraph

    ''' <summary>
    ''' Registry and file-check helper, created in New before anything else. Most registry-backed
    ''' getters call it without a null check; GetIMediaPlayerFromCommon, iPIXDLL_Init and the
    ''' IMediaPlayer setter re-create it if it is Nothing.
    ''' </summary>
    Private cAsiSB As zcAsiSharedBase
    Private msAppPath As String
    ''' <summary>
    ''' Platform id filled by GetOSVersion, which falls back to 1 when its call fails.
    ''' </summary>
    Private mintOSVersion As Short

    Private mvarUserID As String
    Private mlngUserRole As Integer
    Private mstrPassword As String
    Private mstrServersFile As String

    Private mstrSystemID As String

    Private mblnBeepOnErrors As Boolean
    Private mstrStartupMessage As String

    Private mblnValidationErrorsOnStatusBar As Boolean  'True - display errors in grid/control array label at right

    Private mstrVideoArchiveLocation As String

    Private mstrAlarmArchiveLocation As String

    'This relates to the server configurations. Should rename in
    'the environment?
    Private mstrServerConfigFile As String

    Private mstrAppVersion As String
    Private mdatAppRevision As Date

    Private mstrComputerName As String

    Private mstrLogFilePath As String
    Private mvarUserIsAdministrator As Boolean

    Private mstrSupportName As String
    Private mstrSupportPhone As String
    Private mstrIPAddress As String  'Dotted IP address
    Private msMyDocuments As String

    ''' <summary>
    ''' Values 0 and 1 are written as they are to the FieldUse4Cif registry value. FieldUse4CIF
    ''' refuses anything else on set and reads unknown stored values as two fields.
    ''' </summary>
    Enum dsFieldUse4CIF
        dsFieldUseSingleField = 0
        dsFieldUseTwoFields = 1
    End Enum

    ''' <summary>
    ''' This numeric value is what SaveEnvironment_Registry and SaveDSClientStartupSettings store
    ''' under ClientResolution. On load only 1 and 2 are accepted.
    ''' </summary>
    Enum dsClientResolution
        dsClientFullScreen = 1
        dsClient1024x768 = 2
    End Enum

    ''' <summary>
    ''' In-memory resolution. The ClientResolution setter keeps it at one of the two enum members,
    ''' so other integers read from the registry never reach it.
    ''' </summary>
    Private mClientResolution As dsClientResolution
    Private mbClientMultiInst As Boolean

    Private mlVideoDelayOnServerMS As Integer '0 => 250ms is the default for a DS server version 7
    ''' <summary>
    ''' Fallback delay of 250 ms, set in the constructor and used when the stored delay is not
    ''' numeric.
    ''' </summary>
    Private mlVideoDelayOnServerMSDefault As Integer

    ''' <summary>
    ''' Current colors as OLE color integers. They are loaded by PopulateEnvironment_Registry,
    ''' changed through the Color properties, reset by ResetColorsToDefaults and persisted only by
    ''' SaveColors.
    ''' </summary>
    Private mlColorManual As Integer
    Private mlColorContinuous As Integer
    Private mlColorSelected As Integer
    Private mlColorOnDiskFromTape As Integer
    Private mlColorMotion As Integer
    Private mlColorOnTapeInLibrary As Integer
    Private mlColorEvent As Integer
    Private mlColorOnTape As Integer
    Private mlColorBackGround As Integer
    Private mlColorOnDisk As Integer
    Private mlColorArchiveRequired As Integer
    Private mlColorAlarmContinuous As Integer
    Private mlColorMotionContinuous As Integer
    Private mlColorTimeLapseContinuous As Integer
    Private mlColorTimeLapse
    Private mlColorOnVAU As Integer
    Private mlColorOnNetwork As Integer
    Private mlColorToBeCopied As Integer
    ''' <summary>
    ''' Default colors, assigned in the constructor. Some of them are copied from others there, so
    ''' editing a source default also changes the copies taken after it.
    ''' </summary>
    Private mlDefcolorAlarmContinuous As Integer
    Private mlDefColorMotionContinuous As Integer
    Private mlDefColorTimeLapseContinuous As Integer
    Private mlDefColorTimeLapse As Integer
    Private mlDefColorOnVAU As Integer
    Private mlDefColorOnNetwork As Integer
    Private mlDefColorToBeCopied As Integer
    Private mlDefColorContinuous As Integer
    Private mlDefColorManual As Integer
    Private mlDefColorSelected As Integer
    Private mlDefColorOnDiskFromTape As Integer
    Private mlDefColorMotion As Integer
    Private mlDefColorOnTapeInLibrary As Integer
    Private mlDefColorEvent As Integer
    Private mlDefColorOnTape As Integer
    Private mlDefColorBackGround As Integer
    Private mlDefColorOnDisk As Integer
    Private mlDefColorArchiveRequired As Integer

    ''' <summary>
    ''' Default resolution (1024x768), used when the stored ClientResolution is missing or outside
    ''' the two allowed values.
    ''' </summary>
    Private mDefClientResolution As dsClientResolution

    Private mbDefLiveGraph As Boolean
    Private mbDefRecordedGraph As Boolean
    ''' <summary>
    ''' Default for DropFramePlayback when the registry holds no numeric value; the constructor sets
    ''' it to True.
    ''' </summary>
    Private mbDefDropFramePlayback As Boolean
    ''' <summary>
    ''' Cache size of 2048 applied, and saved, when DSCacheMB does not hold a numeric value.
    ''' </summary>
    Private mlDefaultCacheSize As Integer

    ''' <summary>
    ''' Cache size held in memory. Its registry copy is DSCacheMB, written only by SaveDSCache.
    ''' </summary>
    Private mlDSCache As Integer

    ''' <summary>
    ''' Cached player path. An empty string means not yet resolved, so the XPVPlayer getter searches
    ''' the disk on first use.
    ''' </summary>
    Private msXPVPlayer As String

    ''' <summary>
    ''' Each value is looked up and written only when the lookup returns DBNull, which the code
    ''' treats as absent, so existing user choices are left alone. Errors are ignored, so a failed
    ''' read or write skips just that value and the remaining ones still run. Every value is stored
    ''' as a registry long.
    ''' </summary>
    Private Sub ProcessFFDShowDefaultRegEntries()
        'standard default FFDShow registry values to avoid installer need to set these values
        On Error Resume Next
        Dim oReg As New zcAsiRegistry, osp As Object
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "multipleInstances", Nothing)
        ' Every pair below follows this pattern: read one value, and if the lookup gave DBNull
        ' write the fixed default. For example, a missing multipleInstances becomes 0, while an
        ' existing value of 1 stays untouched.
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "multipleInstances", 0, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "trayIcon", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "trayIcon", 0, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "isOSD", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "isOSD", 0, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "xvid", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "xvid", 1, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "div3", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "div3", 1, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "divx", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "divx", 1, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "dx50", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "dx50", 1, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "mp43", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "mp43", 1, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "mp42", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "mp42", 1, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "mp41", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "mp41", 1, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "wmv1", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "wmv1", 1, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "wmv2", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "wmv2", 0, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "_3iv", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "_3iv", 1, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "mpg1", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "mpg1", 0, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "mpg2", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "mpg2", 0, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "h263", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "h263", 1, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "h264", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "h264", 1, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "mjpg", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "mjpg", 0, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "dv", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "dv", 1, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "hfyu", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "hfyu", 1, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "png1", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "png1", 1, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow", "rawv", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow", "rawv", 0, "long")
        ' Audio decoder values live in the separate ffdshow_audio key. The numbers written are
        ' passed through unchanged as long values.
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow_audio", "mp2", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow_audio", "mp2", 6, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow_audio", "mp3", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow_audio", "mp3", 6, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow_audio", "ac3", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow_audio", "ac3", 15, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow_audio", "vorbis", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow_audio", "vorbis", 0, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow_audio", "wma1", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow_audio", "wma1", 0, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow_audio", "wma2", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow_audio", "wma2", 0, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow_audio", "aac", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow_audio", "aac", 8, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow_audio", "dts", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow_audio", "dts", 17, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow_audio", "amr", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow_audio", "amr", 1, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow_audio", "flac", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow_audio", "flac", 0, "long")
        osp = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\GNU\ffdshow_audio", "rawa", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow_audio", "rawa", 0, "long")
        ' Deinterlacing defaults go to the default subkey, with the same DBNull test before each
        ' write.
        osp = cAsiSB.GetSysParm("HKEY_CURRENT_USER\Software\GNU\ffdshow\default", "isDeinterlace", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow\default", "isDeinterlace", 1, "long")
        osp = cAsiSB.GetSysParm("HKEY_CURRENT_USER\Software\GNU\ffdshow\default", "showDeinterlace", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow\default", "showDeinterlace", 1, "long")
        osp = cAsiSB.GetSysParm("HKEY_CURRENT_USER\Software\GNU\ffdshow\default", "orderDeinterlace", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow\default", "orderDeinterlace", 0, "long")
        osp = cAsiSB.GetSysParm("HKEY_CURRENT_USER\Software\GNU\ffdshow\default", "fullDeinterlace", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow\default", "fullDeinterlace", 0, "long")
        osp = cAsiSB.GetSysParm("HKEY_CURRENT_USER\Software\GNU\ffdshow\default", "swapFields", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow\default", "swapFields", 0, "long")
        osp = cAsiSB.GetSysParm("HKEY_CURRENT_USER\Software\GNU\ffdshow\default", "deinterlaceMethod", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow\default", "deinterlaceMethod", 5, "long")
        osp = cAsiSB.GetSysParm("HKEY_CURRENT_USER\Software\GNU\ffdshow\default", "tomocompSE", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow\default", "tomocompSE", 3, "long")
        osp = cAsiSB.GetSysParm("HKEY_CURRENT_USER\Software\GNU\ffdshow\default", "tomocompVF", Nothing)
        If IsDBNull(osp) Then oReg.SetRegistryValue("HKEY_CURRENT_USER", "Software\GNU\ffdshow\default", "tomocompVF", 0, "long")
        oReg = Nothing
    End Sub

    ''' <summary>
    ''' Returns the Windows temp folder, normally ending in a backslash. It returns the literal
    ''' string ERROR when the API fails or needs 512 characters or more, and HTML_Launch tests for
    ''' that marker rather than catching an exception.
    ''' </summary>
    Public Function TempDirectory() As String
        Dim i As Short
        Dim l As Integer
        Dim sDir As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(512)
        Dim sTempDir As String

        sTempDir = ""

        ' The fixed-length string gives the API a 512-character buffer to fill in place; the
        ' return value is the path length.
        l = GetTempPath(512, sDir.Value)

        ' 0 means failure and 512 or more means the buffer was too small, so only lengths from 1
        ' to 511 count as a usable path.
        If l > 0 And l < 512 Then
            ' Copies characters up to the first null. For a result of C:\Temp\ with length 8, the
            ' loop stops at position 9 and returns those 8 characters.
            For i = 1 To 512
                If Asc(Mid(sDir.Value, i, 1)) <> 0 Then
                    sTempDir = sTempDir & Mid(sDir.Value, i, 1)
                Else
                    Exit For
                End If
            Next
        Else
            sTempDir = "ERROR"
        End If

        TempDirectory = sTempDir
    End Function



    ''' <summary>
    ''' Opens sHTML, passed as the command-line argument, in whatever program is associated with
    ''' .htm files. It first writes a tiny temporary .htm file so FindExecutable has something to
    ''' resolve, deletes that file, then starts the program through ShellExecute under the given
    ''' parent window. Any failure, including a missing association, is raised with this method
    ''' appended to the error source.
    ''' </summary>
    Public Sub HTML_Launch(ByVal sHTML As String, ByVal hWndParent As Integer)
        Dim nResult As Integer, sTempDir As String, n As Short
        Dim sDir As String = vbNullString
        Dim sResult As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(255)
        On Error GoTo HTML_Launch_Error
        sTempDir = TempDirectory()
        If sTempDir <> "ERROR" Then
            ' Joins the fixed file name with exactly one backslash, whether or not the temp path
            ' already ends in one.
            If Right(sTempDir, 1) = "\" Then
                sTempDir = sTempDir & "temphtm.htm"
            Else
                sTempDir = sTempDir & "\" & "temphtm.htm"
            End If


            ' Deletes any file left by an earlier call. A missing file would raise, so errors are
            ' ignored for this one line only and the handler is restored right after.
            On Error Resume Next
            Kill(sTempDir)
            On Error GoTo HTML_Launch_Error

            n = FreeFile
            FileOpen(n, sTempDir, OpenMode.Output)
            ' The content does not matter; the file only has to exist with an .htm extension for
            ' the association lookup to work.
            WriteLine(n, "<HTML> <\HTML>")
            FileClose(n)

            sResult.Value = Space(255)
            ' FindExecutable writes the associated program path into the space-filled buffer and
            ' returns a value above 32 on success.
            nResult = FindExecutable(sTempDir, sDir, sResult.Value)
            'This delete now works as the above command properly closes
            'the handle to the file.
            On Error Resume Next
            Kill(sTempDir)

            On Error GoTo HTML_Launch_Error

            sResult.Value = Trim(sResult.Value)

            ' A result of 32 or less is an error code from the lookup. In that case no browser is
            ' started, and error 100 goes to the handler below, which re-raises it.
            If nResult <= 32 Or IsNothing(sResult.Value) Then
                Err.Raise(100, "solleVan", "Unable to find associated Browser")
            Else

                ' Starts the browser itself with sHTML as its parameter, instead of opening sHTML
                ' directly. ShellExecute also reports failure with a value of 32 or less.
                nResult = ShellExecute(hWndParent, "open", sResult.Value, sHTML, sDir, SW_SHOWNORMAL)

                If nResult <= 32 Then
                    Err.Raise(100, "solleVan", "Unable to open page")
                End If

            End If

        End If

        Exit Sub

HTML_Launch_Error:
        ' Re-raises with this method appended to the source chain, e.g.
        ' "solleVan->dsEnvironment.HTML_Launch".
        Err.Raise(Err.Number, Err.Source & "->dsEnvironment.HTML_Launch", Err.Description)
    End Sub
    ''' <summary>
    ''' Reports whether the computer uses US date order. The answer is computed once and cached in
    ''' miUSDate, where 0 means not yet computed and only 1 yields True.
    ''' </summary>
    Public Function ComputerSetToUSDate() As Boolean

        If miUSDate = 0 Then
            miUSDate = CalcComputerUSDateFormat()
        End If
        If miUSDate = 1 Then
            ComputerSetToUSDate = True
        Else
            ComputerSetToUSDate = False
        End If

    End Function

    ' 3/20/02 v3S1
    'Set/Return the milliseconds to delay playback.  This FLAG is in affect for systems that are running
    'version 7 and above.
    Public Property VideoDelayOnServerMS() As Integer
        Get
            VideoDelayOnServerMS = mlVideoDelayOnServerMS
        End Get
        Set(ByVal Value As Integer)
            Dim oReg As New zcAsiRegistry

            ' Writes the registry only when the value changes. The field is updated first and
            ' registry errors are ignored, so after a failed write the new value still holds for
            ' this instance.
            If Value <> mlVideoDelayOnServerMS Then

                mlVideoDelayOnServerMS = Value

                On Error Resume Next
                oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "VideoDelayOnServerMS", Value, "long")
                oReg = Nothing
            End If

        End Set
    End Property

    Public Property ClientMultiInst() As Boolean
        Get
            ClientMultiInst = mbClientMultiInst
        End Get
        Set(ByVal Value As Boolean)
            mbClientMultiInst = Value
        End Set
    End Property

    'Get/Set the application working path
    Public Property ApplicationPath() As String
        Get
            ApplicationPath = msAppPath
        End Get
        Set(ByVal Value As String)
            msAppPath = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter resolves the player path on first use and caches it. The setter ignores empty
    ''' strings and the current value, takes the first path it gets, and afterwards keeps whichever
    ''' of the new and cached paths GetNewerFile returns.
    ''' </summary>
    Public Property XPVPlayer() As String
        Get
            If msXPVPlayer = "" Then msXPVPlayer = GetXPVPlayerFromCommon()
            XPVPlayer = msXPVPlayer
        End Get
        Set(ByVal Value As String)
            If Value <> "" And Value <> msXPVPlayer Then
                If msXPVPlayer = "" Then
                    msXPVPlayer = Value
                Else
                    ' GetNewerFile returns an empty string when neither file exists; that clears
                    ' the cache, and the next get searches again.
                    msXPVPlayer = GetNewerFile(Value, msXPVPlayer)
                End If
            End If
        End Set
    End Property

    'This is the list of iPIX dll paths.  Gets set in Data_Layer
    'InitApp procedure.  GetImage in cParams calls this.
    Public Property iPIXDLL_List() As String
        Get
            ' Not cached: every read runs iPIXDLL_Init, which may rewrite the registry value along
            ' the way.
            iPIXDLL_List = iPIXDLL_Init()
        End Get
        Set(ByVal Value As String)
            Dim oReg As zcAsiRegistry

            oReg = New zcAsiRegistry
            ' This setter has no error trapping, so a failed registry write reaches the caller,
            ' unlike the IMediaPlayer setter.
            oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "IPIXdllList", Value, "string")
            oReg = Nothing
        End Set
    End Property

    Public Property IMediaPlayer() As String
        Get
            ' Reading can persist a value: when the registry path is unusable, the search stores
            ' any file it finds through this property's setter.
            IMediaPlayer = GetIMediaPlayerFromCommon()
        End Get
        Set(ByVal Value As String)
            Dim oReg As zcAsiRegistry
            On Error Resume Next
            If cAsiSB Is Nothing Then cAsiSB = New zcAsiSharedBase
            ' A path is stored only if it is non-blank, longer than the bare file name so it
            ' includes a folder, ends in imedia.exe in any letter case, and names an existing
            ' file. Anything else is dropped silently, and so are registry errors.
            If Trim(Value) <> "" Then
                If Len(Value) > Len("imedia.exe") Then
                    If LCase(Right(Value, Len("imedia.exe"))) = "imedia.exe" Then
                        If cAsiSB.FileExists(Value) Then
                            oReg = New zcAsiRegistry
                            oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "IMediaPlayer", Value, "string")
                            oReg = Nothing
                        End If
                    End If
                End If
            End If
        End Set
    End Property



    'Screen resolution on Client control or Client
    'application.
    Public Property ClientResolution() As dsClientResolution
        Get
            ClientResolution = mClientResolution
        End Get
        Set(ByVal Value As dsClientResolution)
            ' Values other than the two enum members are ignored and the previous resolution
            ' stays; for example, setting 3 keeps 2.
            If Value = dsClientResolution.dsClient1024x768 Or Value = dsClientResolution.dsClientFullScreen Then
                mClientResolution = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The Color properties are plain in-memory accessors. Nothing touches the registry until
    ''' SaveColors runs.
    ''' </summary>
    Public Property ColorTimeLapseContinuous() As Integer
        Get
            ColorTimeLapseContinuous = mlColorTimeLapseContinuous
        End Get
        Set(ByVal Value As Integer)
            mlColorTimeLapseContinuous = Value
        End Set
    End Property
    Public Property ColorMotionContinuous() As Integer
        Get
            ColorMotionContinuous = mlColorMotionContinuous
        End Get
        Set(ByVal Value As Integer)
            mlColorMotionContinuous = Value
        End Set
    End Property
    Public Property ColorAlarmContinuous() As Integer
        Get
            ColorAlarmContinuous = mlColorAlarmContinuous
        End Get
        Set(ByVal Value As Integer)
            mlColorAlarmContinuous = Value
        End Set
    End Property
    Public Property ColorTimeLapse() As Integer
        Get
            ColorTimeLapse = mlColorTimeLapse
        End Get
        Set(ByVal Value As Integer)
            mlColorTimeLapse = Value
        End Set
    End Property

    Public Property ColorToBeCopied() As Integer
        Get
            ColorToBeCopied = mlColorToBeCopied
        End Get
        Set(ByVal Value As Integer)
            mlColorToBeCopied = Value
        End Set
    End Property

    Public Property ColorOnNetwork() As Integer
        Get
            ColorOnNetwork = mlColorOnNetwork
        End Get
        Set(ByVal Value As Integer)
            mlColorOnNetwork = Value
        End Set
    End Property

    Public Property ColorOnVAU() As Integer
        Get
            ColorOnVAU = mlColorOnVAU
        End Get
        Set(ByVal Value As Integer)
            mlColorOnVAU = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the per-user Personal shell-folder value during PopulateEnvironment_Registry;
    ''' empty until then.
    ''' </summary>
    Public ReadOnly Property MyDocumentsFolder() As String
        Get
            MyDocumentsFolder = msMyDocuments
        End Get
    End Property


    ''' <summary>
    ''' Cache size persisted under DSCacheMB. Setting it changes memory only, and SaveDSCache writes
    ''' it.
    ''' </summary>
    Public Property DSCacheSpace() As Integer
        Get
            DSCacheSpace = mlDSCache
        End Get
        Set(ByVal Value As Integer)
            mlDSCache = Value
        End Set
    End Property

    Public Property ColorArchiveRequired() As Integer
        Get
            ColorArchiveRequired = mlColorArchiveRequired
        End Get
        Set(ByVal Value As Integer)
            mlColorArchiveRequired = Value
        End Set
    End Property

    Public Property ColorOnDisk() As Integer
        Get
            ColorOnDisk = mlColorOnDisk
        End Get
        Set(ByVal Value As Integer)
            mlColorOnDisk = Value
        End Set
    End Property

    Public Property ColorBackGround() As Integer
        Get
            ColorBackGround = mlColorBackGround
        End Get
        Set(ByVal Value As Integer)
            mlColorBackGround = Value
        End Set
    End Property

    Public Property ColorOnTape() As Integer
        Get
            ColorOnTape = mlColorOnTape
        End Get
        Set(ByVal Value As Integer)
            mlColorOnTape = Value
        End Set
    End Property

    Public Property ColorEvent() As Integer
        Get
            ColorEvent = mlColorEvent
        End Get
        Set(ByVal Value As Integer)
            mlColorEvent = Value
        End Set
    End Property

    Public Property ColorOnTapeInLibrary() As Integer
        Get
            ColorOnTapeInLibrary = mlColorOnTapeInLibrary
        End Get
        Set(ByVal Value As Integer)
            mlColorOnTapeInLibrary = Value
        End Set
    End Property

    Public Property ColorMotion() As Integer
        Get
            ColorMotion = mlColorMotion
        End Get
        Set(ByVal Value As Integer)
            mlColorMotion = Value
        End Set
    End Property

    Public Property ColorOnDiskFromTape() As Integer
        Get
            ColorOnDiskFromTape = mlColorOnDiskFromTape
        End Get
        Set(ByVal Value As Integer)
            mlColorOnDiskFromTape = Value
        End Set
    End Property

    Public Property ColorSelected() As Integer
        Get
            ColorSelected = mlColorSelected
        End Get
        Set(ByVal Value As Integer)
            mlColorSelected = Value
        End Set
    End Property

    Public Property ColorContinuous() As Integer
        Get
            ColorContinuous = mlColorContinuous
        End Get
        Set(ByVal Value As Integer)
            mlColorContinuous = Value
        End Set
    End Property

    Public Property ColorManual() As Integer
        Get
            ColorManual = mlColorManual
        End Get
        Set(ByVal Value As Integer)
            mlColorManual = Value
        End Set
    End Property

    Public Property VideoArchiveLocation() As String
        Get
            VideoArchiveLocation = mstrVideoArchiveLocation
        End Get
        Set(ByVal Value As String)
            mstrVideoArchiveLocation = Value
        End Set
    End Property

    ''' <summary>
    ''' Loaded from the ServersFile registry value during PopulateEnvironment_Registry.
    ''' </summary>
    Public Property ServerConfigFile() As String
        Get
            ServerConfigFile = mstrServerConfigFile
        End Get
        Set(ByVal Value As String)
            mstrServerConfigFile = Value
        End Set
    End Property


    Public Property LogFilePath() As String
        Get
            LogFilePath = mstrLogFilePath
        End Get
        Set(ByVal Value As String)
            mstrLogFilePath = Value
        End Set
    End Property

    Private Property StartupMessage() As String
        Get
            StartupMessage = mstrStartupMessage
        End Get
        Set(ByVal Value As String)
            mstrStartupMessage = Value
        End Set
    End Property

    Private Property BeepOnErrors() As Boolean
        Get
            BeepOnErrors = mblnBeepOnErrors
        End Get
        Set(ByVal Value As Boolean)
            mblnBeepOnErrors = Value
        End Set
    End Property

    Private Property ErrorsOnStatusBar() As Boolean
        Get
            ErrorsOnStatusBar = mblnValidationErrorsOnStatusBar
        End Get
        Set(ByVal Value As Boolean)
            mblnValidationErrorsOnStatusBar = Value
        End Set
    End Property

    ''' <summary>
    ''' Set to the DNS host name during PopulateEnvironment_Registry.
    ''' </summary>
    Public Property ComputerName() As String
        Get
            ComputerName = mstrComputerName
        End Get
        Set(ByVal Value As String)
            mstrComputerName = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads or writes the registry on every access; nothing is cached. The getter returns True
    ''' only for a numeric value equal to 1, so a missing value, a non-numeric value or any other
    ''' number reads as False, and reading never writes back. The setter stores 1 or 0 as a long and
    ''' ignores errors.
    ''' </summary>
    Public Property AdminForceDSGraph() As Boolean
        'HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\AdminForceDSGraph
        '0 = False (null also returns 0)
        Get
            On Error Resume Next
            Dim rvTemp As Boolean = False
            Dim tvtemp As Object = (cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "AdminForceDSGraph", Nothing))
            If IsDBNull(tvtemp) Then
                ' Inside a getter, assigning to the property's own name only sets the implicit
                ' return value, so no registry write happens here. Return rvTemp below decides the
                ' result in every branch.
                AdminForceDSGraph = rvTemp
            ElseIf IsNumeric(tvtemp) Then
                If tvtemp = 1 Then rvTemp = True
            Else
                AdminForceDSGraph = rvTemp
            End If
            Return rvTemp
        End Get
        Set(ByVal value As Boolean)
            'HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\AdminForceDSGraph
            'set to "0" when they want to disable the "force" feature
            'set to "1" in Add/Remove programs Advanced Settings tab if they want to disable live/recorded video buttons
            'in APV toolbar
            On Error Resume Next
            Dim tVar As Integer = CInt(IIf(value = True, 1, 0))
            Dim oReg As New zcAsiRegistry
            oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "AdminForceDSGraph", tVar, "long")
            oReg = Nothing
        End Set
    End Property


    ''' <summary>
    ''' Same rules as AdminForceDSGraph: only a stored numeric 1 gives True, anything else gives
    ''' False, and reading never writes back.
    ''' </summary>
    Public Property ZoomWheelMouse() As Boolean
        'HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\ZoomWheelMouse
        '0 = False (null also returns 0)
        Get
            On Error Resume Next
            Dim rvTemp As Boolean = False
            Dim tvtemp As Object = (cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ZoomWheelMouse", Nothing))
            If IsDBNull(tvtemp) Then
                ZoomWheelMouse = False
            ElseIf IsNumeric(tvtemp) Then
                If tvtemp = 1 Then rvTemp = True
            Else
                ZoomWheelMouse = False
            End If
            Return rvTemp
        End Get
        Set(ByVal value As Boolean)
            'HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\ZoomWheelMouse
            On Error Resume Next
            Dim tVar As Integer = CInt(IIf(value = True, 1, 0))
            Dim oReg As New zcAsiRegistry
            oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ZoomWheelMouse", tVar, "long")
            oReg = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True. Only a stored numeric 0 turns borders off; a missing value, a non-numeric
    ''' value or another number such as 2 reads as True. The getter writes nothing back, and the
    ''' setter stores 1 or 0 as a long.
    ''' </summary>
    Public Property ShowImageBorders() As Boolean
        'HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\ShowImageBorders
        'default = 1, resets to 1 if not set
        '0 = disable, "null" or something other than "0" resets to 1
        Get
            On Error Resume Next
            Dim rvTemp As Boolean = True
            Dim tvtemp As Object = (cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ShowImageBorders", Nothing))
            If IsDBNull(tvtemp) Then
                ShowImageBorders = True
            ElseIf IsNumeric(tvtemp) Then
                If tvtemp = 0 Then rvTemp = False
            Else
                ShowImageBorders = True
            End If
            Return rvTemp
        End Get
        Set(ByVal value As Boolean)
            On Error Resume Next
            Dim tVar As Integer = CInt(IIf(value = True, 1, 0))
            Dim oReg As New zcAsiRegistry
            oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ShowImageBorders", tVar, "long")
            oReg = Nothing
        End Set
    End Property


    ''' <summary>
    ''' Unlike the flags above, this property has no error trapping, so a failing registry read or
    ''' write propagates to the caller. Only a stored numeric 1 reads as True.
    ''' </summary>
    Public Property ShowFrameSizeOnVideo() As Boolean
        ' 1 = turn on large font for debugging purposes
        ' 0 or default is 0 = turn off for end user
        Get
            Dim rvTemp As Boolean = False
            Dim tvtemp As Object = (cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ShowFrameSizeOnVideo", Nothing))
            If IsDBNull(tvtemp) Then
                ' The Me. form calls this property's own setter. A missing or non-numeric value is
                ' therefore repaired by writing 0 to the registry before False is returned.
                Me.ShowFrameSizeOnVideo = False
            ElseIf IsNumeric(tvtemp) Then
                If tvtemp = 1 Then rvTemp = True
            Else
                Me.ShowFrameSizeOnVideo = False
            End If
            Return rvTemp
        End Get
        Set(ByVal Value As Boolean)
            Dim tVar As Integer = CInt(IIf(Value = True, 1, 0))
            Dim oReg As New zcAsiRegistry
            oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ShowFrameSizeOnVideo", tVar, "long")
            oReg = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Stored under ShowAvgFrameSizeOnVideo, a name that differs from the property. It follows the
    ''' same rules as ShowFrameSizeOnVideo, including writing 0 back when the value is missing or
    ''' not numeric.
    ''' </summary>
    Public Property ShowAverageFrameSizeOnVideo() As Boolean
        ' 1 = turn on large font for debugging purposes
        ' 0 or default is 0 = turn off for end user
        Get
            Dim rvTemp As Boolean = False
            Dim tvtemp As Object = (cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ShowAvgFrameSizeOnVideo", Nothing))
            If IsDBNull(tvtemp) Then
                Me.ShowAverageFrameSizeOnVideo = False
            ElseIf IsNumeric(tvtemp) Then
                If tvtemp = 1 Then rvTemp = True
            Else
                Me.ShowAverageFrameSizeOnVideo = False
            End If
            Return rvTemp
        End Get
        Set(ByVal Value As Boolean)
            Dim tVar As Integer = CInt(IIf(Value = True, 1, 0))
            Dim oReg As New zcAsiRegistry
            oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ShowAvgFrameSizeOnVideo", tVar, "long")
            oReg = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Same read, repair and write rules as ShowFrameSizeOnVideo, applied to the
    ''' ShowFrameNumberOnVideo value.
    ''' </summary>
    Public Property ShowFrameNumberOnVideo() As Boolean
        ' 1 = turn on large font for debugging purposes
        ' 0 or default is 0 = turn off for end user
        Get
            Dim rvTemp As Boolean = False
            Dim tvtemp As Object = (cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ShowFrameNumberOnVideo", Nothing))
            If IsDBNull(tvtemp) Then
                Me.ShowFrameNumberOnVideo = False
            ElseIf IsNumeric(tvtemp) Then
                If tvtemp = 1 Then rvTemp = True
            Else
                Me.ShowFrameNumberOnVideo = False
            End If
            Return rvTemp
        End Get
        Set(ByVal Value As Boolean)
            Dim tVar As Integer = CInt(IIf(Value = True, 1, 0))
            Dim oReg As New zcAsiRegistry
            oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ShowFrameNumberOnVideo", tVar, "long")
            oReg = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Same read, repair and write rules as ShowFrameSizeOnVideo, applied to the
    ''' ShowFrameRateOnVideo value.
    ''' </summary>
    Public Property ShowFrameRateOnVideo() As Boolean
        ' 1 = turn on large font for debugging purposes
        ' 0 or default is 0 = turn off for end user
        Get
            Dim rvTemp As Boolean = False
            Dim tvtemp As Object = (cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ShowFrameRateOnVideo", Nothing))
            If IsDBNull(tvtemp) Then
                Me.ShowFrameRateOnVideo = False
            ElseIf IsNumeric(tvtemp) Then
                If tvtemp = 1 Then rvTemp = True
            Else
                Me.ShowFrameRateOnVideo = False
            End If
            Return rvTemp
        End Get
        Set(ByVal Value As Boolean)
            Dim tVar As Integer = CInt(IIf(Value = True, 1, 0))
            Dim oReg As New zcAsiRegistry
            oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ShowFrameRateOnVideo", tVar, "long")
            oReg = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Only a numeric 1 gives True. The test is for Nothing rather than DBNull, so a DBNull result
    ''' reaches the numeric check, fails it and reads as False. The Else branch only sets the return
    ''' value and writes nothing.
    ''' </summary>
    Public Property UseICS() As Boolean
        ' 1 = set code to support ICS for PeopleTracker
        'default = 0 (anything other than 1 will set default value of 0)
        Get
            Dim rvTemp As Boolean = False
            Dim tvtemp As Object = (cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "UseICS", Nothing))
            If tvtemp IsNot Nothing Then
                If IsNumeric(tvtemp) AndAlso tvtemp = 1 Then rvTemp = True
            Else
                UseICS = False
            End If
            Return rvTemp
        End Get
        Set(ByVal Value As Boolean)
            Dim tVar As Integer = CInt(IIf(Value = True, 1, 0))
            Dim oReg As New zcAsiRegistry
            oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "UseICS", tVar, "long")
            oReg = Nothing
        End Set
    End Property


    'The graph is to be used when viewing Recorded Video.
    'It is used on DSClient, DSAPV, Systems Administration
    'the Live Video function is done in VideoX and is more
    'of a list of what to play and how.  The LiveVideoDisplayMethod
    'contains the currently in use graph for live video and is managed by
    'VideoX model, not DSClient.  VideoX should not be published.
    Public Property RecordedVideoDisplayMethod() As enumVideoMethod
        Get
            ' Resolves the recorded-video method and normalises the registry while doing so, with
            ' no error trapping. If a RecordedGraphInUse value comes back, it is deleted and the
            ' default is forced. Otherwise a RecordedGraph code of 2 or 0 maps to its enum member,
            ' and a missing, non-numeric or unknown code is replaced by the default.
            Dim oReg As zcAsiRegistry
            Dim varMaster, varGraph
            varMaster = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "RecordedGraphInUse", Nothing)
            If varMaster Is Nothing Then
                varGraph = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "RecordedGraph", Nothing)
                If varGraph Is Nothing Then
                    ' Each default branch pairs two assignments. The Me. form calls the setter and
                    ' writes code 2 to RecordedGraph, and the bare form sets the value this getter
                    ' returns. For example, a stored 7 rewrites the registry to 2 and returns the
                    ' generic-graph member.
                    Me.RecordedVideoDisplayMethod = DEFAULT_RECORDED_GRAPH
                    RecordedVideoDisplayMethod = DEFAULT_RECORDED_GRAPH
                ElseIf IsNumeric(varGraph) Then
                    Select Case CInt(varGraph)
                        Case 2
                            RecordedVideoDisplayMethod = enumVideoMethod.dsVideoDSGenericGraph
                        Case 0
                            RecordedVideoDisplayMethod = enumVideoMethod.dsVideoRVCTL
                        Case Else
                            Me.RecordedVideoDisplayMethod = DEFAULT_RECORDED_GRAPH
                            RecordedVideoDisplayMethod = DEFAULT_RECORDED_GRAPH
                    End Select
                Else
                    Me.RecordedVideoDisplayMethod = DEFAULT_RECORDED_GRAPH
                    RecordedVideoDisplayMethod = DEFAULT_RECORDED_GRAPH
                End If
            Else
                ' The in-use value is deleted, and the default code is then written to
                ' RecordedGraph through the setter.
                oReg = New zcAsiRegistry
                oReg.DeleteRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "RecordedGraphInUse")
                oReg = Nothing
                Me.RecordedVideoDisplayMethod = DEFAULT_RECORDED_GRAPH
                RecordedVideoDisplayMethod = DEFAULT_RECORDED_GRAPH
            End If
        End Get
        Set(ByVal Value As enumVideoMethod)
            On Error Resume Next
            Dim bOK As Boolean = True
            Dim nVideoMethod As Integer
            Dim oReg As zcAsiRegistry

            ' Only the two recorded-video methods are accepted. The live-only members 4 and 5 set
            ' bOK to False, so the call writes nothing and raises nothing. Registry errors are
            ' ignored.
            Select Case Value
                Case enumVideoMethod.dsVideoDSGenericGraph
                    nVideoMethod = 2
                Case enumVideoMethod.dsVideoRVCTL
                    nVideoMethod = 0
                Case Else
                    bOK = False
            End Select

            If bOK Then
                oReg = New zcAsiRegistry
                oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "RecordedGraph", nVideoMethod, "long")
                oReg = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' Derived on every read from RecordedVideoDisplayMethod, so a read may also normalise the
    ''' registry; it is True only for the generic graph. Assignments are accepted and discarded.
    ''' </summary>
    Public Property RecordedGraphInUse() As Boolean
        ' preserve original property so no code changes elsewhere
        Get
            If RecordedVideoDisplayMethod = enumVideoMethod.dsVideoDSGenericGraph Then
                RecordedGraphInUse = True
            Else
                RecordedGraphInUse = False
            End If
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Only a numeric 1 shows the tab. DBNull, Nothing or a non-numeric value is repaired by
    ''' writing 0 through the setter, while another number such as 2 reads as False and stays in the
    ''' registry.
    ''' </summary>
    Public Property DataTabVisible() As Boolean
        ' 1 = Data Tab Visible,  default = 0
        ' anything other than 1 will cause it to be set to 0 (not visible)
        Get
            Dim rvTemp As Boolean = False
            Dim tvtemp As Object = (cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "DataTabVisible", Nothing))
            If IsDBNull(tvtemp) Or IsNothing(tvtemp) Then
                Me.DataTabVisible = False
            ElseIf IsNumeric(tvtemp) Then
                If tvtemp = 1 Then rvTemp = True
            Else
                Me.DataTabVisible = False
            End If
            Return rvTemp
        End Get
        Set(ByVal Value As Boolean)
            Dim tVar As Integer = CInt(IIf(Value = True, 1, 0))
            Dim oReg As New zcAsiRegistry
            oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "DataTabVisible", tVar, "long")
            oReg = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Defaults to two fields: a stored 0 gives a single field and 1 gives two fields. A missing or
    ''' non-numeric value, or any other number, gives two fields without a registry write, because
    ''' assigning to the property name only sets the return value. The setter writes 0 or 1 and
    ''' ignores anything else.
    ''' </summary>
    Public Property FieldUse4CIF() As dsFieldUse4CIF
        Get
            On Error Resume Next
            Dim rVal As dsFieldUse4CIF = dsFieldUse4CIF.dsFieldUseTwoFields
            Dim tvtemp As Object = (cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "FieldUse4Cif", Nothing))
            If IsDBNull(tvtemp) Then
                FieldUse4CIF = rVal
            ElseIf IsNumeric(tvtemp) Then
                If CInt(tvtemp) = 0 Then
                    rVal = dsFieldUse4CIF.dsFieldUseSingleField
                ElseIf CInt(tvtemp) = 1 Then
                    rVal = dsFieldUse4CIF.dsFieldUseTwoFields
                Else
                    FieldUse4CIF = rVal
                End If
            Else
                FieldUse4CIF = rVal
            End If
            Return rVal
        End Get
        Set(ByVal Value As dsFieldUse4CIF)
            On Error Resume Next
            If Value = dsFieldUse4CIF.dsFieldUseSingleField Or Value = dsFieldUse4CIF.dsFieldUseTwoFields Then
                Dim oReg As New zcAsiRegistry
                oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "FieldUse4Cif", Value, "long")
                oReg = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same scheme as RecordedVideoDisplayMethod, for live video. A LiveGraphInUse value is deleted
    ''' and forces the default. LiveGraph codes 4, 0 and 5 map to their members, and any other code
    ''' is replaced by the default and written back through the setter. For example, a stored 2,
    ''' valid only for recorded video, is rewritten to 4 here.
    ''' </summary>
    Public Property LiveVideoDisplayMethod() As enumVideoMethod
        Get
            Dim oReg As zcAsiRegistry
            Dim varMaster, varGraph
            varMaster = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "LiveGraphInUse", Nothing)
            If varMaster Is Nothing Then
                varGraph = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "LiveGraph", Nothing)
                If varGraph Is Nothing Then
                    Me.LiveVideoDisplayMethod = DEFAULT_LIVE_GRAPH
                    LiveVideoDisplayMethod = DEFAULT_LIVE_GRAPH
                ElseIf IsNumeric(varGraph) Then
                    Select Case CInt(varGraph)
                        Case 4
                            LiveVideoDisplayMethod = enumVideoMethod.dsVideoLiveGenericGraph
                        Case 0
                            LiveVideoDisplayMethod = enumVideoMethod.dsVideoRVCTL
                        Case 5
                            LiveVideoDisplayMethod = enumVideoMethod.dsVideoLiveICS
                        Case Else
                            Me.LiveVideoDisplayMethod = DEFAULT_LIVE_GRAPH
                            LiveVideoDisplayMethod = DEFAULT_LIVE_GRAPH
                    End Select
                Else
                    Me.LiveVideoDisplayMethod = DEFAULT_LIVE_GRAPH
                    LiveVideoDisplayMethod = DEFAULT_LIVE_GRAPH
                End If
            Else
                oReg = New zcAsiRegistry
                oReg.DeleteRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "LiveGraphInUse")
                oReg = Nothing
                Me.LiveVideoDisplayMethod = DEFAULT_LIVE_GRAPH
                LiveVideoDisplayMethod = DEFAULT_LIVE_GRAPH
            End If
        End Get
        Set(ByVal Value As enumVideoMethod)
            On Error Resume Next
            Dim bOK As Boolean = True
            Dim nVideoMethod As Integer
            Dim oReg As zcAsiRegistry

            ' Accepts the live generic graph, live ICS and RVCTL members. The recorded-only
            ' generic graph (2) is dropped without a write, mirroring the recorded setter.
            Select Case Value
                Case enumVideoMethod.dsVideoLiveGenericGraph
                    nVideoMethod = 4
                Case enumVideoMethod.dsVideoLiveICS
                    nVideoMethod = 5
                Case enumVideoMethod.dsVideoRVCTL
                    nVideoMethod = 0
                Case Else
                    bOK = False
            End Select

            If bOK Then
                oReg = New zcAsiRegistry
                oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "LiveGraph", nVideoMethod, "long")
                oReg = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Derived from LiveVideoDisplayMethod on every read: True for every method except RVCTL. A
    ''' read can normalise the registry through that getter; assignments are discarded.
    ''' </summary>
    Public Property LiveGraphInUse() As Boolean
        Get
            If LiveVideoDisplayMethod = enumVideoMethod.dsVideoRVCTL Then
                LiveGraphInUse = False
            Else
                LiveGraphInUse = True
            End If
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    '07-26-07 added ability to selectively turn off IDR1 borders on generic graph video
    'default borders on if not set
    Public Property BordersInGenericGraphVideo() As Boolean
        Get
            ' Borders default to on. A missing or non-numeric value is repaired by writing 1
            ' through the setter. A numeric value keeps borders only when it equals 1, so 0 and 2
            ' both turn them off.
            Dim bVal As Boolean = True
            Dim tvtemp As Object = (cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "BordersInGenericGraphVideo", Nothing))
            If IsDBNull(tvtemp) Then
                Me.BordersInGenericGraphVideo = bVal
            ElseIf IsNumeric(tvtemp) Then
                'value any integer other than 1 will turn off borders (enabled only if the value = 1)
                If tvtemp <> 1 Then
                    bVal = False
                End If
            Else
                Me.BordersInGenericGraphVideo = bVal
            End If
            Return bVal
        End Get
        Set(ByVal Value As Boolean)
            Dim tVar As Integer = CInt(IIf(Value = True, 1, 0))
            Dim oReg As New zcAsiRegistry
            oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "BordersInGenericGraphVideo", tVar, "long")
            oReg = Nothing
        End Set
    End Property

    'Show the API debug code
    Public Property APIDebug() As Boolean
        'APIDebug - default value is 0 this does NOT exist by default
        'GetSysParm returns "" if it does not exist
        Get
            ' APIDebug is stored as a string, not a long. Any numeric value above 0 counts as
            ' True, so "2" also enables it. A missing, non-numeric, zero or negative value reads
            ' as False, and nothing is written back.
            Dim Boo As Boolean = False
            On Error Resume Next
            Dim tvtemp As Object = (cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "APIDebug", Nothing))
            If IsDBNull(tvtemp) Then
                APIDebug = Boo
            ElseIf IsNumeric(tvtemp) Then
                ' The value is converted through its text, so a stored string "1" and a stored
                ' number 1 behave the same.
                If CInt(tvtemp.ToString) > 0 Then Boo = True
            End If
            Return Boo
        End Get
        Set(ByVal Value As Boolean)
            Dim sVal As String
            On Error Resume Next
            If Value Then
                sVal = "1"
            Else
                sVal = "0"
            End If
            '1 = debug Data_Layer for playback
            Dim oReg As New zcAsiRegistry
            oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "APIDebug", sVal, "string")
            oReg = Nothing
        End Set
    End Property
    '13-11-03 - V4S8
    'Set to TRUE/1 for SUIT and AXIS services
    Public Property DropFramePlayback() As Boolean
        Get
            ' Starts from the constructor default, True. A numeric 1 gives True and any other
            ' number gives False. A missing or non-numeric value returns the default without
            ' writing it. The setter stores 1 or 0 as a long and ignores errors.
            On Error Resume Next
            Dim lcl_DropFramePlayback As Boolean = mbDefDropFramePlayback
            Dim tvtemp As Object = (cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "DropFramePlayback", Nothing))
            If IsDBNull(tvtemp) Then
                DropFramePlayback = mbDefDropFramePlayback
            ElseIf IsNumeric(tvtemp) Then
                If tvtemp = 1 Then
                    lcl_DropFramePlayback = True
                Else
                    lcl_DropFramePlayback = False
                End If
            Else
                DropFramePlayback = mbDefDropFramePlayback
            End If
            Return lcl_DropFramePlayback
        End Get
        Set(ByVal Value As Boolean)
            On Error Resume Next
            Dim oReg As New zcAsiRegistry
            Dim lclValue As Integer = CInt(IIf(Value, 1, 0))
            oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "DropFramePlayback", lclValue, "long")
            oReg = Nothing
        End Set
    End Property


    ''' <summary>
    ''' Holds the dotted IPv4 address found during PopulateEnvironment_Registry, or up to 15
    ''' characters of the host name when no address was found.
    ''' </summary>
    Public Property IPAddress() As String
        Get
            IPAddress = mstrIPAddress
        End Get
        Set(ByVal Value As String)
            mstrIPAddress = Value
        End Set
    End Property

    ''' <summary>
    ''' Finds the IMedia.exe path. The registry value wins if it names an existing file. Otherwise
    ''' the search looks in a Common Files subfolder of Program Files, first on this application's
    ''' drive and then on C:, and saves any hit through IMediaPlayer. Returns the path or an empty
    ''' string; errors are ignored throughout.
    ''' </summary>
    Private Function GetIMediaPlayerFromCommon() As String
        Dim sTestX As String, sTestY As String = ""
        Dim oTestX As Object
        On Error Resume Next
        If cAsiSB Is Nothing Then cAsiSB = New zcAsiSharedBase
        oTestX = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "IMediaPlayer", Nothing)
        If Not IsDBNull(oTestX) Then sTestY = CStr(oTestX)
        ' Taken when the stored value is empty or names no existing file.
        If (Not cAsiSB.FileExists(sTestY)) Or (Trim(CStr(sTestY = ""))) Then
            'Look in ProgramFiles\Zenvito\Common Files\ folder
            sTestY = ""
            sTestX = Environ("ProgramFiles")
            If sTestX <> "" Then
                sTestX = sTestX & "\Zenvito\Common Files\IMedia.exe"
                'Can ProgramFiles start with the drive letter with a semicolon
                'but no backslash - yes in the English version
                If Mid(sTestX, 2, 1) = ":" Then
                    ' Drops the drive letter and colon so the same folder can be tried on other
                    ' drives. For example, C:\Program Files becomes \Program Files, which is then
                    ' tried as D:\Program Files when the application runs from D:.
                    sTestX = Right(sTestX, Len(sTestX) - 2)
                End If
                'test the ApplicationPath drive
                sTestY = UCase(Left(My.Application.Info.DirectoryPath, 1)) & ":"
                ' The drive letter comes from the application's own directory. If that drive is
                ' already C: and the file is missing, C: is not tried again and the result is
                ' empty.
                If cAsiSB.FileExists(sTestY & sTestX) Then
                    sTestX = sTestY & sTestX
                ElseIf sTestY <> "C:" Then
                    'Finally try C
                    sTestY = "C:"
                    If cAsiSB.FileExists(sTestY & sTestX) Then
                        sTestX = sTestY & sTestX
                    Else
                        sTestX = ""
                    End If
                Else
                    sTestX = ""
                End If
            End If
            ' Only a non-blank result is persisted, through the setter, which repeats its own
            ' checks before writing.
            sTestY = sTestX
            If Trim(sTestY) <> "" Then
                IMediaPlayer = sTestY
            End If
        End If
        Return sTestY
    End Function

    ''' <summary>
    ''' Returns the path of the list file and upgrades a blank or old setting. If the registry value
    ''' is blank or equals the IPXFileList.TXT path in the application folder, the IPIXFileList.TXT
    ''' path in that folder is written through iPIXDLL_List and returned. Any other stored value is
    ''' returned unchanged. Errors are ignored.
    ''' </summary>
    Private Function iPIXDLL_Init() As String
        Dim sTestX As Object
        Dim sTestIPIX As String
        Dim sTestXPIX As String
        Dim sTestY As String

        On Error Resume Next

        sTestY = ""
        ' Both candidate names are built in the application folder, adding a backslash only when
        ' ApplicationPath lacks one.
        If Trim(ApplicationPath) <> "" Then
            If Right(ApplicationPath, 1) = "\" Then
                sTestXPIX = ApplicationPath & "IPIXFileList.TXT"
                sTestIPIX = ApplicationPath & "IPXFileList.TXT"
            Else
                sTestXPIX = ApplicationPath & "\" & "IPIXFileList.TXT"
                sTestIPIX = ApplicationPath & "\" & "IPXFileList.TXT"
            End If
        End If

        If cAsiSB Is Nothing Then cAsiSB = New zcAsiSharedBase

        sTestY = ""
        sTestX = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "IPIXdllList", Nothing)
        If Not IsDBNull(sTestX) Then sTestY = CStr(sTestX)

        ' Leading and trailing spaces are ignored in both tests. Any other stored path is returned
        ' as it is.
        If Trim(sTestY) = "" Or Trim(sTestY) = sTestIPIX Then
            iPIXDLL_List = sTestXPIX
            sTestY = sTestXPIX
        Else
            sTestY = sTestY
        End If

        Return sTestY
    End Function

    ''' <summary>
    ''' Searches three places for XPVPlayer.EXE and returns the one GetNewerFile prefers, or an
    ''' empty string if none exists. The places are a Common Files subfolder of Program Files on the
    ''' application's drive or on C:, the application folder itself, and a Common Files folder
    ''' beside the application folder. Each step folds the new candidate into the running best.
    ''' </summary>
    Private Function GetXPVPlayerFromCommon() As Object
        Dim bDriveLetterOK As Boolean
        Dim i As Short
        Dim sTestX As String
        Dim sTestY As String
        Dim sTestZ As String = ""

        sTestX = Environ("ProgramFiles")
        If sTestX <> "" Then
            sTestX = sTestX & "\Common Files\Zenvito\XPVPlayer.EXE"
            'Can ProgramFiles start with the drive letter with a semicolon
            'but no backslash - yes in the English version
            If Mid(sTestX, 2, 1) = ":" Then
                sTestX = Right(sTestX, Len(sTestX) - 2)
            End If
            'test the ApplicationPath drive
            sTestY = UCase(Left(My.Application.Info.DirectoryPath, 1)) & ":"
            ' Same drive search as GetIMediaPlayerFromCommon: the application's drive first, then
            ' C: unless C: was the drive already tried.
            If cAsiSB.FileExists(sTestY & sTestX) Then
                sTestX = sTestY & sTestX
            ElseIf sTestY <> "C:" Then
                'Finally try C
                sTestY = "C:"
                If cAsiSB.FileExists(sTestY & sTestX) Then
                    sTestX = sTestY & sTestX
                Else
                    sTestX = ""
                End If
            Else
                sTestX = ""
            End If
        End If

        ' The copy in the application folder is compared with the Program Files result;
        ' GetNewerFile keeps the current file unless the candidate qualifies as newer.
        sTestY = ApplicationPath & "\XPVPlayer.EXE"
        sTestZ = GetNewerFile(sTestY, sTestX)

        ' 7/9/2001 I don't think there is an XPVPLAYER checked in to CVS that
        ' will not load into the MS Media Player. This scan for a good piece of code
        ' will not be necessary form version 3.2 and higher  ( 30X coding stage)
        sTestY = ApplicationPath
        If Len(sTestY) > 0 Then
            bDriveLetterOK = False

            ' Scans backwards for the last backslash and cuts the path just after it. For
            ' ApplicationPath C:\Apps\Viewer this gives C:\Apps\, and the candidate becomes
            ' C:\Apps\Common Files\XPVPlayer.EXE.
            For i = Len(sTestY) To 1 Step -1
                If Mid(sTestY, i, 1) = "\" Then
                    sTestY = Mid(sTestY, 1, i)
                    bDriveLetterOK = True
                    Exit For
                End If
            Next

            ' With no backslash at all, the bare ApplicationPath is passed on as the candidate;
            ' GetNewerFile ignores it unless it is an existing file.
            If bDriveLetterOK Then
                sTestY = sTestY & "Common Files\XPVPlayer.EXE"
            End If
            sTestZ = GetNewerFile(sTestY, sTestZ)
        End If

        GetXPVPlayerFromCommon = sTestZ
    End Function

    ''' <summary>
    ''' Chooses which of two paths to keep. CurrentFileName is kept when it exists. TestFileName
    ''' replaces it when that file exists, its version is made only of digits and dots, and the
    ''' version check of the current version against it returns False. If neither qualifies, the
    ''' result is empty.
    ''' </summary>
    Private Function GetNewerFile(ByVal TestFileName As String, ByVal CurrentFileName As String) As String

        Dim i As Short
        Dim sVer As String
        Dim sChar As String
        Dim fInfo As ZalnoLin.dsFileInfo
        Dim sCurVer As String = "0"

        GetNewerFile = ""
        fInfo = New ZalnoLin.dsFileInfo

        ' The current file's version is recorded only when its digits, with the dots removed, form
        ' a number. Otherwise the comparison starts from "0", as it also does when there is no
        ' current file.
        If CurrentFileName <> "" Then
            fInfo.FullFileName = CurrentFileName
            If fInfo.FileExists() Then
                GetNewerFile = CurrentFileName
                sChar = fInfo.FileVersion()
                sVer = ""
                If Len(sChar) > 0 Then
                    For i = 1 To Len(sChar)
                        If Mid(sChar, i, 1) <> "." Then
                            sVer = sVer & Mid(sChar, i, 1)
                        End If
                    Next
                    If IsNumeric(sVer) Then
                        sCurVer = sChar
                    End If
                End If
            End If
        End If

        If TestFileName <> "" Then
            fInfo.FullFileName = TestFileName
            If fInfo.FileExists() Then
                sChar = fInfo.FileVersion()
                sVer = ""
                If Len(sChar) > 0 Then
                    For i = 1 To Len(sChar)
                        If Mid(sChar, i, 1) <> "." Then
                            sVer = sVer & Mid(sChar, i, 1)
                        End If
                    Next
                    If IsNumeric(sVer) Then
                        ' The comparison is delegated to the shared version check, called with the
                        ' current version first and the candidate's version second.
                        If Not dalteVia.modMain.DBVersionCheck(sCurVer, sChar) Then
                            GetNewerFile = TestFileName
                        End If
                    End If
                End If
            End If
        End If
        fInfo = Nothing

    End Function

    ''' <summary>
    ''' Copies each default into its Color property in memory only; SaveColors must run afterwards
    ''' to persist the reset.
    ''' </summary>
    Public Sub ResetColorsToDefaults()
        ColorArchiveRequired = mlDefColorArchiveRequired
        ColorBackGround = mlDefColorBackGround
        ColorContinuous = mlDefColorContinuous
        ColorManual = mlDefColorManual
        ColorEvent = mlDefColorEvent
        ColorMotion = mlDefColorMotion
        ColorOnDisk = mlDefColorOnDisk
        ColorOnDiskFromTape = mlDefColorOnDiskFromTape
        ColorOnTape = mlDefColorOnTape
        ColorOnTapeInLibrary = mlDefColorOnTapeInLibrary
        ColorSelected = mlDefColorSelected
        ColorOnVAU = mlDefColorOnVAU
        ColorOnNetwork = mlDefColorOnNetwork
        ColorToBeCopied = mlDefColorToBeCopied
        ColorTimeLapse = mlDefColorTimeLapse
        ColorAlarmContinuous = mlDefcolorAlarmContinuous
        ColorMotionContinuous = mlDefColorMotionContinuous
        ColorTimeLapseContinuous = mlDefColorTimeLapseContinuous
    End Sub

    ''' <summary>
    ''' Persists the multi-instance flag and the resolution. CInt(True) is -1 in Visual Basic, so
    ''' Math.Abs turns True into 1, and False stays 0.
    ''' </summary>
    Public Sub SaveDSClientStartupSettings()
        Dim oReg As New zcAsiRegistry

        On Error GoTo Err_SaveDSCache

        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ClientMultiInst", Math.Abs(CInt(ClientMultiInst)), "long")
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ClientResolution", ClientResolution, "long")

        oReg = Nothing
        Exit Sub

Err_SaveDSCache:
        ' Re-raises the error with the label text appended to the source, keeping the original
        ' number and description.
        Err.Raise(Err.Number, Err.Source & " SaveDSCache", Err.Description)

    End Sub


    ''' <summary>
    ''' Writes DSCacheSpace to DSCacheMB. The populate step calls it when the stored value is not
    ''' numeric.
    ''' </summary>
    Public Sub SaveDSCache()
        Dim oReg As New zcAsiRegistry

        On Error GoTo Err_SaveDSCache

        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "DSCacheMB", DSCacheSpace, "long")
        oReg = Nothing
        Exit Sub

Err_SaveDSCache:
        Err.Raise(Err.Number, Err.Source & " SaveDSCache", Err.Description)

    End Sub

    ''' <summary>
    ''' Writes all 18 current colors as longs. Several registry names differ from the property names
    ''' (ColorBackground, ColorOnTapeInLib, ColorTLContinuous). These names must match the ones
    ''' PopulateEnvironment_Registry reads, or saved colors will not load. The first failed write
    ''' stops the remaining writes and is re-raised.
    ''' </summary>
    Public Sub SaveColors()
        Dim oReg As New zcAsiRegistry

        On Error GoTo Err_SaveColors

        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorArchiveRequired", ColorArchiveRequired, "long")
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorBackground", ColorBackGround, "long")
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorContinuous", ColorContinuous, "long")
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorManual", ColorManual, "long")
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorEvent", ColorEvent, "long")
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorMotion", ColorMotion, "long")
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorOnDisk", ColorOnDisk, "long")
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorOnDiskFromTape", ColorOnDiskFromTape, "long")
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorOnTape", ColorOnTape, "long")
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorOnTapeInLib", ColorOnTapeInLibrary, "long")
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorSelected", ColorSelected, "long")
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorTimeLapse", ColorTimeLapse, "long")


        '12/26 7.16.1.xxxx
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorOnVAU", ColorOnVAU, "long")
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorOnNetwork", ColorOnNetwork, "long")
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorToBeCopied", ColorToBeCopied, "long")


        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorTLContinuous", ColorTimeLapseContinuous, "long")
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorMotionContinuous", ColorMotionContinuous, "long")
        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorAlarmContinuous", ColorAlarmContinuous, "long")

        oReg = Nothing

        Exit Sub

Err_SaveColors:

        Err.Raise(Err.Number, Err.Source & " SaveColors", Err.Description)

    End Sub

    ''' <summary>
    ''' Entry point for loading: environment values are read first, then the per-user decoder
    ''' defaults are seeded. An error in the first step is re-raised, so the decoder step is skipped
    ''' in that case.
    ''' </summary>
    Public Sub PopulateEnvironment_Registry()
        PopulateEnvironmentRegistryInternal()
        ProcessFFDShowDefaultRegEntries()
    End Sub

    ''' <summary>
    ''' Loads the environment from the registry into memory. Each value is fetched with its default
    ''' as the lookup fallback, used if numeric, and otherwise replaced by the default. Constructor
    ''' defaults must already be set. Any failure before the IP step is re-raised under this
    ''' method's source name.
    ''' </summary>
    Private Sub PopulateEnvironmentRegistryInternal()
        Dim oReg As zcAsiRegistry
        Dim oVar

        On Error GoTo Err_PopulateEnv

        oReg = New zcAsiRegistry
        ' My Documents path from the per-user shell folders, assigned without further checks.
        msMyDocuments = cAsiSB.GetSysParm("\HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders\", "Personal", "")

        ServerConfigFile = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ServersFile", "")

        ' Both socket timeouts are seeded to 9000 only when the lookup gives DBNull. Existing
        ' values are left as they are, and nothing is kept in memory.
        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "RecvTimeout", Nothing)
        If IsDBNull(oVar) Then
            oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "RecvTimeout", 9000, "long")
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "SendTimeout", Nothing)
        If IsDBNull(oVar) Then
            oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "SendTimeout", 9000, "long")
        End If

        ' Accepts 1 or 2 only. For example, a stored 3 or a text value falls back to the 1024x768
        ' default in memory, without rewriting the registry.
        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ClientResolution", mDefClientResolution)
        If IsNumeric(oVar) Then
            If CInt(oVar) = dsClientResolution.dsClient1024x768 Or CInt(oVar) = dsClientResolution.dsClientFullScreen Then
                ClientResolution = CType(oVar, dsClientResolution)
            Else
                ClientResolution = mDefClientResolution
            End If
        Else
            ClientResolution = mDefClientResolution
        End If


        ' A numeric value goes straight into the field, bypassing the setter, so nothing is
        ' written. A non-numeric one goes through the setter, which writes 250 back when it
        ' differs from the current field.
        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "VideoDelayOnServerMS", mlVideoDelayOnServerMSDefault)
        If IsNumeric(oVar) Then
            mlVideoDelayOnServerMS = CInt(oVar)
        Else
            VideoDelayOnServerMS = mlVideoDelayOnServerMSDefault
        End If

        ' Only a stored 1 enables multiple instances; 0, other numbers and text all give False.
        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ClientMultiInst", 0)
        If IsNumeric(oVar) Then
            If CInt(oVar) = 1 Then
                ClientMultiInst = True
            Else
                ClientMultiInst = False
            End If
        Else
            ClientMultiInst = False
        End If

        ' Every color below follows the same rule: a numeric stored value is used as it is, and
        ' anything else falls back to its default in memory only.
        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorArchiveRequired", mlDefColorArchiveRequired)
        If IsNumeric(oVar) Then
            ColorArchiveRequired = CInt(oVar)
        Else
            ColorArchiveRequired = mlDefColorArchiveRequired
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorBackground", mlDefColorBackGround)
        If IsNumeric(oVar) Then
            ColorBackGround = CInt(oVar)
        Else
            ColorBackGround = mlDefColorBackGround
        End If
        ' The fallback "notset" is not numeric. When it comes back, the default size of 2048 is
        ' applied and SaveDSCache writes it, unlike the colors, which are never written here.
        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "DSCacheMB", "notset")
        If IsNumeric(oVar) Then
            DSCacheSpace = CInt(oVar)
        Else
            DSCacheSpace = mlDefaultCacheSize
            SaveDSCache()
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorContinuous", mlDefColorContinuous)
        If IsNumeric(oVar) Then
            ColorContinuous = CInt(oVar)
        Else
            ColorContinuous = mlDefColorContinuous
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorManual", mlDefColorManual)
        If IsNumeric(oVar) Then
            ColorManual = CInt(oVar)
        Else
            ColorManual = mlDefColorManual
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorEvent", mlDefColorEvent)
        If IsNumeric(oVar) Then
            ColorEvent = CInt(oVar)
        Else
            ColorEvent = mlDefColorEvent
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorMotion", mlDefColorMotion)
        If IsNumeric(oVar) Then
            ColorMotion = CInt(oVar)
        Else
            ColorMotion = mlDefColorMotion
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorOnDisk", mlDefColorOnDisk)
        If IsNumeric(oVar) Then
            ColorOnDisk = CInt(oVar)
        Else
            ColorOnDisk = mlDefColorOnDisk
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorOnDiskFromTape", mlDefColorOnDiskFromTape)
        If IsNumeric(oVar) Then
            ColorOnDiskFromTape = CInt(oVar)
        Else
            ColorOnDiskFromTape = mlDefColorOnDiskFromTape
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorOnTape", mlDefColorOnTape)
        If IsNumeric(oVar) Then
            ColorOnTape = CInt(oVar)
        Else
            ColorOnTape = mlDefColorOnTape
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorOnTapeInLib", mlDefColorOnTapeInLibrary)
        If IsNumeric(oVar) Then
            ColorOnTapeInLibrary = CInt(oVar)
        Else
            ColorOnTapeInLibrary = mlDefColorOnTapeInLibrary
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorSelected", mlDefColorSelected)
        If IsNumeric(oVar) Then
            ColorSelected = CInt(oVar)
        Else
            ColorSelected = mlDefColorSelected
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorAlarmContinuous", mlDefcolorAlarmContinuous)
        If IsNumeric(oVar) Then
            ColorAlarmContinuous = CInt(oVar)
        Else
            ColorAlarmContinuous = mlDefcolorAlarmContinuous
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorMotionContinuous", mlDefColorMotionContinuous)
        If IsNumeric(oVar) Then
            ColorMotionContinuous = CInt(oVar)
        Else
            ColorMotionContinuous = mlDefColorMotionContinuous
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorTLContinuous", mlDefColorTimeLapseContinuous)
        If IsNumeric(oVar) Then
            ColorTimeLapseContinuous = CInt(oVar)
        Else
            ColorTimeLapseContinuous = mlDefColorTimeLapseContinuous
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorTimeLapse", mlDefColorTimeLapse)
        If IsNumeric(oVar) Then
            ColorTimeLapse = CInt(oVar)
        Else
            ColorTimeLapse = mlDefColorTimeLapse
        End If

        '12/26/01 Version 7.16.1.xxxx
        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorOnVAU", mlDefColorOnVAU)
        If IsNumeric(oVar) Then
            ColorOnVAU = CInt(oVar)
        Else
            ColorOnVAU = mlDefColorOnVAU
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorOnNetwork", mlDefColorOnNetwork)
        If IsNumeric(oVar) Then
            ColorOnNetwork = CInt(oVar)
        Else
            ColorOnNetwork = mlDefColorOnNetwork
        End If

        oVar = cAsiSB.GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ColorToBeCopied", mlDefColorToBeCopied)
        If IsNumeric(oVar) Then
            ColorToBeCopied = CInt(oVar)
        Else
            ColorToBeCopied = mlDefColorToBeCopied
        End If


        If Not (oReg Is Nothing) Then oReg = Nothing

        'fix up the IP address
        On Error Resume Next
        ' GetIPAddress raises when no IPv4 address is found. With errors resumed here, Err.Number
        ' shows that, and up to 15 characters of the host name, as long as the longest dotted IPv4
        ' address, are stored instead.
        IPAddress = GetIPAddress()
        If Err.Number <> 0 Then IPAddress = Left(HostName(), 15)
        ' Host-name errors are also swallowed at this point, so ComputerName keeps its earlier
        ' value if the lookup fails.
        ComputerName = HostName()

Exit_PopulateEnv:
        Exit Sub

Err_PopulateEnv:
        ' Re-raises under a fixed source name; the caller sees the original number and
        ' description.
        Err.Raise(Err.Number, "cEnvironment.PopulateEnvironment_Registry", Err.Description)
        Resume Exit_PopulateEnv
        Resume

    End Sub

    ''' <summary>
    ''' Returns the DNS host name, cut at the first null character if one is present. Errors are
    ''' re-raised with their original details.
    ''' </summary>
    Private Function HostName() As String
        'This function returns the local computer's host name.
        Dim i As Integer
        Dim sHostName As String

        sHostName = Space(128)
        On Error GoTo HostName_Error
        sHostName = System.Net.Dns.GetHostName()
        i = InStr(sHostName, Chr(0))
        If i > 0 Then
            HostName = Left(sHostName, i - 1)
        Else
            HostName = sHostName
        End If

HostName_Exit:
        Exit Function

HostName_Error:
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume HostName_Exit
    End Function

    ''' <summary>
    ''' Persists only the client resolution; the other settings have their own Save methods or write
    ''' when set.
    ''' </summary>
    Public Sub SaveEnvironment_Registry()
        Dim oReg As zcAsiRegistry

        On Error GoTo Err_SaveEnvironment

        oReg = New zcAsiRegistry

        oReg.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\", "ClientResolution", ClientResolution, "long")

Exit_SaveEnvironment:

        Exit Sub

Err_SaveEnvironment:
        Err.Raise(Err.Number, "cEnvironment.SaveEnvironment_Registry", Err.Description)
        Resume Exit_SaveEnvironment

    End Sub


    ''' <summary>
    ''' Reads the platform id through GetVersionEx into mintOSVersion.
    ''' </summary>
    Private Sub GetOSVersion()
        Dim lRetVal As Integer
        Dim uVerInfo As OSVERSIONINFO

        On Error GoTo Err_GetOSVersion

        ' The structure size must be set before the call. 148 matches the ANSI layout: five 4-byte
        ' fields plus a 128-character service-pack string.
        uVerInfo.dwOSVersionInfoSize = 148
        lRetVal = GetVersionEx(uVerInfo)
        mintOSVersion = uVerInfo.dwPlatformId

Exit_GetOSVersion:

        Exit Sub

Err_GetOSVersion:
        ' Any failure leaves a platform id of 1 instead of propagating.
        mintOSVersion = 1

        Resume Exit_GetOSVersion

    End Sub

    ''' <summary>
    ''' Returns a usable IPv4 address for a host name or literal, or IPAddress.None when nothing
    ''' fits; it never throws. A literal address, IPv6 included, is returned as parsed. A name is
    ''' resolved through DNS, and only IPv4 results are considered.
    ''' </summary>
    Public Shared Function DnsResolve(ByVal hostNameOrAddress As String) As System.Net.IPAddress

        ' Attempts to resolve the specified string to an IP address.

        Try
            'Try and parse in case the specified value is already an address.
            Dim result As Global.System.Net.IPAddress = Nothing

            If System.Net.IPAddress.TryParse(hostNameOrAddress, result) Then
                Return result

            Else

                'OK, looks like we're given a machine name so let's at least
                'try the local host name assuming an empty string (or Nothing)
                'Otherwise, try the specified name.
                If Not String.IsNullOrEmpty(hostNameOrAddress) AndAlso String.Compare(hostNameOrAddress.Trim.ToLower, _
                                   "localhost") = 0 Then
                    ' localhost in any letter case, with surrounding spaces, is mapped to the
                    ' empty string. That makes GetHostEntry look up the local machine, so the
                    ' result is an interface address rather than 127.0.0.1.
                    hostNameOrAddress = String.Empty
                End If

                Dim entry As Global.System.Net.IPHostEntry = _
                    System.Net.Dns.GetHostEntry(hostNameOrAddress)

                ' Walks the list in the order DNS returns it and takes the first IPv4 address that
                ' is not loopback. IPv6 entries are skipped, so a host with only IPv6 addresses
                ' gets None.
                For Each address As System.Net.IPAddress In entry.AddressList

                    ' Find the first address that's not a loop back
                    If Not System.Net.IPAddress.IsLoopback(address) Then

                        If address.AddressFamily = Global.System.Net.Sockets. _
                            AddressFamily.InterNetwork Then

                            Return address

                        End If

                    End If

                Next

            End If

        Catch
            'Something bad happened - just fall to exit.
        End Try

        Return Global.System.Net.IPAddress.None

    End Function

    ''' <summary>
    ''' DnsResolve does not throw. With no usable address it returns IPAddress.None, which is
    ''' raised here as an error so the caller can fall back to the host name.
    ''' </summary>
    Private Function GetIPAddress() As String

        '8/25/2006 - DEV00004313 - Changed LookupIp() to use the .Net framework to derive the default IP address

        Dim ipAddress As System.Net.IPAddress = DnsResolve(String.Empty)
        If ipAddress.Equals(System.Net.IPAddress.None) Then
            Err.Raise(99999, "GetIPAddress", "No IPv4 address found for this computer.")
        End If
        ' Converts the address to dotted form, for example 192.168.1.20.
        Dim sAddress As String = ipAddress.ToString

        Return sAddress

    End Function

    ''' <summary>
    ''' High byte of a 16-bit value: for &amp;H0102 it returns 1, which is the minor version in a
    ''' WinSock version word.
    ''' </summary>
    Private Function HiByte(ByVal wParam As Short)
        HiByte = wParam \ 256 And &HFF
    End Function
    ''' <summary>
    ''' Low byte: for &amp;H0102 it returns 2, which is the major version in a WinSock version word.
    ''' </summary>
    Private Function LoByte(ByVal wParam As Short)
        LoByte = wParam And &HFF
    End Function

    ''' <summary>
    ''' Releases the WinSock registration made by SocketsInitialize; a nonzero result is raised as
    ''' error 99999.
    ''' </summary>
    Private Sub SocketsCleanup()
        Dim X As Integer
        X = WSACleanup()
        If X <> 0 Then
            Err.Raise(99999, "SocketCleanup", "Socket error occurred in Cleanup.")
        End If
    End Sub

    ''' <summary>
    ''' Registers with WinSock for version 1.1 and checks the reply. Each failed check raises error
    ''' 99999 instead of returning, so a call that returns normally yields True.
    ''' </summary>
    Private Function SocketsInitialize() As Boolean
        Dim WSAD As WSADATA
        Dim X As Integer
        Dim szHiByte, szLoByte, szBuf As String

        X = WSAStartup(WS_VERSION_REQD, WSAD)
        If X <> 0 Then
            SocketsInitialize = False
            Err.Raise(99999, "SocketsInitialize", "The 32-bit Windows Socket is not responding.")
        End If

        ' Requires at least MIN_SOCKETS_REQD sockets, which is 1.
        If WSAD.wMaxSockets < MIN_SOCKETS_REQD Then
            szBuf = "This application requires a minimum of " & MIN_SOCKETS_REQD & " supported sockets."
            SocketsInitialize = False
            Err.Raise(99999, "SocketsInitialize", szBuf)
        End If

        ' Compares the major version first, then the minor version within the same major. With
        ' wVersion &H0101 both are 1 and the check passes. A reported 1.0 would fail, and the
        ' message would name version 1.0.
        If LoByte(WSAD.wVersion) < WS_VERSION_MAJOR Or (LoByte(WSAD.wVersion) = WS_VERSION_MAJOR And HiByte(WSAD.wVersion) < WS_VERSION_MINOR) Then
            szHiByte = CStr(HiByte(WSAD.wVersion))
            szLoByte = CStr(LoByte(WSAD.wVersion))
            szBuf = "Sockets version " & szLoByte & "." & szHiByte
            szBuf = szBuf & " is not supported by 32-bit Windows Sockets."
            SocketsInitialize = False
            Err.Raise(99999, "SocketsInitialize", szBuf)
        End If

        SocketsInitialize = True
    End Function

    Private Const MAX_WSADescription As Short = 256
    Private Const MAX_WSASYSStatus As Short = 128
    Private Const ERROR_SUCCESS As Integer = 0
    ''' <summary>
    ''' Requested WinSock version in the usual word layout, with the major version in the low byte
    ''' and the minor version in the high byte. &amp;H101 is therefore 1.1, and the two constants
    ''' below extract 1 and 1.
    ''' </summary>
    Private Const WS_VERSION_REQD As Integer = &H101
    Private Const WS_VERSION_MAJOR As Integer = WS_VERSION_REQD \ &H100 And &HFF
    Private Const WS_VERSION_MINOR As Integer = WS_VERSION_REQD And &HFF
    Private Const MIN_SOCKETS_REQD As Integer = 1
    Private Const SOCKET_ERROR As Integer = -1
    Private Declare Function WSAGetLastError Lib "WSOCK32.DLL" () As Integer
    Private Declare Function WSAStartup Lib "WSOCK32.DLL" Alias "WSAStartup" (ByVal wVersionRequired As Integer, ByRef lpWSADATA As WSADATA) As Integer
    Private Declare Function WSACleanup Lib "WSOCK32.DLL" Alias "WSACleanup" () As Integer
    Private Declare Function gethostname Lib "WSOCK32.DLL" Alias "gethostname" (ByVal szHost As String, ByVal dwHostLen As Integer) As Integer
    Private Declare Function gethostbyname Lib "WSOCK32.DLL" Alias "gethostbyname" (ByVal szHost As String) As Integer

    Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef hpvDest As Object,
    ByVal hpvSource As Integer, ByVal cbCopy As Integer)

    ' WSADATA structure
    Private Structure WSADATA
        ''' <summary>
        ''' Mirrors the WinSock startup record. The fixed arrays are given by upper bound, so the
        ''' attributes and ReDim both yield 257 and 129 bytes.
        ''' </summary>
        Dim wVersion As Short
        Dim wHighVersion As Short
        <Microsoft.VisualBasic.VBFixedArray(MAX_WSADescription)> Dim szDescription() As Byte
        <Microsoft.VisualBasic.VBFixedArray(MAX_WSASYSStatus)> Dim szSystemStatus() As Byte
        Dim wMaxSockets As Short
        Dim wMaxUDPDG As Short
        Dim dwVendorInfo As Integer

        ''' <summary>
        ''' Allocates the two byte arrays to the same sizes their attributes declare.
        ''' </summary>
        Public Sub Initialize()
            ReDim szDescription(MAX_WSADescription)
            ReDim szSystemStatus(MAX_WSASYSStatus)
        End Sub
    End Structure

    Private Structure HOSTENT
        ''' <summary>
        ''' Layout of the record that gethostbyname points to, with each pointer held as a 32-bit
        ''' integer.
        ''' </summary>
        Dim hName As Integer
        Dim hAliases As Integer
        Dim hAddrType As Short
        Dim hLen As Short
        Dim hAddrList As Integer
    End Structure

    ''' <summary>
    ''' Cache for ComputerSetToUSDate: 0 until the first call, then the computed value, where 1
    ''' means US order.
    ''' </summary>
    Private miUSDate As Short
    Private Const SW_SHOWNORMAL As Short = 1
    ''' <summary>
    ''' Returns a value above 32 on success and writes the program path into lpResult; HTML_Launch
    ''' passes its space-filled buffer for that.
    ''' </summary>
    Private Declare Function FindExecutable Lib "shell32.dll" Alias "FindExecutableA" (ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As String) As Integer

    ' Automatically called when a class object is created. This is the default constructor.
    Private Sub Class_Initialize_Renamed()
        ' Local properties
        msMyDocuments = ""
        ' Sets default values only and reads nothing from the registry, so
        ' PopulateEnvironment_Registry must be called afterwards to load stored settings.
        mbDefLiveGraph = True
        mbDefRecordedGraph = True
        mbDefDropFramePlayback = True
        mDefClientResolution = dsClientResolution.dsClient1024x768

        mbClientMultiInst = False
        mlVideoDelayOnServerMSDefault = 250

        mlDefColorBackGround = &HC0C0C0 'SystemColorConstants.SystemColor_Desktop
        mlDefColorArchiveRequired = &H4080
        mlDefColorContinuous = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black) 'SystemColorConstants.SystemColor_windowText
        mlDefColorManual = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Yellow)
        mlDefColorEvent = vbRed
        mlDefColorMotion = vbBlue
        mlDefColorOnDisk = &HC0C000
        mlDefColorOnDiskFromTape = 4227327 'RGB(255, 128, 64)
        mlDefColorOnTape = &H800080 ' 8388736 'RGB(128, 0, 128)
        mlDefColorOnTapeInLibrary = &H808040
        mlDefColorSelected = 16777215
        mlDefColorTimeLapse = 2734882 'RGB(34, 154, 41)
        ' These defaults copy values assigned above instead of having their own, so editing the
        ' disk, library, archive-required, disk-from-tape or tape default also changes them.
        mlDefColorOnVAU = mlDefColorOnDisk
        mlDefColorOnNetwork = mlDefColorOnTapeInLibrary
        mlDefColorToBeCopied = mlDefColorArchiveRequired
        mlDefColorTimeLapseContinuous = &H8000
        mlDefcolorAlarmContinuous = mlDefColorOnDiskFromTape
        mlDefColorMotionContinuous = mlDefColorOnTape

        mlDefaultCacheSize = 2048
    End Sub

    ''' <summary>
    ''' Creates the shared helper before anything else, because the registry-backed getters rely on
    ''' it, then applies the defaults.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        cAsiSB = New zcAsiSharedBase
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
    End Sub

End Class
