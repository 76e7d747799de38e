Option Strict Off
Option Explicit On

''' <summary>
''' The device types read from the database, keyed by DeviceName. The default property looks a type
''' up by id, not by key or position.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsDigitalInputDeviceTypes_NET.dsDigitalInputDeviceTypes")> Public Class dsDigitalInputDeviceTypes
    Implements System.Collections.IEnumerable

    Private mobjMySystem As dsSystem

    Private mobjMyConnection As clsMyConnection
    Private mCol As Collection


    '************************************************************
    'GetData
    'Get a list of allowable devices based on what's contained
    'in the tables in question instead of hard coding it into
    'the system.
    '************************************************************
    Friend Sub GetData()
        Dim bValid As Boolean
        Dim rs As ADODB.Recordset
        Dim sSQL As String
        rs = Nothing
        On Error GoTo CatchAllError
        'set valid collection

        mCol = New Collection
        ' The old list has already been dropped, so if the connection details are not valid the
        ' list stays empty and MaxAlarmInputs is 0.
        If ConnectionInfoValid() Then
            sSQL = "sp_GetDigitalInputDeviceTypes"
            rs = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)
            If Not rs Is Nothing Then
                Do While Not rs.EOF
                    bValid = True
                    ' A row with any null field is left out of the list.
                    If IsDBNull(rs.Fields("DigitalInputDeviceTypeId").Value) Then
                        bValid = False
                    End If
                    If IsDBNull(rs.Fields("DeviceName").Value) Then
                        bValid = False
                    End If
                    If IsDBNull(rs.Fields("NumAlarmInputs").Value) Then
                        bValid = False
                    End If
                    If IsDBNull(rs.Fields("NumRelayOuputs").Value) Then
                        bValid = False
                    End If
                    If bValid Then
                        ' Keyed by DeviceName, so two rows with the same name raise an error.
                        Add(rs.Fields("DigitalInputDeviceTypeId").Value, rs.Fields("DeviceName").Value, rs.Fields("NumAlarmInputs").Value, rs.Fields("NumRelayOuputs").Value)
                    End If
                    rs.MoveNext()
                Loop
                rs.Close()
                rs = Nothing
            End If
        End If
CleanUp:
        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If
        Exit Sub
CatchAllError:
        Dim lErrNumber As Integer = Err.Number
        Dim sErrSource As String = Err.Source
        Dim sErrDescription As String = Err.Description
        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If
        Err.Raise(lErrNumber, sErrSource & " GetDigitalInputDeviceType ", sErrDescription)
        Resume CleanUp
    End Sub

    Friend WriteOnly Property System_Renamed() As dsSystem
        Set(ByVal Value As dsSystem)
            mobjMySystem = Value
        End Set
    End Property

    ''' <summary>
    ''' The largest NumAlarmInputs over all types, or 0 when there are none; types with 4, 16 and 8
    ''' inputs give 16.
    ''' </summary>
    Public ReadOnly Property MaxAlarmInputs() As Short
        Get
            Dim objT As dsDigitalInputDeviceType
            Dim iAlarmCount As Short
            objT = Nothing
            iAlarmCount = 0
            For Each objT In mCol
                If objT.NumAlarmInputs > iAlarmCount Then
                    iAlarmCount = objT.NumAlarmInputs
                End If
            Next
            objT = Nothing
            MaxAlarmInputs = iAlarmCount
        End Get
    End Property

    ''' <summary>
    ''' A linear search by type id that returns Nothing when no type matches. As the default
    ''' property, it is what DigitalInputDeviceTypes(id) reaches.
    ''' </summary>
    Default Public ReadOnly Property DeviceByID(ByVal ID As Short) As dsDigitalInputDeviceType
        Get
            Dim objT As dsDigitalInputDeviceType
            Dim objTC As dsDigitalInputDeviceType
            Dim bValid As Boolean
            'set to nothing prior to return
            objT = Nothing
            objTC = Nothing
            bValid = False
            For Each objT In mCol
                If objT.DigitalInputDeviceTypeId = ID Then
                    bValid = True
                    Exit For
                End If
            Next objT
            If bValid = True Then
                objTC = objT
            End If
            objT = Nothing
            DeviceByID = objTC
        End Get
    End Property

    ''' <summary>
    ''' A String key is the DeviceName; an Integer picks by 1-based position.
    ''' </summary>
    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsDigitalInputDeviceType
        Get
            'used when referencing an element in the collection
            'vntIndexKey contains either the Index or Key to the collection,
            'this is why it is declared as a Variant
            'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property
    Public ReadOnly Property Count() As Integer
        Get 'used when retrieving the number of elements in the
            'collection. Syntax: Debug.Print x.Count
            Count = mCol.Count
        End Get
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        'this property allows you to enumerate
        'this collection with the For...Each syntax
        GetEnumerator = mCol.GetEnumerator
    End Function

    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            ConnectionInfo = mobjMyConnection
        End Get
    End Property


    Private Sub Add(ByVal DigitalInputDeviceTypeId As Short, ByVal DeviceName As String, ByVal NumAlarmInputs As Short, ByVal NumRelayOuputs As Short)
        'create a new object
        Dim objNewMember As dsDigitalInputDeviceType
        objNewMember = New dsDigitalInputDeviceType

        'set the properties passed into the method
        With objNewMember
            .DigitalInputDeviceTypeId = DigitalInputDeviceTypeId
            .DeviceName = DeviceName
            .NumAlarmInputs = NumAlarmInputs
            .NumRelayOuputs = NumRelayOuputs
        End With
        mCol.Add(objNewMember, DeviceName)
        objNewMember = Nothing
    End Sub

    Friend Sub Remove(ByRef vntIndexKey As Object)
        'used when removing an element from the collection
        'vntIndexKey contains either the Index or Key, which is why
        'it is declared as a Variant
        'Syntax: x.Remove(xyz)


        mCol.Remove(vntIndexKey)
    End Sub

    ''' <summary>
    ''' Copies user, password and address from the system object on every call, so mobjMySystem must
    ''' be set before GetData.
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

    Private Sub Class_Initialize_Renamed()
        'creates the collection when this class is created
        mCol = New Collection
        mobjMyConnection = New clsMyConnection
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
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
End Class
