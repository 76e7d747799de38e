' Keeps the in-memory list of IP cameras for one system, loads it from the database through stored
' procedures, and writes adds, updates and deletes back the same way. GetData fills the camera
' types first, then the cameras with their IPIX geometry, then the IPIX presets and each
' computer's board inputs; GetIPCameraData can also run alone and rebuilds the whole list. Beside
' the list, one camera's detail (schedules, audio and input detail) is cached in mobjCameraData
' and reloaded whenever a call names a different camera ID. Camera saves and deletes set
' VAUNotificationRequired when a camera tied to a known computer address changed.
Option Strict Off
Option Explicit On


Imports ADODB
Imports DSU

''' <summary>
''' For Each over this class walks the dsIPCamera objects in mCol in the order they were added.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsIPCameras_NET.dsIPCameras")> Public Class dsIPCameras
    Implements IEnumerable
    ''' <summary>
    ''' Connection used for every stored procedure call; it is created in the constructor, and
    ''' ConnectionInfoValid refreshes its user name, password and server address from mobjMySystem
    ''' before each use.
    ''' </summary>
    Private mobjMyConnection As clsMyConnection
    ''' <summary>
    ''' Owning system, supplied through System_Renamed; it provides the database version, the
    ''' environment IP address, the computers, the PTZ tours and the audio servers, and it is handed
    ''' on to each camera and detail object built here.
    ''' </summary>
    Private mobjMySystem As dsSystem
    ''' <summary>
    ''' Defaults to True in the constructor; within this class only ConnectToVAUOnSave reads or
    ''' writes it.
    ''' </summary>
    Private mbConnectToVAU As Boolean
    ''' <summary>
    ''' Cache of a single camera's detail. ShouldIRequery replaces it whenever a call names another
    ''' camera ID, so unsaved schedule or detail edits held here are dropped when the caller moves
    ''' to a different camera.
    ''' </summary>
    Private mobjCameraData As dsCameraInputTop
    ''' <summary>
    ''' Rebuilt by GetIPIXPresetData on each GetData; IPIXPresets creates an empty one if it is read
    ''' first.
    ''' </summary>
    Private mobjIPIXPresets As dsIPIXPresets
    ''' <summary>
    ''' Created in GetData and given to every camera built by Add, GetNewIPCameraObject or
    ''' SaveNewIPCamera; it is Nothing until GetData runs.
    ''' </summary>
    Private mobjIPCameraTypes As dsIPCameraTypes

    ''' <summary>
    ''' Address set through SetVAUIPAddressForNotification; when it is non-empty,
    ''' NotifyVAUsToRefreshData uses only this address instead of every camera's address, and then
    ''' clears it.
    ''' </summary>
    Private msVAUIPAddress As String
    ''' <summary>
    ''' Backing flag for VAUNotificationRequired; the save and delete methods clear it at their
    ''' start and NotifyVAUCameraChanged sets it.
    ''' </summary>
    Private mbNotifyVAU As Boolean = False
    ''' <summary>
    ''' Read by callers after a save or delete to learn whether a camera change needs to reach a
    ''' VAU; only code in this assembly can set it.
    ''' </summary>
    Public Property VAUNotificationRequired() As Boolean
        Get
            VAUNotificationRequired = mbNotifyVAU
        End Get
        Friend Set(ByVal Value As Boolean)
            mbNotifyVAU = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other counters here it does not filter by computer, so cameras on every computer
    ''' are counted; an empty list gives 0.
    ''' </summary>
    Friend Function NumCamerasForCompressionType(ByVal CompressionTypeId As Integer) As Short
        'loops through all cameras counts number that are the passed in type
        On Error Resume Next

        NumCamerasForCompressionType = 0
        Dim cam As dsIPCamera
        For Each cam In Me.mCol
            If cam.CompressionTypeId = CompressionTypeId Then
                NumCamerasForCompressionType = NumCamerasForCompressionType + 1
            End If
        Next cam

    End Function

    ''' <summary>
    ''' The argument is ByRef but never written back; the value is only copied onto the connection,
    ''' and PopulateCameraDetail later passes the same mode on to each detail object.
    ''' </summary>
    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub

    Public Property ConnectToVAUOnSave() As Boolean
        Get
            ConnectToVAUOnSave = mbConnectToVAU
        End Get
        Set(ByVal Value As Boolean)
            mbConnectToVAU = Value
        End Set
    End Property

    ''' <summary>
    ''' Creates an empty preset collection on first read so callers such as SaveIPIXPreset never get
    ''' Nothing; GetIPIXPresetData later replaces it with the loaded one.
    ''' </summary>
    Public ReadOnly Property IPIXPresets() As dsIPIXPresets
        Get
            If mobjIPIXPresets Is Nothing Then
                mobjIPIXPresets = New dsIPIXPresets
            End If
            IPIXPresets = mobjIPIXPresets
        End Get
    End Property

    ''' <summary>
    ''' Default property keyed by camera ID, not by list position. It first loads that camera's
    ''' detail through ShouldIRequery, then returns its motion schedule, or Nothing when no detail
    ''' row was found.
    ''' </summary>
    Default Public ReadOnly Property MotionRecordSchedule(ByVal CameraID As Integer) As dsRecordSchedules
        Get
            ShouldIRequery(CameraID)

            If (Not mobjCameraData Is Nothing) Then
                MotionRecordSchedule = mobjCameraData.MotionSchedule
            Else
                MotionRecordSchedule = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as the motion schedule but for the continuous schedule; the result is set to
    ''' Nothing first so that a failed load returns Nothing.
    ''' </summary>
    Public ReadOnly Property ContinuousRecordSchedule(ByVal CameraID As Integer) As dsRecordSchedules
        Get
            ContinuousRecordSchedule = Nothing
            ShouldIRequery(CameraID)

            If (Not mobjCameraData Is Nothing) Then
                ContinuousRecordSchedule = mobjCameraData.ContinuousSchedule
            End If
        End Get
    End Property

    ''' <summary>
    ''' Cameras are added to mCol without keys, so only a 1-based position works here; for example
    ''' Item(1) is the first camera loaded.
    ''' </summary>
    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsIPCamera
        Get
            Item = CType(mCol.Item(vntIndexKey), dsIPCamera)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count()
        End Get
    End Property
    ''' <summary>
    ''' Hands out the collection's own enumerator, so For Each over this class yields dsIPCamera
    ''' objects in list order.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Dim objEnumRetval As System.Collections.IEnumerator
        objEnumRetval = mCol.GetEnumerator

        GetEnumerator = objEnumRetval
    End Function

    ''' <summary>
    ''' Must be set before any database method runs, because ConnectionInfoValid and every version
    ''' check dereference this system object.
    ''' </summary>
    Friend WriteOnly Property System_Renamed() As dsSystem
        Set(ByVal Value As dsSystem)
            mobjMySystem = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the shared connection object to other classes in the assembly, so their changes to
    ''' it affect this list's queries too.
    ''' </summary>
    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            ConnectionInfo = mobjMyConnection
        End Get
    End Property


    ''' <summary>
    ''' Returns the largest EventPortNumber over all cameras, or 0 when the list is empty or no port
    ''' is positive. Example: ports 5858, 5860 and 5862 give 5862. On an error the handler exits
    ''' with the largest value found so far.
    ''' </summary>
    Private Function GetMaxEventPortNumber() As Integer
        On Error GoTo Err_GetMaxEventPortNumber

        GetMaxEventPortNumber = 0
        Dim objIPCam As dsIPCamera

        If Not mCol Is Nothing Then

            For Each objIPCam In mCol
                If objIPCam.EventPortNumber > GetMaxEventPortNumber Then
                    GetMaxEventPortNumber = objIPCam.EventPortNumber
                End If
            Next objIPCam

        End If
Err_GetMaxEventPortNumber:
        objIPCam = Nothing
        Exit Function

    End Function

    ''' <summary>
    ''' True when a camera on the given computer uses that event port; both must match, so the same
    ''' port used on another computer gives False.
    ''' </summary>
    Public Function CameraExistsByEventPortNum(ByVal ComputerId As Integer, ByVal EventPortNumber As Integer) As Boolean
        Dim cam As dsIPCamera
        cam = GetIPCameraByEventPortNum(ComputerId, EventPortNumber)
        If cam Is Nothing Then
            CameraExistsByEventPortNum = False
        Else
            CameraExistsByEventPortNum = True
            cam = Nothing
        End If

    End Function

    ''' <summary>
    ''' The bExists flag is needed because a For Each variable keeps its last value after the loop,
    ''' so without it a search with no match would return the last camera instead of Nothing. The
    ''' first match in list order is returned.
    ''' </summary>
    Public Function GetIPCameraByEventPortNum(ByVal ComputerId As Integer, ByVal EventPortNumber As Integer) As dsIPCamera
        Dim objIPCamera As dsIPCamera = Nothing
        Dim objReturn As dsIPCamera = Nothing
        Dim bExists As Boolean = False

        For Each objIPCamera In mCol
            ' And evaluates both comparisons for each camera; a match needs the same port and the
            ' same computer ID.
            If objIPCamera.EventPortNumber = EventPortNumber And objIPCamera.ComputerID = ComputerId Then
                bExists = True
                Exit For
            End If

        Next objIPCamera

        If bExists Then
            objReturn = objIPCamera
        End If

        objIPCamera = Nothing
        GetIPCameraByEventPortNum = objReturn
    End Function


    ''' <summary>
    ''' Counts the cameras assigned to one computer, or 0 when it has none.
    ''' </summary>
    Public Function NumCamerasOnVAU(ByVal ComputerId As Integer) As Short
        Dim camCount As Short = 0
        Dim objIPCam As dsIPCamera
        For Each objIPCam In mCol
            If objIPCam.ComputerID = ComputerId Then
                camCount = camCount + 1
            End If
        Next objIPCam

        NumCamerasOnVAU = camCount
    End Function

    ''' <summary>
    ''' Counts cameras that are on the given computer and have the given IPTypeID; for example three
    ''' type 2 cameras on computer 5 give 3 for the arguments 5 and 2.
    ''' </summary>
    Public Function NumCamerasForType(ByVal ComputerId As Integer, ByVal TypeID As Integer) As Short
        Dim camCount As Short = 0
        Dim objIPCam As dsIPCamera
        For Each objIPCam In mCol
            If objIPCam.ComputerID = ComputerId Then
                If objIPCam.IPTypeID = TypeID Then
                    camCount = camCount + 1
                End If
            End If
        Next objIPCam

        NumCamerasForType = camCount

    End Function
    ''' <summary>
    ''' Counts cameras on that computer whose IPLiceseKey equals the key by plain string comparison.
    ''' </summary>
    Public Function NumberCamerasForLicenseKey(ByVal ComputerId As Integer, ByVal LicenseKey As String) As Short
        Dim camCount As Short = 0
        Dim objIPCam As dsIPCamera
        For Each objIPCam In mCol
            If objIPCam.ComputerID = ComputerId Then
                If objIPCam.IPLiceseKey = LicenseKey Then
                    camCount = camCount + 1
                End If
            End If
        Next objIPCam

        NumberCamerasForLicenseKey = camCount

    End Function
    ''' <summary>
    ''' Only the four listed license types are counted; any other value passed, such as
    ''' IPLicenseUnknown, matches no Case and the result is 0.
    ''' </summary>
    Public Function NumCamerasForLicenseType(ByVal ComputerId As Integer, ByVal IPCameraLicenseType As dsIPCameraType.enuIPLicenseTypes) As Short
        Dim camCount As Short = 0
        Dim objIPCam As dsIPCamera
        For Each objIPCam In mCol
            If objIPCam.ComputerID = ComputerId Then
                Select Case IPCameraLicenseType
                    Case dsIPCameraType.enuIPLicenseTypes.IPLicenseAxis
                        If objIPCam.IPLicenseType = dsIPCameraType.enuIPLicenseTypes.IPLicenseAxis Then
                            camCount = camCount + 1
                        End If
                    Case dsIPCameraType.enuIPLicenseTypes.IPLicenseIPIX
                        If objIPCam.IPLicenseType = dsIPCameraType.enuIPLicenseTypes.IPLicenseIPIX Then
                            camCount = camCount + 1
                        End If
                    Case dsIPCameraType.enuIPLicenseTypes.IPLicenseIQEye
                        If objIPCam.IPLicenseType = dsIPCameraType.enuIPLicenseTypes.IPLicenseIQEye Then
                            camCount = camCount + 1
                        End If
                    Case dsIPCameraType.enuIPLicenseTypes.IPLicenseOtherIPCams
                        If objIPCam.IPLicenseType = dsIPCameraType.enuIPLicenseTypes.IPLicenseOtherIPCams Then
                            camCount = camCount + 1
                        End If
                End Select
            End If
        Next objIPCam

        NumCamerasForLicenseType = camCount

    End Function


    ''' <summary>
    ''' Does not contact any device: it only sets VAUNotificationRequired, and the address argument
    ''' is not read. Any error is logged and raised again with this method added to the source.
    ''' </summary>
    Private Sub NotifyVAUCameraChanged(ByVal VAUIPAddress As String)
        On Error GoTo Err_NotifyVAUCameraChanged

        Me.VAUNotificationRequired = True
Exit_NotifyVAUCameraChanged:
        Exit Sub

Err_NotifyVAUCameraChanged:
        DebugMessage("NotifyVAUCameraChanged: ERROR In Sub")
        Err.Raise(Err.Number, Err.Source & "->dsIPCameras.NotifyVAUCameraChanged", Err.Description)
        Resume Exit_NotifyVAUCameraChanged

    End Sub


    ''' <summary>
    ''' Writes the preset to the database first and changes the in-memory preset only after that
    ''' call succeeds. Returns False when the camera ID is not in the list or when SaveIPIXPresetOk
    ''' returns False.
    ''' </summary>
    Public Function SaveIPIXPreset(ByVal CameraID As Integer, ByVal PresetNumber As Integer, ByVal Pan As Integer, ByVal Tilt As Integer, ByVal Zoom As Integer) As Boolean
        On Error GoTo Err_SaveIPIXPreset
        Dim SavedOk As Boolean
        Dim vauId As Integer = 0
        Dim objIPIXPreset As dsIPIXPreset

        SavedOk = False

        If IPCameraExistsCameraID(CameraID) Then
            ' The camera's computer ID is stored with a newly added preset.
            vauId = GetIPCameraByCameraID(CameraID).ComputerID
            If SaveIPIXPresetOk(CameraID, PresetNumber, Pan, Tilt, Zoom) Then
                ' Reading through IPIXPresets makes sure the collection exists, which is what lets
                ' the Add below use mobjIPIXPresets directly.
                objIPIXPreset = Me.IPIXPresets.GetPreset(CameraID, PresetNumber)
                If objIPIXPreset Is Nothing Then
                    Me.mobjIPIXPresets.Add(CameraID, PresetNumber, Pan, Tilt, Zoom, vauId)
                    SavedOk = True
                Else
                    ' An existing preset is updated in place; its computer ID is left unchanged.
                    With objIPIXPreset
                        .Pan = Pan
                        .Tilt = Tilt
                        .Zoom = Zoom

                    End With
                    objIPIXPreset = Nothing

                    SavedOk = True

                End If
            End If
        End If
        SaveIPIXPreset = SavedOk

Exit_SAveIPIXPreset:
        SaveIPIXPreset = SavedOk
        Exit Function

Err_SaveIPIXPreset:
        Err.Raise(Err.Number, Err.Source & "dsIPCameras.SaveIPIXPreset", Err.Description)
        Resume Exit_SAveIPIXPreset

    End Function

    ''' <summary>
    ''' Builds one call with the values separated by commas and the caller's environment IP address
    ''' quoted last; for example camera 7, preset 2, pan 10, tilt -5 and zoom 3 give
    ''' sp_SaveIPIXPreset 7, 2, 10, -5, 3 followed by the quoted address. Returns False without a
    ''' database call when the connection is not valid or the version check fails; a failed
    ''' execution is raised with the connection's error details.
    ''' </summary>
    Private Function SaveIPIXPresetOk(ByVal CameraID As Integer, ByVal PresetNumber As Integer, ByVal Pan As Integer, ByVal Tilt As Integer, ByVal Zoom As Integer) As Boolean
        Dim bRetVal As Boolean = False
        Dim objDBInfo As dsDatabaseInfo
        Dim sSQL As String

        If Me.ConnectionInfoValid Then
            objDBInfo = mobjMySystem.DatabaseInfo
            If objDBInfo.DatabaseVersionCheck("3.0.0.0") Then
                sSQL = "sp_SaveIPIXPreset "
                sSQL = sSQL & CameraID
                sSQL = sSQL & ", " & PresetNumber
                sSQL = sSQL & ", " & Pan
                sSQL = sSQL & ", " & Tilt
                sSQL = sSQL & ", " & Zoom
                sSQL = sSQL & ", '" & mobjMySystem.Environment.IPAddress & "'"


                If mobjMyConnection.ExecSQLFull(sSQL, False) = True Then
                    bRetVal = True
                Else
                    Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource, mobjMyConnection.ErrorDescription)
                End If
            End If
        End If

Exit_SAveIPIXPresetOk:
        SaveIPIXPresetOk = bRetVal
        Exit Function

Err_SAveIPIXPresetOk:
        Err.Raise(Err.Number, Err.Source & "dsIPCameras.SAveIPIXPresetOk", Err.Description)
        Resume Exit_SAveIPIXPresetOk

    End Function

    ''' <summary>
    ''' Saves only when the cached detail belongs to CameraID; if another camera or none is cached,
    ''' it returns without saving anything, the PTZ tour included.
    ''' </summary>
    Public Sub SaveCameraDetail(ByVal CameraID As Integer)

        On Error GoTo Err_Handler
        Dim vauConnectionErr As Boolean = False

        ' Cleared first so the flag reflects only this save.
        Me.VAUNotificationRequired = False
        If Not mobjCameraData Is Nothing Then
            If mobjCameraData.CameraID = CameraID Then

                ' Schedules are saved before the detail, and each only when it is marked changed.
                If mobjCameraData.ContinuousSchedule.Changed Then
                    mobjCameraData.SaveContinuousSchedule(False)
                End If

                If mobjCameraData.MotionSchedule.Changed Then
                    mobjCameraData.SaveMotionSchedule(False)
                End If

                If mobjCameraData.DetailChanged Then
                    mobjCameraData.SaveDetail(False)
                    ' Set once SaveDetail has returned, so an error from here on is reported with
                    ' the VAU communication message instead of its own description.
                    vauConnectionErr = True

                    NotifyVAUCameraChanged(mobjCameraData.TCPIPAddress)
                Else
                    ' When the detail is unchanged, any schedule saves above still stand and
                    ' control goes straight to the PTZ tour step.
                    GoTo PTZTour
                End If
            Else
                GoTo Exit_SaveCameraDetail
            End If

        Else
            GoTo Exit_SaveCameraDetail
        End If

' Reached by falling through after a detail save; clears the flag so errors in the tour step keep
' their own description.
CallExitHandler:
        vauConnectionErr = False
PTZTour:
        ' The tour is saved through the system-wide tour list and the camera is then told its
        ' detail was saved; this step also runs when the detail was unchanged.
        Dim iPCam As dsIPCamera
        iPCam = GetIPCameraByCameraID(CameraID)
        If Not iPCam Is Nothing Then
            Dim ptzt As dsPTZTour = iPCam.PTZTour()
            If Not ptzt Is Nothing Then
                If ptzt.Changed Then
                    mobjMySystem.PTZToursAll().SaveData()

                End If
                ptzt = Nothing
            End If
            iPCam.IPCameraDetailSaved()
            iPCam = Nothing

        End If

Exit_SaveCameraDetail:

        Exit Sub
' Errors raised after the detail save get the VAU message; other errors, such as those from the
' schedule or detail saves, keep their original description. Either way the error is raised to the
' caller.
Err_Handler:
        If vauConnectionErr Then
            'did not save to the VAU
            Err.Raise(Err.Number, Err.Source & "->dsIPCameras.SaveCameraDetail", "Unable to communicate with the VAU." & vbCrLf & vbCrLf & "The IP camera changes will take effect when the VideoServer service is re-started.")

            Resume CallExitHandler

        Else

            Err.Raise(Err.Number, Err.Source & "->dsIPCameras.SaveCameraDetail", Err.Description)
        End If

    End Sub

    ''' <summary>
    ''' Loads the camera's detail if a different camera is cached, then asks the cached detail to
    ''' undo its changes.
    ''' </summary>
    Public Sub UndoCameraDetailChanges(ByVal CameraID As Integer)
        ShouldIRequery(CameraID)
        If Not mobjCameraData Is Nothing Then

            mobjCameraData.UndoChanges()
        End If

    End Sub

    ''' <summary>
    ''' The entry is added only to the cached detail and reaches the database when SaveCameraDetail
    ''' runs for the same camera; loading a different camera in between drops it. An empty string is
    ''' passed as the entry's last argument.
    ''' </summary>
    Public Sub AddContinuousStorageSchedule(ByVal CameraID As Integer, ByVal StartOfWeek As Short, ByVal EndOfWeek As Short, ByVal Rule As Short)
        ShouldIRequery(CameraID)
        If Not mobjCameraData Is Nothing Then
            mobjCameraData.ContinuousSchedule.Add(StartOfWeek, EndOfWeek, Rule, "")
        End If

    End Sub

    ''' <summary>
    ''' Same as the continuous version, but the entry goes to the cached motion schedule.
    ''' </summary>
    Public Sub AddMotionStorageSchedule(ByVal CameraID As Integer, ByVal StartOfWeek As Short, ByVal EndOfWeek As Short, ByVal Rule As Short)
        ShouldIRequery(CameraID)
        If Not mobjCameraData Is Nothing Then
            mobjCameraData.MotionSchedule.Add(StartOfWeek, EndOfWeek, Rule, "")
        End If
    End Sub

    ''' <summary>
    ''' Resets the cached continuous schedule; like the other edits, it is written only by
    ''' SaveCameraDetail.
    ''' </summary>
    Public Sub ContinuousRecordScheduleReset(ByVal CameraID As Integer)
        ShouldIRequery(CameraID)
        If Not mobjCameraData Is Nothing Then
            mobjCameraData.ResetContinuousSchedule()
        End If
    End Sub

    Public Sub MotionRecordScheduleReset(ByVal CameraID As Integer)
        ShouldIRequery(CameraID)
        If Not mobjCameraData Is Nothing Then
            mobjCameraData.ResetMotionSchedule()
        End If
    End Sub

    ''' <summary>
    ''' Returns False when no detail is loaded or the camera is not in the list; otherwise the
    ''' comparison uses the camera's zero-based input number on its VAU.
    ''' </summary>
    Public Function AudioAssociationChanged(ByVal CameraID As Integer, ByVal SelectedServerIP As String, ByVal SelectedAudioChannel As Short) As Boolean
        Dim bChanged As Boolean = False

        ShouldIRequery(CameraID)
        If Not mobjCameraData Is Nothing Then
            If IPCameraExistsCameraID(CameraID) Then
                bChanged = mobjCameraData.AudioAssociationChanged(SelectedServerIP, SelectedAudioChannel, GetIPCameraByCameraID(CameraID).InputNumOnVAU_ZeroBased)
            End If
        End If

        AudioAssociationChanged = bChanged


    End Function

    ''' <summary>
    ''' Returns Nothing unless both the detail cache and the list hold the camera; the channels are
    ''' looked up by the camera's zero-based VAU input number.
    ''' </summary>
    Public Function GetAssociatedAudioChannels(ByVal CameraID As Integer) As solleVan.dsAudioChannelInGroup
        Dim objIPCamera As dsIPCamera

        GetAssociatedAudioChannels = Nothing

        ShouldIRequery(CameraID)
        If Not mobjCameraData Is Nothing Then
            objIPCamera = GetIPCameraByCameraID(CameraID)


            If Not objIPCamera Is Nothing Then
                GetAssociatedAudioChannels = mobjCameraData.GetAssociatedAudioChannels(objIPCamera.InputNumOnVAU_ZeroBased)
                objIPCamera = Nothing
            End If
        End If

    End Function

    ''' <summary>
    ''' Delegates to the system's audio server list, so System_Renamed must already be set.
    ''' </summary>
    Public Function AudioChannelServerConnected() As Boolean
        'returns false of any audio servers are disconnected
        AudioChannelServerConnected = mobjMySystem.GetAllAudioServers().AllAudioServersProcessed()

    End Function

    ''' <summary>
    ''' Reports pending edits for one camera: detail, either schedule, or PTZ tour. The tour is
    ''' checked only when nothing else changed. If no detail could be loaded for the camera, the
    ''' result is False.
    ''' </summary>
    Public Function CameraDetailsChanged(ByVal CameraID As Integer) As Boolean
        Dim bChanged As Boolean = False


        ShouldIRequery(CameraID)

        If Not mobjCameraData Is Nothing Then

            bChanged = mobjCameraData.DetailChanged()

            If mobjCameraData.MotionSchedule.Changed Then
                bChanged = True
            End If
            If mobjCameraData.ContinuousSchedule.Changed Then
                bChanged = True
            End If

            If Not bChanged Then
                Dim cam As dsIPCamera
                Dim tour As dsPTZTour

                cam = Me.GetIPCameraByCameraID(CameraID)
                If Not cam Is Nothing Then
                    tour = cam.PTZTour
                    If Not tour Is Nothing Then
                        bChanged = tour.Changed
                        tour = Nothing
                    End If
                    cam = Nothing
                End If

            End If

            CameraDetailsChanged = bChanged

        End If

    End Function
    ''' <summary>
    ''' The cache is keyed only by camera ID: a load happens when nothing is cached or the cached ID
    ''' differs. If a load finds no usable row, the cache stays Nothing and the next call with the
    ''' same ID queries again.
    ''' </summary>
    Private Sub ShouldIRequery(ByVal CameraID As Integer)
        Dim bRequery As Boolean

        bRequery = False
        If mobjCameraData Is Nothing Then
            bRequery = True
        Else
            If mobjCameraData.CameraID <> CameraID Then
                bRequery = True
            End If
        End If

        If bRequery Then
            Me.PopulateCameraDetail(CameraID)
        End If

    End Sub
    ''' <summary>
    ''' Returns the input detail part of the cached camera, or Nothing when no detail row exists for
    ''' it.
    ''' </summary>
    Public Function GetCameraDetail(ByVal CameraID As Integer) As dsCameraInput
        GetCameraDetail = Nothing
        ShouldIRequery(CameraID)

        If Not mobjCameraData Is Nothing Then
            GetCameraDetail = mobjCameraData.InputDetail
        End If

    End Function

    ''' <summary>
    ''' Clears the cache before querying so that a failed or empty load leaves Nothing rather than
    ''' the previous camera's data. Each row with a non-empty CameraName builds a new detail object,
    ''' and if several rows qualify the last one is kept. GetDetail is then called once on the
    ''' result to fill in the rest.
    ''' </summary>
    Private Sub PopulateCameraDetail(ByVal CameraID As Integer)

        '---------------------------------------------------------------------------------
        'PopulateCameraDetail
        'VB VideoControl
        Dim strCameraRecordSource As String

        Dim datRow As DataRow
        Dim strCameraName As String


        mobjCameraData = Nothing


        If Me.ConnectionInfoValid Then
            Dim objDBInfo As dsDatabaseInfo
            objDBInfo = mobjMySystem.DatabaseInfo

            If objDBInfo.DatabaseVersionCheck("3.0.0.0") Then

                strCameraRecordSource = "sp_GetCameraSummaryForCamera " & CameraID

                Using datRecordSet As DataSet = mobjMyConnection.GetDataSetFromSQL(strCameraRecordSource, False)
                    If datRecordSet.Tables.Count > 0 Then
                        For Each datRow In datRecordSet.Tables(0).Rows()
                            ' A null or empty name means the row is skipped and no detail object
                            ' is built from it.
                            If IsDBNull(datRow("CameraName")) Then
                                strCameraName = ""
                            Else
                                strCameraName = datRow("CameraName").ToString
                            End If

                            If strCameraName <> "" Then
                                mobjCameraData = New dsCameraInputTop
                                With mobjCameraData
                                    ' The connection mode and credentials are copied onto the
                                    ' detail object so its own queries use the same server and
                                    ' account.
                                    .SetConnectionTrusted(mobjMyConnection.UseTrustedConnection)

                                    .CameraID = CameraID
                                    .System_Renamed = mobjMySystem
                                    .CameraPortName = strCameraName
                                    ' A null Active reads as inactive and a null Disabled reads as
                                    ' disabled, so missing values leave the camera off.
                                    If IsDBNull(datRow("Active")) Then
                                        .Active = False
                                    Else
                                        .Active = Convert.ToBoolean(datRow("Active"))
                                    End If

                                    If IsDBNull(datRow("Disabled")) Then
                                        .Disabled = True
                                    Else
                                        .Disabled = Convert.ToBoolean(datRow("Disabled"))
                                    End If
                                    ' These three columns are converted without a null check, so
                                    ' they must hold numeric values for the load to succeed.
                                    .VideoInputDeviceID = Convert.ToInt16(datRow("VideoDeviceInputId"))
                                    .VideoInputNumber = Convert.ToInt16(datRow("VideoInputNumber"))
                                    .VideoInputDeviceNumber = Convert.ToInt16(datRow("VideoInputDeviceNumber"))
                                    .SetConnection(mobjMyConnection.UserName, mobjMyConnection.Password, mobjMyConnection.ServerIP)
                                End With
                            End If
                        Next
                    End If
                End Using
            End If
        End If

' Reached by normal flow; the detail fetch runs only when some row produced an object.
Exit_GetCameraDetail:
        If mobjCameraData IsNot Nothing Then
            mobjCameraData.GetDetail()
        End If
        Exit Sub


        Err.Raise(Err.Number, Err.Source & "dsIPCamears.PopulateCameraDetail", Err.Description)
        Resume Exit_GetCameraDetail

    End Sub


    ''' <summary>
    ''' Returns Nothing until GetData has run.
    ''' </summary>
    Public Function IPCameraTypes() As dsIPCameraTypes
        IPCameraTypes = mobjIPCameraTypes
    End Function

    ''' <summary>
    ''' Moves the first camera found on the original device ID and input number to a new board and
    ''' input. The new device ID is taken from the camera's computer device whose number equals
    ''' NewBoardNumber; if that computer has no such device, or no camera matches, nothing changes.
    ''' </summary>
    Public Sub ChangeBoardInput(ByVal OriginalVideoInputDeviceID As Integer, ByVal OriginalInputNumber As Short, ByVal NewBoardNumber As Short, ByVal NewInputNumber As Short)
        Dim objCamera As dsIPCamera = Nothing
        Dim bDeviceIDExists As Boolean = False
        Dim objComputer As dsComputer
        Dim objInputDevices As dsVideoInputDevice
        For Each objCamera In mCol
            ' AndAlso compares the input number only when the device ID already matches.
            If objCamera.VideoInputDeviceID = OriginalVideoInputDeviceID AndAlso objCamera.InputNumber = OriginalInputNumber Then
                bDeviceIDExists = True
                Exit For
            End If
        Next objCamera
        If bDeviceIDExists Then
            objComputer = mobjMySystem.Computers.GetByComputerID(objCamera.ComputerID)
            If Not objComputer Is Nothing Then

                For Each objInputDevices In objComputer.VideoInputDevices
                    If objInputDevices.VideoInputDeviceNumber = NewBoardNumber Then
                        objCamera.SetBoardInput(objInputDevices.VideoInputDeviceID, NewBoardNumber, NewInputNumber)
                        Exit For
                    End If
                Next objInputDevices
                objInputDevices = Nothing
                objComputer = Nothing
            End If
        End If
        objCamera = Nothing

    End Sub

    ''' <summary>
    ''' Stops at the first camera on the computer; an empty list gives False.
    ''' </summary>
    Public Function ComputerHasIPCameras(ByVal ComputerId As Integer) As Boolean
        Dim bIPPRoperty As Boolean = False

        Dim objIPCamera As dsIPCamera
        For Each objIPCamera In mCol
            If objIPCamera.ComputerID = ComputerId Then
                bIPPRoperty = True
                Exit For

            End If

        Next objIPCamera
        objIPCamera = Nothing
        ComputerHasIPCameras = bIPPRoperty

    End Function

    Public Function IPCameraExistsCameraID(ByVal CameraID As Integer) As Boolean
        Dim objIPCamera As dsIPCamera

        objIPCamera = GetIPCameraByCameraID(CameraID)
        If objIPCamera Is Nothing Then
            IPCameraExistsCameraID = False
        Else
            objIPCamera = Nothing
            IPCameraExistsCameraID = True
        End If
    End Function

    ''' <summary>
    ''' Returns the first camera with the given name, or Nothing; names are not trimmed before
    ''' comparing here, although SaveObject trims them when writing.
    ''' </summary>
    Public Function GetIPCameraByCameraName(ByVal CameraName As String) As dsIPCamera
        Dim objIPCamera As dsIPCamera = Nothing
        Dim objReturn As dsIPCamera = Nothing
        Dim bExists As Boolean = False

        For Each objIPCamera In mCol
            If objIPCamera.CameraName = CameraName Then
                bExists = True
                Exit For
            End If

        Next objIPCamera

        If bExists Then
            objReturn = objIPCamera
        End If

        objIPCamera = Nothing
        GetIPCameraByCameraName = objReturn
    End Function


    ''' <summary>
    ''' True exactly when GetIPCameraByCameraName finds a camera with that name.
    ''' </summary>
    Public Function CameraNameExists(ByVal CameraName As String) As Boolean
        Dim objIPCamera As dsIPCamera

        objIPCamera = GetIPCameraByCameraName(CameraName)
        If objIPCamera Is Nothing Then
            CameraNameExists = False
        Else
            objIPCamera = Nothing
            CameraNameExists = True
        End If
    End Function
    ''' <summary>
    ''' Linear search by camera ID; the flag keeps a failed search from returning the last camera
    ''' visited. Many methods in this class call it, so its cost grows with the list.
    ''' </summary>
    Public Function GetIPCameraByCameraID(ByVal CameraID As Integer) As dsIPCamera
        Dim objIPCamera As dsIPCamera = Nothing
        Dim objReturn As dsIPCamera = Nothing
        Dim bExists As Boolean = False

        For Each objIPCamera In mCol
            If objIPCamera.CameraID = CameraID Then
                bExists = True
                Exit For
            End If

        Next objIPCamera

        If bExists Then
            objReturn = objIPCamera
        End If

        objIPCamera = Nothing
        GetIPCameraByCameraID = objReturn
    End Function

    ''' <summary>
    ''' True when a camera on that computer already occupies the board and input;
    ''' GetNewIPCameraObject relies on it while looking for a free slot.
    ''' </summary>
    Public Function IPCameraExitsVAUBoardInput(ByVal ComputerId As Integer, ByVal BoardNumber As Short, ByVal InputNumber As Short) As Boolean
        Dim objIPCam As dsIPCamera

        objIPCam = GetIPCamerabyVAUBoardInput(ComputerId, BoardNumber, InputNumber)
        If objIPCam Is Nothing Then
            IPCameraExitsVAUBoardInput = False
        Else
            objIPCam = Nothing
            IPCameraExitsVAUBoardInput = True
        End If
    End Function

    ''' <summary>
    ''' All three values must match, and AndAlso stops at the first one that differs.
    ''' </summary>
    Public Function GetIPCamerabyVAUBoardInput(ByVal ComputerId As Integer, ByVal BoardNumber As Short, ByVal InputNumber As Short) As dsIPCamera
        Dim objIPCamera As dsIPCamera = Nothing
        Dim objReturn As dsIPCamera = Nothing
        Dim bExists As Boolean = False

        For Each objIPCamera In mCol
            If objIPCamera.ComputerID = ComputerId AndAlso objIPCamera.BoardNumber = BoardNumber AndAlso objIPCamera.InputNumber = InputNumber Then
                bExists = True
                Exit For
            End If

        Next objIPCamera

        If bExists Then
            objReturn = objIPCamera
        End If

        objIPCamera = Nothing
        GetIPCamerabyVAUBoardInput = objReturn

    End Function

    Public Function IPCameraExistsVAUVidID(ByVal ComputerId As Integer, ByVal VideoInputDeviceID As Integer, ByVal InputNumber As Short) As Boolean
        Dim objIPCam As dsIPCamera

        objIPCam = GetIPCameraByVAUVidID(ComputerId, VideoInputDeviceID, InputNumber)
        If objIPCam Is Nothing Then
            IPCameraExistsVAUVidID = False
        Else
            objIPCam = Nothing
            IPCameraExistsVAUVidID = True
        End If
    End Function

    ''' <summary>
    ''' Works like the board lookup but matches on the video input device ID instead of the board
    ''' number.
    ''' </summary>
    Public Function GetIPCameraByVAUVidID(ByVal ComputerId As Integer, ByVal VideoInputDeviceID As Integer, ByVal InputNumber As Short) As dsIPCamera
        Dim objIPCamera As dsIPCamera = Nothing
        Dim objReturn As dsIPCamera = Nothing
        Dim bExists As Boolean = False

        For Each objIPCamera In mCol
            If objIPCamera.ComputerID = ComputerId And objIPCamera.VideoInputDeviceID = VideoInputDeviceID And objIPCamera.InputNumber = InputNumber Then
                bExists = True
                Exit For
            End If

        Next objIPCamera

        If bExists Then
            objReturn = objIPCamera
        End If

        objIPCamera = Nothing
        GetIPCameraByVAUVidID = objReturn

    End Function

    ''' <summary>
    ''' Deletes the camera's PTZ tour first, then the database row, and only after the database call
    ''' succeeds removes the camera from the list. Returns False without any database call when the
    ''' list is empty or the connection or version check fails. The result is True after a
    ''' successful database delete even if the camera was not found in the list.
    ''' </summary>
    Public Function DeleteIPCamera(ByVal CameraID As Integer) As Boolean
        'DeleteIPCamera
        'VB VideoControl

        Dim strVALUES As String
        Dim bOK As Boolean
        Dim i As Integer
        Dim objIPCamera As dsIPCamera
        Dim sVAUIPAddress As String = ""
        Dim ptzTourId As Integer


        On Error GoTo Err_DeleteIPCamera
        bOK = False
        VAUNotificationRequired = False

        If Me.ConnectionInfoValid Then
            Dim objDBInfo As dsDatabaseInfo

            objDBInfo = mobjMySystem.DatabaseInfo
            ' With an empty list nothing is deleted, whatever the database holds.
            If (objDBInfo.DatabaseVersionCheck("3.0.0.0")) And (mCol.Count() > 0) Then

                objIPCamera = GetIPCameraByCameraID(CameraID)
                If Not objIPCamera Is Nothing Then
                    ' The tour ID is read before the camera leaves the list, since afterwards the
                    ' camera and its tour are no longer reachable from here.
                    If objIPCamera.CameraHasPTZTour() Then
                        ptzTourId = objIPCamera.PTZTour.PTZTourId
                        objIPCamera = Nothing
                        mobjMySystem.PTZToursAll().DeletePTZTourEx(ptzTourId)
                    End If
                End If


                strVALUES = "sp_DeleteIPCamera " & CameraID

                strVALUES = strVALUES & ", '" & mobjMySystem.Environment.IPAddress & "'"

                If mobjMyConnection.ExecSQLFull(strVALUES, False) = True Then

                    ' Collection positions start at 1. Removing by position and leaving the loop
                    ' at once avoids walking positions that shifted after the removal.
                    For i = 1 To mCol.Count()

                        objIPCamera = mCol(i)
                        If objIPCamera.CameraID = CameraID Then
                            ' Errors are ignored only for the address lookup: a missing computer
                            ' leaves the address empty and the delete goes on, but then the
                            ' notification flag is not set.
                            On Error Resume Next
                            sVAUIPAddress = mobjMySystem.Computers.GetByComputerID(objIPCamera.ComputerID).TCPIPAddress

                            On Error GoTo Err_DeleteIPCamera
                            ' The camera releases its own references before it is removed from the
                            ' list.
                            objIPCamera.PrepareDestroy()
                            Me.Remove(i)
                            objIPCamera = Nothing
                            Exit For
                        End If


                    Next i
                    bOK = True

                End If
            End If
        End If

Exit_DeleteIPCamera:
        ' The flag is set only when the delete succeeded and an address was found.
        If bOK And (sVAUIPAddress <> "") Then
            On Error GoTo Err_NotifyVAUs
            NotifyVAUCameraChanged(sVAUIPAddress)
        End If
Exit_NotifyVausFromDelete:
        DeleteIPCamera = bOK
        Exit Function


Err_DeleteIPCamera:
        Err.Raise(Err.Number, Err.Source & "->dsIPCameras.DeleteIPCamera", Err.Description)
        Resume Exit_DeleteIPCamera

' Errors from the notification step are raised with the VAU communication message.
Err_NotifyVAUs:
        Err.Raise(Err.Number, Err.Source & "->dsIPCameras.DeleteIPCamera", "Unable to communicate with the VAU." & vbCrLf & vbCrLf & "The IP camera changes will take effect when the VideoServer service is re-started.")
        Resume Exit_NotifyVausFromDelete
    End Function
    ''' <summary>
    ''' Stores a single address that the next ResetCameraDetailsObject call uses instead of every
    ''' camera's address.
    ''' </summary>
    Friend Sub SetVAUIPAddressForNotification(ByVal IPAddr As String)
        msVAUIPAddress = IPAddr

    End Sub
    ''' <summary>
    ''' Drops the cached detail, sets the notification flag for the stored address or for every
    ''' camera's address, and then clears the stored address.
    ''' </summary>
    Friend Sub ResetCameraDetailsObject()
        mobjCameraData = Nothing
        NotifyVAUsToRefreshData()
        msVAUIPAddress = ""

    End Sub

    ''' <summary>
    ''' Collects each distinct VAUIPAddress from the list, or only the stored address when one is
    ''' set, and calls NotifyVAUCameraChanged once for each. Example: cameras with addresses A, B
    ''' and A give the list A, B and two calls. With an empty list and no stored address nothing is
    ''' called and the flag is left as it was.
    ''' </summary>
    Private Sub NotifyVAUsToRefreshData()
        On Error GoTo Err_NotifyVausToRefreshData
        Dim objIPCam As dsIPCamera
        Dim sIpAddrsArray As Collection
        Dim iPos As Short
        Dim brv As Boolean
        ' Records the current step so the error log can show where a failure happened.
        Dim sLocal As String = "Starting"


        sIpAddrsArray = New Collection()

        If msVAUIPAddress = "" Then
            For Each objIPCam In mCol
                brv = True
                sLocal = "Processing camera"
                If sIpAddrsArray.Count > 0 Then
                    sLocal = "Checking for duplicate IP address"
                    ' Linear check against the addresses already collected; this Collection is
                    ' also 1-based.
                    For iPos = 1 To sIpAddrsArray.Count()
                        sLocal = "Checking for duplicate IP address " & iPos & " of " & sIpAddrsArray.Count()
                        If sIpAddrsArray(iPos) = objIPCam.VAUIPAddress Then
                            brv = False
                            Exit For
                        End If
                    Next iPos

                End If

                If brv Then
                    sLocal = "Adding IP address"
                    sIpAddrsArray.Add(objIPCam.VAUIPAddress)
                Else
                    sLocal = "IP Address NOT added"
                End If

            Next objIPCam
            objIPCam = Nothing
        Else
            sIpAddrsArray.Add(msVAUIPAddress)
        End If
        ' Cleared before notifying so that a stored address is used for one call only.
        msVAUIPAddress = ""
        sLocal = "Done processing all cameras"

        If sIpAddrsArray.Count > 0 Then
            sLocal = "Notifying VAUs # to Notify=" & sIpAddrsArray.Count()
            For iPos = 1 To sIpAddrsArray.Count()
                sLocal = "Notifying " & iPos & " of " & sIpAddrsArray.Count()
                NotifyVAUCameraChanged(sIpAddrsArray(iPos))
            Next iPos
            sLocal = "Done notifying VAUs"
        End If
        sIpAddrsArray = Nothing
        sLocal = "done."
        Exit Sub

' Errors are logged with the last recorded step and then skipped with Resume Next, so one failing
' camera or call does not stop the rest.
Err_NotifyVausToRefreshData:

        DebugMessage("**NotifyVAUsToRefreshData ERROR sLocal=" & sLocal & ", ERR=" & Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Saves an existing camera's changes through SaveObject, then reloads its computer's board
    ''' input data, drops the cached detail and sets the notification flag when the computer's
    ''' address is known. Returns False when the camera is not in the list or SaveObject returns 0.
    ''' A camera with no base changes still counts as saved, because SaveObject then returns its
    ''' current ID.
    ''' </summary>
    Public Function SaveIPCamera(ByVal CameraID As Integer) As Boolean


        Dim lCameraID As Integer
        Dim bOK As Boolean
        Dim objIPCamera As dsIPCamera
        Dim bSavedToVAU As Boolean

        Dim objComputer As dsComputer


        Dim sVAUIPAddress As String = ""

        On Error GoTo Err_SaveIPCamera

        bOK = False
        bSavedToVAU = False
        objIPCamera = GetIPCameraByCameraID(CameraID)
        VAUNotificationRequired = False

        If Not objIPCamera Is Nothing Then

            lCameraID = SaveObject(objIPCamera, False)
            If lCameraID > 0 Then

                ' The ID returned by the database replaces the camera's ID before MakeCopy runs.
                objIPCamera.CameraID = lCameraID
                objIPCamera.MakeCopy()
                bSavedToVAU = True

                'refresh the video devices collection
                If mobjMySystem.Computers.ComputerExistsID(objIPCamera.ComputerID) Then
                    ' The computer's board input data is read again after the save, so it is
                    ' current for the changed camera.
                    objComputer = mobjMySystem.Computers.GetByComputerID(objIPCamera.ComputerID)
                    objComputer.GetBoardInputData()

                    sVAUIPAddress = objComputer.TCPIPAddress
                    objComputer = Nothing
                End If
            End If

            ' The cached detail is released after each save attempt for a listed camera, so the
            ' next detail access reads from the database again.
            If Not mobjCameraData Is Nothing Then
                mobjCameraData.PrepareDestroy()
                mobjCameraData = Nothing
            End If

        End If

Exit_SaveIipCamera:
        objIPCamera = Nothing

        ' bOK marks that the save itself succeeded, so a failure inside the notification step is
        ' reported with the VAU message.
        If bSavedToVAU And (sVAUIPAddress <> "") Then
            'modification saved to the VAU, notify VAUs
            bOK = True
            NotifyVAUCameraChanged(sVAUIPAddress)
        End If

Exit_NotifyVausFromSIpCamera:
        ' Returns whether the database save succeeded, not whether a notification flag was set.
        SaveIPCamera = bSavedToVAU
        Exit Function


' Without bOK the original error is raised to the caller with this method added to the source.
Err_SaveIPCamera:
        If bOK Then

            'did not save to the VAU
            Err.Raise(Err.Number, Err.Source & "->dsIPCameras.SaveIPCamera", "Unable to communicate with the VAU." & vbCrLf & vbCrLf & "The IP camera changes will take effect when the VideoServer service is re-started.")

            Resume Exit_NotifyVausFromSIpCamera

        Else

            Err.Raise(Err.Number, Err.Source & "->dsIPCameras.SaveIPCamera", Err.Description)
        End If

        Resume Exit_SaveIipCamera

    End Function
    ''' <summary>
    ''' Inserts a new camera through SaveObject and adds it to the list only when a positive new ID
    ''' comes back. A camera that fails IsValid is neither saved nor added, and the result is False.
    ''' The object added to the list is the caller's own instance, so later edits through the
    ''' caller's reference show up in the list entry.
    ''' </summary>
    Public Function SaveNewIPCamera(ByRef IPCamera As dsIPCamera) As Boolean

        'SaveNewIPCamera
        'VB VideoControl

        'saves the pass in camera that represents a VSS IPCamera
        Dim lCameraID As Integer
        Dim bOK As Boolean
        Dim bSavedToVAU As Boolean
        Dim sVAUIPAddress As String = ""

        On Error GoTo Err_SaveNewIpCamera

        bOK = False
        bSavedToVAU = False
        VAUNotificationRequired = False

        If IPCamera.IsValid Then

            lCameraID = SaveObject(IPCamera, True)
            If lCameraID > 0 Then

                IPCamera.CameraID = lCameraID
                IPCamera.MakeCopy()


                'reset the object references to resolve parent issues
                'VB VideoControl
                IPCamera.IPCameraTypes = mobjIPCameraTypes
                ' Points the saved camera at this list's camera types and system before it joins
                ' the list.
                IPCamera.System_Renamed = mobjMySystem

                ' Address lookup errors are ignored; a missing computer leaves the address empty,
                ' so the camera is still added but no notification flag is set.
                On Error Resume Next
                sVAUIPAddress = mobjMySystem.Computers.GetByComputerID(IPCamera.ComputerID).TCPIPAddress


                On Error GoTo Err_SaveNewIpCamera
                mCol.Add(IPCamera)
                bSavedToVAU = True
            End If
        End If

Exit_SaveNewIpCamera:
        If bSavedToVAU And (sVAUIPAddress <> "") Then
            'modification saved to the VAU, notify VAUs
            bOK = True
            NotifyVAUCameraChanged(sVAUIPAddress)
        End If


Exit_NotifyVausFromSIpCamera:
        SaveNewIPCamera = bSavedToVAU
        Exit Function


Err_SaveNewIpCamera:

        If bOK Then
            Err.Raise(Err.Number, Err.Source & "->dsIPCameras.SaveNewIPCamera", "Unable to communicate with the VAU." & vbCrLf & vbCrLf & "The IP camera changes will take effect when the VideoServer service is re-started.")

            Resume Exit_NotifyVausFromSIpCamera

        Else

            Err.Raise(Err.Number, Err.Source & "->dsIPCameras.SaveNewIPCamera", Err.Description)
        End If

        Resume Exit_SaveNewIpCamera

    End Function

    ''' <summary>
    ''' Builds a new camera for the given type and computer without saving it; SaveNewIPCamera does
    ''' the save. It first reloads the whole list from the database, replacing every camera object,
    ''' so in-memory camera edits not yet saved are lost. It returns Nothing when the computer or
    ''' its devices are missing or when no free board and input is found.
    ''' </summary>
    Public Function GetNewIPCameraObject(ByVal IPTypeID As Integer, ByVal ComputerId As Integer) As dsIPCamera

        'GetNewIPCameraObject
        'VB VideoControl
        Dim objNewIPCamera As dsIPCamera = Nothing

        Dim lMaxPort As Integer

        Dim bboardFound As Boolean


        Dim iInputNum As Short
        Dim iBoardNum As Short
        Dim iMaxBoardNum As Short
        Dim bBoardUsed As Boolean
        Dim objComputer As dsComputer

        Dim objVideoDevice As dsVideoInputDevice
        Dim objVideoDevices As dsVideoInputDevices

        objVideoDevices = Nothing
        On Error GoTo Err_GetNewIpCameraObject
        iMaxBoardNum = 32
        bboardFound = False
        objNewIPCamera = New dsIPCamera
        objNewIPCamera.IPCameraTypes = mobjIPCameraTypes
        objNewIPCamera.IPTypeID = IPTypeID
        objNewIPCamera.ComputerID = ComputerId
        objComputer = mobjMySystem.Computers.GetByComputerID(ComputerId)

        Dim bMetricRez As Boolean
        bMetricRez = True
        If objComputer IsNot Nothing Then
            objVideoDevices = objComputer.VideoInputDevices
            ' The three NTSC standards lead to a 352x240 size below; any other standard leads to
            ' 352x288.
            If objComputer.VideoStandard = dsComputer.dsVideoStandard.NTSC Or _
                objComputer.VideoStandard = dsComputer.dsVideoStandard.NTSC_704x240 Or _
                objComputer.VideoStandard = dsComputer.dsVideoStandard.NTSC_704x480 Then
                bMetricRez = True
            Else
                bMetricRez = False
            End If
        End If


        If Not objVideoDevices Is Nothing Then

            ' Reloads the list so the slot search below sees the cameras currently stored in the
            ' database.
            GetIPCameraData()

            If mCol.Count > 0 Then


                ' The following loop determines if the next available board and input number is not yet used by VSS
                ' If its not, the values are used for the new camera, rather than searching for an open value.
                If ComputerHasIPCameras(ComputerId) Then
                    ' The search starts at board 4 input 32 and walks down: inputs 32 to 1 on
                    ' board 4, then board 3 from input 32, and so on to board 1 input 1, taking
                    ' the first unused slot. Example: if board 4 inputs 32 and 31 are taken, board
                    ' 4 input 30 is chosen; if board 4 is full, board 3 input 32 is chosen. With
                    ' all 128 slots used the loop ends with bBoardUsed False.
                    iInputNum = 32
                    iBoardNum = 4
                    bBoardUsed = False
                    While iInputNum > 0
                        If IPCameraExitsVAUBoardInput(ComputerId, iBoardNum, iInputNum) Then
                            ' With iMaxBoardNum at 32 the first test checks for input 0, so in
                            ' practice a board is left after its input 1, and after board 1 the
                            ' loop exits.
                            If iInputNum = (32 - iMaxBoardNum) Or (iInputNum - 1) = 0 Then
                                If (iBoardNum - 1) = 0 Then
                                    If iMaxBoardNum = 32 Then
                                        Exit While
                                    Else
                                        iMaxBoardNum = iMaxBoardNum + 1
                                        iBoardNum = 4
                                        iInputNum = 32
                                    End If
                                Else
                                    iBoardNum = iBoardNum - 1
                                    iInputNum = 32
                                End If
                            Else
                                iInputNum = iInputNum - 1
                            End If
                        Else
                            bBoardUsed = True
                            Exit While
                        End If
                    End While
                    lMaxPort = 0
                    ' lMaxPort holds a device ID at this point; the same variable is reused for
                    ' the event port further down.
                    If bBoardUsed Then
                        For Each objVideoDevice In objVideoDevices
                            If objVideoDevice.VideoInputDeviceNumber = iBoardNum Then
                                lMaxPort = objVideoDevice.VideoInputDeviceID
                                Exit For
                            End If
                        Next
                        objVideoDevice = Nothing
                    End If
                    ' If the computer has no device numbered like the chosen board, the ID stays 0
                    ' and no camera is returned.
                    If lMaxPort > 0 Then
                        objNewIPCamera.VideoInputDeviceID = lMaxPort
                        objNewIPCamera.BoardNumber = iBoardNum
                        objNewIPCamera.InputNumber = iInputNum
                        bboardFound = True
                    End If

                Else
                    ' The computer has no IP cameras yet, so board 4 input 32 is used directly; if
                    ' no device numbered 4 exists, the device ID is 0 and a camera is still
                    ' returned.
                    For Each objVideoDevice In objVideoDevices
                        If objVideoDevice.VideoInputDeviceNumber = 4 Then
                            lMaxPort = objVideoDevice.VideoInputDeviceID
                            Exit For
                        End If
                    Next

                    objVideoDevice = Nothing
                    objNewIPCamera.VideoInputDeviceID = lMaxPort
                    objNewIPCamera.InputNumber = 32
                    objNewIPCamera.BoardNumber = 4
                    bboardFound = True
                End If

            Else
                'This is a New installation of IP cameras
                For Each objVideoDevice In objVideoDevices
                    ' Same default slot as the branch above, used when the list holds no cameras
                    ' at all.
                    If objVideoDevice.VideoInputDeviceNumber = 4 Then
                        lMaxPort = objVideoDevice.VideoInputDeviceID
                        Exit For
                    End If
                Next

                objVideoDevice = Nothing
                objNewIPCamera.VideoInputDeviceID = lMaxPort
                objNewIPCamera.BoardNumber = 4
                objNewIPCamera.InputNumber = 32
                bboardFound = True
            End If

            objVideoDevices = Nothing
            objComputer = Nothing
        End If

Exit_GetNewIpCameraObject:
        objVideoDevice = Nothing
        objVideoDevices = Nothing
        objComputer = Nothing
        ' The defaults below are applied only to a camera that got a slot.
        If bboardFound Then

            'reset the object references to resolve parent issues
            'VB VideoControl
            objNewIPCamera.System_Renamed = mobjMySystem

            If bMetricRez Then
                objNewIPCamera.Width = 352
                objNewIPCamera.Height = 240
            Else
                objNewIPCamera.Width = 352
                objNewIPCamera.Height = 288
            End If

            ' The type description, compared in lower case, decides the default credentials. InStr
            ' returns a position, and in the ElseIf any non-zero position counts as true.
            If InStr(LCase(objNewIPCamera.IPCameraTypeDescription), "axis") > 0 Then
                objNewIPCamera.UserName = "root"
                objNewIPCamera.Password = "root"
            ElseIf InStr(LCase(objNewIPCamera.IPCameraTypeDescription), "ipix") Then
                objNewIPCamera.UserName = "admin"
                objNewIPCamera.Password = "admin"
                ' IPIX cameras also get fixed lens geometry and a 1600x1200 size, replacing the
                ' size chosen from the video standard.
                If objNewIPCamera.IsIPIXCamera Then
                    With objNewIPCamera.IPIXData
                        .CenterX = 820
                        .CenterY = 590
                        .RadiusX = 550
                        .RadiusY = 550
                        .RefTilt = 90
                    End With

                    objNewIPCamera.Width = 1600
                    objNewIPCamera.Height = 1200
                End If
            End If

            ' Event ports are spaced by 2 across all cameras in the list, not per computer: with
            ' no positive port the first camera gets 5858, and with a highest port of 5862 the new
            ' camera gets 5864.
            lMaxPort = GetMaxEventPortNumber()

            If lMaxPort = 0 Then
                lMaxPort = 5858
            Else
                lMaxPort = lMaxPort + 2
            End If
            objNewIPCamera.EventPortNumber = lMaxPort

            GetNewIPCameraObject = objNewIPCamera

        End If
        ' The return value was already assigned, so releasing the local reference does not change
        ' it.
        objNewIPCamera = Nothing
        Exit Function

Err_GetNewIpCameraObject:
        Err.Raise(Err.Number, Err.Source & "->dsIPCameras.GetNewIPCameraObject", Err.Description)
        Resume Exit_GetNewIpCameraObject

    End Function

    ''' <summary>
    ''' Raises error 100 on every call and adds nothing; the message names the two methods that add
    ''' cameras.
    ''' </summary>
    Public Function AddIPCamera(ByVal IPAddress As String, ByVal PortNumber As Integer, ByVal IPTypeID As Integer, ByVal ComputerId As Integer, ByVal CameraName As String) As Boolean
        AddIPCamera = False
        Err.Raise(100, "dsIPCameras.AddCamera", "AddIPCamera Not Used" & vbCrLf & "Use GetNewIPCameraObject and SaveNewIPCamera to add an IP camera")
    End Function

    ''' <summary>
    ''' Writes one camera and returns its database ID, or 0 when the connection or version check
    ''' fails. A new camera runs sp_AddIPCamera; an existing one runs sp_UpdateIPCamera only when
    ''' BaseDataChanged and otherwise keeps its current ID. IPIX geometry and, for existing cameras
    ''' only, the PTZ type are written in a second step using the returned ID.
    ''' </summary>
    Private Function SaveObject(ByRef objIP As dsIPCamera, ByVal NewCamera As Boolean) As Integer

        Dim datRecordSet As Recordset
        On Error GoTo Err_SaveObject

        Dim strValues As String
        Dim iStatus As Short
        Dim lCamRetVal As Integer

        lCamRetVal = 0
        strValues = ""

        If Me.ConnectionInfoValid Then
            Dim objDBInfo As dsDatabaseInfo
            objDBInfo = mobjMySystem.DatabaseInfo
            If objDBInfo.DatabaseVersionCheck("3.0.0.0") Then

                'Check if save is needed
                If (NewCamera) Then
                    'Ok, were doing an add here
                    strValues = "sp_AddIPCamera " & objIP.InputNumber
                    ' Arguments are positional and must match the procedure's parameter list:
                    ' numbers are appended bare, text is quoted with each single quote doubled,
                    ' and the name is trimmed and given the N prefix for a Unicode literal.
                    ' Example: the name Dock's Gate becomes N'Dock''s Gate'.
                    strValues = strValues & ", " & objIP.VideoInputDeviceID
                    strValues = strValues & ", " & objIP.ComputerID
                    strValues = strValues & ", " & objIP.IPTypeID
                    strValues = strValues & ", '" & Replace(objIP.IPAddress, "'", "''") & "'"
                    strValues = strValues & ", " & objIP.PortNumber
                    strValues = strValues & ", N'" & Replace(Trim(objIP.CameraName), "'", "''") & "'"
                    strValues = strValues & ", " & objIP.ActiveToSave
                    strValues = strValues & ", '" & Replace(objIP.UserName, "'", "''") & "'"
                    strValues = strValues & ", '" & Replace(objIP.Password, "'", "''") & "'"
                    strValues = strValues & ", " & objIP.EventPortNumber
                    strValues = strValues & ", " & objIP.Width
                    strValues = strValues & ", " & objIP.Height
                    strValues = strValues & ", " & objIP.FrameRate

                    strValues = strValues & ", " & objIP.InputOnIPCamera
                    strValues = strValues & ", " & objIP.Quality
                    ' The caller's environment IP address follows as the last fixed argument, as
                    ' in the other write procedures here.
                    strValues = strValues & ", '" & mobjMySystem.Environment.IPAddress & "'"

                    ' Optional arguments are appended in this order: motion flag, analytic flag,
                    ' compression type, each only when its version check passes, so their
                    ' positions depend on the database version. Math.Abs(CInt(b)) turns True,
                    ' which CInt makes -1, into 1, and False into 0.
                    If (mobjMySystem.DatabaseInfo.DatabaseVersionCheck("3.0.1.0")) Then
                        strValues = strValues & ", " & Math.Abs(CInt(objIP.MotionDetectionDoneByIPCamera))
                    End If

                    If (mobjMySystem.DatabaseInfo.DatabaseVersionCheck("7.2.0.0")) Then
                        strValues = strValues & ", " & Math.Abs(CInt(objIP.AnalyticDetectionDoneInCamera))
                    End If

                    If (mobjMySystem.DatabaseInfo.DatabaseVersionCheck("4.0.0.0")) Then
                        strValues = strValues & ", " & objIP.CompressionTypeId
                    End If
                Else
                    ' Without base changes no update runs, strValues stays empty, and the current
                    ' CameraID is returned below.
                    If (objIP.BaseDataChanged()) Then
                        'Ok, it changed lets save it!!
                        strValues = "sp_UpdateIPCamera " & objIP.InputNumber
                        strValues = strValues & ", " & objIP.VideoInputDeviceID
                        strValues = strValues & ", " & objIP.ComputerID
                        strValues = strValues & ", " & objIP.IPTypeID
                        strValues = strValues & ", '" & Replace(objIP.IPAddress, "'", "''") & "'"
                        strValues = strValues & ", " & objIP.PortNumber
                        strValues = strValues & ", N'" & Replace(Trim(objIP.CameraName), "'", "''") & "'"
                        ' The update also sends the original IP address and camera ID, so the
                        ' procedure receives both the old and the new values.
                        strValues = strValues & ", '" & Replace(objIP.IPAddressOriginal, "'", "''") & "'"
                        strValues = strValues & ", " & objIP.CameraIDOriginal
                        strValues = strValues & ", " & objIP.EventPortNumber
                        strValues = strValues & ", '" & Replace(objIP.UserName, "'", "''") & "'"
                        strValues = strValues & ", '" & Replace(objIP.Password, "'", "''") & "'"
                        strValues = strValues & ", " & objIP.Width
                        strValues = strValues & ", " & objIP.Height
                        strValues = strValues & ", " & objIP.FrameRate
                        strValues = strValues & ", " & objIP.ActiveToSave

                        strValues = strValues & ", " & objIP.InputOnIPCamera
                        strValues = strValues & ", " & objIP.Quality
                        strValues = strValues & ", '" & mobjMySystem.Environment.IPAddress & "'"

                        If (mobjMySystem.DatabaseInfo.DatabaseVersionCheck("3.0.1.0")) Then
                            strValues = strValues & ", " & Math.Abs(CInt(objIP.MotionDetectionDoneByIPCamera))
                        End If

                        If (mobjMySystem.DatabaseInfo.DatabaseVersionCheck("7.2.0.0")) Then
                            strValues = strValues & ", " & Math.Abs(CInt(objIP.AnalyticDetectionDoneInCamera))
                        End If

                        If (mobjMySystem.DatabaseInfo.DatabaseVersionCheck("4.0.0.0")) Then
                            strValues = strValues & ", " & objIP.CompressionTypeId
                        End If
                    End If
                End If

                If strValues <> "" Then
                    ' Every row sets the returned ID, so with several rows the last one wins; a
                    ' returned cameraname column, matched in any letter case, overwrites the
                    ' camera's name.
                    datRecordSet = mobjMyConnection.GetRecordsetFromSQL(strValues, False)
                    If Not datRecordSet Is Nothing Then
                        Do While (Not datRecordSet.EOF())
                            lCamRetVal = datRecordSet.Fields("CameraID").Value
                            For iStatus = 0 To datRecordSet.Fields.Count() - 1
                                If LCase(datRecordSet.Fields(iStatus).Name) = "cameraname" Then
                                    objIP.CameraName = datRecordSet.Fields(iStatus).Value
                                End If
                            Next
                            datRecordSet.MoveNext()
                        Loop
                        datRecordSet.Close()
                        datRecordSet = Nothing
                    End If

                Else
                    lCamRetVal = objIP.CameraID
                End If

                ' Save or Add the IP Ix info
                ' Save or Add the PTZTypeId info
                strValues = ""
                ' For a new camera only the IPIX insert is built here; it is executed after the
                ' branch and keyed by the new ID.
                If NewCamera Then
                    If objIP.IsIPIXCamera() Then
                        With objIP.IPIXData
                            strValues = "sp_AddIPIXCamera " & lCamRetVal
                            strValues = strValues & ", " & .RadiusX
                            strValues = strValues & ", " & .RadiusY
                            strValues = strValues & ", " & .CenterX
                            strValues = strValues & ", " & .CenterY
                            strValues = strValues & ", " & .Rotation
                            strValues = strValues & ", " & .RefTilt
                            strValues = strValues & ", " & .RefPan
                            strValues = strValues & ", '" & mobjMySystem.Environment.IPAddress & "'"
                        End With
                    End If
                Else

                    ' For an existing camera the IPIX update is built only when its geometry
                    ' changed, and it is executed right away so strValues can be reused for the
                    ' PTZ type.
                    strValues = ""
                    If objIP.IsIPIXCamera() Then
                        If objIP.IPIXData.Changed Then
                            strValues = "sp_UpdateIPIXCamera " & lCamRetVal
                            strValues = strValues & ", " & objIP.CameraIDOriginal

                            With objIP.IPIXData
                                strValues = strValues & ", " & .RadiusX
                                strValues = strValues & ", " & .RadiusY
                                strValues = strValues & ", " & .CenterX
                                strValues = strValues & ", " & .CenterY
                                strValues = strValues & ", " & .Rotation
                                strValues = strValues & ", " & .RefTilt
                                strValues = strValues & ", " & .RefPan
                            End With
                            strValues = strValues & ", '" & mobjMySystem.Environment.IPAddress & "'"
                        End If
                    End If

                    If strValues <> "" Then
                        If Not mobjMyConnection.ExecSQLFull(strValues, False) Then
                            Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource, mobjMyConnection.ErrorDescription)
                        End If
                    End If
                    strValues = ""

                    ' The PTZ type is written only for existing cameras and only when changed;
                    ' setting it back to PTZTypeNotSet_Value deletes the type instead of storing
                    ' that value.
                    If (mobjMySystem.DatabaseInfo.DatabaseVersionCheck("3.0.3.0")) Then
                        If objIP.PTZTypeChanged() Then
                            If objIP.PTZTypeId = objIP.PTZTypeNotSet_Value Then
                                strValues = "spIPPTZDeleteType " & objIP.CameraID
                            Else
                                strValues = "spIPPTZSetType " & objIP.CameraID
                                strValues = strValues & ", " & objIP.PTZTypeId
                                strValues = strValues & ", '" & mobjMySystem.Environment.IPAddress & "'"
                            End If
                        End If
                    End If
                End If

                ' Executes whichever command is left: the IPIX insert for a new camera or the PTZ
                ' type change for an existing one. A failure is raised with the connection's error
                ' details.
                If strValues <> "" Then
                    If Not mobjMyConnection.ExecSQLFull(strValues, False) Then
                        Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource, mobjMyConnection.ErrorDescription)
                    End If

                End If

            End If

        End If

Exit_SaveObject:

        ' Closes the recordset if a path left it open; after the normal read it is already
        ' Nothing.
        If Not datRecordSet Is Nothing Then
            datRecordSet.Close()
            datRecordSet = Nothing
        End If

        SaveObject = lCamRetVal
        Exit Function

' The error details are copied first so the values raised are those of the original failure, not
' of the cleanup calls below.
Err_SaveObject:
        Dim lErrNumber As Integer = Err.Number
        Dim sErrSource As String = Err.Source
        Dim sErrDescription As String = Err.Description
        If Not datRecordSet Is Nothing Then
            If datRecordSet.State <> ObjectStateEnum.adStateClosed Then
                datRecordSet.Close()
            End If
            datRecordSet = Nothing
        End If
        Err.Raise(lErrNumber, sErrSource & "->dsIPCameras.SaveObject", sErrDescription)
        Resume Exit_SaveObject

    End Function

    ''' <summary>
    ''' Checks only the address format; the list is not consulted.
    ''' </summary>
    Public Function IPAddressValid(ByVal IPAddress As String) As Boolean
        IPAddressValid = modGlobals.IPAddressIsValid(IPAddress)
    End Function

    Public Function IPAddressExists(ByVal IPAddress As String) As Boolean
        Dim objIPCamera As dsIPCamera

        objIPCamera = GetByIPAddress(IPAddress)

        If objIPCamera Is Nothing Then
            IPAddressExists = False
        Else
            objIPCamera = Nothing
            IPAddressExists = True
        End If


    End Function

    ''' <summary>
    ''' Returns the first camera whose IPAddress text equals the argument, or Nothing; the
    ''' comparison is on the text, so differently written forms of one address do not match.
    ''' </summary>
    Public Function GetByIPAddress(ByVal IPAddress As String) As dsIPCamera
        Dim objIPCamera As dsIPCamera
        Dim objReturn As dsIPCamera = Nothing
        Dim bExists As Boolean = False

        For Each objIPCamera In mCol
            If objIPCamera.IPAddress = IPAddress Then
                bExists = True
                Exit For
            End If
        Next objIPCamera

        If bExists Then
            objReturn = objIPCamera
        End If

        objIPCamera = Nothing

        GetByIPAddress = objReturn

    End Function

    ''' <summary>
    ''' Rebuilds the whole list from sp_GetIPCameras: PrepareDestroy runs on each old camera and the
    ''' collection is replaced, so any camera reference a caller still holds is one that has been
    ''' through PrepareDestroy. IPIX geometry from sp_GetIPIXData is then applied to matching
    ''' cameras.
    ''' </summary>
    Private Sub GetIPCameraData()
        On Error GoTo Err_GetIPCameraData
        'GetIPCameraData
        Dim objIPCam As dsIPCamera
        Dim bCameraActive As Boolean
        Dim iCamID As Integer
        Dim iPortNum As Integer
        Dim iComputerID As Integer
        Dim iTypeId As Integer
        Dim iBoardNumber As Short
        Dim iInputNumber As Short
        Dim iStreamNum As Short
        Dim iVideoInputDeviceID As Integer
        Dim iQuality As Short

        Dim sCameraName As String
        Dim sIPAddress As String
        Dim sLastCameraModified As String
        Dim sPort As String
        Dim sPortName As String
        Dim sDescription As String


        'reset the general video device collection for the system
        If mCol.Count() > 0 Then
            ' prepare to dump existing data!
            For Each objIPCam In mCol
                objIPCam.PrepareDestroy()
            Next
            objIPCam = Nothing
        End If


        ' Empty the collection
        mCol = New Microsoft.VisualBasic.Collection


        'read the camera information for this system
        If ConnectionInfoValid() Then
            Dim objDBInfo As dsDatabaseInfo
            objDBInfo = mobjMySystem.DatabaseInfo

            If objDBInfo.DatabaseVersionCheck("3.0.0.0") Then

                'read all of the IP Cameras for this system
                Dim sSQL As String
                sSQL = "sp_GetIPCameras"


                Dim datRow As DataRow
                Using datRecordSet As DataSet = mobjMyConnection.GetDataSetFromSQL(sSQL, False)
                    If datRecordSet.Tables.Count > 0 Then
                        For Each datRow In datRecordSet.Tables(0).Rows()


                            ' The numeric columns and Active are converted without null checks and
                            ' must hold values; CameraName and IPAddress become empty text when
                            ' null.
                            iCamID = Convert.ToInt32(datRow("CameraID"))
                            iPortNum = Convert.ToInt32(datRow("PortNumber"))
                            sIPAddress = datRow("IPAddress").ToString
                            iTypeId = Convert.ToInt32(datRow("IPType"))
                            iComputerID = Convert.ToInt32(datRow("ComputerID"))

                            iBoardNumber = Convert.ToInt16(datRow("BoardNumber"))
                            iInputNumber = Convert.ToInt16(datRow("InputNumber"))
                            iStreamNum = Convert.ToInt16(datRow("StreamNumber"))
                            iVideoInputDeviceID = Convert.ToInt32(datRow("VideoInputDeviceId"))
                            sCameraName = datRow("CameraName").ToString
                            bCameraActive = Convert.ToBoolean(datRow("Active"))

                            ' The UserName column is held in sLastCameraModified and the Password
                            ' column in sPort; both are passed to Add as the camera's user name
                            ' and password, and a null becomes an empty string.
                            If IsDBNull(datRow("UserName")) Then
                                sLastCameraModified = ""
                            Else
                                sLastCameraModified = datRow("UserName").ToString
                            End If
                            If IsDBNull(datRow("Password")) Then
                                sPort = ""
                            Else
                                sPort = datRow("Password").ToString
                            End If

                            ' Quality defaults to 50 when the column is null or not numeric.
                            iQuality = 50
                            If IsNumeric(datRow("Quality")) Then
                                iQuality = CShort(Convert.ToInt32(datRow("Quality")))
                            End If


                            sPortName = ""
                            sDescription = ""
                            Dim bMtnInt As Boolean = True
                            Dim bAnalyticInt As Boolean = True
                            Dim iPTZTypId As Short = -50
                            Dim iCompTypeId As Integer = 0
                            ' Optional columns keep the defaults set just above when absent: empty
                            ' port name and description, both detection flags True, PTZ type -50
                            ' and compression type 0. An inputnumber1 column, when present,
                            ' replaces the InputNumber value read earlier.
                            Helper.TryFetchValue(datRow, "portname", sPortName)
                            Helper.TryFetchValue(datRow, "description", sDescription)
                            Helper.TryFetchValue(datRow, "motiondetectiondoneincamera", bMtnInt)
                            Helper.TryFetchValue(datRow, "analyticdetectiondoneincamera", bAnalyticInt)
                            Helper.TryFetchNonNullValue(datRow, "ptztypeid", iPTZTypId)
                            Helper.TryFetchValue(datRow, "compressiontypeid", iCompTypeId)
                            Helper.TryFetchValue(datRow, "inputnumber1", iInputNumber)
                            ' Geometry goes in as -1 for the radii and centres and 0 for rotation,
                            ' tilt and pan; the IPIX query below overwrites it for cameras that
                            ' have IPIX rows.
                            Me.Add(iCamID, iPortNum, sIPAddress, iTypeId, iComputerID, iBoardNumber, iInputNumber, iVideoInputDeviceID, sCameraName, bCameraActive, Convert.ToInt32(datRow("EventPortNumber")), sLastCameraModified, sPort, Convert.ToInt32(datRow("Width")), Convert.ToInt32(datRow("Height")), CShort(Convert.ToInt32(datRow("FrameRate"))), -1, -1, -1, -1, 0, 0, 0, Convert.ToInt32(datRow("IPInputNumber")), iQuality, sPortName, sDescription, bMtnInt, iPTZTypId, iCompTypeId, bAnalyticInt, iStreamNum)

                        Next
                    End If
                End Using

                ' Get the IPIX Info after the IPCam Info has filled the object
                If mCol.Count() > 0 Then
                    ' Runs only when cameras were loaded; rows whose CameraID is not in the list
                    ' are skipped.
                    sSQL = "sp_GetIPIXData"

                    Dim dataRow As DataRow
                    Dim ipCamera As dsIPCamera

                    Using dataSet As DataSet = mobjMyConnection.GetDataSetFromSQL(sSQL, False)
                        If dataSet.Tables.Count() > 0 Then
                            For Each dataRow In dataSet.Tables(0).Rows()

                                ipCamera = Me.GetIPCameraByCameraID(Convert.ToInt32(dataRow("CameraID")))

                                If Not ipCamera Is Nothing Then
                                    ipCamera.IPIXDataSetValues(Convert.ToInt32(dataRow("RadiusX")), Convert.ToInt32(dataRow("RadiusY")), Convert.ToInt32(dataRow("CenterX")), Convert.ToInt32(dataRow("CenterY")), Convert.ToInt32(dataRow("Rotation")), Convert.ToInt32(dataRow("RefTilt")), Convert.ToInt32(dataRow("RefPan")))
                                    ipCamera.IPIXData.MakeCopy()
                                    ipCamera = Nothing
                                End If
                            Next

                        End If
                    End Using
                End If
            End If
        End If

Exit_GetIPCameraData:
        Exit Sub

Err_GetIPCameraData:
        Err.Raise(Err.Number, Err.Source & "->dsIPCameras.GetIPCameraData", Err.Description)
        Resume Exit_GetIPCameraData

    End Sub

    ''' <summary>
    ''' Full load in a fixed order: camera types first, because each camera built by Add takes
    ''' mobjIPCameraTypes, then the cameras, the IPIX presets and the board input data of every
    ''' computer in the system. The type list is recreated even when the connection is invalid, in
    ''' which case it stays empty.
    ''' </summary>
    Friend Sub GetData()

        On Error GoTo Err_GetData
        ' Populate the IPCameraType list
        mobjIPCameraTypes = New dsIPCameraTypes


        Dim lId As Integer
        Dim sDescription As String
        Dim sLicenseKey As String
        Dim datarow As DataRow
        Dim datasSQL As String

        If ConnectionInfoValid() Then
            Dim objDBInfo As dsDatabaseInfo
            objDBInfo = mobjMySystem.DatabaseInfo

            If objDBInfo.DatabaseVersionCheck("3.0.0.0") Then

                'read all of the IP Cameras for this system
                datasSQL = "sp_GetIPCameraTypes"

                Using dataSet As DataSet = mobjMyConnection.GetDataSetFromSQL(datasSQL, False)
                    If dataSet.Tables.Count > 0 Then
                        For Each datarow In dataSet.Tables(0).Rows()

                            lId = Convert.ToInt32(datarow("ID"))
                            sDescription = datarow("Description").ToString
                            sLicenseKey = ""
                            ' LicenseKey is optional; when the result set has no such column, the
                            ' mapping below supplies the key.
                            If datarow.Table.Columns.Contains("LicenseKey") Then
                                sLicenseKey = datarow("LicenseKey").ToString
                            End If
                            ' When the database gives no license key, unknown and Axis types share
                            ' "Axis/MaxCameras", and IPIX and IQEye types share
                            ' "IPIX/MaxCameras". Other types keep "".
                            If sLicenseKey = "" Then
                                Select Case lId
                                    Case CType(dsIPCameraType.enuIPLicenseTypes.IPLicenseAxis, dsIPCameraType.enuIPLicenseTypes), CType(dsIPCameraType.enuIPLicenseTypes.IPLicenseUnknown, dsIPCameraType.enuIPLicenseTypes)
                                        sLicenseKey = "Axis/MaxCameras"
                                    Case CType(dsIPCameraType.enuIPLicenseTypes.IPLicenseIPIX, dsIPCameraType.enuIPLicenseTypes), CType(dsIPCameraType.enuIPLicenseTypes.IPLicenseIQEye, dsIPCameraType.enuIPLicenseTypes)
                                        sLicenseKey = "IPIX/MaxCameras"
                                End Select
                            End If

                            mobjIPCameraTypes.Add(sDescription, lId, sLicenseKey)
                        Next datarow
                    End If
                End Using

            End If

        End If


        'Get the Devices and or cameras
        GetIPCameraData()
        GetIPIXPresetData()

        'For each computer object get board input
        Dim objComputer As dsComputer
        ' Runs for every computer of the system even when the queries above returned nothing.
        For Each objComputer In mobjMySystem.Computers
            objComputer.GetBoardInputData()
        Next
Exit_GetData:
        Exit Sub
Err_GetData:
        Err.Raise(Err.Number, Err.Source & "->dsIPCameras.GetData", Err.Description)
        Resume Exit_GetData
        Resume

    End Sub

    ''' <summary>
    ''' Replaces the preset collection before querying, so with an invalid connection or a failed
    ''' version check the presets end up empty.
    ''' </summary>
    Private Sub GetIPIXPresetData()
        On Error GoTo Err_GetIPIXPresetData

        mobjIPIXPresets = New dsIPIXPresets

        If ConnectionInfoValid() Then
            Dim objDBInfo As dsDatabaseInfo
            objDBInfo = mobjMySystem.DatabaseInfo

            If objDBInfo.DatabaseVersionCheck("3.0.0.0") Then

                'read all of the IP Cameras for this system
                Dim sSQL As String
                sSQL = "sp_GetIPIXPresets"


                Dim datRow As DataRow
                Using datRecordSet As DataSet = mobjMyConnection.GetDataSetFromSQL(sSQL, False)
                    If datRecordSet.Tables.Count() > 0 Then
                        For Each datRow In datRecordSet.Tables(0).Rows()
                            ' Each row gives camera ID, preset number, pan, tilt, zoom and
                            ' computer ID, all converted without null checks.
                            mobjIPIXPresets.Add(Convert.ToInt32(datRow("CameraID")), Convert.ToInt32(datRow("PresetNumber")), Convert.ToInt32(datRow("Pan")), Convert.ToInt32(datRow("Tilt")), Convert.ToInt32(datRow("Zoom")), Convert.ToInt32(datRow("ComputerId")))
                        Next
                    End If
                End Using

            End If
        End If

Exit_GetIPIXPresetData:
        Exit Sub

Err_GetIPIXPresetData:
        Err.Raise(Err.Number, Err.Source & "->dsIPCameras.GetIPIXPresetData", Err.Description)
        Resume Exit_GetIPIXPresetData

    End Sub


    ''' <summary>
    ''' Builds one camera from loaded values and appends it without a key; MakeCopy runs last so it
    ''' sees every value set here, the IPIX geometry included.
    ''' </summary>
    Private Sub Add(ByVal CameraID As Integer, ByVal PortNumber As Integer, ByVal IPAddress As String, ByVal IPTypeID As Integer, ByVal ComputerId As Integer, ByVal BoardNumber As Short, ByVal InputNumber As Short, ByVal VideoInputDeviceID As Integer, ByVal CameraName As String, ByVal Active As Boolean, ByVal EventPortNumber As Integer, ByVal UserName As String, ByVal Password As String, ByVal Width As Integer, ByVal Height As Integer, ByVal FrameRate As Short, ByVal RadiusX As Integer, ByVal RadiusY As Integer, ByVal CenterX As Integer, ByVal CenterY As Integer, ByVal Rotation As Integer, ByVal RefTilt As Integer, ByVal RefPan As Integer, ByVal IPInputNum As Integer, ByVal Quality As Short, ByVal PortName As String, ByVal Description As String, ByVal MotionDetectInIP As Boolean, ByVal PTZTypeId As Short, ByVal CompressionTypeId As Integer, ByVal AnalyticDetectInIP As Boolean, ByVal IPStreamNum As Integer)

        Dim objNewMember As dsIPCamera
        objNewMember = New dsIPCamera
        With objNewMember
            .IPCameraTypes = mobjIPCameraTypes
            .CameraID = CameraID
            .PortNumber = PortNumber
            .IPAddress = IPAddress
            .IPTypeID = IPTypeID
            .ComputerID = ComputerId
            .InputNumber = InputNumber
            .BoardNumber = BoardNumber
            .VideoInputDeviceID = VideoInputDeviceID
            .CameraName = CameraName
            .Active = Active
            .EventPortNumber = EventPortNumber
            .UserName = UserName
            .Password = Password
            .Width = Width
            .Height = Height
            .FrameRate = FrameRate
            .InputOnIPCamera = IPInputNum
            .StreamNumber = IPStreamNum
            .Quality = Quality
            .PortName = PortName
            .Description = Description
            .MotionDetectionDoneByIPCamera = MotionDetectInIP
            .AnalyticDetectionDoneInCamera = AnalyticDetectInIP

            'reset the object references to resolve parent issues
            'VB VideoControl
            .System_Renamed = mobjMySystem
            .CompressionTypeId = CompressionTypeId
            .PTZTypeId = PTZTypeId
            With .IPIXData
                .CenterX = CenterX
                .CenterY = CenterY
                .RadiusX = RadiusX
                .RadiusY = RadiusY
                .RefPan = RefPan
                .RefTilt = RefTilt
                .Rotation = Rotation
            End With

            .MakeCopy()

        End With

        mCol.Add(objNewMember)
        objNewMember = Nothing

    End Sub

    ''' <summary>
    ''' Removes by 1-based position, since cameras are stored without keys; it neither calls
    ''' PrepareDestroy nor touches the database.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub

    ''' <summary>
    ''' Copies the system's user ID, password and address into the connection on each call, so
    ''' credential changes on the system reach the next query, then asks the connection whether that
    ''' information is usable. Returns False when no connection object exists or when the connection
    ''' reports its information invalid.
    ''' </summary>
    Private Function ConnectionInfoValid() As Boolean
        ' Gets the dsDatabaseinfo and computer info from the system object for the membership rights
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
    ''' Releases each camera, the type and preset lists, the cached detail, and the system and
    ''' connection references. Afterwards mCol is Nothing, so members that loop over it or read its
    ''' Count cannot be used; a repeated call skips the camera loop.
    ''' </summary>
    Friend Sub PrepareDestroy()
        If Not mCol Is Nothing Then
            Dim objParent As dsIPCamera
            For Each objParent In mCol
                objParent.PrepareDestroy()
            Next
        End If

        mobjIPCameraTypes = Nothing

        mobjIPIXPresets = Nothing
        mCol = Nothing

        If Not mobjCameraData Is Nothing Then
            mobjCameraData.PrepareDestroy()
            mobjCameraData = Nothing
        End If

        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If
        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Starts with an empty list, a new connection, no stored address and ConnectToVAUOnSave set to
    ''' True; GetData fills the list later.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        msVAUIPAddress = ""
        mbConnectToVAU = True
        mobjMyConnection = New clsMyConnection
        mCol = New Microsoft.VisualBasic.Collection()

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        PrepareDestroy()

    End Sub
    ''' <summary>
    ''' Finalization also runs PrepareDestroy, so the references are released when the object is
    ''' collected even if the owner never called it.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub

    'local variable to hold collection
    Private mCol As Collection

End Class
