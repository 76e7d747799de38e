''' <summary>
''' Holds the dsComputer entries of one owning dsSystem and loads, creates, renames and removes
''' them. GetData rebuilds the whole collection from the database, keyed by computer name, through
''' Add2. CreateNewComputer adds a single entry with ComputerId 0, which CancelAdd or
''' RemoveByComputerID take out again. The system must be set through System_Renamed before any
''' database call, because ConnectionInfoValid copies its user, password and server address into the
''' connection each time. The connection is created in the constructor and shared with every member
''' through the trusted flag.
''' </summary>
<System.Runtime.InteropServices.ProgIdAttribute("dsComputers_NET.dsComputers")> _
Public Class dsComputers
    Implements IEnumerable
	'local variable to hold the System that owns the Computers collection
	Private mobjMySystem As dsSystem
	'local variable to hold the collection
    Private mCol As Collection
    Private mobjMyConnection As clsMyConnection

    ''' <summary>
    ''' Finds an exact match on the address and returns the name of the first match, or an empty
    ''' string when none matches or the collection is empty.
    ''' </summary>
    Public Function GetNameByIP(ByVal TCPIPAddress As String) As String
        GetNameByIP = ""
        Dim obj As dsComputer
        For Each obj In mCol
            If obj.TCPIPAddress = TCPIPAddress Then
                GetNameByIP = obj.ComputerName
                Exit For
            End If
        Next obj

        obj = Nothing

    End Function

    ''' <summary>
    ''' Re-keys one entry: it is looked up under OldName, removed, and added again under its current
    ''' ComputerName, because AddByObject takes the key from the object itself.
    ''' </summary>
    Friend Sub RenameComputer(ByVal OldName As String)
        On Error GoTo Err_Renamed
        'work around for the multiple database problems
        Dim obj As dsComputer

        obj = Me.mCol.Item(OldName)

        On Error GoTo Err_AddAlreadyExists
        Me.Remove(OldName)
        'add the new one
        Me.AddByObject(obj)


        obj = Nothing

Exit_Renamed:
        If Not obj Is Nothing Then
            obj = Nothing
        End If

        Exit Sub
' If the re-add fails, for example because the new name is already a key, the entry goes back
' under OldName and the original error is raised again.
Err_AddAlreadyExists:
        Dim nRenameErr As Integer = Err.Number
        Dim sRenameSrc As String = Err.Source
        Dim sRenameDesc As String = Err.Description
        'put the entry back under its old key
        Me.mCol.Add(obj, OldName, Nothing, Nothing)
        Err.Raise(nRenameErr, sRenameSrc, sRenameDesc)

        Resume Exit_Renamed
Err_Renamed:
    End Sub

    Public Function GetComputerByName(ByVal ComputerName As String) As dsComputer
        GetComputerByName = Nothing
        ' The flag is needed because after a For Each loop that runs to the end, obj still holds
        ' the last element, not Nothing.
        Dim bExists As Boolean
        Dim obj As dsComputer
        bExists = False
        If mCol.Count > 0 Then
            For Each obj In mCol
                ' The argument is trimmed and both sides are lower-cased, so " PC1 " matches a
                ' stored "pc1"; the stored name is not trimmed.
                If LCase(obj.ComputerName) = LCase(Trim(ComputerName)) Then
                    bExists = True
                    Exit For
                End If
            Next obj

            If bExists Then
                GetComputerByName = obj
            End If
            obj = Nothing
        End If


    End Function
    ''' <summary>
    ''' Uses the same trimmed, case-insensitive match as GetComputerByName, and returns False on an
    ''' empty collection.
    ''' </summary>
    Public Function ComputerExists(ByVal ComputerName As String) As Boolean
        Dim obj As dsComputer
        Dim bExists As Boolean
        If Me.mCol.Count = 0 Then
            ComputerExists = False
        Else
            bExists = False
            For Each obj In mCol
                If LCase(obj.ComputerName) = LCase(Trim(ComputerName)) Then
                    bExists = True
                    Exit For
                End If
            Next obj
        End If

        If Not obj Is Nothing Then
            obj = Nothing
        End If

        ComputerExists = bExists

    End Function

    ''' <summary>
    ''' Passes the system on to every existing member, so the collection and all its computers share
    ''' one owner.
    ''' </summary>
    Friend WriteOnly Property System_Renamed() As dsSystem
        Set(ByVal Value As dsSystem)
            Dim obj As dsComputer
            mobjMySystem = Value

            If Me.mCol.Count > 0 Then
                For Each obj In mCol
                    obj.System_Renamed = mobjMySystem
                Next obj
            End If
        End Set
    End Property
    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            ConnectionInfo = mobjMyConnection
        End Get

    End Property

    ''' <summary>
    ''' An Integer index is 1-based; a String is looked up as a computer-name key. A missing index
    ''' or key raises an error.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsComputer
        Get
            'used when referencing an element in the collection
            'vntIndexKey contains either the Index or Key to the collection
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            'used when retrieving the number of elements in the
            'collection
            Count = mCol.Count()
        End Get
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements IEnumerable.GetEnumerator
        'this property allows you to enumerate
        'this collection with the For...Each syntax
        GetEnumerator = mCol.GetEnumerator()
    End Function

    ''' <summary>
    ''' ComputerId 0 marks the one unsaved new computer, so any earlier one is removed first. The
    ''' literal name, an empty IP, 50 MB prealarm, port 9001 and no copy are defaults, and rows of
    ''' tabledefaults can override them.
    ''' </summary>
    Public Function CreateNewComputer() As dsComputer
        On Error GoTo Err_Renamed
        Dim rs As ADODB.Recordset
        Dim bcopy As Boolean
        'make sure there isnt a new one already
        If Me.ComputerExistsID(0) Then
            'remove it
            Me.RemoveByComputerID(0)
        End If

        Dim ComputerName As String
        ComputerName = "3.RAY14159"
        Dim IPAddress As String
        Dim PrealarmMB As Integer
        Dim VideoserverPort As Integer
        Dim sSQL, sTemp As String
        IPAddress = ""
        PrealarmMB = 50
        VideoserverPort = 9001
        bcopy = False

        If Me.ConnectionInfoValid() Then
            ' Get the best data we can for this

            sSQL = "select fieldname,value from tabledefaults "
            sSQL = sSQL & " where tablename = 'Computer'"
            rs = Me.mobjMyConnection.GetRecordsetFromSQL(sSQL, False)
            If Not rs Is Nothing Then
                With rs
                    Do While Not .EOF
                        ' Rows with a null name or value are skipped. Field names are matched
                        ' trimmed and case-insensitively, and numeric fields are taken only if
                        ' IsNumeric passes, so a row ("PrealarmMB", "75") sets 75 while
                        ' ("VideoServerPort", "abc") leaves 9001.
                        If Not IsDBNull(rs.Fields("fieldname").Value) And Not IsDBNull(rs.Fields("value").Value) Then
                            'have name and value
                            Select Case LCase(Trim(rs.Fields("fieldname").Value))
                                Case "computername"
                                    ComputerName = Trim(rs.Fields("value").Value)

                                Case "ipaddress"
                                    IPAddress = Trim(rs.Fields("value").Value)

                                Case "prealarmmb"
                                    If IsNumeric(rs.Fields("value").Value) Then
                                        PrealarmMB = rs.Fields("value").Value
                                    End If

                                Case "videoserverport"
                                    If IsNumeric(rs.Fields("value").Value) Then
                                        VideoserverPort = rs.Fields("value").Value
                                    End If

                                Case "copytoserver"
                                    If IsNumeric(rs.Fields("value").Value) Then
                                        ' A numeric value converts to Boolean, so "0" gives False
                                        ' and any other number gives True.
                                        bcopy = rs.Fields("value").Value

                                    End If
                            End Select

                        End If

                        .MoveNext()

                    Loop

                End With
                rs.Close()
                rs = Nothing
            End If
        End If

        Me.Add(ComputerName, IPAddress, VideoserverPort, PrealarmMB, bcopy, 0)


        ' Returns the entry just added, found by its 0 id rather than by its name key.
        CreateNewComputer = GetByComputerID(0)


Exit_Renamed:
        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If

        Exit Function
' The recordset is closed before the captured error is raised again to the caller.
Err_Renamed:
        Dim nCreateErr As Integer = Err.Number
        Dim sCreateSrc As String = Err.Source
        Dim sCreateDesc As String = Err.Description
        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If
        Err.Raise(nCreateErr, sCreateSrc, sCreateDesc)
        Resume Exit_Renamed
        Resume
    End Function

    ''' <summary>
    ''' Discards the unsaved entry with id 0, if there is one.
    ''' </summary>
    Public Sub CancelAdd()
        If Me.ComputerExistsID(0) Then
            'remove it
            Me.RemoveByComputerID(0)
        End If
    End Sub

    Private Sub RemoveByComputerID(ByVal ID As Integer)
        Dim i As Integer
        ' Walks 1-based indexes. Exit For is needed because the upper bound is fixed at the start,
        ' and going on after a removal would index past the shortened collection; only the first
        ' match is removed.
        For i = 1 To mCol.Count
            If CType(mCol.Item(i), dsComputer).ComputerId = ID Then
                mCol.Remove(i)
                Exit For
            End If
        Next i
    End Sub

    Public Function ComputerExistsID(ByVal ID As Integer) As Boolean
        Dim obj As dsComputer
        obj = Me.GetByComputerID(ID)
        If obj Is Nothing Then
            ComputerExistsID = False
        Else
            ComputerExistsID = True
            obj = Nothing
        End If

    End Function
	
    Public Function GetComputerByComputerID(ByVal ID As Integer) As dsComputer
        GetComputerByComputerID = GetByComputerID(ID)
    End Function
    ''' <summary>
    ''' Linear search returning the first entry with that id, or Nothing; bFound guards against the
    ''' loop variable keeping the last element.
    ''' </summary>
    Friend Function GetByComputerID(ByVal ID As Integer) As dsComputer
        Dim bFound As Boolean
        bFound = False
		
        Dim obj As dsComputer
        For Each obj In mCol
            If obj.ComputerId = ID Then
                bFound = True
                Exit For
            End If
        Next obj

		
        If bFound Then
            GetByComputerID = obj
        Else
            GetByComputerID = Nothing
        End If
        If Not obj Is Nothing Then
            obj = Nothing
        End If
    End Function
    ''' <summary>
    ''' The archive location is one global setting. Quotes are doubled and the drive is passed as an
    ''' N'' Unicode literal, so " D:\Arc'hive " becomes N'D:\Arc''hive', 500. Members are updated
    ''' only when ExecSQLFull reports success.
    ''' </summary>
    Friend Sub UpdateArchiveRestore(ByVal Drive As String, ByVal MinFreeMB As Integer)
        On Error GoTo Err_Renamed
        Dim obj As dsComputer
        If Me.ConnectionInfoValid Then
            ' call stored proc
            ' change it elsewhere too
            Dim sSQL = "sp_UpdateArchiveRestoreLocation N'" & _
                Replace(Trim(Drive), "'", "''") & "', " & CStr(MinFreeMB)
            If Me.mobjMyConnection.ExecSQLFull(sSQL, False) Then
                'change it
                For Each obj In Me.mCol
                    obj.ArchiveDrive = Trim(Drive)
                    obj.ArchiveMinFreeMB = MinFreeMB
                Next obj

            End If

        End If
Exit_Renamed:
        If Not obj Is Nothing Then
            obj = Nothing
        End If
        Exit Sub
Err_Renamed:
        Err.Raise(Err.Number, Err.Source & " UpdateArchiveRestore ", Err.Description)
        Resume Exit_Renamed

    End Sub

    ''' <summary>
    ''' Replaces the collection with a fresh one filled from the database. The archive drive and
    ''' minimum free space are read first and given to every computer; if several rows come back,
    ''' the last one wins.
    ''' </summary>
    Friend Sub GetData()
        Dim sSQL As String
        Dim sName, sIPAddress As String
        Dim nPort, nID As Integer
        Dim bcopy As Boolean
        Dim npreAlarm As Integer

        Dim nContinuous As Short
        Dim sLocation As String
        Dim nAnalogLicense As Short

        If Me.ConnectionInfoValid Then
            'setup the global parameters
            Dim sDrive As String
            Dim nMinFree As Integer
            sSQL = "sp_GetArchiveRestoreLocation"
            Using dssArchiveRestoreDrive As DataSet = Me.mobjMyConnection.GetDataSetFromSQL(sSQL, False)
                If dssArchiveRestoreDrive.Tables.Count > 0 Then
                    For Each adrRestoreDrive As DataRow In dssArchiveRestoreDrive.Tables(0).Rows
                        sDrive = adrRestoreDrive("Drive").ToString()
                        nMinFree = Convert.ToInt32(adrRestoreDrive("MinFreeMB").ToString())
                    Next
                End If
            End Using
            ' Databases that pass the "2.0.0" check are read through the stored procedure, and
            ' older ones through a plain table select.
            If Me.mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
                sSQL = "sp_GetComputers"
            Else
                sSQL = "select * from computer"
            End If
            nAnalogLicense = 0
            Using dss As DataSet = Me.mobjMyConnection.GetDataSetFromSQL(sSQL, False)
                mCol = New Collection
                If dss.Tables.Count > 0 Then
                    For Each r As DataRow In dss.Tables(0).Rows
                        If IsDBNull(r("ComputerName")) Then
                            sName = Trim("")
                        Else
                            sName = Trim(r("ComputerName").ToString)
                        End If
                        If IsDBNull(r("IPAddress")) Then
                            sIPAddress = Trim("")
                        Else
                            sIPAddress = Trim(r("IPAddress").ToString)
                        End If
                        ' Null columns get defaults: port 9001, id 0, no copy, 128 MB prealarm and
                        ' an empty location. The 128 here differs from the 50 used by
                        ' CreateNewComputer.
                        If IsDBNull(r("VideoServerPort")) Then
                            nPort = 9001
                        Else
                            nPort = Convert.ToInt32(r("VideoServerPort"))
                        End If
                        If IsDBNull(r("ComputerId")) Then
                            nID = 0
                        Else
                            nID = Convert.ToInt32(r("ComputerId"))
                        End If
                        If IsDBNull(r("CopyToServer")) Then
                            bcopy = False
                        Else
                            bcopy = Convert.ToBoolean(r("CopyToServer"))
                        End If
                        If IsDBNull(r("PrealarmMB")) Then
                            npreAlarm = 128
                        Else
                            npreAlarm = Convert.ToInt32(r("PrealarmMB"))
                        End If
                        If IsDBNull(r("Location")) Then
                            sLocation = ""
                        Else
                            sLocation = r("Location").ToString
                        End If
                        ' ContinuousPercent is read only when the version check passes, and
                        ' AnalogLicense only when the result set has that column; otherwise 0 is
                        ' used.
                        If Me.mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
                            nContinuous = Convert.ToInt32(r("ContinuousPercent"))
                        Else
                            nContinuous = 0
                        End If
                        If r.Table.Columns.Contains("AnalogLicense") Then
                            nAnalogLicense = Convert.ToInt16(r("AnalogLicense"))
                        End If
                        ' Keyed by name, so two rows with the same ComputerName make
                        ' Collection.Add raise an error.
                        Me.Add2(sName, sIPAddress, nPort, npreAlarm, bcopy, nID, sLocation, sDrive, nMinFree, nContinuous, nAnalogLicense)
                    Next
                End If
            End Using
        End If
Exit_Renamed:
        On Error GoTo 0
        Exit Sub
Err_Renamed:
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume Exit_Renamed
    End Sub
	
    ''' <summary>
    ''' Refreshes the connection's user, password and server from the owning system before asking
    ''' whether it is usable. A connection without a system set would fail here.
    ''' </summary>
    Private Function ConnectionInfoValid() As Boolean

        If mobjMyConnection Is Nothing Then
            ConnectionInfoValid = False
        Else
            With mobjMyConnection
                .UserName = Me.mobjMySystem.UserID
                .Password = Me.mobjMySystem.Password
                .ServerIP = Me.mobjMySystem.TCPIPAddress
            End With
            ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid()

        End If

    End Function
	
    ''' <summary>
    ''' The key comes from the object's current ComputerName, which RenameComputer relies on.
    ''' </summary>
    Friend Sub AddByObject(ByRef obj As dsComputer)
        Me.mCol.Add(obj, obj.ComputerName, Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Builds a member that inherits the trusted flag and the owner. The literal default name is
    ''' stored as an empty ComputerName, but the collection key is still the name passed in.
    ''' ContinuousPercent is always 0 here, and MakeCopy runs only after every property is set.
    ''' </summary>
    Friend Sub Add(ByVal ComputerName As String, ByVal TCPIPAddress As String, ByVal PortNumber As Integer, ByVal PrealarmMB As Integer, ByVal CopyToServer As Boolean, ByVal ComputerId As Integer, Optional ByVal Location As String = "", Optional ByVal Drive As String = "", Optional ByVal MinFreeMB As Integer = 0)
        'create a new object
        Dim objNewMember As dsComputer
        objNewMember = New dsComputer

        With objNewMember

            'set the properties passed into the method
            .SetConnectionTrusted(mobjMyConnection.UseTrustedConnection)
            .System_Renamed = mobjMySystem
            If ComputerName = "3.RAY14159" Then
                .ComputerName = ""
            Else
                .ComputerName = ComputerName
            End If

            .TCPIPAddress = TCPIPAddress

            .PortNumber = PortNumber
            .PrealarmMB = PrealarmMB
            .CopyToServer = CopyToServer
            .ComputerId = ComputerId
            .Location = Location
            .ArchiveDrive = Drive
            .ArchiveMinFreeMB = MinFreeMB
            .ContinuousPercent = 0
            .MakeCopy()

        End With

        mCol.Add(objNewMember, ComputerName, Nothing, Nothing)

        'Key is the value of ComputerName

        'null out the object
        objNewMember = Nothing

    End Sub
    ''' <summary>
    ''' Same as Add, but also takes ContinuousPercent and the analog camera licence count; GetData
    ''' uses it for every loaded row.
    ''' </summary>
    Friend Sub Add2(ByVal ComputerName As String, ByVal TCPIPAddress As String, ByVal PortNumber As Integer, ByVal PrealarmMB As Integer, ByVal CopyToServer As Boolean, ByVal ComputerId As Integer, Optional ByVal Location As String = "", Optional ByVal Drive As String = "", Optional ByVal MinFreeMB As Integer = 0, Optional ByVal ContinuousPercent As Short = 0, Optional ByVal AnalogLicenses As Short = 0)
        'create a new object
        Dim objNewMember As dsComputer
        objNewMember = New dsComputer

        With objNewMember

            'set the properties passed into the method
            .SetConnectionTrusted(mobjMyConnection.UseTrustedConnection)
            .System_Renamed = mobjMySystem
            If ComputerName = "3.RAY14159" Then
                .ComputerName = ""
            Else
                .ComputerName = ComputerName
            End If

            .TCPIPAddress = TCPIPAddress

            .PortNumber = PortNumber
            .PrealarmMB = PrealarmMB
            .CopyToServer = CopyToServer
            .ComputerId = ComputerId
            .Location = Location
            .ArchiveDrive = Drive
            .ArchiveMinFreeMB = MinFreeMB
            .ContinuousPercent = ContinuousPercent
            .LicenseForAnalogCameras = AnalogLicenses
            .MakeCopy()

        End With

        mCol.Add(objNewMember, ComputerName, Nothing, Nothing)

        'Key is the value of ComputerName

        'null out the object
        objNewMember = Nothing

    End Sub

    ''' <summary>
    ''' Accepts a 1-based index or a name key; a missing one raises an error.
    ''' </summary>
    Friend Sub Remove(ByRef vntIndexKey As Object)
        'used when removing an element from the collection
        'vntIndexKey contains either the Index or Key


        mCol.Remove(vntIndexKey)
    End Sub
	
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
    ''' Only members added afterwards pick up the new flag, because Add and Add2 read it when they
    ''' create each object.
    ''' </summary>
    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub
    ''' <summary>
    ''' Tells every member to release its own references, then drops the collection, owner and
    ''' connection. After this, Count, Item and the loops would fail on the Nothing collection.
    ''' </summary>
    Friend Sub PrepareDestroy()
        Dim obj As dsComputer
        If Not mCol Is Nothing Then
            For Each obj In mCol
                obj.PrepareDestroy()
            Next obj
        End If

        obj = Nothing

        mCol = Nothing

        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If

        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If

    End Sub
    Private Sub Class_Terminate_Renamed()
        'destroys collection when this class is terminated
        mCol = Nothing

        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If

        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If

    End Sub

End Class
