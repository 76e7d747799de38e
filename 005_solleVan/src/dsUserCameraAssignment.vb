''' <summary>
''' Keeps one user's camera assignment in memory and moves it to and from the database through a
''' clsMyConnection created in the constructor. GetData reads the assignment type through
''' sp_GetCameraAssignmentType and, for assigned or visible types, rebuilds a collection of
''' dsCameraSpecial entries keyed by port name. SaveData writes back either that collection or a
''' single all/visible marker. The lookup properties and AddAssignedCamera resolve entries against
''' the dsActiveCameras and dsSystem objects set through the Friend write-only properties, so those
''' must be assigned first. The user-lifecycle methods forward add, delete, password and rights
''' events to one stored procedure.
''' </summary>
<System.Runtime.InteropServices.ProgIdAttribute("dsUserCameraAssignment_NET.dsUserCameraAssignment")> Public Class dsUserCameraAssignment

#Region "IMPLEMENTATION"
    ''' <summary>
    ''' Codes sent as the second argument of sp_UserChanged by ChangeUser, written into the SQL as
    ''' text; for example, UserAdd sends 2.
    ''' </summary>
    Private Const USER_ADD As Short = 2
    Private Const USER_DELETE As Short = 1
    Private Const USER_CHANGEPASSWORD As Short = 3
    Private Const USER_RIGHTSCHANGED As Short = 4

#Region "USER"

    ''' <summary>
    ''' Reports a rights change by sending code 4 through ChangeUser. Any error is re-raised with
    ''' its number and description kept and a suffix appended to its source.
    ''' </summary>
    Public Sub UserRightsChanged(ByVal UserID As String)
        'Called by the calling winsec app
        On Error GoTo ErrHand

        Call ChangeUser(UserID, USER_RIGHTSCHANGED)

        Exit Sub
ErrHand:

        Err.Raise(Err.Number, Err.Source & "->UserDelete", Err.Description)
    End Sub

    ''' <summary>
    ''' The flag is only read here, so ByRef leaves the caller's variable unchanged.
    ''' </summary>
    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub


    ''' <summary>
    ''' Reports the user as deleted by sending code 1 through ChangeUser.
    ''' </summary>
    Public Sub UserDelete(ByVal UserID As String)
        'Called by the calling winsec app
        On Error GoTo ErrHand

        Call ChangeUser(UserID, USER_DELETE)

        Exit Sub
ErrHand:

        Err.Raise(Err.Number, Err.Source & "->UserDelete", Err.Description)
    End Sub
    ''' <summary>
    ''' Renames a user in the database in one of two ways. If a procedure named spUserRenamed
    ''' exists, one call to it does the rename. Otherwise the UserCameraAssignment rows are updated
    ''' directly, and the old name is then reported deleted and the new one added, in that order.
    ''' </summary>
    Public Sub UserRename(ByVal UserID As String, ByVal NewUserID As String)
        'Called by the calling winsec app
        On Error GoTo ErrHand

        Dim SQL As String
        Dim rs As ADODB.Recordset
        Dim useRename As Boolean
        SQL = ""

        ' Nothing happens when the connection details are incomplete. ConnectionInfoValid also
        ' copies the current credentials from the system object into the connection.
        If ConnectionInfoValid() Then

            useRename = False
            ' The query returns a single row whose column Value is 1 when the procedure exists and
            ' 0 otherwise.
            SQL = "if exists (select * from dbo.sysobjects where id = object_id(N'[dbo].[spUserRenamed]') and OBJECTPROPERTY(id, N'IsProcedure') = 1)"
            SQL = SQL & "   Select 1 Value "
            SQL = SQL & "   else select 0 Value "

            rs = mobjMyConnection.GetRecordsetFromSQL(SQL, False)

            ' When no recordset comes back, useRename stays False and the direct-update path runs.
            If Not rs Is Nothing Then

                With rs
                    If .Fields("Value").Value = 1 Then useRename = True


                    .Close()
                    rs = Nothing

                End With
            End If

            If useRename Then
                ' Both names pass through FixQuotes before they are embedded as N'' Unicode
                ' literals, and the client IP address goes in as the third argument.
                SQL = "spUserRenamed N'" & FixQuotes(UserID) & "', N'" & FixQuotes(NewUserID) & "', '" & mobjMySystem.Environment.IPAddress & "'"
                Call mobjMyConnection.ExecSQLFull(SQL, False)

            Else
                ' Both names are trimmed in this branch but not in the procedure call above.
                SQL = "Update UserCameraAssignment Set UserName = N'" & FixQuotes(Trim(NewUserID)) & "' Where UserName = N'" & FixQuotes(Trim(UserID)) & "'"
                Call mobjMyConnection.ExecSQLFull(SQL, False)

                ' The delete event for the old ID is sent before the add event for the new ID,
                ' using codes 1 and 2 through ChangeUser.
                Call UserDelete(UserID)
                Call UserAdd(NewUserID)
            End If
        End If

        Exit Sub
ErrHand:

        Err.Raise(Err.Number, Err.Source & "->UserRename", Err.Description)
    End Sub
    ''' <summary>
    ''' Reports the user as added by sending code 2 through ChangeUser.
    ''' </summary>
    Public Sub UserAdd(ByVal UserID As String)
        On Error GoTo ErrHand

        Call ChangeUser(UserID, USER_ADD)

        Exit Sub
ErrHand:

        Err.Raise(Err.Number, Err.Source & "->UserAdd", Err.Description)
    End Sub
    ''' <summary>
    ''' Reports a password change by sending code 3 through ChangeUser.
    ''' </summary>
    Public Sub UserChangePassword(ByVal UserID As String)
        'Called by the calling winsec app
        On Error GoTo ErrHand

        Call ChangeUser(UserID, USER_CHANGEPASSWORD)

        Exit Sub
ErrHand:

        Err.Raise(Err.Number, Err.Source & "->UserChangePassword", Err.Description)
    End Sub

    ''' <summary>
    ''' Shared path for all user events. It builds one call to sp_UserChanged from the quoted user
    ''' ID, the numeric change code and the quoted client IP. For UserAdd("bob") the text starts
    ''' sp_UserChanged N'bob', 2, and is followed by the IP address in quotes. The call is skipped
    ''' silently when the connection info is not valid.
    ''' </summary>
    Private Sub ChangeUser(ByVal UserID As String, ByVal HowChanged As Short)
        'Called by the calling winsec app
        On Error GoTo ErrHand

        Dim SQL As String


        If ConnectionInfoValid() Then

            'DATABASE PORTION
            SQL = "sp_UserChanged N'" & FixQuotes(UserID) & "', " & CStr(HowChanged) & ", '" & mobjMySystem.Environment.IPAddress & "'"

            Call mobjMyConnection.ExecSQLFull(SQL, False)

        End If


        Exit Sub
ErrHand:

        ' The source is left unchanged here, and each public caller adds its own suffix when it
        ' re-raises.
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub

#End Region

#End Region


#Region "CLASS"

#Region "PROPERTIES and METHODS"



    ''' <summary>
    ''' This must be set before any method that reads credentials, IPCameras, Computers,
    ''' DatabaseInfo or Environment, because those are read from it with no null check.
    ''' </summary>
    Friend WriteOnly Property System_Renamed() As dsSystem
        'When you set this to something your telling the class
        'where is it's parent.  From here you can navigate
        'to whatever you want in the parent
        Set(ByVal Value As dsSystem)
            mobjMySystem = Value
        End Set
    End Property

    ''' <summary>
    ''' Source of details for cameras that are not IP cameras. When it is left unset, the lookups
    ''' below skip those entries.
    ''' </summary>
    Friend WriteOnly Property ActiveCameras() As dsActiveCameras
        Set(ByVal Value As dsActiveCameras)
            mobjActiveCameras = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new Collection of dsZoneCameraData, one entry per assigned camera that can be
    ''' resolved. IP cameras are looked up in the system's IPCameras, with their computer name taken
    ''' from Computers; other cameras come from the active list. Unresolved entries are left out, so
    ''' the result can be shorter than the assignment and is empty when nothing is assigned.
    ''' </summary>
    Public ReadOnly Property AssignedCamerasIncludingIP() As Collection
        Get
            On Error GoTo ErrHandler
            Dim mCameraCol As New Collection
            Dim ldsCamera As dsActiveCamera
            Dim ldsCamSpec As dsCameraSpecial
            Dim IPCam As dsIPCamera
            Dim ZoneCamData As dsZoneCameraData
            'Security Camera Stuff
            If Not mCamPointers Is Nothing Then
                If mCamPointers.Count > 0 Then

                    For Each ldsCamSpec In mCamPointers

                        ZoneCamData = New dsZoneCameraData
                        ZoneCamData.CameraID = ldsCamSpec.CameraID
                        ZoneCamData.CameraPortName = ldsCamSpec.CameraPortName
                        ZoneCamData.IsIPCamera = ldsCamSpec.IsIPCamera


                        If ZoneCamData.IsIPCamera Then
                            IPCam = mobjMySystem.IPCameras.GetIPCameraByCameraID(ZoneCamData.CameraID)
                            If Not IPCam Is Nothing Then
                                ZoneCamData.Description = IPCam.Description
                                ZoneCamData.CameraName = IPCam.CameraName
                                ZoneCamData.PTZCamera = IPCam.PTZCamera
                                ZoneCamData.CachedPreAlarmTime = IPCam.CachePreAlarmTime
                                ZoneCamData.InputNumberZeroBased = IPCam.InputNumOnVAU_ZeroBased
                                Dim ldsComp As dsComputer
                                ldsComp = mobjMySystem.Computers.GetByComputerID(IPCam.ComputerID)
                                ' When the IP camera's computer ID is not found, ComputerName
                                ' stays unset but the entry is still added.
                                If Not ldsComp Is Nothing Then
                                    ZoneCamData.ComputerName = ldsComp.ComputerName
                                End If
                                IPCam = Nothing
                                mCameraCol.Add(ZoneCamData)
                            End If
                        Else

                            If Not mobjActiveCameras Is Nothing Then

                                If mobjActiveCameras.Count > 0 Then
                                    ' The ID is checked with CameraIsInList before Item is read,
                                    ' so a camera missing from the active list is skipped.
                                    If mobjActiveCameras.CameraIsInList("", ZoneCamData.CameraID) Then
                                        ldsCamera = mobjActiveCameras.Item(ZoneCamData.CameraID)
                                        If Not ldsCamera Is Nothing Then
                                            ZoneCamData.Description = ldsCamera.Description
                                            ZoneCamData.CameraName = ldsCamera.CameraName
                                            ZoneCamData.PTZCamera = ldsCamera.PTZCamera
                                            ZoneCamData.CachedPreAlarmTime = ldsCamera.Details.CachedPreAlarmTime
                                            ZoneCamData.InputNumberZeroBased = ldsCamera.InputNumOnVAU_ZeroBased
                                            ZoneCamData.ComputerName = ldsCamera.ComputerName
                                            ldsCamera = Nothing
                                            mCameraCol.Add(ZoneCamData)
                                        End If

                                    End If
                                End If

                            End If

                        End If
                    Next

                End If
            End If
EXITTHIS:
            ldsCamSpec = Nothing

            ZoneCamData = Nothing
            ldsCamera = Nothing


            ' The collection is handed to the caller before the local reference is cleared.
            AssignedCamerasIncludingIP = mCameraCol
            mCameraCol = Nothing
            Exit Property

ErrHandler:
            Err.Raise(Err.Number, Err.Source & "->dsUserCameraAssignment.AssignedCamerasIncludingIP", Err.Description)
            Resume EXITTHIS
        End Get
    End Property

    ''' <summary>
    ''' Returns a new dsActiveCameras holding the active cameras whose IDs appear in the assignment,
    ''' so IP cameras that are not in the active list are left out. When nothing is assigned, or the
    ''' active list is unset or empty, it returns an empty dsActiveCameras and never Nothing.
    ''' </summary>
    Public ReadOnly Property AssignedCameras() As dsActiveCameras
        Get

            Dim ldsCams As dsActiveCameras
            Dim ldsCamSpec As dsCameraSpecial
            If Not mCamPointers Is Nothing Then
                If (mCamPointers.Count > 0) AndAlso (Not mobjActiveCameras Is Nothing) AndAlso (mobjActiveCameras.Count > 0) Then

                    ldsCams = New dsActiveCameras

                    For Each ldsCamSpec In mCamPointers

                        If mobjActiveCameras.CameraIsInList("", ldsCamSpec.CameraID) Then
                            ldsCams.AddByObject(mobjActiveCameras.Item(ldsCamSpec.CameraID))
                        End If

                    Next

                End If
            End If

            If Not ldsCams Is Nothing Then
                AssignedCameras = ldsCams
                ldsCams = Nothing
            Else
                AssignedCameras = New dsActiveCameras
            End If

        End Get
    End Property

    ''' <summary>
    ''' Changing to a different ID discards the loaded cameras and resets the type to unknown, so
    ''' one user's data is not carried over to another; setting the same ID keeps them. GetData or
    ''' Refresh must run afterwards to load the new user.
    ''' </summary>
    Public Property UserID() As String
        Get
            UserID = mvarUserID
        End Get
        Set(ByVal Value As String)
            If Value <> mvarUserID Then
                mCamPointers = New Collection
                mvarAssignmentType = dsCameraAssignmentType.dsUnknownCameras
            End If
            mvarUserID = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting All or Visible clears the camera collection, because SaveData stores those types as
    ''' one marker. Setting Assigned or Unknown keeps the collection.
    ''' </summary>
    Public Property AssignmentType() As dsCameraAssignmentType
        Get
            AssignmentType = mvarAssignmentType
        End Get
        Set(ByVal Value As dsCameraAssignmentType)
            mvarAssignmentType = Value
            If (mvarAssignmentType = dsCameraAssignmentType.dsAllCameras) Or (mvarAssignmentType = dsCameraAssignmentType.dsVisibleCameras) Then
                mCamPointers = New Collection
            End If
        End Set
    End Property

#Region "UserCameraAssignment"
    ''' <summary>
    ''' dsUnknownCameras is the value after a user change and before loading; GetData always sets
    ''' one of the other three.
    ''' </summary>
    Public Enum dsCameraAssignmentType
        dsUnknownCameras
        dsAllCameras
        dsVisibleCameras
        dsAssignedCameras
    End Enum

    Private mvarUserID As String
    Private mvarAssignmentType As dsCameraAssignmentType
    Private mobjActiveCameras As dsActiveCameras
    ''' <summary>
    ''' Holds the assigned cameras as dsCameraSpecial items keyed by CameraPortName, so a second Add
    ''' with the same port name raises an error.
    ''' </summary>
    Private mCamPointers As Collection

    Private mobjMySystem As dsSystem

    Private mobjMyConnection As clsMyConnection

    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            ConnectionInfo = mobjMyConnection

        End Get
    End Property

    ''' <summary>
    ''' Loads the assignment for mvarUserID. The type defaults to Assigned and switches to All or
    ''' Visible when a row from sp_GetCameraAssignmentType has CameraName camera_all or
    ''' camera_visible, ignoring case and surrounding spaces. When several such rows come back, the
    ''' last one decides. Only for Assigned or Visible is the camera collection rebuilt: from
    ''' sp_GetAssignedCameras for this user, or from sp_GetVisibleCameras, which takes no user
    ''' argument.
    ''' </summary>
    Friend Sub GetData()
        Dim blnV2 As Boolean
        Dim ldsCamSpec As dsCameraSpecial
        Dim rs As ADODB.Recordset
        Dim mvarCamera As String

        blnV2 = False

        If ConnectionInfoValid() Then
            Dim SQL As String
            SQL = "sp_GetCameraAssignmentType N'" & FixQuotes(mvarUserID) & "'"

            rs = mobjMyConnection.GetRecordsetFromSQL(SQL, False)
            ' Set before the rows are read, so a user with no marker row is treated as Assigned.
            ' When the recordset is Nothing, the camera collection is left as it was.
            mvarAssignmentType = dsCameraAssignmentType.dsAssignedCameras

            If Not rs Is Nothing Then

                With rs
                    Do While Not .EOF
                        mvarCamera = LCase(Trim(CStr(.Fields("CameraName").Value)))

                        If LCase(mvarCamera) = "camera_all" Then

                            mvarAssignmentType = dsCameraAssignmentType.dsAllCameras

                        ElseIf LCase(mvarCamera) = "camera_visible" Then

                            mvarAssignmentType = dsCameraAssignmentType.dsVisibleCameras

                        End If

                        .MoveNext()
                    Loop

                    .Close()
                    rs = Nothing

                End With

                If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("3.0.0.0") Then
                    If mobjMySystem.IPCameras.Count > 0 Then
                        blnV2 = True
                    End If
                End If

                ' Fill in the Cameras array
                If (mvarAssignmentType = dsCameraAssignmentType.dsAssignedCameras) Or (mvarAssignmentType = dsCameraAssignmentType.dsVisibleCameras) Then
                    If mvarAssignmentType = dsCameraAssignmentType.dsAssignedCameras Then
                        SQL = "sp_GetAssignedCameras N'" & FixQuotes(mvarUserID) & "'"
                    Else
                        SQL = "sp_GetVisibleCameras "
                    End If
                    rs = mobjMyConnection.GetRecordsetFromSQL(SQL, False)

                    ' A fresh collection replaces the old one before reading, so old entries are
                    ' dropped even when the query returns no rows.
                    mCamPointers = New Collection
                    If Not rs Is Nothing Then

                        With rs
                            Do While Not .EOF

                                ldsCamSpec = New dsCameraSpecial

                                ' CShort raises an overflow error, which reaches the caller, for a
                                ' CameraId outside the Short range.
                                ldsCamSpec.CameraID = CShort(.Fields("CameraId").Value)
                                ldsCamSpec.CameraPortName = CStr(.Fields("CameraPortName").Value)
                                If blnV2 Then
                                    ldsCamSpec.IsIPCamera = mobjMySystem.IPCameras.IPCameraExistsCameraID(ldsCamSpec.CameraID)
                                End If
                                ' A port name that appears twice in the result makes Add raise an
                                ' error, because the port name is the key.
                                mCamPointers.Add(ldsCamSpec, ldsCamSpec.CameraPortName)
                                ldsCamSpec = Nothing
                                .MoveNext()
                            Loop

                            .Close()
                            rs = Nothing
                        End With
                    End If

                End If

            End If

        End If
    CLEANUP:


        If Not ldsCamSpec Is Nothing Then
            ldsCamSpec = Nothing
        End If
        If Not rs Is Nothing Then rs.Close() : rs = Nothing

    End Sub



    ''' <summary>
    ''' Writes the in-memory assignment back. For All or Visible, one sp_SetAssignedCameras call
    ''' stores the marker CAMERA_ALL or CAMERA_VISIBLE. Otherwise the user's rows are deleted and
    ''' one sp_AssignUserCamera call is made per collected port name, stopping at the first failure.
    ''' A blank user ID or invalid connection info makes it do nothing. Any failure ends with error
    ''' 100 carrying the connection's last error description.
    ''' </summary>
    Public Sub SaveData()
        Dim blnSuccess As Boolean
        Dim SQL As String
        Dim ldsCameraSpecial As dsCameraSpecial
        Dim SomeFailed As Boolean
        Dim sAllVisible As String

        If ConnectionInfoValid() Then

            SomeFailed = False
            If (Trim(mvarUserID) <> "") Then
                If (AssignmentType = dsCameraAssignmentType.dsAllCameras) Or (AssignmentType = dsCameraAssignmentType.dsVisibleCameras) Then

                    If AssignmentType = dsCameraAssignmentType.dsAllCameras Then
                        sAllVisible = "'CAMERA_ALL'"
                    Else
                        sAllVisible = "'CAMERA_VISIBLE'"
                    End If

                    SQL = "sp_SetAssignedCameras '" & FixQuotes(mvarUserID) & "', " & sAllVisible

                    ' Databases that pass the "2.0.0" check also receive the client IP address as
                    ' a third argument.
                    If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
                        SQL = SQL + " , '" & mobjMySystem.Environment.IPAddress & "'"
                    End If

                    blnSuccess = mobjMyConnection.ExecSQLFull(SQL, False)
                    If Not blnSuccess Then SomeFailed = True

                Else

                    'Delete all entries for this user
                    blnSuccess = mobjMyConnection.OpenConnection()
                    ' The delete and the inserts are bracketed by an explicit OpenConnection and a
                    ' CloseConnection, and the close runs whether or not they succeeded.
                    If blnSuccess Then

                        If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
                            SQL = "sp_DeleteUserCameraAssignment N'" & FixQuotes(mvarUserID) & "', '" & mobjMySystem.Environment.IPAddress & "'"
                        Else
                            SQL = "delete UserCameraAssignment where UserName = N'" & FixQuotes(mvarUserID) & "'"
                        End If

                        ' When the delete fails, no inserts are attempted.
                        blnSuccess = mobjMyConnection.ExecSQL(SQL, False)

                        'Add entries for this user
                        If blnSuccess Then
                            ' An empty collection saves a user with no assigned cameras: the
                            ' delete runs and nothing is inserted.
                            If mCamPointers.Count > 0 Then
                                For Each ldsCameraSpecial In mCamPointers
                                    SQL = "sp_AssignUserCamera N'" & FixQuotes(mvarUserID) & "', N'" & FixQuotes(ldsCameraSpecial.CameraPortName) & "'"
                                    blnSuccess = mobjMyConnection.ExecSQL(SQL, False)
                                    If Not blnSuccess Then
                                        SomeFailed = True
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If

                    ' Catches a failed OpenConnection or a failed delete, since neither sets
                    ' SomeFailed on its own.
                    If Not blnSuccess Then SomeFailed = True
                    blnSuccess = mobjMyConnection.CloseConnection()

                End If
                ' A failed statement is raised with the connection's error, once it is closed.
                If SomeFailed Then Err.Raise(100, "", "Error saving the cameras of " & mvarUserID & vbNewLine & mobjMyConnection.ErrorDescription)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reloads from the database only when the user ID is not blank; with a blank ID the current
    ''' state is kept.
    ''' </summary>
    Public Sub Refresh()
        If Trim(mvarUserID) <> "" Then
            Call GetData()
        End If
    End Sub

    ''' <summary>
    ''' Empties the assignment in memory only. For an Assigned user, the next SaveData then deletes
    ''' the stored rows and inserts none.
    ''' </summary>
    Public Sub ClearAssignedCameras()
        mCamPointers = New Collection
    End Sub

    ''' <summary>
    ''' Looks for an assigned camera whose name equals CameraName. The name comes from IPCameras for
    ''' IP entries and from the active list for the others, and entries that cannot be resolved are
    ''' skipped. It returns False when the collection is Nothing or empty.
    ''' </summary>
    Public Function CameraExistsByCameraName(ByVal CameraName As String) As Boolean
        On Error GoTo ErrHand

        Dim ldsCamera As dsActiveCamera
        Dim blnExists As Boolean
        Dim ldsCamSpec As dsCameraSpecial
        Dim ADim As dsIPCamera


        blnExists = False
        If Not mCamPointers Is Nothing Then

            For Each ldsCamSpec In mCamPointers
                If ldsCamSpec.IsIPCamera Then
                    ADim = mobjMySystem.IPCameras.GetIPCameraByCameraID(ldsCamSpec.CameraID)
                    If Not ADim Is Nothing Then
                        If ADim.CameraName = CameraName Then
                            blnExists = True
                            Exit For
                        Else
                            ADim = Nothing
                        End If
                    End If
                Else
                    If Not mobjActiveCameras Is Nothing Then
                        ' Item is read directly, without the CameraIsInList check used in the
                        ' properties above; any error from it reaches ErrHand and is re-raised.
                        ldsCamera = mobjActiveCameras.Item(ldsCamSpec.CameraID)
                        If Not ldsCamera Is Nothing Then
                            If ldsCamera.CameraName = CameraName Then
                                blnExists = True
                                Exit For
                            Else
                                ldsCamera = Nothing
                            End If
                        End If
                    End If
                End If

            Next
        End If

CleanupNow:
        ldsCamera = Nothing
        ADim = Nothing
        ldsCamSpec = Nothing

        CameraExistsByCameraName = blnExists
        Exit Function

ErrHand:

        Err.Raise(Err.Number, Err.Source & "->dsUserCameraAssignment.CameraExistsByCameraName", Err.Description)

        Resume CleanupNow

    End Function


    ''' <summary>
    ''' Uses the collection's key lookup: Item raises for an unknown port name and the handler turns
    ''' that into False. Any other error also returns False, including when the collection is
    ''' Nothing. With one entry keyed "A", "A" gives True and "B" gives False; Visual Basic
    ''' Collection keys ignore case.
    ''' </summary>
    Public Function CameraExistsByPortName(ByVal CameraPortName As String) As Boolean
        On Error GoTo ErrHand

        Dim ADim As dsCameraSpecial

        ADim = mCamPointers.Item(CameraPortName)

        ADim = Nothing
        CameraExistsByPortName = True


        Exit Function
ErrHand:
        ADim = Nothing

        CameraExistsByPortName = False

    End Function

    ''' <summary>
    ''' Default property. As a side effect, setting UserID and calling Refresh reloads this object
    ''' for that user and replaces whatever was loaded before. With All, every port is allowed; with
    ''' Visible or Assigned, the port is compared by string equality against the loaded entries.
    ''' Unknown or an empty list gives False.
    ''' </summary>
    Default Friend ReadOnly Property UserHasAccessToCamera(ByVal CameraPortName As String, ByVal UserID As String) As Boolean
        Get

            Dim blnUserHasAccess As Boolean
            Dim ldsCamSpec As dsCameraSpecial

            blnUserHasAccess = False
            Me.UserID = UserID
            Call Refresh()

            If mvarAssignmentType = dsCameraAssignmentType.dsAllCameras Then

                blnUserHasAccess = True

            ElseIf Not mCamPointers Is Nothing Then
                For Each ldsCamSpec In mCamPointers
                    If ldsCamSpec.CameraPortName = CameraPortName Then
                        blnUserHasAccess = True
                        Exit For
                    End If
                Next

            End If

            If Not ldsCamSpec Is Nothing Then
                ldsCamSpec = Nothing
            End If
            UserHasAccessToCamera = blnUserHasAccess

        End Get
    End Property

    Public Sub AddAssignedCamera(ByVal CameraName As String)
        On Error GoTo ErrHand

        Dim ADim As dsCameraSpecial
        Dim ldsCam As dsActiveCamera
        Dim IPCam As dsIPCamera

        If Not mobjActiveCameras Is Nothing Then
            ldsCam = mobjActiveCameras.CameraByCameraName(CameraName)
        End If

        If ldsCam Is Nothing Then
            If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("3.0.0.0") Then

                IPCam = mobjMySystem.IPCameras.GetIPCameraByCameraName(CameraName)
                If Not IPCam Is Nothing Then

                    ADim = New dsCameraSpecial
                    ' CShort narrows the ID, so an ID beyond the Short range raises an error that
                    ' ErrHand re-raises.
                    ADim.CameraID = CShort(IPCam.CameraID)
                    ADim.CameraPortName = IPCam.PortName
                    ADim.IsIPCamera = True
                    IPCam = Nothing
                End If
            End If

        Else

            ADim = New dsCameraSpecial
            ADim.CameraID = CShort(ldsCam.CameraID)
            ADim.CameraPortName = ldsCam.CameraPortName
            ADim.IsIPCamera = False

            ldsCam = Nothing
        End If


        If Not ADim Is Nothing Then

            ' The empty Then branch leaves an existing port untouched, which avoids the
            ' duplicate-key error that Add would raise.
            If CameraExistsByPortName(ADim.CameraPortName) Then
            Else

                mCamPointers.Add(ADim, ADim.CameraPortName)
            End If
        End If
EXITTHIS:
        If Not ADim Is Nothing Then ADim = Nothing
        If Not ldsCam Is Nothing Then ldsCam = Nothing
        If Not IPCam Is Nothing Then IPCam = Nothing


        Exit Sub
ErrHand:

        Err.Raise(Err.Number, Err.Source & "->dsUserCameraAssignment.AddAssignedCamera", Err.Description)
        Resume EXITTHIS
    End Sub

#End Region

#End Region


#Region "Generic Items Used by This Class"


    ''' <summary>
    ''' When a connection object exists, it first copies the login name, password and server address
    ''' from the system object, so changes there apply to the next database call. With no connection
    ''' object, for example after PrepareDestroy, it returns False without touching anything.
    ''' </summary>
    Private Function ConnectionInfoValid() As Boolean
        'Detects if MyConnection has been properly initialized with all needed info
        If mobjMyConnection Is Nothing Then
            ConnectionInfoValid = False

        Else

            With mobjMyConnection
                .UserName = mobjMySystem.UserID
                .Password = mobjMySystem.Password
                .ServerIP = mobjMySystem.TCPIPAddress
            End With

            ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid

        End If
    End Function

    Private Sub Class_Initialize_Renamed()
        mobjMyConnection = New clsMyConnection
    End Sub

    ''' <summary>
    ''' The constructor creates the connection object, so every database method can reach
    ''' ConnectionInfoValid from the start.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Drops every reference, including the connection. Afterwards ConnectionInfoValid returns
    ''' False, so GetData, SaveData and the user-event methods skip their database work.
    ''' </summary>
    Friend Sub PrepareDestroy()
        If Not mobjMySystem Is Nothing Then mobjMySystem = Nothing
        If Not mobjActiveCameras Is Nothing Then mobjActiveCameras = Nothing

        If mCamPointers IsNot Nothing Then mCamPointers = Nothing
        If Not mobjMyConnection Is Nothing Then mobjMyConnection = Nothing

    End Sub

    Private Sub Class_Terminate_Renamed()
        If Not mobjMySystem Is Nothing Then mobjMySystem = Nothing
        If Not mobjActiveCameras Is Nothing Then mobjActiveCameras = Nothing
        If mCamPointers IsNot Nothing Then mCamPointers = Nothing
        If Not mobjMyConnection Is Nothing Then mobjMyConnection = Nothing

    End Sub

#End Region

#End Region

End Class
