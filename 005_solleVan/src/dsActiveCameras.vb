' Keeps a name-keyed collection of active camera objects loaded from the sp_GetActiveCameras
' stored procedure, and offers lookups by ID, name, video input device and computer.
' GetActiveCameras turns each result row into a camera through Add, then SetServer hands the
' shared server reference to every member. The Server, CameraInputs and VideoInputDeviceTypes
' setters push their shared objects into the cameras already held, while newly added cameras
' receive only CameraInputs. Server must be set before loading, because ConnectionInfoValid copies
' the login details from it. The filtered views return new instances that hold the same camera
' objects.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
<System.Runtime.InteropServices.ProgId("dsActiveCameras_NET.dsActiveCameras")> Public Class dsActiveCameras
    Implements System.Collections.IEnumerable
    'local variable to hold collection
    Private mobjMyConnection As clsMyConnection

    Private mobjCameraInputs As dsCameraInputs
    Private mobjMyServer As dsSystem

    ''' <summary>
    ''' Holds dsActiveCamera items. Items from AddByObject and from Add with a non-empty sKey are
    ''' keyed by name, so lookups by key and CameraIsInList by name only find keyed items.
    ''' </summary>
    Private mCol As Collection

    ''' <summary>
    ''' Counts the cameras whose video input device has a compression type with this ID. Under On
    ''' Error Resume Next, a failing device lookup leaves vid as Nothing, because it is reset after
    ''' every use, so that camera is skipped rather than counted twice. The result is 0 when the
    ''' collection is empty.
    ''' </summary>
    Friend Function NumCamerasForCompressionType(ByVal CompressionTypeId As Integer) As Short
        On Error Resume Next
        Dim Cam As dsActiveCamera
        Dim ct As dsCompressionType
        Dim vid As dsVideoInputDevice

        For Each Cam In mCol
            vid = mobjMyServer.VideoInputDevices.GetVIDByVID_ID(Cam.VideoInputDeviceID)
            If vid IsNot Nothing Then
                ct = vid.CompressionType
                If ct IsNot Nothing Then
                    If ct.CompressionTypeID = CompressionTypeId Then NumCamerasForCompressionType += 1
                    ct = Nothing
                End If
                vid = Nothing
            End If
        Next
        ct = Nothing
        vid = Nothing
        Cam = Nothing
    End Function

    ''' <summary>
    ''' Gives a linear count of the cameras whose CameraHasAnalogLicense is True, or 0 for an empty
    ''' collection.
    ''' </summary>
    Public ReadOnly Property CountOfLicenseAnalogCameras() As Short
        Get
            Dim mActiveCamera As dsActiveCamera
            Dim tmpCount As Short = 0
            For Each mActiveCamera In mCol
                If mActiveCamera.CameraHasAnalogLicense Then tmpCount = tmpCount + 1
            Next

            mActiveCamera = Nothing
            CountOfLicenseAnalogCameras = tmpCount
        End Get
    End Property

    ''' <summary>
    ''' ByID
    ''' </summary>
    ''' <returns>dsActiveCamera</returns>
    ''' <remarks>
    ''' <para>
    ''' ByID
    ''' </para>
    ''' </remarks>
    Default Public ReadOnly Property CameraByID(ByVal CameraID As Integer) As dsActiveCamera
        Get
            ' This is the default property, so cams(5) searches for CameraID 5 rather than the
            ' fifth item. Found is needed because a For Each that runs to the end without Exit For
            ' leaves mActiveCamera on the last element, which would otherwise be returned for a
            ' missing ID. The first match wins.
            Dim mActiveCamera As dsActiveCamera = Nothing
            Dim Found As Boolean
            Found = False

            For Each mActiveCamera In mCol
                If mActiveCamera.CameraID = CameraID Then
                    Found = True
                    Exit For
                End If
            Next mActiveCamera

            If Found Then
                CameraByID = mActiveCamera
            Else
                CameraByID = Nothing
            End If

            If Not mActiveCamera Is Nothing Then
                mActiveCamera = Nothing
            End If

        End Get
    End Property

    ''' <summary>
    ''' Setting Server also stamps it onto every camera currently held. Cameras added afterwards
    ''' only get it at the next SetServer, for example at the end of GetActiveCameras.
    ''' </summary>
    Public Property Server() As dsSystem
        Get
            Server = mobjMyServer
        End Get
        Set(ByVal value As dsSystem)
            mobjMyServer = value
            SetServer()
        End Set
    End Property

    ''' <summary>
    ''' The value is stored so that later Add calls can pass it to new cameras, and it is also
    ''' pushed into every existing camera.
    ''' </summary>
    Friend WriteOnly Property CameraInputs() As dsCameraInputs
        Set(ByVal Value As dsCameraInputs)
            Dim mActiveCamera As dsActiveCamera = Nothing

            mobjCameraInputs = Value

            If mCol.Count > 0 Then
                For Each mActiveCamera In mCol
                    mActiveCamera.CameraInputs = Value
                Next
            End If

            If Not mActiveCamera Is Nothing Then
                mActiveCamera = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing until CameraInputs has been set. Otherwise the lookup is delegated to that
    ''' collection's Item.
    ''' </summary>
    Public ReadOnly Property CameraDetail(ByVal InputID As String) As dsCameraInputTop
        Get
            CameraDetail = Nothing
            If Not mobjCameraInputs Is Nothing Then
                CameraDetail = mobjCameraInputs.Item(InputID)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds a new collection that shares server and inputs and holds the same camera objects
    ''' whose device ID matches. Server is set while the new collection is still empty, so the
    ''' cameras keep whatever server they already had. Items are keyed by CameraName through
    ''' AddByObject.
    ''' </summary>
    Friend ReadOnly Property ActiveCamerasForVID(ByVal VideoInputDeviceID As Short) As dsActiveCameras
        Get
            Dim mActiveCamera As dsActiveCamera = Nothing
            Dim mActiveCameras As New dsActiveCameras
            mActiveCameras.Server = mobjMyServer
            mActiveCameras.CameraInputs = mobjCameraInputs

            For Each mActiveCamera In mCol
                If mActiveCamera.VideoInputDeviceID = VideoInputDeviceID Then
                    mActiveCameras.AddByObject(mActiveCamera)
                End If
            Next mActiveCamera
            ActiveCamerasForVID = mActiveCameras

            If Not mActiveCamera Is Nothing Then
                mActiveCamera = Nothing
            End If

            If Not mActiveCameras Is Nothing Then
                mActiveCameras = Nothing
            End If

        End Get
    End Property

    ''' <summary>
    ''' Like ActiveCamerasForVID, but it also copies the trusted-connection flag. It re-stamps
    ''' inputs, server and device types onto each matching camera, and because the objects are
    ''' shared, that change is visible through this collection too. Matching is an exact string
    ''' comparison on ComputerName.
    ''' </summary>
    Friend ReadOnly Property ActiveCamerasForComputer(ByVal ComputerName As String) As dsActiveCameras
        Get
            Dim mActiveCamera As dsActiveCamera
            Dim mActiveCameras As New dsActiveCameras
            mActiveCameras.SetConnectionTrusted(mobjMyConnection.UseTrustedConnection)
            mActiveCameras.Server = mobjMyServer
            mActiveCameras.CameraInputs = mobjCameraInputs

            If mCol.Count > 0 Then
                For Each mActiveCamera In mCol
                    If mActiveCamera.ComputerName = ComputerName Then
                        mActiveCamera.CameraInputs = mobjCameraInputs
                        mActiveCamera.Server = mobjMyServer
                        mActiveCamera.VideoInputDeviceTypes = mobjMyServer.VideoInputDeviceTypes
                        mActiveCameras.AddByObject(mActiveCamera)
                    End If
                Next mActiveCamera
            End If
            ActiveCamerasForComputer = mActiveCameras

            If Not mActiveCameras Is Nothing Then
                mActiveCameras = Nothing
            End If

        End Get
    End Property

    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            ConnectionInfo = mobjMyConnection
        End Get
    End Property

    ''' <summary>
    ''' Uses the same Found pattern as CameraByID. Cameras loaded by GetActiveCameras have
    ''' CameraName set to the row's display text, so that text is what has to match here.
    ''' </summary>
    Public ReadOnly Property CameraByCameraName(ByVal CameraName As String) As dsActiveCamera
        Get
            Dim mActiveCamera As dsActiveCamera = Nothing
            Dim Found As Boolean
            Found = False

            For Each mActiveCamera In mCol
                If mActiveCamera.CameraName = CameraName Then
                    Found = True
                    Exit For
                End If
            Next mActiveCamera

            If Found Then
                CameraByCameraName = mActiveCamera
            Else
                CameraByCameraName = Nothing
            End If

            If Not mActiveCamera Is Nothing Then
                mActiveCamera = Nothing
            End If

        End Get
    End Property


    ''' <summary>
    ''' Takes either a 1-based position or a key string, as Collection.Item does. A missing key or
    ''' an out-of-range index raises an error instead of returning Nothing.
    ''' </summary>
    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsActiveCamera
        Get
            Dim mActiveCamera As dsActiveCamera
            mActiveCamera = mCol.Item(vntIndexKey)
            Item = mActiveCamera
        End Get
    End Property
    'used when retrieving the number of elements in the 
    'collection. Syntax: Debug.Print x.Count
    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count()
        End Get
    End Property
    'this property allows you to enumerate
    'this collection with the For...Each syntax
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function

    ''' <summary>
    ''' Gives every current camera the shared server reference. It does nothing when the collection
    ''' is empty.
    ''' </summary>
    Private Sub SetServer()
        Dim mActiveCamera As dsActiveCamera = Nothing
        If mCol.Count > 0 Then
            For Each mActiveCamera In mCol
                mActiveCamera.Server = mobjMyServer
            Next
        End If
        If Not mActiveCamera Is Nothing Then
            mActiveCamera = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Keys the item by the camera's current CameraName. A name already in use makes Collection.Add
    ''' raise an error.
    ''' </summary>
    Friend Sub AddByObject(ByRef ACamera As dsActiveCamera)
        mCol.Add(ACamera, ACamera.CameraName, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Returns the first camera on that device, or Nothing. Found prevents the last enumerated item
    ''' from being returned when nothing matches.
    ''' </summary>
    Private Function GetCamOnVID(ByVal VIDId As Short) As dsActiveCamera
        Dim mActiveCamera As dsActiveCamera = Nothing
        Dim Found As Boolean
        Found = False

        For Each mActiveCamera In mCol
            If mActiveCamera.VideoInputDeviceID = VIDId Then
                Found = True
                Exit For
            End If
        Next mActiveCamera

        If Found Then
            GetCamOnVID = mActiveCamera
        Else
            GetCamOnVID = Nothing
        End If
    End Function

    ''' <summary>
    ''' Removal is done one camera per search rather than inside a For Each, so the collection is
    ''' never changed while it is being enumerated. The search restarts until GetCamOnVID finds
    ''' nothing. Removal uses CameraName as the key, which matches how GetActiveCameras keys its
    ''' items.
    ''' </summary>
    Friend Sub RefreshActiveforVID(ByVal VIDId As Short)
        'Remove all cameras for the VIDId
        Dim RemoveCamera As Boolean = True
        Dim mCamera As dsActiveCamera
        While RemoveCamera = True
            mCamera = GetCamOnVID(VIDId)
            If mCamera Is Nothing Then
                RemoveCamera = False
            Else
                Remove((mCamera.CameraName))
                mCamera = Nothing
            End If
        End While

        ' A non-zero VIDId means the reload adds to the remaining cameras instead of rebuilding
        ' the whole collection.
        GetActiveCameras(VIDId)
    End Sub

    ''' <summary>
    ''' ForVID = 0 replaces the whole collection, while any other value keeps the current items and
    ''' adds the rows returned for that device ID. Every camera from one load shares the same
    ''' ActiveDate, taken once before the query.
    ''' </summary>
    Friend Sub GetActiveCameras(Optional ByVal ForVID As Short = 0)
        Dim sCamera As String
        Dim sCameraPort As String
        Dim dLastRegister As Date
        Dim sComputer As String
        Dim iCameraID As Integer
        Dim sDescription As String
        Dim mbPTZCamera As Boolean
        Dim iCamId As Integer
        Dim rs As DataSet
        Dim mCmd As SqlClient.SqlCommand
        Dim mvarVer2 As Boolean
        iCamId = 0

        ' The collection is cleared before the connection check, so a full reload with invalid
        ' connection info leaves it empty.
        If ForVID = 0 Then mCol = New Collection
        If ConnectionInfoValid() Then
            mCmd = mobjMyConnection.CreateSqlCommand
            Try
                With mCmd
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "sp_GetActiveCameras"

                    .Parameters.Add("@VideoInputDeviceId", SqlDbType.Int).Value = ForVID

                    dLastRegister = VB.Now

                    rs = mobjMyConnection.GetDataSet(mCmd, False)
                    Try
                        If rs.Tables.Count > 0 Then

                            'check on V 2 functionality or not, like Bit ocx
                            mvarVer2 = (mobjMyServer.DatabaseInfo.DatabaseVersionCheck("2.0.0") = True)

                            For Each row As DataRow In rs.Tables(0).Rows
                                If IsDBNull(row("CameraName")) Then
                                    sCamera = Trim("")
                                Else
                                    sCamera = Trim(row("CameraName").ToString)
                                End If
                                ' Rows whose trimmed camera name is blank are skipped entirely.
                                If sCamera = "" Then
                                Else
                                    If IsDBNull(row("DisplayText")) Then
                                        sCameraPort = VB.Trim(sCamera)
                                    Else
                                        sCameraPort = Trim(row("DisplayText").ToString)
                                    End If
                                    If IsDBNull(row("ComputerName")) Then
                                        sComputer = Trim("")
                                    Else
                                        sComputer = Trim(row("ComputerName").ToString)
                                    End If
                                    If IsDBNull(row("Description")) Then
                                        sDescription = Trim("")
                                    Else
                                        sDescription = Trim(row("Description").ToString)
                                    End If
                                    iCamId = Convert.ToInt32(row("CameraID"))
                                    If mvarVer2 Then
                                        mbPTZCamera = Convert.ToBoolean(row("PTZCamera"))
                                    Else
                                        mbPTZCamera = False
                                    End If
                                    iCameraID = Convert.ToInt32(row("CameraID"))

                                    ' The display text goes into both CameraName and the key, and
                                    ' the raw name goes into CameraPortName. For example,
                                    ' CameraName " Cam1 " with DisplayText "Lobby" gives a camera
                                    ' named "Lobby" with port "Cam1" under key "Lobby". With
                                    ' DisplayText null, both are "Cam1". Two rows with the same
                                    ' display text make Collection.Add raise an error, which stops
                                    ' the load.
                                    Add(sCameraPort, sCamera, dLastRegister, sComputer, iCameraID, sDescription, mbPTZCamera, sCameraPort)
                                End If
                            Next
                        End If

                        ' New cameras get no server from Add, so it is pushed here once all rows
                        ' are loaded. This step is skipped if a row raises an error.
                        SetServer()
                    Finally
                        If rs IsNot Nothing Then DirectCast(rs, IDisposable).Dispose()
                    End Try
                End With
            Finally
                If mCmd IsNot Nothing Then DirectCast(mCmd, IDisposable).Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Only cameras held now are updated. Cameras added later need this called again.
    ''' </summary>
    Friend Sub SetVideoInputDeviceType(ByRef obj As dsVideoInputDeviceTypes)
        Dim mActiveCamera As dsActiveCamera = Nothing
        If mCol.Count > 0 Then
            For Each mActiveCamera In mCol
                mActiveCamera.VideoInputDeviceTypes = obj
            Next
        End If
        If Not mActiveCamera Is Nothing Then
            mActiveCamera = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Copies user, password and address from the server object before every check, so Server must
    ''' already be set. The result is the connection object's own verdict, and it is False only when
    ''' no connection exists.
    ''' </summary>
    Private Function ConnectionInfoValid() As Boolean
        If mobjMyConnection Is Nothing Then
            ConnectionInfoValid = False
            Exit Function
        End If

        With mobjMyConnection
            .UserName = mobjMyServer.UserId
            .Password = mobjMyServer.Password
            .ServerIP = mobjMyServer.TCPIPAddress
        End With

        ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid
    End Function

    ''' <summary>
    ''' The camera is re-added under its current CameraName, so that property must already hold
    ''' NewName. Otherwise it goes back under the old key. The camera also moves to the end of the
    ''' collection's order.
    ''' </summary>
    Friend Sub ChangeCameraName(ByVal OldName As String, ByVal NewName As String)
        'replacement for the remove / add procedure

        'check that the NewName and the OldName are different
        If OldName = NewName Then Exit Sub

        Dim mCamera As dsActiveCamera

        If CameraIsInList(OldName) Then
            mCamera = mCol.Item(OldName)
            Remove(OldName)
            AddByObject(mCamera)
            mCamera = Nothing
        End If
    End Sub

    ''' <summary>
    ''' A new camera gets only CameraInputs. Server and device types come later from SetServer and
    ''' SetVideoInputDeviceType. An empty sKey adds the item without a key, so it cannot be found by
    ''' key or removed by name.
    ''' </summary>
    Friend Sub Add(ByVal CameraName As String, ByVal CameraPortName As String, ByVal ActiveDate As Date, ByVal ComputerName As String, ByVal CameraID As Integer, ByVal Description As String, ByVal PTZCamera As Boolean, Optional ByVal sKey As String = "")
        'create a new object
        Dim objNewMember As dsActiveCamera
        objNewMember = New dsActiveCamera
        'set the properties passed into the method
        With objNewMember
            .CameraInputs = mobjCameraInputs
            .CameraName = CameraName
            .Description = Description
            .CameraPortName = CameraPortName
            .ActiveDate = ActiveDate
            .ComputerName = ComputerName
            .CameraID = CameraID
            .PTZCamera = PTZCamera
        End With
        If Len(sKey) = 0 Then
            mCol.Add(objNewMember)
        Else
            mCol.Add(objNewMember, VB.Trim(sKey))
        End If

        objNewMember = Nothing
    End Sub
    ''' <summary>
    ''' When CameraID is positive, the result depends on a scan by ID only and CameraName is
    ''' ignored. Otherwise a key lookup is attempted: a missing key jumps to L0 with Err set, so the
    ''' function returns False. On success, Err.Number stays 0 because the On Error statement
    ''' cleared it.
    ''' </summary>
    Public Function CameraIsInList(ByVal CameraName As String, Optional ByVal CameraID As Integer = 0) As Boolean
        Dim mActiveCamera As dsActiveCamera
        If CameraID > 0 Then
            mActiveCamera = Me.CameraByID(CameraID)
            If mActiveCamera Is Nothing Then
                Return False
            Else
                Return True
            End If
        End If
        On Error GoTo L0
        mActiveCamera = mCol.Item(CameraName)
L0:
        mActiveCamera = Nothing
        Return Err.Number = 0
    End Function


    ''' <summary>
    ''' Accepts a key or a 1-based position. A missing one raises an error from Collection.Remove.
    ''' </summary>
    Friend Sub Remove(ByRef vntIndexKey As Object)
        'used when removing an element from the collection
        'vntIndexKey contains either the Index or Key, which is why
        'it is declared as a Variant
        'Syntax: x.Remove(xyz)

        mCol.Remove(vntIndexKey)
    End Sub
    ''' <summary>
    ''' Starting with an empty collection and a fresh connection lets Count, lookups and
    ''' ConnectionInfoValid work before any load.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        'creates the collection when this class is created
        mCol = New Collection
        mobjMyConnection = New clsMyConnection

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub

    ''' <summary>
    ''' Each camera is asked to release its own references before this object drops its own. mCol is
    ''' left as Nothing afterwards, so any later member that touches the collection fails.
    ''' </summary>
    Friend Sub PrepareDestroy()
        Dim curCam As dsActiveCamera
        If (Not mCol Is Nothing) Then
            For Each curCam In mCol
                curCam.PrepareDestroy()
            Next
        End If
        curCam = Nothing

        mCol = Nothing
        If Not mobjMyServer Is Nothing Then mobjMyServer = Nothing
        If Not mobjCameraInputs Is Nothing Then mobjCameraInputs = Nothing
        If Not mobjMyConnection Is Nothing Then mobjMyConnection = Nothing
    End Sub
    Private Sub Class_Terminate_Renamed()
        mCol = Nothing
        If Not mobjMyServer Is Nothing Then mobjMyServer = Nothing
        If Not mobjCameraInputs Is Nothing Then mobjCameraInputs = Nothing
        If Not mobjMyConnection Is Nothing Then mobjMyConnection = Nothing
    End Sub

End Class
