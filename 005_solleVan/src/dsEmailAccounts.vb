' Caches the shared email server settings and a keyed collection of email accounts, each with
' three message-level flags, and keeps both in step with a SQL database through stored procedures.
' GetData fills the cache from sp_GetEmailConfig and sp_GetEmailAccounts. SaveAccount,
' DeleteAccount and UpdateEmailConfigEx write to the database first and change the cache only
' after the write reports success. TestEmail, UpdateEmailConfigEx and GetData first go through
' ConnectionInfoValid, which copies credentials from the dsSystem object into the connection, so
' System_Renamed must be set before them. Every database method also requires
' DatabaseVersionCheck("2.2.0") to pass.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports ZalnoLin

<System.Runtime.InteropServices.ProgId("dsEmailAccounts_NET.dsEmailAccounts")> Public Class dsEmailAccounts
	Implements System.Collections.IEnumerable
	
	''' <summary>
	''' Holds the ReturnCode of the last row returned by sp_TestEmailConfig, or an empty string when
	''' the column was null or no test ran.
	''' </summary>
	Private msTestEmailReturnCode As String
	Public ReadOnly Property TestEmailReturnCode() As String
		Get
			TestEmailReturnCode = msTestEmailReturnCode
		End Get
	End Property
	''' <summary>
	''' Server settings cached by GetData and UpdateEmailConfigEx; every stored value is trimmed
	''' first.
	''' </summary>
	Private msEmailServer As String
	Private msEmailUserName As String
	Private msEmailPassword As String
	Private msEmailFrom As String
	
	''' <summary>
	''' Not created here; it supplies the login, server address, client IP, computer name and
	''' version check, so it must be assigned through System_Renamed before any database call.
	''' </summary>
	Private mobjMySystem As dsSystem
	''' <summary>
	''' Created by the constructor and shared by every database method; ConnectionInfo hands out
	''' this same object.
	''' </summary>
	Private mobjMyConnection As clsMyConnection
	
	''' <summary>
	''' Holds dsEmailAccount objects keyed by trimmed account name; Microsoft.VisualBasic.Collection
	''' compares keys without regard to case and raises an error on a duplicate key.
	''' </summary>
	Private mCol As Collection
	
	'UPGRADE_TODO: Procedure dsEmailAccounts.SetConnectionTrusted was upgraded to Sub and has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
	Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
		mobjMyConnection.UseTrustedConnection = _useTrusted
	End Sub
	
	Public Property EmailFrom() As String
		Get
			EmailFrom = msEmailFrom
		End Get
		Set(ByVal Value As String)
			' Only the cached value changes here; the next GetData or UpdateEmailConfigEx call
			' overwrites it.
			msEmailFrom = Trim(Value)
		End Set
	End Property
	
	Public ReadOnly Property EmailServer() As String
		Get
			EmailServer = msEmailServer
		End Get
	End Property
	
	Public ReadOnly Property EmailUserName() As String
		Get
			EmailUserName = msEmailUserName
		End Get
	End Property
	
	Public ReadOnly Property EmailPassword() As String
		Get
			EmailPassword = msEmailPassword
		End Get
	End Property
	
	Public Property System_Renamed() As dsSystem
		Get
			System_Renamed = mobjMySystem
		End Get
		Set(ByVal Value As dsSystem)
			mobjMySystem = Value
		End Set
	End Property
	
	''' <summary>
	''' Returns True only when the account is in the collection and the procedure returns at least
	''' one row. An account missing from the collection, or an empty result with no connection
	''' error, gives False without raising. A failed version check also gives False.
	''' </summary>
	Public Function TestEmail(ByVal AccountName As String) As Boolean
		On Error GoTo ErrorHandler
		Dim mAccount As dsEmailAccount
        Dim mRS As Recordset = Nothing
	    Dim mComputerName As String
	    Dim mIPAddress As String
	    Dim SQL As String
		
		' Cleared first so that a call which skips the query or fails does not leave the previous
		' call's code behind.
		msTestEmailReturnCode = ""
		If ConnectionInfoValid() Then
			With mobjMySystem.DatabaseInfo
				If .DatabaseVersionCheck("2.2.0") = True Then
                    mIPAddress = mobjMySystem.Environment.IPAddress
                    mComputerName = mobjMySystem.Environment.ComputerName
                    ' The lookup runs against the cache only, so the account must have been loaded
                    ' by GetData or added by SaveAccount beforehand.
                    If AccountExists((AccountName)) = True Then
                        mAccount = mCol.Item(Trim(AccountName))
                        ' sp_TestEmailConfig 
                        '   @OriginatingIP  varchar(24)
                        '   , @ComputerName nvarchar(50)
                        '	, @AccountName nvarchar(50)
                        '	, @ReportInfoMsgs bit = 0
                        '	, @ReportWarningMsgs bit = 0
                        '	, @ReportCriticalMsgs bit = 0
                        SQL = "sp_TestEmailConfig "
                        ' Arguments follow the parameter order listed above: IP, computer name,
                        ' account name, then the informational, warning and critical flags.
                        SQL = SQL & "'" & mIPAddress & "'"
                        SQL = SQL & ", N'" & mComputerName & "'"
                        SQL = SQL & ", N'" & Replace(Trim(AccountName), "'", "''") & "'"
                        ' CInt(True) is -1 in Visual Basic, so Math.Abs turns a flag into a bit
                        ' literal: True gives -1 then 1, and False gives 0.
                        SQL = SQL & ", " & Math.Abs(CInt(mAccount.InformationalMessages))
                        SQL = SQL & ", " & Math.Abs(CInt(mAccount.WarningMessages))
                        SQL = SQL & ", " & Math.Abs(CInt(mAccount.CriticalMessages))
                        mRS = mobjMyConnection.GetRecordsetFromSQL(SQL, False)
                        If mRS IsNot Nothing Then
                            ' Each row sets the result to True and overwrites the return code, so
                            ' with several rows the last row's ReturnCode is kept.
                            Do While mRS.EOF = False
                                TestEmail = True
                                If IsDBNull(mRS.Fields("ReturnCode").Value) Then
                                    msTestEmailReturnCode = ""
                                Else
                                    msTestEmailReturnCode = CStr(mRS.Fields("ReturnCode").Value)
                                End If
                                mRS.MoveNext()
                            Loop
                            mRS.Close()
                            mRS = Nothing
                        ElseIf mobjMyConnection.ErrorNumber <> 0 Then
                            TestEmail = False
                            Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource & "->dsEmailAccounts.TestEmail", mobjMyConnection.ErrorDescription)
                        End If
                    End If
                Else
                    TestEmail = False
				End If
			End With
		End If
		
		Exit Function
		
ErrorHandler: 
		' The recordset is closed before the error is re-raised to the caller with extra text
		' added to its source.
		If mRS IsNot Nothing Then
			mRS.Close()
			mRS = Nothing
		End If
		
        Err.Raise(Err.Number, Err.Source & "dsEmailAccounts.UpdateEmailConfig", Err.Description)
        Return False
	End Function
	
	Public Function UpdateEmailConfig(ByVal EmailServer As String, ByVal EmailUserName As String, ByVal EmailPassword As String) As Boolean
		' Passes an empty from-domain, so saving through this overload also clears the stored
		' EmailFrom.
		UpdateEmailConfig = UpdateEmailConfigEx(Trim(EmailServer), Trim(EmailUserName), Trim(EmailPassword), "")
	End Function
	Public Function UpdateEmailConfigEx(ByVal EmailServer As String, ByVal EmailUserName As String, ByVal EmailPassword As String, ByVal EmailFromDomain As String) As Boolean
		Dim blnOK As Boolean
		Dim SQL As String
		Dim NewEmailPassword As String
		Dim NewEmailUserName As String
		On Error GoTo ErrorHandler
		If ConnectionInfoValid() Then
			With mobjMySystem.DatabaseInfo
				If .DatabaseVersionCheck("2.2.0") Then
					blnOK = False
					' And binds tighter than Or, so this is true when the user name or the
					' password matches the cached one except for letter case. For example, a
					' cached "Admin" and a new "admin" match under LCase but differ raw, so the
					' first write stores empty credentials and the second write stores "admin".
					' Values that differ only in surrounding spaces are not caught, because both
					' sides are trimmed.
					If LCase(Trim(EmailUserName)) = LCase(Trim(msEmailUserName)) And Trim(EmailUserName) <> Trim(msEmailUserName) Or LCase(Trim(EmailPassword)) = LCase(Trim(msEmailPassword)) And Trim(EmailPassword) <> Trim(msEmailPassword) Then
						blnOK = True
						NewEmailUserName = ""
						NewEmailPassword = ""
					Else
						NewEmailUserName = Trim(EmailUserName)
						NewEmailPassword = Trim(EmailPassword)
					End If
					' First write: server, user name, password, from-domain, then the client IP.
					SQL = "sp_UpdateEmailConfig "
					SQL = SQL & "N'" & Replace(Trim(EmailServer), "'", "''") & "'"
					SQL = SQL & ", N'" & Trim(modGlobals.FixQuotes(NewEmailUserName)) & "'"
					SQL = SQL & ", N'" & Trim(modGlobals.FixQuotes(NewEmailPassword)) & "'"
					SQL = SQL & ", N'" & Trim(modGlobals.FixQuotes(EmailFromDomain)) & "'"
					SQL = SQL & ", '" & mobjMySystem.Environment.IPAddress & "'"
					' The cache follows the first write, so in the letter-case path user name and
					' password are briefly cached as empty strings.
					If mobjMyConnection.ExecSQLFull(SQL, False) Then
						msEmailServer = Trim(EmailServer)
						msEmailUserName = NewEmailUserName
						msEmailPassword = NewEmailPassword
						msEmailFrom = Trim(EmailFromDomain)
						UpdateEmailConfigEx = True
					Else
						' Err.Raise jumps to ErrorHandler, so on failure the second write is never
						' tried and the cache is left unchanged.
						blnOK = False
						UpdateEmailConfigEx = False
						Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource & "->dsEmailAccounts.UpdateEmailConfig", mobjMyConnection.ErrorDescription)
					End If
					
					' Reached only in the letter-case path chosen above.
					If blnOK Then
						SQL = "sp_UpdateEmailConfig "
						SQL = SQL & "N'" & Replace(Trim(EmailServer), "'", "''") & "'"
						' msEmailUserName and msEmailPassword hold what the first call wrote. This
						' second write stores what the caller passed, and the cache follows only
						' when it succeeds.
						SQL = SQL & ", N'" & Trim(modGlobals.FixQuotes(Trim(EmailUserName))) & "'"
						SQL = SQL & ", N'" & Trim(modGlobals.FixQuotes(Trim(EmailPassword))) & "'"
						SQL = SQL & ", N'" & Trim(modGlobals.FixQuotes(EmailFromDomain)) & "'"
						SQL = SQL & ", '" & mobjMySystem.Environment.IPAddress & "'"
						If Not mobjMyConnection.ExecSQLFull(SQL, False) Then
							UpdateEmailConfigEx = False
							Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource & "->dsEmailAccounts.UpdateEmailConfig", mobjMyConnection.ErrorDescription)
						Else
							msEmailUserName = Trim(EmailUserName)
							msEmailPassword = Trim(EmailPassword)
						End If
					End If
				Else
					UpdateEmailConfigEx = False
                    ' Unlike TestEmail, a failed version check raises error 100 here; ErrorHandler
                    ' re-raises it with the method name appended to its source.
                    Err.Raise(100, "dsEmailAccounts.UpdateEmailConfigEx", "Unsupported")
				End If
			End With
		Else
			' An unusable connection returns False without raising.
			UpdateEmailConfigEx = False
		End If
		
		
		Exit Function
		
ErrorHandler: 
		UpdateEmailConfigEx = False
		Err.Raise(Err.Number, Err.Source & "dsEmailAccounts.UpdateEmailConfigEx", Err.Description)
	End Function
	
	''' <summary>
	''' mCol is not cleared here, so a second call that returns an already loaded account name
	''' raises a duplicate key error from Collection.Add through Add.
	''' </summary>
	Friend Sub GetData()
		Dim SQL As String
		Dim mRS As ADODB.Recordset
		Dim msAccountName As String
		Dim mblnCriticalMsgs As Boolean
		Dim mblnInformationalMsgs As Boolean
		Dim mblnWarningMsgs As Boolean
		
        On Error GoTo ErrorHandler

		If ConnectionInfoValid() Then
			With mobjMySystem.DatabaseInfo
                If .DatabaseVersionCheck("2.2.0") Then
                    ' get the email login info first
                    SQL = "sp_GetEmailConfig"
                    ' EmailFrom is not reset, so when no config row comes back it keeps its
                    ' earlier value.
                    msEmailServer = ""
                    msEmailUserName = ""
                    msEmailPassword = ""
                    mRS = mobjMyConnection.GetRecordsetFromSQL(SQL, False)
                    If mRS IsNot Nothing Then
                        ' If the procedure returns several rows, the last row's values are the
                        ' ones kept.
                        Do While mRS.EOF = False
                            If IsDBNull(mRS.Fields("EmailServer").Value) = True Then
                                msEmailServer = ""
                            Else
                                msEmailServer = Trim(CStr(mRS.Fields("EmailServer").Value))
                            End If
                            If IsDBNull(mRS.Fields("EmailUserName").Value) = True Then
                                msEmailUserName = ""
                            Else
                                msEmailUserName = Trim(CStr(mRS.Fields("EmailUserName").Value))
                            End If

                            If IsDBNull(mRS.Fields("EmailPassword").Value) = True Then
                                msEmailPassword = ""
                            Else
                                msEmailPassword = Trim(CStr(mRS.Fields("EmailPassword").Value))
                            End If
                            If IsDBNull(mRS.Fields("EmailFrom").Value) = True Then
                                msEmailFrom = ""
                            Else
                                msEmailFrom = Trim(CStr(mRS.Fields("EmailFrom").Value))
                            End If
                            mRS.MoveNext()
                        Loop
                        mRS.Close()
                        mRS = Nothing
                    End If

                    ' sp_GetEmailAccounts
                    SQL = "sp_GetEmailAccounts"
                    mRS = mobjMyConnection.GetRecordsetFromSQL(SQL, False)
                    If Not mRS Is Nothing Then
                        Do While mRS.EOF = False
                            ' Names are trimmed so that they match the trimmed keys used by
                            ' AccountExists, SaveAccount and DeleteAccount.
                            msAccountName = Trim(mRS.Fields("AccountName").Value)
                            mblnCriticalMsgs = CBool(mRS.Fields("CriticalMessages").Value)
                            mblnInformationalMsgs = CBool(mRS.Fields("InformationalMessages").Value)
                            mblnWarningMsgs = CBool(mRS.Fields("WarningMessages").Value)
                            ' Rows with a blank name are skipped rather than added under an empty
                            ' key.
                            If msAccountName <> "" Then
                                Add(msAccountName, mblnCriticalMsgs, mblnInformationalMsgs, _
                                     mblnWarningMsgs)
                            End If
                            mRS.MoveNext()
                        Loop

                        mRS.Close()
                        mRS = Nothing
                    End If
                End If

            End With
        End If

        Exit Sub

ErrorHandler:
        ' ErrorHandler closes any open recordset before passing the error on with the method name
        ' added to its source.
        If Not mRS Is Nothing Then
            mRS.Close()
            mRS = Nothing
        End If
        Err.Raise(Err.Number, Err.Source & "dsEmailAccounts.GetData", Err.Description)
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' Adds to the cache only; nothing is written to the database. A duplicate key error from
    ''' mCol.Add is re-raised unchanged.
    ''' </summary>
    Private Sub Add(ByVal AccountName As String, ByVal CriticalMsg As Boolean, _
                ByVal InformationalMsg As Boolean, _
                ByVal WarningMsg As Boolean)
        Dim mAccount As dsEmailAccount
        On Error GoTo ErrorHandler
        mAccount = New dsEmailAccount
        With mAccount
            .AccountName = Trim(AccountName)
            .CriticalMessages = CriticalMsg
            .InformationalMessages = InformationalMsg
            .WarningMessages = WarningMsg
        End With
        mCol.Add(mAccount, Trim(AccountName))
        ' UPGRADE_NOTE: Object mAccount may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        mAccount = Nothing

        Exit Sub

ErrorHandler:
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' The procedure takes the flags in the order informational, warning, critical, which differs
    ''' from this method's own parameter order. It checks the connection's own ConnectionInfoValid
    ''' without first copying credentials from mobjMySystem, so it relies on an earlier
    ''' ConnectionInfoValid call here having set them.
    ''' </summary>
    Private Function SaveNewAccount(ByVal AccountName As String, ByVal CriticalMsg As Boolean, _
                            ByVal InformationalMsg As Boolean, _
                            ByVal WarningMsg As Boolean) As Boolean
        Dim SQL As String
        On Error GoTo ErrorHandler
        If mobjMyConnection.ConnectionInfoValid Then
            With mobjMySystem.DatabaseInfo
                If .DatabaseVersionCheck("2.2.0") Then
                    SQL = "sp_AddEmailAccount "
                    SQL = SQL & "N'" & Replace(Trim(AccountName), "'", "''") & "', "
                    SQL = SQL & Math.Abs(CInt(InformationalMsg)) & ", "
                    SQL = SQL & Math.Abs(CInt(WarningMsg)) & ", "
                    SQL = SQL & Math.Abs(CInt(CriticalMsg)) & ", "
                    SQL = SQL & "'" & mobjMySystem.Environment.IPAddress & "'"
                    ' A failed write raises through ErrorHandler, so a return value of False means
                    ' only that the connection or the version check was not usable.
                    If mobjMyConnection.ExecSQLFull(SQL, False) Then
                        SaveNewAccount = True
                    Else
                        Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource, mobjMyConnection.ErrorDescription)
                        SaveNewAccount = False
                    End If
                    SaveNewAccount = True
                Else
                    SaveNewAccount = False
                End If
            End With
        Else
            SaveNewAccount = False
        End If

ExitHandler:
        Exit Function

ErrorHandler:
        SaveNewAccount = False
        Err.Raise(Err.Number, Err.Source & "->dsEmailAccounts.SaveNewAccount", Err.Description)
        Resume ExitHandler
    End Function

    ''' <summary>
    ''' Same shape and argument order as SaveNewAccount, but it calls sp_UpdateEmailAccount for a
    ''' row that already exists.
    ''' </summary>
    Private Function UpdateAccount(ByVal AccountName As String, ByVal CriticalMsg As Boolean, _
                            ByVal InformationalMsg As Boolean, _
                            ByVal WarningMsg As Boolean) As Boolean
        Dim SQL As String
        On Error GoTo ErrorHandler
        If mobjMyConnection.ConnectionInfoValid Then
            With mobjMySystem.DatabaseInfo
                If .DatabaseVersionCheck("2.2.0") Then
                    SQL = "sp_UpdateEmailAccount "
                    SQL = SQL & "N'" & Replace(Trim(AccountName), "'", "''") & "', "
                    SQL = SQL & Math.Abs(CInt(InformationalMsg)) & ", "
                    SQL = SQL & Math.Abs(CInt(WarningMsg)) & ", "
                    SQL = SQL & Math.Abs(CInt(CriticalMsg)) & ", "
                    SQL = SQL & "'" & mobjMySystem.Environment.IPAddress & "'"
                    If mobjMyConnection.ExecSQLFull(SQL, False) Then
                        UpdateAccount = True
                    Else
                        Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource, mobjMyConnection.ErrorDescription)
                        UpdateAccount = False
                    End If
                    UpdateAccount = True
                Else
                    UpdateAccount = False
                End If
            End With
        Else
            UpdateAccount = False
        End If

ExitHandler:
        Exit Function

ErrorHandler:
        UpdateAccount = False
        Err.Raise(Err.Number, Err.Source & "->dsEmailAccounts.UpdateAccount", Err.Description)
        Resume ExitHandler
    End Function

    ''' <summary>
    ''' Sends the account name and the client IP; a failed write raises through ErrorHandler.
    ''' </summary>
    Private Function DeleteAccountDBMS(ByVal AccountName As String) As Boolean
        Dim SQL As String
        On Error GoTo ErrorHandler
        If mobjMyConnection.ConnectionInfoValid Then
            With mobjMySystem.DatabaseInfo
                If .DatabaseVersionCheck(("2.2.0")) Then
                    SQL = "sp_DeleteEmailAccount "
                    SQL = SQL & "N'" & Replace(Trim(AccountName), "'", "''") & "' "
                    SQL = SQL & ", '" & mobjMySystem.Environment.IPAddress & "'"
                    If mobjMyConnection.ExecSQLFull(SQL, False) Then
                        DeleteAccountDBMS = True
                    Else
                        Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource, mobjMyConnection.ErrorDescription)
                        DeleteAccountDBMS = False
                    End If
                    DeleteAccountDBMS = True
                Else
                    DeleteAccountDBMS = False
                End If
            End With
        Else
            DeleteAccountDBMS = False
        End If

ExitHandler:
        Exit Function

ErrorHandler:
        DeleteAccountDBMS = False
        Err.Raise(Err.Number, Err.Source & "->dsEmailAccounts.DeleteAccountDBMS", Err.Description)
        Resume ExitHandler
    End Function

    ''' <summary>
    ''' A name that is not cached returns True without touching the database. A cached name is
    ''' removed from mCol only after the database delete succeeds.
    ''' </summary>
    Public Function DeleteAccount(ByVal AccountName As String) As Boolean
        On Error GoTo ErrorHandler
        Dim bAns As Boolean = False
        If AccountExists(AccountName) Then
            If DeleteAccountDBMS(AccountName) Then
                Remove(Trim(AccountName))
                bAns = True
            End If
        Else
            bAns = True
        End If
        Return bAns

ErrorHandler:
        DeleteAccount = False
        Err.Raise(Err.Number, Err.Source & "->dsEmailAccounts.DeleteAccount", Err.Description)
    End Function

    ''' <summary>
    ''' Whether to insert or update is decided by the cache alone, not by what the database holds.
    ''' </summary>
    Public Function SaveAccount(ByVal AccountName As String, ByVal CriticalMsg As Boolean, _
                            ByVal InformationalMsg As Boolean, _
                            ByVal WarningMsg As Boolean) As Boolean
        ' saves the email account entry into both the collection and the database
        On Error GoTo ErrorHandler
        Dim mAccount As dsEmailAccount
        ' Starts as True, so only the branches that fail change it.
        SaveAccount = True
        If AccountExists((AccountName)) = True Then
            ' update the existing account
            If UpdateAccount(Trim(AccountName), CriticalMsg, InformationalMsg, WarningMsg) Then
                SaveAccount = True
                ' mCol returns the stored object, so setting its fields updates the cached entry
                ' in place.
                mAccount = mCol(Trim(AccountName))
                With mAccount
                    .CriticalMessages = CriticalMsg
                    .InformationalMessages = InformationalMsg
                    .WarningMessages = WarningMsg
                End With
                ' UPGRADE_NOTE: Object mAccount may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                mAccount = Nothing
            Else
                SaveAccount = False
            End If
        Else
            ' this is a new account
            If SaveNewAccount(Trim(AccountName), CriticalMsg, InformationalMsg, WarningMsg) Then
                ' successfull, create the new entry and add it to our collection
                Add(Trim(AccountName), CriticalMsg, InformationalMsg, WarningMsg)
            Else
                SaveAccount = False
            End If
        End If
        Exit Function

ErrorHandler:
        SaveAccount = False
        Err.Raise(Err.Number, Err.Source & "->dsEmailAccounts.SaveAccount", Err.Description)
    End Function

    ''' <summary>
    ''' Any error raised by the keyed lookup, including a missing key, is read as "does not exist".
    ''' The name is trimmed, and letter case is ignored by the collection.
    ''' </summary>
    Public Function AccountExists(ByVal AccountName As String) As Boolean
        On Error GoTo ErrorHandler
        Dim mAccount As dsEmailAccount
        mAccount = mCol.Item(Trim(AccountName))
        mAccount = Nothing
        AccountExists = True

        Exit Function
ErrorHandler:
        AccountExists = False
    End Function

    ''' <summary>
    ''' An integer key is a 1-based position in mCol, and a string key is the trimmed account name.
    ''' This property does not trim the key itself, and an unknown key raises.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsEmailAccount
        Get
            ' used when referencing an element in the collection
            ' vntIndexKey contains either the Index or Key to the collection
            Item = CType(mCol.Item(vntIndexKey), dsEmailAccount)
        End Get
    End Property

    ''' <summary>
    ''' Counts only cached accounts, which may differ from the database until GetData runs.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            ' used when retrieving the number of elements in the collection
            Count = mCol.Count()

        End Get
    End Property

    ''' <summary>
    ''' The key is used exactly as given, with no trimming; DeleteAccount passes a trimmed name.
    ''' </summary>
    Friend Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub


    ''' <summary>
    ''' Enumerates the dsEmailAccount objects in the order they were added.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function

    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            ConnectionInfo = mobjMyConnection
        End Get
    End Property

	''' <summary>
	''' Copies the user ID, password and server address from mobjMySystem on every call, so changes
	''' there take effect on the next database call. Returns False when the connection is Nothing,
	''' which is the case after PrepareDestroy.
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
	''' Drops the collection, system and connection references. Afterwards ConnectionInfoValid
	''' returns False, so GetData does nothing and AccountExists returns False.
	''' </summary>
	Friend Sub PrepareDestroy()
        mCol = Nothing
        If Not mobjMySystem Is Nothing Then
            ' UPGRADE_NOTE: Object mobjMySystem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjMySystem = Nothing
        End If
        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Starts with an empty collection and a new connection; the system object is left unset until
    ''' System_Renamed is assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Initialize_Renamed()
        mCol = New Collection
        mobjMyConnection = New clsMyConnection

    End Sub
	
	'UPGRADE_NOTE: Class_Terminate was upgraded to Class_Terminate_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
	Private Sub Class_Terminate_Renamed()
		If Not mobjMySystem Is Nothing Then
			' UPGRADE_NOTE: Object mobjMySystem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
			mobjMySystem = Nothing
		End If
		If Not mobjMyConnection Is Nothing Then
			' UPGRADE_NOTE: Object mobjMyConnection may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
			mobjMyConnection = Nothing
		End If
		mCol = Nothing
	End Sub
	''' <summary>
	''' Clears the held references through Class_Terminate_Renamed before the base finalizer runs.
	''' </summary>
	Protected Overrides Sub Finalize()
		Class_Terminate_Renamed()
		MyBase.Finalize()
	End Sub
End Class
