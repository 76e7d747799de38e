' Represents one video input board on a computer and holds its settings. It reaches into the
' shared dsSystem object for device types, active cameras, computers and user camera assignments,
' and tracks edits against a saved baseline. Most settings have a second field: MakeCopy fills it,
' UndoChanges restores from it, and Changed compares the two. Changed then also asks the camera
' inputs, the lazily built digital input device and the per-input fast storage rates. Camera
' inputs are addressed by a string key made from Key, the text CAM and the input number. The
' System and Inputs references must be assigned before most members are used, and MakeCopy should
' run after loading so that Changed and UndoChanges have a baseline to work against.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports solleVanFile
Imports ZalnoLin

''' <summary>
''' The ProgId attribute gives the class its name for COM clients that create it through interop.
''' </summary>
<ProgId("dsVideoInputDevice_NET.dsVideoInputDevice")> Public Class dsVideoInputDevice
    '-----------------------------------------------------------------
    '
    '   CLASS: dsVideoInputDevice
    '
    '   Description:
    '       DirectShow system video input device (board)
    '
    '-----------------------------------------------------------------
    '
    '   Private variables
    '
    'Constants
    Private Const KEYPART2 As String = "CAM" 'Part of collection key

    'Fast storage rate information for VideoInputDevices with cameras
    'For input signals lost, no motion etc
    Private marrFastStorageRate() As Integer
    ''' <summary>
    ''' Baseline copy of the fast storage rates, taken by SetFastStorageRates and MakeCopy.
    ''' FastStorageRateChanged and FastStorageRateChangedForInput compare the live array against it
    ''' index by index, and UndoChanges copies it back.
    ''' </summary>
    Private marrFastStorageRate2() As Integer

    'True if fast storage rates have been extracted from the database
    Private mbFastStorageRatePopulated As Boolean

    'DigitalIO for each Video Board
    Private mobjDigitalInputDevice As dsDigitalInputDevice

    'The VideoInputDevices
    'Reference to the dsSystem object that contains this server
    Private mobjMySystem As dsSystem 'The system object
    ''' <summary>
    ''' Filled on first use by ComputerName from the system's computer list, using the computer id,
    ''' and reused on later calls.
    ''' </summary>
    Private mobjComputer As dsComputer 'The computer object
    ''' <summary>
    ''' Camera inputs keyed by the composite input key, assigned through Inputs. InputActive,
    ''' InputDetail, InputDisabled, InputDisabledChanged, Changed, MakeCopy, UndoChanges,
    ''' InputsActiveChanged and RefreshActive use it without a Nothing check.
    ''' </summary>
    Private mobjInputs As dsCameraInputs 'Camera inputs to this server

    'The details of the VideoInputDevice
    Private miVideoInputDeviceTypeId As Integer
    ''' <summary>
    ''' Together with the device number this forms Key, so changing either changes every input key
    ''' derived from it.
    ''' </summary>
    Private mvarComputerID As Integer
    ''' <summary>
    ''' Database id of the board. ActiveCameras, CameraDetails and InputIsIPCamera use this id,
    ''' while Key uses the device number instead.
    ''' </summary>
    Private mvarVideoInputDeviceId As Short
    Private mvarVideoInputDeviceNumber As Short
    ''' <summary>
    ''' Stored and tracked only for change detection and undo. The MaxVideoInputs getter reports the
    ''' device type's camera count instead of this field.
    ''' </summary>
    Private mvarMaxVideoInputs As Short
    Private mvarVideoStandard As Short
    Private mvarVideoType As Short
    Private mvarFramesPerSecond As Short
    Private mvarUsedForCapture As Boolean
    Private mvarOSDBackGround As Short
    Private mvarDefaultOutputAlarmState As Short
    Private mvarXPressSerialNum As String
    Private mvarFrameServerSerialNum As String
    Private mvarFrameServerVersion As String

    Private mbAlarmStateOpen As Boolean

    ''' <summary>
    ''' Alarm frame settings are compared in FrameRateDataChanged, not in the first block of
    ''' Changed.
    ''' </summary>
    Private miFramesForAlarm As Short
    Private miMaxFramesOnAlarm As Short

    'String for holding misc config information from the client.
    'So far, this is for IP cameras holding device specific information (JVisioinIP Cameras currently.)
    Private msBoardMiscData1 As String

    'Copies of the data used to detect changes
    Private miFramesForAlarm2 As Short
    ''' <summary>
    ''' These second fields form the baseline written by MakeCopy and restored by UndoChanges.
    ''' Changed and the narrower change checks compare each one against its live counterpart.
    ''' </summary>
    Private miMaxFramesOnAlarm2 As Short
    Private miVideoInputDeviceTypeId2 As Integer
    Private msBoardMiscData1_2 As String
    Private mbAlarmStateOpen2 As Boolean
    Private mvarComputerId2 As Integer
    Private mvarVideoInputDeviceId2 As Short
    Private mvarVideoInputDeviceNumber2 As Short
    Private mvarMaxVideoInputs2 As Short
    Private mvarVideoStandard2 As Short
    Private mvarVideoType2 As Short
    Private mvarFramesPerSecond2 As Short
    Private mvarUsedForCapture2 As Boolean
    Private mvarOSDBackGround2 As Short
    Private mvarDefaultOutputAlarmState2 As Short
    Private mvarXPressSerialNum2 As String
    Private mvarFrameServerSerialNum2 As String
    Private mvarFrameServerVersion2 As String

    'Relay information
    Public Enum dsRelayConfig
        dsRelayConfigVidLoss = 0
        dsRelayConfigMotion = 1
    End Enum
    ''' <summary>
    ''' Set only through RelayConfig, which accepts the two enum members. The constructor starts it
    ''' and its baseline at video loss, so a new object reports no relay change.
    ''' </summary>
    Private mRelayConfig As dsRelayConfig
    ''' <summary>
    ''' Kept in the range 0 to 254 by RelayInterval. The constructor starts it and its baseline at
    ''' 5.
    ''' </summary>
    Private miRelayInterval As Short

    Private mRelayConfig2 As dsRelayConfig
    Private miRelayInterval2 As Short


    ''' <summary>
    ''' Plain stored value with no baseline copy, so Changed, MakeCopy and UndoChanges do not touch
    ''' it.
    ''' </summary>
    Private mdblFrameSizeMultiplier As Double

    'True if framerate is shared across inputs( False if per input )
    Public ReadOnly Property FrameRateSharedAcrossInputs() As Boolean
        Get
            Dim lreturn As Boolean
            lreturn = False
            ' Shared when the type's compression is Wavelet or Xpeg. Otherwise the device type
            ' name decides, so a type without a compression type still reaches the name check.
            If Not CompressionType Is Nothing AndAlso (CompressionType.CompressionTypeID = DSCompressionTypeId.dsVideoCompTypeWavelet Or CompressionType.CompressionTypeID = DSCompressionTypeId.dsVideoCompTypeXpeg) Then
                lreturn = True
            Else
                'Temporary, maybe permanent due to testing as of 04/06/13
                If InStr(1, VideoInputDeviceType.DeviceName, "ECP", CompareMethod.Text) Then
                    lreturn = True
                End If
            End If

            FrameRateSharedAcrossInputs = lreturn
        End Get
    End Property

    'Holds misc config information from the client
    'So far, this is for IP cameras holding device specific information (JVisioinIP Cameras currently.)
    Public Property BoardMiscData1() As String
        Get
            ' Returns the value as stored by the setter, which trims leading and trailing spaces,
            ' so padding alone never reaches Changed's comparison.
            BoardMiscData1 = msBoardMiscData1
        End Get
        Set(ByVal Value As String)
            'Store the misc board config information from the client
            msBoardMiscData1 = Trim(Value)
        End Set
    End Property


    'Relay switch interval
    Public Property RelayInterval() As Short
        Get
            RelayInterval = miRelayInterval
        End Get
        Set(ByVal Value As Short)
            ' Values outside the range are dropped silently and the previous interval stays. For
            ' example, setting 300 or -1 on a new object leaves 5.
            If Value >= 0 And Value <= 254 Then
                miRelayInterval = Value
            End If
        End Set
    End Property

    'Relay Configuration
    Public Property RelayConfig() As dsRelayConfig
        Get
            RelayConfig = mRelayConfig
        End Get

        Set(ByVal Value As dsRelayConfig)
            ' Only the two defined members are stored. Any other integer cast to the enum is
            ' ignored and the previous setting is kept.
            If Value = dsRelayConfig.dsRelayConfigMotion Or Value = dsRelayConfig.dsRelayConfigVidLoss Then
                mRelayConfig = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as given, with no range check, and not part of change tracking.
    ''' </summary>
    Public Property FrameSizeMultiplier() As Double
        Get
            If mdblFrameSizeMultiplier = 0 Then
                FrameSizeMultiplier = mdblFrameSizeMultiplier
            Else
                FrameSizeMultiplier = mdblFrameSizeMultiplier
            End If
        End Get
        Set(ByVal Value As Double)
            mdblFrameSizeMultiplier = Value
        End Set
    End Property



    Public Property FramesForAlarm() As Short
        Get
            FramesForAlarm = miFramesForAlarm
        End Get
        Set(ByVal Value As Short)
            miFramesForAlarm = Value
        End Set
    End Property

    Public Property MaxFramesOnAlarm() As Short
        Get
            MaxFramesOnAlarm = miMaxFramesOnAlarm
        End Get
        Set(ByVal Value As Short)
            miMaxFramesOnAlarm = Value
        End Set
    End Property

    Public ReadOnly Property DigitalInputDevice() As dsDigitalInputDevice
        Get
            ' Built on first access and cached. Until then, DigitalInputsChanged,
            ' SaveDigitalInputs, MakeCopy and UndoChanges skip digital inputs entirely.
            If mobjDigitalInputDevice Is Nothing Then
                mobjDigitalInputDevice = New dsDigitalInputDevice
                mobjDigitalInputDevice.System_Renamed = mobjMySystem
                ' Loads by device number and computer id, so both, and the system reference, must
                ' be set before the first access.
                mobjDigitalInputDevice.GetData(VideoInputDeviceNumber, ComputerID)

                'Assign the digitalInputDeviceTypeId
                With mobjDigitalInputDevice
                    ' The digital device type is found by the video device type's name, not by an
                    ' id, and the video type is resolved from the current type id.
                    .DigitalInputDeviceTypeId = mobjMySystem.DigitalInputDeviceTypes.Item(VideoInputDeviceType.DeviceName).DigitalInputDeviceTypeId
                End With
            End If

            DigitalInputDevice = mobjDigitalInputDevice

        End Get
    End Property


    ''' <summary>
    ''' Must be assigned before any member that reads the camera inputs.
    ''' </summary>
    Friend WriteOnly Property Inputs() As dsCameraInputs
        Set(ByVal Value As dsCameraInputs)
            mobjInputs = Value
        End Set
    End Property

    Default Public ReadOnly Property InputAvailableToUser(ByVal InputNumber As Short) As Boolean
        Get
            'Return whether this computer is allowed to use a camera
            Dim lKey As String

            ' Example: computer 12, device number 3 and input 4 give Key 12FS3, and so the input
            ' key 12FS3CAM4.
            lKey = Key & KEYPART2 & InputNumber

            ' Asks the system whether the currently logged-in user id is assigned the camera with
            ' this key.
            InputAvailableToUser = mobjMySystem.UserCameraAssignment(lKey, mobjMySystem.UserID)

        End Get
    End Property

    Public Property InputActive(ByVal InputNumber As Short) As Boolean
        Get
            'Return whether a camera is instaled on an input
            Dim lKey As String

            lKey = Key & KEYPART2 & InputNumber
            ' An input with no entry reads as not active rather than raising.
            If mobjInputs.InputExists(lKey) Then
                InputActive = mobjInputs.Item(lKey).Active
            Else
                InputActive = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            'Install or remove a camera from an input. Only possible for
            'cameras added using the auto discovery mechanism of Digif and Matrox hardware.
            Dim lKey As String

            lKey = Key & KEYPART2 & InputNumber
            ' Setting a missing input does nothing, which lets MakeCopy clear inputs beyond the
            ' type's count without checking each one first.
            If mobjInputs.InputExists(lKey) Then
                mobjInputs.Item(lKey).Active = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Object parameter is turned into text when appended to the key, so its text form must be
    ''' the bare input number to find an entry.
    ''' </summary>
    Public ReadOnly Property InputDetail(ByVal InputNumber As Object) As dsCameraInput
        Get
            'Provides details for the video input, if it is active
            Dim lKey As String

            InputDetail = Nothing

            lKey = Key & KEYPART2 & InputNumber
            If mobjInputs.InputExists(lKey) Then
                ' GetDetail runs before InputDetail is read, so the returned object reflects the
                ' input's current detail. Without an entry, the result stays Nothing.
                mobjInputs.Item(lKey).GetDetail()
                InputDetail = mobjInputs.Item(lKey).InputDetail
            End If
        End Get
    End Property

    Public Property InputDisabled(ByVal InputNumber As Short) As Boolean
        Get
            Dim lKey As String

            lKey = Key & KEYPART2 & InputNumber
            ' When the key has no entry the getter assigns nothing and returns False, the Boolean
            ' default.
            If mobjInputs.InputExists(lKey) Then
                InputDisabled = mobjInputs.Item(lKey).Disabled
            End If
        End Get
        Set(ByVal Value As Boolean)
            Dim lKey As String

            lKey = Key & KEYPART2 & InputNumber
            If mobjInputs.InputExists(lKey) Then
                mobjInputs.Item(lKey).Disabled = Value
            End If
        End Set
    End Property

    Public ReadOnly Property InputIsIPCamera(ByVal InputNumber As Short) As Boolean
        Get
            'Check to see if this input contains a Digital IP camera
            '(requires 3.0.0.0 database).
            On Error GoTo ErrHandler
            Dim lreturn As Boolean
            Dim lobjDatabaseInfo As dsDatabaseInfo


            'Conditions for failing leave lreturn set to false, falling through to the exit label
            lreturn = False

            lobjDatabaseInfo = mobjMySystem.DatabaseInfo
            ' On databases that fail the version check the lookup is skipped and the result stays
            ' False.
            If lobjDatabaseInfo.DatabaseVersionCheck("3.0.0.0") Then

                ' Looks up by computer id and the board's database id, not its device number.
                lreturn = mobjMySystem.IPCameras.IPCameraExistsVAUVidID(ComputerID, VideoInputDeviceID, InputNumber)

            End If

EndRoutine:
            InputIsIPCamera = lreturn
            Exit Property

ErrHandler:
            ' Rethrows with this property's name appended to the error source, so callers see the
            ' chain the failure passed through.
            Err.Raise(Err.Number, Err.Source & "->dsVideoInputDevice.InputIsIPCamera", Err.Description)
            Resume EndRoutine

        End Get
    End Property

    Public ReadOnly Property InputIsPTZ(ByVal InputNumber As Short) As Boolean
        Get
            'Check to see if this input contains a PTZ camera.
            Dim lbIsPtz As Boolean
            Dim lobjActiveCamera As dsActiveCamera

            lbIsPtz = False

            ' Keeps scanning past non-PTZ cameras on the same input, so any PTZ camera on that
            ' input makes the result True.
            For Each lobjActiveCamera In ActiveCameras
                If lobjActiveCamera.VideoInputNumber = InputNumber Then
                    If lobjActiveCamera.PTZCamera = True Then
                        lbIsPtz = True
                        Exit For
                    End If
                End If
            Next lobjActiveCamera

            If Not lobjActiveCamera Is Nothing Then lobjActiveCamera = Nothing

            InputIsPTZ = lbIsPtz
        End Get
    End Property

    Public ReadOnly Property InputDisabledChanged(ByVal InputNumber As Short) As Boolean
        Get
            'Has the input been added, deleted or enabled/disabled
            Dim lKey As String
            Dim lreturn As Boolean

            lKey = Key & KEYPART2 & InputNumber

            'Assume the worst
            lreturn = False

            If mobjInputs.InputExists(lKey) = True Then
                lreturn = mobjInputs.Item(lKey).DisabledChanged()
            End If

            InputDisabledChanged = lreturn
        End Get
    End Property


    Public ReadOnly Property ComputerName() As String
        Get
            'Return the computer name on which this server is located
            'This is stored in the System object. It is extracted on demand
            'to save retrieving unnecessary data from the database on load

            If mobjComputer Is Nothing Then
                ' The computer is fetched once by id and cached in mobjComputer. Later calls read
                ' the cached object's name.
                mobjComputer = mobjMySystem.Computers.GetByComputerID(mvarComputerID)
            End If

            ComputerName = mobjComputer.ComputerName
        End Get
    End Property

    Public ReadOnly Property ActiveCameraForInput(ByVal InputNumber As Short) As dsActiveCamera
        Get
            'Return the active camera object for a specific input
            Dim lreturn As dsActiveCamera
            Dim objActiveCamera As dsActiveCamera
            Dim lfFound As Boolean

            lfFound = False

            'Get the first Active camera attached to this input
            For Each objActiveCamera In ActiveCameras
                If objActiveCamera.VideoInputNumber = InputNumber Then
                    lfFound = True
                    Exit For
                End If
            Next objActiveCamera
            ' After a For Each runs to its end, the loop variable still holds the last item, so
            ' the lfFound flag, not the variable, tells whether a camera on this input was found.
            If lfFound = True Then
                lreturn = objActiveCamera
            Else
                lreturn = Nothing
            End If

            ' Clearing the loop variable does not affect the reference already copied into
            ' lreturn.
            objActiveCamera = Nothing

            ActiveCameraForInput = lreturn
        End Get
    End Property

    Public ReadOnly Property ActiveCameras() As dsActiveCameras
        Get
            ' Filters the system's active cameras by the board's database id. Each access asks the
            ' system again, so loops over ActiveCameras see the current set.
            ActiveCameras = mobjMySystem.ActiveCameras.ActiveCamerasForVID(mvarVideoInputDeviceId)
        End Get
    End Property

    Public ReadOnly Property CompressionType() As dsCompressionType
        Get
            Dim lreturn As dsCompressionType
            Dim lobjVideoInputDeviceType As dsVideoInputDeviceType

            lobjVideoInputDeviceType = VideoInputDeviceType


            ' When the device type lookup yields Nothing, the result stays Nothing.
            ' CompressionType, FrameRateSharedAcrossInputs, XPEG and Wavelet all check for this.
            If Not lobjVideoInputDeviceType Is Nothing Then
                lreturn = lobjVideoInputDeviceType.CompressionType
            End If

            CompressionType = lreturn

            ' Clearing the locals after assignment leaves the reference already placed in the
            ' return value intact.
            lobjVideoInputDeviceType = Nothing
            lreturn = Nothing
        End Get
    End Property

    ''' <summary>
    ''' Resolved on every access from the system's type collection by the current type id, so a new
    ''' VideoInputDeviceTypeId takes effect at once in every member that goes through this property.
    ''' </summary>
    Public ReadOnly Property VideoInputDeviceType() As dsVideoInputDeviceType
        Get
            'Retrieve the VideoInputDeviceType name for this
            'VideoInputDevice object from the System object.
            'These are cached in the System object  as soon as any VideoInputDevice is
            'retrieved from the server.

            VideoInputDeviceType = mobjMySystem.VideoInputDeviceTypes.Item(miVideoInputDeviceTypeId)
        End Get
    End Property

    ''' <summary>
    ''' System and System_Renamed read and write the same reference. Only System_Renamed can be set
    ''' from outside the assembly.
    ''' </summary>
    Public Property System() As dsSystem
        Get
            System = mobjMySystem
        End Get
        Friend Set(ByVal Value As dsSystem)
            mobjMySystem = Value
        End Set
    End Property

    Public Property System_Renamed() As dsSystem
        Get
            System_Renamed = mobjMySystem
        End Get
        Set(ByVal Value As dsSystem)
            mobjMySystem = Value
        End Set
    End Property

    ''' <summary>
    ''' Type id as of the last MakeCopy. The Integer baseline is narrowed to Short on return under
    ''' Option Strict Off.
    ''' </summary>
    Friend ReadOnly Property VideoInputDeviceTypeOriginal() As Short
        Get
            VideoInputDeviceTypeOriginal = miVideoInputDeviceTypeId2
        End Get
    End Property

    ''' <summary>
    ''' Used to decide whether VideoInputDeviceTypeAdjust must show or hide inputs after the user
    ''' picks another type.
    ''' </summary>
    Friend ReadOnly Property VideoInputDeviceTypeChanged() As Boolean
        Get
            If miVideoInputDeviceTypeId2 <> miVideoInputDeviceTypeId Then
                VideoInputDeviceTypeChanged = True
            Else
                VideoInputDeviceTypeChanged = False
            End If
        End Get
    End Property

    Public ReadOnly Property KEYPART() As String
        Get
            ' Fixed separator placed between computer id and device number in Key.
            KEYPART = "FS"
        End Get
    End Property

    Public Property AlarmStateOpen() As Boolean
        Get
            AlarmStateOpen = mbAlarmStateOpen
        End Get
        Set(ByVal Value As Boolean)
            mbAlarmStateOpen = Value
        End Set
    End Property

    Public Property VideoInputDeviceTypeId() As Short
        Get
            VideoInputDeviceTypeId = miVideoInputDeviceTypeId
        End Get

        Set(ByVal Value As Short)

            miVideoInputDeviceTypeId = Value

            ' Keeps an already loaded digital input device pointed at the digital type matching
            ' the new video type. If it is not loaded yet, the first DigitalInputDevice access
            ' picks up the new type anyway.
            If Not mobjDigitalInputDevice Is Nothing Then
                Dim lVDeviceName As String
                lVDeviceName = VideoInputDeviceType.DeviceName
                With mobjDigitalInputDevice
                    .DigitalInputDeviceTypeId = mobjMySystem.DigitalInputDeviceTypes.Item(lVDeviceName).DigitalInputDeviceTypeId
                End With
            End If
        End Set

    End Property

    Public ReadOnly Property Key() As String
        'Compiste key for VideoInputDevices
        'Make unique across all computers when they are stored in a
        'system object
        Get
            ' Example: computer id 12 and device number 3 give 12FS3. The separator keeps it
            ' unique across computers.
            Key = CStr(mvarComputerID) & KEYPART & CStr(mvarVideoInputDeviceNumber)
        End Get
    End Property

    Public Property FrameServerVersion() As String
        Get
            FrameServerVersion = mvarFrameServerVersion
        End Get
        Set(ByVal Value As String)
            mvarFrameServerVersion = Value
        End Set
    End Property

    Public Property FrameServerSerialNum() As String
        Get
            FrameServerSerialNum = mvarFrameServerSerialNum

        End Get
        Set(ByVal Value As String)
            mvarFrameServerSerialNum = Value
        End Set
    End Property

    Public Property XPressSerialNum() As String
        Get
            XPressSerialNum = mvarXPressSerialNum
        End Get
        Set(ByVal Value As String)
            mvarXPressSerialNum = Value
        End Set
    End Property

    Public Property DefaultOutputAlarmState() As Short
        Get
            DefaultOutputAlarmState = mvarDefaultOutputAlarmState
        End Get
        Set(ByVal Value As Short)
            mvarDefaultOutputAlarmState = Value
        End Set
    End Property

    Public Property OSDBackGround() As Short
        Get
            OSDBackGround = mvarOSDBackGround
        End Get
        Set(ByVal Value As Short)
            mvarOSDBackGround = Value
        End Set
    End Property

    Public Property UsedForCapture() As Boolean
        Get
            UsedForCapture = mvarUsedForCapture
        End Get
        Set(ByVal Value As Boolean)
            mvarUsedForCapture = Value
        End Set
    End Property

    Public Property FramesPerSecond() As Short
        Get
            FramesPerSecond = mvarFramesPerSecond
        End Get
        Set(ByVal Value As Short)
            mvarFramesPerSecond = Value
        End Set
    End Property

    Public Property VideoType() As Short
        Get
            VideoType = mvarVideoType
        End Get
        Set(ByVal Value As Short)
            mvarVideoType = Value
        End Set
    End Property

    Public Property VideoStandard() As Short
        Get
            VideoStandard = mvarVideoStandard
        End Get
        Set(ByVal Value As Short)
            mvarVideoStandard = Value
        End Set
    End Property

    Public Property MaxVideoInputs() As Short
        Get
            ' Reports the camera count of the current device type, not the value written by the
            ' setter.
            MaxVideoInputs = mobjMySystem.VideoInputDeviceTypes.Item(miVideoInputDeviceTypeId).NumCameras
        End Get
        Set(ByVal Value As Short)
            mvarMaxVideoInputs = Value
        End Set
    End Property

    Public Property VideoInputDeviceNumber() As Short
        Get
            VideoInputDeviceNumber = mvarVideoInputDeviceNumber
        End Get
        Set(ByVal Value As Short)
            mvarVideoInputDeviceNumber = Value
        End Set
    End Property

    Public Property VideoInputDeviceID() As Short
        Get
            VideoInputDeviceID = mvarVideoInputDeviceId
        End Get
        Set(ByVal Value As Short)
            mvarVideoInputDeviceId = Value
        End Set
    End Property

    Public Property ComputerID() As Integer
        Get
            ComputerID = mvarComputerID
        End Get
        Set(ByVal Value As Integer)
            mvarComputerID = Value
        End Set
    End Property

    ''' <summary>
    ''' Compares only the relay interval and relay config against their baseline. Both are also part
    ''' of Changed.
    ''' </summary>
    Public Function RelayConfigChanged() As Boolean
        Dim lreturn As Boolean
        lreturn = False

        If miRelayInterval <> miRelayInterval2 Then
            lreturn = True
        End If

        If mRelayConfig <> mRelayConfig2 Then
            lreturn = True
        End If

        RelayConfigChanged = lreturn
    End Function

    Public Function FastStorageRate(ByVal InputNumber As Short) As Integer
        FastStorageRate = 0
        ' Any error, such as an input number outside the array, jumps to the end and leaves 0.
        ' Before SetFastStorageRates runs, the result is also 0.
        On Error GoTo ErrorEnd
        If mbFastStorageRatePopulated Then
            FastStorageRate = marrFastStorageRate(InputNumber)
        End If
ErrorEnd:
    End Function

    Public Function FastStorageRateChangedForInput(ByVal InputNumber As Short) As Boolean
        On Error GoTo ErrorEnd
        Dim lreturn As Boolean
        lreturn = False

        ' An input number past either array raises an error that jumps to the end, leaving False.
        If mbFastStorageRatePopulated Then lreturn = (marrFastStorageRate(InputNumber) <> marrFastStorageRate2(InputNumber))

ErrorEnd:
        FastStorageRateChangedForInput = lreturn
    End Function

    Public Sub FastStorageRateSet(ByVal InputNumber As Short, ByVal FastStorageRate As Integer)
        ' Errors are swallowed, so an out-of-range input number leaves the rates unchanged. Before
        ' the rates are populated, the call has no effect.
        On Error Resume Next
        If mbFastStorageRatePopulated Then marrFastStorageRate(InputNumber) = FastStorageRate
    End Sub

    Friend Sub SetFastStorageRates(ByVal arrStorageRates() As Integer)
        ' Two separate copies are made, so later edits to the live array alter neither the
        ' baseline nor the caller's array.
        marrFastStorageRate = VB6.CopyArray(arrStorageRates)
        marrFastStorageRate2 = VB6.CopyArray(arrStorageRates)
        ' From here on, the per-input read, set and change checks use the arrays instead of
        ' returning defaults.
        mbFastStorageRatePopulated = True
    End Sub

    Public Function XPEG() As Boolean
        'Highly questionable. MDT UI forces user to select ECP board if a xpegtx board is selected, but they don't
        'have to be Xpess boards. In other words, use this at your own risk.

        Dim lreturn As Boolean
        lreturn = False

        Dim lobjComp As dsCompressionType

        lobjComp = CompressionType
        If Not lobjComp Is Nothing Then
            ' With a compression type present, only the Xpeg id counts. The device name is then
            ' not consulted.
            If lobjComp.CompressionTypeID = DSCompressionTypeId.dsVideoCompTypeXpeg Then lreturn = True
            lobjComp = Nothing
        Else
            ' Without a compression type, this falls back to a substring match on the device name.
            ' InStr here uses binary comparison, so xpresstx matches but XPRESSTX does not.
            lreturn = (InStr(VideoInputDeviceType.DeviceName, "xpresstx") > 0)
        End If

        XPEG = lreturn
    End Function

    Public Function Wavelet() As Boolean
        Dim lreturn As Boolean
        lreturn = False

        Dim lobjCompressionType As dsCompressionType
        Dim lVideoDeviceName As String

        lobjCompressionType = CompressionType
        If Not lobjCompressionType Is Nothing Then
            ' With a compression type present, only the Wavelet id counts. The device name is then
            ' not consulted.
            If lobjCompressionType.CompressionTypeID = DSCompressionTypeId.dsVideoCompTypeWavelet Then lreturn = True
            lobjCompressionType = Nothing
        Else
            lVideoDeviceName = VideoInputDeviceType.DeviceName
            ' Upper-casing the name makes this an exact match that ignores case against four
            ' names. A name with extra text around any of them does not match.
            If UCase(lVideoDeviceName) = "XPRESS_PLUS" Or UCase(lVideoDeviceName) = "XPRESS_FS16" Or UCase(lVideoDeviceName) = "XPRESS_FS32" Or UCase(lVideoDeviceName) = "XPRESS_LITE" Then
                lreturn = True
            End If
        End If

        Wavelet = lreturn
    End Function

    Friend Function DigitalInputsChanged() As Boolean
        ' A digital device never loaded through DigitalInputDevice cannot hold edits, so it
        ' reports no change.
        If mobjDigitalInputDevice Is Nothing Then
            DigitalInputsChanged = False
        Else
            DigitalInputsChanged = mobjDigitalInputDevice.Changed()
        End If
    End Function

    Friend Sub SaveDigitalInputs()
        If Not mobjDigitalInputDevice Is Nothing Then
            ' Does nothing until DigitalInputDevice has been accessed at least once.
            mobjDigitalInputDevice.SaveDigitalInputs()
        End If

    End Sub

    Friend Sub DigitalInputDeviceReset()
        If Not mobjDigitalInputDevice Is Nothing Then
            ' Dropping the cached device discards any unsaved digital input edits. The next
            ' DigitalInputDevice access reloads it from the database.
            mobjDigitalInputDevice = Nothing
        End If
    End Sub


    ''' <summary>
    ''' The result is a new object each call, carrying the system's type and input collections.
    ''' CameraPortName marks it as describing the whole board.
    ''' </summary>
    Public Function CameraDetails() As dsActiveCamera
        '
        'Builds a camera source describing this video input device
        '
        Dim lobjCamSource As New dsActiveCamera

        lobjCamSource.Server = mobjMySystem
        lobjCamSource.VideoInputDeviceTypes = mobjMySystem.VideoInputDeviceTypes
        lobjCamSource.CameraInputs = mobjMySystem.CameraInputs
        lobjCamSource.CameraPortName = "VIDEOINPUTDEVICE"
        lobjCamSource.VideoInputDeviceID = VideoInputDeviceID
        ' Looks the computer up again by id instead of using the cache kept by ComputerName.
        lobjCamSource.ComputerName = mobjMySystem.Computers.GetByComputerID(mvarComputerID).ComputerName

        CameraDetails = lobjCamSource

        lobjCamSource = Nothing

    End Function

    Public Function InputsActiveChanged() As Boolean
        Dim lreturn As Boolean
        Dim liMaxOrig As Short
        Dim liMaxnew As Short

        ' Example: if the baseline type has 4 cameras and the current type 8, the result is True
        ' without asking the inputs. With equal counts, the inputs collection decides.
        liMaxOrig = mobjMySystem.VideoInputDeviceTypes.Item(miVideoInputDeviceTypeId2).NumCameras
        liMaxnew = VideoInputDeviceType.NumCameras

        If liMaxnew <> liMaxOrig Then
            lreturn = True
        Else
            lreturn = mobjInputs.Changed
        End If

        InputsActiveChanged = lreturn
    End Function

    Public Sub RefreshActive()
        ' Delegates to the inputs collection, passing this board's computer id.
        mobjInputs.RefreshActiveData(ComputerID)
    End Sub

    Public Function PTZCameraOnDevice() As Boolean
        'True if any input has a PTZ camera
        Dim lreturn As Boolean
        Dim lobjActiveCamera As dsActiveCamera

        lreturn = False

        ' Stops at the first PTZ camera among all active cameras on this board, whatever input it
        ' is on.
        For Each lobjActiveCamera In ActiveCameras
            If lobjActiveCamera.PTZCamera = True Then
                lreturn = True
                Exit For
            End If
        Next lobjActiveCamera

        If Not lobjActiveCamera Is Nothing Then lobjActiveCamera = Nothing

        PTZCameraOnDevice = lreturn

    End Function

    Private Sub EnableDisableInputs(ByVal InputDisabled As Boolean)
        On Error Resume Next
        Dim liMaxVidDevices As Short
        Dim liNum As Short
        Dim lKey As String

        ' Uses the largest camera count over all device types, not this board's type, so input
        ' numbers beyond this type's count are included. On Error Resume Next skips keys that have
        ' no entry.
        liMaxVidDevices = mobjMySystem.VideoInputDeviceTypes.MaxNumPossibleCams

        ' Example: with a largest count of 16, keys 12FS3CAM1 through 12FS3CAM16 are visited for
        ' computer 12, board 3.
        For liNum = 1 To liMaxVidDevices
            lKey = Key & KEYPART2 & CStr(liNum)
            mobjInputs.Item(lKey).Disabled = InputDisabled
        Next liNum
    End Sub

    Friend Sub EnableAllInputs()
        EnableDisableInputs(False)
    End Sub

    Friend Sub DisableAllInputs()
        EnableDisableInputs(True)
    End Sub

    Friend Sub InactivateAllInputs()
        On Error Resume Next
        'Make all inputs inactive
        Dim liMaxVidDevices As Short
        Dim liNum As Short
        Dim lKey As String
        liMaxVidDevices = mobjMySystem.VideoInputDeviceTypes.MaxNumPossibleCams
        ' Walks the same full range as EnableDisableInputs. Missing keys are skipped through On
        ' Error Resume Next.
        For liNum = 1 To liMaxVidDevices
            lKey = Key & KEYPART2 & CStr(liNum)
            mobjInputs.Item(lKey).Active = False
        Next liNum

    End Sub

    ''' <summary>
    ''' Compares only the capture flag against its baseline. It is also part of Changed.
    ''' </summary>
    Friend Function VideoInputDeviceUsedForCaptureChanged() As Boolean
        'Has the videoinputdevice been enabled or disabled



        If mvarUsedForCapture <> mvarUsedForCapture2 Then
            VideoInputDeviceUsedForCaptureChanged = True
        Else
            VideoInputDeviceUsedForCaptureChanged = False
        End If
    End Function

    Friend Sub VideoInputDeviceTypeAdjust()
        'Adjust Camera Inputs when user changes the 
        'video input device type

        Dim liOrig As Short
        Dim liNew As Short
        Dim liCur As Short
        Dim lKey As String

        ' Compares camera counts of the baseline and current types. Because it reads the baseline
        ' type id, it must run before MakeCopy overwrites that baseline.
        liOrig = mobjMySystem.VideoInputDeviceTypes.Item(miVideoInputDeviceTypeId2).NumCameras
        liNew = mobjMySystem.VideoInputDeviceTypes.Item(miVideoInputDeviceTypeId).NumCameras

        ' Example: going from 8 to 4 cameras disables inputs 8, 7, 6 and 5. Going from 4 to 8 sets
        ' inputs 5 to 8 to disabled only if the board is not used for capture. Equal counts give
        ' an empty loop.
        If liOrig > liNew Then
            'Disable the inputs that have been 'lost'
            For liCur = liOrig To liNew + 1 Step -1
                'Make camera inputs dissapear
                lKey = Key & KEYPART2 & CStr(liCur)
                mobjInputs.Item(lKey).Disabled = True
            Next liCur
        Else
            'Display the extra inputs
            For liCur = liOrig + 1 To liNew
                lKey = Key & KEYPART2 & CStr(liCur)
                mobjInputs.Item(lKey).Disabled = Not UsedForCapture
            Next liCur
        End If


    End Sub

    ''' <summary>
    ''' Reports True if any tracked setting, input, digital input or frame rate value differs from
    ''' the baseline set by MakeCopy.
    ''' </summary>
    Public Function Changed() As Boolean
        Dim lreturn As Boolean
        lreturn = False

        If miRelayInterval <> miRelayInterval2 Then
            lreturn = True
        End If

        If mRelayConfig <> mRelayConfig2 Then
            lreturn = True
        End If

        If mbAlarmStateOpen <> mbAlarmStateOpen2 Then
            lreturn = True
        End If

        If miVideoInputDeviceTypeId2 <> miVideoInputDeviceTypeId Then
            lreturn = True
        End If

        If mvarComputerId2 <> mvarComputerID Then
            lreturn = True
        End If

        If mvarVideoInputDeviceId2 <> mvarVideoInputDeviceId Then
            lreturn = True
        End If

        If mvarVideoInputDeviceNumber2 <> mvarVideoInputDeviceNumber Then
            lreturn = True
        End If

        If mvarMaxVideoInputs2 <> mvarMaxVideoInputs Then
            lreturn = True
        End If

        If mvarVideoStandard2 <> mvarVideoStandard Then
            lreturn = True
        End If

        If mvarVideoType2 <> mvarVideoType Then
            lreturn = True
        End If

        If mvarFramesPerSecond2 <> mvarFramesPerSecond Then
            lreturn = True
        End If

        If mvarUsedForCapture2 <> mvarUsedForCapture Then
            lreturn = True
        End If

        If mvarOSDBackGround2 <> mvarOSDBackGround Then
            lreturn = True
        End If

        If mvarDefaultOutputAlarmState2 <> mvarDefaultOutputAlarmState Then
            lreturn = True
        End If

        If mvarXPressSerialNum2 <> mvarXPressSerialNum Then
            lreturn = True
        End If

        If mvarFrameServerSerialNum2 <> mvarFrameServerSerialNum Then
            lreturn = True
        End If

        If mvarFrameServerVersion2 <> mvarFrameServerVersion Then
            lreturn = True
        End If

        If msBoardMiscData1 <> msBoardMiscData1_2 Then
            lreturn = True
        End If

        ' The collections are asked only while no scalar field differs, since one difference
        ' already settles the result.
        If Not lreturn Then
            'Changes to input data
            lreturn = mobjInputs.Changed()
        End If

        If Not lreturn Then
            'Changes to digital input device data
            lreturn = DigitalInputsChanged()
        End If

        If Not lreturn Then
            lreturn = FrameRateDataChanged()
        End If


        Changed = lreturn
    End Function

    ''' <summary>
    ''' Checks the alarm frame fields first and asks the fast storage arrays only if both match.
    ''' </summary>
    Friend Function FrameRateDataChanged() As Boolean
        Dim lreturn As Boolean
        lreturn = False

        If miFramesForAlarm2 <> miFramesForAlarm Then
            lreturn = True
        End If

        If miMaxFramesOnAlarm2 <> miMaxFramesOnAlarm Then
            lreturn = True
        End If

        ' Skips the array scan when an alarm frame field already differs.
        If Not lreturn Then lreturn = FastStorageRateChanged()

        FrameRateDataChanged = lreturn
    End Function

    Public Function FastStorageRateChanged() As Boolean
        Dim lreturn As Boolean
        Dim liCur As Short
        Dim lCurVal As Integer
        Dim lLastVal As Integer

        ' check for changes
        On Error GoTo ErrHandler

        lreturn = False
        If lreturn = False Then
            ' Unpopulated rates report no change. Otherwise the scan covers the live array's
            ' bounds and stops at the first index whose value differs from the baseline.
            If mbFastStorageRatePopulated Then
                'check for changes
                For liCur = LBound(marrFastStorageRate) To UBound(marrFastStorageRate)
                    lCurVal = marrFastStorageRate(liCur)
                    lLastVal = marrFastStorageRate2(liCur)

                    If lCurVal <> lLastVal Then
                        lreturn = True
                        Exit For
                    End If
                Next liCur
            End If
        End If


' Errors fall through to this label with lreturn still False, for example when the baseline array
' is shorter than the live one.
ErrHandler:
        FastStorageRateChanged = lreturn
    End Function

    ''' <summary>
    ''' Records the current state as the baseline for Changed and UndoChanges. It also cascades to
    ''' the digital device, if loaded, and to the inputs collection.
    ''' </summary>
    Friend Sub MakeCopy()
        mRelayConfig2 = mRelayConfig
        miRelayInterval2 = miRelayInterval
        mbAlarmStateOpen2 = mbAlarmStateOpen
        miVideoInputDeviceTypeId2 = miVideoInputDeviceTypeId
        mvarComputerId2 = mvarComputerID
        mvarVideoInputDeviceId2 = mvarVideoInputDeviceId
        mvarVideoInputDeviceNumber2 = mvarVideoInputDeviceNumber
        mvarMaxVideoInputs2 = mvarMaxVideoInputs
        mvarVideoStandard2 = mvarVideoStandard
        mvarVideoType2 = mvarVideoType
        mvarFramesPerSecond2 = mvarFramesPerSecond
        mvarUsedForCapture2 = mvarUsedForCapture
        mvarOSDBackGround2 = mvarOSDBackGround
        mvarDefaultOutputAlarmState2 = mvarDefaultOutputAlarmState
        mvarXPressSerialNum2 = mvarXPressSerialNum
        mvarFrameServerSerialNum2 = mvarFrameServerSerialNum
        mvarFrameServerVersion2 = mvarFrameServerVersion
        msBoardMiscData1_2 = msBoardMiscData1

        If Not mobjDigitalInputDevice Is Nothing Then mobjDigitalInputDevice.MakeCopy()

        'Super important step:
        'With the addition of the new VideoInputDevice carts being able to override VideoInputDeviceTypes
        'camera counts, theres the possibility that any false cameras were added by the client
        'These need to be changed to inactive, as we dont compare changes against false cameras
        Dim liTemp As Short
        Dim liMaxVidDevices As Short
        liMaxVidDevices = mobjMySystem.VideoInputDeviceTypes.MaxNumPossibleCams
        Dim liActViewMax As Short
        liActViewMax = mobjMySystem.VideoInputDeviceTypes.Item(miVideoInputDeviceTypeId).NumCameras
        ' Example: if the largest count over all types is 16 and this type has 8, inputs 9 to 16
        ' are set inactive. This happens before mobjInputs.MakeCopy, so the input baseline already
        ' sees them inactive.
        If liActViewMax < liMaxVidDevices Then
            For liTemp = (liActViewMax + 1) To liMaxVidDevices
                InputActive(liTemp) = False
            Next
        End If

        '====================
        'Copy the framerates
        marrFastStorageRate2 = VB6.CopyArray(marrFastStorageRate)

        ' Taken here so FrameRateDataChanged starts clean after each MakeCopy.
        miFramesForAlarm2 = miFramesForAlarm
        miMaxFramesOnAlarm2 = miMaxFramesOnAlarm

        'Copy other objects
        mobjInputs.MakeCopy()

    End Sub

    ''' <summary>
    ''' Restores every tracked field from the baseline, then the inputs, the loaded digital device
    ''' and the fast storage rates. It does not re-run VideoInputDeviceTypeAdjust for the restored
    ''' type.
    ''' </summary>
    Public Sub UndoChanges()
        mRelayConfig = mRelayConfig2
        miRelayInterval = miRelayInterval2
        mbAlarmStateOpen = mbAlarmStateOpen2
        miVideoInputDeviceTypeId = miVideoInputDeviceTypeId2
        mvarComputerID = mvarComputerId2
        mvarVideoInputDeviceId = mvarVideoInputDeviceId2
        mvarVideoInputDeviceNumber = mvarVideoInputDeviceNumber2
        mvarMaxVideoInputs = mvarMaxVideoInputs2
        mvarVideoStandard = mvarVideoStandard2
        mvarVideoType = mvarVideoType2
        mvarFramesPerSecond = mvarFramesPerSecond2
        mvarUsedForCapture = mvarUsedForCapture2
        mvarOSDBackGround = mvarOSDBackGround2
        mvarDefaultOutputAlarmState = mvarDefaultOutputAlarmState2
        mvarXPressSerialNum = mvarXPressSerialNum2
        mvarFrameServerSerialNum = mvarFrameServerSerialNum2
        msBoardMiscData1 = msBoardMiscData1_2
        mvarFrameServerVersion = mvarFrameServerVersion2

        mobjInputs.UndoChanges()

        If Not mobjDigitalInputDevice Is Nothing Then mobjDigitalInputDevice.UndoChanges()

        'Undo Array Stuff
        marrFastStorageRate = VB6.CopyArray(marrFastStorageRate2)
        miMaxFramesOnAlarm = miMaxFramesOnAlarm2
        miFramesForAlarm = miFramesForAlarm2

    End Sub

    Private Sub Class_Initialize_Renamed()

        ' Starting the baseline at the same defaults means a new object reports no relay change
        ' until a setter is used.
        miRelayInterval = 5
        miRelayInterval2 = 5
        mRelayConfig = dsRelayConfig.dsRelayConfigVidLoss
        mRelayConfig2 = dsRelayConfig.dsRelayConfigVidLoss
        mbFastStorageRatePopulated = False
    End Sub
    Public Sub New()
        MyBase.New()
        ' The constructor runs the default setup, so every instance starts with these relay
        ' defaults and unpopulated fast storage rates.
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Drops the cached child objects and the system reference. After this, members that go through
    ''' those references raise a null reference error.
    ''' </summary>
    Friend Sub PrepareDestroy()
        'Ready for destruction
        If Not mobjDigitalInputDevice Is Nothing Then
            mobjDigitalInputDevice = Nothing
        End If

        If Not mobjInputs Is Nothing Then
            mobjInputs = Nothing
        End If

        If Not mobjComputer Is Nothing Then
            mobjComputer = Nothing
        End If
        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If


    End Sub

    ''' <summary>
    ''' Clears the same references as PrepareDestroy.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        If Not mobjDigitalInputDevice Is Nothing Then
            mobjDigitalInputDevice = Nothing
        End If

        If Not mobjInputs Is Nothing Then
            mobjInputs = Nothing
        End If

        If Not mobjComputer Is Nothing Then
            mobjComputer = Nothing
        End If
        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If

    End Sub
End Class
