' Models one IP camera's settings as an editable record. Tracked values such as address, port,
' size, quality, type IDs and board/input each have a snapshot field with the suffix 2. MakeCopy
' fills the snapshots, BaseDataChanged and Changed compare against them, and UndoChanges restores
' them. Compression type, PTZ type, computer, camera detail, preset and tour lookups go through
' the dsSystem object in System_Renamed. IP type checks go through the dsIPCameraTypes list passed
' to IPCameraTypes, so both must be assigned before the setters that validate against them accept
' anything. The pre-alarm time and PTZ flag are read lazily from the camera detail and cached
' until IPCameraDetailSaved clears the cache, while IPIX calibration lives in a separate
' dsIPIXData object that only matters when the IP type ID is 2.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.ProgId("dsIPCamera_NET.dsIPCamera")> Public Class dsIPCamera
	
	
	'local variable(s) to hold property value(s)
	Private mobjSystem As dsSystem
	
	
	''' <summary>
	''' Created in the constructor and replaced with a fresh object by IPTypeID when the camera
	''' moves to a non-IPIX type; the IPIXData property recreates it if PrepareDestroy has released
	''' it.
	''' </summary>
	Private mobjIPIXData As dsIPIXData
	''' <summary>
	''' Catalogue of known camera types; while it is Nothing, IPTypeID and IPCameraTypeDescription
	''' ignore assignments, IsValid fails and the license functions return their defaults.
	''' </summary>
	Private mobjIPCameraTypes As dsIPCameraTypes
	
	
	
	'--------------------------------------------------------------------------------
	'          CHANGE VARIABLES
	'--------------------------------------------------------------------------------

    '--------------------------------------------------------------------------------
	'          ORIGINAL VALUES
	'--------------------------------------------------------------------------------
	Private msIPAddress2 As String
	''' <summary>
	''' Fields ending in 2 hold the baseline taken by MakeCopy; BaseDataChanged compares against
	''' them and UndoChanges copies them back, so they carry no meaning until MakeCopy has run.
	''' </summary>
	Private mlPortNumber2 As Integer
	Private mlCameraID2 As Integer



	'--------------------------------------------------------------------------------
	'          END CHANGE VARIABLES
	'--------------------------------------------------------------------------------
	
	
	'--------------------------------------------------------------------------------
	'--------------------------------------------------------------------------------
	'--------------------------------------------------------------------------------
	'          Misc
	'--------------------------------------------------------------------------------
	'--------------------------------------------------------------------------------
	'--------------------------------------------------------------------------------

	'--------------------------------------------------------------------------------
	'          ORIGINAL VALUES
	'--------------------------------------------------------------------------------
	Private Const mlPortNumberDefault As Integer = 80
	Private mlIPType2 As Integer
	Private msCameraName2 As String
	Private mlVideoInputDeviceID2 As Integer
	Private miInputNumber2 As Short
	Private miBoardNumber2 As Short

	Private mbActive2 As Boolean


	Private mlEventPortNumber2 As Integer
	Private msUserName2 As String
	Private msPassword2 As String
	Private mlWidth2 As Integer
	Private mlHeight2 As Integer
	Private miFrameRate2 As Short
	Private mlInputOnIPCamera2 As Integer
	Private miQuality2 As Short
	Private miPTZTypeId2 As Short
	
	'Only IPIX
	'------------------------------
	' Use mlIPType (IP TYPE) set to 2
	
	
	Private mlInputOnIPCamera As Integer
	Private miQuality As Short
	
	
	'Compression Type Id
	Private mlCompressionTypeId As Integer
	''' <summary>
	''' Baseline for the compression type, used by CompressionTypeIdChanged and
	''' UndoCompressionTypeIdChange as well as by the full undo and change check.
	''' </summary>
	Private mlCompressionTypeId2 As Integer

	
	
	''' <summary>
	''' Holds PTZTypeNotSet_Value (-500) until a number that the system's PTZ type list recognises
	''' is assigned through PTZTypeId.
	''' </summary>
	Private miPTZTypeId As Short
	
	
	'New Variable to see if we know the Save Data PreAlarm Time
	Private mbCachPreAlarmTimeSet As Boolean
	''' <summary>
	''' Filled together with mbPTZCamera by GetCachePreAlarmTime; while the lookup fails the flag
	''' above stays False, so every read of CachePreAlarmTime or PTZCamera retries it.
	''' </summary>
	Private mlCachePreAlarmTime As Integer
	
	'--------------------------------------------------------------------------------
	'          END ORIGINAL VALUES
	'--------------------------------------------------------------------------------
	
	Private miFrameRate As Short
	Private mlHeight As Integer
	Private mlWidth As Integer
	
	Private msPassword As String
	Private msUserName As String
	Private mlEventPortNumber As Integer
	
	Private mbActive As Boolean
	
	
	Private msCameraName As String 'name of the camera
	Private msIPAddress As String 'ip address of the broadcast station
	
	''' <summary>
	''' The PortNumber property turns 0 into the default 80 on both get and set.
	''' </summary>
	Private mlPortNumber As Integer
	Private mlCameraId As Integer
	
	'Generic IP-Camera parameters
	Private mlIPType As Integer
	
	Private mbUseIPCameraMotionDetection As Boolean
	Private mbUseIPCameraMotionDetection2 As Boolean
	Private mbUseIPCameraAnalyticDetection As Boolean
	Private msPortName As String
	Private msDescription As String
	Private mlVideoInputDeviceId As Integer
	''' <summary>
	''' Combined with miBoardNumber by CalcCameraInputNumber into a single input number across
	''' boards.
	''' </summary>
	Private miInputNumber As Short
	Private miStreamNumber As Short
	Private miBoardNumber As Short
	
	
	
	''' <summary>
	''' Used by VAUIPAddress to find the hosting computer and as the first part of a built PortName.
	''' </summary>
	Private mlComputerId As Integer
	
	Private mbPTZCamera As Boolean
	
	''' <summary>
	''' Becomes True only after GetCachePreAlarmTime has read the camera detail; IPCameraDetailSaved
	''' sets it back to False to force a fresh read.
	''' </summary>
	Private mbPTZValueSet As Boolean
	
	'--------------------------------------------------------------------------------
	'--------------------------------------------------------------------------------
	'          Not Set Values
	'--------------------------------------------------------------------------------
	'--------------------------------------------------------------------------------
	
	'Compression Type Id Value to indicate that the value has NOT been set
	Public ReadOnly Property CompressionTypeNotSet_Value() As Integer
		Get
			' Zero is the sentinel for no compression type; the setter stores it without
			' consulting the system.
			CompressionTypeNotSet_Value = 0
		End Get
    End Property
    Public Property CompressionTypeId() As Integer
        Get
            CompressionTypeId = mlCompressionTypeId
        End Get
        Set(ByVal Value As Integer)
            ' The sentinel always passes. Any other ID is stored only when System_Renamed is set
            ' and its compression type list finds it; otherwise the assignment is dropped silently
            ' and the previous ID stays.
            If Value = CompressionTypeNotSet_Value Then
                mlCompressionTypeId = Value
            Else
                If Not System_Renamed Is Nothing Then
                    Dim objCompressionType As dsCompressionType
                    objCompressionType = System_Renamed.CompressionTypes.GetByTypeId(Value)
                    If Not objCompressionType Is Nothing Then
                        mlCompressionTypeId = Value
                    End If
                    objCompressionType = Nothing
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property CompressionTypeIdChanged() As Boolean
        Get

            ' Compares against the baseline from MakeCopy, so it is False right after a copy or an
            ' undo.
            CompressionTypeIdChanged = Not (mlCompressionTypeId = mlCompressionTypeId2)

        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing when no system is set or the ID is the sentinel, otherwise whatever the
    ''' compression type list returns for the stored ID.
    ''' </summary>
    Public ReadOnly Property CompressionTypeObject() As dsCompressionType
        Get
            Dim objCompressionType As dsCompressionType = Nothing
            If Not System_Renamed Is Nothing Then
                If Not mlCompressionTypeId = CompressionTypeNotSet_Value Then
                    Dim objTestCompression As dsCompressionType
                    objTestCompression = System_Renamed.CompressionTypes.GetByTypeId(mlCompressionTypeId)
                    objCompressionType = objTestCompression
                    objTestCompression = Nothing
                End If
            End If
            CompressionTypeObject = objCompressionType
        End Get
    End Property
	
	
	'Returns 'not set' value for PTZ Type Id
	Public ReadOnly Property PTZTypeNotSet_Value() As Short
		Get
			' -500 marks no PTZ type; Class_Initialize_Renamed puts every new camera into this
			' state.
			PTZTypeNotSet_Value = -500
		End Get
    End Property
    Public Property PTZTypeId() As Short
        Get

            PTZTypeId = miPTZTypeId

        End Get
        Set(ByVal Value As Short)
            ' Same rule as CompressionTypeId: the sentinel always passes, other numbers must be
            ' found by the system's PTZ type list, and rejected numbers leave the stored value
            ' unchanged.
            If Value = PTZTypeNotSet_Value Then
                miPTZTypeId = Value
            Else
                If Not System_Renamed Is Nothing Then
                    Dim objPTZType As dsPTZType
                    objPTZType = System_Renamed.PTZTypes.GetByNumber(Value)
                    If Not objPTZType Is Nothing Then
                        miPTZTypeId = Value
                    End If
                    objPTZType = Nothing
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing for the sentinel, otherwise the PTZ type that the system's list returns for
    ''' the stored number.
    ''' </summary>
    Public ReadOnly Property PTZTypeObject() As dsPTZType
        Get
            Dim objPTZType As dsPTZType
            Dim objTestPTZType As dsPTZType = Nothing

            If Not miPTZTypeId = PTZTypeNotSet_Value Then
                objPTZType = System_Renamed.PTZTypes.GetByNumber(miPTZTypeId)
                objTestPTZType = objPTZType
                objPTZType = Nothing
            End If

            PTZTypeObject = objTestPTZType
        End Get
    End Property
    ''' <summary>
    ''' Returns the TCP/IP address of the computer whose ID is ComputerID, or an empty string when
    ''' no system is set or that ID is not in the system's computer list.
    ''' </summary>
    Public ReadOnly Property VAUIPAddress() As String
        Get
            Dim objVAU As dsComputer
            Dim sVAU As String
            sVAU = ""
            If Not mobjSystem Is Nothing Then
                If mobjSystem.Computers.ComputerExistsID(mlComputerId) Then
                    objVAU = mobjSystem.Computers.GetByComputerID(mlComputerId)
                    sVAU = objVAU.TCPIPAddress
                    objVAU = Nothing
                End If
            End If

            VAUIPAddress = sVAU

        End Get
    End Property

    Public Property MotionDetectionDoneByIPCamera() As Boolean
        Get
            MotionDetectionDoneByIPCamera = mbUseIPCameraMotionDetection
        End Get
        Set(ByVal Value As Boolean)
            mbUseIPCameraMotionDetection = Value
        End Set
    End Property
    Public Property AnalyticDetectionDoneInCamera() As Boolean
        Get
            AnalyticDetectionDoneInCamera = mbUseIPCameraAnalyticDetection
        End Get
        Set(ByVal Value As Boolean)
            mbUseIPCameraAnalyticDetection = Value
        End Set
    End Property

    ''' <summary>
    ''' Lazy load: a read before the value is known calls GetCachePreAlarmTime, which fills both the
    ''' PTZ flag and the pre-alarm time. If that lookup fails, this returns False and the next read
    ''' tries again.
    ''' </summary>
    Public ReadOnly Property PTZCamera() As Boolean
        Get
            'should get this setting from the dsCameraInput that contains the main camera settings

            If Not mbPTZValueSet Then
                'Don't know the actual PTZ setting yet
                DebugMessage("dsIPCamera.PTZCamera - Getting Actual PTZ Setting!")
                GetCachePreAlarmTime()
            End If

            PTZCamera = mbPTZCamera

        End Get
    End Property
    ''' <summary>
    ''' Shares the load with PTZCamera, so reading either property caches both values.
    ''' </summary>
    Public ReadOnly Property CachePreAlarmTime() As Integer
        Get
            If Not mbCachPreAlarmTimeSet Then
                'AS don't know the cache pre-alarm time, get it
                GetCachePreAlarmTime()
            End If


            CachePreAlarmTime = mlCachePreAlarmTime
        End Get
    End Property
    Public Property Description() As String
        Get

            Description = msDescription

        End Get
        Set(ByVal Value As String)

            msDescription = Value

        End Set
    End Property
    Public Property PortName() As String
        Get
            ' A stored name wins. A blank or all-space name is replaced by one built from computer
            ' ID, board and one-based input. For example, ComputerID 3, BoardNumber 2 and
            ' InputNumber 5 give input (2-1)*32+5 = 37 and the name 3FS2CAM37.
            If Trim(msPortName) = "" Then
                'Build Port Name from VAU, Board, Input


                If ComputerID > 0 And BoardNumber > 0 And InputNumOnVAU_OneBased > 0 Then
                    'OK to build
                    Dim lVAU As Integer
                    Dim iBoard As Short
                    Dim iInput As Short


                    lVAU = ComputerID
                    iBoard = BoardNumber
                    iInput = InputNumOnVAU_OneBased

                    ' The built name is returned but not stored, so it follows later changes to
                    ' the computer, board or input.
                    PortName = lVAU.ToString & "FS" & iBoard.ToString & "CAM" & iInput.ToString

                Else
                    ' If any of the three parts is zero or negative, the name is empty.
                    PortName = ""
                End If


            Else
                PortName = msPortName
            End If

        End Get
        Set(ByVal Value As String)

            msPortName = Value

        End Set
    End Property
    ''' <summary>
    ''' Shared system object. Compression and PTZ type validation, camera detail, IPIX presets, PTZ
    ''' tours and computer lookups all depend on it being set.
    ''' </summary>
    Public Property System_Renamed() As dsSystem
        Get

            System_Renamed = mobjSystem

        End Get
        Set(ByVal Value As dsSystem)

            mobjSystem = Value
        End Set
    End Property
    Public ReadOnly Property ResolutionIsCustom() As Boolean
        Get
            ' Custom means the current width and height pair matched none of the pairs listed in
            ' ResolutionAsVideoStandard.
            ResolutionIsCustom = (ResolutionAsVideoStandard = -1)
        End Get
    End Property

    Public ReadOnly Property ResolutionAsVideoStandard() As dsComputer.dsVideoStandard
        Get

            Dim lVideoStandard As Integer


            ' Starts at -1 and is replaced only when width and height both match a listed pair
            ' exactly. For example, 704 by 576 yields 7, while 640 by 480 matches nothing and -1
            ' is returned through the enum type unchanged.
            lVideoStandard = -1


            If (mlWidth = 352) And (mlHeight = 240) Then
                lVideoStandard = 0
            End If

            If (mlWidth = 352) And (mlHeight = 288) Then
                lVideoStandard = 1
            End If

            If (mlWidth = 704) And (mlHeight = 240) Then
                lVideoStandard = 2
            End If

            If (mlWidth = 704) And (mlHeight = 288) Then
                lVideoStandard = 3
            End If

            If (mlWidth = 704) And (mlHeight = 480) Then
                lVideoStandard = 6
            End If

            If (mlWidth = 704) And (mlHeight = 576) Then
                lVideoStandard = 7
            End If



            ResolutionAsVideoStandard = lVideoStandard

        End Get
    End Property


    Public Property Quality() As Short
        Get

            Quality = miQuality


        End Get
        Set(ByVal Value As Short)

            miQuality = Value

        End Set
    End Property
    Public Property InputOnIPCamera() As Integer
        Get

            InputOnIPCamera = mlInputOnIPCamera

        End Get
        Set(ByVal Value As Integer)

            mlInputOnIPCamera = Value

        End Set
    End Property
    Public Property EventPortNumber() As Integer
        Get

            EventPortNumber = mlEventPortNumber


        End Get
        Set(ByVal Value As Integer)

            mlEventPortNumber = Value

        End Set
    End Property

    Public ReadOnly Property IPIXData() As dsIPIXData
        Get
            ' Created on demand so that callers such as IPIXDataSetValues, MakeCopy and
            ' UndoChanges always receive an object.
            If mobjIPIXData Is Nothing Then
                mobjIPIXData = New dsIPIXData
            End If

            IPIXData = mobjIPIXData

        End Get
    End Property

    ''' <summary>
    ''' Converts Active to the number 1 or 0.
    ''' </summary>
    Friend ReadOnly Property ActiveToSave() As Short
        Get
            If mbActive Then
                ActiveToSave = 1
            Else
                ActiveToSave = 0
            End If
        End Get
    End Property

    Public Property Active() As Boolean
        Get

            Active = mbActive

        End Get
        Set(ByVal Value As Boolean)

            mbActive = Value

        End Set
    End Property
    ''' <summary>
    ''' These two expose the ID and address from the baseline, the values in place before any edits
    ''' made since MakeCopy.
    ''' </summary>
    Friend ReadOnly Property CameraIDOriginal() As Integer
        Get
            CameraIDOriginal = mlCameraID2
        End Get
    End Property
    Friend ReadOnly Property IPAddressOriginal() As String
        Get
            IPAddressOriginal = msIPAddress2
        End Get
    End Property
    Public Property CameraName() As String
        Get

            CameraName = msCameraName

        End Get
        Set(ByVal Value As String)

            ' Leading and trailing spaces are removed before storing, so they take no part in the
            ' change comparisons.
            msCameraName = Trim(Value)

        End Set
    End Property

    Public Property VideoInputDeviceID() As Integer
        Get

            VideoInputDeviceID = mlVideoInputDeviceId

        End Get
        Set(ByVal Value As Integer)

            mlVideoInputDeviceId = Value

        End Set
    End Property

    ''' <summary>
    ''' Board and input folded into one number; see CalcCameraInputNumber.
    ''' </summary>
    Public ReadOnly Property InputNumOnVAU_OneBased() As Short
        Get
            InputNumOnVAU_OneBased = CalcCameraInputNumber()
        End Get
    End Property

    Public ReadOnly Property InputNumOnVAU_ZeroBased() As Short
        Get
            ' One less than the one-based number, so an input number of 37 becomes 36.
            InputNumOnVAU_ZeroBased = CalcCameraInputNumber() - 1
        End Get
    End Property

    Public Property BoardNumber() As Short
        Get

            BoardNumber = miBoardNumber

        End Get
        Set(ByVal Value As Short)

            miBoardNumber = Value

        End Set
    End Property
    Public Property InputNumber() As Short
        Get

            InputNumber = miInputNumber

        End Get
        Set(ByVal Value As Short)

            miInputNumber = Value

        End Set
    End Property
    Public Property StreamNumber() As Short
        Get

            StreamNumber = miStreamNumber

        End Get
        Set(ByVal Value As Short)

            miStreamNumber = Value

        End Set
    End Property
    Public Property ComputerID() As Integer
        Get

            ComputerID = mlComputerId

        End Get
        Set(ByVal Value As Integer)

            mlComputerId = Value

        End Set
    End Property
    Public Property IPCameraTypeDescription() As String
        Get
            Dim objIPCameraType As dsIPCameraType
            Dim sTypeDescription As String
            sTypeDescription = ""
            ' Empty string when no type list is set or the current type ID is not in it.
            If Not mobjIPCameraTypes Is Nothing Then
                'exists?
                If mobjIPCameraTypes.TypeExistsID(mlIPType) Then
                    objIPCameraType = mobjIPCameraTypes.GetTypeByID(mlIPType)
                    sTypeDescription = objIPCameraType.Description
                    objIPCameraType = Nothing
                End If
            End If


            IPCameraTypeDescription = sTypeDescription

        End Get
        Set(ByVal Value As String)
            Dim objIPCameraType As dsIPCameraType
            If Not mobjIPCameraTypes Is Nothing Then
                'exists?
                If mobjIPCameraTypes.TypeExistsDescription(Value) Then
                    objIPCameraType = mobjIPCameraTypes.GetTypeByDescription(Value)
                    mlIPType = objIPCameraType.IPTypeID
                    objIPCameraType = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before IPTypeID or IPCameraTypeDescription can change the type and before
    ''' IsValid can succeed.
    ''' </summary>
    Friend WriteOnly Property IPCameraTypes() As dsIPCameraTypes
        Set(ByVal Value As dsIPCameraTypes)

            mobjIPCameraTypes = Value

        End Set
    End Property
    Public Property IPTypeID() As Integer
        Get

            IPTypeID = mlIPType

        End Get
        Set(ByVal Value As Integer)
            ' IDs that are unknown, or assigned while no type list is set, are ignored. Only a
            ' real change has an effect, and moving to any type other than the IPIX one replaces
            ' the IPIX data with a fresh object, dropping both its values and its baseline.
            If Not mobjIPCameraTypes Is Nothing Then
                If mobjIPCameraTypes.TypeExistsID(Value) Then
                    If mlIPType <> Value Then
                        mlIPType = Value

                        If Not IsIPIXCamera() Then
                            'Remove IPIX Data

                            mobjIPIXData = New dsIPIXData

                        End If

                    End If
                End If
            End If


        End Set
    End Property
    Public Property UserName() As String
        Get

            UserName = msUserName


        End Get
        Set(ByVal Value As String)

            msUserName = Value

        End Set
    End Property

    Public Property Password() As String
        Get

            Password = msPassword


        End Get
        Set(ByVal Value As String)

            msPassword = Value

        End Set
    End Property
    Public Property Width() As Integer
        Get

            Width = mlWidth

        End Get
        Set(ByVal Value As Integer)

            mlWidth = Value

        End Set
    End Property

    Public Property Height() As Integer
        Get

            Height = mlHeight

        End Get
        Set(ByVal Value As Integer)

            mlHeight = Value

        End Set
    End Property
    Public Property FrameRate() As Short
        Get

            FrameRate = miFrameRate


        End Get
        Set(ByVal Value As Short)

            miFrameRate = Value

        End Set
    End Property
    Public Property IPAddress() As String
        Get

            IPAddress = msIPAddress

        End Get
        Set(ByVal Value As String)

            msIPAddress = Value

        End Set
    End Property
    Public Property PortNumber() As Integer
        Get


            ' A zero port is written back into the field as the default 80, not just returned.
            If mlPortNumber = 0 Then
                mlPortNumber = mlPortNumberDefault
            End If
            PortNumber = mlPortNumber

        End Get
        Set(ByVal Value As Integer)

            If Value = 0 Then
                mlPortNumber = mlPortNumberDefault
            Else
                mlPortNumber = Value
            End If


        End Set
    End Property
    Public Property CameraID() As Integer
        Get

            CameraID = mlCameraId

        End Get
        Set(ByVal Value As Integer)

            mlCameraId = Value

        End Set
    End Property
	
	
	
	''' <summary>
	''' Restores only the compression type from the baseline and leaves all other fields as edited.
	''' </summary>
	Public Sub UndoCompressionTypeIdChange()
        mlCompressionTypeId = mlCompressionTypeId2
	End Sub

	Public Sub UndoPTZTypeChange()
		miPTZTypeId = miPTZTypeId2
	End Sub
	
	''' <summary>
	''' True whenever the current PTZ type differs from the baseline taken by MakeCopy.
	''' </summary>
	Public Function PTZTypeChanged() As Boolean
		PTZTypeChanged = Not (miPTZTypeId = miPTZTypeId2)
	End Function
	
	''' <summary>
	''' Clearing the flag and then reading PTZCamera makes the getter call GetCachePreAlarmTime at
	''' once. The PTZ flag and pre-alarm time are therefore refreshed from the stored camera detail
	''' now rather than on next use.
	''' </summary>
	Friend Sub IPCameraDetailSaved()
		'Occurs when the OUTPUT TABLE has been updated with new PTZ info
		'Then clear the PTZValueSet flag so that when the value is asked for it is read from db
		
		mbPTZValueSet = False
		
		If PTZCamera Then
			'Really just done to reset the values
		End If
		
	End Sub
	
	
	''' <summary>
	''' Reads the camera detail for CameraID through the system. Both cache flags are set only when
	''' a detail is found, so a missing system or detail leaves the cached values unchanged and
	''' still flagged as unknown.
	''' </summary>
	Private Function GetCachePreAlarmTime() As Object
		Dim objCameraInput As dsCameraInput
		
		If Not System_Renamed Is Nothing Then
			'Get Value
			objCameraInput = System_Renamed.IPCameras.GetCameraDetail(CameraID)
			If Not objCameraInput Is Nothing Then
				'Can get setting from INPUT table
				
				'DoPTZ
				mlCachePreAlarmTime = objCameraInput.CachedPreAlarmTime
				mbPTZCamera = objCameraInput.PTZCamera
				
				mbCachPreAlarmTimeSet = True
				mbPTZValueSet = True
				
				objCameraInput = Nothing
			End If
		End If
		
	End Function
	
	
	''' <summary>
	''' Looks up the preset by this camera's ID and the given preset number through the system's
	''' IPIX preset list.
	''' </summary>
	Public Function IPIXPreset(ByVal PresetNumber As Integer) As dsIPIXPreset
		Dim objIPIXPreset As dsIPIXPreset
		
		If Not mobjSystem Is Nothing Then
			objIPIXPreset = mobjSystem.IPCameras.IPIXPresets.GetPreset(CameraID, PresetNumber)
		End If
		
		IPIXPreset = objIPIXPreset
		objIPIXPreset = Nothing
	End Function
	
	
	''' <summary>
	''' True when IPIXPreset returns an object for the number.
	''' </summary>
	Public Function IPIXPresetExists(ByVal PresetNumber As Integer) As Boolean
		Dim objCamera As dsIPIXPreset
		
		objCamera = IPIXPreset(PresetNumber)
		If objCamera Is Nothing Then
			IPIXPresetExists = False
		Else
			objCamera = Nothing
			IPIXPresetExists = True
		End If
	End Function
	
	''' <summary>
	''' Scans all tours for the first one whose CameraId equals this camera's ID. The flag, not the
	''' loop variable, decides the result, because after a full loop the variable can still hold the
	''' last tour.
	''' </summary>
	Public Function PTZTour() As dsPTZTour
		Dim objPTZTour As dsPTZTour
		Dim objReturnPTZTour As dsPTZTour
		Dim blnFound As Boolean
		
		objReturnPTZTour = Nothing
		blnFound = False
		
		If Not mobjSystem Is Nothing Then
			For	Each objPTZTour In mobjSystem.PTZToursAll
				If objPTZTour.CameraId = CameraID Then
					blnFound = True
					Exit For
				End If
			Next objPTZTour
		End If
		
		If blnFound Then
			objReturnPTZTour = objPTZTour
		End If
		
		objPTZTour = Nothing
		PTZTour = objReturnPTZTour
		
	End Function
	
	''' <summary>
	''' True when PTZTour finds a tour for this camera.
	''' </summary>
	Public Function CameraHasPTZTour() As Boolean
		Dim objCameraPTZTour As dsPTZTour
		
		objCameraPTZTour = PTZTour
		If objCameraPTZTour Is Nothing Then
			CameraHasPTZTour = False
		Else
			objCameraPTZTour = Nothing
			CameraHasPTZTour = True
		End If
	End Function
	''' <summary>
	''' Compares with LCase on both sides, so a change in letter case alone does not count here,
	''' while BaseDataChanged compares the names exactly.
	''' </summary>
	Public Function CameraNameChanged() As Boolean
		
		CameraNameChanged = Not (LCase(msCameraName) = LCase(msCameraName2))
		
	End Function
	
	
	''' <summary>
	''' Writes all seven calibration values into the IPIX data object, creating it if needed; that
	''' object's own baseline decides whether they count as changed.
	''' </summary>
	Public Sub IPIXDataSetValues(ByVal RadiusX As Integer, ByVal RadiusY As Integer, ByVal CenterX As Integer, ByVal CenterY As Integer, ByVal Rotation As Integer, ByVal RefTilt As Integer, ByVal RefPan As Integer)
		Dim objIPIXData As dsIPIXData
		
		objIPIXData = IPIXData
		objIPIXData.RadiusX = RadiusX
		objIPIXData.RadiusY = RadiusY
		objIPIXData.CenterX = CenterX
		objIPIXData.CenterY = CenterY
		objIPIXData.Rotation = Rotation
		objIPIXData.RefTilt = RefTilt
		objIPIXData.RefPan = RefPan
		objIPIXData = Nothing
	End Sub
	''' <summary>
	''' The ID counts as valid only while the board and input still match the baseline; any
	''' difference there makes it invalid even when the ID is positive.
	''' </summary>
	Public Function CameraIDValid() As Boolean
		
		
		If BoardInputChanged() Then
			CameraIDValid = False
		Else
			CameraIDValid = (mlCameraId > 0)
		End If
		
	End Function
	''' <summary>
	''' Sets the three board/input values together and leaves the baseline alone, so
	''' BoardInputChanged reports the difference.
	''' </summary>
	Public Sub SetBoardInput(ByVal VideoInputDeviceID As Integer, ByVal BoardNumber As Short, ByVal InputNumber As Short)
		
		mlVideoInputDeviceId = VideoInputDeviceID
		miBoardNumber = BoardNumber
		miInputNumber = InputNumber
		
	End Sub
	''' <summary>
	''' Baseline for the board/input values only; MakeCopy calls it as part of the full copy.
	''' </summary>
	Friend Sub CopyBoardInfo()
		mlVideoInputDeviceID2 = mlVideoInputDeviceId
		miBoardNumber2 = miBoardNumber
		miInputNumber2 = miInputNumber
	End Sub
	''' <summary>
	''' True if any one of device, board or input differs from its baseline.
	''' </summary>
	Public Function BoardInputChanged() As Boolean
		Dim bRet As Boolean
		
		bRet = False
		If mlVideoInputDeviceId <> mlVideoInputDeviceID2 Then bRet = True
		If miBoardNumber <> miBoardNumber2 Then bRet = True
		If miInputNumber <> miInputNumber2 Then bRet = True
		
		BoardInputChanged = bRet
		
	End Function
	Public Sub UndoBoardInputChange()
		
		mlVideoInputDeviceId = mlVideoInputDeviceID2
		miBoardNumber = miBoardNumber2
		miInputNumber = miInputNumber2
		
	End Sub
	
	''' <summary>
	''' Numbers inputs across boards in steps of 32 per board. Board 1 input 4 gives 4, and board 3
	''' input 4 gives (3-1)*32+4 = 68.
	''' </summary>
	Private Function CalcCameraInputNumber() As Short
		
		CalcCameraInputNumber = ((miBoardNumber - 1) * 32) + miInputNumber
		
	End Function
	
	''' <summary>
	''' The values present at this call become the baseline that BaseDataChanged compares against
	''' and UndoChanges restores. The board/input copy and the IPIX data's own copy are included.
	''' </summary>
	Friend Sub MakeCopy()
		mlCompressionTypeId2 = mlCompressionTypeId
		
		miPTZTypeId2 = miPTZTypeId
		mlInputOnIPCamera2 = mlInputOnIPCamera
		
		msUserName2 = msUserName
		msPassword2 = msPassword
		mlEventPortNumber2 = mlEventPortNumber
		mlWidth2 = mlWidth
		mlHeight2 = mlHeight
		miFrameRate2 = miFrameRate
		miQuality2 = miQuality
		mbUseIPCameraMotionDetection2 = mbUseIPCameraMotionDetection
		msIPAddress2 = msIPAddress
		mlPortNumber2 = mlPortNumber
		mlCameraID2 = mlCameraId
		mlIPType2 = mlIPType
		msCameraName2 = msCameraName
		mbActive2 = mbActive
		
		
		CopyBoardInfo()
		'IPIX
		'---------------------------------------------------------------
		
		IPIXData.MakeCopy()
		
	End Sub
	
	''' <summary>
	''' Copies the baseline fields back, then restores the board/input values and the IPIX data's
	''' values.
	''' </summary>
	Public Sub UndoChanges()
		mlCompressionTypeId = mlCompressionTypeId2
		miPTZTypeId = miPTZTypeId2
		
		miQuality = miQuality2
		mlInputOnIPCamera = mlInputOnIPCamera2
		
		msUserName = msUserName2
		msPassword = msPassword2
		mlEventPortNumber = mlEventPortNumber2
		mbUseIPCameraMotionDetection = mbUseIPCameraMotionDetection2
		mlWidth = mlWidth2
		mlHeight = mlHeight2
		miFrameRate = miFrameRate2
		msCameraName = msCameraName2
        msIPAddress = msIPAddress2
		mlPortNumber = mlPortNumber2
		mlCameraId = mlCameraID2
		mlIPType = mlIPType2
		mbActive = mbActive2
		
		UndoBoardInputChange()
		IPIXData.UndoChanges()
	End Sub
	
	''' <summary>
	''' Changes in the IPIX data count only while the camera is of the IPIX type.
	''' </summary>
	Public Function Changed() As Boolean
		Changed = BaseDataChanged
		If Changed = False Then
			'check IPIX data (if it is an IPIX Camera)
			If IsIPIXCamera Then
				Changed = IPIXData.Changed
			End If
		End If
	End Function
	
	''' <summary>
	''' Plain fields are compared first. The board/input, PTZ type and compression type checks run
	''' only while no difference has been found, so later checks are skipped once one differs.
	''' </summary>
	Friend Function BaseDataChanged() As Boolean
		Dim bRet As Boolean
		
		bRet = False
		
		If mbUseIPCameraMotionDetection <> mbUseIPCameraMotionDetection2 Then bRet = True
		If Not (miQuality2 = miQuality) Then bRet = True
		If Not mlInputOnIPCamera = mlInputOnIPCamera2 Then bRet = True
		
		If Not msUserName = msUserName2 Then bRet = True
		If Not msPassword = msPassword2 Then bRet = True
		If Not mlEventPortNumber = mlEventPortNumber2 Then bRet = True
		
		If Not mlWidth = mlWidth2 Then bRet = True
		If Not mlHeight = mlHeight2 Then bRet = True
		If Not miFrameRate = miFrameRate2 Then bRet = True
		
        If mbActive <> mbActive2 Then bRet = True
		If Not msCameraName = msCameraName2 Then bRet = True
		
		If Not msIPAddress = msIPAddress2 Then bRet = True
		If Not mlPortNumber2 = mlPortNumber Then bRet = True
		If Not mlCameraID2 = mlCameraId Then bRet = True
		If Not mlIPType2 = mlIPType Then bRet = True
		If Not bRet Then bRet = BoardInputChanged
		
		
		If Not bRet Then bRet = PTZTypeChanged
		
		
		If Not bRet Then bRet = CompressionTypeIdChanged
		
		BaseDataChanged = bRet
	End Function
	
	''' <summary>
	''' Checks run in order, and each later check is skipped once one fails. The type list must be
	''' set and know the type ID, the address must pass IPAddressIsValid, and for the IPIX type the
	''' IPIX data must report itself as set.
	''' </summary>
	Public Function IsValid() As Boolean
		Dim bRet As Boolean
		
		
		bRet = True
		If mobjIPCameraTypes Is Nothing Then
			bRet = False
		Else
			'Does type exist?
			If mobjIPCameraTypes.TypeExistsID(mlIPType) = False Then bRet = False
		End If
		
		If bRet Then
			'check if ipAddress is valid
			If IPCameraAddressValid = False Then bRet = False
		End If
		
		If bRet Then
			'If it is an IPIX Camera check the IPIX
			If IsIPIXCamera Then
				If IPIXData.IPIXDataSet = False Then bRet = False
			End If
		End If
		
		
		IsValid = bRet
	End Function
	Public Function IPCameraAddressValid() As Boolean
		IPCameraAddressValid = IPAddressIsValid(msIPAddress)
	End Function
	
	''' <summary>
	''' License key of the current camera type, or an empty string when no type list is set or the
	''' type ID is not in it.
	''' </summary>
	Public Function IPLiceseKey() As String
		Dim objIPCType As dsIPCameraType
		Dim sRet As String
		
		sRet = ""
		If Not mobjIPCameraTypes Is Nothing Then
			If mobjIPCameraTypes.TypeExistsID(mlIPType) Then
				objIPCType = mobjIPCameraTypes.GetTypeByID(mlIPType)
				sRet = objIPCType.LicenseKey
			End If
		End If
		
		IPLiceseKey = sRet
		
	End Function
	''' <summary>
	''' Returns IPLicenseUnknown under the same conditions in which IPLiceseKey returns an empty
	''' string.
	''' </summary>
	Public Function IPLicenseType() As dsIPCameraType.enuIPLicenseTypes
		Dim objIPCType As dsIPCameraType
		Dim enuRet As dsIPCameraType.enuIPLicenseTypes
		
		enuRet = dsIPCameraType.enuIPLicenseTypes.IPLicenseUnknown
		If Not mobjIPCameraTypes Is Nothing Then
			If mobjIPCameraTypes.TypeExistsID(mlIPType) Then
				objIPCType = mobjIPCameraTypes.GetTypeByID(mlIPType)
				enuRet = objIPCType.LicenseType
			End If
		End If
		
		IPLicenseType = enuRet
	End Function
	
	
	
	''' <summary>
	''' Type ID 2 is the IPIX type, as noted above the fields; IPTypeID, Changed and IsValid depend
	''' on this test.
	''' </summary>
	Public Function IsIPIXCamera() As Boolean
        IsIPIXCamera = (mlIPType = 2)
	End Function
	
	''' <summary>
	''' Releases the system, IPIX data and type list references; afterwards the IPIXData property
	''' recreates an empty IPIX object on first use.
	''' </summary>
	Friend Sub PrepareDestroy()
		'clean up objects if needed
		
		mobjSystem = Nothing
		
		mobjIPIXData = Nothing
		
		mobjIPCameraTypes = Nothing
		
	End Sub
	
	''' <summary>
	''' Quality and motion detection get the same default in both the current and the baseline
	''' fields, so a new object does not report them as changed. The PTZ baseline is not set here
	''' and stays 0 until MakeCopy runs.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		
		'Default to Not Set
		miPTZTypeId = PTZTypeNotSet_Value
		mbCachPreAlarmTimeSet = False
		mbPTZValueSet = False
		
		
		mlIPType = 0
		
		miQuality = 50
		miQuality2 = 50
		
        mbUseIPCameraMotionDetection = True
        mbUseIPCameraMotionDetection2 = True
		
		
		
		mobjIPIXData = New dsIPIXData
		
	End Sub
	
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	Private Sub Class_Terminate_Renamed()
		
		PrepareDestroy()
		
	End Sub
End Class
