''' <summary>
''' Loads the PTZ serial ports from the database and exposes them as a read-only list keyed by
''' serial id. RefreshData calls GetData, which checks the connection by first copying the user,
''' password and server address from the parent system object. It then runs a stored procedure and
''' adds one port per complete row. The parent system must therefore be assigned before a refresh.
''' </summary>
<System.Runtime.InteropServices.ProgIdAttribute("dsPTZPorts_NET.dsPTZPorts")> Public Class dsPTZPorts
    Implements System.Collections.IEnumerable

  ''local variable for parent system
  Private mobjMySystem As dsSystem
  Private mobjMyConnection As clsMyConnection

  ''local copy of collection Object
  Private mCol As Collection
  Public Property System_Renamed() As dsSystem
    Get
      System_Renamed = mobjMySystem
    End Get
    Set(ByVal Value As dsSystem)
      mobjMySystem = Value
    End Set
  End Property

  Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
    mobjMyConnection.UseTrustedConnection = _useTrusted
  End Sub

  Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsPTZPort
    Get
      ' Ports are added with the serial id as key, which Collection converts to text. A number
      ' passed here is taken as a 1-based position, so pass the id as a string to look a port up
      ' by key.
      Item = mCol.Item(vntIndexKey)
    End Get
  End Property
  Public ReadOnly Property Count() As Integer
    Get
      Count = mCol.Count
    End Get
  End Property
  Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
    GetEnumerator = mCol.GetEnumerator
  End Function

  Friend ReadOnly Property ConnectionInfo() As clsMyConnection

    Get
      ConnectionInfo = mobjMyConnection
    End Get
  End Property

  Friend Sub Add(ByVal ComputerName As String, ByVal COMPort As String, ByVal SerialId As Integer)
    Dim objNewMember As dsPTZPort

    objNewMember = New dsPTZPort
    objNewMember.ComputerName = ComputerName
    objNewMember.COMPort = COMPort
    objNewMember.SerialId = SerialId
    mCol.Add(objNewMember, SerialId)
  End Sub

  Public Sub RefreshData()
    Call GetData()

  End Sub
  Friend Sub GetData()

    On Error GoTo ErrRtn
    Dim objRs As ADODB.Recordset
    Dim sSQL As String

    Dim sComputerName As String
    Dim sCOMPort As String
    Dim lSerialId As Integer

    ' The old list is discarded first, so an invalid connection or an empty result leaves an empty
    ' list. A failure part-way, such as a duplicate serial id rejected by Collection.Add, leaves
    ' only the ports read so far.
    mCol = New Collection

    If Me.ConnectionInfoValid Then
      sSQL = "sp_GetPTZComPorts"
      objRs = mobjMyConnection.GetRecordsetFromSQL(sSQL, False)
      If Not objRs Is Nothing Then
        With objRs
          Do While Not .EOF
            ' Rows with a null computer name, port name or serial id are skipped rather than
            ' stored partially.
            If Not IsDBNull(.Fields("ComputerName").Value) And _
                Not IsDBNull(.Fields("ComPortName").Value) And _
                Not IsDBNull(.Fields("SerialId").Value) Then


              sComputerName = .Fields("ComputerName").Value
              sCOMPort = .Fields("ComPortName").Value
              lSerialId = .Fields("SerialId").Value

              'Add a port to the collection
              Call Add(sComputerName, sCOMPort, lSerialId)

            End If
            'Get next record
            .MoveNext()
          Loop
        End With
        objRs.Close()
        objRs = Nothing
      End If
    End If

    Exit Sub
ErrRtn:
    If Not objRs Is Nothing Then
      objRs.Close()
      objRs = Nothing
    End If
    ' Re-raises with the same number and description, appending this method to the source so the
    ' call chain shows in the error.
    Err.Raise(Err.Number, Err.Source & "->dsPTZPorts.GetData", Err.Description)

  End Sub

  Friend Sub Remove(ByRef vntIndexKey As Object)

    mCol.Remove(vntIndexKey)
  End Sub

  ''' <summary>
  ''' Refreshes the connection credentials from the parent system on every check. With no parent
  ''' system assigned, the property reads fail, and inside GetData that ends in its error handler;
  ''' after PrepareDestroy the missing connection makes this return False, so a refresh yields an
  ''' empty list.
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
  Friend Sub PrepareDestroy()
    mCol = Nothing
    If mobjMySystem Is Nothing = False Then
      mobjMySystem = Nothing
    End If
    If mobjMyConnection Is Nothing = False Then
      mobjMyConnection = Nothing
    End If

  End Sub
  Private Sub Class_Initialize_Renamed()
    mCol = New Collection
    mobjMyConnection = New clsMyConnection
  End Sub
  Public Sub New()
    MyBase.New()
    Class_Initialize_Renamed()
  End Sub
  Private Sub Class_Terminate_Renamed()
    mCol = Nothing
    If mobjMySystem Is Nothing = False Then
      mobjMySystem = Nothing
    End If
    If mobjMyConnection Is Nothing = False Then
      mobjMyConnection = Nothing
    End If

  End Sub
  Protected Overrides Sub Finalize()
    Class_Terminate_Renamed()
    MyBase.Finalize()
  End Sub
End Class
