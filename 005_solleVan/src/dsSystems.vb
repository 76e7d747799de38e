Option Strict Off
Option Explicit On

Imports dalteVia
Imports solleVanFile
''' <summary>
''' Keyed collection of dsSystem objects built from the servers file. Keys are system names, so VB
''' Collection rules apply: key lookups ignore case and a duplicate key raises an error.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsSystems_NET.dsSystems")> Public Class dsSystems
	Implements System.Collections.IEnumerable
	
    Private mobjEnvironment As dsEnvironment
	Private mobjServersFile As solleVanFile.dsServerFile
	Private mobjMyUserRights As dsUserRights
	
	' local variable to hold collection
    Private mCol As Collection
	
	''' <summary>
	''' Counts only systems whose IsConnected is true. The result is a Short, so it cannot go past
	''' 32767.
	''' </summary>
	Public Function ConnectedSystemsCount() As Short
		Dim SystemCount As Short
		Dim objSystem As solleVan.dsSystem
		SystemCount = 0
		For	Each objSystem In Me
			If objSystem.IsConnected Then
				SystemCount = SystemCount + 1
			End If
		Next objSystem
		ConnectedSystemsCount = SystemCount
	End Function
	
    ''' <summary>
    ''' returns the dsSystem by ip address...
    ''' </summary>
    ''' <param name="IPAddress"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
	Public Function GetASystemByIPAddress(ByVal IPAddress As String) As dsSystem
        ' Returns the first system whose address matches, or Nothing when none does.
        Dim objReturn As dsSystem
		Dim objSystem As solleVan.dsSystem
        objReturn = Nothing
		For	Each objSystem In Me
			' Addresses are compared as plain text, so the same address written another way will
			' not match.
			If objSystem.TCPIPAddress = IPAddress Then
				objReturn = objSystem
				Exit For
			End If
		Next objSystem
        objSystem = Nothing
        GetASystemByIPAddress = objReturn
    End Function

    ''' <summary>
    ''' returns the dsSystem by system name
    ''' </summary>
    ''' <param name="SystemName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetASystemByName(ByVal SystemName As String) As dsSystem
        ' Returns the first match, or Nothing when no system has that name.
        Dim objReturn As dsSystem
        Dim objSystem As solleVan.dsSystem
        objReturn = Nothing
        For Each objSystem In Me
            ' Both sides are lowercased, so the match ignores case.
            If LCase(objSystem.SystemName) = LCase(SystemName) Then
                objReturn = objSystem
                Exit For
            End If
        Next objSystem
        objSystem = Nothing
        GetASystemByName = objReturn

    End Function
	
	''' <summary>
	''' Builds a new object from the two values only; nothing in this collection is searched or
	''' changed.
	''' </summary>
	Public Function GetAudioChannelInGroup(ByVal AudioServerIP As String, ByVal ChannelNumber As Short) As dsAudioChannelInGroup
		Dim objAudioChannelInGroup As New dsAudioChannelInGroup
		objAudioChannelInGroup.AudioServerIP = AudioServerIP
		objAudioChannelInGroup.ChannelNumber = ChannelNumber
		
		GetAudioChannelInGroup = objAudioChannelInGroup
		'UPGRADE_NOTE: Object objAudioChannelInGroup may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objAudioChannelInGroup = Nothing
	End Function
	
	''' <summary>
	''' True only when a connected system's ServerName equals this computer's name, ignoring case.
	''' Disconnected systems never count.
	''' </summary>
	Public Function RunningOnServer() As Boolean
		On Error GoTo ErrorHandler
		
		Dim objServer As solleVan.dsSystem
		Dim strComputerName As String
		
		Dim bReturn As Boolean
		bReturn = False
		' Environment here is this class's own property, not System.Environment, so the first call
		' creates the dsEnvironment and fills it from the registry.
		strComputerName = Environment.ComputerName
		
		For	Each objServer In Me
			If objServer.IsConnected Then
				If LCase(objServer.ServerName) = LCase(strComputerName) Then
					'Found our server in the systems Collection.
					bReturn = True
					Exit For
				End If
			End If
		Next objServer
		
		RunningOnServer = bReturn
		
		'UPGRADE_NOTE: Object objServer may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		If Not objServer Is Nothing Then
			'UPGRADE_NOTE: Object objServer may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
			objServer = Nothing
		End If
		Exit Function
ErrorHandler: 
		' Re-raises with this method appended to the source, so the caller sees the chain of
		' calls.
		Err.Raise(Err.Number, Err.Source & "->dsSystems.RunningOnServer", Err.Description)
	End Function

    ''' <summary>
    ''' used when doing a SAVE AS to a new system.....
    ''' </summary>
    ''' <param name="OldName"></param>
    ''' <remarks></remarks>
    Friend Sub ChangeSystemName(ByVal OldName As String)
        ' Expects the dsSystem to already carry its new SystemName while it is still stored under
        ' OldName. It is then stored again under the new name.
        Dim objSystem As dsSystem

        ' The name loop in SystemExists compares the current SystemName, which no longer equals
        ' OldName, so the match here normally comes from the key lookup fallback.
        If SystemExists(OldName) = True Then
            objSystem = Me.Item(OldName)
            ' Collection keys cannot be changed in place. Removing first also keeps Add from
            ' raising when the new name equals the old one ignoring case.
            Me.mCol.Remove(OldName)
            Me.mCol.Add(objSystem, objSystem.SystemName)
            'UPGRADE_NOTE: Object objSystem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objSystem = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds an empty in-memory recordset with no connection. Field names must stay in step with
    ''' the fields copied in GetUnclearedMessages.
    ''' </summary>
    Private Function CreateMessageRecSet() As ADODB.Recordset
        Dim rsReturn As ADODB.Recordset
        rsReturn = New ADODB.Recordset

        With rsReturn
            ' A client cursor with batch locking lets this recordset be opened without a
            ' connection and filled with AddNew and Update.
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .LockType = ADODB.LockTypeEnum.adLockBatchOptimistic

            .Fields.Append("ErrorLogId", ADODB.DataTypeEnum.adInteger, 0, ADODB.FieldAttributeEnum.adFldUnspecified)
            .Fields.Append("ErrorTime", ADODB.DataTypeEnum.adDate, 0, ADODB.FieldAttributeEnum.adFldUnspecified)
            .Fields.Append("ErrorText", ADODB.DataTypeEnum.adVarChar, 4096, ADODB.FieldAttributeEnum.adFldUnspecified)
            .Fields.Append("Type", ADODB.DataTypeEnum.adInteger, 0, ADODB.FieldAttributeEnum.adFldUnspecified)
            .Fields.Append("OriginatingComputer", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldUnspecified)
            .Fields.Append("OriginatingUser", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldUnspecified)
            .Fields.Append("RequiresAcknowledgment", ADODB.DataTypeEnum.adBoolean, 0, ADODB.FieldAttributeEnum.adFldUnspecified)
            .Fields.Append("ErrorCode", ADODB.DataTypeEnum.adInteger, 0, ADODB.FieldAttributeEnum.adFldUnspecified)
            .Fields.Append("ErrorCount", ADODB.DataTypeEnum.adInteger, 0, ADODB.FieldAttributeEnum.adFldUnspecified)
            .Fields.Append("LastErrorTime", ADODB.DataTypeEnum.adDate, 0, ADODB.FieldAttributeEnum.adFldUnspecified)
            .Fields.Append("System", ADODB.DataTypeEnum.adVarChar, 50, ADODB.FieldAttributeEnum.adFldUnspecified)
            .Fields.Append("Ignore", ADODB.DataTypeEnum.adBoolean, 0, ADODB.FieldAttributeEnum.adFldUnspecified)

            ' Fields can only be appended before Open; after this the layout is fixed.
            .Open()
        End With

        CreateMessageRecSet = rsReturn
    End Function

    Public Sub ClearIgnoreMessageList()
        Dim objSystem As dsSystem


        For Each objSystem In mCol
            objSystem.ClearIgnoredMessageLists()
        Next

        objSystem = Nothing
    End Sub

    ''' <summary>
    ''' returns a consolidated list of uncleared messages from all SYSTEMS --- ONLY the number
    ''' of uncleared messages requested?
    ''' </summary>
    ''' <param name="NumberToGet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUnclearedMessages(ByVal NumberToGet As Integer) As ADODB.Recordset
        ' NumberToGet is passed to each system in turn, so the result can hold up to NumberToGet
        ' rows per system. Systems whose rights allow no message kind are not queried, and
        ' connection state is not checked here.
        Dim objSystem As dsSystem
        Dim rsReturn As ADODB.Recordset
        Dim rsMessages As ADODB.Recordset
        Dim bUnclearedMessages As Boolean
        Dim OrigComputer As String

        rsReturn = CreateMessageRecSet()

        For Each objSystem In Me
            ' Reset for every system, so a skipped system does not copy the previous system's
            ' messages again.
            rsMessages = Nothing
            With objSystem.UserRights
                If (.CriticalMessage Or .WarningMessage Or .InformationalMessage) = True Then
                    rsMessages = objSystem.GetUnclearedMessages(.CriticalMessage, .WarningMessage, .InformationalMessage, NumberToGet)
                End If
            End With
            bUnclearedMessages = False

            If Not rsMessages Is Nothing Then
                ' Treated as empty only when EOF, BOF and a zero RecordCount all hold.
                If Not (rsMessages.EOF And rsMessages.BOF And rsMessages.RecordCount = 0) Then
                    bUnclearedMessages = True
                End If
            End If

            If bUnclearedMessages = True Then
                'copy message data to our recordset
                rsMessages.MoveFirst()
                While rsMessages.EOF = False
                    With rsReturn
                        ' Kept separately because the Ignore lookup below needs the same
                        ' empty-string fallback for a null computer name.
                        If IsDBNull(rsMessages.Fields("OriginatingComputer").Value) Then
                            OrigComputer = ""
                        Else
                            OrigComputer = rsMessages.Fields("OriginatingComputer").Value
                        End If
                        .AddNew()
                        .Fields("ErrorLogId").Value = rsMessages.Fields("ErrorLogId").Value
                        .Fields("ErrorTime").Value = rsMessages.Fields("ErrorTime").Value
                        If IsDBNull(rsMessages.Fields("ErrorText").Value) Then
                            .Fields("ErrorText").Value = ""
                        Else
                            .Fields("ErrorText").Value = rsMessages.Fields("ErrorText").Value
                        End If
                        .Fields("Type").Value = rsMessages.Fields("Type").Value
                        If IsDBNull(rsMessages.Fields("OriginatingComputer").Value) Then
                            .Fields("OriginatingComputer").Value = ""
                        Else
                            .Fields("OriginatingComputer").Value = rsMessages.Fields("OriginatingComputer").Value
                        End If
                        If IsDBNull(rsMessages.Fields("OriginatingUser").Value) Then
                            .Fields("OriginatingUser").Value = ""
                        Else
                            .Fields("OriginatingUser").Value = rsMessages.Fields("OriginatingUser").Value
                        End If
                        .Fields("RequiresAcknowledgment").Value = rsMessages.Fields("RequiresAcknowledgment").Value
                        .Fields("ErrorCode").Value = rsMessages.Fields("ErrorCode").Value
                        'ErrorCount does not get populated from the SERVER ... fill out default value.......and ignore it...
                        If IsDBNull(rsMessages.Fields("ErrorCount").Value) Then
                            .Fields("ErrorCount").Value = 1
                        Else
                            .Fields("ErrorCount").Value = rsMessages.Fields("ErrorCount").Value
                        End If
                        .Fields("LastErrorTime").Value = rsMessages.Fields("LastErrorTime").Value
                        ' Tags each row with its source system, since rows from all systems share
                        ' one recordset.
                        .Fields("System").Value = objSystem.SystemName
                        ' Marks rows whose error code and originating computer are on this
                        ' system's ignored list. Those rows are kept, not dropped.
                        .Fields("Ignore").Value = objSystem.RecordExists(rsMessages.Fields("ErrorCode").Value, OrigComputer)
                        .Update()
                    End With
                    rsMessages.MoveNext()
                End While
            End If
        Next

        ' Ascending by ErrorTime, and by System where times are equal.
        rsReturn.Sort = "ErrorTime , System "

CleanUp:
        GetUnclearedMessages = rsReturn

        'cleanup
        If Not rsMessages Is Nothing Then
            rsMessages = Nothing
        End If

        If Not rsReturn Is Nothing Then
            ' The return value already holds the recordset, so clearing this local does not affect
            ' what the caller gets.
            rsReturn = Nothing
        End If

        If Not objSystem Is Nothing Then
            objSystem = Nothing
        End If

        Exit Function

ErrorHandler:
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume CleanUp
        Resume

    End Function
    
	''' <summary>
	''' Adds an existing object under its SystemName without writing it to the servers file. A name
	''' already used as a key raises.
	''' </summary>
	Public Sub AddSystemWithMessages(ByRef obj As dsSystem)
		AddByObject(obj)
	End Sub
	
    ''' <summary>
    ''' returns a NEW dsSystems collection that contains only servers that have uncleared messages that are enabled in the user rights...
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
	Public Function SystemMessages() As dsSystems
		' The new collection shares the same dsSystem objects, not copies, and their
		' SystemsCollection still points at this one. Only connected systems whose rights allow
		' some message kind, and that have such messages, are added.
		Dim objServer As solleVan.dsSystem
		' The constructor gives the new collection an empty list and an unread servers file
		' object.
		Dim col As New dsSystems
		
		For	Each objServer In Me
			If objServer.IsConnected Then
                With objServer.UserRights
                    If (.CriticalMessage Or .WarningMessage Or .InformationalMessage) = True Then
                        If objServer.HasSystemMessages(.CriticalMessage, .WarningMessage, .InformationalMessage) = True Then
                            col.AddByObject(objServer)
                        End If
                    End If
                End With
			End If
		Next objServer
		
		'UPGRADE_NOTE: Object objServer may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		If Not objServer Is Nothing Then
			'UPGRADE_NOTE: Object objServer may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
			objServer = Nothing
		End If
		SystemMessages = col
	End Function
	
	Friend Sub AddByObject(ByRef obj As dsSystem)
		' Keys ignore case, so names differing only in case collide.
		mCol.Add(obj, obj.SystemName)
		
	End Sub
	
    ''' <summary>
    ''' Return Status of whether dsSystem already EXISTS in our collection.
    ''' </summary>
    ''' <param name="SystemName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
	Public Function SystemExists(ByVal SystemName As String) As Boolean
		' Blank or whitespace-only names return False without a lookup, and any error also returns
		' False.
		On Error GoTo ErrorHandler

        SystemExists = False
		Dim objSystem As dsSystem
		
        If Trim(SystemName) <> "" Then
            For Each objSystem In mCol
                ' This comparison is case-sensitive and uses the current SystemName, not the key
                ' the object is stored under.
                If objSystem.SystemName = SystemName Then
                    SystemExists = True
                    Exit For
                End If
            Next objSystem

            'UPGRADE_NOTE: Object objSystem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objSystem = Nothing

            If SystemExists = False Then
                'PCI 3547
                'There are times when the system HAs been added TO THIS collection
                'as a non uClient server or Max system like system.  This result is NOT returned
                'in the mcol loop above ON PURPOSE.  In those cases, let us see if the dsSystem
                'exists in THIS collection withOUT checking the ServersFile object as that
                'is more costly...
                SystemExists = SystemExistsCheck(SystemName)
            End If
        End If
		Exit Function
		
ErrorHandler: 
        'UPGRADE_NOTE: Object objSystem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objSystem = Nothing

        SystemExists = False
	End Function

    ''' <summary>
    ''' called ONLY if SystemExists does NOT return true and we haven't checked our ServersFile... may be assuming much here... 
    '''  running mcol(systemname) by itself is too costly of a call here plus possibly causes more problems..
    ''' </summary>
    ''' <param name="SystemName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SystemExistsCheck(ByVal SystemName As String) As Boolean
        On Error GoTo ErrorHandler
        DebugMessage("SystemExistsCheck Called for " & SystemName & " !!!!")
        Dim objSystem As dsSystem

        objSystem = mCol(SystemName)
        'UPGRADE_NOTE: Object objSystem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objSystem = Nothing

        SystemExistsCheck = True
        Exit Function
ErrorHandler:
        Return False
    End Function
	
	Public ReadOnly Property Environment() As dsEnvironment
		Get
			' Created once and read from the registry on first use. BuildCollection hands this
			' same instance to every dsSystem.
			If mobjEnvironment Is Nothing Then
				mobjEnvironment = New dsEnvironment
				mobjEnvironment.PopulateEnvironment_Registry()
			End If
			Environment = mobjEnvironment
		End Get
	End Property
	
	Public ReadOnly Property UserRights() As dsUserRights
		Get
			' Nothing until a collection has been built, and replaced with a new object on every
			' rebuild.
			UserRights = mobjMyUserRights
		End Get
	End Property
	
    Public ReadOnly Property UserRightsSummary() As dsUserRight
        Get
            ' Requires a built collection; before that mobjMyUserRights is Nothing.
            UserRightsSummary = mobjMyUserRights.UserRightsSummary
        End Get
    End Property
	
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsSystem
        Get
            ' Takes a 1-based position or a system name. An unknown name or an out-of-range
            ' position raises.
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property

	Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count
        End Get
	End Property

    ''' <summary>
    ''' used to enumerate through our ACTUAL dsSystem objects, NOT our servers file objects..
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		GetEnumerator = mCol.GetEnumerator
	End Function

    ''' <summary>
    ''' Open a solleVanFile...
    ''' </summary>
    ''' <param name="UserID"></param>
    ''' <param name="Password"></param>
    ''' <param name="PromptPath"></param>
    ''' <remarks></remarks>
	Public Sub OpenFile(ByVal UserID As String, ByVal Password As String, ByVal PromptPath As String)
		If mobjServersFile Is Nothing Then
			mobjServersFile = New solleVanFile.dsServerFile
		End If
		
		mobjServersFile.ReadFile("", True, UserID, Password, PromptPath)
		
		' The rebuild replaces every dsSystem object, so references callers held before are left
		' detached.
		Call BuildCollection()
	End Sub
	
    ''' <summary>
    ''' Builds our collection of dsSystems based upon our data in the servers file...
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BuildCollection()
        Dim objSys As solleVanFile.dsiSystem
        Dim cSystem As dsSystem
        Dim clTempConnectedSystems As Collection


        If Not mCol Is Nothing Then
            ' save temp connection status ...
            If mCol.Count > 0 Then
                clTempConnectedSystems = New Collection
                For Each cSystem In mCol
                    ' Saved by name before the old objects are torn down, so a system renamed in
                    ' the file loses its saved flag.
                    clTempConnectedSystems.Add(cSystem.ConnectTemp, cSystem.SystemName)
                    ' Breaks the back-reference so the old object no longer points at this
                    ' collection.
                    cSystem.SystemsCollection = Nothing
                Next
            End If
            For Each cSystem In mCol
                cSystem.PrepareDestroy()
            Next
        End If
        'UPGRADE_NOTE: Object cSystem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        cSystem = Nothing
        mCol = New Collection

        ' One rights object is shared by all systems built here.
        mobjMyUserRights = New dsUserRights

        For Each objSys In mobjServersFile
            cSystem = New dsSystem
            cSystem.ServersFile(mobjServersFile, objSys.SystemName)
            cSystem.SetUserRights(mobjMyUserRights)
            cSystem.Environment = Environment
            cSystem.SystemsCollection = Me
            ' Duplicate names in the servers file raise here.
            mCol.Add(cSystem, objSys.SystemName)
        Next

        'clean in case of ERROR
        'UPGRADE_NOTE: Object cSystem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        cSystem = Nothing

        'restore connections
        On Error Resume Next

        If Not clTempConnectedSystems Is Nothing Then
            If clTempConnectedSystems.Count > 0 Then
                For Each cSystem In mCol
                    cSystem.ConnectTemp = CBool(clTempConnectedSystems(cSystem.SystemName))
                Next
            End If
        End If


        If Not clTempConnectedSystems Is Nothing Then
            'UPGRADE_NOTE: Object clTempConnectedSystems may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            clTempConnectedSystems = Nothing
        End If

        If Not cSystem Is Nothing Then
            'UPGRADE_NOTE: Object cSystem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            cSystem = Nothing
        End If

        If Not objSys Is Nothing Then
            objSys = Nothing
        End If

    End Sub
    
    ''' <summary>
    ''' ADds a system to our .MDD File
    ''' </summary>
    ''' <param name="Password"></param>
    ''' <param name="UserID"></param>
    ''' <param name="RefreshInterval"></param>
    ''' <param name="TCPIPAddress"></param>
    ''' <param name="AutoConnect"></param>
    ''' <param name="NetworkName"></param>
    ''' <param name="SystemName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Add(ByVal Password As String, _
                        ByVal UserID As String, _
                        ByVal RefreshInterval As Short, _
                        ByVal TCPIPAddress As String, _
                        ByVal AutoConnect As Boolean, _
                        ByVal NetworkName As String, _
                        ByVal SystemName As String) _
                        As solleVan.dsSystem


        Dim RightsFileSystem As solleVan.dsSystem
        RightsFileSystem = Nothing


        ' The constructor always creates a servers file object, so this open runs only after
        ' PrepareDestroy has cleared it.
        If mobjServersFile Is Nothing Then
            OpenFile(UserID, Password, "")
        End If
        mobjServersFile.AddSystem(SystemName, AutoConnect, NetworkName, RefreshInterval, TCPIPAddress, UserID, Password)
        ' Rebuilding replaces every dsSystem, so the object returned is a new one looked up by
        ' name. The lookup raises if the file did not store that name.
        BuildCollection()

        RightsFileSystem = mCol(SystemName)
        Add = RightsFileSystem
    End Function
	
	Public Sub Remove(ByRef vntIndexKey As Object)
        Dim strSysName As String
        ' Any value IsNumeric accepts, including a name made only of digits, is taken as a
        ' position in the servers file rather than in this collection.
        If IsNumeric(vntIndexKey) Then
            strSysName = mobjServersFile.Item(vntIndexKey).SystemName
        Else
            strSysName = vntIndexKey
        End If

		mobjServersFile.DeleteSystem(strSysName)
		Call BuildCollection()
	End Sub

    ''' <summary>
    ''' Release ALL of our objects... and make sure internal references are taken care of
    ''' </summary>
    ''' <remarks></remarks>
	Public Sub PrepareDestroy()
		Dim obj As dsSystem
		
		If Not mCol Is Nothing Then
            For Each obj In mCol
                obj.PrepareDestroy()
            Next obj

            'UPGRADE_NOTE: Object obj may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            obj = Nothing
        End If
        'PCI 3547
        'UPGRADE_NOTE: Object mCol may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        mCol = Nothing
        'UPGRADE_NOTE: Object mobjServersFile may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        mobjServersFile = Nothing

        If Not mobjEnvironment Is Nothing Then
            'UPGRADE_NOTE: Object mobjEnvironment may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjEnvironment = Nothing
        End If

        If Not mobjMyUserRights Is Nothing Then
            'UPGRADE_NOTE: Object mobjMyUserRights may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjMyUserRights = Nothing
        End If
    End Sub
	
	Private Sub Class_Initialize_Renamed()
		gdteLastAPIDebugCheck = DateAdd(DateInterval.Minute, -1, Now)
		mCol = New Collection
		' The file object is not read here; the collection stays empty until OpenFile or Add.
		mobjServersFile = New dsServerFile
	End Sub
	
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	
	''' <summary>
	''' Only clears each system's back-reference. Unlike PrepareDestroy, it does not call
	''' PrepareDestroy on the systems.
	''' </summary>
	Private Sub Class_Terminate_Renamed()
		Dim obj As dsSystem
		
		If Not mCol Is Nothing Then
			For Each obj In mCol
				If obj.SystemsCollection Is Me Then obj.SystemsCollection = Nothing
			Next obj
		End If
		
		'UPGRADE_NOTE: Object obj may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		obj = Nothing
        'UPGRADE_NOTE: Object mCol may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        mCol = Nothing
		'UPGRADE_NOTE: Object mobjServersFile may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		mobjServersFile = Nothing
		If Not mobjEnvironment Is Nothing Then
			'UPGRADE_NOTE: Object mobjEnvironment may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
			mobjEnvironment = Nothing
		End If
		If Not mobjMyUserRights Is Nothing Then
			'UPGRADE_NOTE: Object mobjMyUserRights may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
			mobjMyUserRights = Nothing
		End If
	End Sub

    Protected Overloads Overrides Sub Finalize()
        ' Runs on the finalizer thread whenever garbage collection reaches this object, not at a
        ' predictable point.
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class
