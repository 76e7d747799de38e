' Holds one zone's configuration: its detail fields, recording schedule, serial and digital input
' assignments, three camera lists (zone, video loss, video motion) and email accounts with
' per-camera image settings. Reading Detail loads everything through clsMyConnection: defaults
' when ZoneID is 0, otherwise the stored zone. Each part is kept twice, as a working copy and a
' snapshot; Changed compares the two and UndoAllChanges copies the snapshot back. SaveData writes
' only the parts that differ and then refreshes their snapshots, while the email methods write to
' the database at once. The owner must set the system, active cameras, digital points, serial
' inputs and zones collections before Detail or SaveData is used, because nearly every path
' dereferences them.
Option Strict Off
Option Explicit On

Imports ADODB
Imports ADODB.CommandTypeEnum
Imports ADODB.DataTypeEnum
Imports ADODB.ParameterDirectionEnum

''' <summary>
''' Exposed to COM under the given ProgId. Instances start with only a connection object; the
''' collaborating collections arrive later through the Friend and Public setters.
''' </summary>
<System.Runtime.InteropServices.ProgIdAttribute("dsZone_NET.dsZone")> Public Class dsZone
	
	''' <summary>
	''' Connection wrapper created in the constructor. ConnectionInfoValid copies the user name,
	''' password and server address from mobjSystem into it before each database operation, so
	''' credentials are never cached here.
	''' </summary>
	Private mobjMyConnection As clsMyConnection
	
	''' <summary>
	''' Zones collection of the owner, used in SaveData to rename this zone's entry through
	''' ChangeZoneName after a new zone is inserted or an existing one is renamed.
	''' </summary>
	Private mobjZones As dsZones 'local copy
       ''' <summary>
       ''' Active (non-IP) cameras, looked up by camera name for port names and IDs and by camera ID
       ''' when camera lists are expanded. When it is Nothing at load time, all three camera lists
       ''' are set to empty collections.
       ''' </summary>
       Private mobjActiveCameras As dsActiveCameras 'local copy For this camera zone assignments
       ''' <summary>
       ''' Digital input point definitions, refreshed with GetData on every load and passed to the
       ''' digital config collection so that point names and IDs can be resolved.
       ''' </summary>
       Private mobjDigitalInputPoints As dsDigitalInputPoints 'local copy For this camera zone assignments
	''' <summary>
	''' Serial input definitions, refreshed with GetData on every load; ZoneSerialInputConfigs looks
	''' entries up here by serial ID.
	''' </summary>
	Private mobjSerialInputs As dsSerialInputs 'local copy
	''' <summary>
	''' Supplies the database version checks, the client IP address sent with most procedures, the
	''' login credentials and the IP camera and computer lists, so it must be set before any
	''' database work.
	''' </summary>
	Private mobjSystem As dsSystem 'local copy
	
	''' <summary>
	''' Working zone detail edited by callers through Detail; ZoneDetailChanged compares it field by
	''' field with the snapshot below.
	''' </summary>
	Private mobjZoneDetail As dsZoneDetail 'local copy
	''' <summary>
	''' Snapshot of the detail as last loaded or saved; ZoneDetailCopy replaces it and
	''' ZoneDetailUndo copies its values back into the working object.
	''' </summary>
	Private mobjZoneDetailCopy As dsZoneDetail 'local copy
	''' <summary>
	''' Schedule collection with its own change tracking (Changed, MakeCopy, UndoChanges); it is
	''' replaced on every load.
	''' </summary>
	Private mobjZoneSchedules As dsRecordSchedules 'local copy
	''' <summary>
	''' Serial assignments for the zone with their own change tracking; only GetSerialConfig creates
	''' this object.
	''' </summary>
	Private mobjSerialConfig As dsSerialConfigs 'local copy
	''' <summary>
	''' Digital point assignments for the zone with their own change tracking; only GetDigitalConfig
	''' creates this object.
	''' </summary>
	Private mobjDigitalConfig As dsZoneDigitalConfigs 'local copy
	''' <summary>
	''' Email accounts, each with camera image settings. The email methods write changes to the
	''' database at once, and neither Changed nor UndoAllChanges looks at this collection.
	''' </summary>
	Private mobjEmailAccounts As dsZoneEmailAccounts
	
	''' <summary>
	''' Zone camera assignments as dsCameraSpecial items keyed by port name; the Copy collection is
	''' the snapshot that CollectionChanged compares against position by position.
	''' </summary>
	Private mobjZoneCameras As Collection 'local copy
	Private mobjZoneCamerasCopy As Collection 'local copy
	''' <summary>
	''' Video loss camera list and its snapshot, with the same keying and comparison as the zone
	''' cameras.
	''' </summary>
	Private mobjVidLossCams As Collection 'local copy
	Private mobjVidLossCamsCopy As Collection 'local copy
	''' <summary>
	''' Video motion camera list and its snapshot, with the same keying and comparison as the zone
	''' cameras.
	''' </summary>
	Private mobjVidMotionCams As Collection
	Private mobjVidMotionCamsCopy As Collection
	
	''' <summary>
	''' Zone name as loaded by GetZoneDetail. SaveData compares it with the detail's name to see
	''' whether the zone was renamed.
	''' </summary>
	Private mvarZoneName As String 'local copy
	''' <summary>
	''' Zero means a zone that has not been saved yet: Detail then loads defaults and SaveData
	''' inserts. The insert's return value replaces it.
	''' </summary>
	Private mvarZoneID As Integer 'local copy
       ''' <summary>
       ''' Created on first read when nothing has been loaded yet, so callers never get Nothing;
       ''' loading and saving later replace the instance, so a reference held across those calls can
       ''' go stale.
       ''' </summary>
       Public ReadOnly Property EmailAccounts() As dsZoneEmailAccounts
           Get
               If mobjEmailAccounts Is Nothing Then
                   mobjEmailAccounts = New dsZoneEmailAccounts
               End If
               EmailAccounts = mobjEmailAccounts
           End Get
       End Property
       ''' <summary>
       ''' Default property keyed by camera name. The name goes through mobjActiveCameras to get a
       ''' port name, which is then looked up in the zone list. Reading for a camera not in the zone
       ''' gives 0 because ReturnVal starts at 0; writing for such a camera is ignored. A preset
       ''' written here counts as a change, since CollectionChanged compares PTZPreset.
       ''' </summary>
       Default Public Property PTZPresetForCamera(ByVal CameraName As String) As Short
           Get
               Dim objZoneCamera As dsCameraSpecial
               Dim PortName As String
               Dim ReturnVal As Short

               PortName = mobjActiveCameras.Item(CameraName).CameraPortName
               If CameraInList(mobjZoneCameras, CStr(PortName)) Then
                   objZoneCamera = CType(mobjZoneCameras.Item(PortName), dsCameraSpecial)
                   ReturnVal = objZoneCamera.PTZPreset

                   objZoneCamera = Nothing
               End If

               PTZPresetForCamera = ReturnVal
           End Get
           Set(ByVal Value As Short)
               Dim objZoneCamera As dsCameraSpecial
               Dim PortName As String

               PortName = mobjActiveCameras.Item(CameraName).CameraPortName
               If CameraInList(mobjZoneCameras, CStr(PortName)) Then
                   objZoneCamera = CType(mobjZoneCameras.Item(PortName), dsCameraSpecial)
                   objZoneCamera.PTZPreset = Value

                   objZoneCamera = Nothing
               End If
           End Set
       End Property
       ''' <summary>
       ''' Name from the snapshot, that is, as last loaded or saved. Reading it before any load
       ''' dereferences Nothing; GetOriginalZoneName returns an empty string in that case instead.
       ''' </summary>
       Public ReadOnly Property OriginalZoneName() As String
           Get
               OriginalZoneName = mobjZoneDetailCopy.ZoneName
           End Get
       End Property
       Public ReadOnly Property ZoneSerialInputConfigs() As dsSerialInputs
           Get
               ' With Resume Next, a failing step is skipped and execution carries on with the
               ' next statement, so errors here are not passed to the caller and the result can be
               ' incomplete.
               On Error Resume Next
               Dim objZoneSerialConfig As dsSerialConfig
               Dim objZoneSerial As dsSerialInput
               Dim objSerialInputs As dsSerialInputs

               ' A new collection is built on every read, sharing mobjSystem, so changing the
               ' result does not change the zone's serial assignments.
               objSerialInputs = New dsSerialInputs
               objSerialInputs.System_Renamed = mobjSystem

               ' One output entry for each config row: the serial input found by its SerialID,
               ' given the text stored for this zone in that config.
               For Each objZoneSerialConfig In mobjSerialConfig
                   objZoneSerial = mobjSerialInputs.GetNewInstanceByID(objZoneSerialConfig.SerialID)
                   objZoneSerial.SerialString = objZoneSerialConfig.SerialString
                   If Not objZoneSerial Is Nothing Then
                       objSerialInputs.AddByObject(objZoneSerial)
                   End If
               Next

               ZoneSerialInputConfigs = objSerialInputs

               ' Clearing the locals only drops local references; the collection assigned to the
               ' property name is still what the caller receives.
               If Not objZoneSerial Is Nothing Then objZoneSerial = Nothing
               If Not objSerialInputs Is Nothing Then objSerialInputs = Nothing
               If Not objZoneSerialConfig Is Nothing Then objZoneSerialConfig = Nothing
           End Get
       End Property
       ''' <summary>
       ''' Builds a new collection on every read, holding the point objects from
       ''' mobjDigitalInputPoints that match the zone's configured point IDs.
       ''' </summary>
       Public ReadOnly Property ZoneDigitalInputConfigs() As dsDigitalInputPoints
           Get

               Dim objZoneDigitalCOnfig As dsZoneDigitalConfig
               Dim objDigitalPoint As dsDigitalInputPoint
               Dim objDigitalPoints As dsDigitalInputPoints

               objDigitalPoints = New dsDigitalInputPoints
               objDigitalPoints.System_Renamed = mobjSystem

               ' Configured IDs that have no matching point are left out, so the result can be
               ' shorter than the config list.
               For Each objZoneDigitalCOnfig In mobjDigitalConfig
                   objDigitalPoint = mobjDigitalInputPoints.GetByPointID(objZoneDigitalCOnfig.DigitalPointID)
                   If Not objDigitalPoint Is Nothing Then
                       objDigitalPoints.AddByObject(objDigitalPoint)
                   End If
               Next

               ZoneDigitalInputConfigs = objDigitalPoints

               If Not objDigitalPoints Is Nothing Then objDigitalPoints = Nothing
               If Not objDigitalPoint Is Nothing Then objDigitalPoint = Nothing
               If Not objZoneDigitalCOnfig Is Nothing Then objZoneDigitalCOnfig = Nothing
           End Get
       End Property
       ''' <summary>
       ''' Rebuilt on every read from the zone assignments, by indexing mobjActiveCameras with each
       ''' assignment's CameraID, so edits to the returned collection do not change the assignments.
       ''' </summary>
       Public ReadOnly Property ZoneCameras() As dsActiveCameras
           Get

               Dim objZoneCamera As dsCameraSpecial
               Dim objActiveCameras As dsActiveCameras = New dsActiveCameras

               For Each objZoneCamera In mobjZoneCameras
                   objActiveCameras.AddByObject(mobjActiveCameras(objZoneCamera.CameraID))
               Next

               ZoneCameras = objActiveCameras

               If Not objActiveCameras Is Nothing Then objActiveCameras = Nothing
               If Not objZoneCamera Is Nothing Then objZoneCamera = Nothing
           End Get
       End Property
       ''' <summary>
       ''' Returns dsZoneCameraData items from PopulateCamObject, which resolves both IP and non-IP
       ''' cameras. Before the list is loaded the result is an empty collection rather than an
       ''' error.
       ''' </summary>
       Public ReadOnly Property ZoneCamerasIncludingIP() As Collection
           Get
               On Error GoTo ZoneCamerasIncludingIPTrap
               If mobjZoneCameras Is Nothing Then
                   ZoneCamerasIncludingIP = New Collection
               Else
                   ZoneCamerasIncludingIP = PopulateCamObject(mobjZoneCameras)
               End If

               Exit Property
ZoneCamerasIncludingIPTrap:
               ' Re-raised with this property's name appended to Source, so the error carries the
               ' path it travelled.
               Err.Raise(Err.Number, Err.Source & "->dsZone.ZoneCamerasIncludingIP", Err.Description)
               Resume Next
           End Get
       End Property
       ''' <summary>
       ''' Same build as ZoneCameras but over the video motion list; each read gives a new
       ''' collection.
       ''' </summary>
       Public ReadOnly Property VideoMotionCameras() As dsActiveCameras
           Get
               Dim objVidMotionCamera As dsCameraSpecial
               Dim objActiveCameras As dsActiveCameras = New dsActiveCameras

               For Each objVidMotionCamera In mobjVidMotionCams
                   objActiveCameras.AddByObject(mobjActiveCameras(objVidMotionCamera.CameraID))
               Next

               VideoMotionCameras = objActiveCameras

               If Not objActiveCameras Is Nothing Then objActiveCameras = Nothing
               If Not objVidMotionCamera Is Nothing Then objVidMotionCamera = Nothing
           End Get
       End Property
       ''' <summary>
       ''' Video motion cameras with IP cameras included, through PopulateCamObject; empty when the
       ''' list has not been loaded.
       ''' </summary>
       Public ReadOnly Property VideoMotionCamerasIncludingIP() As Collection
           Get
               On Error GoTo VideoMotionCamerasIncludingIPTrap
               If mobjVidMotionCams Is Nothing Then
                   VideoMotionCamerasIncludingIP = New Collection
               Else
                   VideoMotionCamerasIncludingIP = PopulateCamObject(mobjVidMotionCams)
               End If

               Exit Property
VideoMotionCamerasIncludingIPTrap:
               Err.Raise(Err.Number, Err.Source & "->dsZone.VideoMotionCamerasIncludingIP", Err.Description)
               Resume Next
           End Get
       End Property
       ''' <summary>
       ''' Same build as ZoneCameras but over the video loss list; each read gives a new collection.
       ''' </summary>
       Public ReadOnly Property VidLossCameras() As dsActiveCameras
           Get
               Dim objVidLossCamera As dsCameraSpecial
               Dim objActiveCameras As dsActiveCameras = New dsActiveCameras

               For Each objVidLossCamera In mobjVidLossCams
                   objActiveCameras.AddByObject(mobjActiveCameras(objVidLossCamera.CameraID))
               Next

               VidLossCameras = objActiveCameras

               If Not objActiveCameras Is Nothing Then objActiveCameras = Nothing
               If Not objVidLossCamera Is Nothing Then objVidLossCamera = Nothing
           End Get
       End Property
       ''' <summary>
       ''' Video loss cameras with IP cameras included, through PopulateCamObject; empty when the
       ''' list has not been loaded.
       ''' </summary>
       Public ReadOnly Property VidLossCamerasInludingIP() As Collection
           Get
               On Error GoTo VidLossCamerasInludingIPTrap
               If mobjVidLossCams Is Nothing Then
                   VidLossCamerasInludingIP = New Collection
               Else
                   VidLossCamerasInludingIP = PopulateCamObject(mobjVidLossCams)
               End If

               Exit Property
VidLossCamerasInludingIPTrap:
               Err.Raise(Err.Number, Err.Source & "->dsZone.VidLossCamerasInludingIP", Err.Description)
               Resume Next
           End Get
       End Property
       ''' <summary>
       ''' Every read reloads from the database and replaces the working detail and every list, so
       ''' unsaved edits made through an earlier result or the list methods are lost. Callers should
       ''' read Detail once, edit the object it returns, and then call SaveData.
       ''' </summary>
       Public ReadOnly Property Detail() As dsZoneDetail
           Get
               If mvarZoneID = 0 Then
                   GetDefaultData()
               Else
                   GetAllZoneInfo()
               End If

               Detail = mobjZoneDetail
           End Get
       End Property
       ''' <summary>
       ''' Returns the live schedule collection, so edits made through it are seen by Changed and
       ''' written by SaveData. It is Nothing until Detail has been read.
       ''' </summary>
       Public ReadOnly Property RecordSchedule() As dsRecordSchedules
           Get
               RecordSchedule = mobjZoneSchedules
           End Get
       End Property
       ''' <summary>
       ''' Setting the ID does not load anything; the next Detail read loads data for it. Zero
       ''' selects the default data path and the insert path in SaveData.
       ''' </summary>
       Public Property ZoneID() As Integer
           Get
               ZoneID = mvarZoneID
           End Get
           Set(ByVal Value As Integer)
               mvarZoneID = Value
           End Set
       End Property
       ''' <summary>
       ''' Plain storage. GetZoneDetail fills it from the database, and SaveData compares it with
       ''' the detail's name to detect a rename.
       ''' </summary>
       Public Property ZoneName() As String
           Get
               ZoneName = mvarZoneName
           End Get
           Set(ByVal Value As String)
               mvarZoneName = Value
           End Set
       End Property
	''' <summary>
	''' Injected by the owner; needed before SaveData can rename the zone's entry.
	''' </summary>
	Friend WriteOnly Property Zones() As dsZones
		Set(ByVal Value As dsZones)
			mobjZones = Value
		End Set
	End Property
       ''' <summary>
       ''' Injected by the owner; camera name and ID lookups across the class go through it.
       ''' </summary>
       Friend WriteOnly Property ActiveCameras() As dsActiveCameras
           Set(ByVal Value As dsActiveCameras)
               mobjActiveCameras = Value
           End Set
       End Property
       ''' <summary>
       ''' Injected by the owner and handed to the digital config collection on load.
       ''' </summary>
       Friend WriteOnly Property DigitalInputPoints() As dsDigitalInputPoints
           Set(ByVal Value As dsDigitalInputPoints)
               mobjDigitalInputPoints = Value
           End Set
       End Property
       ''' <summary>
       ''' Injected by the owner; must be set before any database work because the version checks,
       ''' credentials and client IP all come from it.
       ''' </summary>
       Public Property System_Renamed() As dsSystem
           Get
               System_Renamed = mobjSystem
           End Get
           Set(ByVal Value As dsSystem)
               mobjSystem = Value
           End Set
       End Property
       ''' <summary>
       ''' Injected by the owner; refreshed on load and used by ZoneSerialInputConfigs.
       ''' </summary>
       Friend WriteOnly Property SerialInputs() As dsSerialInputs
           Set(ByVal Value As dsSerialInputs)
               mobjSerialInputs = Value
           End Set
       End Property
       ''' <summary>
       ''' Exposes the connection object that ConnectionInfoValid fills with credentials.
       ''' </summary>
       Friend ReadOnly Property ConnectionInfo() As clsMyConnection
           Get
               ConnectionInfo = mobjMyConnection
           End Get
       End Property
       ''' <summary>
       ''' Renames an account and sets its active flag in one procedure call. The result is True
       ''' when there is nothing to do: connection not usable, database older than 2.2.0, or old
       ''' name unknown. It is False only when the execution itself fails, and the local object is
       ''' updated only after the call succeeds.
       ''' </summary>
       Public Function UpdateEmailAccount(ByVal OriginalAccountName As String, ByVal AccountName As String, ByVal Active As Boolean) As Boolean
           On Error GoTo UpdateEmailAccountTrap
           Dim ReturnVal As Boolean = True
           Dim objEmailAccount As dsZoneEmailAccount
           Dim strSql As String

           If ConnectionInfoValid() Then
               If mobjSystem.DatabaseInfo.DatabaseVersionCheck("2.2.0") Then
                   If mobjEmailAccounts.AccountExists(Trim(OriginalAccountName)) Then
                       objEmailAccount = mobjEmailAccounts.GetByAccountName(Trim(OriginalAccountName))
                       strSql = "sp_ZoneEmailUpdateAccount "
                       strSql = strSql & objEmailAccount.EmailId
                       ' Single quotes in the new name are doubled so the name stays inside its
                       ' N'...' literal; both names are trimmed before use.
                       strSql = strSql & ", N'" & Replace(Trim(AccountName), "'", "''") & "'"
                       ' Active is sent as 1 or 0: CShort(True) is -1 in Visual Basic and Math.Abs
                       ' turns it into 1, while False stays 0.
                       strSql = strSql & ", " & CStr(Math.Abs(CShort(Active)))
                       strSql = strSql & ", '" & mobjSystem.Environment.IPAddress & "'"
                       If mobjMyConnection.ExecSQLFull(strSql, True) Then
                           objEmailAccount.AccountName = Trim(AccountName)
                           objEmailAccount.Active = Active
                           ' The comparison is case-sensitive, so a change of letter case alone
                           ' also re-keys the entry. The object is removed under the lowercased
                           ' trimmed old name and added again, so later lookups by the new name
                           ' find it.
                           If Trim(OriginalAccountName) <> Trim(AccountName) Then
                               mobjEmailAccounts.Remove(LCase(Trim(OriginalAccountName)))
                               mobjEmailAccounts.AddByObject(objEmailAccount)
                           End If
                           objEmailAccount = Nothing
                       Else
                           ReturnVal = False
                       End If
                       objEmailAccount = Nothing
                   End If
               End If
           End If
           UpdateEmailAccount = ReturnVal

           Exit Function
UpdateEmailAccountTrap:
           ' Re-raised with this method's name appended to Source so the caller can see where the
           ' failure happened.
           Err.Raise(Err.Number, Err.Source & "->dsZone.UpdateEmailAccount", Err.Description)
           objEmailAccount = Nothing
           Return False
       End Function
       ''' <summary>
       ''' Applies one resolution and quality to every image of the account in memory, then sends a
       ''' single update that carries the first image's height, width and quality. All images
       ''' therefore end up with the same settings. An unknown account or an account without images
       ''' returns True with nothing sent, and the in-memory changes stay even if the update fails.
       ''' </summary>
       Public Function UpdateEmailAccountCameraData(ByVal AccountName As String, ByVal ImageResolution As dsEmailCameraImage.dsEmailImageResolution, ByVal Quality As Short) As Boolean
           Dim ReturnVal As Boolean = True
           Dim objEmailCameraImage As dsEmailCameraImage
           Dim objEmailAccount As dsZoneEmailAccount
           Dim strSQL As String

           If ConnectionInfoValid() Then
               If mobjSystem.DatabaseInfo.DatabaseVersionCheck("2.2.0") Then
                   If mobjEmailAccounts.AccountExists(Trim(AccountName)) Then
                       objEmailAccount = mobjEmailAccounts.GetByAccountName(Trim(AccountName))
                       If objEmailAccount.CameraImages.Count > 0 Then
                           For Each objEmailCameraImage In objEmailAccount.CameraImages
                               objEmailCameraImage.ImageResolution = ImageResolution
                               objEmailCameraImage.ImageQuality = Quality
                           Next

                           strSQL = "sp_ZoneEmailImageUpdate " & objEmailAccount.EmailId
                           ' Height and width are read back from the first image after its
                           ' resolution was set in the loop above, so the values sent match what
                           ' that image now holds.
                           strSQL = strSQL & ", " & CStr(objEmailAccount.CameraImages(1).ImageHeight)
                           strSQL = strSQL & ", " & CStr(objEmailAccount.CameraImages(1).ImageWidth)
                           strSQL = strSQL & ", " & CStr(objEmailAccount.CameraImages(1).ImageQuality)
                           strSQL = strSQL & ", '" & mobjSystem.Environment.IPAddress & "'"

                           If Not mobjMyConnection.ExecSQLFull(strSQL, False) Then
                               ReturnVal = False
                           End If
                       End If
                   End If
               End If
           End If
           UpdateEmailAccountCameraData = ReturnVal
       End Function
       ''' <summary>
       ''' Brings an account's camera images in line with the Cameras array. Database rows for
       ''' images whose camera name is not in the array are deleted (all of them when HasCameras is
       ''' False), the local image list is then emptied, and every name in Cameras is added again.
       ''' Example: images A and B with Cameras = {A, C} deletes B's row, clears the list, and adds
       ''' A and C through AddCameasToEmailAccount.
       ''' </summary>
       Public Function UpdateEmailAccountCameras(ByVal AccountName As String, ByVal Cameras() As String, ByVal HasCameras As Boolean, ByVal ImageResolution As dsEmailCameraImage.dsEmailImageResolution, ByVal Quaility As Short) As Boolean
           Dim ReturnVal As Boolean = True
           Dim boolDeleteCamera As Boolean
           Dim intLoop As Short
           Dim objEmailAccount As dsZoneEmailAccount
           Dim strSQL As String

           If ConnectionInfoValid() Then
               If mobjSystem.DatabaseInfo.DatabaseVersionCheck("2.2.0") Then
                   ' One connection is opened for the deletes and the adds; it is closed below
                   ' whether or not they succeed.
                   If mobjMyConnection.OpenConnection Then
                       If mobjEmailAccounts.AccountExists(Trim(AccountName)) Then
                           objEmailAccount = mobjEmailAccounts.GetByAccountName(Trim(AccountName))
                           If objEmailAccount.CameraImages.Count > 0 Then
                               For intLoop = 1 To objEmailAccount.CameraImages.Count
                                   If HasCameras Then
                                       ' A camera is kept only when its name appears in the
                                       ' Cameras array; StringInArray on the accounts collection
                                       ' does the check.
                                       boolDeleteCamera = Not mobjEmailAccounts.StringInArray(Cameras, objEmailAccount.CameraImages(intLoop).CameraName)
                                   Else
                                       boolDeleteCamera = True
                                   End If

                                   If boolDeleteCamera Then
                                       strSQL = "sp_ZoneEmailDeleteImages " & objEmailAccount.EmailId
                                       strSQL = strSQL & ", " & CStr(objEmailAccount.CameraImages(intLoop).CameraId)
                                       strSQL = strSQL & ", '" & mobjSystem.Environment.IPAddress & "'"

                                       ' The first failed delete stops the loop and makes the
                                       ' result False, which also skips the adds below. The local
                                       ' list is still emptied.
                                       If Not mobjMyConnection.ExecSQL(strSQL, False) Then
                                           ReturnVal = False
                                           Exit For
                                       End If
                                   End If
                               Next

                               ' Runs after the loop whatever happened in it, so the local list is
                               ' empty until the adds below refill it.
                               objEmailAccount.DeleteAllCameras()
                           End If

                           If ReturnVal Then
                               If HasCameras Then
                                   ' AddCameasToEmailAccount inserts a database row for each name
                                   ' and fills the local image list again; its result becomes the
                                   ' method's result.
                                   ReturnVal = AddCameasToEmailAccount(objEmailAccount.AccountName, Cameras, ImageResolution, Quaility)
                               End If
                           End If
                       End If
                       boolDeleteCamera = mobjMyConnection.CloseConnection()
                   End If
               Else
                   ' Unlike the other email methods, a database older than 2.2.0 gives False here.
                   ReturnVal = False
               End If
           End If
           UpdateEmailAccountCameras = ReturnVal
       End Function
       ''' <summary>
       ''' Deletes the account's row for this zone by sending zone ID, email ID and client IP. The
       ''' local entry is removed under the lowercased trimmed name only after the call succeeds. An
       ''' unknown account or an unusable connection returns True with nothing done.
       ''' </summary>
       Public Function DeleteEmailAccount(ByVal AccountName As String) As Boolean
           Dim ReturnVal As Boolean = True
           If ConnectionInfoValid() Then
               If mobjSystem.DatabaseInfo.DatabaseVersionCheck("2.2.0") Then
                   If mobjEmailAccounts.AccountExists(Trim(AccountName)) Then
                       Dim objEmailAccount As dsZoneEmailAccount
                       Dim strSql As String

                       objEmailAccount = mobjEmailAccounts.GetByAccountName(Trim(AccountName))
                       strSql = "sp_ZoneEmailDeleteAccount "
                       strSql = strSql & mvarZoneID
                       strSql = strSql & ", " & objEmailAccount.EmailId
                       strSql = strSql & ", '" & mobjSystem.Environment.IPAddress & "'"
                       If mobjMyConnection.ExecSQLFull(strSql, False) Then
                           mobjEmailAccounts.Remove(LCase(Trim(AccountName)))

                           objEmailAccount = Nothing
                       Else
                           ReturnVal = False
                       End If
                   End If
               End If
           End If
           DeleteEmailAccount = ReturnVal
       End Function
       ''' <summary>
       ''' Inserts one account for each address in the array, all in the same zone and over one open
       ''' connection. For each address that is inserted, the account is added locally as active
       ''' and, when HasCameras is set, the listed cameras are attached. An address whose insert
       ''' does not return a positive ID makes the result False, and the loop moves on to the next
       ''' address.
       ''' </summary>
       Public Function SaveNewEmailAccounts(ByVal arrAccountNames() As String, ByVal CameraNames() As String, ByVal HasCameras As Boolean, ByVal ImageResolution As dsEmailCameraImage.dsEmailImageResolution, ByVal Quality As Short) As Boolean
           On Error GoTo ObjectTrap
           Dim ReturnVal As Boolean = True
           Dim CmdAddEmailAccount As ADODB.Command
           Dim HowManyAccounts As Integer
           Dim LoopIndex As Short

           If ConnectionInfoValid() Then
               If mobjSystem.DatabaseInfo.DatabaseVersionCheck("2.2.0") Then
                   If mobjMyConnection.OpenConnection Then
                       For LoopIndex = LBound(arrAccountNames) To UBound(arrAccountNames)
                           CmdAddEmailAccount = New ADODB.Command
                           CmdAddEmailAccount.CommandText = "sp_AddZoneEmailAccount"
                           CmdAddEmailAccount.CommandType = adCmdStoredProc

                           'add param here
                           With mobjMyConnection
                               ' Address is sent as a wide fixed-length field of 129 characters;
                               ' ZoneID, UserIP and the RETURN_VALUE output follow. Keep the order
                               ' in which the parameters are appended as it is.
                               .AddParamToCommand(CmdAddEmailAccount, "Address", adWChar, _
                                   adParamInput, 129, Trim(arrAccountNames(LoopIndex)))
                               .AddParamToCommand(CmdAddEmailAccount, "ZoneID", adInteger, _
                                   adParamInput, 0, mvarZoneID)
                               .AddParamToCommand(CmdAddEmailAccount, "UserIP", adVarChar, _
                                   adParamInput, 50, mobjSystem.Environment.IPAddress)
                               .AddParamToCommand(CmdAddEmailAccount, "RETURN_VALUE", _
                                   adInteger, adParamOutput, 0, Nothing)

                               ' The procedure's return value serves as the new account's email
                               ' ID, so a value above zero means the row was created.
                               HowManyAccounts = CInt(.ExecCommand(CmdAddEmailAccount, True))
                           End With


                           If HowManyAccounts > 0 Then    'record added in SQL server
                               'add to the client object
                               mobjEmailAccounts.Add(Trim(arrAccountNames(LoopIndex)), _
                                   True, HowManyAccounts)
                               If HasCameras Then
                                   ' The result of the camera step is not used here; a failed
                                   ' image insert does not change ReturnVal.
                                   AddCameasToEmailAccount(Trim(arrAccountNames(LoopIndex)), _
                                       CameraNames, ImageResolution, Quality)
                               End If
                           Else
                               ReturnVal = False
                           End If
                       Next
                   Else
                       ReturnVal = False
                   End If
               End If
           End If


           'clean up
ObjectCleanUP:
           ' Reached on the normal path; closes the connection even when OpenConnection failed or
           ' was never tried.
           mobjMyConnection.CloseConnection()
           CmdAddEmailAccount = Nothing
           SaveNewEmailAccounts = ReturnVal

           Exit Function

ObjectTrap:
           ReturnVal = False
           ' The error details are copied before CloseConnection runs, because running other code
           ' can reset Err; the copies are then re-raised with this method's name added to the
           ' source.
           Dim intErrNumber As Integer = Err.Number
           Dim strErrSource As String = Err.Source
           Dim strErrDescription As String = Err.Description
           mobjMyConnection.CloseConnection()
           Err.Raise(intErrNumber, strErrSource & "->dsZone.SaveNewEmailAccounts", strErrDescription)

           GoTo ObjectCleanUP
       End Function
       ''' <summary>
       ''' Attaches an image entry for each camera name to an existing account and inserts a row for
       ''' each one. Names are looked up first among the active cameras and then among the IP
       ''' cameras. Both callers run it while their own open connection is in effect. A failed
       ''' insert removes that one local image, stops the loop and returns False; images added
       ''' before the failure stay.
       ''' </summary>
       Private Function AddCameasToEmailAccount(ByVal AccountName As String, ByVal CameraNames() As String, ByVal ImageResolution As dsEmailCameraImage.dsEmailImageResolution, ByVal Quality As Short) As Boolean
           On Error GoTo Trap
           Dim ReturnVal As Boolean = True
           Dim intLoop As Short
           Dim ActiveCam As dsActiveCamera
           Dim EmailImage As dsEmailCameraImage
           Dim EmailAccount As dsZoneEmailAccount
           Dim IPCameraId As Integer
           Dim IsIPCamera As Boolean
           Dim strSQL As String
           Dim IPCam As dsIPCamera

           If mobjSystem.DatabaseInfo.DatabaseVersionCheck("2.2.0") Then
               If mobjEmailAccounts.AccountExists(AccountName) Then
                   EmailAccount = mobjEmailAccounts.GetByAccountName(AccountName)
                   For intLoop = LBound(CameraNames) To UBound(CameraNames)
                       ' IsIPCamera is set whenever either lookup finds the camera, so in this
                       ' method it only records that a camera ID was found.
                       IsIPCamera = False

                       ActiveCam = mobjActiveCameras.CameraByCameraName(CameraNames(intLoop))
                       If ActiveCam Is Nothing Then
                           IPCam = mobjSystem.IPCameras.GetIPCameraByCameraName(CameraNames(intLoop))
                           If Not IPCam Is Nothing Then
                               IsIPCamera = True
                               IPCameraId = IPCam.CameraID
                               IPCam = Nothing
                           End If
                       Else
                           IsIPCamera = True
                           IPCameraId = ActiveCam.CameraID
                           ActiveCam = Nothing
                       End If

                       If IsIPCamera Then
                           ' The image is created with the given resolution, zero height and
                           ' width, type 1, the given quality and the camera's ID and name. It is
                           ' then read back by name so the values sent come from the stored image
                           ' object.
                           EmailAccount.CameraImages.Add(ImageResolution, 0, 0, 1, Quality, IPCameraId, CameraNames(intLoop))
                           EmailImage = EmailAccount.CameraImages.GetByCameraName(CameraNames(intLoop))
                           strSQL = "sp_ZoneEmailAddImage " & EmailAccount.EmailId
                           strSQL = strSQL & ", " & EmailImage.CameraId
                           strSQL = strSQL & ", " & EmailImage.ImageType
                           strSQL = strSQL & ", " & EmailImage.ImageHeight
                           strSQL = strSQL & ", " & EmailImage.ImageWidth
                           strSQL = strSQL & ", " & EmailImage.ImageQuality
                           strSQL = strSQL & ", '" & mobjSystem.Environment.IPAddress & "'"
                           If Not mobjMyConnection.ExecSQL(strSQL, False) Then
                               EmailImage = Nothing
                               EmailAccount.CameraImages.Remove(CameraNames(intLoop))
                               ReturnVal = False
                               Exit For
                           End If

                           EmailImage = Nothing
                       Else
                           ' An unknown camera name raises error 100. The Trap handler re-raises
                           ' it with this method's name added, so the caller sees the error
                           ' instead of a False result.
                           Err.Raise(100, "Get Camera ID", "Unable to process " & CameraNames(intLoop))
                       End If
                   Next
                   EmailAccount = Nothing
               End If
           End If

ObjectCleanup:
           AddCameasToEmailAccount = ReturnVal
           EmailAccount = Nothing
           EmailImage = Nothing

           Exit Function

Trap:
           Err.Raise(Err.Number, Err.Source & "dsZone.AddCamerasToEmailAccount", Err.Description)
           GoTo ObjectCleanup
       End Function
	''' <summary>
	''' The add and delete wrappers below only change in-memory lists. Nothing reaches the database
	''' until SaveData, and UndoAllChanges restores the lists from their snapshots.
	''' </summary>
	Public Sub VidMotionCameraAdd(ByVal CameraName As String)
		AddCameraToCollection(mobjVidMotionCams, CameraName)
	End Sub
	Public Sub VidMotionCameraDelete(ByVal CameraName As String)
		DeleteCameraFromCollection(mobjVidMotionCams, CameraName)
	End Sub
	Public Sub VidLossCameraAdd(ByVal CameraName As String)
		AddCameraToCollection(mobjVidLossCams, CameraName)
	End Sub
	Public Sub VidLossCameraDelete(ByVal CameraName As String)
		DeleteCameraFromCollection(mobjVidLossCams, CameraName)
	End Sub
	
	Public Sub CameraToZoneAdd(ByVal CameraName As String)
		AddCameraToCollection(mobjZoneCameras, CameraName)
	End Sub
	''' <summary>
	''' Same as CameraToZoneAdd, but the stored preset is taken from the argument instead of the
	''' default of 0.
	''' </summary>
	Public Sub CameraToZoneAddPTZ(ByVal CameraName As String, ByVal PTZPreset As Short)
		AddCameraToCollection(mobjZoneCameras, CameraName, PTZPreset)
	End Sub
	Public Sub CameraInZoneDelete(ByVal CameraName As String)
		DeleteCameraFromCollection(mobjZoneCameras, CameraName)
	End Sub
	
	''' <summary>
	''' Digital and serial edits go to their config collections, which track their own changes for
	''' Changed, SaveData and the undo methods.
	''' </summary>
	Public Sub DigitalInputAdd(ByVal PointName As String)
		mobjDigitalConfig.AddPoint(PointName)
	End Sub
	Public Sub DigitalInputDelete(ByVal PointName As String)
		mobjDigitalConfig.DeletePoint(PointName)
	End Sub
	Public Sub DigitalInputUndoChanges()
		mobjDigitalConfig.UndoChanges()
	End Sub
	Public Sub SerialInputUndoChanges()
		mobjSerialConfig.UndoChanges()
	End Sub
	
	Public Sub SerialInputAdd(ByVal SerialId As Integer, ByVal SerialText As String)
		mobjSerialConfig.AddSerialInput(SerialId, SerialText)
	End Sub
	Public Sub SerialInputDelete(ByVal SerialId As Integer, ByVal SerialText As String)
		mobjSerialConfig.DeleteSerialInput(SerialId, SerialText)
	End Sub
       ''' <summary>
       ''' Turns a camera name into a port name, trying active cameras first and then IP cameras,
       ''' and removes that key from the given list. Unknown names leave the port name empty, and
       ''' names that are not in the list are ignored, so deleting twice does nothing.
       ''' </summary>
       Private Sub DeleteCameraFromCollection(ByRef objCameraCollection As Collection, ByVal CameraName As String)
           Dim strPortName As String = ""
           Dim ActiveCamera As dsActiveCamera
           Dim IPCamera As dsIPCamera

           ActiveCamera = mobjActiveCameras.CameraByCameraName(CameraName)
           If ActiveCamera Is Nothing Then
               IPCamera = mobjSystem.IPCameras.GetIPCameraByCameraName(CameraName)
               If Not IPCamera Is Nothing Then
                   strPortName = IPCamera.PortName
                   IPCamera = Nothing
               End If
           Else
               strPortName = ActiveCamera.CameraPortName

               ActiveCamera = Nothing
           End If

           If strPortName <> "" Then
               If CameraInList(objCameraCollection, CStr(strPortName)) Then
                   objCameraCollection.Remove(strPortName)
               End If
           End If
       End Sub
       Private Sub AddCameraToCollection(ByRef objCameraCollection As Collection, ByVal CameraName As String, Optional ByVal PTZPreset As Object = 0)
           Dim boolIsIPCamera As Boolean = False
           Dim intCameraID As Integer
           Dim objCameraToAdd As dsCameraSpecial
           Dim objIPCam As dsIPCamera
           Dim strPortName As String

           If mobjSystem.DatabaseInfo.DatabaseVersionCheck("3.0.0.0") Then
               objIPCam = mobjSystem.IPCameras.GetIPCameraByCameraName(CameraName)
               If objIPCam Is Nothing Then
                   intCameraID = mobjActiveCameras.Item(CameraName).CameraID
                   strPortName = mobjActiveCameras.Item(CameraName).CameraPortName
               Else
                   boolIsIPCamera = True
                   strPortName = objIPCam.PortName
                   intCameraID = objIPCam.CameraID

                   objIPCam = Nothing
               End If
           Else
               intCameraID = mobjActiveCameras.Item(CameraName).CameraID
               strPortName = mobjActiveCameras.Item(CameraName).CameraPortName
           End If

           If Not CameraInList(objCameraCollection, strPortName) Then
               objCameraToAdd = New dsCameraSpecial
               objCameraToAdd.CameraID = CShort(intCameraID)
               objCameraToAdd.CameraPortName = strPortName
               ' PTZPreset arrives as Object with a default of 0 and is converted with CShort, so
               ' CameraToZoneAdd stores 0 and CameraToZoneAddPTZ stores the value it was given.
               objCameraToAdd.PTZPreset = CShort(PTZPreset)
               objCameraToAdd.IsIPCamera = boolIsIPCamera

               ' The port name is the collection key, which is what CameraInList,
               ' DeleteCameraFromCollection and PTZPresetForCamera look up.
               objCameraCollection.Add(objCameraToAdd, strPortName)
           End If

           ' object cleanup:
           If Not objCameraToAdd Is Nothing Then objCameraToAdd = Nothing
       End Sub
       ''' <summary>
       ''' Collection.Item raises an error for a missing key. The handler then exits with the
       ''' default False, and any other failure, such as a Nothing collection, also gives False.
       ''' </summary>
       Private Function CameraInList(ByRef objCameraCollection As Collection, ByVal CameraPortName As String) As Boolean
           On Error GoTo Trap
           Dim tempCameraSpecial As dsCameraSpecial
           tempCameraSpecial = objCameraCollection.Item(CStr(CameraPortName))
           CameraInList = True

           tempCameraSpecial = Nothing
           Exit Function

Trap:
           Exit Function
       End Function
	''' <summary>
	''' Both calls go straight to the live schedule collection, so they need a prior Detail read.
	''' The added values land in the same slots that loading fills from StartMinuteOfWeek,
	''' EndMinuteOfWeek and StorageRules.
	''' </summary>
	Public Sub RecordScheduleReset()
		mobjZoneSchedules.ResetCurrentSchedule()
	End Sub
	Public Sub RecordScheduleAdd(ByVal StartOfWeek As Short, ByVal EndOfWeek As Short, ByVal Rule As Short)
		mobjZoneSchedules.Add(StartOfWeek, EndOfWeek, Rule, "")
	End Sub
       ''' <summary>
       ''' Returns the event count reported by the procedure for this zone. It is 0 when the
       ''' connection is not usable or no row comes back, and when several rows come back the last
       ''' one's value is kept.
       ''' </summary>
       Public Function NumberOfEvents() As Integer
           Dim rstEvents As ADODB.Recordset
           Dim ReturnVal As Integer = 0
           On Error GoTo Trap

           If ConnectionInfoValid() Then
               Dim SqlStr As String

               SqlStr = "sp_NumberOfEventsForZone " & CStr(ZoneID)
               rstEvents = mobjMyConnection.GetRecordsetFromSQL(SqlStr, False)
               If Not rstEvents Is Nothing Then
                   With rstEvents
                       Do While Not .EOF
                           ReturnVal = CInt(.Fields("NumberOfEvents").Value)
                           .MoveNext()
                       Loop
                   End With
               End If
           End If

ObjectCleanup:
           If Not rstEvents Is Nothing Then
               rstEvents.Close()
               rstEvents = Nothing
           End If
           NumberOfEvents = ReturnVal

           Exit Function
Trap:
           ' The recordset is closed before the error is re-raised with its original number,
           ' source and description.
           If Not rstEvents Is Nothing Then rstEvents.Close()
           Err.Raise(Err.Number, Err.Source, Err.Description)
           Resume ObjectCleanup
       End Function
	''' <summary>
	''' Restores every tracked part to its snapshot. The detail fields are copied back, the digital,
	''' serial and schedule collections undo themselves, and each camera list is rebuilt from its
	''' snapshot. It needs loaded data, since each snapshot is dereferenced. Email accounts are not
	''' restored because their changes were already written.
	''' </summary>
	Public Sub UndoAllChanges()
           Dim objCamera As dsCameraSpecial

		ZoneDetailUndo()
		DigitalInputUndoChanges()
           SerialInputUndoChanges()
		mobjZoneSchedules.UndoChanges()

		' vidloss cameras
		mobjVidLossCams = New Collection
		If mobjVidLossCamsCopy.Count > 0 Then
			For Each objCamera In mobjVidLossCamsCopy
				' CameraSpecialCopy gives the working list its own objects, so later edits such as
				' preset changes do not leak into the snapshot; entries are keyed by port name as
				' when loaded.
				mobjVidLossCams.Add(modGlobals.CameraSpecialCopy(objCamera), objCamera.CameraPortName)
			Next
		End If
		
		' zone cameras
		mobjZoneCameras = New Collection
		If mobjZoneCamerasCopy.Count > 0 Then
			For Each objCamera In mobjZoneCamerasCopy
				mobjZoneCameras.Add(modGlobals.CameraSpecialCopy(objCamera), objCamera.CameraPortName)
			Next
		End If

           '' Motion cameras
           mobjVidMotionCams = New Collection
           If mobjVidMotionCamsCopy.Count > 0 Then
               For Each objCamera In mobjVidMotionCamsCopy
                   mobjVidMotionCams.Add(modGlobals.CameraSpecialCopy(objCamera), objCamera.CameraPortName)
               Next
           End If

           If Not objCamera Is Nothing Then objCamera = Nothing
	End Sub
	''' <summary>
	''' Snapshot zone name, or an empty string when nothing has been loaded yet.
	''' </summary>
	Friend Function GetOriginalZoneName() As String
		Dim ReturnVal As String = ""

		If Not mobjZoneDetailCopy Is Nothing Then
			ReturnVal = mobjZoneDetailCopy.ZoneName
		End If

		GetOriginalZoneName = ReturnVal
	End Function
       ''' <summary>
       ''' Writes the working detail through the insert or update procedure. An update sends ZoneId
       ''' between AutoDial and LocationId, while an insert omits it and receives the new ID as its
       ''' return value. UserIP is sent only on 2.0.0 and later. After the call the snapshot is
       ''' refreshed, so ZoneDetailChanged reports False.
       ''' </summary>
       Private Sub SaveZoneDetail(ByVal SetAsDefault As Boolean, ByVal NewZone As Boolean)
           On Error GoTo ObjectTrap
           Dim cmdZoneSave As ADODB.Command
           Dim boolSave As Boolean

           cmdZoneSave = New ADODB.Command

           If NewZone Then
               cmdZoneSave.CommandText = "sp_Zone_insert"
               boolSave = False
           Else
               cmdZoneSave.CommandText = "sp_Zone_update"
               boolSave = True
           End If
           cmdZoneSave.CommandType = adCmdStoredProc

           'add parameters here
           With mobjMyConnection
               ' The text fields are trimmed and sent as wide fixed-length fields of 60, 128 and
               ' 40 characters. Keep the order in which parameters are appended, including the
               ' conditional ones.
               .AddParamToCommand(cmdZoneSave, "ZoneName", adWChar, adParamInput, 60, Trim(mobjZoneDetail.ZoneName))
               .AddParamToCommand(cmdZoneSave, "Description", adWChar, adParamInput, 128, Trim(mobjZoneDetail.Description))
               .AddParamToCommand(cmdZoneSave, "DisplayText", adWChar, adParamInput, 40, Trim(mobjZoneDetail.DisplayText))
               .AddParamToCommand(cmdZoneSave, "PreAlarmTime", adInteger, adParamInput, 0, mobjZoneDetail.PreAlarmTime)
               .AddParamToCommand(cmdZoneSave, "PostAlarmTime", adInteger, adParamInput, 0, mobjZoneDetail.PostAlarmTime)
               .AddParamToCommand(cmdZoneSave, "ReAlarmTime", adInteger, adParamInput, 0, mobjZoneDetail.ReAlarmTime)
               .AddParamToCommand(cmdZoneSave, "Audible", adBoolean, adParamInput, 0, mobjZoneDetail.Audible)
               .AddParamToCommand(cmdZoneSave, "Priority", adSmallInt, adParamInput, 0, mobjZoneDetail.Priority)
               .AddParamToCommand(cmdZoneSave, "ReportAlarm", adBoolean, adParamInput, 0, mobjZoneDetail.ReportAlarm)
               .AddParamToCommand(cmdZoneSave, "ReportRestoration", adBoolean, adParamInput, 0, mobjZoneDetail.ReportRestoration)
               .AddParamToCommand(cmdZoneSave, "Active", adBoolean, adParamInput, 0, mobjZoneDetail.Active)
               .AddParamToCommand(cmdZoneSave, "ZoneTypeId", adInteger, adParamInput, 0, mobjZoneDetail.ZoneTypeID)
               .AddParamToCommand(cmdZoneSave, "AutoDial", adInteger, adParamInput, 0, mobjZoneDetail.AutoDial)
               If Not NewZone Then
                   .AddParamToCommand(cmdZoneSave, "ZoneId", adInteger, adParamInput, 0, mvarZoneID)
               End If
               .AddParamToCommand(cmdZoneSave, "LocationId", adInteger, adParamInput, 0, mobjZoneDetail.LocationID)
               .AddParamToCommand(cmdZoneSave, "SetAsDefault", adBoolean, adParamInput, 0, SetAsDefault)
               If mobjSystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
                   .AddParamToCommand(cmdZoneSave, "UserIP", adVarChar, adParamInput, 50, mobjSystem.Environment.IPAddress)
               End If
               'run SP
               If NewZone Then
                   .AddParamToCommand(cmdZoneSave, "RETURN_VALUE", adInteger, adParamOutput, 0, Nothing)
                   ' The insert's return value becomes this object's zone ID, which all later
                   ' saves for the zone depend on.
                   mvarZoneID = CInt(.ExecCommand(cmdZoneSave, True))
               Else
                   .ExecCommandNoReturnVal(cmdZoneSave, True)
               End If
           End With

           ' resets the zone detail object
           ZoneDetailCopy()

           ' object cleanup:
ObjectCleanup:
           If Not cmdZoneSave Is Nothing Then cmdZoneSave = Nothing

           Exit Sub
ObjectTrap:
           ' Re-raised with its original details; Resume ObjectCleanup frees the command on the
           ' way out.
           Err.Raise(Err.Number, Err.Source, Err.Description)

           Resume ObjectCleanup
       End Sub
	''' <summary>
	''' Runs the default-schedule procedure for the given zone; its success flag is not looked at.
	''' </summary>
	Private Sub SetScheduleAsDefault(ByVal ZoneID As Integer)
		Dim fError As Boolean
		Dim strSql As String
		
		strSql = "sp_ZoneAlarmScheduleSetAsDefault " & ZoneID
		fError = mobjMyConnection.ExecSQL(strSql, False)
	End Sub
       ''' <summary>
       ''' Replaces the zone's schedule in the database: all rows for the zone are deleted, then one
       ''' insert runs for each schedule entry. Any failure raises an error carrying the collected
       ''' details, and on success the schedule snapshot is refreshed so Changed reports False.
       ''' </summary>
       Private Sub SaveSchedule(ByVal SetAsDefault As Boolean)
           On Error GoTo ObjectTrap
           Dim fError As Boolean
           Dim objZoneAlarmSchedule As dsRecordSchedule
           Dim strSql As String
           Dim cmdSchedule As ADODB.Command
           Dim strErr As String

           cmdSchedule = New ADODB.Command

           cmdSchedule.CommandText = "sp_ZoneAlarmSchedule_delete_ForZoneID "
           cmdSchedule.CommandType = adCmdStoredProc
           ' add parameters here
           With mobjMyConnection
               .AddParamToCommand(cmdSchedule, "ZoneId", adInteger, adParamInput, 0, mvarZoneID)
               If mobjSystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
                   .AddParamToCommand(cmdSchedule, "UserIP", adVarChar, adParamInput, 50, mobjSystem.Environment.IPAddress)
               End If
               .ExecCommandNoReturnVal(cmdSchedule, True)
           End With
           'Zone Alarm Schedule table
           fError = True
           If mobjZoneSchedules.Count > 0 Then
               For Each objZoneAlarmSchedule In mobjZoneSchedules
                   strSql = "sp_ZoneAlarmScheduleInsert " & mvarZoneID & ", "
                   strSql = strSql & objZoneAlarmSchedule.StartMinuteOfWeek & ", "
                   strSql = strSql & objZoneAlarmSchedule.EndMinuteOfWeek & ", "
                   strSql = strSql & objZoneAlarmSchedule.RecordRules
                   ' The first failed insert stops the loop; the entries already inserted stay in
                   ' the database.
                   If Not mobjMyConnection.ExecSQL(strSql, False) Then
                       fError = False
                       strErr = "Error trying to Insert the schedule into the database."
                       Exit For
                   End If
               Next
           End If

           If SetAsDefault Then
               strSql = "sp_ZoneAlarmScheduleDefault " & mvarZoneID
               ' When SetAsDefault is set, this call's result replaces fError, and on failure
               ' strErr is built from the connection's error number, source and description.
               fError = mobjMyConnection.ExecSQL(strSql, False)
               If Not fError Then
                   strErr = "Number: " & CStr(mobjMyConnection.ErrorNumber) _
                   & vbCrLf & mobjMyConnection.ErrorSource & vbCrLf _
                   & mobjMyConnection.ErrorDescription
               End If
           End If

           If Not fError Then
               ' Goes to ObjectTrap, which re-raises it to the caller with the same details.
               Err.Raise(-2147221404, "Saving Continuous Record Schedule", "Error trying to save continuous recording schedule; Extended error information: " & vbCrLf & strErr)
           Else
               mobjZoneSchedules.MakeCopy()
           End If

           ' object cleanup:
ObjectCleanup:
           If Not cmdSchedule Is Nothing Then cmdSchedule = Nothing
           If Not objZoneAlarmSchedule Is Nothing Then objZoneAlarmSchedule = Nothing

           Exit Sub
ObjectTrap:
           Err.Raise(Err.Number, Err.Source, Err.Description)

           Resume ObjectCleanup
       End Sub

       ''' <summary>
       ''' Inserts each camera of a list with the given procedure and rebuilds the snapshot as it
       ''' goes. A copy is added only after its insert succeeds. Example: with three cameras and a
       ''' failure on the second, the snapshot holds one camera, so CollectionChanged still reports
       ''' a change and the next SaveData writes the list again.
       ''' </summary>
       Private Sub SaveCamera(ByRef objCameras As Collection, ByRef objCamerasCopy As Collection, ByVal StoredProcedure As String)
           On Error GoTo ObjectTrap
           Dim cmdCameras As ADODB.Command
           Dim objCamera As dsCameraSpecial
           Dim intResult As Integer
           Dim objCameraCopy As dsCameraSpecial
           Dim fPTZSupport As Boolean

           ' The old snapshot is dropped before any insert, so after an error it holds only the
           ' cameras written so far.
           objCamerasCopy = New Collection
           If objCameras.Count > 0 Then
               fPTZSupport = mobjSystem.DatabaseInfo.DatabaseVersionCheck("2.0.0")

               For Each objCamera In objCameras
                   cmdCameras = New ADODB.Command
                   cmdCameras.CommandText = StoredProcedure
                   cmdCameras.CommandType = adCmdStoredProc

                   ' add parameters here
                   With mobjMyConnection
                       .AddParamToCommand(cmdCameras, "CameraId", adInteger, adParamInput, 0, objCamera.CameraID)
                       .AddParamToCommand(cmdCameras, "ZoneId", adInteger, adParamInput, 0, mvarZoneID)

                       ' The preset is sent only for zone camera inserts on 2.0.0 and later. A
                       ' stored -1 is turned into 0 before sending, and the list entry is changed
                       ' too.
                       If fPTZSupport And StoredProcedure = "sp_ZoneCamera_insert" Then
                           If objCamera.PTZPreset = -1 Then
                               objCamera.PTZPreset = 0
                           End If

                           .AddParamToCommand(cmdCameras, "PTZPreset", adInteger, adParamInput, 0, objCamera.PTZPreset)
                       End If

                       .AddParamToCommand(cmdCameras, "RETURN_VALUE", adInteger, adParamOutput, 0, Nothing)
                       intResult = CInt(.ExecCommand(cmdCameras, True))
                       ' A non-zero return value is treated as failure and raised as an error,
                       ' which ObjectTrap passes on to the caller.
                       If intResult <> 0 Then
                           Err.Raise(-2147221404, StoredProcedure, "Error saving camera data.")
                           Exit For
                       End If

                       ' The copy takes ID, order, port name and preset; IsIPCamera stays at its
                       ' default, and CollectionChanged does not compare it.
                       objCameraCopy = New dsCameraSpecial
                       objCameraCopy.CameraID = objCamera.CameraID
                       objCameraCopy.CameraOrder = objCamera.CameraOrder
                       objCameraCopy.CameraPortName = objCamera.CameraPortName
                       objCameraCopy.PTZPreset = objCamera.PTZPreset
                       objCamerasCopy.Add(objCameraCopy, objCameraCopy.CameraPortName)

                       objCameraCopy = Nothing
                   End With
               Next
           End If

           ' object cleanup:
ObjectCleanup:
           If Not cmdCameras Is Nothing Then cmdCameras = Nothing
           If Not objCamera Is Nothing Then objCamera = Nothing

           Exit Sub

ObjectTrap:
           Err.Raise(Err.Number, Err.Source, Err.Description)
           Resume ObjectCleanup
       End Sub
	''' <summary>
	''' Runs the fix-up procedure for this zone; SaveData calls it only for databases older than
	''' 2.0.0, after the zone cameras were rewritten. Its result is not looked at.
	''' </summary>
	Private Sub FixCameraAlarmRecordInfo()
		Dim fOk As Boolean
		Dim strSql As String
		
		strSql = "sp_FixCameraAlarmRecordInfo " & mvarZoneID
		fOk = mobjMyConnection.ExecSQL(strSql, False)
	End Sub
	''' <summary>
	''' Builds a call of the form "procedure zoneId" and adds the quoted client IP on 2.0.0 and
	''' later; every assignment of that kind for the zone is removed. The result is not looked at.
	''' </summary>
	Private Sub DeleteCameraData(ByVal StoredProcedure As String)
		Dim strSql As String
		Dim fError As Boolean
		
		strSql = StoredProcedure & " " & mvarZoneID
           If mobjSystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
               strSql = strSql & ", '" & mobjSystem.Environment.IPAddress & "'"
           End If
		fError = mobjMyConnection.ExecSQL(strSql, False)
	End Sub
       ''' <summary>
       ''' Writes the zone over one open connection. A new zone (ID 0) only gets its detail
       ''' inserted, its zones entry renamed and the default schedule set; schedule, inputs and
       ''' cameras are left for a later SaveData once the ID exists. An existing zone gets its
       ''' detail updated and then each changed part rewritten. Any error closes the connection and
       ''' is re-raised.
       ''' </summary>
       Public Sub SaveData(ByVal SetAsDefault As Boolean)
           On Error GoTo Trap

           Dim boolFPTZSupport As Boolean
           Dim strOldZN As String
           Dim strSQL As String

           If ConnectionInfoValid() Then
               boolFPTZSupport = mobjSystem.DatabaseInfo.DatabaseVersionCheck("2.0.0")
               If mobjMyConnection.OpenConnection Then
                   If mvarZoneID = 0 Then
                       ' The insert fills mvarZoneID. The zones collection then renames its entry
                       ' from the fixed name string below to the saved zone name, and the default
                       ' schedule procedure runs for the new ID.
                       SaveZoneDetail(SetAsDefault, True)
                       strOldZN = "3.RAY141592654"
                       ZoneName = mobjZoneDetail.ZoneName
                       mobjZones.ChangeZoneName(strOldZN, mobjZoneDetail.ZoneName)
                       SetScheduleAsDefault(mvarZoneID)
                   Else
                       ' A rename is detected by comparing the name as loaded with the detail's
                       ' current name; an empty strOldZN means no rename to pass on to the zones
                       ' collection.
                       If ZoneName <> mobjZoneDetail.ZoneName Then
                           strOldZN = ZoneName
                       Else
                           strOldZN = ""
                       End If

                       SaveZoneDetail(SetAsDefault, False)

                       If mvarZoneID > 0 Then
                           If strOldZN <> "" Then
                               mobjZones.ChangeZoneName(strOldZN, mobjZoneDetail.ZoneName)
                           End If

                           ' Each part is written only when it differs from its snapshot, and each
                           ' save refreshes that snapshot, so a second SaveData with no edits
                           ' writes only the detail.
                           If mobjZoneSchedules.Changed() Then
                               SaveSchedule(SetAsDefault)
                           End If

                           If mobjDigitalConfig.Changed() Then
                               DigitalConfigSave()
                           End If

                           If mobjSerialConfig.Changed() Then
                               SerialInputSave()
                           End If
                           ' zone cameras
                           If CollectionChanged(mobjZoneCameras, mobjZoneCamerasCopy) Then
                               DeleteCameraData("sp_DeleteZoneCameraAssignment")
                               SaveCamera(mobjZoneCameras, mobjZoneCamerasCopy, "sp_ZoneCamera_insert")
                               If Not boolFPTZSupport Then FixCameraAlarmRecordInfo()
                           End If
                           ' vid loss cameras
                           If CollectionChanged(mobjVidLossCams, mobjVidLossCamsCopy) Then
                               DeleteCameraData("sp_DeleteZoneVideoLossConfig")
                               SaveCamera(mobjVidLossCams, mobjVidLossCamsCopy, "sp_ZoneVidLossConfig_insert")
                           End If
                           ' vid motion cameras
                           If CollectionChanged(mobjVidMotionCams, mobjVidMotionCamsCopy) Then
                               DeleteCameraData("sp_DeleteZoneVideoMotionConfig")
                               SaveCamera(mobjVidMotionCams, mobjVidMotionCamsCopy, "sp_ZoneVidMotionConfig_insert")
                           End If
                           If mobjSystem.DatabaseInfo.DatabaseVersionCheck("4.0.0.1") Then
                               strSQL = "spZoneEmailCameraCheck " & mvarZoneID
                               mobjMyConnection.ExecSQL(strSQL, False)
                               If GetZoneEmailAccounts() Then

                               End If
                           End If

                       End If
                   End If

               End If

               ' Closes the connection whether OpenConnection succeeded or not.
               mobjMyConnection.CloseConnection()
           End If

           Exit Sub

Trap:
           ' The error details are copied first so that CloseConnection cannot overwrite Err
           ' before the re-raise.
           Dim intErrNumber As Integer = Err.Number
           Dim strErrSource As String = Err.Source
           Dim strErrDescription As String = Err.Description
           mobjMyConnection.CloseConnection()
           Err.Raise(intErrNumber, strErrSource, strErrDescription)
           Resume Next

       End Sub
	''' <summary>
	''' Checks the parts in a fixed order and stops at the first difference: detail, schedule,
	''' serial, digital, then zone, video loss and video motion cameras. Email accounts are not
	''' included. It needs loaded data, because every snapshot and collection is dereferenced.
	''' </summary>
	Public Function Changed() As Boolean
		Dim ReturnVal As Boolean = False
		
		If ZoneDetailChanged Then
			ReturnVal = True
		Else
			If mobjZoneSchedules.Changed Then
				ReturnVal = True
			Else
				If mobjSerialConfig.Changed Then
					ReturnVal = True
				ElseIf mobjDigitalConfig.Changed Then 
					ReturnVal = True
				End If
				
				If Not ReturnVal Then
					If CollectionChanged(mobjZoneCameras, mobjZoneCamerasCopy) Then
						ReturnVal = True
					ElseIf CollectionChanged(mobjVidLossCams, mobjVidLossCamsCopy) Then 
						ReturnVal = True
                       ElseIf CollectionChanged(mobjVidMotionCams, mobjVidMotionCamsCopy) Then
                           ReturnVal = True
                       End If
				End If
			End If
		End If
		
		Changed = ReturnVal
	End Function
       ''' <summary>
       ''' Fills a new working detail from name/value rows in the tabledefaults table for the zone
       ''' assignment table. Names are matched after trimming and lowercasing. Example: the row
       ''' ("PreAlarmTime", "10") sets PreAlarmTime to 10, while ("Audible", "yes") is skipped
       ''' because the value is not numeric. Unknown names and rows with nulls are ignored.
       ''' </summary>
       Private Sub GetZoneDetailDefault()
           On Error GoTo SubTrap
           Dim strSql As String
           Dim rstZone As ADODB.Recordset
           Dim strFieldName As String

           strSql = "select fieldname,value from tabledefaults "
           strSql = strSql & " where tablename = 'zoneassignment'"

           rstZone = mobjMyConnection.GetRecordsetFromSQL(strSql, True)
           mobjZoneDetail = New dsZoneDetail
           ' The snapshot is a fresh, unfilled dsZoneDetail rather than a copy of the defaults, so
           ' any default that differs from dsZoneDetail's own starting values counts as a change
           ' in ZoneDetailChanged.
           mobjZoneDetailCopy = New dsZoneDetail

           If Not rstZone Is Nothing Then
               With rstZone
                   Do While Not .EOF
                       If Not IsDBNull(.Fields("fieldname").Value) And Not IsDBNull(.Fields("value").Value) Then
                           strFieldName = LCase(Trim(CStr(.Fields("fieldname").Value)))

                           If strFieldName = "prealarmtime" Then
                               If IsNumeric(.Fields("value").Value) Then
                                   mobjZoneDetail.PreAlarmTime = CShort(.Fields("value").Value)
                               End If
                           ElseIf strFieldName = "postalarmtime" Then
                               If IsNumeric(.Fields("value").Value) Then
                                   mobjZoneDetail.PostAlarmTime = CShort(.Fields("value").Value)
                               End If
                           ElseIf strFieldName = "realarmtime" Then
                               If IsNumeric(.Fields("value").Value) Then
                                   mobjZoneDetail.ReAlarmTime = CShort(.Fields("value").Value)
                               End If
                           ElseIf strFieldName = "audible" Then
                               If IsNumeric(.Fields("value").Value) Then
                                   ' CBool on a numeric value gives False for 0 and True for any
                                   ' other number, so "0" turns a flag off and "1" or "-1" turns
                                   ' it on.
                                   mobjZoneDetail.Audible = CBool(.Fields("value").Value)
                               End If
                           ElseIf strFieldName = "priority" Then
                               If IsNumeric(.Fields("value").Value) Then
                                   mobjZoneDetail.Priority = CShort(.Fields("value").Value)
                               End If
                           ElseIf strFieldName = "reportalarm" Then
                               If IsNumeric(.Fields("value").Value) Then
                                   mobjZoneDetail.ReportAlarm = CBool(.Fields("value").Value)
                               End If
                           ElseIf strFieldName = "reportrestoration" Then
                               If IsNumeric(.Fields("value").Value) Then
                                   mobjZoneDetail.ReportRestoration = CBool(.Fields("value").Value)
                               End If
                           ElseIf strFieldName = "active" Then
                               If IsNumeric(.Fields("value").Value) Then
                                   mobjZoneDetail.Active = CBool(.Fields("value").Value)
                               End If
                           ElseIf strFieldName = "autodial" Then
                               If IsNumeric(.Fields("value").Value) Then
                                   mobjZoneDetail.AutoDial = CBool(.Fields("value").Value)
                               End If
                           ElseIf strFieldName = "zonename" Then
                               ' Text defaults are taken as they are, without the IsNumeric check
                               ' and without trimming.
                               mobjZoneDetail.ZoneName = CStr(.Fields("value").Value)
                           ElseIf strFieldName = "description" Then
                               mobjZoneDetail.Description = CStr(.Fields("value").Value)
                           ElseIf strFieldName = "displaytext" Then
                               mobjZoneDetail.DisplayText = CStr(.Fields("value").Value)
                           ElseIf strFieldName = "zonetypeid" Then
                               If IsNumeric(.Fields("value").Value) Then
                                   mobjZoneDetail.ZoneTypeID = CInt(.Fields("value").Value)
                               End If
                           ElseIf strFieldName = "locationid" Then
                               If IsNumeric(.Fields("value").Value) Then
                                   mobjZoneDetail.LocationID = CInt(.Fields("value").Value)
                               End If
                           End If
                       End If

                       .MoveNext()
                   Loop
               End With
           End If

ObjectCleanup:
           If Not rstZone Is Nothing Then
               rstZone.Close()
               rstZone = Nothing
           End If

           Exit Sub
SubTrap:
           ' The recordset is closed before the error is re-raised; Resume ObjectCleanup then
           ' clears the reference.
           If Not rstZone Is Nothing Then rstZone.Close()
           Err.Raise(Err.Number, Err.Source, Err.Description)
           Resume ObjectCleanup
       End Sub
       ''' <summary>
       ''' Loads the default schedule into a new collection, skipping rows where any of the three
       ''' columns is null. Unlike GetZoneSchedule it takes no snapshot afterwards, so the loaded
       ''' entries are measured against an empty snapshot.
       ''' </summary>
       Private Sub GetZoneScheduleDefault()
           On Error GoTo SubTrap
           Dim rstZoneSchedule As ADODB.Recordset
           Dim strSql As String
           Dim boolOk As Boolean

           strSql = "sp_GetZoneAlarmScheduleDefault"
           mobjZoneSchedules = New dsRecordSchedules
           rstZoneSchedule = mobjMyConnection.GetRecordsetFromSQL(strSql, True)
           If Not rstZoneSchedule Is Nothing Then
               With rstZoneSchedule
                   Do While Not .EOF
                       boolOk = True
                       If IsDBNull(.Fields("StartMinuteOfWeek").Value) Then boolOk = False
                       If IsDBNull(.Fields("EndMinuteOfWeek").Value) Then boolOk = False
                       If IsDBNull(.Fields("StorageRules").Value) Then boolOk = False

                       If boolOk Then
                           mobjZoneSchedules.Add(CShort(.Fields("StartMinuteOfWeek").Value), _
                               CShort(.Fields("EndMinuteOfWeek").Value), CShort(.Fields("StorageRules").Value), "")
                       End If
                       ' move to next record
                       .MoveNext()
                   Loop
               End With
           End If

ObjectCleanup:
           If Not rstZoneSchedule Is Nothing Then
               rstZoneSchedule.Close()
               rstZoneSchedule = Nothing
           End If

           Exit Sub
SubTrap:
           If Not rstZoneSchedule Is Nothing Then rstZoneSchedule.Close()
           Err.Raise(Err.Number, Err.Source, Err.Description)
           Resume ObjectCleanup
       End Sub
	''' <summary>
	''' Resets this object to a new, unsaved zone. The ID is forced to 0, the serial and digital
	''' definitions are refreshed, defaults are read only if the connection opens, and every camera
	''' list, snapshot and email collection is replaced with an empty one. The serial and digital
	''' config collections are not recreated here.
	''' </summary>
	Friend Sub GetDefaultData()
		On Error GoTo SubTrap
		
		mvarZoneID = 0
		If ConnectionInfoValid Then
			mobjSerialInputs.GetData()
			mobjDigitalInputPoints.GetData()
			If mobjMyConnection.OpenConnection Then
				GetZoneDetailDefault()
				GetZoneScheduleDefault()
			End If
			' Closes the connection even when it did not open; the result is kept in a local and
			' not used further.
			Dim fOk As Boolean = mobjMyConnection.CloseConnection()

			' reset the collection objects
			mobjZoneCameras = New Collection
			mobjZoneCamerasCopy = New Collection
			mobjVidLossCams = New Collection
			mobjVidLossCamsCopy = New Collection
               mobjVidMotionCams = New Collection
               mobjVidMotionCamsCopy = New Collection
               mobjEmailAccounts = New dsZoneEmailAccounts
		End If
		
		Exit Sub
SubTrap: 
		' Re-raised with its original details.
		Err.Raise(Err.Number, Err.Source, Err.Description)
	End Sub
	
	''' <summary>
	''' Compares working and snapshot names; False when either object is missing.
	''' </summary>
	Friend Function ZoneNameChanged() As Boolean
		Dim ReturnVal As Boolean = False
		
		If Not mobjZoneDetailCopy Is Nothing Then
			If Not mobjZoneDetail Is Nothing Then
				ReturnVal = Not (mobjZoneDetail.ZoneName = mobjZoneDetailCopy.ZoneName)
			End If
		End If
		
		ZoneNameChanged = ReturnVal
	End Function
	''' <summary>
	''' Compares two camera lists position by position, by CameraID and then by PTZPreset. The same
	''' cameras in a different order count as changed, and a Nothing on either side gives False.
	''' Example: working {ID 1 preset 0, ID 2 preset 3} against snapshot {ID 1 preset 0, ID 2 preset
	''' 0} finds the preset mismatch at position 2 and returns True.
	''' </summary>
	Private Function CollectionChanged(ByRef Col1 As Collection, ByRef Col2 As Collection) As Boolean
		Dim ReturnVal As Boolean = False
		Dim intLoop As Short
           Dim objCamera1 As dsCameraSpecial
           Dim objCamera2 As dsCameraSpecial
		
		If Not (Col1 Is Nothing Or Col2 Is Nothing) Then
			If Col1.Count <> Col2.Count Then
				ReturnVal = True
			ElseIf Col1.Count > 0 Then 
				For intLoop = 1 To Col1.Count
					objCamera1 = Col1.Item(intLoop)
					objCamera2 = Col2.Item(intLoop)
					
					If objCamera1.CameraID <> objCamera2.CameraID Then
						ReturnVal = True
						Exit For
					ElseIf objCamera1.PTZPreset <> objCamera2.PTZPreset Then 
						ReturnVal = True
						Exit For
					End If
				Next 
			End If

               If Not objCamera1 Is Nothing Then objCamera1 = Nothing
               If Not objCamera2 Is Nothing Then objCamera2 = Nothing
		End If

		CollectionChanged = ReturnVal
	End Function
       Private Function GetVidMotionCameras() As Boolean
           On Error GoTo Trap
           Dim rstVidMotionCameras As ADODB.Recordset
           Dim strSql As String
           Dim objCamera As dsCameraSpecial
           Dim ReturnVal As Boolean
           Dim IsIPCamera As Boolean = False

           mobjVidMotionCams = New Collection
           mobjVidMotionCamsCopy = New Collection

           If mobjSystem.DatabaseInfo.DatabaseVersionCheck("3.0.0.0") Then
               If mobjSystem.IPCameras.Count > 0 Then
                   IsIPCamera = True
               End If
           End If


           strSql = "sp_GetZoneVideoMotionConfig " & mvarZoneID
           rstVidMotionCameras = mobjMyConnection.GetRecordsetFromSQL(strSql, True)
           If Not rstVidMotionCameras Is Nothing Then
               With rstVidMotionCameras
                   Do While Not .EOF
                       If Not IsDBNull(.Fields("CameraId").Value) And Not IsDBNull(.Fields("CameraName").Value) And Not IsDBNull(.Fields("CameraPortName").Value) Then
                           objCamera = New dsCameraSpecial
                           objCamera.CameraID = CShort(rstVidMotionCameras.Fields("CameraId").Value)
                           objCamera.CameraPortName = CStr(rstVidMotionCameras.Fields("CameraPortName").Value)
                           If IsIPCamera Then
                               objCamera.IsIPCamera = mobjSystem.IPCameras.IPCameraExistsCameraID(objCamera.CameraID)
                           End If
                           mobjVidMotionCams.Add(objCamera, objCamera.CameraPortName)
                           mobjVidMotionCamsCopy.Add(modGlobals.CameraSpecialCopy(objCamera), objCamera.CameraPortName)

                           objCamera = Nothing
                       End If

                       .MoveNext()
                   Loop
               End With
           End If
           ReturnVal = True

ObjectCleanup:
           If Not rstVidMotionCameras Is Nothing Then
               rstVidMotionCameras.Close()
               rstVidMotionCameras = Nothing
           End If
           If Not objCamera Is Nothing Then objCamera = Nothing

           GetVidMotionCameras = ReturnVal

           Exit Function
Trap:
           ReturnVal = False
           If Not rstVidMotionCameras Is Nothing Then rstVidMotionCameras.Close()
           ' The recordset is closed and the error re-raised; Resume ObjectCleanup clears the
           ' references.
           Err.Raise(Err.Number, Err.Source, Err.Description)
           Resume ObjectCleanup
       End Function
       ''' <summary>
       ''' Same loading rules as GetVidMotionCameras, applied to the video loss configuration
       ''' procedure.
       ''' </summary>
       Private Function GetVidLossCameras() As Boolean
           On Error GoTo Trap
           Dim rstVidLossCameras As ADODB.Recordset
           Dim strSql As String
           Dim objCamera As dsCameraSpecial
           Dim ReturnVal As Boolean

           Dim IsIPCamera As Boolean = False
           mobjVidLossCams = New Collection
           mobjVidLossCamsCopy = New Collection
           If mobjSystem.DatabaseInfo.DatabaseVersionCheck("3.0.0.0") Then
               If mobjSystem.IPCameras.Count > 0 Then
                   IsIPCamera = True
               End If
           End If

           strSql = "sp_GetZoneVideoLossConfig " & mvarZoneID
           rstVidLossCameras = mobjMyConnection.GetRecordsetFromSQL(strSql, True)
           If Not rstVidLossCameras Is Nothing Then
               With rstVidLossCameras
                   Do While Not .EOF
                       If Not IsDBNull(.Fields("CameraId").Value) And Not IsDBNull(.Fields("CameraName").Value) And Not IsDBNull(.Fields("CameraPortName").Value) Then
                           objCamera = New dsCameraSpecial
                           objCamera.CameraID = CShort(rstVidLossCameras.Fields("CameraId").Value)
                           objCamera.CameraPortName = CStr(rstVidLossCameras.Fields("CameraPortName").Value)
                           If IsIPCamera Then
                               objCamera.IsIPCamera = mobjSystem.IPCameras.IPCameraExistsCameraID(objCamera.CameraID)
                           End If
                           mobjVidLossCams.Add(objCamera, objCamera.CameraPortName)
                           mobjVidLossCamsCopy.Add(modGlobals.CameraSpecialCopy(objCamera), objCamera.CameraPortName)

                           objCamera = Nothing
                       End If

                       .MoveNext()
                   Loop
               End With
           End If
           ReturnVal = True


ObjectCleanup:
           If Not rstVidLossCameras Is Nothing Then
               rstVidLossCameras.Close()
               rstVidLossCameras = Nothing
           End If
           If Not objCamera Is Nothing Then objCamera = Nothing

           GetVidLossCameras = ReturnVal

           Exit Function
Trap:
           ReturnVal = False
           If Not rstVidLossCameras Is Nothing Then rstVidLossCameras.Close()
           Err.Raise(Err.Number, Err.Source, Err.Description)
           Resume ObjectCleanup
       End Function
       ''' <summary>
       ''' Reloads the zone camera list and its snapshot with the same row checks as the other
       ''' camera loaders. Presets are read only on 2.0.0 and later, where a stored -1 becomes 0;
       ''' older databases get 0. In this loader the IP flag is looked up only inside the 2.0.0
       ''' branch.
       ''' </summary>
       Private Function GetZoneCameras() As Boolean
           On Error GoTo Trap
           Dim strSql As String
           Dim rstCameras As ADODB.Recordset
           Dim objCamera As dsCameraSpecial
           Dim ReturnVal As Boolean

           mobjZoneCameras = New Collection
           mobjZoneCamerasCopy = New Collection

           strSql = "sp_GetZoneCameraAssignment " & CStr(mvarZoneID)

           Dim IsIPCamera As Boolean = False
           If mobjSystem.DatabaseInfo.DatabaseVersionCheck("3.0.0.0") Then
               If mobjSystem.IPCameras.Count > 0 Then
                   IsIPCamera = True
               End If
           End If
           rstCameras = mobjMyConnection.GetRecordsetFromSQL(strSql, True)
           If Not rstCameras Is Nothing Then
               With rstCameras
                   Do While Not .EOF
                       If Not IsDBNull(.Fields("CameraId").Value) And Not IsDBNull(.Fields("CameraName").Value) And Not IsDBNull(.Fields("CameraPortName").Value) Then
                           objCamera = New dsCameraSpecial
                           objCamera.CameraID = CShort(rstCameras.Fields("CameraId").Value)
                           objCamera.CameraPortName = CStr(rstCameras.Fields("CameraPortName").Value)

                           If mobjSystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
                               objCamera.PTZPreset = CShort(rstCameras.Fields("PTZPreset").Value)
                               If objCamera.PTZPreset = -1 Then
                                   objCamera.PTZPreset = 0
                               End If
                               If IsIPCamera Then
                                   objCamera.IsIPCamera = mobjSystem.IPCameras.IPCameraExistsCameraID(objCamera.CameraID)
                               End If
                           Else
                               objCamera.PTZPreset = 0
                           End If

                           mobjZoneCameras.Add(objCamera, objCamera.CameraPortName)
                           ' The snapshot gets its own copy so that later preset edits on the
                           ' working entry show up in CollectionChanged.
                           mobjZoneCamerasCopy.Add(modGlobals.CameraSpecialCopy(objCamera), objCamera.CameraPortName)

                           objCamera = Nothing
                       End If
                       ' move to next record
                       .MoveNext()
                   Loop
               End With
           End If
           ReturnVal = True

           ' object cleanup:
ObjectCleanup:
           If Not rstCameras Is Nothing Then
               rstCameras.Close()
               rstCameras = Nothing
           End If
           If Not objCamera Is Nothing Then objCamera = Nothing
           GetZoneCameras = ReturnVal

           Exit Function

Trap:
           ReturnVal = False
           If Not rstCameras Is Nothing Then rstCameras.Close()
           Err.Raise(Err.Number, Err.Source, Err.Description)
           Resume ObjectCleanup
       End Function
       ''' <summary>
       ''' Rewrites the zone's serial assignments: one delete for the zone, then one insert per
       ''' config with its serial ID and text (wide field of 255 characters). The serial snapshot is
       ''' refreshed only when every call ran without raising.
       ''' </summary>
       Private Sub SerialInputSave()
           On Error GoTo ObjectTrap
           Dim cmdSerialInput As ADODB.Command
           Dim objSerialConfig As dsSerialConfig

           cmdSerialInput = New ADODB.Command

           cmdSerialInput.CommandText = "sp_ZoneSerialConfig_delete_ForZoneID"
           cmdSerialInput.CommandType = adCmdStoredProc

           With mobjMyConnection
               .AddParamToCommand(cmdSerialInput, "ZoneId", adInteger, adParamInput, 0, mvarZoneID)
               If mobjSystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
                   .AddParamToCommand(cmdSerialInput, "UserIP", adVarChar, adParamInput, 50, mobjSystem.Environment.IPAddress)
               End If
               .AddParamToCommand(cmdSerialInput, "RETURN_VALUE", adInteger, _
                   adParamOutput, 0, Nothing)
               .ExecCommand(cmdSerialInput, True)
           End With

           If mobjSerialConfig.Count > 0 Then
               For Each objSerialConfig In mobjSerialConfig
                   cmdSerialInput = New ADODB.Command
                   cmdSerialInput.CommandText = "sp_ZoneSerialConfig_insert"
                   cmdSerialInput.CommandType = adCmdStoredProc

                   With mobjMyConnection
                       .AddParamToCommand(cmdSerialInput, "ZoneId", adInteger, _
                           adParamInput, 0, mvarZoneID)
                       .AddParamToCommand(cmdSerialInput, "SerialId", adInteger, _
                           adParamInput, 0, objSerialConfig.SerialID)
                       .AddParamToCommand(cmdSerialInput, "SerialString", adWChar, _
                           adParamInput, 255, objSerialConfig.SerialString)
                       .AddParamToCommand(cmdSerialInput, "RETURN_VALUE", adInteger, _
                           adParamOutput, 0, Nothing)
                       .ExecCommand(cmdSerialInput, True)
                   End With
               Next
           End If
           ' Taking the snapshot here makes Changed report False for serial inputs until the next
           ' edit.
           mobjSerialConfig.MakeCopy()

           ' object cleanup:
ObjectCleanup:

           If Not cmdSerialInput Is Nothing Then cmdSerialInput = Nothing

           Exit Sub

ObjectTrap:
           Err.Raise(Err.Number, Err.Source, Err.Description)
           Resume ObjectCleanup
       End Sub
       ''' <summary>
       ''' Rewrites the zone's digital assignments. On 2.0.0 and later the delete procedure is
       ''' called with the client IP; older databases get a plain DELETE statement. Inserts and the
       ''' snapshot refresh happen only when the delete reports success.
       ''' </summary>
       Private Sub DigitalConfigSave()
           On Error GoTo ObjectTrap
           Dim strSql As String
           Dim cmdDigitalInput As ADODB.Command
           Dim objDigitalConfig As dsZoneDigitalConfig

           If mobjSystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
               strSql = "sp_DeleteZoneDigitalConfig " & mvarZoneID & ", '" & mobjSystem.Environment.IPAddress & "'"
           Else
               strSql = "Delete ZoneDigitalConfig Where ZoneId = " & mvarZoneID
           End If
           If mobjMyConnection.ExecSQL(strSql, False) Then
               If mobjDigitalConfig.Count > 0 Then
                   For Each objDigitalConfig In mobjDigitalConfig
                       cmdDigitalInput = New ADODB.Command
                       cmdDigitalInput.CommandText = "sp_ZoneDigitalConfig_insert"
                       cmdDigitalInput.CommandType = adCmdStoredProc

                       With mobjMyConnection
                           .AddParamToCommand(cmdDigitalInput, "ZoneId", adInteger, _
                               adParamInput, 0, mvarZoneID)
                           .AddParamToCommand(cmdDigitalInput, "DigitalInputPointId", _
                               adInteger, adParamInput, 0, objDigitalConfig.DigitalPointID)
                           .AddParamToCommand(cmdDigitalInput, "RETURN_VALUE", adInteger, _
                               adParamOutput, 0, Nothing)
                           .ExecCommand(cmdDigitalInput, True)
                       End With
                   Next
               End If
               mobjDigitalConfig.MakeCopy()
           End If


           ' object cleanup:
ObjectCleanup:

           If Not cmdDigitalInput Is Nothing Then cmdDigitalInput = Nothing

           Exit Sub

ObjectTrap:
           Err.Raise(Err.Number, Err.Source, Err.Description)
           Resume ObjectCleanup
       End Sub
       ''' <summary>
       ''' Loads the zone's digital point IDs into a new config collection, skipping null IDs. The
       ''' digital point definitions are attached first, before any row is added. A snapshot is
       ''' taken only when at least one row was loaded.
       ''' </summary>
       Private Function GetDigitalConfig() As Boolean
           On Error GoTo ObjectTrap
           Dim strSql As String
           Dim rstDigitalInput As ADODB.Recordset

           strSql = "sp_GetZoneDigitalConfig " & mvarZoneID
           mobjDigitalConfig = New dsZoneDigitalConfigs
           mobjDigitalConfig.DigitalInputPoints = mobjDigitalInputPoints
           rstDigitalInput = mobjMyConnection.GetRecordsetFromSQL(strSql, True)
           If Not rstDigitalInput Is Nothing Then
               With rstDigitalInput
                   Do Until .EOF
                       If Not IsDBNull(.Fields("DigitalInputPointId").Value) Then
                           mobjDigitalConfig.Add(CInt(.Fields("DigitalInputPointId").Value))
                       End If

                       .MoveNext()
                   Loop
               End With
               If mobjDigitalConfig.Count > 0 Then
                   mobjDigitalConfig.MakeCopy()
               End If
           End If

           GetDigitalConfig = True

ObjectCleanup:
           If Not rstDigitalInput Is Nothing Then
               rstDigitalInput.Close()
               rstDigitalInput = Nothing
           End If

           Exit Function
ObjectTrap:
           ' The result is set to False and the error re-raised with its original details.
           GetDigitalConfig = False
           Err.Raise(Err.Number, Err.Source, Err.Description)
           GoTo ObjectCleanup

       End Function
       ''' <summary>
       ''' Loads accounts and their images in two passes. The first pass builds the accounts (Flags
       ''' = 1 means active) and the second attaches each image row to its account by address, with
       ''' custom resolution and the stored sizes. Image rows for unknown addresses are skipped.
       ''' Before 2.2.0 nothing is read and the existing collection stays.
       ''' </summary>
       Private Function GetZoneEmailAccounts() As Boolean
           On Error GoTo DataTrap
           Dim rstEmailAccounts As ADODB.Recordset
           Dim objEmailAccount As dsZoneEmailAccount
           Dim strAccountName As String
           Dim intEmailID As Integer
           Dim blnRecFound As Boolean = False
           Dim blnActive As Boolean
           Dim ReturnVal As Boolean
           Dim strSQL As String

           If mobjSystem.DatabaseInfo.DatabaseVersionCheck("2.2.0") Then
               strSQL = "sp_GetEmailAccountsForZone " & mvarZoneID
               mobjEmailAccounts = New dsZoneEmailAccounts
               rstEmailAccounts = mobjMyConnection.GetRecordsetFromSQL(strSQL, True)
               If Not rstEmailAccounts Is Nothing Then
                   With rstEmailAccounts
                       Do While Not .EOF
                           strAccountName = CStr(.Fields("Address").Value)
                           intEmailID = CInt(.Fields("EmailId").Value)
                           If CShort(.Fields("Flags").Value) = 1 Then
                               blnActive = True
                           Else
                               blnActive = False
                           End If
                           mobjEmailAccounts.Add(strAccountName, blnActive, intEmailID)
                           blnRecFound = True

                           .MoveNext()
                       Loop
                   End With
               End If


               If blnRecFound Then

                   '  get the camera images
                   strSQL = "sp_GetEmailImagesForZone " & mvarZoneID
                   ' The first recordset is closed before the variable is reused for the image
                   ' query, so only one recordset is open at a time.
                   rstEmailAccounts.Close()
                   rstEmailAccounts = Nothing
                   rstEmailAccounts = mobjMyConnection.GetRecordsetFromSQL(strSQL, True)
                   If Not rstEmailAccounts Is Nothing Then
                       With rstEmailAccounts
                           Do While Not .EOF
                               strAccountName = CStr(.Fields("Address").Value)
                               If mobjEmailAccounts.AccountExists(strAccountName) Then
                                   objEmailAccount = mobjEmailAccounts.GetByAccountName(strAccountName)
                                   objEmailAccount.CameraImages.Add(dsEmailCameraImage.dsEmailImageResolution.dserCustom, _
                                       CShort(.Fields("Width").Value), CShort(.Fields("Height").Value), _
                                       CShort(.Fields("Type").Value), CShort(.Fields("Quality").Value), _
                                       CInt(.Fields("CameraId").Value), Trim(CStr(.Fields("DisplayText").Value)))
                                   objEmailAccount = Nothing
                               End If
                               .MoveNext()
                           Loop
                       End With
                   End If
               End If
           End If

           ReturnVal = True

ObjectCleanup:
           If Not rstEmailAccounts Is Nothing Then
               rstEmailAccounts.Close()
               rstEmailAccounts = Nothing
           End If
           GetZoneEmailAccounts = ReturnVal

           Exit Function
DataTrap:
           ReturnVal = False
           ' The result is set to False and the error re-raised with its original details.
           Err.Raise(Err.Number, Err.Source, Err.Description)
           GoTo ObjectCleanup
       End Function
       ''' <summary>
       ''' Loads the zone's serial assignments into a new collection, skipping rows with a null ID
       ''' or text, and takes a snapshot only when at least one row was loaded.
       ''' </summary>
       Private Function GetSerialConfig() As Boolean
           On Error GoTo ObjectTrap
           Dim strSql As String
           Dim rstSerialInput As ADODB.Recordset
           Dim boolOk As Boolean

           mobjSerialConfig = New dsSerialConfigs

           strSql = "sp_GetZoneSerialConfig " & mvarZoneID
           rstSerialInput = mobjMyConnection.GetRecordsetFromSQL(strSql, True)
           If Not rstSerialInput Is Nothing Then
               With rstSerialInput
                   Do While Not .EOF
                       boolOk = True
                       If IsDBNull(.Fields("SerialID").Value) Then boolOk = False
                       If IsDBNull(.Fields("SerialString").Value) Then boolOk = False
                       If boolOk Then
                           mobjSerialConfig.Add(CInt(.Fields("SerialID").Value), CStr(.Fields("SerialString").Value))
                       End If

                       .MoveNext()
                   Loop
               End With
               If mobjSerialConfig.Count > 0 Then
                   mobjSerialConfig.MakeCopy()
               End If
           End If

           GetSerialConfig = True

ObjectCleanup:

           If Not rstSerialInput Is Nothing Then
               rstSerialInput.Close()
               rstSerialInput = Nothing
           End If


           Exit Function

ObjectTrap:
           GetSerialConfig = False
           Err.Raise(Err.Number, Err.Source, Err.Description)
           GoTo ObjectCleanup

       End Function

       ''' <summary>
       ''' Loads the zone's schedule into a new collection, skipping rows with any null column, and
       ''' takes a snapshot when rows were loaded so that Changed starts out False.
       ''' </summary>
       Private Function GetZoneSchedule() As Boolean
           On Error GoTo Trap
           Dim rstZoneSchedule As ADODB.Recordset
           Dim strSql As String
           Dim boolOk As Boolean
           Dim ReturnVal As Boolean

           strSql = "sp_GetZoneAlarmSchedule " & mvarZoneID
           mobjZoneSchedules = New dsRecordSchedules
           rstZoneSchedule = mobjMyConnection.GetRecordsetFromSQL(strSql, True)
           If Not rstZoneSchedule Is Nothing Then
               With rstZoneSchedule
                   Do While Not .EOF
                       boolOk = True
                       If IsDBNull(.Fields("StartMinuteOfWeek").Value) Then boolOk = False
                       If IsDBNull(.Fields("EndMinuteOfWeek").Value) Then boolOk = False
                       If IsDBNull(.Fields("StorageRules").Value) Then boolOk = False

                       If boolOk Then
                           mobjZoneSchedules.Add(CShort(.Fields("StartMinuteOfWeek").Value), _
                               CShort(.Fields("EndMinuteOfWeek").Value), CShort(.Fields("StorageRules").Value), "")
                       End If
                       ' move to next record
                       .MoveNext()
                   Loop
               End With
               If mobjZoneSchedules.Count > 0 Then
                   mobjZoneSchedules.MakeCopy()
               End If
           End If

           ReturnVal = True

ObjectCleanup:

           If Not rstZoneSchedule Is Nothing Then
               rstZoneSchedule.Close()
               rstZoneSchedule = Nothing
           End If

           GetZoneSchedule = ReturnVal

           Exit Function

Trap:
           ReturnVal = False
           If Not rstZoneSchedule Is Nothing Then rstZoneSchedule.Close()
           Err.Raise(Err.Number, Err.Source, Err.Description)
           Resume ObjectCleanup

       End Function
       ''' <summary>
       ''' Full load for an existing zone over one connection: serial and digital definitions are
       ''' refreshed, then detail, schedule, serial, digital and email data are loaded in that
       ''' order. A loader that returns False skips the rest and goes to ObjectCleanup. Any raised
       ''' error closes the connection and is re-raised.
       ''' </summary>
       Private Sub GetAllZoneInfo()
           On Error GoTo Trap
           Dim ReturnVal As Boolean
           Dim SwitchPos As Boolean = False

           If ConnectionInfoValid Then
               mobjSerialInputs.GetData()
               mobjDigitalInputPoints.GetData()
               mobjMyConnection.OpenConnection()

               ReturnVal = GetZoneDetail
               If Not ReturnVal Then GoTo ObjectCleanup

               ReturnVal = GetZoneSchedule()
               If Not ReturnVal Then GoTo ObjectCleanup

               ReturnVal = GetSerialConfig()
               If Not ReturnVal Then GoTo ObjectCleanup

               ReturnVal = GetDigitalConfig()
               If Not ReturnVal Then GoTo ObjectCleanup

               ReturnVal = GetZoneEmailAccounts()
               If Not ReturnVal Then GoTo ObjectCleanup

               ' Camera lists are loaded only when there is at least one active or IP camera. When
               ' mobjActiveCameras is Nothing they are set to empty collections. When it is set
               ' but both counts are zero, the lists keep whatever they held before.
               If Not mobjActiveCameras Is Nothing Then
                   If mobjActiveCameras.Count > 0 Then
                       SwitchPos = True
                   ElseIf mobjSystem.IPCameras.Count > 0 Then
                       SwitchPos = True
                   End If
               Else
                   mobjZoneCameras = New Collection
                   mobjZoneCamerasCopy = New Collection
                   mobjVidLossCams = New Collection
                   mobjVidLossCamsCopy = New Collection
                   mobjVidMotionCams = New Collection
                   mobjVidMotionCamsCopy = New Collection
               End If

               If SwitchPos Then
                   ReturnVal = GetZoneCameras
                   If Not ReturnVal Then GoTo ObjectCleanup

                   ReturnVal = GetVidLossCameras
                   If Not ReturnVal Then GoTo ObjectCleanup

                   ReturnVal = GetVidMotionCameras
                   If Not ReturnVal Then GoTo ObjectCleanup
               End If

               ' object cleanup:
ObjectCleanup:
               mobjMyConnection.CloseConnection()
           End If

           Exit Sub
Trap:
           ' The error details are copied before CloseConnection so they survive the call, then
           ' re-raised to the caller.
           Dim intErrNumber As Integer = Err.Number
           Dim strErrSource As String = Err.Source
           Dim strErrDescription As String = Err.Description
           mobjMyConnection.CloseConnection()
           Err.Raise(intErrNumber, strErrSource, strErrDescription)
           Exit Sub
           Resume

       End Sub
	''' <summary>
	''' Compares the same fifteen fields that ZoneDetailUndo and ZoneDetailCopy handle, without
	''' stopping early. A field added to dsZoneDetail must be added to all three methods, or its
	''' edits will go unnoticed, will not be undone, or will not be captured in the snapshot.
	''' </summary>
	Private Function ZoneDetailChanged() As Boolean
       Dim ReturnVal As Boolean = False

       With mobjZoneDetailCopy
           If .Active <> mobjZoneDetail.Active Then
               ReturnVal = True
           End If
           If .Audible() <> mobjZoneDetail.Audible() Then
               ReturnVal = True
           End If
           If .AutoDial <> mobjZoneDetail.AutoDial Then
               ReturnVal = True
           End If
           If .Description <> mobjZoneDetail.Description Then
               ReturnVal = True
           End If
           If .DisplayText <> mobjZoneDetail.DisplayText Then
               ReturnVal = True
           End If
           If .LocationID <> mobjZoneDetail.LocationID Then
               ReturnVal = True
           End If
           If .PostAlarmTime <> mobjZoneDetail.PostAlarmTime Then
               ReturnVal = True
           End If
           If .PreAlarmTime <> mobjZoneDetail.PreAlarmTime Then
               ReturnVal = True
           End If
           If .Priority <> mobjZoneDetail.Priority Then
               ReturnVal = True
           End If
           If .ReAlarmTime <> mobjZoneDetail.ReAlarmTime Then
               ReturnVal = True
           End If
           If .ReportAlarm() <> mobjZoneDetail.ReportAlarm() Then
               ReturnVal = True
           End If
           If .ReportRestoration <> mobjZoneDetail.ReportRestoration Then
               ReturnVal = True
           End If
           If .ZoneID <> mobjZoneDetail.ZoneID Then
               ReturnVal = True
           End If
           If .ZoneName <> mobjZoneDetail.ZoneName Then
               ReturnVal = True
           End If
           If .ZoneTypeID <> mobjZoneDetail.ZoneTypeID Then
               ReturnVal = True
           End If
       End With

       ZoneDetailChanged = ReturnVal

   End Function 

       ''' <summary>
       ''' Copies the snapshot values into the existing working object instead of replacing it, so a
       ''' caller still holding the object from Detail sees the restored values.
       ''' </summary>
       Private Sub ZoneDetailUndo()
       Dim objZD As dsZoneDetail

       objZD = mobjZoneDetail

       objZD.Active = mobjZoneDetailCopy.Active()
       objZD.Audible = mobjZoneDetailCopy.Audible()
       objZD.AutoDial = mobjZoneDetailCopy.AutoDial()
       objZD.Description = mobjZoneDetailCopy.Description()
       objZD.DisplayText = mobjZoneDetailCopy.DisplayText()
       objZD.LocationID = mobjZoneDetailCopy.LocationID()
       objZD.PostAlarmTime = mobjZoneDetailCopy.PostAlarmTime()
       objZD.PreAlarmTime = mobjZoneDetailCopy.PreAlarmTime()
       objZD.Priority = mobjZoneDetailCopy.Priority()
       objZD.ReAlarmTime = mobjZoneDetailCopy.ReAlarmTime()
       objZD.ReportAlarm = mobjZoneDetailCopy.ReportAlarm()
       objZD.ReportRestoration = mobjZoneDetailCopy.ReportRestoration()
       objZD.ZoneID = mobjZoneDetailCopy.ZoneID()
       objZD.ZoneName = mobjZoneDetailCopy.ZoneName()
       objZD.ZoneTypeID = mobjZoneDetailCopy.ZoneTypeID()

       objZD = Nothing

   End Sub 
   ''' <summary>
   ''' Replaces the snapshot with a new object holding the working detail's current values; it runs
   ''' after each load and after each detail save.
   ''' </summary>
   Private Sub ZoneDetailCopy()

       ' zonedetails table
       mobjZoneDetailCopy = New dsZoneDetail

       With mobjZoneDetailCopy
           .Active = mobjZoneDetail.Active
           .Audible = mobjZoneDetail.Audible
           .AutoDial = mobjZoneDetail.AutoDial
           .Description = mobjZoneDetail.Description
           .DisplayText = mobjZoneDetail.DisplayText
           .LocationID = mobjZoneDetail.LocationID
           .PostAlarmTime = mobjZoneDetail.PostAlarmTime
           .PreAlarmTime = mobjZoneDetail.PreAlarmTime
           .Priority = mobjZoneDetail.Priority
           .ReAlarmTime = mobjZoneDetail.ReAlarmTime
           .ReportAlarm = mobjZoneDetail.ReportAlarm
           .ReportRestoration = mobjZoneDetail.ReportRestoration
           .ZoneID = mobjZoneDetail.ZoneID
           .ZoneName = mobjZoneDetail.ZoneName
           .ZoneTypeID = mobjZoneDetail.ZoneTypeID
       End With

   End Sub 
   ''' <summary>
   ''' Reads the zone row through the get procedure and fills a new working detail, then takes a
   ''' snapshot. Only rows with a non-blank name are applied. DisplayText is set to the zone name
   ''' and AutoDial to False whatever the row holds. Null columns fall back to LocationID 1, the
   ''' three alarm times 5, Priority 1, ZoneTypeID 1 and the flags False. The method returns True in
   ''' every case that does not raise.
   ''' </summary>
   Private Function GetZoneDetail() As Boolean
       Dim cmdGetZoneDetail As ADODB.Command
       Dim rstZoneDetail As ADODB.Recordset

       mobjZoneDetail = New dsZoneDetail

       cmdGetZoneDetail = New ADODB.Command
       cmdGetZoneDetail.CommandText = "sp_Zone_get_ForZoneID"
       cmdGetZoneDetail.CommandType = adCmdStoredProc

       With mobjMyConnection
           .AddParamToCommand(cmdGetZoneDetail, "ZoneId", adInteger, adParamInput, 0, mvarZoneID)
           .AddParamToCommand(cmdGetZoneDetail, "RETURN_VALUE", adInteger, adParamOutput, 0, Nothing)
           rstZoneDetail = .GetRecordset(cmdGetZoneDetail, True)
       End With

       ' convert into zone detail object
       If Not rstZoneDetail Is Nothing Then
           With rstZoneDetail
               Do While Not .EOF
                   ' The trimmed name also goes to mvarZoneName, which SaveData later uses to
                   ' detect a rename.
                   If IsDBNull(.Fields("ZoneName").Value) Then
                       mvarZoneName = ""
                   Else
                       mvarZoneName = Trim(CStr(.Fields("ZoneName").Value))
                   End If
                   If mvarZoneName <> "" Then
                       mobjZoneDetail.ZoneName = mvarZoneName
                       mobjZoneDetail.DisplayText = mvarZoneName
                       If IsDBNull(.Fields("Active").Value) Then
                           mobjZoneDetail.Active = False
                       Else
                           mobjZoneDetail.Active = CBool(.Fields("Active").Value)
                       End If
                       If IsDBNull(.Fields("Audible").Value) Then
                           mobjZoneDetail.Audible = False
                       Else
                           mobjZoneDetail.Audible = CBool(.Fields("Audible").Value)
                       End If
                       mobjZoneDetail.AutoDial = False
                       If IsDBNull(.Fields("Description").Value) Then
                           mobjZoneDetail.Description = ""
                       Else
                           mobjZoneDetail.Description = Trim(CStr(.Fields("Description").Value))
                       End If
                       If IsDBNull(.Fields("LocationId").Value) Then
                           mobjZoneDetail.LocationID = 1
                       Else
                           mobjZoneDetail.LocationID = CInt(.Fields("LocationId").Value)
                       End If
                       If IsDBNull(.Fields("PostAlarmTime").Value) Then
                           mobjZoneDetail.PostAlarmTime = 5
                       Else
                           mobjZoneDetail.PostAlarmTime = CShort(.Fields("PostAlarmTime").Value)
                       End If
                       If IsDBNull(.Fields("PreAlarmTime").Value) Then
                           mobjZoneDetail.PreAlarmTime = 5
                       Else
                           mobjZoneDetail.PreAlarmTime = CShort(.Fields("PreAlarmTime").Value)
                       End If
                       If IsDBNull(.Fields("Priority").Value) Then
                           mobjZoneDetail.Priority = 1
                       Else
                           mobjZoneDetail.Priority = CShort(.Fields("Priority").Value)
                       End If
                       If IsDBNull(.Fields("ReAlarmTime").Value) Then
                           mobjZoneDetail.ReAlarmTime = 5
                       Else
                           mobjZoneDetail.ReAlarmTime = CShort(.Fields("ReAlarmTime").Value)
                       End If
                       If IsDBNull(.Fields("ReportAlarm").Value) Then
                           mobjZoneDetail.ReportAlarm = False
                       Else
                           mobjZoneDetail.ReportAlarm = CBool(.Fields("ReportAlarm").Value)
                       End If
                       If IsDBNull(.Fields("ReportRestoration").Value) Then
                           mobjZoneDetail.ReportRestoration = False
                       Else
                           mobjZoneDetail.ReportRestoration = CBool(.Fields("ReportRestoration").Value)
                       End If
                       mobjZoneDetail.ZoneID = mvarZoneID
                       If IsDBNull(.Fields("ZoneTypeId").Value) Then
                           mobjZoneDetail.ZoneTypeID = 1
                       Else
                           mobjZoneDetail.ZoneTypeID = CInt(.Fields("ZoneTypeId").Value)
                       End If
                   End If

                   ' move to next record
                   .MoveNext()
               Loop
           End With
       End If

       If Not rstZoneDetail Is Nothing Then
           rstZoneDetail.Close()
           rstZoneDetail = Nothing
       End If

       ' The snapshot is taken even when no row matched, so an empty detail compares as unchanged.
       ZoneDetailCopy()

       GetZoneDetail = True
   End Function 

       ''' <summary>
       ''' Expands camera assignments into dsZoneCameraData items. IP cameras are found by ID in the
       ''' system's IP camera list, with the computer name looked up by computer ID; other cameras
       ''' come from mobjActiveCameras by ID. Assignments whose camera no longer resolves are
       ''' dropped. For example, three assignments where one IP camera was removed give two items.
       ''' The result has no keys.
       ''' </summary>
       Private Function PopulateCamObject(ByRef objZoneCamsToUse As Collection) As Collection
           On Error GoTo Trap

           Dim objZoneCam As Collection
           Dim objCameraAssignment As dsCameraSpecial
           Dim objActiveCam As dsActiveCamera
           Dim objIPCam As dsIPCamera
           Dim objComp As dsComputer
           Dim ZoneCamData As dsZoneCameraData

           objZoneCam = New Collection

           For Each objCameraAssignment In objZoneCamsToUse
               ZoneCamData = New dsZoneCameraData
               ZoneCamData.CameraID = objCameraAssignment.CameraID
               ZoneCamData.CameraPortName = objCameraAssignment.CameraPortName
               ZoneCamData.IsIPCamera = objCameraAssignment.IsIPCamera
               If objCameraAssignment.IsIPCamera Then
                   objIPCam = mobjSystem.IPCameras.GetIPCameraByCameraID(objCameraAssignment.CameraID)
                   If Not objIPCam Is Nothing Then
                       ZoneCamData.Description = objIPCam.Description
                       ZoneCamData.CameraName = objIPCam.CameraName
                       ZoneCamData.PTZCamera = objIPCam.PTZCamera
                       ZoneCamData.CachedPreAlarmTime = objIPCam.CachePreAlarmTime
                       ZoneCamData.InputNumberZeroBased = objIPCam.InputNumOnVAU_ZeroBased
                       objComp = mobjSystem.Computers.GetByComputerID(objIPCam.ComputerID)
                       If Not objComp Is Nothing Then
                           ZoneCamData.ComputerName = objComp.ComputerName
                       End If
                       objIPCam = Nothing
                       objZoneCam.Add(ZoneCamData)
                   End If
               Else
                   objActiveCam = mobjActiveCameras(objCameraAssignment.CameraID)
                   If Not objActiveCam Is Nothing Then
                       ZoneCamData.Description = objActiveCam.Description
                       ZoneCamData.CameraName = objActiveCam.CameraName
                       ZoneCamData.PTZCamera = objActiveCam.PTZCamera
                       ZoneCamData.CachedPreAlarmTime = objActiveCam.Details.CachedPreAlarmTime
                       ZoneCamData.ComputerName = objActiveCam.ComputerName
                       ZoneCamData.InputNumberZeroBased = objActiveCam.InputNumOnVAU_ZeroBased
                       objActiveCam = Nothing
                       objZoneCam.Add(ZoneCamData)
                   End If
               End If
               ZoneCamData = Nothing
           Next

ObjectCleanup:
           PopulateCamObject = objZoneCam
           objZoneCam = Nothing
           Exit Function

Trap:
           ' Re-raised with this method's name appended to Source; Resume ObjectCleanup then
           ' returns whatever was built so far.
           Err.Raise(Err.Number, Err.Source & "->dsZone.PopulateCamObject", Err.Description)
           Resume ObjectCleanup

       End Function 

       ''' <summary>
       ''' Copies the user ID, password and server address from mobjSystem into the connection on
       ''' every call, so a changed login takes effect on the next database operation. It is False
       ''' only when the connection object is gone or the connection itself reports invalid details.
       ''' </summary>
       Private Function ConnectionInfoValid() As Boolean
           If mobjMyConnection Is Nothing Then
               ConnectionInfoValid = False
           Else
               With mobjMyConnection
                   .UserName = mobjSystem.UserID
                   .Password = mobjSystem.Password
                   .ServerIP = mobjSystem.TCPIPAddress
               End With
               ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid()
           End If

       End Function
	
	''' <summary>
	''' Creates the connection object; New calls this, so every instance starts with a connection
	''' and no other state.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		mobjMyConnection = New clsMyConnection
       End Sub
       Public Sub New()
           MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	''' <summary>
	''' Releases every reference this object holds. The digital config collection and the serial
	''' inputs get their own PrepareDestroy call first. The serial inputs object comes from the
	''' owner, so its PrepareDestroy affects the shared instance. Afterwards the object cannot be
	''' used, because nearly every member dereferences these fields.
	''' </summary>
	Friend Sub PrepareDestroy()
		If Not mobjEmailAccounts Is Nothing Then mobjEmailAccounts = Nothing
		If Not mobjSystem Is Nothing Then mobjSystem = Nothing
		If Not mobjZones Is Nothing Then mobjZones = Nothing
		If Not mobjZoneDetailCopy Is Nothing Then mobjZoneDetailCopy = Nothing
		If Not mobjSerialConfig Is Nothing Then mobjSerialConfig = Nothing
		If Not mobjDigitalConfig Is Nothing Then
			mobjDigitalConfig.PrepareDestroy()
			mobjDigitalConfig = Nothing
		End If
		If Not mobjSerialInputs Is Nothing Then 
			mobjSerialInputs.PrepareDestroy()
               mobjSerialInputs = Nothing
		End If
           If Not mobjDigitalInputPoints Is Nothing Then mobjDigitalInputPoints = Nothing
           If Not mobjActiveCameras Is Nothing Then mobjActiveCameras = Nothing
           If Not mobjZoneSchedules Is Nothing Then mobjZoneSchedules = Nothing
		If Not mobjVidLossCamsCopy Is Nothing Then mobjVidLossCamsCopy = Nothing
		If Not mobjZoneCamerasCopy Is Nothing Then mobjZoneCamerasCopy = Nothing
           If Not mobjVidMotionCamsCopy Is Nothing Then mobjVidMotionCamsCopy = Nothing

           If Not mobjZoneCameras Is Nothing Then mobjZoneCameras = Nothing
		If Not mobjVidLossCams Is Nothing Then mobjVidLossCams = Nothing
           If Not mobjVidMotionCams Is Nothing Then mobjVidMotionCams = Nothing
           If Not mobjZoneDetail Is Nothing Then mobjZoneDetail = Nothing
           If Not mobjMyConnection Is Nothing Then mobjMyConnection = Nothing
       End Sub
       ''' <summary>
       ''' Drops the same references as PrepareDestroy but without calling PrepareDestroy on the
       ''' nested collections.
       ''' </summary>
       Private Sub Class_Terminate_Renamed()
           If Not mobjEmailAccounts Is Nothing Then mobjEmailAccounts = Nothing
           If Not mobjSystem Is Nothing Then mobjSystem = Nothing
           If Not mobjZones Is Nothing Then mobjZones = Nothing
           If Not mobjZoneDetailCopy Is Nothing Then mobjZoneDetailCopy = Nothing
           If Not mobjSerialConfig Is Nothing Then mobjSerialConfig = Nothing
           If Not mobjDigitalConfig Is Nothing Then mobjDigitalConfig = Nothing
           If Not mobjSerialInputs Is Nothing Then mobjSerialInputs = Nothing
           If Not mobjDigitalInputPoints Is Nothing Then mobjDigitalInputPoints = Nothing
           If Not mobjActiveCameras Is Nothing Then mobjActiveCameras = Nothing
           If Not mobjZoneSchedules Is Nothing Then mobjZoneSchedules = Nothing

           If Not mobjVidLossCamsCopy Is Nothing Then mobjVidLossCamsCopy = Nothing
           If Not mobjZoneCamerasCopy Is Nothing Then mobjZoneCamerasCopy = Nothing
           If Not mobjVidMotionCamsCopy Is Nothing Then mobjVidMotionCamsCopy = Nothing

           If Not mobjZoneCameras Is Nothing Then mobjZoneCameras = Nothing
           If Not mobjVidLossCams Is Nothing Then mobjVidLossCams = Nothing
           If Not mobjVidMotionCams Is Nothing Then mobjVidMotionCams = Nothing
           If Not mobjZoneDetail Is Nothing Then mobjZoneDetail = Nothing
           If Not mobjMyConnection Is Nothing Then mobjMyConnection = Nothing
       End Sub
   End Class
