' Loads, edits, tracks and saves one camera input's settings and its motion and continuous
' recording schedules, using a SQL database reached through ADODB commands and a connection
' wrapper. GetDetail looks up the camera by port name and builds the live detail object. It then
' copies that object into a snapshot and loads both schedule collections, and each collection
' takes its own baseline with MakeCopy. The change-check functions compare the live detail against
' the snapshot, and UndoChanges copies the snapshot back. SaveDetail and SaveSchedule call stored
' procedures and refresh the baselines only when the save succeeds. Database version checks decide
' which extra columns are read and which parameters are sent, and the system object must be set
' before any database call because ConnectionInfoValid reads credentials from it.
Imports ADODB

''' <summary>
''' Holds one live detail object and one snapshot of it. Every "changed" query below compares these
''' two, so any code that replaces mobjInputDetail without refreshing mobjInputDetailCopy makes
''' those queries compare against stale values.
''' </summary>
Public Class dsCameraInputTop
	''' <summary>
	''' Set by SaveDetail and SaveSchedule and appended to the text of the error they raise. Only a
	''' successful SaveDetail clears it, so a later raise with no new message repeats the previous
	''' one.
	''' </summary>
	Private msLastErrorString As String
	''' <summary>
	''' Exposed only through the CameraID property. The load and save methods here key on
	''' mobjInputDetail.CameraID instead, so setting this does not change which database rows they
	''' read or write.
	''' </summary>
	Private mlCameraId As Integer
	''' <summary>
	''' Created in the constructor, and SetConnection recreates it if it is Nothing. PrepareDestroy
	''' clears it, after which ConnectionInfoValid returns False and the database methods skip their
	''' work or raise.
	''' </summary>
	Private mobjMyConnection As clsMyConnection
	''' <summary>
	''' Live detail that callers edit through InputDetail. It is Nothing until GetDetail runs and
	''' again after KillDetail. GetDetail replaces it for each camera row with a non-empty name.
	''' </summary>
	Private mobjInputDetail As dsCameraInput
	''' <summary>
	''' Baseline for undo and change detection. CopyCamera fills it after each load and after each
	''' successful SaveDetail. Fields that CopyCamera does not list are never part of this baseline.
	''' </summary>
	Private mobjInputDetailCopy As dsCameraInput
	
	''' <summary>
	''' Motion recording schedule. GetDetail rebuilds it and takes a baseline with MakeCopy, and
	''' SaveSchedule takes a new baseline after a successful save.
	''' </summary>
	Private mobjMotionSchedule As dsRecordSchedules
	''' <summary>
	''' Continuous recording schedule, handled the same way as the motion schedule but saved through
	''' its own stored procedures.
	''' </summary>
	Private mobjContinuousSchedule As dsRecordSchedules
	''' <summary>
	''' Supplies credentials, the server address, the client IP address, database version checks,
	''' video input devices, computers and audio servers. Almost every method below reads it, so it
	''' must be assigned through System_Renamed first.
	''' </summary>
	Private mobjMySystem As dsSystem

    Friend Property CameraID() As Integer
        Get
            CameraID = mlCameraId
        End Get
        Set(ByVal value As Integer)
            mlCameraId = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only setter for the shared system object. ConnectionInfoValid reads this object
    ''' whenever a connection exists, so it must be set before any load or save.
    ''' </summary>
    Friend WriteOnly Property System_Renamed() As dsSystem
        Set(ByVal Value As dsSystem)
            mobjMySystem = Value
        End Set
    End Property


	''' <summary>
	''' Sets the trusted flag on the wrapper directly. ConnectionInfoValid later overwrites the user
	''' name, password and server but never this flag, so the value set here lasts until changed
	''' again.
	''' </summary>
	Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
		mobjMyConnection.UseTrustedConnection = _useTrusted
	End Sub
	
	''' <summary>
	''' Returns the live object itself, so a caller's edits go straight into the state that
	''' DetailChanged, the Adjust checks and SaveDetail read.
	''' </summary>
	Friend ReadOnly Property InputDetail() As dsCameraInput
		Get
			InputDetail = mobjInputDetail
		End Get
	End Property

	Friend ReadOnly Property ContinuousSchedule() As dsRecordSchedules
		Get
			ContinuousSchedule = mobjContinuousSchedule
		End Get
	End Property
	
	Friend ReadOnly Property MotionSchedule() As dsRecordSchedules
		Get
			MotionSchedule = mobjMotionSchedule
		End Get
	End Property
	
	''' <summary>
	''' Port and device numbers held on this object, separate from the copies inside
	''' mobjInputDetail. Only VideoInputDeviceID is read elsewhere in this class, by TCPIPAddress.
	''' </summary>
	Private miVideoInputDeviceNumber As Short
	Public Property VideoInputDeviceNumber() As Short
		Get
			VideoInputDeviceNumber = miVideoInputDeviceNumber
		End Get
		Set(ByVal Value As Short)
			miVideoInputDeviceNumber = Value
		End Set
	End Property
	
	Private miVideoInputNumber As Short
	Public Property VideoInputNumber() As Short
		Get
			VideoInputNumber = miVideoInputNumber
		End Get
		Set(ByVal Value As Short)
			miVideoInputNumber = Value
		End Set
	End Property
	
	Private miVideoInputDeviceId As Short
	Public Property VideoInputDeviceID() As Short
		Get
			VideoInputDeviceID = miVideoInputDeviceId
		End Get
		Set(ByVal value As Short)
			miVideoInputDeviceId = value
		End Set
	End Property
	
	''' <summary>
	''' The port name is the key GetDetail passes to sp_GetCameraInputDetail, so it must be set
	''' before loading.
	''' </summary>
	Private msPortName As String
	Public Property CameraPortName() As String
		Get
			CameraPortName = msPortName
		End Get
		Set(ByVal Value As String)
			msPortName = Value
		End Set
	End Property
	
	''' <summary>
	''' These Active and Disabled flags belong to this wrapper and are separate from the fields with
	''' the same names on mobjInputDetail. MakeCopy, UndoChangesActive, Changed and DisabledChanged
	''' track only these two.
	''' </summary>
	Private mbActive As Boolean
	Public Property Active() As Boolean
		Get
			Active = mbActive
		End Get
		Set(ByVal Value As Boolean)
			mbActive = Value
		End Set
	End Property
	
	Private mbDisabled As Boolean
	Public Property Disabled() As Boolean
		Get
			Disabled = mbDisabled
		End Get
		Set(ByVal Value As Boolean)
			mbDisabled = Value
		End Set
	End Property
	
	Friend ReadOnly Property ConnectionInfo() As clsMyConnection
		Get
			ConnectionInfo = mobjMyConnection
		End Get
	End Property
	
	''' <summary>
	''' Logs a preset action by running sp_LogCameraPTZSetPreset as plain SQL text. Because of On
	''' Error Resume Next, any failure in building or running the statement is ignored, and the
	''' caller gets no indication of it.
	''' </summary>
	Friend Sub PTZPresetSet(ByVal PresetNumber As Short, ByVal CameraID As Integer)
		On Error Resume Next
		
		Dim sSQL As String
		If ConnectionInfoValid = True Then
			' The preset and camera ID are numbers and are joined in directly. Single quotes in
			' the IP address are doubled so the value stays inside one SQL string literal. For
			' example, preset 3 and camera 12 give "sp_LogCameraPTZSetPreset 3, 12, '...'".
			sSQL = "sp_LogCameraPTZSetPreset " & PresetNumber & ", " & CStr(CameraID) & ", '" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"
			mobjMyConnection.ExecSQLFull(sSQL, False)
		End If
	End Sub
	
	Private mbActive2 As Boolean
	Private mbDisabled2 As Boolean
	''' <summary>
	''' Takes a baseline of the two wrapper flags only, not of the detail object or the schedules.
	''' Until this runs, both baselines are False.
	''' </summary>
	Friend Sub MakeCopy()
		mbActive2 = mbActive
		mbDisabled2 = mbDisabled
	End Sub
	
	''' <summary>
	''' Restores the two wrapper flags from the last MakeCopy. It does not touch mobjInputDetail,
	''' which UndoChanges handles.
	''' </summary>
	Friend Sub UndoChangesActive()
		mbActive = mbActive2
		mbDisabled = mbDisabled2
	End Sub
	
	Friend Function DisabledChanged() As Boolean
		DisabledChanged = (mbDisabled <> mbDisabled2)
	End Function
	
	''' <summary>
	''' True when either flag differs from its baseline. For example, after MakeCopy with Active
	''' True, setting Active to False makes this return True while DisabledChanged stays False.
	''' Without an earlier MakeCopy, any flag that is True counts as changed.
	''' </summary>
	Friend Function Changed() As Boolean
		Dim bTemp As Boolean
		
		bTemp = False
		If mbActive <> mbActive2 Then
			bTemp = True
		End If
		
		If mbDisabled <> mbDisabled2 Then
			bTemp = True
		End If
		
		Changed = bTemp
		
	End Function
	
	''' <summary>
	''' Restores each schedule from its own baseline, then copies the snapshot back into the
	''' existing live object field by field, so references callers hold see the restored values.
	''' Fields CopyCamera does not list, such as NTSC, PTZCameraNumber and the analytics counts,
	''' keep their edited values. The wrapper flags are left alone.
	''' </summary>
	Friend Sub UndoChanges()
		mobjMotionSchedule.UndoChanges()
		mobjContinuousSchedule.UndoChanges()
		CopyCamera(mobjInputDetailCopy, mobjInputDetail)
	End Sub
	
	Private Sub DebugCode()
		Dim sSQL As String
		
		sSQL = "sp_Camera_update "
		With mobjInputDetail
			sSQL = sSQL & "'" & .CameraPortName & "'" & vbCrLf
			sSQL = sSQL & ",'" & .Description & "'" & vbCrLf
			sSQL = sSQL & ",'" & .CameraName & "'" & vbCrLf
			sSQL = sSQL & "," & .VideoInputNumber & vbCrLf
			sSQL = sSQL & "," & CStr(.TimeDisplayX) & vbCrLf
			sSQL = sSQL & "," & CStr(.TimeDisplayY) & vbCrLf
			sSQL = sSQL & "," & .TimeDisplayOn & vbCrLf
			sSQL = sSQL & "," & CStr(.DateDisplayX) & vbCrLf
			sSQL = sSQL & "," & CStr(.DateDisplayY) & vbCrLf
			sSQL = sSQL & "," & .DateDisplayOn & vbCrLf
			sSQL = sSQL & "," & CStr(.TextDisplayX) & vbCrLf
			sSQL = sSQL & "," & CStr(.TextDisplayY) & vbCrLf
			sSQL = sSQL & "," & .TextDisplayOn & vbCrLf
			sSQL = sSQL & ",'" & Trim(.ImageMask) & "'" & vbCrLf
			sSQL = sSQL & "," & .MaxDiskStorageSpace & vbCrLf
			sSQL = sSQL & "," & .NormalImageSize & vbCrLf
			sSQL = sSQL & "," & .AlarmImageSize & vbCrLf
			sSQL = sSQL & "," & .FastStorageRate & vbCrLf
			sSQL = sSQL & "," & .MediumStorageRate & vbCrLf
			sSQL = sSQL & "," & .SlowStorageRate & vbCrLf
			sSQL = sSQL & "," & .MotionSensitivityChange & vbCrLf
			sSQL = sSQL & "," & .MotionAreaChange & vbCrLf
			sSQL = sSQL & "," & .RefCount & vbCrLf
			sSQL = sSQL & "," & .RepeatMotionFramesToAlarm & vbCrLf
			sSQL = sSQL & "," & .CachedPreAlarmTime & vbCrLf
			sSQL = sSQL & "," & .ArchiveAll & vbCrLf
			sSQL = sSQL & "," & .ArchiveAlarms & vbCrLf
			sSQL = sSQL & "," & .Active & vbCrLf
			sSQL = sSQL & ",1" & vbCrLf
			sSQL = sSQL & "," & .NormalFileRetensionDays & vbCrLf
			sSQL = sSQL & "," & .AlarmFileRetensionDays & vbCrLf
			sSQL = sSQL & "," & .Hue & vbCrLf
			sSQL = sSQL & "," & .Saturation & vbCrLf
			sSQL = sSQL & "," & .Brightness & vbCrLf
			sSQL = sSQL & "," & .Contrast & vbCrLf
			sSQL = sSQL & "," & .Sharpness & vbCrLf
			sSQL = sSQL & "," & .Compmono & vbCrLf
			sSQL = sSQL & "," & .SyncMode & vbCrLf
			sSQL = sSQL & "," & .Gain & vbCrLf
			sSQL = sSQL & "," & .RestrictedView & vbCrLf
			sSQL = sSQL & "," & .AreaId & vbCrLf
			sSQL = sSQL & "," & .PTZCamera & vbCrLf
			sSQL = sSQL & "," & .CameraID & vbCrLf
			sSQL = sSQL & "," & .VideoDeviceInputId & vbCrLf
			sSQL = sSQL & "," & .LocationID & vbCrLf
			sSQL = sSQL & ",0" & vbCrLf
			sSQL = sSQL & "," & .Disabled & vbCrLf
			
			sSQL = sSQL & "," & .ContinuousScale & vbCrLf
			sSQL = sSQL & "," & .PreMotion & vbCrLf
			sSQL = sSQL & "," & .PostMotion & vbCrLf
			sSQL = sSQL & "," & .RepeatMotionFramesForMotion & vbCrLf
			sSQL = sSQL & "," & .RepeatNonMotionFramesNonMotion & vbCrLf
			sSQL = sSQL & "," & .RepeatNonMotionFramesToReset & vbCrLf
			sSQL = sSQL & "," & .PTZAddress & vbCrLf
			sSQL = sSQL & "," & .PTZSerialInputID & vbCrLf
			sSQL = sSQL & ",'" & mobjMySystem.Environment.IPAddress & "'"

			If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.2.0") = True Then
				sSQL = vbCrLf & sSQL & ", " & .UserX & vbCrLf
				sSQL = sSQL & ", " & .UserY & vbCrLf
                sSQL = sSQL & ", " & Math.Abs(CInt(.UserXYON))
			End If
		End With
	End Sub
	
	''' <summary>
	''' Saves the live detail through sp_Camera_update, passing one named parameter per field in a
	''' fixed order, with extra groups added by database version. A returned value of 0 counts as
	''' success. After success, PTZCameraNumber is refreshed and a new snapshot is taken. A nonzero
	''' result or invalid connection info raises vbObjectError + 100 with msLastErrorString
	''' appended. Runtime errors from the ADODB calls are re-raised with their original details.
	''' </summary>
	Public Sub SaveDetail(ByVal SetAsDefault As Boolean)
		Dim bError As Boolean
		On Error GoTo ErrorHandler
		
		Dim lRes As Integer
		
		Dim oCmd As Command
		
		Dim lTemp As Integer
		Dim lTemp2 As String
		
		Dim bTemp As Boolean
		Dim sTemp As String
		
		If ConnectionInfoValid = True Then
			oCmd = New ADODB.Command
			
			With oCmd
				.CommandText = "sp_Camera_update"
				.CommandType = CommandTypeEnum.adCmdStoredProc
			End With
			
			With mobjInputDetail
				lTemp2 = .CameraName
				sTemp = .CameraPortName
				bTemp = .Active
				
				' The parameter named CameraName carries CameraPortName, and DisplayText carries
				' CameraName. This is the reverse of the column mapping GetDetail uses when it
				' reads the same row, so the two methods stay in step.
				mobjMyConnection.AddParamToCommand(oCmd, "CameraName", DataTypeEnum.adWChar, ParameterDirectionEnum.adParamInput, 30, .CameraPortName)
				mobjMyConnection.AddParamToCommand(oCmd, "Description", DataTypeEnum.adWChar, ParameterDirectionEnum.adParamInput, 128, .Description)
				mobjMyConnection.AddParamToCommand(oCmd, "DisplayText", DataTypeEnum.adWChar, ParameterDirectionEnum.adParamInput, 20, .CameraName)
				mobjMyConnection.AddParamToCommand(oCmd, "VideoInputNumber", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .VideoInputNumber)
				mobjMyConnection.AddParamToCommand(oCmd, "TimeDisplayX", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .TimeDisplayX)
				mobjMyConnection.AddParamToCommand(oCmd, "TimeDisplayY", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .TimeDisplayY)
				' In VB, CInt(True) is -1, so Math.Abs turns True into 1 and False into 0 for the
				' boolean parameter. Most other boolean fields here are passed through as they
				' are.
				mobjMyConnection.AddParamToCommand(oCmd, "TimeDisplayOn", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, Math.Abs(CInt(.TimeDisplayOn)))
				mobjMyConnection.AddParamToCommand(oCmd, "DateDisplayX", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .DateDisplayX)
				mobjMyConnection.AddParamToCommand(oCmd, "DateDisplayY", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .DateDisplayY)
				mobjMyConnection.AddParamToCommand(oCmd, "DateDisplayOn", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, Math.Abs(CInt(.DateDisplayOn)))
				mobjMyConnection.AddParamToCommand(oCmd, "TextDisplayX", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .TextDisplayX)
				mobjMyConnection.AddParamToCommand(oCmd, "TextDisplayY", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .TextDisplayY)
				mobjMyConnection.AddParamToCommand(oCmd, "TextDisplayOn", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, .TextDisplayOn)
				' The mask is trimmed before it is sent and can be up to 2000 characters.
				' CamerasEqual compares masks without trimming.
				mobjMyConnection.AddParamToCommand(oCmd, "ImageMask", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 2000, Trim(.ImageMask))
				mobjMyConnection.AddParamToCommand(oCmd, "MaxDiskStorageSpace", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .MaxDiskStorageSpace)
				mobjMyConnection.AddParamToCommand(oCmd, "NormalImageSize", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .NormalImageSize)
				mobjMyConnection.AddParamToCommand(oCmd, "AlarmImageSize", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .AlarmImageSize)
				mobjMyConnection.AddParamToCommand(oCmd, "FastStorageRate", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .FastStorageRate)
				mobjMyConnection.AddParamToCommand(oCmd, "MediumStorageRate", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .MediumStorageRate)
				mobjMyConnection.AddParamToCommand(oCmd, "SlowStorageRate", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .SlowStorageRate)
				mobjMyConnection.AddParamToCommand(oCmd, "MotionSensitivityChange", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .MotionSensitivityChange)
				mobjMyConnection.AddParamToCommand(oCmd, "MotionAreaChange", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .MotionAreaChange)
				mobjMyConnection.AddParamToCommand(oCmd, "RefCount", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .RefCount)
				mobjMyConnection.AddParamToCommand(oCmd, "RepeatMotionFramesToAlarm", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .RepeatMotionFramesToAlarm)
				mobjMyConnection.AddParamToCommand(oCmd, "CachedPreAlarmTime", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .CachedPreAlarmTime)
				mobjMyConnection.AddParamToCommand(oCmd, "ArchiveAll", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, .ArchiveAll)
				mobjMyConnection.AddParamToCommand(oCmd, "ArchiveAlarms", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, .ArchiveAlarms)
				mobjMyConnection.AddParamToCommand(oCmd, "Active", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, .Active)
				' Always sent as 1, whatever the detail's ChangedFlag holds. GetDetail resets that
				' flag to False on every load.
				mobjMyConnection.AddParamToCommand(oCmd, "ChangedFlag", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, 1)
				mobjMyConnection.AddParamToCommand(oCmd, "NormalFileRetensionDays", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .NormalFileRetensionDays)
				mobjMyConnection.AddParamToCommand(oCmd, "AlarmFileRetensionDays", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .AlarmFileRetensionDays)
				mobjMyConnection.AddParamToCommand(oCmd, "Hue", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .Hue)
				mobjMyConnection.AddParamToCommand(oCmd, "Saturation", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .Saturation)
				mobjMyConnection.AddParamToCommand(oCmd, "Brightness", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .Brightness)
				mobjMyConnection.AddParamToCommand(oCmd, "Contrast", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .Contrast)
				mobjMyConnection.AddParamToCommand(oCmd, "Sharpness", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .Sharpness)
				mobjMyConnection.AddParamToCommand(oCmd, "Compmono", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .Compmono)
				mobjMyConnection.AddParamToCommand(oCmd, "SyncMode", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .SyncMode)
				mobjMyConnection.AddParamToCommand(oCmd, "Gain", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .Gain)
				mobjMyConnection.AddParamToCommand(oCmd, "RestrictedView", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, .RestrictedView)
				mobjMyConnection.AddParamToCommand(oCmd, "AreaId", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .AreaId)
				mobjMyConnection.AddParamToCommand(oCmd, "PTZCamera", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, .PTZCamera)
				mobjMyConnection.AddParamToCommand(oCmd, "CameraId", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .CameraID)
				mobjMyConnection.AddParamToCommand(oCmd, "VideoDeviceInputId", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .VideoDeviceInputId)
				mobjMyConnection.AddParamToCommand(oCmd, "LocationId", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .LocationID)
				' Comes from the caller rather than the detail, so the same detail can be saved
				' with or without becoming the default.
				mobjMyConnection.AddParamToCommand(oCmd, "SetAsDefault", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, SetAsDefault)
				mobjMyConnection.AddParamToCommand(oCmd, "Disabled", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, .Disabled)
				
				' Each version-gated group is appended only when DatabaseVersionCheck returns True
				' for its version string, and the groups are checked independently. A database
				' that passes "2.0.0" but not "2.2.0" therefore receives the base list, the
				' "1.4.2" group if that check passes, and the "2.0.0" group.
				If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("1.4.2") = True Then
					mobjMyConnection.AddParamToCommand(oCmd, "ContinuousScale", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .ContinuousScale)
					mobjMyConnection.AddParamToCommand(oCmd, "PreMotion", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .PreMotion)
					mobjMyConnection.AddParamToCommand(oCmd, "PostMotion", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .PostMotion)
					mobjMyConnection.AddParamToCommand(oCmd, "RepeatMotionFramesForMotion", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .RepeatMotionFramesForMotion)
					' The parameter RepeatNonMotionFramesForNonMotion is fed from the property
					' RepeatNonMotionFramesNonMotion. GetDetail reads the column with the longer
					' name into that same property, so the value makes the round trip unchanged.
					mobjMyConnection.AddParamToCommand(oCmd, "RepeatNonMotionFramesForNonMotion", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .RepeatNonMotionFramesNonMotion)
					mobjMyConnection.AddParamToCommand(oCmd, "RepeatNonMotionFramesToReset", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .RepeatNonMotionFramesToReset)
				End If
				
				If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") = True Then
					mobjMyConnection.AddParamToCommand(oCmd, "PTZAddress", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .PTZAddress)
					mobjMyConnection.AddParamToCommand(oCmd, "PTZSerialInputDeviceId", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .PTZSerialInputID)
					' Sends the client's IP address from the environment object, up to 50
					' characters, alongside the PTZ fields.
					mobjMyConnection.AddParamToCommand(oCmd, "UserTCPIP", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 50, mobjMySystem.Environment.IPAddress)
				End If
				
				If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.2.0") = True Then
					mobjMyConnection.AddParamToCommand(oCmd, "UserX", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .UserX)
					mobjMyConnection.AddParamToCommand(oCmd, "UserY", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .UserY)
					mobjMyConnection.AddParamToCommand(oCmd, "UserXYON", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, Math.Abs(CInt(.UserXYON)))
				End If

				' The parameter names and property names cross over here: ResolutionHigh comes
				' from ResolutionFastFlag, ResolutionLow from ResolutionSlowFlag, and
				' ImageQualitySlow from ImageQualityLow. GetDetail maps the columns back the same
				' way.
				If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("4.0.0.0") = True Then
					mobjMyConnection.AddParamToCommand(oCmd, "Progressive", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, Math.Abs(CInt(.ProgressiveCamera)))
					mobjMyConnection.AddParamToCommand(oCmd, "ResolutionHigh", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .ResolutionFastFlag)
					mobjMyConnection.AddParamToCommand(oCmd, "ResolutionMedium", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .ResolutionMediumFlag)
					mobjMyConnection.AddParamToCommand(oCmd, "ResolutionLow", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .ResolutionSlowFlag)
					mobjMyConnection.AddParamToCommand(oCmd, "ImageQualityFast", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .ImageQualityFast)
					mobjMyConnection.AddParamToCommand(oCmd, "ImageQualityMedium", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .ImageQualityMedium)
					mobjMyConnection.AddParamToCommand(oCmd, "ImageQualitySlow", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, .ImageQualityLow)
				End If
				
			End With
			
			With mobjMyConnection
				' The output parameter is added after all the inputs. The code treats
				' ExecCommand's result as the procedure's status: 0 is success, and any other
				' value, for example 5, becomes the message "Database Error, return from stored
				' procedure: 5".
				.AddParamToCommand(oCmd, "RETURN_VALUE", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamOutput, 0, Nothing)
				lRes = .ExecCommand(oCmd, False)
			End With
			
			If lRes <> 0 Then
				
				bError = True
				msLastErrorString = "Database Error, return from stored procedure: " & CStr(lRes)
				
			Else
				
				msLastErrorString = ""
				
				' A new snapshot object is made rather than overwriting the old one. Any reference
				' to the previous snapshot therefore keeps the values from before the save.
				mobjInputDetailCopy = New dsCameraInput
				
				' PTZCameraNumber is refreshed on the live object only. Non-PTZ cameras get -1,
				' the same value GetPTZCameraNumber returns when it finds nothing.
				If mobjInputDetail.PTZCamera = True Then
					mobjInputDetail.PTZCameraNumber = GetPTZCameraNumber(mobjInputDetail.CameraID)
				Else
					mobjInputDetail.PTZCameraNumber = -1
				End If
				
				' Copying after the save makes the saved state the new baseline, so DetailChanged
				' reports False and UndoChanges goes back to what was just written.
				CopyCamera(mobjInputDetail, mobjInputDetailCopy)
				
			End If
		Else
			bError = True
			msLastErrorString = "Invalid connection information."
		End If
		
		If bError = True Then
			' Turns off the local handler so the Err.Raise below goes straight to the caller
			' instead of jumping to ErrorHandler.
			On Error GoTo 0
			Err.Raise(vbObjectError + 100, "Saving Camera Data", "Error trying to save camera data; Extended error information: " & vbCrLf & msLastErrorString)
		End If
		
		Exit Sub

ErrorHandler:
        ' Reached only through a runtime error, since the deliberate raise runs with the handler
        ' switched off. The original number, source and description are passed on to the caller.
        If bError = False Then
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End If
		
	End Sub
	
	''' <summary>
	''' Looks up the camera's PTZ number only when the connection info is valid and the database
	''' passes the "2.0.0" check, and otherwise returns -1. Errors jump to the handler, which closes
	''' any open recordset and returns whatever value was set so far, so the error is not passed on.
	''' </summary>
	Private Function GetPTZCameraNumber(ByVal CameraID As Integer) As Short
		Dim rs As Recordset
		On Error GoTo ErrorHandler
		
		Dim sSQL As String
		
		GetPTZCameraNumber = -1
		
		If ConnectionInfoValid = True Then
			If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") = True Then
				
				' CameraID is an Integer, so it is joined into the SQL text directly without
				' quoting.
				sSQL = "sp_GetPTZCameraNumber " & CStr(CameraID)
				rs = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)
				
				If Not rs Is Nothing Then
					' Each row overwrites the result, so with several rows the last one wins. For
					' example, rows holding 2 then 5 return 5, and no rows leave -1.
					Do While Not rs.EOF
						
						GetPTZCameraNumber = rs.Fields("PTZCameraNumber").Value
						rs.MoveNext()
						
					Loop 
					
					rs.Close()
					rs = Nothing
                    
				End If
				
			End If
		End If
		
' Normal flow also falls through to this label. By then rs has already been set to Nothing after
' closing, so nothing is closed twice.
ErrorHandler:
		If Not rs Is Nothing Then
			rs.Close()
			rs = Nothing
		End If
		
	End Function
	
	''' <summary>
	''' Selects which stored procedures and which collection SaveSchedule uses. The code only tests
	''' for dsRsContinuous, so any other value is handled as motion.
	''' </summary>
	Private Enum dsRecordScheduleType
		dsRsContinuous = 1
		dsRsMotion = 2
	End Enum
	
	''' <summary>
	''' Replaces the camera's whole stored schedule. It deletes all existing rows, inserts one row
	''' per entry in the chosen collection, and then optionally marks the result as the default, all
	''' on one connection that is opened explicitly and closed at the end. On success the
	''' collection's baseline is refreshed; on failure vbObjectError + 100 is raised. If the
	''' connection info is invalid, bSuccess stays False and the raise carries whatever
	''' msLastErrorString already held.
	''' </summary>
	Private Sub SaveSchedule(ByVal SetAsDefault As Boolean, ByRef ScheduleType As dsRecordScheduleType)
		
		Dim bError As Boolean
		Dim lRes As Integer
		Dim oCmd As Command
		Dim bSuccess As Boolean
		Dim oTemp As dsRecordSchedule
		Dim sSQL As String
		Dim oCollection As dsRecordSchedules
		
		oCollection = Nothing
		oCmd = Nothing
		oTemp = Nothing
		
		If ConnectionInfoValid = True Then
			' The connection is opened here and closed once with CloseConnection below. The
			' commands in between pass True as ExecCommand's second argument, unlike SaveDetail.
			bSuccess = mobjMyConnection.OpenConnection
			If bSuccess = True Then
				
				'DELETE all records from database server, having to do with the deleted camera:
				oCmd = New ADODB.Command
				' One test picks both the delete procedure and the collection whose entries will
				' be inserted, so the two always match.
				If ScheduleType = dsRecordScheduleType.dsRsContinuous Then
					oCmd.CommandText = "sp_CameraContStorageSchedule_delete_ForCameraID "
					oCollection = mobjContinuousSchedule
				Else
					oCmd.CommandText = "sp_CameraMotionStorageSchedule_delete_ForCameraID "
					oCollection = mobjMotionSchedule
				End If
				oCmd.CommandType = CommandTypeEnum.adCmdStoredProc
				
				With mobjMyConnection
					.AddParamToCommand(oCmd, "CameraId", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, mobjInputDetail.CameraID)
					
					' The user's IP address is added only when the database passes the "2.0.0"
					' check. Without that, the delete receives only the camera ID.
					If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") = True Then
						.AddParamToCommand(oCmd, "UserIP", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 50, mobjMySystem.Environment.IPAddress)
					End If
					
					.AddParamToCommand(oCmd, "RETURN_VALUE", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamOutput, 0, Nothing)
					
					lRes = .ExecCommand(oCmd, True)
				End With
				
				' A nonzero delete result skips the inserts and the default step, but the
				' connection is still closed below.
				If lRes <> 0 Then
					bSuccess = False
					msLastErrorString = "Error trying to delete the schedule from the database."
				End If
				
				If lRes = 0 Then
					
					' With an empty collection the delete alone clears the stored schedule. lRes
					' stays 0, so the default step still runs.
					If oCollection.Count > 0 Then
						
						' Each entry gets its own command, with parameters in the order end
						' minute, rules, start minute, camera ID. The first insert that fails
						' stops the loop and leaves lRes nonzero. Rows inserted before it stay in
						' the database, and the default step is skipped.
						For	Each oTemp In oCollection
							
							oCmd = New ADODB.Command
							
							If ScheduleType = dsRecordScheduleType.dsRsContinuous Then
								oCmd.CommandText = "sp_CameraContStorageSchedule_insert "
							Else
								oCmd.CommandText = "sp_CameraMotionStorageSchedule_insert "
							End If
							oCmd.CommandType = CommandTypeEnum.adCmdStoredProc
							
							With oTemp
								mobjMyConnection.AddParamToCommand(oCmd, "EndMinuteOfWeek", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .EndMinuteOfWeek)
								If ScheduleType = dsRecordScheduleType.dsRsContinuous Then
									mobjMyConnection.AddParamToCommand(oCmd, "ContinuousRules", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .RecordRules)
								Else
									mobjMyConnection.AddParamToCommand(oCmd, "MotionRules", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .RecordRules)
								End If
								mobjMyConnection.AddParamToCommand(oCmd, "StartMinuteOfWeek", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, .StartMinuteOfWeek)
								mobjMyConnection.AddParamToCommand(oCmd, "CameraId", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, mobjInputDetail.CameraID)
							End With
							
							With mobjMyConnection
								.AddParamToCommand(oCmd, "RETURN_VALUE", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamOutput, 0, Nothing)
								lRes = .ExecCommand(oCmd, True)
							End With
							
							If lRes <> 0 Then
								bSuccess = False
								msLastErrorString = "Error trying to Insert the schedule into the database."
								Exit For
							End If
							
						Next 
						
					End If
					
					' The schedule is marked as the default only when the delete and every insert
					' returned 0. ExecSQL returns a success flag instead of a status code, so on
					' failure the message is built from the connection's own error number, source
					' and description.
					If lRes = 0 Then
						If SetAsDefault = True Then
							If ScheduleType = dsRecordScheduleType.dsRsContinuous Then
								sSQL = "sp_SetContinuousScheduleDefault " & mobjInputDetail.CameraID
							Else
								sSQL = "sp_SetMotionScheduleDefault " & mobjInputDetail.CameraID
							End If
							
							bSuccess = mobjMyConnection.ExecSQL(sSQL, False)
							If bSuccess = False Then
								msLastErrorString = "Number: " & mobjMyConnection.ErrorNumber & vbCrLf & mobjMyConnection.ErrorSource & vbCrLf & mobjMyConnection.ErrorDescription
							End If
						End If
					End If
					
				End If
				
				' Closes the connection whenever it was opened, whatever the delete and insert
				' results were.
				bError = mobjMyConnection.CloseConnection
				
			Else
				
				' The connection failed to open, so nothing was deleted or inserted.
				bSuccess = False
				msLastErrorString = "Invalid connection information."
				
			End If
		End If
		
		If Not (oCollection Is Nothing) Then
			oCollection = Nothing
		End If
		
		If Not (oCmd Is Nothing) Then
			oCmd = Nothing
		End If
		
		If Not (oTemp Is Nothing) Then
			oTemp = Nothing
		End If
		
		' Only a full success refreshes the baseline of the collection that was saved. After a
		' failure, UndoChanges still returns to the last loaded or saved state.
		If bSuccess = False Then
			Err.Raise(vbObjectError + 100, "Saving Continuous Record Schedule", "Error trying to save continuous recording schedule; Extended error information: " & vbCrLf & msLastErrorString)
		Else
			If ScheduleType = dsRecordScheduleType.dsRsContinuous Then
				mobjContinuousSchedule.MakeCopy()
			Else
				mobjMotionSchedule.MakeCopy()
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Thin wrappers that only fix the schedule type. The public motion variant and the Friend
	''' continuous variant otherwise behave the same.
	''' </summary>
	Friend Sub SaveContinuousSchedule(ByVal SaveAsDefault As Boolean)
		SaveSchedule(SaveAsDefault, dsRecordScheduleType.dsRsContinuous)
	End Sub
	
	Public Sub SaveMotionSchedule(ByVal SaveAsDefault As Boolean)
		SaveSchedule(SaveAsDefault, dsRecordScheduleType.dsRsMotion)
	End Sub
	
	Friend Sub ResetContinuousSchedule()
		mobjContinuousSchedule.ResetCurrentSchedule()
	End Sub

    Friend Sub ResetMotionSchedule()
        mobjMotionSchedule.ResetCurrentSchedule()
    End Sub
	
	''' <summary>
	''' Drops the live detail and both schedules but keeps the snapshot. GetDetail rebuilds all
	''' three. While the live detail is Nothing, CameraNameChanged and DetailChanged return False.
	''' </summary>
	Friend Sub KillDetail()
		mobjInputDetail = Nothing
		mobjMotionSchedule = Nothing
		mobjContinuousSchedule = Nothing
	End Sub
	
	''' <summary>
	''' Loads the camera row for msPortName into a new detail object. NULL columns are replaced with
	''' defaults, and extra columns are read by database version. The method then takes the snapshot
	''' and reloads both schedules, each followed by MakeCopy. When the connection info is invalid,
	''' nothing runs and all existing state is kept.
	''' </summary>
	Friend Sub GetDetail()
		Dim sSQL As String
		Dim rs As Data.DataSet
		
		Dim rs2 As Data.DataSet
		
		Dim iDept As Short
		Dim bTemp_Meaningless As Boolean
		Dim iTemp As Short
		Dim iStartTime As Short
		Dim iEndTime As Short
		Dim iRecordRules As Short
		
		Dim bKeepGoing As Boolean
		Dim bVersion14 As Boolean
		Dim bVersion20 As Boolean
		Dim bVersion22 As Boolean
		Dim bVersion40 As Boolean
		
		Dim sTemp As String
		Dim oTemp As Data.DataRow
		Dim oTemp2 As Data.DataRow
		
		Dim oEngine As dsVideoInputDevice
		Dim oCompression As dsCompressionType
		Dim iStandard As Short
		
		If ConnectionInfoValid = True Then
			
			' Single quotes in the port name are doubled so the name stays one SQL literal. For
			' example, a'b is sent as 'a''b'.
			sSQL = "sp_GetCameraInputDetail '" & Replace(msPortName, "'", "''") & "'"
			
			With mobjMyConnection
				rs = .GetDataSetFromSQL(sSQL, False)
			End With
			
			Try
				If rs.Tables.Count > 0 Then
					
					bVersion14 = mobjMySystem.DatabaseInfo.DatabaseVersionCheck("1.4.2")
					bVersion20 = mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0")
					bVersion22 = mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.2.0")
					bVersion40 = mobjMySystem.DatabaseInfo.DatabaseVersionCheck("4.0.0.0")
					
					For	Each oTemp In rs.Tables(0).Rows
						
						If IsDbNull(oTemp("CameraName")) Then
							sTemp = ""
						Else
							sTemp = oTemp("CameraName").ToString
						End If
						
						' Every row with a non-empty name replaces mobjInputDetail, so with
						' several such rows the last one wins. With no such row, mobjInputDetail
						' keeps its previous value. On the first load that is Nothing, and the
						' snapshot and schedule queries below then start from an empty detail.
						If sTemp <> "" Then
							
							'It is possible for the table to have unused rows, so filter out any
							' that do not have a valid camera name
							mobjInputDetail = New dsCameraInput
							
							' When a version check fails, the properties in its group are not
							' assigned and keep whatever a new dsCameraInput starts with.
							If bVersion14 = True Then
								With mobjInputDetail
									
									If IsDbNull(oTemp("ContinuousScale")) Then
										.ContinuousScale = 0
									Else
										.ContinuousScale = Convert.ToInt32(oTemp("ContinuousScale"))
									End If
									
									If IsDbNull(oTemp("PreMotion")) Then
										.PreMotion = 0
									Else
										.PreMotion = Convert.ToInt32(oTemp("PreMotion"))
									End If
									
									If IsDbNull(oTemp("PostMotion")) Then
										.PostMotion = 0
									Else
										.PostMotion = Convert.ToInt32(oTemp("PostMotion"))
									End If
									
									If IsDbNull(oTemp("RepeatMotionFramesForMotion")) Then
										' A NULL frame count defaults to 1 here, while a NULL
										' scale, pre-motion or post-motion value defaults to 0.
										.RepeatMotionFramesForMotion = 1
									Else
										.RepeatMotionFramesForMotion = Convert.ToInt32(oTemp("RepeatMotionFramesForMotion"))
									End If
									
									If IsDbNull(oTemp("RepeatNonMotionFramesForNonMotion")) Then
										.RepeatNonMotionFramesNonMotion = 1
									Else
										.RepeatNonMotionFramesNonMotion = Convert.ToInt32(oTemp("RepeatNonMotionFramesForNonMotion"))
									End If
									
									If IsDbNull(oTemp("RepeatNonMotionFramesToReset")) Then
										.RepeatNonMotionFramesToReset = 1
									Else
										.RepeatNonMotionFramesToReset = Convert.ToInt32(oTemp("RepeatNonMotionFramesToReset"))
									End If
									
								End With
							End If
							
							If bVersion20 = True Then
								
								With mobjInputDetail
									' A NULL in any of the four PTZ columns becomes -1, the same
									' value SaveDetail gives PTZCameraNumber for cameras that are
									' not PTZ.
									If IsDbNull(oTemp("PTZAddress")) Then
										.PTZAddress = -1
									Else
										.PTZAddress = Convert.ToInt16(oTemp("PTZAddress"))
									End If
									
									If IsDbNull(oTemp("PTZSerialInputDeviceId")) Then
										.PTZSerialInputID = -1
									Else
										.PTZSerialInputID = Convert.ToInt32(oTemp("PTZSerialInputDeviceId"))
									End If
									
									If IsDbNull(oTemp("PTZTypeId")) Then
										.PTZType = -1
									Else
										.PTZType = Convert.ToInt16(oTemp("PTZTypeId"))
									End If
									
									If IsDbNull(oTemp("PTZCameraNumber")) Then
										.PTZCameraNumber = -1
									Else
										.PTZCameraNumber = Convert.ToInt16(oTemp("PTZCameraNumber"))
									End If
									
								End With
							End If
							
							If bVersion22 = True Then
								With mobjInputDetail
									' Unlike the columns around them, these three have no NULL
									' check. Convert on DBNull throws an InvalidCastException,
									' which the Finally below lets through after disposing the
									' data set.
									.UserX = Convert.ToInt16(oTemp("UserX"))
									.UserY = Convert.ToInt16(oTemp("UserY"))
									.UserXYON = Convert.ToBoolean(oTemp("UserXYON"))
								End With
							End If
							
							' CameraId, VideoDeviceInputId, VideoInputNumber and Disabled are also
							' read without a NULL check. Convert.ToInt16 throws an
							' OverflowException for values above 32767.
							mobjInputDetail.CameraID = Convert.ToInt32(oTemp("CameraId"))
							
							' The CameraName column fills CameraPortName and the DisplayText
							' column fills CameraName, which mirrors the parameter mapping in
							' SaveDetail.
							mobjInputDetail.CameraPortName = oTemp("CameraName").ToString
							
							If IsDbNull(oTemp("Description")) Then
								mobjInputDetail.Description = ""
							Else
								mobjInputDetail.Description = oTemp("Description").ToString
							End If
							
							If IsDbNull(oTemp("DisplayText")) Then
								mobjInputDetail.CameraName = ""
							Else
								mobjInputDetail.CameraName = oTemp("DisplayText").ToString
							End If
							
							mobjInputDetail.VideoDeviceInputId = Convert.ToInt16(oTemp("VideoDeviceInputId"))
							mobjInputDetail.VideoInputNumber = Convert.ToInt16(oTemp("VideoInputNumber"))
							
							' Default positions for NULL columns are 10 for TimeDisplayX, 5 for
							' DateDisplayX and 0 for the other coordinates. The three display-on
							' flags default to True.
							If IsDbNull(oTemp("TimeDisplayX")) Then
								mobjInputDetail.TimeDisplayX = 10
							Else
								' The value is read as Int32 and then narrowed with CShort, so a
								' stored value outside the Short range throws an
								' OverflowException.
								mobjInputDetail.TimeDisplayX = CShort(Convert.ToInt32(oTemp("TimeDisplayX")))
							End If
							
							If IsDbNull(oTemp("TimeDisplayY")) Then
								mobjInputDetail.TimeDisplayY = 0
							Else
								mobjInputDetail.TimeDisplayY = CShort(Convert.ToInt32(oTemp("TimeDisplayY")))
							End If
							
							If IsDbNull(oTemp("TimeDisplayOn")) Then
								mobjInputDetail.TimeDisplayOn = True
							Else
								mobjInputDetail.TimeDisplayOn = Convert.ToBoolean(oTemp("TimeDisplayOn"))
							End If
							
							If IsDbNull(oTemp("DateDisplayX")) Then
								mobjInputDetail.DateDisplayX = 5
							Else
								mobjInputDetail.DateDisplayX = CShort(Convert.ToInt32(oTemp("DateDisplayX")))
							End If
							
							If IsDbNull(oTemp("DateDisplayY")) Then
								mobjInputDetail.DateDisplayY = 0
							Else
								mobjInputDetail.DateDisplayY = Convert.ToInt32(oTemp("DateDisplayY"))
							End If
							
							If IsDbNull(oTemp("DateDisplayOn")) Then
								mobjInputDetail.DateDisplayOn = True
							Else
								mobjInputDetail.DateDisplayOn = Convert.ToBoolean(oTemp("DateDisplayOn"))
							End If
							
							If IsDbNull(oTemp("TextDisplayX")) Then
								mobjInputDetail.TextDisplayX = 0
							Else
								mobjInputDetail.TextDisplayX = CShort(Convert.ToInt32(oTemp("TextDisplayX")))
							End If
							
							If IsDbNull(oTemp("TextDisplayY")) Then
								mobjInputDetail.TextDisplayY = 0
							Else
								mobjInputDetail.TextDisplayY = CShort(Convert.ToInt32(oTemp("TextDisplayY")))
							End If
							
							If IsDbNull(oTemp("TextDisplayOn")) Then
								mobjInputDetail.TextDisplayOn = True
							Else
								mobjInputDetail.TextDisplayOn = Convert.ToBoolean(oTemp("TextDisplayOn"))
							End If
							
							If IsDbNull(oTemp("ImageMask")) Then
								mobjInputDetail.ImageMask = ""
							Else
								mobjInputDetail.ImageMask = oTemp("ImageMask").ToString
							End If
							
							' Numeric defaults for NULL columns. For example, a NULL
							' NormalImageSize loads as 30000 and a NULL FastStorageRate loads as
							' 3.
							If IsDbNull(oTemp("MaxDiskStorageSpace")) Then
								mobjInputDetail.MaxDiskStorageSpace = 87
							Else
								mobjInputDetail.MaxDiskStorageSpace = Convert.ToInt32(oTemp("MaxDiskStorageSpace"))
							End If
							
							If IsDbNull(oTemp("NormalImageSize")) Then
								mobjInputDetail.NormalImageSize = 30000
							Else
								mobjInputDetail.NormalImageSize = Convert.ToInt32(oTemp("NormalImageSize"))
							End If
							
							If IsDbNull(oTemp("AlarmImageSize")) Then
								mobjInputDetail.AlarmImageSize = 30000
							Else
								mobjInputDetail.AlarmImageSize = Convert.ToInt32(oTemp("AlarmImageSize"))
							End If
							
							If IsDbNull(oTemp("FastStorageRate")) Then
								mobjInputDetail.FastStorageRate = 3
							Else
								mobjInputDetail.FastStorageRate = Convert.ToInt32(oTemp("FastStorageRate"))
							End If
							
							If IsDbNull(oTemp("MediumStorageRate")) Then
								mobjInputDetail.MediumStorageRate = 2
							Else
								mobjInputDetail.MediumStorageRate = Convert.ToInt32(oTemp("MediumStorageRate"))
							End If
							
							If IsDbNull(oTemp("SlowStorageRate")) Then
								mobjInputDetail.SlowStorageRate = 1
							Else
								mobjInputDetail.SlowStorageRate = Convert.ToInt32(oTemp("SlowStorageRate"))
							End If
							
							If IsDbNull(oTemp("MotionSensitivityChange")) Then
								mobjInputDetail.MotionSensitivityChange = 750
							Else
								mobjInputDetail.MotionSensitivityChange = Convert.ToInt32(oTemp("MotionSensitivityChange"))
							End If
							
							If IsDbNull(oTemp("MotionAreaChange")) Then
								mobjInputDetail.MotionAreaChange = 250
							Else
								mobjInputDetail.MotionAreaChange = Convert.ToInt32(oTemp("MotionAreaChange"))
							End If
							
							If IsDbNull(oTemp("RefCount")) Then
								mobjInputDetail.RefCount = 120
							Else
								mobjInputDetail.RefCount = Convert.ToInt32(oTemp("RefCount"))
							End If
							
							If IsDbNull(oTemp("RepeatMotionFramesToAlarm")) Then
								mobjInputDetail.RepeatMotionFramesToAlarm = 1
							Else
								mobjInputDetail.RepeatMotionFramesToAlarm = Convert.ToInt32(oTemp("RepeatMotionFramesToAlarm"))
							End If
							
							If IsDbNull(oTemp("CachedPreAlarmTime")) Then
								mobjInputDetail.CachedPreAlarmTime = 8
							Else
								mobjInputDetail.CachedPreAlarmTime = Convert.ToInt32(oTemp("CachedPreAlarmTime"))
							End If
							
							If IsDbNull(oTemp("ArchiveAll")) Then
								mobjInputDetail.ArchiveAll = False
							Else
								mobjInputDetail.ArchiveAll = Convert.ToBoolean(oTemp("ArchiveAll"))
							End If
							
							If IsDbNull(oTemp("ArchiveAlarms")) Then
								mobjInputDetail.ArchiveAlarms = False
							Else
								mobjInputDetail.ArchiveAlarms = Convert.ToBoolean(oTemp("ArchiveAlarms"))
							End If
							
							If IsDbNull(oTemp("Active")) Then
								mobjInputDetail.Active = False
							Else
								mobjInputDetail.Active = Convert.ToBoolean(oTemp("Active"))
							End If
							
							' Cleared on every load. SaveDetail sends 1 for ChangedFlag regardless
							' of this value.
							mobjInputDetail.ChangedFlag = False
							
							If IsDbNull(oTemp("NormalFileRetensionDays")) Then
								mobjInputDetail.NormalFileRetensionDays = 2
							Else
								mobjInputDetail.NormalFileRetensionDays = Convert.ToInt32(oTemp("NormalFileRetensionDays"))
							End If
							
							If IsDbNull(oTemp("AlarmFileRetensionDays")) Then
								mobjInputDetail.AlarmFileRetensionDays = 21
							Else
								mobjInputDetail.AlarmFileRetensionDays = Convert.ToInt32(oTemp("AlarmFileRetensionDays"))
							End If
							
							' Picture adjustments default to 32, except Sharpness and Gain, which
							' default to 16. Compmono and SyncMode default to 0.
							If IsDbNull(oTemp("Hue")) Then
								mobjInputDetail.Hue = 32
							Else
								mobjInputDetail.Hue = Convert.ToInt32(oTemp("Hue"))
							End If
							
							If IsDbNull(oTemp("Saturation")) Then
								mobjInputDetail.Saturation = 32
							Else
								mobjInputDetail.Saturation = Convert.ToInt32(oTemp("Saturation"))
							End If
							
							If IsDbNull(oTemp("Brightness")) Then
								mobjInputDetail.Brightness = 32
							Else
								mobjInputDetail.Brightness = Convert.ToInt32(oTemp("Brightness"))
							End If
							
							If IsDbNull(oTemp("Contrast")) Then
								mobjInputDetail.Contrast = 32
							Else
								mobjInputDetail.Contrast = Convert.ToInt32(oTemp("Contrast"))
							End If
							
							If IsDbNull(oTemp("Sharpness")) Then
								mobjInputDetail.Sharpness = 16
							Else
								mobjInputDetail.Sharpness = Convert.ToInt32(oTemp("Sharpness"))
							End If
							
							If IsDbNull(oTemp("Compmono")) Then
								mobjInputDetail.Compmono = 0
							Else
								mobjInputDetail.Compmono = Convert.ToInt32(oTemp("Compmono"))
							End If
							
							If IsDbNull(oTemp("SyncMode")) Then
								mobjInputDetail.SyncMode = 0
							Else
								mobjInputDetail.SyncMode = Convert.ToInt32(oTemp("SyncMode"))
							End If
							
							If IsDbNull(oTemp("Gain")) Then
								mobjInputDetail.Gain = 16
							Else
								mobjInputDetail.Gain = Convert.ToInt32(oTemp("Gain"))
							End If
							
							If IsDbNull(oTemp("RestrictedView")) Then
								mobjInputDetail.RestrictedView = False
							Else
								mobjInputDetail.RestrictedView = Convert.ToBoolean(oTemp("RestrictedView"))
							End If
							
							If IsDbNull(oTemp("AreaId")) Then
								mobjInputDetail.AreaId = 0
							Else
								mobjInputDetail.AreaId = Convert.ToInt32(oTemp("AreaId"))
							End If
							
							If IsDbNull(oTemp("PTZCamera")) Then
								mobjInputDetail.PTZCamera = False
							Else
								mobjInputDetail.PTZCamera = Convert.ToBoolean(oTemp("PTZCamera"))
							End If
							
							If IsDbNull(oTemp("LocationId")) Then
								mobjInputDetail.LocationID = 1
							Else
								mobjInputDetail.LocationID = Convert.ToInt32(oTemp("LocationId"))
							End If
							
							If IsDbNull(oTemp("DeviceName")) Then
								mobjInputDetail.VideoInputDeviceName = 1
							Else
								mobjInputDetail.VideoInputDeviceName = oTemp("DeviceName").ToString
							End If

							mobjInputDetail.Disabled = Convert.ToBoolean(oTemp("Disabled"))
							' The device lookup is expected to find an entry for
							' VideoDeviceInputId, because its VideoStandard and CompressionType
							' are read straight away with no Nothing check.
							oEngine = mobjMySystem.VideoInputDevices.GetVIDByVID_ID(mobjInputDetail.VideoDeviceInputId)
							iStandard = oEngine.VideoStandard
							oCompression = oEngine.CompressionType
							
							If bVersion40 = True Then
								If oTemp.Table.Columns.Contains("resolutionhigh") = True Then
									mobjInputDetail.ResolutionFastFlag = Convert.ToInt16(oTemp("resolutionhigh"))
								End If
								If oTemp.Table.Columns.Contains("progressivescan") = True Then
									mobjInputDetail.ProgressiveCamera = Convert.ToBoolean(oTemp("progressivescan"))
								End If
								If oTemp.Table.Columns.Contains("resolutionmedium") = True Then
									mobjInputDetail.ResolutionMediumFlag = Convert.ToInt16(oTemp("resolutionmedium"))
								End If
								If oTemp.Table.Columns.Contains("resolutionlow") = True Then
									mobjInputDetail.ResolutionSlowFlag = Convert.ToInt16(oTemp("resolutionlow"))
								End If
								If oTemp.Table.Columns.Contains("imagequalityfast") = True Then
									mobjInputDetail.ImageQualityFast = Convert.ToInt16(oTemp("imagequalityfast"))
								End If
								If oTemp.Table.Columns.Contains("imagequalitymedium") = True Then
									mobjInputDetail.ImageQualityMedium = Convert.ToInt16(oTemp("imagequalitymedium"))
								End If
								If oTemp.Table.Columns.Contains("imagequalityslow") = True Then
									mobjInputDetail.ImageQualityLow = Convert.ToInt16(oTemp("imagequalityslow"))
								End If
							End If
							
							' When the device has no compression type, CompressionTypeID and
							' CompressionTypeDescription keep the new object's starting values.
							If Not (oCompression Is Nothing) Then
								mobjInputDetail.CompressionTypeID = oCompression.CompressionTypeID
								mobjInputDetail.CompressionTypeDescription = oCompression.Description
								oCompression = Nothing
							End If
							oEngine = Nothing
							
							' Only the standards 0, 2, 4 and 6 set NTSC to True. For example, 4
							' gives True and 3 gives False. CopyCamera does not copy NTSC, so it
							' is not part of the snapshot.
							If iStandard = 0 Or iStandard = 2 Or iStandard = 4 Or iStandard = 6 Then
								mobjInputDetail.NTSC = True
							Else
								mobjInputDetail.NTSC = False
							End If
							
							' This check runs once per row rather than being cached with the
							' others. The If operator returns the raw column object, which is
							' converted on assignment. NULL frame counts become 1, and NULL pre or
							' post values become 0.
							If (mobjMySystem.DatabaseInfo.DatabaseVersionCheck("7.3.0.0")) Then
								mobjInputDetail.AnalyticsFramesToAlarm = If(IsDbNull(oTemp("AnalyticFramesToAlarm")), 1, oTemp("AnalyticFramesToAlarm"))
								mobjInputDetail.NonAnalyticFramesToReset = If(IsDbNull(oTemp("NonAnalyticFramesToReset")), 1, oTemp("NonAnalyticFramesToReset"))
								mobjInputDetail.AnalyticFramesForAnalytics = If(IsDbNull(oTemp("AnalyticFramesForAnalytics")), 1, oTemp("AnalyticFramesForAnalytics"))
								mobjInputDetail.PreAnalytics = If(IsDbNull(oTemp("PreAnalytics")), 0, oTemp("PreAnalytics"))
								mobjInputDetail.PostAnalytics = If(IsDbNull(oTemp("PostAnalytics")), 0, oTemp("PostAnalytics"))
								mobjInputDetail.NonAnalyticFramesToNonAnalytics = If(IsDbNull(oTemp("NonAnalyticFramesToNonAnalytics")), 1, oTemp("NonAnalyticFramesToNonAnalytics"))
							End If

						End If
					Next 
				End If
			Finally
				' Disposes the data set even when a row conversion throws. The exception still
				' reaches the caller, so in that case the snapshot and schedules below are not
				' rebuilt.
				If Not (rs Is Nothing) Then
					rs.Dispose()
					rs = Nothing
				End If
			End Try
			
			' When no row had a non-empty name, an empty detail is created so the snapshot and
			' schedule queries can still run. The schedule queries then use whatever CameraID a
			' new dsCameraInput starts with.
			If mobjInputDetail Is Nothing Then mobjInputDetail = New dsCameraInput
			' The snapshot is taken after every field is set, so the state just loaded becomes the
			' baseline for undo and change checks.
			mobjInputDetailCopy = New dsCameraInput
			CopyCamera(mobjInputDetail, mobjInputDetailCopy)
			
			' New collections replace the old ones, so any unsaved schedule edits are dropped on
			' reload.
			mobjMotionSchedule = New dsRecordSchedules
			mobjContinuousSchedule = New dsRecordSchedules
			
			' CameraID is numeric and is joined into the SQL text directly.
			sSQL = "sp_GetCameraMotionStorageSchedule " & mobjInputDetail.CameraID
			
			With mobjMyConnection
				rs = .GetDataSetFromSQL(sSQL, False)
			End With
			
			Try
				If rs.Tables.Count > 0 Then
					
					For	Each oTemp In rs.Tables(0).Rows
						
						' A NULL start, end or rules value becomes -1, and any row holding -1 in
						' one of them is skipped. For example, start 600 with a NULL end adds
						' nothing. A stored value of -1 is skipped the same way.
						If IsDbNull(oTemp("StartMinuteOfWeek")) Then
							iStartTime = -1
						Else
							iStartTime = CShort(Convert.ToInt32(oTemp("StartMinuteOfWeek")))
						End If
						
						If IsDbNull(oTemp("EndMinuteOfWeek")) Then
							iEndTime = -1
						Else
							iEndTime = CShort(Convert.ToInt32(oTemp("EndMinuteOfWeek")))
						End If
						
						If IsDbNull(oTemp("MotionRules")) Then
							iRecordRules = -1
						Else
							iRecordRules = CShort(Convert.ToInt32(oTemp("MotionRules")))
						End If
						
						If (iRecordRules <> -1) And (iEndTime <> -1) And (iStartTime <> -1) Then
							' Each kept row goes into the motion collection with an empty string
							' as the fourth argument.
							mobjMotionSchedule.Add(iStartTime, iEndTime, iRecordRules, "")
						End If
						
					Next 
				End If
			Finally
				If Not (rs Is Nothing) Then
					rs.Dispose()
					rs = Nothing
				End If
			End Try
			
			' The baseline is taken straight after loading, so UndoChanges returns the motion
			' schedule to its database state.
			mobjMotionSchedule.MakeCopy()
			
			sSQL = "sp_GetCameraContinuousStorageSchedule " & mobjInputDetail.CameraID
			
			With mobjMyConnection
				' The continuous schedule is read through a separate data set and row variable,
				' with the same NULL filtering as the motion schedule.
				rs2 = .GetDataSetFromSQL(sSQL, False)
			End With
			
			Try
				
				If rs2.Tables.Count > 0 Then
					
					For	Each oTemp2 In rs2.Tables(0).Rows
						
						If IsDbNull(oTemp2("StartMinuteOfWeek")) Then
							iStartTime = -1
						Else
							iStartTime = CShort(Convert.ToInt32(oTemp2("StartMinuteOfWeek")))
						End If
						
						If IsDbNull(oTemp2("EndMinuteOfWeek")) Then
							iEndTime = -1
						Else
							iEndTime = CShort(Convert.ToInt32(oTemp2("EndMinuteOfWeek")))
						End If
						
						If IsDbNull(oTemp2("ContinuousRules")) Then
							iRecordRules = -1
						Else
							iRecordRules = CShort(Convert.ToInt32(oTemp2("ContinuousRules")))
						End If
						
						If (iRecordRules <> -1) And (iEndTime <> -1) And (iStartTime <> -1) Then
							mobjContinuousSchedule.Add(iStartTime, iEndTime, iRecordRules, "")
						End If
						
					Next 
				End If
			Finally
				If Not (rs2 Is Nothing) Then
					rs2.Dispose()
					rs2 = Nothing
				End If
			End Try
			
			' The continuous schedule gets its own baseline, independent of the motion schedule's.
			mobjContinuousSchedule.MakeCopy()
			
		End If
		
	End Sub
	
	''' <summary>
	''' Creates the wrapper if needed and stores the credentials. A backslash in the user ID turns
	''' trusted mode on, but nothing here turns it off. For example, "abc\def" sets the trusted flag
	''' and "abc" leaves it unchanged. ConnectionInfoValid overwrites the user name, password and
	''' server from the system object on the next database call.
	''' </summary>
	Friend Sub SetConnection(ByVal UserID As String, ByVal Password As String, ByVal ServerIP As String)
        If mobjMyConnection Is Nothing Then
            mobjMyConnection = New clsMyConnection
        End If

		With mobjMyConnection
            If UserID.Contains("\") = True Then
                .UseTrustedConnection = True
            End If

			.UserName = UserID
			.Password = Password
			.ServerIP = ServerIP
		End With
	End Sub
	
	''' <summary>
	''' Every database method calls this first. Each call copies the user ID, password and server
	''' address from the system object into the wrapper, then asks the wrapper whether that
	''' information is valid. It returns False only when the wrapper is Nothing; otherwise it needs
	''' the system object to be set.
	''' </summary>
	Private Function ConnectionInfoValid() As Boolean
		
		'If we are connected to a system object that is not initialized,
		' then we must initialize it!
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
	
	''' <summary>
	''' Returns the display name from the snapshot, or vbNullString before any load or save has
	''' created one.
	''' </summary>
	Friend Function GetOriginalCameraName() As String
		If mobjInputDetailCopy Is Nothing Then
			GetOriginalCameraName = vbNullString
		Else
			GetOriginalCameraName = mobjInputDetailCopy.CameraName
		End If
	End Function
	
	''' <summary>
	''' Returns False when either object is Nothing. Otherwise it compares only the display name,
	''' not the port name.
	''' </summary>
	Friend Function CameraNameChanged() As Boolean
		If mobjInputDetailCopy Is Nothing Then
			CameraNameChanged = False
		ElseIf mobjInputDetail Is Nothing Then 
			CameraNameChanged = False
		Else
			CameraNameChanged = (mobjInputDetailCopy.CameraName <> mobjInputDetail.CameraName)
		End If
	End Function
	
	''' <summary>
	''' Compares only Hue, Brightness, Contrast, Saturation and Sharpness, and checks every one
	''' rather than stopping at the first difference. For example, Hue changed from 32 to 40 returns
	''' True. Gain is not checked here, and both detail objects must exist.
	''' </summary>
	Friend Function AdjustVideoChanged() As Boolean
		Dim bRet As Boolean
		
		bRet = False
		With mobjInputDetailCopy
            If .Hue <> mobjInputDetail.Hue Then
                bRet = True
            End If

            If .Brightness <> mobjInputDetail.Brightness Then
                bRet = True
            End If

            If .Contrast <> mobjInputDetail.Contrast Then
                bRet = True
            End If

            If .Saturation <> mobjInputDetail.Saturation Then
                bRet = True
            End If

            If .Sharpness <> mobjInputDetail.Sharpness Then
                bRet = True
            End If

		End With
		
		AdjustVideoChanged = bRet
		
	End Function
	
	Friend Function AdjustInputChanged() As Boolean
        AdjustInputChanged = AdjustInputChanged2(mobjInputDetail, mobjInputDetailCopy)
	End Function

    ''' <summary>
    ''' Checks Disabled, NormalImageSize, CachedPreAlarmTime, CameraName and AlarmImageSize between
    ''' the two objects. The arguments are ByRef but neither is reassigned or changed.
    ''' </summary>
    Private Function AdjustInputChanged2(ByRef c1 As dsCameraInput, ByRef c2 As dsCameraInput) As Boolean

        Dim bRet As Boolean

        bRet = False

        With c2

            If .Disabled <> c1.Disabled Then
                bRet = True
            End If

            If .NormalImageSize <> c1.NormalImageSize Then
                bRet = True
            End If

            If .CachedPreAlarmTime <> c1.CachedPreAlarmTime Then
                bRet = True
            End If

            If c1.CameraName <> .CameraName Then
                bRet = True
            End If

            If c1.AlarmImageSize <> .AlarmImageSize Then
                bRet = True
            End If

        End With

        AdjustInputChanged2 = bRet

    End Function
	
	''' <summary>
	''' Checks only PTZAddress, PTZSerialInputID and PTZType; PTZCameraNumber is not compared.
	''' Returns False when there is no snapshot.
	''' </summary>
	Friend Function PTZDetailsChanged() As Boolean
		Dim bret As Boolean
		bret = False
		
		If Not (mobjInputDetailCopy Is Nothing) Then
			
            If mobjInputDetail.PTZAddress <> mobjInputDetailCopy.PTZAddress Then
                bret = True
            End If
            If mobjInputDetail.PTZSerialInputID <> mobjInputDetailCopy.PTZSerialInputID Then
                bret = True
            End If
            If mobjInputDetail.PTZType <> mobjInputDetailCopy.PTZType Then
                bret = True
            End If
            
        End If
		
		PTZDetailsChanged = bret
		
	End Function
	
	''' <summary>
	''' Returns False when either object is missing. The comparison passes the snapshot as c2, so
	''' CamerasEqual can overwrite the snapshot's ImageMask as a side effect.
	''' </summary>
	Friend Function DetailChanged() As Boolean
		If Not (mobjInputDetailCopy Is Nothing) Then
			If Not (mobjInputDetail Is Nothing) Then
				DetailChanged = Not CamerasEqual(mobjInputDetail, mobjInputDetailCopy)
			Else
				DetailChanged = False
			End If
		Else
			DetailChanged = False
		End If
	End Function
	
	''' <summary>
	''' Returns the address of the first computer that reports owning this object's
	''' VideoInputDeviceID property, which is separate from the detail's VideoDeviceInputId. Returns
	''' an empty string when no computer matches.
	''' </summary>
	Friend Function TCPIPAddress() As String
		
		Dim oComputer As dsComputer
		Dim sResult As String
		
		sResult = ""
		
		
		For	Each oComputer In mobjMySystem.Computers
			
			If oComputer.VideoInputDeviceExists(VideoInputDeviceID) Then
				sResult = oComputer.TCPIPAddress
				Exit For
			End If
			
		Next 
		
		oComputer = Nothing
		
		TCPIPAddress = sResult
		
	End Function
	
	''' <summary>
	''' Finds the audio server whose address matches this camera's computer and compares the
	''' caller's selection with that server's first stored association for the input. A blank
	''' selection counts as changed when any association exists. A non-blank selection counts as
	''' changed when none exists, or when the first one's IP address or channel differs. With no
	''' matching server the result is False.
	''' </summary>
	Friend Function AudioAssociationChanged(ByVal SelectedAudioServerIP As String, ByVal SelectedAudioChannel As Short, ByVal InputNumberOnVAU_ZeroBased As Short) As Boolean
		
		Dim bret As Boolean
		Dim oTemp As Microsoft.VisualBasic.Collection
		
		Dim oTemp2 As dsAudioChannelsSystem
		Dim oTemp3 As dsAudioChannels
		Dim oTemp4 As dsAudioChannelInGroup
		
		bret = False
		oTemp3 = mobjMySystem.GetAllAudioServers.GetByTCPIPAddress(TCPIPAddress) 'get the system object for the audio server with the IP address of the video device that the camera is attached to.
		
		If Not (oTemp3 Is Nothing) Then
			
			oTemp = oTemp3.GetCameraAudioAssociation(InputNumberOnVAU_ZeroBased)
			
			' Trim is used only to test for a blank selection; the IP comparison below uses the
			' untrimmed value.
			If Trim(SelectedAudioServerIP) = "" Then
				If oTemp.Count > 0 Then
					bret = True
				End If
			Else
				If oTemp.Count = 0 Then
					bret = True
				Else
					' The VB Collection is 1-based, so Item(1) is the first association, and any
					' further associations are ignored.
					oTemp4 = oTemp.Item(1)
					If oTemp4.AudioServerIP <> SelectedAudioServerIP Or oTemp4.ChannelNumber <> SelectedAudioChannel Then
						bret = True
					End If
				End If
			End If
			
			oTemp4 = Nothing
			oTemp = Nothing
			oTemp3 = Nothing
		End If
		
		AudioAssociationChanged = bret
		
	End Function
	
	''' <summary>
	''' Asks the system-wide audio server set, rather than one server, for the association of this
	''' input. Returns Nothing when that set is missing or empty.
	''' </summary>
	Friend Function GetAssociatedAudioChannels(ByVal CameraInput_ZeroBased As Short) As dsAudioChannelInGroup
		
		Dim oTemp As dsAudioChannelsSystem
		Dim oResult As dsAudioChannelInGroup
		
		oResult = Nothing
		oTemp = mobjMySystem.GetAllAudioServers
		
		If Not (oTemp Is Nothing) Then
			
			If oTemp.Count > 0 Then
				oResult = oTemp.GetCameraAudioAssociation(CameraInput_ZeroBased)
			End If
			oTemp = Nothing
			
		End If
		
		GetAssociatedAudioChannels = oResult
		oResult = Nothing
		
	End Function
	
	''' <summary>
	''' Copies each listed field from objFrom into the existing objTo without replacing either
	''' reference. It serves both for taking the snapshot (live to copy) and for undo (copy to
	''' live). A field added to dsCameraInput is covered by undo only once it is added here, and by
	''' DetailChanged only once it is also added to CamerasEqual.
	''' </summary>
	Private Sub CopyCamera(ByRef objFrom As dsCameraInput, ByRef objTo As dsCameraInput)
		
		With objFrom
			objTo.ImageQualityFast = .ImageQualityFast
			objTo.ImageQualityMedium = .ImageQualityMedium
			objTo.ImageQualityLow = .ImageQualityLow
			objTo.ResolutionFastFlag = .ResolutionFastFlag
			objTo.ResolutionSlowFlag = .ResolutionSlowFlag
			objTo.ResolutionMediumFlag = .ResolutionMediumFlag
			objTo.ProgressiveCamera = .ProgressiveCamera
            objTo.CompressionTypeDescription = .CompressionTypeDescription
			objTo.CompressionTypeID = .CompressionTypeID
			objTo.UserX = .UserX
            objTo.UserY = .UserY
            objTo.UserXYON = .UserXYON
            objTo.PTZAddress = .PTZAddress
            objTo.PTZSerialInputID = .PTZSerialInputID
            objTo.PTZType = .PTZType

            objTo.ContinuousScale = .ContinuousScale
            objTo.PreMotion = .PreMotion
            objTo.PostMotion = .PostMotion
            objTo.RepeatMotionFramesForMotion = .RepeatMotionFramesForMotion
            objTo.RepeatNonMotionFramesToReset = .RepeatNonMotionFramesToReset
            objTo.RepeatNonMotionFramesNonMotion = .RepeatNonMotionFramesNonMotion


            objTo.Disabled = .Disabled
            objTo.Active = .Active
            objTo.AlarmFileRetensionDays = .AlarmFileRetensionDays
            objTo.AlarmImageSize = .AlarmImageSize
            objTo.ArchiveAlarms = .ArchiveAlarms
            objTo.ArchiveAll = .ArchiveAll
            objTo.AreaId = .AreaId
            objTo.Brightness = .Brightness
            objTo.CachedPreAlarmTime = .CachedPreAlarmTime
            objTo.CameraID = .CameraID
            objTo.CameraName = .CameraName
            objTo.CameraPortName = .CameraPortName
            objTo.ChangedFlag = .ChangedFlag
            objTo.Compmono = .Compmono
            objTo.Contrast = .Contrast
            objTo.DateDisplayOn = .DateDisplayOn
            objTo.DateDisplayX = .DateDisplayX
            objTo.DateDisplayY = .DateDisplayY
            objTo.Description = .Description
            objTo.FastStorageRate = .FastStorageRate
            objTo.Gain = .Gain
            objTo.Hue = .Hue
            objTo.ImageMask = .ImageMask
            objTo.LocationID = .LocationID
            objTo.MaxDiskStorageSpace = .MaxDiskStorageSpace
            objTo.MediumStorageRate = .MediumStorageRate
            objTo.MotionAreaChange = .MotionAreaChange
            objTo.NormalFileRetensionDays = .NormalFileRetensionDays
            objTo.NormalImageSize = .NormalImageSize
            objTo.PTZCamera = .PTZCamera
            objTo.RefCount = .RefCount
            objTo.RepeatMotionFramesToAlarm = .RepeatMotionFramesToAlarm
            objTo.RestrictedView = .RestrictedView
            objTo.Saturation = .Saturation
            objTo.Sharpness = .Sharpness
            objTo.SlowStorageRate = .SlowStorageRate
            objTo.SyncMode = .SyncMode
            objTo.TextDisplayOn = .TextDisplayOn
            objTo.TextDisplayX = .TextDisplayX
            objTo.TextDisplayY = .TextDisplayY
            objTo.TimeDisplayOn = .TimeDisplayOn
            objTo.TimeDisplayX = .TimeDisplayX
            objTo.TimeDisplayY = .TimeDisplayY
            objTo.VideoDeviceInputId = .VideoDeviceInputId
            objTo.VideoInputDeviceName = .VideoInputDeviceName
            objTo.VideoInputNumber = .VideoInputNumber
            objTo.MotionSensitivityChange = .MotionSensitivityChange
            
        End With
		
	End Sub
	
	''' <summary>
	''' Compares every listed field without stopping early, and returns False if any differ, with
	''' two exceptions. Gain differences count only when either value is above 64, so 20 against 40
	''' counts as equal while 20 against 70 does not. Masks that differ but contain no "1" count as
	''' equal, and c2's mask is overwritten with c1's.
	''' </summary>
	Private Function CamerasEqual(ByRef c1 As dsCameraInput, ByRef c2 As dsCameraInput) As Boolean
        
        Dim bRet As Boolean
		
		bRet = True
		
		With c1
			
			If c2.ImageQualityFast <> .ImageQualityFast Then
				bRet = False
			End If
			
			If c2.ImageQualityMedium <> .ImageQualityMedium Then
				bRet = False
			End If
			
			If c2.ImageQualityLow <> .ImageQualityLow Then
				bRet = False
			End If
			
			If c2.ProgressiveCamera <> .ProgressiveCamera Then
				bRet = False
			End If
			
			If c2.ResolutionFastFlag <> .ResolutionFastFlag Then
				bRet = False
			End If
			
			If c2.ResolutionMediumFlag <> .ResolutionMediumFlag Then
				bRet = False
			End If
			
			If c2.ResolutionSlowFlag <> .ResolutionSlowFlag Then
				bRet = False
			End If
			
			If c2.UserX <> .UserX Then
				bRet = False
			End If
			If c2.UserY <> .UserY Then
				bRet = False
			End If
            If c2.UserXYON <> .UserXYON Then
				bRet = False
			End If
			
			If c2.RepeatNonMotionFramesNonMotion <> .RepeatNonMotionFramesNonMotion Then
				bRet = False
			End If
			If c2.RepeatNonMotionFramesToReset <> .RepeatNonMotionFramesToReset Then
				bRet = False
			End If
			If c2.RepeatMotionFramesForMotion <> .RepeatMotionFramesForMotion Then
				bRet = False
			End If
			
			If c2.ContinuousScale <> .ContinuousScale Then
				bRet = False
			End If
			If c2.PreMotion <> .PreMotion Then
				bRet = False
			End If
			If c2.PostMotion <> .PostMotion Then
				bRet = False
			End If
			
			If c2.MotionSensitivityChange <> .MotionSensitivityChange Then
				bRet = False
			End If
			
			If c2.Disabled <> .Disabled Then
				bRet = False
			End If
			
			If c2.Active <> .Active Then
				bRet = False
			End If
			
			If c2.AlarmFileRetensionDays <> .AlarmFileRetensionDays Then
				bRet = False
			End If
			
			If c2.AlarmImageSize <> .AlarmImageSize Then
				bRet = False
			End If
			
			If c2.ArchiveAlarms <> .ArchiveAlarms Then
				bRet = False
			End If
			If c2.ArchiveAll <> .ArchiveAll Then
				bRet = False
			End If
			If c2.AreaId <> .AreaId Then
				bRet = False
			End If
			If c2.Brightness <> .Brightness Then
				bRet = False
			End If
			If c2.CachedPreAlarmTime <> .CachedPreAlarmTime Then
				bRet = False
			End If
			If c2.CameraID <> .CameraID Then
				bRet = False
			End If
			If c2.CameraName <> .CameraName Then
				bRet = False
			End If
			If c2.CameraPortName <> .CameraPortName Then
				bRet = False
			End If
			If c2.ChangedFlag <> .ChangedFlag Then
				bRet = False
			End If
			If c2.Compmono <> .Compmono Then
				bRet = False
			End If
			If c2.Contrast <> .Contrast Then
				bRet = False
			End If
			If c2.DateDisplayOn <> .DateDisplayOn Then
				bRet = False
			End If
			If c2.DateDisplayX <> .DateDisplayX Then
				bRet = False
			End If
			If c2.DateDisplayY <> .DateDisplayY Then
				bRet = False
			End If
			If c2.Description <> .Description Then
				bRet = False
			End If
			If c2.FastStorageRate <> .FastStorageRate Then
				bRet = False
			End If
			If c2.Gain <> .Gain Then
				If c2.Gain > 64 Or .Gain > 64 Then
					bRet = False
				End If
			End If
			If c2.Hue <> .Hue Then
				bRet = False
			End If
			If c2.ImageMask <> .ImageMask Then
				' For example, "000" against "00" counts as equal, and c2 then takes c1's mask.
				' "010" against "000" counts as a difference.
				If InStr(c2.ImageMask, "1") = 0 And InStr(.ImageMask, "1") = 0 Then
					c2.ImageMask = .ImageMask
				Else
					bRet = False
				End If
			End If
			If c2.LocationID <> .LocationID Then
				bRet = False
			End If
			If c2.MaxDiskStorageSpace <> .MaxDiskStorageSpace Then
				bRet = False
			End If
			If c2.MediumStorageRate <> .MediumStorageRate Then
				bRet = False
			End If
			If c2.MotionAreaChange <> .MotionAreaChange Then
				bRet = False
			End If
			If c2.NormalFileRetensionDays <> .NormalFileRetensionDays Then
				bRet = False
			End If
			If c2.NormalImageSize <> .NormalImageSize Then
				bRet = False
			End If
			If c2.PTZCamera <> .PTZCamera Then
				bRet = False
			End If
			If c2.RefCount <> .RefCount Then
				bRet = False
			End If
			If c2.RepeatMotionFramesToAlarm <> .RepeatMotionFramesToAlarm Then
				bRet = False
			End If
			If c2.RestrictedView <> .RestrictedView Then
				bRet = False
			End If
			If c2.Saturation <> .Saturation Then
				bRet = False
			End If
			If c2.Sharpness <> .Sharpness Then
				bRet = False
			End If
			If c2.SlowStorageRate <> .SlowStorageRate Then
				bRet = False
			End If
			If c2.SyncMode <> .SyncMode Then
				bRet = False
			End If
			If c2.TextDisplayOn <> .TextDisplayOn Then
				bRet = False
			End If
			If c2.TextDisplayX <> .TextDisplayX Then
				bRet = False
			End If
			If c2.TextDisplayY <> .TextDisplayY Then
				bRet = False
			End If
			If c2.TimeDisplayOn <> .TimeDisplayOn Then
				bRet = False
			End If
			If c2.TimeDisplayX <> .TimeDisplayX Then
				bRet = False
			End If
			If c2.TimeDisplayY <> .TimeDisplayY Then
				bRet = False
			End If
			If c2.VideoDeviceInputId <> .VideoDeviceInputId Then
				bRet = False
			End If
			If c2.VideoInputDeviceName <> .VideoInputDeviceName Then
				bRet = False
			End If
			If c2.VideoInputNumber <> .VideoInputNumber Then
				bRet = False
			End If
			If c2.PTZAddress <> .PTZAddress Then
				bRet = False
			End If
			If c2.PTZSerialInputID <> .PTZSerialInputID Then
				bRet = False
			End If
			If c2.PTZType <> .PTZType Then
				bRet = False
			End If
			
		End With
		
		CamerasEqual = bRet
		
	End Function
	
	Private Sub Class_Initialize_Renamed()
		mobjMyConnection = New clsMyConnection
	End Sub

    ''' <summary>
    ''' The constructor only creates the connection wrapper. The system object and port name still
    ''' have to be supplied before GetDetail.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
	
	''' <summary>
	''' Clears every reference except the snapshot. After this, ConnectionInfoValid returns False,
	''' so the database methods skip their work or raise.
	''' </summary>
	Friend Sub PrepareDestroy()
		If Not mobjMySystem Is Nothing Then mobjMySystem = Nothing
		If Not mobjMotionSchedule Is Nothing Then mobjMotionSchedule = Nothing
		If Not mobjContinuousSchedule Is Nothing Then mobjContinuousSchedule = Nothing
		If Not mobjMyConnection Is Nothing Then mobjMyConnection = Nothing
		If Not mobjInputDetail Is Nothing Then mobjInputDetail = Nothing
	End Sub
	
	Private Sub Class_Terminate_Renamed()
		If Not mobjMySystem Is Nothing Then mobjMySystem = Nothing
		If Not mobjMotionSchedule Is Nothing Then mobjMotionSchedule = Nothing
		If Not mobjContinuousSchedule Is Nothing Then mobjContinuousSchedule = Nothing
		If Not mobjMyConnection Is Nothing Then mobjMyConnection = Nothing
		If Not mobjInputDetail Is Nothing Then mobjInputDetail = Nothing
	End Sub
End Class
