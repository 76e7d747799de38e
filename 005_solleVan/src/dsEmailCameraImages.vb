' Keeps a set of dsEmailCameraImage objects in a Visual Basic Collection keyed by camera name. Add
' creates and fills each member and silently skips a name already present. Lookup by name goes
' through the keyed Item property and turns a missing-key error into Nothing, while lookup by id
' walks the members one by one. The two Exists functions are thin wrappers that test those lookups
' for Nothing, and enumeration hands out the stored objects through the collection's own
' enumerator.
Option Strict Off
Option Explicit On

<System.Runtime.InteropServices.ProgId("dsEmailCameraImages_NET.dsEmailCameraImages")> Public Class dsEmailCameraImages
	Implements System.Collections.IEnumerable
	'local variable to hold collection
	Private mCol As Collection


	''' <summary>
	''' Depends on GetByCameraName returning Nothing, instead of raising, when no member has this
	''' name.
	''' </summary>
	Public Function CameraExistsByName(ByVal CameraName As String) As Boolean
		Dim lCam As dsEmailCameraImage

		lCam = GetByCameraName(CameraName)
		If lCam Is Nothing Then
			CameraExistsByName = False
		Else
			CameraExistsByName = True
			lCam = Nothing
		End If
	End Function
	
	''' <summary>
	''' Uses the linear scan in GetByCameraId, so its cost grows with the number of cameras.
	''' </summary>
	Public Function CameraIdExists(ByVal CameraId As Integer) As Boolean
		Dim lCam As dsEmailCameraImage

		lCam = GetByCameraId(CameraId)
		If lCam Is Nothing Then
			CameraIdExists = False
		Else
			CameraIdExists = True
			lCam = Nothing
		End If
	End Function
	
	''' <summary>
	''' The bX flag tells a match apart from a loop that ran off the end. Add does not check ids for
	''' uniqueness, so when two members share an id the first one added is returned.
	''' </summary>
	Public Function GetByCameraId(ByVal CameraId As Integer) As dsEmailCameraImage
		Dim bX As Boolean
		Dim lCam As dsEmailCameraImage

        For Each lCam In mCol
            If lCam.CameraId = CameraId Then
                bX = True
                Exit For
            End If
        Next lCam

		If bX Then
			GetByCameraId = lCam
			lCam = Nothing
		Else
			GetByCameraId = Nothing
		End If
	End Function
	
	Public Function GetByCameraName(ByVal CameraName As String) As dsEmailCameraImage

        Dim lCam As dsEmailCameraImage
        ' A missing key makes Item raise; the handler at L0 just ends the function, so the result
        ' stays Nothing and callers can test for it.
        On Error GoTo L0
        lCam = Me.Item(CameraName)

        GetByCameraName = lCam
        lCam = Nothing
        Exit Function
L0:
    End Function

    Friend Sub Add(ByVal ImageResolution As dsEmailCameraImage.dsEmailImageResolution, ByVal ImageWidth As Short, ByVal ImageHeight As Short, ByVal ImageType As Short, ByVal ImageQuality As Short, ByVal CameraId As Integer, ByVal CameraName As String)
        'create a new object
        Dim objNewMember As dsEmailCameraImage
        Dim lCam As dsEmailCameraImage

        ' The name is also the collection key, so a duplicate name is skipped without an error,
        ' and the first member added under that name is the one kept.
        If CameraExistsByName(CameraName) = False Then
            objNewMember = New dsEmailCameraImage
            lCam = objNewMember
            With lCam
                ' -1 is dserCustom: only then are the width and height arguments used. For a
                ' listed resolution the ImageResolution setter supplies the size, and the width
                ' and height passed in are ignored.
                If ImageResolution = -1 Then
                    'custom
                    .ImageWidth = ImageWidth
                    .ImageHeight = ImageHeight
                Else
                    .ImageResolution = ImageResolution
                End If
                .ImageType = ImageType
                ' Goes through the range check in ImageQuality, so an out-of-range argument leaves
                ' the default of 50.
                .ImageQuality = ImageQuality
                .CameraId = CameraId
                .CameraName = CameraName
            End With
            lCam = Nothing
            'set the properties passed into the method
            mCol.Add(objNewMember, CameraName, Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Accepts either a camera name key or a 1-based position, and raises when neither matches.
    ''' </summary>
    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsEmailCameraImage
        Get
            Item = CType(mCol.Item(vntIndexKey), dsEmailCameraImage)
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

    Friend Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub


    Private Sub Class_Initialize_Renamed()
        'creates the collection when this class is created
        mCol = New Collection
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub


    Private Sub Class_Terminate_Renamed()
        'destroys collection when this class is terminated
        mCol = Nothing
    End Sub
End Class
