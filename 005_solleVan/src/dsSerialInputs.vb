#Region "Class dsSerialInputs"

#Region "Properties"


#End Region

#Region "Collection Process"

''' <summary>
''' Collection of serial input devices, keyed by the text of each SerialId. It loads the devices
''' from the database, keeps each device's text lists, and writes changes back through stored
''' procedures.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsSerialInputs_NET.dsSerialInputs")> _
Public Class dsSerialInputs
    Implements IEnumerable
    Private mobjMySystem As dsSystem
    Private mobjMyConnection As clsMyConnection
    'local variable to hold collection
    Private mCol As Collection

    ''' <summary>
    ''' Must be set before any method that touches the database. ConnectionInfoValid and the schema
    ''' version checks read this object.
    ''' </summary>
    Friend WriteOnly Property System_Renamed() As dsSystem
        Set(ByVal Value As dsSystem)
            mobjMySystem = Value
        End Set
    End Property

    ''' <summary>
    ''' The key is the decimal text of SerialId, or a 1-based position. A missing key or an
    ''' out-of-range index raises an error.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsSerialinput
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
            Count = mCol.Count()
        End Get
    End Property

    ''' <summary>
    ''' Takes effect on the next connection this class opens.
    ''' </summary>
    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub

    ''' <summary>
    ''' Enumerates the inputs in the order they were added.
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
    ''' The lookup raises an error when the key is missing, and the error handler turns that into
    ''' False. The key is the decimal text of the ID, the same key that Add uses.
    ''' </summary>
    Friend Function InputExists(ByVal ID As Integer) As Boolean
        On Error GoTo ErrSection
        Dim SerialInput As dsSerialinput
        SerialInput = mCol.Item(CStr(ID))
        SerialInput = Nothing
        InputExists = True
        Exit Function
ErrSection:
        InputExists = False
    End Function

    ''' <summary>
    ''' Calls UndoChanges on each input. Nothing is sent to the database.
    ''' </summary>
    Public Sub UndoChanges()
        Dim SerialInput As dsSerialinput
        For Each SerialInput In mCol
            SerialInput.UndoChanges()
        Next SerialInput
    End Sub

    ''' <summary>
    ''' Removes at most one entry per call: the first one whose COMPortName is empty. Returns True
    ''' only when an entry was removed, so a caller clears several empty ports by calling until it
    ''' returns False. An empty list returns False.
    ''' </summary>
    Friend Function RemoveEmptyCOMPorts() As Boolean
        Dim i As Short
        Dim blnFound As Boolean
        Dim RetVal As Boolean

        If (mCol.Count > 0) Then
            blnFound = False
            For i = 1 To mCol.Count
                ' Collection indexes start at 1, so i runs from 1 to Count.
                If (mCol.Item(i).COMPortName = "") Then
                    blnFound = True
                    Exit For
                End If
            Next i
            ' When the loop exits early, i still holds the index of the empty entry, and that
            ' index is what gets removed.
            If blnFound Then
                mCol.Remove((i))
            End If
            RetVal = blnFound
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' True as soon as any input reports a change. An empty list gives False.
    ''' </summary>
    Public Function Changed() As Boolean
        Dim SerialInput As dsSerialinput
        Dim Res As Boolean
        Dim RetVal As Boolean


        Res = False
        For Each SerialInput In mCol
            If (SerialInput.Changed()) Then
                Res = True
                Exit For
            End If
        Next SerialInput
        RetVal = Res
        'UPGRADE_NOTE: Object SerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        SerialInput = Nothing
        Return RetVal
    End Function

    ''' <summary>
    ''' Only inputs that report Changed are written. The loop stops at the first input whose save
    ''' returns False, so inputs after it stay unsaved.
    ''' </summary>
    Friend Sub SaveData(ByVal SetAsDefault As Boolean)
        Dim SerialInput As dsSerialinput

        On Error GoTo ErrSection


        If ConnectionInfoValid() Then
            If mobjMyConnection.OpenConnection() Then
                For Each SerialInput In mCol
                    If (SerialInput.Changed()) Then
                        If SaveSerialInput(SerialInput, SetAsDefault) Then
                            ' MakeCopy runs only after a successful save, so an input that failed
                            ' to save still reports Changed.
                            SerialInput.MakeCopy()
                        Else
                            Exit For
                        End If
                    End If
                Next SerialInput
            End If
        End If

ExitSub:
        If (SerialInput IsNot Nothing) Then
            'UPGRADE_NOTE: Object SerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            SerialInput = Nothing
        End If
        Call mobjMyConnection.CloseConnection()
        Exit Sub

ErrSection:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrSrc As String = Err.Source
        Dim strErrDesc As String = Err.Description
        Call mobjMyConnection.CloseConnection()
        Err.Raise(lngErrNum, strErrSrc, strErrDesc)
        Resume ExitSub
    End Sub


    ''' <summary>
    ''' Deletes the device in the database and then removes it from the local list.
    ''' </summary>
    Friend Sub DeleteSerialInput(ByVal SerialInputID As Integer)
        Dim Cmd As ADODB.Command
        Dim ParamName As String

        On Error GoTo ErrSection
        If ConnectionInfoValid() Then
            If mobjMyConnection.OpenConnection() Then
                'check for and remove ptz settings
                If Me.PTZUndo(SerialInputID) Then
                    Cmd = New ADODB.Command
                    Cmd.CommandText = "sp_SerialInputDeviceDelete"
                    Cmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
                    With mobjMyConnection
                        ParamName = "SerialID"
                        .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                           ADODB.ParameterDirectionEnum.adParamInput, 0, SerialInputID)

                        ' UserIP is sent only to schemas that pass the 2.0.0 check.
                        If Me.mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
                            ParamName = "UserIP"
                            .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, Me.mobjMySystem.Environment.IPAddress)
                        End If

                        .ExecCommandNoReturnVal(Cmd, True)
                    End With

                    'UPGRADE_NOTE: Object Cmd may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                    Cmd = Nothing
                End If
                Call mobjMyConnection.CloseConnection()

                'update local col
                Call Me.Remove(CStr(SerialInputID))
            End If
        End If

ExitSub:
        If (Cmd IsNot Nothing) Then
            'UPGRADE_NOTE: Object Cmd may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            Cmd = Nothing
        End If

        Exit Sub

ErrSection:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrSrc As String = Err.Source
        Dim strErrDesc As String = Err.Description
        Call mobjMyConnection.CloseConnection()
        Err.Raise(lngErrNum, strErrSrc, strErrDesc)
        Resume ExitSub
    End Sub

    ''' <summary>
    ''' Returns the NumberPTZCameras value from the last row returned, or 0 when no rows come back
    ''' or the connection settings are not valid. This method does not open the connection itself.
    ''' </summary>
    Public Function NumberPTZCamerasOnInput(ByVal SerialInputID As Integer) As Integer
        On Error GoTo ErrSection
        Dim SQL As String
        Dim RS As ADODB.Recordset
        Dim RetVal As Integer

        RetVal = 0

        If Me.ConnectionInfoValid() Then
            ' SerialInputID is an Integer, so the command text holds only a number.
            SQL = "sp_NumPTZCamerasOnPort " & SerialInputID
            RS = mobjMyConnection.GetRecordsetFromSQL(SQL, False)
            'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            If (RS Is Nothing) = False Then
                Do While Not RS.EOF
                    RetVal = RS.Fields.Item("NumPTZCameras").Value
                    RS.MoveNext()
                Loop
                RS.Close()
                'UPGRADE_NOTE: Object RS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                RS = Nothing
            End If
        End If

ExitSub:
        'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        If (RS Is Nothing) = False Then
            RS.Close()
            'UPGRADE_NOTE: Object RS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            RS = Nothing
        End If
        NumberPTZCamerasOnInput = RetVal
        Exit Function

ErrSection:
        If Not RS Is Nothing Then RS.Close()
        Err.Raise(Err.Number, Err.Source & "->NumberPTZCamerasOnInput", Err.Description)
        Resume ExitSub
    End Function

    ''' <summary>
    ''' Clears the PTZCamera flag on every active camera linked to this serial port. Camera names
    ''' are trimmed before matching. When the schema fails the 2.0.0 check, no query runs and the
    ''' method still returns True without changing anything.
    ''' </summary>
    Private Function PTZUndo(ByVal SerialId As Integer) As Boolean
        Dim SQL As String
        Dim RS As ADODB.Recordset

        On Error GoTo ErrSection

        If Me.mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
            ' SerialId is an Integer, so the command text holds only a number.
            SQL = "sp_GetPTZCamerasBySerialId " & SerialId
            RS = mobjMyConnection.GetRecordsetFromSQL(SQL, True)
        End If

        If (RS Is Nothing) = False Then
            Do While Not RS.EOF
                If Me.mobjMySystem.ActiveCameras.CameraIsInList(Trim(RS.Fields.Item("CameraName").Value), 0) Then
                    'set ptz camera to false
                    Me.mobjMySystem.ActiveCameras.Item(Trim(RS.Fields.Item("CameraName").Value)).PTZCamera = False
                End If
                RS.MoveNext()
            Loop
            RS.Close()
            'UPGRADE_NOTE: Object RS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            RS = Nothing
        End If

        If (RS Is Nothing) = False Then
            RS.Close()
            'UPGRADE_NOTE: Object RS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            RS = Nothing
        End If

        Return True

ErrSection:
        PTZUndo = False
        Err.Raise(Err.Number, Err.Source & "->dsSerialInputs.PTZUndo", Err.Description)
    End Function

    Private Function SaveSerialInput(ByRef obj As dsSerialinput, ByVal SetAsDefault As Boolean) As Boolean
        Dim Cmd As ADODB.Command
        Dim ParamName As String
        Dim SS As dsSerialString
        Dim RetVal As Boolean

        On Error GoTo ErrSection
        RetVal = True

        ' Steps in this method run in a fixed order. PTZ settings are cleared first, then the
        ' device row is updated, then each text list is replaced. Each list is saved on its own
        ' flag, so an input whose only change is a text string skips the device update.
        If obj.InputDataChanged() Then
            If Me.mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
                ' The PTZ links on the cameras are cleared before the device row is written, so
                ' the cameras stop pointing at this port before its PTZ type changes.
                If obj.PTZRemoved Then
                    If Not Me.PTZUndo(obj.SerialId) Then
                        Err.Raise(100, "dsSerialInputs.SaveSerialInput", "Error trying to remove PTZ settings for this port." & vbCrLf & "You will need to refresh this system.")
                    End If
                End If
            End If

            Cmd = New ADODB.Command
            Cmd.CommandText = "sp_SerialInputDevice_update"
            Cmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            With mobjMyConnection
                ParamName = "ComPortID"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 0, CInt(obj.COMPortID))
                ParamName = "Baudrate"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 0, CInt(obj.BaudRate))
                ParamName = "Parity"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adSmallInt, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 0, CInt(obj.Parity))
                ParamName = "StopBits"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adSmallInt, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 0, CInt(obj.StopBITS))
                ParamName = "MaxLineSize"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adSmallInt, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 0, CInt(obj.MaxLineSize))
                ParamName = "EndOfLine1"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adSmallInt, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 0, CInt(obj.EndOfLine1))
                ParamName = "EndOfLine2"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adSmallInt, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 0, CInt(obj.EndOfLine2))
                ParamName = "EndOfLine3"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adSmallInt, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 0, CInt(obj.EndOfLine3))
                ParamName = "SerialComTypeID"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 0, CInt(obj.SerialComTypeID))
                ParamName = "Active"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adBoolean, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 0, System.Math.Abs(CShort(obj.Active)))

                ParamName = "SerialID"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 0, CInt(obj.SerialId))
                ParamName = "Description"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adWChar, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 256, Trim(obj.Description))
                ParamName = "SetAsDefault"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adBoolean, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 0, SetAsDefault)

                ' PTZTypeId and UserIP are added only when the schema passes the 2.0.0 check.
                ' Older schemas get the shorter parameter list.
                If Me.mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
                    ParamName = "PTZTypeId"
                    .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adSmallInt, _
                                       ADODB.ParameterDirectionEnum.adParamInput, 0, obj.PTZTypeId)

                    ParamName = "UserIP"
                    .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, Me.mobjMySystem.Environment.IPAddress)
                End If

                .ExecCommandNoReturnVal(Cmd, True)
            End With

        End If

        ' Each text list is replaced as a whole. All rows for this SerialId are deleted, then
        ' every string in the list is inserted again, so an empty list leaves no rows.
        If obj.SerialAlarmText.Changed() Then
            'delete existing entrys for this serial id
            Cmd = New ADODB.Command
            Cmd.CommandText = "sp_SerialAlarmText_delete_ForSerialId"
            Cmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            With mobjMyConnection
                ParamName = "SerialID"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 0, obj.SerialId)
                .ExecCommandNoReturnVal(Cmd, True)
            End With

            For Each SS In obj.SerialAlarmText
                Cmd = New ADODB.Command
                Cmd.CommandText = "sp_SerialAlarmText_Insert"
                Cmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
                With mobjMyConnection
                    ParamName = "AlarmText"
                    .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adWChar, _
                                       ADODB.ParameterDirectionEnum.adParamInput, 100, Trim(SS.SerialString))

                    ParamName = "SerialId"
                    .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                       ADODB.ParameterDirectionEnum.adParamInput, 0, SS.SerialID)

                    ParamName = "RETURN_VALUE"
                    .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                       ADODB.ParameterDirectionEnum.adParamOutput, 0, Nothing)

                    ' A return value of 0 counts as success. Any other value ends the loop and
                    ' leaves RetVal False, so the strings after it are not inserted.
                    RetVal = (.ExecCommand(Cmd, True) = 0)
                End With
                If (Not (RetVal)) Then
                    Exit For
                End If
            Next SS
        End If

        ' This list and the reset text are written only while every earlier insert has succeeded.
        If obj.SerialFilter.Changed() And RetVal Then
            Cmd = New ADODB.Command
            Cmd.CommandText = "sp_SerialFilter_delete_ForSerialID"
            Cmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            With mobjMyConnection
                ParamName = "SerialID"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 0, obj.SerialId)
                .ExecCommandNoReturnVal(Cmd, True)
            End With

            For Each SS In obj.SerialFilter
                Cmd = New ADODB.Command
                Cmd.CommandText = "sp_SerialFilter_insert"
                Cmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
                With mobjMyConnection
                    ParamName = "PrimaryFilter"
                    .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adWChar, _
                                       ADODB.ParameterDirectionEnum.adParamInput, 100, Trim(SS.SerialString))

                    ParamName = "SerialId"
                    .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                       ADODB.ParameterDirectionEnum.adParamInput, 0, SS.SerialID)

                    ParamName = "RETURN_VALUE"
                    .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                       ADODB.ParameterDirectionEnum.adParamOutput, 0, Nothing)

                    RetVal = (.ExecCommand(Cmd, True) = 0)
                End With
                If (Not (RetVal)) Then
                    Exit For
                End If
            Next SS
        End If

        If obj.SerialResetText.Changed() And RetVal Then
            Cmd = New ADODB.Command
            Cmd.CommandText = "sp_SerialResetText_delete_ForSerialID"
            Cmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            With mobjMyConnection
                ParamName = "SerialID"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 0, obj.SerialId)
                .ExecCommandNoReturnVal(Cmd, True)
            End With

            For Each SS In obj.SerialResetText
                Cmd = New ADODB.Command
                Cmd.CommandText = "sp_SerialResetText_insert"
                Cmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
                With mobjMyConnection
                    ParamName = "ResetText"
                    .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adWChar, _
                                       ADODB.ParameterDirectionEnum.adParamInput, 100, Trim(SS.SerialString))

                    ParamName = "SerialId"
                    .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                       ADODB.ParameterDirectionEnum.adParamInput, 0, SS.SerialID)

                    ParamName = "RETURN_VALUE"
                    .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                       ADODB.ParameterDirectionEnum.adParamOutput, 0, Nothing)

                    RetVal = (.ExecCommand(Cmd, True) = 0)
                End With
                If (Not (RetVal)) Then
                    Exit For
                End If
            Next SS
        End If

        If obj.NormalText.Changed() And RetVal Then
            Cmd = New ADODB.Command
            Cmd.CommandText = "sp_SerialNormalText_delete_ForSerialID"
            Cmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc

            With mobjMyConnection
                ParamName = "SerialID"
                .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                   ADODB.ParameterDirectionEnum.adParamInput, 0, obj.SerialId)
                .ExecCommandNoReturnVal(Cmd, True)
            End With

            For Each SS In obj.NormalText
                Cmd = New ADODB.Command
                Cmd.CommandText = "sp_SerialNormalText_insert"
                Cmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
                With mobjMyConnection
                    ParamName = "ResetText"
                    .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adWChar, _
                                       ADODB.ParameterDirectionEnum.adParamInput, 100, Trim(SS.SerialString))

                    ParamName = "SerialId"
                    .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                       ADODB.ParameterDirectionEnum.adParamInput, 0, SS.SerialID)

                    ParamName = "RETURN_VALUE"
                    .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                       ADODB.ParameterDirectionEnum.adParamOutput, 0, Nothing)

                    RetVal = (.ExecCommand(Cmd, True) = 0)
                End With
                If (Not (RetVal)) Then
                    Exit For
                End If
            Next SS
        End If

ExitFunct:
        If (Cmd IsNot Nothing) Then
            'UPGRADE_NOTE: Object Cmd may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            Cmd = Nothing
        End If
        If (SS IsNot Nothing) Then
            'UPGRADE_NOTE: Object SS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            SS = Nothing
        End If
        SaveSerialInput = RetVal
        Exit Function


ErrSection:
        If Err.Number = 100 Then
            Err.Raise(Err.Number, Err.Source, Err.Description)
            Resume Next
        End If
        RetVal = False
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume ExitFunct
    End Function

    Private Function DefaultSerialInput() As dsSerialinput
        Dim RS As ADODB.Recordset
        Dim SQL As String
        Dim DefSerialInput As dsSerialinput
        Dim RetVal As dsSerialinput

        On Error GoTo ErrSection

        ' Field names are lowercased in the query, so the Case labels below must stay lowercase.
        SQL = "select lower(fieldname) fieldname,value from tabledefaults where tablename='SerialInputDevice'"
        RS = mobjMyConnection.GetRecordsetFromSQL(SQL, True)
        'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        If (RS Is Nothing) = False Then
            DefSerialInput = New dsSerialinput
            Do While Not RS.EOF
                'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                If (IsDBNull(RS.Fields.Item("fieldname").Value) = False) And _
                   (IsDBNull(RS.Fields.Item("value").Value) = False) Then
                    Select Case Trim(RS.Fields.Item("fieldname").Value)
                        Case "baudrate"
                            If IsNumeric(RS.Fields.Item("value").Value) Then
                                DefSerialInput.BaudRate = CInt(RS.Fields.Item("value").Value)
                            End If
                        Case "parity"
                            If IsNumeric(RS.Fields.Item("value").Value) Then
                                DefSerialInput.Parity = CShort(RS.Fields.Item("value").Value)
                            End If
                        Case "stopbits"
                            If IsNumeric(RS.Fields.Item("value").Value) Then
                                DefSerialInput.StopBITS = CShort(RS.Fields.Item("value").Value)
                            End If
                        Case "maxlinesize"
                            'UPGRADE_TODO: Couldn't resolve default property of object RS.Fields(value).Value. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            If IsNumeric(RS.Fields.Item("value").Value) Then
                                DefSerialInput.MaxLineSize = CShort(RS.Fields.Item("value").Value)
                            End If
                        Case "active"
                            If IsNumeric(RS.Fields.Item("value").Value) Then
                                ' CBool maps 0 to False and any other number to True. For example,
                                ' "1" and "-1" both give True.
                                DefSerialInput.Active = CBool(RS.Fields.Item("value").Value)
                            End If
                    End Select
                End If
                RS.MoveNext()
            Loop
            RS.Close()
            'UPGRADE_NOTE: Object RS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            RS = Nothing
        End If

ExitSub:
        'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        If (RS Is Nothing) = False Then
            RS.Close()
            'UPGRADE_NOTE: Object RS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            RS = Nothing
        End If
        DefaultSerialInput = DefSerialInput
        If (DefSerialInput IsNot Nothing) Then
            'UPGRADE_NOTE: Object DefSerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            DefSerialInput = Nothing
        End If
        Exit Function

ErrSection:
        Err.Raise(Err.Number, Err.Source, Err.Description)
        'UPGRADE_NOTE: Object DefSerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        DefSerialInput = Nothing
        Resume ExitSub
    End Function

    ''' <summary>
    ''' Returns the new SerialId, or 0 when the connection is not valid, the defaults cannot be read
    ''' or the insert gives no positive ID.
    ''' </summary>
    Friend Function CreateSerialInputDevice(ByVal COMPortID As Integer, _
                                            ByVal EndOfLine1 As Short, _
                                            ByVal EndOfLine2 As Short, _
                                            ByVal EndOfLine3 As Short, _
                                            ByVal SerialComTypeID As Short) As Integer
        Dim Cmd As ADODB.Command
        Dim ParamName As String
        Dim SerialInput As dsSerialinput
        Dim RetVal As Integer

        On Error GoTo ErrSection


        If ConnectionInfoValid() Then
            If mobjMyConnection.OpenConnection() Then
                ' The new device starts from the table defaults. Only the port, the end-of-line
                ' codes and the com type come from the caller.
                SerialInput = DefaultSerialInput()
                If (SerialInput IsNot Nothing) Then
                    With SerialInput
                        .COMPortID = COMPortID
                        .EndOfLine1 = EndOfLine1
                        .EndOfLine2 = EndOfLine2
                        .EndOfLine3 = EndOfLine3
                        .SerialComTypeID = SerialComTypeID
                        ' -1 is the same no-PTZ value GetData uses when PTZTypeId is null.
                        .PTZTypeId = -1
                        ' The port must already be in COMPorts under CStr(COMPortID). If it is
                        ' missing, the lookup raises an error and nothing is inserted.
                        .Computer = mobjMySystem.COMPorts.Item(CStr(COMPortID)).Computer
                    End With


                    Cmd = New ADODB.Command
                    Cmd.CommandText = "sp_SerialInputDevice_insert"
                    Cmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
                    With mobjMyConnection
                        ParamName = "ComPortId"
                        .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                           ADODB.ParameterDirectionEnum.adParamInput, 0, SerialInput.COMPortID)

                        ParamName = "Baudrate"
                        .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                           ADODB.ParameterDirectionEnum.adParamInput, 0, SerialInput.BaudRate)

                        ParamName = "Parity"
                        .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                           ADODB.ParameterDirectionEnum.adParamInput, 0, SerialInput.Parity)

                        ParamName = "StopBits"
                        .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                           ADODB.ParameterDirectionEnum.adParamInput, 0, SerialInput.StopBITS)

                        ParamName = "MaxLineSize"
                        .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                           ADODB.ParameterDirectionEnum.adParamInput, 0, SerialInput.MaxLineSize)

                        ParamName = "EndOfLine1"
                        .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                           ADODB.ParameterDirectionEnum.adParamInput, 0, SerialInput.EndOfLine1)

                        ParamName = "EndOfLine2"
                        .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                           ADODB.ParameterDirectionEnum.adParamInput, 0, SerialInput.EndOfLine2)

                        ParamName = "EndOfLine3"
                        .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                           ADODB.ParameterDirectionEnum.adParamInput, 0, SerialInput.EndOfLine3)

                        ParamName = "ChangedFlag"
                        .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adBoolean, _
                                           ADODB.ParameterDirectionEnum.adParamInput, 0, True)

                        ParamName = "SerialComTypeId"
                        .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                           ADODB.ParameterDirectionEnum.adParamInput, 0, SerialInput.SerialComTypeID)

                        ParamName = "Active"
                        .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adBoolean, _
                                           ADODB.ParameterDirectionEnum.adParamInput, 0, SerialInput.Active)

                        ParamName = "Description"
                        .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adWChar, _
                                           ADODB.ParameterDirectionEnum.adParamInput, 256, Trim(SerialInput.Description))

                        ParamName = "SetAsDefault"
                        .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adBoolean, _
                                           ADODB.ParameterDirectionEnum.adParamInput, 0, False)

                        If Me.mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
                            ParamName = "UserIP"
                            .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, Me.mobjMySystem.Environment.IPAddress)
                        End If

                        ParamName = "RETURN_VALUE"
                        .AddParamToCommand(Cmd, ParamName, ADODB.DataTypeEnum.adInteger, _
                                           ADODB.ParameterDirectionEnum.adParamOutput, 0, Nothing)

                        ' The stored procedure's return value becomes the new SerialId.
                        SerialInput.SerialId = .ExecCommand(Cmd, True)
                    End With

                    ' Only a positive SerialId counts as a successful insert. Only then is the
                    ' device snapshotted and added to the local list, and the method returns that
                    ' ID. Otherwise it returns 0.
                    If SerialInput.SerialId > 0 Then
                        RetVal = SerialInput.SerialId
                        SerialInput.MakeCopy()
                        Me.AddByObject(SerialInput)
                    Else
                        RetVal = 0
                    End If
                Else
                    RetVal = 0
                End If
            End If
            mobjMyConnection.CloseConnection()
        Else
            RetVal = 0
        End If

ExitSub:
        If (Cmd IsNot Nothing) Then
            'UPGRADE_NOTE: Object Cmd may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            Cmd = Nothing
        End If
        If (SerialInput IsNot Nothing) Then
            'UPGRADE_NOTE: Object SerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            SerialInput = Nothing
        End If
        CreateSerialInputDevice = RetVal
        Exit Function

ErrSection:
        RetVal = 0
        Dim lngErrNum As Integer = Err.Number
        Dim strErrSrc As String = Err.Source
        Dim strErrDesc As String = Err.Description
        Call mobjMyConnection.CloseConnection()
        Err.Raise(lngErrNum, strErrSrc, strErrDesc)
        Resume ExitSub
    End Function

    Friend Sub GetData()
        Dim EndOfLine1 As Short
        Dim EndOfLine2 As Short
        Dim EndOfLine3 As Short
        Dim MaxLineSize As Short
        Dim Parity As Short
        Dim PTZTypeId As Short
        Dim RS As ADODB.Recordset
        Dim SerialComType As Short
        Dim SQL As String
        Dim StopBits As Short
        Dim bBack As Boolean
        Dim bPort As Boolean
        Dim Active As Boolean
        Dim Baudrate As Integer
        Dim Comport As Integer
        Dim Desc As String
        Dim SerialID As Integer

        On Error GoTo ErrSection
        ' The list is cleared before the connection is checked. A failed connection or a query
        ' that returns nothing leaves an empty list rather than the old one.
        mCol = New Collection

        ' The main list, the alarm text, the filters, the reset text and the normal text are all
        ' read over one opened connection. It is closed once at the end.
        If ConnectionInfoValid() Then
            If mobjMyConnection.OpenConnection() Then
                SQL = "sp_GetSerialInputDevice"
                RS = mobjMyConnection.GetRecordsetFromSQL(SQL, True)
                'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                If (RS Is Nothing) = False Then
                    Do While Not RS.EOF
                        ' Rows without SerialId, ComPortId or SerialComTypeId are skipped. Every
                        ' other null column falls back to a default value.
                        bBack = True
                        'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                        If IsDBNull(RS.Fields.Item("SerialId").Value) Then bBack = False
                        'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                        If IsDBNull(RS.Fields.Item("ComPortId").Value) Then bBack = False
                        'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                        If IsDBNull(RS.Fields.Item("SerialComTypeId").Value) Then bBack = False
                        If bBack Then
                            SerialID = RS.Fields.Item("SerialId").Value
                            'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                            'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                            If IsDBNull(RS.Fields.Item("Description").Value) Then
                                Desc = Trim("")
                            Else
                                Desc = Trim(RS.Fields.Item("Description").Value)
                            End If
                            Comport = RS.Fields.Item("ComPortId").Value
                            'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                            If IsDBNull(RS.Fields.Item("Baudrate").Value) Then
                                ' Default values for null columns: Baudrate 9600, Parity 0,
                                ' StopBits 0, MaxLineSize 255, each end-of-line code 0, Active
                                ' False.
                                Baudrate = 9600
                            Else
                                Baudrate = RS.Fields.Item("Baudrate").Value
                            End If
                            'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                            If IsDBNull(RS.Fields.Item("Parity").Value) Then
                                Parity = 0
                            Else
                                Parity = RS.Fields.Item("Parity").Value
                            End If
                            'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                            If IsDBNull(RS.Fields.Item("StopBits").Value) Then
                                StopBits = 0
                            Else
                                StopBits = RS.Fields.Item("StopBits").Value
                            End If
                            'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                            If IsDBNull(RS.Fields.Item("MaxLineSize").Value) Then
                                MaxLineSize = 255
                            Else
                                MaxLineSize = RS.Fields.Item("MaxLineSize").Value
                            End If
                            'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                            If IsDBNull(RS.Fields.Item("EndOfLine1").Value) Then
                                EndOfLine1 = 0
                            Else
                                EndOfLine1 = RS.Fields.Item("EndOfLine1").Value
                            End If
                            'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                            If IsDBNull(RS.Fields.Item("EndOfLine2").Value) Then
                                EndOfLine2 = 0
                            Else
                                EndOfLine2 = RS.Fields.Item("EndOfLine2").Value
                            End If
                            'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                            If IsDBNull(RS.Fields.Item("EndOfLine3").Value) Then
                                EndOfLine3 = 0
                            Else
                                EndOfLine3 = RS.Fields.Item("EndOfLine3").Value
                            End If
                            SerialComType = RS.Fields.Item("SerialComTypeId").Value
                            'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                            If IsDBNull(RS.Fields.Item("Active").Value) Then
                                Active = False
                            Else
                                Active = RS.Fields.Item("Active").Value
                            End If

                            ' -1 means no PTZ type. It is used when the column is null and also
                            ' when the schema fails the 2.0.0 check, because then the column is
                            ' not read.
                            If Me.mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") Then
                                If IsDBNull(RS.Fields.Item("PTZTypeId").Value) Then
                                    PTZTypeId = -1
                                Else
                                    PTZTypeId = RS.Fields.Item("PTZTypeId").Value
                                End If
                            Else
                                PTZTypeId = -1
                            End If

                            Add(SerialID, Desc, Comport, Baudrate, Parity, _
                                StopBits, MaxLineSize, EndOfLine1, EndOfLine2, EndOfLine3, _
                                SerialComType, Active, PTZTypeId)
                        End If
                        RS.MoveNext()
                    Loop
                    RS.Close()
                    'UPGRADE_NOTE: Object RS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                    RS = Nothing
                End If
                ' The text lists load after the main list because each row attaches to an input
                ' already in mCol by SerialId. Rows for unknown IDs are dropped. These loads run
                ' while the connection opened above is still open.
                Call GetNormalText()
                Call GetSerialAlarmText()
                Call GetSerialFilter()
                Call GetSerialResetText()
            End If
            Call mobjMyConnection.CloseConnection()
        End If

ExitSub:
        'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        If (RS Is Nothing) = False Then
            RS.Close()
            'UPGRADE_NOTE: Object RS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            RS = Nothing
        End If

        Exit Sub

ErrSection:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrSrc As String = Err.Source
        Dim strErrDesc As String = Err.Description
        If (RS Is Nothing) = False Then
            RS.Close()
            RS = Nothing
        End If
        Call mobjMyConnection.CloseConnection()
        Err.Raise(lngErrNum, strErrSrc, strErrDesc)
        Resume ExitSub
    End Sub

    Private Sub GetSerialResetText()
        Dim RS As ADODB.Recordset
        Dim SQL As String
        Dim SerialInput As dsSerialinput
        Dim SerialID As Integer
        Dim SerialResetText As String
        Dim bBack As Boolean

        On Error GoTo ErrSection

        ' Every input's list is reset first, so a reload does not keep strings from the previous
        ' load.
        For Each SerialInput In mCol
            SerialInput.SerialResetText.Reset_Renamed()
        Next SerialInput
        'UPGRADE_NOTE: Object SerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        SerialInput = Nothing

        SQL = "sp_GetSerialResetText"
        RS = mobjMyConnection.GetRecordsetFromSQL(SQL, True)
        'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        If (RS Is Nothing) = False Then
            Do While Not RS.EOF
                bBack = True
                'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                If (IsDBNull(RS.Fields.Item("ResetText").Value)) Then bBack = False
                'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                If (IsDBNull(RS.Fields.Item("SerialId").Value)) Then bBack = False
                If bBack Then
                    SerialID = RS.Fields.Item("SerialId").Value
                    SerialResetText = RS.Fields.Item("ResetText").Value
                    ' Reset-text rows whose SerialId has no input in mCol are ignored.
                    If InputExists(SerialID) Then
                        SerialInput = mCol.Item(CStr(SerialID))
                        Call SerialInput.SerialResetText.Add(SerialID, SerialResetText, "")
                        'UPGRADE_NOTE: Object SerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                        SerialInput = Nothing
                    End If
                End If
                RS.MoveNext()
            Loop
            RS.Close()
            'UPGRADE_NOTE: Object RS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            RS = Nothing
        End If

        ' MakeCopy runs on every input after loading, so the freshly loaded lists are treated as
        ' the saved state.
        For Each SerialInput In mCol
            SerialInput.SerialResetText.MakeCopy()
        Next SerialInput

ExitSub:
        If (SerialInput IsNot Nothing) Then
            'UPGRADE_NOTE: Object SerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            SerialInput = Nothing
        End If
        'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        If (RS Is Nothing) = False Then
            RS.Close()
            'UPGRADE_NOTE: Object RS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            RS = Nothing
        End If

        Exit Sub

ErrSection:
        If Not RS Is Nothing Then RS.Close()
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume ExitSub
    End Sub

    Private Sub GetSerialFilter()
        Dim RS As ADODB.Recordset
        Dim SQL As String
        Dim SerialInput As dsSerialinput
        Dim SerialID As Integer
        Dim SerialFilter As String
        Dim bBack As Boolean

        On Error GoTo ErrSection

        For Each SerialInput In mCol
            SerialInput.SerialFilter.Reset_Renamed()
        Next SerialInput
        'UPGRADE_NOTE: Object SerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        SerialInput = Nothing

        SQL = "sp_GetSerialFilterText"
        RS = mobjMyConnection.GetRecordsetFromSQL(SQL, True)
        'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        If (RS Is Nothing) = False Then
            Do While Not RS.EOF
                bBack = True
                'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                If IsDBNull(RS.Fields.Item("PrimaryFilter").Value) Then bBack = False
                'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                If IsDBNull(RS.Fields.Item("SerialId").Value) Then bBack = False
                If bBack Then
                    SerialID = RS.Fields.Item("SerialId").Value
                    SerialFilter = RS.Fields.Item("PrimaryFilter").Value
                    ' Filter rows whose SerialId has no input in mCol are ignored.
                    If InputExists(SerialID) Then
                        SerialInput = mCol.Item(CStr(SerialID))
                        Call SerialInput.SerialFilter.Add(SerialID, SerialFilter, "")
                        'UPGRADE_NOTE: Object SerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                        SerialInput = Nothing
                    End If
                End If
                RS.MoveNext()
            Loop
            RS.Close()
            'UPGRADE_NOTE: Object RS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            RS = Nothing
        End If

        ' MakeCopy on every input after loading treats the loaded filters as the saved state.
        For Each SerialInput In mCol
            SerialInput.SerialFilter.MakeCopy()
        Next SerialInput

ExitSub:
        If (SerialInput IsNot Nothing) Then
            'UPGRADE_NOTE: Object SerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            SerialInput = Nothing
        End If
        'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        If (RS Is Nothing) = False Then
            RS.Close()
            'UPGRADE_NOTE: Object RS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            RS = Nothing
        End If

        Exit Sub

ErrSection:
        If Not RS Is Nothing Then RS.Close()
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume ExitSub
    End Sub

    Private Sub GetNormalText()
        Dim RS As ADODB.Recordset
        Dim SQL As String
        Dim SerialInput As dsSerialinput
        Dim SerialID As Integer
        Dim NormalText As String
        Dim bBack As Boolean

        On Error GoTo ErrSection

        For Each SerialInput In mCol
            SerialInput.NormalText.Reset_Renamed()
        Next SerialInput
        'UPGRADE_NOTE: Object SerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        SerialInput = Nothing

        ' The stored procedure name is used exactly as written here and must match the name in the
        ' database.
        SQL = "sp_GetSerailNormalText"
        RS = mobjMyConnection.GetRecordsetFromSQL(SQL, True)
        'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        If (RS Is Nothing) = False Then
            Do While Not RS.EOF
                bBack = True
                'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                If IsDBNull(RS.Fields.Item("NormalText").Value) Then bBack = False
                'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                If IsDBNull(RS.Fields.Item("SerialId").Value) Then bBack = False
                If bBack Then
                    SerialID = RS.Fields.Item("SerialId").Value
                    NormalText = RS.Fields.Item("NormalText").Value
                    ' Normal-text rows whose SerialId has no input in mCol are ignored.
                    If InputExists(SerialID) Then
                        SerialInput = mCol.Item(CStr(SerialID))
                        Call SerialInput.NormalText.Add(SerialID, NormalText, "")
                        'UPGRADE_NOTE: Object SerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                        SerialInput = Nothing
                    End If
                End If
                RS.MoveNext()
            Loop
            RS.Close()
            'UPGRADE_NOTE: Object RS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            RS = Nothing
        End If

        ' MakeCopy on every input after loading treats the loaded normal text as the saved state.
        For Each SerialInput In mCol
            SerialInput.NormalText.MakeCopy()
        Next SerialInput

ExitSub:
        If (SerialInput IsNot Nothing) Then
            'UPGRADE_NOTE: Object SerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            SerialInput = Nothing
        End If
        'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        If (RS Is Nothing) = False Then
            RS.Close()
            'UPGRADE_NOTE: Object RS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            RS = Nothing
        End If

        Exit Sub

ErrSection:
        If Not RS Is Nothing Then RS.Close()
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume ExitSub
    End Sub

    Private Sub GetSerialAlarmText()
        Dim RS As ADODB.Recordset
        Dim SQL As String
        Dim SerialInput As dsSerialinput
        Dim SerialID As Integer
        Dim AlarmText As String
        Dim bBack As Boolean

        On Error GoTo ErrSection

        For Each SerialInput In mCol
            SerialInput.SerialAlarmText.Reset_Renamed()
        Next SerialInput
        'UPGRADE_NOTE: Object SerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        SerialInput = Nothing

        SQL = "sp_GetSerialAlarmText"
        RS = mobjMyConnection.GetRecordsetFromSQL(SQL, True)
        'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        If (RS Is Nothing) = False Then
            Do While Not RS.EOF
                bBack = True
                'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                If IsDBNull(RS.Fields.Item("AlarmText").Value) Then bBack = False
                'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                If IsDBNull(RS.Fields.Item("SerialId").Value) Then bBack = False
                If bBack Then
                    SerialID = RS.Fields.Item("SerialId").Value
                    AlarmText = RS.Fields.Item("AlarmText").Value
                    ' Alarm-text rows whose SerialId has no input in mCol are ignored.
                    If InputExists(SerialID) Then
                        SerialInput = mCol.Item(CStr(SerialID))
                        Call SerialInput.SerialAlarmText.Add(SerialID, AlarmText, "")
                        'UPGRADE_NOTE: Object SerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                        SerialInput = Nothing
                    End If
                End If
                RS.MoveNext()
            Loop
            RS.Close()
            'UPGRADE_NOTE: Object RS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            RS = Nothing
        End If

        ' MakeCopy on every input after loading treats the loaded alarm text as the saved state.
        For Each SerialInput In mCol
            SerialInput.SerialAlarmText.MakeCopy()
        Next SerialInput

ExitSub:
        If (SerialInput IsNot Nothing) Then
            'UPGRADE_NOTE: Object SerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            SerialInput = Nothing
        End If
        'UPGRADE_TODO: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        If (RS Is Nothing) = False Then
            RS.Close()
            'UPGRADE_NOTE: Object RS may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            RS = Nothing
        End If

        Exit Sub

ErrSection:
        If Not RS Is Nothing Then RS.Close()
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume ExitSub
    End Sub

    ''' <summary>
    ''' Adds an input built elsewhere. The key joins the ID text with SerialString.
    ''' </summary>
    Friend Sub AddByObject(ByRef obj As dsSerialinput)
        Call mCol.Add(obj, CStr(obj.SerialId) + obj.SerialString, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Builds a separate dsSerialinput filled from the entry stored under CStr(SerialId). If the ID
    ''' is not in the list, the lookup error is swallowed and a default, empty object is returned
    ''' instead of an error.
    ''' </summary>
    Friend Function GetNewInstanceByID(ByVal SerialId As Integer) As dsSerialinput
        Dim NewObj As dsSerialinput
        Dim tmp As dsSerialinput

        On Error GoTo ErrSection
        NewObj = New dsSerialinput
        tmp = mCol.Item(CStr(SerialId))
        With NewObj
            .Active = tmp.Active
            .BaudRate = tmp.BaudRate
            .COMPortID = tmp.COMPortID
            .Computer = tmp.Computer
            .Description = tmp.Description
            .EndOfLine1 = tmp.EndOfLine1
            .EndOfLine2 = tmp.EndOfLine2
            .EndOfLine3 = tmp.EndOfLine3
            .MaxLineSize = tmp.MaxLineSize
            .Parity = tmp.Parity
            ' These lines assign the same list objects that the stored entry holds. New lists are
            ' not created here.
            .SerialAlarmText = tmp.SerialAlarmText
            .SerialComTypeID = tmp.SerialComTypeID
            .SerialFilter = tmp.SerialFilter
            .SerialId = tmp.SerialId
            .SerialResetText = tmp.SerialResetText
            .SerialString = tmp.SerialString
            .StopBITS = tmp.StopBITS
            .NormalText = tmp.NormalText
            .PTZTypeId = tmp.PTZTypeId
        End With

ExitFunct:
        GetNewInstanceByID = NewObj
        'UPGRADE_NOTE: Object tmp may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        tmp = Nothing
        'UPGRADE_NOTE: Object NewObj may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        NewObj = Nothing
        Exit Function

ErrSection:
        Resume ExitFunct
    End Function

    ''' <summary>
    ''' Creates an input from one database row, takes the computer from the COM port list, snapshots
    ''' it with MakeCopy so it starts unchanged, and stores it under CStr(SerialId). A second row
    ''' with the same SerialId makes Collection.Add raise an error.
    ''' </summary>
    Private Sub Add(ByVal SerialId As Integer, _
                    ByVal Description As String, _
                    ByVal COMPortID As Integer, _
                    ByVal BaudRate As Integer, _
                    ByVal Parity As Short, _
                    ByVal StopBITS As Short, _
                    ByVal MaxLineSize As Short, _
                    ByVal EndOfLine1 As Short, _
                    ByVal EndOfLine2 As Short, _
                    ByVal EndOfLine3 As Short, _
                    ByVal SerialComType As Short, _
                    ByVal Active As Boolean, _
                    ByVal PTZTypeId As Short)
        Dim NewObj As dsSerialinput

        'create a new object
        NewObj = New dsSerialinput

        With NewObj
            .Active = Active
            .BaudRate = BaudRate
            .COMPortID = COMPortID
            .Description = Description
            .EndOfLine1 = EndOfLine1
            .EndOfLine2 = EndOfLine2
            .EndOfLine3 = EndOfLine3
            .MaxLineSize = MaxLineSize
            .Parity = Parity
            .SerialComTypeID = SerialComType
            .StopBITS = StopBITS
            .SerialId = SerialId
            .PTZTypeId = PTZTypeId
            ' The port must already be in COMPorts under CStr(COMPortID), otherwise this lookup
            ' raises an error and GetData stops.
            .Computer = mobjMySystem.COMPorts.Item(CStr(COMPortID)).Computer
            .MakeCopy()
        End With
        mCol.Add(NewObj, CStr(NewObj.SerialId), Nothing, Nothing)

        'UPGRADE_NOTE: Object NewObj may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        NewObj = Nothing
    End Sub

    Private Sub Remove(ByRef vntIndexKey As Object)
        'used when removing an element from the collection
        'vntIndexKey contains either the Index or Key, which is why
        'it is declared as a Variant
        'Syntax: x.Remove(xyz)
        mCol.Remove(vntIndexKey)
    End Sub

    ''' <summary>
    ''' Credentials and server address are copied from the system object on every call, so changes
    ''' there take effect on the next database call. System_Renamed must be set before any data
    ''' method runs.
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
            ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid()
        End If
    End Function

    ''' <summary>
    ''' The connection object is created at construction, so SetConnectionTrusted works right after
    ''' New.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mCol = New Collection
        mobjMyConnection = New clsMyConnection
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Call this before dropping the collection. It passes PrepareDestroy to each input and
    ''' releases the list, the system and the connection. After it runs, every method that reads
    ''' mCol fails.
    ''' </summary>
    Friend Sub PrepareDestroy()
        Dim SerialInput As dsSerialinput
        If Not (mCol Is Nothing) Then
            For Each SerialInput In mCol
                SerialInput.PrepareDestroy()
            Next SerialInput
            'UPGRADE_NOTE: Object SerialInput may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            SerialInput = Nothing
            mCol = Nothing
        End If
        If Not (mobjMySystem Is Nothing) Then
            'UPGRADE_NOTE: Object mobjMySystem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjMySystem = Nothing
        End If
        If Not (mobjMyConnection Is Nothing) Then
            'UPGRADE_NOTE: Object mobjMyConnection may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjMyConnection = Nothing
        End If
    End Sub

    Private Sub Class_Terminate_Renamed()
        mCol = Nothing
        If Not (mobjMySystem Is Nothing) Then
            'UPGRADE_NOTE: Object mobjMySystem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjMySystem = Nothing
        End If
        If Not (mobjMyConnection Is Nothing) Then
            'UPGRADE_NOTE: Object mobjMyConnection may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v10/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            mobjMyConnection = Nothing
        End If
    End Sub

End Class

#End Region

#End Region
