' Loads the PTZ types from the database into a Collection keyed by each PTZTypeId as text, and
' refreshes their address tables. GetData builds the collection, and RefreshAddressInUse must run
' after it because it finds types by those same keys. Both go through ConnectionInfoValid, which
' copies the user, password and server from the dsSystem set through System_Renamed, so that
' property must be assigned before either load. GetByNumber and GetByName scan the loaded items,
' and PrepareDestroy drops the held references.
Imports System.Runtime.InteropServices
<ProgId("dsPTZTypes_NET.dsPTZTypes")> _
Public Class dsPTZTypes
    Implements System.Collections.IEnumerable
    Private mobjMyConnection As clsMyConnection
    Private mobjMySystem As dsSystem
    Private mCol As Collection

    ''' <summary>
    ''' A linear scan that returns the first type whose number matches, or Nothing when none does or
    ''' nothing is loaded.
    ''' </summary>
    Public Function GetByNumber(ByVal PTZTypeNumber As Short) As dsPTZType
        Dim lFound As Boolean
        Dim objPTZType As dsPTZType
        lFound = False
        For Each objPTZType In mCol
            If objPTZType.PTZTypeNumber = PTZTypeNumber Then
                lFound = True
                Exit For
            End If
        Next objPTZType
        If lFound Then
            GetByNumber = objPTZType
        Else
            GetByNumber = Nothing
        End If
        objPTZType = Nothing
    End Function
    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub
    ''' <summary>
    ''' The same scan as GetByNumber, matching the name exactly as it was stored from the
    ''' Description column.
    ''' </summary>
    Public Function GetByName(ByVal PTZTypeName As String) As dsPTZType
        Dim lFound As Boolean
        Dim objPTZType As dsPTZType
        lFound = False
        For Each objPTZType In mCol
            If objPTZType.PTZTypeName = PTZTypeName Then
                lFound = True
                Exit For
            End If
        Next objPTZType
        If lFound Then
            GetByName = objPTZType
        Else
            GetByName = Nothing
        End If
        objPTZType = Nothing
    End Function

    Public Sub RefreshAddressInUse()
        Dim objPTZType As dsPTZType
        Dim rsTemp As ADODB.Recordset
        Dim sSQL As String

        On Error GoTo LocalError

        rsTemp = Nothing

        If ConnectionInfoValid Then
            'Initialize Address In Use Arrays on all PTZTypes
            For Each objPTZType In mCol
                ' Clearing first frees any address whose row is gone from the database, and
                ' resizes each table to its current AddressMax.
                objPTZType.InitInUse()
            Next objPTZType

            sSQL = "sp_GetPTZAddresses"
            rsTemp = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)
            If Not (rsTemp Is Nothing) Then
                With rsTemp
                    ' From here on a failing statement is skipped. A row with a null field makes
                    ' the AddressInUseBy call fail and the row is dropped. A PTZTypeId with no
                    ' matching key makes Item fail, which leaves objPTZType Nothing, so that row
                    ' is skipped too.
                    On Error Resume Next 'avoid nulls
                    Do While Not .EOF
                        ' CStr is needed because a Collection treats a numeric argument as a
                        ' 1-based position, not as the key added in GetData.
                        objPTZType = mCol.Item(CStr(.Fields("PTZTypeId").Value))
                        If Not (objPTZType Is Nothing) Then
                            objPTZType.AddressInUseBy(.Fields("PTZAddress").Value, .Fields("CameraId").Value, .Fields("PTZSerialInputDeviceId").Value)
                            objPTZType = Nothing
                        End If

                        .MoveNext()
                    Loop

                End With

                rsTemp.Close()
                rsTemp = Nothing

            End If

        End If

CleanUp:
        If Not rsTemp Is Nothing Then
            rsTemp.Close()
            rsTemp = Nothing
        End If

        objPTZType = Nothing
        Exit Sub

LocalError:
        ' Closes the recordset, then re-raises the error with this class appended to its source.
        If Not rsTemp Is Nothing Then rsTemp.Close()
        Err.Raise(Err.Number, Err.Source & "->dsPTZTypes.GetData", Err.Description)
        Resume CleanUp

    End Sub


    Friend Sub GetData()

        Dim objPTZType As dsPTZType
        Dim drTemp As System.Data.DataRow
        Dim sSQL As String
        Dim bMaxPresentDefined As Boolean

        On Error GoTo LocalError

        If ConnectionInfoValid() Then
            ' The old collection is replaced only when the connection details are valid; otherwise
            ' the old items stay.
            mCol = New Collection

            sSQL = "sp_GetPTZTypes"
            Using dsTemp As System.Data.DataSet = mobjMyConnection.GetDataSetFromSQL(sSQL, False)
                If dsTemp.Tables.Count > 0 Then
                    ' MaxPresets is read from the row only when the database passes the version
                    ' check for 2.0.1; otherwise every type gets 10.
                    bMaxPresentDefined = mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.1")
                    For Each drTemp In dsTemp.Tables(0).Rows
                        ' Rows lacking an ID or a description are skipped. A null AddressMin,
                        ' AddressMax or MaxPresets makes Convert fail and ends the load through
                        ' LocalError.
                        If Not IsDBNull(drTemp("PTZTypeId")) And Not IsDBNull(drTemp("Description")) Then
                            objPTZType = New dsPTZType
                            objPTZType.PTZTypeName() = drTemp("Description").ToString
                            objPTZType.PTZTypeNumber() = Convert.ToInt16(drTemp("PTZTypeId"))
                            objPTZType.AddressMax() = Convert.ToInt32(drTemp("AddressMax"))
                            objPTZType.AddressMin() = Convert.ToInt32(drTemp("AddressMin"))
                            If bMaxPresentDefined Then
                                objPTZType.MaxPresets = Convert.ToInt32(drTemp("MaxPresets"))
                            Else
                                objPTZType.MaxPresets = 10
                            End If
                            ' Keyed by the ID text so RefreshAddressInUse can find the type. A
                            ' repeated PTZTypeId makes Add raise a duplicate key error.
                            mCol.Add(objPTZType, drTemp("PTZTypeId").ToString)
                            objPTZType = Nothing
                        End If
                    Next drTemp
                End If
            End Using

        End If

CleanUpAndExit:
        objPTZType = Nothing

        Exit Sub

LocalError:
        Err.Raise(Err.Number, Err.Source & "->dsPTZTypes.GetData", Err.Description)
        Resume CleanUpAndExit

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

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsPTZType
        Get
            ' A string argument is looked up as a PTZTypeId key, and a number as a 1-based
            ' position.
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

    Private Function ConnectionInfoValid() As Boolean
        If mobjMyConnection Is Nothing Then
            ConnectionInfoValid = False
        Else
            With mobjMyConnection
                ' The credentials are copied again from the system object on every check, so
                ' changes there apply to the next load. mobjMySystem must be set, or this raises
                ' an error.
                .UserName() = mobjMySystem.UserID
                .Password() = mobjMySystem.Password
                .ServerIP() = mobjMySystem.TCPIPAddress
            End With
            ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid
        End If
    End Function

    Friend Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub
    Private Sub Class_Initialize_Renamed()
        mCol = New Collection
        ' The connection is created here and kept for the object's whole life, until
        ' PrepareDestroy or finalization releases it.
        mobjMyConnection = New clsMyConnection
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Friend Sub PrepareDestroy()
        'explicit clean up
        'parent should call this when setting the object to nothing
        mCol = Nothing
        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If
        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If
    End Sub
    Private Sub Class_Terminate_Renamed()
        'not guaranteed to be called before parent frees
        mCol = Nothing
        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If
        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class
