Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

<System.Runtime.InteropServices.ProgId("dsTapes_NET.dsTapes")> Public Class dsTapes
    Implements System.Collections.IEnumerable
    '****************************************************************
    'This collection class handles the creation, deletion, and
    'general access to the tapes used with the available
    'servers. This is done through the use of an internal
    'Collection. When the call to get the list comes through this
    'class build up the tape objects so that they may be accessed
    '****************************************************************
    'This is the define for the maximum number of sorts available.
    'This is used to verify arguments.
    Const mMAX_SORT_NUMBER As Short = 5
    'This is the enumeration of the different sort options available
    Public Enum dsTapeSortBy
        dsSortByFormated = 1
        dsSortByStatus = 2
        dsSortByLabel = 3
        dsSortByTapeSize = 4
        dsSortByFiles = 5
    End Enum
    'Local copy of the current sort method
    Private mSortBy As dsTapeSortBy

    'Private storage for the private connection object
    'for OO speed and resource reduction
    Private mobjMyConnection As clsMyConnection

    'Private storage for the system variables used
    'for OO speed and resource reduction
    Private mobjMySystem As dsSystem

    'Private storage for the summary information items
    Private mlTotalFilesArchived As Integer
    Private mlSizeOfArchive As Integer
    Private mlNumLeftToArchive As Integer
    Private mlRecordedVideoSize As Integer
    Private mlTotalFiles As Integer
    Private mlSizeLeftToArchive As Integer
    Private mlTotalSize As Integer
    Private msAsOf As String

    'This is the recordset used to do the background sorting
    Private mrecSortWork As ADODB.Recordset

    'This is the collection object
    Private mCol As Collection

    Public Function SaveChanges() As Boolean

        On Error GoTo ErrorHandler

        SaveChanges = True

        'Get the database version
        Dim objDBInfo As dsDatabaseInfo
        ' System_Renamed must be set before saving.
        objDBInfo = mobjMySystem.DatabaseInfo

        'Check the version of the database to be sure
        'we have the writeprotect option field
        If Not objDBInfo.DatabaseVersionCheck("1.4.1") Then
            SaveChanges = False
            Exit Function
        End If

        If Changed() Then	'Make sure there is something to change before processing
            Dim Ti As dsTape
            For Each Ti In mCol
                If Ti.Changed Then
                    If SaveTape(Ti) Then
                        'Only make a copy of the object if it is
                        'successfully changed
                        Ti.MakeCopy()
                        mrecSortWork = Nothing
                    Else
                        ' This is reached only when SaveTape returns False without raising, which
                        ' happens when the connection info is not valid.
                        SaveChanges = False
                    End If
                End If
            Next
        End If
        Exit Function

ErrorHandler: 
        SaveChanges = False
        ' Raising inside the handler passes the error to the caller, so Resume Next is never
        ' reached. A tape whose save raises stops the loop, and later tapes are not saved.
        Err.Raise(Err.Number, Err.Source & "->dsTapes.SaveChanges", Err.Description)
        Resume Next
    End Function

    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub

    Private Function SaveTape(ByRef objT As dsTape) As Boolean
        On Error GoTo ErrorHandler

        Dim sSQL As String

        SaveTape = False 'Set default

        ' If the connection info is not valid, the function returns False and raises nothing.
        If ConnectionInfoValid() Then

            'Change the tape available and protected
            If objT.Action = dsTape.dsTapeAction.dsActionWriteProtect Or objT.Action = dsTape.dsTapeAction.dsActionNotProtected Then
                ' Single quotes in the label are doubled so the label stays one SQL string
                ' literal.
                sSQL = "sp_UpdateTapeProtect '" & Replace(objT.Label, "'", "''") & "'"
                If mobjMyConnection.ExecSQLFull(sSQL, False) Then
                    SaveTape = True
                Else
                    'Log Error
                    Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource & "->dsTapes.SaveTape", mobjMyConnection.ErrorDescription)
                End If
            ElseIf objT.Action = dsTape.dsTapeAction.dsActionForceFormat Then
                'Mark the tape available if it was forced to format
                sSQL = "sp_UpdateTapeAvailable '" & Replace(objT.Label, "'", "''") & "'"
                If mobjMyConnection.ExecSQLFull(sSQL, False) Then
                    SaveTape = True
                Else
                    'Log Error
                    Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource & "->dsTapes.SaveTape", mobjMyConnection.ErrorDescription)
                End If
            Else
                ' Any other action is counted as saved, and nothing is sent to the database.
                SaveTape = True
            End If
        End If
ExitHandler:
        Exit Function

ErrorHandler: 
        SaveTape = False
        Err.Raise(Err.Number, Err.Source & "->dsTapes.SaveTape", Err.Description)
        Resume ExitHandler
    End Function

    Public ReadOnly Property RefreshTime() As String
        Get
            'Return the time of the last refresh
            RefreshTime = msAsOf
        End Get
    End Property

    Public Property SortBy() As dsTapeSortBy
        Get
            'Return the the current sort criteria
            SortBy = mSortBy
        End Get
        Set(ByVal value As dsTapeSortBy)
            'Set the sort method and then re-sort if required
            'Only allow the setting of this option if it is a valid sort method
            'And it is different than the current method
            If value >= dsTapeSortBy.dsSortByFormated And value <= mMAX_SORT_NUMBER Then
                If value <> mSortBy Then
                    mSortBy = value
                    'Now resort the entire collection using the new method
                    ReSort()
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property TotalSizeFormatted() As String
        Get
            'Return the size of the tapes on the servers formatted as string with byte information
            If mlTotalSize >= 1000 Then
                ' The switch to GB is at 1000 MB but the divisor is 1024. For example, 1000 MB
                ' shows as "0.98 GB" (1000 / 1024 = 0.977).
                TotalSizeFormatted = VB6.Format(mlTotalSize / 1024, "###,###,##0.##") & " GB"
            Else
                TotalSizeFormatted = VB6.Format(mlTotalSize, "###,###,##0") & " MB"
            End If
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            'Return the size of the tapes on the servers
            TotalSize = mlTotalSize
        End Get
    End Property

    Public ReadOnly Property NotArchivedSizeFormatted() As String
        Get
            'Return the total size of the video files not yet archived formatted as string with byte information
            If mlSizeLeftToArchive >= 1000 Then
                NotArchivedSizeFormatted = VB6.Format(mlSizeLeftToArchive / 1024, "###,###,##0.##") & " GB"
            Else
                NotArchivedSizeFormatted = VB6.Format(mlSizeLeftToArchive, "###,###,##0") & " MB"
            End If
        End Get
    End Property

    Public ReadOnly Property NotArchivedSize() As Integer
        Get
            'Return the total size of the video files not yet archived
            NotArchivedSize = mlSizeLeftToArchive
        End Get
    End Property

    Public ReadOnly Property TotalVideoFiles() As Integer
        Get
            'Return the total number of video files on disk
            TotalVideoFiles = mlTotalFiles
        End Get
    End Property

    Public ReadOnly Property TotalVideoFilesFormatted() As String
        Get
            'Return the total number of video files on disk with number formatting
            TotalVideoFilesFormatted = VB6.Format(CStr(mlTotalFiles), "###,###,##0")
        End Get
    End Property

    Public ReadOnly Property RecordedVideoSizeFormatted() As String
        Get
            'Return the size of all the files on disk formatted as string with byte information
            If mlRecordedVideoSize >= 1000 Then
                RecordedVideoSizeFormatted = VB6.Format(mlRecordedVideoSize / 1024, "###,###,##0.##") & " GB"
            Else
                RecordedVideoSizeFormatted = VB6.Format(mlRecordedVideoSize, "###,###,##0") & " MB"
            End If
        End Get
    End Property

    Public ReadOnly Property RecordedVideoSize() As Integer
        Get
            'Return the size of all the files on disk
            RecordedVideoSize = mlRecordedVideoSize
        End Get
    End Property

    Public ReadOnly Property NumberNotArchived() As Integer
        Get
            'Return the total number of files not archived
            NumberNotArchived = mlNumLeftToArchive
        End Get
    End Property

    Public ReadOnly Property NumberNotArchivedFormatted() As String
        Get
            'Return the total number of files not archived formatted with number formatting
            NumberNotArchivedFormatted = VB6.Format(CStr(mlNumLeftToArchive), "###,###,##0")
        End Get
    End Property

    Public ReadOnly Property ArchiveSizeFormatted() As String
        Get
            ' Same rule as TotalSizeFormatted: 1000 MB or more is shown in GB, divided by 1024.
            If mlSizeOfArchive >= 1000 Then
                ArchiveSizeFormatted = VB6.Format(mlSizeOfArchive / 1024, "###,###,##0.##") & " GB"
            Else
                ArchiveSizeFormatted = VB6.Format(mlSizeOfArchive, "###,###,##0") & " MB"
            End If
        End Get
    End Property

    Public ReadOnly Property ArchiveSize() As Integer
        Get
            'Return the total size of the archive
            ArchiveSize = mlSizeOfArchive
        End Get
    End Property

    Public ReadOnly Property NumberArchiveFiles() As Integer
        Get
            'Return the total number of files in the archive set
            NumberArchiveFiles = mlTotalFilesArchived
        End Get
    End Property

    Public ReadOnly Property NumberArchiveFilesFormatted() As String
        Get
            'Return the total number of files in the archive set formatted wtih number formatting
            NumberArchiveFilesFormatted = VB6.Format(CStr(mlTotalFilesArchived), "###,###,##0")
        End Get
    End Property

    Public Property System_Renamed() As dsSystem
        Get
            System_Renamed = mobjMySystem
        End Get
        Set(ByVal Value As dsSystem)
            'Set the private code system variable
            mobjMySystem = Value
        End Set
    End Property

    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            'Return the private connection object reference
            ConnectionInfo = mobjMyConnection
        End Get
    End Property

    ''' <summary>
    ''' The VB Collection takes either the tape label as key or a 1-based position.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsTape
        Get
            'Return one of the objects in the collection based on the
            'Item of unique key passed in
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            'Return the total number of objects in the collection
            Count = mCol.Count
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function

    Public Sub UndoChanges()
        Dim Ti As dsTape

        'Rollback any changes on any tapes that need it
        For Each Ti In mCol
            Ti.UndoChanges()
        Next
    End Sub

    Public Function Changed() As Boolean
        Dim Ti As dsTape
        Dim bAnswer As Boolean

        bAnswer = False
        For Each Ti In mCol
            If Ti.Changed Then
                bAnswer = True
                Exit For
            End If
        Next
        ' After Exit For, the loop variable still refers to the changed tape, so it is cleared
        ' here.
        If Not Ti Is Nothing Then Ti = Nothing
        Changed = bAnswer
    End Function

    Private Sub ReSort()
        On Error GoTo ErrorHandler

        Dim Ti As dsTape
        Dim bDefine As Boolean
        Dim siIndex As Short

        'Return quickly if there is nothing to sort.
        If mCol.Count <= 0 Then
            Exit Sub
        End If

        ' The work recordset is rebuilt only on the first sort, after a tape is saved, or when a
        ' tape has unsaved edits.
        ' Otherwise the rows from the last rebuild are re-sorted as they are and no tape values
        ' are read again.
        If mrecSortWork Is Nothing Or Changed() Then
            mrecSortWork = New ADODB.Recordset
            bDefine = True
        Else
            bDefine = False
        End If

        With mrecSortWork
            If bDefine Then
                ' A disconnected client-side recordset lets Sort run in memory with no database
                ' round trip.
                .ActiveConnection = Nothing
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                .LockType = ADODB.LockTypeEnum.adLockBatchOptimistic
                .Fields.Append("MediaLabel", 200, 128)
                .Fields.Append("Status", 200, 128)
                .Fields.Append("Files", ADODB.DataTypeEnum.adBigInt)
                .Fields.Append("Formated", ADODB.DataTypeEnum.adDate)
                .Fields.Append("WriteProtected", ADODB.DataTypeEnum.adBoolean)
                .Fields.Append("Available", ADODB.DataTypeEnum.adBoolean)
                .Fields.Append("SpaceUsed", ADODB.DataTypeEnum.adBigInt)
                .Fields.Append("OldestFile", ADODB.DataTypeEnum.adDate)
                .Fields.Append("RecentFile", ADODB.DataTypeEnum.adDate)
                .Fields.Append("OAvailable", ADODB.DataTypeEnum.adBoolean)
                .Fields.Append("OProtected", ADODB.DataTypeEnum.adBoolean)
            End If

            If bDefine Then
                .Open()

                For Each Ti In mCol
                    'Add to a support resultset the original values in the collection
                    .AddNew()
                    ' The original flags are kept in the recordset so the rebuilt tapes can still
                    ' tell what changed.
                    .Fields.Item("OAvailable").Value = Ti.OriginalAvailable
                    .Fields.Item("OProtected").Value = Ti.OriginalProtected
                    .Fields.Item("MediaLabel").Value = Ti.Label
                    .Fields.Item("Status").Value = Ti.Status
                    .Fields.Item("Files").Value = Ti.NumVideoFiles
                    .Fields.Item("WriteProtected").Value = Ti.WriteProtected
                    .Fields.Item("Available").Value = Ti.Available
                    .Fields.Item("SpaceUsed").Value = Ti.SpaceUsed
                    If IsDate(Ti.OldestFile) Then
                        .Fields.Item("OldestFile").Value = CDate(Ti.OldestFile)
                    Else
                        .Fields.Item("OldestFile").Value = CDate("1/1/1900")
                    End If
                    If IsDate(Ti.MostRecentFile) Then
                        .Fields.Item("RecentFile").Value = CDate(Ti.MostRecentFile)
                    Else
                        .Fields.Item("RecentFile").Value = CDate("1/1/1900")
                    End If
                    If IsDate(Ti.Formatted) Then
                        .Fields.Item("Formated").Value = CDate(Ti.Formatted)
                    Else
                        ' Non-date text is stored as an early sentinel date so it sorts before
                        ' every real date, in the order MISSING, NO, UNKNOWN, then any other text.
                        ' The rebuild loop below turns these dates back into text.
                        Select Case Ti.Formatted
                            Case "MISSING"
                                .Fields.Item("Formated").Value = CDate("1/1/1900")
                            Case "NO"
                                .Fields.Item("Formated").Value = CDate("1/1/1950")
                            Case "UNKNOWN"
                                .Fields.Item("Formated").Value = CDate("1/1/1960")
                            Case Else
                                .Fields.Item("Formated").Value = CDate("1/1/1970")
                        End Select
                    End If
                    .Update()
                Next
            End If

            'Sort the recordset based on the information selected
            Select Case mSortBy
                Case dsTapeSortBy.dsSortByFormated
                    .Sort = "Formated"
                Case dsTapeSortBy.dsSortByLabel
                    .Sort = "MediaLabel"
                Case dsTapeSortBy.dsSortByStatus
                    ' Formated is the tie-breaker, so tapes with equal status, space or file count
                    ' keep format-date order.
                    .Sort = "Status, Formated "
                Case dsTapeSortBy.dsSortByTapeSize
                    .Sort = "SpaceUsed, Formated "
                Case dsTapeSortBy.dsSortByFiles
                    .Sort = "Files, Formated "
            End Select

            'Create an new collection
            mCol = New Collection

            'Move to the firs record
            .MoveFirst()

            'Loop through each object until the end of the file
            siIndex = 0
            Do While Not .EOF
                siIndex = siIndex + 1
                Ti = New dsTape

                Ti.Available = .Fields.Item("Available").Value
                Ti.Label = .Fields.Item("MediaLabel").Value
                Ti.Status = .Fields.Item("Status").Value
                ' Tapes rebuilt here get their original available and protected flags from the
                ' recordset, not from MakeCopy.
                Ti.OriginalAvailable = .Fields.Item("OAvailable").Value
                Ti.OriginalProtected = .Fields.Item("OProtected").Value
                Ti.NumVideoFiles = .Fields.Item("Files").Value
                ' RowNum is renumbered 1..n in the new sort order. siIndex is a Short, so more
                ' than 32,767 tapes would overflow.
                Ti.RowNum = siIndex
                Ti.SpaceUsed = .Fields.Item("SpaceUsed").Value
                Ti.WriteProtected = .Fields.Item("WriteProtected").Value
                ' 1/1/1900 marks a missing or non-date value, so any such value comes back as "No
                ' Data", whatever text it held.
                If .Fields.Item("RecentFile").Value = CDate("1/1/1900") Then
                    Ti.MostRecentFile = "No Data"
                Else
                    Ti.MostRecentFile = .Fields.Item("RecentFile").Value
                End If
                If .Fields.Item("OldestFile").Value = CDate("1/1/1900") Then
                    Ti.OldestFile = "No Data"
                Else
                    Ti.OldestFile = .Fields.Item("OldestFile").Value
                End If
                ' This reverses the sentinel mapping. Any unrecognised text comes back as "ERROR",
                ' and a real format date equal to a sentinel comes back as that sentinel's text.
                Select Case .Fields.Item("Formated").Value
                    Case CDate("1/1/1900")
                        Ti.Formatted = "MISSING"
                    Case CDate("1/1/1950")
                        Ti.Formatted = "NO"
                    Case CDate("1/1/1960")
                        Ti.Formatted = "UNKNOWN"
                    Case CDate("1/1/1970")
                        Ti.Formatted = "ERROR"
                    Case Else
                        Ti.Formatted = .Fields.Item("Formated").Value
                End Select

                'Add the object to the collection
                mCol.Add(Ti, Ti.Label)

                'Go for the next record
                .MoveNext()
            Loop
        End With
ExitHandler:
        If Not Ti Is Nothing Then Ti = Nothing
        Exit Sub

ErrorHandler: 
        Err.Raise(Err.Number, Err.Source & "->dsTapes.ReSort", Err.Description)
        Resume ExitHandler
    End Sub

    Public Sub Refresh()
        GetData()
    End Sub

    Friend Sub GetData()

    End Sub

    Friend Function LabelExists(ByRef MediaLabel As String) As Boolean
        Dim Ti As dsTape

        On Error GoTo Error_Renamed

        ' Collection.Item raises when the key is absent. Any error here, not only a missing key,
        ' is reported as False.
        Ti = mCol.Item(MediaLabel)
        Ti = Nothing
        LabelExists = True

        Exit Function

Error_Renamed:
        LabelExists = False
    End Function

    Private Sub AddByObj(ByRef objTape As dsTape)
        'Add the project object to the collection
        mCol.Add(objTape, objTape.Label)
    End Sub

    Private Sub Add(ByRef Label As String, ByRef Formated As String, ByRef Status As String, ByRef MostRecentFile As String, ByRef OldestFile As String, ByRef NumVideoFiles As Integer, ByRef SpaceUsed As Integer, ByRef Available As Boolean, ByRef WriteProtected As Boolean, ByRef Row As Short)
        'create a new object
        Dim objNewMember As New dsTape

        'set the properties passed into the method
        With objNewMember
            .Label = Label
            .Formatted = Formated
            .Status = Status
            .MostRecentFile = MostRecentFile
            .OldestFile = OldestFile
            .NumVideoFiles = NumVideoFiles
            .SpaceUsed = SpaceUsed
            .RowNum = Row
            .Available = Available
            .WriteProtected = WriteProtected
        End With

        'Make a copy of the item added for Undo purposes
        objNewMember.MakeCopy()

        'Add the object to the collecgtion
        mCol.Add(objNewMember, Label)

        'Clean up
        objNewMember = Nothing
    End Sub

    Private Function ConnectionInfoValid() As Boolean
        If mobjMyConnection Is Nothing Then
            ConnectionInfoValid = False
        Else
            With mobjMyConnection
                ' Credentials and address are copied from the system object on every check.
                ' System_Renamed must be set first, or this line fails on Nothing.
                .UserName = mobjMySystem.UserID
                .Password = mobjMySystem.Password
                .ServerIP = mobjMySystem.TCPIPAddress
            End With
            ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid
        End If
    End Function

    Private Sub Remove(ByRef vntIndexKey As Object)
        'Remove the requested item from the collection
        mCol.Remove(vntIndexKey)
    End Sub

    Private Sub Class_Initialize_Renamed()
        'Create a new collection object
        mCol = New Collection
        mobjMyConnection = New clsMyConnection

        'Initialize the summary information
        mlTotalFilesArchived = 0
        mlSizeOfArchive = 0
        mlNumLeftToArchive = 0
        mlRecordedVideoSize = 0
        mlTotalFiles = 0
        mlSizeLeftToArchive = 0
        mlTotalSize = 0
        'Initialize the sort method
        mSortBy = dsTapeSortBy.dsSortByFormated
        msAsOf = ""
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Friend Sub PrepareDestroy()
        'Prepare the object for destruction
        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If
        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If
        ' After this, Count, Item and enumeration fail until a new instance is created.
        mCol = Nothing
    End Sub

    Private Sub Class_Terminate_Renamed()
        'Release the collection object
        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If
        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If
        mCol = Nothing
    End Sub
End Class
