Imports ADODB

''' <summary>
''' The rights of one user on one system. Each right is a SQL Server database role of the same
''' name ("Live Video" for LiveVideo, "Admin User" for UserAdmin); RoleString holds the roles the
''' user has, separated by ";". GetMyRoles reads the user's roles through ConnectionInfo, and
''' SaveRoles adds the user to the roles set here and drops it from the others.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsUserRight_NET.dsUserRight")> _
Public Class dsUserRight

    Private Shared ReadOnly msRoleNames() As String = { _
        "Alarm Activity", _
        "Alarm Clearer", _
        "Analog Output User", _
        "Application Exit", _
        "Audio Default On", _
        "Audio Monitor", _
        "Change Colors", _
        "Change Password", _
        "Config Manager", _
        "Config Viewer", _
        "Critical Message", _
        "Database Admin", _
        "Delete Computer", _
        "Disable Error Monitor", _
        "Disable Event Monitor", _
        "Error Viewer", _
        "Event Viewer", _
        "Export User", _
        "Informational Message", _
        "Live Video", _
        "Manual Record", _
        "No Config", _
        "Point Status", _
        "Point Status Viewer", _
        "Print User", _
        "PTZ User", _
        "Recorded Video Viewer", _
        "Reports in Client", _
        "Tape Info", _
        "Tape Request", _
        "Admin User", _
        "Warning Message", _
        "Zone Admin"}

    Private mcolRoles As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
    Private mobjConnection As New clsMyConnection
    Private msUserName As String = ""
    Private msRoleMsg As String = ""
    Private msErrorExtended As String = ""

    Private Function HasRole(ByVal RoleName As String) As Boolean
        Dim bHas As Boolean
        HasRole = mcolRoles.TryGetValue(RoleName, bHas) AndAlso bHas
    End Function

    Public Property AlarmActivity() As Boolean
        Get
            AlarmActivity = HasRole("Alarm Activity")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Alarm Activity") = Value
        End Set
    End Property

    Public Property AlarmClearer() As Boolean
        Get
            AlarmClearer = HasRole("Alarm Clearer")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Alarm Clearer") = Value
        End Set
    End Property

    Public Property AnalogOutputUser() As Boolean
        Get
            AnalogOutputUser = HasRole("Analog Output User")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Analog Output User") = Value
        End Set
    End Property

    Public Property ApplicationExit() As Boolean
        Get
            ApplicationExit = HasRole("Application Exit")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Application Exit") = Value
        End Set
    End Property

    Public Property AudioDefaultOn() As Boolean
        Get
            AudioDefaultOn = HasRole("Audio Default On")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Audio Default On") = Value
        End Set
    End Property

    Public Property AudioMonitor() As Boolean
        Get
            AudioMonitor = HasRole("Audio Monitor")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Audio Monitor") = Value
        End Set
    End Property

    Public Property ChangeColors() As Boolean
        Get
            ChangeColors = HasRole("Change Colors")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Change Colors") = Value
        End Set
    End Property

    Public Property ChangePassword() As Boolean
        Get
            ChangePassword = HasRole("Change Password")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Change Password") = Value
        End Set
    End Property

    Public Property ConfigManager() As Boolean
        Get
            ConfigManager = HasRole("Config Manager")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Config Manager") = Value
        End Set
    End Property

    Public Property ConfigViewer() As Boolean
        Get
            ConfigViewer = HasRole("Config Viewer")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Config Viewer") = Value
        End Set
    End Property

    Public Property CriticalMessage() As Boolean
        Get
            CriticalMessage = HasRole("Critical Message")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Critical Message") = Value
        End Set
    End Property

    Public Property DatabaseAdmin() As Boolean
        Get
            DatabaseAdmin = HasRole("Database Admin")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Database Admin") = Value
        End Set
    End Property

    Public Property DeleteComputer() As Boolean
        Get
            DeleteComputer = HasRole("Delete Computer")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Delete Computer") = Value
        End Set
    End Property

    Public Property DisableErrorMonitor() As Boolean
        Get
            DisableErrorMonitor = HasRole("Disable Error Monitor")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Disable Error Monitor") = Value
        End Set
    End Property

    Public Property DisableEventMonitor() As Boolean
        Get
            DisableEventMonitor = HasRole("Disable Event Monitor")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Disable Event Monitor") = Value
        End Set
    End Property

    Public Property ErrorViewer() As Boolean
        Get
            ErrorViewer = HasRole("Error Viewer")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Error Viewer") = Value
        End Set
    End Property

    Public Property EventViewer() As Boolean
        Get
            EventViewer = HasRole("Event Viewer")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Event Viewer") = Value
        End Set
    End Property

    Public Property ExportUser() As Boolean
        Get
            ExportUser = HasRole("Export User")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Export User") = Value
        End Set
    End Property

    Public Property InformationalMessage() As Boolean
        Get
            InformationalMessage = HasRole("Informational Message")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Informational Message") = Value
        End Set
    End Property

    Public Property LiveVideo() As Boolean
        Get
            LiveVideo = HasRole("Live Video")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Live Video") = Value
        End Set
    End Property

    Public Property ManualRecord() As Boolean
        Get
            ManualRecord = HasRole("Manual Record")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Manual Record") = Value
        End Set
    End Property

    Public Property NoConfig() As Boolean
        Get
            NoConfig = HasRole("No Config")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("No Config") = Value
        End Set
    End Property

    Public Property PointStatus() As Boolean
        Get
            PointStatus = HasRole("Point Status")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Point Status") = Value
        End Set
    End Property

    Public Property PointStatusViewer() As Boolean
        Get
            PointStatusViewer = HasRole("Point Status Viewer")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Point Status Viewer") = Value
        End Set
    End Property

    Public Property PrintUser() As Boolean
        Get
            PrintUser = HasRole("Print User")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Print User") = Value
        End Set
    End Property

    Public Property PTZUser() As Boolean
        Get
            PTZUser = HasRole("PTZ User")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("PTZ User") = Value
        End Set
    End Property

    Public Property RecordedVideoViewer() As Boolean
        Get
            RecordedVideoViewer = HasRole("Recorded Video Viewer")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Recorded Video Viewer") = Value
        End Set
    End Property

    Public Property ReportsInClient() As Boolean
        Get
            ReportsInClient = HasRole("Reports in Client")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Reports in Client") = Value
        End Set
    End Property

    Public Property TapeInfo() As Boolean
        Get
            TapeInfo = HasRole("Tape Info")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Tape Info") = Value
        End Set
    End Property

    Public Property TapeRequest() As Boolean
        Get
            TapeRequest = HasRole("Tape Request")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Tape Request") = Value
        End Set
    End Property

    Public Property UserAdmin() As Boolean
        Get
            UserAdmin = HasRole("Admin User")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Admin User") = Value
        End Set
    End Property

    Public Property WarningMessage() As Boolean
        Get
            WarningMessage = HasRole("Warning Message")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Warning Message") = Value
        End Set
    End Property

    Public Property ZoneAdmin() As Boolean
        Get
            ZoneAdmin = HasRole("Zone Admin")
        End Get
        Set(ByVal Value As Boolean)
            mcolRoles("Zone Admin") = Value
        End Set
    End Property

    Public Property UserName() As String
        Get
            UserName = msUserName
        End Get
        Set(ByVal Value As String)
            msUserName = Value
        End Set
    End Property

    Public ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            ConnectionInfo = mobjConnection
        End Get
    End Property

    ''' <summary>
    ''' The message of the last role change that failed, or the role names that were not known.
    ''' </summary>
    Public ReadOnly Property RoleMsgString() As String
        Get
            RoleMsgString = msRoleMsg
        End Get
    End Property

    Public ReadOnly Property ErrorExtendedString() As String
        Get
            ErrorExtendedString = msErrorExtended
        End Get
    End Property

    ''' <summary>
    ''' Every role name, separated by ";".
    ''' </summary>
    Public ReadOnly Property AllRolesTextAsString() As String
        Get
            AllRolesTextAsString = Join(msRoleNames, ";")
        End Get
    End Property

    ''' <summary>
    ''' The roles the user has, e.g. "Live Video;Print User". Setting it gives the user exactly the
    ''' roles named (without case, spaces around names ignored); names that are no right are listed
    ''' in RoleMsgString.
    ''' </summary>
    Public Property RoleString() As String
        Get
            Dim sRoles As String = ""
            For Each sName As String In msRoleNames
                If HasRole(sName) Then
                    If sRoles <> "" Then sRoles = sRoles & ";"
                    sRoles = sRoles & sName
                End If
            Next
            RoleString = sRoles
        End Get
        Set(ByVal Value As String)
            Dim sUnknown As String = ""
            mcolRoles.Clear()
            For Each sPart As String In Split(Value & "", ";")
                Dim sName As String = GetRoleName(Trim(sPart))
                If Array.IndexOf(msRoleNames, sName) >= 0 Then
                    mcolRoles(sName) = True
                ElseIf sName <> "" Then
                    If sUnknown <> "" Then sUnknown = sUnknown & ";"
                    sUnknown = sUnknown & sName
                End If
            Next
            If sUnknown = "" Then
                msRoleMsg = ""
            Else
                msRoleMsg = "Unknown roles: " & sUnknown
            End If
        End Set
    End Property

    Private Function GetRoleName(ByVal Name As String) As String
        For Each sName As String In msRoleNames
            If String.Compare(sName, Name, StringComparison.OrdinalIgnoreCase) = 0 Then Return sName
        Next
        Return Name
    End Function

    ''' <summary>
    ''' Reads the database roles of UserName; the rights become exactly those roles. Returns False,
    ''' with the error in ErrorExtendedString, when the connection info is not valid or the roles
    ''' can't be read.
    ''' </summary>
    Public Function GetMyRoles() As Boolean
        Dim rsRoles As ADODB.Recordset

        On Error GoTo PROC_ERR
        msErrorExtended = ""
        GetMyRoles = False
        If mobjConnection.ConnectionInfoValid Then
            rsRoles = mobjConnection.GetRecordset(RoleQuery(), False)
            If Not rsRoles Is Nothing Then
                mcolRoles.Clear()
                Do While Not rsRoles.EOF
                    mcolRoles(GetRoleName(Trim(rsRoles.Fields("RoleName").Value))) = True
                    rsRoles.MoveNext()
                Loop
                GetMyRoles = True
            End If
        End If
        Exit Function

PROC_ERR:
        msErrorExtended = mobjConnection.ErrorSource & vbCrLf & Err.Description
        GetMyRoles = False
    End Function

    ''' <summary>
    ''' Adds UserName to each role it is given and drops it from each role it holds but is not given.
    ''' Returns False when the connection info is not valid or a change fails; RoleMsgString then
    ''' says what failed and ErrorExtendedString gives the error.
    ''' </summary>
    Public Function SaveRoles() As Boolean
        Dim rsRoles As ADODB.Recordset
        Dim colHeld As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
        Dim sRole As String = ""

        On Error GoTo PROC_ERR
        msErrorExtended = ""
        SaveRoles = False
        If Not mobjConnection.ConnectionInfoValid Then
            msRoleMsg = "Connection information is not valid for " & msUserName
            Exit Function
        End If

        rsRoles = mobjConnection.GetRecordset(RoleQuery(), False)
        Do While Not rsRoles.EOF
            colHeld(Trim(rsRoles.Fields("RoleName").Value)) = True
            rsRoles.MoveNext()
        Loop

        For Each sRole In msRoleNames
            If HasRole(sRole) And Not colHeld.ContainsKey(sRole) Then
                mobjConnection.ExecCommandNoReturnVal(RoleMemberCommand("sp_addrolemember", sRole), False)
            ElseIf Not HasRole(sRole) And colHeld.ContainsKey(sRole) Then
                mobjConnection.ExecCommandNoReturnVal(RoleMemberCommand("sp_droprolemember", sRole), False)
            End If
        Next
        msRoleMsg = ""
        SaveRoles = True
        Exit Function

PROC_ERR:
        msRoleMsg = "Unable to save the roles of " & msUserName & " (" & sRole & ")"
        msErrorExtended = mobjConnection.ErrorSource & vbCrLf & Err.Description
        SaveRoles = False
    End Function

    Private Function RoleQuery() As ADODB.Command
        Dim cmd As New ADODB.Command
        cmd.CommandType = CommandTypeEnum.adCmdText
        cmd.CommandText = "SELECT g.name AS RoleName FROM dbo.sysusers u " & _
            "INNER JOIN dbo.sysmembers m ON m.memberuid = u.uid " & _
            "INNER JOIN dbo.sysusers g ON g.uid = m.groupuid WHERE u.name = @UserName"
        cmd.Parameters.Append(cmd.CreateParameter("@UserName", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 128, msUserName))
        RoleQuery = cmd
    End Function

    Private Function RoleMemberCommand(ByVal Procedure As String, ByVal RoleName As String) As ADODB.Command
        Dim cmd As New ADODB.Command
        cmd.CommandType = CommandTypeEnum.adCmdStoredProc
        cmd.CommandText = Procedure
        cmd.Parameters.Append(cmd.CreateParameter("@rolename", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 128, RoleName))
        cmd.Parameters.Append(cmd.CreateParameter("@membername", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 128, msUserName))
        RoleMemberCommand = cmd
    End Function

End Class
