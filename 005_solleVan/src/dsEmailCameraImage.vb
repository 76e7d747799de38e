' Holds the settings for one camera image: width, height, image type, quality, camera id and
' camera name. The resolution is never stored; reading ImageResolution derives it from the current
' width and height, and setting it writes a fixed width and height pair. The constructor sets
' 352x240 with quality 50 and camera id 0, so a new object reads back as dser352x240 and
' CameraDefined returns False until a positive id is assigned.
Option Strict Off
Option Explicit On

<System.Runtime.InteropServices.ProgId("dsEmailCameraImage_NET.dsEmailCameraImage")> Public Class dsEmailCameraImage
	
	''' <summary>
	''' The members carry fixed numbers rather than a running sequence, so dser704x480 is 6 while
	''' the others run 12 to 15; dserCustom (-1) stands for any size that matches no listed pair,
	''' and dsEmailCameraImages.Add tests for -1 directly.
	''' </summary>
	Public Enum dsEmailImageResolution
        dser176x120		= 12       ' Camera resolution is 176x120
        dser264x180		= 13       ' Camera resolution is 264x180
		dser352x240		= 14       ' Camera resolution is 352x240
		dser528x360		= 15       ' Camera resolution is 528x360
        dser704x480 = 6		   ' Camera resolution is 704x480
		dserCustom		= -1       ' Custom camera resolution
	End Enum
	
	'local variable(s) to hold property value(s)
	Private miWidth As Short
	Private miHeight As Short
	Private miType As Short
	Private miQuality As Short
	Private mlCameraId As Integer
	Private msCameraName As String
		
	Public Property ImageResolution() As dsEmailImageResolution
		Get
			' Starts from dserCustom and replaces it only when width and height match a listed
			' pair exactly; the pairs are distinct, so at most one test succeeds. For example,
			' 528x360 gives dser528x360, while 528x361 stays dserCustom.
			Dim lRes As dsEmailImageResolution
			lRes = dsEmailImageResolution.dserCustom '-1
			'get resolution based on width and height
			If ImageWidth = 352 And ImageHeight = 240 Then
				lRes = dsEmailImageResolution.dser352x240
			End If
			If ImageWidth = 176 And ImageHeight = 120 Then
				lRes = dsEmailImageResolution.dser176x120
			End If
			If ImageWidth = 264 And ImageHeight = 180 Then
				lRes = dsEmailImageResolution.dser264x180
			End If
			If ImageWidth = 528 And ImageHeight = 360 Then
				lRes = dsEmailImageResolution.dser528x360
			End If
            If ImageWidth = 704 And ImageHeight = 480 Then
                lRes = dsEmailImageResolution.dser704x480
            End If
			ImageResolution = lRes
		End Get
		Set(ByVal Value As dsEmailImageResolution)
			' dserCustom or any unlisted value matches no branch and leaves the current width and
			' height untouched, so custom sizes must be written through ImageWidth and
			' ImageHeight.
			If Value = dsEmailImageResolution.dser176x120 Then
				ImageWidth = 176
				ImageHeight = 120
			End If
			If Value = dsEmailImageResolution.dser264x180 Then
				ImageWidth = 264
				ImageHeight = 180
			End If
			If Value = dsEmailImageResolution.dser352x240 Then
				ImageWidth = 352
				ImageHeight = 240
			End If
			If Value = dsEmailImageResolution.dser528x360 Then
				ImageWidth = 528
				ImageHeight = 360
			End If
            If Value = dsEmailImageResolution.dser704x480 Then
                ImageWidth = 704
                ImageHeight = 480
            End If
        End Set
	End Property
	
	Public Property CameraName() As String
		Get
			CameraName = msCameraName
		End Get
        Set(ByVal Value As String)
            msCameraName = Value
        End Set
	End Property
	
	Public Property CameraId() As Integer
		Get
			CameraId = mlCameraId
		End Get
        Set(ByVal Value As Integer)
            mlCameraId = Value
        End Set
	End Property
	
	Public Property ImageQuality() As Short
		Get
			ImageQuality = miQuality
		End Get
		Set(ByVal Value As Short)
			' Values outside 1 to 100 are ignored without an error, so the previous quality (50 on
			' a new object) stays in place; setting 0 or 150 has no effect.
			If Value >= 1 And Value <= 100 Then
				miQuality = Value
			End If
		End Set
	End Property
	
	Public Property ImageType() As Short
		Get
			ImageType = miType
		End Get
        Set(ByVal Value As Short)
            miType = Value
        End Set
	End Property
	
	Public Property ImageHeight() As Short
		Get
			ImageHeight = miHeight
		End Get
        Set(ByVal Value As Short)
            miHeight = Value
        End Set
	End Property
	
	Public Property ImageWidth() As Short
		Get
			ImageWidth = miWidth
		End Get
        Set(ByVal Value As Short)
            miWidth = Value
        End Set
	End Property

    ''' <summary>
    ''' True only for ids above zero, so the default id 0 and any negative id both count as no
    ''' camera.
    ''' </summary>
    Public Function CameraDefined() As Boolean
        CameraDefined = (mlCameraId > 0)
    End Function

    Private Sub Class_Initialize_Renamed()
        miHeight = 240
        miWidth = 352
        miQuality = 50
        mlCameraId = 0
    End Sub

    Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
