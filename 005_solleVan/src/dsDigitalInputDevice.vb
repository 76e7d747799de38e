' Holds one digital input device's identity and a keyed set of its input points, which are loaded
' from the database and written back when their normally-open setting changes. GetData reads the
' device row and then builds a placeholder point for every possible input in both the working
' collection mCol and the snapshot mCol2. It then marks the points found in the database as valid
' and aligns the snapshot. Changed, InputChanged and SaveDigitalInputs compare each valid working
' point with its snapshot twin by point number, and UndoChanges copies the snapshot back. The
' parent system must be set through System_Renamed before any database call.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
<ProgId("dsDigitalInputDevice_NET.dsDigitalInputDevice")> _
Public Class dsDigitalInputDevice
    Implements System.Collections.IEnumerable

    Private mlDigitalInputDeviceId As Integer 'local copy
    Private miDigitalInputDeviceTypeId As Short 'local copy
    Private miDigitalInputDeviceNumber As Short 'local copy
    Private mlComputerId As Integer 'local copy
    ''' <summary>
    ''' Parent system; supplies connection credentials, the device-type list and the reset hook
    ''' called after a save. Set only through System_Renamed.
    ''' </summary>
    Private mobjMySystem As dsSystem

    Private mobjMyConnection As clsMyConnection
    ''' <summary>
    ''' Snapshot of each point as last loaded or saved, keyed like mCol; compared against mCol to
    ''' detect edits and copied back by UndoChanges.
    ''' </summary>
    Private mCol2 As Collection
    ''' <summary>
    ''' Working points keyed by point number as a string; holds a placeholder for every possible
    ''' input, whether or not the database has it.
    ''' </summary>
    Private mCol As Collection

    ''' <summary>
    ''' Returns a new collection holding only points marked Valid, keyed by point number; with no
    ''' valid points the result is empty.
    ''' </summary>
    Public ReadOnly Property ValidDigitalInputPoints() As Collection
        Get
            'used when returning recordsets
            Dim objTC As Collection 'valid points
            Dim objT As dsDigitalInputPoint
            Dim objT2 As dsDigitalInputPoint
            'need to initialize a new collection here to
            'keep the active collection intact

            objTC = New Collection
            ' Copies are built rather than references added, so a caller editing the result cannot
            ' alter mCol or make Changed report an edit.
            For Each objT In mCol
                If objT.Valid = True Then
                    objT2 = New dsDigitalInputPoint
                    objT2.DeviceID = objT.DeviceID
                    objT2.NormallyOpen = objT.NormallyOpen
                    objT2.PointID = objT.PointID
                    objT2.PointName = objT.PointName
                    objT2.PointNumber = objT.PointNumber
                    objT2.Valid = True

                    objTC.Add(objT2, objT2.PointNumber)
                    objT2 = Nothing
                End If
            Next objT
            objT = Nothing
            ValidDigitalInputPoints = objTC
            objTC = Nothing
        End Get
    End Property

    Friend WriteOnly Property System_Renamed() As dsSystem
        Set(ByVal Value As dsSystem)
            mobjMySystem = Value
        End Set
    End Property

    ''' <summary>
    ''' An integer argument selects by 1-based position, a string by point-number key; since
    ''' BuildDefaultCollection adds points 1, 2, 3 in order, Item(3) and Item("3") reach the same
    ''' point. Invalid placeholders are returned too.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsDigitalInputPoint
        Get
            'used when referencing an element in the collection
            'vntIndexKey contains either the Index or Key to the collection,
            'this is why it is declared as a Variant
            'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property
    ''' <summary>
    ''' Counts only points marked Valid, so it can be smaller than what the enumerator yields; 16
    ''' placeholders with 4 found in the database give 4.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get 'used when retrieving the number of elements in the
            'collection. Syntax: Debug.Print x.Count
            Dim objT As dsDigitalInputPoint
            Dim iCount As Short
            iCount = 0
            For Each objT In mCol
                If objT.Valid = True Then
                    iCount = iCount + 1
                End If
            Next objT
            objT = Nothing
            Count = iCount
        End Get
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        'this property allows you to enumerate
        'this collection with the For...Each syntax
        GetEnumerator = mCol.GetEnumerator
    End Function
    Public Property DigitalInputDeviceId() As Integer
        Get
            DigitalInputDeviceId = mlDigitalInputDeviceId
        End Get
        Set(ByVal Value As Integer)
            mlDigitalInputDeviceId = Value
        End Set
    End Property
    Public Property DigitalInputDeviceTypeId() As Short
        Get
            DigitalInputDeviceTypeId = miDigitalInputDeviceTypeId
        End Get
        Set(ByVal Value As Short)
            miDigitalInputDeviceTypeId = Value
        End Set
    End Property
    Public Property DigitalInputDeviceNumber() As Short
        Get
            DigitalInputDeviceNumber = miDigitalInputDeviceNumber
        End Get
        Set(ByVal Value As Short)
            miDigitalInputDeviceNumber = Value
        End Set
    End Property
    Public Property ComputerId() As Integer
        Get
            ComputerId = mlComputerId
        End Get
        Set(ByVal Value As Integer)
            mlComputerId = Value
        End Set
    End Property
    ''' <summary>
    ''' Number of alarm inputs of this device's own type, found through the system's type list by
    ''' DigitalInputDeviceTypeId; needs the system set and the type id loaded.
    ''' </summary>
    Public ReadOnly Property MaxInputs() As Short
        Get
            MaxInputs = mobjMySystem.DigitalInputDeviceTypes(DigitalInputDeviceTypeId).NumAlarmInputs
        End Get

    End Property

    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            ConnectionInfo = mobjMyConnection
        End Get
    End Property


    ''' <summary>
    ''' Creates two separate but identical point objects, one per collection, so edits to the
    ''' working point leave its snapshot untouched. Both start invalid until
    ''' GetDigitalInputPointData finds a database row for them.
    ''' </summary>
    Private Sub Add(ByVal PointID As Integer, ByVal PointNumber As Short, ByVal DeviceID As Integer, ByVal PointName As String, ByVal NormallyOpen As Boolean)
        'create a new object
        Dim objNewMember As dsDigitalInputPoint
        Dim objNewMember2 As dsDigitalInputPoint
        objNewMember = New dsDigitalInputPoint
        objNewMember2 = New dsDigitalInputPoint

        'set the properties passed into the method
        With objNewMember
            .PointID = PointID
            .PointNumber = PointNumber
            .DeviceID = DeviceID
            .PointName = PointName
            .NormallyOpen = NormallyOpen
            .Valid = False 'Not returned unless valid
        End With
        With objNewMember2
            .PointID = PointID
            .PointNumber = PointNumber
            .DeviceID = DeviceID
            .PointName = PointName
            .NormallyOpen = NormallyOpen
            .Valid = False 'Not returned unless valid
        End With
        ' The Short point number is converted to a string key, e.g. 5 becomes "5"; adding a number
        ' already present raises an error, which is why BuildDefaultCollection starts from new
        ' collections.
        mCol.Add(objNewMember, PointNumber)
        mCol2.Add(objNewMember2, PointNumber)
        objNewMember = Nothing
        objNewMember2 = Nothing
    End Sub


    Public Sub Remove(ByRef vntIndexKey As Object)
        'used when removing an element from the collection
        'vntIndexKey contains either the Index or Key, which is why
        'it is declared as a Variant
        'Syntax: x.Remove(xyz)


        mCol.Remove(vntIndexKey)
    End Sub

    Private Sub Class_Initialize_Renamed()
        'creates the collection when this class is created
        mCol = New Collection
        mCol2 = New Collection
        mobjMyConnection = New clsMyConnection
    End Sub
    ''' <summary>
    ''' Both collections and the connection object are created here, so a fresh device has empty
    ''' point sets until GetData runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Drops the references to the points, system and connection; database methods and MaxInputs
    ''' cannot run after this.
    ''' </summary>
    Friend Sub PrepareDestroy()

        mCol = Nothing
        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If

        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If

    End Sub
    Private Sub Class_Terminate_Renamed()
        mCol = Nothing
        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If
        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Copies user, password and server address from the parent system into the connection before
    ''' asking it whether the details are usable; returns False only when no connection object
    ''' exists.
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
    ''' Replaces both collections with placeholders numbered 1 to the largest alarm-input count
    ''' among all device types, not just this device's type. Without a parent system nothing is
    ''' rebuilt and the old collections stay.
    ''' </summary>
    Private Sub BuildDefaultCollection()
        Dim i As Short
        If Not mobjMySystem Is Nothing Then
            mCol = New Collection
            mCol2 = New Collection
            ' With types offering 8 and 16 inputs, points keyed "1" to "16" are created; if the
            ' type list is empty the maximum is 0 and both collections stay empty.
            For i = 1 To mobjMySystem.DigitalInputDeviceTypes.MaxAlarmInputs
                Add(0, i, Me.DigitalInputDeviceId, "", False)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills placeholders in mCol from the database rows for this device and marks them valid;
    ''' mCol2 is not touched, so the caller must run MakeCopy afterwards.
    ''' </summary>
    Private Sub GetDigitalInputPointData(ByVal UseExistingConnection As Boolean)
        Dim rs As ADODB.Recordset
        Dim sSQL As String
        Dim objPoint As dsDigitalInputPoint

        Dim bValid As Boolean
        rs = Nothing
        objPoint = Nothing
        On Error GoTo CatchAllError
        'if not use the exisiting connection (the default behavior)
        'attempt to open a connection, if the connection cannot be 'opened, fail the routine
        '*******************************
        'get digital input points data here
        bValid = False
        ' When reusing the caller's open connection this routine neither opens nor, on error,
        ' closes it.
        If Not UseExistingConnection Then
            If mobjMyConnection.OpenConnection Then
                bValid = True
            End If
        Else
            bValid = True
        End If

        If bValid Then
            'get the matching points, keyed by point number
            sSQL = "sp_GetDigitalInputPoints " & Me.DigitalInputDeviceId
            rs = mobjMyConnection.GetRecordsetFromSQL(sSQL, True)

            If Not rs Is Nothing Then
                With rs
                    ' A row with a null id, number, name or normally-open flag is skipped and its
                    ' placeholder stays invalid.
                    Do While Not .EOF
                        bValid = True
                        If IsDBNull(.Fields("DigitalInputPointId").Value) Then
                            bValid = False
                        End If
                        If IsDBNull(.Fields("DigitalInputPointNumber").Value) Then
                            bValid = False
                        End If
                        If IsDBNull(.Fields("DigitalInputPointName").Value) Then
                            bValid = False
                        End If
                        If IsDBNull(.Fields("NormallyOpen").Value) Then
                            bValid = False
                        End If
                        If bValid Then
                            ' Trim returns a string, so this is a key lookup; a point number
                            ' outside the placeholder range raises an error that goes to
                            ' CatchAllError.
                            objPoint = mCol.Item(Trim(.Fields("DigitalInputPointNumber").Value))
                            objPoint.NormallyOpen = .Fields("NormallyOpen").Value
                            objPoint.PointName = .Fields("DigitalInputPointName").Value
                            objPoint.PointID = .Fields("DigitalInputPointId").Value
                            objPoint.Valid = True
                            objPoint = Nothing
                        End If
                        .MoveNext()
                    Loop
                End With
                rs.Close()
                rs = Nothing
            End If
        End If
CleanUp:
        If ((rs Is Nothing) = False) Then
            rs.Close()
            rs = Nothing
        End If
        If objPoint Is Nothing = False Then objPoint = Nothing
        Exit Sub
' Saves the error details before cleanup, closes the recordset, closes the connection only if this
' routine opened it, and re-raises with the routine label appended to the source.
CatchAllError:
        Dim lErrNumber As Integer = Err.Number
        Dim sErrSource As String = Err.Source & " GetDigitalInputDevice "
        Dim sErrDescription As String = Err.Description
        If ((rs Is Nothing) = False) Then
            rs.Close()
            rs = Nothing
        End If
        If Not UseExistingConnection Then bValid = mobjMyConnection.CloseConnection
        Err.Raise(lErrNumber, sErrSource, sErrDescription)
        Resume CleanUp
        Resume
    End Sub

    ''' <summary>
    ''' Loads the device for the given device number and computer, then its points, all on one
    ''' connection that it opens and closes. Does nothing when the connection details are unusable
    ''' or the connection cannot be opened.
    ''' </summary>
    Friend Sub GetData(ByVal DeviceNumber As Integer, ByVal ComputerId As Integer)
        Dim rs As ADODB.Recordset
        Dim sSQL As String
        Dim objPoint As dsDigitalInputPoint
        Dim bValid As Boolean
        rs = Nothing
        objPoint = Nothing
        On Error GoTo CatchAllError

        'attempt to open a connection, if the connection cannot be
        'opened, fail the routine
        If ConnectionInfoValid() Then
            If mobjMyConnection.OpenConnection() Then
                sSQL = "sp_GetDigitalInputDevice " & DeviceNumber & ", " & ComputerId

                rs = mobjMyConnection.GetRecordsetFromSQL(sSQL, True)

                If Not rs Is Nothing Then
                    With rs
                        ' Each non-null field overwrites the property, so if several rows come
                        ' back the last row's values win; with no rows the properties keep their
                        ' earlier values.
                        Do While Not .EOF
                            bValid = True
                            If Not IsDBNull(.Fields("DigitalDeviceId").Value) Then
                                DigitalInputDeviceId = .Fields("DigitalDeviceId").Value
                            End If
                            '**************************************************
                            If Not IsDBNull(.Fields("DigitalInputDeviceTypeId").Value) Then
                                DigitalInputDeviceTypeId = .Fields("DigitalInputDeviceTypeId").Value
                            End If

                            If Not IsDBNull(.Fields("DigitalInputDeviceNumber").Value) Then
                                DigitalInputDeviceNumber = .Fields("DigitalInputDeviceNumber").Value
                            End If

                            If Not IsDBNull(.Fields("ComputerId").Value) Then
                                ' Me is needed because the ComputerId parameter hides the property
                                ' of the same name.
                                Me.ComputerId = .Fields("ComputerId").Value
                            End If

                            .MoveNext()
                        Loop
                    End With
                    ' The order that follows matters: the point query uses the
                    ' DigitalInputDeviceId set above, the placeholders must exist before rows are
                    ' matched to them, and MakeCopy must run last so the snapshot holds the loaded
                    ' values.
                    rs.Close()
                    rs = Nothing

                    ' build the default collection of points
                    BuildDefaultCollection()

                    '*************Digital Input Points************
                    'update the default points from the database
                    GetDigitalInputPointData(True)

                    'copy initial values to the copy collection
                    'this allows easy undo
                    '*********************************************
                    MakeCopy()
                    '*********************************************
                End If
                ' Closed here because GetDigitalInputPointData was told to reuse this connection
                ' and leaves it open.
                bValid = mobjMyConnection.CloseConnection
            End If
        End If
CleanUp:
        If ((rs Is Nothing) = False) Then
            rs.Close()
            rs = Nothing
        End If
        If objPoint Is Nothing = False Then objPoint = Nothing
        Exit Sub
' Also receives errors re-raised by GetDigitalInputPointData, which leaves the reused connection
' open; this handler closes it before raising the error again to the caller.
CatchAllError:
        Dim lErrNumber As Integer = Err.Number
        Dim sErrSource As String = Err.Source & " GetDigitalInputDevice "
        Dim sErrDescription As String = Err.Description
        If ((rs Is Nothing) = False) Then
            rs.Close()
            rs = Nothing
        End If
        bValid = mobjMyConnection.CloseConnection
        Err.Raise(lErrNumber, sErrSource, sErrDescription)
        Resume CleanUp
    End Sub

    ''' <summary>
    ''' True when the valid point with this number has a normally-open flag different from its
    ''' snapshot; name changes are not compared, and an unknown or invalid number gives False.
    ''' </summary>
    Public Function InputChanged(ByVal PointNumber As Short) As Boolean
        Dim objT As dsDigitalInputPoint
        Dim objC As dsDigitalInputPoint
        InputChanged = False
        objT = Nothing
        objC = Nothing
        For Each objC In mCol
            If objC.Valid = True Then
                ' PointNumber is a string while the argument is Short; with Option Strict Off they
                ' compare as numbers, so "3" matches 3.
                If objC.PointNumber = PointNumber Then
                    objT = mCol2.Item(objC.PointNumber)
                    If objC.NormallyOpen <> objT.NormallyOpen Then
                        '******************************************************************
                        'Something has changed here
                        InputChanged = True
                        Exit For
                    End If
                End If
            End If
        Next objC
        objC = Nothing
        objT = Nothing
    End Function

    ''' <summary>
    ''' True as soon as any valid point's normally-open flag differs from its snapshot; invalid
    ''' placeholders are ignored.
    ''' </summary>
    Public Function Changed() As Boolean
        Dim objT As dsDigitalInputPoint
        Dim objC As dsDigitalInputPoint
        Changed = False
        objT = Nothing
        objC = Nothing
        For Each objC In mCol
            If objC.Valid = True Then
                objT = mCol2.Item(objC.PointNumber)
                If objC.NormallyOpen <> objT.NormallyOpen Then
                    '******************************************************************
                    'Something has changed here
                    Changed = True
                    Exit For
                End If
            End If
        Next objC
        objC = Nothing
        objT = Nothing

    End Function

    ''' <summary>
    ''' Restores device id, normally-open flag and name of every point, valid or not, from the
    ''' snapshot; PointID and Valid are left as they are.
    ''' </summary>
    Friend Sub UndoChanges()
        Dim objC As dsDigitalInputPoint
        Dim objT As dsDigitalInputPoint
        objT = Nothing
        objC = Nothing
        For Each objC In mCol
            objT = mCol2.Item(objC.PointNumber)
            With objC
                .DeviceID = objT.DeviceID
                .NormallyOpen = objT.NormallyOpen
                .PointName = objT.PointName
            End With
            objT = Nothing
        Next objC
        objC = Nothing
        objT = Nothing
    End Sub

    ''' <summary>
    ''' Makes the snapshot match the working points for device id, flag and name, so Changed reports
    ''' False until the next edit; both collections must share the same keys.
    ''' </summary>
    Friend Sub MakeCopy()
        Dim objC As dsDigitalInputPoint
        Dim objT As dsDigitalInputPoint
        objT = Nothing
        objC = Nothing
        For Each objC In mCol
            objT = mCol2(objC.PointNumber)
            With objT
                .DeviceID = objC.DeviceID
                .NormallyOpen = objC.NormallyOpen
                .PointName = objC.PointName
            End With
            objT = Nothing
        Next objC
        objC = Nothing
        objT = Nothing
    End Sub

    ''' <summary>
    ''' Writes one point's normally-open flag for this device and returns whatever the connection's
    ''' ExecSQL reports; the caller owns the open connection.
    ''' </summary>
    Private Function SavePoint(ByVal PointNumber As Short, ByVal NormallyOpen As Boolean) As Boolean
        Dim sSQL As String
        Dim bValid As Boolean
        ' CInt(True) is -1 and CInt(False) is 0, so Math.Abs sends 1 for normally open and 0
        ' otherwise.
        sSQL = "sp_DigitalInputPointUpdate " & Me.DigitalInputDeviceId & ", " & PointNumber & ", " & Math.Abs(CInt(NormallyOpen))
        bValid = mobjMyConnection.ExecSQL(sSQL, False)
        SavePoint = bValid
    End Function

    ''' <summary>
    ''' Writes only valid points whose normally-open flag differs from the snapshot, then refreshes
    ''' the snapshot and tells the system to reset its points if anything was written.
    ''' </summary>
    Friend Sub SaveDigitalInputs()
        Dim objC As dsDigitalInputPoint
        Dim objT As dsDigitalInputPoint
        Dim UpdateDataSources As Boolean
        Dim bConnectionOpened As Boolean
        objC = Nothing
        objT = Nothing
        On Error GoTo CatchAllError
        bConnectionOpened = False
        UpdateDataSources = False

        'attempt to open a connection, if the connection cannot be
        'opened, fail the routine
        If ConnectionInfoValid() Then
            If mobjMyConnection.OpenConnection Then
                bConnectionOpened = True
                For Each objC In mCol
                    If objC.Valid = True Then
                        objT = mCol2.Item(objC.PointNumber)
                        '******************************************************
                        'edit check to make update only if
                        'information has changed.
                        '******************************************************
                        If objC.NormallyOpen <> objT.NormallyOpen Then
                            UpdateDataSources = True
                            '**********************************************************
                            'Update changes on the server
                            If Not SavePoint(objC.PointNumber, objC.NormallyOpen) Then
                                ' A failed write is turned into an error carrying the connection's
                                ' own error details, sending control to CatchAllError.
                                Err.Raise(mobjMyConnection.ErrorNumber, mobjMyConnection.ErrorSource, mobjMyConnection.ErrorDescription)
                            End If
                            '**********************************************************
                        End If
                    End If
                Next objC
                If Not objC Is Nothing Then objC = Nothing
                If Not objT Is Nothing Then objT = Nothing
                ' Reached only when every write succeeded, so the snapshot now matches what the
                ' database holds.
                MakeCopy()
            End If
        End If
CleanUp:
        If UpdateDataSources = True Then
            ' Called only when at least one point was written; with no differences the system is
            ' not reset.
            mobjMySystem.DigitalInputPointsReset()
        End If
        If bConnectionOpened = True Then
            bConnectionOpened = mobjMyConnection.CloseConnection
        End If
        If Not objC Is Nothing Then objC = Nothing
        If Not objT Is Nothing Then objT = Nothing
        Exit Sub
' Closes the connection and re-raises, skipping MakeCopy and the reset, so points already written
' before the failure still show as changed.
CatchAllError:
        Dim lErrNumber As Integer = Err.Number
        Dim sErrSource As String = Err.Source & " SavingDigitalInputPoints "
        Dim sErrDescription As String = Err.Description
        If bConnectionOpened = True Then
            bConnectionOpened = mobjMyConnection.CloseConnection
        End If
        Err.Raise(lErrNumber, sErrSource, sErrDescription)
        Resume CleanUp
    End Sub

End Class
