' Keeps an in-memory collection of camera groups, keyed by lowercased group name, and keeps it in
' step with a database reached through clsMyConnection. GetData (called by Refresh) rebuilds the
' collection from stored procedures, and the database version reported by DatabaseInfo decides
' which of two result layouts it reads. The save, rename and delete methods send stored-procedure
' calls and change the collection only after the database call reports success. System_Renamed and
' ActiveCameras must be set before Refresh or any save, because GetData, ConnectionInfoValid and
' the command builders dereference both objects. PrepareDestroy releases everything, and the
' object cannot be used after it.
Imports System.Math

<System.Runtime.InteropServices.ProgId("dsCameraGroups_NET.dsCameraGroups")> Public Class dsCameraGroups
    Implements System.Collections.IEnumerable
    Private mobjMyConnection As clsMyConnection 'a connection to a database
    ''' <summary>
    ''' Resolves camera names to database camera IDs when commands are built, and is handed to every
    ''' group this class creates so each group can resolve its own cameras.
    ''' </summary>
    Private mobjActiveCameras As dsActiveCameras
    ''' <summary>
    ''' Supplies the database version checks, the login credentials copied into the connection, the
    ''' client IP address sent with newer stored procedures, and the IP camera list used as a
    ''' fallback lookup.
    ''' </summary>
    Private mobjMySystem As dsSystem 
	'local variable to hold collection
    Private mCol As Collection

    ''' <summary>
    ''' Does a linear scan through GetGroupByID rather than a keyed lookup, because the collection
    ''' is keyed by name, not by ID.
    ''' </summary>
    Public Function GroupIDExists(GroupID As Integer) As Boolean
        Dim objCamGrp As dsCameraGroup
        'determine if the camera group exists or not
        objCamGrp = GetGroupByID(GroupID)
        If objCamGrp Is Nothing Then
            GroupIDExists = False
        Else
            objCamGrp = Nothing
            GroupIDExists = True
        End If
    End Function

    ''' <summary>
    ''' Only reads the flag and copies it onto the shared connection object, so it affects every
    ''' later database call this class makes.
    ''' </summary>
    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub

    ''' <summary>
    ''' Walks the collection in insertion order and stops at the first group whose GroupID matches;
    ''' newly created groups that are still unsaved all have ID 0, so asking for 0 returns the first
    ''' of them.
    ''' </summary>
    Public Function GetGroupByID(GroupID As Integer) As dsCameraGroup
        Dim objCam As dsCameraGroup
        Dim objCamGrp As dsCameraGroup = Nothing
        Dim flgFound As Boolean

        flgFound = False
        For Each objCam In mCol
            If objCam.GroupID = GroupID Then
                flgFound = True
                Exit For
            End If
        Next

        ' After Exit For the loop variable still holds the matching group; without flgFound, a
        ' miss would instead return the last group visited, so the flag decides between that
        ' object and Nothing.
        If flgFound Then : objCamGrp = objCam
        End If

        objCam = Nothing

        GetGroupByID = objCamGrp
    End Function
    ''' <summary>
    ''' Replaces the whole collection with database contents, which discards any unsaved in-memory
    ''' edits; if the connection information is not valid, GetData leaves the current collection
    ''' untouched.
    ''' </summary>
    Public Sub Refresh()


        Call GetData()

    End Sub

    ''' <summary>
    ''' A keyed lookup on the lowercased name that returns Nothing both for an unknown name and for
    ''' any error raised during the lookup, so callers cannot tell those two cases apart.
    ''' </summary>
    Public Function GroupByName(ByVal GroupName As String) As dsCameraGroup

        On Error GoTo Err_Renamed

        If (mCol.Contains(LCase(GroupName))) Then
            GroupByName = mCol.Item(LCase(GroupName))
        Else
            GroupByName = Nothing
        End If

        Exit Function
Err_Renamed:
        GroupByName = Nothing
    End Function

	''' <summary>
	''' Returns False rather than raising when the lookup fails for any reason, which lets the save,
	''' delete and rename paths use it as a plain guard.
	''' </summary>
	Public Function GroupExists(ByVal GroupName As String) As Boolean
		
		On Error GoTo Err_Renamed
		
		GroupExists = mCol.Contains(LCase(GroupName))
		
		Exit Function
Err_Renamed: 
		GroupExists = False
		
	End Function
	
    ''' <summary>
    ''' Removes the group from the collection only when the database call reports success, so a
    ''' failed delete leaves memory and database consistent; returns False for an invalid
    ''' connection, an unknown name or a failed call.
    ''' </summary>
    Public Function DeleteGroup(ByVal GroupName As String) As Boolean
        Dim ReturnValue As Boolean
        Dim objGroup As dsCameraGroup
        Dim strSQL As String
        Dim objDDBI As dsDatabaseInfo

        ReturnValue = False
        If ConnectionInfoValid() Then
            If GroupExists(GroupName) Then
                'get the actual group record
                objGroup = mCol.Item(LCase(GroupName))
                objDDBI = mobjMySystem.DatabaseInfo
                ' From version 2.0.0 the delete procedure also receives the client IP; for GroupID
                ' 7 the statement is sp_DeleteCameraGroup 7 followed by the quoted IP after
                ' fixquotes, while older databases get sp_CameraGroup_delete_ForCamGrpID 7 with no
                ' IP.
                If objDDBI.DatabaseVersionCheck("2.0.0") Then
                    strSQL = "sp_DeleteCameraGroup " & objGroup.GroupID
                    strSQL = strSQL & ", '" & fixquotes(mobjMySystem.Environment.IPAddress) & "'"

                Else
                    strSQL = "sp_CameraGroup_delete_ForCamGrpID " & objGroup.GroupID
                End If
                ' The group ID is read from the in-memory object, so the database row deleted is
                ' the one that was loaded or saved under that ID.
                If mobjMyConnection.ExecSQLFull(strSQL, False) Then
                    Call Remove(LCase(GroupName))
                    ReturnValue = True
                End If
            End If
        End If
        If Not objGroup Is Nothing Then : objGroup = Nothing
        End If
        DeleteGroup = ReturnValue
    End Function

    ''' <summary>
    ''' Renames in the database first, then swaps the in-memory entry for a fresh group object under
    ''' the new key; returns False when the names are equal, the old group is missing, the
    ''' connection is invalid or the statement fails.
    ''' </summary>
    Public Function RenameGroup(ByVal OldGroupName As String, NewGroupName As String) As Boolean
        Dim objDDBI As dsDatabaseInfo
        Dim objOldGroup As dsCameraGroup
        Dim objNewGroup As dsCameraGroup
        Dim strSQL As String

        On Error GoTo RenameErr

        ' The comparison is case-sensitive, so "Lobby" to "lobby" proceeds: Remove drops key
        ' "lobby" and Add puts it back with the new spelling in GroupName.
        If OldGroupName <> NewGroupName And GroupExists(OldGroupName) Then
            If ConnectionInfoValid() Then
                'get the old actual group
                objOldGroup = mCol.Item(LCase(OldGroupName))
                objDDBI = mobjMySystem.DatabaseInfo
                If objDDBI.DatabaseVersionCheck("2.0.0") Then
                    ' Both statements pass the new name as an N'' literal through fixquotes; only
                    ' databases at 2.0.0 or later also receive the client IP.
                    strSQL = "sp_CameraGroupRename " & objOldGroup.GroupID & ", N'" & fixquotes(NewGroupName) & "', '" _
                            & fixquotes(mobjMySystem.Environment.IPAddress) & "'"

                Else
                    strSQL = "sp_CameraGroupRename " & objOldGroup.GroupID & ", N'" & fixquotes(NewGroupName) & "'"
                End If
                ' Remove lowercases its key itself, so passing the caller's spelling of the old
                ' name is enough to find the entry.
                If mobjMyConnection.ExecSQLFull(strSQL, False) Then
                    Call Remove(OldGroupName)
                    objNewGroup = Add(NewGroupName)
                    ' Add only sets the name and active cameras, so the ID, camera list and audio
                    ' list are copied from the old object to keep the renamed group complete.
                    objNewGroup.GroupID = objOldGroup.GroupID
                    objNewGroup.MyCams = objOldGroup.MyCams
                    objNewGroup.MyAudio = objOldGroup.MyAudio
                    objOldGroup = Nothing
                    objNewGroup = Nothing
                    RenameGroup = True
                Else
                    RenameGroup = False
                End If
            End If
        End If

        Exit Function
RenameErr:
        RenameGroup = False
        ' Re-raising after setting False means callers see the error, not a False result, whenever
        ' any step raises.
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Function

    ''' <summary>
    ''' Saves one in-memory group to a database at version 2.0.0 or later, choosing insert or update
    ''' by its GroupID; older databases and unknown names return Nothing without doing anything, and
    ''' a failed save raises error 100.
    ''' </summary>
    Public Function SaveCameraGroup(GroupName As String) As Object
        Dim objDDBI As dsDatabaseInfo
        Dim objCamGroup As dsCameraGroup

        SaveCameraGroup = Nothing
        On Error GoTo Err_Renamed


        objDDBI = mobjMySystem.DatabaseInfo
        If objDDBI.DatabaseVersionCheck("2.0.0") Then
            If GroupExists(Trim(GroupName)) Then
                ' The name is trimmed and lowercased here to match the key used when the group was
                ' added; GroupExists already lowercases internally.
                objCamGroup = mCol(Trim(LCase(GroupName)))
                'see if we are doing an edit or add
                If objCamGroup.GroupID = 0 Then
                    '0 means new camera group
                    If (Not AddNewGroup2(objCamGroup)) Then : Err.Raise(100, "SaveCameraGroup", "Error trying to save this camera group.")
                    End If
                Else
                    'update an existing cam group
                    If (Not UpdateExistingGroup2(objCamGroup)) Then : Err.Raise(100, "SaveCameraGroup", "Error trying to save this camera group.")
                    End If
                End If
                'assume update worked, set back to not changed
                objCamGroup.AudioChanged = False
                objCamGroup = Nothing
            End If
        End If
        Exit Function
Err_Renamed:
        ' Any error, including the error 100 raised above, is passed on to the caller with its
        ' original number, source and description.
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Builds a stored-procedure command for the older table layout with one name-or-ID parameter
    ''' and nine camera ID parameters; each camera name is resolved to its CameraID through
    ''' mobjActiveCameras, and an empty name becomes DBNull.
    ''' </summary>
    Private Function AddParms(ByVal CommandText As String, ByVal GroupName As String, ByVal GroupID As Integer, ByVal Cam1 As String, ByVal Cam2 As String, _
    ByVal Cam3 As String, ByVal Cam4 As String, ByVal Cam5 As String, ByVal Cam6 As String, ByVal Cam7 As String, ByVal Cam8 As String, _
    ByVal Cam9 As String) As ADODB.Command
        Dim objCmd As New ADODB.Command
        Dim objCam As dsActiveCamera
        On Error GoTo Err_Renamed


        objCmd.CommandText = CommandText
        objCmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc

        With mobjMyConnection
            ' A non-empty name wins over the ID, so inserts pass a name with ID 0 and updates pass
            ' "" with the real ID; if both are empty or non-positive no group parameter is added.
            If GroupName <> "" Then
                Call .AddParamToCommand(objCmd, "CameraGroupName", ADODB.DataTypeEnum.adChar, ADODB.ParameterDirectionEnum.adParamInput, 20, Trim(GroupName))
            ElseIf GroupID > 0 Then
                Call .AddParamToCommand(objCmd, "CameraGroupId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, GroupID)
            End If
            ' The nine camera slots map one-to-one onto Camera1Id through Camera9Id in order, so a
            ' gap such as an empty Cam2 with a set Cam3 sends NULL for Camera2Id and keeps
            ' Camera3Id in the third slot.
            If Cam1 = "" Then
                Call .AddParamToCommand(objCmd, "Camera1Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, DBNull.Value)
            Else
                ' A name not present in the active camera list makes this lookup fail or return
                ' Nothing, and either outcome ends in the error handler below, which stops the
                ' whole command build.
                objCam = mobjActiveCameras(Cam1)
                Call .AddParamToCommand(objCmd, "Camera1Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, objCam.CameraID)
            End If
            If Cam2 = "" Then
                Call .AddParamToCommand(objCmd, "Camera2Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, DBNull.Value)
            Else
                objCam = mobjActiveCameras(Cam2)
                Call .AddParamToCommand(objCmd, "Camera2Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, objCam.CameraID)
            End If
            If Cam3 = "" Then
                Call .AddParamToCommand(objCmd, "Camera3Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, DBNull.Value)
            Else
                objCam = mobjActiveCameras(Cam3)
                Call .AddParamToCommand(objCmd, "Camera3Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, objCam.CameraID)
            End If
            If Cam4 = "" Then
                Call .AddParamToCommand(objCmd, "Camera4Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, DBNull.Value)
            Else
                objCam = mobjActiveCameras(Cam4)
                Call .AddParamToCommand(objCmd, "Camera4Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, objCam.CameraID)
            End If
            If Cam5 = "" Then
                Call .AddParamToCommand(objCmd, "Camera5Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, DBNull.Value)
            Else
                objCam = mobjActiveCameras(Cam5)
                Call .AddParamToCommand(objCmd, "Camera5Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, objCam.CameraID)
            End If
            If Cam6 = "" Then
                Call .AddParamToCommand(objCmd, "Camera6Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, DBNull.Value)
            Else
                objCam = mobjActiveCameras(Cam6)
                Call .AddParamToCommand(objCmd, "Camera6Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, objCam.CameraID)
            End If
            If Cam7 = "" Then
                Call .AddParamToCommand(objCmd, "Camera7Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, DBNull.Value)
            Else
                objCam = mobjActiveCameras(Cam7)
                Call .AddParamToCommand(objCmd, "Camera7Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, objCam.CameraID)
            End If
            If Cam8 = "" Then
                Call .AddParamToCommand(objCmd, "Camera8Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, DBNull.Value)
            Else
                objCam = mobjActiveCameras(Cam8)
                Call .AddParamToCommand(objCmd, "Camera8Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, objCam.CameraID)
            End If
            If Cam9 = "" Then
                Call .AddParamToCommand(objCmd, "Camera9Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, DBNull.Value)
            Else
                objCam = mobjActiveCameras(Cam9)
                Call .AddParamToCommand(objCmd, "Camera9Id", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, objCam.CameraID)
            End If
        End With

        ' The caller receives the command; clearing the local reference does not affect the
        ' returned object.
        AddParms = objCmd
        objCmd = Nothing

        Exit Function
Err_Renamed:
        ' Appends "->AddParms" to the source so the error text records the path through this
        ' method.
        Err.Raise(Err.Number, Err.Source & " ->AddParms ", Err.Description)
    End Function

    ''' <summary>
    ''' Update path for databases below 2.0.0: sends the nine camera slots for the group's ID, then
    ''' rebuilds the in-memory camera list to match.
    ''' </summary>
    Private Function UpdateExistingGroup(ByVal GroupName As String, ByVal Cam1 As String, ByVal Cam2 As String, _
    ByVal Cam3 As String, ByVal Cam4 As String, ByVal Cam5 As String, ByVal Cam6 As String, ByVal Cam7 As String, _
    ByVal Cam8 As String, ByVal Cam9 As String) As Boolean
        Dim objCmd As ADODB.Command
        Dim objGroup As dsCameraGroup

        On Error GoTo Err_Renamed


        'get the actual group
        objGroup = mCol.Item(LCase(GroupName))
        ' An empty name is passed on purpose so AddParms sends CameraGroupId rather than
        ' CameraGroupName.
        objCmd = AddParms("sp_CameraGroup_update", "", objGroup.GroupID, Cam1, Cam2, Cam3, Cam4, Cam5, Cam6, Cam7, Cam8, Cam9)
        ' The result of the call is not checked, so the in-memory list below is rebuilt even if
        ' the database reports failure without raising.
        mobjMyConnection.ExecCommandNoReturnVal(objCmd, False)
        With objGroup
            ' Clearing first and re-adding non-empty slots in order 1 to 9 keeps the in-memory
            ' order the same as the slot order sent to the database.
            .DelAllCameras()
            If Cam1 <> "" Then : .AddCameraToGroup(Cam1)
            End If
            If Cam2 <> "" Then : .AddCameraToGroup(Cam2)
            End If
            If Cam3 <> "" Then : .AddCameraToGroup(Cam3)
            End If
            If Cam4 <> "" Then : .AddCameraToGroup(Cam4)
            End If
            If Cam5 <> "" Then : .AddCameraToGroup(Cam5)
            End If
            If Cam6 <> "" Then : .AddCameraToGroup(Cam6)
            End If
            If Cam7 <> "" Then : .AddCameraToGroup(Cam7)
            End If
            If Cam8 <> "" Then : .AddCameraToGroup(Cam8)
            End If
            If Cam9 <> "" Then : .AddCameraToGroup(Cam9)
            End If

        End With
        objGroup = Nothing
        UpdateExistingGroup = True
        Exit Function

Err_Renamed:
        UpdateExistingGroup = False
        ' Sets False and then re-raises, so callers see the exception instead of the False value.
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Function

    ''' <summary>
    ''' Update path for databases at 2.0.0 or later: replaces the group's camera rows one statement
    ''' at a time, then its audio rows when they changed; any failed statement stops at ExitFunc
    ''' with False, and this method issues no rollback of statements already run.
    ''' </summary>
    Private Function UpdateExistingGroup2(ByRef objG As dsCameraGroup) As Boolean
        Dim ReturnValue As Boolean
        Dim i As Short
        Dim objACIG As dsAudioChannelInGroup
        Dim objCtrl As dsCameraSpecial
        Dim strSQL As String
        Dim blnHasAudio2 As Boolean
        Dim intErrNum As Integer
        Dim strErrSrc As String = ""
        Dim strErrDesc As String = ""

        On Error GoTo Err_Renamed

        ReturnValue = False
        If (ConnectionInfoValid()) Then
            'get the actual group
            blnHasAudio2 = mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.3.0")

            ' Deleting every camera row first means the loop below only needs inserts; the group
            ' ID comes from the in-memory object, so it must already be a saved, non-zero ID.
            strSQL = "sp_DeleteAllCamerasFromGroup " & objG.GroupID & ", '" & fixquotes(mobjMySystem.Environment.IPAddress) & "'"
            ' The connection is opened once here and closed at ExitFunc, so every statement below
            ' runs on the same open connection.
            If mobjMyConnection.OpenConnection() Then
                If Not mobjMyConnection.ExecSQL(strSQL, False) Then : GoTo ExitFunc
                End If
                'add the cameras
                If objG.NumOfCameras > 0 Then
                    ' Positions are read through CameraByOrder from 1 to NumOfCameras, and missing
                    ' positions are skipped; each insert carries the camera's own CameraOrder so
                    ' the stored order matches memory.
                    For i = 1 To objG.NumOfCameras
                        objCtrl = objG.CameraByOrder(i)
                        If Not objCtrl Is Nothing Then
                            strSQL = "sp_AddCameraToGroup " & objG.GroupID & ", " & objCtrl.CameraID & ", " & objCtrl.CameraOrder
                            If Not mobjMyConnection.ExecSQL(strSQL, False) Then : GoTo ExitFunc
                            End If
                        End If
                    Next i
                End If
                ' Audio rows are rewritten only when the group marks its audio as changed and the
                ' database is at 2.3.0 or later, the version from which audio procedures are used;
                ' otherwise existing audio rows are left as they are.
                If objG.AudioChanged And blnHasAudio2 Then
                    strSQL = "sp_DeleteAllAudioFromGroup " & objG.GroupID & ", '" & fixquotes(mobjMySystem.Environment.IPAddress) & "'"
                    If Not mobjMyConnection.ExecSQL(strSQL, False) Then : GoTo ExitFunc
                    End If
                    If objG.AudioChannels().Count > 0 Then
                        For Each objACIG In objG.AudioChannels()
                            strSQL = "sp_AddAudioChannelToGroup " & objG.GroupID _
                            & ", '" & fixquotes(objACIG.AudioServerIP) & "', " & objACIG.ChannelNumber
                            If Not mobjMyConnection.ExecSQL(strSQL, False) Then : GoTo ExitFunc
                            End If
                        Next

                    End If

                End If
                ReturnValue = True

            End If

        End If

' Runs on success, on an early failed statement and after an error, so the connection is closed on
' every path out of the method.
ExitFunc:
        'close the connection
        On Error Resume Next

        objCtrl = Nothing
        objACIG = Nothing

        mobjMyConnection.CloseConnection()

        UpdateExistingGroup2 = ReturnValue
        ' A captured error is raised only after cleanup, with the method path appended to its
        ' source; plain statement failures return False without raising.
        If intErrNum <> 0 Then
            On Error GoTo 0
            Err.Raise(intErrNum, strErrSrc & "->dsCameraGroups.UpdateExistingGroup2", strErrDesc)
        End If

        Exit Function

' Saving the error details lets Resume ExitFunc clear the error state while still raising the
' original error after the connection is closed.
Err_Renamed:
        intErrNum = Err.Number
        strErrSrc = Err.Source
        strErrDesc = Err.Description
        ReturnValue = False
        Resume ExitFunc
    End Function

    ''' <summary>
    ''' Insert path for databases at 2.0.0 or later: creates the group row, stores the returned ID
    ''' on the group, then adds its camera and audio rows; returns True only when every step
    ''' succeeds, and closes the connection on every path.
    ''' </summary>
    Private Function AddNewGroup2(ByRef objG As dsCameraGroup) As Boolean
        Dim ReturnValue As Boolean
        Dim objCmd As ADODB.Command
        Dim i As Short
        Dim objAI As dsAudioChannelInGroup
        Dim objCamG As dsCameraSpecial
        Dim intErrNum As Integer
        Dim strErrSrc As String = ""
        Dim strErrDesc As String = ""
        Dim strSQL As String

        On Error GoTo Err_Renamed

        ReturnValue = False
        If (ConnectionInfoValid()) Then
            'get the actual group
            If (mobjMyConnection.OpenConnection()) Then
                ' The name is cut to its first 20 characters and then trimmed to fit the
                ' 20-character parameter, so a 25-character name keeps only characters 1 to 20,
                ' minus any trailing spaces.
                objCmd = New ADODB.Command
                objCmd.CommandText = "sp_CameraGroupAdd"
                objCmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc

                'the group name
                Call mobjMyConnection.AddParamToCommand(objCmd, "GroupName", ADODB.DataTypeEnum.adWChar, ADODB.ParameterDirectionEnum.adParamInput, 20, Trim(Left(objG.GroupName, 20)))
                'the user IP
                Call mobjMyConnection.AddParamToCommand(objCmd, "UserIP", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, mobjMySystem.Environment.IPAddress)
                'set the return parameter type
                Call mobjMyConnection.AddParamToCommand(objCmd, "RETURN_VALUE", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamOutput, 0, Nothing)
                ' The ID comes back through the RETURN_VALUE parameter; if it is 0 or less the
                ' group keeps that value, nothing else is written, and the method returns False.
                objG.GroupID = mobjMyConnection.ExecCommand(objCmd, True)
                'add the cameras
                If objG.GroupID > 0 Then
                    If objG.NumOfCameras > 0 Then
                        For i = 1 To objG.NumOfCameras
                            objCamG = objG.CameraByOrder(i)
                            If Not objCamG Is Nothing Then
                                ' Same per-position insert as the update path, using the ID that
                                ' was just assigned.
                                strSQL = "sp_AddCameraToGroup " & objG.GroupID & ", " & objCamG.CameraID & ", " & objCamG.CameraOrder
                                If Not mobjMyConnection.ExecSQL(strSQL, False) Then : GoTo ExitFunc
                                End If
                            End If
                        Next i
                    End If

                    ' AndAlso skips the version query when the group has no audio; channels that
                    ' are not Valid are skipped without failing the save.
                    If objG.AudioAssociated AndAlso mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.3.0") Then
                        For Each objAI In objG.AudioChannels()
                            If objAI.Valid Then
                                strSQL = "sp_AddAudioChannelToGroup " & objG.GroupID & ", '" & fixquotes(objAI.AudioServerIP) & "', " & objAI.ChannelNumber
                                If Not mobjMyConnection.ExecSQL(strSQL, False) Then : GoTo ExitFunc
                                End If
                            End If
                        Next
                    End If
                    ReturnValue = True
                End If
            End If
        End If

' Cleanup and error reporting follow the same pattern as UpdateExistingGroup2, so the connection
' opened above is closed whether or not the insert completed.
ExitFunc:
        'close the connection
        On Error Resume Next

        objAI = Nothing
        objCmd = Nothing
        objCamG = Nothing
        mobjMyConnection.CloseConnection()

        AddNewGroup2 = ReturnValue
        If intErrNum <> 0 Then
            On Error GoTo 0
            Err.Raise(intErrNum, strErrSrc & "->dsCameraGroups.AddNewGroup2", strErrDesc)
        End If

        Exit Function

Err_Renamed:
        intErrNum = Err.Number
        strErrSrc = Err.Source
        strErrDesc = Err.Description
        Resume ExitFunc
    End Function
    ''' <summary>
    ''' Insert path for databases below 2.0.0: sends the name and nine camera slots, then adds a
    ''' collection entry only if the database returns a positive ID.
    ''' </summary>
    Private Function AddNewGroup(ByVal GroupName As String, ByVal Cam1 As String, ByVal Cam2 As String, _
    ByVal Cam3 As String, ByVal Cam4 As String, ByVal Cam5 As String, ByVal Cam6 As String, ByVal Cam7 As String, _
    ByVal Cam8 As String, ByVal Cam9 As String) As Boolean
        Dim objGroup As dsCameraGroup
        Dim objCmd As ADODB.Command
        Dim objPR As ADODB.Parameter
        Dim intGroupID As Integer

        On Error GoTo Err_Renamed


        ' A name is supplied with ID 0, so AddParms sends CameraGroupName and no group ID
        ' parameter.
        objCmd = AddParms("sp_CameraGroup_insert", GroupName, 0, Cam1, Cam2, _
        Cam3, Cam4, Cam5, Cam6, Cam7, Cam8, Cam9)
        With mobjMyConnection
            'set the return parameter type
            Call .AddParamToCommand(objCmd, "RETURN_VALUE", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamOutput, 0, Nothing)
            ' The output parameter added just before this call carries the new group ID back
            ' through ExecCommand.
            intGroupID = .ExecCommand(objCmd, False)
        End With

        'add the new group to the collection
        If intGroupID > 0 Then
            ' Add raises if a group with the same lowercased name is already in the collection,
            ' which the handler below re-raises.
            objGroup = Add(GroupName)
            With objGroup
                .GroupID = intGroupID
                If Cam1 <> "" Then : .AddCameraToGroup(Cam1)
                End If
                If Cam2 <> "" Then : .AddCameraToGroup(Cam2)
                End If
                If Cam3 <> "" Then : .AddCameraToGroup(Cam3)
                End If
                If Cam4 <> "" Then : .AddCameraToGroup(Cam4)
                End If
                If Cam5 <> "" Then : .AddCameraToGroup(Cam5)
                End If
                If Cam6 <> "" Then : .AddCameraToGroup(Cam6)
                End If
                If Cam7 <> "" Then : .AddCameraToGroup(Cam7)
                End If
                If Cam8 <> "" Then : .AddCameraToGroup(Cam8)
                End If
                If Cam9 <> "" Then : .AddCameraToGroup(Cam9)
                End If

            End With
        End If

        If Not objGroup Is Nothing Then
            objGroup = Nothing
        End If

        If Not objCmd Is Nothing Then
            objCmd = Nothing
        End If

        ' Reached whenever no error was raised, so True is returned even when the returned ID was
        ' 0 and no entry was added.
        AddNewGroup = True

        Exit Function
Err_Renamed:
        AddNewGroup = False
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function
    ''' <summary>
    ''' Entry point for saving by name and camera slots on databases below 2.0.0; it trims every
    ''' argument and picks update or insert by whether the name is already in the collection. On
    ''' newer databases or with invalid connection details it does nothing and returns False.
    ''' </summary>
    Public Function SaveGroup(ByVal GroupName As String, ByVal Cam1 As String, ByVal Cam2 As String, _
    ByVal Cam3 As String, ByVal Cam4 As String, ByVal Cam5 As String, ByVal Cam6 As String, ByVal Cam7 As String, _
    ByVal Cam8 As String, ByVal Cam9 As String) As Boolean
        Dim objDDBI As dsDatabaseInfo

        objDDBI = mobjMySystem.DatabaseInfo
        If Not objDDBI.DatabaseVersionCheck("2.0.0") Then

            If ConnectionInfoValid() Then
                If GroupExists(Trim(GroupName)) Then
                    SaveGroup = UpdateExistingGroup(Trim(GroupName), Trim(Cam1), Trim(Cam2), _
                    Trim(Cam3), Trim(Cam4), Trim(Cam5), Trim(Cam6), Trim(Cam7), Trim(Cam8), Trim(Cam9))
                Else
                    SaveGroup = AddNewGroup(Trim(GroupName), Trim(Cam1), Trim(Cam2), _
                    Trim(Cam3), Trim(Cam4), Trim(Cam5), Trim(Cam6), Trim(Cam7), Trim(Cam8), Trim(Cam9))
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Rebuilds the collection from the database. At 2.0.0 or later the groups come as one row per
    ''' group-camera pair, with audio rows read separately from 2.3.0; older databases return one
    ''' row per group with nine camera columns.
    ''' </summary>
    Friend Sub GetData()


        Dim objCam As dsActiveCamera
        Dim objG As dsCameraGroup
        Dim ServerIP As String
        Dim intCamID As Integer

        Dim objRs As ADODB.Recordset
        Dim intChanNum As Integer

        Dim strSQL As String
        Dim strCamGrpName As String
        Dim objAi As dsIPCamera

        On Error GoTo Err_Renamed

        ' Both branches dereference mobjMySystem and mobjActiveCameras, so System_Renamed and
        ' ActiveCameras must be set before this is called.
        If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
            If ConnectionInfoValid() Then



                ' The old collection is replaced before loading, so if a later step raises, the
                ' collection keeps only the groups loaded up to that point.
                mCol = New Collection

                strSQL = "sp_GetCameraGroups"
                ' An empty DataSet is treated as a failure and the connection's own error number,
                ' source and description are raised.
                Using objDS As System.Data.DataSet = mobjMyConnection.GetDataSetFromSQL(strSQL, False)
                    If objDS.Tables.Count > 0 Then
                        For Each objDR As DataRow In objDS.Tables(0).Rows
                            'look for DBNULL and then trim and pad if necessary
                            If IsDBNull(objDR.Item("CameraGroupName")) Then
                                strCamGrpName = Trim("")
                            Else
                                strCamGrpName = Trim(objDR.Item("CameraGroupName").ToString)
                            End If
                            ' Rows with a null or blank group name are skipped entirely, so their
                            ' cameras are not loaded.
                            If strCamGrpName <> "" Then
                                ' The first row for a name creates the group and records its ID;
                                ' later rows for the same name only add cameras, so a group listed
                                ' with three cameras yields one entry holding three cameras.
                                If Not GroupExists(strCamGrpName) Then
                                    objG = Add(Trim(strCamGrpName))
                                    'store the group id
                                    objG.GroupID = Convert.ToInt32(objDR.Item("CameraGroupId"))
                                Else
                                    objG = mCol.Item(LCase(strCamGrpName))
                                End If

                                ' A camera ID not found among active cameras is looked up among IP
                                ' cameras; if neither list has it, the row adds nothing.
                                objCam = mobjActiveCameras.Item(Convert.ToInt32(objDR.Item("CameraId")))
                                If objCam Is Nothing Then
                                    objAi = mobjMySystem.IPCameras.GetIPCameraByCameraID(Convert.ToInt32(objDR.Item("CameraId")))
                                    If Not objAi Is Nothing Then
                                        objG.AddCameraToGroup(objAi.CameraName)
                                        objAi = Nothing
                                    End If
                                Else
                                    objG.AddCameraToGroup(objCam.CameraName)
                                    objCam = Nothing
                                End If
                                objG = Nothing
                            End If
                        Next
                    Else
                        Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource, mobjMyConnection.ErrorDescription)
                    End If
                End Using
                ' Audio rows are matched to groups by ID, so they must be read after every group
                ' above has been created.
                If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.3.0") Then

                    strSQL = "sp_GetCameraGroupAudio"
                    Using objDS As System.Data.DataSet = mobjMyConnection.GetDataSetFromSQL(strSQL, False)
                        If objDS.Tables.Count > 0 Then
                            For Each objDR As DataRow In objDS.Tables(0).Rows
                                'look for DBNULL 
                                'get the group id
                                objG = Me.GetGroupByID(Convert.ToInt32(objDR.Item("CameraGroupId")))
                                ' Rows whose group ID did not load above, and rows with a blank
                                ' server address, are ignored.
                                If Not objG Is Nothing Then
                                    If IsDBNull(objDR.Item("TCPIPAddress")) Then
                                        ServerIP = ""
                                    Else
                                        ServerIP = objDR.Item("TCPIPAddress").ToString
                                    End If
                                    intChanNum = Convert.ToInt32(objDR.Item("ChannelNumber"))

                                    If Trim(ServerIP) <> "" Then
                                        objG.AddAudioChannel(ServerIP, intChanNum)
                                        ' Loaded channels are not edits, so AudioChanged is reset;
                                        ' otherwise the next SaveCameraGroup would rewrite the
                                        ' audio rows unnecessarily.
                                        objG.AudioChanged = False
                                    End If
                                    objG = Nothing
                                End If
                            Next
                        Else
                            Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource, mobjMyConnection.ErrorDescription)
                        End If
                    End Using
                End If
            End If
        Else
            ' Older layout: each row is a complete group, so groups are created directly without a
            ' GroupExists check.
            If ConnectionInfoValid() Then
                mCol = New Collection
                'get the camera groups
                strSQL = "sp_GetAllCameraGroups"
                ' In this branch an empty DataSet is skipped without raising, unlike the newer
                ' branch.
                Using objDS As System.Data.DataSet = mobjMyConnection.GetDataSetFromSQL(strSQL, False)
                    If objDS.Tables.Count > 0 Then
                        For Each objDR As DataRow In objDS.Tables(0).Rows
                            'look for DBNULL
                            'look for DBNULL and then trim and pad if necessary
                            If IsDBNull(objDR.Item("CameraGroupName")) Then
                                strCamGrpName = ""
                            Else
                                strCamGrpName = objDR.Item("CameraGroupName").ToString
                            End If
                            If strCamGrpName <> "" Then
                                ' Names are used as read, without trimming; a repeated name makes
                                ' Add raise on the duplicate key, and the handler re-raises it.
                                objG = Add(strCamGrpName)
                                'store the group id
                                objG.GroupID = Convert.ToInt32(objDR.Item("CameraGroupId"))
                                ' The same test repeats for Camera1Id to Camera9Id: null or 0
                                ' means an empty slot, and an ID missing from the active camera
                                ' list is also skipped, so only known cameras are added, in slot
                                ' order.
                                If IsDBNull(objDR.Item("Camera1Id")) Then
                                    intCamID = 0
                                Else
                                    intCamID = Convert.ToInt32(objDR.Item("Camera1Id"))
                                End If
                                If intCamID > 0 Then
                                    If mobjActiveCameras.CameraIsInList("", intCamID) Then
                                        objG.AddCameraToGroup(mobjActiveCameras.Item(intCamID).CameraName)
                                    End If
                                End If
                                If IsDBNull(objDR.Item("Camera2Id")) Then
                                    intCamID = 0
                                Else
                                    intCamID = Convert.ToInt32(objDR.Item("Camera2Id"))
                                End If
                                If intCamID > 0 Then
                                    If mobjActiveCameras.CameraIsInList("", intCamID) Then
                                        objG.AddCameraToGroup(mobjActiveCameras.Item(intCamID).CameraName)
                                    End If
                                End If
                                If IsDBNull(objDR.Item("Camera3Id")) Then
                                    intCamID = 0
                                Else
                                    intCamID = Convert.ToInt32(objDR.Item("Camera3Id"))
                                End If
                                If intCamID > 0 Then
                                    If mobjActiveCameras.CameraIsInList("", intCamID) Then
                                        objG.AddCameraToGroup(mobjActiveCameras.Item(intCamID).CameraName)
                                    End If
                                End If
                                If IsDBNull(objDR.Item("Camera4Id")) Then
                                    intCamID = 0
                                Else
                                    intCamID = Convert.ToInt32(objDR.Item("Camera4Id"))
                                End If
                                If intCamID > 0 Then
                                    If mobjActiveCameras.CameraIsInList("", intCamID) Then
                                        objG.AddCameraToGroup(mobjActiveCameras.Item(intCamID).CameraName)
                                    End If
                                End If
                                If IsDBNull(objDR.Item("Camera5Id")) Then
                                    intCamID = 0
                                Else
                                    intCamID = Convert.ToInt32(objDR.Item("Camera5Id"))
                                End If
                                If intCamID > 0 Then
                                    If mobjActiveCameras.CameraIsInList("", intCamID) Then
                                        objG.AddCameraToGroup(mobjActiveCameras.Item(intCamID).CameraName)
                                    End If
                                End If
                                If IsDBNull(objDR.Item("Camera6Id")) Then
                                    intCamID = 0
                                Else
                                    intCamID = Convert.ToInt32(objDR.Item("Camera6Id"))
                                End If
                                If intCamID > 0 Then
                                    If mobjActiveCameras.CameraIsInList("", intCamID) Then
                                        objG.AddCameraToGroup(mobjActiveCameras.Item(intCamID).CameraName)
                                    End If
                                End If
                                If IsDBNull(objDR.Item("Camera7Id")) Then
                                    intCamID = 0
                                Else
                                    intCamID = Convert.ToInt32(objDR.Item("Camera7Id"))
                                End If
                                If intCamID > 0 Then
                                    If mobjActiveCameras.CameraIsInList("", intCamID) Then
                                        objG.AddCameraToGroup(mobjActiveCameras.Item(intCamID).CameraName)
                                    End If
                                End If
                                If IsDBNull(objDR.Item("Camera8Id")) Then
                                    intCamID = 0
                                Else
                                    intCamID = Convert.ToInt32(objDR.Item("Camera8Id"))
                                End If
                                If intCamID > 0 Then
                                    If mobjActiveCameras.CameraIsInList("", intCamID) Then
                                        objG.AddCameraToGroup(mobjActiveCameras.Item(intCamID).CameraName)
                                    End If
                                End If
                                If IsDBNull(objDR.Item("Camera9Id")) Then
                                    intCamID = 0
                                Else
                                    intCamID = Convert.ToInt32(objDR.Item("Camera9Id"))
                                End If
                                If intCamID > 0 Then
                                    If mobjActiveCameras.CameraIsInList("", intCamID) Then
                                        objG.AddCameraToGroup(mobjActiveCameras.Item(intCamID).CameraName)
                                    End If
                                End If
                                objG = Nothing
                            End If
                        Next
                    End If
                End Using
            End If
        End If


' Only clears local references; it is reached when the body falls through, since the error handler
' raises before its Resume lines.
ExitFunc:
        If Not objRs Is Nothing Then
            objRs = Nothing
        End If
        If Not objG Is Nothing Then
            objG = Nothing
        End If
        If Not objCam Is Nothing Then
            objCam = Nothing
        End If
        Exit Sub

Err_Renamed:
        ' Appends the method path to the source; the raise leaves the method, so the collection
        ' keeps whatever was loaded before the failure.
        Err.Raise(Err.Number, Err.Source & "->dsCameraGroups.GetData", Err.Description)

        Resume ExitFunc
        Resume
    End Sub
    ''' <summary>
    ''' Stores the camera list and pushes it into every existing group, so groups created earlier
    ''' and groups created later all share the same list.
    ''' </summary>
    Friend WriteOnly Property ActiveCameras() As dsActiveCameras
        Set(ByVal Value As dsActiveCameras)
            Dim objG As dsCameraGroup

            mobjActiveCameras = Value
            For Each objG In mCol
                objG.ActiveCameras = mobjActiveCameras
            Next
            objG = Nothing
        End Set
    End Property
    ''' <summary>
    ''' Must be set before any database work, because ConnectionInfoValid, GetData and the save
    ''' paths read version, credentials and IP address from it.
    ''' </summary>
    Friend WriteOnly Property System_Renamed() As dsSystem
        Set(ByVal Value As dsSystem)
            mobjMySystem = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the shared connection, so changes made through it affect every later call this class
    ''' makes.
    ''' </summary>
    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get

            ConnectionInfo = mobjMyConnection
        End Get
    End Property
    ''' <summary>
    ''' Lookups lowercase the key to match how Add and CreateNewGroup store it, so Item("LOBBY") and
    ''' Item("lobby") return the same group; an unknown name makes the collection raise.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As String) As dsCameraGroup
        Get
            Item = mCol.Item(LCase(vntIndexKey))
        End Get
    End Property


    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count
        End Get
    End Property

    ''' <summary>
    ''' Enumerates the underlying collection, so groups come back in the order they were added.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function

    ''' <summary>
    ''' Returns the existing group when the lowercased name is present, otherwise adds an unsaved
    ''' group; it never touches the database.
    ''' </summary>
    Public Function CreateNewGroup(ByVal GroupName As String) As dsCameraGroup
        'if the named camera group already exists then return it
        If GroupExists(GroupName) Then
            CreateNewGroup = mCol.Item(LCase(GroupName))
        Else
            'create a new camera group object and add it to the collection
            'set the ID to zero
            Dim objG As New dsCameraGroup
            objG.GroupName = GroupName
            ' ID 0 is what SaveCameraGroup reads as a group not yet inserted, so it routes the
            ' first save to AddNewGroup2.
            objG.GroupID = 0
            objG.ActiveCameras = mobjActiveCameras
            mCol.Add(objG, LCase(objG.GroupName))
            CreateNewGroup = objG
            objG = Nothing
        End If
    End Function

    ''' <summary>
    ''' Does not check for an existing key, so callers must test GroupExists first or accept the
    ''' collection's duplicate-key error; GroupID is left for the caller to set.
    ''' </summary>
    Friend Function Add(ByVal GroupName As String) As dsCameraGroup
        'create a new camera group object and add it to the collection
        Dim objG As New dsCameraGroup
        objG.GroupName = GroupName
        objG.ActiveCameras = mobjActiveCameras
        mCol.Add(objG, LCase(objG.GroupName))

        Add = objG
        objG = Nothing
    End Function

    ''' <summary>
    ''' Returns False only when there is no connection object; otherwise it refreshes the
    ''' credentials and delegates the decision to the connection itself.
    ''' </summary>
    Private Function ConnectionInfoValid() As Boolean

        If (mobjMyConnection Is Nothing) Then

            ConnectionInfoValid = False

        Else

            ' Credentials and server address are copied from the system object on every call, so
            ' changes made there take effect on the next database operation.
            With mobjMyConnection
                .UserName = mobjMySystem.UserID
                .Password = mobjMySystem.Password
                .ServerIP = mobjMySystem.TCPIPAddress
            End With

            ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid

        End If

    End Function
    ''' <summary>
    ''' The key is lowercased to match Add, so callers may pass any case; an unknown key makes the
    ''' collection raise.
    ''' </summary>
    Friend Sub Remove(ByVal vntIndexKey As String)
        'used when removing an item from the collection
        'Syntax: CamCollection.Remove(1)
        mCol.Remove(LCase(vntIndexKey))
    End Sub

    ''' <summary>
    ''' Gives every instance an empty collection and its own connection object before any property
    ''' is set, so membership tests work even before the first Refresh.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        mCol = New Collection
        mobjMyConnection = New clsMyConnection
    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Lets each group release its own references first, then drops this object's references;
    ''' because mCol becomes Nothing, any later call that touches the collection fails, so nothing
    ''' may use the object afterwards.
    ''' </summary>
    Friend Sub PrepareDestroy()

        Dim objG As dsCameraGroup
        'destroys collection when this class is terminated
        If Not (mCol Is Nothing) Then
            For Each objG In mCol
                'make sure we remove instances of the objects
                'will clean them up
                objG.PrepareDestroy()
            Next
        End If
        If (objG IsNot Nothing) Then
            objG = Nothing
        End If

        If (Not mobjMySystem Is Nothing) Then
            mobjMySystem = Nothing
        End If


        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If
        If Not mobjActiveCameras Is Nothing Then
            mobjActiveCameras = Nothing
        End If
        ' Dropping the collection last ensures the groups have already had PrepareDestroy called
        ' on them.
        mCol = Nothing

    End Sub
    ''' <summary>
    ''' Drops the same references as PrepareDestroy but does not call PrepareDestroy on the
    ''' individual groups.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()

        If (Not mobjMySystem Is Nothing) Then
            mobjMySystem = Nothing
        End If


        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If
        If Not mobjActiveCameras Is Nothing Then
            mobjActiveCameras = Nothing
        End If
        mCol = Nothing
    End Sub
End Class
