' Represents one video server system and its database. It holds the connection credentials, builds
' and caches the per-system collections (computers, cameras, PTZ data, storage locations and more)
' on first use, and wraps the stored procedures for sessions, messages, events, recordings and
' settings. Credentials come from the fields a constructor fills or, once ServersFile attaches a
' server file, from that file's entry keyed by SystemName. ConnectionInfoValid copies them into
' the shared connection before each database call. Most collection getters create their object on
' first use, give it the same credentials and a back-reference to this system, and reload it
' whenever it is empty. Many answers depend on DatabaseInfo.DatabaseVersionCheck and are cached
' behind Boolean flags; ResetSystem clears those flags and drops the cached collections, so the
' next access reloads them.
Option Strict Off
Option Explicit On

<System.Runtime.InteropServices.ProgId("dsSystem_NET.dsSystem")> Partial Public Class dsSystem
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''  TEMP STOPGAP PHASE ONE
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Public Function ContinuousRecordingAllowed() As Boolean

		Dim bContinuousAllowed As Boolean = False

		With DatabaseInfo
			Dim oConfig As dsConfigParm = Nothing
			If .DatabaseVersionCheck("4.0.0.0") Then
				If Me.ConfigurationParameters.ParameterExists("System", "ContinuousConfig") Then
					oConfig = Me.ConfigurationParameters("System", "ContinuousConfig")
					If Not oConfig Is Nothing Then
						' Any configured value other than "1" leaves continuous recording off, and
						' so does a missing parameter.
						If oConfig.Value = "1" Then
							bContinuousAllowed = True
						End If
						oConfig = Nothing
					End If
				End If
				If bContinuousAllowed Then
					' Or does not short-circuit, so all three counts always run, and each may load
					' ActiveCameras or IPCameras from the database on first use.
					bContinuousAllowed = (CountIVEXCameras() > 0 Or CountWaveletCameras() > 0 Or CountMJPEGCameras() > 0)
				End If
			Else
				bContinuousAllowed = True
			End If
		End With

		ContinuousRecordingAllowed = bContinuousAllowed

	End Function

	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Dim TD_DEVICE_ACTIVEYE As String
	''' <summary>
	''' Field-name constants that pair one for one, in the same order, with the dsTDFieldNames
	''' values declared below.
	''' </summary>
	Private Const TD_FIELD_OBJECT_ID As String = "ObjectId"
	Private Const TD_FIELD_EVENT_DESC As String = "EventName"
	Private Const TD_FIELD_ZONE1 As String = "Zone1"
	Private Const TD_FIELD_ZONE2 As String = "Zone2"
	Private Const TD_FIELD_CAMERAS As String = "CameraNumber"
	Private Const TD_FIELD_SEVERITY As String = "Severity"

	''' <summary>
	''' Set once ActiveEYEInstalled has queried or decided the answer; ResetSystem clears it so the
	''' next call asks the database again.
	''' </summary>
	Private mbActiveEYESet As Boolean 'dbInfo Outdated Change
	''' <summary>
	''' Cached answer that ActiveEYEInstalled returns while mbActiveEYESet is True.
	''' </summary>
	Private mbActiveEYESystem As Boolean 'dbInfo Outdated Change
	''' <summary>
	''' Default image sizes read together by ReadDefaultImageSize, which first sets 2 for IPEG and
	''' 30000 for Wavelet before any table value replaces them.
	''' </summary>
	Private mlIPEGDefaultImageSize As Integer
	Private mlWaveletDefaultImageSize As Integer
	''' <summary>
	''' True after ReadDefaultImageSize completes; both size getters read the database only while it
	''' is False.
	''' </summary>
	Private mbDefaultImageSizeSet As Boolean
	''' <summary>
	''' Set only when GetStorageOptions has read at least one row, so an empty or failed read leaves
	''' it False and every storage getter queries again.
	''' </summary>
	Private mbStorageOptions As Boolean
	''' <summary>
	''' Storage hour values; each GetStorageOptions call zeroes them all first and then overwrites
	''' them from the last row returned.
	''' </summary>
	Private mlStorageOption1Hours As Integer
	Private mlStorageOption2Hours As Integer
	Private mlForceDeleteHours As Integer
	Private mlStorageAlarmHours As Integer
	Private mlStorageWarningHours As Integer

	''' <summary>
	''' Server time zone data cached by GetSystemTimeZoneInfo; its StructSet time decides when
	''' TimeZoneStructSet treats it as stale.
	''' </summary>
	Private mMyTimeZoneInfo As tMYTZINFO

	''' <summary>
	''' Owning collection, told about renames by the SystemName setter.
	''' </summary>
	Private mobjSystemsCollection As dsSystems
	''' <summary>
	''' Shared connection used by every query in this class; ConnectionInfoValid refreshes its
	''' credentials before use.
	''' </summary>
	Private mobjMyConnection As clsMyConnection
	''' <summary>
	''' Client-side, disconnected list of ignored computer and error code pairs, built by
	''' CreateIgnoreMessageList and searched by RecordExists.
	''' </summary>
	Private mrecIgnoreMessages As ADODB.Recordset
	Private miContinuousPercent As Short
	Private mobjCompressionTypes As dsCompressionTypes
	Private mobjThrottleExemptIPs As dsThrottleExemptIPs
	Private mobjPTZTours As dsPTZTours
	Private mobjPTZTypes As dsPTZTypes
	Private mobjPTZPorts As dsPTZPorts
	Private mobjTapes As dsTapes
	Private mobjDigitalInputDeviceTypes As dsDigitalInputDeviceTypes
	Private mobjMyEnvironment As dsEnvironment
	Private mobjRecordedVideoSummary As dsRecordedVideoSummary
	Private mobjDatabaseInfo As dsDatabaseInfo
	Private mobjStorageLocations As dsStorageLocations
	Private mobjCOMPorts As dsCOMPorts
	Private mobjEndOfLineChars As dsEndOfLineChars
	Private mobjSerialComTypes As dsSerialComTypes
	Private mobjDigitalInputPoints As dsDigitalInputPoints
	Private mobjSerialInputs As dsSerialInputs
	''' <summary>
	''' While set, the server file supplies the ID, network name, address, auto-connect flag,
	''' refresh interval and credentials instead of the local fields.
	''' </summary>
	Private mobjSFile As solleVanFile.dsServerFile
	Private msSystemName As String
	Private mbConnectTemp As Boolean
	''' <summary>
	''' Set True by StartSession on success and False by EndSession or a StartSession error;
	''' SessionStarted returns it.
	''' </summary>
	Private mbSessionStarted As Boolean
	''' <summary>
	''' Backing field for IsConnected; StartSession and EndSession write it directly, which bypasses
	''' the rights reset done by the property setter.
	''' </summary>
	Private mbIsConnected As Boolean
	Private mobjCameraGroups As dsCameraGroups
	Private mobjUserCamAssignment As dsUserCameraAssignment
	''' <summary>
	''' Rights collection keyed by SystemID. It is either shared with other systems through
	''' SetUserRights or created by the constructor that takes credentials.
	''' </summary>
	Private mobjMyUserRights As dalteVia.dsUserRights
	Private mobjConfigParms As dsConfigParms
	Private mobjVideoInputDeviceTypes As dsVideoInputDeviceTypes
	Private mobjCameraInputs As dsCameraInputs
	Private mobjZones As dsZones
	Private mobjActiveCameras As dsActiveCameras
	Private mobjComputers As dsComputers
	Private mobjArchiveDevices As dsArchiveDevices
	Private mobjEmailAccounts As dsEmailAccounts
	Private mobjAudioChannelsSystem As dsAudioChannelsSystem

	'Active Alert properties
	Private mdteActiveAlertNotifyGMT As Date
	''' <summary>
	''' Fallback notify date, used when the registry holds no valid date or when the stored date is
	''' before 1/1/2004.
	''' </summary>
	Private mdteDefActiveAlertNotifyGMT As Date
	''' <summary>
	''' Set after the first registry read, so the getter reads the registry only once until
	''' ResetSystem clears it.
	''' </summary>
	Private mbActiveAlertDateGMTSet As Boolean
	''' <summary>
	''' Pre- and post-alarm values cached by ActiveAlertGetPrePost; both fall back to 5 when they
	''' cannot be read.
	''' </summary>
	Private miActiveAlertPreAlarm As Short
	Private miActiveAlertPostAlarm As Short
	''' <summary>
	''' True only after a successful read, so a failed read is retried on the next call to either
	''' getter.
	''' </summary>
	Private mbActiveAlertPrePostRead As Boolean
	Private mobjActiveAlertEmailAccounts As dsActiveAlertEmailAccounts

	Private mobjIPCameras As dsIPCameras
	''' <summary>
	''' Time of the last IP camera load; InitIPCameras reloads only when more than 20 seconds have
	''' passed since this time.
	''' </summary>
	Private mdteLastIPCheck As Date

	Private msTDServerIP As String
	'''''''''''''''''''''''''''''''''''''''''''''''''
	' enumerations for ActiveEYE
	Enum dsTDDeviceTypes
		dsTDDeviceActiveEye = 1
	End Enum

	Enum dsTDFieldNames
		''' <summary>
		''' Numbers 1 to 6 follow the same order as the TD_FIELD constants above, from ObjectId to
		''' Severity.
		''' </summary>
		dsTDFieldObjectId = 1
		dsTDFieldEventDescription = 2
		dsTDFieldZone1 = 3
		dsTDFieldZone2 = 4
		dsTDFieldCameras = 5
		dsTDFieldSeverity = 6
	End Enum

	Enum dsErrorTypes
		''' <summary>
		''' The values 2, 1 and 0 match the severity codes that GetUnclearedMessages and
		''' HasSystemMessages send when a level is requested.
		''' </summary>
		dsINFORMATIONAL = 0
		dsWARNING = 1
		dsCRITICAL = 2
	End Enum

	Private miSystemID As Short
	Private msNetworkName As String
	Private mbAutoconnect As Boolean
	Private msTCPIPAddress As String
	Private miRefreshInterval As Short
	Private msUserID As String
	''' <summary>
	''' Holds either the password given to a constructor or the token that sp_WindowsAuthLogin
	''' returns under Windows authentication.
	''' </summary>
	Private msPassword As String
	''' <summary>
	''' Token expiry text from sp_WindowsAuthLogin, exposed unparsed through ExpirationTime.
	''' </summary>
	Private msExpireTime As String
	''' <summary>
	''' Trusted-connection flag behind UseTrustedConnection; each child collection receives it
	''' through SetConnectionTrusted when it is created.
	''' </summary>
	Private msTrustedConnection As Boolean

	''' <summary>
	''' Role memberships cached by MemberDbRoles; an empty collection is loaded again on every
	''' access.
	''' </summary>
	Private _MemberDbRoles As dsUserRightDbRoles

	Public ReadOnly Property GetUserName() As String
		Get
			' Returns the local field even while a server file is attached, unlike the UserID
			' property, which prefers the file entry.
			GetUserName = msUserID
		End Get
	End Property
	Public ReadOnly Property ExpirationTime() As String
		Get
			ExpirationTime = msExpireTime
		End Get
	End Property

	Public ReadOnly Property InSolleVanFile() As Boolean
		Get
			' Attached means ServersFile has handed over a server file reference; the constructors
			' that take a system name set it to Nothing.
			If mobjSFile Is Nothing Then
				InSolleVanFile = False
			Else
				InSolleVanFile = True
			End If
		End Get
	End Property

	Public Function MixedAnalogMPEG4Other() As Boolean

		' True when at least one active camera uses analog MPEG4 and the system also has any IP
		' camera or any IVEX or Wavelet active camera. Example: two analog MPEG4 cameras, no IP
		' cameras and one Wavelet camera give a sum of 1, so the result is True.
		Dim objComputers As dsComputers

		objComputers = Me.Computers

		objComputers = Nothing

		MixedAnalogMPEG4Other = False
		If CountAnalogMPEG4Cameras() > 0 Then
			Dim shCount As Short = 0
			shCount = CShort(IPCameras.Count)
			shCount = CShort(shCount + CountIVEXCameras())
			shCount = CShort(shCount + CountWaveletCameras())
			MixedAnalogMPEG4Other = (shCount > 0)
		End If

	End Function

	Public Function UpdatePasswordIfNecessary() As Boolean

		' Runs sp_WindowsAuthLogin again and overwrites the cached user name, token and expiry
		' with the values from the last row returned. A DBNull column becomes an empty string
		' here, whereas StartSession keeps the old value in that case.
		Dim token As String
		Dim expires As String

		Using cmd As System.Data.SqlClient.SqlCommand = mobjMyConnection.CreateSqlCommand

			cmd.CommandText = "sp_WindowsAuthLogin"
			cmd.CommandType = CommandType.StoredProcedure
			Using ds As System.Data.DataSet = mobjMyConnection.GetDataSet(cmd, False)

				If ds.Tables.Count > 0 Then
					Dim dr As System.Data.DataRow
					For Each dr In ds.Tables(0).Rows
						msUserID = dr("Username").ToString
						msPassword = dr("Token").ToString
						msExpireTime = dr("TokenExpires").ToString
					Next
				End If

			End Using

		End Using

	End Function

	''' <summary>
	''' Counts active cameras with the ctAnalogMpeg4 compression type; reading ActiveCameras may
	''' load the list first.
	''' </summary>
	Public Function CountAnalogMPEG4Cameras() As Short
		CountAnalogMPEG4Cameras = Me.ActiveCameras.NumCamerasForCompressionType(ctNames.ctAnalogMpeg4)
	End Function

	''' <summary>
	''' Counts IP cameras that report the ctAnalogMpeg4 compression type; reading IPCameras may
	''' trigger a throttled reload.
	''' </summary>
	Public Function CountIPMPEG4Cameras() As Short
		CountIPMPEG4Cameras = Me.IPCameras.NumCamerasForCompressionType(ctNames.ctAnalogMpeg4)
	End Function

	Public Function CountIVEXCameras() As Short
		CountIVEXCameras = Me.ActiveCameras.NumCamerasForCompressionType(ctNames.ctIVEX)
	End Function

	Public Function CountWaveletCameras() As Short
		CountWaveletCameras = Me.ActiveCameras.NumCamerasForCompressionType(ctNames.ctWavelet)
	End Function

	Public Function CountMJPEGCameras() As Short
		' Adds the MJPEG cameras in the active camera list to those in the IP camera list.
		Dim shCount As Short
		shCount = Me.ActiveCameras.NumCamerasForCompressionType(ctNames.ctMJpeg)
		shCount = shCount + Me.IPCameras.NumCamerasForCompressionType(ctNames.ctMJpeg)
		CountMJPEGCameras = shCount
	End Function

	Public Sub RefreshIPCameras()
		' Does nothing before the IP camera list exists. Otherwise it stamps the check time before
		' loading, so InitIPCameras will not reload again within the next 20 seconds.
		If Not mobjIPCameras Is Nothing Then
			mdteLastIPCheck = Now
			mobjIPCameras.GetData()
		End If
	End Sub

	Public Sub ProcessCoviCameras()

		On Error GoTo ProcessCoviCamerasErr

		Dim oActiveCams As dsActiveCameras
		With Me.DatabaseInfo
			If .DatabaseVersionCheck("3.0.0.1") Then
				oActiveCams = Me.ActiveCameras
				If Not oActiveCams Is Nothing Then
					If oActiveCams.Count > 0 Then
						oActiveCams = Nothing
						Call ProcessCoviCamerasDetails()
					End If
					oActiveCams = Nothing
				End If
			End If
		End With

ProcessCoviCamerasErrCont:
		oActiveCams = Nothing
		Exit Sub

ProcessCoviCamerasErr:
		Err.Raise(Err.Number, Err.Source & "->dsSystem.ProcessCoviCameras", Err.Description)
		Resume ProcessCoviCamerasErrCont

	End Sub

	Private Sub ProcessCoviCamerasDetails()

		' Marks each active camera listed by CoviCameras as a Covi camera, but only if it is a PTZ
		' camera; cameras that are not in the result keep the flag they already have. It uses the
		' mobjActiveCameras field directly, so the list must already be loaded, as it is when
		' InitActiveCameras calls this.
		On Error GoTo ProcessCoviCamerasDetailsErr

		Dim oActiveCam As dsActiveCamera
		If mobjActiveCameras.Count > 0 Then
			Dim oDs As System.Data.DataSet = CoviCameras()
			If Not oDs Is Nothing Then
				If oDs.Tables.Count > 0 Then
					Dim oRow As System.Data.DataRow
					For Each oRow In oDs.Tables(0).Rows
						' CameraID is read as text, converted to an integer and used as the key
						' into the active camera collection; a Nothing result is skipped.
						oActiveCam = mobjActiveCameras(Convert.ToInt32(oRow("CameraID").ToString()))
						If Not oActiveCam Is Nothing Then
							If oActiveCam.PTZCamera Then
								oActiveCam.CoviCamera = True
							End If
							oActiveCam = Nothing
						End If
					Next
					oDs.Dispose()
					oDs = Nothing
				End If
			End If
		End If

ProcessCoviCamerasDetailsErrCont:
		oActiveCam = Nothing
		Exit Sub

ProcessCoviCamerasDetailsErr:
		Err.Raise(Err.Number, Err.Source & "->dsSystem.ProcessCoviCameras", Err.Description)
		Resume ProcessCoviCamerasDetailsErrCont

	End Sub

	Public Function CoviCameras() As System.Data.DataSet

		Dim oDs As System.Data.DataSet = Nothing
		Dim sSql As String

		On Error GoTo CoviCamerasErr

		With Me.DatabaseInfo
			Dim bNewProc As Boolean
			If .DatabaseVersionCheck("3.0.0.1") Then
				If ConnectionInfoValid() Then
					bNewProc = False
					' First asks the server whether sp_GetCoviCams exists, as a one-row Value
					' column holding 1 or 0, so databases without that procedure can still be
					' answered.
					sSql = "if exists (select * from dbo.sysobjects where id = object_id(N'[dbo].[sp_GetCoviCams]') and OBJECTPROPERTY(id, N'IsProcedure') = 1)"
					sSql = sSql & "   Select 1 Value "
					sSql = sSql & "   else select 0 Value "
					With mobjMyConnection
						oDs = .GetDataSetFromSQL(sSql, False)
						If oDs.Tables.Count > 0 Then
							If oDs.Tables(0).Rows.Count > 0 Then
								If oDs.Tables(0).Rows(0)("Value").ToString = "1" Then
									bNewProc = True
								End If
							End If
						End If
						oDs.Dispose()
						oDs = Nothing
						If bNewProc Then
							sSql = "sp_GetCoviCams"
							oDs = .GetDataSetFromSQL(sSql, False)
						Else
							' Fallback query: the camera IDs whose PTZ serial input device has
							' PTZTypeId 18, joined through SerialInputDevice.
							sSql = "select CameraAssignment.CameraId "
							sSql = sSql & " From CameraAssignment "
							sSql = sSql & " , SerialInputDevice "
							sSql = sSql & " Where ptzserialinputdeviceid = SerialInputDevice.SerialId "
							sSql = sSql & " and PTZTypeId = 18 "
							oDs = .GetDataSetFromSQL(sSql, False)
						End If
					End With
				End If
			End If
		End With

CoviCamerasErrCont:
		CoviCameras = oDs

		Exit Function

CoviCamerasErr:
		Err.Raise(Err.Number, Err.Source & "->dsSystem.CoviCameras", Err.Description)
		Resume CoviCamerasErrCont

	End Function

	Private Sub ActiveAlertGetPrePost()

		' Reads pre- and post-alarm seconds from sp_GetSoftAlarmPrePost. Any failure, a missing
		' recordset or invalid connection details set both values to 5 and leave the read flag
		' False, so the next request tries again.
		On Error GoTo GetPrePostErr

		Dim sSql As String
		Dim recActiveAlert As ADODB.Recordset

		If ConnectionInfoValid() Then
			sSql = "sp_GetSoftAlarmPrePost"
			recActiveAlert = mobjMyConnection.GetRecordsetFromSQL(sSql, False)
			If recActiveAlert Is Nothing Then
				miActiveAlertPreAlarm = 5
				miActiveAlertPostAlarm = 5
				mbActiveAlertPrePostRead = False
			Else
				' With several rows the last row wins. With no rows the previous values stay, and
				' the flag is still set True.
				Do While Not recActiveAlert.EOF
					miActiveAlertPreAlarm = CShort(recActiveAlert.Fields("PreAlarmSeconds").Value)
					miActiveAlertPostAlarm = CShort(recActiveAlert.Fields("PostAlarmSeconds").Value)
					recActiveAlert.MoveNext()
				Loop
				mbActiveAlertPrePostRead = True
				recActiveAlert.Close()
				recActiveAlert = Nothing
			End If
		Else
			miActiveAlertPreAlarm = 5
			miActiveAlertPostAlarm = 5
			mbActiveAlertPrePostRead = False
		End If

		Exit Sub

GetPrePostErr:
		' Errors are logged and swallowed here rather than raised, so both getters always return a
		' value.
		DebugMessage("Error in dsSystem.ActiveAlertGetPrePost " & Err.Description)
		If Not recActiveAlert Is Nothing Then recActiveAlert.Close()
		recActiveAlert = Nothing
		miActiveAlertPostAlarm = 5
		miActiveAlertPreAlarm = 5
		mbActiveAlertPrePostRead = False

	End Sub

	''' <summary>
	''' Loads both values on first use and again after ResetSystem or a failed read.
	''' </summary>
	Public Function ActiveAlertPostAlarmSeconds() As Short
		If Not mbActiveAlertPrePostRead Then Call ActiveAlertGetPrePost()
		ActiveAlertPostAlarmSeconds = miActiveAlertPostAlarm
	End Function

	Public Function ActiveAlertPreAlarmSeconds() As Short
		If Not mbActiveAlertPrePostRead Then Call ActiveAlertGetPrePost()
		ActiveAlertPreAlarmSeconds = miActiveAlertPreAlarm
	End Function

	Private Sub GetActiveAlertNotifyDateGMT()

		' Reads the notify date as text from a per-system registry value under
		' HKEY_LOCAL_MACHINE\SOFTWARE whose key path includes SystemName, so renaming the system
		' points at a different key.
		Dim oShared As zcAsiSharedBase
		Dim oVal As Object
		oShared = New zcAsiSharedBase
		With oShared
			oVal = .GetSysParm("\HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY\" & SystemName & "\", "ActiveAlertNotifyDateGMT", "")
		End With
		' DBNull or a value that is not a date sends the fallback through the property setter,
		' which stores it only if it is on or after 1/1/2004. A valid date goes straight into the
		' field without that check.
		If IsDBNull(oVal) Then
			ActiveAlertNotifyDateGMT = mdteDefActiveAlertNotifyGMT
		ElseIf IsDate(oVal) Then
			mdteActiveAlertNotifyGMT = CDate(oVal)
		Else
			ActiveAlertNotifyDateGMT = mdteDefActiveAlertNotifyGMT
		End If
		oShared = Nothing
		' Marked as read even when the registry held nothing usable, so the registry is not read
		' again until ResetSystem.
		mbActiveAlertDateGMTSet = True

	End Sub

	Public Property ActiveAlertNotifyDateGMT() As Date
		Get
			' A stored date before 1/1/2004 is treated as unset: the getter tries to save the
			' fallback date and returns the fallback. Example: a registry value of 5/1/2003 yields
			' mdteDefActiveAlertNotifyGMT.
			If Not mbActiveAlertDateGMTSet Then Call GetActiveAlertNotifyDateGMT()
			If mdteActiveAlertNotifyGMT < CDate("1/1/2004") Then
				Me.ActiveAlertNotifyDateGMT = mdteDefActiveAlertNotifyGMT
				ActiveAlertNotifyDateGMT = mdteDefActiveAlertNotifyGMT
			Else
				ActiveAlertNotifyDateGMT = mdteActiveAlertNotifyGMT
			End If
		End Get
		Set(ByVal value As Date)
			Dim oReg As zcAsiRegistry
			' Dates before 1/1/2000 are ignored at once. Dates from 1/1/2000 up to but not
			' including 1/1/2004 also change nothing because of the next check. Only later dates
			' update both the field and the registry.
			If value < CDate("1/1/2000") Then Exit Property
			If value >= CDate("1/1/2004") Then
				mdteActiveAlertNotifyGMT = value
				oReg = New zcAsiRegistry
				With oReg
					' The date is written with CStr, so it is saved in the current culture's date
					' format, the same format IsDate and CDate expect when it is read back.
					.SetRegistryValue("HKEY_LOCAL_MACHINE", "SOFTWARE\BririFen, Inc.\DigitalSENTRY\" & SystemName & "\", "ActiveAlertNotifyDateGMT", CStr(mdteActiveAlertNotifyGMT), "string")
				End With
				oReg = Nothing
			End If

		End Set
	End Property

	Public Property DefaultWaveletImageSize() As Integer
		Get
			' Both size getters share one lazy read. The setters do not mark the sizes as read, so
			' if no get has happened yet, the next get reloads both sizes from the table or resets
			' them to the defaults.
			If Not mbDefaultImageSizeSet Then Call ReadDefaultImageSize()
			DefaultWaveletImageSize = mlWaveletDefaultImageSize
		End Get
		Set(ByVal value As Integer)

			On Error GoTo WaveletSizeErr

			' The local value changes even when the connection details are invalid and nothing
			' reaches the database.
			mlWaveletDefaultImageSize = value
			If ConnectionInfoValid() Then
				' Stores the value as text in the TableDefaults row for CameraAssignment and
				' WaveletDefaultSize. Because it is an Integer, the concatenated text holds only
				' digits and an optional minus sign.
				Dim sSql As String = "sp_TableDefaults_InsertUpdate 'CameraAssignment', 'WaveletDefaultSize', '" & CStr(mlWaveletDefaultImageSize) & "'"
				mobjMyConnection.ExecSQLFull(sSql, False)
			End If

			Exit Property

WaveletSizeErr:
			Err.Raise(Err.Number, Err.Source & "->solleVan.DefaultWaveletImageSize", Err.Description)
		End Set
	End Property

	Public Property DefaultIPEGImageSize() As Integer
		Get
			If Not mbDefaultImageSizeSet Then Call ReadDefaultImageSize()
			DefaultIPEGImageSize = mlIPEGDefaultImageSize
		End Get
		Set(ByVal value As Integer)

			On Error GoTo IPEGSizeErr

			' Same pattern as DefaultWaveletImageSize, using the IPEGDefaultSize row.
			mlIPEGDefaultImageSize = value
			If ConnectionInfoValid() Then
				Dim sSql As String = "sp_TableDefaults_InsertUpdate 'CameraAssignment', 'IPEGDefaultSize', '" & CStr(mlIPEGDefaultImageSize) & "'"
				mobjMyConnection.ExecSQLFull(sSql, False)
			End If

			Exit Property

IPEGSizeErr:
			Err.Raise(Err.Number, Err.Source & "->solleVan.DefaultIPEGImageSize", Err.Description)

		End Set
	End Property

	Public ReadOnly Property ContinuousHoursToKeep() As Short
		Get

			' Returns the hours of continuous video to keep, from sp_GetContinuousHours, with the
			' last numeric row winning. It returns 0 when the connection details are invalid, the
			' database is older than 2.0.0 or no numeric value comes back.
			On Error GoTo ContinuousHoursErr

			Dim shVal As Short = 0
			Dim recContinuous As ADODB.Recordset

			If ConnectionInfoValid() Then

				With Me.DatabaseInfo
					Dim sSql As String
					If .DatabaseVersionCheck("2.0.0") Then
						sSql = "sp_GetContinuousHours"
						recContinuous = mobjMyConnection.GetRecordsetFromSQL(sSql, False)
						If Not recContinuous Is Nothing Then
							Do While Not recContinuous.EOF
								If IsNumeric(recContinuous.Fields("HoursToKeep").Value) Then shVal = CShort(recContinuous.Fields("HoursToKeep").Value)
								recContinuous.MoveNext()
							Loop
							recContinuous.Close()
							recContinuous = Nothing
						End If
					End If
				End With

			End If
ErrCont:
			ContinuousHoursToKeep = shVal

			Exit Property

ContinuousHoursErr:
			If Not recContinuous Is Nothing Then
				recContinuous.Close()
				recContinuous = Nothing
			End If
			Err.Raise(Err.Number, Err.Source & "dsSystem.ContinuousHoursToKeep", Err.Description)
			Resume ErrCont

		End Get
	End Property

	Public Property ContinuousPercent() As Short
		Get
			' On Error Resume Next makes any read failure return 0 instead of raising; the last
			' numeric ContinuousPercent row wins.
			Dim shVal As Short = 0

			On Error Resume Next
			If ConnectionInfoValid() Then

				With Me.DatabaseInfo

					Dim sSql As String
					Dim recContinuous As ADODB.Recordset
					If .DatabaseVersionCheck("2.0.0") Then
						sSql = "sp_GetContinuousPercentDefault"
						recContinuous = mobjMyConnection.GetRecordsetFromSQL(sSql, False)
						If Not recContinuous Is Nothing Then
							Do While Not recContinuous.EOF
								If IsNumeric(recContinuous.Fields("ContinuousPercent").Value) Then shVal = CShort(recContinuous.Fields("ContinuousPercent").Value)
								recContinuous.MoveNext()
							Loop
							recContinuous.Close()
							recContinuous = Nothing
						End If
					End If

				End With

			End If
			ContinuousPercent = shVal
		End Get
		Set(ByVal Value As Short)
			' The setter runs sp_ForceAdjustContinuous first, with no arguments, and then gives
			' the value to every computer. Only computers whose Changed flag is set afterwards are
			' saved.
			Dim objComputer As dsComputer = Nothing

			On Error GoTo SetContinuousPercentErr
			With Me.DatabaseInfo
				Dim sSql As String
				If .DatabaseVersionCheck("2.0.0") Then
					If ConnectionInfoValid() Then
						sSql = "sp_ForceAdjustContinuous"
						Call mobjMyConnection.ExecSQLFull(sSql, False)
					End If
				End If
			End With
			' Computers may be loaded from the database here on first use. The loop runs even when
			' the database is older than 2.0.0 or the connection details are invalid.
			For Each objComputer In Me.Computers
				objComputer.ContinuousPercent = Value
				If objComputer.Changed Then objComputer.SaveData(False)
			Next objComputer

			Exit Property
SetContinuousPercentErr:
			Err.Raise(Err.Number, Err.Source & "->dsSystem.ContinuousPercent", Err.Description)
			If Not objComputer Is Nothing Then objComputer = Nothing
		End Set
	End Property

	Public Property StorageAlarmHours() As Integer
		Get
			' All storage values are fetched together by GetStorageOptions.
			If Not mbStorageOptions Then Call GetStorageOptions()
			StorageAlarmHours = mlStorageAlarmHours
		End Get
		Set(ByVal Value As Integer)

			On Error GoTo SetStorageAlarmErr
			' Comparing with the property rather than the field forces a storage read first, so
			' the new value is compared with the value from the database. Example: a database
			' value of 48 and a new value of 48 leave everything untouched.
			If Value <> StorageAlarmHours Then
				' The field keeps the new value even when nothing is written because the system is
				' disconnected or the write fails.
				mlStorageAlarmHours = Value
				If IsConnected Then
					With Me.DatabaseInfo
						Dim sSql As String
						If .DatabaseVersionCheck("2.0.0") Then
							If ConnectionInfoValid() Then
								sSql = "sp_UpdateStorageAlarmHours @p0, @p1"
								With mobjMyConnection
									' Sends the hours as text together with this machine's IP
									' address. A False result means no dataset came back, and the
									' connection's stored error details are raised.
									If Not ExecSqlWithParams(sSql, CStr(mlStorageAlarmHours), mobjMyEnvironment.IPAddress) Then
										Err.Raise(.ErrorNumber, .ErrorSource, .ErrorDescription)
									End If
								End With
							End If
						End If
					End With
				End If
			End If

			Exit Property

SetStorageAlarmErr:
			Err.Raise(Err.Number, Err.Source & "->StorageAlarmHours", Err.Description)
		End Set
	End Property

	Public Property UseTrustedConnection() As Boolean
		Get
			UseTrustedConnection = msTrustedConnection
		End Get
		Set(ByVal Value As Boolean)
			msTrustedConnection = Value
		End Set
	End Property

	Public ReadOnly Property StorageForceDelete() As Boolean
		Get
			If Not mbStorageOptions Then Call GetStorageOptions()
			' Force delete counts as enabled for any positive hour value; 0 or a negative value
			' means it is off.
			StorageForceDelete = (mlForceDeleteHours > 0)
		End Get
	End Property

	Public ReadOnly Property StorageForceDeleteHours() As Integer
		Get
			If Not mbStorageOptions Then Call GetStorageOptions()
			StorageForceDeleteHours = mlForceDeleteHours
		End Get
	End Property

	Public ReadOnly Property StorageOption1Hours() As Integer
		Get
			If Not mbStorageOptions Then Call GetStorageOptions()
			StorageOption1Hours = mlStorageOption1Hours
		End Get
	End Property

	Public ReadOnly Property StorageOption2Hours() As Integer
		Get
			If Not mbStorageOptions Then Call GetStorageOptions()
			StorageOption2Hours = mlStorageOption2Hours
		End Get
	End Property

	Public ReadOnly Property StorageWarningHours() As Integer
		Get
			If Not mbStorageOptions Then Call GetStorageOptions()
			StorageWarningHours = mlStorageWarningHours
		End Get
	End Property

	Public ReadOnly Property ServerTimeGMT() As String
		Get

			' Returns the server's UTC time as text. With valid connection details it selects
			' getutcdate() and keeps the last row. Otherwise it calls master.dbo.xp_DSGetUTCTime
			' through an ADO command with an output date parameter.
			Dim mobjAdoCommand As ADODB.Command
			Dim recAdo As ADODB.Recordset
			Dim sReturn As String
			Dim RetVal As String

			sReturn = ""
			RetVal = ""
			mobjAdoCommand = Nothing
			recAdo = Nothing

			On Error GoTo GetServerTimeGMTErr
			If ConnectionInfoValid() Then
				With Me.DatabaseInfo
					If .DatabaseVersionCheck("2.0.0") Then
						Using cmd As System.Data.SqlClient.SqlCommand = mobjMyConnection.CreateSqlCommand
							cmd.CommandText = "select getutcdate() utctime"
							cmd.CommandType = CommandType.Text
							Using ds As System.Data.DataSet = mobjMyConnection.GetDataSet(cmd, False)
								If ds.Tables.Count > 0 Then
									Dim dr As System.Data.DataRow
									For Each dr In ds.Tables(0).Rows
										' ToString formats the date in the current culture, so any
										' caller that parses the result must use the same culture.
										RetVal = dr("utctime").ToString()
									Next
								End If
							End Using
						End Using
					End If
				End With
			Else
				mobjAdoCommand = New ADODB.Command
				With mobjAdoCommand
					.CommandText = "master.dbo.xp_DSGetUTCTime"
					.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
					Call mobjMyConnection.AddParamToCommand(mobjAdoCommand, "RETURN_VALUE", ADODB.DataTypeEnum.adDate, ADODB.ParameterDirectionEnum.adParamOutput, 0, Nothing)
					RetVal = CStr(mobjMyConnection.ExecCommand(mobjAdoCommand, False))
				End With
			End If

ErrCont:

			If Not recAdo Is Nothing Then
				recAdo.Close()
				recAdo = Nothing
			End If

			ServerTimeGMT = RetVal

			Exit Property

GetServerTimeGMTErr:
			' The error raised here is built from the connection's stored error details, not from
			' Err.
			RetVal = "ERROR"
			If Not recAdo Is Nothing Then recAdo.Close()
			Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource & "->dsSystem.ServerTimeGMT", mobjMyConnection.ErrorDescription)
			Resume ErrCont

		End Get
	End Property

	Public ReadOnly Property DigitalInputDeviceTypes() As dsDigitalInputDeviceTypes
		Get
			' Created and loaded on first use, and loaded again whenever the list is empty. Unlike
			' most collections here, it is not given the credentials, and ResetSystem does not
			' release it.
			If mobjDigitalInputDeviceTypes Is Nothing Then
				mobjDigitalInputDeviceTypes = New dsDigitalInputDeviceTypes
				mobjDigitalInputDeviceTypes.System_Renamed = Me
				mobjDigitalInputDeviceTypes.GetData()
			Else
				If mobjDigitalInputDeviceTypes.Count = 0 Then mobjDigitalInputDeviceTypes.GetData()
			End If
			DigitalInputDeviceTypes = mobjDigitalInputDeviceTypes
		End Get
	End Property

	Public Property Environment() As dsEnvironment
		Get
			' The environment supplies the IP address and computer name that many stored procedure
			' calls send, so it must be set before those calls run.
			Environment = mobjMyEnvironment
		End Get
		Set(ByVal Value As dsEnvironment)
			mobjMyEnvironment = Value
		End Set
	End Property

	Public ReadOnly Property DatabaseInfo() As dsDatabaseInfo
		Get
			' Created once with the current credentials and a back-reference. ResetSystem calls
			' PrepareDestroy on it and drops it, so the next access builds a new one with the
			' credentials in force at that time.
			If mobjDatabaseInfo Is Nothing Then

				mobjDatabaseInfo = New dsDatabaseInfo

				With mobjDatabaseInfo
					.SetConnectionTrusted(UseTrustedConnection)
					With .ConnectionInfo
						.UserName = UserID
						.Password = Password
						.ServerIP = TCPIPAddress
					End With
					.System_Renamed = Me
				End With


			End If
			DatabaseInfo = mobjDatabaseInfo
		End Get
	End Property

	Public ReadOnly Property StorageLocations() As dsStorageLocations
		Get
			' Same lazy pattern as the other collection getters: create on first use, and call the
			' Init method again whenever the collection is empty, so a system with no storage
			' locations queries the database on every access.
			If mobjStorageLocations Is Nothing Then
				Call InitStorageLocations()
			Else
				If mobjStorageLocations.Count = 0 Then Call InitStorageLocations()
			End If
			StorageLocations = mobjStorageLocations
		End Get
	End Property

	Public ReadOnly Property EmailAccounts() As dsEmailAccounts
		Get
			' Lazy, and loaded again when empty, as with StorageLocations.
			If mobjEmailAccounts Is Nothing Then
				Call InitEmailAccounts()
			Else
				If mobjEmailAccounts.Count = 0 Then Call InitEmailAccounts()
			End If
			EmailAccounts = mobjEmailAccounts
		End Get
	End Property

	Public ReadOnly Property PTZPorts() As dsPTZPorts
		Get
			' Lazy, and loaded again when empty.
			If mobjPTZPorts Is Nothing Then
				Call InitPTZPorts()
			Else
				If mobjPTZPorts.Count = 0 Then Call InitPTZPorts()
			End If
			PTZPorts = mobjPTZPorts
		End Get
	End Property

	Public ReadOnly Property IPCameras() As dsIPCameras
		Get
			' Reloads requested through InitIPCameras are throttled to one every 20 seconds, so an
			' empty IP camera list does not query the database on every access.
			If mobjIPCameras Is Nothing Then
				Call InitIPCameras()
			Else
				If mobjIPCameras.Count = 0 Then Call InitIPCameras()
			End If
			IPCameras = mobjIPCameras
		End Get
	End Property

	Public ReadOnly Property CompressionTypes() As dsCompressionTypes
		Get
			' Unlike the other lists, compression types load only when the object is first
			' created; an empty list is not loaded again.
			If mobjCompressionTypes Is Nothing Then
				Call InitCompressionTypes()
			End If
			CompressionTypes = mobjCompressionTypes
		End Get
	End Property

	Public ReadOnly Property MPEG4BoardsActive() As Boolean
		Get
			' Becomes True at the first computer that reports MPEG4 boards active in its VAU;
			' reading Computers may query the database first.
			Dim bVal As Boolean = False
			Dim objComp As dsComputer
			For Each objComp In Me.Computers
				If objComp.MPEG4BoardsAcitveInVAU Then
					bVal = True
					Exit For
				End If
			Next objComp
MPEG4BoardsActiveErrCont:
			objComp = Nothing
			MPEG4BoardsActive = bVal
			Exit Property
			Resume MPEG4BoardsActiveErrCont
		End Get
	End Property

	Public ReadOnly Property MixedCompressionTypes() As Boolean
		Get

			Dim iCompTypeID As Integer
			On Error GoTo MixedCompressionErr
			' True when capturing devices across the computers use more than one compression type
			' ID. Only systems with more than one computer are examined, so a single computer
			' always gives False. An error returns whatever was found before it.
			Dim bVal As Boolean = False
			Dim bFirst As Boolean
			Dim objComp As dsComputer
			Dim objVid As dsVideoInputDevice
			If Computers.Count > 1 Then
				bFirst = True
				For Each objComp In Computers
					For Each objVid In objComp.VideoInputDevices
						If (objVid.UsedForCapture) Then
							' The first capturing device sets the reference type ID, and every
							' later one is compared with it. Example: IDs 3, 3 and 5 give True at
							' the third device.
							If bFirst Then
								iCompTypeID = objVid.CompressionType.CompressionTypeID
								bFirst = False
							Else
								If iCompTypeID <> objVid.CompressionType.CompressionTypeID Then
									bVal = True
								End If
							End If
						End If
					Next objVid
				Next objComp
			End If
MixedCompressionErrCont:
			objVid = Nothing
			objComp = Nothing
			MixedCompressionTypes = bVal
			Exit Property

MixedCompressionErr:
			Resume MixedCompressionErrCont

		End Get
	End Property

	Public ReadOnly Property COMPorts() As dsCOMPorts
		Get
			' Lazy, and loaded again when empty.
			If mobjCOMPorts Is Nothing Then
				Call InitCOMPorts()
			Else
				If mobjCOMPorts.Count = 0 Then Call InitCOMPorts()
			End If
			COMPorts = mobjCOMPorts
		End Get
	End Property

	Public ReadOnly Property EndOfLineChars() As dsEndOfLineChars
		Get
			If mobjEndOfLineChars Is Nothing Then
				Call InitEndOfLineChars()
			Else
				If mobjEndOfLineChars.Count = 0 Then Call InitEndOfLineChars()
			End If
			EndOfLineChars = mobjEndOfLineChars
		End Get
	End Property

	Public ReadOnly Property SerialCOMTypes() As dsSerialComTypes
		Get
			If mobjSerialComTypes Is Nothing Then
				Call InitSerialComTypes()
			Else
				If mobjSerialComTypes.Count = 0 Then Call InitSerialComTypes()
			End If
			SerialCOMTypes = mobjSerialComTypes
		End Get
	End Property

	Friend ReadOnly Property CameraInputs() As dsCameraInputs
		Get
			' Loaded through InitCameraInputs, which fetches summary data only.
			If mobjCameraInputs Is Nothing Then
				Call InitCameraInputs()
			Else
				If mobjCameraInputs.Count = 0 Then Call InitCameraInputs()
			End If
			CameraInputs = mobjCameraInputs
		End Get
	End Property

	Public ReadOnly Property VideoInputDeviceTypes() As dsVideoInputDeviceTypes
		Get
			If mobjVideoInputDeviceTypes Is Nothing Then
				Call InitVideoInputDeviceTypes()
			Else
				If mobjVideoInputDeviceTypes.Count = 0 Then Call InitVideoInputDeviceTypes()
			End If
			VideoInputDeviceTypes = mobjVideoInputDeviceTypes
		End Get
	End Property

	Public ReadOnly Property SerialInputs() As dsSerialInputs
		Get
			' Created and loaded once; an empty serial input list is not loaded again.
			' SerialInputsRemoveEmpty works only on an instance built here.
			If mobjSerialInputs Is Nothing Then
				mobjSerialInputs = New dsSerialInputs
				mobjSerialInputs.System_Renamed = Me
				With mobjSerialInputs
					.SetConnectionTrusted(UseTrustedConnection)
					With .ConnectionInfo
						.UserName = UserID
						.Password = Password
						.ServerIP = TCPIPAddress
					End With
					.GetData()
				End With
			End If
			SerialInputs = mobjSerialInputs
		End Get
	End Property

	Public ReadOnly Property DigitalInputPoints() As dsDigitalInputPoints
		Get
			' Created and loaded once; DigitalInputPointsReset drops it, so the next access loads
			' it again.
			If mobjDigitalInputPoints Is Nothing Then
				mobjDigitalInputPoints = New dsDigitalInputPoints
				mobjDigitalInputPoints.System_Renamed = Me
				With mobjDigitalInputPoints
					.SetConnectionTrusted(UseTrustedConnection)
					With .ConnectionInfo
						.UserName = UserID
						.Password = Password
						.ServerIP = TCPIPAddress
					End With
					.GetData()
				End With
			End If
			DigitalInputPoints = mobjDigitalInputPoints
		End Get
	End Property

	Public ReadOnly Property CameraGroups() As dsCameraGroups
		Get
			' Built once, with the active camera list attached before GetData; reading
			' ActiveCameras here may load that list first. ResetCameraGroups drops it, so the next
			' access rebuilds it.
			If mobjCameraGroups Is Nothing Then
				mobjCameraGroups = New dsCameraGroups
				mobjCameraGroups.SetConnectionTrusted(UseTrustedConnection)
				mobjCameraGroups.System_Renamed = Me
				With mobjCameraGroups.ConnectionInfo
					.UserName = UserID
					.Password = Password
					.ServerIP = TCPIPAddress
				End With
				mobjCameraGroups.ActiveCameras = ActiveCameras
				mobjCameraGroups.GetData()
			End If
			CameraGroups = mobjCameraGroups
		End Get
	End Property

	Public ReadOnly Property UserCameraAssignment() As dsUserCameraAssignment
		Get
			' The object is created once but never loaded here. On every access it is pointed
			' again at the current mobjActiveCameras field, which stays Nothing until the active
			' cameras have been loaded.
			If mobjUserCamAssignment Is Nothing Then
				mobjUserCamAssignment = New dsUserCameraAssignment
				mobjUserCamAssignment.System_Renamed = Me
				With mobjUserCamAssignment
					.SetConnectionTrusted(UseTrustedConnection)
					With .ConnectionInfo
						.UserName = UserID
						.Password = Password
						.ServerIP = TCPIPAddress
					End With
				End With
			End If
			mobjUserCamAssignment.ActiveCameras = mobjActiveCameras
			UserCameraAssignment = mobjUserCamAssignment
		End Get
	End Property

	Public ReadOnly Property UserRights() As dalteVia.dsUserRight
		Get
			' Looks up the rights entry keyed by this system's ID as text, so a rights collection
			' must already have been supplied by SetUserRights or by the constructor that takes
			' credentials.
			UserRights = mobjMyUserRights.Item(CStr(SystemID))
		End Get
	End Property

	Public ReadOnly Property ConfigurationParameters() As dsConfigParms
		Get
			' Lazy, and loaded again when empty; InitConfigParms also loads only when the list is
			' empty.
			If mobjConfigParms Is Nothing Then
				Call InitConfigParms()
			Else
				If mobjConfigParms.Count = 0 Then Call InitConfigParms()
			End If
			ConfigurationParameters = mobjConfigParms
		End Get
	End Property

	Public Property IsConnected() As Boolean
		Get
			IsConnected = mbIsConnected
		End Get
		Set(ByVal Value As Boolean)
			' Setting False also marks this system's entry in the rights collection through
			' SetToFalse; setting True has no other effect.
			mbIsConnected = Value
			If Not mbIsConnected Then
				If Not mobjMyUserRights Is Nothing Then mobjMyUserRights.SetToFalse(SystemID)
			End If
		End Set
	End Property

	Public ReadOnly Property ActiveAlertEmailAccounts() As dsActiveAlertEmailAccounts
		Get
			If mobjActiveAlertEmailAccounts Is Nothing Then
				Call InitActiveAlertEmailAccounts()
			End If
			If mobjActiveAlertEmailAccounts.Count = 0 Then
				Call InitActiveAlertEmailAccounts()
			End If
			ActiveAlertEmailAccounts = mobjActiveAlertEmailAccounts
		End Get
	End Property

	Public ReadOnly Property Zones() As dsZones
		Get
			' Active cameras are loaded first whenever they do not yet exist, before the zone
			' summary is read.
			If mobjActiveCameras Is Nothing Then Call InitActiveCameras()
			If mobjZones Is Nothing Then
				Call InitZones()
			Else
				If mobjZones.Count = 0 Then Call InitZones()
			End If
			Zones = mobjZones
		End Get
	End Property

	Public ReadOnly Property Computers() As dsComputers
		Get
			' Loading computers also loads active cameras, camera inputs and video input device
			' types, through InitComputers.
			If mobjComputers Is Nothing Then
				Call InitComputers()
			Else
				If mobjComputers.Count = 0 Then Call InitComputers()
			End If
			Computers = mobjComputers
		End Get
	End Property

	Public ReadOnly Property ActiveCameras() As dsActiveCameras
		Get
			' Loading goes through InitActiveCameras, which also flags Covi cameras when it builds
			' a new list.
			If mobjActiveCameras Is Nothing Then
				Call InitActiveCameras()
			Else
				If mobjActiveCameras.Count = 0 Then Call InitActiveCameras()
			End If
			ActiveCameras = mobjActiveCameras
		End Get
	End Property

	Public Property ConnectTemp() As Boolean
		Get
			ConnectTemp = mbConnectTemp
		End Get
		Set(ByVal Value As Boolean)
			mbConnectTemp = Value
		End Set
	End Property

	Friend Property SystemsCollection() As dsSystems
		Get
			' Set by the owning collection; the SystemName setter uses it to report renames.
			SystemsCollection = mobjSystemsCollection
		End Get
		Set(ByVal Value As dsSystems)
			mobjSystemsCollection = Value
		End Set
	End Property

	Public Property SystemName() As String
		Get
			SystemName = msSystemName
		End Get
		Set(ByVal Value As String)
			' While a server file is attached, a rename copies the old entry's settings, deletes
			' that entry and adds one under the new name. The entry must therefore be read before
			' msSystemName changes.
			Dim shRefresh As Short
			Dim sTemp As String
			Dim sUser As String
			Dim sPass As String
			Dim sTCP As String
			Dim sNet As String
			Dim bAuto As Boolean
			Dim sChanged As String
			If Value <> msSystemName Then
				sChanged = msSystemName
				If InSolleVanFile Then
					With mobjSFile(msSystemName)
						sTemp = .TCPIPAddress
						sNet = .NetworkName
						bAuto = .AutoConnect
						shRefresh = .RefreshInterval
						sUser = .UserId
						sPass = .Password
					End With
					mobjSFile.DeleteSystem(msSystemName)
					mobjSFile.AddSystem(Value, bAuto, sNet, shRefresh, sTemp, sUser, sPass)
				End If
				msSystemName = Value
				' The collection is given the old name after the field already holds the new one.
				If Not mobjSystemsCollection Is Nothing Then mobjSystemsCollection.ChangeSystemName(sChanged)
			End If
		End Set
	End Property

	Public Property SystemID() As Short
		Get
			' On Error Resume Next makes a missing file entry return 0 rather than raise.
			On Error Resume Next
			If InSolleVanFile Then
				' While a file is attached the ID comes from the file entry; the Friend setter
				' changes only the local field, which is read only when no file is attached.
				SystemID = mobjSFile(msSystemName).SystemID
			Else
				SystemID = miSystemID
			End If
		End Get
		Friend Set(ByVal value As Short)
			miSystemID = value
		End Set
	End Property

	Public Property NetworkName() As String
		Get
			' Reads from the file entry while attached. The setter compares against the local
			' field and writes both the file and the field.
			If InSolleVanFile Then
				NetworkName = mobjSFile(msSystemName).NetworkName
			Else
				NetworkName = msNetworkName
			End If
		End Get
		Set(ByVal Value As String)
			If Value <> msNetworkName Then
				If InSolleVanFile Then mobjSFile.NetworkName(msSystemName, Value)
				msNetworkName = Value
			End If
		End Set
	End Property

	Public Property AutoConnect() As Boolean
		Get
			If InSolleVanFile Then
				AutoConnect = mobjSFile(msSystemName).AutoConnect
			Else
				AutoConnect = mbAutoconnect
			End If
		End Get
		Set(ByVal Value As Boolean)
			' The file is written only when its own stored value also differs; the local field is
			' updated either way.
			If mbAutoconnect <> Value Then
				If InSolleVanFile Then
					If mobjSFile(msSystemName).AutoConnect <> Value Then mobjSFile.AutoConnect(msSystemName, Value)
				End If
				mbAutoconnect = Value
			End If
		End Set
	End Property

	Public Property TCPIPAddress() As String
		Get
			If InSolleVanFile Then
				TCPIPAddress = mobjSFile(msSystemName).TCPIPAddress
			Else
				TCPIPAddress = msTCPIPAddress
			End If
		End Get
		Set(ByVal Value As String)
			If msTCPIPAddress <> Value Then
				If InSolleVanFile Then mobjSFile.TCPIPAddress(msSystemName, Value)
				' Keeps the rights collection's connection details for this system in step with
				' the new address.
				If Not mobjMyUserRights Is Nothing Then mobjMyUserRights.ConnectionInfo(SystemID).ServerIP = Value
				msTCPIPAddress = Value
			End If
		End Set
	End Property

	Public Property RefreshInterval() As Short
		Get
			If InSolleVanFile Then
				RefreshInterval = mobjSFile(msSystemName).RefreshInterval
			Else
				RefreshInterval = miRefreshInterval
			End If
		End Get
		Set(ByVal Value As Short)
			If miRefreshInterval <> Value Then
				If InSolleVanFile Then
					If mobjSFile(msSystemName).RefreshInterval <> Value Then mobjSFile.RefreshInterval(msSystemName, Value)
				End If
				miRefreshInterval = Value
			End If
		End Set
	End Property

	Public Property UserID() As String
		Get
			If InSolleVanFile Then
				' The file entry wins while attached; DatabaseInfo and every Init method read
				' credentials through these properties.
				UserID = mobjSFile(msSystemName).UserId
			Else
				UserID = msUserID
			End If
		End Get
		Set(ByVal Value As String)
			If msUserID <> Value Then
				If InSolleVanFile Then mobjSFile.UserId(msSystemName, Value)
				' Keeps the rights collection's user name for this system in step with the new
				' value.
				If Not mobjMyUserRights Is Nothing Then mobjMyUserRights.ConnectionInfo(SystemID).UserName = Value
				msUserID = Value
			End If
		End Set
	End Property

	Public Property Password() As String
		Get
			If InSolleVanFile Then
				Password = mobjSFile(msSystemName).Password
			Else
				Password = msPassword
			End If
		End Get
		Set(ByVal Value As String)
			If Value <> msPassword Then
				If InSolleVanFile Then mobjSFile.Password(msSystemName, Value)
				' Keeps the rights collection's password for this system in step with the new
				' value.
				If Not mobjMyUserRights Is Nothing Then mobjMyUserRights.ConnectionInfo(SystemID).Password = Value
				msPassword = Value
			End If
		End Set
	End Property

	Friend ReadOnly Property ConnectionInfo() As clsMyConnection
		Get
			' Returns the shared connection that every query in this class uses.
			ConnectionInfo = mobjMyConnection
		End Get
	End Property

	Public Function ArrayHasBoundsLong(ByRef arrTest() As Integer) As Boolean
		' Public wrappers over the helper functions, so callers can test whether an array has
		' bounds.
		ArrayHasBoundsLong = ArrayHasBoundsTestLong(arrTest)
	End Function

	Public Function ArrayHasBounds(ByRef arrTest() As String) As Boolean
		ArrayHasBounds = ArrayHasBoundsTest(arrTest)
	End Function

	Public Sub TDDisconnect()
		On Error Resume Next
	End Sub

	Public Function TDConnectedToServer(ByVal TDHost As String) As Boolean
		Dim bVal As Boolean

		bVal = False
		TDConnectedToServer = bVal
	End Function

	Public Function ActiveEYEInstalled() As Boolean

		' Asks sp_ActiveEyeInstalled once, on databases 2.3.0 or newer, and caches the answer
		' until ResetSystem; any row whose Value is the number 1 makes it True. It uses the
		' mobjDatabaseInfo field, not the DatabaseInfo property, so the field must already exist
		' from an earlier DatabaseInfo access.
		Dim recAd As ADODB.Recordset

		On Error GoTo ActiveEyeSystemErr

		If Not mbActiveEYESet Then
			With mobjDatabaseInfo
				Dim sSql As String
				If .DatabaseVersionCheck("2.3.0") Then
					sSql = "sp_ActiveEyeInstalled"
					recAd = mobjMyConnection.GetRecordsetFromSQL(sSql, False)
					' The cache flag is set before rows are read, so even a failure while reading
					' leaves the flag set, and later calls return the cached value without asking
					' again.
					mbActiveEYESet = True
					mbActiveEYESystem = False
					If Not recAd Is Nothing Then
						While Not recAd.EOF
							If Not IsDBNull(recAd.Fields("Value").Value) Then
								If IsNumeric(recAd.Fields("Value").Value) Then
									If CShort(recAd.Fields("Value").Value) = 1 Then mbActiveEYESystem = True
								End If
							End If
							recAd.MoveNext()
						End While
					End If
					recAd.Close()
					recAd = Nothing
				Else
					' Older databases are recorded as not having it, without any query.
					mbActiveEYESet = True
					mbActiveEYESystem = False
				End If
			End With
		End If

		ActiveEYEInstalled = mbActiveEYESystem

		Exit Function

ActiveEyeSystemErr:
		Err.Raise(CStr(Err.Number) & Err.Source & "->solleVan.dsSystem.ActiveEyeSystem", Err.Description)
		If Not recAd Is Nothing Then recAd.Close()
		recAd = Nothing
		mbActiveEYESet = True
		mbActiveEYESystem = False
		ActiveEYEInstalled = mbActiveEYESystem

	End Function

	Friend Sub AudioServersUpdate(TCPIPAddress As String, NumTXBoards As Short, NumAudioBoards As Short)

		' Updates the board counts for a known server address, or adds a new entry with this
		' system's credentials. Nothing happens until GetAllAudioServers has built the collection.
		If Not mobjAudioChannelsSystem Is Nothing Then
			If mobjAudioChannelsSystem.TCPIPAddressExists(TCPIPAddress) Then
				mobjAudioChannelsSystem.GetByTCPIPAddress(TCPIPAddress).NumTXBoards = NumTXBoards
				mobjAudioChannelsSystem.GetByTCPIPAddress(TCPIPAddress).NumAudioBoards = NumAudioBoards
			Else
				mobjAudioChannelsSystem.Add(TCPIPAddress, UserID, Password, NumTXBoards, NumAudioBoards)
			End If
		End If

	End Sub

	Public Function GetAllAudioServers() As dsAudioChannelsSystem

		' Builds the audio server list once, from every computer's address and board counts.
		' ResetSystem drops it, so the next call rebuilds it from the current computers.
		Dim oComp As dsComputer
		If mobjAudioChannelsSystem Is Nothing Then
			mobjAudioChannelsSystem = New dsAudioChannelsSystem
			For Each oComp In Me.Computers
				mobjAudioChannelsSystem.Add(oComp.TCPIPAddress, UserID, Password, oComp.NumTX400Boards, oComp.NumAudioBoards)
			Next oComp
		End If
		GetAllAudioServers = mobjAudioChannelsSystem

		oComp = Nothing

	End Function

	Private Function TimeZoneStructSet() As Boolean
		' The cached zone data counts as fresh while fewer than 12 hour boundaries lie between
		' StructSet and now. Example: data stamped 12:00 stays fresh through 23:59 and goes stale
		' at midnight; a StructSet 24 hours back is always stale.
		TimeZoneStructSet = (DateDiff(Microsoft.VisualBasic.DateInterval.Hour, mMyTimeZoneInfo.StructSet, Now) < 12)
	End Function

	Public Function CameraName_CreateNew(ByVal CameraName As String) As dsCameraInfo

		' Asks sp_CheckNameInUse whether the name is taken, on databases 2.2.0 or newer. If it is
		' taken and a camera ID comes back, sp_GetNewCameraName supplies a new name together with
		' the address, port, board and input. The returned object stays empty when the name is
		' free, when the version is older, or when any of the five columns is DBNull.
		Dim iCameraId As Integer
		Dim objCameraInfo As dsCameraInfo
		Dim sSql As String
		Dim recAdo As ADODB.Recordset
		Dim oCmd As ADODB.Command
		Dim bCameraNameInUse As Boolean
		Dim bAllInfo As Boolean

		objCameraInfo = New dsCameraInfo

		bCameraNameInUse = False
		With Me.DatabaseInfo
			If .DatabaseVersionCheck("2.2.0") Then
				oCmd = New ADODB.Command
				With oCmd
					.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
					.CommandText = "sp_CheckNameInUse"
				End With
				AddStringParam(oCmd, "CameraName", CameraName, True)
				recAdo = mobjMyConnection.GetRecordset(oCmd, False)
				oCmd = Nothing
				If Not recAdo Is Nothing Then
					Do While Not recAdo.EOF
						' The last row decides. A row that reports the name in use but has no
						' CameraId is treated as not in use.
						If Not IsDBNull(recAdo.Fields("CameraNameInUse").Value) Then
							bCameraNameInUse = CBool(recAdo.Fields("CameraNameInUse").Value)
						End If
						If bCameraNameInUse Then
							If Not IsDBNull(recAdo.Fields("CameraId").Value) Then
								iCameraId = CInt(recAdo.Fields("CameraId").Value)
							Else
								bCameraNameInUse = False
							End If
						End If
						recAdo.MoveNext()
					Loop
					recAdo.Close()
					recAdo = Nothing
					If bCameraNameInUse Then
						sSql = "sp_GetNewCameraName " & CStr(iCameraId)
						recAdo = mobjMyConnection.GetRecordsetFromSQL(sSql, False)
						If Not recAdo Is Nothing Then
							bAllInfo = True
							Do While Not recAdo.EOF
								' bAllInfo is not reset for each row, so once a row has a DBNull
								' column, no later row fills the object.
								If IsDBNull(recAdo.Fields("TCPIPAddress").Value) Then bAllInfo = False
								If IsDBNull(recAdo.Fields("PortNumber").Value) Then bAllInfo = False
								If IsDBNull(recAdo.Fields("InputNumber").Value) Then bAllInfo = False
								If IsDBNull(recAdo.Fields("BoardNumber").Value) Then bAllInfo = False
								If IsDBNull(recAdo.Fields("NewCameraName").Value) Then bAllInfo = False
								If bAllInfo Then
									objCameraInfo.BoardNumber = CShort(recAdo.Fields("BoardNumber").Value)
									objCameraInfo.InputNumber = CShort(recAdo.Fields("InputNumber").Value)
									objCameraInfo.NewCameraName = Trim(CStr(recAdo.Fields("NewCameraName").Value))
									objCameraInfo.PortNumber = CInt(recAdo.Fields("PortNumber").Value)
									objCameraInfo.TCPIPAddress = Trim(CStr(recAdo.Fields("TCPIPAddress").Value))
								End If
								recAdo.MoveNext()
							Loop
							recAdo.Close()
							recAdo = Nothing
						End If
					End If
				End If
			End If
		End With
		CameraName_CreateNew = objCameraInfo
		objCameraInfo = Nothing

	End Function

	Public Function GetPTZToursForDSClient() As ADODB.Recordset

		On Error GoTo GetPTZToursForDSClientErr

		' Returns the raw recordset from sp_GetAllPTZTours, or Nothing when the connection details
		' are invalid.
		GetPTZToursForDSClient = GetRecordset("sp_GetAllPTZTours")
		Exit Function

GetPTZToursForDSClientErr:
		Err.Raise(Err.Number, Err.Source, Err.Description)

	End Function

	Public Function ServerName() As String

		' Returns the SQL Server instance name from @@SERVERNAME, or an empty string when the
		' connection details are invalid.
		Dim recAdo As ADODB.Recordset
		Dim sTmp As String

		On Error GoTo GetServerNameErr
		sTmp = ""
		If ConnectionInfoValid() Then
			Dim sSql As String
			sSql = "Select @@SERVERNAME sname"
			recAdo = mobjMyConnection.GetRecordsetFromSQL(sSql, False)
			If Not recAdo Is Nothing Then
				Do While Not recAdo.EOF
					sTmp = CStr(recAdo.Fields("sname").Value)
					recAdo.MoveNext()
				Loop
				recAdo.Close()
				recAdo = Nothing
			End If
		End If

GetServerErrOut:
		ServerName = sTmp

		Exit Function

GetServerNameErr:
		If Not recAdo Is Nothing Then recAdo.Close()
		recAdo = Nothing
		Err.Raise(Err.Number, Err.Source & "->dsSystem.ServerName", Err.Description)
	End Function

	Private Sub ReadDefaultImageSize()

		' Sets both sizes to their defaults and then replaces each with the value from its
		' TableDefaults row when that value is numeric, the last numeric row winning. The
		' connection is opened once for both queries and closed afterwards.
		Dim sSql As String
		Dim recDefImageSize As ADODB.Recordset

		On Error GoTo ReadDefaultImageSizeErr

		mlIPEGDefaultImageSize = 2
		mlWaveletDefaultImageSize = 30000
		If ConnectionInfoValid() Then
			sSql = "select value from tabledefaults where tablename = 'CameraAssignment' and fieldname = 'IPEGDefaultSize'"
			If mobjMyConnection.OpenConnection() Then
				recDefImageSize = mobjMyConnection.GetRecordsetFromSQL(sSql, True)
				If Not recDefImageSize Is Nothing Then
					Do While Not recDefImageSize.EOF
						If IsNumeric(recDefImageSize.Fields("value").Value) Then
							mlIPEGDefaultImageSize = CInt(recDefImageSize.Fields("value").Value)
						End If
						recDefImageSize.MoveNext()
					Loop
					recDefImageSize.Close()
					recDefImageSize = Nothing
				End If
				sSql = "select value from tabledefaults where tablename = 'CameraAssignment' and fieldname = 'WaveletDefaultSize'"
				recDefImageSize = mobjMyConnection.GetRecordsetFromSQL(sSql, True)
				If Not recDefImageSize Is Nothing Then
					Do While Not recDefImageSize.EOF
						If IsNumeric(recDefImageSize.Fields("value").Value) Then
							mlWaveletDefaultImageSize = CInt(recDefImageSize.Fields("value").Value)
						End If
						recDefImageSize.MoveNext()
					Loop
					recDefImageSize.Close()
					recDefImageSize = Nothing
				End If
				mobjMyConnection.CloseConnection()
			End If
		End If

		' Marked as read even when the connection details are invalid, so the defaults are kept
		' until ResetSystem.
		mbDefaultImageSizeSet = True

		Exit Sub

ReadDefaultImageSizeErr:
		If Not recDefImageSize Is Nothing Then
			recDefImageSize.Close()
			recDefImageSize = Nothing
		End If
		Err.Raise(Err.Number, Err.Source & "->solleVan.ReadDefaultImageSize", Err.Description)

	End Sub

	Public Sub PTZTourActive(ByVal CameraID As Integer, ByVal TourOn As Boolean)

		'this needs to be in complete agreement with the log code in dbTrigger.PTZTour_56

		On Error GoTo PTZTourActiveErr

		' For camera 12 with the tour on, this builds "sp_PTZTourActive 12, 1, @p0", with this
		' machine's IP address bound to @p0.
		Dim objAdo As ADODB.Command
		Dim sSql As String
		If ConnectionInfoValid() Then
			With Me.DatabaseInfo
				If .DatabaseVersionCheck("2.0.0") Then

					If TourOn Then
						sSql = "sp_PTZTourActive " & CStr(CameraID) & ", 1"
					Else
						sSql = "sp_PTZTourActive " & CStr(CameraID) & ", 0"
					End If
					sSql = sSql & ", @p0"
					ExecSqlWithParams(sSql, Me.Environment.IPAddress)
				End If
			End With
		End If

		Exit Sub

PTZTourActiveErr:
		Err.Raise(Err.Number, Err.Source & "->solleVan.PTZTourActive", Err.Description)

	End Sub

	Friend Sub SerialInputsRemoveEmpty()
		' Calls RemoveEmptyCOMPorts again and again until it returns False; does nothing if the
		' serial inputs were never loaded.
		If Not mobjSerialInputs Is Nothing Then
			Do While mobjSerialInputs.RemoveEmptyCOMPorts()
			Loop
		End If
	End Sub

	Private Sub LogManualRecord(ByVal RecordOn As Short, ByVal RecordDate As Date, ByVal CameraName As String)

		' Logs a manual recording start (1) or stop (0) through sp_LogManualRecording, with the
		' date as text and this machine's IP address; all errors are ignored.
		On Error Resume Next
		If ConnectionInfoValid() Then
			With mobjMyConnection
				Dim sSql As String
				sSql = "sp_LogManualRecording @p0, @p1, @p2, @p3"
				If ExecSqlWithParams(sSql, RecordOn, CStr(RecordDate), CameraName, Me.Environment.IPAddress) Then
				End If
			End With
		End If
	End Sub

	Public Sub ManualRecordLogStart(ByVal StartDate As Date, ByVal CameraName As String)
		Dim sVer As String
		' Logs only on databases 2.0.0 or newer.
		With Me.DatabaseInfo
			sVer = "2.0.0"
			If .DatabaseVersionCheck(sVer) Then
				LogManualRecord(1, StartDate, CameraName)
			End If
		End With
	End Sub

	Public Sub ManualRecordLogStop(ByVal EndDate As Date, ByVal CameraName As String)
		Dim sVer As String
		' Logs only on databases 2.0.0 or newer.
		With Me.DatabaseInfo
			sVer = "2.0.0"
			If .DatabaseVersionCheck(sVer) Then
				LogManualRecord(0, EndDate, CameraName)
			End If
		End With
	End Sub

	Private Sub GetStorageOptions()

		' Zeroes all storage fields, then fills them from sp_GetStorageOptions when connected, on
		' 2.0.0 or newer, with valid connection details; the last row wins. DBNull becomes 0, and
		' a value that is not numeric leaves the field at 0.
		Dim recStorage As ADODB.Recordset

		On Error GoTo GetStorageOptionsErr

		Dim sSql As String
		Dim sVal As String

		mlStorageOption1Hours = 0
		mlStorageOption2Hours = 0
		mlForceDeleteHours = 0
		mlStorageAlarmHours = 0
		mlStorageWarningHours = 0
		If IsConnected Then
			With Me.DatabaseInfo
				If .DatabaseVersionCheck("2.0.0") Then
					If ConnectionInfoValid() Then
						sSql = "sp_GetStorageOptions"
						recStorage = mobjMyConnection.GetRecordsetFromSQL(sSql, False)
						If Not recStorage Is Nothing Then
							Do While Not recStorage.EOF
								If IsDBNull(recStorage.Fields("StorageOption1").Value) Then
									sVal = "0"
								Else
									sVal = CStr(recStorage.Fields("StorageOption1").Value)
								End If
								If IsNumeric(sVal) Then
									mlStorageOption1Hours = CInt(sVal)
								End If
								If IsDBNull(recStorage.Fields("StorageOption2").Value) Then
									sVal = "0"
								Else
									sVal = CStr(recStorage.Fields("StorageOption2").Value)
								End If
								If IsNumeric(sVal) Then
									mlStorageOption2Hours = CInt(sVal)
								End If
								If IsDBNull(recStorage.Fields("ForceDeleteHours").Value) Then
									sVal = "0"
								Else
									sVal = CStr(recStorage.Fields("ForceDeleteHours").Value)
								End If
								If IsNumeric(sVal) Then
									mlForceDeleteHours = CInt(sVal)
								End If
								If IsDBNull(recStorage.Fields("StorageAlarmHours").Value) Then
									sVal = "0"
								Else
									sVal = CStr(recStorage.Fields("StorageAlarmHours").Value)
								End If
								If IsNumeric(sVal) Then
									mlStorageAlarmHours = CInt(sVal)
								End If
								' Warning hours exist only from database 2.0.1; on older databases
								' the field stays 0.
								With Me.DatabaseInfo
									If .DatabaseVersionCheck("2.0.1") Then
										If IsDBNull(recStorage.Fields("StorageWarningHours").Value) Then
											sVal = "0"
										Else
											sVal = CStr(recStorage.Fields("StorageWarningHours").Value)
										End If
										If IsNumeric(sVal) Then
											mlStorageWarningHours = CInt(sVal)
										End If
									End If
								End With
								' Only a row that was actually read marks the options as loaded.
								mbStorageOptions = True
								recStorage.MoveNext()
							Loop
						End If
					End If
				End If
			End With
		End If

ErrCont:

		If Not recStorage Is Nothing Then
			recStorage.Close()
			recStorage = Nothing
		End If

		Exit Sub

GetStorageOptionsErr:
		If Not recStorage Is Nothing Then recStorage.Close()
		Err.Raise(Err.Number, Err.Source & "->GetStorageOptions", Err.Description)
		Resume ErrCont
		Resume

	End Sub

	Public Sub StorageOptionsSetEx(ByVal StorageOption1Hours As Integer, ByVal StorageOption2Hours As Integer, ByVal ForceDeleteHours As Integer, ByVal StorageWarningHours As Integer)

		' On databases 2.0.1 or newer all four values go to sp_UpdateStorageOptions2 with this
		' machine's IP address. Older databases use StorageOptionsSet, which leaves out the
		' warning hours. The values are compared with the cached fields, which are not loaded
		' first, and the fields change even when the system is disconnected.
		On Error GoTo StorageOptionsSetErr

		With Me.DatabaseInfo
			If .DatabaseVersionCheck("2.0.1") Then
				If StorageOption1Hours <> mlStorageOption1Hours Or StorageOption2Hours <> mlStorageOption2Hours Or ForceDeleteHours <> mlForceDeleteHours Or mlStorageWarningHours <> StorageWarningHours Then
					mlStorageOption1Hours = StorageOption1Hours
					mlStorageOption2Hours = StorageOption2Hours
					mlForceDeleteHours = ForceDeleteHours
					mlStorageWarningHours = StorageWarningHours
					If IsConnected Then
						If ConnectionInfoValid Then
							Dim sSql As String
							sSql = "sp_UpdateStorageOptions2 @p0, @p1, @p2, @p3, @p4"
							With mobjMyConnection
								If Not ExecSqlWithParams(sSql, CStr(mlStorageOption1Hours), CStr(mlStorageOption2Hours), CStr(mlForceDeleteHours), CStr(mlStorageWarningHours), mobjMyEnvironment.IPAddress) Then
									Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource, mobjMyConnection.ErrorDescription)
								End If
							End With
						End If
					End If
				End If
			Else
				StorageOptionsSet(StorageOption1Hours, StorageOption2Hours, ForceDeleteHours)
			End If
		End With

		Exit Sub

StorageOptionsSetErr:
		Err.Raise(Err.Number, Err.Source & "->StorageOptionsSetEx", Err.Description)

	End Sub

	Public Sub StorageOptionsSet(ByVal StorageOption1Hours As Integer, ByVal StorageOption2Hours As Integer, ByVal ForceDeleteHours As Integer)

		' Updates the three storage values locally. When connected on 2.0.0 or newer with valid
		' connection details, it also sends them to sp_UpdateStorageOptions; a missing dataset
		' raises the connection's stored error.
		On Error GoTo StorageOptionsSetErr

		If StorageOption1Hours <> mlStorageOption1Hours Or StorageOption2Hours <> mlStorageOption2Hours Or ForceDeleteHours <> mlForceDeleteHours Then
			mlStorageOption1Hours = StorageOption1Hours
			mlStorageOption2Hours = StorageOption2Hours
			mlForceDeleteHours = ForceDeleteHours
			If IsConnected Then
				With Me.DatabaseInfo
					If .DatabaseVersionCheck("2.0.0") Then
						If ConnectionInfoValid() Then
							Dim sSql As String
							sSql = "sp_UpdateStorageOptions @p0, @p1, @p2, @p3"
							With mobjMyConnection
								If Not ExecSqlWithParams(sSql, CStr(mlStorageOption1Hours), CStr(mlStorageOption2Hours), CStr(mlForceDeleteHours), mobjMyEnvironment.IPAddress) Then
									Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource, mobjMyConnection.ErrorDescription)
								End If
							End With
						End If
					End If
				End With
			End If
		End If

		Exit Sub

StorageOptionsSetErr:
		Err.Raise(Err.Number, Err.Source & "->StorageOptionsSet", Err.Description)

	End Sub

	Public Function ConvertDateToSystemLocal(ByVal GMTDate As Date) As Date
		' Converts a GMT time to the server's local time by subtracting a bias in minutes: the
		' base Bias plus DSTBias inside the daylight period, or plus STBias outside it. Example:
		' Bias 300 and DSTBias -60 give 240, so 14:00 GMT inside daylight time becomes 10:00. When
		' both switch dates fall in 1970, only the base Bias applies.
		Dim shBias As Integer
		Dim iFactor As Integer

		shBias = 0
		' Reloads the zone data when it is stale. If the reload fails, the bias stays 0 and the
		' time is returned unchanged.
		If Not TimeZoneStructSet() Then GetSystemTimeZoneInfo()

		If TimeZoneStructSet() Then
			shBias = mMyTimeZoneInfo.Bias

			' The daylight period runs from DSTDateGMT up to but not including STDateGMT; an exact
			' match on either switch time selects that period's bias.
			If Year(mMyTimeZoneInfo.DSTDate) <> 1970 Or Year(mMyTimeZoneInfo.STDate) <> 1970 Then
				'I noticed that this doesn't take what I consider special conditions into account--
				'about a week out of every year the legal time and the
				'time I observe are off, and when this happens neither one of these conditions is hit
				'because of the switch and it is like we are in DST, in this code
				If DateDiff(DateInterval.Second, GMTDate, mMyTimeZoneInfo.DSTDateGMT) = 0 Then
					shBias = shBias + CInt(mMyTimeZoneInfo.DSTBias)
				ElseIf DateDiff(DateInterval.Second, GMTDate, mMyTimeZoneInfo.STDateGMT) = 0 Then
					shBias = shBias + CInt(mMyTimeZoneInfo.STBias)
				ElseIf GMTDate >= mMyTimeZoneInfo.DSTDateGMT And GMTDate < mMyTimeZoneInfo.STDateGMT Then
					shBias = shBias + CInt(mMyTimeZoneInfo.DSTBias)
				Else
					shBias = shBias + CInt(mMyTimeZoneInfo.STBias)
				End If
			End If
		End If

		iFactor = CInt(shBias) * -1

		ConvertDateToSystemLocal = DateAdd(Microsoft.VisualBasic.DateInterval.Minute, iFactor, GMTDate)

	End Function

	Public Function ConvertDateToSystemGMT(ByVal SystemLocalDate As Date) As Date

		' check to see if it is day light savings time, if so add the dst bias
		Dim shBias As Integer
		' Reverse of ConvertDateToSystemLocal. Example: with Bias 300 and DSTBias -60, 10:00 local
		' inside daylight time becomes 14:00 GMT.
		Dim iFactor As Integer

		shBias = 0
		If Not TimeZoneStructSet() Then GetSystemTimeZoneInfo()

		If TimeZoneStructSet() Then
			shBias = mMyTimeZoneInfo.Bias

			' Same period test as ConvertDateToSystemLocal, but against DSTDate and STDate, which
			' are local times.
			If Year(mMyTimeZoneInfo.DSTDate) <> 1970 Or Year(mMyTimeZoneInfo.STDate) <> 1970 Then
				'I noticed that this doesn't take what I consider special conditions into account--
				'about a week out of every year the legal time and the
				'time I observe are off, and when this happens neither one of these conditions is hit
				'because of the switch and it is like we are in DST, in this code
				If DateDiff(DateInterval.Second, SystemLocalDate, mMyTimeZoneInfo.DSTDate) = 0 Then
					shBias = shBias + CInt(mMyTimeZoneInfo.DSTBias)
				ElseIf DateDiff(DateInterval.Second, SystemLocalDate, mMyTimeZoneInfo.STDate) = 0 Then
					shBias = shBias + CInt(mMyTimeZoneInfo.STBias)
				ElseIf SystemLocalDate >= mMyTimeZoneInfo.DSTDate And SystemLocalDate < mMyTimeZoneInfo.STDate Then
					shBias = shBias + CInt(mMyTimeZoneInfo.DSTBias)
				Else
					shBias = shBias + CInt(mMyTimeZoneInfo.STBias)
				End If
			End If
		End If

		' Unlike the conversion to local time, the bias is added here, not subtracted.
		iFactor = CInt(shBias)

		ConvertDateToSystemGMT = DateAdd(Microsoft.VisualBasic.DateInterval.Minute, iFactor, SystemLocalDate)

	End Function

	Private Sub GetSystemTimeZoneInfo()

		' Loads the server's time zone from the output parameters of master.dbo.xp_DSGetTZInfo.
		' StructSet is first moved 24 hours back, so the data counts as stale unless every step
		' succeeds.
		Dim objAdo As ADODB.Command
		Dim bOK As Boolean

		On Error GoTo GetSystemTimeZoneInfoErr

		bOK = False
		mMyTimeZoneInfo.StructSet = DateAdd(Microsoft.VisualBasic.DateInterval.Hour, -24, Now)

		If ConnectionInfoValid() Then
			objAdo = New ADODB.Command
			With mobjMyConnection
				objAdo.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
				objAdo.CommandText = "master.dbo.xp_DSGetTZInfo"
				If .OpenConnection() Then
					' Declares the procedure's parameters in the order the call expects; the
					' values are read back by name after execution.
					Call .AddParamToCommand(objAdo, "tzStdName", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamOutput, 32, Nothing)
					Call .AddParamToCommand(objAdo, "tzDSTName", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamOutput, 32, Nothing)
					Call .AddParamToCommand(objAdo, "Bias", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInputOutput, 0, Nothing)
					Call .AddParamToCommand(objAdo, "StdBias", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInputOutput, 0, Nothing)
					Call .AddParamToCommand(objAdo, "DSTBias", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamOutput, 0, Nothing)
					Call .AddParamToCommand(objAdo, "CurDSTAdjustment", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInputOutput, 0, Nothing)
					Call .AddParamToCommand(objAdo, "StdDate", ADODB.DataTypeEnum.adDate, ADODB.ParameterDirectionEnum.adParamInputOutput, 0, Nothing)
					Call .AddParamToCommand(objAdo, "DLSDate", ADODB.DataTypeEnum.adDate, ADODB.ParameterDirectionEnum.adParamInputOutput, 0, Nothing)
					Call .ExecCommand(objAdo, True)
					bOK = True
				End If
			End With
			If bOK Then
				mMyTimeZoneInfo.Bias = CInt(CType(objAdo.Parameters("Bias"), ADODB.Parameter).Value)
				mMyTimeZoneInfo.DSTBias = CInt(CType(objAdo.Parameters("DSTBias"), ADODB.Parameter).Value)
				mMyTimeZoneInfo.DSTDate = CDate(CType(objAdo.Parameters("DLSDate"), ADODB.Parameter).Value)
				mMyTimeZoneInfo.Observing = CType(CInt(CType(objAdo.Parameters("CurDSTAdjustment"), ADODB.Parameter).Value), tzBIASOBSERVE)
				mMyTimeZoneInfo.STBias = CInt(CType(objAdo.Parameters("StdBias"), ADODB.Parameter).Value)
				mMyTimeZoneInfo.STDate = CDate(CType(objAdo.Parameters("StdDate"), ADODB.Parameter).Value)
				' The standard-time switch is converted to GMT with Bias plus DSTBias, the offset
				' in force just before it, while the daylight switch uses Bias alone. Example:
				' Bias 300, DSTBias -60 and a local standard switch at 02:00 give 06:00 GMT.
				mMyTimeZoneInfo.STDateGMT = DateAdd(Microsoft.VisualBasic.DateInterval.Minute, mMyTimeZoneInfo.Bias + mMyTimeZoneInfo.DSTBias, mMyTimeZoneInfo.STDate)
				mMyTimeZoneInfo.DSTDateGMT = DateAdd(Microsoft.VisualBasic.DateInterval.Minute, mMyTimeZoneInfo.Bias, mMyTimeZoneInfo.DSTDate)

				' Stamps the data with today's noon or midnight, whichever passed last, so
				' TimeZoneStructSet lets it expire at the next midnight or noon. Example: loaded
				' at 15:30 it is stamped 12:00 and goes stale at 00:00; loaded at 09:00 it is
				' stamped 00:00 and goes stale at 12:00.
				If Now >= CDate(CStr(DateValue(Now)) & " 12:00pm") Then
					mMyTimeZoneInfo.StructSet = CDate(CStr(DateValue(Now)) & " 12:00pm")
				Else
					mMyTimeZoneInfo.StructSet = CDate(CStr(DateValue(Now)) & " 0:00")
				End If
			End If
			mobjMyConnection.CloseConnection()
		End If

ErrCont:
		objAdo = Nothing
		Exit Sub

GetSystemTimeZoneInfoErr:
		' Any error leaves the data stale, so the next conversion tries again.
		mMyTimeZoneInfo.StructSet = DateAdd(Microsoft.VisualBasic.DateInterval.Hour, -24, Now)
		Resume ErrCont

	End Sub

	Public Function PTZToursAll() As dsPTZTours
		' Lazy, and loaded again when empty.
		If mobjPTZTours Is Nothing Then
			Call InitPTZTours()
		Else
			If mobjPTZTours.Count = 0 Then Call InitPTZTours()
		End If
		PTZToursAll = mobjPTZTours
	End Function

	Private Sub InitPTZTours()
		' Builds the tour list once and then loads it through GetAllData on every call, even when
		' the object already exists.
		If mobjPTZTours Is Nothing Then
			mobjPTZTours = New dsPTZTours
			With mobjPTZTours
				.SetConnectionTrusted(UseTrustedConnection)
				With .ConnectionInfo
					.UserName = UserID
					.ServerIP = TCPIPAddress
					.Password = Password
				End With
				.System_Renamed = Me
			End With
		End If
		mobjPTZTours.GetAllData()
	End Sub

	Friend Sub ChangeComputerName(ByVal OldName As String)
		' Runs after a computer has been renamed. The computer is fetched under its old key,
		' removed and added again so it is keyed by its new ComputerName, and each of its active
		' cameras gets the new name. Errors are ignored, and nothing happens when the old name is
		' unknown.
		On Error Resume Next
		Dim objComputer As dsComputer
		Dim objActiveCamera As dsActiveCamera

		objComputer = mobjComputers.Item(OldName)
		If Not objComputer Is Nothing Then
			mobjComputers.Remove(OldName)
			mobjComputers.AddByObject(objComputer)
			For Each objActiveCamera In objComputer.ActiveCameras
				objActiveCamera.ComputerName = objComputer.ComputerName
			Next objActiveCamera
		End If
	End Sub

	Private Sub InitTapes()
		' Builds the tape list once with the current credentials and loads it again on every call.
		If mobjTapes Is Nothing Then
			mobjTapes = New dsTapes
			With mobjTapes
				.SetConnectionTrusted(UseTrustedConnection)
				With .ConnectionInfo
					.UserName = UserID
					.Password = Password
					.ServerIP = TCPIPAddress
				End With
				.System_Renamed = Me
			End With
		End If
		mobjTapes.GetData()
	End Sub

	Private Sub InitArchiveDevices()
		If mobjArchiveDevices Is Nothing Then
			mobjArchiveDevices = New dsArchiveDevices
			With mobjArchiveDevices
				.SetConnectionTrusted(UseTrustedConnection)
				With .ConnectionInfo
					.UserName = UserID
					.Password = Password
					.ServerIP = TCPIPAddress
				End With
				.System_Renamed = Me
			End With
		End If
		mobjArchiveDevices.GetData()

	End Sub

	Public Function Tapes() As dsTapes
		' Lazy, and loaded again when empty; ResetSystem does not release the tape list.
		If mobjTapes Is Nothing Then
			InitTapes()
		Else
			If mobjTapes.Count = 0 Then Call InitTapes()
		End If
		Tapes = mobjTapes
	End Function

	Private Sub InitThrottleExemptIPs()
		If mobjThrottleExemptIPs Is Nothing Then
			mobjThrottleExemptIPs = New dsThrottleExemptIPs
			With mobjThrottleExemptIPs
				.SetConnectionTrusted(UseTrustedConnection)
				With .ConnectionInfo
					.UserName = UserID
					.Password = Password
					.ServerIP = TCPIPAddress
				End With
				.System_Renamed = Me
			End With
		End If
		mobjThrottleExemptIPs.GetData()
	End Sub

	Public Function ThrottleExemptIPs() As dsThrottleExemptIPs
		' Lazy, and loaded again when empty.
		If mobjThrottleExemptIPs Is Nothing Then
			Call InitThrottleExemptIPs()
		Else
			If mobjThrottleExemptIPs.Count = 0 Then Call InitThrottleExemptIPs()
		End If
		ThrottleExemptIPs = mobjThrottleExemptIPs
	End Function

	Public Function PTZTypes() As dsPTZTypes
		If mobjPTZTypes Is Nothing Then
			Call InitPTZTypes()
		Else
			If mobjPTZTypes.Count = 0 Then Call InitPTZTypes()
		End If
		PTZTypes = mobjPTZTypes
	End Function

	Private Function InitPTZTypes()
		' Exceptions from GetData are caught into a local, so a failed load leaves whatever the
		' list already holds and no error reaches the caller.
		Dim oErr As System.Exception
		If mobjPTZTypes Is Nothing Then
			mobjPTZTypes = New dsPTZTypes
			With mobjPTZTypes
				.SetConnectionTrusted(UseTrustedConnection)
				With .ConnectionInfo
					.UserName = UserID
					.Password = Password
					.ServerIP = TCPIPAddress
				End With
				.System_Renamed = Me
			End With
		End If

		Try 'bad drivers - ((dsPTZType)theVar).ptzDriverType - possible null exception for theVar
			mobjPTZTypes.GetData()
		Catch ex As Exception
			oErr = ex
		End Try

	End Function

	Public Function ArchiveDevices() As dsArchiveDevices
		' Lazy, and loaded again when empty.
		If mobjArchiveDevices Is Nothing Then
			InitArchiveDevices()
		Else
			If mobjArchiveDevices.Count = 0 Then Call InitArchiveDevices()
		End If
		ArchiveDevices = mobjArchiveDevices
	End Function

	Private Sub CreateIgnoreMessageList()

		' Replaces the ignore list with a new, empty in-memory recordset of Computer and
		' ErrorCode. It is client-side with batch-optimistic locking, so rows can be added and
		' deleted without a database connection.
		mrecIgnoreMessages = New ADODB.Recordset
		With mrecIgnoreMessages
			.CursorLocation = ADODB.CursorLocationEnum.adUseClient
			.LockType = ADODB.LockTypeEnum.adLockBatchOptimistic
			.Fields.Append("Computer", ADODB.DataTypeEnum.adVarChar, 100)
			.Fields.Append("ErrorCode", ADODB.DataTypeEnum.adInteger)
			.Open()
		End With

	End Sub

	Public Sub ClearIgnoredMessageLists()
		' Only the local list is emptied; entries stored through sp_MessageIgnoreAdd stay in the
		' database.
		Call CreateIgnoreMessageList()
	End Sub

	Public Function MessageIgnored(ByVal Computer As String, ByVal Code As Integer) As Boolean
		' The first call only creates the empty list and answers False.
		If mrecIgnoreMessages Is Nothing Then
			Call CreateIgnoreMessageList()
			MessageIgnored = False
		Else
			MessageIgnored = RecordExists(Code, Computer)
		End If
	End Function

	Public Sub RemoveIgnoreMessage(ByVal Computer As String, ByVal Code As Integer)
		' The database row is deleted first, through sp_MessageIgnoreDelete, and the local row
		' only if that call returns a dataset. RecordExists leaves the cursor on the matching row,
		' and that is the row Delete removes.
		Dim sSql As String
		If mrecIgnoreMessages Is Nothing Then
			Call CreateIgnoreMessageList()
		Else
			If RecordExists(Code, Computer) Then
				If Not mrecIgnoreMessages.EOF Then
					sSql = "sp_MessageIgnoreDelete @p0, @p1, @p2"
					If ConnectionInfoValid() Then
						If ExecSqlWithParams(sSql, mobjMyEnvironment.IPAddress, Computer, Code) Then
							mrecIgnoreMessages.Delete()
						End If
					End If
				End If
			End If
		End If
	End Sub

	Public Sub IgnoreMessage(ByVal Computer As String, ByVal Code As Integer)
		' Adds the pair to the database through sp_MessageIgnoreAdd and then to the local list; a
		' pair already in the local list is not sent again.
		Dim sSql As String
		If mrecIgnoreMessages Is Nothing Then Call CreateIgnoreMessageList()
		If Not RecordExists(Code, Computer) Then
			sSql = "sp_MessageIgnoreAdd @p0, @p1, @p2"
			If ConnectionInfoValid() Then
				If ExecSqlWithParams(sSql, mobjMyEnvironment.IPAddress, Computer, Code) Then
					With mrecIgnoreMessages
						.AddNew()
						.Fields("Computer").Value = Computer
						.Fields("ErrorCode").Value = Code
						.Update()
					End With
				End If
			End If
		End If
	End Sub

	Friend Function RecordExists(ByVal ErrorCode As Integer, ByVal Computer As String) As Boolean

		' Searches the local list for a row that has both the error code and the computer name.
		' Find matches on the code only, so a computer mismatch saves a bookmark and the search
		' goes on from there. The loop ends at EOF or on a full match, leaving the cursor on the
		' matching row.
		Dim bMoveFirst As Boolean
		Dim vBookMark As Object

		bMoveFirst = True
		If mrecIgnoreMessages Is Nothing Then
			RecordExists = False
		Else
			If mrecIgnoreMessages.RecordCount > 0 Then
				mrecIgnoreMessages.MoveFirst()
				Do
					If bMoveFirst Then
						mrecIgnoreMessages.Find("[ErrorCode] = " & CStr(ErrorCode))
					Else
						' Starting at the bookmark with SkipRecords 1 moves past the row just
						' rejected, so the same row is not found again.
						mrecIgnoreMessages.Find("[ErrorCode] = " & CStr(ErrorCode), 1, , vBookMark)
					End If
					If mrecIgnoreMessages.EOF Then
						RecordExists = False
						Exit Do
					Else
						If mrecIgnoreMessages.Fields("Computer").Value = Computer Then
							RecordExists = True
							Exit Do
						Else
							bMoveFirst = False
							vBookMark = mrecIgnoreMessages.Bookmark
						End If
					End If
				Loop

			Else
				RecordExists = False
			End If
		End If

	End Function

	Public Function GetCameraPortNameHistory(ByVal CameraDisplayText As String, ByVal DateFrom As String, ByVal DateTo As String) As ADODB.Recordset

		' Returns the recordset from sp_GetRecordedCameraData, or Nothing when the connection
		' details are invalid. The camera text is sent as Unicode and the dates as plain varchar
		' text.
		Dim recTmp As ADODB.Recordset
		Dim oCmd As ADODB.Command

		GetCameraPortNameHistory = Nothing
		If ConnectionInfoValid() Then
			oCmd = New ADODB.Command
			With oCmd
				.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
				.CommandText = "sp_GetRecordedCameraData"
			End With
			AddStringParam(oCmd, "CameraDisplayText", CameraDisplayText, True)
			AddStringParam(oCmd, "DateFrom", DateFrom, False)
			AddStringParam(oCmd, "DateTo", DateTo, False)
			recTmp = mobjMyConnection.GetRecordset(oCmd, False)
			oCmd = Nothing
			GetCameraPortNameHistory = recTmp
		End If

GetCameraPortNameHistoryErrCont:
		Exit Function

GetCameraPortNameHistoryErr:

		Err.Raise(Err.Number, Err.Source & " GetCameraPortNameHistory ", Err.Description)
		Resume GetCameraPortNameHistoryErrCont

	End Function

	Friend Function VideoInputDevices() As dsVideoInputDevices

		' Builds a new collection of every video input device across all loaded computers. It
		' reads the mobjComputers field, so the computers must already be loaded.
		Dim objComputer As dsComputer
		Dim objVideoInputDevice As dsVideoInputDevice
		Dim objDevices As dsVideoInputDevices

		objDevices = New dsVideoInputDevices
		objDevices.SetConnectionTrusted(UseTrustedConnection)
		objDevices.System_Renamed = Me
		For Each objComputer In mobjComputers
			For Each objVideoInputDevice In objComputer.VideoInputDevices
				objDevices.AddByObject(objVideoInputDevice)
			Next objVideoInputDevice
		Next objComputer
		VideoInputDevices = objDevices
		objVideoInputDevice = Nothing
		objComputer = Nothing
		objDevices = Nothing

	End Function

	Public Sub RecordCameraSTOP(ByVal CameraID As Integer)

		' Stops recording only for a camera ID found in the active camera list, and does nothing
		' for an unknown ID. It uses the mobjActiveCameras field, so that list must be loaded.
		On Error GoTo RecordCameraStopErr

		If ConnectionInfoValid() Then
			If mobjActiveCameras.CameraIsInList("", CameraID) Then
				Dim sSql As String
				sSql = "sp_Camera_RecordStop_ForCameraID " & CStr(CameraID)
				Call mobjMyConnection.ExecSQLFull(sSql, False)
			End If
		End If

		Exit Sub

RecordCameraStopErr:

		Err.Raise(Err.Number, Err.Source, Err.Description)

	End Sub

	Public Sub RecordCameraStart(ByVal CameraID As Integer, ByVal Speed As dsCameraRecordSpeed)

		On Error GoTo RecordCameraStartErr

		' Only the three defined speeds are accepted, and the speed is sent as its number, 1 to 3.
		' Example: camera 7 at medium speed sends "sp_Camera_RecordStart_ForCameraID 7, 2".
		If Speed = dsCameraRecordSpeed.dsRecordFast Or Speed = dsCameraRecordSpeed.dsRecordMedium Or Speed = dsCameraRecordSpeed.dsRecordSlow Then
			If mobjActiveCameras.CameraIsInList("", CameraID) Then
				Dim sSql As String
				sSql = "sp_Camera_RecordStart_ForCameraID " & CStr(CameraID) & ", " & CStr(Speed)
				Call mobjMyConnection.ExecSQLFull(sSql, False)
			End If
		End If

		Exit Sub

RecordCameraStartErr:

		Err.Raise(Err.Number, Err.Source, Err.Description)

	End Sub

	Public Sub ClearMessages(ByVal BeginMessageId As Integer, ByVal EndMessageId As Integer)

		On Error GoTo ClearMesssagesErr

		' Acknowledges the message ID range given by BeginMessageId and EndMessageId through
		' sp_AckErrorMessage, together with this machine's computer name.
		Dim sSql As String
		If ConnectionInfoValid() Then
			sSql = "sp_AckErrorMessage @p0, @p1, @p2"
			Call ExecSqlWithParams(sSql, BeginMessageId, EndMessageId, Me.Environment.ComputerName)
		End If

		Exit Sub

ClearMesssagesErr:

		Err.Raise(Err.Number, Err.Source, Err.Description)

	End Sub

	Public Function GetUnclearedMessages(ByVal Critical As Boolean, ByVal Warning As Boolean, ByVal Info As Boolean, ByVal NumberToGet As Integer) As ADODB.Recordset

		' Each requested level is sent as its severity code (critical 2, warning 1, info 0) and
		' each level not requested as -1, followed by a fixed 0 and the row limit. Example:
		' critical and info with 50 rows sends "sp_GetUnAckErrorMessages 2, -1, 0, 0, 50".
		Dim iInfo As Integer
		Dim iWarning As Integer
		Dim iCritical As Integer
		Dim recTmp As ADODB.Recordset

		On Error GoTo GetUnclearedMessagesErr

		If Critical Then
			iCritical = 2
		Else
			iCritical = -1
		End If
		If Warning Then
			iWarning = 1
		Else
			iWarning = -1
		End If
		If Info Then
			iInfo = 0
		Else
			iInfo = -1
		End If

		If ConnectionInfoValid() Then
			Dim sSql As String
			sSql = "sp_GetUnAckErrorMessages " & CStr(iCritical) & ", " & CStr(iWarning) & ", " & CStr(iInfo) & ", 0, " & CStr(NumberToGet)
			recTmp = mobjMyConnection.GetRecordsetFromSQL(sSql, False)
		End If

ErrCont:
		' An empty new Recordset is returned instead of Nothing when no query ran.
		If recTmp Is Nothing Then
			GetUnclearedMessages = New ADODB.Recordset
		Else
			GetUnclearedMessages = recTmp
		End If

		Exit Function

GetUnclearedMessagesErr:
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume ErrCont

	End Function

	Public Function HasSystemMessages(ByVal Critical As Boolean, ByVal Warning As Boolean, ByVal Info As Boolean) As Boolean

		' Uses the same severity mapping as GetUnclearedMessages plus this machine's IP address,
		' and answers True if any returned row has RetVal 1.
		Dim recTmp As ADODB.Recordset
		Dim iCritical As Integer
		Dim iWarning As Integer
		Dim iInfo As Integer

		On Error GoTo HasSystemMessagesErr

		HasSystemMessages = False
		If Critical Then
			iCritical = 2
		Else
			iCritical = -1
		End If
		If Warning Then
			iWarning = 1
		Else
			iWarning = -1
		End If
		If Info Then
			iInfo = 0
		Else
			iInfo = -1
		End If

		If ConnectionInfoValid() Then
			Dim oCmd As ADODB.Command
			oCmd = New ADODB.Command
			With oCmd
				.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
				.CommandText = "sp_HasErrorMessages"
			End With
			With mobjMyConnection
				.AddParamToCommand(oCmd, "Critical", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, iCritical)
				.AddParamToCommand(oCmd, "Warning", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, iWarning)
				.AddParamToCommand(oCmd, "Info", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, iInfo)
			End With
			AddStringParam(oCmd, "IPAddress", Me.Environment.IPAddress, False)
			recTmp = mobjMyConnection.GetRecordset(oCmd, False)
			oCmd = Nothing
			If Not recTmp Is Nothing Then
				Do While Not recTmp.EOF
					If recTmp.Fields("RetVal").Value = 1 Then
						HasSystemMessages = True
					End If
					recTmp.MoveNext()
				Loop
			End If
		End If

ErrCont:
		If Not recTmp Is Nothing Then
			recTmp.Close()
			recTmp = Nothing
		End If

		Exit Function

HasSystemMessagesErr:
		If Not recTmp Is Nothing Then recTmp.Close()
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume ErrCont

	End Function

	Public Function RecordedVideoSummary() As dsRecordedVideoSummary

		' Creates the summary once and refreshes it from sp_GetOldestVideo when it is new or
		' reports NeedToRefresh. Each row's four fields go to SetValues, so the last row wins.
		' With invalid connection details the object is returned as it stands.
		Dim objRs As ADODB.Recordset
		Dim bRefresh As Boolean

		If mobjRecordedVideoSummary Is Nothing Then
			bRefresh = True
			mobjRecordedVideoSummary = New dsRecordedVideoSummary
		Else
			bRefresh = mobjRecordedVideoSummary.NeedToRefresh
		End If

		If bRefresh Then
			If ConnectionInfoValid() Then
				Dim sSql As String
				sSql = "sp_GetOldestVideo"
				objRs = mobjMyConnection.GetRecordsetFromSQL(sSql, False)
				If Not objRs Is Nothing Then
					With objRs
						Do While Not .EOF
							Call mobjRecordedVideoSummary.SetValues(.Fields("OnDiskDate"), .Fields("OnTapeDate"), .Fields("OnDiskDays"), .Fields("OnTapeDays"))
							.MoveNext()
						Loop
					End With
				End If
			End If
		End If

ErrCont:

		If Not objRs Is Nothing Then
			objRs.Close()
			objRs = Nothing
		End If

		RecordedVideoSummary = mobjRecordedVideoSummary

		Exit Function

RecordedVideoSummaryErr:
		If Not objRs Is Nothing Then objRs.Close()
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume ErrCont

	End Function

	Public Sub RequestVideoFilesFromTape(ByVal FromTime As String, ByVal ToTime As String, ByVal Camera1 As String, ByVal Camera2 As String, ByVal Camera3 As String, ByVal Camera4 As String, ByVal Camera5 As String, ByVal Camera6 As String, ByVal Camera7 As String, ByVal Camera8 As String, ByVal Camera9 As String)

		' Parameters are bound in this order: the nine camera names as @p0 to @p8, then FromTime
		' as @p9, ToTime as @p10, this machine's IP address as @p11, UserID as @p12 and the
		' computer name as @p13. A False result raises the connection's stored error.
		On Error GoTo RequestVideoTapeErr

		Dim bRet As Boolean

		If ConnectionInfoValid() Then
			Dim sSql As String
			sSql = "sp_RequestFromTape @p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13"
			bRet = ExecSqlWithParams(sSql, Camera1, Camera2, Camera3, Camera4, Camera5, Camera6, Camera7, Camera8, Camera9, FromTime, ToTime, mobjMyEnvironment.IPAddress, UserID, mobjMyEnvironment.ComputerName)
			If Not bRet Then
				Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource & " : RequestVideoFilesFromTape", mobjMyConnection.ErrorDescription)
			End If
		End If

ErrCont:

		Exit Sub

RequestVideoTapeErr:
		Err.Raise(Err.Number, Err.Source & " RequestVideoFilesFromTape ", Err.Description)
		Resume ErrCont

	End Sub

	Private Function dsVideoArchives2DataSet(ByVal archives As dsVideoArchives, ByVal FromTime As String, ByVal ToTime As String, ByVal CameraList() As String) As DataSet

		' Converts an archive list into a DataSet of three tables: RecordedHistory with one row
		' per archive, Times with one row for the requested range, and CameraNames with each name
		' that is not empty.
		Dim oDs As New DataSet("ConvertedRecordset")
		Dim oDt As DataTable
		'History Table
		oDt = New DataTable("RecordedHistory")
		oDt.Columns.Add("StartTime", Type.GetType("System.DateTime"))
		oDt.Columns.Add("EndTime", Type.GetType("System.DateTime"))
		oDt.Columns.Add("FileSize", Type.GetType("System.Int32"))
		oDt.Columns.Add("FileStatus", Type.GetType("System.Int32"))
		oDt.Columns.Add("LocationOfVideo", Type.GetType("System.Int32"))
		oDt.Columns.Add("MediaLabels", Type.GetType("System.String"))
		oDt.Columns.Add("NumberAlarmImages", Type.GetType("System.Int32"))
		oDt.Columns.Add("NumberFileImages", Type.GetType("System.Int32"))
		oDt.Columns.Add("NumberMotionImages", Type.GetType("System.Int32"))
		oDt.Columns.Add("RecordInfo", Type.GetType("System.Int32")) 'dsCameraRecordInfo
		oDt.Columns.Add("NumberEventImages", Type.GetType("System.Int32"))

		Dim values() As Object

		' The archive collection is indexed from 1, and each values array must follow the column
		' order above.
		For i As Integer = 1 To archives.Count
			With archives.Item(i)
				values = {CDate(.StartTime), CDate(.EndTime), .FileSize, .FileStatus, CType(.LocationOfVideo, Integer), .MediaLabels, .NumberAlarmImages, .NumberFileImages, .NumberMotionImages, CType(.RecordInfo, Integer), .NumberEventImages}
				oDt.Rows.Add(values)
			End With
		Next
		oDs.Tables.Add(oDt)

		'Time Header Table
		oDt = New DataTable("Times")
		oDt.Columns.Add("From", Type.GetType("System.DateTime"))
		oDt.Columns.Add("To", Type.GetType("System.DateTime"))
		oDt.Columns.Add("LocalOffset", Type.GetType("System.Int32"))

		' LocalOffset is the local time minus the UTC time, in whole hours, on this process's clock,
		' not the server zone data in mMyTimeZoneInfo. Example: 19:00 local and 00:00 UTC give -5.
		Dim dtx As DateTime = DateTime.Now
		values = {CDate(FromTime), CDate(ToTime), (dtx.ToLocalTime - dtx.ToUniversalTime).Hours}
		oDt.Rows.Add(values)

		oDs.Tables.Add(oDt)

		'Name Table, not needed until another element from the Server gets named.
		Dim Name As String
		oDt = New DataTable("CameraNames")
		oDt.Columns.Add("Name", Type.GetType("System.String"))
		' Empty and Nothing entries are skipped, so unused camera slots leave no rows.
		For Each Name In CameraList
			If Not String.IsNullOrEmpty(Name) Then
				values = {Name}
				oDt.Rows.Add(values)
			End If
		Next
		oDs.Tables.Add(oDt)

		dsVideoArchives2DataSet = oDs

	End Function

	Public Function GetVideoFilesDSOld(ByVal FromTime As String, ByVal ToTime As String, ByVal Camera1 As String, ByVal Camera2 As String, ByVal Camera3 As String, ByVal Camera4 As String, ByVal Camera5 As String, ByVal Camera6 As String, ByVal Camera7 As String, ByVal Camera8 As String, ByVal Camera9 As String) As DataSet

		' Declaring (9) gives ten slots, indexes 0 to 9. Only 0 to 8 are filled, and the Nothing
		' left in slot 9 is skipped by the conversion.
		Dim CameraNames(9) As String
		Dim oArc As dsVideoArchives
		oArc = GetVideoFiles(FromTime, ToTime, Camera1, Camera2, Camera3, Camera4, Camera5, Camera6, Camera7, Camera8, Camera9)
		CameraNames(0) = Camera1
		CameraNames(1) = Camera2
		CameraNames(2) = Camera3
		CameraNames(3) = Camera4
		CameraNames(4) = Camera5
		CameraNames(5) = Camera6
		CameraNames(6) = Camera7
		CameraNames(7) = Camera8
		CameraNames(8) = Camera9
		GetVideoFilesDSOld = dsVideoArchives2DataSet(oArc, FromTime, ToTime, CameraNames)

	End Function

	Public Function GetVideoFilesDS(ByVal FromTime As String, ByVal ToTime As String, ByVal CameraList() As String) As DataSet

		' Queries through GetVideoFiles2 and converts the result using the same camera list.
		Dim oArc As dsVideoArchives
		oArc = GetVideoFiles2(FromTime, ToTime, CameraList)
		GetVideoFilesDS = dsVideoArchives2DataSet(oArc, FromTime, ToTime, CameraList)

	End Function

	Public Function GetVideoFiles2(ByVal FromTime As String, ByVal ToTime As String, ByVal CameraList() As String) As dsVideoArchives

		' Reads recorded file rows from sp_GetVideoFiles2 on databases 2.0.0 or newer, with one
		' parameter per camera followed by the time range. Rows without StartTime, EndTime or
		' FileStatus are dropped. An empty archive list is returned when the connection details
		' are invalid or the version is older.
		Dim udtArchive As dsVideoArchives
		Dim shLoop As Short
		Dim iSize As Integer
		Dim bGood As Boolean
		Dim iImageCount As Integer
		Dim iAlarmCount As Integer
		Dim iMotionSensorCount As Integer

		udtArchive = New dsVideoArchives

		On Error GoTo GetVideoFiles2Err

		'begin SP modifications
		If ConnectionInfoValid() Then
			Dim sSql As String
			Dim sMediaLabels As String
			Dim iRecordInfo As Integer
			With Me.DatabaseInfo
				Dim recSp As System.Data.DataSet
				Dim drSp As System.Data.DataRow
				If .DatabaseVersionCheck("2.0.0") Then
					' The array gets two more slots than there are cameras, for FromTime and
					' ToTime. Example: three cameras give "sp_GetVideoFiles2 @p0, @p1, @p2,  @p3,
					' @p4", with @p3 bound to FromTime and @p4 to ToTime.
					Dim oValues(UBound(CameraList) - LBound(CameraList) + 2) As Object
					Dim iParm As Integer = 0
					sSql = "sp_GetVideoFiles2 "
					For shLoop = LBound(CameraList) To UBound(CameraList)
						sSql = sSql & "@p" & CStr(iParm) & ", "
						oValues(iParm) = CameraList(shLoop)
						iParm = iParm + 1
					Next shLoop
					sSql = sSql & " @p" & CStr(iParm)
					sSql = sSql & ", @p" & CStr(iParm + 1)
					oValues(iParm) = FromTime
					oValues(iParm + 1) = ToTime
					recSp = GetDataSetWithParams(sSql, oValues)

					If Not recSp Is Nothing Then
						For Each drSp In recSp.Tables(0).Rows

							bGood = True
							If IsDBNull(drSp("StartTime")) Then bGood = False
							If IsDBNull(drSp("EndTime")) Then bGood = False

							' A missing image count defaults to 1, and missing alarm, motion, size
							' and record info values default to 0; media labels are always empty
							' on this path.
							If IsDBNull(drSp("ImageCount")) Then
								iImageCount = 1
							Else
								iImageCount = Convert.ToInt32(drSp("ImageCount"))
							End If
							If IsDBNull(drSp("AlarmCount")) Then
								iAlarmCount = 0
							Else
								iAlarmCount = Convert.ToInt32(drSp("AlarmCount"))
							End If
							If IsDBNull(drSp("MotionCount")) Then
								iMotionSensorCount = 0
							Else
								iMotionSensorCount = Convert.ToInt32(drSp("MotionCount"))
							End If

							If IsDBNull(drSp("FileStatus")) Then bGood = False
							sMediaLabels = String.Empty
							If IsDBNull(drSp("VideoSize")) Then
								iSize = 0
							Else
								iSize = Convert.ToInt32(drSp("VideoSize"))
							End If
							If IsDBNull(drSp("RecordInfo")) Then iRecordInfo = 0 Else iRecordInfo = Convert.ToInt32(drSp("RecordInfo"))
							If bGood Then

								udtArchive.AddVer2(drSp("starttime").ToString, drSp("EndTime").ToString, iImageCount, iAlarmCount, iMotionSensorCount, Convert.ToInt32(drSp("FileStatus")), sMediaLabels, iSize, iRecordInfo, 0, "")

							End If
						Next
					End If
				End If
			End With
		End If

ErrCont:

		GetVideoFiles2 = udtArchive

		Exit Function

GetVideoFiles2Err:
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume ErrCont

	End Function

	Public Function GetVideoFiles(ByVal FromTime As String, ByVal ToTime As String, ByVal Camera1 As String, ByVal Camera2 As String, ByVal Camera3 As String, ByVal Camera4 As String, ByVal Camera5 As String, ByVal Camera6 As String, ByVal Camera7 As String, ByVal Camera8 As String, ByVal Camera9 As String) As dsVideoArchives

		' ADO path for exactly nine cameras. Names and times go as Unicode parameters to
		' sp_GetVideoFiles, and rows without StartTime, EndTime or FileStatus are dropped. Media
		' labels are trimmed, and an empty list is returned when the connection details are
		' invalid.
		Dim recTmp As ADODB.Recordset
		Dim udtArchive As dsVideoArchives
		Dim iSize As Integer
		Dim bGood As Boolean
		Dim iImageCount As Integer
		Dim iAlarmCount As Integer
		Dim iMotionSensorCount As Integer

		udtArchive = New dsVideoArchives

		On Error GoTo GetVideoFilesErr

		'begin SP modifications
		If ConnectionInfoValid() Then
			Dim oCmd As ADODB.Command
			Dim sMediaLabels As String
			oCmd = New ADODB.Command
			With oCmd
				.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
				.CommandText = "sp_GetVideoFiles"
			End With
			AddStringParam(oCmd, "Camera1", Camera1, True)
			AddStringParam(oCmd, "Camera2", Camera2, True)
			AddStringParam(oCmd, "Camera3", Camera3, True)
			AddStringParam(oCmd, "Camera4", Camera4, True)
			AddStringParam(oCmd, "Camera5", Camera5, True)
			AddStringParam(oCmd, "Camera6", Camera6, True)
			AddStringParam(oCmd, "Camera7", Camera7, True)
			AddStringParam(oCmd, "Camera8", Camera8, True)
			AddStringParam(oCmd, "Camera9", Camera9, True)
			AddStringParam(oCmd, "FromTime", FromTime, True)
			AddStringParam(oCmd, "ToTime", ToTime, True)
			recTmp = mobjMyConnection.GetRecordset(oCmd, False)
			oCmd = Nothing

			If Not recTmp Is Nothing Then
				With recTmp
					Do While Not .EOF

						bGood = True
						If IsDBNull(.Fields("StartTime").Value) Then bGood = False
						If IsDBNull(.Fields("EndTime").Value) Then bGood = False

						If IsDBNull(.Fields("NumberFileImages").Value) Then
							iImageCount = 1
						Else
							iImageCount = CInt(.Fields("NumberFileImages").Value)
						End If
						If IsDBNull(.Fields("NumberAlarmImages").Value) Then
							iAlarmCount = 0
						Else
							iAlarmCount = CInt(.Fields("NumberAlarmImages").Value)
						End If
						If IsDBNull(.Fields("NumberMotionImages").Value) Then
							iMotionSensorCount = 0
						Else
							iMotionSensorCount = CInt(.Fields("NumberMotionImages").Value)
						End If

						If IsDBNull(.Fields("FileStatus").Value) Then bGood = False
						If IsDBNull(.Fields("MediaLabels").Value) Then
							sMediaLabels = Trim("")
						Else
							sMediaLabels = Trim(CStr(.Fields("MediaLabels").Value))
						End If
						If IsDBNull(.Fields("FileSize").Value) Then
							iSize = 0
						Else
							iSize = CInt(.Fields("FileSize").Value)
						End If
						If bGood Then

							udtArchive.Add(CStr(.Fields("starttime").Value), CStr(.Fields("EndTime").Value), iImageCount, iAlarmCount, iMotionSensorCount, CInt(.Fields("FileStatus").Value), sMediaLabels, iSize, 0, "")

						End If
						.MoveNext()
					Loop
				End With
			End If
		End If

ErrCont:
		If Not recTmp Is Nothing Then
			recTmp.Close()
			recTmp = Nothing
		End If

		GetVideoFiles = udtArchive

		Exit Function

GetVideoFilesErr:
		If Not recTmp Is Nothing Then recTmp.Close()
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume ErrCont

	End Function

	Public Sub ClearAllEvents()

		' Runs ds_ClearAllEvents; the success value is kept in a local and not returned.
		Dim bOk As Boolean

		On Error GoTo ClearAllEventsErr

		If ConnectionInfoValid() Then
			Dim sSql As String
			sSql = "ds_ClearAllEvents"
			bOk = mobjMyConnection.ExecSQLFull(sSql, False)
		End If

ErrCont:
		Exit Sub

ClearAllEventsErr:
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume ErrCont

	End Sub

	Public ReadOnly Property MemberDbRoles() As dsUserRightDbRoles
		Get
			If _MemberDbRoles Is Nothing Then
				_MemberDbRoles = New dsUserRightDbRoles
			End If
			If _MemberDbRoles.Count = 0 Then
				If ConnectionInfoValid() Then
					With Me.DatabaseInfo
						If .DatabaseVersionCheck("7.1.0.0") Then

							Dim dbRole As String
							Dim mbm As String

							Using cmd As System.Data.SqlClient.SqlCommand = mobjMyConnection.CreateSqlCommand
								cmd.CommandText = "sp_GetUserRightsNew"
								cmd.CommandType = CommandType.StoredProcedure
								cmd.Parameters.Add("@UserName", SqlDbType.VarChar, 255).Value = mobjMyConnection.UserName
								Using ds As System.Data.DataSet = mobjMyConnection.GetDataSet(cmd, False)
									If ds.Tables.Count > 0 Then
										Dim dr As System.Data.DataRow
										For Each dr In ds.Tables(0).Rows
											dbRole = dr("DbRole").ToString
											mbm = dr("MemberName").ToString
											_MemberDbRoles.AddMemberDbRole(mbm, dbRole)
										Next
									End If
								End Using
							End Using
						Else
							Dim sSql As String
							sSql = "sp_helprolemember"
							Using ds As System.Data.DataSet = mobjMyConnection.GetDataSetFromSQL(sSql, False)
								If ds.Tables.Count > 0 Then
									Dim dr As System.Data.DataRow
									Dim dbRole As String
									Dim mbm As String
									For Each dr In ds.Tables(0).Rows
										dbRole = dr("DbRole").ToString
										mbm = dr("MemberName").ToString
										_MemberDbRoles.AddMemberDbRole(mbm, dbRole)
										' On older databases each member of PTZ User is also
										' recorded as a PTZ Admin.
										If String.CompareOrdinal(dbRole, "PTZ User") = 0 Then
											_MemberDbRoles.AddMemberDbRole(mbm, "PTZ Admin")
										End If
									Next
								End If
							End Using

						End If
					End With
				End If
			End If
			MemberDbRoles = _MemberDbRoles
		End Get
	End Property

	Public Function GetCameraOSDSettings(ByVal CameraId As Integer) As dsCameraOSDSettings

		' Reads on-screen display settings for one camera. If sp_GetCameraOSDSettings exists, each
		' returned row becomes one overlay entry; otherwise the time, date and text positions and
		' switches come straight from CameraAssignment. DataSetFromDatabase becomes True only when
		' at least one row is read.
		Dim recTmp As ADODB.Recordset = Nothing
		Dim sSql As String

		Dim newOSDSetting As dsCameraOSDSettingsNew
		Dim bNewProcExists As Boolean
		Dim COSDSettings As New dsCameraOSDSettings

		If ConnectionInfoValid() Then

			sSql = "if exists (select * from dbo.sysobjects where id = object_id(N'[dbo].[sp_GetCameraOSDSettings]') and OBJECTPROPERTY(id, N'IsProcedure') = 1)"
			sSql = sSql & "   Select 1 Value "
			sSql = sSql & "   else select 0 Value "
			Dim oDs As System.Data.DataSet
			With mobjMyConnection
				oDs = .GetDataSetFromSQL(sSql, False)
				Try
					' AndAlso stops at the first failed test, so an empty result never reaches the
					' Rows(0) lookup.
					If oDs.Tables.Count > 0 AndAlso oDs.Tables(0).Rows.Count > 0 AndAlso Convert.ToInt32(oDs.Tables(0).Rows(0)("Value")) = 1 Then
						COSDSettings.sp_GetCameraOSDSettingsExists = True
					End If
				Finally
					If Not oDs Is Nothing Then oDs.Dispose()
				End Try
			End With

			If COSDSettings.sp_GetCameraOSDSettingsExists = True Then

				' CameraId is an Integer, so the concatenated text is a plain number.
				sSql = "sp_GetCameraOSDSettings " & CameraId.ToString
				With mobjMyConnection
					oDs = .GetDataSetFromSQL(sSql, False)
					Try
						If oDs.Tables.Count > 0 Then
							For Each oRow As System.Data.DataRow In oDs.Tables(0).Rows
								newOSDSetting = New dsCameraOSDSettingsNew
								newOSDSetting.VideoOverlayItem = Convert.ToInt32(oRow("OverlayItem"))
								newOSDSetting.PositionX = Convert.ToInt32(oRow("X"))
								newOSDSetting.PositionY = Convert.ToInt32(oRow("Y"))
								newOSDSetting.PositionFormat = Convert.ToInt32(oRow("PositionFormat"))
								newOSDSetting.ColorText = Convert.ToInt32(oRow("ColorText"))
								newOSDSetting.ColorBackground = Convert.ToInt32(oRow("ColorBackground"))
								newOSDSetting.ColorShadow = Convert.ToInt32(oRow("ColorShadow"))
								newOSDSetting.FontName = Convert.ToString(oRow("FontName"))
								newOSDSetting.FontHeight = Convert.ToInt32(oRow("FontHeight"))
								newOSDSetting.VisibleTextInt = Convert.ToInt32(oRow("VisibleText"))
								newOSDSetting.VisibleBackgroundInt = Convert.ToInt32(oRow("VisibleBackground"))
								newOSDSetting.VisibleShadowInt = Convert.ToInt32(oRow("VisibleShadow"))
								newOSDSetting.EnabledInt = Convert.ToInt32(oRow("Enabled"))

								COSDSettings.AddNewOSDSettings(newOSDSetting)
								COSDSettings.DataSetFromDatabase = True
							Next
						End If
					Finally
						If Not oDs Is Nothing Then oDs.Dispose()
					End Try
				End With

			Else
				'Retrieve camera assignments directly
				sSql = "Select TimeDisplayX, TimeDisplayY, TimeDisplayOn, DateDisplayX, DateDisplayY, DateDisplayOn, TextDisplayX, TextDisplayY, TextDisplayOn from CameraAssignment where CameraId = " & CameraId.ToString
				With mobjMyConnection
					oDs = .GetDataSetFromSQL(sSql, False)
					Try
						If oDs.Tables.Count > 0 Then
							For Each oRow As System.Data.DataRow In oDs.Tables(0).Rows
								COSDSettings.TimeDisplayX = Convert.ToInt32(oRow("TimeDisplayX"))
								COSDSettings.TimeDisplayY = Convert.ToInt32(oRow("TimeDisplayY"))
								COSDSettings.TimeDisplayOn = Convert.ToBoolean(oRow("TimeDisplayOn"))
								COSDSettings.DateDisplayX = Convert.ToInt32(oRow("DateDisplayX"))
								COSDSettings.DateDisplayY = Convert.ToInt32(oRow("DateDisplayY"))
								COSDSettings.DateDisplayOn = Convert.ToBoolean(oRow("DateDisplayOn"))
								COSDSettings.TextDisplayX = Convert.ToInt32(oRow("TextDisplayX"))
								COSDSettings.TextDisplayY = Convert.ToInt32(oRow("TextDisplayY"))
								COSDSettings.TextDisplayOn = Convert.ToBoolean(oRow("TextDisplayOn"))
								' Several rows would overwrite one another, leaving the last row's
								' values.
								COSDSettings.DataSetFromDatabase = True
							Next
						End If
					Finally
						If Not oDs Is Nothing Then oDs.Dispose()
					End Try
				End With

			End If

		End If

ErrCont:
		Return COSDSettings

GetCameraOSDSettings_Err:
		COSDSettings.DataSetFromDatabase = False
		Err.Raise(Err.Number, Err.Source, Err.Description)

	End Function

	Public Sub SaveCameraOSDSettings(ByVal COSDSettings As dsCameraOSDSettings, ByVal TCPIPAddress As String)

		' Calls sp_UpdateCameraOSDSettings once per overlay entry, each with its own camera ID and
		' with the given address as UserTCPIP. A failure stops at that entry and raises.
		Dim oCmd As ADODB.Command

		On Error GoTo SaveCameraOSDSettings_Err

		If ConnectionInfoValid() Then

			For Each newOSDSetting As dsCameraOSDSettingsNew In COSDSettings
				oCmd = New ADODB.Command
				With oCmd
					.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
					.CommandText = "sp_UpdateCameraOSDSettings"
				End With

				With mobjMyConnection
					.AddParamToCommand(oCmd, "CamearId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, newOSDSetting.CameraId)
					.AddParamToCommand(oCmd, "OverlayItem", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, newOSDSetting.VideoOverlayItem)
					.AddParamToCommand(oCmd, "X", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, newOSDSetting.PositionX)
					.AddParamToCommand(oCmd, "Y", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, newOSDSetting.PositionY)
					.AddParamToCommand(oCmd, "PositionFormat", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, newOSDSetting.PositionFormat)
					.AddParamToCommand(oCmd, "ColorText", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, newOSDSetting.ColorText)
					.AddParamToCommand(oCmd, "ColorBackground", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, newOSDSetting.ColorBackground)
					.AddParamToCommand(oCmd, "ColorShadow", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, newOSDSetting.ColorShadow)
					.AddParamToCommand(oCmd, "FontName", ADODB.DataTypeEnum.adWChar, ADODB.ParameterDirectionEnum.adParamInput, 50, newOSDSetting.FontName)
					.AddParamToCommand(oCmd, "FontHeight", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, newOSDSetting.FontHeight)
					.AddParamToCommand(oCmd, "VisibleBackground", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, newOSDSetting.VisibleBackgroundInt)
					.AddParamToCommand(oCmd, "VisibleShadow", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, newOSDSetting.VisibleShadowInt)
					.AddParamToCommand(oCmd, "Enabled", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, newOSDSetting.EnabledInt)
					.AddParamToCommand(oCmd, "UserTCPIP", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, TCPIPAddress)
					.ExecCommand(oCmd, False)
				End With
			Next
		End If

ErrCont:
		If Not oCmd Is Nothing Then oCmd = Nothing
		Exit Sub

SaveCameraOSDSettings_Err:
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume ErrCont

	End Sub

	Public Sub ClearEvent(ByVal astrEventTime As String, ByVal astrZoneName As String)

		' Both values are trimmed and sent as 30-character varchar parameters.
		Dim oCmd As ADODB.Command

		On Error GoTo ClearEventErr

		If ConnectionInfoValid() Then

			oCmd = New ADODB.Command
			With oCmd
				.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
				.CommandText = "ds_ClearEvent"
			End With
			With mobjMyConnection
				.AddParamToCommand(oCmd, "EventTime", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 30, Trim(astrEventTime))
				.AddParamToCommand(oCmd, "ZoneName", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 30, Trim(astrZoneName))
				.ExecCommand(oCmd, False)
			End With
		End If

ErrCont:
		If Not oCmd Is Nothing Then oCmd = Nothing
		Exit Sub

ClearEventErr:
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume ErrCont

	End Sub

	Public Function GetEventDetail(ByVal astrEventTime As String, ByVal astrZoneName As String) As ADODB.Recordset

		' Returns an empty new Recordset rather than Nothing when no query ran.
		Dim oCmd As ADODB.Command
		Dim recTmp As ADODB.Recordset

		On Error GoTo GetEventDetailErr

		GetEventDetail = Nothing
		If ConnectionInfoValid() Then
			oCmd = New ADODB.Command
			With oCmd
				.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
				.CommandText = "ds_getEventDetail"
			End With
			With mobjMyConnection
				.AddParamToCommand(oCmd, "EventTime", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 30, Trim(astrEventTime))
				.AddParamToCommand(oCmd, "Zone", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 30, Trim(astrZoneName))
				recTmp = .GetRecordset(oCmd, False)
			End With
		End If

ErrCont:
		If recTmp Is Nothing Then
			GetEventDetail = New ADODB.Recordset
		Else
			GetEventDetail = recTmp
		End If
		If Not oCmd Is Nothing Then oCmd = Nothing

		Exit Function

GetEventDetailErr:
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume ErrCont

	End Function

	Public Function GetCurrentEvents(ByVal alngSortBy As SortCurrentEventsBy, ByVal alngNumberOfRows As Integer) As ADODB.Recordset

		' The sort order is sent as its enum number, 0 for priority and 1 for date.
		Dim sSql As String

		On Error GoTo GetCurrentEventsErr

		sSql = "ds_getCurrentEvents " & CStr(alngSortBy) & ", " & CStr(alngNumberOfRows)
		GetCurrentEvents = GetRecordset(sSql)
		Exit Function

GetCurrentEventsErr:

		Err.Raise(Err.Number, Err.Source, Err.Description)

	End Function

	Public Function GetEventsTimeZone(ByVal astrZoneName As String, ByVal astrStartTime As String, ByVal astrEndTime As String, ByVal astrDescription As String) As ADODB.Recordset

		' Zone, start and end are 30-character varchar parameters and the description is 128; an
		' empty new Recordset is returned when no query ran.
		Dim recTmp As ADODB.Recordset
		Dim oCmd As ADODB.Command

		GetEventsTimeZone = Nothing
		If ConnectionInfoValid() Then
			oCmd = New ADODB.Command
			With oCmd
				.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
				.CommandText = "ds_GetEventsbyTimeZone"
			End With
			With mobjMyConnection
				.AddParamToCommand(oCmd, "Zone", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 30, Trim(astrZoneName))
				.AddParamToCommand(oCmd, "StartDate", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 30, Trim(astrStartTime))
				.AddParamToCommand(oCmd, "EndDate", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 30, Trim(astrEndTime))
				.AddParamToCommand(oCmd, "EventDescription", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 128, Trim(astrDescription))
				recTmp = .GetRecordset(oCmd, False)
			End With
		End If

ErrCont:
		If recTmp Is Nothing Then
			GetEventsTimeZone = New ADODB.Recordset
		Else
			GetEventsTimeZone = recTmp
		End If
		If Not oCmd Is Nothing Then oCmd = Nothing

		Exit Function

GetEventsTimeZoneErr:
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume ErrCont

	End Function

	Private Function GetRecordset(ByVal sSQL As String) As ADODB.Recordset

		' Runs raw SQL text on the shared connection and returns Nothing when the connection
		' details are invalid.
		Dim recTmp As ADODB.Recordset

		On Error GoTo GetRecordsetErr

		If ConnectionInfoValid() Then
			recTmp = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)
		End If

GetRecordsetErrCont:
		GetRecordset = recTmp

		Exit Function

GetRecordsetErr:
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume GetRecordsetErrCont

	End Function

	Private Function GetDataSetWithParams(ByVal sSql As String, ByVal ParamArray values() As Object) As System.Data.DataSet
		' Binds each value by position as @p0, @p1 and so on with AddWithValue, turning Nothing
		' into an empty string. The command is disposed once GetDataSet returns, and the DataSet
		' belongs to the caller.
		Using cmd As System.Data.SqlClient.SqlCommand = mobjMyConnection.CreateSqlCommand
			cmd.CommandType = CommandType.Text
			cmd.CommandText = sSql
			For i As Integer = 0 To values.Length - 1
				' If returns the second operand only when values(i) is Nothing. Example: the
				' values "A" and Nothing bind @p0 to "A" and @p1 to "".
				cmd.Parameters.AddWithValue("@p" & CStr(i), If(values(i), CObj(String.Empty)))
			Next
			Return mobjMyConnection.GetDataSet(cmd, False)
		End Using
	End Function

	Private Function ExecSqlWithParams(ByVal sSql As String, ByVal ParamArray values() As Object) As Boolean
		' Success means GetDataSet returned a dataset, even one with no tables; the dataset is
		' disposed at once. Passing values, already an Object array, into the ParamArray hands
		' over that same array, so parameter positions are kept.
		Using ds As System.Data.DataSet = GetDataSetWithParams(sSql, values)
			Return Not ds Is Nothing
		End Using
	End Function

	Private Sub AddStringParam(ByVal oCmd As ADODB.Command, ByVal Name As String, ByVal Value As String, ByVal IsUnicode As Boolean)
		' Nothing becomes an empty string, and the size is at least 1 because ADO needs a non-zero
		' size for variable-length parameters; IsUnicode selects adVarWChar instead of adVarChar.
		Dim sVal As String = If(Value, String.Empty)
		Dim eType As ADODB.DataTypeEnum = ADODB.DataTypeEnum.adVarChar
		If IsUnicode Then eType = ADODB.DataTypeEnum.adVarWChar
		mobjMyConnection.AddParamToCommand(oCmd, Name, eType, ADODB.ParameterDirectionEnum.adParamInput, System.Math.Max(1, sVal.Length), sVal)
	End Sub

	Public Function GetActivityUsers() As ADODB.Recordset

		' Returns Nothing on databases older than 2.0.0.
		Dim recTmp As ADODB.Recordset

		On Error GoTo GetActivityUsersErr
		GetActivityUsers = Nothing
		With Me.DatabaseInfo
			If .DatabaseVersionCheck("2.0.0") Then
				GetActivityUsers = GetRecordset("sp_GetActivityUsers")
			End If
		End With

		Exit Function

GetActivityUsersErr:
		Err.Raise(Err.Number, Err.Source & "->GetActivityUsers", Err.Description)

	End Function

	Public Function GetActivityTypes() As ADODB.Recordset

		' Returns Nothing on databases older than 2.0.0.
		Dim recTmp As ADODB.Recordset

		On Error GoTo GetActivityTypesErr
		GetActivityTypes = Nothing
		With Me.DatabaseInfo
			If .DatabaseVersionCheck("2.0.0") Then
				GetActivityTypes = GetRecordset("sp_GetActivityTypes")
			End If
		End With

		Exit Function

GetActivityTypesErr:
		Err.Raise(Err.Number, Err.Source & "->GetActivityTypes", Err.Description)

	End Function

	Public Function GetCamerasForDigitalSENTRY() As ADODB.Recordset

		Dim recTmp As ADODB.Recordset
		Dim sSql As String

		On Error GoTo GetCamerasForDigitalSENTRYErr
		GetCamerasForDigitalSENTRY = GetRecordset("sp_Camera_get_DigitalSentry")
		Exit Function

GetCamerasForDigitalSENTRYErr:

		Err.Raise(Err.Number, Err.Source, Err.Description)

	End Function

	Public Sub DeleteComputer(ByVal ComputerName As String)
		' Deletes the computer through its own DeleteComputer and then removes it from the
		' collection. It uses the mobjComputers field, so the computers must be loaded.
		If mobjComputers.ComputerExists(ComputerName) Then
			mobjComputers.Item(ComputerName).DeleteComputer()
			mobjComputers.Remove(ComputerName)
		End If
	End Sub

	Public Function CameraDetails() As dsActiveCamera

		' Returns a new, unsaved camera object attached to this system, with the device types and
		' camera inputs already loaded and CameraPortName set to "SYSTEM".
		Dim objAC As dsActiveCamera
		objAC = New dsActiveCamera
		objAC.Server = Me
		objAC.VideoInputDeviceTypes = VideoInputDeviceTypes
		objAC.CameraInputs = CameraInputs
		objAC.CameraPortName = "SYSTEM"

		CameraDetails = objAC
		objAC = Nothing

	End Function

	Public Sub ResetSystem()

		' Clears the cached flags so each value is read again on its next use, and moves StructSet
		' back 24 hours to make the time zone data stale. Each loaded collection gets
		' PrepareDestroy before it is dropped. Camera inputs are dropped without PrepareDestroy;
		' tapes, digital input device types, the recorded video summary, member roles and the
		' ignore list are kept.
		mMyTimeZoneInfo.StructSet = DateAdd(Microsoft.VisualBasic.DateInterval.Hour, -24, Now)
		mbStorageOptions = False

		mbActiveEYESet = False 'dbInfo Outdated Change
		'''''''''''''''''''''' For Active Alert

		mbActiveAlertDateGMTSet = False
		'For Active Alert
		mbActiveAlertPrePostRead = False

		mbDefaultImageSizeSet = False

		mobjAudioChannelsSystem = Nothing

		If Not mobjDatabaseInfo Is Nothing Then mobjDatabaseInfo.PrepareDestroy()
		If Not mobjArchiveDevices Is Nothing Then mobjArchiveDevices.PrepareDestroy()
		If Not mobjVideoInputDeviceTypes Is Nothing Then mobjVideoInputDeviceTypes.PrepareDestroy()
		If Not mobjSerialComTypes Is Nothing Then mobjSerialComTypes.PrepareDestroy()
		If Not mobjEndOfLineChars Is Nothing Then mobjEndOfLineChars.PrepareDestroy()
		If Not mobjUserCamAssignment Is Nothing Then mobjUserCamAssignment.PrepareDestroy()
		If Not mobjZones Is Nothing Then mobjZones.PrepareDestroy()
		If Not mobjConfigParms Is Nothing Then mobjConfigParms.PrepareDestroy()
		If Not mobjActiveCameras Is Nothing Then mobjActiveCameras.PrepareDestroy()
		If Not mobjCameraGroups Is Nothing Then mobjCameraGroups.PrepareDestroy()
		If Not mobjActiveAlertEmailAccounts Is Nothing Then mobjActiveAlertEmailAccounts.PrepareDestroy()
		If Not mobjEmailAccounts Is Nothing Then mobjEmailAccounts.PrepareDestroy()
		If Not mobjIPCameras Is Nothing Then mobjIPCameras.PrepareDestroy()
		If Not mobjCompressionTypes Is Nothing Then mobjCompressionTypes.PrepareDestroy()
		If Not mobjCOMPorts Is Nothing Then mobjCOMPorts.PrepareDestroy()
		If Not mobjPTZPorts Is Nothing Then mobjPTZPorts.PrepareDestroy()
		If Not mobjPTZTours Is Nothing Then mobjPTZTours.PrepareDestroy()
		If Not mobjThrottleExemptIPs Is Nothing Then mobjThrottleExemptIPs.PrepareDestroy()
		If Not mobjPTZTypes Is Nothing Then mobjPTZTypes.PrepareDestroy()
		If Not mobjDigitalInputPoints Is Nothing Then mobjDigitalInputPoints.PrepareDestroy()
		If Not mobjSerialInputs Is Nothing Then mobjSerialInputs.PrepareDestroy()
		If Not mobjComputers Is Nothing Then mobjComputers.PrepareDestroy()
		If Not mobjStorageLocations Is Nothing Then mobjStorageLocations.PrepareDestroy()

		mobjDatabaseInfo = Nothing
		mobjArchiveDevices = Nothing
		mobjCameraInputs = Nothing
		mobjVideoInputDeviceTypes = Nothing
		mobjSerialComTypes = Nothing
		mobjEndOfLineChars = Nothing
		mobjUserCamAssignment = Nothing
		mobjZones = Nothing
		mobjConfigParms = Nothing
		mobjActiveCameras = Nothing
		mobjCameraGroups = Nothing
		mobjActiveAlertEmailAccounts = Nothing
		mobjEmailAccounts = Nothing
		mobjIPCameras = Nothing
		mobjCompressionTypes = Nothing
		mobjCOMPorts = Nothing
		mobjPTZPorts = Nothing
		mobjPTZTours = Nothing
		mobjThrottleExemptIPs = Nothing
		mobjPTZTypes = Nothing
		mobjDigitalInputPoints = Nothing
		mobjSerialInputs = Nothing
		mobjComputers = Nothing
		mobjStorageLocations = Nothing

	End Sub

	Private Sub InitStorageLocations()
		' Like the other Init methods: the object is created once with the current credentials and
		' a back-reference, then loaded on every call.
		If mobjStorageLocations Is Nothing Then
			mobjStorageLocations = New dsStorageLocations
			With mobjStorageLocations
				.SetConnectionTrusted(UseTrustedConnection)
				With .ConnectionInfo
					.UserName = UserID
					.Password = Password
					.ServerIP = TCPIPAddress
				End With
				.System_Renamed = Me
			End With
		End If
		mobjStorageLocations.GetData()
	End Sub

	Private Sub InitPTZPorts()
		If mobjPTZPorts Is Nothing Then
			mobjPTZPorts = New dsPTZPorts
			With mobjPTZPorts
				.SetConnectionTrusted(UseTrustedConnection)
				With .ConnectionInfo
					.UserName = UserID
					.Password = Password
					.ServerIP = TCPIPAddress
				End With
				.System_Renamed = Me
			End With
		End If
		mobjPTZPorts.GetData()
	End Sub

	Private Sub InitEmailAccounts()
		If mobjEmailAccounts Is Nothing Then
			mobjEmailAccounts = New dsEmailAccounts
			With mobjEmailAccounts
				.SetConnectionTrusted(UseTrustedConnection)
				With .ConnectionInfo
					.UserName = UserID
					.Password = Password
					.ServerIP = TCPIPAddress
				End With
				.System_Renamed = Me
			End With
		End If
		mobjEmailAccounts.GetData()
	End Sub

	Private Sub InitIPCameras()
		' A new list starts with its check time two hours back, so the first call loads it. After
		' that a reload happens only when more than 20 seconds have passed. Example: a load at
		' 10:00:00 is reused by a call at 10:00:15, and a call at 10:00:21 reloads.
		If mobjIPCameras Is Nothing Then
			mobjIPCameras = New dsIPCameras
			With mobjIPCameras
				.SetConnectionTrusted(UseTrustedConnection)
				With .ConnectionInfo
					.UserName = UserID
					.Password = Password
					.ServerIP = TCPIPAddress
				End With
				.System_Renamed = Me
				mdteLastIPCheck = DateAdd(Microsoft.VisualBasic.DateInterval.Hour, -2, Now)
			End With
		End If
		If DateDiff(DateInterval.Second, mdteLastIPCheck, Now) > 20 Then
			mdteLastIPCheck = Now
			mobjIPCameras.GetData()
		End If
	End Sub

	Private Sub InitCompressionTypes()
		If mobjCompressionTypes Is Nothing Then
			mobjCompressionTypes = New dsCompressionTypes
			With mobjCompressionTypes
				.SetConnectionTrusted(UseTrustedConnection)
				With .ConnectionInfo
					.UserName = UserID
					.Password = Password
					.ServerIP = TCPIPAddress
				End With
				.System_Renamed = Me
			End With
		End If
		mobjCompressionTypes.GetData()
	End Sub

	Private Sub InitCOMPorts()
		If mobjCOMPorts Is Nothing Then
			mobjCOMPorts = New dsCOMPorts
			With mobjCOMPorts
				.SetConnectionTrusted(UseTrustedConnection)
				With .ConnectionInfo
					.UserName = UserID
					.Password = Password
					.ServerIP = TCPIPAddress
				End With
				.System_Renamed = Me
			End With
		End If
		mobjCOMPorts.GetData()
	End Sub

	Private Sub InitEndOfLineChars()
		If mobjEndOfLineChars Is Nothing Then
			mobjEndOfLineChars = New dsEndOfLineChars
			With mobjEndOfLineChars
				.SetConnectionTrusted(UseTrustedConnection)
				With .ConnectionInfo
					.UserName = UserID
					.Password = Password
					.ServerIP = TCPIPAddress
				End With
				.System_Renamed = Me
			End With
		End If
		mobjEndOfLineChars.GetData()
	End Sub

	Private Sub InitSerialComTypes()
		If mobjSerialComTypes Is Nothing Then
			mobjSerialComTypes = New dsSerialComTypes
			With mobjSerialComTypes
				.SetConnectionTrusted(UseTrustedConnection)
				With .ConnectionInfo
					.UserName = UserID
					.Password = Password
					.ServerIP = TCPIPAddress
				End With
				.System_Renamed = Me
			End With
		End If
		mobjSerialComTypes.GetData()
	End Sub

	Friend Sub DigitalInputPointsReset()
		' Drops the list, so the next DigitalInputPoints access builds and loads a new one.
		If Not mobjDigitalInputPoints Is Nothing Then
			mobjDigitalInputPoints = Nothing
		End If
	End Sub

	Friend Sub ChangeCameraName(ByVal OldName As String, ByVal NewName As String)
		' Requires the active camera list to exist.
		mobjActiveCameras.ChangeCameraName(OldName, NewName)
	End Sub

	Friend Sub ResetCameraGroups()
		' Drops the groups, so the next CameraGroups access rebuilds them.
		mobjCameraGroups = Nothing
	End Sub

	Friend Sub SetUserRights(ByRef obj As dalteVia.dsUserRights)
		' Adopts the shared rights collection and registers this system's ID, user, password and
		' address in it; security is read at once only if the system is already connected.
		mobjMyUserRights = obj
		mobjMyUserRights.Add(SystemID, UserID, Password, TCPIPAddress)
		If IsConnected Then mobjMyUserRights.ReadSecurity(SystemID, UserID)
	End Sub

	Private Sub InitConfigParms()
		' Loads only when the list is empty.
		If mobjConfigParms Is Nothing Then
			mobjConfigParms = New dsConfigParms
			mobjConfigParms.SetConnectionTrusted(UseTrustedConnection)
			mobjConfigParms.System_Renamed = Me
			With mobjConfigParms.ConnectionInfo
				.UserName = UserID
				.Password = Password
				.ServerIP = TCPIPAddress
			End With
		End If
		If mobjConfigParms.Count = 0 Then mobjConfigParms.GetData()
	End Sub

	Public Sub StartSession(ByVal Interface_Renamed As Boolean)

		' With valid connection details, runs sp_startsession with the user, IP address and
		' interface flag under a lock. It then marks the session started, reads security and, for
		' a config manager, revokes execute on sp_Computer_update from Live Video. Without valid
		' connection details, on a trusted connection, sp_WindowsAuthLogin supplies the user name,
		' token and expiry. An error before the revoke step clears both session flags and is
		' raised again.
		On Error GoTo StartSessionErr

		If Me.ConnectionInfoValid() Then
			Dim bOK As Boolean
			Dim sSql As String
			Using t As ActionTimer = New ActionTimer("Executing sp_startsession")
				' The lock on this object keeps this use of the shared connection apart from
				' InitActiveCameras, which locks the same object; a Monitor lock can be entered
				' again on the same thread.
				SyncLock Me
					Using cmd As System.Data.SqlClient.SqlCommand = mobjMyConnection.CreateSqlCommand
						cmd.CommandType = CommandType.StoredProcedure
						cmd.CommandText = "sp_startsession"
						cmd.Parameters.Add("@UserID", SqlDbType.VarChar, 128).Value = UserID
						cmd.Parameters.Add("@IPAddress", SqlDbType.VarChar, 15).Value = mobjMyEnvironment.IPAddress
						cmd.Parameters.Add("@Interface", SqlDbType.Bit).Value = Interface_Renamed
						cmd.ExecuteNonQuery()
						bOK = True

					End Using
					' The connection is closed inside the lock, after the command has been
					' disposed.
					mobjMyConnection.CloseConnection()
				End SyncLock
			End Using
			If bOK Then
				mbSessionStarted = True
				mbIsConnected = True
				If Not mobjMyUserRights Is Nothing Then
					Using t As ActionTimer = New ActionTimer("ReadSecurity")
						SyncLock Me
							mobjMyUserRights.ReadSecurity(SystemID, UserID)
						End SyncLock
					End Using
					If UserRights.ConfigManager Then
						' From here on, errors no longer clear the session flags, and a failing
						' revoke is ignored.
						On Error Resume Next
						Using t As ActionTimer = New ActionTimer("Revoking permissions")
							sSql = "revoke execute on [dbo].[sp_Computer_update] TO [Live Video]"
							SyncLock Me
								bOK = mobjMyConnection.ExecSQLFull(sSql, False)
							End SyncLock
						End Using
					End If
				End If
			Else
				Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource, mobjMyConnection.ErrorDescription)
			End If
		Else
			If mobjMyConnection.UseTrustedConnection Then
				Dim sSql As String
				sSql = "sp_WindowsAuthLogin"
				Using ds As System.Data.DataSet = mobjMyConnection.GetDataSetFromSQL(sSql, False)
					If ds.Tables.Count > 0 Then
						' Any table at all counts as a started session, even one with no rows; a
						' DBNull column keeps the previous value.
						mbSessionStarted = True
						mbIsConnected = True
						Dim dr As System.Data.DataRow
						For Each dr In ds.Tables(0).Rows
							If Not IsDBNull(dr("Username")) Then msUserID = dr("Username").ToString
							If Not IsDBNull(dr("Token")) Then msPassword = dr("Token").ToString
							If Not IsDBNull(dr("TokenExpires")) Then msExpireTime = dr("TokenExpires").ToString
						Next
					End If
				End Using
			End If
		End If

		Exit Sub

StartSessionErr:
		mbSessionStarted = False
		mbIsConnected = False
		Err.Raise(Err.Number, Err.Source, Err.Description)

	End Sub

	Public Sub EndSession(ByVal Interface_Renamed As Boolean)

		' Clears both flags first, so the system counts as disconnected even if the call fails.
		' The interface flag is sent as 1 or 0: CInt(True) is -1, and Abs turns it into 1.
		On Error GoTo EndSessionErr

		mbIsConnected = False
		mbSessionStarted = False
		If Me.ConnectionInfoValid() Then
			Dim bOK As Boolean
			Dim sSql As String
			sSql = "sp_endsession @p0, @p1, @p2"
			bOK = ExecSqlWithParams(sSql, UserID, mobjMyEnvironment.IPAddress, System.Math.Abs(CInt(Interface_Renamed)))
		End If

		Exit Sub

EndSessionErr:
		Err.Raise(Err.Number, Err.Source & " EndingSession ", Err.Description)

	End Sub

	Public Function SessionStarted() As Boolean
		SessionStarted = mbSessionStarted
	End Function

	Private Sub InitVideoInputDeviceTypes()
		' Loads only when the list is empty.
		If mobjVideoInputDeviceTypes Is Nothing Then
			mobjVideoInputDeviceTypes = New dsVideoInputDeviceTypes
			With mobjVideoInputDeviceTypes
				.SetConnectionTrusted(UseTrustedConnection)
				.System_Renamed = Me
				With .ConnectionInfo
					.UserName = UserID
					.ServerIP = TCPIPAddress
					.Password = Password
				End With
			End With
		End If
		If mobjVideoInputDeviceTypes.Count = 0 Then mobjVideoInputDeviceTypes.GetData()
	End Sub

	Private Sub InitCameraInputs()
		' Loads summary data with argument 0 only when the list is empty.
		If mobjCameraInputs Is Nothing Then
			mobjCameraInputs = New dsCameraInputs
			With mobjCameraInputs
				.SetConnectionTrusted(UseTrustedConnection)
				.System_Renamed = Me
				With .ConnectionInfo
					.UserName = UserID
					.ServerIP = TCPIPAddress
					.Password = Password
				End With
			End With
		End If
		If mobjCameraInputs.Count = 0 Then mobjCameraInputs.GetSummaryData(0)
	End Sub

	Private Sub InitZones()
		If mobjZones Is Nothing Then
			mobjZones = New dsZones
			With mobjZones
				.SetConnectionTrusted(UseTrustedConnection)
				With .ConnectionInfo
					.UserName = UserID
					.ServerIP = TCPIPAddress
					.Password = Password
				End With
				.System_Renamed = Me
			End With
		End If
		' Loads summary data only when the zone list is empty.
		If mobjZones.Count = 0 Then
			mobjZones.GetSummaryData()
		End If
	End Sub

	Friend Sub RefreshActiveCamsVID(ByVal ForVIDId As Short)
		' Reloads the cameras for one video input device, attaches the device types and camera
		' inputs again, and gives each computer that has that device its new camera list. It works
		' on the fields, so all of them must already be loaded.
		Dim objComputer As dsComputer

		mobjActiveCameras.RefreshActiveforVID(ForVIDId)
		mobjActiveCameras.SetVideoInputDeviceType(mobjVideoInputDeviceTypes)
		mobjActiveCameras.CameraInputs = mobjCameraInputs
		For Each objComputer In mobjComputers
			If objComputer.VideoInputDeviceExists(ForVIDId) Then
				objComputer.ActiveCameras = mobjActiveCameras.ActiveCamerasForComputer(objComputer.ComputerName)
			End If
		Next objComputer
		If Not objComputer Is Nothing Then objComputer = Nothing

	End Sub

	Private Sub InitComputers()

		' Makes sure active cameras, camera inputs and video input device types are loaded, reads
		' security, and wires the types and inputs into the camera list. Only if the computer list
		' is empty does it load the computers and give each one its cameras by computer name, so
		' the cameras are loaded and wired before the computers take their subsets.
		Dim objActiveCamera As dsActiveCamera
		Dim objComputer As dsComputer
		Dim bNewActiveCameras As Boolean

		If mobjComputers Is Nothing Then
			mobjComputers = New dsComputers
			mobjComputers.SetConnectionTrusted(UseTrustedConnection)
			mobjComputers.System_Renamed = Me
			With mobjComputers.ConnectionInfo
				.UserName = UserID
				.Password = Password
				.ServerIP = TCPIPAddress
			End With
		End If

		Using t As ActionTimer = New ActionTimer("InitActiveCameras")
			If mobjActiveCameras Is Nothing Then
				InitActiveCameras()
			Else
				If mobjActiveCameras.Count = 0 Then InitActiveCameras()
			End If
		End Using


		Using t As ActionTimer = New ActionTimer("InitCameraInputs")
			If mobjCameraInputs Is Nothing Then
				Call InitCameraInputs()
			Else
				If mobjCameraInputs.Count = 0 Then Call InitCameraInputs()
			End If
		End Using

		Using t As ActionTimer = New ActionTimer("InitVideoInputDeviceTypes")
			If mobjVideoInputDeviceTypes Is Nothing Then
				Call InitVideoInputDeviceTypes()
			Else
				If mobjVideoInputDeviceTypes.Count = 0 Then Call InitVideoInputDeviceTypes()
			End If
		End Using

		If Not mobjMyUserRights Is Nothing Then mobjMyUserRights.ReadSecurity(SystemID, UserID)
		Using t As ActionTimer = New ActionTimer("SetVideoInputDeviceType")
			mobjActiveCameras.SetVideoInputDeviceType(mobjVideoInputDeviceTypes)
		End Using
		mobjActiveCameras.CameraInputs = mobjCameraInputs
		If mobjComputers.Count = 0 Then
			Using t As ActionTimer = New ActionTimer("mobjComputers.GetData()")
				mobjComputers.GetData()
			End Using
			Using t As ActionTimer = New ActionTimer("ActiveCameras")
				For Each objComputer In mobjComputers
					objComputer.ActiveCameras = mobjActiveCameras.ActiveCamerasForComputer(objComputer.ComputerName)
				Next objComputer
			End Using
		End If

		If Not objComputer Is Nothing Then objComputer = Nothing

	End Sub

	Private Sub InitActiveCameras()
		SyncLock Me
			Dim bNewList As Boolean = False
			If mobjActiveCameras Is Nothing Then
				mobjActiveCameras = New dsActiveCameras
				With mobjActiveCameras
					.SetConnectionTrusted(UseTrustedConnection)
					With .ConnectionInfo
						.UserName = UserID
						.ServerIP = TCPIPAddress
						.Password = Password
					End With
				End With
				bNewList = True
			End If
			mobjActiveCameras.Server = Me
			If mobjActiveCameras.Count = 0 Then
				Using t As ActionTimer = New ActionTimer("GetActiveCameras")
					mobjActiveCameras.GetActiveCameras(0)
				End Using
				'added object state evaluation
				If bNewList Then
					With Me.DatabaseInfo
						If .DatabaseVersionCheck("3.0.0.1") Then
							Using t As ActionTimer = New ActionTimer("ProcessCoviCamerasDetails")
								Call ProcessCoviCamerasDetails()
							End Using
						End If
					End With
				End If
			End If
		End SyncLock

	End Sub

	Private Sub InitActiveAlertEmailAccounts()
		' Refreshes only when the list is empty.
		If mobjActiveAlertEmailAccounts Is Nothing Then
			mobjActiveAlertEmailAccounts = New dsActiveAlertEmailAccounts
			With mobjActiveAlertEmailAccounts
				.SetConnectionTrusted(UseTrustedConnection)
				With .ConnectionInfo
					.UserName = UserID
					.Password = Password
					.ServerIP = TCPIPAddress
				End With
				.System_Renamed = Me
			End With
		End If
		If mobjActiveAlertEmailAccounts.Count = 0 Then
			Call mobjActiveAlertEmailAccounts.Refresh()
		End If
	End Sub

	''' <summary>
	''' Attaching a file makes it the source for ID, address and credentials; see InSolleVanFile.
	''' </summary>
	Friend Sub ServersFile(ByRef SFile As solleVanFile.dsServerFile, ByVal SystemName As String)
		mobjSFile = SFile
		msSystemName = SystemName
	End Sub

	Private Function ConnectionInfoValid() As Boolean
		' Copies the current user, password and address into the shared connection before asking
		' it, so changes made through the setters, or the server file's values, apply from the
		' next query on. Returns False when no connection object exists.
		If mobjMyConnection Is Nothing Then
			ConnectionInfoValid = False
		Else
			With mobjMyConnection
				.UserName = UserID
				.Password = Password
				.ServerIP = TCPIPAddress
			End With
			ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid()
		End If
	End Function

	Public Sub New()
		MyBase.New()

		Class_Initialize_Renamed()
	End Sub

	Public Sub New(ByVal SystemName As String, ByVal SystemID As Short, ByVal TCPIPAddress As String)
		Me.New(New dsEnvironment, SystemName, SystemID, TCPIPAddress)
		mobjMyEnvironment.PopulateEnvironment_Registry()

	End Sub

	Public Sub New(ByVal dsEnvironment As dsEnvironment, ByVal SystemName As String, ByVal SystemID As Short, ByVal TCPIPAddress As String)
		' Sets up a system that logs in with a trusted connection: the environment is filled from
		' the registry, no server file is attached, and both this object and the shared connection
		' are put in trusted mode.
		MyBase.New()

		Class_Initialize_Renamed()
		mobjMyEnvironment = dsEnvironment
		mobjMyEnvironment.PopulateEnvironment_Registry()

		mobjSFile = Nothing
		msTCPIPAddress = TCPIPAddress
		msSystemName = SystemName
		miSystemID = SystemID
		Me.UseTrustedConnection = True
		mobjMyConnection.UseTrustedConnection = True
	End Sub

	Public Sub New(ByVal SystemName As String, ByVal SystemID As Short, ByVal TCPIPAddress As String, ByVal UserName As String, ByVal Password As String)
		Me.New(New dsEnvironment, SystemName, SystemID, TCPIPAddress, UserName, Password)
		mobjMyEnvironment.PopulateEnvironment_Registry()

	End Sub

	Public Sub New(ByVal dsEnvironment As dsEnvironment, ByVal SystemName As String, ByVal SystemID As Short, ByVal TCPIPAddress As String, ByVal UserName As String, ByVal Password As String)
		' Sets up a system with an explicit user name and password and creates its own rights
		' collection holding this system's entry; security is read only if the system already
		' counts as connected.
		MyBase.New()

		Class_Initialize_Renamed()
		mobjMyEnvironment = dsEnvironment

		mobjSFile = Nothing
		msUserID = UserName
		msPassword = Password
		msTCPIPAddress = TCPIPAddress
		msSystemName = SystemName
		miSystemID = SystemID
		mobjMyUserRights = New dalteVia.dsUserRights
		mobjMyUserRights.Add(Me.SystemID, UserID, Me.Password, Me.TCPIPAddress)
		If IsConnected Then mobjMyUserRights.ReadSecurity(Me.SystemID, UserID)
	End Sub

	Friend Sub PrepareDestroy()

		' Resets the system, removes its entry from the rights collection, and releases the
		' environment and the owning collection; errors are ignored so the teardown runs to the
		' end.
		On Error Resume Next

		ResetSystem()
		If Not mobjMyUserRights Is Nothing Then
			mobjMyUserRights.Remove(CStr(SystemID))
			mobjMyUserRights = Nothing
		End If

		mobjMyEnvironment = Nothing
		mobjSystemsCollection = Nothing

	End Sub

	Private Sub Class_Terminate_Renamed()

		' Final cleanup: resets the system, then releases every remaining reference, closes the
		' ignore-list recordset and removes this system from the rights collection; errors are
		' ignored.
		On Error Resume Next

		ResetSystem()
		If Not mobjTapes Is Nothing Then mobjTapes = Nothing
		If Not mobjSystemsCollection Is Nothing Then mobjSystemsCollection = Nothing
		If Not mobjArchiveDevices Is Nothing Then mobjArchiveDevices = Nothing
		If Not mrecIgnoreMessages Is Nothing Then
			mrecIgnoreMessages.Close()
			mrecIgnoreMessages = Nothing
		End If
		If Not mobjDigitalInputDeviceTypes Is Nothing Then mobjDigitalInputDeviceTypes = Nothing
		If Not mobjMyEnvironment Is Nothing Then mobjMyEnvironment = Nothing
		If Not mobjRecordedVideoSummary Is Nothing Then mobjRecordedVideoSummary = Nothing
		If Not mobjMyConnection Is Nothing Then mobjMyConnection = Nothing
		If Not mobjDatabaseInfo Is Nothing Then mobjDatabaseInfo = Nothing
		If Not mobjStorageLocations Is Nothing Then mobjStorageLocations = Nothing
		If Not mobjEmailAccounts Is Nothing Then mobjEmailAccounts = Nothing
		If Not mobjIPCameras Is Nothing Then mobjIPCameras = Nothing
		If Not mobjCompressionTypes Is Nothing Then mobjCompressionTypes = Nothing
		If Not mobjCOMPorts Is Nothing Then mobjCOMPorts = Nothing
		If Not mobjPTZPorts Is Nothing Then mobjPTZPorts = Nothing
		If Not mobjPTZTours Is Nothing Then mobjPTZTours = Nothing
		If Not mobjThrottleExemptIPs Is Nothing Then mobjThrottleExemptIPs = Nothing
		If Not mobjPTZTypes Is Nothing Then mobjPTZTypes = Nothing
		If Not mobjEndOfLineChars Is Nothing Then mobjEndOfLineChars = Nothing
		If Not mobjSerialComTypes Is Nothing Then mobjSerialComTypes = Nothing
		If Not mobjCameraInputs Is Nothing Then mobjCameraInputs = Nothing
		mobjAudioChannelsSystem = Nothing
		If Not mobjSerialInputs Is Nothing Then mobjSerialInputs = Nothing
		If Not mobjDigitalInputPoints Is Nothing Then mobjDigitalInputPoints = Nothing
		If Not mobjCameraGroups Is Nothing Then mobjCameraGroups = Nothing
		If Not mobjActiveAlertEmailAccounts Is Nothing Then mobjActiveAlertEmailAccounts = Nothing
		If Not mobjMyUserRights Is Nothing Then
			mobjMyUserRights.Remove(CStr(Me.SystemID))
			mobjMyUserRights = Nothing
		End If
		If Not mobjUserCamAssignment Is Nothing Then mobjUserCamAssignment = Nothing
		If Not mobjConfigParms Is Nothing Then mobjConfigParms = Nothing
		If Not mobjVideoInputDeviceTypes Is Nothing Then mobjVideoInputDeviceTypes = Nothing
		If Not mobjZones Is Nothing Then mobjZones = Nothing
		If Not mobjSFile Is Nothing Then mobjSFile = Nothing
		If Not mobjActiveCameras Is Nothing Then mobjActiveCameras = Nothing
		If Not mobjComputers Is Nothing Then mobjComputers = Nothing

	End Sub

	Public Function IPAddressValid(ByVal TCPIPAddress As String) As Boolean
		IPAddressValid = IPAddressIsValid(TCPIPAddress)
	End Function

	Public Overrides Function ToString() As String
		' The system name serves as the display text.
		Return (SystemName)
	End Function

	Public Class ActionTimer
		Implements IDisposable

		''' <summary>
		''' Holds the description of a named step and the time the step began; the class wraps its
		''' slower steps in Using blocks with one of these.
		''' </summary>
		Public Description As String
		Public StartTime As DateTime

		Sub New(ByVal desc As String)
			Me.Description = desc
			Me.StartTime = DateTime.Now
		End Sub

		Sub Dispose() Implements IDisposable.Dispose

		End Sub

	End Class

	''' <summary>
	''' StructSet is the time the data was stamped, the bias values are in minutes, and the switch
	''' dates are server local times; the two GMT dates are derived from them in
	''' GetSystemTimeZoneInfo.
	''' </summary>
	Private Structure tMYTZINFO
		Dim StructSet As DateTime
		Dim Bias As Integer
		Dim STBias As Integer
		Dim DSTBias As Integer
		Dim Observing As tzBIASOBSERVE
		Dim STDate As DateTime
		Dim DSTDate As DateTime
		Dim STDateGMT As DateTime
		Dim DSTDateGMT As DateTime
	End Structure
	Private Enum tzBIASOBSERVE
		''' <summary>
		''' Filled from CurDSTAdjustment in GetSystemTimeZoneInfo.
		''' </summary>
		tzSTANDARD = 1
		tzDAYLIGHT
	End Enum
	Enum dsCameraRecordSpeed
		''' <summary>
		''' RecordCameraStart accepts only these three values and sends them as 1, 2 and 3.
		''' </summary>
		dsRecordFast = 1
		dsRecordMedium
		dsRecordSlow
	End Enum
	Enum SortCurrentEventsBy
		''' <summary>
		''' GetCurrentEvents sends the value as its number.
		''' </summary>
		SortPriority = 0
		SortDate = 1
	End Enum

End Class
