' Represents one camera group: an ordered set of member cameras plus a list of audio channels,
' with an integer ID and a trimmed name. Members are stored as dsCameraSpecial entries keyed by
' port name and numbered 1, 2, 3… in the order they are added. Each camera name is turned into a
' port name through the shared dsActiveCameras list first, then through the server's IP camera
' list. That shared list must be supplied through ActiveCameras before any membership or lookup
' call, because MyCameras, CameraInGroup, AddCameraToGroup, CameraOrder and both zone-data
' builders read it. The zone-data builders turn the members, or every system camera not yet in the
' group, into dsZoneCameraData records for zone building.
Option Strict Off
Option Explicit On

Imports ADODB


''' <summary>
''' The ProgId attribute gives COM clients the name under which they can create this class.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsCameraGroup_NET.dsCameraGroup")> Public Class dsCameraGroup
	''' <summary>
	''' Holds dsCameraSpecial items keyed by CameraPortName, so a port can appear only once;
	''' iteration follows insertion order.
	''' </summary>
	Private mobjMyCameras As Microsoft.VisualBasic.Collection 'a group item contains a group of CCTV cameras
	Private mobjActiveCameras As dsActiveCameras 'cross reference
	Private mlGroupID As Integer 'unique key (stored in Groups table)
    ''' <summary>
    ''' Only stored and reported by this class; the constructor starts it as False.
    ''' </summary>
    Private mbAudioChanged As Boolean
    Private mcolAudioChannels As Microsoft.VisualBasic.Collection
    Private mvarGroupName As String 'local copy 64 chars

    Public Property AudioChanged() As Boolean
        Get
            AudioChanged = mbAudioChanged
        End Get
        Set(ByVal Value As Boolean)
            mbAudioChanged = Value
        End Set
    End Property

    ''' <summary>
    ''' Hands out the group's own collection object, so anything added or removed through it changes
    ''' membership directly.
    ''' </summary>
    Friend Property MyCams() As Microsoft.VisualBasic.Collection
        Get
            MyCams = mobjMyCameras
        End Get
        Set(ByVal Value As Microsoft.VisualBasic.Collection)
            mobjMyCameras = Value
        End Set
    End Property

    Friend Property MyAudio() As Microsoft.VisualBasic.Collection
        Get
            MyAudio = mcolAudioChannels
        End Get
        Set(ByVal Value As Microsoft.VisualBasic.Collection)
            mcolAudioChannels = Value
        End Set
    End Property

    Public Property GroupID() As Integer
        Get
            GroupID = mlGroupID
        End Get
        Set(ByVal Value As Integer)
            mlGroupID = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before the camera lookups run; otherwise CameraInGroup returns False
    ''' through its error handler and the other lookups raise errors.
    ''' </summary>
    Friend WriteOnly Property ActiveCameras() As dsActiveCameras
        Set(ByVal value As dsActiveCameras)
            mobjActiveCameras = value
        End Set
    End Property

	''' <summary>
	''' Builds a new dsActiveCameras on each call by looking up every local member's CameraID in the
	''' shared list. IP camera members are not included. Requires ActiveCameras to have been set.
	''' </summary>
	Public ReadOnly Property MyCameras() As dsActiveCameras
		Get
			Dim col As New dsActiveCameras
			Dim oCC As dsCameraSpecial = Nothing
			' Each non-IP member's CameraID is used as the lookup into the shared list, so an ID
			' missing there fails inside Item rather than being skipped.
			If mobjMyCameras.Count > 0 Then
				For Each oCC In mobjMyCameras
					If oCC.IsIPCamera = False Then col.AddByObject(mobjActiveCameras.Item(oCC.CameraID))
				Next oCC
			End If
			MyCameras = col
			If (col Is Nothing) = False Then col = Nothing
			If (oCC Is Nothing) = False Then oCC = Nothing
		End Get
	End Property

	Public ReadOnly Property NumOfCameras() As Short
		Get
			' The member count is narrowed to Short, which limits a group to 32767 cameras.
			NumOfCameras = CShort(mobjMyCameras.Count)
		End Get
	End Property

	Public Property GroupName() As String
		Get
			GroupName = mvarGroupName
		End Get
		Set(ByVal Value As String)
			' Leading and trailing spaces are removed on store, so " Lobby " is kept as "Lobby".
			mvarGroupName = Trim(Value)
		End Set
	End Property

    ''' <summary>
    ''' There is no duplicate check, so the same server and channel pair can be added twice; callers
    ''' can test with AudioChannelInGroup first.
    ''' </summary>
    Public Sub AddAudioChannel(ByVal AudioServerIP As String, ByVal ChannelNumber As Short)
        Dim chan As New dsAudioChannelInGroup
        chan.AudioServerIP = AudioServerIP
        chan.ChannelNumber = ChannelNumber
        mcolAudioChannels.Add(chan)
        chan = Nothing
    End Sub

    Public Function AudioChannelInGroup(ByVal AudioServerIP As String, ByVal ChannelNumber As Short) As Boolean
        Dim chan As dsAudioChannelInGroup = GetAudioChannelInGroup(AudioServerIP, ChannelNumber)
        If chan Is Nothing = True Then
            AudioChannelInGroup = False
        Else
            chan = Nothing
            AudioChannelInGroup = True
        End If
    End Function

    ''' <summary>
    ''' Linear scan that needs both the server IP string and the channel number to match exactly.
    ''' </summary>
    Public Function GetAudioChannelInGroup(ByVal AudioServerIP As String, ByVal ChannelNumber As Short) As dsAudioChannelInGroup
        Dim chan As dsAudioChannelInGroup = Nothing
        ' The flag is needed because, after a loop with no match, chan still refers to the last
        ' item visited, which would otherwise be returned.
        Dim bExists As Boolean = False
        For Each chan In mcolAudioChannels
            If chan.AudioServerIP = AudioServerIP And chan.ChannelNumber = ChannelNumber Then
                bExists = True
                Exit For
            End If
        Next chan
        If bExists = True Then
            GetAudioChannelInGroup = chan
        Else
            GetAudioChannelInGroup = Nothing
        End If
        chan = Nothing
    End Function

    ''' <summary>
    ''' Swaps in a new empty collection, so a reference previously taken from AudioChannels keeps
    ''' the old items.
    ''' </summary>
    Public Sub AudioChannelsReset()
        mcolAudioChannels = New Microsoft.VisualBasic.Collection
    End Sub

    ''' <summary>
    ''' Returns the live collection rather than a copy.
    ''' </summary>
    Public Function AudioChannels() As Microsoft.VisualBasic.Collection
        AudioChannels = mcolAudioChannels
    End Function

    Public Function AudioAssociated() As Boolean
        AudioAssociated = mcolAudioChannels.Count > 0
    End Function

    ''' <summary>
    ''' Resolves the name to a port name, checking analog cameras before IP cameras, and then tests
    ''' the key in the member collection; any error during the lookups yields False.
    ''' </summary>
    Public Function CameraInGroup(ByVal CameraName As String) As Boolean
        On Error GoTo CameraInGroupErr
        Dim cam As dsActiveCamera
        Dim ipcam As dsIPCamera
        Dim strCameraPortName As String = ""
        cam = mobjActiveCameras.CameraByCameraName(CameraName)
        If cam Is Nothing = True Then
            ipcam = mobjActiveCameras.Server.IPCameras.GetIPCameraByCameraName(CameraName)
            If ipcam Is Nothing = False Then
                strCameraPortName = ipcam.PortName
                ipcam = Nothing
            End If
        Else
            strCameraPortName = cam.CameraPortName
            cam = Nothing
        End If
		' An empty port name means the name matched neither list, so the camera cannot be a
		' member.
		If strCameraPortName <> "" Then
			CameraInGroup = CameraPortNameInGroup(strCameraPortName)
		Else
			CameraInGroup = False
		End If
		Exit Function
CameraInGroupErr:
        CameraInGroup = False
	End Function

    Private Function CameraPortNameInGroup(ByVal CameraPortName As String) As Boolean
        ' Collection keys are compared without regard to case, so "COM1" and "com1" count as the
        ' same member.
        CameraPortNameInGroup = mobjMyCameras.Contains(CameraPortName)
    End Function

    Public Sub DelAllCameras()
        mobjMyCameras = New Microsoft.VisualBasic.Collection
	End Sub


	Public Sub AddCameraToGroup(ByVal CameraName As String)
		Dim bIsIP As Boolean
        Dim lngCameraID As Integer
		Dim cc As dsCameraSpecial
        Dim cam As dsActiveCamera
        Dim ipcam As dsIPCamera
        Dim strCameraPortName As String = ""
		' Checking membership first avoids the error Collection.Add raises on a duplicate key, so
		' re-adding a camera does nothing.
		If CameraInGroup(CameraName) = False Then
            cam = mobjActiveCameras.CameraByCameraName(CameraName)
            If cam Is Nothing = True Then
                ipcam = mobjActiveCameras.Server.IPCameras.GetIPCameraByCameraName(CameraName)
                If ipcam Is Nothing = False Then
                    strCameraPortName = ipcam.PortName
                    bIsIP = True
                    lngCameraID = ipcam.CameraID
                    ipcam = Nothing
                End If
            Else
                strCameraPortName = cam.CameraPortName
                bIsIP = False
                lngCameraID = cam.CameraID
                cam = Nothing
            End If
			If strCameraPortName <> "" Then
				cc = New dsCameraSpecial
                cc.CameraPortName = strCameraPortName
                ' The ID must fit in a Short; there is no error handler here, so an overflow goes
                ' to the caller.
                cc.CameraID = CShort(lngCameraID)
                cc.IsIPCamera = bIsIP
                ' The new member goes last: in a group that already holds 2 cameras it gets order
                ' 3.
                cc.CameraOrder = mobjMyCameras.Count + 1
                mobjMyCameras.Add(cc, cc.CameraPortName)
				cc = Nothing
			End If
        End If
	End Sub

    ''' <summary>
    ''' Returns 0 when the camera is not a member or cannot be resolved, because the result is never
    ''' assigned on those paths.
    ''' </summary>
    Public Function CameraOrder(ByVal CameraName As String) As Short
        'i.e. the position of the camera in the cameras in a zone grid
        On Error Resume Next
        Dim csOriginal As dsCameraSpecial
        Dim cam As dsActiveCamera
        Dim ipcam As dsIPCamera
        Dim strCameraPortName As String = ""
        If CameraInGroup(CameraName) = True Then
            cam = mobjActiveCameras.CameraByCameraName(CameraName)
            If cam Is Nothing = True Then
                ipcam = mobjActiveCameras.Server.IPCameras.GetIPCameraByCameraName(CameraName)
                If ipcam Is Nothing = False Then
                    strCameraPortName = ipcam.PortName
                    ipcam = Nothing
                End If
            Else
                strCameraPortName = cam.CameraPortName
                cam = Nothing
            End If
            If strCameraPortName <> "" Then
                csOriginal = mobjMyCameras(strCameraPortName)
                CameraOrder = csOriginal.CameraOrder
                csOriginal = Nothing
            Else
                CameraOrder = 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds zone records for members in insertion order; members whose camera can no longer be
    ''' found are left out rather than raising.
    ''' </summary>
    Public Function MyCamerasWithIP() As System.Collections.ArrayList

        Const ProcName As String = "MyCamerasWithIP"
        On Error GoTo ErrorHandler
        Dim al As New System.Collections.ArrayList
        Dim bFound As Boolean
        Dim zcd As dsZoneCameraData
        Dim ac As dsActiveCamera
        Dim cs As dsCameraSpecial
        Dim cam As dsIPCamera
        Dim comp As dsComputer
        For Each cs In mobjMyCameras
            bFound = False
            zcd = New dsZoneCameraData
            zcd.CameraID = cs.CameraID
            zcd.CameraPortName = cs.CameraPortName
            zcd.IsIPCamera = cs.IsIPCamera
            If cs.IsIPCamera = True Then
                ' IP members are looked up by ID on the server list, and their computer name comes
                ' from a separate computer lookup, which may leave it unset.
                cam = mobjActiveCameras.Server.IPCameras.GetIPCameraByCameraID(zcd.CameraID)
                If cam Is Nothing = False Then
                    zcd.CameraName = cam.CameraName
                    zcd.PTZCamera = cam.PTZCamera
                    zcd.InputNumberZeroBased = cam.InputNumOnVAU_ZeroBased
                    comp = mobjActiveCameras.Server.Computers.GetByComputerID(cam.ComputerID)
                    If comp Is Nothing = False Then zcd.ComputerName = comp.ComputerName
                    bFound = True
                    cam = Nothing
                End If
            Else
                ' Non-IP members are looked up by ID in the shared list, which already carries the
                ' computer name.
                ac = mobjActiveCameras.Item(cs.CameraID)
                If ac Is Nothing = False Then
                    zcd.CameraName = ac.CameraName
                    zcd.PTZCamera = ac.PTZCamera
                    zcd.ComputerName = ac.ComputerName
                    zcd.InputNumberZeroBased = ac.InputNumOnVAU_ZeroBased
                    bFound = True
                    ac = Nothing
                End If
            End If
            If bFound = True Then al.Add(zcd)
            zcd = Nothing
        Next cs
        MyCamerasWithIP = CType(al, System.Collections.ArrayList)
        al = Nothing
        Exit Function

ErrorHandler:
        ' The error is re-raised with this class and procedure appended to the source, so the
        ' caller sees the path where it failed.
        Err.Raise(Err.Number, Err.Source & "->" & "dsCameraGroup" & "." & ProcName, Err.Description) 'pass back to parent application

    End Function

    ''' <summary>
    ''' Lists analog cameras first and IP cameras second, skipping any whose port name is already a
    ''' member key.
    ''' </summary>
    Public Function AllSystemCamerasNotInGroup() As Microsoft.VisualBasic.Collection

        Const ProcName As String = "AllSystemCamerasNotInGroup"
        On Error GoTo ErrorHandler

        '***to be used when creating zones***

		Dim col As New Microsoft.VisualBasic.Collection
        Dim cam As dsActiveCamera
        Dim ipcam As dsIPCamera
        Dim zcd As dsZoneCameraData
        Dim comp As dsComputer
        For Each cam In mobjActiveCameras
            If CameraPortNameInGroup(cam.CameraPortName) = False Then
                zcd = New dsZoneCameraData
                zcd.CameraID = cam.CameraID
                zcd.CameraName = cam.CameraName
                zcd.CameraPortName = cam.CameraPortName
                zcd.IsIPCamera = False
                zcd.PTZCamera = cam.PTZCamera
                zcd.ComputerName = cam.ComputerName
                zcd.InputNumberZeroBased = cam.InputNumOnVAU_ZeroBased
			    col.Add(zcd)
                zcd = Nothing
            End If
		Next cam

		' IP cameras are checked against the same port-name keys, so an IP camera whose port name
		' equals that of an analog member is also excluded.
		For Each ipcam In mobjActiveCameras.Server.IPCameras
            If CameraPortNameInGroup(ipcam.PortName) = False Then
                zcd = New dsZoneCameraData
                zcd.CameraID = ipcam.CameraID
                zcd.CameraName = ipcam.CameraName
                zcd.CameraPortName = ipcam.PortName
                zcd.IsIPCamera = True
                zcd.PTZCamera = ipcam.PTZCamera
                zcd.InputNumberZeroBased = ipcam.InputNumOnVAU_ZeroBased
                comp = mobjActiveCameras.Server.Computers.GetByComputerID(ipcam.ComputerID)
                If comp Is Nothing = False Then
                    zcd.ComputerName = comp.ComputerName
                End If
                col.Add(zcd)
                zcd = Nothing
            End If
		Next ipcam

        ipcam = Nothing
        cam = Nothing
        zcd = Nothing
        AllSystemCamerasNotInGroup = col
        col = Nothing
        Exit Function

ErrorHandler:
        ' Unlike MyCamerasWithIP, the procedure path is appended to the description and the source
        ' is left unchanged.
        Err.Raise(Err.Number, Err.Source, Err.Description & "->" & "dsCameraGroup" & "." & ProcName) 'pass back to parent application

	End Function

    ''' <summary>
    ''' Finds the member whose stored order equals OrderNumber; orders are 1-based and assigned by
    ''' AddCameraToGroup.
    ''' </summary>
    Friend Function CameraByOrder(ByVal OrderNumber As Short) As dsCameraSpecial
        Dim cc As dsCameraSpecial = Nothing
        Dim bExists As Boolean = False
        CameraByOrder = Nothing
        ' An order above the member count returns Nothing without scanning, so with 3 members,
        ' order 4 returns Nothing at once; 0 or a negative number scans and finds nothing.
        If OrderNumber <= mobjMyCameras.Count Then
            For Each cc In mobjMyCameras
                If cc.CameraOrder = OrderNumber Then
                    bExists = True
                    Exit For
                End If
            Next cc
            ' The flag separates a real match from the last item left in cc when the loop ends
            ' without one.
            If bExists = True Then
                CameraByOrder = cc
            Else
                CameraByOrder = Nothing
            End If
            cc = Nothing
        End If
    End Function

    Private Sub Class_Initialize_Renamed()
        mobjMyCameras = New Microsoft.VisualBasic.Collection
        mcolAudioChannels = New Microsoft.VisualBasic.Collection
        mbAudioChanged = False
    End Sub

    ''' <summary>
    ''' Both collections start empty and AudioChanged starts False; ActiveCameras is left unset
    ''' until assigned.
    ''' </summary>
    Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Drops the shared camera list and the member collection but keeps the audio channels; camera
    ''' methods called afterwards will raise errors or return False.
    ''' </summary>
    Friend Sub PrepareDestroy()
        If mobjActiveCameras Is Nothing = False Then mobjActiveCameras = Nothing
        If mobjMyCameras Is Nothing = False Then mobjMyCameras = Nothing
    End Sub

    ''' <summary>
    ''' Clears all three references, including the audio channels that PrepareDestroy keeps.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        mcolAudioChannels = Nothing
        If mobjActiveCameras Is Nothing = False Then mobjActiveCameras = Nothing
        If mobjMyCameras Is Nothing = False Then mobjMyCameras = Nothing
    End Sub
End Class
