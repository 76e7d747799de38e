' Holds the configuration of one camera input as a property bag: identity, on-screen overlay
' positions, image adjustment values, PTZ settings, storage rates and retention, motion and
' analytics frame counts, and an image mask. Most properties store and return a private field
' unchanged. Some setters drop values outside an accepted set, and some getters derive their
' result from other fields. The single mbNTSC flag drives NTSC and PAL, and through them the pixel
' sizes from ResolutionWidth and ResolutionHeight and the mask length from CalcBlankMask. The
' constructor runs Class_Initialize_Renamed so the resolution and quality fields start at accepted
' values.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
''' <summary>
''' The ProgId attribute from System.Runtime.InteropServices gives COM clients the programmatic
''' identifier shown for creating instances of this class.
''' </summary>
<ProgId("dsCameraInput_NET.dsCameraInput")> Public Class dsCameraInput
	
	''' <summary>
	''' Class_Initialize_Renamed runs here, so a new instance reports CIF at every rate and quality
	''' 2 at every level. Every other field keeps its .NET default of 0, False or Nothing, which
	''' means a fresh object reports PAL.
	''' </summary>
	Sub New()
		MyBase.New()
        Class_Initialize_Renamed()
	End Sub
	
	''' <summary>
	''' Backing fields for the public properties. Several are read by more than one member:
	''' mlCompressionTypeID and msVideoInputDeviceName by XPEG and Wavelet, mlGain by Gain and
	''' ColorLockSetting, and mbNTSC by NTSC, PAL, the resolution functions and CalcBlankMask.
	''' </summary>
	Private mlCompressionTypeID As Integer
	Private msCompressionTypeDescription As String
	Private mbTextDisplayOn As Boolean
	Private mbDisabled As Boolean
	Private mlDateDisplayY As Integer
	''' <summary>
	''' msCameraName backs CameraPortName, not CameraName; CameraName reads and writes msDisplayText
	''' instead.
	''' </summary>
	Private msCameraName As String
	Private msDescription As String
	Private mlVideoDeviceInputId As Integer
	Private mlVideoInputNumber As Integer
	Private miTimeDisplayX, miTimeDisplayY As Short
	Private mbTimeDisplayOn As Boolean
	Private miDateDisplayX, miDateDisplayY As Short
	Private mbDateDisplayOn As Boolean
	Private miTextDisplayX, miTextDisplayY As Short
	''' <summary>
	''' Stays empty until ImageMask is first read or set; at that point it receives either a trimmed
	''' caller value or the all-"0" string from CalcBlankMask.
	''' </summary>
	Private msImageMask As String
	Private mlMaxDiskStorageSpace As Integer
	Private mlNormalImageSize As Integer
	Private mlAlarmImageSize As Integer
	Private mlMotionSensitivityChange As Integer
    Private mlMotionAreaChange As Integer
    Private mlRefCount As Integer
    Private mlRepeatMotionFramesToAlarm As Integer
    Private mlCachedPreAlarmTime As Integer
    Private mbArchiveAll As Boolean
    Private mbArchiveAlarms As Boolean
    Private mbActive As Boolean
    Private mbChangedFlag As Boolean
    Private mlNormalFileRetensionDays As Integer
    Private mlAlarmFileRetensionDays As Integer
    'Camera Config
    Private mlHue As Integer
    Private mlSaturation As Integer
    Private mlBrightness As Integer
    Private mlContrast As Integer
    Private mlSharpness As Integer
    Private mlCompmono As Integer
    Private mlSyncMode As Integer
    Private mlGain As Integer
    Private mbRestrictedView As Boolean
    Private mlAreaId As Integer
    Private mbPTZCamera As Boolean
    Private mlLocationId As Integer
    Private mlCameraId As Integer
    Private mlFastStorageRate As Integer
    Private mlMediumStorageRate As Integer
    Private mlSlowStorageRate As Integer
    Private miVideoInputDeviceId As Short
    Private msDisplayText As String
    Private msVideoInputDeviceName As String
    ''' <summary>
    ''' Defaults to False, so a new instance is PAL until NTSC is set; PAL has no field of its own
    ''' and reads and writes this one inverted.
    ''' </summary>
    Private mbNTSC As Boolean
    ''' <summary>
    ''' This field, mlSerialInputID and miPTZType are reset to -1 through their properties whenever
    ''' PTZCamera is set to False.
    ''' </summary>
    Private miPTZAddress As Short
    Private mlSerialInputID As Integer
    Private miPTZType As Short
    Private mlContinousScale As Integer
    Private mlPreMotion As Integer
    Private mlPostMotion As Integer
    Private mlRepeatMotionFramesForMotion As Integer
    Private mlRepeatNonMotionFramesToReset As Integer
    Private mlRepeatNonMotionFramesNonMotion As Integer
    Private miPTZCameraNumber As Short
    Private mlIPEG_Contrast As Integer
    Private mlIPEG_Brightness As Integer
    Private mlIPEG_Saturation As Integer
    Private mlIPEG_Sharpness As Integer
    Private mlIPEG_Hue As Integer

    'XPress Display
    Private miUserX, miUserY As Short
    Private mbUserXYON As Boolean


    'XPress only Resolutions
    Public Enum dsVideoResolution
        ''' <summary>
        ''' Values 1 to 4 are the only ones the three Resolution*Flag setters accept;
        ''' ResolutionWidth and ResolutionHeight turn each of them into pixel sizes.
        ''' </summary>
        dsVideoResolution4CIF = 1
        dsVideoResolution2CIF = 2
        dsVideoResolutionCIF = 3
        dsVideoResolutionQCIF = 4
    End Enum


    ''' <summary>
    ''' The four values listed here are the only ones ColorLockSetting accepts or returns; they live
    ''' in mlGain, the same field Gain exposes without limits.
    ''' </summary>
    Public Enum dsColorLockSetting
        dsColorNormal = 0
        dsColorIgnoreColorLock = 100
        dsColorIgnoreVideoLock = 128
        dsColorIgnoreColorAndVideoLock = 160
    End Enum
        
    Private mbProgressive As Boolean
    ''<summary>
    ''Whether camera is progressive or not
    ''</summary>
    Public Property ProgressiveCamera() As Boolean
        Get
            ProgressiveCamera = mbProgressive
        End Get
        Set(ByVal Value As Boolean)
            mbProgressive = Value
        End Set
    End Property
    ''' <summary>
    ''' Hold dsVideoResolution values as Short; Class_Initialize_Renamed sets them to CIF, and after
    ''' that only the Resolution*Flag setters change them.
    ''' </summary>
    Private miResolutionFast As Short
    Private miResolutionMedium As Short
    Private miResolutionSlow As Short

    ''' <summary>
    ''' Rate selectors that ResolutionWidth and ResolutionHeight use to pick which of the three
    ''' resolution fields to convert.
    ''' </summary>
    Private Const RESOLUTION_FAST As Short = 1
    Private Const RESOLUTION_MEDIUM As Short = 2
    Private Const RESOLUTION_SLOW As Short = 3
    ''' <summary>
    ''' Kept in the range 1 to 4 by its setter and set to 2 at construction.
    ''' </summary>
    Private miQualityFast As Short
    '<summary>
    ' Property used This Image quality
    ' When DisplaySize = smallQCIF (SUM or DV)
    '</summary>
    Public Property ImageQualityFast() As Short
        Get
            ImageQualityFast = miQualityFast
        End Get
        Set(ByVal Value As Short)
            ' Values outside 1 to 4 are ignored without error, so the previous quality stays; for
            ' example, setting 5 on a new instance leaves 2.
            If Value >= 1 And Value <= 4 Then
                miQualityFast = Value
            End If
        End Set
    End Property
    Private miQualityMedium As Short
    '<summary>
    ' Property used This Image quality
    ' When DisplaySize = mediumCIF (SUM or DV)
    '</summary>
    Public Property ImageQualityMedium() As Short
        Get
            ImageQualityMedium = miQualityMedium
        End Get
        Set(ByVal Value As Short)
            ' Uses the same 1-to-4 guard as ImageQualityFast; an out-of-range value leaves the
            ' field unchanged.
            If Value >= 1 And Value <= 4 Then
                miQualityMedium = Value
            End If
        End Set
    End Property
    Private miQualityLow As Short
    '<summary>
    ' Property used This Image quality
    ' When DisplaySize = largeAMS (SUM or DV)
    '</summary>
    Public Property ImageQualityLow() As Short
        Get
            ImageQualityLow = miQualityLow
        End Get
        Set(ByVal Value As Short)
            ' Uses the same guard, so miQualityLow also stays within 1 to 4 from construction
            ' onward.
            If Value >= 1 And Value <= 4 Then
                miQualityLow = Value
            End If
        End Set
    End Property
	
	Public ReadOnly Property ResolutionFastWidth() As Short
		Get
			' The literal 1 equals RESOLUTION_FAST, so this converts miResolutionFast; a default
			' instance (CIF on PAL) gives 352.
			ResolutionFastWidth = ResolutionWidth(1)
		End Get
	End Property
	
	Public ReadOnly Property ResolutionFastHeight() As Short
		Get

            ' The rate is boxed to Object because ResolutionHeight takes an Object and compares it
            ' late-bound against the Short constants. A default instance gives 288.
            ResolutionFastHeight = ResolutionHeight(CObj(CShort(1)))
		End Get
	End Property
	
	Public ReadOnly Property ResolutionMediumWidth() As Short
		Get
			' Rate 2 selects miResolutionMedium inside ResolutionWidth.
			ResolutionMediumWidth = ResolutionWidth(2)
		End Get
	End Property
	
	Public ReadOnly Property ResolutionMediumHeight() As Short
		Get

            ' Rate 2 is boxed for ResolutionHeight, which then reads miResolutionMedium.
            ResolutionMediumHeight = ResolutionHeight(CObj(CShort(2)))
		End Get
	End Property
	
	Public ReadOnly Property ResolutionSlowWidth() As Short
		Get
			' Rate 3 selects miResolutionSlow inside ResolutionWidth.
			ResolutionSlowWidth = ResolutionWidth(3)
		End Get
	End Property
	
	Public ReadOnly Property ResolutionSlowHeight() As Short
		Get

            ' Rate 3 is boxed for ResolutionHeight, which then reads miResolutionSlow.
            ResolutionSlowHeight = ResolutionHeight(CObj(CShort(3)))
		End Get
	End Property
	
	Public ReadOnly Property ResolutionFastString() As String
		Get
			' Joins width and height with an x, each computed afresh from the current flag and
			' standard. With the fast flag at 4CIF this gives 720x480 on NTSC and 720x576 on PAL.
			ResolutionFastString = CStr(ResolutionFastWidth) & "x" & CStr(ResolutionFastHeight)
		End Get
	End Property
	
	Public ReadOnly Property ResolutionMediumString() As String
		Get
			' With the medium flag at 2CIF on NTSC the result is 720x240, because 2CIF takes the
			' 4CIF width but the CIF height.
			ResolutionMediumString = CStr(ResolutionMediumWidth) & "x" & CStr(ResolutionMediumHeight)
		End Get
	End Property
	
	Public ReadOnly Property ResolutionSlowString() As String
		Get
			' A default instance gives 352x288; setting NTSC to True then gives 352x240 with no
			' other change.
			ResolutionSlowString = CStr(ResolutionSlowWidth) & "x" & CStr(ResolutionSlowHeight)
		End Get
	End Property
	
	''' <summary>
	''' Returns the stored Short as the enum. The setter stores only 1 to 4 and the initializer
	''' stores CIF, so this getter always returns a defined member.
	''' </summary>
	Public Property ResolutionFastFlag() As dsVideoResolution
		Get
			'UPGRADE_WARNING: Couldn't resolve default property of object miResolutionFast. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			ResolutionFastFlag = miResolutionFast
		End Get
		Set(ByVal Value As dsVideoResolution)
			' Only the four dsVideoResolution members are stored; any other number, such as 0 or
			' 5, is dropped and the previous flag stays.
			If Value = dsVideoResolution.dsVideoResolution4CIF Or Value = dsVideoResolution.dsVideoResolution2CIF Or Value = dsVideoResolution.dsVideoResolutionCIF Or Value = dsVideoResolution.dsVideoResolutionQCIF Then
				miResolutionFast = Value
			End If
		End Set
	End Property
	
	Public Property ResolutionMediumFlag() As dsVideoResolution
		Get
			'UPGRADE_WARNING: Couldn't resolve default property of object miResolutionMedium. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			ResolutionMediumFlag = miResolutionMedium
		End Get
		Set(ByVal Value As dsVideoResolution)
			' Applies the same four-value filter as ResolutionFastFlag, so rejected values leave
			' the medium flag unchanged.
			If Value = dsVideoResolution.dsVideoResolution4CIF Or Value = dsVideoResolution.dsVideoResolution2CIF Or Value = dsVideoResolution.dsVideoResolutionCIF Or Value = dsVideoResolution.dsVideoResolutionQCIF Then
				miResolutionMedium = Value
			End If
		End Set
	End Property
	
	Public Property ResolutionSlowFlag() As dsVideoResolution
		Get
			'UPGRADE_WARNING: Couldn't resolve default property of object miResolutionSlow. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			ResolutionSlowFlag = miResolutionSlow
		End Get
		Set(ByVal Value As dsVideoResolution)
			' Applies the same filter, so rejected values leave the slow flag unchanged.
			If Value = dsVideoResolution.dsVideoResolution4CIF Or Value = dsVideoResolution.dsVideoResolution2CIF Or Value = dsVideoResolution.dsVideoResolutionCIF Or Value = dsVideoResolution.dsVideoResolutionQCIF Then
				miResolutionSlow = Value
			End If
		End Set
	End Property


    '<summary>
    ' Flag used to decide if the USER X and Y should be displayed
    '</summary>
    Public Property UserXYON() As Boolean
        Get
            UserXYON = mbUserXYON
        End Get
        Set(ByVal Value As Boolean)
            mbUserXYON = Value
        End Set
    End Property
    '<summary>
    ' Property to determine user display y position
    '</summary>
    Public Property UserY() As Short
        Get
            UserY = miUserY
        End Get
        Set(ByVal Value As Short)
            miUserY = Value
        End Set
    End Property
    '<summary>
    ' Property to determine user display x position
    '</summary>
    Public Property UserX() As Short
        Get
            UserX = miUserX
        End Get
        Set(ByVal Value As Short)
            miUserX = Value
        End Set
    End Property


    '<summary>
    ' Upgrade to an enumerated type
    '</summary>
    Public Property ColorLockSetting() As dsColorLockSetting
        Get
            ' Reads the field shared with Gain. If Gain holds anything other than the four enum
            ' values, the getter writes 0 back into mlGain before returning it. For example,
            ' reading ColorLockSetting after Gain = 50 returns dsColorNormal and also changes Gain
            ' to 0.
            If mlGain = 0 Or mlGain = 100 Or mlGain = 128 Or mlGain = 160 Then
                'UPGRADE_WARNING: Couldn't resolve default property of object mlGain. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                ColorLockSetting = mlGain
            Else
                mlGain = 0
                'UPGRADE_WARNING: Couldn't resolve default property of object mlGain. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                ColorLockSetting = mlGain
            End If
        End Get
        Set(ByVal Value As dsColorLockSetting)
            ' Unlike the Gain setter, this one stores only the four enum values; any other value
            ' is ignored and mlGain keeps its old value.
            If Value = dsColorLockSetting.dsColorNormal Or Value = dsColorLockSetting.dsColorIgnoreColorLock Or Value = dsColorLockSetting.dsColorIgnoreVideoLock Or Value = dsColorLockSetting.dsColorIgnoreColorAndVideoLock Then
                mlGain = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The IPEG adjustments have their own fields, separate from Hue, Saturation, Brightness,
    ''' Contrast and Sharpness, so setting one group never changes the other.
    ''' </summary>
    Public Property HueIPEG() As Integer
        Get
            HueIPEG = mlIPEG_Hue
        End Get
        Set(ByVal Value As Integer)
            mlIPEG_Hue = Value
        End Set
    End Property
    Public Property SharpnessIPEG() As Integer
        Get
            SharpnessIPEG = mlIPEG_Sharpness
        End Get
        Set(ByVal Value As Integer)
            mlIPEG_Sharpness = Value
        End Set
    End Property
    Public Property SaturationIPEG() As Integer
        Get
            SaturationIPEG = mlIPEG_Saturation
        End Get
        Set(ByVal Value As Integer)
            mlIPEG_Saturation = Value
        End Set
    End Property
    Public Property BrightnessIPEG() As Integer
        Get
            BrightnessIPEG = mlIPEG_Brightness
        End Get
        Set(ByVal Value As Integer)
            mlIPEG_Brightness = Value
        End Set
    End Property
    Public Property ContrastIPEG() As Integer
        Get
            ContrastIPEG = mlIPEG_Contrast
        End Get
        Set(ByVal Value As Integer)
            mlIPEG_Contrast = Value
        End Set
    End Property
    Public Property PTZCameraNumber() As Short
        Get
            PTZCameraNumber = miPTZCameraNumber
        End Get
        Set(ByVal Value As Short)
            miPTZCameraNumber = Value
        End Set
    End Property
    '<summary>
    ' Functional duplication for Interface Consistency
    ' MotionStorageHours maps to NormalFileRetensionDays
    '</summary>
    Public Property MotionStorageHours() As Integer
        Get
            ' Goes through the NormalFileRetensionDays property, so both properties share
            ' mlNormalFileRetensionDays and a value set through either one is read back unchanged
            ' by both.
            MotionStorageHours = NormalFileRetensionDays
        End Get
        Set(ByVal Value As Integer)
            NormalFileRetensionDays = Value
        End Set
    End Property
    Public Property PTZType() As Short
        Get
            PTZType = miPTZType
        End Get
        Set(ByVal Value As Short)
            miPTZType = Value
        End Set
    End Property
    Public Property PTZSerialInputID() As Integer
        Get
            PTZSerialInputID = mlSerialInputID
        End Get
        Set(ByVal Value As Integer)
            mlSerialInputID = Value
        End Set
    End Property
    Public Property PTZAddress() As Short
        Get
            PTZAddress = miPTZAddress
        End Get
        Set(ByVal Value As Short)
            miPTZAddress = Value
        End Set
    End Property
    Public Property RepeatNonMotionFramesNonMotion() As Integer
        Get
            RepeatNonMotionFramesNonMotion = mlRepeatNonMotionFramesNonMotion
        End Get
        Set(ByVal Value As Integer)
            mlRepeatNonMotionFramesNonMotion = Value
        End Set
    End Property
    Public Property RepeatNonMotionFramesToReset() As Integer
        Get
            RepeatNonMotionFramesToReset = mlRepeatNonMotionFramesToReset
        End Get
        Set(ByVal Value As Integer)
            mlRepeatNonMotionFramesToReset = Value
        End Set
    End Property
    Public Property RepeatMotionFramesForMotion() As Integer
        Get
            RepeatMotionFramesForMotion = mlRepeatMotionFramesForMotion
        End Get
        Set(ByVal Value As Integer)
            mlRepeatMotionFramesForMotion = Value
        End Set
    End Property
    Public Property PostMotion() As Integer
        Get
            PostMotion = mlPostMotion
        End Get
        Set(ByVal Value As Integer)
            mlPostMotion = Value
        End Set
    End Property
    Public Property PreMotion() As Integer
        Get
            PreMotion = mlPreMotion
        End Get
        Set(ByVal Value As Integer)
            mlPreMotion = Value
        End Set
    End Property
    ' <summary>
    ' Continuous Scale
    ' </summary>
    Public Property ContinuousScale() As Integer
        Get
            ContinuousScale = mlContinousScale
        End Get
        Set(ByVal Value As Integer)
            mlContinousScale = Value
        End Set
    End Property
    '<summary>
    ' PAL or NTSC (Set Global elsewhere)
    ' PAL
    ' Max resolutions: 720x576, 352x288, 176x144
    ' NTSC
    ' Max resolutions: 720x480, 352x240, 176x120
    '</summary>
    Public Property NTSC() As Boolean
        Get
            NTSC = mbNTSC
        End Get
        Set(ByVal Value As Boolean)
            mbNTSC = Value
        End Set
    End Property
    Public Property PAL() As Boolean
        Get
            ' Inverts mbNTSC in both directions, so setting PAL to False is the same as setting
            ' NTSC to True, and a new instance reads PAL as True.
            PAL = Not mbNTSC
        End Get
        Set(ByVal Value As Boolean)
            mbNTSC = Not Value
        End Set
    End Property
    Public Property Disabled() As Boolean
        Get
            Disabled = mbDisabled
        End Get
        Set(ByVal Value As Boolean)
            mbDisabled = Value
        End Set
    End Property
    Public Property CompressionTypeID() As Integer
        Get
            CompressionTypeID = mlCompressionTypeID
        End Get
        Set(ByVal Value As Integer)
            mlCompressionTypeID = Value
        End Set
    End Property
    Public Property CompressionTypeDescription() As String
        Get
            CompressionTypeDescription = msCompressionTypeDescription
        End Get
        Set(ByVal Value As String)
            msCompressionTypeDescription = Value
        End Set
    End Property
    Public Property VideoInputDeviceName() As String
        Get
            VideoInputDeviceName = msVideoInputDeviceName
        End Get
        Set(ByVal Value As String)
            msVideoInputDeviceName = Value
        End Set
    End Property
    Public Property TextDisplayX() As Short
        Get
            TextDisplayX = miTextDisplayX
        End Get
        Set(ByVal Value As Short)
            miTextDisplayX = Value
        End Set
    End Property
    Public Property TextDisplayOn() As Boolean
        Get
            TextDisplayOn = mbTextDisplayOn
        End Get
        Set(ByVal Value As Boolean)
            mbTextDisplayOn = Value
        End Set
    End Property
    Public Property DateDisplayY() As Integer
        Get
            DateDisplayY = mlDateDisplayY
        End Get
        Set(ByVal Value As Integer)
            mlDateDisplayY = Value
        End Set
    End Property
    Public Property SlowStorageRate() As Integer
        Get
            SlowStorageRate = mlSlowStorageRate
        End Get
        Set(ByVal Value As Integer)
            mlSlowStorageRate = Value
        End Set
    End Property
    Public Property MediumStorageRate() As Integer
        Get
            MediumStorageRate = mlMediumStorageRate
        End Get
        Set(ByVal Value As Integer)
            ' Zero is accepted here but negative values are ignored; the field starts at 0.
            If Value >= 0 Then
                mlMediumStorageRate = Value
            End If
        End Set
    End Property
    Public Property FastStorageRate() As Integer
        Get
            FastStorageRate = mlFastStorageRate
        End Get
        Set(ByVal Value As Integer)
            ' Only strictly positive values are stored, so zero and negatives are ignored. Because
            ' the constructor leaves this field alone, FastStorageRate reads 0 until a positive
            ' value is set.
            If Value > 0 Then
                mlFastStorageRate = Value
            End If
        End Set
    End Property
    'Camera name was back door and is used for other things
    'Our methods must set the back doors
    Public Property CameraName() As String
        Get
            ' CameraName is stored in msDisplayText, while msCameraName belongs to CameraPortName;
            ' the setter trims leading and trailing spaces before storing.
            CameraName = msDisplayText
        End Get
        Set(ByVal Value As String)
            msDisplayText = Trim(Value)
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
    Public Property CameraPortName() As String
        Get
            CameraPortName = msCameraName
        End Get
        Set(ByVal Value As String)
            ' Trims the value like CameraName and Description do; this is the only member that
            ' writes msCameraName.
            msCameraName = Trim(Value)
        End Set
    End Property
    Public Property Description() As String
        Get
            Description = msDescription
        End Get
        Set(ByVal Value As String)
            msDescription = Trim(Value)
        End Set
    End Property
    Public Property VideoDeviceInputId() As Integer
        Get
            VideoDeviceInputId = mlVideoDeviceInputId
        End Get
        Set(ByVal Value As Integer)
            mlVideoDeviceInputId = Value
        End Set
    End Property
    Public Property VideoInputNumber() As Integer
        Get
            VideoInputNumber = mlVideoInputNumber
        End Get
        Set(ByVal Value As Integer)
            mlVideoInputNumber = Value
        End Set
    End Property
    Public Property TimeDisplayX() As Short
        Get
            TimeDisplayX = miTimeDisplayX
        End Get
        Set(ByVal Value As Short)
            miTimeDisplayX = Value
        End Set
    End Property
    Public Property TimeDisplayY() As Short
        Get
            TimeDisplayY = miTimeDisplayY
        End Get
        Set(ByVal Value As Short)
            miTimeDisplayY = Value
        End Set
    End Property
    Public Property DateDisplayX() As Short
        Get
            DateDisplayX = miDateDisplayX
        End Get
        Set(ByVal Value As Short)
            miDateDisplayX = Value
        End Set
    End Property
    Public Property TextDisplayY() As Short
        Get
            TextDisplayY = miTextDisplayY
        End Get
        Set(ByVal Value As Short)
            miTextDisplayY = Value
        End Set
    End Property
    Public Property DateDisplayOn() As Boolean
        Get
            DateDisplayOn = mbDateDisplayOn
        End Get
        Set(ByVal Value As Boolean)
            mbDateDisplayOn = Value
        End Set
    End Property
    Public Property TimeDisplayOn() As Boolean
        Get
            TimeDisplayOn = mbTimeDisplayOn
        End Get
        Set(ByVal Value As Boolean)
            mbTimeDisplayOn = Value
        End Set
    End Property
    Public Property ImageMask() As String
        Get
            ' Builds the blank mask lazily on the first read and stores it, so its length follows
            ' the NTSC flag at that moment; changing NTSC later does not resize a mask that is
            ' already stored.
            If msImageMask = "" Then
                msImageMask = CalcBlankMask
            End If
            ImageMask = msImageMask
        End Get
        Set(ByVal Value As String)
            'for now, no masks.  All Zeros
            If Trim(Value) = "" Then
                ' A value that is empty or only spaces is replaced by the blank mask, so this
                ' setter never leaves msImageMask empty. Any other value is stored trimmed, with
                ' no check on its length or characters.
                msImageMask = CalcBlankMask()
            Else
                msImageMask = Trim(Value)
            End If
        End Set
    End Property
    Public Property MaxDiskStorageSpace() As Integer
        Get
            MaxDiskStorageSpace = mlMaxDiskStorageSpace
        End Get
        Set(ByVal Value As Integer)
            mlMaxDiskStorageSpace = Value
        End Set
    End Property
    Public Property NormalImageSize() As Integer
        Get
            NormalImageSize = mlNormalImageSize
        End Get
        Set(ByVal Value As Integer)
            mlNormalImageSize = Value
        End Set
    End Property
    Public Property AlarmImageSize() As Integer
        Get
            AlarmImageSize = mlAlarmImageSize
        End Get
        Set(ByVal Value As Integer)
            mlAlarmImageSize = Value
        End Set
    End Property
    Public Property MotionSensitivityChange() As Integer
        Get
            MotionSensitivityChange = mlMotionSensitivityChange
        End Get
        Set(ByVal Value As Integer)
            mlMotionSensitivityChange = Value
        End Set
    End Property
    Public Property MotionAreaChange() As Integer
        Get
            MotionAreaChange = mlMotionAreaChange
        End Get
        Set(ByVal Value As Integer)
            mlMotionAreaChange = Value
        End Set
    End Property
    ''' <summary>
    ''' Stores and returns a plain number; nothing in this class increments or decrements it.
    ''' </summary>
    Public Property RefCount() As Integer
        Get
            RefCount = mlRefCount
        End Get
        Set(ByVal Value As Integer)
            mlRefCount = Value
        End Set
    End Property
    Public Property RepeatMotionFramesToAlarm() As Integer
        Get
            RepeatMotionFramesToAlarm = mlRepeatMotionFramesToAlarm
        End Get
        Set(ByVal Value As Integer)
            mlRepeatMotionFramesToAlarm = Value
        End Set
    End Property
    Public Property CachedPreAlarmTime() As Integer
        Get
            CachedPreAlarmTime = mlCachedPreAlarmTime
        End Get
        Set(ByVal Value As Integer)
            mlCachedPreAlarmTime = Value
        End Set
    End Property
    Public Property ArchiveAll() As Boolean
        Get
            ArchiveAll = mbArchiveAll
        End Get
        Set(ByVal Value As Boolean)
            mbArchiveAll = Value
        End Set
    End Property
    Public Property ArchiveAlarms() As Boolean
        Get
            ArchiveAlarms = mbArchiveAlarms
        End Get
        Set(ByVal Value As Boolean)
            mbArchiveAlarms = Value
        End Set
    End Property
    Public Property Active() As Boolean
        Get
            Active = mbActive
        End Get
        Set(ByVal Value As Boolean)
            mbActive = Value
        End Set
    End Property
    Public Property ChangedFlag() As Boolean
        Get
            ' No other property in this class sets or clears this flag when values change, so
            ' callers must keep it up to date themselves.
            ChangedFlag = mbChangedFlag
        End Get
        Set(ByVal Value As Boolean)
            mbChangedFlag = Value
        End Set
    End Property
    Public Property NormalFileRetensionDays() As Integer
        Get
            NormalFileRetensionDays = mlNormalFileRetensionDays
        End Get
        Set(ByVal Value As Integer)
            mlNormalFileRetensionDays = Value
        End Set
    End Property
    Public Property AlarmFileRetensionDays() As Integer
        Get
            AlarmFileRetensionDays = mlAlarmFileRetensionDays
        End Get
        Set(ByVal Value As Integer)
            mlAlarmFileRetensionDays = Value
        End Set
    End Property
    Public Property Hue() As Integer
        Get
            Hue = mlHue
        End Get
        Set(ByVal Value As Integer)
            mlHue = Value
        End Set
    End Property
    Public Property Saturation() As Integer
        Get
            Saturation = mlSaturation
        End Get
        Set(ByVal Value As Integer)
            mlSaturation = Value
        End Set
    End Property
    Public Property Brightness() As Integer
        Get
            Brightness = mlBrightness
        End Get
        Set(ByVal Value As Integer)
            mlBrightness = Value
        End Set
    End Property
    Public Property Contrast() As Integer
        Get
            Contrast = mlContrast
        End Get
        Set(ByVal Value As Integer)
            mlContrast = Value
        End Set
    End Property
    Public Property Sharpness() As Integer
        Get
            Sharpness = mlSharpness
        End Get
        Set(ByVal Value As Integer)
            mlSharpness = Value
        End Set
    End Property
    Public Property Compmono() As Integer
        Get
            Compmono = mlCompmono
        End Get
        Set(ByVal Value As Integer)
            mlCompmono = Value
        End Set
    End Property
    Public Property SyncMode() As Integer
        Get
            SyncMode = mlSyncMode
        End Get
        Set(ByVal Value As Integer)
            mlSyncMode = Value
        End Set
    End Property
    Public Property Gain() As Integer
        Get
            Gain = mlGain
        End Get
        Set(ByVal Value As Integer)
            ' Accepts any Integer, unlike ColorLockSetting, which shares mlGain and keeps it to
            ' four values.
            mlGain = Value
        End Set
    End Property
    Public Property RestrictedView() As Boolean
        Get
            RestrictedView = mbRestrictedView
        End Get
        Set(ByVal Value As Boolean)
            mbRestrictedView = Value
        End Set
    End Property
    Public Property AreaId() As Integer
        Get
            AreaId = mlAreaId
        End Get
        Set(ByVal Value As Integer)
            mlAreaId = Value
        End Set
    End Property
    Public Property PTZCamera() As Boolean
        Get
            PTZCamera = mbPTZCamera
        End Get
        Set(ByVal Value As Boolean)
            mbPTZCamera = Value
            ' Turning PTZ off sets address, serial input and type to -1 through their properties,
            ' while turning it on leaves them as they were. Setting PTZCamera to False after
            ' filling in those fields therefore discards them.
            If Not mbPTZCamera Then
                PTZAddress = -1
                PTZSerialInputID = -1
                PTZType = -1
            End If
        End Set
    End Property
    Public Property LocationID() As Integer
        Get
            LocationID = mlLocationId
        End Get
        Set(ByVal Value As Integer)
            mlLocationId = Value
        End Set
    End Property
    'These properties kind of wierd
    Public ReadOnly Property XPEG() As Boolean
        Get
            ' A positive CompressionTypeID decides the result alone: 2 gives True, and any other
            ' positive ID gives False even when the device name would match.
            If mlCompressionTypeID > 0 Then
                XPEG = (mlCompressionTypeID = 2)
            Else
                ' When there is no positive ID, the device name is lower-cased and searched for
                ' the substring xpresstx, so the match ignores case and may sit anywhere in the
                ' name.
                If InStr(LCase(msVideoInputDeviceName), "xpresstx") > 0 Then
                    XPEG = True
                Else
                    XPEG = False
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property Wavelet() As Boolean
        Get
            ' ID 1 means wavelet and any other positive ID gives False, so an ID such as 3 makes
            ' both XPEG and Wavelet False. No device name satisfies both fallbacks, so the two are
            ' never True together.
            If mlCompressionTypeID > 0 Then
                Wavelet = (mlCompressionTypeID = 1)
            Else
                ' The fallback needs an exact, case-insensitive match against four fixed device
                ' names; unlike XPEG, a name that only contains one of them does not count.
                If UCase(msVideoInputDeviceName) = "XPRESS_PLUS" Or UCase(msVideoInputDeviceName) = "XPRESS_FS16" Or UCase(msVideoInputDeviceName) = "XPRESS_FS32" Or UCase(msVideoInputDeviceName) = "XPRESS_LITE" Then
                    Wavelet = True
                Else
                    Wavelet = False
                End If
            End If
        End Get
    End Property
#Region "Smart Motion Detection Properties"

    ''' <summary>
    ''' The analytics frame counts use Long, while the motion counts above use Integer; none of
    ''' these setters checks the value it stores.
    ''' </summary>
    Private mAnalyticsFramesToAlarm As Long
    Public Property AnalyticsFramesToAlarm() As Long
        Get
            AnalyticsFramesToAlarm = Me.mAnalyticsFramesToAlarm
        End Get
        Set(ByVal value As Long)
            Me.mAnalyticsFramesToAlarm = value
        End Set
    End Property
    Private _nonAnalyticFramesToReset As Long
    Public Property NonAnalyticFramesToReset() As Long
        Get
            NonAnalyticFramesToReset = Me._nonAnalyticFramesToReset
        End Get
        Set(ByVal value As Long)
            Me._nonAnalyticFramesToReset = value
        End Set
    End Property
    ''' <summary>
    ''' Dim at class level declares a private field, the same as the Private declarations around it.
    ''' </summary>
    Dim _analyticFramesForAnalytics As Long
    Public Property AnalyticFramesForAnalytics() As Long
        Get
            AnalyticFramesForAnalytics = Me._analyticFramesForAnalytics
        End Get
        Set(ByVal value As Long)
            Me._analyticFramesForAnalytics = value
        End Set
    End Property
    Dim _preAnalytics As Long
    Public Property PreAnalytics() As Long
        Get
            PreAnalytics = Me._preAnalytics
        End Get
        Set(ByVal value As Long)
            Me._preAnalytics = value
        End Set
    End Property
    Dim _postAnalytics As Long
    Public Property PostAnalytics() As Long
        Get
            PostAnalytics = Me._postAnalytics
        End Get
        Set(ByVal value As Long)
            Me._postAnalytics = value
        End Set
    End Property
    Private _nonAnalyticFramesToNonAnalytics As Long
    Public Property NonAnalyticFramesToNonAnalytics() As Long
        Get
            NonAnalyticFramesToNonAnalytics = Me._nonAnalyticFramesToNonAnalytics
        End Get
        Set(ByVal value As Long)
            Me._nonAnalyticFramesToNonAnalytics = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Maps a rate selector to its stored resolution flag and then to a pixel width. An unknown
    ''' rate leaves ResolutionENUM at 0, which falls to Case Else and yields 352. Both standards
    ''' give the same widths: 720 for 4CIF and 2CIF, 352 for CIF, 176 for QCIF. Only the height
    ''' depends on the standard.
    ''' </summary>
    Private Function ResolutionWidth( _
            ByVal Rate_Renamed As Short) _
            As Short
        Dim ResolutionENUM As Short
        Select Case Rate_Renamed
            Case RESOLUTION_FAST
                ResolutionENUM = miResolutionFast
            Case RESOLUTION_MEDIUM
                ResolutionENUM = miResolutionMedium
            Case RESOLUTION_SLOW
                ResolutionENUM = miResolutionSlow
        End Select
        ' Reading PAL means this branch follows mbNTSC; a new instance takes the PAL branch.
        If PAL Then
            Select Case ResolutionENUM

                ' 2CIF takes the full 720 width here, the same as 4CIF; only its height, computed
                ' in ResolutionHeight, is smaller.
                Case dsVideoResolution.dsVideoResolution4CIF, dsVideoResolution.dsVideoResolution2CIF    '2CIF and 4CIF
                    ResolutionWidth = 720
                    '3CIF
                Case dsVideoResolution.dsVideoResolutionCIF
                    ResolutionWidth = 352
                    '1AMS
                Case dsVideoResolution.dsVideoResolutionQCIF
                    ResolutionWidth = 176
                Case Else
                    ResolutionWidth = 352
            End Select
        Else
            Select Case ResolutionENUM
                    '2CIF and 4CIF
                Case dsVideoResolution.dsVideoResolution4CIF, dsVideoResolution.dsVideoResolution2CIF
                    ResolutionWidth = 720
                    '3CIF
                Case dsVideoResolution.dsVideoResolutionCIF
                    ResolutionWidth = 352
                    '1AMS
                Case dsVideoResolution.dsVideoResolutionQCIF
                    ResolutionWidth = 176
                Case Else
                    ResolutionWidth = 352
            End Select
        End If
    End Function
    ''' <summary>
    ''' Selects the flag the same way as ResolutionWidth, but here the standard matters. PAL gives
    ''' 576 for 4CIF, 288 for 2CIF and CIF, and 144 for QCIF; NTSC gives 480, 240 and 120. An
    ''' unmatched rate or flag yields the CIF height of 288 or 240.
    ''' </summary>
    Private Function ResolutionHeight( _
            ByVal Rate_Renamed As Object) _
            As Short
        '<History>
        '  04.24.07 SCR 24514 Incorrect image height in distribution. Changed ResolutionWidth and ResolutionHeigth
        '           Functions
        '</History>
        Dim ResolutionENUM As Short

        ' With Option Strict Off, the Object argument is compared late-bound against the Short
        ' constants, so a boxed 2 matches RESOLUTION_MEDIUM.
        Select Case Rate_Renamed
            Case RESOLUTION_FAST
                ResolutionENUM = miResolutionFast
            Case RESOLUTION_MEDIUM
                ResolutionENUM = miResolutionMedium
            Case RESOLUTION_SLOW
                ResolutionENUM = miResolutionSlow
        End Select
        If PAL Then
            Select Case ResolutionENUM

                Case dsVideoResolution.dsVideoResolution4CIF    '4CIF
                    ResolutionHeight = 576
                    '2CIF and 3CIF
                Case dsVideoResolution.dsVideoResolution2CIF, dsVideoResolution.dsVideoResolutionCIF
                    ' 2CIF shares the CIF height, so 2CIF on PAL comes out as 720x288.
                    ResolutionHeight = 288
                    '1AMS
                Case dsVideoResolution.dsVideoResolutionQCIF
                    ResolutionHeight = 144
                Case Else
                    ResolutionHeight = 288
            End Select
        Else
            Select Case ResolutionENUM
                    '4CIF
                Case dsVideoResolution.dsVideoResolution4CIF
                    ResolutionHeight = 480
                    '2CIF and 3CIF
                Case dsVideoResolution.dsVideoResolution2CIF, dsVideoResolution.dsVideoResolutionCIF
                    ' Matches the PAL case, so 2CIF on NTSC comes out as 720x240.
                    ResolutionHeight = 240
                    '1AMS
                Case dsVideoResolution.dsVideoResolutionQCIF
                    ResolutionHeight = 120
                Case Else
                    ResolutionHeight = 240
            End Select
        End If
    End Function


    ''' <summary>
    ''' Builds a string of "0" characters in 23-character passes: 16 passes when NTSC gives 368
    ''' characters, and 18 passes otherwise gives 414. ImageMask uses it whenever the mask is empty,
    ''' and GetMaskedPercent counts each "0" as unmasked.
    ''' </summary>
    Private Function CalcBlankMask() As String
        Dim index As Short
        Dim index1 As Short
        Dim sMask As String
        sMask = ""
        If NTSC Then

            For index1 = 1 To 16
                For index = 1 To 23
                    sMask = sMask & "0"
                Next index
            Next index1
        Else

            For index1 = 1 To 18
                For index = 1 To 23
                    sMask = sMask & "0"
                Next index
            Next index1

        End If
        CalcBlankMask = sMask
    End Function
    'UPGRADE_NOTE: DefInt A-Z statement was removed. Variables were explicitly declared as type Short. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="92AFD9F5-FBF2-461F-B6D3-633C0D3B58C5"'
    Function GetMaskedPercent() As Single
        ' Returns the share of mask characters that are not "0", as a fraction from 0 to 1. For
        ' example, a 368-character mask with 46 non-zero characters gives 46 / 368 = 0.125, and a
        ' blank mask gives 0. Reading ImageMask fills an empty mask first, so lTotal is never 0.
        On Error GoTo ErrorHandler
        Dim XMask As String
        ' lTotal is a Short, so a mask longer than 32767 characters overflows on assignment and
        ' control passes to ErrorHandler.
        Dim lTotal As Short
        XMask = Trim(ImageMask)
        lTotal = Len(XMask)
        XMask = Replace(XMask, "0", "")
        ' Removing every "0" leaves only the other characters, so the remaining length counts all
        ' non-zero entries, whatever characters they are.
        GetMaskedPercent = Len(XMask) / lTotal

ErrorExit:
        Exit Function
ErrorHandler:
        ' Raises any error again with the same number and description, and appends this method's
        ' name to the source so callers can see where the error passed through.
        Err.Raise(Err.Number, Err.Source & "->  GetMaskedPercent", Err.Description)
        Resume ErrorExit
    End Function
    'UPGRADE_NOTE: Class_Initialize was upgraded to Class_Initialize_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Private Sub Class_Initialize_Renamed()
        ' Sets the defaults the constructor relies on: no compression type, CIF at all three rates
        ' and quality 2 at all three levels. With CompressionTypeID at 0, XPEG and Wavelet fall
        ' back to the device name until a positive ID is set.
        mlCompressionTypeID = 0
        msCompressionTypeDescription = ""

        ' CIF is one of the values the Resolution*Flag setters accept, so every flag holds a
        ' defined member from the start, and the default PAL setting gives 352x288 at each rate.
        miResolutionFast = dsVideoResolution.dsVideoResolutionCIF
        miResolutionMedium = dsVideoResolution.dsVideoResolutionCIF
        miResolutionSlow = dsVideoResolution.dsVideoResolutionCIF

        ' 2 lies inside the 1-to-4 range that the quality setters enforce.
        miQualityFast = 2
        miQualityMedium = 2
        miQualityLow = 2
    End Sub

    'UPGRADE_NOTE: Class_Terminate was upgraded to Class_Terminate_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Private Sub Class_Terminate_Renamed()
    End Sub
End Class
