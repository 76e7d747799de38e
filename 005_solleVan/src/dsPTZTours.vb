Imports ADODB


Public Class dsPTZTours
	Implements IEnumerable

    Private mobjMySystem As dsSystem
    Private mobjMyConnection As clsMyConnection

    Dim mCol As Collection
	
	Friend Sub DeleteAllPTZTours(ByVal CameraId As Integer)
		On Error GoTo L0
		Dim DSCompare As dsPTZTour
		Dim DSCompareCheck As Boolean

					' When the connection info is not valid, neither the database nor the
					' collection is touched.
					If ConnectionInfoValid() Then
						mobjMyConnection.ExecSQLFull("sp_DeleteALLPTZTours " & CameraId, False)
						DSCompare = GetTourForCamera(CameraId)
                                    If DSCompare Is Nothing Then
                                        DSCompareCheck = False
									Else
                                        DSCompareCheck = True
									End If
                                        
                                    ' GetTourForCamera is called again after each removal instead
                                    ' of removing inside a For Each, because a Collection may not
                                    ' be changed while it is being enumerated. The loop ends once
                                    ' no tour for this camera is left.
                                    While DSCompareCheck
										' Removes by the id key, so it finds only tours stored by
										' Add, which keys by CStr(PTZTourId).
										mCol.Remove(CStr(DSCompare.PTZTourId))
                                        DSCompare = Nothing
										DSCompare = GetTourForCamera(CameraId)
                                        If DSCompare Is Nothing Then
                                            DSCompareCheck = False
                                        Else
                                            DSCompareCheck = True
                                        End If
                                    End While
					End If


		Exit Sub
L0: 
		Err.Raise(Err.Number, Err.Source & "->DeleteAllPTZTours", Err.Description)
	End Sub
	
	' *********************************************************************
	'  SetConnectionTrusted Method
	'
	'  Notes: Sets the parameter which stipulates whether an active connection
	'         to a SQL Server is using a trusted connection.  That is, whether
	'         it required a User ID and Password to connect to the server.
	'
	' *********************************************************************
	Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
		mobjMyConnection.UseTrustedConnection = _useTrusted
	End Sub
	
    Public Function GetTourForCamera(ByVal CameraId As Integer) As dsPTZTour
		Dim DSEnum As dsPTZTour
		Dim ReturnValue As dsPTZTour
		
        ' Returns the first tour for the camera in insertion order, or Nothing when there is none.
        For Each DSEnum In mCol
				If DSEnum.CameraId = CameraId Then
					ReturnValue = DSEnum
					Exit For
				End If
            Next DSEnum
		
		If Not (DSEnum Is Nothing) Then
			DSEnum = Nothing
		End If
		
        GetTourForCamera = ReturnValue
        ReturnValue = Nothing
	End Function
	
	' **************************************************************************
	'  DeletePTZTour Method
	'  DEMO
	'
	'  Notes: Deletes the specified tour id from the database and tours object.
	'
	' **************************************************************************
    Public Sub DeletePTZTourEx(ByVal PTZTourId As Integer)
		On Error GoTo L0
		Dim strSQL As String
		
        ' An unknown id gives Nothing, and the method then does nothing.
        Dim thePTZTour As dsPTZTour = GetPTZTourById(PTZTourId)

        If (Not thePTZTour Is Nothing) Then

            If ConnectionInfoValid() Then
                ' Single quotes in the IP address are doubled before it is wrapped in quotes, e.g.
                ' a'b becomes 'a''b'.
                strSQL = "sp_DeletePTZTour " & _
                    thePTZTour.PTZTourId & ", " & _
                    "'" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"
                mobjMyConnection.ExecSQLFull(strSQL, False)
            End If

            thePTZTour = Nothing
            ' The tour leaves the collection even when ConnectionInfoValid is False and no delete
            ' was sent. The key is passed as text, because an Integer would be read as a 1-based
            ' position.
            Me.Remove(CStr(PTZTourId))
        End If

        Exit Sub
L0: 
        Err.Raise(Err.Number, Err.Source & "->DeletePTZTour", Err.Description)
    End Sub

    ' **************************************************************************
    '  DeletePTZTour Method
    '  DEMO
    '
    '  Notes: Deletes the specified tour name from the database and tours object.
    '
    ' **************************************************************************
    Public Sub DeletePTZTour(ByVal PTZTourName As String)

        ' Always raises error 100, naming the method to use instead.
        Err.Raise(100, _
            "dsPTZTours.DeletePTZTour", _
            "DeletePTZTour is no longer used. Use DeletePTZTourEx instead.")

	End Sub
	
	Private Function SaveNewTour(ByVal PTZTourName As String, _
	ByVal CameraId As Integer, _
	ByVal DwellSeconds As Short, _
	ByVal PTZTourActive As Boolean) As Integer
	
		On Error GoTo L1
		
	Dim objNewCommand As ADODB.Command
	Dim lngPivotID As Integer
	
		' Stays 0 when the connection info is invalid, and AddPTZTourEx treats 0 as failure.
		lngPivotID = 0
		
		If ConnectionInfoValid() Then
			objNewCommand = New ADODB.Command
			objNewCommand.CommandText = "sp_SavePTZTour"
			objNewCommand.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
			
			With mobjMyConnection
				.AddParamToCommand(objNewCommand, "pCameraId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, CameraId)
				' SaveNewTour always passes 0 here, and the procedure's return value is used as
				' the new tour's id.
				.AddParamToCommand(objNewCommand, "pPTZTourId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, 0)
				.AddParamToCommand(objNewCommand, "pPTZTourName", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 30, PTZTourName)
				.AddParamToCommand(objNewCommand, "pDwellSeconds", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, DwellSeconds)
				.AddParamToCommand(objNewCommand, "pActive", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, PTZTourActive)
				.AddParamToCommand(objNewCommand, "UserIP", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, mobjMySystem.Environment.IPAddress)

				' This is the return value parameter.
				.AddParamToCommand(objNewCommand, "RETURN_VALUE", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamOutput, 0, Nothing)

				lngPivotID = CInt(.ExecCommand(objNewCommand, False))
			End With
		End If

L0: 
		SaveNewTour = lngPivotID
		Exit Function
		
L1: 
		Err.Raise(Err.Number, Err.Source & "->dsPTZTours.SaveNewTour", Err.Description)
		Resume L0
	End Function
	
	' **************************************************************************
	'  AddTourStop Method
	'  DEMO
	'
	'  Notes: Adds the location ID and the next order number to the database and tours object.
	'
	' **************************************************************************
	Public Sub AddTourStop(ByVal PTZTourId As Integer, ByVal PresetNumber As Short)
		If PTZTourIDExists(PTZTourId) Then
			' The new stop's order number is the current stop count plus 1, e.g. 3 stops give
			' order 4. Nothing happens when the id is not in the collection.
			mCol.Item(CStr(PTZTourId)).AddPTZStop(mCol.Item(CStr(PTZTourId)).PTZStops.Count + 1, PresetNumber)
		End If
	End Sub
	
	' **************************************************************************
	'  DeleteAllTourStopsID Method
	'  DEMO
	'
	'  Notes: Delete all tour stops from the database and tours object.
	'
	' **************************************************************************
	Public Sub DeleteAllPTZTourStopsID(ByVal PTZTourId As Integer)
		If PTZTourIDExists(PTZTourId) Then
			Call mCol.Item(CStr(PTZTourId)).DeleteAllPTZStops()
		End If
	End Sub
	
	' **************************************************************************
	'  DeleteTour Method
	'  DEMO
	'
	'  Notes: Delete specified tour location from the database and tours object.
	'
	' **************************************************************************
	Public Sub DeletePTZTourStopID(ByVal PTZTourId As Integer, ByVal OrderNumber As Short)
		If PTZTourIDExists(PTZTourId) Then
			Call mCol.Item(CStr(PTZTourId)).DeletePTZStop(OrderNumber)
		End If
	End Sub
	
	' **************************************************************************
	'  PTZTourStopsSwapOrder Method
	'  DEMO
	'
	'  Notes: Change the order of two tour stop locations in the database and tours object.
	'
	' **************************************************************************
	Public Sub PTZTourStopsSwapOrder(ByVal PTZTourId As Integer, ByVal OrderFrom As Short, ByVal OrderTo As Short)
		' Nothing happens when the id is not in the collection.
		If PTZTourIDExists(PTZTourId) Then
			Call mCol.Item(CStr(PTZTourId)).PTZStops.SwapOrder(OrderFrom, OrderTo)
		End If
	End Sub
	
	' **************************************************************************
	'  PTZTourIDExists Property Get
	'  DEMO
	'
	'  Notes: Determine whether the specified tour id exists in the collection.
	'
	' **************************************************************************
	Public Function PTZTourIDExists(ByVal PTZTourId As Integer) As Boolean
		Dim aTour As dsPTZTour
		
		aTour = GetPTZTourById(PTZTourId)
		If aTour Is Nothing Then
			PTZTourIDExists = False 
		Else
			aTour = Nothing 
            PTZTourIDExists = True
        End If
	End Function
	
	' **************************************************************************
	'  PTZTourByID Property Get
	'  DEMO
	'
	'  Notes: Gets a pointer to the specified tour id.  If the tour does not exist, it
	'not return a pointer to any object.
	'
	' **************************************************************************
	Public Function GetPTZTourById(ByVal PTZTourId As Integer) As dsPTZTour
		On Error GoTo L0
		Dim aTour As dsPTZTour
		
		' Collection.Item raises for a missing key. The handler jumps to L0 with aTour still
		' Nothing, so a missing id returns Nothing instead of an error. The key is the id as text,
		' e.g. 42 becomes "42".
		aTour = mCol.Item(CStr(PTZTourId))

L0: 
        GetPTZTourById = aTour
        aTour = Nothing

    End Function
	
	' **************************************************************************
	'  ChangeTourData Method
	'  DEMO
	'
	'  Notes: Changes the tour name in the database and tours object.
	'
	' **************************************************************************
	Public Sub ChangeTourDataEx(ByVal TourName As String, ByVal DwellSeconds As Short, ByVal PTZTourActive As Boolean, ByVal PTZTourId As Integer)
        Dim lngPivotID As Integer

		On Error GoTo L1
        Dim objNewCommand As ADODB.Command

		Dim apivot As dsPTZTour = GetPTZTourById(PTZTourId)

        ' The tour in memory is changed before the save, so it keeps the new values even if the
        ' save fails or is skipped.
        If Not (apivot Is Nothing) Then
            apivot.PTZTourName = TourName
            apivot.DwellTime = DwellSeconds
            apivot.PTZTourActive = PTZTourActive

            If ConnectionInfoValid() Then
                objNewCommand = New ADODB.Command
                objNewCommand.CommandText = "sp_SavePTZTour"
                objNewCommand.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc

                With mobjMyConnection
                    .AddParamToCommand(objNewCommand, "pCameraId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, apivot.CameraId)
                    .AddParamToCommand(objNewCommand, "pPTZTourId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, apivot.PTZTourId)
                    .AddParamToCommand(objNewCommand, "pPTZTourName", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 30, TourName)
                    .AddParamToCommand(objNewCommand, "pDwellSeconds", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, DwellSeconds)
                    .AddParamToCommand(objNewCommand, "pActive", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, PTZTourActive)
                    .AddParamToCommand(objNewCommand, "UserIP", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, mobjMySystem.Environment.IPAddress)


                    ' This is the return value parameter.
                    .AddParamToCommand(objNewCommand, "RETURN_VALUE", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamOutput, 0, Nothing)

                    lngPivotID = CInt(.ExecCommand(objNewCommand, False))
                End With
            End If

            ' Only a positive id from the save makes the new values the copy that Changed and
            ' UndoChanges compare against. Otherwise they stay as unsaved edits.
            If lngPivotID > 0 Then
                apivot.MakeCopy()
            End If

        End If

L0: 
        apivot = Nothing
        objNewCommand = Nothing

        Exit Sub
L1: 
        Err.Raise(Err.Number, Err.Source & "->dsPTZTours.ChangeTourDataEx", Err.Description)
        Resume L0

    End Sub
	
	' **************************************************************************
	'  ChangeTourData Method
	'  DEMO
	'
	'  Notes: Changes the tour name in the database and tours object.
	'
	' **************************************************************************
    Public Sub ChangeTourData(ByVal OldName As String, _
        ByVal NewName As String, _
        ByVal DwellSeconds As Short, _
        ByVal PTZTourActive As Boolean)

        Err.Raise(100, _
            "dsPTZTours.ChangeTourData", _
            "ChangeTourData method no longer used." & vbNewLine & _
            "Use ChangeTourDataEx instead.")

	End Sub
	
	' **************************************************************************
	'  ChangeTourName Method
	'  DEMO
	'
	'  Notes: Changes the tour name in the database and tours object.
	'
	' **************************************************************************
    Public Sub ChangeTourName(ByVal OldName As String, _
        ByVal NewName As String)

        Err.Raise(100, _
            "dsPTZTours.ChangeTourName", _
            "ChangeTourName method no longer used." & vbNewLine & _
            "Use ChangeTourDataEx instead.")

    End Sub
	
	' **************************************************************************
	'  SaveData Property Let
	'  DEMO
	'
	'  Notes: Saves tours and tour stops to the database.
	'
	' **************************************************************************
	Friend Sub SaveData()
		Dim apivot As dsPTZTour
		Dim lngPivotID As Integer
		Dim strSaveSQL As String
		Dim asset As dsPTZTourStop
		
		Dim objNewCommand As ADODB.Command
		Dim blNewPivotAdded As Boolean

        If ConnectionInfoValid() Then
            For Each apivot In mCol
                ' A positive return from sp_SavePTZTour is taken as the tour's id and written
                ' back. A return of 0 or less leaves the id as it is and skips saving the stops.
                If apivot.TourMainChanged() Then
                    objNewCommand = New ADODB.Command
                    objNewCommand.CommandText = "sp_SavePTZTour"
                    objNewCommand.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc

                    With mobjMyConnection
                        .AddParamToCommand(objNewCommand, "pCameraId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, apivot.CameraId)
                        .AddParamToCommand(objNewCommand, "pPTZTourId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, apivot.PTZTourId)
                        .AddParamToCommand(objNewCommand, "pPTZTourName", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 30, apivot.PTZTourName)
                        .AddParamToCommand(objNewCommand, "pDwellSeconds", ADODB.DataTypeEnum.adSmallInt, ADODB.ParameterDirectionEnum.adParamInput, 0, apivot.DwellTime)
                        .AddParamToCommand(objNewCommand, "pActive", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput, 0, apivot.PTZTourActive)
                        .AddParamToCommand(objNewCommand, "UserIP", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, mobjMySystem.Environment.IPAddress)

                        ' This is the return value parameter.
                        .AddParamToCommand(objNewCommand, "RETURN_VALUE", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamOutput, 0, Nothing)

                        lngPivotID = CInt(.ExecCommand(objNewCommand, False))

                        If lngPivotID > 0 Then
                            apivot.PTZTourId = lngPivotID
                            blNewPivotAdded = True
                        Else
                            blNewPivotAdded = False
                        End If

                    End With

                Else

                    ' An unchanged tour still has its stops saved, provided it already has a
                    ' positive id.
                    blNewPivotAdded = (apivot.PTZTourId > 0)

                End If

                If blNewPivotAdded Then

                    ' If the tour has any stops changed
                    If apivot.PTZStopsChanged() Then

                        ' If we have at least one stop, add them to the db
                        If apivot.PTZStops.Count > 0 Then
                            For Each asset In apivot.PTZStops
                                strSaveSQL = "sp_SavePTZStop " & apivot.PTZTourId
                                strSaveSQL = strSaveSQL & ", " & CStr(asset.OrderNumber)
                                strSaveSQL = strSaveSQL & ", " & CStr(asset.PresetNumber)
                                With mobjMyConnection
                                    Call .ExecSQLFull(strSaveSQL, False)
                                End With
                            Next
                        End If

                        ' Need to delete all old stops currently in the DB during
                        ' this save.
                        strSaveSQL = "sp_DeletePTZStops " & apivot.PTZTourId & ", " & apivot.PTZStops.Count & ", " & "'" & Replace(mobjMySystem.Environment.IPAddress, "'", "''") & "'"
                        ' Runs after the stops are saved, and also when the tour has no stops.
                        ' With no stops, this is the only call made, with a count of 0.
                        Call mobjMyConnection.ExecSQLFull(strSaveSQL, False)
                    End If

                    ' Only a tour that was saved takes its current values as its copy.
                    apivot.MakeCopy()

                End If

            Next apivot
        End If

        If Not (objNewCommand Is Nothing) Then
            objNewCommand = Nothing
        End If
        If Not (asset Is Nothing) Then
            asset = Nothing
        End If
        If Not (apivot Is Nothing) Then
            apivot = Nothing
        End If

        ' Each saved tour has taken its current values as its copy above. Tours that were not
        ' saved keep their earlier copy.

    End Sub
	
	' **************************************************************************
	'  GetAllData Method
	'  DEMO
	'
	'  Notes: Retrieve all tour and tour stop data from the database.
	'
	' **************************************************************************
	Friend Sub GetAllData()
		Dim strPivotName As String
		' Starts at 0, so the first row always opens a tour unless its PTZTourId is 0. In that
		' case aPivot stays Nothing and that row's stop is skipped.
		Dim lngPivotID As Integer
		Dim aPivot As dsPTZTour
		
		Dim lngCameraId As Integer
		
		Dim rsPivot As ADODB.Recordset
		
		On Error GoTo L0
		' Replaces the whole collection, so a reload discards unsaved edits and any tours held
		' only in memory.
		mCol = New Collection
		
		If ConnectionInfoValid() Then
			rsPivot = mobjMyConnection.GetRecordsetFromSQL("sp_GetAllPTZTours ", False)
			If Not (rsPivot Is Nothing) Then

				With rsPivot
					' Rows come one per stop, and a new tour starts whenever PTZTourId differs
					' from the previous row. Rows of one tour must therefore be adjacent. If an id
					' came back after another tour, Add would get the same key again and
					' Collection.Add raises on the duplicate.
					Do While Not .EOF
						' Check to see whether or not we need to add a new pivot.
						If lngPivotID <> .Fields("PTZTourId").Value Then
							' It wasn't the same, so let's add a new pivot and set it up.
							
                            If IsDBNull(.Fields("PTZTourName").Value) Then
                                strPivotName = ""
                            Else
                                strPivotName = .Fields("PTZTourName").Value
                            End If
							
							lngPivotID = .Fields("PTZTourId").Value
							lngCameraId = .Fields("CameraId").Value
							
							aPivot = Add(strPivotName, lngPivotID, lngCameraId)
							
							aPivot.DwellTime = .Fields("DwellSeconds").Value
							aPivot.PTZTourActive = .Fields("Active").Value
						End If
						
						' A tour with no stops still gives one row, with null stop columns. The
						' null checks keep such a row from adding a stop.
						If Not (aPivot Is Nothing) Then
							' Now, if we aren't on the first record, we must have a stop,
							' so let's fill the stop data.
							If Not IsDBNull(.Fields("OrderNumber").Value) And _
							Not IsDBNull(.Fields("PresetNumber").Value) And _
							Not IsDBNull(.Fields("DwellSeconds").Value) Then
								aPivot.AddPTZStop(.Fields("OrderNumber").Value, .Fields("PresetNumber").Value)
							End If
						End If
						
						.MoveNext()
					Loop 
					
				End With 
				
                rsPivot.Close()
                rsPivot = Nothing
            End If
        End If
		
        If Not (aPivot Is Nothing) Then
            aPivot = Nothing
        End If

        MakeCopy()

        Exit Sub

L0: 
        If Not (rsPivot Is Nothing) Then
            With rsPivot
                .Close()
            End With

            rsPivot = Nothing
        End If

        Err.Raise(Err.Number, Err.Source & "->dsPTZTours.GetData", Err.Description)

    End Sub
	
	' **************************************************************************
	'  GetData Method
	'  DEMO
	'
	'  Notes: Retrieve tour and tour stop data from the database.
	'
	' **************************************************************************
	Friend Sub GetData(ByVal CameraId As Integer)
	
		Dim strPivotName As String
		Dim lngPivotID As Integer
		Dim aPivot As dsPTZTour
		
		Dim lngCameraId As Integer
		
		Dim rsPivot As ADODB.Recordset
		
		On Error GoTo L0
		' The collection is replaced, so afterwards it holds only this camera's tours. Rows of one
		' tour must be adjacent here as well, or Add raises on the duplicate key.
		mCol = New Collection
		
		If ConnectionInfoValid() Then
			rsPivot = mobjMyConnection.GetRecordsetFromSQL("sp_GetPTZTour " & CameraId, False)
			If Not (rsPivot Is Nothing) Then
				With rsPivot
					Do While Not .EOF
							' Check to see whether or not we need to add a new pivot.
							If lngPivotID <> .Fields("PTZTourId").Value Then
								' It wasn't the same, so let's add a new pivot and set it up.
								
                                If IsDBNull(.Fields("PTZTourName").Value) Then
                                    strPivotName = ""
                                Else
                                    strPivotName = .Fields("PTZTourName").Value
                                End If
								
								lngPivotID = .Fields("PTZTourId").Value
								lngCameraId = .Fields("CameraId").Value
								
								aPivot = Add(strPivotName, lngPivotID, lngCameraId)
								
								aPivot.DwellTime = .Fields("DwellSeconds").Value
								aPivot.PTZTourActive = .Fields("Active").Value
                            End If

                            If Not (aPivot Is Nothing) Then
                                ' Now, if we aren't on the first record, we must have a stop,
                                ' so let's fill the stop data.
                                If Not IsDBNull(.Fields("OrderNumber").Value) And _
                                Not IsDBNull(.Fields("PresetNumber").Value) And _
                                Not IsDBNull(.Fields("DwellSeconds").Value) Then
                                    aPivot.AddPTZStop(.Fields("OrderNumber").Value, .Fields("PresetNumber").Value)
                                End If
                            End If

                            .MoveNext()
                    Loop 
					
				End With 
				
                rsPivot.Close()
                rsPivot = Nothing
            End If
        End If

        If Not (aPivot Is Nothing) Then
            aPivot = Nothing
        End If

        MakeCopy()

        Exit Sub

L0: 
        If Not (rsPivot Is Nothing) Then
            With rsPivot
                .Close()
            End With

            rsPivot = Nothing
        End If

        Err.Raise(Err.Number, Err.Source & "->dsPTZTours.GetData", Err.Description)

    End Sub
	
	' **************************************************************************
	'  MakeCopy Method
	'
	'  Notes: Make a complete copy of all tour and tour stop data into a
	'         "copy" data structure for those items that get data originally
	'         from the database and then make changes to them before saving
	'         it.  After everything has been saved the data from the original
	'         is then assigned to the copy when MakeCopy is called. This means
	'         that changes can easily be undone by simply reassigning all of
	'         the data from the copy back to the original data if the user
	'         decides he doesn't want to save the data he has made changes to.
	'
	' **************************************************************************
	Private Sub MakeCopy()
		Dim aTour As dsPTZTour
		
		' Each tour's copy becomes its current values, which UndoChanges later restores.
		For Each aTour In mCol
			aTour.MakeCopy()
        Next aTour

        If Not (aTour Is Nothing) Then
            aTour = Nothing
        End If

    End Sub
	
	' **************************************************************************
	'  Changed Method
	'
	'  Notes: Returns true if data has been modified, false otherwise.
	'
	' **************************************************************************
	Public Function Changed() As Boolean
		Dim aTour As dsPTZTour
		Dim result As Boolean
		
		result = False
		
		' Stops at the first changed tour. An empty collection gives False.
		For Each aTour In mCol
            If (aTour.Changed()) Then
                result = True
                Exit For
            End If
        Next aTour

        If Not (aTour Is Nothing) Then
            aTour = Nothing
        End If

        Changed = result

    End Function

    ' **************************************************************************
    '  UndoChanges Method
    '
    '  Notes: Undoes all data changes since last saved.
    '
    ' **************************************************************************
    Public Sub UndoChanges()

		' Restores values only for tours still in the collection. A tour deleted by
		' DeletePTZTourEx is already gone from the database and the collection and does not come
		' back.
		Dim aTour As dsPTZTour
		
        For Each aTour In mCol
            aTour.UndoChanges()
        Next
    End Sub

    ' *********************************************************************
    '  System Property Let
    '
    '  Notes: Sets the value for the system that the object is for.
    '
    ' *********************************************************************
    Public Property System_Renamed() As dsSystem
        Get
            ' Used when returning a value.
            System_Renamed = mobjMySystem
        End Get
        Set(ByVal Value As dsSystem)
            ' Used when setting a value.

            mobjMySystem = Value
        End Set
    End Property

    ' **************************************************************************
    '  dsPivot Property Get
    '  DEMO
    '
    '  Notes: Gets a pointer to the specified index.  See note above for
    '         explanation of possible index values.
    '
    ' **************************************************************************
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsPTZTour
        Get
            ' An Integer argument is read as a 1-based position, not as a tour id. Item(2) is the
            ' second tour, while Item("2") is the tour with id 2.
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property

    ' **************************************************************************
    '  Count Property Get
    '  DEMO
    '
    '  Notes: Gets the number of tours.
    '
    ' **************************************************************************
    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count()
        End Get
    End Property
	
	' **************************************************************************
	'  GetEnumerator
	' based on PivotsEnum.
	'
	' **************************************************************************
	Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
		GetEnumerator = mCol.GetEnumerator
	End Function
	
	' *********************************************************************
	'  ConnectionInfo Property Get
	'
	'  Notes: Gets a pointer to the member object that contains the data
	'         required to connect to the database.  This property is only
	'         for use within solleVan.Connection, which contains this object.
	'
	' *********************************************************************
	Friend ReadOnly Property ConnectionInfo() As clsMyConnection
		Get
			ConnectionInfo = mobjMyConnection
		End Get
	End Property
	
	' **************************************************************************
	'  PTZTourNameExists Property Get
	'  DEMO
	'
	'  Notes: Determine whether the specified tour name exists in the collection.
	'
	' **************************************************************************
	Public Function PTZTourNameExists(ByVal PTZTourName As String) As Boolean
		
		On Error GoTo L0
		
		Dim aPivot As dsPTZTour
		' Looks for the name without regard to case, whichever key the tour was stored under.
		' Any error gives False.
		aPivot = PTZTourByName(PTZTourName)
		PTZTourNameExists = Not (aPivot Is Nothing)
		aPivot = Nothing
		Exit Function
		
L0: 
		PTZTourNameExists = False
	End Function
	
	' **************************************************************************
	'  PTZTourByID Property Get
	'  DEMO
	'
	'  Notes: Gets a pointer to the specified tour name.  See note above for
	'         explanation of possible index values.
	'
	' **************************************************************************
	Public Function PTZTourByName(ByVal PTZTourName As String) As dsPTZTour
		
		On Error GoTo L0
		
		Dim aPivot As dsPTZTour
		Dim ReturnValue As dsPTZTour
		
		' Compares names without regard to case, whichever key the tour was stored under. A
		' missing name returns Nothing.
		For Each aPivot In mCol
			If LCase(aPivot.PTZTourName) = LCase(PTZTourName) Then
				ReturnValue = aPivot
				Exit For
			End If
		Next aPivot
		aPivot = Nothing
		PTZTourByName = ReturnValue
		Exit Function
		
L0: 
		PTZTourByName = Nothing
		
	End Function
	
	' **************************************************************************
	'  AddPTZTour Method
	'  DEMO
	'
	'  Notes: Adds a new tour name to the database and tours object.
	'
	' **************************************************************************
	Public Function AddPTZTourEx(ByVal PTZTourName As String, ByVal CameraId As Integer, ByVal DwellSeconds As Short) As Integer
		
		On Error GoTo L0
		
		Dim lngPivotID As Integer
		Dim apivot As dsPTZTour
		
		lngPivotID = SaveNewTour(PTZTourName, CameraId, DwellSeconds, True)
		' A result of 0 means the tour was not saved. The error raised carries the connection's
		' last error number, source and description.
		If lngPivotID = 0 Then
			Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource & "->dsPTZTours.AddPTZTour", mobjMyConnection.ErrorDescription)
		Else
			' The tour enters the collection only after the database has given it an id. MakeCopy
			' then makes it start with no unsaved changes.
			apivot = Add(PTZTourName, lngPivotID, CameraId)
			
			apivot.DwellTime = DwellSeconds
			' New tours are always saved and kept as active.
			apivot.PTZTourActive = True
			
			apivot.MakeCopy()
			apivot = Nothing
		End If
		
		AddPTZTourEx = lngPivotID
		Exit Function
		
L0: 
		Err.Raise(Err.Number, Err.Source, Err.Description)
		Resume
	End Function
	
	' **************************************************************************
	'  AddPTZTour Method
	'  DEMO
	'
	'  Notes: Adds a new tour name to the database and tours object.
	'
	' **************************************************************************
    Public Sub AddPTZTour(ByVal PTZTourName As String, _
        ByVal CameraId As Integer, _
        ByVal DwellSeconds As Short)

        Err.Raise(100, _
            "dsPTZTours.AddPTZTour", _
            "AddPTZTour is no longer used. Use AddPTZTourEx instead.")

    End Sub
	
	' New method to add a PTZ tour using the object (used by the delete by camera ref id)
	
	Friend Sub AddByObj(ByRef objTour As dsPTZTour)
		' Keys by the lower-cased name, not by id as Add does. GetPTZTourById, DeletePTZTourEx and
		' the stop methods do not find a tour added here. Two names that differ only in case raise
		' a duplicate-key error.
		mCol.Add(objTour, LCase(objTour.PTZTourName))
	End Sub
	
	' **************************************************************************
	'  Add Method
	'
	'  Notes: Adds a new tour name to the tours object only.
	'
	' **************************************************************************
	Friend Function Add(ByVal PTZTourName As String, ByVal PTZTourId As Integer, ByVal CameraId As Integer) As dsPTZTour
		' This file addition was changed to avoid passing thru this method an object
		' variable that is setup within GetData.  (objTour was changed to newTour in
		' the line below in the file addition.)  This needs to be fully tested, but
		' this same correction was performed at the same time and was successfully
		' tested with matrixes.
		Dim newTour As dsPTZTour
		Dim objTour As dsPTZTour
        Dim ReturnValue As dsPTZTour

        newTour = New dsPTZTour
        objTour = newTour
        With objTour
            .PTZTourName = PTZTourName
            .PTZTourId = PTZTourId
            .CameraId = CameraId
        End With

		objTour = Nothing
		
		' The key is the id as text. A second tour with the same id raises.
		mCol.Add(newTour, CStr(PTZTourId))
		
		ReturnValue = newTour
		newTour = Nothing
		Add = ReturnValue
		
	End Function
	
	' **************************************************************************
	'  Remove Method
	'  DEMO
	'
	'  Notes: Remove the specified tour name from the tours object.
	'
	' **************************************************************************
	Private Sub Remove(ByRef vntIndexKey As Object)
		'removes an element from the collection. vntIndexKey contains either the
		' Key or the Index of the element to be removed.
		mCol.Remove(vntIndexKey)
	End Sub
	
	' *********************************************************************
	'  ConnectionInfoValid Method
	'
	'  Notes: Checks to make sure that all the information needed to connect
	'         to the server is valid.
	'
	'  Returns True if all values are allocated, False otherwise.
	'
	' *********************************************************************
	Private Function ConnectionInfoValid() As Boolean
		
		' Gives False without contacting anything when no connection object exists.
		If mobjMyConnection Is Nothing Then
			ConnectionInfoValid = False
		Else
			With mobjMyConnection
				' The credentials and server address are copied from the system object on every
				' call, so later changes to it take effect. System_Renamed must be set first,
				' because with it unset, reading UserID raises.
				.UserName = mobjMySystem.UserID
				.Password = mobjMySystem.Password
				.ServerIP = mobjMySystem.TCPIPAddress
			End With
			ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid()
		End If
		
	End Function

    Friend Sub PrepareDestroy()
        ' After this, any member that uses the collection fails until GetData or GetAllData
        ' creates a new one.
        mCol = Nothing
        If Not (mobjMySystem Is Nothing) Then
            mobjMySystem = Nothing
        End If
        If Not (mobjMyConnection Is Nothing) Then
            mobjMyConnection = Nothing
        End If
    End Sub

    ' *********************************************************************
    '  Class_Initialize Method
    '
    '  Notes: Sets all member "default" values before the user ever has
    '         access to the object.
    '
    ' *********************************************************************
    Private Sub Class_Initialize_Renamed()
        mCol = New Collection
        mobjMyConnection = New clsMyConnection
    End Sub

    Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	
	' *********************************************************************
	'  Class_Terminate Method
	'
	'  Notes: Sets all member objects correctly before the user completely
	'         loses access to this object.
	'
	' *********************************************************************
    Private Sub Class_Terminate_Renamed()

        If Not (mobjMySystem Is Nothing) Then
            mobjMySystem = Nothing
        End If
        If Not (mobjMyConnection Is Nothing) Then
            mobjMyConnection = Nothing
        End If

        mCol = Nothing

    End Sub

    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class
