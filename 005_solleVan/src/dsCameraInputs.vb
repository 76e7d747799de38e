' Holds a collection of camera inputs keyed by port name and moves camera settings and recording
' schedules between it and the database. GetSummaryData fills the collection, RefreshActiveData
' updates each member's Active flag, and Changed, MakeCopy and UndoChanges pass through to every
' member. GetDefaultData builds one shared camera record from fixed values plus table defaults.
' CreateCameraInputs sends that record for a new input; SaveData and SaveDataContinue write it for
' a device, computer or system, and SaveSchedules then replaces the matching schedule. Each
' database method first calls ConnectionInfoValid, which reads credentials from the system object,
' so System_Renamed must be set before any of them.
Option Strict Off
Option Explicit On
Imports solleVanFile
Imports ADODB

''' <summary>
''' Enumerable wrapper over a VB Collection of dsCameraInputTop objects, keyed by CameraPortName,
''' plus the working camera record and the two schedule sets used when creating or saving camera
''' settings.
''' </summary>
Friend Class dsCameraInputs 
	Implements IEnumerable 
	
	''' <summary>
	''' The one working camera record. GetDefaultData replaces it, GetDefaultDataInput returns it to
	''' callers, CreateCameraInputs and SaveDataContinue read it, and CreateCameraInputsDONE sets it
	''' to Nothing.
	''' </summary>
	Private mobjCameraData As dsCameraInput
	''' <summary>
	''' Motion schedule set. It stays Nothing until GetScheduleDefaults runs, which the accessors
	''' below trigger on first use; SaveSchedules passes it to SaveSchedule for motion pages.
	''' </summary>
	Private mobjMotionSchedule As dsRecordSchedules
	''' <summary>
	''' Continuous schedule set, loaded together with the motion set by GetScheduleDefaults and
	''' saved by SaveSchedules for continuous pages.
	''' </summary>
	Private mobjContinuousSchedule As dsRecordSchedules
	''' <summary>
	''' System object that supplies credentials, server address, client IP, default image sizes and
	''' every DatabaseVersionCheck. It is only assigned through System_Renamed; any database method
	''' called before that fails when it dereferences it.
	''' </summary>
	Private mobjMySystem As dsSystem
	''' <summary>
	''' Connection helper created in the constructor. ConnectionInfoValid refreshes its credentials
	''' from the system object before each use.
	''' </summary>
	Private mobjMyConnection As clsMyConnection
	'local variable to hold collection
	Private mCol As Collection
	
	''' <summary>
	''' Stores a description and the moment it was constructed. Dispose has an empty body, so
	''' wrapping one in a Using block records only StartTime and takes no action when the block
	''' ends.
	''' </summary>
	Public Class ActionTimer
		Implements IDisposable
		Public Description As String
		Public StartTime As Date
		Sub New(ByVal desc As String)
			Description = desc
			StartTime = Date.Now
		End Sub
		Public Sub Dispose() Implements IDisposable.Dispose
		End Sub
	End Class
	
	''' <summary>
	''' Inserts one stored-procedure call per schedule entry for the given owner (video input
	''' device, computer or whole system), then optionally marks that schedule as the default.
	''' SaveSchedules calls it only after deleting the owner's existing schedule, so these inserts
	''' rebuild the schedule rather than add to it.
	''' </summary>
	Private Sub SaveSchedule(ByRef Schedules As dsRecordSchedules, ByVal ID As Short, ByVal Continuous As Boolean, ByVal SaveType As String, ByVal SetAsDefault As Boolean, ByVal CameraPage As dsCameraPage)
		Dim sSQL As String
		Dim recSchedule As dsRecordSchedule
		Dim lngRet As Boolean
		
		
		'=== added 2-2-99 - try to save schedule
		'main select
		On Error GoTo err_Renamed
		' An empty schedule set opens no connection and inserts nothing, but the SetAsDefault step
		' further down still runs.
		If Schedules.Count > 0 Then
			' If the connection cannot be opened the loop is skipped, yet CloseConnection below is
			' still called.
			If mobjMyConnection.OpenConnection() Then
				For	Each recSchedule In Schedules
					
					' SaveType selects the procedure family and Continuous selects between the
					' continuous and motion variant of each.
					Select Case SaveType
						Case "VIDEOINPUTDEVICE"
							If Continuous Then
								sSQL = "sp_CameraContStorageScheduleInsertVID " & ID & ", "
							Else
								sSQL = "sp_CameraMotionStorageScheduleInsertVID " & ID & ", "
							End If
						Case "COMPUTER"
							If Continuous Then
								sSQL = "sp_CameraContStorageScheduleInsertComputer " & ID & ", "
							Else
								sSQL = "sp_CameraMotionStorageScheduleInsertComputer " & ID & ", "
							End If
						' The system-wide procedures take no ID, so the argument list starts
						' directly with the schedule values.
						Case "SYSTEM"
							If Continuous Then
								sSQL = "sp_CameraContStorageScheduleInsertSystem "
							Else
								sSQL = "sp_CameraMotionStorageScheduleInsertSystem "
							End If
					End Select
					
					' Arguments follow the order rules, end minute, start minute. For ID 3 with
					' rules 1, end 600 and start 480 on a motion VID save, the text becomes
					' "sp_CameraMotionStorageScheduleInsertVID 3, 1, 600, 480".
					With recSchedule
						sSQL = sSQL & .RecordRules
						sSQL = sSQL & ", " & .EndMinuteOfWeek
						sSQL = sSQL & ", " & .StartMinuteOfWeek
					End With
					
					If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("4.0.0.0") Then
						sSQL = sSQL & ", " & CameraPage
					End If
					' The boolean result is kept in lngRet but does not stop the loop; each entry
					' is attempted in turn.
					lngRet = mobjMyConnection.ExecSQL(sSQL, False)
				Next recSchedule
			End If
			' Closing happens inside the Count check, so it pairs with the OpenConnection attempt
			' above.
			lngRet = mobjMyConnection.CloseConnection() 
		End If
		
		
		'end schedules
		'check for setasdefault
		If SetAsDefault Then
			' The default-marking procedures are only called when the 1.4.2 check passes;
			' otherwise SetAsDefault has no effect here.
			If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("1.4.2") Then
				Select Case SaveType
					Case "VIDEOINPUTDEVICE"
						' Math.Abs(CInt(Not Continuous)) turns the flag into 0 or 1: a continuous
						' save gives Not True = False, which becomes 0; a motion save gives True,
						' CInt -1, which becomes 1.
						sSQL = "sp_CameraStorageScheduleDefaultVID " & ID & ", " & Math.Abs(CInt(Not Continuous))
					Case "COMPUTER"
						sSQL = "sp_CameraStorageScheduleDefaultComputer " & ID & ", " & Math.Abs(CInt(Not Continuous))
					Case "SYSTEM"
						sSQL = "sp_CameraStorageScheduleDefaultSystem " & Math.Abs(CInt(Not Continuous))
				End Select
				lngRet = mobjMyConnection.ExecSQLFull(sSQL, False)
			End If
		End If
		
FINISHED: 
		Exit Sub
		
' The error values are captured before CloseConnection runs, so the re-raised error is the one
' that occurred, even if closing the connection touches Err.
err_Renamed: 
		Dim lngErrNum As Integer = Err.Number
		Dim strErrSource As String = Err.Source
		Dim strErrDesc As String = Err.Description
		' Closing here keeps a failure partway through the insert loop from leaving the connection
		' open before the error is passed to the caller.
		lngRet = mobjMyConnection.CloseConnection() 
		Err.Raise(lngErrNum, strErrSource, strErrDesc)
		'resume
		Resume FINISHED
		
	End Sub
	
	
	''' <summary>
	''' Deletes the owner's existing continuous or motion schedule for the given page and, only if
	''' that call returns True, writes the in-memory set back through SaveSchedule. SaveData calls
	''' it for schedule pages after the camera settings themselves are saved.
	''' </summary>
	Private Sub SaveSchedules(ByVal SaveType As String, ByVal ID As Short, ByVal SetAsDefault As Boolean, ByVal CameraPage As dsCameraPage)
		Dim sSQL As String
		Dim lngRet As Boolean
		'=== added 2-2-99 - try to save schedule
		'main select
		On Error GoTo err_Renamed
		' An empty string marks "no procedure chosen"; each branch only executes when a page
		' matched and filled it.
		sSQL = ""
		Select Case SaveType
			Case "VIDEOINPUTDEVICE"
				' Only the two plain camera schedule pages are handled for a video input device;
				' any other page leaves sSQL empty, so nothing is deleted and lngRet stays False.
				If CameraPage = dsCameraPage.dsContinuousScheduleCamera Then
					sSQL = "sp_DeleteContinuousScheduleForVID " & ID
					If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
						' The client IP is wrapped in single quotes with any embedded quote
						' doubled, so a value a'b is sent as 'a''b'.
						sSQL = sSQL & " , '" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"
					End If
				ElseIf CameraPage = dsCameraPage.dsMotionScheduleCamera Then 
					sSQL = "sp_DeleteMotionScheduleForVID " & ID
					If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
						sSQL = sSQL & " , '" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"
					End If
				End If
				
				If sSQL <> "" Then
					lngRet = mobjMyConnection.ExecSQLFull(sSQL, False)
				End If
				
			Case "COMPUTER"
				' For a computer, each of the three continuous page variants maps to the same
				' delete procedure.
				If CameraPage = dsCameraPage.dsContinuousScheduleCamera Or CameraPage = dsCameraPage.dsContinuousScheduleMPEG_ONLY Or CameraPage = dsCameraPage.dsContinuousScheduleNON_MPEG Then 
					sSQL = "sp_DeleteContRecordScheduleComputer " & ID
					If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
						sSQL = sSQL & " , '" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"
					End If
				ElseIf CameraPage = dsCameraPage.dsMotionScheduleCamera Or CameraPage = dsCameraPage.dsMotionScheduleMPEG_Only Or CameraPage = dsCameraPage.dsMotionScheduleNON_MPEG Then 
					sSQL = "sp_DeleteMotionCameraRecordScheduleComputer " & ID
					If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
						sSQL = sSQL & " , '" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"
					End If
				End If
				
				If sSQL <> "" Then
					If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("4.0.0.0") Then
						sSQL = sSQL & ", " & CameraPage
					End If
					lngRet = mobjMyConnection.ExecSQLFull(sSQL, False)
				End If
				
			Case "SYSTEM"
				If CameraPage = dsCameraPage.dsMotionScheduleCamera Or CameraPage = dsCameraPage.dsMotionScheduleMPEG_Only Or CameraPage = dsCameraPage.dsMotionScheduleNON_MPEG Then 
					' The system delete procedures have no ID, so the quoted IP follows the
					' procedure name after a space instead of a comma.
					sSQL = "sp_DeleteAllCameraMotionSchedule"
					If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
						sSQL = sSQL & " '" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"
					End If
				ElseIf CameraPage = dsCameraPage.dsContinuousScheduleCamera Or CameraPage = dsCameraPage.dsContinuousScheduleMPEG_ONLY Or CameraPage = dsCameraPage.dsContinuousScheduleNON_MPEG Then 
					sSQL = "sp_DeleteAllCameraContSchedule"
					If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
						sSQL = sSQL & " '" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"
					End If
				End If
				If sSQL <> "" Then
					If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("4.0.0.0") Then
						sSQL = sSQL & ", " & CameraPage
					End If
					lngRet = mobjMyConnection.ExecSQLFull(sSQL, False)
				End If
				
			' An unrecognised SaveType skips both the delete and the insert.
			Case Else
				GoTo FINISHED
		End Select
		
		
		' Inserting depends on the delete call's return value; if no page matched or the delete
		' returned False, the old schedule is left as it was and nothing is inserted.
		If lngRet Then
			' Continuous pages write the continuous set with Continuous True; motion pages write
			' the motion set with Continuous False, which also controls the flag used for
			' SetAsDefault.
			If CameraPage = dsCameraPage.dsContinuousScheduleCamera Or CameraPage = dsCameraPage.dsContinuousScheduleMPEG_ONLY Or CameraPage = dsCameraPage.dsContinuousScheduleNON_MPEG Then 
				SaveSchedule(mobjContinuousSchedule, ID, True, SaveType, SetAsDefault, CameraPage)
			ElseIf CameraPage = dsCameraPage.dsMotionScheduleCamera Or CameraPage = dsCameraPage.dsMotionScheduleMPEG_Only Or CameraPage = dsCameraPage.dsMotionScheduleNON_MPEG Then 
				SaveSchedule(mobjMotionSchedule, ID, False, SaveType, SetAsDefault, CameraPage)
			End If
        End If
		
FINISHED: 
		Exit Sub
		
err_Renamed: 
		Err.Raise(Err.Number, Err.Source, Err.Description)
		'resume
		Resume FINISHED
	End Sub
	
	
	''' <summary>
	''' Saves the working camera record for one owner and then, for schedule pages, the matching
	''' schedule. SaveType must be "VIDEOINPUTDEVICE", "COMPUTER" or "SYSTEM"; nothing is written if
	''' the connection information is not valid.
	''' </summary>
	Friend Sub SaveData(ByVal SaveType As String, ByVal ID As Short, ByVal SetAsDefault As Boolean, ByVal CameraPage As dsCameraPage)
		Dim cmdStoredProc As Command = Nothing
		Dim useAdovFn As Boolean
		
		On Error GoTo err_Renamed
		
		If ConnectionInfoValid() Then
			' When the 2.0.0 check passes, any page whose numeric value lies between 1 and 12
			' inclusive saves the camera settings; otherwise only the five pages listed below do.
			If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
				If (CameraPage >= 1) And (CameraPage <= 12) Then
					useAdovFn = True
				Else
					useAdovFn = False
				End If
			Else
				useAdovFn = CameraPage = dsCameraPage.dsGeneralCamera Or CameraPage = dsCameraPage.dsMotionSettingsCamera Or CameraPage = dsCameraPage.dsOSDCamera Or CameraPage = dsCameraPage.dsVideoSettingsCamera Or CameraPage = dsCameraPage.dsContinuousScheduleCamera
			End If
			' The command is built here and finished in SaveDataContinue, which adds the remaining
			' parameters after the owner ID and executes it.
			If useAdovFn Then
				'add recordset to dataset
				cmdStoredProc = New Command
				cmdStoredProc.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
				'choose appropriate stored proc and parameters - Add,Update,ReadOnly
				Select Case SaveType
					Case "VIDEOINPUTDEVICE"
						cmdStoredProc.CommandText = "sp_CameraUpdateVID"
						' The ID parameter is added before SaveDataContinue runs, so it precedes
						' CameraPage and every setting in the parameter list.
						mobjMyConnection.AddParamToCommand(cmdStoredProc, "VideoInputDeviceId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, ID)
						SaveDataContinue(cmdStoredProc, SetAsDefault, CameraPage)
					Case "COMPUTER"
						cmdStoredProc.CommandText = "sp_CameraUpdateComputer"
						mobjMyConnection.AddParamToCommand(cmdStoredProc, "ComputerId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, ID)
						SaveDataContinue(cmdStoredProc, SetAsDefault, CameraPage)
					Case "SYSTEM"
						cmdStoredProc.CommandText = "sp_CameraUpdateSystem"
						' The system-level procedure takes no owner ID, so its parameter list
						' starts with CameraPage.
						SaveDataContinue(cmdStoredProc, SetAsDefault, CameraPage)
					' An unknown SaveType jumps past the schedule step as well, so neither
					' settings nor schedules are saved.
					Case Else
						GoTo FINISHED
				End Select
			End If
			
			' Schedule pages are handled after the settings call, whether or not the settings were
			' saved for this page.
			If CameraPage = dsCameraPage.dsContinuousScheduleCamera Or CameraPage = dsCameraPage.dsMotionScheduleCamera Or CameraPage = dsCameraPage.dsContinuousScheduleMPEG_ONLY Or CameraPage = dsCameraPage.dsContinuousScheduleNON_MPEG Or CameraPage = dsCameraPage.dsMotionScheduleMPEG_Only Or CameraPage = dsCameraPage.dsMotionScheduleNON_MPEG Then 
				SaveSchedules(SaveType, ID, SetAsDefault, CameraPage)
			End If
		End If
		
FINISHED: 
		' Only the local reference is released; the command object is not reused.
		If Not (cmdStoredProc Is Nothing) Then
			cmdStoredProc = Nothing
		End If
		Exit Sub
		
err_Renamed: 
		Err.Raise(Err.Number, Err.Source, Err.Description)
		'resume
		Resume FINISHED
	End Sub
	
	''' <summary>
	''' Appends every camera setting to the command already holding the owner ID and executes it.
	''' Parameters are appended in a fixed sequence, with version-gated groups at the end, so moving
	''' or inserting a call changes the position of everything after it.
	''' </summary>
	Private Sub SaveDataContinue(ByRef cmdStoredProc As ADODB.Command, ByVal SetAsDefault As Boolean, ByVal CameraPage As dsCameraPage)
		On Error GoTo err_Renamed
		' CameraPage is always the first parameter this method adds.
		mobjMyConnection.AddParamToCommand(cmdStoredProc, "CameraPage", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, CameraPage)
		With mobjCameraData
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "TimeDisplayX", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .TimeDisplayX)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "TimeDisplayY", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .TimeDisplayY)
			' Some booleans are sent as Math.Abs(CInt(value)), which gives 1 for True (CInt True
			' is -1) and 0 for False; others further down pass the Boolean directly.
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "TimeDisplayOn", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, Math.Abs(CInt(.TimeDisplayOn)))
			
			'and the date settings
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "DateDisplayX", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .DateDisplayX)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "DateDisplayY", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .DateDisplayY)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "DateDisplayOn", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, Math.Abs(CInt(.DateDisplayOn)))
			
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "TextDisplayX", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .TextDisplayX)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "TextDisplayY", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .TextDisplayY)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "TextDisplayOn", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, .TextDisplayOn)
			
			' The image mask is trimmed and sent as a varchar with a declared size of 2000.
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "ImageMask", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 2000, Trim(.ImageMask))
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "MaxDiskStorageSpace", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .MaxDiskStorageSpace)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "NormalImageSize", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .NormalImageSize)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "AlarmImageSize", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .AlarmImageSize)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "FastStorageRate", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .FastStorageRate)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "MediumStorageRate", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .MediumStorageRate)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "SlowStorageRate", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .SlowStorageRate)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "MotionSensitivityChange", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, .MotionSensitivityChange)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "MotionAreaChange", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, .MotionAreaChange)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "RefCount", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, .RefCount)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "RepeatMotionFramesToAlarm", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, .RepeatMotionFramesToAlarm)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "CachedPreAlarmTime", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .CachedPreAlarmTime)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "ArchiveAll", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, .ArchiveAll)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "ArchiveAlarms", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, .ArchiveAlarms)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "NormalFileRetensionDays", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .NormalFileRetensionDays)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "AlarmFileRetensionDays", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .AlarmFileRetensionDays)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "Hue", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, .Hue)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "Saturation", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, .Saturation)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "Brightness", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, .Brightness)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "Contrast", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, .Contrast)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "Sharpness", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, .Sharpness)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "Compmono", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, .Compmono)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "SyncMode", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, .SyncMode)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "Gain", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, .Gain)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "RestrictedView", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, .RestrictedView)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "AreaId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .AreaId)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "PTZCamera", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, .PTZCamera)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "LocationId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .LocationID)
			
		End With
		
		' SetAsDefault and Disabled follow the settings block in every version.
		mobjMyConnection.AddParamToCommand(cmdStoredProc, "SetAsDefault", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, SetAsDefault)
		mobjMyConnection.AddParamToCommand(cmdStoredProc, "Disabled", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.Disabled)
		
		' This group of motion timing parameters is only appended when the 1.4.2 check passes.
		If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("1.4.2") Then
			With mobjCameraData
				mobjMyConnection.AddParamToCommand(cmdStoredProc, "ContinuousScale", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .ContinuousScale)
				mobjMyConnection.AddParamToCommand(cmdStoredProc, "PreMotion", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .PreMotion)
				mobjMyConnection.AddParamToCommand(cmdStoredProc, "PostMotion", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .PostMotion)
				mobjMyConnection.AddParamToCommand(cmdStoredProc, "RepeatMotionFramesForMotion", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, .RepeatMotionFramesForMotion)
				mobjMyConnection.AddParamToCommand(cmdStoredProc, "RepeatNonMotionFramesForNonMotion", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, .RepeatNonMotionFramesNonMotion)
				mobjMyConnection.AddParamToCommand(cmdStoredProc, "RepeatNonMotionFramesToReset", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, .RepeatNonMotionFramesToReset)
			End With
		End If
		' The user text position group is appended when the 2.2.0 check passes, before the
		' 2.0.0-gated client IP below, so the resulting order follows this code rather than
		' version order.
		If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.2.0") Then
			With mobjCameraData
				mobjMyConnection.AddParamToCommand(cmdStoredProc, "UserX", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .UserX)
				mobjMyConnection.AddParamToCommand(cmdStoredProc, "UserY", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, .UserY)
				mobjMyConnection.AddParamToCommand(cmdStoredProc, "UserXYON", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, Math.Abs(CInt(.UserXYON)))
			End With
		End If
		
		' The client IP is passed as a varchar of size 50.
		If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "UserIP", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, mobjMySystem.Environment.IPAddress)
		End If
		
		If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("4.0.0.0") Then
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "Progressive", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, Math.Abs(CInt(mobjCameraData.ProgressiveCamera)))
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "ResolutionFast", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.ResolutionFastFlag)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "ResolutionMedium", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.ResolutionMediumFlag)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "ResolutionLow", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.ResolutionSlowFlag)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "ImageQualityFast", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.ImageQualityFast)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "ImageQualityMedium", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.ImageQualityMedium)
			mobjMyConnection.AddParamToCommand(cmdStoredProc, "ImageQualitySlow", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.ImageQualityLow)
		End If
		
		' Errors from execution jump to the handler below and are re-raised to SaveData.
		mobjMyConnection.ExecCommandNoReturnVal(cmdStoredProc, False)
		Exit Sub
err_Renamed: 
		Err.Raise(Err.Number, Err.Source, Err.Description)
	End Sub
	
	''' <summary>
	''' Reports whether a member with the given port name is in the collection. A missing key makes
	''' Collection.Item raise, which jumps to the label with the result still False.
	''' </summary>
	Friend Function InputExists(ByVal CameraPortName As String) As Boolean
		Dim objCamera As dsCameraInputTop
		On Error GoTo err_Renamed
		objCamera = mCol.Item(CameraPortName)
		objCamera = Nothing
		' Reached only when the lookup succeeded.
		InputExists = True
err_Renamed: 
	End Function
	
	''' <summary>
	''' Asks each member to restore its active values from its saved copy; an empty collection does
	''' nothing.
	''' </summary>
	Friend Sub UndoChanges()
		Dim objCameraInput As dsCameraInputTop
		For	Each objCameraInput In mCol
			objCameraInput.UndoChangesActive()
		Next objCameraInput
		objCameraInput = Nothing
	End Sub
	
	''' <summary>
	''' True as soon as any member reports a change; the loop stops at the first one. An empty
	''' collection gives False.
	''' </summary>
	Friend Function Changed() As Boolean
		Dim objCameraInput As dsCameraInputTop
		Dim blnRet As Boolean
		
		blnRet = False
		For	Each objCameraInput In mCol
			If objCameraInput.Changed Then
				blnRet = True
				Exit For
			End If
		Next objCameraInput
		
		Changed = blnRet
		objCameraInput = Nothing
	End Function
	
	''' <summary>
	''' Asks each member to snapshot its current values so that Changed and UndoChanges have a
	''' baseline.
	''' </summary>
	Friend Sub MakeCopy()
		Dim objCameraInput As dsCameraInputTop
		For	Each objCameraInput In mCol
			objCameraInput.MakeCopy()
		Next objCameraInput
		objCameraInput = Nothing
	End Sub
	
	''' <summary>
	''' Returns a new dsCameraInputs holding the members whose VideoInputDeviceID matches. The same
	''' member objects are added to the new collection, so changes made through it affect this one
	''' too.
	''' </summary>
	Friend Function InputsForVID(ByVal VIDId As Short) As dsCameraInputs
		Dim objCameraInput As dsCameraInputTop
		Dim objCameraInputs As dsCameraInputs
		
		objCameraInput = Nothing
		objCameraInputs = New dsCameraInputs
		' The new collection gets this system object so that its own database calls can build
		' credentials.
		objCameraInputs.System_Renamed = mobjMySystem
		For	Each objCameraInput In mCol
			If objCameraInput.VideoInputDeviceID = VIDId Then
				' Add keys the entry by CameraPortName, as in this collection, so the lookup keys
				' carry over unchanged.
				objCameraInputs.Add(objCameraInput)
			End If
		Next objCameraInput
		
		InputsForVID = objCameraInputs
		
		If Not (objCameraInput Is Nothing) Then
			objCameraInput = Nothing
		End If
		If Not (objCameraInputs Is Nothing) Then
			objCameraInputs = Nothing
		End If
		
		
	End Function
	
	
	''' <summary>
	''' Assigns the system object needed by ConnectionInfoValid, DatabaseVersionCheck and the
	''' schedule and image-size defaults; it must be set before any database method runs.
	''' </summary>
	Friend WriteOnly Property System_Renamed() As dsSystem
		Set(ByVal Value As dsSystem)
			mobjMySystem = Value
		End Set
	End Property
	
	''' <summary>
	''' Exposes the connection helper this object created, including the credentials last copied by
	''' ConnectionInfoValid.
	''' </summary>
	Friend ReadOnly Property ConnectionInfo() As clsMyConnection
		Get
			ConnectionInfo = mobjMyConnection
		End Get
	End Property
	
	'UPGRADE_NOTE: Default returned from function or property 'Item' was changed from ByVal to ByRef. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1068CA34-A1FD-4EFE-B693-8BB85AF4F1A9"'
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsCameraInputTop
		Get
			'used when referencing an element in the collection
			'vntIndexKey contains either the Index or Key to the collection,
			'this is why it is declared as a Variant
			'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
			Item = mCol.Item(vntIndexKey)
		End Get
	End Property
	
	''' <summary>
	''' Number of members currently in the collection.
	''' </summary>
	Public ReadOnly Property Count() As Integer
		Get
			'used when retrieving number of elements in the
			'collection. Syntax: Debug.Print x.Count
			Count = mCol.Count
		End Get
	End Property
	
	''' <summary>
	''' Delegates enumeration to the underlying Collection, so For Each yields dsCameraInputTop
	''' members in insertion order.
	''' </summary>
	Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
		GetEnumerator = mCol.GetEnumerator
	End Function
	
	
	''' <summary>
	''' Replaces both schedule sets with fresh ones and fills them from the default schedule
	''' procedures. If the connection information is invalid, both sets stay empty and no copy is
	''' taken.
	''' </summary>
	Private Sub GetScheduleDefaults()
		Dim rstRecords As ADODB.Recordset = Nothing
		Dim sSQL As String
		Dim intEndWeek As Short
		Dim lngMotionRule As Short
		Dim lngStartMin As Short
		
		' New sets are created on every call, so any unsaved schedule edits are discarded, even
		' when the database cannot be reached.
		mobjMotionSchedule = New dsRecordSchedules
		mobjContinuousSchedule = New dsRecordSchedules

        If ConnectionInfoValid() Then

            sSQL = "sp_GetMotionScheduleDefault"
			rstRecords = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)
			If Not (rstRecords Is Nothing) Then
				With rstRecords
					Do While Not (.EOF)
						' A null column becomes -1, and the check further down drops any row where
						' any of the three values is -1.
						If IsDbNull(.Fields("StartMinuteOfWeek").Value) Then
							lngStartMin = - 1
						Else
							lngStartMin = .Fields("StartMinuteOfWeek").Value
						End If
						If IsDbNull(.Fields("EndMinuteOfWeek").Value) Then
							intEndWeek = - 1
						Else
							intEndWeek = .Fields("EndMinuteOfWeek").Value
						End If
						If IsDbNull(.Fields("MotionRules").Value) Then
							lngMotionRule = - 1
						Else
							lngMotionRule = .Fields("MotionRules").Value
						End If
						
						' Only complete rows are added; for example, a row with start 480, end 600
						' and a null rule is skipped.
						If Not (lngMotionRule = - 1) And Not (intEndWeek = - 1) And Not (lngStartMin = - 1) Then
							mobjMotionSchedule.Add(lngStartMin, intEndWeek, lngMotionRule, "")
						End If
						.MoveNext
					Loop 
				End With
				' Closing here and setting the variable to Nothing keeps the cleanup block below
				' from closing it again.
				rstRecords.Close()
				'UPGRADE_NOTE: Object rstRecords may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				rstRecords = Nothing
				
				'copy for viewing changes
				mobjMotionSchedule.MakeCopy()
			End If
			
			' The continuous defaults are read the same way, except that the rule comes from the
			' ContinuousRules column.
			sSQL = "sp_GetContinuousScheduleDefault"
			rstRecords = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)
			If Not (rstRecords Is Nothing) Then
				With rstRecords
					Do While Not (.EOF)
						If IsDbNull(.Fields("StartMinuteOfWeek").Value) Then
							lngStartMin = - 1
						Else
							lngStartMin = .Fields("StartMinuteOfWeek").Value
						End If
						If IsDbNull(.Fields("EndMinuteOfWeek").Value) Then
							intEndWeek = - 1
						Else
							intEndWeek = .Fields("EndMinuteOfWeek").Value
						End If
						If IsDbNull(.Fields("ContinuousRules").Value) Then
							lngMotionRule = - 1
						Else
							lngMotionRule = .Fields("ContinuousRules").Value
						End If
						
						' The same completeness rule applies: all three values must be present for
						' the entry to be kept.
						If Not (lngMotionRule = - 1) And Not (intEndWeek = - 1) And Not (lngStartMin = - 1) Then
							mobjContinuousSchedule.Add(lngStartMin, intEndWeek, lngMotionRule, "")
						End If
						.MoveNext
					Loop 
				End With
				
				rstRecords.Close()
				'UPGRADE_NOTE: Object rstRecords may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				rstRecords = Nothing
				
				'copy for viewing changes
				mobjContinuousSchedule.MakeCopy()
			End If
		End If
		
FINISHED: 
		' Cleanup for the exit path; the recordset is closed only if it was not already released
		' above.
		If Not (rstRecords Is Nothing) Then
			rstRecords.Close()
			rstRecords = Nothing
		End If
		Exit Sub
		
ERROR_RENAMED: 
		Err.Raise(Err.Number, Err.Source, Err.Description)
		'resume
		Resume FINISHED
	End Sub
	
	''' <summary>
	''' Loads the default schedules on first use, then resets the motion set's current schedule
	''' through the set's own method.
	''' </summary>
	Friend Sub MotionScheduleReset()
		If mobjMotionSchedule Is Nothing Then
			GetScheduleDefaults()
		End If
		mobjMotionSchedule.ResetCurrentSchedule()
	End Sub
	
	''' <summary>
	''' Same as MotionScheduleReset but for the continuous set; loading the defaults fills both sets
	''' at once.
	''' </summary>
	Friend Sub ContinuousScheduleReset()
		If mobjContinuousSchedule Is Nothing Then
			GetScheduleDefaults()
		End If
		mobjContinuousSchedule.ResetCurrentSchedule()
	End Sub
	
	''' <summary>
	''' Returns the motion set, loading both sets from the database the first time either is needed.
	''' </summary>
	Friend Function MotionSchedule() As dsRecordSchedules
		If mobjMotionSchedule Is Nothing Then
			GetScheduleDefaults()
		End If
		MotionSchedule = mobjMotionSchedule
	End Function
	
	''' <summary>
	''' Returns the continuous set with the same first-use load as MotionSchedule.
	''' </summary>
	Friend Function ContinuousSchedule() As dsRecordSchedules
		If mobjContinuousSchedule Is Nothing Then
			GetScheduleDefaults()
		End If
		ContinuousSchedule = mobjContinuousSchedule
	End Function
	
	''' <summary>
	''' Builds fresh default camera settings, adjusts the normal image size for the compression
	''' type, and reloads both schedule sets. The returned object is the same instance held in
	''' mobjCameraData, so caller edits are what CreateCameraInputs and SaveData later send.
	''' </summary>
	Friend Function GetDefaultDataInput(ByVal Wavelet As Boolean) As dsCameraInput
		GetDefaultData()
		' When the 2.0.0 check passes, NormalImageSize comes from the system object's wavelet or
		' IPEG default and replaces any value from the table defaults.
		If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
			If Wavelet Then
				mobjCameraData.NormalImageSize = mobjMySystem.DefaultWaveletImageSize
			Else
				mobjCameraData.NormalImageSize = mobjMySystem.DefaultIPEGImageSize
			End If
		End If
		' Reloading the schedules here discards any schedule edits that were not saved.
		GetScheduleDefaults()
		GetDefaultDataInput = mobjCameraData
	End Function
	
	''' <summary>
	''' Replaces the working camera record with a new one, applies fixed starting values, overlays
	''' values from the database defaults table, and fills in storage rates and a location. Rate
	''' arguments of 0 or less keep the table values.
	''' </summary>
	Friend Sub GetDefaultData(Optional ByVal FastRate As Short = 0, Optional ByVal MedRate As Short = 0, Optional ByVal SlowRate As Short = 0)
        Dim sSQL As String
		Dim rstRecords As ADODB.Recordset = Nothing
		
        On Error GoTo errhandler
        '1. create the camera
        mobjCameraData = New dsCameraInput
        '2. fill with defaults
        With mobjCameraData
            ' These starting values stay unless a matching table default row replaces them.
            .SharpnessIPEG = 32
            .SaturationIPEG = 32
            .ContrastIPEG = 32
            .BrightnessIPEG = 32
            .HueIPEG = 32
            .UserX = 0
            .UserY = 6
            .UserXYON = True
        End With

        ' Without valid connection information only the fixed values above are set; NTSC, the rate
        ' overrides and the location lookup are all skipped.
        If ConnectionInfoValid() Then

            ' Only rows whose tablename is 'CameraAssignment' are read, as field-name and value
            ' pairs.
            sSQL = "select fieldname,value from tabledefaults "
            sSQL = sSQL & " where tablename = 'CameraAssignment'"
            rstRecords = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)

            If Not (rstRecords Is Nothing) Then
                With rstRecords
                    ' Each row sets at most one property. Names are trimmed and lowercased before
                    ' matching, so " ImageQualityFast" and "imagequalityfast" both match; rows
                    ' with a null name or value are skipped.
                    Do While Not .EOF
                        'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                        If Not (IsDBNull(.Fields("fieldname").Value)) And Not (IsDBNull(.Fields("value").Value)) Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object .Fields(fieldname).value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            Select Case LCase(Trim(.Fields("fieldname").Value))
                                Case "imagequalityslow"
                                    If IsNumeric(.Fields("value").Value) Then
                                        ' Image quality values are accepted only in the range 0 to
                                        ' 10; a stored 12 is ignored and the previous value stays.
                                        If (CInt(.Fields("value").Value) >= 0 And CInt(.Fields("value").Value) <= 10) Then
                                            mobjCameraData.ImageQualityLow = .Fields("value").Value
                                        End If
                                    End If
                                Case "imagequalitymedium"
                                    If IsNumeric(.Fields("value").Value) Then
                                        If (CInt(.Fields("value").Value) >= 0 And CInt(.Fields("value").Value) <= 10) Then
                                            mobjCameraData.ImageQualityMedium = .Fields("value").Value
                                        End If
                                    End If
                                Case "imagequalityfast"
                                    If IsNumeric(.Fields("value").Value) Then
                                        If (CInt(.Fields("value").Value) >= 0 And CInt(.Fields("value").Value) <= 10) Then
                                            mobjCameraData.ImageQualityFast = .Fields("value").Value
                                        End If
                                    End If
                                Case "progressive"
                                    If IsNumeric(.Fields("value").Value) Then
                                        ' Only a numeric 1 sets the flag; any other number, such
                                        ' as 2 or 0, clears it.
                                        If CInt(.Fields("value").Value) = 1 Then
                                            mobjCameraData.ProgressiveCamera = True
                                        Else
                                            mobjCameraData.ProgressiveCamera = False
                                        End If
                                    End If

                                Case "resolutionfast"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.ResolutionFastFlag = .Fields("value").Value
                                    End If
                                Case "resolutionmedium"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.ResolutionMediumFlag = .Fields("value").Value
                                    End If
                                Case "resolutionlow"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.ResolutionSlowFlag = .Fields("value").Value
                                    End If

                                Case "userxyon"
                                    If IsNumeric(.Fields("value").Value) Then
                                        ' CShort is used here, so a numeric value outside the
                                        ' Short range raises and goes to the error handler.
                                        If CShort(.Fields("value").Value) = 1 Then
                                            mobjCameraData.UserXYON = True
                                        Else
                                            mobjCameraData.UserXYON = False
                                        End If
                                    End If
                                Case "usery"
                                    If IsNumeric(.Fields("value").Value) Then
                                        ' For this and the cases below, any value that passes
                                        ' IsNumeric is assigned as is, with no range check.
                                        mobjCameraData.UserY = .Fields("value").Value
                                    End If
                                Case "userx"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.UserX = .Fields("value").Value
                                    End If

                                Case "brightnessipeg"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.BrightnessIPEG = .Fields("value").Value
                                    End If
                                Case "contrastipeg"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.ContrastIPEG = .Fields("value").Value
                                    End If
                                Case "saturationipeg"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.SaturationIPEG = .Fields("value").Value
                                    End If
                                Case "hueipeg"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.HueIPEG = .Fields("value").Value
                                    End If
                                Case "sharpnessipeg"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.SharpnessIPEG = .Fields("value").Value
                                    End If

                                Case "repeatnonmotionframestoreset"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.RepeatNonMotionFramesToReset = .Fields("value").Value
                                    End If
                                Case "repeatnonmotionframesfornonmotion"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.RepeatNonMotionFramesNonMotion = .Fields("value").Value
                                    End If
                                Case "repeatmotionframesformotion"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.RepeatMotionFramesForMotion = .Fields("value").Value
                                    End If

                                Case "postmotion"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.PostMotion = .Fields("value").Value
                                    End If
                                Case "premotion"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.PreMotion = .Fields("value").Value
                                    End If
                                Case "continuousscale"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.ContinuousScale = .Fields("value").Value
                                    End If

                                Case "restrictedview"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.RestrictedView = .Fields("value").Value
                                    End If

                                Case "timedisplayx"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.TimeDisplayX = .Fields("value").Value
                                    End If
                                Case "timedisplayy"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.TimeDisplayY = .Fields("value").Value
                                    End If
                                Case "timedisplayon"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.TimeDisplayOn = .Fields("value").Value
                                    End If

                                Case "datedisplayx"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.DateDisplayX = .Fields("value").Value
                                    End If
                                Case "datedisplayy"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.DateDisplayY = .Fields("value").Value
                                    End If
                                Case "datedisplayon"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.DateDisplayOn = .Fields("value").Value
                                    End If

                                Case "textdisplayx"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.TextDisplayX = .Fields("value").Value
                                    End If
                                Case "textdisplayy"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.TextDisplayY = .Fields("value").Value
                                    End If
                                Case "textdisplayon"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.TextDisplayOn = .Fields("value").Value
                                    End If

                                Case "maxdiskstoragespace"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.MaxDiskStorageSpace = .Fields("value").Value
                                    End If
                                Case "normalimagesize"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.NormalImageSize = .Fields("value").Value
                                    End If
                                Case "alarmimagesize"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.AlarmImageSize = .Fields("value").Value
                                    End If
                                Case "faststoragerate"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.FastStorageRate = .Fields("value").Value
                                    End If
                                Case "mediumstoragerate"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.MediumStorageRate = .Fields("value").Value
                                    End If
                                Case "slowstoragerate"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.SlowStorageRate = .Fields("value").Value
                                    End If

                                Case "motionsensitivitychange"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.MotionSensitivityChange = .Fields("value").Value
                                    End If
                                Case "motionareachange"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.MotionAreaChange = .Fields("value").Value
                                    End If
                                Case "refcount"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.RefCount = .Fields("value").Value
                                    End If
                                Case "repeatmotionframestoalarm"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.RepeatMotionFramesToAlarm = .Fields("value").Value
                                    End If
                                Case "cachedprealarmtime"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.CachedPreAlarmTime = .Fields("value").Value
                                    End If
                                Case "archiveall"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.ArchiveAll = .Fields("value").Value
                                    End If
                                Case "archivealarms"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.ArchiveAlarms = .Fields("value").Value
                                    End If
                                Case "active"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.Active = .Fields("value").Value
                                    End If
                                Case "normalfileretensiondays"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.NormalFileRetensionDays = .Fields("value").Value
                                    End If
                                Case "alarmfileretensiondays"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.AlarmFileRetensionDays = .Fields("value").Value
                                    End If

                                Case "hue"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.Hue = .Fields("value").Value
                                    End If
                                Case "saturation"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.Saturation = .Fields("value").Value
                                    End If
                                Case "brightness"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.Brightness = .Fields("value").Value
                                    End If
                                Case "contrast"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.Contrast = .Fields("value").Value
                                    End If
                                Case "sharpness"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.Sharpness = .Fields("value").Value
                                    End If
                                Case "compmono"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.Compmono = .Fields("value").Value
                                    End If
                                Case "syncmode"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.SyncMode = .Fields("value").Value
                                    End If
                                Case "gain"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.Gain = .Fields("value").Value
                                    End If
                                Case "areaid"
                                    If IsNumeric(.Fields("value").Value) Then
                                        mobjCameraData.AreaId = .Fields("value").Value
                                    End If
                            End Select
                        End If
                        ' Rows whose name matches no case fall through to here and are ignored.
                        .MoveNext()
                    Loop
                End With
                rstRecords.Close()
                rstRecords = Nothing
            End If

            With mobjCameraData
                ' NTSC is set to True for every default record built with valid connection
                ' information, after the table rows are applied.
                .NTSC = True
                ' Positive arguments override the table values; for example, FastRate 15 replaces
                ' FastStorageRate, while 0 keeps what the table gave.
                If FastRate > 0 Then .FastStorageRate = FastRate
                If MedRate > 0 Then .MediumStorageRate = MedRate
                If SlowRate > 0 Then .SlowStorageRate = SlowRate
            End With

            ' If no location was set, the smallest location ID in the location table is used.
            If mobjCameraData.LocationID = 0 Then

                sSQL = "select min(locationid) LocationId from location"
                rstRecords = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)

                If Not (rstRecords Is Nothing) Then
                    With rstRecords
                        Do While Not .EOF
                            ' On an empty location table MIN returns null, which is skipped, so
                            ' LocationID stays 0.
                            If Not IsDBNull(.Fields("LocationId").Value) Then mobjCameraData.LocationID = .Fields("LocationId").Value
                            .MoveNext()
                        Loop
                    End With
                    rstRecords.Close()
                    rstRecords = Nothing
                End If
            End If
        End If

FINISHED:
        ' Closes a recordset still open on this path; those closed in the steps above were already
        ' set to Nothing.
        If Not (rstRecords Is Nothing) Then
            rstRecords.Close()
            rstRecords = Nothing
        End If
        Exit Sub
ErrHandler:
        ' The recordset is closed before the error is re-raised to the caller.
        If Not (rstRecords Is Nothing) Then rstRecords.Close()
        Err.Raise(Err.Number, Err.Source, Err.Description)
        'resume
        Resume FINISHED
        Resume
    End Sub
	
	
	''' <summary>
	''' Drops the working camera record, so a further CreateCameraInputs call returns False until
	''' new defaults are built, and then reloads the summary for the given computer.
	''' </summary>
	Friend Sub CreateCameraInputsDONE(ByVal ComputerId As Integer)
		mobjCameraData = Nothing
		GetSummaryData(ComputerId)
	End Sub
	''' <summary>
	''' Builds the sp_CreateInputs call as one text string from the working record, with booleans
	''' turned into 0 or 1 and the image mask wrapped in single quotes.
	''' </summary>
	Private Sub SQLDEBUG(ByVal VideoInputDeviceID As Short, ByVal ComputerId As Integer)
		Dim sSQL As String
		
		sSQL = "sp_CreateInputs "
		sSQL = sSQL & CStr(ComputerId)
		sSQL = sSQL & ", " & CStr(VideoInputDeviceID)
		sSQL = sSQL & ", " & CStr(mobjCameraData.TimeDisplayX)
		sSQL = sSQL & ", " & CStr(mobjCameraData.TimeDisplayY)
		sSQL = sSQL & ", " & CStr(Math.Abs(CInt(mobjCameraData.TimeDisplayOn)))
		sSQL = sSQL & ", " & CStr(mobjCameraData.DateDisplayX)
		sSQL = sSQL & ", " & CStr(mobjCameraData.DateDisplayY)
		sSQL = sSQL & ", " & CStr(Math.Abs(CInt(mobjCameraData.DateDisplayOn)))
		sSQL = sSQL & ", " & CStr(mobjCameraData.TextDisplayX)
		sSQL = sSQL & ", " & CStr(mobjCameraData.TextDisplayY)
		sSQL = sSQL & ", " & CStr(Math.Abs(CInt(mobjCameraData.TextDisplayOn)))
		sSQL = sSQL & ", " & "'" & CStr(mobjCameraData.ImageMask) & "'"
		sSQL = sSQL & ", " & CStr(mobjCameraData.MaxDiskStorageSpace)
		sSQL = sSQL & ", " & CStr(mobjCameraData.NormalImageSize)
		sSQL = sSQL & ", " & CStr(mobjCameraData.AlarmImageSize)
		sSQL = sSQL & ", " & CStr(mobjCameraData.FastStorageRate)
		sSQL = sSQL & ", " & CStr(mobjCameraData.MediumStorageRate)
		sSQL = sSQL & ", " & CStr(mobjCameraData.SlowStorageRate)
		sSQL = sSQL & ", " & CStr(mobjCameraData.MotionSensitivityChange)
		sSQL = sSQL & ", " & CStr(mobjCameraData.MotionAreaChange)
		sSQL = sSQL & ", " & CStr(mobjCameraData.RefCount)
		sSQL = sSQL & ", " & CStr(mobjCameraData.RepeatMotionFramesToAlarm)
		sSQL = sSQL & ", " & CStr(mobjCameraData.CachedPreAlarmTime)
		sSQL = sSQL & ", " & CStr(Math.Abs(CInt(mobjCameraData.ArchiveAll)))
		sSQL = sSQL & ", " & CStr(Math.Abs(CInt(mobjCameraData.ArchiveAlarms)))
		sSQL = sSQL & ", " & CStr(Math.Abs(CInt(mobjCameraData.ChangedFlag)))
		sSQL = sSQL & ", " & CStr(mobjCameraData.NormalFileRetensionDays)
		sSQL = sSQL & ", " & CStr(mobjCameraData.AlarmFileRetensionDays)
		sSQL = sSQL & ", " & CStr(mobjCameraData.Hue)
		sSQL = sSQL & ", " & CStr(mobjCameraData.Saturation)
		sSQL = sSQL & ", " & CStr(mobjCameraData.Brightness)
		sSQL = sSQL & ", " & CStr(mobjCameraData.Contrast)
		sSQL = sSQL & ", " & CStr(mobjCameraData.Sharpness)
		sSQL = sSQL & ", " & CStr(mobjCameraData.Compmono)
		sSQL = sSQL & ", " & CStr(mobjCameraData.SyncMode)
		sSQL = sSQL & ", " & CStr(mobjCameraData.Gain)
		sSQL = sSQL & ", " & CStr(Math.Abs(CInt(mobjCameraData.RestrictedView)))
		sSQL = sSQL & ", " & CStr(mobjCameraData.AreaId)
        sSQL = sSQL & ", " & CStr(Math.Abs(CInt(mobjCameraData.PTZCamera)))
        sSQL = sSQL & ", " & CStr(mobjCameraData.LocationID)
    End Sub
    ''' <summary>
    ''' Calls sp_CreateInputs for one computer and video input device with the working camera
    ''' record. It needs valid connection information and a record from GetDefaultData or
    ''' GetDefaultDataInput; without either it returns False without calling the database.
    ''' </summary>
    Friend Function CreateCameraInputs(ByVal VideoInputDeviceID As Short, ByVal ComputerId As Integer, ByVal XPEG As Boolean) As Boolean
        Dim cmdStoredProc As Command
        Dim MaxNormalImageSize As Integer
        On Error GoTo err_Renamed
        If ConnectionInfoValid() And Not (mobjCameraData Is Nothing) Then
            cmdStoredProc = New Command
            cmdStoredProc.CommandText = "sp_CreateInputs"
            cmdStoredProc.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            
            ' With XPEG set, the five picture settings on the working record are changed to 32
            ' before sending, so the caller's record is modified too.
            If XPEG Then
                MaxNormalImageSize = 2
                mobjCameraData.Brightness = 32
                mobjCameraData.Contrast = 32
                mobjCameraData.Saturation = 32
                mobjCameraData.Sharpness = 32
                mobjCameraData.Hue = 32
            Else
                ' The normal image size sent comes only from this choice of 2 or 30000; the
                ' record's own NormalImageSize is not used here.
                MaxNormalImageSize = 30000
            End If
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "ComputerId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, ComputerId)
            ' Note that this procedure names the device parameter VideoDeviceInputId, unlike the
            ' VideoInputDeviceId used by sp_CameraUpdateVID.
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "VideoDeviceInputId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, VideoInputDeviceID)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "TimeDisplayX", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.TimeDisplayX)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "TimeDisplayY", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.TimeDisplayY)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "TimeDisplayOn", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.TimeDisplayOn)
            
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "DateDisplayX", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.DateDisplayX)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "DateDisplayY", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.DateDisplayY)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "DateDisplayOn", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.DateDisplayOn)
            
            'and cam text
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "TextDisplayX", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.TextDisplayX)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "TextDisplayY", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.TextDisplayY)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "TextDisplayOn", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.TextDisplayOn)
            
            'trim the mask
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "ImageMask", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 2000, Trim(mobjCameraData.ImageMask))
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "MaxDiskStorageSpace", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.MaxDiskStorageSpace)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "NormalImageSize", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, MaxNormalImageSize)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "AlarmImageSize", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.AlarmImageSize)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "FastStorageRate", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.FastStorageRate)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "MediumStorageRate", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.MediumStorageRate)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "SlowStorageRate", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.SlowStorageRate)
            
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "MotionSensitivityChange", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.MotionSensitivityChange)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "MotionAreaChange", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.MotionAreaChange)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "RefCount", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.RefCount)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "RepeatMotionFramesToAlarm", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.RepeatMotionFramesToAlarm)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "CachedPreAlarmTime", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.CachedPreAlarmTime)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "ArchiveAll", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.ArchiveAll)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "ArchiveAlarms", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.ArchiveAlarms)
            ' ChangedFlag is sent only on creation; SaveDataContinue does not pass it.
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "ChangedFlag", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.ChangedFlag)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "NormalFileRetensionDays", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.NormalFileRetensionDays)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "AlarmFileRetensionDays", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.AlarmFileRetensionDays)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "Hue", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.Hue)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "Saturation", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.Saturation)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "Brightness", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.Brightness)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "Contrast", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.Contrast)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "Sharpness", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.Sharpness)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "Compmono", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.Compmono)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "SyncMode", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.SyncMode)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "Gain", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.Gain)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "RestrictedView", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.RestrictedView)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "AreaId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.AreaId)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "PTZCamera", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.PTZCamera)
            mobjMyConnection.AddParamToCommand(cmdStoredProc, "LocationId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.LocationID)
            
            If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("1.4.2") Then
                mobjMyConnection.AddParamToCommand(cmdStoredProc, "ContinuousScale", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.ContinuousScale)
                mobjMyConnection.AddParamToCommand(cmdStoredProc, "PreMotion", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.PreMotion)
                mobjMyConnection.AddParamToCommand(cmdStoredProc, "PostMotion", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.PostMotion)
                mobjMyConnection.AddParamToCommand(cmdStoredProc, "RepeatMotionFramesForMotion", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.RepeatMotionFramesForMotion)
                mobjMyConnection.AddParamToCommand(cmdStoredProc, "RepeatNonMotionFramesForNonMotion", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.RepeatNonMotionFramesNonMotion)
                mobjMyConnection.AddParamToCommand(cmdStoredProc, "RepeatNonMotionFramesToReset", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.RepeatNonMotionFramesToReset)
            End If
            If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("7.2.0.0") Then ' added 2020
                mobjMyConnection.AddParamToCommand(cmdStoredProc, "AnalyticFramesToAlarm", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.AnalyticsFramesToAlarm)
                mobjMyConnection.AddParamToCommand(cmdStoredProc, "NonAnalyticFramesToReset", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.NonAnalyticFramesToReset)
                mobjMyConnection.AddParamToCommand(cmdStoredProc, "AnalyticFramesForAnalytics", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.AnalyticFramesForAnalytics)
                mobjMyConnection.AddParamToCommand(cmdStoredProc, "PreAnalytics", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.PreAnalytics)
                mobjMyConnection.AddParamToCommand(cmdStoredProc, "PostAnalytics", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.PostAnalytics)
                mobjMyConnection.AddParamToCommand(cmdStoredProc, "NonAnalyticFramesToNonAnalytics", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.NonAnalyticFramesToNonAnalytics)
            End If
            If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.2.0") Then
                mobjMyConnection.AddParamToCommand(cmdStoredProc, "UserX", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.UserX)
                mobjMyConnection.AddParamToCommand(cmdStoredProc, "UserY", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.UserY)
                mobjMyConnection.AddParamToCommand(cmdStoredProc, "UserXYON", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, mobjCameraData.UserXYON)
            End If
            
            ' Any error from execution jumps to the handler, which sets the result to False and
            ' re-raises.
            mobjMyConnection.ExecCommandNoReturnVal(cmdStoredProc, False)
            
            ' True is set only after the command has run without raising.
            CreateCameraInputs = True
            
        End If
        
        
FINISHED: 
        Exit Function
err_Renamed: 
        'default proc
        CreateCameraInputs = False
        ' The error is passed on after the result is set, so callers see the exception rather than
        ' a False return.
        Err.Raise(Err.Number, Err.Source, Err.Description)
        'resume
        Resume FINISHED
        
    End Function
	
	''' <summary>
	''' Updates the Active flag of existing members from sp_GetCameraActive for the given computer.
	''' It does nothing when the collection is empty or the connection information is invalid.
	''' </summary>
	Friend Sub RefreshActiveData(Optional ByVal ComputerId As Integer = 0)
		
		Dim sSQL As String
		Dim rstRecords As ADODB.Recordset = Nothing
		Dim objCamera As dsCameraInputTop = Nothing
		Dim strCamera As String
		Dim blnActive As Boolean
		On Error GoTo err_Renamed
        If ConnectionInfoValid() Then

            If mCol.Count > 0 Then

                ' ComputerId is concatenated as text, so the default 0 is sent as the literal
                ' argument 0.
                sSQL = "sp_GetCameraActive " & ComputerId
                rstRecords = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)

                If Not rstRecords Is Nothing Then
                    With rstRecords
                        Do While Not .EOF
                            If IsDBNull(.Fields("CameraName").Value) Then
                                strCamera = ""
                            Else
                                strCamera = .Fields("CameraName").Value
                            End If

                            ' A null Active value is treated as inactive.
                            If IsDBNull(.Fields("Active").Value) Then
                                blnActive = False
                            Else
                                blnActive = .Fields("Active").Value
                            End If

                            If strCamera <> "" Then
                                ' A returned camera name with no member under that key makes
                                ' Collection.Item raise; the handler closes the recordset and
                                ' re-raises, leaving earlier rows already updated.
                                objCamera = mCol.Item(strCamera)
                                objCamera.Active = blnActive
                                objCamera = Nothing
                            End If

                            .MoveNext()
                        Loop
                    End With
                    rstRecords.Close()
                    rstRecords = Nothing
                End If

            End If
        End If
FINISHED: 
        If Not (objCamera Is Nothing) Then
            objCamera = Nothing
        End If
        If Not (rstRecords Is Nothing) Then
            rstRecords.Close()
            rstRecords = Nothing
        End If
        Exit Sub

err_Renamed:
        If Not (rstRecords Is Nothing) Then rstRecords.Close()
        ' The method name is appended to the error source so the failure can be traced to this
        ' refresh.
        Err.Raise(Err.Number, Err.Source & " RefreshActiveData ", Err.Description)
        'resume
        Resume FINISHED

    End Sub
	
	''' <summary>
	''' Loads the camera summary rows into the collection, one dsCameraInputTop per non-empty camera
	''' name, each given the system object and this connection's credentials. Errors are not caught
	''' here; they propagate after the Finally block disposes the data set.
	''' </summary>
	Friend Sub GetSummaryData(Optional ByVal ComputerId As Integer = 0)
		
		Dim sSQL As String
		Dim rstRecords As DataSet
		
		
		Dim objCamera As dsCameraInputTop
		Dim strCamera As String
		
		If ConnectionInfoValid() Then
			Dim rowCamera As DataRow
			
			sSQL = "sp_GetCameraInputSummary " & CStr(ComputerId)
			' Only ComputerId 0 starts a new collection; any other value adds to the current
			' members, and a camera name already present makes Add raise.
			If ComputerId = 0 Then mCol = New Collection
			
			' The whole result is read into a DataSet, and only its first table is used.
			rstRecords = mobjMyConnection.GetDataSetFromSQL(sSQL, False) ' added code, 11/20/20
			Try
				If rstRecords.Tables.Count > 0 Then
					For Each rowCamera In rstRecords.Tables(0).Rows
						
						' Rows with a null camera name give an empty key and are skipped, since
						' the collection needs a unique non-empty key.
						If IsDbNull(rowCamera("CameraName")) Then
							strCamera = ""
						Else
							strCamera = rowCamera("CameraName").ToString
						End If
						
						'check to make sure we have a unique key
						If strCamera <> "" Then
							
							'initialize object for adding to collection
							objCamera = New dsCameraInputTop
							objCamera.System_Renamed = mobjMySystem
							objCamera.CameraPortName = strCamera

                            ' The Active text is parsed with Convert.ToBoolean, which accepts
                            ' "True" or "False"; a null value gives False.
                            If IsDBNull(rowCamera("Active")) Then
                                objCamera.Active = False
                            Else
                                objCamera.Active = System.Convert.ToBoolean(rowCamera("Active").ToString)
                            End If

                            ' A null Disabled value makes the camera disabled.
                            If IsDBNull(rowCamera("Disabled")) Then
                                'new cams are disabled by default
                                objCamera.Disabled = True
                            Else
                                objCamera.Disabled = System.Convert.ToBoolean(rowCamera("Disabled").ToString)
                            End If

                            ' These three columns are converted to Short without a null check, so
                            ' a null or out-of-range value raises.
                            objCamera.VideoInputDeviceID = System.Convert.ToInt16(rowCamera("VideoDeviceInputId").ToString)
                            objCamera.VideoInputNumber = System.Convert.ToInt16(rowCamera("VideoInputNumber").ToString)
                            objCamera.VideoInputDeviceNumber = System.Convert.ToInt16(rowCamera("VideoInputDeviceNumber").ToString)


							' Each member gets the user name, password and server address that
							' ConnectionInfoValid just copied from the system object.
							objCamera.SetConnection(CStr(mobjMyConnection.UserName), CStr(mobjMyConnection.Password), CStr(mobjMyConnection.ServerIP))
							
							' Add keys the member by CameraPortName, which was set from the camera
							' name above.
							Add(objCamera)
							objCamera = Nothing
							
						End If

					Next rowCamera
				End If
			Finally
				' added 11/20/20
				If rstRecords IsNot Nothing Then CType(rstRecords, IDisposable).Dispose()
			End Try
		End If
		
	End Sub
	''' <summary>
	''' Counts members of one video input device that are not disabled. The scan stops once the
	''' number of members seen for that device equals the device's MaxVideoInputs.
	''' </summary>
	Friend Function NumEnabledCameras(ByVal VideoInputDeviceID As Short) As Short
		Dim objCamera As dsCameraInputTop = Nothing
		Dim numEnabled As Short = 0
		Dim totalCams As Short = 0
		Dim totalAssigned As Short
		
		' The device lookup goes through the system object; the result is dereferenced directly
		' for MaxVideoInputs.
		totalCams = mobjMySystem.VideoInputDevices().GetVIDByVID_ID(VideoInputDeviceID).MaxVideoInputs
		
		totalAssigned = 0
		
		For	Each objCamera In mCol
			'for the specific vid
			If objCamera.VideoInputDeviceID = VideoInputDeviceID Then
				totalAssigned = totalAssigned + 1
				'increment num enabled
				If Not objCamera.Disabled Then numEnabled = numEnabled + 1
			End If
			
			' With MaxVideoInputs 4, the loop exits right after the fourth matching member, even
			' if more members follow.
			If totalAssigned = totalCams Then Exit For
		Next objCamera
		
		'UPGRADE_NOTE: Object objCamera may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		If Not (objCamera Is Nothing) Then objCamera = Nothing
		
		NumEnabledCameras = numEnabled
	End Function
	
	''' <summary>
	''' Counts active members of one video input device, with the same early stop as
	''' NumEnabledCameras.
	''' </summary>
	Friend Function NumActiveCams(ByVal VideoInputDeviceID As Short) As Short
		Dim objCamera As dsCameraInputTop = Nothing
		' Assigning Nothing to a Short gives 0, and the line below sets it to 0 again.
		Dim numActive As Short = Nothing
		Dim totalCams As Short = 0
		Dim totalAssigned As Short
		
		totalCams = mobjMySystem.VideoInputDevices().GetVIDByVID_ID(VideoInputDeviceID).MaxVideoInputs
		numActive = 0
		totalAssigned = 0
		
		For	Each objCamera In mCol
			'for the specific vid
			If objCamera.VideoInputDeviceID = VideoInputDeviceID Then
				totalAssigned = totalAssigned + 1
				'increment num active
				If objCamera.Active Then numActive = numActive + 1
			End If
			
			' The stop compares members seen for the device, not active ones, so inactive members
			' still count toward MaxVideoInputs.
			If totalAssigned = totalCams Then
				Exit For
			End If
			
		Next objCamera
		
		'UPGRADE_NOTE: Object objCamera may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		If Not (objCamera Is Nothing) Then objCamera = Nothing
		
		NumActiveCams = numActive
	End Function
	
	''' <summary>
	''' Adds a member keyed by its CameraPortName; a duplicate key makes the Collection raise.
	''' </summary>
	Friend Sub Add(ByRef objNewMember As dsCameraInputTop)
		mCol.Add(objNewMember, objNewMember.CameraPortName)
	End Sub
	
	''' <summary>
	''' Copies the user ID, password and server address from the system object into the connection,
	''' then returns the connection's own validity check. Every database method here calls it first,
	''' so credentials always reflect the current system object.
	''' </summary>
	Private Function ConnectionInfoValid() As Boolean
		
		' Returns False without touching the system object when there is no connection.
		If mobjMyConnection Is Nothing Then
			ConnectionInfoValid = False
			Exit Function
		End If
		
		' mobjMySystem must already be set through System_Renamed, since this block dereferences
		' it.
		With mobjMyConnection
			.UserName = mobjMySystem.UserID
			.Password = mobjMySystem.Password
			.ServerIP = mobjMySystem.TCPIPAddress
		End With
		
		ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid
		
		
	End Function
	
	''' <summary>
	''' Removes a member by position or by port-name key; a missing key makes the Collection raise.
	''' </summary>
	Friend Sub Remove(ByRef vntIndexKey As Object)
		'used when removing an element from the collection
		'vntIndexKey contains either the Index or Key, which is why
		'it is declared as a Variant
		'Syntax: x.Remove(xyz)
		
		mCol.Remove(vntIndexKey)
		
		
	End Sub
	
	''' <summary>
	''' Creates the empty collection and a new connection helper; the system object is not set here
	''' and has to be assigned through System_Renamed before any database call.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		
		
		mCol = New Collection
		mobjMyConnection = New clsMyConnection
		

    End Sub
    ''' <summary>
    ''' The constructor runs the initialisation so that mCol and mobjMyConnection are never Nothing
    ''' after construction.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
	
	''' <summary>
	''' Sets the connection helper's trusted-connection flag; the argument is passed ByRef but is
	''' only read.
	''' </summary>
	Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
		mobjMyConnection.UseTrustedConnection = _useTrusted
	End Sub
	
	''' <summary>
	''' Releases the working record, both schedule sets, the system object, the connection and the
	''' collection; after it, members and Count can no longer be used.
	''' </summary>
	Private Sub Class_Terminate_Renamed()
		If Not mobjCameraData Is Nothing Then mobjCameraData = Nothing
		If Not mobjContinuousSchedule Is Nothing Then mobjContinuousSchedule = Nothing
		If Not mobjMotionSchedule Is Nothing Then mobjMotionSchedule = Nothing
		If Not mobjCameraData Is Nothing Then mobjCameraData = Nothing
		If Not (mobjMySystem Is Nothing) Then mobjMySystem = Nothing
		If Not (mobjMyConnection Is Nothing) Then mobjMyConnection = Nothing
		mCol = Nothing
	End Sub
	
End Class
