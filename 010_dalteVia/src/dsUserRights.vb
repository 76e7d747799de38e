' Manages SQL Server logins and per-system role flags for several database systems over ADODB,
' keeping four Collections keyed by the system id as a string. Add registers a system's
' credentials, a default dsUserRight and a version holder under one key, and most other public
' methods look those up by the same key, so Add must run first for each system id. Admin checks
' and the database version are fetched lazily on first use and cached per system. Most public
' methods trap errors and report through return values or ExtendedErrorNumber and
' ExtendedErrorString, while Add and the lookup properties let collection errors reach the caller.
Imports ADODB
''' <summary>
''' COM-visible wrapper whose default property returns the stored connection for a system, and whose
''' enumeration yields the dsUserRight objects held in mCol.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsUserRights_NET.dsUserRights")> _
Public Class dsUserRights
    Implements System.Collections.IEnumerable

    ''' <summary>
    ''' Cache of dsUserRight objects built by HasAdminRights from the stored credentials, separate
    ''' from mCol, so the UserAdmin flag is read only once per system id.
    ''' </summary>
    Private mobjMyUserRights As Collection
    ''' <summary>
    ''' clsMyConnection per system id holding the manager credentials that every database call on
    ''' that system uses.
    ''' </summary>
    Private mobjMyConnections As Collection
    ''' <summary>
    ''' clsDBVER per system id; DBVersion fills its version from the database on first use and
    ''' reuses it afterwards.
    ''' </summary>
    Private mcolDBVersion As Collection
    ''' <summary>
    ''' Last error text; set by the user-management methods and by the GetSystemUsers error path,
    ''' and cleared at the start of most of them.
    ''' </summary>
    Private msExtendedErrorString As String
    Private msExtendedErrorNumber As Integer
    Private msDatabaseVersion As String
    Public ReadOnly Property ExtendedErrorNumber() As Integer
        Get
            ExtendedErrorNumber = msExtendedErrorNumber
        End Get
    End Property
    Public ReadOnly Property ExtendedErrorString() As String
        Get
            ExtendedErrorString = msExtendedErrorString
        End Get
    End Property

    Default Public ReadOnly Property ConnectionInfo(ByVal SystemId As Integer) As clsMyConnection
        Get
            ' The key is the id converted to a string; an id that Add never registered makes the
            ' Collection raise an error here.
            ConnectionInfo = mobjMyConnections.Item(CStr(SystemId))
        End Get
    End Property

    Private mCol As Collection

    ''' <summary>
    ''' A Microsoft.VisualBasic.Collection treats a numeric argument as a 1-based position and a
    ''' string as a key, so pass the system id as a string to look it up by id.
    ''' </summary>
    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsUserRight
        Get
            Item = mCol(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count
        End Get
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Enumerates the dsUserRight objects in the order Add inserted them.
        GetEnumerator = mCol.GetEnumerator
    End Function

    Public ReadOnly Property UserRoles(ByVal SystemId As Integer) As String
        Get
            ' Late-bound read of RoleString from the dsUserRight for the system; the string
            ' reflects whatever ReadSecurity or DefineSecurity last left there.
            UserRoles = mCol.Item(CStr(SystemId)).RoleString
        End Get
    End Property

    ''' <summary>
    ''' Clears the role flags on an already registered system; an unknown id raises inside the
    ''' Collection lookup and the handler returns silently.
    ''' </summary>
    Public Sub SetToFalse(ByVal SystemId As Integer)
        Dim objUseRight As dsUserRight
        On Error GoTo ErrHand
        objUseRight = mCol.Item(CStr(SystemId))
        With objUseRight
            .AudioDefaultOn = False
            .AudioMonitor = False
            .AnalogOutputUser = False
            .ChangeColors = False
            .ReportsInClient = False
            .PTZUser = False 'zone security
            .ZoneAdmin = False
            'alert
            .AlarmActivity = False
            .AlarmClearer = False
            .ApplicationExit = False
            .ChangePassword = False
            .ConfigManager = False
            .ConfigViewer = False
            .DatabaseAdmin = False
            .DeleteComputer = False
            .DisableErrorMonitor = False
            .DisableEventMonitor = False
            .ErrorViewer = False
            .EventViewer = False
            .ExportUser = False
            .InformationalMessage = False
            .LiveVideo = False
            .ManualRecord = False
            .NoConfig = False
            .PointStatus = False
            .PointStatusViewer = False
            .PrintUser = False
            .RecordedVideoViewer = False
            .TapeInfo = False
            .UserAdmin = False
            .WarningMessage = False
            .CriticalMessage = False
        End With
        objUseRight = Nothing
        Exit Sub

ErrHand:
    End Sub

    ''' <summary>
    ''' Registers a system under the key CStr(SystemId) in mCol, the connections and the version
    ''' cache; adding an id that already exists makes mCol.Add raise, and with no handler the error
    ''' reaches the caller before anything is stored.
    ''' </summary>
    Public Sub Add(ByVal SystemId As Integer, ByVal UserName As String, ByVal Password As String, ByVal ServerIP As String)
        Dim conobj As New clsMyConnection
        Dim urobj As New dsUserRight
        Dim dboobj As clsDBVER

        With conobj
            .UserName = UserName
            .Password = Password
            .ServerIP = ServerIP
        End With

        ' New entries start with only ChangePassword, DisableErrorMonitor and DisableEventMonitor
        ' set True; real roles arrive later through ReadSecurity.
        With urobj
            .AnalogOutputUser = False
            .AudioDefaultOn = False
            .AudioMonitor = False
            .ChangeColors = False
            .ReportsInClient = False
            .UserAdmin = False
            .RecordedVideoViewer = False
            .PrintUser = False
            .PointStatusViewer = False
            .PointStatus = False
            .NoConfig = False
            .LiveVideo = False
            .ExportUser = False
            .EventViewer = False
            .ConfigViewer = False
            .ConfigManager = False
            .AlarmClearer = False
            .AlarmActivity = False
            .ManualRecord = False
            .ChangePassword = True
            .DisableErrorMonitor = True
            .DisableEventMonitor = True
            .TapeInfo = False
            .TapeRequest = False
            .DatabaseAdmin = False
            .DeleteComputer = False
            .PTZUser = False
        End With

        mCol.Add(urobj, CStr(SystemId))

        ' The connection and version entries share the mCol key, which is how the other methods
        ' find all three for one system.
        mobjMyConnections.Add(conobj, CStr(SystemId))
        dboobj = New clsDBVER
        dboobj.SystemId = SystemId
        mcolDBVersion.Add(dboobj, CStr(SystemId))
        dboobj = Nothing

        urobj = Nothing
        conobj = Nothing
    End Sub

    ''' <summary>
    ''' The key is converted with CStr, so a numeric argument is treated as a system id and not as a
    ''' position; missing keys are skipped without error.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As Object)
        ' TypeOf on Nothing is False, so these checks only guard against an uninitialised
        ' collection; entries in the version and admin-rights caches are left in place.
        If TypeOf mCol Is Collection Then
            If mCol.Contains(CStr(vntIndexKey)) Then
                mCol.Remove(CStr(vntIndexKey))
            End If
        End If
        If TypeOf mobjMyConnections Is Collection Then
            If mobjMyConnections.Contains(CStr(vntIndexKey)) Then
                mobjMyConnections.Remove(CStr(vntIndexKey))
            End If
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        mCol = New Collection
        mobjMyConnections = New Collection
        mobjMyUserRights = New Collection
        mcolDBVersion = New Collection
    End Sub
    ''' <summary>
    ''' Returns an empty string when the roles were saved, otherwise the role message or, when that
    ''' is empty, the extended error text from dsUserRight.
    ''' </summary>
    Public Function DefineSecurity(ByVal SystemId As Integer, ByVal ForUserName As String, ByVal UserRoles As String) As String

        Dim strIn As String
        Dim objuserrights As dsUserRight
        Dim strSystemId As String

        On Error GoTo PROC_ERR

        ' Assigned before any work so that an invalid connection or a trapped error also returns
        ' the empty string, the same value as success.
        DefineSecurity = ""
        strSystemId = CStr(SystemId)

        ' The manager credentials are copied onto the dsUserRight's own ConnectionInfo before
        ' SaveRoles runs, so the save uses the registered login for this system.
        If mobjMyConnections(strSystemId).ConnectionInfoValid Then
            objuserrights = mCol(strSystemId)
            With objuserrights
                .ConnectionInfo.UserName = mobjMyConnections(strSystemId).UserName
                .ConnectionInfo.Password = mobjMyConnections(strSystemId).Password
                .ConnectionInfo.ServerIP = mobjMyConnections(strSystemId).ServerIP
                .UserName = ForUserName
                .RoleString = UserRoles
                If .SaveRoles Then
                    DefineSecurity = "" 'All good
                Else
                    If .RoleMsgString = "" Then
                        strIn = .ErrorExtendedString
                    Else
                        strIn = .RoleMsgString
                    End If
                    DefineSecurity = strIn
                End If
            End With
        End If

        Exit Function

PROC_ERR:
    End Function

    ''' <summary>
    ''' Loads the roles of ForUserName into the mCol entry for the system, using the registered
    ''' manager credentials; errors are swallowed and leave the entry as it was.
    ''' </summary>
    Public Sub ReadSecurity(ByVal SystemId As Integer, ByVal ForUserName As String)

        Dim objuserrights As dsUserRight
        Dim strSystemId As String

        On Error GoTo PROC_ERR

        strSystemId = CStr(SystemId)

        If mobjMyConnections(strSystemId).ConnectionInfoValid Then
            objuserrights = mCol(strSystemId)
            With objuserrights
                .ConnectionInfo.UserName = mobjMyConnections(strSystemId).UserName
                .ConnectionInfo.Password = mobjMyConnections(strSystemId).Password
                .ConnectionInfo.ServerIP = mobjMyConnections(strSystemId).ServerIP
                .UserName = ForUserName
                ' GetMyRoles runs under a lock on this instance, so two threads reading roles
                ' through the same object do not run it at the same time.
                SyncLock Me
                    .GetMyRoles()
                End SyncLock
            End With
        End If

        Exit Sub

PROC_ERR:
    End Sub

    ''' <summary>
    ''' Uses a throwaway dsUserRight only to obtain its AllRolesTextAsString; the result does not
    ''' depend on any registered system.
    ''' </summary>
    Public Function AllRightsTextAsString() As String

        Dim strReturn As String
        Dim objUR As New dsUserRight
        strReturn = objUR.AllRolesTextAsString
        objUR = Nothing
        AllRightsTextAsString = strReturn

    End Function


    ''' <summary>
    ''' Builds a combined rights object: every flag starts at a baseline and is then set True if any
    ''' registered system grants it, so the result is a logical OR across mCol.
    ''' </summary>
    Public Function UserRightsSummary() As dsUserRight

        Dim objrights As New dsUserRight
        Dim u As dsUserRight

        With objrights
            .AudioDefaultOn = False
            .AudioMonitor = False
            .AnalogOutputUser = False
            .ChangeColors = False
            .ReportsInClient = False
            .ZoneAdmin = False
            'alert
            .AlarmActivity = False
            .AlarmClearer = False
            .ApplicationExit = False
            .ApplicationExit = False
            .ConfigManager = False
            .ConfigViewer = False
            .EventViewer = False
            .ExportUser = False
            .LiveVideo = False
            .NoConfig = False
            .PointStatus = False
            .PointStatusViewer = False
            .PrintUser = False
            .RecordedVideoViewer = False
            .UserAdmin = False
            .ErrorViewer = False
            ' These three start True, so the summary reports them True even if no system grants
            ' them; with two systems where only one has LiveVideo, LiveVideo ends True and
            ' UserAdmin stays False unless one of them has it.
            .ChangePassword = True 'Defaulted 9/10/02
            .DisableErrorMonitor = True 'Defaulted 9/10/02
            .DisableEventMonitor = True 'Defaulted 9/10/02
            'Database Admin
            .DatabaseAdmin = False
            'delete computer is database admin level
            .DeleteComputer = False
            .InformationalMessage = False
            .WarningMessage = False
            .CriticalMessage = False
            .PTZUser = False
        End With

        ' With no registered systems the loop body never runs and the baseline object is returned
        ' unchanged.
        For Each u In mCol
            With u
                If .AudioDefaultOn Then objrights.AudioDefaultOn = True
                If .AudioMonitor Then objrights.AudioMonitor = True
                If .AnalogOutputUser Then objrights.AnalogOutputUser = True
                If .ChangeColors Then objrights.ChangeColors = True
                If .ReportsInClient Then objrights.ReportsInClient = True
                If .PTZUser Then objrights.PTZUser = True
                If .ZoneAdmin Then objrights.ZoneAdmin = True
                If .InformationalMessage Then objrights.InformationalMessage = True
                If .WarningMessage Then objrights.WarningMessage = True
                If .CriticalMessage Then objrights.CriticalMessage = True
                If .DeleteComputer Then objrights.DeleteComputer = True
                If .DatabaseAdmin Then objrights.DatabaseAdmin = True
                If .ErrorViewer Then objrights.ErrorViewer = True
                If .AlarmActivity Then objrights.AlarmActivity = True
                If .AlarmClearer Then objrights.AlarmClearer = True
                If .ApplicationExit Then objrights.ApplicationExit = True
                If .ConfigManager Then objrights.ConfigManager = True
                If .ConfigViewer Then objrights.ConfigViewer = True
                If .EventViewer Then objrights.EventViewer = True
                If .ExportUser Then objrights.ExportUser = True
                If .LiveVideo Then objrights.LiveVideo = True
                If .NoConfig Then objrights.NoConfig = True
                If .PointStatus Then objrights.PointStatus = True
                If .PointStatusViewer Then objrights.PointStatusViewer = True
                If .PrintUser Then objrights.PrintUser = True
                If .RecordedVideoViewer Then objrights.RecordedVideoViewer = True
                If .UserAdmin Then objrights.UserAdmin = True
                If .ManualRecord Then objrights.ManualRecord = True
                If .ChangePassword Then objrights.ChangePassword = True
                If .DisableErrorMonitor Then objrights.DisableErrorMonitor = True
                If .DisableEventMonitor Then objrights.DisableEventMonitor = True
                If .TapeInfo Then objrights.TapeInfo = True
                If .TapeRequest Then objrights.TapeRequest = True
            End With
        Next

        u = Nothing
        UserRightsSummary = objrights

    End Function

    ''' <summary>
    ''' Returns the database users of a system as one ';'-separated string with no duplicates and
    ''' without dbo, built from the sp_helpuser result set.
    ''' </summary>
    Public Function GetSystemUsers(ByVal SystemId As Integer) As String
        Dim loc As Integer
        Dim doneconfirm As Boolean
        Dim rsObj As Recordset
        Dim myConnection As clsMyConnection
        Dim UserList As String
        Dim userconfirmed As Boolean
        Dim worked As Boolean
        Dim bNeedUserLogCheck As Boolean


        On Error GoTo ErrHand1
        doneconfirm = False
        UserList = "" 'Makes sure the first item has no seperator
        bNeedUserLogCheck = False
        myConnection = mobjMyConnections(CStr(SystemId))
        If myConnection.ConnectionInfoValid Then
            ' The log write-back is enabled only when the version check passes, the manager login
            ' has admin rights and FLLogFixNeeded reports true; each of the three is evaluated
            ' only if the one before it passed.
            If DBVersion("2.0.0", SystemId) Then
                If HasAdminRights(SystemId, myConnection.UserName, myConnection.Password, myConnection.ServerIP) Then
                    If FLLogFixNeeded(myConnection.UserName, myConnection.Password, myConnection.ServerIP) Then
                        bNeedUserLogCheck = True
                    End If
                End If
            End If
            ' sp_helpuser can return a user once per role, which is why each name is checked
            ' against the list before it is appended.
            rsObj = myConnection.GetRecordsetFromSQL("sp_helpuser")
            With rsObj
                Do While Not .EOF
                    Dim str As String
                    ' A NULL user name is turned into an empty string, so DBNull never reaches
                    ' Trim$.
                    If IsDBNull(.Fields("UserName").Value) Then
                        str = Trim$("")
                    Else
                        str = Trim$(.Fields("UserName").Value)
                    End If

                    ' The dbo comparison is case-insensitive because both sides are lower-cased.
                    If LCase(str) <> "dbo" Then
                        ' InStr also matches inside longer names, so a hit is checked against the
                        ' start or ';' before it and the ';' or end after it. With list "ann;bob",
                        ' "bob" is found at 5 after a ';' and 5+3 > 7, so it counts as listed; "nn"
                        ' is found at 2 after 'a', the next search from 3 finds nothing, so "nn" is
                        ' added, and "an" is found at 1 before 'n', so it is added too.
                        userconfirmed = (InStr(UserList, str) <> 0)
                        If userconfirmed Then
                            doneconfirm = True
                            loc = InStr(UserList, str)
                            Do While doneconfirm
                                If (loc = 1 OrElse Mid$(UserList, loc - 1, 1) = ";") And (loc + Len(str) > Len(UserList) Or Mid$(UserList, loc + Len(str), 1) = ";") Then
                                    doneconfirm = False
                                Else
                                    If loc + 1 > Len(UserList) Then
                                        doneconfirm = False
                                        userconfirmed = False
                                    Else
                                        loc = InStr(loc + 1, UserList, str)
                                        If loc = 0 Then
                                            doneconfirm = False
                                            userconfirmed = False
                                        End If
                                    End If
                                End If
                            Loop
                        End If
                        If Not userconfirmed Then
                            'need to see about writing back to the errlog table
                            If bNeedUserLogCheck Then
                                ' Runs once per name the first time it is appended, only when the
                                ' earlier checks set bNeedUserLogCheck; its result is stored but
                                ' not used to decide anything here.
                                worked = FLLogAddDeleteUser(str, True, myConnection.UserName, myConnection.Password, myConnection.ServerIP)
                            End If
                            If UserList = "" Then
                                UserList = str
                            Else
                                UserList = UserList & ";" & str
                            End If
                        End If
                    End If
                    .MoveNext()
                Loop
            End With
        End If 'connection info

' Reached both after the loop and from the error handler, so the caller receives the list built up
' to the point of failure.
ErrHand:
        If Not rsObj Is Nothing Then
            rsObj = Nothing
        End If
        GetSystemUsers = UserList


        Exit Function
' Copies the connection's error number and source plus description into the extended error fields,
' then returns the partial list through ErrHand.
ErrHand1:
        If Not myConnection Is Nothing Then
            msExtendedErrorNumber = myConnection.ErrorNumber
            msExtendedErrorString = myConnection.ErrorSource & vbCrLf & myConnection.ErrorDescription
        End If
        GoTo ErrHand
    End Function
    ''' <summary>
    ''' Creates a login and grants it access to the current database. The encrypted form passes the
    ''' stored password bytes unchanged; the plain form creates the login only when it is not yet
    ''' present. Returns False without an error message when the manager login lacks admin rights.
    ''' </summary>
    Private Function AddUserEx(ByVal SystemId As Integer, ByVal UserName As String, ByVal Password As String, ByVal UseEncryptedPassword As Boolean, ByVal EncryptedPassword As Object, ByVal EncryptedPasswordLength As Integer) As Boolean

        Dim strSQL As String
        Dim myConnection As clsMyConnection
        Dim rsObj As Recordset
        Dim Success As Boolean
        Dim cmObj As Command
        Dim prObj As Parameter
        Dim userexists As Boolean
        Dim rslt As Boolean

        On Error GoTo ErrHand2

        ' The Collection lookup sits under the error handler, so an unknown system id ends in
        ' ErrHand2 and returns False.
        myConnection = mobjMyConnections(CStr(SystemId))

        Success = False
        msExtendedErrorNumber = 0
        msExtendedErrorString = ""

        If myConnection.ConnectionInfoValid Then

            With myConnection
                If HasAdminRights(SystemId, .UserName, .Password, .ServerIP) Then

                    userexists = False

                    'Check to see if database has username already.
                    strSQL = "select * from master..syslogins where name = N'" & FixQuotes(UserName) & "'"
                    rsObj = .GetRecordsetFromSQL(strSQL)

                    Do While Not rsObj.EOF
                        userexists = True
                        rsObj.MoveNext()
                    Loop
                    rsObj = Nothing

                    ' The connection is opened before the ExecSQL and ExecCommandNoReturnVal calls
                    ' and closed again both here and in ErrHand, so every exit path runs
                    ' CloseConnection.
                    If Not .OpenConnection Then
                        msExtendedErrorString = "Unable to open a connection to the database."
                        GoTo ErrHand
                    End If

                    ' This branch runs whether or not the login already exists, unlike the
                    ' plain-password branch, which checks userexists.
                    If UseEncryptedPassword Then
                        cmObj = New Command
                        cmObj.CommandText = "sp_addlogin"
                        cmObj.CommandType = CommandTypeEnum.adCmdStoredProc

                        prObj = cmObj.CreateParameter("loginame", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 256, UserName)
                        cmObj.Parameters.Append(prObj)
                        prObj = Nothing

                        ' The password parameter is binary with the caller's byte count as its
                        ' size, so a hashed value read by GetEncryptedPassword can be passed
                        ' through byte for byte.
                        prObj = cmObj.CreateParameter("passwd", DataTypeEnum.adVarBinary, ParameterDirectionEnum.adParamInput, EncryptedPasswordLength, EncryptedPassword)
                        cmObj.Parameters.Append(prObj)
                        prObj = Nothing

                        prObj = cmObj.CreateParameter("defdb", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 256, "DigitalSENTRY")
                        cmObj.Parameters.Append(prObj)
                        prObj = Nothing

                        ' Missing.Value leaves the default language and sid to the stored
                        ' procedure's own defaults.
                        prObj = cmObj.CreateParameter("deflanguage", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 256, System.Reflection.Missing.Value)
                        cmObj.Parameters.Append(prObj)
                        prObj = Nothing

                        prObj = cmObj.CreateParameter("sid", DataTypeEnum.adVarBinary, ParameterDirectionEnum.adParamInput, 16, System.Reflection.Missing.Value)
                        cmObj.Parameters.Append(prObj)
                        prObj = Nothing

                        ' With skip_encryption, sp_addlogin stores the supplied bytes as the
                        ' password hash instead of hashing them again.
                        prObj = cmObj.CreateParameter("encryptopt", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 20, "skip_encryption")
                        cmObj.Parameters.Append(prObj)
                        prObj = Nothing

                        .ExecCommandNoReturnVal(cmObj, True)
                        cmObj = Nothing
                    Else
                        If Not userexists Then
                            strSQL = "sp_addlogin N'" & FixQuotes(UserName) & "', '" & FixQuotes(Password) & "', 'DigitalSENTRY'"
                            If Not .ExecSQL(strSQL) Then
                                Success = False
                                GoTo ErrHand2
                            End If
                        End If
                    End If

                    'Give them the access to the database
                    strSQL = "EXEC sp_grantdbaccess N'" & FixQuotes(UserName) & "', N'" & FixQuotes(UserName) & "'"
                    If Not .ExecSQL(strSQL) Then
                        Success = False
                        GoTo ErrHand2
                    End If

                    If Not .CloseConnection Then
                        'Jira 451: error handling removed
                    End If

                    'we need to write to the opposite connection
                    Success = FLLogAddDeleteUser(FixQuotes(UserName), True, .UserName, .Password, .ServerIP)
                End If
            End With
        Else
            Success = False
        End If

ErrHand:
        If Not rsObj Is Nothing Then
            rsObj = Nothing
        End If
        cmObj = Nothing
        prObj = Nothing
        If Not myConnection Is Nothing Then
            rslt = myConnection.CloseConnection
            myConnection = Nothing
        End If
        AddUserEx = Success

        Exit Function

' Records the connection's error details, forces False and leaves through the common cleanup.
ErrHand2:
        If myConnection Is Nothing Then
            'nothing
        Else
            msExtendedErrorNumber = myConnection.ErrorNumber
            msExtendedErrorString = myConnection.ErrorSource & vbCrLf & myConnection.ErrorDescription
        End If
        Success = False
        GoTo ErrHand
    End Function
    ''' <summary>
    ''' Entry point for re-creating a login from bytes returned by GetEncryptedPassword; the plain
    ''' password is passed as an empty string and ignored.
    ''' </summary>
    Public Function AddUserWithEncryptedPassword(ByVal SystemId As Integer, ByVal UserName As String, ByVal EncryptedPassword As Object, ByVal PasswordSize As Integer) As Boolean
        AddUserWithEncryptedPassword = AddUserEx(SystemId, UserName, "", True, EncryptedPassword, PasswordSize)
    End Function
    Public Function AddUser(ByVal SystemId As Integer, ByVal UserName As String, ByVal Password As String) As Boolean
        ' A placeholder object and a size of zero fill the encrypted-password arguments, which the
        ' plain-password path never reads.
        Dim myDummyPass As New Object
        AddUser = AddUserEx(SystemId, UserName, Password, False, myDummyPass, 0)
    End Function
    ''' <summary>
    ''' Removes a user's database access and then the server login, and requires admin rights on the
    ''' registered manager login.
    ''' </summary>
    Public Function DeleteUser(ByVal SystemId As Integer, ByVal UserName As String) As Boolean
        Dim strSQL As String
        Dim myConnection As clsMyConnection
        Dim lBad As Boolean
        Dim Success As Boolean
        Dim rslt As Boolean
        Dim ServerID As String
        Dim uname As String
        Dim pass As String
        Dim objDBVer As clsDBVER
        Dim doDBUserAdd As Boolean

        On Error GoTo ErrHand2
        Success = False
        msExtendedErrorNumber = 0
        msExtendedErrorString = ""
        lBad = False
        myConnection = mobjMyConnections(CStr(SystemId))
        With myConnection
            If .ConnectionInfoValid Then
                uname = .UserName
                pass = .Password
                ServerID = .ServerIP
                If HasAdminRights(SystemId, .UserName, .Password, .ServerIP) Then
                    ' The cached version is read under Resume Next, so a missing entry leaves
                    ' objDBVer Nothing; doDBUserAdd is True only when the cached string is exactly
                    ' 2.0.0.
                    If DBVersion("2.0.0", SystemId) Then
                        'get the DBVer object
                        On Error Resume Next
                        objDBVer = mcolDBVersion.Item(CStr(SystemId))
                        If Not objDBVer Is Nothing Then
                            If objDBVer.DBVersion = "2.0.0" Then
                                doDBUserAdd = True
                            Else
                                doDBUserAdd = False
                            End If
                            objDBVer = Nothing
                        End If
                        On Error GoTo ErrHand2
                    End If
                    'remove item from syslogins
                    If Not .OpenConnection Then
                        msExtendedErrorString = "Unable to open a connection to the database."
                        GoTo ErrHand
                    End If
                    ' Database access is revoked before the login is dropped, since SQL Server
                    ' refuses to drop a login that is still mapped to a database user.
                    strSQL = "sp_revokedbaccess '" & FixQuotes(UserName) & "'"
                    If Not .ExecSQL(strSQL) Then
                        GoTo ErrHand2
                    End If
                    ' The login is dropped only when the log call succeeds; when it fails, access
                    ' stays revoked, the login remains and the method still returns True.
                    If FLLogAddDeleteUser(FixQuotes(UserName), False, .UserName, .Password, .ServerIP) Then
                        strSQL = "sp_droplogin '" & FixQuotes(UserName) & "'"
                        If Not .ExecSQL(strSQL) Then
                            GoTo ErrHand2
                        End If
                    End If

                    If Not .CloseConnection Then
                        'Jira 451: error handling removed
                    End If

                    ' Only set after both statements ran; a lack of admin rights or an invalid
                    ' connection leaves False with no error text.
                    Success = True
                End If
            End If
        End With
ErrHand:
        If Not myConnection Is Nothing Then
            rslt = myConnection.CloseConnection
            myConnection = Nothing
        End If
        DeleteUser = Success

        Exit Function

ErrHand2:
        If myConnection Is Nothing Then
            'nothing
        Else
            msExtendedErrorNumber = myConnection.ErrorNumber
            msExtendedErrorString = myConnection.ErrorSource & vbCrLf & myConnection.ErrorDescription
        End If
        Success = False
        GoTo ErrHand
    End Function
    ''' <summary>
    ''' Reads the stored password hash of a login through ByRef arguments; returns True only when
    ''' syslogins has a row for the name, and leaves both outputs untouched otherwise.
    ''' </summary>
    Public Function GetEncryptedPassword(ByVal SystemId As Integer, ByVal UserName As String, ByRef EncryptedPassword As Object, ByRef PasswordSize As Integer) As Boolean
        Dim myConnection As clsMyConnection
        Dim rsObj As Recordset
        Dim strSQL As String
        Dim Success As Boolean
        Dim rslt As Boolean
        Dim strServer As String

        On Error GoTo ErrHand2

        strServer = CStr(SystemId)
        Success = False

        msExtendedErrorNumber = 0
        msExtendedErrorString = ""

        myConnection = mobjMyConnections(strServer)
        With myConnection
            ' Admin rights are checked before the connection is validated, and a False result sets
            ' the Insufficient Rights message.
            If HasAdminRights(SystemId, .UserName, .Password, .ServerIP) Then
                If .ConnectionInfoValid Then
                    strSQL = "SELECT CONVERT(VARBINARY(256), password) CryptPass From master.dbo.syslogins WHERE name = '" & FixQuotes(UserName) & "'"
                    rsObj = .GetRecordsetFromSQL(strSQL)
                    If Not rsObj Is Nothing Then
                        Do While Not rsObj.EOF
                            ' ActualSize is the real byte length of the varbinary value, which
                            ' AddUserWithEncryptedPassword later needs as the parameter size; if
                            ' more rows matched, the last one wins.
                            PasswordSize = rsObj.Fields("CryptPass").ActualSize
                            EncryptedPassword = rsObj.Fields("CryptPass").Value
                            Success = True
                            rsObj.MoveNext()
                        Loop
                    End If
                End If
            Else
                msExtendedErrorString = "Insufficient Rights."
            End If
        End With

ErrHand:
        rsObj = Nothing
        If Not myConnection Is Nothing Then
            rslt = myConnection.CloseConnection
            myConnection = Nothing
        End If

        GetEncryptedPassword = Success

        Exit Function

ErrHand2:
        Success = False
        If myConnection Is Nothing Then
            'nothing
        Else
            msExtendedErrorNumber = myConnection.ErrorNumber
            msExtendedErrorString = myConnection.ErrorSource & vbCrLf & myConnection.ErrorDescription
        End If
        GoTo ErrHand
    End Function
    ''' <summary>
    ''' Tests a password by opening a separate connection to the registered server with the given
    ''' credentials; success means the open succeeded, and the connection is closed at once.
    ''' </summary>
    Public Function PasswordTestForUser(ByVal UserName As String, ByVal PasswordToTest As String, ByVal SystemId As Integer) As Boolean

        On Error GoTo PROC_ERR

        Dim strServer As String
        Dim myManagerConnection As clsMyConnection
        Dim myMyConnection As clsMyConnection
        Dim Success As Boolean

        strServer = CStr(SystemId)
        Success = False

        ' Only the server address is taken from the stored connection; the manager credentials are
        ' not used for the test.
        myManagerConnection = mobjMyConnections(strServer)
        myMyConnection = New clsMyConnection
        myMyConnection.ServerIP = myManagerConnection.ServerIP
        myMyConnection.UserName = UserName
        myMyConnection.Password = PasswordToTest
        If myMyConnection.ConnectionInfoValid Then
            If myMyConnection.OpenConnection Then
                Success = True
                myMyConnection.CloseConnection()
            End If
        End If

ErrHand:
        myMyConnection = Nothing
        myManagerConnection = Nothing

        PasswordTestForUser = Success

        Exit Function

' Any error, including an unknown system id, yields False; the extended error fields are not
' touched.
PROC_ERR:
        Success = False
        Resume ErrHand

    End Function

    ''' <summary>
    ''' Renames a login by copying its password hash and roles: read the hash, read the roles,
    ''' delete the old login, add the new one with the same hash, then reapply the roles. The old
    ''' login is already gone when the add step runs, so a failure from that step on leaves neither
    ''' name.
    ''' </summary>
    Public Function RenameUser(ByVal SystemId As Long, ByVal UserName As String, ByVal NewUserName As String) As Boolean

        Dim bSuccess As Boolean
        Dim lPasswordSize As Long
        Dim str As String
        Dim objRights As dsUserRight
        Dim strRoleString As String
        Dim strWhere As String
        Dim vRawData As Object


        bSuccess = False
        lPasswordSize = 0

        On Error GoTo PROC_ERR

        msExtendedErrorString = ""

        'cannot use empty password object in GetEncryptedPassword.  Use "vRawData" empty object as it was originally intended...
        str = "GetEncryptedPassword, User may not exist"
        ' vRawData starts empty and is filled through the ByRef argument with the hash bytes, and
        ' lPasswordSize with their count.
        If Me.GetEncryptedPassword(CInt(SystemId), UserName, vRawData, lPasswordSize) Then
            strWhere = SystemId.ToString
            str = "ReadSecurity"
            ' ReadSecurity fills the mCol entry for the system, whose RoleString is then saved
            ' before the delete.
            Me.ReadSecurity(CInt(SystemId), UserName)
            objRights = mCol.Item(strWhere)
            strRoleString = objRights.RoleString
            objRights = Nothing
            str = "DeleteUser"
            If Me.DeleteUser(CInt(SystemId), UserName) Then
                str = "AddUserWithEncryptedPassword"
                If Me.AddUserWithEncryptedPassword(CInt(SystemId), NewUserName, vRawData, CInt(lPasswordSize)) Then
                    str = "DefineSecurity"
                    'replaced SaveRoles with DefineSecurity
                    msExtendedErrorString = Me.DefineSecurity(CInt(SystemId), NewUserName, strRoleString)
                    If Trim(msExtendedErrorString) = "" Then
                        str = ""
                        bSuccess = True
                    End If
                End If
            End If
        End If

PROC_EXIT:
        RenameUser = bSuccess
        Exit Function

' Keeps any message set by a failing step; only when none exists is the runtime error text and
' number used, and the step name is always put in front.
PROC_ERR:
        If msExtendedErrorString = "" Then
            msExtendedErrorString = Err.Description
            msExtendedErrorNumber = CStr(Err.Number)
        End If
        msExtendedErrorString = "dalteVia.RenameUser->" & str & vbCrLf & msExtendedErrorString
        Resume PROC_EXIT

    End Function

    ''' <summary>
    ''' Changes a password in two ways: a user changing their own login supplies the old password,
    ''' and any other login requires admin rights on the manager login.
    ''' </summary>
    Public Function ChangePassword(ByVal SystemId As Integer, ByVal UserName As String, ByVal OldPassword As String, ByVal NewPassword As String) As Boolean

        Dim strSysId As String
        Dim strSQL As String
        Dim myConnection As clsMyConnection
        Dim ChangeAWay As Boolean
        Dim Success As Boolean
        Dim rslt As Boolean

        On Error GoTo ErrHand2

        Success = False

        msExtendedErrorNumber = 0
        msExtendedErrorString = ""

        strSysId = CStr(SystemId)

        myConnection = mobjMyConnections(strSysId)
        With myConnection
            If .ConnectionInfoValid Then
                ' The match against the registered user name is case-insensitive; for example a
                ' request for "Admin" while connected as "admin" counts as a self-change and needs
                ' no admin check.
                ChangeAWay = (LCase(UserName) = LCase(.UserName))
                If ChangeAWay Then
                    strSQL = "sp_password  @new='" & FixQuotes(NewPassword) & "', @old='" & FixQuotes(OldPassword) & "'"
                Else
                    ChangeAWay = HasAdminRights(SystemId, .UserName, .Password, .ServerIP)
                    strSQL = "sp_password  @new='" & FixQuotes(NewPassword) & "', @loginame='" & FixQuotes(UserName) & "'"
                End If

                If ChangeAWay Then
                    If Not .OpenConnection Then
                        msExtendedErrorString = "Unable to open a connection to the database."
                        GoTo ErrHand
                    End If
                    'Try the update
                    If Not .ExecSQL(strSQL) Then
                        GoTo ErrHand2
                    End If
                    If Not .CloseConnection Then
                        'Jira 451: error handling removed
                    End If
                    Success = True
                    ' After a self-change the stored connection password is updated so that later
                    ' calls on this system authenticate with the new password.
                    If LCase(UserName) = LCase(.UserName) Then .Password = NewPassword
                Else
                    msExtendedErrorString = "Insufficient Rights."
                End If
            End If
        End With
ErrHand:
        If Not myConnection Is Nothing Then
            rslt = myConnection.CloseConnection
            myConnection = Nothing
        End If
        ChangePassword = Success

        Exit Function
ErrHand2:
        Success = False
        If myConnection Is Nothing Then
        Else
            msExtendedErrorNumber = myConnection.ErrorNumber
            msExtendedErrorString = myConnection.ErrorSource & vbCrLf & myConnection.ErrorDescription
        End If
        GoTo ErrHand
    End Function
    ''' <summary>
    ''' Reads ReportsInClient from the admin-rights cache; returns False until HasAdminRights has
    ''' cached an entry for the system.
    ''' </summary>
    Private Function ReportUser(ByVal SystemId As Integer) As Boolean
        Dim strsysid As String
        Dim UserSysId As dsUserRight

        strsysid = CStr(SystemId)

        On Error Resume Next
        UserSysId = mobjMyUserRights.Item(strsysid)
        If UserSysId Is Nothing Then
            ReportUser = False
        Else
            ReportUser = UserSysId.ReportsInClient
        End If
        UserSysId = Nothing

    End Function

    ''' <summary>
    ''' Returns the UserAdmin flag of the given login, fetching roles once per system id and caching
    ''' them in mobjMyUserRights.
    ''' </summary>
    Private Function HasAdminRights(ByVal SystemId As Integer, ByVal UserName As String, ByVal Password As String, ByVal ServerIP As String) As Boolean
        Dim objCon As clsMyConnection
        Dim userrights As dsUserRight
        Dim ConInfoValid As Boolean
        Dim strLSysId As String

        strLSysId = CStr(SystemId)

        ' A missing key raises inside the lookup; Resume Next leaves userrights Nothing so the
        ' branch below builds the entry.
        On Error Resume Next
        userrights = mobjMyUserRights.Item(strLSysId)

        On Error GoTo ProcError
        HasAdminRights = False
        If userrights Is Nothing Then
            userrights = New dsUserRight
            objCon = userrights.ConnectionInfo
            With objCon
                .UserName = UserName
                .Password = Password
                .ServerIP = ServerIP
                ConInfoValid = .ConnectionInfoValid
            End With
            ' Invalid credentials leave nothing cached and return False, so the next call tries
            ' again.
            If ConInfoValid Then
                With userrights
                    .UserName = UserName
                    .GetMyRoles()
                    mobjMyUserRights.Add(userrights, strLSysId)
                    HasAdminRights = .UserAdmin
                End With
            End If
        Else
            ' Once cached, the stored flag is returned whatever credentials are passed, so a
            ' change of the manager login's rights is not seen until the entry is removed.
            HasAdminRights = userrights.UserAdmin
        End If

ExitProc:
        If Not userrights Is Nothing Then
            userrights = Nothing
        End If
        Exit Function

ProcError:
        HasAdminRights = False
        GoTo ExitProc
    End Function
    ''' <summary>
    ''' Runs sp_DatabaseVersion on the system's connection and returns the DatabaseVersion column;
    ''' with several rows the last wins, and NULL or no rows give an empty string.
    ''' </summary>
    Private Function GetDBVersion(ByVal SystemId As Integer) As String
        Dim myConnection As clsMyConnection
        Dim Success As Boolean
        Dim rsObj As Recordset
        Dim strVersion As String

        On Error GoTo ErrHand1
        strVersion = ""

        myConnection = mobjMyConnections(CStr(SystemId))

        If myConnection.ConnectionInfoValid Then
            rsObj = myConnection.GetRecordsetFromSQL("sp_DatabaseVersion")
            If Not rsObj Is Nothing Then
                With rsObj
                    Do While Not .EOF
                        If IsDBNull(.Fields("DatabaseVersion").Value) Then
                            strVersion = ""
                        Else
                            strVersion = .Fields("DatabaseVersion").Value
                        End If
                        .MoveNext()
                    Loop
                End With
            End If
        End If

ErrHand:
        GetDBVersion = strVersion
        If Not rsObj Is Nothing Then
            rsObj = Nothing
        End If
        If myConnection Is Nothing Then
            'nothing
        Else
            Success = myConnection.CloseConnection
            myConnection = Nothing
        End If

        Exit Function

' The error is raised again to the caller; the Resume after it is not reached, so DBVersion's own
' handler is the one that turns the failure into False.
ErrHand1:
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume ErrHand

    End Function

    ''' <summary>
    ''' Returns the result of DBVersionCheck on the system's version and CheckVersion, fetching the
    ''' version from the database only while the cache entry reports VersionSet False.
    ''' </summary>
    Private Function DBVersion(ByVal CheckVersion As String, ByVal SystemId As Integer) As Boolean
        Dim objDBVer As clsDBVER

        On Error GoTo ErrHand

        DBVersion = False

        ' An unregistered system id raises here and the handler returns False.
        objDBVer = mcolDBVersion.Item(CStr(SystemId))

        If Not objDBVer Is Nothing Then
            If objDBVer.VersionSet Then
                DBVersion = DBVersionCheck(objDBVer.DBVersion, CheckVersion)
            Else
                'need to get the version by getting the database version
                objDBVer.DBVersion = GetDBVersion(SystemId)
                If objDBVer.VersionSet Then
                    DBVersion = DBVersionCheck(objDBVer.DBVersion, CheckVersion)
                End If
            End If
            objDBVer = Nothing
        End If

        Exit Function

' Any failure, including one raised by GetDBVersion, ends with False.
ErrHand:
        If Not objDBVer Is Nothing Then
            objDBVer = Nothing
        End If
        DBVersion = False
        Exit Function
    End Function
End Class
