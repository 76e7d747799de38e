' Loads the SerialComType table into a Collection keyed by each type's trimmed name, and reports
' which ID belongs to the PTZ type. PTZComTypeID loads the data on first use while the collection
' is empty. GetData needs System_Renamed set so that ConnectionInfoValid can copy credentials onto
' the connection. Add gives repeated names distinct keys by appending a counter, and uses
' ItemExists to test whether a key is taken.
Imports System.Runtime.InteropServices
<ProgId("dsSerialComTypes_NET.dsSerialComTypes")> _
Public Class dsSerialComTypes
    Implements System.Collections.IEnumerable
    Private mobjMyConnection As clsMyConnection
    Private mobjMySystem As dsSystem
    Private mCol As Collection
    ReadOnly Property PTZComTypeID() As Short
        Get
            On Error GoTo LocalError
            ' Loads on first use. If the load leaves the collection empty, the property returns 0
            ' and tries the load again on the next read.
            If mCol.Count = 0 Then
                getdata()
            End If
            Dim objSerialComType As dsSerialComType
            PTZComTypeID = 0 'not found
            For Each objSerialComType In mCol
                ' Matches the stored description, not the collection key. A duplicate keyed PTZ1
                ' still has the description PTZ, so the first match in collection order wins.
                If objSerialComType.Description = "PTZ" Then
                    PTZComTypeID = objSerialComType.ID
                    Exit For
                End If
            Next objSerialComType
            objSerialComType = Nothing
            Exit Property

LocalError:
            ' Re-raises any error with its original number, source and description.
            Err.Raise(Err.Number, Err.Source, Err.Description)

        End Get
    End Property
    Friend WriteOnly Property System_Renamed() As dsSystem
        Set(ByVal Value As dsSystem)
            mobjMySystem = Value
        End Set
    End Property
    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub
    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            ConnectionInfo = mobjMyConnection
        End Get
    End Property
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As dsSerialComType
        Get
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property
    ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count()
        End Get
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function
    Friend Sub GetData()

        Dim iTypeId As Integer
        Dim rsTemp As ADODB.Recordset
        Dim sSQL As String
        Dim sDescription As String

        rsTemp = Nothing

        On Error GoTo LocalError

        If ConnectionInfoValid Then
            ' The old list is replaced only when the connection details are valid.
            mCol = New Collection
            sSQL = "select SerialComTypeId,SerialComTypeName from SerialComType"
            rsTemp = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)
            If Not (rsTemp Is Nothing) Then
                With rsTemp
                    Do While Not .EOF
                        ' A null ID becomes 0 and a null name becomes empty; either one makes the
                        ' row be skipped below.
                        If IsDBNull(.Fields("SerialComTypeId").Value) Then
                            iTypeId = 0
                        Else
                            iTypeId = .Fields("SerialComTypeId").Value
                        End If
                        If IsDBNull(.Fields("SerialComTypeName").Value) Then
                            sDescription = Trim("")
                        Else
                            sDescription = Trim(.Fields("SerialComTypeName").Value)
                        End If
                        If iTypeId <> 0 And sDescription <> "" Then
                            Add(iTypeId, sDescription)
                        End If
                        .MoveNext()
                    Loop
                End With
                rsTemp.Close()
                rsTemp = Nothing
            End If
        End If

CleanUpAndExit:
        If Not rsTemp Is Nothing Then
            rsTemp.Close()
            rsTemp = Nothing
        End If
        Exit Sub

LocalError:
        ' The error details are saved before the recordset is closed, and the saved values are the
        ' ones re-raised.
        Dim lErrNumber As Integer = Err.Number
        Dim sErrSource As String = Err.Source
        Dim sErrDescription As String = Err.Description
        If Not rsTemp Is Nothing Then
            ' Only a recordset that is still open is closed here.
            If rsTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTemp.Close()
            rsTemp = Nothing
        End If
        Err.Raise(lErrNumber, sErrSource, sErrDescription)
        Resume CleanUpAndExit

    End Sub
    Private Function ConnectionInfoValid() As Boolean
        If mobjMyConnection Is Nothing Then
            ConnectionInfoValid = False
        Else
            With mobjMyConnection
                ' The credentials are copied again from the system object on each call, so
                ' mobjMySystem must be set, or this raises an error.
                .UserName() = mobjMySystem.UserID
                .Password() = mobjMySystem.Password
                .ServerIP() = mobjMySystem.TCPIPAddress
            End With
            ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid
        End If
    End Function

    Friend Sub Add(ByVal ID As Integer, ByVal Description As String)
        Dim objMySerialCom As dsSerialComType
        Dim lTemp As Short
        objMySerialCom = New dsSerialComType
        objMySerialCom.Description = Description
        objMySerialCom.ID = ID

        'prevent objects from having the same name
        lTemp = 0
        Dim sTemp As String
        sTemp = Description

        ' Example: adding the name PTZ three times gives the keys PTZ, PTZ1 and PTZ2, while each
        ' Description stays PTZ.
        Do While ItemExists(sTemp)
            lTemp = lTemp + 1
            sTemp = Description & lTemp
            System.Windows.Forms.Application.DoEvents()
            ' After 5000 tries the entry is dropped, with no error raised.
            If lTemp > 5000 Then Exit Sub 'just in case of some infinite loop
        Loop

        ' Keyed by the unique name, so Item and Remove accept that name or a 1-based position.
        mCol.Add(objMySerialCom, sTemp)
        objMySerialCom = Nothing
    End Sub
    Private Function ItemExists(ByVal Desc As String) As Boolean

        Dim objMySerialCom As dsSerialComType

        On Error GoTo notfound
        ' Collection.Item raises an error for a missing key, and that error sends control to
        ' notfound, which returns False.
        objMySerialCom = mCol.Item(Desc)
        objMySerialCom = Nothing
        ItemExists = True

        Exit Function

notfound:
        ItemExists = False

    End Function

    Friend Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub
    Private Sub Class_Initialize_Renamed()
        mCol = New Collection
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
