Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
<System.Runtime.InteropServices.ProgId("dsActiveAlertEmailAccounts_NET.dsActiveAlertEmailAccounts")> Public Class dsActiveAlertEmailAccounts
	Implements System.Collections.IEnumerable
	
	''' <summary>
	''' Created in the constructor. Its user name, password and server address are overwritten from
	''' the system object on every ConnectionInfoValid call.
	''' </summary>
	Private mobjMyConnection As clsMyConnection
	
	''' <summary>
	''' Supplies credentials, server address, version check and the client IP address sent with each
	''' write. Set through System_Renamed and cleared by PrepareDestroy.
	''' </summary>
	Private mobjMySystem As dsSystem 'ptr back to the system
	
	'local variable to hold collection
	Private mCol As Collection

	''' <summary>
	''' GetData replaces the list before it reads anything, so a skipped or failed read leaves the
	''' list empty, not as it was.
	''' </summary>
	Public Sub Refresh()

		GetData()

    End Sub
	
	''' <summary>
	''' Only sets the flag on the connection. ConnectionInfoValid still assigns the user name and
	''' password on each later call.
	''' </summary>
	Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)

		mobjMyConnection.UseTrustedConnection = _useTrusted

	End Sub
	
	Friend WriteOnly Property System_Renamed() As dsSystem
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
	''' Accounts are stored without keys, so only 1-based positions resolve here. Use
	''' GetAccountByAddress to look up an account by address.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsActiveAlertEmailAccount
		Get

			Item = mCol.Item(vntIndexKey)

		End Get
	End Property
	
	Public ReadOnly Property Count() As Integer
		Get

			Count = mCol.Count()

		End Get
	End Property
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

		GetEnumerator = mCol.GetEnumerator

    End Function
	
	''' <summary>
	''' True when GetAccountByAddress finds a match, so " A@X " and "a@x" count as the same account.
	''' </summary>
	Public Function AccountExists(ByVal EmailAddress As String) As Boolean

        Dim objEmailAccount As dsActiveAlertEmailAccount

        objEmailAccount = GetAccountByAddress(EmailAddress)
		If objEmailAccount Is Nothing Then
			
			'// not found
			AccountExists = False
			
		Else
			
			objEmailAccount = Nothing
			AccountExists = True
			
		End If

    End Function

    ''' <summary>
    ''' Removes only the first match. Exit For also matters because Remove shifts later items down
    ''' while the loop's upper bound stays fixed.
    ''' </summary>
    Private Sub DelFromCol(ByVal EmailAddress As String)

        Dim i As Integer
        Dim objEmailAccount As dsActiveAlertEmailAccount

        'loop thru the col and find it
        If mCol.Count > 0 Then

            For i = 1 To mCol.Count
                objEmailAccount = mCol.Item(i)
                ' Matching folds case and trims on both sides, as GetAccountByAddress does.
                If LCase(Trim(objEmailAccount.EmailAccount)) = LCase(Trim(EmailAddress)) Then
                    Remove(i)
                    objEmailAccount = Nothing
                    Exit For
                End If
            Next i

        End If

    End Sub
	
	''' <summary>
	''' The address goes to the procedure untrimmed, but the cache match trims both sides. An
	''' unknown address still runs the procedure.
	''' </summary>
	Public Sub DeleteAccount(ByVal EmailAddress As String)

        Dim strSQL As String

        On Error GoTo ErrorHandler

        If ConnectionInfoValid() Then

            If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("3.0.0.0") Then

                ' Single quotes are doubled and the address is sent as a Unicode literal, so
                ' O'Neil@x becomes N'O''Neil@x'.
                strSQL = "sp_DelActiveAlertEmail N'" & Replace(EmailAddress, "'", "''") & "', '" & mobjMySystem.Environment.IPAddress & "'"

                ' The cached list changes only after the procedure succeeds. A failed call leaves
                ' the list as it was and raises the connection's error.
                If mobjMyConnection.ExecSQLFull(strSQL, False) Then
                    DelFromCol(EmailAddress)
                Else
                    'failed for some reason, possibly lack of permissions
                    Err.Raise(mobjMyConnection.ErrorNumber, "mobjMyConnection", mobjMyConnection.ErrorDescription)
                End If

            End If

        End If


        Exit Sub

' Re-raises the same error with this method appended to the source, building a call chain such as
' "mobjMyConnection->dsActiveAlertEmailAccounts.DeleteAccount".
ErrorHandler:

        Err.Raise(Err.Number, Err.Source & "->dsActiveAlertEmailAccounts.DeleteAccount", Err.Description)

    End Sub
	
	''' <summary>
	''' A linear scan that returns the first match. It returns Nothing for no match or an empty
	''' list.
	''' </summary>
	Public Function GetAccountByAddress(ByVal EmailAddress As String) As dsActiveAlertEmailAccount

        Dim objAccount As dsActiveAlertEmailAccount 'set if found

        Dim objTestAccount As dsActiveAlertEmailAccount 'loop variable
        Dim bFound As Boolean

        objAccount = Nothing
        For Each objTestAccount In mCol
            If LCase(Trim(objTestAccount.EmailAccount)) = LCase(Trim(EmailAddress)) Then
                bFound = True
                Exit For
            End If
        Next

        'set return value
        If bFound Then
            ' The bFound flag is needed because when the loop runs to its end without a match,
            ' objTestAccount still holds the last item, not Nothing.
            objAccount = objTestAccount
        End If
        objTestAccount = Nothing
        GetAccountByAddress = objAccount

    End Function
	
	''' <summary>
	''' Writes back the cached account's current property values. Callers change the object obtained
	''' from Item or GetAccountByAddress, then call this. An address not in the cache returns
	''' without a database call.
	''' </summary>
	Public Sub UpdateAccount(ByVal EmailAccount As String)

        Dim strSQL As String
        Dim objTestAccount As dsActiveAlertEmailAccount

        On Error GoTo ErrorHandler

        If ConnectionInfoValid() Then

            If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("3.0.0.0") Then

                objTestAccount = GetAccountByAddress(EmailAccount)
                If objTestAccount Is Nothing Then
                    Exit Sub
                Else

                    ' Parameter order is address, severity, flags, image type, width, height,
                    ' quality, client IP. AddAccount builds the same order.
                    strSQL = "sp_SaveActiveAlertEmail '" & Replace(Trim(EmailAccount), "'", "''") & "' "
                    strSQL = strSQL & ", " & CStr(objTestAccount.Severity)
                    strSQL = strSQL & ", " & CStr(objTestAccount.Flags)
                    strSQL = strSQL & ", " & CStr(objTestAccount.ImageType)

                    strSQL = strSQL & ", " & CStr(objTestAccount.ImageWidth)
                    strSQL = strSQL & ", " & CStr(objTestAccount.ImageHeight)

                    strSQL = strSQL & ", " & CStr(objTestAccount.ImageQuality)
                    strSQL = strSQL & ", '" & mobjMySystem.Environment.IPAddress & "' "

                    If Not mobjMyConnection.ExecSQLFull(strSQL, False) Then
                        'failed for some reason, possibly lack of permissions
                        Err.Raise(mobjMyConnection.ErrorNumber, "mobjMyConnection", mobjMyConnection.ErrorDescription)
                    End If

                    objTestAccount = Nothing

                End If

            End If

        End If

        Exit Sub

ErrorHandler:

        Err.Raise(Err.Number, Err.Source & "->dsActiveAlertEmailAccounts.UpdateAccount", Err.Description)

    End Sub
	
	''' <summary>
	''' A duplicate address is ignored without error. The account is cached only after the procedure
	''' reports success, and a failed procedure here raises nothing.
	''' </summary>
	Public Sub AddAccount(ByVal EmailAccount As String, ByVal Severity As Short, ByVal Flags As dsActiveAlertEmailAccount.dsAE_Flags, ByVal ImageType As dsActiveAlertEmailAccount.dsAE_ImageType, ByVal Quality As Short, ByVal ImageResolution As dsEmailCameraImage.dsEmailImageResolution)

        Dim objEmailAccount As dsActiveAlertEmailAccount
        Dim strSQL As String

        On Error GoTo ErrorHandler

        If Not AccountExists(EmailAccount) Then
            If ConnectionInfoValid() Then

                If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("3.0.0.0") Then

                    ' Add2 sets ImageResolution rather than a size, so the width and height sent
                    ' below are whatever the new object reports afterwards.
                    objEmailAccount = Add2(Trim(EmailAccount), Flags, Severity, ImageType, ImageResolution, Quality)
                    If Not objEmailAccount Is Nothing Then
                        strSQL = "sp_SaveActiveAlertEmail '" & Replace(Trim(EmailAccount), "'", "''") & "' "
                        strSQL = strSQL & ", " & CStr(objEmailAccount.Severity)
                        strSQL = strSQL & ", " & CStr(objEmailAccount.Flags)
                        strSQL = strSQL & ", " & CStr(objEmailAccount.ImageType)

                        strSQL = strSQL & ", " & CStr(objEmailAccount.ImageWidth)
                        strSQL = strSQL & ", " & CStr(objEmailAccount.ImageHeight)

                        strSQL = strSQL & ", " & CStr(objEmailAccount.ImageQuality)
                        strSQL = strSQL & ", '" & mobjMySystem.Environment.IPAddress & "' "

                        If mobjMyConnection.ExecSQLFull(strSQL, False) Then
                            mCol.Add(objEmailAccount)
                        End If

                        objEmailAccount = Nothing

                    End If

                End If

            End If
        End If

        Exit Sub


' Re-raises with this method's name appended to the source.
ErrorHandler:

        Err.Raise(Err.Number, Err.Source & "dsActiveAlertEmailAccounts.AddAccount", Err.Description)
        objEmailAccount = Nothing

    End Sub
	
	''' <summary>
	''' Each row becomes an account through Add, which caches it without writing to the database.
	''' The recordset is closed on both the normal and the error path.
	''' </summary>
	Private Sub GetData()

        Dim objRS As ADODB.Recordset

        Dim strEmailAccount As String
        Dim eFlags As dsActiveAlertEmailAccount.dsAE_Flags
        Dim iImageType As Short
        Dim iImageWidth As Short
        Dim iImageHeight As Short
        Dim iQuality As Short
        Dim iSeverity As Short


        On Error GoTo ErrorHandler

        mCol = New Collection

        If ConnectionInfoValid() Then

            Dim strSQL As String = "sp_GetActiveAlertEmail"

            If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("3.0.0.0") Then

                objRS = mobjMyConnection.GetRecordsetFromSQL(strSQL, False)

                If Not objRS Is Nothing Then

                    With objRS
                        Do While Not .EOF

                            strEmailAccount = .Fields("EmailAddress").Value
                            iSeverity = .Fields("Severity").Value
                            eFlags = .Fields("Flags").Value
                            ' These defaults stand when the columns are null: JPEG, 352x240 and
                            ' quality 50.
                            iImageType = dsActiveAlertEmailAccount.dsAE_ImageType.dsAEImageTypeJPEG
                            iImageWidth = 352
                            iImageHeight = 240
                            iQuality = 50

                            If Not IsDBNull(.Fields("ImageType").Value) Then
                                iImageType = .Fields("ImageType").Value
                            End If
                            ' Width and height are taken only as a pair. For example, Width 640
                            ' with a null Height keeps the 352x240 default.
                            If Not IsDBNull(.Fields("Width").Value) And Not IsDBNull(.Fields("Height").Value) Then
                                iImageWidth = .Fields("Width").Value
                                iImageHeight = .Fields("Height").Value
                            End If
                            If Not IsDBNull(.Fields("Quality").Value) Then
                                iQuality = .Fields("Quality").Value
                            End If

                            ' Uses the raw width and height columns rather than a resolution
                            ' value, unlike AddAccount.
                            Add(strEmailAccount, eFlags, iSeverity, iImageType, iImageWidth, iImageHeight, iQuality)

                            .MoveNext()

                        Loop
                    End With

                    objRS.Close()
                    objRS = Nothing

                End If

            End If
        End If

        Exit Sub

ErrorHandler:

        ' objRS is still Nothing if the error came before the recordset was fetched, so the Close
        ' call is guarded.
        If Not objRS Is Nothing Then
            objRS.Close()
        End If
        objRS = Nothing
        Err.Raise(Err.Number, Err.Source & "->dsActiveAlertEmailAccounts.GetData", Err.Description)

    End Sub
	
	''' <summary>
	''' Builds an account but does not cache it. AddAccount adds it to mCol only after the database
	''' write succeeds.
	''' </summary>
	Friend Function Add2(ByVal EmailAccount As String, ByVal Flags As dsActiveAlertEmailAccount.dsAE_Flags, ByVal Severity As Short, ByVal ImageType As dsActiveAlertEmailAccount.dsAE_ImageType, ByVal ImageResolution As dsEmailCameraImage.dsEmailImageResolution, ByVal ImageQuality As Short) As dsActiveAlertEmailAccount

        Dim objNewMember As dsActiveAlertEmailAccount

        'create a new object
        objNewMember = New dsActiveAlertEmailAccount

        'set the properties passed into the method
        With objNewMember
            .EmailAccount = EmailAccount
            .Flags = Flags
            .Severity = Severity
            .ImageType = ImageType
            .ImageQuality = ImageQuality
            .ImageResolution = ImageResolution
        End With

        'return the object created

        Add2 = objNewMember

        objNewMember = Nothing

    End Function
	
	''' <summary>
	''' Caches an account directly without touching the database. GetData uses it for rows it has
	''' already read.
	''' </summary>
	Friend Sub Add(ByVal EmailAccount As String, ByVal Flags As dsActiveAlertEmailAccount.dsAE_Flags, ByVal Severity As Short, ByVal ImageType As Short, ByVal ImageWidth As Short, ByVal ImageHeight As Short, ByVal ImageQuality As Short)

        Dim objNewMember As dsActiveAlertEmailAccount

        'create a new object
        objNewMember = New dsActiveAlertEmailAccount

        'set the properties passed into the method
        With objNewMember
            .EmailAccount = EmailAccount
            .Flags = Flags
            .Severity = Severity
            .ImageType = ImageType
            .ImageWidth = ImageWidth
            .ImageHeight = ImageHeight
            .ImageQuality = ImageQuality
        End With

        mCol.Add(objNewMember)

        objNewMember = Nothing

    End Sub
	
	''' <summary>
	''' Credentials are recopied on each call, so changes on the system object are picked up. After
	''' PrepareDestroy the connection is Nothing, and every database method falls through doing
	''' nothing.
	''' </summary>
	Private Function ConnectionInfoValid() As Boolean

		If mobjMyConnection Is Nothing Then
			
			ConnectionInfoValid = False
			Exit Function
			
		End If
		
		With mobjMyConnection 
			.UserName = mobjMySystem.UserID
			.Password = mobjMySystem.Password
			.ServerIP = mobjMySystem.TCPIPAddress
		End With
		
		ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid()
		
	End Function
	
	''' <summary>
	''' After this call, database methods do nothing and Refresh only leaves an empty list. Count
	''' and Item fail until the list is rebuilt.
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
	''' Accepts either a 1-based position or a key. Positions are the only usable index because
	''' items are added without keys.
	''' </summary>
	Friend Sub Remove(ByRef vntIndexKey As Object)

		mCol.Remove(vntIndexKey)

	End Sub
	
	Private Sub Class_Initialize_Renamed() 
		
		'creates the collection when this class is created
		mCol = New Collection
		
		mobjMyConnection = New clsMyConnection 
		
	End Sub
	''' <summary>
	''' Starts with an empty list and a new connection. Nothing is loaded until Refresh is called.
	''' </summary>
	Public Sub New() 
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	
	Private Sub Class_Terminate_Renamed() 
		
		'destroys collection when this class is terminated
		mCol = Nothing

	End Sub
	''' <summary>
	''' Only drops the list reference and leaves the connection and system object alone.
	''' </summary>
	Protected Overrides Sub Finalize() 
		Class_Terminate_Renamed()
		MyBase.Finalize()
	End Sub
End Class
