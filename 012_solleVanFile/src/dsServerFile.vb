' Keeps a list of server systems loaded from an INI file or a saved ADO recordset file, and writes
' changes back to the INI file. ReadFile picks the file from its argument, the ServersFile
' registry value or a user prompt, and hands it to ReadINIFile or ReadDSSFile. Those fill the
' disconnected recordset mrecServersFileData, and BuildCollection turns its rows into dsiSystem
' objects in mCol, keyed by system name. The per-field setters change an object in mCol, copy it
' into the recordset with UpdateRecordSet and rewrite its INI section through SaveSystem. Any call
' that reaches the recordset needs an earlier ReadFile that loaded a file, because CreateRecSet,
' reached only through ReadINIFile or ReadDSSFile, is what creates it.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports ZalnoLin
Imports Zenvito.DigitalSENTRY


''' <summary>
''' Enumerating an instance, or indexing it through the default Item property, goes straight to
''' mCol. Callers therefore see dsiSystem objects, not recordset rows.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsServerFile_NET.dsServerFile")> _
Public Class dsServerFile
    Implements System.Collections.IEnumerable
    
    ''' <summary>
    ''' Written as INIFileVersion into the INIGlobal section of every file that CreateNewFile makes.
    ''' </summary>
    Private Const mSERVER_FILE_VERSION As String = "1.0.0"
    ''' <summary>
    ''' Includes the hive prefix because it is passed to dsSharedBase.GetSysParm. The writes in
    ''' ReadFile and ReadDSSFile pass the hive separately, together with mHKLM_SUB_KEY.
    ''' </summary>
    Private Const mDIGITALSENTRY_REGISTRY_PATH As String = "\HKEY_LOCAL_MACHINE\SOFTWARE\Zenvito Technologies, Inc.\DigitalSENTRY\"
    Private Const mHKLM_SUB_KEY As String = "SOFTWARE\Zenvito Technologies, Inc.\DigitalSENTRY\"
    
    ''' <summary>
    ''' ReadINIFile skips the section with this name, so its keys never become a system.
    ''' </summary>
    Private Const mINI_GLOBAL As String = "INIGlobal"
    Private Const mINI_CREATE_DATE As String = "FileCreated"
    Private Const mINI_FILE_VERSION As String = "INIFileVersion"
    'Used to find out if older file version uses old database design:
    Private Const mINI_MY_VERSION As String = "solleVanVersion"
    ''' <summary>
    ''' Used only as a recordset field name. In the INI file each system is a section named after
    ''' the system rather than a key.
    ''' </summary>
    Private Const mINI_SYSTEM_NAME = "SystemName"
    Private Const mINI_NETWORK_NAME = "NetworkName"
    Private Const mINI_AUTOCONNECT = "AutoConnect"
    ''' <summary>
    ''' The INI key is TCPIPAddress, but the matching recordset field is named "IPAddress", so the
    ''' two names must stay paired in ReadINIFile and SaveSystem.
    ''' </summary>
    Private Const mINI_TCP = "TCPIPAddress"
    Private Const mINI_REFRESH = "RefreshInterval"

    ''' <summary>
    ''' Created lazily by GetMyString and kept for the life of the object.
    ''' </summary>
    Dim mobjSTR As DSVBResources
    ''' <summary>
    ''' Client-side, disconnected recordset holding one row per system. It is replaced by
    ''' CreateRecSet on every file read, and it is the source BuildCollection rebuilds mCol from.
    ''' </summary>
    Dim mrecServersFileData As ADODB.recordset
    ''' <summary>
    ''' Keyed by SystemName, so Item and Remove accept either a name or a 1-based position.
    ''' </summary>
    Dim mCol As Collection

    ''' <summary>
    ''' The INI file SaveSystem writes to. ReadFile clears it, then sets it from the chosen file.
    ''' ReadDSSFile and DeleteSystem point it at a freshly created file.
    ''' </summary>
    Dim msINIFileName As String
    Dim msDSSName As String
    Dim msDateFileCreated As String
    Dim msServersFileVersion As String

    ''' <summary>
    ''' Removes the row, rebuilds mCol, then deletes the INI file and writes it again from scratch.
    ''' Doing it this way drops the system's section without a section-delete call. CreateNewFile
    ''' receives a name here, so no dialog opens and only the INIGlobal header is written before
    ''' each remaining system is saved.
    ''' </summary>
    Public Sub DeleteSystem(ByRef SystemName As String)

        'If reading a .dss maybe something wrote will be deleted deleted and the collection being deleted from is not the same
        'one to be deleting from.  Need to make my own to look at.
        'Maybe this will be enough


        Dim FileUtility As cFileUtil
        Dim dsiAnotherSystem As dsiSystem
        If SystemExists(SystemName) Then

            mrecServersFileData.MoveFirst()
            ' Find starts from the current row, which is why MoveFirst comes first. The name test
            ' below confirms the row Find stopped on really is the one to delete.
            mrecServersFileData.Find("SystemName='" & FixQuotes(SystemName) & "'", , ADODB.SearchDirectionEnum.adSearchForward)
            If mrecServersFileData.Fields(mINI_SYSTEM_NAME).Value = SystemName Then
                mrecServersFileData.Delete(ADODB.AffectEnum.adAffectCurrent)
                ' UpdateBatch commits the pending delete in the client recordset before
                ' BuildCollection reads the rows again.
                mrecServersFileData.UpdateBatch(ADODB.AffectEnum.adAffectAll)
                BuildCollection()
                FileUtility = New cFileUtil
                FileUtility.KillFile(msINIFileName)
                FileUtility = Nothing
                ' CreateNewFile returns the same name it was given, so msINIFileName keeps
                ' pointing at the recreated file.
                msINIFileName = CreateNewFile(msINIFileName)
                For Each dsiAnotherSystem In mCol
                    SaveSystem(dsiAnotherSystem.SystemName)
                Next
                dsiAnotherSystem = Nothing

            End If


        End If

    End Sub

    ''' <summary>
    ''' Every setter below follows the same pattern: look the system up in mCol, set one property,
    ''' then push it to the recordset and the INI file. A missing name makes mCol.Item raise, which
    ''' lands on Err_Error and exits quietly.
    ''' </summary>
    Public Sub NetworkName(ByVal SystemName As String, ByVal NetworkName As String)
        'Can set these properties will not save till next ReadFile or AddSystem.
        On Error GoTo Err_Error
        Dim dsiTheSystem As dsiSystem
        dsiTheSystem = mCol.Item(SystemName)

        ' From here on, errors raised by the property assignment and by UpdateRecordSet both end
        ' at Err_Property and are swallowed.
        On Error GoTo Err_Property
        dsiTheSystem.NetworkName = NetworkName
        dsiTheSystem = Nothing
        UpdateRecordSet(SystemName)
        Exit Sub
Err_Error:    'Don't need to do anything because this just means the system doesn't exist.
        Exit Sub
Err_Property: 'Bad Property Value
        'This most likely is called by NetworkBrowse.  Nothing was selected.
        Exit Sub

    End Sub

    Public Sub RefreshInterval(ByVal SystemName As String, ByVal RefreshInterval As Short)
        'Can set these properties will not save till next ReadFile or AddSystem.
        On Error GoTo Err_Error
        Dim dsiTheSystem As dsiSystem
        dsiTheSystem = mCol.Item(SystemName)

        On Error GoTo Err_Property
        dsiTheSystem.RefreshInterval = RefreshInterval
        dsiTheSystem = Nothing
        UpdateRecordSet(SystemName)
        Exit Sub
Err_Error:    'Don't need to do anything because this just means the system doesn't exist.
        Exit Sub
Err_Property: 'Bad Property Value
        'This most likely is called by NetworkBrowse.  Nothing was selected.
        Exit Sub

    End Sub

    Public Sub AutoConnect(ByVal SystemName As String, ByVal AutoConnect As Boolean)
        'Can set these properties will not save till next ReadFile or AddSystem.
        On Error GoTo Err_Error
        Dim dsiTheSystem As dsiSystem
        dsiTheSystem = mCol.Item(SystemName)

        On Error GoTo Err_Property
        dsiTheSystem.AutoConnect = AutoConnect
        dsiTheSystem = Nothing
        UpdateRecordSet(SystemName)
        Exit Sub
Err_Error:    'Don't need to do anything because this just means the system doesn't exist.
        Exit Sub
Err_Property: 'Bad Property Value
        Exit Sub

    End Sub

    ''' <summary>
    ''' The address is read back after it is set. If the dsiSystem setter ignored or altered the
    ''' value, the two differ and nothing is written to the recordset or the file.
    ''' </summary>
    Public Sub TCPIPAddress(ByVal SystemName As String, ByVal TCPIPAddress As String)
        'Can set these properties will not save till next ReadFile or AddSystem.
        On Error GoTo Err_Error
        Dim dsiTheSystem As dsiSystem
        Dim bMoveWorked As Boolean
        dsiTheSystem = mCol.Item(SystemName)

        On Error GoTo Err_Property
        dsiTheSystem.TCPIPAddress = TCPIPAddress
        bMoveWorked = (dsiTheSystem.TCPIPAddress = TCPIPAddress)
        dsiTheSystem = Nothing
        If bMoveWorked Then
            UpdateRecordSet(SystemName)
        End If
        Exit Sub
Err_Error:    'Don't need to do anything because this just means the system doesn't exist.
        Exit Sub
Err_Property: 'Bad Property Value
        Exit Sub
    End Sub

    ''' <summary>
    ''' The password reaches the recordset only. SaveSystem writes no Password key, and ReadINIFile
    ''' takes credentials from its caller, not from the file.
    ''' </summary>
    Public Sub Password(ByVal SystemName As String, ByVal Password As String)
        'Can set these properties will not save till next ReadFile or AddSystem.
        On Error GoTo Err_Error
        Dim dsiTheSystem As dsiSystem
        dsiTheSystem = mCol.Item(SystemName)

        On Error GoTo Err_Property
        dsiTheSystem.Password = Password
        dsiTheSystem = Nothing
        UpdateRecordSet(SystemName)
        Exit Sub
Err_Error:    'Don't need to do anything because this just means the system doesn't exist.
        Exit Sub
Err_Property: 'Bad Property Value
        Exit Sub

    End Sub

    Public Sub UserId(ByVal SystemName As String, ByVal UserId As String)
        'Can set these properties will not save till next ReadFile or AddSystem.
        On Error GoTo Err_Error
        Dim dsiTheSystem As dsiSystem
        dsiTheSystem = mCol.Item(SystemName)

        On Error GoTo Err_Property
        dsiTheSystem.UserId = UserId
        dsiTheSystem = Nothing
        UpdateRecordSet(SystemName)
        Exit Sub
Err_Error:    'Don't need to do anything because this just means the system doesn't exist.
        Exit Sub
Err_Property: 'Bad Property Value
        Exit Sub

    End Sub

    ''' <summary>
    ''' Copies all six editable fields from the object in mCol into the matching row, not only the
    ''' one that changed. It then rewrites that system's INI section, so a setter's change reaches
    ''' the file at once. The system must already be in mCol, otherwise the lookup raises to the
    ''' caller.
    ''' </summary>
    Private Sub UpdateRecordSet(ByRef SystemName As String)
        Dim dsiTheSystem As dsiSystem
        dsiTheSystem = mCol.Item(SystemName)


        mrecServersFileData.MoveFirst()
        mrecServersFileData.Find("SystemName='" & FixQuotes(SystemName) & "'")
        If mrecServersFileData.Fields(mINI_SYSTEM_NAME).Value = SystemName Then
            mrecServersFileData.Fields(mINI_AUTOCONNECT).Value = dsiTheSystem.AutoConnect
            mrecServersFileData.Fields(mINI_NETWORK_NAME).Value = dsiTheSystem.NetworkName
            mrecServersFileData.Fields("Password").Value = dsiTheSystem.Password
            mrecServersFileData.Fields(mINI_REFRESH).Value = dsiTheSystem.RefreshInterval
            mrecServersFileData.Fields("IPAddress").Value = dsiTheSystem.TCPIPAddress
            mrecServersFileData.Fields("UserID").Value = dsiTheSystem.UserID
            ' Update commits only the current row in the client recordset. Nothing is sent to a
            ' data source, since the recordset has no connection.
            mrecServersFileData.Update()
        End If
        
        ' Save to file
        Call SaveSystem(SystemName)
        dsiTheSystem = Nothing

    End Sub

    ''' <summary>
    ''' Shows a standard Open dialog starting in FilePath with the default file name filled in. It
    ''' returns the picked path on OK or Yes, and an empty string on any other result, which
    ''' ReadFile treats as a cancel.
    ''' </summary>
    Private Function LocateFile(ByRef FilePath As String) As String

        Dim FileUtility As New cFileUtil
        Dim CommonDialog As New dsCommonDialog
        Dim OpenDialog As New System.Windows.Forms.OpenFileDialog
        Dim Str As New DSVBResources
        Dim bFirstTime As Boolean = True
        Dim iReturn As Windows.Forms.DialogResult
        Dim sTemp As String = ""

        OpenDialog.DefaultExt = "ini"
        OpenDialog.Title = Str.GetString("Locate Server List File.")
        OpenDialog.InitialDirectory = FilePath
        OpenDialog.FileName = "SolleVan.INI"
        iReturn = OpenDialog.ShowDialog
        sTemp = OpenDialog.FileName
        If iReturn = Windows.Forms.DialogResult.OK Or iReturn = Windows.Forms.DialogResult.Yes Then

        Else
            Return ""

        End If

        OpenDialog = Nothing
        Str = Nothing
        CommonDialog = Nothing
        FileUtility = Nothing

        Return sTemp

    End Function

    ''' <summary>
    ''' With an empty INIFileName the user picks a file in a save dialog. The dialog repeats until a
    ''' new name is chosen or overwriting is confirmed. CancelError makes Cancel raise, and
    ''' Err_Error re-raises it to the caller. With a name given, any existing file of that name is
    ''' deleted without asking. Either way the file gets an INIGlobal section with FileCreated,
    ''' INIFileVersion and solleVanVersion.
    ''' </summary>
    Private Function CreateNewFile(ByRef INIFileName As String, Optional ByRef sPath As String = "") As String

        Dim bFirstTime As Boolean
        Dim FileUtility As New cFileUtil
        Dim CommonDialog As New dsCommonDialog
        ' sDateTime and sVersion are declared as Object, because only the last name in a Dim list
        ' gets the As String type.
        Dim sDateTime, sVersion, sMyVersion As String
        Dim sFileName As String
        Dim ReadINI As New dsIniFile
        Dim sIgnoreErrors As String = ""
        Dim sMessage As String

        If INIFileName = "" Then
            bFirstTime = True
        Else
            bFirstTime = False
            ' The file is deleted first so the new file starts with only the INIGlobal header and
            ' whatever SaveSystem writes afterwards.
            If FileUtility.FileExists(INIFileName) Then
                FileUtility.KillFile(INIFileName)
            End If
            sFileName = INIFileName
        End If
        On Error GoTo Err_Error
        Do While bFirstTime
            With CommonDialog
                .CancelError = True
                .DialogTitle = GetMyString("Save Servers File.", "Save Servers File.")
                .Filter_Renamed = "DigitalSENTRY Servers INI (*.ini)|*.ini|All Files (*.*)|*.*"
                If Not sPath = "" Then
                    ' The default name has no extension. DefaultExt below adds INI when the user
                    ' does not type one.
                    .FileName = sPath & "\" & "SolleVan"

                Else

                    .FileName = My.Application.Info.DirectoryPath & "\" & "SolleVan"

                End If

                .DefaultExt = "INI"
                .ShowSave()
                sFileName = .FileName
            End With

            If FileUtility.FileExists(sFileName) Then
                sMessage = GetMyString("File already exists. Do you want to overwrite?", "File already exists. Do you want to overwrite?")
                ' Answering No leaves bFirstTime set, so the save dialog opens again.
                If MsgBox(sMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, GetMyString("Overwrite existing file?", "Overwrite existing file?")) = MsgBoxResult.Yes Then
                    'Delete the file and create a new one.
                    bFirstTime = False
                    FileUtility.KillFile(sFileName)
                End If

            Else

                'No problem with creating the file the first time.
                bFirstTime = False

            End If
        Loop


        'File was selected create a new one with the fields.


        sDateTime = VB6.Format(Now, "mm/dd/yyyy hh:mm:ss")
        sVersion = mSERVER_FILE_VERSION
        sMyVersion = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

        ' A True return is treated as a failed write. The resulting text is gathered in
        ' sIgnoreErrors but does not stop the file being returned.
        If ReadINI.WriteStringValue(sFileName, mINI_GLOBAL, mINI_CREATE_DATE, sDateTime) Then
            sIgnoreErrors = "Error writing FileCreated to " & sFileName
        End If
        If ReadINI.WriteStringValue(sFileName, mINI_GLOBAL, mINI_FILE_VERSION, sVersion) Then
            If Not sIgnoreErrors = "" Then
                sIgnoreErrors = sIgnoreErrors & VB.vbCrLf
            End If
            sIgnoreErrors = sIgnoreErrors & "Error writing INIFileVersion to " & sFileName
        End If
        If ReadINI.WriteStringValue(sFileName, mINI_GLOBAL, mINI_MY_VERSION, sMyVersion) Then
            If Not sIgnoreErrors = "" Then
                sIgnoreErrors = sIgnoreErrors & VB.vbCrLf
            End If
            sIgnoreErrors = sIgnoreErrors & "Error writing solleVanVersion to " & sFileName
        End If

        CreateNewFile = sFileName

        CommonDialog = Nothing
        FileUtility = Nothing
        ReadINI = Nothing


        Exit Function

Err_Error:

        'There was a problem
        CreateNewFile = ""

        CommonDialog = Nothing
        FileUtility = Nothing
        ReadINI = Nothing

        ' Re-raising lets a Cancel in the save dialog stop the caller. ReadFile has no handler of
        ' its own, so the error reaches ReadFile's caller.
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Function

    ''' <summary>
    ''' Nothing happens if the name is already present or IPAddressIsValid rejects the address, and
    ''' neither case raises or reports. The new row is then committed, mCol is rebuilt so the new
    ''' object exists before SaveSystem looks it up, and its INI section is written.
    ''' </summary>
    Public Sub AddSystem(ByVal SystemName As String, ByVal AutoConnect As Boolean, ByVal NetworkName As String, ByVal RefreshInterval As Short, ByVal TCPIPAddress As String, ByVal UserId As String, ByVal Password As String)
        'Add a system
        If SystemExists(SystemName) Then
            'Don't Add. trying to add will cause an exception.

        Else
            If IPAddressIsValid(TCPIPAddress) Then

                With mrecServersFileData
                    ' Requires a loaded recordset. Before any ReadFile has loaded a file,
                    ' mrecServersFileData is Nothing and AddNew raises.
                    .AddNew()
                    .Fields(mINI_SYSTEM_NAME).Value = SystemName
                    .Fields(mINI_AUTOCONNECT).Value = AutoConnect
                    .Fields(mINI_NETWORK_NAME).Value = NetworkName
                    .Fields(mINI_REFRESH).Value = RefreshInterval
                    .Fields("IPAddress").Value = TCPIPAddress
                    .Fields("UserId").Value = UserId
                    .Fields("Password").Value = Password
                    .Update()
                End With
                ' -- Save the collection
                BuildCollection()

                ' Save to file
                Call SaveSystem(SystemName)

            Else
                'bad Address

            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes four keys into the section named after the system: NetworkName, AutoConnect,
    ''' TCPIPAddress and RefreshInterval. UserId and Password are not written. Any error, including
    ''' a name missing from mCol, skips the rest and exits silently.
    ''' </summary>
    Private Sub SaveSystem(ByRef SystemName As String)

        On Error GoTo Err_Init
        Dim ReadINI As dsIniFile
        Dim dsiAnotherSystem As dsiSystem
        dsiAnotherSystem = mCol.Item(SystemName)

        On Error GoTo Err_Error
        ReadINI = New dsIniFile()
        Dim sMessage As String = ""

        If ReadINI.WriteStringValue(msINIFileName, SystemName, mINI_NETWORK_NAME, CStr(dsiAnotherSystem.NetworkName)) Then
            sMessage = "Unable to write: NetworkName To " & msINIFileName
        End If
        ' CStr of a Boolean gives "True" or "False", which ReadINIFile accepts again when it reads
        ' the value back.
        If ReadINI.WriteStringValue(msINIFileName, SystemName, mINI_AUTOCONNECT, CStr(dsiAnotherSystem.AutoConnect)) Then
            If Not sMessage = "" Then
                sMessage = sMessage & VB.vbCrLf
            End If
            sMessage = sMessage & "Unable to write: AutoConnect To " & msINIFileName
        End If
        If ReadINI.WriteStringValue(msINIFileName, SystemName, mINI_TCP, CStr(dsiAnotherSystem.TCPIPAddress)) Then
            If Not sMessage = "" Then
                sMessage = sMessage & VB.vbCrLf
            End If
            sMessage = sMessage & "Unable to write: TCPIPAddress To " & msINIFileName
        End If
        If ReadINI.WriteStringValue(msINIFileName, SystemName, mINI_REFRESH, CStr(dsiAnotherSystem.RefreshInterval)) Then
            If Not sMessage = "" Then
                sMessage = sMessage & VB.vbCrLf
            End If
            sMessage = sMessage & "Unable to write: RefreshInterval To " & msINIFileName
        End If
        If Not sMessage = "" Then
        End If

Exit_Proc:

        ReadINI = Nothing
        dsiAnotherSystem = Nothing
        Exit Sub

Err_Init:
        GoTo Exit_Proc

Err_Error:
        GoTo Exit_Proc

    End Sub

    ''' <summary>
    ''' Resolves which file to load, optionally asks the user to locate or create one, records a
    ''' prompted choice in the registry, and loads the file by its extension. If the user cancels
    ''' the locate dialog, the method returns before anything is loaded, leaving mCol and the
    ''' recordset as they were.
    ''' </summary>
    Public Sub ReadFile(ByVal ServersFileName As String, ByVal PromptUser As Boolean, ByVal UserId As String, ByVal Password As String, ByVal PromptPath As String)
        Dim bPrompt As Boolean
        Dim msg, sNewFileName As String
        Dim iRecordCount As Short
        Dim Reg As dsRegistry
        Dim SharedBase As dsSharedBase
        Dim objSTR As DSVBResources
        Dim PromptedForFile As Boolean
        Dim FileUtility As New cFileUtil

        '2001:0206 - If the name of the file is blank set it to the default name.
        ServersFileName = Trim(ServersFileName)
        PromptedForFile = False
        ' With no name given, the registry value is used. Its default is the application folder,
        ' so getting that folder back means no file was ever recorded.
        If ServersFileName = "" Then
            'Try just looking in the registry.
            SharedBase = New dsSharedBase
            ServersFileName = SharedBase.GetSysParm(mDIGITALSENTRY_REGISTRY_PATH, "ServersFile", My.Application.Info.DirectoryPath)
            If ServersFileName = My.Application.Info.DirectoryPath Or Trim(ServersFileName) = "" Then
                '2005:0608 - Don't prompt again.
                bPrompt = PromptUser
                If Not PromptUser Then
                End If
            Else
                If Not FileUtility.FileExists(ServersFileName) Then
                    '2005:0608 - Don't prompt again.
                    bPrompt = PromptUser
                Else
                    bPrompt = False
                End If
            End If
            '2001:0206 - If the default file does not exist set it blank.
        Else
            If Not FileUtility.FileExists(ServersFileName) Then
                '2005:0608 - Don't prompt again.
                bPrompt = PromptUser
                If Not PromptUser Then
                End If
            Else
                bPrompt = False
            End If
        End If
        ' Both names are cleared before the choice, so a name from an earlier read never survives
        ' into this one.
        msDSSName = ""
        msINIFileName = ""

        If bPrompt Then
            PromptedForFile = True
            If objSTR Is Nothing Then
                objSTR = New DSVBResources
            End If

            msg = objSTR.GetString("The Servers List file could not be found.") & vbCrLf
            msg = msg & objSTR.GetString("Would you like to locate the file?") & vbCrLf
            ' The literal text is the fallback used when the resource lookup comes back blank.
            If Trim(objSTR.GetString("Clicking No will create a new file")) = "" Then
                msg = msg & "(Clicking No will create a new file)" & vbCrLf
            Else
                msg = msg & "(" & objSTR.GetString("Clicking No will create a new file") & ")" & vbCrLf
            End If
            ' iRecordCount is reused here to hold the message box result.
            iRecordCount = MsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, objSTR.GetString("File Not Found."))
            If iRecordCount = MsgBoxResult.Yes Then

                sNewFileName = ""
                sNewFileName = LocateFile(PromptPath)
                If sNewFileName = "" Then
                    'The user canceled, ignore the request.
                    msg = objSTR.GetString("The Servers List file could not be found.") & vbCrLf & "Canceled by the user"
                    MsgBox(msg, MsgBoxStyle.Exclamation, "Canceled")
                    GoTo Exit_Proc
                Else
                    ServersFileName = sNewFileName
                End If

            ElseIf iRecordCount = MsgBoxResult.No Then

                'Create a new file.
                ServersFileName = CreateNewFile("", Trim(PromptPath))

            End If

        End If

        ' Only the last three characters decide the format, with case ignored. "C:\Data\List.DSS"
        ' goes to the DSS branch. A name ending in anything else sets neither field, and nothing
        ' is loaded.
        If LCase(Right(ServersFileName, 3)) = "ini" Then

            msINIFileName = ServersFileName

        ElseIf LCase(Right(ServersFileName, 3)) = "dss" Then

            msDSSName = ServersFileName

        End If

        ' The registry is written only after a prompt, so a file found without asking never
        ' changes the stored path.
        If PromptedForFile Then
            Reg = New dsRegistry()
            If Not msINIFileName = "" Then
                Reg.SetRegistryValue("HKEY_LOCAL_MACHINE", mHKLM_SUB_KEY, "ServersFile", msINIFileName, "string")
            ElseIf Not msDSSName = "" Then
                Reg.SetRegistryValue("HKEY_LOCAL_MACHINE", mHKLM_SUB_KEY, "ServersFile", msDSSName, "string")
            End If
            Reg = Nothing
        End If

        If Not msINIFileName = "" Then
            'Open the files.
            ReadINIFile(UserId, Password)

        ElseIf Not msDSSName = "" Then

            ReadDSSFile(UserId, Password)

        End If

        If Not objSTR Is Nothing Then
            objSTR = Nothing
        End If

        If Not SharedBase Is Nothing Then
            SharedBase = Nothing
        End If

        If Not Reg Is Nothing Then
            Reg = Nothing
        End If

        If Not FileUtility Is Nothing Then
            FileUtility = Nothing
        End If

Exit_Proc:


    End Sub

    ''' <summary>
    ''' Rows are visited in SystemName order, because CreateRecSet sorts the recordset that way.
    ''' SystemID is a 1-based counter over the added rows. A repeated name is skipped because
    ''' SystemExists already finds the first one in the new mCol. For example, rows B, A, A give A
    ''' with ID 1 and B with ID 2.
    ''' </summary>
    Private Sub BuildCollection()
        Dim dsiTheSystem As dsiSystem
        Dim iCount As Short


        mCol = New Collection


        'Load the configuration into the collection.
        On Error GoTo Err_ADODone
        ' On an empty recordset MoveLast raises. Err_ADODone then exits with mCol empty.
        mrecServersFileData.MoveLast()
        mrecServersFileData.MoveFirst()

        On Error GoTo Err_Error
        iCount = 0
        Do While Not mrecServersFileData.EOF
            ' Any error inside the loop jumps to Err_Error and ends the build, keeping only the
            ' objects added so far.
            If Not SystemExists(mrecServersFileData.Fields(mINI_SYSTEM_NAME).Value) Then
                iCount = iCount + 1
                dsiTheSystem = New dsiSystem()
                With dsiTheSystem
                    .SystemID = iCount
                    .SystemName = mrecServersFileData.Fields(mINI_SYSTEM_NAME).Value
                    .AutoConnect = mrecServersFileData.Fields(mINI_AUTOCONNECT).Value
                    .NetworkName = mrecServersFileData.Fields(mINI_NETWORK_NAME).Value
                    .RefreshInterval = mrecServersFileData.Fields(mINI_REFRESH).Value
                    .TCPIPAddress = mrecServersFileData.Fields("IPAddress").Value
                    .UserId = mrecServersFileData.Fields("UserId").Value
                    .Password = mrecServersFileData.Fields("Password").Value
                End With
                mCol.Add(dsiTheSystem, dsiTheSystem.SystemName)
                dsiTheSystem = Nothing
            End If
            mrecServersFileData.MoveNext()
        Loop
        Exit Sub

Err_ADODone:
        Exit Sub

Err_Error:


    End Sub


    ''' <summary>
    ''' Turns every INI section other than INIGlobal into one row. The UserId and Password given by
    ''' the caller are stored on every row, since the file holds neither.
    ''' </summary>
    Private Sub ReadINIFile(ByRef UserId As String, ByRef Password As String)
        Dim sIniSections As Object
        Dim sData, sSectionName As String
        Dim stemp As String
        Dim ReadINI As New dsIniFile
        Dim lReturnCode As Short
        Dim bOk As Boolean

        bOk = False

        mCol = New Collection
        CreateRecSet()

        sData = ""
        If ReadINI.GetSectionNames(msINIFileName) Then
            sData = ReadINI.AllSections
        End If

        If Not sData = "" Then
            ' GetSectionNames returns all names in one string separated by null characters, so
            ' Split yields one array entry per section.
            sIniSections = Split(sData, vbNullChar)

            For lReturnCode = LBound(sIniSections) To UBound(sIniSections)
                If sIniSections(lReturnCode) <> mINI_GLOBAL Then

                    sSectionName = sIniSections(lReturnCode)
                    bOk = True

                    With mrecServersFileData

                        .AddNew()
                        .Fields(mINI_SYSTEM_NAME).Value = sSectionName


                        stemp = ReadINI.GetStringValue(msINIFileName, sSectionName, mINI_AUTOCONNECT)
                        ' Numeric text goes through CBool, so "0" gives False and "1" gives True.
                        ' "true" or "false" in any case is also accepted. Any other text, such as
                        ' "yes" or an empty value, becomes False.
                        If IsNumeric(stemp) Then
                            .Fields(mINI_AUTOCONNECT).Value = CBool(stemp)
                        Else
                            If LCase(Trim(stemp)) = "true" Or LCase(Trim(stemp)) = "false" Then
                                .Fields(mINI_AUTOCONNECT).Value = CBool(stemp)
                            Else
                                .Fields(mINI_AUTOCONNECT).Value = False
                            End If
                        End If
                        .Fields(mINI_NETWORK_NAME).Value = ReadINI.GetStringValue(msINIFileName, sSectionName, mINI_NETWORK_NAME)


                        stemp = ReadINI.GetStringValue(msINIFileName, sSectionName, mINI_REFRESH)
                        ' A non-numeric interval falls back to 20. Numeric text is rounded by
                        ' CShort, so "3.6" gives 4. A value beyond the Short range, such as
                        ' "40000", makes CShort raise, and with no handler here the error reaches
                        ' ReadFile's caller.
                        If IsNumeric(stemp) Then
                            .Fields(mINI_REFRESH).Value = CShort(stemp)
                        Else
                            .Fields(mINI_REFRESH).Value = 20
                        End If


                        stemp = ReadINI.GetStringValue(msINIFileName, sSectionName, mINI_TCP)
                        .Fields("IPAddress").Value = stemp

                        '2006:0323 - Not reading TCP/IP password from file.
                        .Fields("UserId").Value = UserId
                        .Fields("Password").Value = Password

                        .Update()

                    End With

                End If
            Next lReturnCode

            'Load the configuration into the collection.
            If bOk Then
                ' BuildCollection runs only when at least one system section was read. A file
                ' holding only INIGlobal leaves mCol as the empty collection created above.
                BuildCollection()
            End If
        End If

        ReadINI = Nothing

    End Sub

    ''' <summary>
    ''' Opens msDSSName as a saved ADO recordset and copies four fields per row. RefreshInterval is
    ''' set to 20, and UserId and Password come from the caller. The list is then written out as an
    ''' INI file next to it, and the registry points to that INI file. That way the next ReadFile
    ''' with no name loads the INI file instead of the DSS file.
    ''' </summary>
    Private Sub ReadDSSFile(ByRef UserId As String, ByRef Password As String)
        Dim rstdss As New ADODB.Recordset
        Dim Reg As dsRegistry
        Dim dsiTheSystem As dsiSystem
        Dim sNewIniFileName As String
        mCol = New Collection

        'Open the file.
        With rstdss
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .LockType = ADODB.LockTypeEnum.adLockBatchOptimistic
            .Open(msDSSName)
        End With

        If Not mrecServersFileData Is Nothing Then
            mrecServersFileData = Nothing
        End If

        CreateRecSet()


        Do While Not rstdss.EOF
            mrecServersFileData.AddNew()
            mrecServersFileData.Fields(mINI_AUTOCONNECT).Value = rstdss.Fields(mINI_AUTOCONNECT).Value
            mrecServersFileData.Fields(mINI_NETWORK_NAME).Value = rstdss.Fields(mINI_NETWORK_NAME).Value
            mrecServersFileData.Fields(mINI_SYSTEM_NAME).Value = rstdss.Fields(mINI_SYSTEM_NAME).Value
            mrecServersFileData.Fields("IPAddress").Value = rstdss.Fields("IPAddress").Value

            mrecServersFileData.Fields(mINI_REFRESH).Value = 20
            mrecServersFileData.Fields("UserId").Value = UserId
            mrecServersFileData.Fields("Password").Value = Password

            mrecServersFileData.Update()
            rstdss.MoveNext()
        Loop

        ' The moves are skipped when the file held no rows, since MoveLast on an empty recordset
        ' raises.
        If Not (mrecServersFileData.BOF And mrecServersFileData.EOF) Then
            mrecServersFileData.MoveLast()
            mrecServersFileData.MoveFirst()
        End If

        'Load the configuration into the collection.
        BuildCollection()


        If Not rstdss Is Nothing Then
            rstdss.Close()
            rstdss = Nothing
        End If

        'Ok This is to convert the dss file to an INI file.
        'This is so that it can be updated, and to prove a point.
        sNewIniFileName = Mid(msDSSName, 1, Len(msDSSName) - 4)
        sNewIniFileName = sNewIniFileName & ".ini"
        Me.msINIFileName = Me.CreateNewFile(sNewIniFileName)
        For Each dsiTheSystem In mCol
            Me.SaveSystem(dsiTheSystem.SystemName)
        Next
        dsiTheSystem = Nothing

        Reg = New dsRegistry
        Reg.SetRegistryValue("HKEY_LOCAL_MACHINE", mHKLM_SUB_KEY, "ServersFile", msINIFileName, "string")
        Reg = Nothing

        Exit Sub
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsiSystem
        Get

            Item = mCol.Item(vntIndexKey)

        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

        GetEnumerator = mCol.GetEnumerator

    End Function

    ''' <summary>
    ''' Removes the entry from mCol only. The recordset row and the INI section remain, and the next
    ''' BuildCollection brings the system back.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As Object)

        mCol.Remove(vntIndexKey)

    End Sub

    ''' <summary>
    ''' Scans mCol comparing names with the = operator. If that finds nothing, CheckSystemExists
    ''' asks the collection by key, and Collection keys match without regard to case. A name
    ''' differing only in case can therefore still count as present.
    ''' </summary>
    Public Function SystemExists(ByRef SystemName As String) As Boolean
        'Try to get the System with SystemName from the collection.
        'If an error occurs then it is not in the collection.
        'Is SystemName in the collection.

        On Error GoTo Err_Error

        Dim bFound As Boolean
        Dim dsiTempSystem As dsiSystem
        bFound = False
        If mCol.Count > 0 Then
            For Each dsiTempSystem In mCol
                If dsiTempSystem.SystemName = SystemName Then
                    bFound = True
                    Exit For
                End If
            Next
            dsiTempSystem = Nothing
        End If
        If Not bFound Then
            bFound = CheckSystemExists(SystemName)
        End If

        SystemExists = bFound

Exit_Proc:

        Exit Function

Err_Error:
        SystemExists = False

    End Function

    Private Function CheckSystemExists(ByRef SystemName As String) As Boolean
        On Error GoTo Err_Error
        CheckSystemExists = mCol.Contains(SystemName)
Exit_Proc:

        Exit Function

Err_Error:
        CheckSystemExists = False

    End Function

    ''' <summary>
    ''' Builds an empty, connectionless, client-side recordset with the fields the readers fill.
    ''' Batch-optimistic locking allows the UpdateBatch in DeleteSystem. Any error is swallowed,
    ''' which would leave the field partly set up.
    ''' </summary>
    Private Sub CreateRecSet()


        On Error GoTo Err_Error

        mrecServersFileData = New ADODB.Recordset
        With mrecServersFileData
            .ActiveConnection = Nothing
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .LockType = ADODB.LockTypeEnum.adLockBatchOptimistic
            .Fields.Append(mINI_SYSTEM_NAME, ADODB.DataTypeEnum.adVarChar, 128)
            .Fields.Append("IPAddress", ADODB.DataTypeEnum.adVarChar, 15)
            .Fields.Append(mINI_AUTOCONNECT, ADODB.DataTypeEnum.adBoolean)
            .Fields.Append(mINI_REFRESH, ADODB.DataTypeEnum.adSmallInt)
            .Fields.Append(mINI_NETWORK_NAME, ADODB.DataTypeEnum.adVarChar, 128)
            .Fields.Append("UserId", ADODB.DataTypeEnum.adVarChar, 128)
            .Fields.Append("Password", ADODB.DataTypeEnum.adVarChar, 128)
            .Open()
            ' The sort is set after Open because it applies to the open recordset. It keeps rows
            ' ordered by system name as they are added, which fixes the order BuildCollection
            ' numbers them in.
            .Sort = mINI_SYSTEM_NAME
        End With

Exit_Proc:

        Exit Sub

Err_Error:
        GoTo Exit_Proc

    End Sub

    Private Sub Class_Initialize_Renamed()

        ' Starting with an empty collection lets Count, SystemExists and enumeration work before
        ' any file is read.
        mCol = New Collection

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()

        If Not mrecServersFileData Is Nothing Then
            mrecServersFileData = Nothing
        End If
        mobjSTR = Nothing
        mCol = Nothing

    End Sub

    ''' <summary>
    ''' Looks the key up in the resource strings and falls back to sDefault when the result is blank
    ''' or only spaces. For example, an empty lookup for "Save Servers File." returns the default
    ''' text unchanged.
    ''' </summary>
    Private Function GetMyString(ByRef sKey As String, ByRef sDefault As String) As String
        If mobjSTR Is Nothing Then
            mobjSTR = New DSVBResources
        End If

        Dim sValue As String
        sValue = mobjSTR.GetString(sKey)
        If Trim(sValue) = "" Then
            sValue = sDefault
        End If
        GetMyString = sValue
    End Function

End Class
