' Sets up SQL Server database users, roles and object permissions, and supplies helpers for
' version comparison, quote doubling and dotted IPv4 text checks. Each database routine fills a
' clsMyConnection with the caller's login name, password and server. It then checks the connection
' info, reads existing state through GetRecordsetFromSQL, opens the connection, runs statements
' with ExecSQL and closes it. ReportUserSet calls DefineReportPermissions first when Version_20 is
' set. Each user name put into SQL text passes through FixQuotes. The database routines run under
' On Error Resume Next, so a failing step does not stop the steps after it.
Option Strict Off
Option Explicit On

Imports System.Math
Imports ADODB

Public Module modMain
    ''' <summary>
    ''' Grants SELECT on a fixed set of tables and the four f_ActivityByDates functions, and EXECUTE
    ''' on f_GetActivityKey, to the [Reports in Client] role. It checks ConnectionInfoValid rather
    ''' than the ConnectionInfoValidFLLog check used by the other routines. Nothing runs unless
    ''' OpenConnection returns True.
    ''' </summary>
    Private Sub DefineReportPermissions(ByVal LoginUser As String, ByVal LoginPassword As String, ByVal ServerIP As String)
        ' Each grant is attempted whatever happened to the one before. Connected is overwritten by
        ' every ExecSQL call, so this Sub keeps no overall outcome.
        On Error Resume Next

        Dim MyDB As New clsMyConnection
        Dim Connected As Boolean
        Dim MySQL As String

        With MyDB
            .UserName = LoginUser
            .Password = LoginPassword
            .ServerIP = ServerIP
        End With

        If MyDB.ConnectionInfoValid Then
            If MyDB.OpenConnection Then


                ' SQL Server uses SELECT as the grant for the table-valued f_ functions, while
                ' f_GetActivityKey below takes EXECUTE, the grant for scalar functions.
                MySQL = "Grant select on f_ActivityByDates to [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MySQL = "Grant select on f_ActivityByDatesActivity2 to [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MySQL = "Grant select on f_ActivityByDatesDetail to [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MySQL = "Grant select on f_ActivityByDatesObject to [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MySQL = "Grant execute on f_GetActivityKey to [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)


                MySQL = "GRANT  SELECT  ON [dbo].[VideoInputDevice]  TO [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MySQL = "GRANT  SELECT  ON [dbo].[VideoInputDeviceType]  TO [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MySQL = "GRANT  SELECT  ON [dbo].[CameraContinuousStorageSchedule]  TO [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MySQL = "GRANT  SELECT  ON [dbo].[ZoneAssignment]  TO [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MySQL = "GRANT  SELECT  ON [dbo].[ZoneCameraAssignment]  TO [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MySQL = "GRANT  SELECT  ON [dbo].[ZoneDigitalConfig]  TO [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MySQL = "GRANT  SELECT  ON [dbo].[ZoneSerialConfig]  TO [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MySQL = "GRANT  SELECT  ON [dbo].[ZoneType]  TO [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MySQL = "GRANT  SELECT  ON [dbo].[ZoneVideoLossConfig]  TO [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MySQL = "GRANT  SELECT  ON [dbo].[ZoneVideoMotionConfig]  TO [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MySQL = "GRANT  SELECT  ON [dbo].[PTZTypes]  TO [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MySQL = "GRANT  SELECT  ON [dbo].[SerialInputDevice]  TO [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MySQL = "GRANT  SELECT  ON [dbo].[StorageLocations]  TO [Reports in Client]"
                Connected = MyDB.ExecSQL(MySQL)

                MyDB.CloseConnection()
            End If
        End If
        MyDB = Nothing

    End Sub

    ''' <summary>
    ''' Adds UserToProcess to the database and the Client User role when AddUser is True, or revokes
    ''' its database access when AddUser is False. Returns the outcome of the last statement run, or
    ''' True when an existing user was found and no later statement changed that.
    ''' </summary>
    Public Function FLLogAddDeleteUser(ByVal UserToProcess As String, ByVal AddUser As Boolean, ByVal LoginUser As String, ByVal LoginPassword As String, ByVal LoginServer As String) As Boolean
        On Error Resume Next

        Dim Connected As Boolean = False
        Dim UserFound As Boolean = False
        Dim MyDB As New clsMyConnection
        Dim MyRS As ADODB.Recordset
        Dim MySQL As String

        With MyDB
            .UserName = LoginUser
            .Password = LoginPassword
            .ServerIP = LoginServer
        End With

        ' An empty MySQL is the signal at 127 that no access statement needs to be sent.
        MySQL = ""
        If MyDB.ConnectionInfoValidFLLog Then
            If AddUser Then
                MySQL = "sp_helpuser"
                MyRS = MyDB.GetRecordsetFromSQL(MySQL)
                If Not MyRS Is Nothing Then
                    Do While Not MyRS.EOF
                        ' The match ignores case, so "Bob" and "BOB" count as the same existing
                        ' database user.
                        If LCase(MyRS.Fields("UserName").Value) = LCase(UserToProcess) Then
                            UserFound = True
                            ' Connected is set here so that the role step at 131 still runs for a
                            ' user who already has access, even though no sp_grantdbaccess is
                            ' sent.
                            Connected = True
                        End If
                        MyRS.MoveNext()
                    Loop
                    MyRS = Nothing
                End If
                MySQL = ""
                If UserFound = False Then
                    ' The login name and the database user name are the same value. FixQuotes
                    ' doubles any quote so the value stays inside its N'...' literal: a'b becomes
                    ' N'a''b'.
                    MySQL = "sp_grantdbaccess N'" & FixQuotes(UserToProcess) & "', N'" & FixQuotes(UserToProcess) & "'"
                End If
            Else
                ' A removal stops after the revoke, because the role step at 131 requires AddUser.
                MySQL = "sp_revokedbaccess '" & FixQuotes(UserToProcess) & "'"
            End If

            ' The connection is opened only after the user lookup. The access statement is skipped
            ' when MySQL was left empty.
            If MyDB.OpenConnection Then
                If MySQL <> "" Then
                    Connected = MyDB.ExecSQL(MySQL)
                End If
            End If
            ' Client User membership is added only when adding and either the grant returned True
            ' or the user was already present.
            If AddUser And Connected = True Then
                MySQL = "sp_addrolemember N'Client User', N'" & FixQuotes(UserToProcess) & "'"
                Connected = MyDB.ExecSQL(MySQL)
            End If
            MyDB.CloseConnection()
        End If
        MyDB = Nothing
        FLLogAddDeleteUser = Connected
    End Function
    ''' <summary>
    ''' Returns True when no Admin User entry was in dbo.sysusers at the start. In that case it also
    ''' tries to create the Admin User and Client User roles and grant them EXECUTE on a set of
    ''' stored procedures. The result is decided by the first check alone, so it stays True even if
    ''' the later statements fail.
    ''' </summary>
    Public Function FLLogFixNeeded(ByVal LoginUser As String, ByVal LoginPassword As String, ByVal LoginServer As String) As Boolean
        On Error Resume Next
        Dim GroupExists As Boolean
        Dim Connected As Boolean
        Dim MyDB As New clsMyConnection
        Dim MyRS As ADODB.Recordset
        Dim MySQL As String

        With MyDB
            .UserName = LoginUser
            .Password = LoginPassword
            .ServerIP = LoginServer
        End With

        GroupExists = False

        If MyDB.ConnectionInfoValidFLLog Then
            ' The IF/ELSE always yields exactly one row whose GroupExist column is '1' or '0'.
            ' Roles are listed in dbo.sysusers next to users, so this finds the role by its name.
            MySQL = "if exists (select * from dbo.sysusers where name = N'Admin User' ) select '1' GroupExist else select '0' GroupExist "
            MyRS = MyDB.GetRecordsetFromSQL(MySQL)
            If Not MyRS Is Nothing Then
                Do While Not MyRS.EOF
                    If MyRS.Fields("GroupExist").Value = "1" Then
                        GroupExists = True
                    End If
                    MyRS.MoveNext()
                Loop
            End If
            If GroupExists = False Then
                If MyDB.OpenConnection Then
                    ' The "if not exists" guard keeps sp_addrole from being run for a role that
                    ' already exists by the time this statement executes.
                    MySQL = "if not exists (select * from dbo.sysusers where name = N'Admin User' ) "
                    MySQL = MySQL & " EXEC sp_addrole N'Admin User' "
                    Connected = MyDB.ExecSQL(MySQL)
                    ' Each step runs only if the previous ExecSQL returned True. The Client User
                    ' role needs the Admin User step to succeed, and the grants need both.
                    If Connected Then
                        MySQL = "if not exists (select * from dbo.sysusers where name = N'Client User' )"
                        MySQL = MySQL & "  EXEC sp_addrole N'Client User'"
                        Connected = MyDB.ExecSQL(MySQL)
                    End If
                    If Connected Then

                        ' All GRANT statements are joined into one batch and sent in a single
                        ' ExecSQL call at 229. Each fragment starts with a space so that
                        ' statements do not run together where the previous fragment has no
                        ' trailing space, as after the sp_CameraOnOutput lines.
                        MySQL = "GRANT  EXECUTE  ON [dbo].[sp_ActivityDetail]  TO [Admin User] "
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_ActivityDetail]  TO [Client User] "

                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_AlarmHoursChanged]  TO [Admin User] "
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_AnalogOutputChanged]  TO [Admin User] "
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_AudioChannelChanged]  TO [Admin User] "

                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_CameraChanged]  TO [Admin User] "
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_CameraGroupChanged]  TO [Admin User] "

                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_CameraOnOutput]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_CameraOnOutput]  TO [Client User]"

                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_ConfigParmChanged]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_DatabaseManageLog]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_DatabaseSizeCheck]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_DeleteActivity]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_DeleteActivityDetails]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_EmailAccountChanged]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_EmailConfigChanged]  TO [Admin User]"

                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_LayoutOnOutput]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_LayoutOnOutput]  TO [Client User]"

                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_LogActivity]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_LogActivity]  TO [Client User]"

                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_LoginOut]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_LoginOut]  TO [Client User]"

                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_ManualRecord]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_ManualRecord]  TO [Client User]"

                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_MultiviewCamera]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_MultiviewChange]  TO [Admin User]"
                        ' Added 8/7/2008 for multiple copies of a camera in a layout
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_MultiviewDisplayed]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_MultiviewDisplayed]  TO [Client User]"

                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_NetworkStorageChanged]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_OutputFlags]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_RecordRuleChanged]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_RecordedVideo]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_StartOutputTour]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_StartOutputTour]  TO [Client User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_ThrottleExemptChanged]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_UserLoginChanged]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_VAUChanged]  TO [Admin User]"
                        MySQL = MySQL & " GRANT  EXECUTE  ON [dbo].[sp_ZoneChanged]  TO [Admin User]"

                        Connected = MyDB.ExecSQL(MySQL)
                    End If
                    MyDB.CloseConnection()
                End If
            End If
        End If
        MyDB = Nothing

        FLLogFixNeeded = (GroupExists = False)
    End Function

    ''' <summary>
    ''' Gives or withholds report rights for UserName through the Report Users role, and adds or
    ''' drops its Admin User membership. With HasReportRights, the role is created with SELECT on
    ''' five tables when it is missing, then UserName is added if not already a member.
    ''' </summary>
    Public Sub ReportUserSet(ByVal UserName As String, ByVal HasReportRights As Boolean, ByVal LoginUser As String, ByVal LoginPassword As String, ByVal LoginServer As String, ByVal Version_20 As Boolean, ByVal AdminUser As Boolean)
        On Error Resume Next
        Dim Connected As Boolean
        Dim DBgroupExists As Boolean = False
        Dim GroupExists As Boolean = False
        Dim MyDB As New clsMyConnection
        Dim MyRS As ADODB.Recordset
        Dim MySQL As String

        With MyDB
            .UserName = LoginUser
            .Password = LoginPassword
            .ServerIP = LoginServer
        End With

        ' DefineReportPermissions builds and closes its own connection, so it finishes before
        ' anything below is read or opened.
        If Version_20 Then
            DefineReportPermissions(LoginUser, LoginPassword, LoginServer)
        End If

        If MyDB.ConnectionInfoValidFLLog Then
            ' Any returned row means the Report Users role already exists.
            MySQL = "select * from dbo.sysusers where name = N'Report Users' "
            MyRS = MyDB.GetRecordsetFromSQL(MySQL)
            If Not MyRS Is Nothing Then
                Do While Not MyRS.EOF
                    GroupExists = True
                    MyRS.MoveNext()
                Loop
            End If

            ' Membership is looked up only for an existing role. A role created below starts with
            ' no members.
            If GroupExists Then
                MySQL = "sp_helprolemember 'Report Users'"
                MyRS = MyDB.GetRecordsetFromSQL(MySQL)
                If Not MyRS Is Nothing Then
                    Do While Not MyRS.EOF
                        ' DBgroupExists ends True when UserName, compared without regard to case,
                        ' is already listed as a member of Report Users.
                        If LCase(MyRS.Fields("MemberName").Value) = LCase(UserName) Then
                            DBgroupExists = True
                        End If
                        MyRS.MoveNext()
                    Loop
                    MyRS = Nothing
                End If
            End If

            If MyDB.OpenConnection Then

                If HasReportRights = True Then
                    ' An existing role is assumed to hold its grants already, so none are
                    ' repeated. A new role gets its five grants in a chain that stops at the first
                    ' ExecSQL returning False.
                    If GroupExists = True Then
                        Connected = True
                    Else
                        MySQL = "sp_addrole N'Report Users'"
                        Connected = MyDB.ExecSQL(MySQL)
                        If Connected = True Then
                            MySQL = "GRANT  SELECT  ON [dbo].[Activity]  TO [Report Users]"
                            Connected = MyDB.ExecSQL(MySQL)
                        End If
                        If Connected = True Then
                            MySQL = "GRANT  SELECT  ON [dbo].[ActivityDescription]  TO [Report Users]"
                            Connected = MyDB.ExecSQL(MySQL)
                        End If
                        If Connected = True Then
                            MySQL = "GRANT  SELECT  ON [dbo].[ActivityType]  TO [Report Users]"
                            Connected = MyDB.ExecSQL(MySQL)
                        End If
                        If Connected = True Then
                            MySQL = "GRANT  SELECT  ON [dbo].[ConfigurationParameters]  TO [Report Users]"
                            Connected = MyDB.ExecSQL(MySQL)
                        End If
                        If Connected = True Then
                            MySQL = "GRANT  SELECT  ON [dbo].[UserObject]  TO [Report Users]"
                            Connected = MyDB.ExecSQL(MySQL)
                        End If
                    End If
                    If Connected = True Then
                        ' Skipping a user who is already a member avoids a second sp_addrolemember
                        ' for the same user.
                        If DBgroupExists = False Then
                            MySQL = "sp_addrolemember N'Report Users', N'" & FixQuotes(UserName) & "'"
                            Connected = MyDB.ExecSQL(MySQL)
                        End If
                    End If
                Else
                    If DBgroupExists = True Then
                    End If
                End If
                ' This runs whatever HasReportRights is and whatever the report steps returned.
                ' AdminUser alone picks add or drop.
                If AdminUser Then
                    MySQL = "sp_addrolemember N'Admin User', N'" & FixQuotes(UserName) & "'"
                Else
                    MySQL = "sp_droprolemember 'Admin User', '" & FixQuotes(UserName) & "'"
                End If
                Connected = MyDB.ExecSQL(MySQL)

                MyDB.CloseConnection()
            End If
        End If
        MyDB = Nothing
    End Sub


    ''' <summary>
    ''' Returns True when CurrentVersion is at or above CheckVersion. The versions are compared part
    ''' by part between the dots, with non-digit characters removed and a missing part counted as 0,
    ''' e.g. "2.0.1" against "2.0.0" gives True.
    ''' </summary>
    Public Function DBVersionCheck(ByVal CurrentVersion As String, ByVal CheckVersion As String) As Boolean
        On Error GoTo PROC_ERR

        Dim CurrentParts() As String
        Dim CheckParts() As String
        Dim iPart As Integer
        Dim CurrentPart As Long
        Dim CheckPart As Long

        ' Empty or whitespace-only text on either side gives False before any splitting.
        If Trim(CurrentVersion) = "" Or Trim(CheckVersion) = "" Then
            DBVersionCheck = False
            Exit Function
        End If

        CurrentParts = Split(CurrentVersion, ".")
        CheckParts = Split(CheckVersion, ".")
        ' The loop runs to the longer list's last index, and absent parts count as 0. For example
        ' "2" against "2.0.1" compares 2=2, then 0=0, then 0<1, giving False.
        For iPart = 0 To Max(UBound(CurrentParts), UBound(CheckParts))
            CurrentPart = 0
            CheckPart = 0
            If iPart <= UBound(CurrentParts) Then CurrentPart = VersionPartValue(CurrentParts(iPart))
            If iPart <= UBound(CheckParts) Then CheckPart = VersionPartValue(CheckParts(iPart))
            ' The first unequal part decides the result, and the comparison is numeric. "2.10"
            ' against "2.9" gives True because 10 > 9, where a text comparison would rank "10"
            ' below "9".
            If CurrentPart <> CheckPart Then Return CurrentPart > CheckPart
        Next iPart
        DBVersionCheck = True
        Exit Function

' Any error, including a CLng overflow raised in VersionPartValue for a very long digit run, lands
' here. The function then returns its default False.
PROC_ERR:


        Exit Function

    End Function
    ''' <summary>
    ''' Builds the value from each single character that IsNumeric accepts, dropping the rest.
    ''' "3rc1" gives "31", so 31, and a part with no digits gives 0.
    ''' </summary>
    Private Function VersionPartValue(ByVal Part As String) As Long
        Dim Digits As String = ""
        Dim iChar As Integer
        For iChar = 1 To Len(Part)
            If IsNumeric(Mid(Part, iChar, 1)) Then Digits = Digits & Mid(Part, iChar, 1)
        Next iChar
        If Digits = "" Then Return 0
        Return CLng(Digits)
    End Function
    ''' <summary>
    ''' Doubles every single quote so the text can sit inside a quoted SQL literal. For example a'b
    ''' becomes a''b. Text with no quote is returned unchanged without scanning.
    ''' </summary>
    Public Function FixQuotes(ByVal StringToFix As String) As String
        Dim iLoop As Short
        Dim outString As String
        outString = ""
        If InStr(StringToFix, "'") > 0 Then
            For iLoop = 1 To Len(StringToFix)
                If Mid(StringToFix, iLoop, 1) = "'" Then
                    outString = outString & "''"
                Else
                    outString = outString & Mid(StringToFix, iLoop, 1)
                End If
            Next iLoop
        Else
            outString = StringToFix
        End If
        FixQuotes = outString
    End Function
    Public Function IPAddressIsValid(ByVal strValue As String) As Boolean
        On Error GoTo PROC_ERR
        Dim octetValue, loopCounter As Short
        Dim octets As Object
        Dim tempValid As Boolean

        tempValid = True
        ' Fifteen characters is the length of the longest dotted form, 255.255.255.255.
        If Len(strValue) <= 15 Then
            tempValid = True
        Else
            tempValid = False
        End If
        If tempValid And Len(strValue) > 0 Then
            octets = Split(strValue, ".")
            ' Split gives an upper bound of 3 only when the text has exactly three dots, that is
            ' four parts.
            If UBound(octets) <> 3 Then
                tempValid = False
            Else
                For loopCounter = 0 To 3
                    If IsNumeric(octets(loopCounter)) Then
                        ' octetValue is a Short, so a part such as 99999 overflows on this
                        ' assignment. That error goes to PROC_ERR, which returns False.
                        octetValue = octets(loopCounter)
                    Else
                        tempValid = False
                        Exit For
                    End If
                    ' The loop stops at the first part outside one byte's range, 0 to 255.
                    If octetValue < 0 Or octetValue > 255 Then
                        tempValid = False
                        Exit For
                    End If
                Next loopCounter
            End If
        End If
        If tempValid Then
            Return True
        Else
            Return False
        End If

PROC_ERR:
        ' An overflowing part returns False. Any other error is raised again with this step added
        ' to its source, so callers see an exception and not a return value.
        If TypeOf Err.GetException() Is System.OverflowException Then Return False
        Err.Raise(Err.Number, Err.Source & "->Validing TCP/IP Address", Err.Description)

    End Function ' Validate an IP Address

End Module
