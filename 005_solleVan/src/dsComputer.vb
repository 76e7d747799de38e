Option Strict Off
Option Explicit On

Imports ZalnoLin
Imports System.Runtime.InteropServices
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
''' This class represents one recording computer. It loads its parts lazily from the database and
''' tracks edits against copies made by MakeCopy.
''' </summary>
<ProgId("dsComputer_NET.dsComputer")> Public Class dsComputer
    Dim mbRecordSpace As Boolean
    Private mobjMyConnection As clsMyConnection
    Private mobjMySystem As dsSystem
    Private msLocation As String
    Private mvarComputerName As String
    Private mvarTCPIPAddress As String
    Private mvarPortNumber As Integer
    Private mvarPrealarmMB As Integer
    Private mvarCopyToServer As Boolean
    Private mvarComputerID As Integer
    Private msArchiveDrive As String
    Private mlArchiveMinFreeMB As Integer

    Private msLocation2 As String
    Private mvarComputerName2 As String
    Private mvarTCPIPAddress2 As String
    Private mvarPortNumber2 As Integer
    Private mvarPrealarmMB2 As Integer
    Private mvarCopyToServer2 As Boolean
    Private miContinuousPercent2 As Short
    'Computer space use variables
    Private mlTotalRecordedSize As Integer
    Private mlRecordedSpace As Integer
    Private mlRecordedDays As Integer
    Private mlRecordedHours As Integer
    Private mlRecordedMinutes As Integer

    Private mlContinuousSpace As Integer
    Private mlContinuousDays As Integer
    Private mlContinuousHours As Integer
    Private mlContinuousMinutes As Integer

    Private mdteRefreshAsOf As Date
    Private miContinuousPercent As Short
    Private mbLicenseDataSet As Boolean
    Private miAxisCamsLicense As Short
    Private miIPIXCamsLicense As Short
    Private miIQEyeCamsLicense As Short
    Private miNumIPCameras As Short
    Private miActiveAlertCamsLicense As Short
    ''' <summary>
    ''' These keys are passed as-is to sp_GetLicenseData and used as keys in the IP license
    ''' collection.
    ''' </summary>
    Const AXIS_KEY As String = "Axis/MaxCameras"
    Const IPIX_KEY As String = "IPIX/MaxCameras"
    Const ACTIVE_ALERT_KEY As String = "Active Alert"
    Const IP_CAMERAS As String = "IPCameras/MaxCameras"
    Const IQEYE_KEY As String = "IQEye/MaxCameras"
    'dr250 new licensing system
    Private miNumOfLicenseAnalogCameras As Short

    ''' <summary>
    ''' Board and input data use 1-based indexes; see Class_Initialize_Renamed.
    ''' </summary>
    Private marrBoardInputs() As BoardType
    Private mobjIPCameraLicense As dsIPCameraLicenseTypes

    Private Structure BoardType
        Public BoardActive As Boolean
        Public Inputs() As InputType


    End Structure
    Private Structure InputType
        Public InputActive As Boolean
        Public AnalogInput As Boolean
    End Structure
    Private mobjVideoInputDevices As dsVideoInputDevices 'video board type collection
    Private mobjMyCameras As dsActiveCameras
    Public Function MixedAnalogMPEG4Other() As Boolean
        'Used to find Systems using a mix of analog MPEG4 cameras and other (either (wavelet or wavestore) or IP cameras)
        'Used by ArcLite save code, if more than one type is selected then the computer cannot be saved
        Dim temp As Short
        MixedAnalogMPEG4Other = False
        ' Wavelet, IVEX and IP camera counts are checked only when analog MPEG4 cameras exist. Any
        ' one of them then makes the mix True.
        If CountAnalogMPEG4Cameras() > 0 Then
            temp = CountWaveletCameras()
            temp = temp + CountIVEXCameras()
            temp = temp + mobjMySystem.IPCameras.NumCamerasOnVAU(ComputerId)
            MixedAnalogMPEG4Other = (temp > 0)
        End If
    End Function

    Public Function CountAnalogMPEG4Cameras() As Short
        CountAnalogMPEG4Cameras = ActiveCameras.NumCamerasForCompressionType(4) 'Mpeg4CompressionTypeId
    End Function

    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        'dr235
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub
    Public Function CountIVEXCameras() As Short
        CountIVEXCameras = ActiveCameras.NumCamerasForCompressionType(2) 'IvexCompressionTypeId
    End Function

    Public Function CountWaveletCameras() As Short
        CountWaveletCameras = ActiveCameras.NumCamerasForCompressionType(1) 'WaveletCompressionTypeId
    End Function
    Public Function CountIPMPEG4Cameras() As Short
        CountIPMPEG4Cameras = NumIPCamerasByCompressionType(4) 'Mpeg4CompressionTypeId
    End Function

    Public Function CountIPMJPEGCameras() As Short
        CountIPMJPEGCameras = NumIPCamerasByCompressionType(3) 'MjpgCompressionTypeId
    End Function
    Private Function NumIPCamerasByCompressionType(ByVal CompressionTypeId As Integer)
        'Description: Count the number of IP cameras of a compression type on this VAU
        'Change date: 3/2/05
        On Error Resume Next
        Dim lCount As Short
        lCount = 0
        Dim objIPCamera As dsIPCamera
        For Each objIPCamera In mobjMySystem.IPCameras
            ' Only cameras whose ComputerID is this computer's are counted. Errors are ignored, so
            ' the count reached so far is returned.
            If objIPCamera.ComputerID = ComputerId Then
                If objIPCamera.CompressionTypeId = CompressionTypeId Then
                    lCount = lCount + 1
                End If
            End If
        Next
        NumIPCamerasByCompressionType = lCount
    End Function
    Public ReadOnly Property MPEG4BoardsAcitveInVAU() As Boolean
        Get
            'Description:
            '   Test up of the VideoInputDevices to see if at least 1 board is
            '   set up for capture and set up with the MPEG4 codec
            On Error GoTo ErrorHandler
            Dim lCount As Boolean
            lCount = False

            Dim objVideoInputDevice As dsVideoInputDevice
            For Each objVideoInputDevice In VideoInputDevices
                If objVideoInputDevice.UsedForCapture Then
                    If objVideoInputDevice.CompressionType.CompressionTypeID = 4 Then 'Mpeg4CompressionTypeId
                        lCount = True
                        Exit For
                    End If
                End If
            Next
EndProc:
            'UPGRADE_NOTE: Object objVideoInputDevice may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objVideoInputDevice = Nothing
            MPEG4BoardsAcitveInVAU = lCount
            Exit Property
ErrorHandler:
            Resume EndProc
        End Get
    End Property

    Public ReadOnly Property IPCamerasOnVAU() As Boolean
        Get
            'Description: check to see if there are any IP cameras set up
            'on this VAU
            'Change date: 2/24/05
            Dim lCount As Boolean
            lCount = False

            Dim objCamera As dsIPCamera
            For Each objCamera In mobjMySystem.IPCameras
                ' Cameras are matched by address here, not by ComputerId, and the address is
                ' trimmed. An unsaved address edit therefore changes the result.
                If objCamera.VAUIPAddress = TCPIPAddress Then
                    lCount = True
                    Exit For
                End If
            Next

            'UPGRADE_NOTE: Object objCamera may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objCamera = Nothing
            IPCamerasOnVAU = lCount
        End Get
    End Property

    Public Property LicenseForAnalogCameras() As Short
        'drDR250 license is set up for each computer, use rather than the previous general setting
        Get
            Dim objDB As dsDatabaseInfo

            On Error GoTo NotPostVersion3

            objDB = mobjMySystem.DatabaseInfo
            If objDB.DatabaseVersionCheck("3.0.3.0") Then
                LicenseForAnalogCameras = miNumOfLicenseAnalogCameras
            Else
                LicenseForAnalogCameras = 128
            End If
            Exit Property

NotPostVersion3:
            LicenseForAnalogCameras = 0
        End Get
        Set(ByVal value As Short)
            miNumOfLicenseAnalogCameras = value
        End Set
    End Property

    Public Property ContinuousPercent() As Short
        Get
            ContinuousPercent = miContinuousPercent
        End Get
        Set(ByVal value As Short)
            miContinuousPercent = value
        End Set
    End Property

    Public ReadOnly Property VideoSizeTotal() As Integer
        Get
            'change date 7/9/03
            'Description - return the amount of space used to record video for this computer
            'Change date: 8/22/03
            On Error GoTo ErrorHandler
            ' The first read of any recording total runs one refresh that fills all nine totals.
            ' Values are cached until RefreshVideoAnalysis is called again.
            If mbRecordSpace = False Then
                RefreshVideoAnalysis()
            End If
            VideoSizeTotal = mlTotalRecordedSize
            Exit Property
ErrorHandler:
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Get
    End Property

    Public ReadOnly Property VideoAnalysisAsOf() As Date
        Get
            ' This holds the default Date until the first refresh has run.
            VideoAnalysisAsOf = mdteRefreshAsOf
        End Get
    End Property

    Public ReadOnly Property RecordedMinutes() As Integer
        Get
            'change date 12/9/03
            'Description - return the number of minutes of video for this computer
            'Change date: 8/22/03
            On Error GoTo ErrorHandler
            If mbRecordSpace = False Then
                RefreshVideoAnalysis()
            End If
            RecordedMinutes = mlRecordedMinutes
            Exit Property
ErrorHandler:
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Get
    End Property

    Public ReadOnly Property RecordedHours() As Integer
        Get
            'change date 12/9/03
            'Description - return the number of hours of video for this computer
            'Change date: 8/22/03
            On Error GoTo ErrorHandler
            If mbRecordSpace = False Then
                RefreshVideoAnalysis()
            End If
            RecordedHours = mlRecordedHours
            Exit Property
ErrorHandler:
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Get
    End Property

    Public ReadOnly Property RecordedDays() As Integer
        Get
            'change date 12/9/03
            'Description - return the number of days of video for this computer
            'Change date: 8/22/03
            On Error GoTo ErrorHandler
            If mbRecordSpace = False Then
                RefreshVideoAnalysis()
            End If
            RecordedDays = mlRecordedDays
            Exit Property
ErrorHandler:
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Get
    End Property

    Public ReadOnly Property RecordedSpace() As Integer
        Get
            'change date 12/9/03
            'Description - return the space used by recorded video for this computer
            'Change date: 8/22/03
            On Error GoTo ErrorHandler
            If mbRecordSpace = False Then
                RefreshVideoAnalysis()
            End If
            RecordedSpace = mlRecordedSpace
            Exit Property
ErrorHandler:
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Get
    End Property
    Public ReadOnly Property ContinuousMinutes() As Integer
        Get
            'Description: return the number of minutes of continuous recording
            On Error GoTo ErrorHandler
            If mbRecordSpace = False Then
                RefreshVideoAnalysis()
            End If
            ContinuousMinutes = mlContinuousMinutes
            Exit Property
ErrorHandler:
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Get
    End Property
    Public ReadOnly Property ContinuousHours() As Integer
        Get
            'Description: return the number of hours of continuous recording
            On Error GoTo ErrorHandler
            If mbRecordSpace = False Then
                RefreshVideoAnalysis()
            End If
            ContinuousHours = mlContinuousHours
            Exit Property
ErrorHandler:
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Get
    End Property
    Public ReadOnly Property ContinuousDays() As Integer
        Get
            'Description: return the number of days of continuous recording
            On Error GoTo ErrorHandler
            If mbRecordSpace = False Then
                RefreshVideoAnalysis()
            End If
            ContinuousDays = mlContinuousDays
            Exit Property
ErrorHandler:
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Get
    End Property
    Public ReadOnly Property ContinuousSpace() As Integer
        Get
            'Description: return the space used by continuous recording
            On Error GoTo ErrorHandler
            If mbRecordSpace = False Then
                RefreshVideoAnalysis()
            End If
            ContinuousSpace = mlContinuousSpace
            Exit Property
ErrorHandler:
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Get
    End Property

    Enum dsVideoStandard
        NTSC = 0
        PAL = 1
        NTSC_704x240 = 2
        PAL_704x288 = 3
        NTSC_704x480 = 6
        PAL_704x576 = 7
    End Enum

    Public Property VideoStandard() As dsVideoStandard
        Get
            Dim objVideoInputDevice As dsVideoInputDevice = Nothing
            Dim objVideoStandard As dsVideoStandard
            For Each objVideoInputDevice In VideoInputDevices
                If objVideoInputDevice.UsedForCapture Then
                    ' The first device used for capture decides the standard. Otherwise device
                    ' number 1 supplies it. With neither, the result is the default 0, which is
                    ' NTSC.
                    objVideoStandard = objVideoInputDevice.VideoStandard
                    Exit For
                ElseIf objVideoInputDevice.VideoInputDeviceNumber = 1 Then
                    objVideoStandard = objVideoInputDevice.VideoStandard
                End If
            Next
            If Not objVideoInputDevice Is Nothing Then
                'UPGRADE_NOTE: Object objVideoInputDevice may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                objVideoInputDevice = Nothing
            End If
            VideoStandard = objVideoStandard
        End Get
        Set(ByVal Value As dsVideoStandard)
            'Change date 8/28/03 - created
            Dim objVideoInputDevice As dsVideoInputDevice = Nothing
            ' Values outside the enum members are ignored without an error. A valid value is
            ' applied to every device of this computer.
            If Value = 0 Or Value = 1 Or Value = 2 Or Value = 3 Or Value = 6 Or Value = 7 Then
                For Each objVideoInputDevice In VideoInputDevices
                    objVideoInputDevice.VideoStandard = Value
                Next
                If Not objVideoInputDevice Is Nothing Then
                    'UPGRADE_NOTE: Object objVideoInputDevice may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                    objVideoInputDevice = Nothing
                End If
            End If
        End Set
    End Property


    Public ReadOnly Property MuxPresent() As Boolean
        Get
            'Description:
            '   Test COMPORT to see if there is a Mux
            Dim objVideoInputDevice As dsVideoInputDevice = Nothing
            On Error GoTo EndProc
            MuxPresent = False


            'Don't let Me have a video input device unless it is connected to Me.
            If Not mobjVideoInputDevices Is Nothing Then
                ' Only XPEG devices used for capture are checked. A device with more than 16
                ' cameras, or with "xmux" anywhere in its name in any letter case, counts as a
                ' mux. Any error ends the check and returns the value reached so far.
                For Each objVideoInputDevice In mobjVideoInputDevices
                    If objVideoInputDevice.XPEG() = True And objVideoInputDevice.UsedForCapture Then

                        Dim objType As dsVideoInputDeviceType
                        objType = objVideoInputDevice.VideoInputDeviceType
                        If (objType.NumCameras > 16) Or InStr(LCase(objType.DeviceName), "xmux") > 0 Then
                            MuxPresent = True

                        End If
                        'UPGRADE_NOTE: Object objType may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                        objType = Nothing
                    End If
                Next
            End If

            If Not objVideoInputDevice Is Nothing Then
                'UPGRADE_NOTE: Object objVideoInputDevice may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                objVideoInputDevice = Nothing
            End If
EndProc:

        End Get
    End Property

    Public Property ArchiveDrive() As String
        Get
            'Description: archive/restore terminal drive
            ArchiveDrive = msArchiveDrive
        End Get
        Set(ByVal Value As String)
            'Description: archive/restore terminal drive
            'Direct access, no validity check
            msArchiveDrive = Value
        End Set
    End Property

    Public Property ArchiveMinFreeMB() As Integer
        Get
            'Description: archive/restore terminal drive
            ArchiveMinFreeMB = mlArchiveMinFreeMB
        End Get
        Set(ByVal Value As Integer)
            'Description: archive/restore terminal drive
            'Direct access, no validity check
            mlArchiveMinFreeMB = Value
        End Set
    End Property

    Public ReadOnly Property StorageLocationsUNC() As dsStorageLocations
        Get
            Dim objStorageLocation As dsStorageLocation
            Dim objStorageLocations As New dsStorageLocations
            Dim objStorageLocationsReturn As dsStorageLocations
            objStorageLocations.System_Renamed = mobjMySystem

            For Each objStorageLocation In mobjMySystem.StorageLocations
                ' Only this computer's locations with StorageType 1 are returned. Each read builds
                ' a new collection.
                If objStorageLocation.ComputerId = mvarComputerID And objStorageLocation.StorageType = 1 Then
                    objStorageLocations.AddByObject(objStorageLocation)
                End If
            Next

            'UPGRADE_NOTE: Object objStorageLocation may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objStorageLocation = Nothing
            objStorageLocationsReturn = objStorageLocations
            'UPGRADE_NOTE: Object objStorageLocations may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objStorageLocations = Nothing
            StorageLocationsUNC = objStorageLocationsReturn
            'UPGRADE_NOTE: Object objStorageLocationsReturn may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objStorageLocationsReturn = Nothing
        End Get
    End Property

    Public ReadOnly Property StorageLocationsLocal() As dsStorageLocations
        Get
            Dim objStorageLocation As dsStorageLocation
            Dim objStorageLocations As New dsStorageLocations
            Dim objStorageLocationsReturn As dsStorageLocations
            objStorageLocations.System_Renamed = mobjMySystem

            For Each objStorageLocation In mobjMySystem.StorageLocations
                ' Only this computer's locations with StorageType 0 are returned. Each read builds
                ' a new collection.
                If objStorageLocation.ComputerId = mvarComputerID And objStorageLocation.StorageType = 0 Then
                    objStorageLocations.AddByObject(objStorageLocation)
                End If
            Next

            'UPGRADE_NOTE: Object objStorageLocation may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objStorageLocation = Nothing
            objStorageLocationsReturn = objStorageLocations
            'UPGRADE_NOTE: Object objStorageLocations may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objStorageLocations = Nothing
            StorageLocationsLocal = objStorageLocationsReturn
            'UPGRADE_NOTE: Object objStorageLocationsReturn may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objStorageLocationsReturn = Nothing
        End Get
    End Property

    Public ReadOnly Property StorageLocations() As dsStorageLocations
        Get
            Dim objStorageLocation As dsStorageLocation
            Dim objStorageLocations As New dsStorageLocations
            Dim objStorageLocationsReturn As dsStorageLocations
            objStorageLocations.System_Renamed = mobjMySystem

            For Each objStorageLocation In mobjMySystem.StorageLocations
                If objStorageLocation.ComputerId = mvarComputerID Then
                    objStorageLocations.AddByObject(objStorageLocation)
                End If
            Next

            'UPGRADE_NOTE: Object objStorageLocation may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objStorageLocation = Nothing
            objStorageLocationsReturn = objStorageLocations
            'UPGRADE_NOTE: Object objStorageLocations may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objStorageLocations = Nothing
            StorageLocations = objStorageLocationsReturn
            'UPGRADE_NOTE: Object objStorageLocationsReturn may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objStorageLocationsReturn = Nothing
        End Get
    End Property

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
            're-veiwed: 5/2005 - due to a change in system/ active cameras, an object needs to be deallocated when a class is destroyed
            System_Renamed = mobjMySystem
        End Get
        Set(ByVal Value As dsSystem)
            mobjMySystem = Value
        End Set
    End Property
    Public ReadOnly Property SerialInputs() As dsSerialInputs
        Get
            'Description: GET ONLY - linkage to dsSystem.SerialInputs
            'Change date: 9/18/03
            Dim objSerialInput As dsSerialinput
            Dim objSerialInputs As New dsSerialInputs
            Dim objSerialInputsReturn As dsSerialInputs
            objSerialInputs.System_Renamed = mobjMySystem

            For Each objSerialInput In mobjMySystem.SerialInputs
                If objSerialInput.Computer.ComputerId = ComputerId Then
                    objSerialInputs.AddByObject(objSerialInput)
                End If
            Next

            'UPGRADE_NOTE: Object objSerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objSerialInput = Nothing
            objSerialInputsReturn = objSerialInputs
            'UPGRADE_NOTE: Object objSerialInputs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objSerialInputs = Nothing
            SerialInputs = objSerialInputsReturn
            'UPGRADE_NOTE: Object objSerialInputsReturn may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objSerialInputsReturn = Nothing
        End Get
    End Property

    Public ReadOnly Property COMPorts() As dsCOMPorts
        Get
            'Description: Return a collection of all of the COM ports assigned to this
            '   computer
            'Change date: 9/18/03
            Dim objComPort As dsCOMPort
            Dim objComPorts As New dsCOMPorts

            For Each objComPort In mobjMySystem.COMPorts
                If objComPort.ComputerId = ComputerId Then
                    objComPorts.AddByObject(objComPort)
                End If
            Next
            COMPorts = objComPorts
            'UPGRADE_NOTE: Object objComPort may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objComPort = Nothing
            'UPGRADE_NOTE: Object objComPorts may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objComPorts = Nothing
        End Get
    End Property

    Public ReadOnly Property VideoInputDevices() As dsVideoInputDevices
        Get
            'Description: GET ONLY - linkage to dsVideoInputDevice objects for instance
            If mobjVideoInputDevices Is Nothing Then
                InitVideoInputDevices()
            Else
                If mobjVideoInputDevices.Count = 0 Then
                    InitVideoInputDevices()
                End If
            End If
            VideoInputDevices = mobjVideoInputDevices
        End Get
    End Property
    Public Property ActiveCameras() As dsActiveCameras
        Get
            'Description: Linkage to the dsActiveCameras object of a given instance
            ActiveCameras = mobjMyCameras
        End Get
        Set(ByVal Value As dsActiveCameras)
            ' The old camera collection is released before the new one is stored.
            If Not mobjMyCameras Is Nothing Then
                'UPGRADE_NOTE: Object mobjMyCameras may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                mobjMyCameras = Nothing
            End If
            mobjMyCameras = Value
        End Set
    End Property
    Public Property Location() As String
        Get
            Location = msLocation
        End Get
        Set(ByVal Value As String)
            ' Location is trimmed when set, unlike ComputerName and TCPIPAddress, which are
            ' trimmed when read.
            msLocation = Trim(Value)
        End Set
    End Property

    Public Property ComputerId() As Integer
        Get
            ComputerId = mvarComputerID
        End Get
        Set(ByVal Value As Integer)
            mvarComputerID = Value
        End Set
    End Property

    Public Property CopyToServer() As Boolean
        Get
            CopyToServer = mvarCopyToServer
        End Get
        Set(ByVal Value As Boolean)
            mvarCopyToServer = Value
        End Set
    End Property
    Public Property PrealarmMB() As Integer
        Get
            PrealarmMB = mvarPrealarmMB
        End Get
        Set(ByVal Value As Integer)
            mvarPrealarmMB = Value
        End Set
    End Property

    Public Property PortNumber() As Integer
        Get
            PortNumber = mvarPortNumber
        End Get
        Set(ByVal Value As Integer)
            mvarPortNumber = Value
        End Set
    End Property
    Public Property TCPIPAddress() As String
        Get
            TCPIPAddress = Trim(mvarTCPIPAddress)
        End Get
        Set(ByVal Value As String)
            mvarTCPIPAddress = Value
        End Set
    End Property
    Public Property ComputerName() As String
        Get
            ComputerName = Trim(mvarComputerName)
        End Get
        Set(ByVal Value As String)
            mvarComputerName = Value
        End Set
    End Property
    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            ConnectionInfo = mobjMyConnection
        End Get
    End Property
    Private Function GetLicenseData(ByRef LicenseData As Short, ByVal LicenseKey As String) As Boolean
        Dim rsTemp As ADODB.Recordset
        On Error GoTo ErrorHandler
        Dim tempLicense As Short
        Dim sSQL As String
        tempLicense = 0
        GetLicenseData = False
        If ConnectionInfoValid() Then
            sSQL = "sp_GetLicenseData " & ComputerId
            ' Single quotes in the key are doubled so the key stays one SQL string literal.
            sSQL = sSQL & ", '" & Replace(LicenseKey, "'", "''") & "'"
            rsTemp = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)
            If Not rsTemp Is Nothing Then
                ' Only rows with a numeric NumberOfCameras in the range 0 to 9999 are used. If
                ' several qualify, the last one wins. With no valid row the function returns False
                ' and LicenseData is set to 0.
                Do While Not rsTemp.EOF
                    If IsNumeric(rsTemp.Fields("NumberOfCameras").Value) Then
                        If CInt(rsTemp.Fields("NumberOfCameras").Value) < 10000 And CInt(rsTemp.Fields("NumberOfCameras").Value) >= 0 Then
                            tempLicense = CShort(rsTemp.Fields("NumberOfCameras").Value)
                            GetLicenseData = True
                        End If
                    End If
                    rsTemp.MoveNext()
                Loop
                rsTemp.Close()
                rsTemp = Nothing
            End If
        End If
ExitFunction:
        If Not rsTemp Is Nothing Then
            rsTemp.Close()
        End If
        rsTemp = Nothing
        LicenseData = tempLicense
        Exit Function
ErrorHandler:
        If Not rsTemp Is Nothing Then rsTemp.Close()
        Err.Raise(Err.Number, Err.Source & "->dsComputer.GetLicenseData", Err.Description)
        Resume ExitFunction
    End Function
    Private Function GetLicenseData2()
        Dim rsTemp As ADODB.Recordset
        On Error GoTo ErrorHandler
        Dim sSQL As String
        Dim NumberOfCameras As Short
        Dim LicenseKey, LicenseDescription As String
        Dim objDBInfo As dsDatabaseInfo

        ' A new empty collection is created before anything is read. LicenseDataIPCameras
        ' therefore never returns Nothing, though it may return an empty collection.
        mobjIPCameraLicense = New dsIPCameraLicenseTypes
        GetLicenseData2 = Nothing


        If ConnectionInfoValid() Then
            objDBInfo = mobjMySystem.DatabaseInfo
            If objDBInfo.DatabaseVersionCheck("3.0.0.1") Then
                'pull license data for this computer from the database
                'call the stored procedure that returns the license data for each
                'defined license type

                If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("3.0.1.0") Then
                    sSQL = "sp_GetLicenseData2 " & ComputerId
                    rsTemp = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)
                    If Not rsTemp Is Nothing Then
                        Do While Not rsTemp.EOF
                            ' Rows whose key is "NONE", in any letter case, are left out of the
                            ' license collection.
                            If UCase(rsTemp.Fields("LicenseKey").Value) <> "NONE" Then
                                LicenseKey = rsTemp.Fields("LicenseKey").Value
                                LicenseDescription = rsTemp.Fields("LicenseDescription").Value
                                NumberOfCameras = rsTemp.Fields("MaxCameras").Value
                                mobjIPCameraLicense.Add(LicenseKey, LicenseDescription, NumberOfCameras)
                            End If
                            rsTemp.MoveNext()
                        Loop
                        rsTemp.Close()
                        rsTemp = Nothing
                    End If
                Else
                    GetAllLicenseData()
                    If LicenseForAxisCameras() > 0 Then
                        mobjIPCameraLicense.Add(AXIS_KEY, "AXIS License", LicenseForAxisCameras())
                    End If
                    If LicenseForIPIXCameras() > 0 Then
                        mobjIPCameraLicense.Add(IPIX_KEY, "IPIX License", LicenseForIPIXCameras())
                    End If
                End If
            End If
        End If
ExitFunction:
        If Not rsTemp Is Nothing Then
            rsTemp.Close()
        End If
        rsTemp = Nothing
        Exit Function
ErrorHandler:

        If Not rsTemp Is Nothing Then rsTemp.Close()
        Err.Raise(Err.Number, Err.Source & "->dsComputer.GetLicenseData2", Err.Description)
        Resume ExitFunction
    End Function

    Public Function LicenseIPCameraUsed(ByVal LicenseKey As String) As Short
        Dim lbc As Short

        On Error Resume Next
        lbc = 0
        lbc = mobjMySystem.IPCameras.NumberCamerasForLicenseKey(ComputerId, LicenseKey)
        LicenseIPCameraUsed = lbc
    End Function

    Public Function LicenseIPCameraNotUsed(ByVal LicenseKey As String) As Short
        Dim lUsedCameras, lTotalCameras, lNumNotUsed As Short
        On Error Resume Next

        'returns the number IP cameras for compressor type that are not used on this VAU

        lUsedCameras = 0
        lNumNotUsed = 0
        lUsedCameras = LicenseIPCameraUsed(LicenseKey)
        lTotalCameras = LicenseTotalIPCameras(LicenseKey)

        ' A negative result, with more cameras used than licensed, is clamped to 0. For example 4
        ' licensed and 6 used gives 0, not -2. Any error leaves both counts at 0.
        lNumNotUsed = lTotalCameras - lUsedCameras
        If lNumNotUsed >= 0 Then
            LicenseIPCameraNotUsed = lNumNotUsed
        Else
            LicenseIPCameraNotUsed = 0
        End If
    End Function

    Public Function LicenseTotalIPCameras(ByVal LicenseKey As String) As Short
        Dim lCameras As Short
        Dim objIPCamLicense As dsIPCameraLicenseType
        lCameras = 0
        objIPCamLicense = LicenseDataIPCameras.Item(LicenseKey)
        If Not objIPCamLicense Is Nothing Then
            lCameras = objIPCamLicense.NumberOfCameraLicenses
            'UPGRADE_NOTE: Object objIPCamLicense may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objIPCamLicense = Nothing
        End If

        LicenseTotalIPCameras = lCameras
    End Function

    Public Sub LicenseDataReset()
        ' After this, the next LicenseDataIPCameras call reloads the licenses from the database.
        On Error Resume Next
        'UPGRADE_NOTE: Object mobjIPCameraLicense may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        mobjIPCameraLicense = Nothing
    End Sub
    Public Function LicenseDataIPCameras() As dsIPCameraLicenseTypes
        On Error GoTo ErrorHandler
        ' An empty collection is treated the same as one never loaded. A computer with no IP
        ' licenses therefore queries the database on every call.
        If mobjIPCameraLicense Is Nothing Then
            GetLicenseData2()
        Else
            If mobjIPCameraLicense.Count = 0 Then
                GetLicenseData2()
            End If
        End If

        LicenseDataIPCameras = mobjIPCameraLicense
        Exit Function
ErrorHandler:
        Err.Raise(Err.Number, Err.Source & "->dsComputer.IPLicenseData", Err.Description)
    End Function

    Public Function IPCameraTypesWithLicenses() As dsIPCameraTypes
        Dim objCameraTypes As New dsIPCameraTypes
        Dim objCache As dsIPCameraType
        Dim objIPCameraTypes As dsIPCameraTypes


        For Each objCache In mobjMySystem.IPCameras.IPCameraTypes
            ' A camera type is offered only while at least one license for its key is still unused
            ' on this computer.
            If LicenseIPCameraNotUsed(objCache.LicenseKey) > 0 Then
                objCameraTypes.Add(objCache.Description, objCache.IPTypeID, objCache.LicenseKey)
            End If
        Next
        'UPGRADE_NOTE: Object objCache may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objCache = Nothing
        objIPCameraTypes = objCameraTypes
        'UPGRADE_NOTE: Object objCameraTypes may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objCameraTypes = Nothing
        IPCameraTypesWithLicenses = objIPCameraTypes
        'UPGRADE_NOTE: Object objIPCameraTypes may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objIPCameraTypes = Nothing

    End Function

    Private Sub GetAllLicenseData()
        Dim bResults As Boolean
        On Error GoTo ErrorHandler

        ' The reads stop at the first key that has no valid row, in the order IPIX, Axis, IP
        ' cameras, IQEye. Later counts keep their earlier values, and the flag stays False so the
        ' next license call retries.
        If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("3.0.0.1") Then
            bResults = GetLicenseData(miIPIXCamsLicense, IPIX_KEY)
            If bResults Then
                bResults = GetLicenseData(miAxisCamsLicense, AXIS_KEY)
            End If

            If bResults Then
                bResults = GetLicenseData(miNumIPCameras, IP_CAMERAS)
            End If

            If bResults Then
                bResults = GetLicenseData(miIQEyeCamsLicense, IQEYE_KEY)
            End If
            mbLicenseDataSet = bResults
        Else 'set them all to high numbers
            mbLicenseDataSet = True
            'We used to set the license data for analog cameras from the
            'computer.dbo.NumberOfCameras. This is no longer used. Now it is retrieved
            'on computer add/update from Computers.AnalogLicense, in the same way
            'license data is retrieved for other hardware.  If the license is NULL
            'then there is no license

        End If
        Exit Sub
ErrorHandler:
        Err.Raise(Err.Number, Err.Source & "dsComputer.GetAllLicenseData", Err.Description)
    End Sub

    Public Function LicenseForIPCameras() As Short
        'Description: number of licensed IP cameras
        If mbLicenseDataSet = False Then
            GetAllLicenseData()
        End If
        LicenseForIPCameras = miNumIPCameras
    End Function
    Public Function LicenseForAxisCameras() As Short
        'Description: number of licensed Axis cameras
        If mbLicenseDataSet = False Then
            GetAllLicenseData()
        End If
        LicenseForAxisCameras = miAxisCamsLicense
    End Function
    Public Function LicenseForIQEyeCameras() As Short
        'Description: number of licensed IQEye cameras
        If mbLicenseDataSet = False Then
            GetAllLicenseData()
        End If
        LicenseForIQEyeCameras = miIQEyeCamsLicense
    End Function
    Public Function LicenseForIPIXCameras() As Short
        'Description: number of licensed IPIX cameras
        If mbLicenseDataSet = False Then
            GetAllLicenseData()
        End If
        LicenseForIPIXCameras = miIPIXCamsLicense
    End Function

    Public Function LicenseForActiveAlertCameras() As Short
        'Description: to indicate that the Active Alert License is turned on
        If mbLicenseDataSet = False Then
            GetAllLicenseData()
        End If
        LicenseForActiveAlertCameras = miActiveAlertCamsLicense

    End Function
    Public Sub BoardInputDataRefresh()
        ' Errors are ignored, so a failed refresh can leave the board data partly updated.
        On Error Resume Next
        GetBoardInputData()
    End Sub
    Friend Sub GetBoardInputData()
        'Description: Refresh the array of board input data V2.0
        On Error Resume Next

        Dim sSQL As String
        Dim rsTemp As DataSet
        Dim objRow As DataRow

        Dim BoardNumber As Short
        Dim InputNumber As Short

        Dim objDBInfo As dsDatabaseInfo
        If ConnectionInfoValid() Then
            objDBInfo = mobjMySystem.DatabaseInfo
            If objDBInfo.DatabaseVersionCheck("3.0.0.0") Then
                sSQL = "sp_GetBoardInputData " & ComputerId
                rsTemp = mobjMyConnection.GetDataSetFromSQL(sSQL, False)
                    If rsTemp.Tables.Count > 0 Then
                        For Each objRow In rsTemp.Tables(0).Rows
                            BoardNumber = Convert.ToInt32(objRow("BoardNumber"))
                            InputNumber = Convert.ToInt32(objRow("InputNumber"))
                            ' Rows outside boards 1 to 4 or inputs 1 to 32 are skipped because
                            ' they would fall outside the arrays. Inputs with no row keep their
                            ' previous state, since nothing is cleared first.
                            If BoardNumber >= 1 And BoardNumber <= 4 And InputNumber >= 1 And InputNumber <= 32 Then
                                marrBoardInputs(BoardNumber).BoardActive = Convert.ToBoolean(objRow("BoardActive"))
                                If Convert.ToBoolean(objRow("InputDisabled")) Then
                                    marrBoardInputs(BoardNumber).Inputs(InputNumber).InputActive = False
                                Else
                                    marrBoardInputs(BoardNumber).Inputs(InputNumber).InputActive = True
                                End If
                                If objRow("CameraType").ToString = "Analog" Then
                                    marrBoardInputs(BoardNumber).Inputs(InputNumber).AnalogInput = True
                                Else
                                    marrBoardInputs(BoardNumber).Inputs(InputNumber).AnalogInput = False
                                End If
                            End If
                        Next
                    End If
                    If Not rsTemp Is Nothing Then
                        rsTemp.Dispose()
                    End If

            End If
        End If
    End Sub
    Public Function BoardActive(ByVal BoardNumber As Short) As Boolean
        'Description Returns whether a boards left camera is present or present and available for a preview window
        If BoardNumber >= 1 And BoardNumber <= 4 Then
            BoardActive = marrBoardInputs(BoardNumber).BoardActive
        Else
            BoardActive = False
        End If
    End Function

    Public Function InputActive(ByVal BoardNumber As Short, ByVal InputNumber As Short) As Boolean
        'Description Returns whether a camera for a given camera input is present and active
        InputActive = False
        If BoardNumber >= 1 And BoardNumber <= 4 Then
            If InputNumber >= 1 And InputNumber <= 32 Then
                InputActive = marrBoardInputs(BoardNumber).Inputs(InputNumber).InputActive
            End If
        End If
    End Function
    Public Function InputIsAnalog(ByVal BoardNumber As Short, ByVal InputNumber As Short) As Boolean
        'Description Returns whether a given camera input is an analog input
        InputIsAnalog = False
        If BoardNumber >= 1 And BoardNumber <= 4 Then
            If InputNumber >= 1 And InputNumber <= 32 Then
                InputIsAnalog = marrBoardInputs(BoardNumber).Inputs(InputNumber).AnalogInput
            End If
        End If
    End Function
    Public Function GetCameraNameByInput(ByVal InputNumber As Short, ByVal ZeroBased As Boolean) As String
        'Description; Used to find the name of a camera given an abstract camera number
        'it is possible that the board will be deleted from a computer, in which case the
        'its camera id should be noted
        'The vicinity length is used to be consisten with PowerVision, the origina
        'DS software which does not use zero based inputs
        'Change date: 7/16/03
        Dim tempDeviceID As String
        Dim bFound As Boolean
        Dim BoardNumber, CameraNumber As Short
        Dim ChannelInput As Short
        Dim objVideoInputDevice As dsVideoInputDevice = Nothing
        Dim objCamera As dsActiveCamera = Nothing
        On Error GoTo ExitFunction
        If ZeroBased = True Then
            ChannelInput = InputNumber + 1
        Else
            ChannelInput = InputNumber

        End If



        ' Channels 1 to 32 are board 1, 33 to 64 board 2, and so on. For example
        ' InputNumber 39 with ZeroBased True gives ChannelInput 40, which is board 2,
        ' camera 8.
        BoardNumber = (ChannelInput - 1) \ 32 + 1
        CameraNumber = ((ChannelInput - 1) Mod 32) + 1

        'CameraID comprises VAUID, Board number, and camera number
        tempDeviceID = ComputerId & "BRD" & BoardNumber & "CAM" & VB6.Format(CameraNumber, "0#")
        'attempt to look up the device id
        'If it is not found then we have the backup of
        bFound = False
        ' This reads mobjVideoInputDevices directly and never loads it. If it is Nothing the loop
        ' errors, jumps to ExitFunction, and the fallback ID is returned.
        For Each objVideoInputDevice In mobjVideoInputDevices
            If objVideoInputDevice.VideoInputDeviceNumber = BoardNumber Then
                bFound = True
                Exit For
            End If
        Next
        ' bFound is needed because after a loop that runs to the end, objVideoInputDevice still
        ' holds the last device rather than Nothing.
        If bFound = True Then
            objCamera = objVideoInputDevice.ActiveCameraForInput(CameraNumber)
            If objCamera Is Nothing = False Then
                tempDeviceID = objCamera.CameraName
                'UPGRADE_NOTE: Object objCamera may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                objCamera = Nothing
            End If
        End If
ExitFunction:
        'UPGRADE_NOTE: Object objCamera may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objCamera = Nothing
        'UPGRADE_NOTE: Object objVideoInputDevice may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objVideoInputDevice = Nothing
        GetCameraNameByInput = tempDeviceID

    End Function
    Public Function NumAudioBoards() As Short
        'Description: Count the number of TX-400 audio input devices
        'on the current VAU that are set up for capture
        Dim NumBoards As Short
        Dim objInputDevice As dsVideoInputDevice
        NumBoards = 0
        ' mobjVideoInputDevices must already be loaded, through VideoInputDevices or SaveData.
        ' This loop does not load it and fails when it is Nothing.
        For Each objInputDevice In mobjVideoInputDevices

            'change to support multiple audio boards
            If InStr(LCase(objInputDevice.VideoInputDeviceType.DeviceName), LCase("XPressTX-400")) > 0 Then
                NumBoards = NumBoards + 1
            Else
                If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("4.0.0.2") Then
                    If InStr(LCase(objInputDevice.VideoInputDeviceType.DeviceName), LCase("ECP240-32")) > 0 Or InStr(LCase(objInputDevice.VideoInputDeviceType.DeviceName), LCase("ECP240-16")) > 0 Or InStr(LCase(objInputDevice.VideoInputDeviceType.DeviceName), LCase("MP4000")) > 0 Or InStr(LCase(objInputDevice.VideoInputDeviceType.DeviceName), LCase("MP2000")) > 0 Or InStr(LCase(objInputDevice.VideoInputDeviceType.DeviceName), LCase("MP3000")) > 0 Or InStr(LCase(objInputDevice.VideoInputDeviceType.DeviceName), LCase("HP3000")) > 0 Or InStr(LCase(objInputDevice.VideoInputDeviceType.DeviceName), LCase("HP4000")) > 0 Then
                        NumBoards = NumBoards + 1
                    End If
                End If
            End If
        Next
        NumAudioBoards = NumBoards
    End Function
    Public Function NumTX400Boards() As Short
        'Description: Count the number of TX-400 audio input devices
        'on the current VAU that are set up for capture
        Dim NumBoards As Short
        Dim objInputDevice As dsVideoInputDevice
        NumBoards = 0
        ' mobjVideoInputDevices must already be loaded, because this loop does not load it. Names
        ' are matched as case-insensitive substrings.
        For Each objInputDevice In mobjVideoInputDevices


            If InStr(LCase(objInputDevice.VideoInputDeviceType.DeviceName), LCase("XPressTX-400")) > 0 Then
                NumBoards = NumBoards + 1
            End If
        Next
        NumTX400Boards = NumBoards
    End Function

    Public Function AudioChannels() As dsAudioChannels
        'Description: If any TX-400 support board are present
        'a dsAudioChannels object is returned.

        'drD145-1 V2.2, dr32 V2.1
        Dim objAudioChannels As dsAudioChannels = Nothing

        Dim objDBInfo As dsDatabaseInfo
        objDBInfo = mobjMySystem.DatabaseInfo
        ' Databases older than 2.3.0 get Nothing rather than an empty channel object.
        If objDBInfo.DatabaseVersionCheck("2.3.0") Then
            Dim objAudioChannels2 As dsAudioChannels
            objAudioChannels2 = New dsAudioChannels
            objAudioChannels2.TCPIPAddress = TCPIPAddress
            objAudioChannels2.UserName = mobjMySystem.UserID
            objAudioChannels2.Password = mobjMySystem.Password
            objAudioChannels2.NumTXBoards = NumTX400Boards
            objAudioChannels2.NumAudioBoards = NumAudioBoards

            objAudioChannels = objAudioChannels2
            'New July 20, 2005 - Object disposed
            'UPGRADE_NOTE: Object objAudioChannels2 may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objAudioChannels2 = Nothing
        End If

        AudioChannels = objAudioChannels

    End Function

    Public Sub RefreshVideoAnalysis()
        On Error GoTo ErrorHandler
        Dim rsTemp As ADODB.Recordset
        If ConnectionInfoValid() Then
            If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
                'Change date: 3/14/05, changed from 1.9 to 2.0
                '7/7/03 rebuilt continuous, lost by default
                Dim sSQL As String
                ' The first call fills the recorded totals and the second call fills the
                ' continuous totals plus TotalSize. In both loops only the last row's values are
                ' kept.
                sSQL = "sp_CalcRecording 0, " & ComputerId & ", 0"
                rsTemp = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)
                If Not rsTemp Is Nothing Then
                    With rsTemp
                        Do While Not .EOF
                            mlRecordedDays = CInt(.Fields("NumberOfDays").Value)
                            mlRecordedHours = CInt(.Fields("NumberOfHours").Value)
                            mlRecordedMinutes = CInt(.Fields("NumberOfMinutes").Value)
                            mlRecordedSpace = CInt(.Fields("VideoSize").Value)
                            .MoveNext()
                        Loop
                    End With
                    rsTemp.Close()
                    rsTemp = Nothing
                End If

                sSQL = "sp_CalcRecording 1, " & ComputerId & ", 1"
                rsTemp = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)
                If Not rsTemp Is Nothing Then
                    With rsTemp
                        Do While Not .EOF
                            mlContinuousDays = CInt(.Fields("NumberOfDays").Value)
                            mlContinuousHours = CInt(.Fields("NumberOfHours").Value)
                            mlContinuousMinutes = CInt(.Fields("NumberOfMinutes").Value)
                            mlContinuousSpace = CInt(.Fields("VideoSize").Value)
                            mlTotalRecordedSize = CInt(.Fields("TotalSize").Value)
                            .MoveNext()
                        Loop
                    End With
                    rsTemp.Close()
                    rsTemp = Nothing
                End If
            Else
                ' Databases older than 2.0.0 have no recording analysis. Every total is reported
                ' as 0 but still counts as refreshed.
                mlRecordedDays = 0
                mlRecordedHours = 0
                mlRecordedMinutes = 0
                mlRecordedSpace = 0
                mlContinuousDays = 0
                mlContinuousHours = 0
                mlContinuousMinutes = 0
                mlContinuousSpace = 0
                mlTotalRecordedSize = 0
            End If
        End If
        ' The flag is set even when the connection is not valid, in which case nothing is read.
        ' Lazy getters will not retry; call RefreshVideoAnalysis directly to reread. After an
        ' error the flag stays False, so the next getter tries again.
        mbRecordSpace = True
        mdteRefreshAsOf = Now
        Exit Sub
ErrorHandler:
        If Not (rsTemp Is Nothing) Then
            rsTemp.Close()
            rsTemp = Nothing
        End If
        Err.Raise(Err.Number, Err.Source & "->dsComputer.RefreshVideoAnalysis", Err.Description)
    End Sub
    Public Sub ArchiveRestoreUpdate(ByVal Drive As String, ByVal MinFreeMB As Integer)
        'Description: Saved the drive to be used as the video archive/restore temp terminal
        'Change date: 9/18/03
        mobjMySystem.Computers.UpdateArchiveRestore(Drive, MinFreeMB)
    End Sub
    Friend Sub DeleteComputer()
        'Description: Delete an instance of dsComputer from the database
        'Change date: 8/7/03
        Dim bResults As Boolean
        Dim sSQL As String

        ' The user's IP, with quotes doubled, is added only for databases from 2.0.0 on. The
        ' result of the delete is not checked.
        sSQL = "sp_DeleteComputer " & mvarComputerID
        If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
            sSQL = sSQL & " , '" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"

        End If
        If (ConnectionInfoValid()) Then
            bResults = mobjMyConnection.ExecSQLFull(sSQL, True)
        Else
            Exit Sub
        End If
    End Sub
    Public Function CameraDetails() As dsActiveCamera
        Dim objCameraDetails As New dsActiveCamera
        Dim objCameraDetails2 As dsActiveCamera
        objCameraDetails.Server = mobjMySystem
        objCameraDetails.VideoInputDeviceTypes = mobjMySystem.VideoInputDeviceTypes
        objCameraDetails.CameraInputs = mobjMySystem.CameraInputs
        ' This is a new, unsaved camera filled in with this computer's lookups and name.
        objCameraDetails.CameraPortName = "COMPUTER"
        objCameraDetails.ComputerName = mvarComputerName
        objCameraDetails2 = objCameraDetails
        'UPGRADE_NOTE: Object objCameraDetails may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objCameraDetails = Nothing
        CameraDetails = objCameraDetails2
        'UPGRADE_NOTE: Object objCameraDetails2 may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objCameraDetails2 = Nothing
    End Function
    Friend Function GetDeviceById(ByVal ID As Short) As dsVideoInputDevice
        Dim bFound As Boolean
        Dim objCache As dsVideoInputDevice = Nothing
        Dim objCache2 As dsVideoInputDevice = Nothing
        Dim objCache3 As dsVideoInputDevice
        bFound = False
        For Each objCache In mobjVideoInputDevices
            ' bFound is needed because after a loop that runs to the end, objCache still holds the
            ' last device. Nothing is returned when no ID matches.
            If objCache.VideoInputDeviceID = ID Then
                bFound = True
                Exit For
            End If
        Next
        If bFound Then
            objCache2 = objCache
        End If
        'UPGRADE_NOTE: Object objCache may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objCache = Nothing
        objCache3 = objCache2
        'UPGRADE_NOTE: Object objCache2 may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objCache2 = Nothing
        GetDeviceById = objCache3
        'UPGRADE_NOTE: Object objCache3 may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objCache3 = Nothing
    End Function
    Public Function GetVideoInputDeviceID(ByVal BoardNumber As Short) As Short
        Dim lVIDId As Short
        Dim objVideoInputDevice As dsVideoInputDevice
        ' 0 is returned when no device has this board number.
        lVIDId = 0
        For Each objVideoInputDevice In mobjVideoInputDevices
            If objVideoInputDevice.VideoInputDeviceNumber = BoardNumber Then
                lVIDId = objVideoInputDevice.VideoInputDeviceID
                Exit For
            End If
        Next
        'UPGRADE_NOTE: Object objVideoInputDevice may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objVideoInputDevice = Nothing
        GetVideoInputDeviceID = lVIDId
    End Function
    Friend Function VideoInputDeviceExists(ByVal VIDId As Short) As Boolean
        Dim objVideoInputDevice As dsVideoInputDevice
        objVideoInputDevice = GetDeviceById(VIDId)
        If objVideoInputDevice Is Nothing Then
            VideoInputDeviceExists = False
        Else
            VideoInputDeviceExists = True
            'UPGRADE_NOTE: Object objVideoInputDevice may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objVideoInputDevice = Nothing
        End If
    End Function
    Public Sub DeleteStorageLocation(ByVal ID As Integer)

        'Description: Delete a computer storage location (only if it has no stored video
        'Change date: 8/14/03
        If mobjMySystem.StorageLocations.StorageLocationHasVideo(ID) = False Then
            mobjMySystem.StorageLocations.DeleteStorageLocation(ID)
        End If

    End Sub
    Public Sub AddStorageLocation(ByVal Drive As String, ByVal MinFreeMB As Integer, ByVal ReservedForStorage As Boolean, ByVal UseCache As Boolean)
        'Description: Add a storage location to the current computer 
        'Change date: 9/18/03
        Dim objStorageLocation As New dsStorageLocation
        With objStorageLocation
            .CacheUsed = UseCache
            .Available = False
            .ComputerId = mvarComputerID
            .Drive = Drive
            ' ID 0 marks the location as new. Type 1 puts it in StorageLocationsUNC, not
            ' StorageLocationsLocal.
            .ID = 0
            .LastRequestMB = 0
            .MinFreeMB = MinFreeMB
            .ReservedForStorage = ReservedForStorage
            .StorageType = 1
            .System_Renamed = mobjMySystem
            .TotalMB = 0
            .UnusedMB = 0
        End With
        mobjMySystem.StorageLocations.AddStorageLocation(objStorageLocation)
        'UPGRADE_NOTE: Object objStorageLocation may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objStorageLocation = Nothing
    End Sub
    Private Function ComputerNameChanged() As Boolean
        'Description: Determine whether the name field was changed - this
        'affects update versus SaveAs
        ComputerNameChanged = (mvarComputerName2 <> mvarComputerName)
    End Function
    Private Function ComputerBaseDataChanged() As Boolean
        'Description: Determine if the base data for the computer changed  

        Dim bResults As Boolean

        bResults = False
        '3/25/05
        If miContinuousPercent <> miContinuousPercent2 Then
            bResults = True
        End If
        ' These compare stored raw values. ComputerName and TCPIPAddress are trimmed only when
        ' read, so a value that differs only by spaces still counts as a change.
        If msLocation2 <> msLocation Then
            bResults = True
        End If
        If mvarComputerName2 <> mvarComputerName Then
            bResults = True
        End If
        If mvarTCPIPAddress2 <> mvarTCPIPAddress Then
            bResults = True
        End If
        If (mvarPortNumber2 <> mvarPortNumber) Then
            bResults = True
        End If
        If (mvarPrealarmMB2 <> mvarPrealarmMB) Then
            bResults = True
        End If
        If mvarCopyToServer2 <> mvarCopyToServer Then
            bResults = True
        End If
        ComputerBaseDataChanged = bResults
    End Function

    Public Function Changed() As Boolean
        Dim bResults As Boolean
        Dim objSubCol As dsSerialInputs 'serial inputs of this computer
        'Description: Returns True if any field has changed
        bResults = ComputerBaseDataChanged()

        If bResults = False Then
            ' Devices must already be loaded, as this is not a lazy read. The checks stop at the
            ' first collection that reports a change.
            If mobjVideoInputDevices.Changed Then
                bResults = True
            End If
        End If
        If bResults = False Then
            objSubCol = Me.SerialInputs
            If objSubCol.Changed Then
                bResults = True
            End If
            'UPGRADE_NOTE: Object objSubCol may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objSubCol = Nothing
        End If

        If bResults = False Then
            If Me.StorageLocations.Changed Then
                bResults = True
            End If
        End If

        Changed = bResults
    End Function

    Public Sub UndoChanges()

        msLocation = msLocation2
        mvarComputerName = mvarComputerName2
        mvarTCPIPAddress = mvarTCPIPAddress2
        mvarPortNumber = mvarPortNumber2
        mvarPrealarmMB = mvarPrealarmMB2
        mvarCopyToServer = mvarCopyToServer2
        miContinuousPercent = miContinuousPercent2
        mobjVideoInputDevices.UndoChanges()
        ' SerialInputs builds a new filtered collection on each read. After undoing, the system
        ' drops serial inputs left empty.
        SerialInputs.UndoChanges()
        mobjMySystem.SerialInputsRemoveEmpty()

        ' This undoes every storage location in the system, not only the ones filtered to this
        ' computer by StorageLocations.
        mobjMySystem.StorageLocations.UndoChanges()
    End Sub

    Friend Sub MakeCopy()
        'Description: Copy data into the secondary variables used to
        'track when values have changed
        msLocation2 = msLocation
        mvarComputerName2 = mvarComputerName
        mvarTCPIPAddress2 = mvarTCPIPAddress
        mvarPortNumber2 = mvarPortNumber
        mvarPrealarmMB2 = mvarPrealarmMB
        mvarCopyToServer2 = mvarCopyToServer
        miContinuousPercent2 = miContinuousPercent

    End Sub

    Private Function SaveComputerBaseData() As Boolean
        Dim bResults As Boolean
        Dim objCommand As ADODB.Command = Nothing

        'save only the base data for the computer
        On Error GoTo ErrorHandler
        bResults = False
        If ConnectionInfoValid() Then
            objCommand = New ADODB.Command
            objCommand.CommandText = "sp_Computer_update"
            objCommand.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            With mobjMyConnection
                ' ADO type codes: 130 is adWChar, 129 adChar, 3 adInteger, 11 adBoolean, 200
                ' adVarChar and 16 adTinyInt. Direction 1 is input and 2 is output.
                .AddParamToCommand(objCommand, "ComputerName", 130, 1, 256, ComputerName)
                .AddParamToCommand(objCommand, "Location", 130, 1, 256, Location)
                .AddParamToCommand(objCommand, "IPAddress", 129, 1, 15, TCPIPAddress)

                .AddParamToCommand(objCommand, "PrealarmMB", 3, 1, 0, PrealarmMB)
                .AddParamToCommand(objCommand, "ComputerId", 3, 1, 0, ComputerId)
                .AddParamToCommand(objCommand, "VideoServerPort", 3, 1, 0, PortNumber)
                ' CInt(True) is -1 in Visual Basic, so Abs maps True to 1 and False to 0.
                .AddParamToCommand(objCommand, "CopyToServer", 3, 1, 0, Math.Abs(CInt(CopyToServer)))
                ' SetAsDefault is always sent as False here. SaveData's SetAsDefault argument goes
                ' only to the serial input save.
                .AddParamToCommand(objCommand, "SetAsDefault", 11, 1, 0, False)
                If (mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0")) Then
                    .AddParamToCommand(objCommand, "UserIP", 200, 1, 50, mobjMySystem.Environment.IPAddress)
                    .AddParamToCommand(objCommand, "ContinuousPercent", 16, 1, 50, ContinuousPercent)
                End If
                .AddParamToCommand(objCommand, "RETURN_VALUE", 3, 2, 0, Nothing) 'Return value
                ' The save counts as successful only when ExecCommand returns 0.
                SaveComputerBaseData = (.ExecCommand(objCommand, False) = 0) 'Return value

            End With
        Else
            SaveComputerBaseData = False
        End If
ReturnResults:
        If Not objCommand Is Nothing Then
            'UPGRADE_NOTE: Object objCommand may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objCommand = Nothing
        End If
        Exit Function
ErrorHandler:
        Err.Raise(Err.Number, Err.Source, Err.Description)
        GoTo ReturnResults
    End Function
    Public Function PTZTypesNotDefined() As String

        'Change V2.1
        Dim objSerialInput As dsSerialinput
        Dim objSerialInputs As dsSerialInputs
        Dim sResults As String
        On Error Resume Next
        sResults = ""
        objSerialInputs = SerialInputs
        If Not objSerialInputs Is Nothing Then
            ' This returns the COM port name of the first PTZ serial input whose PTZ type is 0 or
            ' below, or "" when there is none. Errors are ignored.
            For Each objSerialInput In objSerialInputs
                If objSerialInput.SerialComTypeID = mobjMySystem.SerialCOMTypes.PTZComTypeID Then
                    If objSerialInput.PTZTypeId <= 0 Then
                        sResults = objSerialInput.COMPortName
                        Exit For
                    End If
                End If
            Next
        End If

        'UPGRADE_NOTE: Object objSerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objSerialInput = Nothing
        'UPGRADE_NOTE: Object objSerialInputs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objSerialInputs = Nothing
        PTZTypesNotDefined = sResults

    End Function
    Public Sub SaveData(ByVal SetAsDefault As Boolean)
        On Error GoTo ErrorHandler
        Dim bCompChange As Boolean
        Dim sOldComp As String
        Dim objSerialInputs As dsSerialInputs = Nothing
        Dim objStorageLocation As dsStorageLocation = Nothing
        Dim objInputDevice As dsVideoInputDevice = Nothing 'input board instance



        objStorageLocation = Nothing
        sOldComp = Nothing
        ' Only Nothing triggers a load here. An empty but existing collection is left as it is,
        ' unlike in the VideoInputDevices property.
        If (mobjVideoInputDevices Is Nothing) Then
            InitVideoInputDevices()
        End If


        ' ComputerId 0 marks a computer not yet in the database. AddComputer sets the real ID only
        ' when the insert returns a positive value.
        If mvarComputerID = 0 Then
            'add a new VAU
            If AddComputer() = True Then
                'update the com ports to the DB
                mobjMySystem.COMPorts.GetData()

                'create the necessary videoinputdevice objects
                If mobjVideoInputDevices.CreateVideoInputDevices(mvarComputerID, mvarComputerName) = True Then
                    mobjMySystem.Computers.RenameComputer("3.RAY14159") 'remove the high level computer...
                    ActiveCameras = mobjMySystem.ActiveCameras.ActiveCamerasForComputer(ComputerName)
                End If
                mobjMySystem.AudioServersUpdate(TCPIPAddress, NumTX400Boards, NumAudioBoards)
            End If
            MakeCopy()
        Else
            'Get the data for the current version of the system computers
            '

            If ComputerNameChanged() Then
                ' The old name must be taken here, before MakeCopy below overwrites
                ' mvarComputerName2 with the new name. ChangeComputerName needs the old name to
                ' find what to rename.
                sOldComp = mvarComputerName2
                bCompChange = True
            Else
                bCompChange = False
            End If

            ' The device, serial input and storage saves below run even when the base data save
            ' fails or nothing changed. Only MakeCopy and the rename depend on the base save
            ' succeeding.
            If ComputerBaseDataChanged() Then
                If SaveComputerBaseData() Then

                    MakeCopy()

                    'update any accessory objects before refresh, to avoid errors
                    If bCompChange Then
                        System_Renamed.ChangeComputerName(sOldComp)
                    End If
                End If
            End If
            'Review (DR32, D155-1)
            For Each objInputDevice In mobjVideoInputDevices

                If objInputDevice.Changed Then
                    mobjVideoInputDevices.SaveVideoInputDevice(objInputDevice.Key, False)
                End If

            Next
            'UPGRADE_NOTE: Object objInputDevice may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objInputDevice = Nothing

            objSerialInputs = SerialInputs
            If objSerialInputs.Changed Then
                'note: this will save all changed, new and deleted serial inputs
                objSerialInputs.SaveData(SetAsDefault)
            End If

            'UPGRADE_NOTE: Object objSerialInputs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objSerialInputs = Nothing

            'review D155-1, DR32 - save storage location changes
            For Each objStorageLocation In mobjMySystem.StorageLocations
                If objStorageLocation.Changed Then
                    mobjMySystem.StorageLocations.UpdateStorageLocation(objStorageLocation.ID)
                End If
            Next

            mobjMySystem.AudioServersUpdate(TCPIPAddress, NumTX400Boards, NumAudioBoards)
        End If
ExitSub:



        If Not objSerialInputs Is Nothing Then
            'UPGRADE_NOTE: Object objSerialInputs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objSerialInputs = Nothing
        End If
        If Not objInputDevice Is Nothing Then
            'UPGRADE_NOTE: Object objInputDevice may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objInputDevice = Nothing
        End If
        If Not objStorageLocation Is Nothing Then
            'UPGRADE_NOTE: Object objStorageLocation may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objStorageLocation = Nothing
        End If
        Exit Sub

ErrorHandler:
        Err.Raise(Err.Number, Err.Source, Err.Description)
        GoTo ExitSub
    End Sub

    Public Function SerialInputUsedInZone(ByVal SerialInputID As Integer) As Boolean
        'Description: Check whether the serial input is used in
        'the definition of a zone. The zone details are not needed - only
        'the number of zones associated with the input.

        'Note:  All serial input device changes, including deletes, are made
        'and saved as a group by calling AS2Data.SaveData.

        Dim rsTemp As ADODB.Recordset = Nothing
        Dim sSQL As String

        On Error GoTo ErrorHandler
        SerialInputUsedInZone = False

        If ConnectionInfoValid() Then

            sSQL = "select count(*) Num from zoneserialconfig where serialid = " & SerialInputID
            rsTemp = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)
            If Not rsTemp Is Nothing Then
                With rsTemp
                    Do While Not .EOF
                        ' A null or non-numeric count is treated as not used.
                        If IsDBNull(.Fields("Num").Value) = False Then
                            If IsNumeric(.Fields("Num").Value) Then
                                SerialInputUsedInZone = (CInt(.Fields("Num").Value) > 0)
                            End If
                        End If
                        .MoveNext()
                    Loop
                End With
                'UPGRADE_NOTE: Object rsTemp may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                rsTemp.Close()
                rsTemp = Nothing
            End If
        Else
            SerialInputUsedInZone = False
        End If
ReturnResults:
        If Not rsTemp Is Nothing Then
            rsTemp.Close()
            rsTemp = Nothing
        End If
        Exit Function
ErrorHandler:
        SerialInputUsedInZone = False
        If Not rsTemp Is Nothing Then rsTemp.Close()
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume ReturnResults
    End Function
    Public Sub DeleteSerialInputDevice(ByVal SerialInputID As Integer)
        'Change date: 8/22/03
        '-  This function simply calls System..DeleteSerialInput
        'Note:  All serial input device changes, including deletes, are made
        'and saved as a group by calling AS2Data.SaveData.
        mobjMySystem.SerialInputs.DeleteSerialInput(SerialInputID)
    End Sub
    Public Function CreateSerialInputDevice(ByVal COMPortID As Integer) As dsSerialinput
        'Description: Create an UNSAVED serial input device
        'COMPortID - id of the COM port that the serial input device uses
        'function returns - newly created serial input object

        'Change date: 8/26/03
        On Error GoTo ErrorHandler
        Dim objEndOfLineChars As dsEndOfLineChars
        Dim objSerialComTypes As dsSerialComTypes
        Dim tCharTypeID, tBitsPerSecondId, tBitTimeTypeID, tDataBitsId, tSerialComTypeId As Short
        Dim lSerialInputID As Integer
        Dim objSerialInput As dsSerialinput = Nothing
        objEndOfLineChars = mobjMySystem.EndOfLineChars
        objSerialComTypes = mobjMySystem.SerialCOMTypes
        If Not objEndOfLineChars Is Nothing And Not objSerialComTypes Is Nothing Then
            If objEndOfLineChars.Count > 0 And objSerialComTypes.Count > 0 Then

                ' The first end-of-line entry supplies the character, bit time and data bits IDs,
                ' and the first serial type supplies the type ID. Nothing is returned when either
                ' list is empty or the create returns an ID of 0 or below.
                tCharTypeID = objEndOfLineChars(1).NumericValue
                tBitsPerSecondId = objEndOfLineChars(1).NumericValue
                tBitTimeTypeID = objEndOfLineChars(1).NumericValue
                tDataBitsId = objEndOfLineChars(1).NumericValue
                tSerialComTypeId = objSerialComTypes(1).ID

                lSerialInputID = mobjMySystem.SerialInputs.CreateSerialInputDevice(COMPortID, tCharTypeID, tBitTimeTypeID, tDataBitsId, tSerialComTypeId)
                If lSerialInputID > 0 Then
                    ' The collection is keyed by the ID as a string, so the numeric ID is
                    ' converted before the lookup.
                    objSerialInput = mobjMySystem.SerialInputs.Item(CStr(lSerialInputID))
                Else
                    objSerialInput = Nothing
                End If
            End If
        End If

ReturnResults:
        If Not objEndOfLineChars Is Nothing Then
            'UPGRADE_NOTE: Object objEndOfLineChars may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objEndOfLineChars = Nothing
        End If
        If Not objSerialComTypes Is Nothing Then
            'UPGRADE_NOTE: Object objSerialComTypes may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objSerialComTypes = Nothing
        End If
        CreateSerialInputDevice = objSerialInput
        Exit Function
ErrorHandler:
        Err.Raise(Err.Number, Err.Source, Err.Description)
        GoTo ReturnResults
    End Function
    Private Function AddComputer() As Boolean
        Dim rsTemp As ADODB.Recordset
        Dim objCommand As ADODB.Command = Nothing
        Dim sSQL As String
        On Error GoTo ErrorHandler
        'change date: 8/14/03
        Dim lComputerID As Integer
        If ConnectionInfoValid() Then
            objCommand = New ADODB.Command
            objCommand.CommandText = "sp_Computer_insert"
            objCommand.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            With mobjMyConnection
                .AddParamToCommand(objCommand, "ComputerName", 130, 1, 256, ComputerName)
                .AddParamToCommand(objCommand, "Location", 130, 1, 256, Location)
                .AddParamToCommand(objCommand, "IPAddress", 129, 1, 15, TCPIPAddress)
                .AddParamToCommand(objCommand, "PrealarmMB", 3, 1, 0, PrealarmMB)
                .AddParamToCommand(objCommand, "VideoServerPort", 3, 1, 0, PortNumber)
                .AddParamToCommand(objCommand, "CopyToServer", 3, 1, 0, Math.Abs(CInt(CopyToServer)))
                .AddParamToCommand(objCommand, "SetAsDefault", 11, 1, 0, False)
                If (mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0")) Then
                    .AddParamToCommand(objCommand, "UserIP", 200, 1, 50, mobjMySystem.Environment.IPAddress)
                End If

                .AddParamToCommand(objCommand, "RETURN_VALUE", 3, 2, 0, Nothing) 'Return value

                ' The value ExecCommand returns is taken as the new ComputerId. Any value of 0 or
                ' below counts as a failed insert.
                lComputerID = .ExecCommand(objCommand, False) 'Return value


                'dr250 - new licensing system
                If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("3.0.3.0") And lComputerID > 0 Then
                    ' A failure of this licence update is ignored. The in-memory licence is set to
                    ' 128 before the update runs, so it stays 128 even if the database write
                    ' fails.
                    On Error Resume Next
                    sSQL = "Update Computer Set AnalogLicense = 128 where ComputerId = " & lComputerID
                    'Instance variable convering analog licensing system is made available right away
                    miNumOfLicenseAnalogCameras = 128
                    .ExecSQLFull(sSQL, False)
                    On Error GoTo ErrorHandler
                End If
                'end licensing system
            End With
            'external function call -
            sSQL = "sp_GetArchiveRestoreLocation"
            rsTemp = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)
            If Not rsTemp Is Nothing Then
                With rsTemp
                    Do While Not .EOF
                        ArchiveDrive = .Fields("Drive").Value
                        ArchiveMinFreeMB = CInt(.Fields("MinFreeMB").Value)
                        .MoveNext()
                    Loop
                End With
                rsTemp.Close()
                rsTemp = Nothing
            End If

            If lComputerID > 0 Then
                'Get any needed information from the server that was not
                'returned as part of the add computer code.
                If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
                    sSQL = "sp_ComputerContinuousPercent " & lComputerID
                    rsTemp = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)

                    If Not rsTemp Is Nothing Then
                        'note continuous percent passed to DB as passed parameter but
                        'returned by sp call to avoid the date's communication
                        If IsNumeric(rsTemp.Fields("ContinuousPercent").Value) Then
                            ContinuousPercent = CType(rsTemp.Fields("ContinuousPercent").Value, Short)
                        Else
                            ContinuousPercent = 0
                        End If

                        rsTemp.Close()
                        rsTemp = Nothing
                    End If

                Else
                    ContinuousPercent = 0

                End If

                AddComputer = True
                'set the computer id
                mvarComputerID = lComputerID
            Else
                AddComputer = False
            End If
        Else
            AddComputer = False
        End If

ReturnResults:
        If Not rsTemp Is Nothing Then
            rsTemp.Close()
            rsTemp = Nothing
        End If
        If Not objCommand Is Nothing Then
            'UPGRADE_NOTE: Object objCommand may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objCommand = Nothing
        End If

        Exit Function
ErrorHandler:
        AddComputer = False
        Err.Raise(Err.Number, Err.Source, Err.Description)
        GoTo ReturnResults
    End Function

    Private Sub InitVideoInputDevices()
        'Description: Create the VideoInputDevices collection for the active instance
        Dim objInputDevice As dsVideoInputDevice = Nothing 'Video Input Device Object
        Dim objVideoInputDevices As New dsVideoInputDevices

        ' All devices in the system are loaded into a temporary collection, and only those with
        ' this ComputerId are kept.
        With objVideoInputDevices
            .SetConnectionTrusted(mobjMyConnection.UseTrustedConnection)
            .System_Renamed = mobjMySystem
            .GetData()
        End With

        mobjVideoInputDevices = New dsVideoInputDevices
        mobjVideoInputDevices.System_Renamed = mobjMySystem
        For Each objInputDevice In objVideoInputDevices
            If objInputDevice.ComputerID = ComputerId Then
                mobjVideoInputDevices.AddByObject(objInputDevice)
            End If
        Next
        ' The snapshot is taken right after loading so that Changed starts as False for the
        ' freshly read devices.
        mobjVideoInputDevices.MakeCopy()
        If Not objInputDevice Is Nothing Then
            'UPGRADE_NOTE: Object objInputDevice may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objInputDevice = Nothing
        End If
        If Not objVideoInputDevices Is Nothing Then
            'UPGRADE_NOTE: Object objVideoInputDevices may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objVideoInputDevices = Nothing
        End If

    End Sub

    Private Function ConnectionInfoValid() As Boolean
        'Description: See if the database refernce object has been created,
        'and update all of its properties if it has been created
        If mobjMyConnection Is Nothing Then
            ConnectionInfoValid = False
        Else
            With mobjMyConnection
                ' Credentials and server address are copied from the system on every call, so
                ' later changes to the system's login take effect on the next query.
                .UserName = mobjMySystem.UserID
                .Password = mobjMySystem.Password
                .ServerIP = mobjMySystem.TCPIPAddress
            End With
            ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid
        End If
    End Function
    Private Sub Class_Initialize_Renamed()
        Dim iBoard, iInput As Short
        ' ReDim(4) and ReDim(32) create indexes 0 to 4 and 0 to 32. Boards 1 to 4 and inputs 1 to
        ' 32 are used, and index 0 is never read.
        ReDim marrBoardInputs(4)
        mbLicenseDataSet = False
        miAxisCamsLicense = 0
        miIPIXCamsLicense = 0
        miActiveAlertCamsLicense = 0
        For iBoard = 1 To 4
            marrBoardInputs(iBoard).BoardActive = False
            ReDim marrBoardInputs(iBoard).Inputs(32)
            For iInput = 1 To 32
                ' Until board data is loaded, every input reports as analog and inactive.
                marrBoardInputs(iBoard).Inputs(iInput).AnalogInput = True
                marrBoardInputs(iBoard).Inputs(iInput).InputActive = False
            Next
        Next

        mobjMyConnection = New clsMyConnection
        mbRecordSpace = False


    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Friend Sub PrepareDestroy()
        ' After this runs, any member that reaches the system, connection or devices fails until
        ' they are set again.
        If Not mobjMySystem Is Nothing Then
            'UPGRADE_NOTE: Object mobjMySystem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjMySystem = Nothing
        End If
        If Not (mobjMyCameras Is Nothing) Then
            'UPGRADE_NOTE: Object mobjMyCameras may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjMyCameras = Nothing
        End If
        If Not (mobjVideoInputDevices Is Nothing) Then
            'UPGRADE_NOTE: Object mobjVideoInputDevices may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjVideoInputDevices = Nothing
        End If
        If Not mobjMyConnection Is Nothing Then
            'UPGRADE_NOTE: Object mobjMyConnection may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjMyConnection = Nothing
        End If
        If Not (mobjIPCameraLicense Is Nothing) Then
            'UPGRADE_NOTE: Object mobjIPCameraLicense may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjIPCameraLicense = Nothing
        End If

    End Sub
    Private Sub Class_Terminate_Renamed()
        If Not mobjMySystem Is Nothing Then
            'UPGRADE_NOTE: Object mobjMySystem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjMySystem = Nothing
        End If
        If Not (mobjMyCameras Is Nothing) Then
            'UPGRADE_NOTE: Object mobjMyCameras may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjMyCameras = Nothing
        End If
        If Not (mobjVideoInputDevices Is Nothing) Then
            'UPGRADE_NOTE: Object mobjVideoInputDevices may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjVideoInputDevices = Nothing
        End If
        If Not mobjMyConnection Is Nothing Then
            'UPGRADE_NOTE: Object mobjMyConnection may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjMyConnection = Nothing
        End If
        If Not (mobjIPCameraLicense Is Nothing) Then
            'UPGRADE_NOTE: Object mobjIPCameraLicense may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjIPCameraLicense = Nothing
        End If
    End Sub
End Class
