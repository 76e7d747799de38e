' Keeps an in-memory, keyed set of archive device objects that is loaded from and written back to
' a database through stored procedures. GetData fills the collection from up to three queries. The
' Save, Add, Delete, maintenance and reservation methods call a procedure and change local objects
' around that call. Each member is keyed by its ArchiveDeviceId as text, and ReSort rebuilds the
' collection so that enumeration and numeric indexing follow DriveId order. Every database call
' passes through ConnectionInfoValid, which copies credentials from the dsSystem given to
' System_Renamed, so that property must be set before any database work.
Option Strict Off
Option Explicit On

Imports ADODB

''' <summary>
''' Exposed to COM under this ProgId and usable with For Each through GetEnumerator.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsArchiveDevices_NET.dsArchiveDevices")> Public Class dsArchiveDevices
	Implements System.Collections.IEnumerable
	
	
	'local variable to hold the connection information
    'local variable to hold collection
	Private mCol As Collection
    ''' <summary>
    ''' Created in the constructor and set to Nothing by PrepareDestroy.
    ''' </summary>
    Private mobjMyConnection As clsMyConnection
    ''' <summary>
    ''' Nothing until System_Renamed is assigned.
    ''' </summary>
    Private mobjMySystem As dsSystem

    ''' <summary>
    ''' Rebuilds mCol in DriveId order by copying every member into a disconnected recordset,
    ''' sorting it and re-adding each row through Add. For example, devices with DriveIds 3, 1, 2
    ''' come back ordered 1, 2, 3, while the string keys stay the ArchiveDeviceId. The members are
    ''' new objects afterwards, so references a caller held earlier are no longer in the collection.
    ''' </summary>
    Private Sub ReSort()
        Dim objArchiveDevice As dsArchiveDevice
        Dim rs As Recordset
        On Error GoTo ErrHandler
        If mCol.Count > 0 Then
            rs = New Recordset
            With rs
                ' Sort on an ADO recordset needs a client-side cursor; this recordset has no
                ' connection and exists only for sorting.
                .CursorLocation = CursorLocationEnum.adUseClient
                .LockType = LockTypeEnum.adLockOptimistic
                .Fields.Append("ArchiveDeviceId", DataTypeEnum.adBigInt)
                .Fields.Append("Active", DataTypeEnum.adBoolean)
                .Fields.Append("ArchiveDeviceName", DataTypeEnum.adVarChar, 100)
                .Fields.Append("DriveId", DataTypeEnum.adBigInt)
                .Fields.Append("MaintMode", DataTypeEnum.adBoolean)
                .Fields.Append("ReservedForRestore", DataTypeEnum.adBoolean)

                .Open()
                For Each objArchiveDevice In mCol
                    .AddNew()
                    .Fields("ArchiveDeviceId").Value = objArchiveDevice.ArchiveDeviceId
                    .Fields("Active").Value = objArchiveDevice.Active
                    .Fields("ArchiveDeviceName").Value = objArchiveDevice.ArchiveDeviceName
                    .Fields("DriveId").Value = objArchiveDevice.DriveID
                    .Fields("MaintMode").Value = objArchiveDevice.MaintenanceMode
                    .Fields("ReservedForRestore").Value = objArchiveDevice.ReservedForRestore
                    .Update()
                Next
                ' The sort applies to the whole set, so the MoveFirst loop below reads rows in
                ' ascending DriveId.
                .Sort = "DriveId"

                If Not objArchiveDevice Is Nothing Then
                    objArchiveDevice = Nothing
                End If
                ' The old collection is dropped only after every row has been copied, so an error
                ' in the copy loop leaves mCol as it was.
                mCol = New Collection()

                .MoveFirst()
                Do While Not .EOF
                    ' DriveId is narrowed with CShort to match Add's parameter, and Add calls
                    ' MakeCopy on each rebuilt member.
                    Add(CInt(.Fields("ArchiveDeviceId").Value), CStr(.Fields("ArchiveDeviceName").Value), CBool(.Fields("Active").Value), CShort(.Fields("DriveId").Value), CBool(.Fields("ReservedForRestore").Value))
                    ' Add has no maintenance argument, so the flag is restored separately by
                    ' looking up the new member by its id key.
                    mCol.Item(CStr(CInt(.Fields("ArchiveDeviceId").Value))).MaintenanceMode = CBool(.Fields("MaintMode").Value)
                    .MoveNext()
                Loop
            End With
        End If
        GoTo CleanUp
ErrHandler:
        If Not rs Is Nothing Then rs.Close()
        ' Re-raises with a routine name appended to Source so callers can see where the failure
        ' happened.
        Err.Raise(Err.Number, Err.Source & "->SortMe", Err.Description)
        Resume CleanUp

CleanUp:
        If Not objArchiveDevice Is Nothing Then
            objArchiveDevice = Nothing
        End If
        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If
    End Sub
    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub
    ''' <summary>
    ''' Turns maintenance mode off for the first device found with it on by calling
    ''' SetMaintenanceMode with False, which also clears the flag on every other member. Returns
    ''' True without a database call when no device is in maintenance mode, and False when the
    ''' "1.4.1" version check fails.
    ''' </summary>
    Public Function SetMaintenanceModeOff() As Boolean

        Dim objArchiveDevice As dsArchiveDevice
        Dim iArchiveDeviceId As Integer

        On Error GoTo ErrHandler

        SetMaintenanceModeOff = False

        With mobjMySystem.DatabaseInfo
            If .DatabaseVersionCheck("1.4.1") Then
                ' -1 means no device was found; the test below treats any id above -1 as found.
                iArchiveDeviceId = -1

                For Each objArchiveDevice In mCol
                    If objArchiveDevice.MaintenanceMode Then
                        iArchiveDeviceId = objArchiveDevice.ArchiveDeviceId
                        Exit For
                    End If
                Next
                If iArchiveDeviceId > -1 Then
                    SetMaintenanceModeOff = SetMaintenanceMode(iArchiveDeviceId, False)
                Else
                    SetMaintenanceModeOff = True
                End If
            End If
        End With
        GoTo CleanUp
ErrHandler:
        Err.Raise(Err.Number, Err.Source & " SetMaintenanceModeOff", Err.Description)
        Resume CleanUp

CleanUp:
        If Not objArchiveDevice Is Nothing Then
            objArchiveDevice = Nothing
        End If
    End Function
    ''' <summary>
    ''' Sets the maintenance flag on one device, clears it on all the others, then calls
    ''' sp_ArchiveDeviceMaintenanceMode with that device's drive, or with -1 to turn maintenance
    ''' off. The local flags change before the procedure runs, and True is returned only when the
    ''' call reports success. The result is False, with nothing changed, when the version check
    ''' fails or the id is unknown.
    ''' </summary>
    Public Function SetMaintenanceMode(ByVal ArchiveDeviceId As Integer, ByVal MaintenanceMode As Boolean) As Boolean
        On Error GoTo ErrHandler

        Dim IDrive As Short
        Dim objArchiveDevice As dsArchiveDevice
        Dim sSQL As String

        SetMaintenanceMode = False

        With mobjMySystem.DatabaseInfo
            If .DatabaseVersionCheck("1.4.1") Then

                If ArchiveDeviceExists(ArchiveDeviceId) Then
                    For Each objArchiveDevice In mCol
                        If objArchiveDevice.ArchiveDeviceId = ArchiveDeviceId Then
                            objArchiveDevice.MaintenanceMode = MaintenanceMode
                            ' With MaintenanceMode True, for example device 7 on DriveID 2, the
                            ' procedure receives '2'; with False it receives '-1' whichever device
                            ' is named.
                            If MaintenanceMode Then
                                IDrive = objArchiveDevice.DriveID
                            Else
                                IDrive = -1
                            End If
                        Else
                            ' Every other device is switched off locally, so at most one member
                            ' keeps the flag after this loop.
                            objArchiveDevice.MaintenanceMode = False
                        End If
                    Next

                    If ConnectionInfoValid Then
                        ' The drive number is sent quoted, as a string literal.
                        sSQL = "sp_ArchiveDeviceMaintenanceMode " & "'" & IDrive & "'"
                        If mobjMyConnection.ExecSQLFull(sSQL) Then
                            SetMaintenanceMode = True
                        End If
                    End If
                End If
            End If
        End With

        GoTo CleanUp
ErrHandler:
        SetMaintenanceMode = False
        Err.Raise(Err.Number, Err.Source & " SetMaintenanceMode", Err.Description)
        Resume CleanUp

CleanUp:

    End Function
    ''' <summary>
    ''' Reports whether any member has maintenance mode set and stops at the first one found; an
    ''' empty collection gives False, and the database is not queried.
    ''' </summary>
    Public Function MaintenanceModeOn() As Boolean

        Dim blnMaint As Boolean
        Dim objArchiveDevice As dsArchiveDevice

        blnMaint = False

        For Each objArchiveDevice In mCol
            If objArchiveDevice.MaintenanceMode Then
                blnMaint = True
                Exit For
            End If
        Next
        If Not objArchiveDevice Is Nothing Then
            objArchiveDevice = Nothing
        End If
        MaintenanceModeOn = blnMaint

    End Function
	''' <summary>
	''' Returns False only when another member shares the given device's DriveID. An unknown id
	''' returns True, so callers check existence separately, as SaveArchiveDevice does.
	''' </summary>
	Public Function UniqueDriveId(ByVal ArchiveDeviceId As Integer) As Boolean
        Dim objArchiveDevice As dsArchiveDevice
        Dim objArchiveDevice2 As dsArchiveDevice

        UniqueDriveId = True

        If ArchiveDeviceExists(ArchiveDeviceId) Then
            objArchiveDevice2 = mCol.Item(CStr(ArchiveDeviceId))

            For Each objArchiveDevice In mCol
                ' The id comparison leaves out the device itself, which always matches its own
                ' DriveID.
                If objArchiveDevice.DriveID = objArchiveDevice2.DriveID And objArchiveDevice.ArchiveDeviceId <> ArchiveDeviceId Then
                    UniqueDriveId = False
                    Exit For
                End If
            Next

        End If

        If Not objArchiveDevice Is Nothing Then
            objArchiveDevice = Nothing
        End If
        If Not objArchiveDevice2 Is Nothing Then
            objArchiveDevice2 = Nothing
        End If
    End Function
    ''' <summary>
    ''' Writes one device's edited properties to the database. The id must exist and its DriveID
    ''' must not be shared, or it returns False with no call. Any change to the restore reservation
    ''' is sent first, and a failure there raises before the update runs.
    ''' </summary>
    Public Function SaveArchiveDevice(ByVal ArchiveDeviceId As Integer) As Boolean
        Dim objArchiveDevice As dsArchiveDevice

        On Error GoTo ErrHandler
        Dim sSQL As String

        SaveArchiveDevice = False

        If ArchiveDeviceExists(ArchiveDeviceId) Then
            If UniqueDriveId(ArchiveDeviceId) Then
                objArchiveDevice = mCol.Item(CStr(ArchiveDeviceId))

                ' The reservation is handled before the update so that reserving this device also
                ' clears the flag on the others.
                If objArchiveDevice.ReservedForRestoreChanged Then
                    SetReservedForRestore(ArchiveDeviceId, objArchiveDevice.ReservedForRestore)
                End If

                If ConnectionInfoValid Then
                    With objArchiveDevice
                        sSQL = "sp_UpdateArchiveDevice " & .ArchiveDeviceId & ", "
                        sSQL = sSQL & "'" & FixQuotes(.ArchiveDeviceName) & "', "
                        sSQL = sSQL & "'" & .DriveID & "', "
                        ' CInt(True) is -1 in VB, so Abs gives 1 for active and 0 for inactive.
                        ' For example, id 5, name Tape, drive 3 and active give:
                        ' sp_UpdateArchiveDevice 5, 'Tape', '3', 1.
                        sSQL = sSQL & Math.Abs(CInt(.Active))
                        If mobjMyConnection.ExecSQLFull(sSQL) Then
                            ' MakeCopy runs only after the database accepted the update; ReSort
                            ' follows because the DriveID may have changed the device's place in
                            ' the order.
                            .MakeCopy()
                            SaveArchiveDevice = True
                            ReSort()
                        End If
                    End With
                End If
            End If
        End If

        GoTo CleanUp
ErrHandler:
        Err.Raise(Err.Number, Err.Source & " SaveArchiveDevice", Err.Description)
        Resume CleanUp

CleanUp:
        If Not objArchiveDevice Is Nothing Then
            objArchiveDevice = Nothing
        End If
    End Function

    ''' <summary>
    ''' Deletes on the server first and removes the local member only when the procedure reports
    ''' success; returns False for an unknown id or an invalid connection.
    ''' </summary>
    Public Function DeleteArchiveDevice(ByVal ArchiveDeviceId As Integer) As Boolean

        On Error GoTo ErrHandler
        Dim sSQL As String

        DeleteArchiveDevice = False

        If ArchiveDeviceExists(ArchiveDeviceId) Then
            If ConnectionInfoValid Then
                sSQL = "sp_DeleteArchiveDevice " & ArchiveDeviceId
                If mobjMyConnection.ExecSQLFull(sSQL) Then
                    Remove(CStr(ArchiveDeviceId))
                    DeleteArchiveDevice = True
                End If
            End If
        End If

        GoTo CleanUp
ErrHandler:
        Err.Raise(Err.Number, Err.Source & " DeleteArchiveDevice", Err.Description)
        Resume CleanUp

CleanUp:
    End Function
    ''' <summary>
    ''' Relies on Collection.Item raising an error for a missing key, which the handler turns into
    ''' False.
    ''' </summary>
    Private Function ArchiveDeviceExists(ByVal ArchiveDeviceId As Integer) As Boolean
        'is there a collection object with that key?
        Dim objCollection As dsArchiveDevice

        On Error GoTo NotFound

        objCollection = mCol.Item(CStr(ArchiveDeviceId))
        objCollection = Nothing

        ArchiveDeviceExists = True
        Exit Function

NotFound:
        ArchiveDeviceExists = False
    End Function
    ''' <summary>
    ''' Sends the restore reservation for one device to the database. Reserving clears the flag on
    ''' every other member, calls MakeCopy on each of them, then sends this device's DriveID.
    ''' Unreserving sends '-1' only when the device's own flag is already False, so a call with
    ''' False for a device still flagged sends nothing. A failed procedure call raises with the
    ''' connection's error details.
    ''' </summary>
    Private Sub SetReservedForRestore(ByVal ArchiveId As Integer, ByVal ReservedForRestore As Boolean)
        Dim sSQL As String
        Dim objArchiveDevice As dsArchiveDevice
        On Error GoTo ErrHandler

        sSQL = ""
        If ReservedForRestore Then
            ' first switch off any other archive devices
            For Each objArchiveDevice In mCol
                If objArchiveDevice.ReservedForRestore And objArchiveDevice.ArchiveDeviceId <> ArchiveId Then
                    objArchiveDevice.ReservedForRestore = False
                    objArchiveDevice.MakeCopy()
                End If
            Next

	        ' mCol.Item raises if ArchiveId is not a key; both callers either check
	        ' ArchiveDeviceExists or have just added the member.
	        objArchiveDevice = mCol.Item(CStr(ArchiveId))
            sSQL = "sp_ArchiveDeviceReservedForRestore " & "'" & objArchiveDevice.DriveID & "'"

        Else
            objArchiveDevice = mCol.Item(CStr(ArchiveId))
            If Not objArchiveDevice.ReservedForRestore Then
                sSQL = "sp_ArchiveDeviceReservedForRestore " & "'-1'"
            End If
        End If

        If sSQL <> "" Then
            If ConnectionInfoValid Then
                If Not mobjMyConnection.ExecSQLFull(sSQL) Then
                    ' A raise inside the protected region jumps to ErrHandler, which appends the
                    ' routine name again before passing the error on.
                    Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource & ": SetReservedForRestore", mobjMyConnection.ErrorDescription)
                End If
            End If
        End If
        GoTo CleanUp
ErrHandler:
        Err.Raise(Err.Number, Err.Source & " SetReservedForRestore", Err.Description)
        Resume CleanUp

CleanUp:
        If Not objArchiveDevice Is Nothing Then
            objArchiveDevice = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Creates a device on the server and returns its new id. It returns 0 when the DriveID is
    ''' already used, the connection is invalid or no positive id comes back. The name sent to the
    ''' procedure is trimmed, while Add stores the DeviceName as passed.
    ''' </summary>
    Public Function AddArchiveDevice(ByVal DriveID As Short, ByVal DeviceName As String, ByVal Active As Boolean, ByVal ReservedForRestore As Boolean) As Integer

        Dim sSQL As String
        Dim rs As Recordset
        On Error GoTo ErrHandler
        Dim iArchiveDeviceId As Integer

        If Not DriveIdExists(DriveID) Then
            sSQL = "sp_AddArchiveDevice '" & Trim(FixQuotes(DeviceName)) & "', '" & DriveID & "', " & Math.Abs(CInt(Active))
            If ConnectionInfoValid Then
                rs = mobjMyConnection.GetRecordsetFromSQL(sSQL)
                If Not rs Is Nothing Then
                    With rs
                        Do While Not .EOF
                            ' Each row overwrites the id, so the last row returned decides it; a
                            ' null id gives 0, and then nothing is added locally.
                            If IsDBNull(.Fields("ArchiveDeviceId").Value) Then
                                iArchiveDeviceId = 0
                            Else
                                iArchiveDeviceId = .Fields("ArchiveDeviceId").Value
                            End If
                            .MoveNext()
                        Loop
                    End With
                    If iArchiveDeviceId > 0 Then
                        ' The member is added before the reservation call because
                        ' SetReservedForRestore looks it up by key.
                        Add(iArchiveDeviceId, DeviceName, Active, DriveID, ReservedForRestore)
                        If ReservedForRestore Then
                            SetReservedForRestore(iArchiveDeviceId, True)
                        End If
                    End If
                End If
                ' ReSort runs whenever the connection was valid, even when no member was added.
                ReSort()
            End If
        End If

        GoTo CleanUp
ErrHandler:
        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If
        Err.Raise(Err.Number, Err.Source & " AddArchiveDevice", Err.Description)
        Resume CleanUp

CleanUp:
        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If
        ' Assigned in CleanUp so the normal path returns the id found above; it stays 0 if no
        ' branch set it.
        AddArchiveDevice = iArchiveDeviceId

    End Function
    Public Function DriveIdExists(ByVal DriveID As Short) As Boolean

        Dim objArchiveDevice As dsArchiveDevice
        objArchiveDevice = GetByDriveId(DriveID)
        If objArchiveDevice Is Nothing Then
            DriveIdExists = False
        Else
            DriveIdExists = True
            objArchiveDevice = Nothing
        End If

    End Function
    ''' <summary>
    ''' Returns Nothing instead of raising for an unknown id; the key is passed as text, so it is
    ''' never read as a position.
    ''' </summary>
    Public Function GetByArchiveId(ByVal ArchiveDeviceId As Integer) As Object
        On Error GoTo ErrHandler

        GetByArchiveId = mCol.Item(CStr(ArchiveDeviceId))
        Exit Function
ErrHandler:
        GetByArchiveId = Nothing

    End Function
    ''' <summary>
    ''' Scans in collection order and returns the first member with the DriveID, or Nothing. When
    ''' the loop runs to the end, the loop variable still holds the last member checked, so bFound
    ''' is what tells a match apart.
    ''' </summary>
    Public Function GetByDriveId(ByVal DriveID As Short) As dsArchiveDevice

        Dim objArchiveDevice As dsArchiveDevice
        Dim bFound As Boolean = False

        For Each objArchiveDevice In mCol
            If objArchiveDevice.DriveID = DriveID Then
                bFound = True
                Exit For
            End If
        Next

        If bFound Then
            GetByDriveId = objArchiveDevice
        Else
            GetByDriveId = Nothing
        End If
        objArchiveDevice = Nothing

    End Function
    ''' <summary>
    ''' Loads devices with sp_GetArchiveDevices, then marks reserved devices from
    ''' sp_GetArchiveDeviceReservedForRestore. When the "1.4.1" version check passes, it also marks
    ''' maintenance devices from sp_GetArchiveDeviceMaintenanceMode. Rows are added without clearing
    ''' mCol first, so an id already present makes Collection.Add raise; an invalid connection means
    ''' nothing is loaded.
    ''' </summary>
    Friend Sub GetData()
        Dim rs As Recordset
        Dim IDrive As Short
        Dim strDrive As String
        Dim iArchiveDeviceId As Integer
        Dim strArchiveDeviceName As String
        Dim bActive As Boolean
        Dim objArchiveDevice As dsArchiveDevice

        On Error GoTo ErrHandler

        If ConnectionInfoValid Then

            rs = mobjMyConnection.GetRecordsetFromSQL("sp_GetArchiveDevices")
            If Not rs Is Nothing Then
                With rs
                    Do While Not .EOF
                        ' A null Drive becomes drive 0 and non-numeric text becomes -1. For
                        ' example, "4" gives 4 and "E:" gives -1, while a number outside the Short
                        ' range raises an overflow that ErrHandler passes on.
                        If IsDBNull(.Fields("Drive").Value) Then
                            strDrive = 0
                        Else
                            strDrive = .Fields("Drive").Value
                        End If

                        If IsNumeric(strDrive) Then
                            IDrive = CShort(strDrive)
                        Else
                            IDrive = -1
                        End If

                        If IsDBNull(.Fields("ArchiveDeviceId").Value) Then
                            iArchiveDeviceId = 0
                        Else
                            iArchiveDeviceId = .Fields("ArchiveDeviceId").Value
                        End If
                        If IsDBNull(.Fields("ArchiveDeviceName").Value) Then
                            strArchiveDeviceName = ""
                        Else
                            strArchiveDeviceName = .Fields("ArchiveDeviceName").Value
                        End If
                        If IsDBNull(.Fields("Enabled").Value) Then
                            bActive = False
                        Else
                            bActive = .Fields("Enabled").Value
                        End If
                        ' Rows with a null or non-positive id are skipped.
                        If iArchiveDeviceId > 0 Then
                            Add(iArchiveDeviceId, strArchiveDeviceName, bActive, IDrive, False)
                        End If
                        .MoveNext()
                    Loop
                End With
                rs.Close()
                rs = Nothing
            End If
            rs = mobjMyConnection.GetRecordsetFromSQL("sp_GetArchiveDeviceReservedForRestore")
            If Not rs Is Nothing Then
                With rs
                    Do While Not .EOF
                        ' Ids not loaded by the first query are ignored.
                        iArchiveDeviceId = CInt(.Fields("ArchiveDeviceId").Value)
                        If ArchiveDeviceExists((iArchiveDeviceId)) Then
                            objArchiveDevice = mCol.Item(CStr(iArchiveDeviceId))
                            objArchiveDevice.ReservedForRestore = True
                            ' MakeCopy follows the reservation, as Add does after setting fields,
                            ' so the loaded value is part of the copy.
                            objArchiveDevice.MakeCopy()
                            objArchiveDevice = Nothing
                        End If
                        .MoveNext()
                    Loop
                End With
                rs.Close()
                rs = Nothing
            End If

            If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("1.4.1") Then
                rs = mobjMyConnection.GetRecordsetFromSQL("sp_GetArchiveDeviceMaintenanceMode")
                If Not rs Is Nothing Then
                    With rs
                        Do While Not .EOF
                            iArchiveDeviceId = CInt(.Fields("ArchiveDeviceId").Value)
                            If ArchiveDeviceExists((iArchiveDeviceId)) Then
                                objArchiveDevice = mCol.Item(CStr(iArchiveDeviceId))
                                ' Only the object's flag is set here; no MakeCopy follows.
                                objArchiveDevice.MaintenanceMode = True
                                objArchiveDevice = Nothing
                            End If
                            .MoveNext()
                        Loop
                    End With
                    rs.Close()
                    rs = Nothing
                End If

            End If
        End If
        GoTo CleanUp
ErrHandler:
        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If
        Err.Raise(Err.Number, Err.Source & " ArchiveDevices:GetData ", Err.Description)
        Resume CleanUp

CleanUp:
        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If
        If Not objArchiveDevice Is Nothing Then
            objArchiveDevice = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Builds a member, calls MakeCopy on it and stores it under its id as a text key; a duplicate
    ''' id makes Collection.Add raise.
    ''' </summary>
    Private Sub Add(ByVal ArchiveDeviceId As Integer, ByVal ArchiveDeviceName As String, ByVal Active As Boolean, ByVal DriveID As Short, ByVal ReservedForRestore As Boolean)

        'create a new object
		Dim objNewMember As dsArchiveDevice
		objNewMember = New dsArchiveDevice

		With objNewMember
            .ArchiveDeviceId = ArchiveDeviceId
			.ArchiveDeviceName = ArchiveDeviceName
            .Active = Active
            .DriveID = DriveID
            .ReservedForRestore = ReservedForRestore
            .MakeCopy()
		End With

		mCol.Add(objNewMember, CStr(ArchiveDeviceId))

		objNewMember = Nothing
		
	End Sub
	
	''' <summary>
	''' The index may be a text key (the id) or a 1-based position, as a VB Collection allows; an
	''' unknown key raises, unlike GetByArchiveId.
	''' </summary>
	Public Default ReadOnly Property Item(ByVal vntIndexKey As Object) As dsArchiveDevice
        Get
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property
	
	Public ReadOnly Property Count() As Integer
		Get
			Count = mCol.Count
		End Get
	End Property
	
	''' <summary>
	''' Enumerates the underlying Collection, so the order is DriveId order after a ReSort and
	''' insertion order otherwise.
	''' </summary>
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		GetEnumerator = mCol.GetEnumerator
	End Function
	
	''' <summary>
	''' Must be set before any database method, because ConnectionInfoValid reads the user, password
	''' and address from it.
	''' </summary>
	Public Property System_Renamed() As dsSystem
		Get
			System_Renamed = mobjMySystem
		End Get
		Set(ByVal Value As dsSystem)
			mobjMySystem = Value
		End Set
	End Property

    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            ConnectionInfo = mobjMyConnection
        End Get
    End Property
    ''' <summary>
    ''' Callers pass the id as text, the same key Add uses.
    ''' </summary>
    Private Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub
    ''' <summary>
    ''' Copies the user, password and server address from the system object onto the connection on
    ''' each call, then returns the connection's own check. A missing connection gives False, while
    ''' a missing system object raises.
    ''' </summary>
    Private Function ConnectionInfoValid() As Boolean
        If mobjMyConnection Is Nothing Then
            ConnectionInfoValid = False
        Else
            With mobjMyConnection
                .UserName = mobjMySystem.UserID
                .Password = mobjMySystem.Password
                .ServerIP = mobjMySystem.TCPIPAddress
            End With
            ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid
        End If
    End Function
    ''' <summary>
    ''' Called from New, so the collection and connection exist before any other member is used.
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
    ''' <summary>
    ''' Releases the system, connection and collection; after this, any member that touches mCol or
    ''' the connection fails.
    ''' </summary>
    Friend Sub PrepareDestroy()

        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If
        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If
        mCol = Nothing

    End Sub
    ''' <summary>
    ''' Performs the same release steps as PrepareDestroy.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If
        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If
        mCol = Nothing
    End Sub
End Class
