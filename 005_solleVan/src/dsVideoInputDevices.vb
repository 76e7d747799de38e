' Holds the video input devices read from the database as a keyed Collection, and loads, saves and
' creates them through stored procedures run on a clsMyConnection. Before each query,
' ConnectionInfoValid copies the credentials from the owning dsSystem into that connection.
' GetData rebuilds the collection from sp_GetVideoInputDevice on a connection it opens itself,
' then adds per-input fast storage rates through GetFastStorageRates on that same connection
' before closing it. SaveVideoInputDevice writes the device row first, then fast rates, digital
' inputs and the enabled-input string, and calls MakeCopy last so each device's current values
' become the baseline that Changed and UndoChanges work from. Many statements are gated by
' DatabaseVersionCheck, so older schemas get fewer parameters or skip the newer calls.
' System_Renamed must be set before any database method runs, because ConnectionInfoValid and most
' helpers read mobjMySystem.
Option Strict Off
Option Explicit On

Imports ADODB

<System.Runtime.InteropServices.ProgId("dsVideoInputDevices_NET.dsVideoInputDevices")> Public Class dsVideoInputDevices
	Implements System.Collections.IEnumerable
	'local variable to hold collection
	Private mCol As Collection
	''' <summary>
	''' Owning system, set through System_Renamed. It supplies credentials, database version checks,
	''' device types, camera inputs and the client IP address, so it must be set before any database
	''' call.
	''' </summary>
	Private mobjMySystem As dsSystem
	''' <summary>
	''' Created in the constructor and reused for every query. Its user name, password and server
	''' address are overwritten from mobjMySystem each time ConnectionInfoValid runs.
	''' </summary>
	Private mobjMyConnection As clsMyConnection
	
	''' <summary>
	''' Builds a new collection of the devices whose UsedForCapture is True. The same device objects
	''' are added by reference, so edits made through the result also change the devices here. The
	''' new instance shares this system but gets its own connection from its constructor.
	''' </summary>
	Public ReadOnly Property ActiveVideoInputDevices() As dsVideoInputDevices
		Get
			Dim objNew As New dsVideoInputDevices
			Dim objVID As dsVideoInputDevice
			objNew.System_Renamed = mobjMySystem
			For Each objVID In mCol
				If objVID.UsedForCapture Then
					objNew.AddByObject(objVID)
				End If
			Next objVID
			ActiveVideoInputDevices = objNew
			objVID = Nothing
			objNew = Nothing
		End Get
	End Property
	
	''' <summary>
	''' Returns the KEYPART of the first device, because Collection indexes from 1, or an empty
	''' string when the collection is empty. The member is resolved late-bound, since Item returns
	''' Object under Option Strict Off.
	''' </summary>
	Public ReadOnly Property KEYPART() As String
		Get
			Dim strKey As String
			strKey = ""
			If mCol.Count > 0 Then
				strKey = mCol.Item(1).KEYPART
			End If
			KEYPART = strKey
		End Get
	End Property
	
	Friend WriteOnly Property System_Renamed() As dsSystem
		Set(ByVal Value As dsSystem)
			mobjMySystem = Value
		End Set
	End Property
	
	''' <summary>
	''' Takes either a 1-based position or a string key. A missing key or an out-of-range index
	''' raises the Collection's error; GetVIDByKey is the variant that returns Nothing instead.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsVideoInputDevice
		Get
			Item = mCol.Item(vntIndexKey)
		End Get
	End Property
	
	Public ReadOnly Property Count() As Integer
		Get
			Count = mCol.Count
		End Get
	End Property
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		GetEnumerator = mCol.GetEnumerator
	End Function
	
	Friend ReadOnly Property ConnectionInfo() As clsMyConnection
		Get
			ConnectionInfo = mobjMyConnection
		End Get
	End Property
	
	''' <summary>
	''' Stops at the first device that reports a change. An empty collection yields False.
	''' </summary>
	Public Function Changed() As Boolean
		Dim objVID As dsVideoInputDevice
		Dim bolChanged As Boolean
		bolChanged = False
		For Each objVID In mCol
			If objVID.Changed Then
				bolChanged = True
				Exit For
			End If
		Next objVID
		Changed = bolChanged
		objVID = Nothing
	End Function
	
	''' <summary>
	''' Delegates to each device. MakeCopy sets the baseline these changes are measured from, and
	''' every load and successful save calls it.
	''' </summary>
	Friend Sub UndoChanges()
		Dim objVID As dsVideoInputDevice
		For Each objVID In mCol
			objVID.UndoChanges()
		Next objVID
		objVID = Nothing
	End Sub
	
	Friend Sub MakeCopy()
		Dim objVID As dsVideoInputDevice
		For Each objVID In mCol
			objVID.MakeCopy()
		Next objVID
		objVID = Nothing
	End Sub
	
	''' <summary>
	''' Reports whether any device's type change lowered its camera count. It compares the
	''' NumCameras of the current and the original type, both looked up in the system's device
	''' types. Example: a change from a 16-camera type to a 4-camera type gives 16 &gt; 4, so the
	''' result is True. When no device qualifies, the function's default value of False is returned.
	''' </summary>
	Friend Function CamerasHaveDecreased() As Boolean
		Dim objVID As dsVideoInputDevice
		Dim intNewNumCameras As Short
		Dim intOldNumCameras As Short
		If Me.Changed = True Then
			For Each objVID In mCol
				If objVID.VideoInputDeviceTypeChanged Then
					' Type ids are converted with CStr because the types collection is looked up
					' by string key here.
					intNewNumCameras = mobjMySystem.VideoInputDeviceTypes.Item(CStr(objVID.VideoInputDeviceTypeId)).NumCameras
					intOldNumCameras = mobjMySystem.VideoInputDeviceTypes.Item(CStr(objVID.VideoInputDeviceTypeOriginal)).NumCameras
					If intOldNumCameras > intNewNumCameras Then
						CamerasHaveDecreased = True
						Exit For
					End If
				End If
			Next objVID
		Else
			CamerasHaveDecreased = False
		End If
		objVID = Nothing
	End Function
	
	''' <summary>
	''' Linear search by database id; returns Nothing when no device matches. The found flag is
	''' needed because, after a For Each that runs to the end, the loop variable still holds the
	''' last device, which would otherwise be returned.
	''' </summary>
	Public Function GetVIDByVID_ID(ByVal VideoInputDeviceID As Integer) As dsVideoInputDevice
		Dim bolFound As Boolean
		Dim objVID As dsVideoInputDevice
		bolFound = False
		For Each objVID In mCol
			If objVID.VideoInputDeviceID = VideoInputDeviceID Then
				bolFound = True
				Exit For
			End If
		Next objVID
		If bolFound Then
			GetVIDByVID_ID = objVID
		Else
			GetVIDByVID_ID = Nothing
		End If
		objVID = Nothing
	End Function
	
	''' <summary>
	''' Finds the device for a given computer id and device number, returning Nothing when there is
	''' none. It uses the same found-flag guard as GetVIDByVID_ID.
	''' </summary>
	Public Function GetVIDByID(ByVal ComputerID As Integer, ByVal DeviceNumber As Short) As dsVideoInputDevice
		Dim bolFound As Boolean
		Dim objVID As dsVideoInputDevice
		GetVIDByID = Nothing
		bolFound = False
		For Each objVID In mCol
			If objVID.ComputerID = ComputerID And objVID.VideoInputDeviceNumber = DeviceNumber Then
				bolFound = True
				Exit For
			End If
		Next objVID
		If bolFound Then
			GetVIDByID = objVID
		End If
		objVID = Nothing
	End Function
	
	''' <summary>
	''' Uses the same match as GetVIDByID but returns only the database id, narrowed to Short. A
	''' result of 0 means no device matched.
	''' </summary>
	Public Function GetVideoInputDeviceID(ByVal ComputerID As Integer, ByVal BoardNumber As Short) As Short
		Dim intRetVal As Short
		Dim objVID As dsVideoInputDevice
		intRetVal = 0
		For Each objVID In mCol
			If objVID.ComputerID = ComputerID AndAlso objVID.VideoInputDeviceNumber = BoardNumber Then
				intRetVal = objVID.VideoInputDeviceID
				Exit For
			End If
		Next objVID
		objVID = Nothing
		GetVideoInputDeviceID = intRetVal
	End Function
	
	''' <summary>
	''' Builds one textual stored-procedure call from the device id, frames for alarm, max frames on
	''' alarm, 32 per-input rates and the quoted client IP. Example: id 7 with 10 and 5 begins
	''' "sp_VideoInputDeviceFastRate 7, 10, 5" and then adds 32 comma-separated rates. It runs only
	''' on schema 2.0.1 or newer, and the result of ExecSQLFull is not inspected.
	''' </summary>
	Private Sub SaveFastStorageRate(ByRef objVID As dsVideoInputDevice)
		Dim strSQL As String
		Dim bolRetVal As Boolean
		Dim intCnt As Short
		Dim objDBInfo As dsDatabaseInfo
		If ConnectionInfoValid = True Then
			objDBInfo = mobjMySystem.DatabaseInfo
			If objDBInfo.DatabaseVersionCheck("2.0.1") Then
				strSQL = "sp_VideoInputDeviceFastRate " & objVID.VideoInputDeviceID
				strSQL = strSQL & ", " & objVID.FramesForAlarm
				strSQL = strSQL & ", " & objVID.MaxFramesOnAlarm
				' Always sends exactly 32 rates, for inputs 1 to 32, the same range
				' GetFastStorageRates fills. A device with fewer inputs still sends all 32.
				For intCnt = 1 To 32
					strSQL = strSQL & ", "
					strSQL = strSQL & objVID.FastStorageRate(intCnt)
				Next
				' Single quotes in the IP are doubled so the value stays a single SQL string
				' literal.
				strSQL = strSQL & ", '" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"
				bolRetVal = mobjMyConnection.ExecSQLFull(strSQL, False)
			End If
		End If
	End Sub
	
	''' <summary>
	''' Saves one device by key. Nothing happens if the key is unknown or the main row update does
	''' not succeed. The device row is written first and dependent data after it. MakeCopy comes
	''' last on every branch, so the change flags tested along the way still reflect the edit.
	''' </summary>
	Public Sub SaveVideoInputDevice(ByVal Key As String, ByVal SetAsDefault As Boolean)
		On Error GoTo ErrorHandler
		Dim objVTemp As dsVideoInputDevice
		Dim objDType As dsCompressionType
		
		objVTemp = GetVIDByKey(Key)
		If Not objVTemp Is Nothing Then
			If SaveVID(objVTemp, SetAsDefault) Then
				objDType = objVTemp.CompressionType
				' When a compression type is set, fast rates are saved only if the frame rate is
				' shared across inputs. Without one, they are saved whenever the frame-rate data
				' changed.
				If Not objDType Is Nothing Then
					If objVTemp.FrameRateSharedAcrossInputs Then
						If objVTemp.FrameRateDataChanged = True Then
							SaveFastStorageRate(objVTemp)
						End If
					End If
					objDType = Nothing
				Else
					If objVTemp.FrameRateDataChanged = True Then
						SaveFastStorageRate(objVTemp)
					End If
				End If
				' A change of type or of the capture flag resets the digital input points, both
				' system-wide and on the device. This happens before the inputs are enabled,
				' disabled or adjusted.
				If objVTemp.VideoInputDeviceTypeChanged Or objVTemp.VideoInputDeviceUsedForCaptureChanged Then
					mobjMySystem.DigitalInputPointsReset()
					objVTemp.DigitalInputDeviceReset()
					' If the capture flag changed, all inputs follow its new value. Otherwise only
					' the type changed, and the inputs are adjusted to the new type.
					If objVTemp.VideoInputDeviceUsedForCaptureChanged Then
						If objVTemp.UsedForCapture Then
							objVTemp.EnableAllInputs()
						Else
							objVTemp.DisableAllInputs()
						End If
					Else
						objVTemp.VideoInputDeviceTypeAdjust()
					End If
				End If
				' The digital input change is written to the log only on schema 2.0.0 or newer.
				If objVTemp.DigitalInputsChanged = True Then
					objVTemp.SaveDigitalInputs()
					Dim objDBInfo As dsDatabaseInfo = mobjMySystem.DatabaseInfo
					If objDBInfo.DatabaseVersionCheck("2.0.0") Then
						LogDigitalInputChange(objVTemp.VideoInputDeviceID)
					End If
				End If
				' For a capturing device whose inputs changed, fast rates are reloaded and
				' MakeCopy runs only if SaveVIDInputs succeeds. After a failed input save the
				' device therefore stays marked as changed.
				If objVTemp.UsedForCapture Then
					If objVTemp.InputsActiveChanged Then
						If SaveVIDInputs(objVTemp) Then
							GetFastStorageRates(False)
							mobjMySystem.RefreshActiveCamsVID(objVTemp.VideoInputDeviceID)
							objVTemp.MakeCopy()
						End If
					Else
						If objVTemp.VideoInputDeviceTypeChanged Or objVTemp.VideoInputDeviceUsedForCaptureChanged Then
							mobjMySystem.RefreshActiveCamsVID(objVTemp.VideoInputDeviceID)
						End If
						objVTemp.MakeCopy()
					End If
				Else
					If objVTemp.VideoInputDeviceUsedForCaptureChanged Then
						mobjMySystem.RefreshActiveCamsVID(objVTemp.VideoInputDeviceID)
					End If
					objVTemp.MakeCopy()
				End If
				' Camera groups are reset after every successful device row update, whichever
				' branch ran above.
				mobjMySystem.ResetCameraGroups()
			End If
		End If
ErrorHandlerExit: 
		If Not objVTemp Is Nothing Then
			objVTemp = Nothing
		End If
		Exit Sub
' Errors are re-raised to the caller with their original number, source and description.
ErrorHandler: 
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume ErrorHandlerExit
		Resume
	End Sub
	
	''' <summary>
	''' Queries the SQL Server sysobjects catalogue for a stored procedure named sp_CameraEnable2,
	''' receiving one column named Value that holds 1 or 0. The check runs only on schema 2.2.0 or
	''' newer; otherwise the result stays False.
	''' </summary>
	Private Function CameraEnable2Exists() As Boolean
		On Error GoTo ErrorHandler
		CameraEnable2Exists = False
		
		Dim strSQL As String
		Dim objRS As ADODB.Recordset
		objRS = Nothing
		
		If ConnectionInfoValid = True Then
			With mobjMySystem.DatabaseInfo
				If .DatabaseVersionCheck("2.2.0") = True Then
					' we will either let this SP go away, or just
					' add a parameter for the user, I like this one best
					strSQL = "if exists (select * from dbo.sysobjects where id = object_id(N'[dbo].[sp_CameraEnable2]') and OBJECTPROPERTY(id, N'IsProcedure') = 1)"
					strSQL = strSQL & "   Select 1 Value "
					strSQL = strSQL & "   else select 0 Value "
					objRS = mobjMyConnection.GetRecordsetFromSQL(strSQL, False)
					If Not objRS Is Nothing Then
						If objRS.Fields("Value").Value = 1 Then
							CameraEnable2Exists = True
						End If
						' The recordset is closed and cleared here so that the exit block does not
						' close it a second time.
						objRS.Close()
						objRS = Nothing
					End If
				End If
			End With
		End If
ErrorHandlerExit: 
		If Not objRS Is Nothing Then
			objRS.Close()
			objRS = Nothing
		End If
		Exit Function
ErrorHandler: 
		If Not objRS Is Nothing Then objRS.Close()
		Err.Raise(Err.Number, Err.Source & "->dsVideoInputDevices.CameraEnable2Exists", Err.Description)
		Resume ErrorHandlerExit
	End Function
	
	''' <summary>
	''' Writes the enabled state of every input as a fixed-width string, one digit per possible
	''' camera position across all device types. Positions beyond this device's MaxVideoInputs are
	''' padded with 0. Each real position gets Abs(CInt(InputDisabled)), so a disabled input (True,
	''' which is -1 in VB) becomes 1. Example: with 8 possible positions and a 4-input device whose
	''' input 2 is disabled, the string is 01000000. Returns False when the connection is invalid or
	''' no device type has any cameras.
	''' </summary>
	Private Function SaveVIDInputs(ByRef objVID As dsVideoInputDevice) As Boolean
		On Error GoTo ErrorHandler
		Dim cmdCamEnable As ADODB.Command
		Dim bolRetVal As Boolean
		Dim intCnt As Short
		Dim intMaxNumPosInputs As Short
		Dim strInputString As String
		Dim bolCameraEnable2Exists As Boolean
		bolRetVal = False
		bolCameraEnable2Exists = False
		If ConnectionInfoValid = True Then
			With mobjMySystem.DatabaseInfo
				If .DatabaseVersionCheck("2.2.0") = True Then
					bolCameraEnable2Exists = CameraEnable2Exists()
				End If
			End With
			intMaxNumPosInputs = mobjMySystem.VideoInputDeviceTypes.MaxNumPossibleCams
			If intMaxNumPosInputs > 0 Then
				cmdCamEnable = New ADODB.Command
				' sp_CameraEnable2 takes an extra UserIP parameter; the older procedure is used
				' when it does not exist.
				If bolCameraEnable2Exists = True Then
					cmdCamEnable.CommandText = "sp_CameraEnable2"
				Else
					cmdCamEnable.CommandText = "sp_CameraEnable"
				End If
				cmdCamEnable.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
				With mobjMyConnection
					.AddParamToCommand(cmdCamEnable, "VideoInputDeviceNumber", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, objVID.VideoInputDeviceID)
					strInputString = ""
					For intCnt = 1 To intMaxNumPosInputs
						If intCnt > objVID.MaxVideoInputs Then
							strInputString = strInputString & "0"
						Else
							strInputString = strInputString & Math.Abs(CInt(objVID.InputDisabled(intCnt)))
						End If
					Next intCnt
					' The parameter size equals the number of possible positions, which is the
					' length of the string built above.
					.AddParamToCommand(cmdCamEnable, "InputString", DataTypeEnum.adChar, ParameterDirectionEnum.adParamInput, intMaxNumPosInputs, strInputString)
					If bolCameraEnable2Exists = True Then
						.AddParamToCommand(cmdCamEnable, "UserIP", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 50, mobjMySystem.Environment.IPAddress)
					End If
					.ExecCommandNoReturnVal(cmdCamEnable, False)
				End With
				bolRetVal = True
			End If
		End If
ErrorHandlerExit: 
		SaveVIDInputs = bolRetVal
		If Not cmdCamEnable Is Nothing Then
			cmdCamEnable = Nothing
		End If
		Exit Function
ErrorHandler: 
		Err.Raise(Err.Number, Err.Source, Err.Description)
		bolRetVal = False
		Resume ErrorHandlerExit
	End Function
	
	
	''' <summary>
	''' Updates an existing device row through sp_VideoInputDevice_update. UserIP is added on schema
	''' 2.0.0 or newer, and the relay settings on 2.2.2 or newer. The save counts as successful only
	''' when ExecCommand returns 0; an invalid connection returns False without a query.
	''' </summary>
	Private Function SaveVID(ByRef objVID As dsVideoInputDevice, ByVal SetAsDefault As Boolean) As Boolean
		On Error GoTo ErrorHandler
		Dim cmdSaveVID As ADODB.Command
		Dim bolRetVal As Boolean
		Dim lngRetVal As Integer
		If ConnectionInfoValid = True Then
			cmdSaveVID = New ADODB.Command
			cmdSaveVID.CommandText = "sp_VideoInputDevice_update"
			cmdSaveVID.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
			With mobjMyConnection
				.AddParamToCommand(cmdSaveVID, "VideoInputDeviceTypeId", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, objVID.VideoInputDeviceTypeId)
				.AddParamToCommand(cmdSaveVID, "VideoInputDeviceNumber", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, objVID.VideoInputDeviceNumber)
				.AddParamToCommand(cmdSaveVID, "MaxVideoInputs", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, objVID.MaxVideoInputs)
				.AddParamToCommand(cmdSaveVID, "VideoStandard", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, objVID.VideoStandard)
				.AddParamToCommand(cmdSaveVID, "VideoType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, objVID.VideoType)
				.AddParamToCommand(cmdSaveVID, "FramesPerSecond", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, objVID.FramesPerSecond)
				.AddParamToCommand(cmdSaveVID, "UsedForCapture", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, objVID.UsedForCapture)
				' Abs(CInt(True)) turns VB's -1 into 1, so ChangedFlag is always sent as set.
				.AddParamToCommand(cmdSaveVID, "ChangedFlag", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, Math.Abs(CInt(True)))
				.AddParamToCommand(cmdSaveVID, "OSDBackGround", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, objVID.OSDBackGround)
				.AddParamToCommand(cmdSaveVID, "DefaultOutputAlarmState", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, objVID.DefaultOutputAlarmState)
				.AddParamToCommand(cmdSaveVID, "VideoInputDeviceId", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, objVID.VideoInputDeviceID)
				.AddParamToCommand(cmdSaveVID, "ComputerId", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, objVID.ComputerID)
				.AddParamToCommand(cmdSaveVID, "SetAsDefault", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, SetAsDefault)
				If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") = True Then
					.AddParamToCommand(cmdSaveVID, "UserIP", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 50, mobjMySystem.Environment.IPAddress)
				End If
				If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.2.2") Then
					.AddParamToCommand(cmdSaveVID, "RelayConfig", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, objVID.RelayConfig)
					.AddParamToCommand(cmdSaveVID, "RelayInterval", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, objVID.RelayInterval)
				End If
				.AddParamToCommand(cmdSaveVID, "RETURN_VALUE", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamOutput, 0, Nothing)
				lngRetVal = .ExecCommand(cmdSaveVID, False)
			End With
			If lngRetVal = 0 Then
				bolRetVal = True
			End If
		Else
			bolRetVal = False
		End If
ErrorHandlerExit: 
		SaveVID = bolRetVal
		If Not cmdSaveVID Is Nothing Then
			cmdSaveVID = Nothing
		End If
		Exit Function
ErrorHandler: 
		Err.Raise(Err.Number, Err.Source, Err.Description)
		bolRetVal = False
		Resume ErrorHandlerExit
	End Function
	
	''' <summary>
	''' Keyed lookup that does not throw: when the key is missing, Collection.Item raises, and the
	''' handler turns that into Nothing.
	''' </summary>
	Public Function GetVIDByKey(ByVal Key As String) As dsVideoInputDevice
		On Error GoTo ErrorHandler
		GetVIDByKey = mCol.Item(Key)
ErrorHandlerExit: 
		Exit Function
ErrorHandler: 
		GetVIDByKey = Nothing
		Resume ErrorHandlerExit
	End Function
	
	''' <summary>
	''' Inserts four default devices, numbered 1 to 4, for a computer. Each is not used for capture
	''' and is sized from the default device type, and camera inputs are created for each saved
	''' device. A failed insert or camera-input creation sets the result to False, but the remaining
	''' devices are still attempted. Ends with MakeCopy so the new devices start unchanged.
	''' </summary>
	Friend Function CreateVideoInputDevices(ByVal ComputerID As Integer, ByVal ComputerName As String) As Boolean
		On Error GoTo ErrorHandler
		Dim intDevNum As Short
		Dim bolRetVal As Boolean
		Dim objDefaultVID As dsVideoInputDevice
		Dim objCamIns As dsCameraInputs
		Dim dblCamsPerBoard As Double
		Dim intFPS As Short
		Dim intSpeedDev4 As Short
		Dim intSpeedDev8 As Short
		Dim objComp As dsComputer
		Dim objComp_dsVideoInputDevice As dsVideoInputDevice
		Dim objVideoInputDeviceType As dsVideoInputDeviceType
		intDevNum = 1
		bolRetVal = True
		'Add the four default cameras
		objDefaultVID = GetDefaults()
		With objDefaultVID
			.ComputerID = ComputerID
			' DefaultDeviceType returns 0 when no device type matches its search.
			.VideoInputDeviceTypeId = DefaultDeviceType()
			.System_Renamed = mobjMySystem
			objVideoInputDeviceType = mobjMySystem.VideoInputDeviceTypes.Item(CStr(.VideoInputDeviceTypeId))
			.OSDBackGround = objVideoInputDeviceType.OSD
			.MaxVideoInputs = objVideoInputDeviceType.NumCameras
			.FramesPerSecond = objVideoInputDeviceType.MaxFrameRate
			.UsedForCapture = False
			.VideoInputDeviceNumber = intDevNum
		End With
		
		' The default type's max frame rate is divided by its camera count and multiplied by 60 to
		' seed camera-input speeds, then halved twice for the 4 and 8 variants. Example: 120 over
		' 16 cameras gives 7.5, so intFPS is 450, intSpeedDev4 is 225 and intSpeedDev8 is 112,
		' because CShort rounds 112.5 to the even number. The three values stay 0 if the ratio is
		' not positive.
		dblCamsPerBoard = objVideoInputDeviceType.MaxFrameRate / objVideoInputDeviceType.NumCameras
		If dblCamsPerBoard > 0 Then
			intFPS = CShort(dblCamsPerBoard * 60)
			intSpeedDev4 = CShort(intFPS / 2)
			intSpeedDev8 = CShort(intSpeedDev4 / 2)
		End If
		objCamIns = mobjMySystem.CameraInputs
		' The default data is loaded once and reused by all four CreateCameraInputs calls.
		objCamIns.GetDefaultData(intFPS, intSpeedDev4, intSpeedDev8)
		' SaveDevice must succeed first, because CreateCameraInputs needs the database id it
		' assigns.
		If SaveDevice(objDefaultVID) = True Then
			AddByObject(objDefaultVID)
			If objCamIns.CreateCameraInputs(objDefaultVID.VideoInputDeviceID, ComputerID, objDefaultVID.XPEG) = False Then
				bolRetVal = False
			End If
		Else
			bolRetVal = False
		End If
		intDevNum = intDevNum + 1
		objDefaultVID = GetDefaults()
		With objDefaultVID
			.ComputerID = ComputerID
			.VideoInputDeviceTypeId = DefaultDeviceType()
			.System_Renamed = mobjMySystem
			objVideoInputDeviceType = mobjMySystem.VideoInputDeviceTypes.Item(CStr(.VideoInputDeviceTypeId))
			.OSDBackGround = objVideoInputDeviceType.OSD
			.MaxVideoInputs = objVideoInputDeviceType.NumCameras
			.FramesPerSecond = objVideoInputDeviceType.MaxFrameRate
			.UsedForCapture = False
			.VideoInputDeviceNumber = intDevNum
		End With
		If SaveDevice(objDefaultVID) = True Then
			AddByObject(objDefaultVID)
			If objCamIns.CreateCameraInputs(objDefaultVID.VideoInputDeviceID, ComputerID, objDefaultVID.XPEG) = False Then
				bolRetVal = False
			End If
		Else
			bolRetVal = False
		End If
		intDevNum = intDevNum + 1
		objDefaultVID = GetDefaults()
		With objDefaultVID
			.ComputerID = ComputerID
			.VideoInputDeviceTypeId = DefaultDeviceType()
			.System_Renamed = mobjMySystem
			objVideoInputDeviceType = mobjMySystem.VideoInputDeviceTypes.Item(CStr(.VideoInputDeviceTypeId))
			.OSDBackGround = objVideoInputDeviceType.OSD
			.MaxVideoInputs = objVideoInputDeviceType.NumCameras
			.FramesPerSecond = objVideoInputDeviceType.MaxFrameRate
			.UsedForCapture = False
			.VideoInputDeviceNumber = intDevNum
		End With
		If SaveDevice(objDefaultVID) = True Then
			AddByObject(objDefaultVID)
			If objCamIns.CreateCameraInputs(objDefaultVID.VideoInputDeviceID, ComputerID, objDefaultVID.XPEG) = False Then
				bolRetVal = False
			End If
		Else
			bolRetVal = False
		End If
		intDevNum = intDevNum + 1
		objDefaultVID = GetDefaults()
		With objDefaultVID
			.ComputerID = ComputerID
			.VideoInputDeviceTypeId = DefaultDeviceType()
			.System_Renamed = mobjMySystem
			objVideoInputDeviceType = mobjMySystem.VideoInputDeviceTypes.Item(CStr(.VideoInputDeviceTypeId))
			.OSDBackGround = objVideoInputDeviceType.OSD
			.MaxVideoInputs = objVideoInputDeviceType.NumCameras
			.FramesPerSecond = objVideoInputDeviceType.MaxFrameRate
			.UsedForCapture = False
			.VideoInputDeviceNumber = intDevNum
		End With
		If SaveDevice(objDefaultVID) = True Then
			AddByObject(objDefaultVID)
			If objCamIns.CreateCameraInputs(objDefaultVID.VideoInputDeviceID, ComputerID, objDefaultVID.XPEG) = False Then
				bolRetVal = False
			End If
		Else
			bolRetVal = False
		End If
		' Called once, after all four devices, whatever their individual results.
		objCamIns.CreateCameraInputsDONE(ComputerID)
		' These devices are reached through the computer object from mobjMySystem, not through
		' this collection. They receive the system's camera inputs and reload their fast rates.
		objComp = mobjMySystem.Computers.GetByComputerID(ComputerID)
		If Not objComp Is Nothing Then
			For Each objComp_dsVideoInputDevice In objComp.VideoInputDevices
				objComp_dsVideoInputDevice.Inputs = objCamIns
			Next objComp_dsVideoInputDevice
			objComp.VideoInputDevices.GetFastStorageRates(False)
		End If
		' Sets the baseline for every device in this collection, the new ones included.
		MakeCopy()
ErrorHandlerExit: 
		If Not objComp Is Nothing Then
			objComp = Nothing
		End If
		If Not objCamIns Is Nothing Then
			objCamIns = Nothing
		End If
		If Not objVideoInputDeviceType Is Nothing Then
			objVideoInputDeviceType = Nothing
		End If
		If Not objComp_dsVideoInputDevice Is Nothing Then
			objComp_dsVideoInputDevice = Nothing
		End If
		CreateVideoInputDevices = bolRetVal
		Exit Function
ErrorHandler: 
		bolRetVal = False
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume ErrorHandlerExit
		Resume
	End Function
	
	''' <summary>
	''' Inserts a new device row through sp_VideoInputDevice_insert, always with SetAsDefault False,
	''' and stores the value ExecCommand returns as the device's database id. Success is judged by
	''' that id being positive, so when the connection is invalid the result reflects whatever id
	''' the device already held.
	''' </summary>
	Private Function SaveDevice(ByRef objV As dsVideoInputDevice) As Boolean
		On Error GoTo ErrorHandler
		Dim cmdSaveVID As ADODB.Command
		Dim bolRetVal As Boolean
		bolRetVal = False
		If ConnectionInfoValid = True Then
			cmdSaveVID = New ADODB.Command
			cmdSaveVID.CommandText = "sp_VideoInputDevice_insert"
			cmdSaveVID.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
			With mobjMyConnection
				.AddParamToCommand(cmdSaveVID, "VideoInputDeviceTypeId", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, objV.VideoInputDeviceTypeId)
				.AddParamToCommand(cmdSaveVID, "VideoInputDeviceNumber", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, objV.VideoInputDeviceNumber)
				.AddParamToCommand(cmdSaveVID, "MaxVideoInputs", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, objV.MaxVideoInputs)
				.AddParamToCommand(cmdSaveVID, "VideoStandard", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, objV.VideoStandard)
				.AddParamToCommand(cmdSaveVID, "VideoType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, objV.VideoType)
				.AddParamToCommand(cmdSaveVID, "FramesPerSecond", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, objV.FramesPerSecond)
				.AddParamToCommand(cmdSaveVID, "UsedForCapture", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, objV.UsedForCapture)
				.AddParamToCommand(cmdSaveVID, "ChangedFlag", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, Math.Abs(CInt(True)))
				.AddParamToCommand(cmdSaveVID, "OSDBackGround", DataTypeEnum.adSmallInt, ParameterDirectionEnum.adParamInput, 0, objV.OSDBackGround)
				.AddParamToCommand(cmdSaveVID, "DefaultOutputAlarmState", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, objV.DefaultOutputAlarmState)
				.AddParamToCommand(cmdSaveVID, "ComputerId", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, objV.ComputerID)
				.AddParamToCommand(cmdSaveVID, "SetAsDefault", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, False)
				.AddParamToCommand(cmdSaveVID, "RETURN_VALUE", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamOutput, 0, Nothing)
				objV.VideoInputDeviceID = .ExecCommand(cmdSaveVID, False)
			End With
		Else
			bolRetVal = False
		End If
ErrorHandlerExit: 
		SaveDevice = objV.VideoInputDeviceID > 0
		If Not cmdSaveVID Is Nothing Then
			cmdSaveVID = Nothing
		End If
		Exit Function
ErrorHandler: 
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume ErrorHandlerExit
	End Function
	
	''' <summary>
	''' Scans the system's device types in order and returns the id of the first one with 16
	''' cameras, IPEG set and the model string in its name, or 0 if none matches.
	''' </summary>
	Private Function DefaultDeviceType() As Short
		'For now we are just using the XPressTX-400 16 camera device
		Dim objVideoInputDeviceType As dsVideoInputDeviceType
		Dim intRetVal As Short
		For Each objVideoInputDeviceType In mobjMySystem.VideoInputDeviceTypes
			If objVideoInputDeviceType.NumCameras = 16 And objVideoInputDeviceType.IPEG = True And InStr(objVideoInputDeviceType.DeviceName, "XPressTX-400") > 0 Then
				intRetVal = objVideoInputDeviceType.VideoInputDeviceTypeId
				Exit For
			End If
		Next 
		DefaultDeviceType = intRetVal
		If Not objVideoInputDeviceType Is Nothing Then
			objVideoInputDeviceType = Nothing
		End If
	End Function
	
	''' <summary>
	''' Starts at 0.5. On schema 2.0.1 or newer, each numeric first-column value from
	''' sp_GetDefaultFrameSizeMultiplier replaces it, so the last numeric row wins. There is no
	''' error handler here, so query failures reach the caller.
	''' </summary>
	Private Function GetDefaultFrameSizeMultiplier() As Double
		Dim strSQL As String
		Dim dr As DataRow
		Dim dblRetVal As Double
		
		dblRetVal = 0.5
		
		With mobjMySystem.DatabaseInfo
			If .DatabaseVersionCheck("2.0.1") = True Then
				If ConnectionInfoValid = True Then
					strSQL = "sp_GetDefaultFrameSizeMultiplier"
					Using rsMyResults As DataSet = mobjMyConnection.GetDataSetFromSQL(strSQL, False)
						If rsMyResults.Tables.Count > 0 Then
							For Each dr In rsMyResults.Tables(0).Rows
								If IsNumeric(dr.Item(0)) Then
									dblRetVal = Convert.ToDouble(dr.Item(0))
								End If
							Next 
						End If
					End Using
				End If
			End If
		End With
		
		GetDefaultFrameSizeMultiplier = dblRetVal
	End Function
	
	''' <summary>
	''' Builds a blank device and applies the tabledefaults rows for videoinputdevice. Field names
	''' are matched case-insensitively after trimming. Only the type id, video standard and video
	''' type are recognised; null or non-numeric values are skipped. The frame size multiplier is
	''' applied even when the connection is invalid.
	''' </summary>
	Private Function GetDefaults() As dsVideoInputDevice
		On Error GoTo ErrorHandler
		Dim strSQL As String
		Dim objRS As ADODB.Recordset
		Dim objRetVal As dsVideoInputDevice
		objRetVal = New dsVideoInputDevice
		If ConnectionInfoValid = True Then
			strSQL = "select fieldname,value from tabledefaults "
			strSQL = strSQL & " where tablename = 'videoinputdevice'"
			objRS = mobjMyConnection.GetRecordsetFromSQL(strSQL, False)
			If Not objRS Is Nothing Then
				With objRS
					Do Until .EOF
						If Not IsDBNull(.Fields("fieldname").Value) And Not IsDBNull(.Fields("value").Value) Then
							Select Case LCase(Trim(.Fields("fieldname").Value))
								Case "videoinputdevicetypeid"
									If IsNumeric(.Fields("value").Value) Then
										objRetVal.VideoInputDeviceTypeId = CShort(.Fields("value").Value)
									End If
								Case "videostandard"
									If IsNumeric(.Fields("value").Value) Then
										objRetVal.VideoStandard = CShort(.Fields("value").Value)
									End If
								Case "videotype"
									If IsNumeric(.Fields("value").Value) Then
										objRetVal.VideoType = CShort(.Fields("value").Value)
									End If
							End Select
						End If
						.MoveNext()
					Loop
				End With
			End If
		End If
		objRetVal.FrameSizeMultiplier = GetDefaultFrameSizeMultiplier()
ErrorHandlerExit:
		GetDefaults = objRetVal
		If Not objRS Is Nothing Then
			objRS.Close()
			objRS = Nothing
		End If
		Exit Function
ErrorHandler:
		If Not objRS Is Nothing Then
			objRS.Close()
			objRS = Nothing
		End If
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume ErrorHandlerExit
	End Function
	
	''' <summary>
	''' Reads the sp_GetFastStorageRates rows, which the loop expects to be grouped by
	''' VideoInputDeviceId, and fills a rate array with indices 0 to 32 for each device. When the id
	''' changes, the previous device's rates are sent with SetFastStorageRates, and the alarm frame
	''' settings are taken from the new group's first row. Rows for devices not in this collection
	''' are skipped. When UseExistingConnection is True, the credential check is skipped and the
	''' connection already opened by GetData is reused.
	''' </summary>
	Friend Sub GetFastStorageRates(ByVal UseExistingConnection As Boolean)
		On Error GoTo ErrorHandler
		Dim bolFirstPass As Boolean
		Dim strSQL As String
		Dim objMyList As System.Data.DataSet
		Dim intLastCompID As Integer
		Dim shtReservedAlarmFrames As Short
		Dim shtAlarmFramesPerCamera As Short
		Dim objCurrentVID As dsVideoInputDevice
		Dim drow As System.Data.DataRow
		Dim intRates() As Integer
		Dim MaxNumInputs As Short
		
		Dim bolOkToGetData As Boolean
		bolOkToGetData = False
		If UseExistingConnection = True Then
			bolOkToGetData = True
		Else
			If ConnectionInfoValid = True Then
				bolOkToGetData = True
			End If
		End If
		If bolOkToGetData = True Then
			With mobjMySystem.DatabaseInfo
				If .DatabaseVersionCheck("2.0.1") Then
					bolOkToGetData = True
				Else
					bolOkToGetData = False
				End If
			End With
		End If
		If bolOkToGetData = True Then
			bolFirstPass = True
			intLastCompID = 0
			strSQL = "sp_GetFastStorageRates"
			objMyList = mobjMyConnection.GetDataSetFromSQL(strSQL, UseExistingConnection)
			With objMyList
				If .Tables.Count > 0 Then
					For Each drow In .Tables(0).Rows
						' intLastCompID starts at 0, so the first row always opens a new group.
						If intLastCompID <> CInt(drow("VideoInputDeviceId")) Then
							If Not objCurrentVID Is Nothing Then
								' The extra parentheses pass the array as an expression, so the
								' callee cannot replace this local reference.
								objCurrentVID.SetFastStorageRates((intRates))
							End If
							shtReservedAlarmFrames = CShort(drow("ReservedAlarmFrames"))
							shtAlarmFramesPerCamera = CShort(drow("AlarmFramesPerCamera"))
							intLastCompID = CInt(drow("VideoInputDeviceId"))
							objCurrentVID = Nothing
						End If
						' bolFirstPass is reset on every lookup, so each found device gets a
						' freshly zeroed array; inputs without a row keep rate 0.
						If objCurrentVID Is Nothing Then
							objCurrentVID = GetVIDByVID_ID(intLastCompID)
							bolFirstPass = True
						End If
						If objCurrentVID Is Nothing Then
						Else
							MaxNumInputs = 32
							If bolFirstPass = True Then
								ReDim intRates(MaxNumInputs)
								bolFirstPass = False
							End If
							
							objCurrentVID.FramesForAlarm = shtReservedAlarmFrames
							objCurrentVID.MaxFramesOnAlarm = shtAlarmFramesPerCamera
							
							' Input numbers outside 1 to 32 are ignored, which keeps the array
							' index in range.
							If CInt(drow("VideoInputNumber")) >= 1 And CInt(drow("VideoInputNumber")) <= MaxNumInputs Then
								intRates(CInt(drow("VideoInputNumber"))) = CInt(drow("FastStorageRate"))
							End If
						End If
					Next drow
					' Sends the last group's rates, since no further id change would trigger it.
					If Not objCurrentVID Is Nothing Then
						objCurrentVID.SetFastStorageRates((intRates))
						objCurrentVID = Nothing
					End If
				End If
			End With
		End If
ErrorHandlerExit: 
		If Not objCurrentVID Is Nothing Then
			objCurrentVID = Nothing
		End If
		Exit Sub
ErrorHandler: 
		Err.Raise(Err.Number, Err.Source & "->dsVideoInputDevices.GetFastStorageRates", Err.Description)
		Resume ErrorHandlerExit
	End Sub
	
	
	Friend Sub GetData()
		On Error GoTo ErrorHandler
		Dim strSQL As String
		Dim dblFrameSizeMultiplier As Double
		' 4/6/2007
		Dim strxPressSerialNum As String
		Dim strFrameServerSerialNum As String
		Dim strFrameServerVersion As String
		Dim objMyList As System.Data.DataSet
		Dim dr As System.Data.DataRow
		
		' Variables for storing data...
		Dim ComputerID As Short
		Dim VideoInputDeviceId As Short
		Dim VideoInputDeviceNumber As Short
		Dim MaxVideoInputs As Short
		Dim VideoStandard As Short
		Dim VideoType As Short
		Dim FramesPerSecond As Short
		Dim UsedForCapture As Boolean
		Dim OSDBackGround As Short
		Dim DefaultOutputAlarmState As Short
		
		' 4/6/2007
		Dim strBoardMiscData1 As String
		Dim bolConnectionOpen As Boolean
		Dim lngErrNumber As Integer
		Dim strErrSource As String
		Dim strErrDescription As String
		
		' Fetched once, before the connection is opened, as the fallback multiplier for every row.
		dblFrameSizeMultiplier = GetDefaultFrameSizeMultiplier()
		
		If ConnectionInfoValid = True Then
			strSQL = "sp_GetVideoInputDevice"
			If mobjMyConnection.OpenConnection = True Then
				bolConnectionOpen = True
				objMyList = mobjMyConnection.GetDataSetFromSQL(strSQL, True)
				With objMyList
					' mCol is replaced only after the connection opens. If opening fails, the
					' previous devices remain.
					mCol = New Collection
					If .Tables.Count > 0 Then
						Dim bolCode2Plus As Boolean
						bolCode2Plus = mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.1")
						Dim bolCode2_2Plus As Boolean
						' Code version 2.2.2 includes Relay Data
						bolCode2_2Plus = mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.2.2")
						
						
						' 5/6/2009 - Version 4 
						Dim bolDatabaseVersion4Plus As Boolean
						bolDatabaseVersion4Plus = mobjMySystem.DatabaseInfo.DatabaseVersionCheck("4.0.0.0")
						
						For Each dr In .Tables(0).Rows
							' 4/6/2007  New data XPressTX Serial Num and Frame Server Serial Num
							strBoardMiscData1 = ""
							If IsDBNull(dr.Item("ComputerId")) Then
								ComputerID = 0
							Else
								' Ids are narrowed with CShort, so a value above 32767 raises an
								' overflow error, which goes to the handler below.
								ComputerID = CShort(dr.Item("ComputerId"))
							End If
							If IsDBNull(dr.Item("VideoInputDeviceId")) Then
								VideoInputDeviceId = 0
							Else
								VideoInputDeviceId = CShort(dr.Item("VideoInputDeviceId"))
							End If
							If IsDBNull(dr.Item("VideoInputDeviceNumber")) Then
								VideoInputDeviceNumber = 0
							Else
								VideoInputDeviceNumber = CShort(dr.Item("VideoInputDeviceNumber"))
							End If
							
							If ComputerID > 0 And VideoInputDeviceId > 0 And VideoInputDeviceNumber > 0 Then
								Dim VideoInputDeviceTypeId As Short
								If IsDBNull(dr.Item("VideoInputDeviceTypeId")) Then
									VideoInputDeviceTypeId = 0
								Else
									VideoInputDeviceTypeId = CShort(dr.Item("VideoInputDeviceTypeId"))
								End If
								
								If IsDBNull(dr.Item("MaxVideoInputs")) Then
									MaxVideoInputs = 0
								Else
									MaxVideoInputs = CShort(dr.Item("MaxVideoInputs"))
								End If
								If IsDBNull(dr.Item("VideoStandard")) Then
									VideoStandard = 0
								Else
									VideoStandard = CShort(dr.Item("VideoStandard"))
								End If
								If IsDBNull(dr.Item("VideoType")) Then
									VideoType = 0
								Else
									VideoType = CShort(dr.Item("VideoType"))
								End If
								If IsDBNull(dr.Item("FramesPerSecond")) Then
									FramesPerSecond = 0
								Else
									FramesPerSecond = CShort(dr.Item("FramesPerSecond"))
								End If
								If IsDBNull(dr.Item("UsedForCapture")) Then
									UsedForCapture = False
								Else
									UsedForCapture = CBool(dr.Item("UsedForCapture"))
								End If
								If IsDBNull(dr.Item("OSDBackGround")) Then
									OSDBackGround = 0
								Else
									OSDBackGround = CShort(dr.Item("OSDBackGround"))
								End If
								' New Data - 3/12/2007
								If IsDBNull(dr.Item("DefaultOutputAlarmState")) Then
									DefaultOutputAlarmState = 0
								Else
									DefaultOutputAlarmState = CShort(dr.Item("DefaultOutputAlarmState"))
								End If
								If IsDBNull(dr.Item("XPressSerialNum")) Then
									strxPressSerialNum = ""
								Else
									strxPressSerialNum = dr.Item("XPressSerialNum").ToString
								End If
								If IsDBNull(dr.Item("FrameServerSerialNum")) Then
									strFrameServerSerialNum = ""
								Else
									strFrameServerSerialNum = dr.Item("FrameServerSerialNum").ToString
								End If
								If IsDBNull(dr.Item("FrameServerVersion")) Then
									strFrameServerVersion = ""
								Else
									strFrameServerVersion = dr.Item("FrameServerVersion").ToString
								End If
								' The fallback multiplier survives only on schemas older than
								' 2.0.1, because TryParse stores 0 when parsing fails.
								Dim dblFrameSizeMult As Double
								dblFrameSizeMult = dblFrameSizeMultiplier
								If bolCode2Plus Then
									Double.TryParse(dr.Item("FrameSizeRateMultiplier"), dblFrameSizeMult)
								End If
								' The relay defaults of 0 and 5 hold only on schemas older than
								' 2.2.2. On newer schemas an unparsable value becomes 0, for the
								' same reason.
								Dim intTmpRelayConfig As Integer = 0
								Dim intTmpRelayInterval As Short = 5
								If bolCode2_2Plus Then
									Integer.TryParse(dr.Item("RelayConfig"), intTmpRelayConfig)
									Short.TryParse(dr.Item("RelayInterval"), intTmpRelayInterval)
								End If
								' 4/6/2007
								If bolDatabaseVersion4Plus Then
									If dr.Table.Columns.Contains("boardmiscdata1") Then
										If IsDBNull(dr.Item("boardmiscdata1")) Then
											strBoardMiscData1 = ""
										Else
											strBoardMiscData1 = dr.Item("boardmiscdata1").ToString
										End If
									End If
								End If
								' The key is built from the computer id, "FS" and the device
								' number; for example, computer 3 and device 2 give 3FS2. A
								' repeated pair makes Collection.Add raise.
								Add(ComputerID, VideoInputDeviceId, VideoInputDeviceNumber, MaxVideoInputs, VideoStandard, VideoType, FramesPerSecond, UsedForCapture, OSDBackGround, DefaultOutputAlarmState, strxPressSerialNum, strFrameServerSerialNum, strFrameServerVersion, dblFrameSizeMult, VideoInputDeviceTypeId, intTmpRelayConfig, intTmpRelayInterval, ComputerID & "FS" & VideoInputDeviceNumber, strBoardMiscData1)
							End If
						Next dr
					End If
				End With
				' True makes GetFastStorageRates reuse the connection opened above and skip its
				' credential check.
				GetFastStorageRates(True)
				mobjMyConnection.CloseConnection()
				bolConnectionOpen = False
			End If
		End If
		MakeCopy()
ErrorHandlerExit: 
		Exit Sub
' The error details are copied before CloseConnection, which may clear Err. The connection is
' closed only if this method opened it.
ErrorHandler: 
		lngErrNumber = Err.Number
		strErrSource = Err.Source
		strErrDescription = Err.Description
		If bolConnectionOpen Then
			mobjMyConnection.CloseConnection()
		End If
		Err.Raise(lngErrNumber, strErrSource & "dsVideoInputDevices.GetData", strErrDescription)
		Resume ErrorHandlerExit
	End Sub
	
	''' <summary>
	''' Adds an existing device under its own Key, storing a reference rather than a new object. A
	''' duplicate key raises.
	''' </summary>
	Friend Sub AddByObject(ByRef objV As dsVideoInputDevice)
		mCol.Add(objV, objV.Key)
	End Sub
	
	''' <summary>
	''' Builds a device from raw column values and links it to the system and to the system's
	''' CameraInputs. MakeCopy runs before insertion so the device starts unchanged. The device is
	''' stored under sKey, which callers must keep unique.
	''' </summary>
	Friend Sub Add(ByVal ComputerID As Short, ByVal VideoInputDeviceID As Short, ByVal VideoInputDeviceNumber As Short, ByVal MaxVideoInputs As Short, ByVal VideoStandard As Short, ByVal VideoType As Short, ByVal FramesPerSecond As Short, ByVal UsedForCapture As Boolean, ByVal OSDBackGround As Short, ByVal DefaultOutputAlarmState As Short, ByVal XPressSerialNum As String, ByVal FrameServerSerialNum As String, ByVal FrameServerVersion As String, ByVal FrameSizeMultiplier As Double, ByVal VideoInputDeviceTypeId As Object, ByVal RelayConfig As dsVideoInputDevice.dsRelayConfig, ByVal RelayInterval As Short, ByVal sKey As String, ByVal BoardMiscData1 As String)
		'create a new object
		Dim objVID As New dsVideoInputDevice
		With objVID
			.ComputerID = ComputerID
			.VideoInputDeviceID = VideoInputDeviceID
			.VideoInputDeviceNumber = VideoInputDeviceNumber
			.MaxVideoInputs = MaxVideoInputs
			.VideoStandard = VideoStandard
			.VideoType = VideoType
			.FramesPerSecond = FramesPerSecond
			.UsedForCapture = UsedForCapture
			.OSDBackGround = OSDBackGround
			.DefaultOutputAlarmState = DefaultOutputAlarmState
			.XPressSerialNum = XPressSerialNum
			.FrameServerSerialNum = FrameServerSerialNum
			.FrameServerVersion = FrameServerVersion
			.VideoInputDeviceTypeId = VideoInputDeviceTypeId
			.AlarmStateOpen = False
			.FrameSizeMultiplier = FrameSizeMultiplier
			.RelayConfig = RelayConfig
			.RelayInterval = RelayInterval
			.BoardMiscData1 = BoardMiscData1
			.System_Renamed = mobjMySystem
			.Inputs = mobjMySystem.CameraInputs
			.MakeCopy()
		End With
		mCol.Add(objVID, sKey)
		objVID = Nothing
	End Sub
	
	''' <summary>
	''' Accepts a 1-based position or a key; an unknown one raises the Collection's error.
	''' </summary>
	Friend Sub Remove(ByRef vntIndexKey As Object)
		mCol.Remove(vntIndexKey)
	End Sub
	
	''' <summary>
	''' The collection and the connection exist from construction, but System_Renamed must still be
	''' set before any database use.
	''' </summary>
	Sub New()
		Class_Initialize_Renamed()
	End Sub
	
	''' <summary>
	''' Asks each device to prepare for destruction, then releases the collection, the system and
	''' the connection. Members that read mCol or mobjMySystem cannot be used after this call.
	''' </summary>
	Friend Sub PrepareDestroy()
		Dim objVideoInputDevice As dsVideoInputDevice
		
		If Not mCol Is Nothing Then
			For Each objVideoInputDevice In mCol
				objVideoInputDevice.PrepareDestroy()
			Next
			
		End If
		objVideoInputDevice = Nothing
		mCol = Nothing
		If Not mobjMySystem Is Nothing Then
			mobjMySystem = Nothing
		End If
		If Not mobjMyConnection Is Nothing Then
			mobjMyConnection = Nothing
		End If
	End Sub
	
	Private Sub Class_Initialize_Renamed()
		'creates the collection when this class is created
		mCol = New Collection
		mobjMyConnection = New clsMyConnection
	End Sub
	
	Private Sub Class_Terminate_Renamed()
		'destroys collection when this class is terminated
		mCol = Nothing
		If Not mobjMySystem Is Nothing Then
			mobjMySystem = Nothing
		End If
		If Not mobjMyConnection Is Nothing Then
			mobjMyConnection = Nothing
		End If
	End Sub
	
	''' <summary>
	''' Copies the user id, password and server address from the system into the connection on every
	''' call, so credential changes take effect on the next query. It then returns the connection's
	''' own check. Calling it before System_Renamed is set raises a NullReferenceException, since
	''' mobjMySystem is dereferenced.
	''' </summary>
	Private Function ConnectionInfoValid() As Boolean
		If mobjMyConnection Is Nothing Then
			ConnectionInfoValid = False
		Else
			With mobjMyConnection
				.UserName = mobjMySystem.UserID
				.Password = mobjMySystem.Password
				.ServerIP = mobjMySystem.TCPIPAddress
			End With
			ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid()
		End If
	End Function
	
	
	''' <summary>
	''' Logging is best effort: On Error Resume Next ignores any failure here, so the calling save
	''' continues.
	''' </summary>
	Private Sub LogDigitalInputChange(ByVal V_ID As Short)
		On Error Resume Next
		
		Dim strSQL As String
		' adds a record to our log file
		If ConnectionInfoValid = True Then
			strSQL = "sp_LogDigitalInputChange " & CStr(V_ID) & ", '" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"
			mobjMyConnection.ExecSQLFull(strSQL, False)
		End If
	End Sub
	
	''' <summary>
	''' Sets the trusted-connection flag on the shared connection. The argument is only read, so
	''' passing it ByRef changes nothing for the caller.
	''' </summary>
	Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
		mobjMyConnection.UseTrustedConnection = _useTrusted
	End Sub
End Class
