''' <summary>
''' Keeps an in-memory, address-keyed collection of throttle-exempt IP entries and mirrors it to a
''' database through stored procedures. GetData loads the rows and marks each one as saved.
''' AddAddress and UpdateAddress change only memory, and SaveData later writes new or changed
''' entries. DeleteAddress and DeleteAllAddresses go to the database at once. Every database call
''' first copies credentials from the system object through ConnectionInfoValid, so System_Renamed
''' must be assigned before any of them.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsThrottleExemptIPs_NET.dsThrottleExemptIPs")> _
Public Class dsThrottleExemptIPs
	Implements System.Collections.IEnumerable

	'local variable to hold the collection
	Private mCol As Collection
    '
    Private mobjMySystem As dsSystem
	''' <summary>
	''' Created in the constructor. Its user name, password and server are overwritten from the
	''' system object on every ConnectionInfoValid call.
	''' </summary>
	Private mobjMyConnection As clsMyConnection
	
	''' <summary>
	''' Clears the local list only when the stored procedure reports success, so a failed call
	''' leaves the in-memory entries as they were.
	''' </summary>
	Public Sub DeleteAllAddresses()
		On Error GoTo ErrorHandler

        Dim strSQL As String
		
		If ConnectionInfoValid Then
            ' Chr(39) is the apostrophe. Embedded quotes in the environment IP are doubled so the
            ' value stays one SQL string literal.
            strSQL = "sp_DeleteAllThrottleExempt " & Chr(39) & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & Chr(39)
            If mobjMyConnection.ExecSQLFull(strSQL, False) Then
                mCol = New Collection
            End If
        End If
		
ExitProc: 
		Exit Sub
		
ErrorHandler: 
		' Re-raises to the caller with this method's name appended to Source, building a call
		' chain.
		Err.Raise(Err.Number, Err.Source & "->dsThrottleExemptIPs.DeleteAllAddresses", Err.Description)
		Resume ExitProc
	End Sub
	
	''' <summary>
	''' Opens one connection for the whole loop. The loop stops at the first failure, and entries
	''' saved before it stay saved. The connection is closed on both the normal path and the error
	''' path.
	''' </summary>
	Public Sub SaveData()
		On Error GoTo ErrorHandler
		Dim strSQL As String
		Dim Obj As dsThrottleExemptIP
		
		If ConnectionInfoValid Then
			If mCol.Count > 0 Then
				If mobjMyConnection.OpenConnection Then
					
					For	Each Obj In mCol
						strSQL = ""
						
						' IsNewAddress is tested before Changed, so a new entry that was later
						' edited is still sent to the add procedure, not the update procedure.
						If Obj.IsNewAddress Then
                            strSQL = "sp_AddThrottleExempt '" & Replace(Trim(Obj.TCPIPAddress), "'", "''") & "'"
                            strSQL = strSQL & ", '" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"
                        ElseIf Obj.Changed Then 
                            ' The update is keyed on OriginalAddress, the value last saved, so a
                            ' renamed entry updates its existing database row.
                            strSQL = "sp_UpdateThrottleExempt '" & Replace(Obj.OriginalAddress, "'", "''") & "', '" & Replace(Obj.TCPIPAddress, "'", "''") & "'"
                            strSQL = strSQL & ", '" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"
                        End If
						
						If strSQL <> "" Then
							
							If mobjMyConnection.ExecSQL(strSQL, False) = True Then 'Successful
								' Resets the entry's saved baseline, so a second SaveData does not
								' send the same row again.
								Obj.SaveCopy()
							Else
								' Error 100 carries the connection's own error text and jumps to
								' ErrorHandler, which closes the connection.
								Err.Raise(100, "", "Error saving " & Obj.TCPIPAddress & vbNewLine & mobjMyConnection.ErrorDescription)
							End If
						End If
						
					Next Obj
				End If
			End If
		End If
		
ExitProc: 
		mobjMyConnection.CloseConnection()
		Exit Sub
		
ErrorHandler: 
		' Err values are copied before CloseConnection so the original error is re-raised even if
		' closing changes Err.
		Dim lngSaveErrNum As Integer = Err.Number
		Dim strSaveErrSource As String = Err.Source
		Dim strSaveErrDesc As String = Err.Description
		mobjMyConnection.CloseConnection()
		Err.Raise(lngSaveErrNum, strSaveErrSource & "->dsThrottleExemptIPs.SaveData", strSaveErrDesc)
		Resume ExitProc
	End Sub
	
	''' <summary>
	''' The argument is declared ByRef but is only read.
	''' </summary>
	Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
		
		mobjMyConnection.UseTrustedConnection = _useTrusted
	End Sub
	
	''' <summary>
	''' Does nothing for an address not in the collection. The local entry is removed only after the
	''' database delete succeeds.
	''' </summary>
	Public Sub DeleteAddress(ByVal TCPIPAddress As String)
		On Error GoTo ErrorHandler
		Dim strSQL As String
		
		If AddressExists(Trim(TCPIPAddress)) Then
			If ConnectionInfoValid Then
                strSQL = "sp_DeleteThrottleExempt '" & Replace(Trim(TCPIPAddress), "'", "''") & "'"
                strSQL = strSQL & ", '" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"

                If mobjMyConnection.ExecSQLFull(strSQL, False) Then
					Call Remove(Trim(TCPIPAddress))
				End If
			End If
		End If
		
ExitProc: 
		Exit Sub
		
ErrorHandler: 
		Err.Raise(Err.Number, Err.Source & "->dsThrottleExemptIPs.DeleteAddress", Err.Description)
		Resume ExitProc
	End Sub
	
	Public Sub UpdateAddress(ByVal OriginalAddress As String, ByVal NewAddress As String)
		Dim Obj As dsThrottleExemptIP
		
		If AddressExists(Trim(OriginalAddress)) Then
			If IPAddressIsValid(NewAddress) Then
				Obj = mCol.Item(Trim(OriginalAddress))
				' OrElse short-circuits, so the Item lookup runs only when the key exists, where
				' it cannot throw.
				If AddressExists(Trim(NewAddress)) = False OrElse mCol.Item(Trim(NewAddress)) Is Obj Then
					Call Remove(Trim(OriginalAddress))
					Obj.TCPIPAddress = NewAddress
					mCol.Add(Obj, Trim(NewAddress))
				End If
				Obj = Nothing
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Duplicate and invalid addresses are ignored silently. The new entry reaches the database
	''' only when SaveData runs.
	''' </summary>
	Public Sub AddAddress(ByVal TCPIPAddress As String)
		If AddressExists((TCPIPAddress)) = False Then
			If IPAddressIsValid(TCPIPAddress) Then
				Call Add(TCPIPAddress)
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Relies on Collection.Item throwing for an unknown key, and the handler turns that into
	''' False. Any other error also gives False.
	''' </summary>
	Public Function AddressExists(ByVal TCPIPAddress As String) As Boolean
		'Returns true if the address is in the collection.
		On Error GoTo ErrorHandler
		
		Dim Obj As dsThrottleExemptIP
		
		Obj = mCol.Item(Trim(TCPIPAddress))
		Obj = Nothing
		
		AddressExists = True
	
ExitProc: 
		Exit Function
		
ErrorHandler: 
		AddressExists = False
		Resume ExitProc
		
	End Function
	
	''' <summary>
	''' Always starts from an empty collection. The list stays empty if the connection is invalid or
	''' the database is older than MinVersion.
	''' </summary>
	Friend Sub GetData()
		On Error GoTo ErrorHandler
		
		Dim strServer As String
		Dim rsServers As ADODB.Recordset
		Dim Obj As dsThrottleExemptIP
        Dim MinVersion = "2.0.0"
		
		mCol = New Collection
		
        If ConnectionInfoValid Then
            With mobjMySystem.DatabaseInfo
                If .DatabaseVersionCheck(MinVersion) Then
                    rsServers = mobjMyConnection.GetRecordsetFromSQL("sp_GetThrottleExempt", False)
                    
                    If rsServers IsNot Nothing Then
                        With rsServers
                            Do While .EOF = False
                                ' Database values are trimmed before use as keys. A duplicate key
                                ' makes Add throw, and the handler then closes the recordset and
                                ' re-raises.
                                strServer = Trim(.Fields("TCPIPAddress").Value)
                                Call Add(strServer)
                                If AddressExists(strServer) Then
                                    Obj = mCol.Item(strServer)
                                    
                                    ' Marks each loaded entry as saved, so later Changed checks
                                    ' compare against database values.
                                    Obj.SaveCopy()
                                    
                                    Obj = Nothing
                                End If
                                .MoveNext()
                            Loop
                        End With
                    End If
                End If
            End With
        End If

ExitProc:

        ' Closes the recordset on the normal exit path. The error path does the same.
        If rsServers IsNot Nothing Then
            With rsServers
                .Close()
                rsServers = Nothing
            End With
        End If
        Exit Sub

ErrorHandler: 
		Dim lngGetErrNum As Integer = Err.Number
		Dim strGetErrSource As String = Err.Source
		Dim strGetErrDesc As String = Err.Description
		If rsServers IsNot Nothing Then
			rsServers.Close()
			rsServers = Nothing
		End If
		Err.Raise(lngGetErrNum, strGetErrSource & "->dsThrottleExemptIPs.GetData", strGetErrDesc)
		Resume ExitProc
	End Sub
	
	''' <summary>
	''' Stops at the first changed entry. An empty collection returns False.
	''' </summary>
	Public Function Changed() As Boolean
		Dim IPA As dsThrottleExemptIP
		Dim blnChanged As Boolean
		
		blnChanged = False
		
		For	Each IPA In mCol
			If IPA.Changed Then
                blnChanged = True
                Exit For
            End If
		Next IPA
		
		Changed = blnChanged
		IPA = Nothing
		
	End Function
	
	''' <summary>
	''' Each entry reverts itself. Collection membership and keys are not touched here.
	''' </summary>
	Public Sub UndoChanges()
		Dim IPA As dsThrottleExemptIP
		
		For	Each IPA In mCol
			IPA.UndoChanges()
        Next IPA
	End Sub
	
	''' <summary>
	''' Must be set before any database call, because ConnectionInfoValid and the SQL text use it.
	''' </summary>
	Public Property System_Renamed() As dsSystem
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.System_Renamed
            System_Renamed = mobjMySystem
        End Get
        Set(ByVal Value As dsSystem)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.System_Renamed = Form1
            mobjMySystem = Value
        End Set
    End Property
	
	''' <summary>
	''' Accepts a 1-based index or a key. Key lookups here are not trimmed, unlike AddressExists.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsThrottleExemptIP
        Get
            'used when referencing an element in the collection
            'vntIndexKey contains either the Index or Key to the collection,
            'this is why it is declared as a Variant
            'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property
	
	Public ReadOnly Property Count() As Integer
		Get
			'used when retrieving the number of elements in the collection
			Count = mCol.Count()
		End Get
	End Property
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		GetEnumerator = mCol.GetEnumerator()
		
	End Function
	
	Private Sub Class_Terminate_Renamed()
		'destroy collection when class is terminated
		mCol = Nothing
        If mobjMySystem IsNot Nothing Then
            mobjMySystem = Nothing
        End If
        If mobjMyConnection IsNot Nothing Then
            mobjMyConnection = Nothing
        End If
    End Sub
	
    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            ConnectionInfo = mobjMyConnection
        End Get
    End Property
	
    ''' <summary>
    ''' The address is used as the key exactly as given, and Collection.Add throws on a duplicate
    ''' key. Always returns Nothing, so callers find the new entry through Item.
    ''' </summary>
    Friend Function Add(ByVal TCPIPAddress As String) As dsThrottleExemptIP
		'create a new object
        Add = Nothing

        Dim ipx As New dsThrottleExemptIP
        ipx.TCPIPAddress = TCPIPAddress
		mCol.Add(ipx, TCPIPAddress)
        ipx = Nothing
		
	End Function
	
    Friend Sub Remove(ByRef vntIndexKey As Object)
		'used when removing an element from the collection
		'vntIndexKey contains either the Index or Key, which is why
		'it is declared as a Variant
		'Syntax: x.Remove(xyz)
		
		mCol.Remove(vntIndexKey)
	End Sub

    ''' <summary>
    ''' Has a side effect: it copies UserID, Password and TCPIPAddress from the system object onto
    ''' the connection on every call. It then relies on the connection's own validity check.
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

        ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid
    End Function

    Protected Overrides Sub Finalize()
        '
        '** if an object value is passed in a collection object startIt up and the collect object shuts down
        '** before the object passed in, It will get a GPF.  As a work around clear object references BEFORE
        '** closing the collect object.
        PrepareDestroy()
        MyBase.Finalize()
    End Sub

    ''' <summary>
    ''' After this, members that use mCol fail until GetData creates a new collection.
    ''' </summary>
    Friend Sub PrepareDestroy()
        mCol = Nothing
        If mobjMySystem IsNot Nothing Then
            mobjMySystem = Nothing
        End If
        If mobjMyConnection IsNot Nothing Then
            mobjMyConnection = Nothing
        End If
    End Sub
    Private Sub Class_Initialize_Renamed()
        mCol = New Collection
        mobjMyConnection = New clsMyConnection
    End Sub
    ''' <summary>
    ''' Leaves an empty collection and a new connection. System_Renamed is still unset.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
