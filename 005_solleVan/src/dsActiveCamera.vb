' Wraps one camera, or one folder-level node, in the camera setup model, and routes every read and
' write by the trimmed port name. The port names "COMPUTER", "SYSTEM" and "VIDEOINPUTDEVICE" mark
' folder nodes. For those, schedules, defaults and saves go to collection-wide members of the
' camera inputs object, and format and frame-rate answers are gathered from the server's computers
' and video input devices. Any other port name is looked up as an item in the camera inputs
' collection, whose detail, schedules and change flags this class reads, undoes and saves. The
' server, camera inputs and device types references must be set through their setters before most
' members are used, and PrepareDestroy releases them again. The PTZ type ID is cached once
' ResetDetails or SaveData has loaded it.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' Registered under a COM ProgId. After construction the same assembly must supply CameraInputs and
''' VideoInputDeviceTypes through their Friend setters, and Server must be set, before port lookups
''' can work.
''' </summary>
<ProgId("dsActiveCamera_NET.dsActiveCamera")> Public Class dsActiveCamera
  ''' <summary>
  ''' SaveData sets this to False on entry and to True only when it reaches a notification step, so
  ''' it describes the most recent save alone.
  ''' </summary>
  Private mbVAUNotificationRequired As Boolean = False
  Private msCameraDescription As String
  Private msCameraName As String
  Private msCameraPortName As String
  Private msComputerName As String
  Private mobjCameraInputs As dsCameraInputs
  Private mobjMyServer As dsSystem
  Private mobjVideoInputDeviceTypes As dsVideoInputDeviceTypes
  Private mlCameraId As Integer
  Private mbPTZCamera As Boolean
  ''' <summary>
  ''' Meaningful only while mbPTZTypeIDSet is True; ResetDetails and SaveData write both fields
  ''' together, and until then it holds 0.
  ''' </summary>
  Private miPTZTypeId As Short
  Private mbPTZTypeIDSet As Boolean
  Private mbCoviCamera As Boolean
  ''' <summary>
  ''' Returned directly only for the "VIDEOINPUTDEVICE" folder node; for camera ports the device ID
  ''' comes from the camera input item instead.
  ''' </summary>
  Private miVideoInputDeviceId As Short
  Private mcolAssociatedAudio As Collection
  Private mdteActiveDate As Date

  Public Property VAUNotificationRequired() As Boolean
    Get
      VAUNotificationRequired = mbVAUNotificationRequired
    End Get
    Friend Set(ByVal Value As Boolean)
      mbVAUNotificationRequired = Value
    End Set
  End Property

  Public ReadOnly Property CameraHasAnalogLicense() As Boolean
    Get
      Dim mobjComputer As dsComputer
      ' The computer is found by ComputerName. If the lookup yields Nothing, the camera is
      ' reported as having no analog licence.
      mobjComputer = mobjMyServer.Computers.Item(ComputerName)
      If Not mobjComputer Is Nothing Then
        'See if this camera is on a server that has any analog licenses
        CameraHasAnalogLicense = (mobjComputer.LicenseForAnalogCameras > 0)
        mobjComputer = Nothing
      Else
        CameraHasAnalogLicense = False
      End If
    End Get
  End Property

  ''' <summary>
  ''' True when at least one capturing device in scope reports compression type ID 4. The scope
  ''' depends on the port name: every device on the named computer, every device on every computer,
  ''' or only the device with VideoInputDeviceID. A camera port name matches no case and yields
  ''' False.
  ''' </summary>
  Public ReadOnly Property MPEG4Folder() As Boolean
    Get
      Dim mobjComputer As dsComputer
      Dim mobjVid As dsVideoInputDevice

      MPEG4Folder = False
      Select Case msCameraPortName
        Case "COMPUTER"
          For Each mobjVid In mobjMyServer.Computers.Item(msComputerName).VideoInputDevices
            If mobjVid.UsedForCapture = True Then
              If mobjVid.CompressionType.CompressionTypeID = 4 Then
                MPEG4Folder = True
                Exit For
              End If
            End If
          Next mobjVid
          mobjVid = Nothing
        Case "SYSTEM"
          For Each mobjComputer In mobjMyServer.Computers
            For Each mobjVid In mobjComputer.VideoInputDevices
              If mobjVid.UsedForCapture = True Then
                If mobjVid.CompressionType.CompressionTypeID = 4 Then
                  MPEG4Folder = True
                  ' Exit For leaves only the inner device loop, so the outer loop moves on to the
                  ' next computer. The result, once True, is never set back to False.
                  Exit For
                End If
              End If
            Next mobjVid
          Next mobjComputer

          mobjVid = Nothing
          mobjComputer = Nothing
        Case "VIDEOINPUTDEVICE"
          ' The device is found by ID in the named computer's device list; if it is not found, the
          ' result stays False.
          mobjVid = mobjMyServer.Computers.Item(msComputerName).VideoInputDevices.GetVIDByVID_ID(VideoInputDeviceID)
          If Not mobjVid Is Nothing Then
            If mobjVid.UsedForCapture = True Then
              If (mobjVid.CompressionType.CompressionTypeID = 4) Then
                MPEG4Folder = True
              End If
            End If
            mobjVid = Nothing
          End If
      End Select
    End Get
  End Property

  ''' <summary>
  ''' Uses the same three scopes as MPEG4Folder but tests the Wavelet flag. These loops have no
  ''' early exit, so every device is visited, and once any capturing device sets the result to True
  ''' it stays True. For a single device the result is that device's own flag, and camera ports give
  ''' False.
  ''' </summary>
  Public ReadOnly Property WAVELetFolder() As Boolean
    Get
      Dim mobjComputer As dsComputer
      Dim mobjVid As dsVideoInputDevice = Nothing

      WAVELetFolder = False

      Select Case msCameraPortName
        Case "COMPUTER"
          For Each mobjVid In mobjMyServer.Computers.Item(msComputerName).VideoInputDevices
            If mobjVid.UsedForCapture = True Then
              If mobjVid.Wavelet = True Then
                WAVELetFolder = True
              End If
            End If
          Next mobjVid
          If mobjVid Is Nothing = False Then
            mobjVid = Nothing
          End If
        Case "SYSTEM"
          For Each mobjComputer In mobjMyServer.Computers
            For Each mobjVid In mobjComputer.VideoInputDevices
              If mobjVid.UsedForCapture = True Then
                If mobjVid.Wavelet = True Then
                  WAVELetFolder = True
                End If
              End If
            Next
          Next
          mobjComputer = Nothing
          mobjVid = Nothing
        Case "VIDEOINPUTDEVICE"
          mobjVid = mobjMyServer.Computers.Item(msComputerName).VideoInputDevices.GetVIDByVID_ID(VideoInputDeviceID)
          If Not mobjVid Is Nothing Then
            If mobjVid.UsedForCapture = True Then
              ' A device that is not used for capture leaves the result False, whatever its
              ' Wavelet flag says.
              WAVELetFolder = mobjVid.Wavelet
            End If
          End If
          mobjVid = Nothing
      End Select
    End Get
  End Property

  ''' <summary>
  ''' Same scoping as WAVELetFolder, testing the XPEG flag instead. In the COMPUTER branch, AndAlso
  ''' means XPEG is read only for capturing devices.
  ''' </summary>
  Public ReadOnly Property XPEGFolder() As Boolean
    Get
      Dim mobjComputer As dsComputer
      Dim mobjVid As dsVideoInputDevice = Nothing
      XPEGFolder = False
      Select Case msCameraPortName
        Case "COMPUTER"
          For Each mobjVid In mobjMyServer.Computers.Item(msComputerName).VideoInputDevices
            If mobjVid.UsedForCapture = True AndAlso mobjVid.XPEG = True Then
              XPEGFolder = True
            End If
          Next mobjVid

          If mobjVid Is Nothing = False Then
            mobjVid = Nothing
          End If
        Case "SYSTEM"
          For Each mobjComputer In mobjMyServer.Computers
            For Each mobjVid In mobjComputer.VideoInputDevices
              If mobjVid.UsedForCapture = True Then
                If mobjVid.XPEG Then
                  XPEGFolder = True
                End If
              End If
            Next mobjVid
          Next mobjComputer

          mobjComputer = Nothing
          mobjVid = Nothing
        Case "VIDEOINPUTDEVICE"
          mobjVid = mobjMyServer.Computers.Item(msComputerName).VideoInputDevices.GetVIDByVID_ID(VideoInputDeviceID)
          If Not mobjVid Is Nothing Then
            If mobjVid.UsedForCapture = True Then
              ' For a single capturing device, the answer is exactly its XPEG flag.
              XPEGFolder = mobjVid.XPEG
            End If
          End If
          mobjVid = Nothing
      End Select
    End Get
  End Property

  ''' <summary>
  ''' Returns whatever PTZToursAll gives, with no filtering by this camera's ID in this class.
  ''' Returns Nothing when no server is set.
  ''' </summary>
  Public ReadOnly Property PTZTours() As dsPTZTours
    Get
      If mobjMyServer Is Nothing = False Then
        PTZTours = mobjMyServer.PTZToursAll()
      Else
        PTZTours = Nothing
      End If
    End Get
  End Property

  ''' <summary>
  ''' Decides from the numeric video standard: codes 0, 2, 4 and 6 count as NTSC, and anything else
  ''' does not. COMPUTER and SYSTEM look only at the first device of one computer, because Exit For
  ''' stops after it. A SYSTEM with no computers answers True. Wherever no device is examined, the
  ''' Boolean default False is returned.
  ''' </summary>
  Public ReadOnly Property NTSC() As Boolean
    Get
      Dim miVideoStandard As Short
      Dim mobjComputer As dsComputer
      Dim mobjVid As dsVideoInputDevice

      Select Case msCameraPortName
        Case "COMPUTER"
          mobjComputer = Server.Computers.Item(ComputerName)
          For Each mobjVid In mobjComputer.VideoInputDevices
            If mobjVid.VideoStandard = 0 Or _
            mobjVid.VideoStandard = 2 Or _
            mobjVid.VideoStandard = 4 Or _
            mobjVid.VideoStandard = 6 Then
              NTSC = True
            Else
              NTSC = False
            End If
            Exit For
          Next mobjVid
        Case "SYSTEM"
          If Server.Computers.Count > 0 Then
            ' The computer at index 1 stands in for the whole system.
            mobjComputer = Server.Computers.Item(1)
            For Each mobjVid In mobjComputer.VideoInputDevices
              If mobjVid.VideoStandard = 0 Or _
              mobjVid.VideoStandard = 2 Or _
              mobjVid.VideoStandard = 4 Or _
              mobjVid.VideoStandard = 6 Then
                NTSC = True
              Else
                NTSC = False
              End If
              Exit For
            Next mobjVid
          Else
            NTSC = True
          End If
        Case "VIDEOINPUTDEVICE"
          ' Only the device with this node's VideoInputDeviceID is checked; if it is not found,
          ' the answer stays False.
          mobjVid = mobjMyServer.Computers.Item(msComputerName).VideoInputDevices.GetVIDByVID_ID(VideoInputDeviceID)
          If Not mobjVid Is Nothing Then
            If mobjVid.VideoStandard = 0 Or _
            mobjVid.VideoStandard = 2 Or _
            mobjVid.VideoStandard = 4 Or _
            mobjVid.VideoStandard = 6 Then
              NTSC = True
            Else
              NTSC = False
            End If
          End If
        Case Else
          mobjComputer = Server.Computers.Item(msComputerName)
          ' For a camera port, the board number of its input is narrowed to Short and paired with
          ' the computer ID to find the device, whose standard code decides the answer.
          miVideoStandard = mobjComputer.VideoInputDevices.GetVIDByID(mobjComputer.ComputerId, CType(VideoInputDeviceBoardNumber, Short)).VideoStandard
          If miVideoStandard = 0 Or _
          miVideoStandard = 2 Or _
          miVideoStandard = 4 Or _
          miVideoStandard = 6 Then
            NTSC = True
          Else
            NTSC = False
          End If
      End Select
      mobjVid = Nothing
      mobjComputer = Nothing

    End Get
  End Property

  Public ReadOnly Property PAL() As Boolean
    Get
      ' Simply the negation of NTSC, so every case where NTSC falls back to False, such as a
      ' computer with no devices, reads as PAL.
      PAL = Not NTSC
    End Get
  End Property

  Public Property Description() As String
    Get
      Description = msCameraDescription
    End Get
    Set(ByVal Value As String)
      msCameraDescription = Value
    End Set
  End Property

  ''' <summary>
  ''' Must be set before MaxFrameRateMinute runs for a camera port, because that path reads the
  ''' maximum frames per second from this table.
  ''' </summary>
  Friend WriteOnly Property VideoInputDeviceTypes() As dsVideoInputDeviceTypes
    Set(ByVal Value As dsVideoInputDeviceTypes)
      mobjVideoInputDeviceTypes = Value
    End Set
  End Property

  Public Property Server() As dsSystem
    Get
      Server = mobjMyServer
    End Get
    Set(ByVal Value As dsSystem)
      mobjMyServer = Value
    End Set
  End Property

  Public ReadOnly Property VideoInputDeviceBoardNumber() As Integer
    Get
      ' SyncLock on the instance is re-entrant for the same thread, so the nested lock reached
      ' through InputNumOnVAU_ZeroBased does not block. Returns 0 when no camera inputs object is
      ' attached.
      SyncLock Me
        If Not mobjCameraInputs Is Nothing Then
          VideoInputDeviceBoardNumber = mobjCameraInputs.Item(msCameraPortName).VideoInputDeviceNumber
        Else
          VideoInputDeviceBoardNumber = 0
        End If
      End SyncLock
    End Get
  End Property

  Public ReadOnly Property PortNumber() As Integer
    Get
      ' Both this and TCPIPAddress read the computer entry named by ComputerName, so that name
      ' must match a computer in the server's collection.
      PortNumber = mobjMyServer.Computers.Item(msComputerName).PortNumber
    End Get
  End Property

  Public ReadOnly Property TCPIPAddress() As String
    Get
      TCPIPAddress = mobjMyServer.Computers.Item(msComputerName).TCPIPAddress
    End Get
  End Property


  ''' <summary>
  ''' This shared collection is the path for every per-port lookup and every folder-level default in
  ''' this class.
  ''' </summary>
  Friend WriteOnly Property CameraInputs() As dsCameraInputs
    Set(ByVal Value As dsCameraInputs)
      mobjCameraInputs = Value
    End Set
  End Property

  Public ReadOnly Property MotionRecordSchedule() As dsRecordSchedules
    Get
      ' Folder nodes share the collection-wide motion schedule, while a camera port gets its own
      ' item's schedule.
      Select Case msCameraPortName
        Case "VIDEOINPUTDEVICE", "SYSTEM", "COMPUTER"
          MotionRecordSchedule = mobjCameraInputs.MotionSchedule()
          Exit Property
      End Select

      MotionRecordSchedule = mobjCameraInputs.Item(msCameraPortName).MotionSchedule

    End Get
  End Property

  Public ReadOnly Property ContinuousRecordSchedule() As dsRecordSchedules
    Get
      ' Same split as MotionRecordSchedule, applied to the continuous recording schedule.
      Select Case msCameraPortName
        Case "VIDEOINPUTDEVICE", "SYSTEM", "COMPUTER"
          ContinuousRecordSchedule = mobjCameraInputs.ContinuousSchedule()
          Exit Property
      End Select

      ContinuousRecordSchedule = mobjCameraInputs.Item(msCameraPortName).ContinuousSchedule

    End Get
  End Property


  ''' <summary>
  ''' For folder nodes, returns the collection's default input detail, chosen with the WAVELetFolder
  ''' answer. Its NTSC flag starts True and becomes False when the relevant computer, or any
  ''' computer for SYSTEM, uses one of the three PAL standards. For a camera port, the detail is
  ''' first reloaded through ResetDetails and then returned.
  ''' </summary>
  Public ReadOnly Property Details() As dsCameraInput
    Get

      ' Any runtime error below jumps to ErrorHandler, so the caller gets Nothing instead of an
      ' exception.
      On Error GoTo ErrorHandler

      Dim mobjCameraInput As dsCameraInput
      Dim mobjComputer As dsComputer
      Dim mobjVideoInputDevice As dsVideoInputDevice
      Dim bNTSCCapable As Boolean


      Select Case msCameraPortName
        Case "VIDEOINPUTDEVICE", "SYSTEM", "COMPUTER"
          Details = mobjCameraInputs.GetDefaultDataInput(WAVELetFolder)
          bNTSCCapable = True

          Select Case msCameraPortName
            Case "VIDEOINPUTDEVICE"
              ' This branch finds the device in the server-wide device list rather than under the
              ' named computer, then finds its owning computer by the device's computer ID.
              mobjVideoInputDevice = mobjMyServer.VideoInputDevices.GetVIDByVID_ID(VideoInputDeviceID)
              If Not mobjVideoInputDevice Is Nothing Then
                mobjComputer = mobjMyServer.Computers.GetByComputerID(mobjVideoInputDevice.ComputerID)
                If Not mobjComputer Is Nothing Then
                  If mobjComputer.VideoStandard = dsComputer.dsVideoStandard.PAL Or _
                  mobjComputer.VideoStandard = dsComputer.dsVideoStandard.PAL_704x288 Or _
                  mobjComputer.VideoStandard = dsComputer.dsVideoStandard.PAL_704x576 Then
                    bNTSCCapable = False
                  End If
                  mobjComputer = Nothing
                End If
                mobjVideoInputDevice = Nothing
              End If
            Case "SYSTEM"
              ' One PAL computer anywhere is enough to mark the system default as not NTSC, which
              ' is why the loop exits early.
              For Each mobjComputer In mobjMyServer.Computers
                If mobjComputer.VideoStandard = dsComputer.dsVideoStandard.PAL Or _
                mobjComputer.VideoStandard = dsComputer.dsVideoStandard.PAL_704x288 Or _
                mobjComputer.VideoStandard = dsComputer.dsVideoStandard.PAL_704x576 Then
                  bNTSCCapable = False
                  Exit For
                End If
              Next mobjComputer
              mobjComputer = Nothing
            Case "COMPUTER"
              mobjComputer = mobjMyServer.Computers.GetComputerByName(msComputerName)
              If Not mobjComputer Is Nothing Then
                If mobjComputer.VideoStandard = dsComputer.dsVideoStandard.PAL Or _
                mobjComputer.VideoStandard = dsComputer.dsVideoStandard.PAL_704x288 Or _
                mobjComputer.VideoStandard = dsComputer.dsVideoStandard.PAL_704x576 Then
                  bNTSCCapable = False
                End If
                mobjComputer = Nothing
              End If
          End Select
          ' The flag is written onto the returned detail object itself.
          Details.NTSC = bNTSCCapable
          Exit Property
      End Select

      If Not mobjCameraInputs Is Nothing Then
        ' ResetDetails reloads the item's detail and refreshes the cached PTZ type ID as a side
        ' effect, before the fresh detail is returned.
        ResetDetails()
        Details = mobjCameraInputs.Item(msCameraPortName).InputDetail
      Else
        Details = Nothing
      End If

      Exit Property

ErrorHandler:
      mobjCameraInput = Nothing
      Details = Nothing

    End Get
  End Property

  Public Property CameraID() As Integer
    Get
      CameraID = mlCameraId
    End Get
    Set(ByVal Value As Integer)
      mlCameraId = Value
    End Set
  End Property

  Public Property PTZCamera() As Boolean
    Get
      PTZCamera = mbPTZCamera
    End Get
    Set(ByVal Value As Boolean)
      mbPTZCamera = Value
    End Set
  End Property

  Public Property CoviCamera() As Boolean
    Get
      CoviCamera = mbCoviCamera
    End Get
    Set(ByVal NewValue As Boolean)
      mbCoviCamera = NewValue
    End Set
  End Property

  ''' <summary>
  ''' Returns the cached ID when it is set. Otherwise, for a PTZ camera, it reloads the details,
  ''' which fills the cache, and returns the field. Non-PTZ cameras give 0 without touching storage.
  ''' If the reload finds the input is not PTZ, the field's current value is returned, which is 0
  ''' unless it was set earlier.
  ''' </summary>
  Public ReadOnly Property PTZTypeId() As Short
    Get
      'gets the PTZTypeId - either from the object that was saved in memory
      'or by getting the details from the DB.
      If mbPTZTypeIDSet = True Then
        PTZTypeId = miPTZTypeId
      Else
        If PTZCamera = True Then
          ResetDetails()
          PTZTypeId = miPTZTypeId
        Else
          PTZTypeId = 0
        End If
      End If
    End Get
  End Property

  Public ReadOnly Property PTZType() As dsPTZType
    Get
      Dim mobjPTZType As dsPTZType = Nothing

      'this gets a dsptztype object and returns it. This returns 
      'details from the db if nothing has changed - otherwise it gets
      'the object in memory.

      'if the PTZTypeID is not set then
      'reset the details only if it is a PTZ camera.
      On Error Resume Next
      ' Errors are suppressed from here on, so a failed reload or a failed type lookup leaves the
      ' result Nothing.
      If mbPTZTypeIDSet = False Then
        If Me.PTZCamera = True Then
          ResetDetails()
        End If
      End If

      If mbPTZTypeIDSet = True Then
        ' Maps the cached numeric ID to a type object through the server's PTZ type list.
        mobjPTZType = mobjMyServer.PTZTypes.GetByNumber(miPTZTypeId)
      End If

      PTZType = mobjPTZType
      mobjPTZType = Nothing
    End Get
  End Property

  Public Property ComputerName() As String
    Get
      ComputerName = msComputerName
    End Get
    Set(ByVal Value As String)
      ' Stored trimmed, so lookups by ComputerName ignore leading and trailing spaces in what
      ' callers set.
      msComputerName = Trim(Value)
    End Set
  End Property

  Public Property ActiveDate() As Date
    Get
      ActiveDate = mdteActiveDate
    End Get
    Set(ByVal Value As Date)
      mdteActiveDate = Value
    End Set
  End Property

  Public Property CameraPortName() As String
    Get
      CameraPortName = msCameraPortName
    End Get
    Set(ByVal Value As String)
      ' Trimmed because the port name is compared with the fixed folder names and is also used as
      ' the key into the camera inputs collection.
      msCameraPortName = Trim(Value)
    End Set
  End Property

  Public Property CameraName() As String
    Get
      CameraName = msCameraName
    End Get
    Set(ByVal Value As String)
      msCameraName = Trim(Value)
    End Set
  End Property

  ''' <summary>
  ''' For the VIDEOINPUTDEVICE node, the value from the setter is returned. For a camera port, the
  ''' value comes from the camera input item, and the setter's value is not used. If the port is not
  ''' an item, the getter returns the Short default 0.
  ''' </summary>
  Public Property VideoInputDeviceID() As Short
    Get
      If msCameraPortName = "VIDEOINPUTDEVICE" Then
        VideoInputDeviceID = miVideoInputDeviceId
      ElseIf mobjCameraInputs.InputExists(msCameraPortName) = True Then
        VideoInputDeviceID = mobjCameraInputs.Item(msCameraPortName).VideoInputDeviceID
      End If
    End Get
    Set(ByVal Value As Short)
      miVideoInputDeviceId = Value
    End Set
  End Property

  Public ReadOnly Property InputNumOnVAU_ZeroBased() As Short
    Get
      SyncLock Me
        ' Wrapped in SyncLock so that the board number and input number are read under one lock on
        ' this instance.
        InputNumOnVAU_ZeroBased = CalcCameraInputNumber() - 1
      End SyncLock
    End Get
  End Property

  Public ReadOnly Property InputNumOnVAU_OneBased() As Short
    Get
      InputNumOnVAU_OneBased = CalcCameraInputNumber()
    End Get
  End Property

  Public ReadOnly Property VideoInputNumber() As Short
    Get
      SyncLock Me
        If Not mobjCameraInputs Is Nothing Then
          If mobjCameraInputs.InputExists(msCameraPortName) = True Then
            ' When the port is not an item, including the folder nodes, nothing is assigned and
            ' the Short default 0 is returned.
            VideoInputNumber = mobjCameraInputs.Item(msCameraPortName).VideoInputNumber
          End If
        Else
          VideoInputNumber = 0
        End If
      End SyncLock
    End Get
  End Property

  ''' <summary>
  ''' Errors are swallowed, so a missing item or a failing preset call is silent. The preset is
  ''' stored against this camera's ID.
  ''' </summary>
  Public Sub PTZPresetSet(ByVal PresetNumber As Short)
    On Error Resume Next
    Dim mobjCameraInput As dsCameraInputTop
    mobjCameraInput = mobjCameraInputs.Item(msCameraPortName)
    If Not mobjCameraInput Is Nothing Then
      mobjCameraInput.PTZPresetSet(PresetNumber, CameraID)
    End If
  End Sub

  ''' <summary>
  ''' Estimates the frames per minute available to one camera. A device's maximum rate is scaled by
  ''' 5/6 for odd standard codes 1, 3, 5 and 7, then shared equally among the enabled cameras on
  ''' that device. Folder nodes take the lowest such share across the devices in scope. For example,
  ''' a device rated 30 with an odd code drops to 25, and with 4 enabled cameras gives 6.25 fps,
  ''' which becomes 375 per minute.
  ''' </summary>
  Public Function MaxFrameRateMinute() As Short

    Dim miNumEnabled As Short
    Dim mdblFrameRate As Double
    Dim mdblTmp As Double
    Dim miMaxFrameRate As Short
    Dim mobjCameraInput As dsCameraInputTop
    Dim mobjComputer As dsComputer
    Dim mobjVideoInputDevice As dsVideoInputDevice
    Dim miVID As Short

    Select Case msCameraPortName
      Case "COMPUTER"
        'do for each vid on the computer take the lowest fps
        mdblFrameRate = 50000

        mobjComputer = mobjMyServer.Computers.Item(ComputerName)
        For Each mobjVideoInputDevice In mobjComputer.VideoInputDevices
          If mobjVideoInputDevice.UsedForCapture = True Then
            miMaxFrameRate = mobjVideoInputDevice.VideoInputDeviceType.MaxFrameRate
            If mobjVideoInputDevice.VideoStandard = 1 Or _
            mobjVideoInputDevice.VideoStandard = 3 Or _
            mobjVideoInputDevice.VideoStandard = 5 Or _
            mobjVideoInputDevice.VideoStandard = 7 Then
              ' Multiplying by 5/6 gives a Double, which CType rounds back to Short; 30 becomes
              ' 25, and 15 becomes 12.5, which rounds to the even value 12.
              miMaxFrameRate = CType(miMaxFrameRate * (5 / 6), Short)
            End If
            miNumEnabled = mobjCameraInputs.NumEnabledCameras(mobjVideoInputDevice.VideoInputDeviceID)
            If miNumEnabled > 0 Then
              'work out fps for this device
              mdblTmp = miMaxFrameRate / miNumEnabled
              'if lower than last one recorded then rec this one
              If mdblTmp < mdblFrameRate Then
                mdblFrameRate = mdblTmp
              End If
            End If
          End If
        Next mobjVideoInputDevice

        ' 50000 is still present only if no capturing device with enabled cameras was seen, and
        ' that case is reported as 0.
        If mdblFrameRate = 50000 Then
          mdblFrameRate = 0
        End If
        mobjComputer = Nothing
        mobjVideoInputDevice = Nothing

      Case "VIDEOINPUTDEVICE"
        'theres is only one vid up for consider and one camera
        mobjComputer = mobjMyServer.Computers.Item(msComputerName)
        ' The device is found by ID on the named computer, and the same lookup is repeated for
        ' each standard test.
        miMaxFrameRate = mobjComputer.GetDeviceById(VideoInputDeviceID).VideoInputDeviceType.MaxFrameRate
        If mobjComputer.GetDeviceById(VideoInputDeviceID).VideoStandard = 1 Or _
        mobjComputer.GetDeviceById(VideoInputDeviceID).VideoStandard = 3 Or _
        mobjComputer.GetDeviceById(VideoInputDeviceID).VideoStandard = 5 Or _
        mobjComputer.GetDeviceById(VideoInputDeviceID).VideoStandard = 7 Then
          miMaxFrameRate = CType(miMaxFrameRate * (5 / 6), Short)
        End If
        mobjComputer = Nothing
        miNumEnabled = mobjCameraInputs.NumEnabledCameras(Me.VideoInputDeviceID)
        ' A device with no enabled cameras gives 0 instead of dividing by zero.
        If miNumEnabled > 0 Then
          mdblFrameRate = miMaxFrameRate / miNumEnabled
        Else
          mdblFrameRate = 0
        End If
      Case "SYSTEM"

        miMaxFrameRate = 60
        mdblFrameRate = 50000

        ' Walks every device on every computer, keeping the lowest per-camera share, with the same
        ' 50000 marker as the COMPUTER case.
        For Each mobjComputer In mobjMyServer.Computers
          For Each mobjVideoInputDevice In mobjComputer.VideoInputDevices
            If mobjVideoInputDevice.UsedForCapture = True Then
              miMaxFrameRate = mobjVideoInputDevice.VideoInputDeviceType.MaxFrameRate
              If mobjVideoInputDevice.VideoStandard = 1 Or _
              mobjVideoInputDevice.VideoStandard = 3 Or _
              mobjVideoInputDevice.VideoStandard = 5 Or _
              mobjVideoInputDevice.VideoStandard = 7 Then
                miMaxFrameRate = CType(miMaxFrameRate * (5 / 6), Short)
              End If
              miNumEnabled = mobjCameraInputs.NumEnabledCameras(mobjVideoInputDevice.VideoInputDeviceID)
              If miNumEnabled > 0 Then
                'work out fps for this device
                mdblTmp = miMaxFrameRate / miNumEnabled
                'if lower than last one recorded then rec this one
                If mdblTmp < mdblFrameRate Then
                  mdblFrameRate = mdblTmp
                End If
              End If
            End If
          Next mobjVideoInputDevice
        Next mobjComputer

        If mdblFrameRate = 50000 Then
          mdblFrameRate = 0
        End If

        mobjVideoInputDevice = Nothing
        mobjComputer = Nothing
        miNumEnabled = mobjMyServer.ActiveCameras.Count
      Case Else
        mobjCameraInput = mobjCameraInputs.Item(msCameraPortName)
        ' Camera ports take the maximum from the device type table by device name, and take the
        ' PAL flag from the input detail rather than from the numeric standard code.
        miMaxFrameRate = mobjVideoInputDeviceTypes.GetMaxFramesPerSec(mobjCameraInput.InputDetail.VideoInputDeviceName)
        If mobjCameraInput.InputDetail.PAL = True Then
          miMaxFrameRate = CType(miMaxFrameRate * (5 / 6), Short)
        End If
        mobjCameraInput = Nothing
        miVID = mobjCameraInputs.Item(msCameraPortName).VideoInputDeviceID
        miNumEnabled = mobjCameraInputs.NumEnabledCameras(miVID)
        If miNumEnabled > 0 Then
          mdblFrameRate = miMaxFrameRate / miNumEnabled
        Else
          mdblFrameRate = 0
        End If
    End Select

    'convert to a FPS/min
    mdblFrameRate = mdblFrameRate * 60
    ' Conversion to Short rounds to the nearest whole number, with exact halves going to the even
    ' neighbour. For example, 30 fps over 7 cameras is about 257.14 per minute, stored as 257.
    mdblFrameRate = CType(mdblFrameRate, Short)

    MaxFrameRateMinute = CType(mdblFrameRate, Short)

  End Function

  Public Sub UndoChanges()
    ' Folder nodes have nothing to undo in this class.
    Select Case msCameraPortName
      Case "VIDEOINPUTDEVICE", "SYSTEM", "COMPUTER"
        Exit Sub
    End Select

    mobjCameraInputs.Item(msCameraPortName).UndoChanges()
    ' On databases that pass the 2.0.0 version check, the server's tour collection is also undone
    ' when it is not empty.
    If mobjMyServer.DatabaseInfo.DatabaseVersionCheck("2.0.0") = True Then
      With PTZTours
        If .Count > 0 Then
          .UndoChanges()
        End If
      End With
    End If
  End Sub

  ''' <summary>
  ''' Returns the existing active camera collection for the named computer, for the whole system, or
  ''' for one device. An unknown device or a camera port gets a new, empty collection instead.
  ''' </summary>
  Public Function CamerasInFolder() As dsActiveCameras
    Dim mobjActiveCameras As dsActiveCameras
    Dim mobjVideoInputDevice As dsVideoInputDevice
    mobjActiveCameras = Nothing
    mobjVideoInputDevice = Nothing
    Select Case msCameraPortName
      Case "COMPUTER"
        'Get all active cameras
        mobjActiveCameras = mobjMyServer.Computers.Item(msComputerName).ActiveCameras
      Case "SYSTEM"
        mobjActiveCameras = mobjMyServer.ActiveCameras
      Case "VIDEOINPUTDEVICE"
        mobjVideoInputDevice = mobjMyServer.Computers.Item(msComputerName).VideoInputDevices.GetVIDByVID_ID(VideoInputDeviceID)
        If mobjVideoInputDevice Is Nothing Then
          mobjActiveCameras = New dsActiveCameras
        Else
          mobjActiveCameras = mobjVideoInputDevice.ActiveCameras
        End If
      Case Else
        mobjActiveCameras = New dsActiveCameras
    End Select
    If mobjVideoInputDevice Is Nothing = False Then
      mobjVideoInputDevice = Nothing
    End If
    CamerasInFolder = mobjActiveCameras
    mobjActiveCameras = Nothing
  End Function

  ''' <summary>
  ''' For folder nodes, collection-wide defaults are saved only when CameraPage is above zero, keyed
  ''' by computer ID, 0 for the system, or the device ID. For a camera port, only the parts whose
  ''' Changed flags are set are saved, cached name, description and PTZ fields are refreshed, the
  ''' server is told about a rename, and PTZ tours are saved or deleted. CameraPage defaults to 0,
  ''' which makes the folder branches save nothing.
  ''' </summary>
  Public Sub SaveData(ByVal SetAsDefault As Boolean, Optional ByVal CameraPage As dsCameraPage = 0)
    Dim mobjCameraInput As dsCameraInputTop
    Dim strLastAction As String = ""
    Dim strNewCameraName As String
    Dim strOldCameraName As String
    Dim bPTZDetailsChanged As Boolean = False
    Dim bSaveFailed As Boolean = False
    Dim mobjComputer As dsComputer
    Dim mobjPTZTours As dsPTZTours

    ' SaveDataError distinguishes a notification failure from any other failure by looking at
    ' strLastAction.
    On Error GoTo SaveDataError
    mobjCameraInput = Nothing

    VAUNotificationRequired = False

    mobjComputer = Nothing

    Select Case msCameraPortName
      Case "COMPUTER"
        If CInt(CameraPage) > 0 Then
          'save data may be called from emit selector or some other part of program
          mobjCameraInputs.SaveData("COMPUTER", CShort(mobjMyServer.Computers(msComputerName).ComputerID), SetAsDefault, CShort(CameraPage))

          ' Records the named computer's address for notification before the camera details object
          ' is reset.
          mobjMyServer.IPCameras.SetVAUIPAddressForNotification(mobjMyServer.Computers(msComputerName).TCPIPAddress)

          'Doesnt matter if we reset the notification for the same ip twice (or computer vau, system etc)
          mobjMyServer.IPCameras.ResetCameraDetailsObject()

          If mobjMyServer.DatabaseInfo.DatabaseVersionCheck("4.0.0.0") Then
            ' strLastAction marks the notification step so the error handler can tell its failure
            ' apart from a data save failure. It is cleared as soon as the step finishes.
            strLastAction = "NotifyVAU"
            VAUNotificationRequired = True
            strLastAction = ""
          End If
        End If
      Case "SYSTEM"
        If CInt(CameraPage) > 0 Then
          mobjCameraInputs.SaveData("SYSTEM", 0, SetAsDefault, CShort(CameraPage))

          'Doesnt matter if we reset the notification for the same ip twice (or computer vau, system etc)
          mobjMyServer.IPCameras.ResetCameraDetailsObject()

          If mobjMyServer.DatabaseInfo.DatabaseVersionCheck("4.0.0.0") Then
            strLastAction = "NotifyVAU"
            VAUNotificationRequired = True
            strLastAction = ""
          End If
        End If

      Case "VIDEOINPUTDEVICE"
        If CInt(CameraPage) > 0 Then
          mobjCameraInputs.SaveData("VIDEOINPUTDEVICE", VideoInputDeviceID, SetAsDefault, CShort(CameraPage))

          Dim mobjVideoInputDevice As dsVideoInputDevice
          mobjVideoInputDevice = mobjMyServer.VideoInputDevices.GetVIDByVID_ID(VideoInputDeviceID)

          If Not mobjVideoInputDevice Is Nothing Then
            ' The notification address comes from the device's own computer, found by the device's
            ' computer name, not from ComputerName.
            mobjMyServer.IPCameras.SetVAUIPAddressForNotification(mobjMyServer.Computers.Item(mobjVideoInputDevice.ComputerName).TCPIPAddress)

            If mobjMyServer.DatabaseInfo.DatabaseVersionCheck("4.0.0.0") Then
              strLastAction = "NotifyVAU"
              VAUNotificationRequired = True
              strLastAction = ""
            End If

            mobjVideoInputDevice = Nothing
          End If

          'Doesnt matter if we reset the notification for the same ip twice (or computer vau, system etc)
          mobjMyServer.IPCameras.ResetCameraDetailsObject()
        End If

      Case Else

        'Get camera object
        mobjCameraInput = mobjCameraInputs.Item(msCameraPortName)

        With mobjCameraInput

          'Get schedule for camera - if something has changed then save it
          If .ContinuousSchedule.Changed Then
            .SaveContinuousSchedule(SetAsDefault)  'should only be saving schedule from here!
          End If
          If .MotionSchedule.Changed Then
            .SaveMotionSchedule(SetAsDefault)      'should only be saving schedule from here!
          End If
          'Get details - if something has changed then save it

          If .DetailChanged = True Then
            ' The old name stays empty unless the item reports a name change, and it is captured
            ' before SaveDetail runs.
            strOldCameraName = ""
            If .CameraNameChanged = True Then
              strOldCameraName = .GetOriginalCameraName
            End If

            .SaveDetail(SetAsDefault)
            ' Cached name and description are refreshed from the detail just saved, so this object
            ' matches storage.
            msCameraName = .InputDetail.CameraName
            Me.Description = .InputDetail.Description

            If Me.mobjMyServer.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then

              ' Turning PTZ off on a camera that was PTZ is remembered, so the tours block below
              ' deletes this camera's tours instead of saving them.
              If mbPTZCamera = True And (.InputDetail.PTZCamera = False) Then
                bPTZDetailsChanged = True
              End If
              mbPTZCamera = .InputDetail.PTZCamera
              miPTZTypeId = .InputDetail.PTZType
              mbPTZTypeIDSet = True

            End If
            'call generic function in myserver object
            strNewCameraName = msCameraName
            ' Called on every detail save, with an empty old name when the name did not change.
            mobjMyServer.ChangeCameraName(strOldCameraName, strNewCameraName)

            If Me.mobjMyServer.DatabaseInfo.DatabaseVersionCheck("4.0.0.0") Then
              strLastAction = "NotifyVAU"
              VAUNotificationRequired = True
              strLastAction = ""
            End If

          End If

        End With

        If Me.mobjMyServer.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then

          mobjPTZTours = PTZTours
          With mobjPTZTours
            If .Count > 0 Then
              If bPTZDetailsChanged Then
                mobjPTZTours = Nothing
                ' Tours are deleted by camera ID through a fresh PTZToursAll call on the server.
                mobjMyServer.PTZToursAll.DeleteAllPTZTours(mlCameraId)
              Else
                ' Otherwise the tour collection is saved only when it reports changes.
                If .Changed Then
                  .SaveData()
                End If
                mobjPTZTours = Nothing
              End If
            End If
          End With
        End If
    End Select

    If Not mobjCameraInput Is Nothing Then
      mobjCameraInput = Nothing
    End If

    ' Raised only after all saving is done, so a caller can tell from error number vbObjectError +
    ' 100 that the camera was saved but notification failed.
    If bSaveFailed Then
      'camera saved - notify VAU failed
      'raise an error.
      Err.Raise(vbObjectError + 100, "communication", "notify vau failed")
    End If

    Exit Sub

SaveDataError:

    ' An error during the notification step sets bSaveFailed, and Resume Next continues from the
    ' statement after the one that failed.
    If strLastAction = "NotifyVAU" Then
      bSaveFailed = True
      Resume Next
    End If

    ' Any other error is re-raised with this method appended to its source, so the chain of
    ' callers stays visible.
    Err.Raise(Err.Number, Err.Source & "->solleVan.dsActiveCamera.SaveData", Err.Description)

  End Sub

  Public Function CameraNameChanged() As Boolean

    'sharper logic - if just check if camera object is there, the code can throw a hidden error
    'this kills change detection logic as called again when you click OK!
    If mobjCameraInputs.InputExists(Me.msCameraPortName) Then
      CameraNameChanged = mobjCameraInputs.Item(msCameraPortName).CameraNameChanged
    End If

  End Function

  Public Function OriginalCameraName() As String
    ' Returns Nothing when the port is not an item.
    If mobjCameraInputs.InputExists(Me.msCameraPortName) Then
      OriginalCameraName = mobjCameraInputs.Item(msCameraPortName).GetOriginalCameraName
    Else
      OriginalCameraName = Nothing
    End If
  End Function

  Public Function AdjustVideoChanged() As Boolean
    ' False when no camera inputs object is attached or the port has no item; otherwise the item's
    ' own flag.
    If mobjCameraInputs Is Nothing Then
      AdjustVideoChanged = False
    ElseIf mobjCameraInputs.InputExists(Me.msCameraPortName) Then
      AdjustVideoChanged = mobjCameraInputs.Item(msCameraPortName).AdjustVideoChanged
    Else
      AdjustVideoChanged = False
    End If
  End Function

  Public Function AdjustInputChanged() As Boolean
    ' Same guards as AdjustVideoChanged, reading the item's input flag instead.
    If mobjCameraInputs Is Nothing Then
      AdjustInputChanged = False
    ElseIf mobjCameraInputs.InputExists(Me.msCameraPortName) Then
      AdjustInputChanged = mobjCameraInputs.Item(msCameraPortName).AdjustInputChanged
    Else
      AdjustInputChanged = False
    End If
  End Function

  Public Function PTZDetailsChanged() As Boolean
    ' Folder nodes never report PTZ changes. Camera ports read the item directly, without an
    ' InputExists check.
    If mobjCameraInputs Is Nothing Or msCameraPortName = "VIDEOINPUTDEVICE" Or _
        msCameraPortName = "COMPUTER" Or msCameraPortName = "SYSTEM" Then
      PTZDetailsChanged = False
      Exit Function
    End If

    PTZDetailsChanged = mobjCameraInputs.Item(msCameraPortName).PTZDetailsChanged
  End Function

  Public Function Changed() As Boolean
    Dim mobjCameraInput As dsCameraInputTop
    Dim mobjPTZTours As dsPTZTours = Nothing

    ' Folder nodes always report True.
    If msCameraPortName = "VIDEOINPUTDEVICE" Or _
      msCameraPortName = "COMPUTER" Or _
      msCameraPortName = "SYSTEM" Then
      Changed = True
      Exit Function
    End If

    Changed = False

    ' A camera port counts as changed if its detail or either of its schedules changed.
    If Not mobjCameraInputs Is Nothing Then
      mobjCameraInput = mobjCameraInputs.Item(msCameraPortName)

      With mobjCameraInput
        If .DetailChanged Then
          Changed = True
        ElseIf .ContinuousSchedule.Changed Then
          Changed = True
        ElseIf .MotionSchedule.Changed Then
          Changed = True
        End If
      End With
    End If

    If Changed = False Then
      ' Only when nothing else changed does a PTZ camera with a server attached ask the server's
      ' tour collection.
      If Me.PTZCamera = True Then
        If mobjMyServer Is Nothing = False Then
          Changed = Me.PTZTours.Changed()
        End If

      End If 'PTZ Camera Test
    End If 'Changed = False Test

  End Function

  ''' <summary>
  ''' Reloads the camera input item's detail and refreshes the PTZ cache from it. A PTZ input caches
  ''' its type ID, while a non-PTZ input clears the set flag and leaves the old ID in the field.
  ''' Folder nodes have no item and are skipped.
  ''' </summary>
  Private Sub ResetDetails()

    'note - when ptz types become dynamic - this call will require a
    'rescan of the PTZ types - perhaps if the PTZ types are set as dynamic
    'a boolean value in the AX update dll will also be check
    'if the dll PTZ types have been updated

    Select Case msCameraPortName
      Case "VIDEOINPUTDEVICE", "SYSTEM", "COMPUTER"
        Exit Sub
    End Select

    mobjCameraInputs.Item(msCameraPortName).KillDetail()
    mobjCameraInputs.Item(msCameraPortName).GetDetail()
    If mobjCameraInputs.Item(msCameraPortName).InputDetail.PTZCamera = True Then
      miPTZTypeId = mobjCameraInputs.Item(msCameraPortName).InputDetail.PTZType
      mbPTZTypeIDSet = True
    Else
      mbPTZTypeIDSet = False
    End If

  End Sub

  ''' <summary>
  ''' Adds a rule with an empty last argument to the collection-wide continuous schedule for folder
  ''' nodes, or to the item's own schedule for a camera port.
  ''' </summary>
  Public Sub AddContinuousStorageSchedule(ByVal StartOfWeek As Short, ByVal EndOfWeek As Short, ByVal Rule As Short)
    Select Case msCameraPortName
      Case "VIDEOINPUTDEVICE", "SYSTEM", "COMPUTER"
        mobjCameraInputs.ContinuousSchedule.Add(StartOfWeek, EndOfWeek, Rule, "")
        Exit Sub
    End Select
    mobjCameraInputs.Item(msCameraPortName).ContinuousSchedule.Add(StartOfWeek, EndOfWeek, Rule, "")
  End Sub

  ''' <summary>
  ''' Same routing as AddContinuousStorageSchedule, applied to the motion schedule.
  ''' </summary>
  Public Sub AddMotionStorageSchedule(ByVal StartOfWeek As Short, ByVal EndOfWeek As Short, ByVal Rule As Short)
    Select Case msCameraPortName
      Case "VIDEOINPUTDEVICE", "SYSTEM", "COMPUTER"
        mobjCameraInputs.MotionSchedule.Add(StartOfWeek, EndOfWeek, Rule, "")
        Exit Sub
    End Select
    mobjCameraInputs.Item(msCameraPortName).MotionSchedule.Add(StartOfWeek, EndOfWeek, Rule, "")
  End Sub

  Public Sub ContinuousRecordScheduleReset()
    ' Folder nodes reset the collection-wide schedule, and camera ports reset their item's own
    ' schedule.
    Select Case msCameraPortName
      Case "VIDEOINPUTDEVICE", "SYSTEM", "COMPUTER"
        mobjCameraInputs.ContinuousScheduleReset()
        Exit Sub
    End Select
    mobjCameraInputs.Item(msCameraPortName).ResetContinuousSchedule()
  End Sub

  Public Sub MotionRecordScheduleReset()
    ' Same split as ContinuousRecordScheduleReset, applied to the motion schedule.
    Select Case msCameraPortName
      Case "VIDEOINPUTDEVICE", "SYSTEM", "COMPUTER"
        mobjCameraInputs.MotionScheduleReset()
        Exit Sub
    End Select

    mobjCameraInputs.Item(msCameraPortName).ResetMotionSchedule()
  End Sub

  ''' <summary>
  ''' Each board takes a block of 32 inputs: board 2 with input 3 gives (2 - 1) * 32 + 3 = 35
  ''' one-based, or 34 zero-based. With no camera inputs object, both parts are 0 and the result is
  ''' -32.
  ''' </summary>
  Private Function CalcCameraInputNumber() As Short
    'should multiply by 32, not 16!
    'this was causing the bug in retrieving alarm input on dome cams installed on AIO16.
    'This means that the installer should set Number of alarm inputs to 32
    CalcCameraInputNumber = CType(((Me.VideoInputDeviceBoardNumber - 1) * 32) + Me.VideoInputNumber, Short)
  End Function

  Public Function AudioChannelServerConnected() As Boolean
    ' Reports the AllAudioServersProcessed flag of the audio server list that the server returns.
    AudioChannelServerConnected = mobjMyServer.GetAllAudioServers().AllAudioServersProcessed
  End Function

  Public Function AudioAssociationChanged(ByVal SelectedAudioServerIP As String, ByVal SelectedAudioChannel As Short) As Boolean
    ' The zero-based input number on the video unit is passed so the item can compare the
    ' selection with this camera's audio association. Returns False when there is no camera inputs
    ' object or no item.
    If mobjCameraInputs Is Nothing Then
      AudioAssociationChanged = False
    ElseIf mobjCameraInputs.InputExists(Me.msCameraPortName) Then
      AudioAssociationChanged = mobjCameraInputs.Item(msCameraPortName).AudioAssociationChanged(SelectedAudioServerIP, SelectedAudioChannel, Me.InputNumOnVAU_ZeroBased)
    Else
      AudioAssociationChanged = False
    End If
  End Function

  Public Function GetAssociatedAudioChannels() As dsAudioChannelInGroup
    Dim mcolAudioChannels As dsAudioChannelInGroup = Nothing
    ' AndAlso keeps InputExists from being called on Nothing. The result is Nothing when there is
    ' no camera inputs object or the port is not an item.
    If mobjCameraInputs Is Nothing = False AndAlso mobjCameraInputs.InputExists(Me.msCameraPortName) = True Then
      mcolAudioChannels = mobjCameraInputs.Item(msCameraPortName).GetAssociatedAudioChannels(Me.InputNumOnVAU_ZeroBased)
    End If
    GetAssociatedAudioChannels = mcolAudioChannels
    mcolAudioChannels = Nothing
  End Function


  ''' <summary>
  ''' Sets the starting state the other members rely on: not a Covi camera and no cached PTZ type.
  ''' </summary>
  Private Sub Class_Initialize_Renamed()
    mbCoviCamera = False
    mbPTZTypeIDSet = False
  End Sub

  Public Sub New()
    MyBase.New()
    ' Runs the initialisation routine once for each new instance.
    Class_Initialize_Renamed()
  End Sub

  ''' <summary>
  ''' Drops the references to the server, camera inputs and device types. Members that read them
  ''' need those references set again before use.
  ''' </summary>
  Friend Sub PrepareDestroy()
    If mobjVideoInputDeviceTypes Is Nothing = False Then
      mobjVideoInputDeviceTypes = Nothing
    End If
    If mobjMyServer Is Nothing = False Then
      mobjMyServer = Nothing
    End If

    If mobjCameraInputs Is Nothing = False Then
      mobjCameraInputs = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Clears the same three references as PrepareDestroy.
  ''' </summary>
  Private Sub Class_Terminate_Renamed()
    If mobjVideoInputDeviceTypes Is Nothing = False Then
      mobjVideoInputDeviceTypes = Nothing
    End If
    If mobjMyServer Is Nothing = False Then
      mobjMyServer = Nothing
    End If

    If mobjCameraInputs Is Nothing = False Then
      mobjCameraInputs = Nothing
    End If
  End Sub


End Class
