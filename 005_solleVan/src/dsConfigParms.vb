' Keeps an in-memory collection of configuration parameters that mirrors a database table, and
' writes inserts, updates and deletes to the database before changing the collection. GetData
' rebuilds the collection from the stored procedure's first result table. The public Add, Update
' and Delete methods each check ParameterExists, call a private helper that builds and runs SQL
' through the shared connection object, and change the collection only when that helper reports
' success. Every database call first goes through ConnectionInfoValid, which copies credentials
' from the assigned dsSystem, so System_Renamed must be set before any data method runs.
Imports System.Runtime.InteropServices
''' <summary>
''' Enumerable wrapper over a VB Collection whose items are dsConfigParm objects, with
''' msLastErrorString carrying the connection's error details from the private helpers to the public
''' methods that raise errors.
''' </summary>
<ProgId("dsConfigParms_NET.dsConfigParms")> Public Class dsConfigParms
    Implements System.Collections.IEnumerable
    'local variable to hold collection
    Private msLastErrorString As String
    Private mobjMySystem As dsSystem
    Private mobjMyConnection As clsMyConnection
    Private mCol As Collection

    Property System_Renamed() As dsSystem
        Get
            System_Renamed = mobjMySystem
        End Get
        Set(ByVal Value As dsSystem)
            mobjMySystem = Value
        End Set
    End Property

    ''' <summary>
    ''' Scans items in collection order and stops at the first one that reports Changed, so an empty
    ''' collection yields False.
    ''' </summary>
    ReadOnly Property Changed() As Boolean
        Get
            Dim vParmData As dsConfigParm
            Dim bRetVal As Boolean

            bRetVal = False
            For Each vParmData In mCol
                    If vParmData.Changed = True Then
                        bRetVal = True
                        Exit For
                    End If

            Next
            If Not vParmData Is Nothing Then
                vParmData = Nothing
            End If

            Changed = bRetVal

        End Get
    End Property
    ''' <summary>
    ''' Passes the flag straight to the connection. ConnectionInfoValid later overwrites user name,
    ''' password and server on every data call, but it does not reset this flag.
    ''' </summary>
    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub

    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            Return mobjMyConnection
        End Get
    End Property

    ''' <summary>
    ''' Lower-cases the joined keys before the lookup. Because of On Error Resume Next, a missing
    ''' key returns Nothing instead of raising.
    ''' </summary>
    Default Public ReadOnly Property ParmData(ByVal ParentKey As String, ByVal SubKey As String) As dsConfigParm
        Get
            On Error Resume Next
            ParmData = mCol.Item(LCase(ParentKey & SubKey))
        End Get
    End Property

    ''' <summary>
    ''' Unlike ParmData, a missing key or out-of-range index raises here. Indexes follow the VB
    ''' Collection rule and start at 1.
    ''' </summary>
    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsConfigParm
        Get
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


    ''' <summary>
    ''' Does nothing when the connection details are invalid. Otherwise it replaces the whole
    ''' collection, so earlier items and their unsaved edits are discarded.
    ''' </summary>
    Public Sub GetData()

        If ConnectionInfoValid() Then
            Dim rsTmp As DataSet
            Dim bHidden As Boolean
            Dim bUserUpdate As Boolean
            Dim bUserDelete As Boolean

            Dim sParentKey As String
            Dim sSubKey As String
            Dim sValue As String
            Dim sDescription As String
            Dim sSQL As String

            sSQL = "sp_GetConfigParms"

            rsTmp = mobjMyConnection.GetDataSetFromSQL(sSQL, False)

            Using (rsTmp)

                'clear existing collection
                mCol = New Collection
                Dim xRow As DataRow

                ' A result with no tables at all is treated as a read failure, while a table with
                ' zero rows just leaves the collection empty.
                If rsTmp.Tables.Count > 0 Then

                    For Each xRow In rsTmp.Tables(0).Rows
                        ' DBNull key and value fields become empty strings, so the emptiness test
                        ' below also drops rows with a null ParentKey or SubKey.
                        If IsDBNull(xRow("ParentKey")) = True Then
                            sParentKey = ""
                        Else
                            sParentKey = CStr(xRow("ParentKey").ToString)
                        End If
                        If IsDBNull(xRow("SubKey")) = True Then
                            sSubKey = ""
                        Else
                            sSubKey = CStr(xRow("SubKey").ToString)
                        End If
                        If IsDBNull(xRow("Value")) = True Then
                            sValue = ""
                        Else
                            sValue = CStr(xRow("Value").ToString)
                        End If
                        If sParentKey <> "" And sSubKey <> "" Then
                            bHidden = Convert.ToBoolean(xRow("Hidden"))
                            sDescription = CStr(IIf(IsDBNull(xRow("Description").ToString()) = True, "", xRow("Description").ToString()))
                            bUserUpdate = Convert.ToBoolean(xRow("UserUpdate"))
                            bUserDelete = Convert.ToBoolean(xRow("UserDelete"))
                            ' Two rows that produce the same collection key would make
                            ' Collection.Add raise, and that error ends the load part-way through.
                            Me.Add(sParentKey, sSubKey, sValue, bHidden, sDescription, bUserUpdate, bUserDelete)
                        End If
                    Next
                Else
                    Err.Raise(100, "Reading ConfigParams", "Unable to read configuration parameters", Nothing)
                End If
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Copies user, password and address from the dsSystem into the connection each time before
    ''' asking the connection whether its settings are usable. A missing connection object returns
    ''' False without touching dsSystem.
    ''' </summary>
    Private Function ConnectionInfoValid() As Boolean
        If mobjMyConnection Is Nothing Then
            ConnectionInfoValid = False
            Exit Function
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
    ''' Does nothing silently when the parameter is not already loaded. After a successful database
    ''' update, the in-memory value and its original copies are set to match what was saved.
    ''' </summary>
    Public Sub UpdateParamater(ByVal ParentKey As String, ByVal SubKey As String, ByVal Value As String)
        Dim oTmpParm As dsConfigParm
        If ParameterExists(ParentKey, SubKey) Then
            If Not UpdateParm(ParentKey, SubKey, Value) Then
                Err.Raise(vbObjectError + 11, "Updating Parameter", "Error Saving Parameter; Extended Error Information: " & vbCrLf & msLastErrorString)
                Exit Sub
            Else
                oTmpParm = mCol.Item(ParentKey & SubKey)
                oTmpParm.OriginalDescription = oTmpParm.Description
                oTmpParm.Value = Value
                oTmpParm.OriginalValue = Value
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes to the database first and adds to the collection only on success, so a failed insert
    ''' leaves memory unchanged. An existing key is ignored without error.
    ''' </summary>
    Public Sub AddParamater(ByVal ParentKey As String, ByVal SubKey As String, ByVal Value As String, ByVal Hidden As Boolean, ByVal Description As String, ByVal UserUpdate As Boolean, ByVal UserDelete As Boolean)
        If Not ParameterExists(ParentKey, SubKey) Then
            'add new paramater
            If Not SaveNewParm(ParentKey, SubKey, Value, Hidden, Description, UserUpdate, UserDelete) Then
                Err.Raise(vbObjectError + 10, "Saving Parameter", "Error Saving new Parameter; Extended Error Information: " & vbCrLf & msLastErrorString)
                Exit Sub
            Else
                Me.Add(ParentKey, SubKey, Value, Hidden, Description, UserUpdate, UserDelete)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Takes Hidden, Description and the user flags from the cached item, so only Value changes in
    ''' the database. Any runtime error jumps to Error_Trap and returns False.
    ''' </summary>
    Private Function UpdateParm(ByVal ParentKey As String, ByVal SubKey As String, ByVal Value As String) As Boolean
        On Error GoTo Error_Trap
        Dim bRetVal As Boolean
        Dim sSQL As String
        Dim oTmpParm As dsConfigParm
        If ConnectionInfoValid() Then
            oTmpParm = mCol(ParentKey & SubKey)
            sSQL = "sp_ConfigurationParameters_Update N'" & FixQuotes(ParentKey) & "'"
            sSQL = sSQL & ", N'" & FixQuotes(SubKey) & "'"
            sSQL = sSQL & ", N'" & FixQuotes(Value) & "'"
            ' CType(True, Integer) is -1 in VB, so Math.Abs makes it 1, while False stays 0. This
            ' gives the procedure a 0 or 1 argument.
            sSQL = sSQL & ", " & Math.Abs(CType(oTmpParm.Hidden, Integer))
            sSQL = sSQL & ", N'" & FixQuotes(oTmpParm.Description) & "'"
            sSQL = sSQL & ", " & Math.Abs(CType(oTmpParm.UserUpdate, Integer))
            sSQL = sSQL & ", " & Math.Abs(CType(oTmpParm.UserDelete, Integer))
            ' The caller's IP address is added as an extra argument only when
            ' DatabaseVersionCheck("2.0.0") returns True.
            If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("2.0.0") = True Then
                sSQL = sSQL & ", '" & FixQuotes(mobjMySystem.Environment.IPAddress) & "'"
            End If
            bRetVal = mobjMyConnection.ExecSQLFull(sSQL, False)
            If Not bRetVal Then
                msLastErrorString = "Number: " & CStr(mobjMyConnection.ErrorNumber) & vbCrLf & mobjMyConnection.ErrorSource & vbCrLf & mobjMyConnection.ErrorDescription
            End If
        Else
            bRetVal = False
        End If
' Both the normal path and Error_Trap end here, so OriginalValue is updated only after a
' successful run. oTmpParm is dereferenced only when bRetVal is True, which means it was already
' assigned.
Error_Handler:

        If bRetVal Then
            oTmpParm.OriginalValue = Value

        End If
        If Not oTmpParm Is Nothing Then
            oTmpParm = Nothing
        End If
        UpdateParm = bRetVal
        Exit Function
Error_Trap:
        bRetVal = False
        GoTo Error_Handler
    End Function
    ''' <summary>
    ''' Deletes the row from the database first and removes it from the collection only after that
    ''' succeeds. A failure raises vbObjectError + 14 with the connection's error text.
    ''' </summary>
    Public Function DeleteParameter(ByVal ParentKey As String, ByVal SubKey As String) As Object
        If ParameterExists(ParentKey, SubKey) Then
            If Not DelParm(ParentKey, SubKey) Then
                Err.Raise(vbObjectError + 14, "Delete Parameter", "Error trying to delete paramater; Extended Error Information: " & vbCrLf & msLastErrorString)
                Exit Function
            Else
                mCol.Remove(ParentKey & SubKey)
            End If
        End If
    End Function
    Private Function DelParm(ByVal ParentKey As String, ByVal SubKey As String) As Boolean
        On Error GoTo Error_Trap
        Dim bRetVal As Boolean
        Dim sSQL As String
        If ConnectionInfoValid() Then
            bRetVal = True
            ' Quoted values are passed through FixQuotes before they are placed in the statement.
            ' The same applies to every SQL string built in this class.
            sSQL = "delete ConfigurationParameters where ParentKey = N'" & FixQuotes(ParentKey) & "' and SubKey = N'" & FixQuotes(SubKey) & "'"
            bRetVal = mobjMyConnection.ExecSQLFull(sSQL, False)
            If Not bRetVal Then
                msLastErrorString = "Number: " & CStr(mobjMyConnection.ErrorNumber) & vbCrLf & mobjMyConnection.ErrorSource & vbCrLf & mobjMyConnection.ErrorDescription
            End If
        Else
            bRetVal = False
        End If
Error_Handler:
        DelParm = bRetVal
        Exit Function
Error_Trap:
        bRetVal = False
        GoTo Error_Handler
    End Function
    ''' <summary>
    ''' Builds the insert call in the same argument order as the update call, without the
    ''' version-dependent IP argument, and records the connection's error details on failure.
    ''' </summary>
    Private Function SaveNewParm(ByVal ParentKey As String, ByVal SubKey As String, ByVal Value As String, ByVal Hidden As Boolean, ByVal Description As String, ByVal UserUpdate As Boolean, ByVal UserDelete As Boolean) As Boolean
        On Error GoTo Error_Trap
        Dim bRetVal As Boolean
        Dim sSQL As String
        If ConnectionInfoValid() Then
            bRetVal = True
            sSQL = "sp_ConfigurationParameters_Insert N'" & FixQuotes(ParentKey) & "'"
            sSQL = sSQL & ", N'" & FixQuotes(SubKey) & "'"
            sSQL = sSQL & ", N'" & FixQuotes(Value) & "'"
            sSQL = sSQL & ", " & Math.Abs(CType(Hidden, Integer))
            sSQL = sSQL & ", N'" & FixQuotes(Description) & "'"
            sSQL = sSQL & ", " & Math.Abs(CType(UserUpdate, Integer))
            sSQL = sSQL & ", " & Math.Abs(CType(UserDelete, Integer))
            bRetVal = mobjMyConnection.ExecSQLFull(sSQL, False)
            If Not bRetVal Then
                msLastErrorString = "Number: " & CStr(mobjMyConnection.ErrorNumber) & vbCrLf & mobjMyConnection.ErrorSource & vbCrLf & mobjMyConnection.ErrorDescription
            End If
        Else
            bRetVal = False
        End If
Error_Handler:
        SaveNewParm = bRetVal
        Exit Function
Error_Trap:
        bRetVal = False
        GoTo Error_Handler
    End Function
    ''' <summary>
    ''' Checks existence by reading the item's Value. A missing key raises, and the handler turns
    ''' that into False. Any other error while reading Value also yields False.
    ''' </summary>
    Public Function ParameterExists(ByVal ParentKey As String, ByVal SubKey As String) As Boolean
        On Error GoTo Error_Handler
        Dim sKey As String
        Dim sTmp As String
        sKey = LCase(ParentKey & SubKey)
        sTmp = mCol.Item(sKey).Value
        ParameterExists = True
        Exit Function
Error_Handler:
        ParameterExists = False
    End Function

    ''' <summary>
    ''' Sets the original value and description equal to the current ones so the new item starts
    ''' unchanged. It is keyed by the item's own Key property, and a duplicate key makes
    ''' Collection.Add raise.
    ''' </summary>
    Friend Sub Add(ByVal ParentKey As String, ByVal SubKey As String, ByVal Value As String, ByVal Hidden As Boolean, ByVal Description As String, ByVal UserUpdate As Boolean, ByVal UserDelete As Boolean)
        'create a new object
        Dim objNewMember As dsConfigParm
        objNewMember = New dsConfigParm

        'set the properties passed into the method
        With objNewMember
            .ParentKey = ParentKey
            .SubKey = SubKey
            .Value = Value
            .Hidden = Hidden
            .Description = Description
            .UserUpdate = UserUpdate
            .UserDelete = UserDelete
            .OriginalValue = Value
            .OriginalDescription = Description
        End With

        mCol.Add(objNewMember, objNewMember.Key)
        objNewMember = Nothing

    End Sub

    Friend Sub Remove(ByRef vntIndexKey As Object)

        mCol.Remove(vntIndexKey)
    End Sub

    ''' <summary>
    ''' Creates the connection and an empty collection at construction. The dsSystem stays unset
    ''' until System_Renamed is assigned.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mobjMyConnection = New clsMyConnection

        mCol = New Collection
    End Sub

    Sub New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Releases the collection, the system and the connection. After this call, any member that
    ''' uses mCol or the connection fails until a new instance is created.
    ''' </summary>
    Friend Sub PrepareDestroy()
        
        Me.mCol = Nothing
        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If
        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If
    End Sub

    Private Sub Class_Terminate_Renamed()
        Me.mCol = Nothing
        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If
        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If
    End Sub
End Class
