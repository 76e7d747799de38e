' Holds storage locations loaded from the database in a Visual Basic Collection keyed by each
' location's ID as a string, and keeps that collection in step with the database through stored
' procedures. System_Renamed must be set before GetData or any write, because ConnectionInfoValid
' copies the user name, password and server address from that system object onto the connection on
' every call. GetData rebuilds the collection, and Save sends edited entries through
' UpdateStorageLocation. The insert, delete and rename methods call the database first and change
' the collection only when that call succeeds. Databases at version 2.0.0 or later get sizes as
' they are plus the caller's IP address, while older ones get MinFreeMB multiplied by 1024, and
' GetData divides their sizes by 1024.
Imports Microsoft.VisualBasic.Compatibility

<System.Runtime.InteropServices.ProgId("dsStorageLocations_NET.dsStorageLocations")>
Public Class dsStorageLocations
	Implements System.Collections.IEnumerable
	'local variable to hold collection
    Private mobjMySystem As dsSystem
    ''' <summary>
    ''' Created in the constructor; its credentials are overwritten from mobjMySystem by
    ''' ConnectionInfoValid before each database call.
    ''' </summary>
    Private mobjMyConnection As clsMyConnection
    ''' <summary>
    ''' Keyed by CStr(ID), so GetByID finds an entry through the key, and adding a second entry with
    ''' the same ID raises an error.
    ''' </summary>
    Private mCol As Collection
    ''' <summary>
    ''' Public entry point for the Friend UndoChanges, which asks every entry to undo its own edits.
    ''' </summary>
    Public Sub UndoAllChanges()
        UndoChanges()
    End Sub
    ''' <summary>
    ''' Sends each entry that reports Changed to the database one at a time; entries without changes
    ''' cause no database call.
    ''' </summary>
    Public Sub Save()
        Dim objLocation As dsStorageLocation
        On Error GoTo UpdateErr
        For Each objLocation In mCol
            If objLocation.Changed = True Then
                ' UpdateStorageLocation looks the entry up again by ID, so the entry must still be
                ' in mCol under its current ID.
                UpdateStorageLocation(objLocation.ID)
            End If
        Next
Cleanup:
        If objLocation Is Nothing = False Then objLocation = Nothing
        Exit Sub
UpdateErr:
        Err.Raise(Err.Number, Err.Source & "->dsStorageLocations.Save", Err.Description)
        Resume Cleanup
    End Sub
    'VIDEO
    Public Function StorageLocationHasVideo(ByVal ID As Integer) As Boolean
        Dim Retval As Boolean = False

        Return Retval
    End Function
    'CONNECTION INFO
    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub
    ''' <summary>
    ''' Public wrapper that exposes the Friend Changed check to outside callers.
    ''' </summary>
    Public Function HasChanged() As Boolean
        Dim Retval As Boolean
        Retval = Changed()
        Return Retval
    End Function
    Friend Sub UndoChanges()
        Dim objStorageLocation As dsStorageLocation
        For Each objStorageLocation In mCol
            objStorageLocation.UndoChanges()
        Next
        objStorageLocation = Nothing
    End Sub
    ''' <summary>
    ''' Returns True at the first entry that reports a change and stops scanning; an empty
    ''' collection gives False.
    ''' </summary>
    Friend Function Changed() As Boolean
        Dim Retval As Boolean = False
        'This function should determine...
        '...if anything within mCol has changed....
        Dim objStorageLocation As dsStorageLocation
        For Each objStorageLocation In mCol
            If objStorageLocation.Changed = True Then
                Retval = True
                Exit For
            End If
        Next
        objStorageLocation = Nothing
        Changed = Retval
    End Function
    ''' <summary>
    ''' Renames a UNC path on the server and then rewrites the Drive of matching local entries, so
    ''' the collection agrees with the database without a reload.
    ''' </summary>
    Public Sub ChangeStorageLocationUNC(ByVal OldUNC As String, ByVal NewUNC As String)
        On Error GoTo UpdateErr
        If ConnectionInfoValid() = True Then

            Dim SQL As String
            ' Apostrophes are doubled so that a path such as O'Neil becomes O''Neil and stays
            ' inside the quoted SQL literal.
            SQL = "sp_ChangeStorageLocationUNC '" & Replace(OldUNC, "'", "''") & "', '" & Replace(NewUNC, "'", "''") & "'"
            ' Only databases at version 2.0.0 or later take the caller's IP address as an extra
            ' argument.
            If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") = True Then
                SQL = SQL & ", '" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"
            End If
            If mobjMyConnection.ExecSQLFull(SQL, False) = True Then
                Dim obj As dsStorageLocation
                For Each obj In mCol
                    ' Local entries are matched with the = operator against OldUNC, while
                    ' GetByDrive elsewhere compares lower-cased text.
                    If obj.Drive = OldUNC Then
                        obj.Drive = NewUNC
                    End If
                Next
            End If
        End If
        Exit Sub
UpdateErr:
        Err.Raise(Err.Number, Err.Source & ": ChangeStorageLocationUNC", Err.Description)
    End Sub
    ''' <summary>
    ''' Builds a new collection with one entry per distinct UNC drive. The first entry met in mCol
    ''' wins, and later entries whose drive matches it case-insensitively are skipped.
    ''' </summary>
    Public ReadOnly Property DistinctStorageLocationsUNC() As dsStorageLocations
        Get
            Dim Retval As dsStorageLocations
            Dim obj As dsStorageLocation

            Retval = New dsStorageLocations
            ' The new collection shares this system object, so it can run its own database calls.
            Retval.System_Renamed = mobjMySystem

            For Each obj In mCol
                If obj.StorageType = enuStorageLocationStorageType.enuStorageType_UNC Then
                    If Retval.StorageLocationExists(obj.Drive, 0) = False Then
                        ' The same entry objects are added by reference, so edits made through the
                        ' returned collection change these entries too. Two entries with different
                        ' drives but the same ID would collide on the key.
                        Retval.AddByObject(obj)
                    End If
                End If
            Next

            DistinctStorageLocationsUNC = Retval
            obj = Nothing
            Retval = Nothing
        End Get
    End Property

    ''' <summary>
    ''' As the default property, an indexed assignment on the collection, such as setting index 7 to
    ''' True, sets CacheUsed on every entry whose Drive equals that of location 7. An unknown ID
    ''' does nothing, and errors are suppressed by Resume Next.
    ''' </summary>
    Default Public WriteOnly Property CacheUsedAllDrives(ByVal StorageLocationId As Integer) As Boolean
        Set(ByVal Value As Boolean)
            On Error Resume Next
            Dim objLoc As dsStorageLocation = GetByID(StorageLocationId)
            If objLoc Is Nothing Then
                Exit Property
            End If
            Dim sDrive As String = objLoc.Drive
            Dim obj As dsStorageLocation
            For Each obj In mCol
                If obj.Drive = sDrive Then
                    obj.CacheUsed = Value
                End If
            Next
            obj = Nothing
            objLoc = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Sets MinFreeMB on every entry that shares the drive of the given location; an unknown ID
    ''' leaves everything unchanged.
    ''' </summary>
    Public WriteOnly Property MinFreeMBAllDrives(ByVal StorageLocationId As Integer) As Integer
        Set(ByVal Value As Integer)
            On Error Resume Next
            Dim objLoc As dsStorageLocation = GetByID(StorageLocationId)
            If objLoc Is Nothing Then
                Exit Property
            End If
            Dim sDrive As String = objLoc.Drive
            Dim obj As dsStorageLocation
            For Each obj In mCol
                If obj.Drive = sDrive Then
                    obj.MinFreeMB = Value
                End If
            Next
            obj = Nothing
            objLoc = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Sets ReservedForStorage on every entry that shares the drive of the given location; an
    ''' unknown ID leaves everything unchanged.
    ''' </summary>
    Public WriteOnly Property ReservedForStorageAll(ByVal StorageLocationId As Integer) As Boolean
        Set(ByVal Value As Boolean)
            On Error Resume Next
            Dim objLoc As dsStorageLocation = GetByID(StorageLocationId)
            If objLoc Is Nothing Then
                Exit Property
            End If
            Dim sDrive As String = objLoc.Drive
            Dim obj As dsStorageLocation
            For Each obj In mCol
                If obj.Drive = sDrive Then
                    obj.ReservedForStorage = Value
                End If
            Next
            obj = Nothing
            objLoc = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before any database work, because ConnectionInfoValid and the version
    ''' checks read from it.
    ''' </summary>
    Public Property System_Renamed() As dsSystem
        Get
            System_Renamed = mobjMySystem
        End Get
        Set(ByVal value As dsSystem)
            mobjMySystem = value
        End Set
    End Property

    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            ConnectionInfo = mobjMyConnection
        End Get
    End Property

    ''' <summary>
    ''' The VB Collection treats a numeric argument as a 1-based position and a string as a key, so
    ''' Item(5) is the fifth entry while Item("5") is the entry whose ID is 5.
    ''' </summary>
    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsStorageLocation
        Get
            Item = CType(mCol.Item(vntIndexKey), dsStorageLocation)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count
        End Get
    End Property

    ''' <summary>
    ''' Enumerates the underlying Collection directly, so For Each over this object yields its
    ''' entries in insertion order.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function
    ''' <summary>
    ''' Deletes on the server every location that shares the drive of the given ID, then removes all
    ''' local entries with that drive. An unknown ID returns without any database call.
    ''' </summary>
    Public Sub DeleteStorageLocationAll(ByVal ID As Integer)
        On Error GoTo DeleteErr
        Dim bDeleted As Boolean

        Dim objLoc As dsStorageLocation
        objLoc = GetByID(ID)
        If objLoc Is Nothing Then Exit Sub

        Dim Drive As String
        Drive = objLoc.Drive
        objLoc = Nothing
        ' Starts the removal loop as running; it stops only when GetByDrive finds no further entry
        ' with the drive.
        bDeleted = True

        Dim ObjId As Integer
        If ConnectionInfoValid() = True Then
            Dim SQL As String
            ' The ID is an Integer, so it is concatenated without quotes.
            SQL = "sp_DeleteAllStorageLocationById " & ID
            If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") = True Then
                SQL = SQL & " , '" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"
            End If

            If mobjMyConnection.ExecSQLFull(SQL, True) = True Then
                ' Each pass removes one entry that matches the drive case-insensitively on any
                ' computer, so three entries sharing the drive take three passes and a fourth pass
                ' ends the loop.
                Do Until bDeleted = False
                    objLoc = GetByDrive(Drive)
                    If objLoc Is Nothing Then
                        bDeleted = False
                    Else
                        ObjId = objLoc.ID
                        objLoc = Nothing
                        Me.Remove(CStr(ObjId))
                    End If
                Loop
            End If
        End If
        Exit Sub
DeleteErr:
        Err.Raise(Err.Number, Err.Source & "->dsStorageLocations.DeleteStorageLocationAll", Err.Description)
        On Error Resume Next
        objLoc = Nothing
    End Sub

    ''' <summary>
    ''' Passes an empty drive so that StorageLocationExists checks by ID. The local entry is removed
    ''' only when the stored procedure reports success.
    ''' </summary>
    Friend Sub DeleteStorageLocation(ByVal ID As Integer)
        If ConnectionInfoValid() = True Then
            If StorageLocationExists("", ID) = True Then
                Dim SQL As String
                SQL = "sp_StorageLocations_delete " & ID
                If mobjMyConnection.ExecSQLFull(SQL, True) = True Then
                    Me.Remove(CStr(ID))
                End If
            End If
        End If
exitsub:
        Exit Sub
DeleteErr:
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume exitsub
    End Sub
    ''' <summary>
    ''' Writes one entry's MinFreeMB, ReservedForStorage and Flags through a stored procedure. An ID
    ''' that is not in the collection is silently ignored.
    ''' </summary>
    Friend Sub UpdateStorageLocation(ByVal ID As Integer)
        Dim cmdT As ADODB.Command
        Dim objLoc As dsStorageLocation
        On Error GoTo UpdateErr
        If ConnectionInfoValid() = True Then
            objLoc = GetByID(ID)
            If objLoc Is Nothing Then Exit Sub
            cmdT = New ADODB.Command
            cmdT.CommandText = "sp_StorageLocations_update"
            cmdT.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            With mobjMyConnection
                .AddParamToCommand(cmdT, "StorageLocationID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, objLoc.ID)

                ' Older databases hold this value multiplied by 1024, so 500 is sent as 512000;
                ' GetData divides it back by 1024 when it loads.
                If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") = True Then
                    .AddParamToCommand(cmdT, "MinFreeMB", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, objLoc.MinFreeMB)
                Else
                    .AddParamToCommand(cmdT, "MinFreeMB", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, objLoc.MinFreeMB * 1024)
                End If

                .AddParamToCommand(cmdT, "ReservedForStorage", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, objLoc.ReservedForStorage)
                .AddParamToCommand(cmdT, "Flags", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, (objLoc.Flags))
                If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") = True Then
                    .AddParamToCommand(cmdT, "UserIP", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, mobjMySystem.Environment.IPAddress)
                End If
                .ExecCommandNoReturnVal(cmdT, False)
            End With

            ' MakeCopy runs after the command executes, which is the same point at which Add and
            ' AddStorageLocation call it, once the entry matches what was written.
            objLoc.MakeCopy()
        End If
Cleanup:
        If cmdT Is Nothing = False Then cmdT = Nothing
        If objLoc Is Nothing = False Then objLoc = Nothing
        Exit Sub
UpdateErr:
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume Cleanup
    End Sub
    ''' <summary>
    ''' Creates a UNC location with the given settings for each computer in the system that does not
    ''' already have one with this drive. Computers that already have it are skipped, so repeating
    ''' the call adds nothing new.
    ''' </summary>
    Public Sub AddStorageLocationToAll(ByVal Drive As String, ByVal MinFreeMB As Integer, _
            ByVal ReservedForStorage As Boolean, _
            ByVal UseCache As Boolean)
        On Error GoTo AddErr

        Dim obj As dsComputer
        Dim objLocation As dsStorageLocation

        For Each obj In mobjMySystem.Computers
            ' The trimmed drive is used for this check, and AddStorageLocation also trims the
            ' drive before inserting it.
            If Not StorageLocationExists(Trim(Drive), 0, obj.ComputerId) Then
                objLocation = New dsStorageLocation
                With objLocation
                    .CacheUsed = UseCache
                    .Available = False
                    .ComputerId = obj.ComputerId
                    .Drive = Drive
                    ' An ID of 0 is only temporary; AddStorageLocation replaces it with the ID
                    ' returned by the insert procedure.
                    .ID = 0
                    .LastRequestMB = 0
                    .MinFreeMB = MinFreeMB
                    .ReservedForStorage = ReservedForStorage
                    .StorageType = enuStorageLocationStorageType.enuStorageType_UNC
                    .System_Renamed = mobjMySystem
                    .TotalMB = 0
                    .UnusedMB = 0
                End With
                AddStorageLocation(objLocation)
                objLocation = Nothing
            End If
        Next
        obj = Nothing
        Exit Sub
AddErr:
        Err.Raise(Err.Number, Err.Source & "->dsStorageLocations.AddStorageLocationToAll", Err.Description)
        On Error Resume Next
        obj = Nothing
        objLocation = Nothing
    End Sub

    ''' <summary>
    ''' Inserts the entry on the server and stores the returned identity in obj.ID. It adds the
    ''' entry to mCol only when that ID is positive, so a failed insert leaves the collection
    ''' unchanged.
    ''' </summary>
    Friend Sub AddStorageLocation(ByRef obj As dsStorageLocation)
        Dim cmdT As ADODB.Command
        On Error GoTo errhandler

        If StorageLocationExists(obj.Drive, 0, obj.ComputerId) = False And ConnectionInfoValid() = True Then
            cmdT = New ADODB.Command
            cmdT.CommandText = "sp_StorageLocations_insert"
            cmdT.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            With mobjMyConnection
                .AddParamToCommand(cmdT, "ReservedForStorage", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, obj.ReservedForStorage)
                .AddParamToCommand(cmdT, "ComputerId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, obj.ComputerId)
                ' The drive is trimmed here, so stray spaces never reach the database.
                .AddParamToCommand(cmdT, "Drive", ADODB.DataTypeEnum.adWChar, ADODB.ParameterDirectionEnum.adParamInput, 100, Trim(obj.Drive))

                If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") = True Then
                    .AddParamToCommand(cmdT, "MinFreeMB", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, obj.MinFreeMB)
                Else
                    .AddParamToCommand(cmdT, "MinFreeMB", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, obj.MinFreeMB * 1024)
                End If

                .AddParamToCommand(cmdT, "TotalMB", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, obj.TotalMB)
                .AddParamToCommand(cmdT, "UnusedMB", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, obj.UnusedMB)
                .AddParamToCommand(cmdT, "Available", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, obj.Available)
                .AddParamToCommand(cmdT, "StorageType", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, obj.StorageType)
                .AddParamToCommand(cmdT, "Flags", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, obj.Flags)

                ' New locations are always inserted with SetAsDefault set to False.
                .AddParamToCommand(cmdT, "SetAsDefault", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, False)

                If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") = True Then
                    .AddParamToCommand(cmdT, "UserIP", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, mobjMySystem.Environment.IPAddress)
                End If

                ' The return value parameter receives the procedure's result, which ExecCommand
                ' passes back as the new ID.
                .AddParamToCommand(cmdT, "RETURN_VALUE", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamOutput, 0, Nothing)
                obj.ID = .ExecCommand(cmdT, False)
            End With
            If obj.ID > 0 Then
                obj.MakeCopy()
                AddByObject(obj)
            End If
        End If
Cleanup:
        If cmdT Is Nothing = False Then cmdT = Nothing
        Exit Sub
errhandler:
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume Cleanup
    End Sub
    ''' <summary>
    ''' A non-empty Drive takes precedence over ID, and a ComputerId of 0 means any computer. With
    ''' an empty drive and an ID of 0 or less, the result is False.
    ''' </summary>
    Public Function StorageLocationExists(ByVal Drive As String, _
        ByVal ID As Integer, _
        Optional ByVal ComputerId As Integer = 0) As Boolean
        If Drive <> "" Then
            Dim obj As dsStorageLocation
            If ComputerId > 0 Then
                obj = GetByDrive(Drive, ComputerId)
            Else
                obj = GetByDrive(Drive)
            End If
            If obj Is Nothing Then
                StorageLocationExists = False
            Else
                StorageLocationExists = True
                obj = Nothing
            End If
        ElseIf ID > 0 Then
            Dim obj As dsStorageLocation
            obj = GetByID(ID)
            If obj Is Nothing Then
                StorageLocationExists = False
            Else
                StorageLocationExists = True
                obj = Nothing
            End If
        Else
            StorageLocationExists = False
        End If
    End Function
    ''' <summary>
    ''' Looks the entry up by its string key; a missing key raises an error, which the handler turns
    ''' into Nothing.
    ''' </summary>
    Public Function GetByID(ByVal ID As Integer) As dsStorageLocation
        On Error GoTo GetByIDErr
        Dim objQueue As dsStorageLocation
        objQueue = CType(mCol.Item(CStr(ID)), dsStorageLocation)
        GetByID = objQueue
        objQueue = Nothing
        Exit Function
GetByIDErr:
        GetByID = Nothing
    End Function
    ''' <summary>
    ''' Compares lower-cased drives and returns the first match in collection order. With ComputerId
    ''' above 0, the entry must also belong to that computer.
    ''' </summary>
    Public Function GetByDrive(ByVal Drive As String, _
            Optional ByVal ComputerId As Integer = 0) As dsStorageLocation
        Dim bOK As Boolean = False
        Dim obj As dsStorageLocation
        For Each obj In mCol
            If ComputerId > 0 Then
                If LCase(obj.Drive) = LCase(Drive) And _
                    obj.ComputerId = ComputerId Then
                    bOK = True
                    Exit For
                End If
            Else
                If LCase(obj.Drive) = LCase(Drive) Then
                    bOK = True
                    Exit For
                End If
            End If
        Next
        If bOK = True Then
            GetByDrive = obj
        Else
            GetByDrive = Nothing
        End If
        obj = Nothing
    End Function
    ''' <summary>
    ''' Replaces mCol with a fresh Collection and fills it from sp_GetStorageLocations, so entries
    ''' and unsaved edits held before the call are discarded.
    ''' </summary>
    Friend Sub GetData()
        Dim rscustom As ADODB.Recordset
        On Error GoTo GetDataErr
        mCol = New Collection

        Dim ID As Integer
        Dim ComputerId As Integer
        Dim StorageType As Short
        Dim Drive As String
        Dim MinFreeMB As Integer
        Dim TotalMB As Integer
        Dim UnusedMB As Integer
        Dim Available As Boolean
        Dim ReservedForStorage As Boolean
        Dim LastRequestMB As Integer
        Dim LastUpdate As String
        Dim Flags As Integer
        Dim bV2 As Boolean

        If ConnectionInfoValid() = True Then
            bV2 = mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0")
            rscustom = mobjMyConnection.GetRecordsetFromSQL("sp_GetStorageLocations", False)
            If rscustom Is Nothing = False Then
                With rscustom
                    Do While .EOF = False
                        ' Null Flags and null LastRequestMB become 0 and a null LastUpdateTime
                        ' becomes an empty string; the other columns are read without a null
                        ' check.
                        If IsDBNull(.Fields("Flags").Value) = True Then
                            Flags = 0
                        Else
                            Flags = .Fields("Flags").Value
                        End If
                        ID = .Fields("StorageLocationId").Value
                        StorageType = .Fields("StorageType").Value
                        ComputerId = .Fields("ComputerId").Value
                        Available = .Fields("Available").Value
                        ReservedForStorage = .Fields("ReservedForStorage").Value
                        Drive = Trim(.Fields("Drive").Value)
                        MinFreeMB = .Fields("MinFreeMB").Value
                        TotalMB = .Fields("TotalMB").Value
                        UnusedMB = .Fields("UnusedMB").Value
                        If IsDBNull(.Fields("LastRequestMB").Value) = True Then
                            LastRequestMB = 0
                        Else
                            LastRequestMB = .Fields("LastRequestMB").Value
                        End If
                        If IsDBNull(.Fields("LastUpdateTime").Value) = True Then
                            LastUpdate = ""
                        Else
                            ' In this VB6 format pattern, nn means minutes and mm means the month.
                            LastUpdate = VB6.Format(.Fields("LastUpdateTime").Value, "mm/dd/yyyy hh:nn:ss")
                        End If

                        ' Pre-2.0.0 sizes are divided by 1024 and rounded into an Integer, so 5120
                        ' becomes 5 and 1536 becomes 2. Zero and negative values are left as they
                        ' are.
                        If MinFreeMB > 0 And bV2 = False Then
                            MinFreeMB = MinFreeMB / 1024
                        End If
                        If TotalMB > 0 And bV2 = False Then TotalMB = TotalMB / 1024
                        If UnusedMB > 0 And bV2 = False Then UnusedMB = UnusedMB / 1024
                        If LastRequestMB > 0 And bV2 = False Then LastRequestMB = LastRequestMB / 1024

                        Add(ID, ComputerId, StorageType, Drive, MinFreeMB, TotalMB, UnusedMB, Available, ReservedForStorage, LastRequestMB, LastUpdate, Flags)
                        .MoveNext()
                    Loop
                End With
                rscustom.Close()
                rscustom = Nothing
            End If
        End If
Cleanup:
        If rscustom Is Nothing = False Then
            rscustom.Close()
            rscustom = Nothing
        End If
        Exit Sub
GetDataErr:
        ' The error details are saved before the recordset is closed, so the raised error still
        ' carries the original number, source and description.
        Dim lErrNum As Integer = Err.Number
        Dim sErrSrc As String = Err.Source
        Dim sErrDesc As String = Err.Description
        If rscustom Is Nothing = False Then
            If rscustom.State = ADODB.ObjectStateEnum.adStateOpen Then rscustom.Close()
            rscustom = Nothing
        End If
        Err.Raise(lErrNum, sErrSrc, sErrDesc)
        Resume Cleanup
    End Sub
    ''' <summary>
    ''' Copies the user ID, password and server address from the system object on every call, so
    ''' credentials changed there apply to the next database operation. It reads from mobjMySystem,
    ''' so that object must be set.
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
    ''' Fills in the system reference only when the entry has none, then keys the entry by its
    ''' current ID. The ID must be final and unique before this call.
    ''' </summary>
    Friend Sub AddByObject(ByRef obj As dsStorageLocation)
        If obj.System_Renamed Is Nothing Then
            obj.System_Renamed = mobjMySystem
        End If
        mCol.Add(obj, CStr(obj.ID))
    End Sub
    ''' <summary>
    ''' Builds an entry from a loaded row and marks it with MakeCopy before storing it under its ID.
    ''' </summary>
    Private Sub Add(ByVal ID As Integer, _
            ByVal ComputerId As Integer, _
            ByVal StorageType As Short, _
            ByVal Drive As String, _
            ByVal MinFreeMB As Integer, _
            ByVal TotalMB As Integer, _
            ByVal UnusedMB As Integer, _
            ByVal Available As Boolean, _
            ByVal ReservedForStorage As Boolean, _
            ByVal LastRequestMB As Integer, _
            ByVal LastUpdate As Object, _
            ByVal Flags As Integer)

        Dim objNewMember As dsStorageLocation

        objNewMember = New dsStorageLocation
        With objNewMember
            .LastUpdateTime = LastUpdate
            .ID = ID
            .ComputerId = ComputerId
            .StorageType = StorageType
            .Drive = Drive
            .MinFreeMB = MinFreeMB
            .TotalMB = TotalMB
            .UnusedMB = UnusedMB
            .Available = Available
            .ReservedForStorage = ReservedForStorage
            .LastRequestMB = LastRequestMB
            .Flags = Flags
            .System_Renamed = mobjMySystem
            .MakeCopy()
        End With
        mCol.Add(objNewMember, CStr(ID))
        objNewMember = Nothing
    End Sub
    ''' <summary>
    ''' Removes by key or by position, following the VB Collection rules; callers pass CStr of the
    ''' ID.
    ''' </summary>
    Private Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub
    Private Sub Class_Initialize_Renamed()
        'creates the collection when this class is created
        mobjMyConnection = New clsMyConnection
        mCol = New Collection
    End Sub
    ''' <summary>
    ''' Creates the connection and an empty collection, so lookups on a new object simply find
    ''' nothing until GetData runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Asks each entry to release its own references, then drops the system, the connection and the
    ''' collection. After this, ConnectionInfoValid returns False because the connection is Nothing.
    ''' </summary>
    Friend Sub PrepareDestroy()
        Dim objStorage As dsStorageLocation
        If mCol Is Nothing = False Then
            For Each objStorage In mCol
                objStorage.PrepareDestroy()
            Next
        End If
        objStorage = Nothing

        If mobjMySystem Is Nothing = False Then mobjMySystem = Nothing
        If mobjMyConnection Is Nothing = False Then mobjMyConnection = Nothing
        mCol = Nothing
    End Sub
    Private Sub Class_Terminate_Renamed()
        'destroys collection when this class is terminated
        If mobjMySystem Is Nothing = False Then mobjMySystem = Nothing
        If mobjMyConnection Is Nothing = False Then mobjMyConnection = Nothing
        mCol = Nothing
    End Sub
End Class
