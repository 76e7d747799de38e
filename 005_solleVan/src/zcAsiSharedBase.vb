' Collects Windows helper routines that a COM client can call: system and path queries, form and
' file lookups, registry and tag-string reads, dialog and wait helpers, and launching a process
' then waiting for it to end. The methods keep no instance state and do not depend on each other,
' apart from LaunchAppAndWait handing its process handles to WaitForTerm. Many methods use On
' Error GoTo handlers that re-raise the same error number and description, with a source naming
' this library and method. Option Compare Text makes = and <> on strings in this class
' case-insensitive.
Option Compare Text

Imports ADODB
Imports Microsoft.Win32
''' <summary>
''' The ProgId is the name COM clients use to create this class late-bound.
''' </summary>
<System.Runtime.InteropServices.ProgId("zcAsiSharedBase_NET.zcAsiSharedBase")> _
Public Class zcAsiSharedBase

    Private Const OBJ_MODULE_NAME As String = "ASI Function Library:zcAsiSharedBase"

    Private Declare Sub Sleep Lib "KERNEL32" (ByVal dwMilliseconds As Integer)
    ''' <summary>
    ''' The ANSI GetUserNameA fills a preallocated String buffer and writes back, through nSize, how
    ''' many characters it used, including the terminating null.
    ''' </summary>
    Private Declare Function TSB_API_GetWinUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
    ''' <summary>
    ''' FormatMessageA writes into a preallocated String buffer and returns the number of characters
    ''' stored, or 0 when it produces no text.
    ''' </summary>
    Private Declare Function FormatMessage Lib "KERNEL32" Alias "FormatMessageA" (ByVal dwFlags As Integer, ByRef lpSource As Integer, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As String, ByVal nSize As Integer, ByRef Arguments As Object) As Integer

    Private Const ERROR_SEVERITY_SUCCESS As Integer = 0
    Private Const FORMAT_MESSAGE_FROM_SYSTEM As Short = &H1000S
    Private Declare Function GetDriveType Lib "KERNEL32" Alias "GetDriveTypeA" (ByVal nDrive As String) As Integer

    Private Const asiDRIVE_NOT_IDENTIFIABLE As Short = 0
    Private Const asiDRIVE_DOES_NOT_EXIST As Short = 1
    Private Const DRIVE_REMOVABLE As Short = 2
    Private Const DRIVE_FIXED As Short = 3
    Private Const DRIVE_REMOTE As Short = 4
    Private Const DRIVE_CDROM As Short = 5
    Private Const DRIVE_RAMDISK As Short = 6


    ''' <summary>
    ''' Looks up the system's text for a Win32 error code in a 256-character, space-filled buffer;
    ''' the returned count trims the padding, so a 30-character message comes back as exactly those
    ''' 30 characters. Codes the system doesn't know, and messages too long for the buffer, give 0
    ''' and so the fixed fallback text.
    ''' </summary>
    Public Function MessageText(ByRef alngErrNumber As Integer) As String

        Dim lngErrChars As Integer
        Dim strMessageString As String

        strMessageString = Space(256)
        lngErrChars = FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, 0, alngErrNumber, 0, strMessageString, 256, 0)
        If lngErrChars > 0 Then
            MessageText = Left(strMessageString, lngErrChars)
        Else
            MessageText = "Error not found."
        End If

    End Function

    ''' <summary>
    ''' Scans a late-bound, zero-indexed forms collection for a name, comparing upper-cased names so
    ''' case never matters, and stops at the first match; an empty collection returns False. Any
    ''' failure, such as an item with no Name member, is re-raised with this method as the source.
    ''' </summary>
    Public Function FormIsLoaded(ByRef argColForms As Object, ByRef rstrFormName As String) As Boolean

        On Error GoTo FormIsLoaded_Error

        FormIsLoaded = False

        Dim argIntLoop As Short

        For argIntLoop = 0 To argColForms.Count - 1
            If UCase(argColForms(argIntLoop).Name) = UCase(rstrFormName) Then
                FormIsLoaded = True
                Exit For
            End If
        Next argIntLoop

FormIsLoaded_End:
        Exit Function

FormIsLoaded_Error:
        Err.Raise(Err.Number, _
                 "ASI Function Library:zcAsiSharedBase FormIsLoaded Method", _
                 Err.Description)

        Resume FormIsLoaded_End

    End Function

    ''' <summary>
    ''' Only the first form whose name matches is checked: if it is hidden the result is False, even
    ''' when a later form with the same name is visible. A name that is not found also gives False.
    ''' </summary>
    Public Function FormIsVisible(ByRef argColForms As Object, ByRef rstrFormName As String) As Boolean
        'Checks if the form is visible

        On Error GoTo FormIsVisible_Error

        FormIsVisible = False

        Dim argIntLoop As Short

        For argIntLoop = 0 To argColForms.Count - 1
            If UCase(argColForms(argIntLoop).Name) = UCase(rstrFormName) Then
                If argColForms(argIntLoop).Visible = True Then
                    FormIsVisible = True
                End If
                Exit For
            End If
        Next argIntLoop

FormIsVisible_End:
        Exit Function

FormIsVisible_Error:
        Err.Raise(Err.Number, _
                 "ASI Function Library:zcAsiSharedBase FormIsVisible Method", _
                 Err.Description)

        Resume FormIsVisible_End

    End Function

    ''' <summary>
    ''' Registry.GetValue wants a full key path that starts with a root name such as
    ''' HKEY_CURRENT_USER, so one leading backslash is dropped first;
    ''' \HKEY_CURRENT_USER\Software\App becomes HKEY_CURRENT_USER\Software\App. The default comes
    ''' back when the key exists but the value doesn't, and a missing key yields Nothing.
    ''' </summary>
    Public Function GetSysParm(ByRef argStrRegistryPath As String, ByRef argStrParmName As String, Optional ByRef argDefaultValue As Object = Nothing) As Object

        If Left(argStrRegistryPath, 1) = "\" Then

            GetSysParm = Microsoft.Win32.Registry.GetValue((Right(argStrRegistryPath, Len(argStrRegistryPath) - 1)), argStrParmName, argDefaultValue)

        Else

            GetSysParm = Microsoft.Win32.Registry.GetValue((argStrRegistryPath), argStrParmName, argDefaultValue)

        End If

        GetSysParm = GetSysParm

    End Function

    Public Function ReadDB(ByRef gdbaData As Object, ByRef sSQL As String, ByRef vResult As Object, ByRef vColumnNames As Object, ByRef iReturnRows As Short, ByRef iReturnCols As Short, Optional ByRef vSort As Object = Nothing) As Boolean

    End Function

    ''' <summary>
    ''' Walks back from the last character to the final backslash and keeps everything up to and
    ''' including it; C:\dir\a.txt stops at position 7 and gives C:\dir\. With no backslash the
    ''' counter falls to 0 and the result is empty. Because the counter is a Short, names longer
    ''' than 32,767 characters overflow and surface as a raised error.
    ''' </summary>
    Public Function GetPathPart(ByVal argStrPath As String) As String

        On Error GoTo GetPathPart_Error

        Dim lngCharNumber As Short

        lngCharNumber = Len(argStrPath)

        While lngCharNumber >= 1

            If Mid(argStrPath, lngCharNumber, 1) = "\" Then Exit While

            lngCharNumber = lngCharNumber + -1

        End While

        GetPathPart = Left(argStrPath, lngCharNumber)

GetPathPart_End:
        Exit Function

GetPathPart_Error:
        Err.Raise(Err.Number, _
                 "ASI Function Library: zcAsiSharedBase GetPathPart Method", _
                 Err.Description)

        Resume GetPathPart_End

    End Function

    ''' <summary>
    ''' Rebuilds the text after the last backslash by prepending characters while walking backwards,
    ''' so C:\dir\a.txt gives a.txt and a bare a.txt comes back whole. An empty input or a trailing
    ''' backslash leaves strChar unassigned, so the result is Nothing, which VB string comparison
    ''' treats as equal to an empty string.
    ''' </summary>
    Public Function GetNamePart(ByVal argStrFileName As String) As String

        On Error GoTo GetNamePart_Error

        Dim lngCharNumber As Short
        Dim strChar As String

        lngCharNumber = Len(argStrFileName)

        While lngCharNumber >= 1

            If Mid(argStrFileName, lngCharNumber, 1) <> "\" Then

                strChar = Mid(argStrFileName, lngCharNumber, 1) & strChar

            Else

                Exit While

            End If

            lngCharNumber = lngCharNumber + -1

        End While

        GetNamePart = strChar

GetNamePart_End:
        Exit Function

GetNamePart_Error:
        Err.Raise(Err.Number, _
                 "ASI Function Library: zcAsiSharedBase GetNamePart Method", _
                 Err.Description)

        Resume GetNamePart_End

    End Function


    ''' <summary>
    ''' Anything that is not a WinForms Label is ignored without error. The text is written only
    ''' when it differs, so repeated calls with the same message leave the control untouched.
    ''' </summary>
    Public Sub MessageShow(ByVal argMsgLabel As Object, ByVal argMessage As String)

        ' Argument argMsgLabel must be some kind of label object.

        On Error GoTo MessageShow_Error

        If Not TypeOf argMsgLabel Is System.Windows.Forms.Label Then Exit Sub

        If argMsgLabel.Text <> argMessage Then
            argMsgLabel.Text = argMessage
        End If

MessageShow_End:
        Exit Sub

MessageShow_Error:
        Err.Raise(Err.Number, _
                 "ASI Function Library:zcAsiSharedBase  MessageShow Method", _
                 Err.Description)

        Resume MessageShow_End

    End Sub

    ''' <summary>
    ''' Drives a late-bound common-dialog control. CancelError makes Cancel raise an error instead
    ''' of returning silently; the handler answers error 32755 with a return value of 1 and
    ''' re-raises any other error, so callers must tell 1 apart from a chosen file name. FilterIndex
    ''' 2 preselects the second description/pattern pair in the filter string, so that string needs
    ''' at least two pairs.
    ''' </summary>
    Public Function GetFileName(ByVal argCmnDlgCtl As Object, ByVal argStrDefaultFileType As String, Optional ByVal argStrInitialFolder As Object = Nothing) As Object

        ' argCmnDlgCtl would be the Visual Basic 5 Common Dialog control instance: dlgMainControl..

        On Error GoTo GetFileName_Error

        argCmnDlgCtl.CancelError = True
        argCmnDlgCtl.Filter = argStrDefaultFileType
        argCmnDlgCtl.FilterIndex = 2

        If Not IsNothing(argStrInitialFolder) Then argCmnDlgCtl.InitDir = argStrInitialFolder
        argCmnDlgCtl.ShowOpen()
        GetFileName = argCmnDlgCtl.FileName

GetFileName_End:
        Exit Function

GetFileName_Error:
        If Err.Number = 32755 Then
            GetFileName = 1
        Else
            Err.Raise(Err.Number, _
                     "ASI Function Library:zcAsiSharedBase  GetFileName Method", _
                     Err.Description)
        End If

        Resume GetFileName_End

    End Function

    ''' <summary>
    ''' GetUserNameA reports a length that includes the terminating null, so one is subtracted: a
    ''' four-letter name sets lngBufferSize to 5 and Left keeps 4. If the call fails, for instance
    ''' because the name does not fit in 255 characters, the result is an empty string rather than
    ''' an error.
    ''' </summary>
    Public Function GetWinUserName() As String

        On Error GoTo GetWinUserName_Error


        Dim strBuffer As String
        Dim lngBufferSize As Integer

        strBuffer = Space(255)
        lngBufferSize = 255

        If TSB_API_GetWinUserName(strBuffer, lngBufferSize) Then

            GetWinUserName = Left(strBuffer, lngBufferSize - 1)

        Else

            GetWinUserName = ""

        End If


GetWinUserName_End:
        Exit Function

GetWinUserName_Error:

        Err.Raise(Err.Number, _
                 "ASI Function Library:zcAsiSharedBase  GetWinUserName Method", _
                 Err.Description)

        Resume GetWinUserName_End

    End Function

    ''' <summary>
    ''' Blocks the calling thread in whole-second sleeps and tests the deadline only after each one.
    ''' The wait therefore rounds up to whole seconds and lasts at least one second, even for 0 or a
    ''' negative count, and the UI thread processes no messages meanwhile.
    ''' </summary>
    Public Sub WaitSecondsEx(ByVal intSeconds As Short)

        Dim dtmEndTime As Date

        On Error GoTo WaitSecondsEx_Error

        dtmEndTime = DateAdd(Microsoft.VisualBasic.DateInterval.Second, intSeconds, Now)

        Do
            Sleep((1000))
        Loop Until (Now >= dtmEndTime)

WaitSecondsEx_End:
        Exit Sub

WaitSecondsEx_Error:
        Err.Raise(Err.Number, _
                 "ASI Function Library:zcAsiSharedBase  WaitSecondsEx Method", _
                 Err.Description)

        Resume WaitSecondsEx_End

    End Sub

    ''' <summary>
    ''' Spins on DoEvents until the deadline, so the UI keeps repainting and handling input at the
    ''' cost of a busy CPU loop; event handlers may run re-entrantly during the wait. For 0 or a
    ''' negative count it returns after one DoEvents pass.
    ''' </summary>
    Public Sub WaitSeconds(ByVal intSeconds As Short)

        Dim dtmEndTime As Date

        On Error GoTo WaitSeconds_Error

        dtmEndTime = DateAdd(Microsoft.VisualBasic.DateInterval.Second, intSeconds, Now)

        Do
            System.Windows.Forms.Application.DoEvents()
        Loop Until (Now >= dtmEndTime)

WaitSeconds_End:
        Exit Sub

WaitSeconds_Error:
        Err.Raise(Err.Number, _
                 "ASI Function Library:zcAsiSharedBase  WaitSeconds Method", _
                 Err.Description)

        Resume WaitSeconds_End

    End Sub

    Public Function FileExists(ByVal argStrFileName As String) As Boolean

        Dim intLenOfName As Short

        'Disable on error for "Dir"
        On Error Resume Next

        ' If Dir raises, the assignment is skipped, the length stays 0 and the result is False.
        ' Under default attributes Dir also finds no folders and no hidden or system files, so
        ' those report False.
        intLenOfName = Len(Dir(argStrFileName))

        FileExists = Not Err.Number And (intLenOfName > 0)

    End Function

    Public Function DirExists(ByVal argStrDirName As String) As Boolean

        On Error GoTo DirExists_Error
        ' Appending \. and asking for directories makes Dir return . for an existing folder:
        ' C:\data becomes C:\data\., the length of 1 gives True, and a missing folder gives an
        ' empty result and False.
        DirExists = Len(Dir(argStrDirName & "\.", FileAttribute.Directory)) > 0

DirExists_End:
        Exit Function

DirExists_Error:
        Err.Raise(Err.Number, _
                 "ASI Function Library:zcAsiSharedBase  DirExists Method", _
                 Err.Description)

        Resume DirExists_End

    End Function

    Public Function LoadArray(ByRef argXArray As Object, Optional ByVal argDB As Object = Nothing, Optional ByVal argStrSQLString As String = "", Optional ByRef argDAORstToLoad As Recordset = Nothing) As Object

        LoadArray = Nothing

    End Function

    Public Function DLookup(ByVal argDatabase As Object, ByVal argStrFieldToReturn As String, ByVal argStrTableName As String, ByVal argStrWhereCriteria As String) As Object

        DLookup = Nothing

    End Function

    ''' <summary>
    ''' Parses a tag string of semicolon-separated entries, such as abc=12;def, and returns the
    ''' value for a three-character key. Only an entry's first three characters are compared,
    ''' case-insensitively, so abcd=5 also matches abc and returns 5. Invalid input returns DBNull,
    ''' a key with an empty value returns True as a flag, and a key that is never found lets the
    ''' string empty out and returns Nothing.
    ''' </summary>
    Public Function GetTagParm(ByVal argStrFullTagString As String, ByVal argStrKey As String) As Object

        On Error GoTo GetTagParm_Error

        Dim intLenOfTag As Short
        Dim intLenOfTagParam As Short
        Dim intReturn As Object
        Dim strScoped_strRightString As String

        intReturn = 9999

        If IsDBNull(argStrFullTagString) Or argStrFullTagString = "" Or Len(argStrFullTagString) < 3 Or argStrKey = "" Or Len(argStrKey) <> 3 Then

            GetTagParm = System.DBNull.Value
            Exit Function
        End If

        ' Only the outer ends are trimmed. Spaces after a semicolon stay, so in abc=1; def the
        ' second entry starts with a space and never matches def.
        strScoped_strRightString = RTrim(LTrim(argStrFullTagString))
        Do While intReturn <> 99

            If strScoped_strRightString = "" Then
                Return GetTagParm
            End If

            ' intLenOfTagParam marks where the current entry stops: the position of its semicolon,
            ' or one past the end for the last entry.
            intLenOfTagParam = InStr(1, strScoped_strRightString, ";", CompareMethod.Text)
            If intLenOfTagParam = 0 Then
                intLenOfTagParam = Len(strScoped_strRightString) + 1
            End If

            If Left(strScoped_strRightString, 3) = argStrKey Then

                ' The equals sign is searched only within the current entry, and the value starts
                ' just after it; without one the value starts at position 4, right after the key.
                ' For key abc in abc=12;def, the semicolon is at 7 and = at 4, so Mid takes 2
                ' characters from position 5 and gives 12.
                intLenOfTag = InStr(1, Left(strScoped_strRightString, intLenOfTagParam), "=", CompareMethod.Text)

                If intLenOfTag Then
                    intLenOfTag = intLenOfTag + 1
                Else
                    intLenOfTag = 4
                End If

                If InStr(1, strScoped_strRightString, ";", CompareMethod.Text) Then
                    GetTagParm = Mid(strScoped_strRightString, intLenOfTag, intLenOfTagParam - intLenOfTag)
                    If GetTagParm = "" Then GetTagParm = True
                    intReturn = 0
                    Return GetTagParm
                Else
                    GetTagParm = Mid(strScoped_strRightString, intLenOfTag, intLenOfTagParam - intLenOfTag)
                    If GetTagParm = "" Then GetTagParm = True
                    intReturn = 0
                    Return GetTagParm
                End If

            Else

                ' A non-matching entry is dropped together with its semicolon, so abc=12;def
                ' becomes def; for the last entry this leaves an empty string, and the next pass
                ' returns.
                strScoped_strRightString = Mid(strScoped_strRightString, intLenOfTagParam + 1)

            End If

        Loop

        intReturn = 0

GetTagParm_End:
        Exit Function

GetTagParm_Error:
        Err.Raise(Err.Number, _
                 "ASI Function Library:zcAsiSharedBase  GetTagParm Method", _
                 Err.Description)

        Resume GetTagParm_End

    End Function


    ''' <summary>
    ''' Reduces the argument to a root such as D:\ taken from its first letter, so D, D: and
    ''' D:\folder all query D:\. A UNC path raises error 1015, which the handler re-raises with this
    ''' method as the source. Recognised results map to constant names and anything else to Other.
    ''' </summary>
    Public Function GetDriveTypeEx(ByRef astrDriveLetter As String) As String

        Dim lngDiskType As Integer
        Dim strDriveString As String

        On Error GoTo GetDriveTypeEx_Error

        If Len(astrDriveLetter) = 1 Then
            strDriveString = astrDriveLetter & ":\"
        ElseIf Len(astrDriveLetter) > 1 Then
            If Left(astrDriveLetter, 2) = "\\" Then
                Err.Raise(1015, , "Can't determine drive type for UNC paths.")
            Else
                strDriveString = Left(astrDriveLetter, 1) & ":\"
            End If
        End If

        lngDiskType = GetDriveType(strDriveString)

        Select Case lngDiskType
            Case DRIVE_REMOVABLE
                GetDriveTypeEx = "DRIVE_REMOVABLE"
            Case DRIVE_FIXED
                GetDriveTypeEx = "DRIVE_FIXED"
            Case DRIVE_REMOTE
                GetDriveTypeEx = "DRIVE_REMOTE"
            Case DRIVE_CDROM
                GetDriveTypeEx = "DRIVE_CDROM"
            Case DRIVE_RAMDISK
                GetDriveTypeEx = "DRIVE_RAMDISK"
            Case asiDRIVE_NOT_IDENTIFIABLE
                GetDriveTypeEx = "asiDRIVE_NOT_IDENTIFIABLE"
            Case asiDRIVE_DOES_NOT_EXIST
                GetDriveTypeEx = "asiDRIVE_DOES_NOT_EXIST"
            Case Else
                'Multiple types can be returned (i.e. "This is a file based CDFS")
                GetDriveTypeEx = "Other"
        End Select

GetDriveTypeEx_End:
        Exit Function

GetDriveTypeEx_Error:
        Err.Raise(Err.Number, _
                 "ASI Function Library:zcAsiSharedBase GetDriveTypeEx", _
                 Err.Description)

        Resume GetDriveTypeEx_End

    End Function

    ''' <summary>
    ''' Opens the process with only synchronize access, which is enough to wait on it, then blocks
    ''' the calling thread without a timeout until the process exits; no messages are pumped
    ''' meanwhile. If OpenProcess returns 0, the call returns at once.
    ''' </summary>
    Public Sub WaitForAppTermination(ByRef llngProcessID As Object)

        Const SYNCHRONIZE As Integer = &H100000

        Dim Thread2Watch As Object

        Thread2Watch = OpenProcess(SYNCHRONIZE, 0, llngProcessID)

        If Thread2Watch <> 0 Then
            WaitForSingleObject(Thread2Watch, -1) 'INFINITE
            CloseHandle(Thread2Watch)
        End If

    End Sub

    ''' <summary>
    ''' Starts the command line as a new process and, on success, hands its handles to WaitForTerm,
    ''' so True is returned only after the process has exited. If the process cannot be created, it
    ''' returns False immediately.
    ''' </summary>
    Public Function LaunchAppAndWait(ByVal astrCommandLine As String) As Boolean

        Dim pinfo As PROCESS_INFORMATION
        Dim sinfo As STARTUPINFO
        Dim Result As Integer

        ' CreateProcess requires cb to hold the structure's size; the null strings and zero flags
        ' leave desktop, title and window placement at their defaults.
        sinfo.cb = Len(sinfo)
        sinfo.lpReserved = vbNullString
        sinfo.lpDesktop = vbNullString
        sinfo.lpTitle = vbNullString
        sinfo.dwFlags = 0

        Result = CreateProcessBynum( _
            vbNullString, _
            astrCommandLine, _
            0, _
            0, _
            True, _
            &H20, _
            0, _
            vbNullString, _
            sinfo, _
            pinfo)

        If Result Then

            WaitForTerm(pinfo)
            LaunchAppAndWait = True

        Else

            LaunchAppAndWait = False

        End If

    End Function

    ''' <summary>
    ''' Waits until the new process is idle for input and releases the thread handle, which is never
    ''' needed. It then polls the process with a zero timeout, pumping messages with DoEvents while
    ''' the result is 258, so the UI stays responsive but the loop spins the CPU. Both handles in
    ''' pinfo are closed by the time this returns.
    ''' </summary>
    Private Sub WaitForTerm(ByRef pinfo As PROCESS_INFORMATION)

        WaitForInputIdle(pinfo.hProcess, -1)
        CloseHandle(pinfo.hThread)

        Do While (WaitForSingleObject(pinfo.hProcess, 0) = 258)
            System.Windows.Forms.Application.DoEvents()

        Loop
        CloseHandle(pinfo.hProcess)

    End Sub

End Class
