' Reads information about a SQL Server database through a clsMyConnection and exposes it to
' callers, alongside small data classes for its results. dsDatabaseInfo answers SQL Server
' version, database version and upgrade history queries. Every query first passes through
' ConnectionInfoValid, which copies the user, password and server address from the dsSystem object
' into the connection, so System_Renamed must be assigned before the first query. Version strings
' are cached in fields once non-blank, and upgrade history rows become dsDBUpgradeLog entries held
' by a dsDBUpgradeLogs collection. dsActiveAlertEmailAccount separately holds image and flag
' settings for an alert email account and validates most values as they are set.
Imports ADODB

''' <summary>
''' Each instance owns one connection object, and its version caches and upgrade log belong to that
''' instance only, so a new instance queries the database again.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsDatabaseInfo_NET.dsDatabaseInfo")>
Public Class dsDatabaseInfo
	''' <summary>
	''' Source of the credentials and server address; it is read on every query but never set by the
	''' constructor.
	''' </summary>
	Private mobjMySystem As dsSystem
	Private mobjMyConnection As clsMyConnection
	''' <summary>
	''' Nothing until the first UpgradeLog call; InitDBUpgradeLog then replaces it with a freshly
	''' filled collection.
	''' </summary>
	Private mobjUpgradeLog As dsDBUpgradeLogs
	'Error logging-related variables
	Private mlngErrNumber As Integer
	Private mstrErrDescription As String
	Private mstrErrSource As String
	''' <summary>
	''' Both caches start as empty strings, and a blank value means not yet fetched, so a fetch that
	''' comes back blank is retried on the next call.
	''' </summary>
	Private msSQLServerVersion As String
	Private msDatabaseVersion As String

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
	''' Rebuilds mobjUpgradeLog from every row of DB_UpgradeLog. The old log is discarded before the
	''' query, so if the connection is invalid or the query fails, the object is left holding an
	''' empty collection rather than stale entries.
	''' </summary>
	Private Sub InitDBUpgradeLog()
		'This sub will attempt to retrieve the upgrade history from the database
		Dim rsUpgrade As Recordset
		Dim bValid As Boolean
		
		'make sure we start with a new log entry setup
		mobjUpgradeLog = New dsDBUpgradeLogs
		
		On Error GoTo ErrorHandler
		rsUpgrade = Nothing 'set as nothing to start with
		If ConnectionInfoValid() Then
            rsUpgrade = mobjMyConnection.GetRecordsetFromSQL("select * from DB_UpgradeLog", False)
			'Add each record to the object
			If Not rsUpgrade Is Nothing Then
				With rsUpgrade
					While Not .EOF
						' A row is kept only when all five columns are non-null; for example, a
						' row with no ScriptName is skipped and never appears in the log.
						bValid = True
						If IsDBNull(.Fields("UpgradeDate").Value) Then bValid = False
						If IsDBNull(.Fields("UpgradeFrom").Value) Then bValid = False
						If IsDBNull(.Fields("UpgradeTo").Value) Then bValid = False
						If IsDBNull(.Fields("ScriptName").Value) Then bValid = False
						If IsDBNull(.Fields("UpgradeBy").Value) Then bValid = False
						If bValid = True Then
							mobjUpgradeLog.Add(.Fields("UpgradeDate").Value, .Fields("UpgradeFrom").Value, .Fields("UpgradeTo").Value, .Fields("ScriptName").Value, .Fields("UpgradeBy").Value)
						End If
						.MoveNext()
					End While
				End With
			End If
		End If
		
' The recordset is closed here on success as well as in the error path, so its cursor is released
' before returning.
ExitProc: 
		If Not (rsUpgrade Is Nothing) Then
			rsUpgrade.Close()
			rsUpgrade = Nothing
		End If
		Exit Sub
ErrorHandler: 
		mlngErrNumber = Err.Number
		mstrErrDescription = Err.Description
		mstrErrSource = Err.Source
		If Not (rsUpgrade Is Nothing) Then
			rsUpgrade.Close()
			rsUpgrade = Nothing
		End If
		Err.Raise(mlngErrNumber, mstrErrSource, mstrErrDescription)
		Resume ExitProc
		
	End Sub
	Private Function GetMSSQLServerVerion() As String
		'Returns version supplied by MS-SQL Command @@version
		Dim szResult As String
		
		Dim rsResult As Recordset
        rsResult = Nothing
		On Error GoTo ErrorHandler
		
		szResult = ""
		If ConnectionInfoValid() Then
		    'SQL String to Get version
		    rsResult = mobjMyConnection.GetRecordsetFromSQL("select @@version SQLVer", False)
			If Not rsResult Is Nothing Then
				With rsResult
					While Not .EOF
						If IsDBNull(.Fields("SQLVer").Value) Then
							szResult = ""
						Else
							szResult = .Fields("SQLVer").Value
						End If
						
						.MoveNext()
					End While
				End With
			End If
		End If
		
ExitProc: 
		GetMSSQLServerVerion = szResult
		If Not (rsResult Is Nothing) Then
			rsResult.Close()
			rsResult = Nothing
		End If
		Exit Function
ErrorHandler: 
		mlngErrNumber = Err.Number
		mstrErrDescription = Err.Description
		mstrErrSource = Err.Source
		If Not (rsResult Is Nothing) Then
			rsResult.Close()
			rsResult = Nothing
		End If
		Err.Raise(mlngErrNumber, mstrErrSource, mstrErrDescription)
		Resume ExitProc
	End Function
	Private Function GetDBVersion() As String
		'Returns version supplied by database
		On Error GoTo ErrorHandler
		Dim szResult As String
		
        Dim SQLRow As DataRow

        szResult = ""
		' Calls sp_DatabaseVersion and reads the DatabaseVersion column of the first result table.
		' As with the server version, the last row wins, and null or no rows yield an empty
		' string. The Using block disposes the DataSet even when the read raises.
		If ConnectionInfoValid() Then
            'Get the version through the sp_DatabaseVersion stored procedure
            Using SQLResult As DataSet = mobjMyConnection.GetDataSetFromSQL("sp_DatabaseVersion", False)
                If SQLResult.Tables.Count > 0 Then
                    For Each SQLRow In SQLResult.Tables(0).Rows
                        If IsDBNull(SQLRow("DatabaseVersion")) Then
                            szResult = ""
                        Else
                            szResult = SQLRow("DatabaseVersion").ToString
                        End If
                    Next
                End If
            End Using
        End If

ExitProc: 
		GetDBVersion = szResult
		Exit Function
ErrorHandler: 
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume ExitProc
	End Function
	Public Function UpgradeLog() As dsDBUpgradeLogs
		On Error GoTo ErrorHandler
		
		
		' Reloads when the log was never loaded or came back empty, so a database with no valid
		' upgrade rows is queried again on every call.
		If mobjUpgradeLog Is Nothing Then
			'First time in so get the current upgrade history for the database...
			InitDBUpgradeLog()
		ElseIf mobjUpgradeLog.Count() = 0 Then 
			'Nothing in the object???? try to initialize again
			InitDBUpgradeLog()
		End If
		
		'return it either way
		UpgradeLog = mobjUpgradeLog
		
		Exit Function
ErrorHandler: 
		mlngErrNumber = Err.Number
		mstrErrDescription = Err.Description
		mstrErrSource = Err.Source
		
		Err.Raise(mlngErrNumber, mstrErrSource & "->" & "System.DatabaseInfo.DatabaseVersion Method", mstrErrDescription)
		
		Exit Function
	End Function
	Public Function SQLServerVersion() As String
		On Error GoTo ErrorHandler
		
		' The value is cached untrimmed, but blankness is tested after trimming, so a
		' whitespace-only result counts as not fetched.
		If Trim(msSQLServerVersion) = "" Then
			'First time in for this instance of object so get the version now
			msSQLServerVersion = GetMSSQLServerVerion()
		End If
		
		SQLServerVersion = msSQLServerVersion
		
		Exit Function
ErrorHandler: 
		mlngErrNumber = Err.Number
		mstrErrDescription = Err.Description
		mstrErrSource = Err.Source
		
		Err.Raise(mlngErrNumber, mstrErrSource & "->" & "System.DatabaseInfo.DatabaseVersion Method", mstrErrDescription)
		
		Exit Function
	End Function
	''' <summary>
	''' Compares two dotted versions by stripping everything but digits and comparing the resulting
	''' whole numbers. For example, 2.1.5 becomes 215 and 2.2 becomes 22, so 2.1.5 is reported as at
	''' least 2.2. Blank input returns False, and any failure, such as a digit string too large for
	''' Long, goes to ErrorProc, which also returns False.
	''' </summary>
	Private Function DBVersionCheck(ByRef CurrentVersion As String, ByRef CheckVersion As String) As Boolean
		On Error GoTo ErrorProc
		
		Dim lCurrentVersion As Long
		Dim iCounter As Short
		Dim lCheckVersion As Long
		Dim szVersion As String
		Dim szCurrentVersion As String
		szCurrentVersion = ""
		szVersion = ""
		If Trim(CurrentVersion) = "" Or Trim(CheckVersion) = "" Then
			DBVersionCheck = False
			Exit Function
		End If
		
		'take current database and make up numeric value
		For iCounter = 1 To CShort(Len(CurrentVersion))
			If Not (Mid(CurrentVersion, iCounter, 1) = ".") And IsNumeric(Mid(CurrentVersion, iCounter, 1)) Then
				szVersion = szVersion & Mid(CurrentVersion, iCounter, 1)
			End If
		Next 
		If IsNumeric(szVersion) Then
			lCurrentVersion = CLng(szVersion)
		Else
			lCurrentVersion = 0
		End If
		'Now do the same for the supplied parameter
		For iCounter = 1 To CShort(Len(CheckVersion))
			If Not (Mid(CheckVersion, iCounter, 1) = ".") And IsNumeric(Mid(CheckVersion, iCounter, 1)) Then
				szCurrentVersion = szCurrentVersion & Mid(CheckVersion, iCounter, 1)
			End If
		Next 
		If IsNumeric(szCurrentVersion) Then
			lCheckVersion = CLng(szCurrentVersion)
		Else
			lCheckVersion = 0
		End If
		
		' True when the current number is equal to or greater than the required one.
		DBVersionCheck = CBool(lCurrentVersion >= lCheckVersion)
		
		Exit Function
ErrorProc: 
		DBVersionCheck = False
		Exit Function
		
	End Function
	Public Function DatabaseVersion() As String
		On Error GoTo ErrorHandler
		
		' Only a non-blank result is cached, in trimmed form; until then each call queries the
		' database again.
		If Trim(msDatabaseVersion) = "" Then
			'First time in so set default and get version
			DatabaseVersion = "Unable to Determine"
			DatabaseVersion = GetDBVersion()
			'Save for future
			msDatabaseVersion = Trim(DatabaseVersion)
		Else
			DatabaseVersion = msDatabaseVersion
		End If
		
		Exit Function
ErrorHandler: 
		mlngErrNumber = Err.Number
		mstrErrDescription = Err.Description
		mstrErrSource = Err.Source
		
		Err.Raise(mlngErrNumber, mstrErrSource & "->" & "System.DatabaseInfo.DatabaseVersion Method", mstrErrDescription)
		
		Exit Function
	End Function
	''' <summary>
	''' Returns False for a blank requirement without touching the database. Otherwise it fetches
	''' the cached or fresh database version and hands the comparison to modMain.DBVersionCheck,
	''' rethrowing any error with this method's name appended to the source.
	''' </summary>
	Public Function DatabaseVersionCheck(ByRef CheckVersion As String) As Boolean
		'This function will check the database version to the supplied entry
		On Error GoTo ErrorProc
		
		Dim szCheckDBVersion As String
		
		If Trim(CheckVersion) = "" Then
			DatabaseVersionCheck = False
			Exit Function
		End If
		
		DatabaseVersionCheck = False
		szCheckDBVersion = DatabaseVersion()
		DatabaseVersionCheck = dalteVia.modMain.DBVersionCheck(szCheckDBVersion, CheckVersion)
		
		Exit Function
ErrorProc: 
		mlngErrNumber = Err.Number
		mstrErrDescription = Err.Description
		mstrErrSource = Err.Source
		
		Err.Raise(mlngErrNumber, mstrErrSource & "->" & "System.DatabaseInfo.DatabaseVersionCheck Method", mstrErrDescription)
		
		Exit Function
	End Function
	''' <summary>
	''' Pushes the current UserID, Password and TCPIPAddress from the system object into the
	''' connection before asking the connection whether it is usable, so credential changes take
	''' effect on the next query. It reads mobjMySystem whenever a connection exists, so
	''' System_Renamed must be set first.
	''' </summary>
	Private Function ConnectionInfoValid() As Boolean
		If mobjMyConnection Is Nothing Then
			ConnectionInfoValid = False
		Else
			'Synchronize the system info into the connection...
			With mobjMyConnection
				.UserName = mobjMySystem.UserID
				.Password = mobjMySystem.Password
				.ServerIP = mobjMySystem.TCPIPAddress
			End With
			
			ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid()
		End If
		
	End Function
	
	''' <summary>
	''' Every instance gets its own new connection, while the system object is left unset for the
	''' caller to supply.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		msDatabaseVersion = "" 'start fresh
		msSQLServerVersion = "" 'start fresh
		mobjMyConnection = New clsMyConnection
		mobjUpgradeLog = Nothing
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	''' <summary>
	''' Sets the UseTrustedConnection flag on the connection created by the constructor;
	''' PrepareDestroy releases that connection.
	''' </summary>
	Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
		mobjMyConnection.UseTrustedConnection = _useTrusted
	End Sub
	
	''' <summary>
	''' After this call ConnectionInfoValid returns False, so the version and log methods return
	''' empty results instead of querying.
	''' </summary>
	Friend Sub PrepareDestroy()
		'shut down all instantiated objects to speed up uninitilization
		If Not mobjUpgradeLog Is Nothing Then
			mobjUpgradeLog = Nothing
		End If
		If Not mobjMySystem Is Nothing Then
			mobjMySystem = Nothing
		End If
		If Not mobjMyConnection Is Nothing Then
			mobjMyConnection = Nothing
		End If
	End Sub
	Private Sub Class_Terminate_Renamed()
		If Not mobjUpgradeLog Is Nothing Then
			mobjUpgradeLog = Nothing
		End If
		If Not mobjMySystem Is Nothing Then
			mobjMySystem = Nothing
		End If
		If Not mobjMyConnection Is Nothing Then
			mobjMyConnection = Nothing
		End If
	End Sub
End Class
''' <summary>
''' One row of DB_UpgradeLog as plain public fields, filled in by dsDBUpgradeLogs.Add.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsDBUpgradeLog_NET.dsDBUpgradeLog")>
Public Class dsDBUpgradeLog
	'The following represent the entries in the table DB_Upgradelog
	Public UpgradeDate As Date
	Public UpgradeFrom As String
	Public UpgradeTo As String
	Public ScriptName As String
	Public UpgradeBy As String
	
	''' <summary>
	''' Builds one tab-separated line. Date text longer than 14 characters gets two tabs before From
	''' and shorter text gets three, so the From column lines up at tab stops either way.
	''' </summary>
	Public Function Summary() As String
		'Returns a string rep of the upgrade entry
		If Len(CStr(UpgradeDate)) > 14 Then
			Summary = CStr(UpgradeDate) & Chr(9) & Chr(9) & "From: " & UpgradeFrom & Chr(9) & "To: " & UpgradeTo & Chr(9) & ScriptName & Chr(9) & Chr(9) & "By: " & UpgradeBy
		Else
			Summary = CStr(UpgradeDate) & Chr(9) & Chr(9) & Chr(9) & "From: " & UpgradeFrom & Chr(9) & "To: " & UpgradeTo & Chr(9) & ScriptName & Chr(9) & Chr(9) & "By: " & UpgradeBy
		End If
	End Function
	
	Private Sub Class_Initialize_Renamed()
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	
	Private Sub Class_Terminate_Renamed()
	End Sub
End Class
<System.Runtime.InteropServices.ProgId("dsDBUpgradeLogs_NET.dsDBUpgradeLogs")>
Public Class dsDBUpgradeLogs
	Implements System.Collections.IEnumerable
	'local variable to hold collection
    Private mCol As Collection

    ''' <summary>
    ''' Copies the five values into a new entry and appends it without a key, so entries keep the
    ''' order in which rows were read and can be fetched only by position.
    ''' </summary>
    Public Sub Add(ByVal UpgradeDate As Date, ByVal UpgradeFrom As String, ByVal UpgradeTo As String, ByVal ScriptName As String, ByVal UpgradeBy As String)
		Dim objNewMember As New dsDBUpgradeLog
		With objNewMember
			.ScriptName = ScriptName
			.UpgradeBy = UpgradeBy
			.UpgradeDate = UpgradeDate
			.UpgradeFrom = UpgradeFrom
			.UpgradeTo = UpgradeTo
		End With
		
		'Add to collection
		mCol.Add(objNewMember)
		
		objNewMember = Nothing
	End Sub
	
	Public Function Count() As Integer
		'used when retrieving a number of objects from
		'the collection. Note: the property is read only
		Count = mCol.Count()
	End Function
	''' <summary>
	''' Enumerates the underlying Collection directly, so For Each over this object yields
	''' dsDBUpgradeLog items.
	''' </summary>
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		GetEnumerator = mCol.GetEnumerator
	End Function
	''' <summary>
	''' Collection indices are 1-based, so Item(1) is the first entry. Since Add assigns no keys, a
	''' string key finds nothing and the Collection raises an error.
	''' </summary>
	Public Function Item(ByRef vntIndexKey As Object) As dsDBUpgradeLog
		'used when referencing an element in the collection
		'vntIndexKey contains either the Index or Key to the collection,
		'this is why it is declared as a Variant
		'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
        Item = mCol.Item(vntIndexKey)
	End Function
	
	Private Sub Class_Initialize_Renamed()
		'creates the collection when this class is created
		mCol = New Collection
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	
	Private Sub Class_Terminate_Renamed()
		mCol = Nothing
	End Sub
End Class
''' <summary>
''' The constructor defaults give a 352x240 JPEG at quality 50 with the account not active.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsActiveAlertEmailAccount_NET.dsActiveAlertEmailAccount")>
Public Class dsActiveAlertEmailAccount
	'This object represents a setup of email accounts to be used when processing Active Alarms. This is related to
	'a special case for handling GuardM/US alarms to send email in the format desired by a customer
	'The object has related tables in ServerControl: EmailActiveAlertAccount
	
	Private msAccountName As String
	Private miSeverity As Short
	Private miFlags As Short
	Private miImageType As Short
	Private miWidth As Short
	Private miHeight As Short
	Private miQuality As Short
	
	Public Enum dsAE_Flags
		dsAE_NotActive = 0
		dsAE_EmailOnly = 1
		dsAE_EmailImage = 2
	End Enum
	Public Enum dsAE_ImageType
		dsAEImageTypeJPEG = 1
	End Enum
    ''' <summary>
    ''' Values outside 1 to 100 are ignored and the previous quality is kept; for example, setting 0
    ''' leaves the default 50.
    ''' </summary>
    Public Property ImageQuality() As Short
        Get
            ImageQuality = miQuality
        End Get
        Set(ByVal Value As Short)
            If Value >= 1 And Value <= 100 Then
                miQuality = Value
            End If
        End Set
    End Property
	''' <summary>
	''' Resolution is derived from width and height rather than stored. Any pair other than the five
	''' listed, such as 320x240, reads back as dserCustom. The setter ignores dserCustom and any
	''' unlisted value, leaving the size unchanged.
	''' </summary>
	Public Property ImageResolution() As dsEmailCameraImage.dsEmailImageResolution
		Get
			ImageResolution = dsEmailCameraImage.dsEmailImageResolution.dserCustom
            If ImageWidth = 352 And ImageHeight = 240 Then ImageResolution = dsEmailCameraImage.dsEmailImageResolution.dser352x240
            If ImageWidth = 176 And ImageHeight = 120 Then ImageResolution = dsEmailCameraImage.dsEmailImageResolution.dser176x120
            If ImageWidth = 264 And ImageHeight = 180 Then ImageResolution = dsEmailCameraImage.dsEmailImageResolution.dser264x180
            If ImageWidth = 528 And ImageHeight = 360 Then ImageResolution = dsEmailCameraImage.dsEmailImageResolution.dser528x360

            If ImageWidth = 704 And ImageHeight = 480 Then ImageResolution = dsEmailCameraImage.dsEmailImageResolution.dser704x480
        End Get
        Set(ByVal Value As dsEmailCameraImage.dsEmailImageResolution)
            'supports setting height and width for resolution
            If Value = dsEmailCameraImage.dsEmailImageResolution.dser176x120 Then
                ImageWidth = 176
                ImageHeight = 120
            End If

            If Value = dsEmailCameraImage.dsEmailImageResolution.dser264x180 Then
                ImageWidth = 264
                ImageHeight = 180
            End If

            If Value = dsEmailCameraImage.dsEmailImageResolution.dser352x240 Then
                ImageWidth = 352
                ImageHeight = 240
            End If

            If Value = dsEmailCameraImage.dsEmailImageResolution.dser528x360 Then
                ImageWidth = 528
                ImageHeight = 360
            End If

            If Value = dsEmailCameraImage.dsEmailImageResolution.dser704x480 Then
                ImageWidth = 704
                ImageHeight = 480
            End If
        End Set
    End Property

    ''' <summary>
    ''' Height and width accept any Short without checks; a custom size is set through these two
    ''' properties directly.
    ''' </summary>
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

    Public Property ImageType() As dsAE_ImageType
        Get
            ImageType = miImageType
        End Get
        Set(ByVal Value As dsAE_ImageType)
            ' Only JPEG is accepted; any other value is ignored and the previous type kept.
            If Value = dsAE_ImageType.dsAEImageTypeJPEG Then
                miImageType = Value
            End If
        End Set
    End Property

    Public Property Severity() As Short
        Get
            Severity = miSeverity
        End Get
        Set(ByVal Value As Short)
            miSeverity = Value
        End Set
    End Property

    Public Property Flags() As dsAE_Flags
        Get
            ' A stored value outside 0 to 2 reads back as NotActive.
            If miFlags >= dsAE_Flags.dsAE_NotActive And miFlags <= dsAE_Flags.dsAE_EmailImage Then
                Flags = miFlags
            Else
                Flags = dsAE_Flags.dsAE_NotActive
            End If
        End Get
        Set(ByVal Value As dsAE_Flags)
            ' Only the three defined flags are stored; any other value leaves the previous setting
            ' in place.
            If Value = dsAE_Flags.dsAE_EmailImage Or Value = dsAE_Flags.dsAE_EmailOnly Or Value = dsAE_Flags.dsAE_NotActive Then
                miFlags = Value
            End If
        End Set
    End Property

    Public Property EmailAccount() As String
        Get
            EmailAccount = msAccountName
        End Get
        Set(ByVal Value As String)
            msAccountName = Value
        End Set
    End Property

    ''' <summary>
    ''' Size and quality go straight into the fields, while type and flags go through their property
    ''' setters and so pass their validation.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        'defaults
        miHeight = 240
        miWidth = 352
        miQuality = 50
        Me.ImageType = dsAE_ImageType.dsAEImageTypeJPEG
        Me.Flags = dsAE_Flags.dsAE_NotActive
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

End Class
