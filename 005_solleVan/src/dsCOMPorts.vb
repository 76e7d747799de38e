' Loads serial port rows from the comport table into a collection of dsCOMPort objects, and serves
' lookups, counts, enumeration and per-computer subsets. The owner must set System_Renamed before
' GetData. ConnectionInfoValid copies credentials and the server address from that system object
' into the connection, and Add resolves each port's computer through it. Entries are keyed by the
' port ID as a string, so Item accepts that key or a 1-based position, and COMPortExists relies on
' the same key.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ADODB
<ProgId("dsCOMPorts_NET.dsCOMPorts")> Public Class dsCOMPorts
    Implements System.Collections.IEnumerable
    'local variable to hold the collection

    Private mobjMyConnection As clsMyConnection

    Private mobjMySystem As dsSystem
    Private mCol As Collection

    ''' <summary>
    ''' Looks up by string key. A missing key raises inside Collection.Item, and the handler turns
    ''' that into False, e.g. ID 7 with no "7" key returns False.
    ''' </summary>
    Friend Function COMPortExists(ByVal COMPortID As Short) As Boolean
        Dim obj As dsCOMPort
        On Error GoTo L0
        obj = mCol.Item(CStr(COMPortID))
        obj = Nothing
        COMPortExists = True
        Exit Function
L0:
        COMPortExists = False
    End Function

    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub

    Friend Sub GetData()

        Dim lPortId As Integer
        Dim lComputerId As Integer
        Dim sPortName As String
        Dim strSQL As String
        Dim rs As Recordset
        Dim lErrNum As Integer
        Dim sErrSrc As String
        Dim sErrDesc As String

        rs = Nothing

        On Error GoTo PROC_ERR
        ' Set the collection object
        If ConnectionInfoValid() Then
            ' The collection is rebuilt on each call, so a reload replaces earlier entries instead
            ' of adding to them. When the connection info is invalid, the old collection is kept.
            mCol = New Collection

            strSQL = "select ComPortId,ComputerId,ComPortName " & " from comport"
            rs = mobjMyConnection.GetRecordsetFromSQL(strSQL, False)

            If Not rs Is Nothing Then
                With rs
                    Do While (Not .EOF)
                        ' Null IDs become Integer.MinValue and a null name becomes empty, so the
                        ' test below can skip incomplete rows. A name like " COM3 " is stored
                        ' trimmed as "COM3".
                        If IsDBNull(.Fields.Item("ComPortId").Value) Then
                            lPortId = Integer.MinValue
                        Else
                            lPortId = CInt(.Fields.Item("ComPortId").Value)
                        End If
                        If IsDBNull(.Fields.Item("ComputerId").Value) Then
                            lComputerId = Integer.MinValue
                        Else
                            lComputerId = CInt(.Fields.Item("ComputerId").Value)
                        End If
                        If IsDBNull(.Fields.Item("ComPortName").Value) Then
                            sPortName = Trim("")
                        Else
                            sPortName = Trim(.Fields.Item("ComPortName").Value)
                        End If
                        ' A row is added only when both IDs are present and the trimmed name is
                        ' not empty. A repeated ComPortId makes Collection.Add raise on the
                        ' duplicate key, which ends the load through PROC_ERR. PROC_ERR closes the
                        ' recordset and raises the same error to the caller.
                        If lPortId <> Integer.MinValue And lComputerId <> Integer.MinValue And sPortName <> "" Then
                            Add(lPortId, lComputerId, sPortName)
                        End If
                        .MoveNext()
                    Loop
                End With

                rs.Close()
                rs = Nothing
            End If
        End If
PROC_EXIT:
        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If
        Exit Sub

PROC_ERR:
        lErrNum = Err.Number
        sErrSrc = Err.Source
        sErrDesc = Err.Description
        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If
        Err.Raise(lErrNum, sErrSrc, sErrDesc)
        Resume PROC_EXIT
    End Sub

    ''' <summary>
    ''' Must be set before GetData or Add, since both dereference this system object.
    ''' </summary>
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

    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsCOMPort
        Get
            'Used when referencing an element in the collection
            'vntIndexKey is S referenced as Atringan
            'syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            'used when retrieving the number of elements an the
            'collection
            'syntax: Debug.Print x.Count
            Count = mCol.Count()
        End Get
    End Property


    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function

    ''' <summary>
    ''' Builds a new dsCOMPorts and adds to it, by reference, each port whose ComputerId equals ID,
    ''' keyed by port ID as here. The port objects are shared, so PrepareDestroy on either
    ''' collection clears Computer on them.
    ''' </summary>
    Friend Function GetCOMPortsForComputer(ByVal ID As Short) As Object

        Dim newDQ As solleVan.dsCOMPorts
        Dim obj As dsCOMPort

        newDQ = New dsCOMPorts
        For Each obj In mCol
            If obj.ComputerId = ID Then
                newDQ.AddByObject(obj)
            End If
        Next obj

        GetCOMPortsForComputer = newDQ

        newDQ = Nothing
        obj = Nothing

    End Function
    ''' <summary>
    ''' Copies user ID, password and server address from the system object into the connection, then
    ''' returns the connection's own validity check. Credential changes on the system therefore
    ''' apply at the next load. Returns False when there is no connection.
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
    ''' Adds an existing port under its ID as the string key. A second port with the same ID raises
    ''' a duplicate-key error.
    ''' </summary>
    Friend Sub AddByObject(ByRef obj As dsCOMPort)
        mCol.Add(obj, CStr(obj.COMPortID))
    End Sub
    Friend Sub Add(ByVal COMPortID As Integer, ByVal ComputerId As Integer, ByVal COMPortName As String)
        'create a new object
        Dim objNewMember As dsCOMPort
        objNewMember = New dsCOMPort


        'set the properties passed into the method
        objNewMember.COMPortID = COMPortID
        objNewMember.ComputerId = ComputerId
        objNewMember.COMPortName = COMPortName
        ' Resolves the computer object through the system's Computers collection, so the system
        ' must be set before adding.
        objNewMember.Computer = mobjMySystem.Computers.GetByComputerID(ComputerId)


        mCol.Add(objNewMember, CStr(COMPortID))

        objNewMember = Nothing
    End Sub

    Private Sub Remove(ByRef vntIndexKey As Object)
        'used when removing an element from the collection
        'vntIndexKey is S referenced as Atringan
        'syntax: x.Remove(xyz)
        mCol.Remove(vntIndexKey)
    End Sub

    Private Sub Class_Initialize_Renamed()
        'creates the collection when this class is created
        mCol = New Collection
        mobjMyConnection = New clsMyConnection
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Clears each port's computer reference first, then drops the collection, system and
    ''' connection. Afterward Count and Item would dereference Nothing.
    ''' </summary>
    Friend Sub PrepareDestroy()

        Dim obj As dsCOMPort

        If Not mCol Is Nothing Then
            For Each obj In mCol
                obj.PrepareDestroy()
            Next obj
        End If
        obj = Nothing
        mCol = Nothing

        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If

        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If
    End Sub
    Private Sub Class_Terminate_Renamed()
        'destroys collection when this class is terminated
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
