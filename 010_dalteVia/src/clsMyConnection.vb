' Wraps one SqlClient connection for COM callers. It builds that connection's string from the
' server address, an optional instance name and a port read from a per-user XML cache, and it
' opens and closes the connection. It runs commands given either as SqlCommands or as
' ADODB.Command objects translated into SqlCommands. Results come back as DataSets or as
' client-side ADODB Recordsets built in memory from a filled DataTable. A mutex shared by every
' instance in the process serializes command execution. Most failures are re-raised with 600xx
' numbers and also kept in the error fields.
Imports ADODB
Imports System.Net
Imports System.IO
Imports System.Security

''' <summary>
''' Registers the class for COM creation under this ProgId, so late-bound callers can create it by
''' that name.
''' </summary>
<System.Runtime.InteropServices.ProgId("clsMyConnection_NET.clsMyConnection")>
Public Class clsMyConnection
    Implements IDisposable
    ''' <summary>
    ''' The three error fields are written by OpenConnection's Finally block and by the error
    ''' handlers. ExecSQL and ExecSQLFull clear them first; other methods leave earlier values in
    ''' place.
    ''' </summary>
    Private msErrorString As String
    Private mlErrorNumber As Integer
    Private msErrorSource As String
    ''' <summary>
    ''' Holds either an empty string or a comma followed by a port, for example ",1500". It is
    ''' appended to the data source and also forms part of the InstanceName key, so it must be set
    ''' before InstanceName is read.
    ''' </summary>
    Private msSQLPort As String

    ''' <summary>
    ''' The mutex is Shared, so one lock covers every instance in the process. A Mutex is owned by a
    ''' thread, so the thread that waits on it must release it, and the same thread may take it
    ''' again without blocking.
    ''' </summary>
    Private Shared SQLMutex As New System.Threading.Mutex()


    ''' <summary>
    ''' Filled once, when the class is first used, with every address of this host, IPv6 ones
    ''' included. SetServer compares them as strings against the server address to detect a local
    ''' server.
    ''' </summary>
    Private Shared _ipAddresses() As System.Net.IPAddress = System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName())

    Private msUserName As String
    Private msPassword As String
    Private msServerIP As String
    Dim usingTrustedConnection As Boolean
    ''' <summary>
    ''' Only one connection object exists per instance, and it is created in the constructor.
    ''' SetServer replaces its connection string before every open attempt, and every open and close
    ''' acts on it.
    ''' </summary>
    Private mcnConnection As System.Data.SqlClient.SqlConnection

    Public Property UseTrustedConnection() As Boolean
        Get
            Return usingTrustedConnection
        End Get
        Set(ByVal value As Boolean)
            usingTrustedConnection = value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return msUserName
        End Get
        Set(ByVal value As String)
            msUserName = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return msPassword
        End Get
        Set(ByVal value As String)
            msPassword = value
        End Set
    End Property

    Public Property ServerIP() As String
        Get
            Return msServerIP
        End Get
        Set(ByVal value As String)
            msServerIP = value
        End Set
    End Property

    Public Property InstanceName() As String
        Get
            Return dalteVia.InstanceHelper.GetInstanceName($"{ServerIP}{msSQLPort}")
        End Get
        Set(value As String)
            dalteVia.InstanceHelper.SetInstanceName($"{ServerIP}{msSQLPort}", value)
        End Set
    End Property

    Friend ReadOnly Property ErrorSource() As String
        Get
            Return msErrorSource
        End Get
    End Property

    Friend ReadOnly Property ErrorNumber() As Integer
        Get
            Return mlErrorNumber
        End Get
    End Property

    Friend ReadOnly Property ErrorDescription() As String
        Get
            Return msErrorString
        End Get
    End Property
    ''' <summary>
    ''' Scans the cache file for a system whose IpAddress text matches serverAddress exactly and
    ''' returns its SQLPort as ",port". It returns "" when the port is "0000" or when nothing
    ''' matches.
    ''' </summary>
    Private Function GetSqlPortIfAny(serverAddress As String) As String

        Dim SqlPort As String = ""
        Dim ControlPointCache As String
        Dim ControllerIpAddressMatch As Boolean = False

        ' The file sits under the user's roaming AppData. If it is missing or unreadable, Load
        ' throws, and that exception leaves through SetServer before SetServer's error handler is
        ' armed.
        ControlPointCache = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile).ToString() + "\AppData\Roaming\Dranetia\ControlPointCache.xml"

        Dim xmlDoc As New System.Xml.XmlDocument
        xmlDoc.Load(ControlPointCache)  'Loads the Control Point Cache xml file
        Dim nodeList As Xml.XmlNodeList
        nodeList = xmlDoc.DocumentElement.ChildNodes

        Dim rootLocalName As String = ""
        Dim systemLocalName As String = ""
        Dim propertyLocalName As String = ""

        For Each node As Xml.XmlNode In nodeList

            ' String.Compare here is case-sensitive, so element names must match this exact
            ' casing.
            If (String.Compare("Systems", node.LocalName.ToString()) = 0) Then

                ' Each child of the Systems element is cast to XmlElement, and its own child
                ' elements are read as properties.
                For Each systemElement As Xml.XmlElement In node
                    For Each propertyElement As Xml.XmlElement In systemElement

                        If (String.Compare("IpAddress", propertyElement.LocalName.ToString()) = 0) Then

                            ' Check whether the property IP Address is equal to machine IP address
                            If (String.Compare(serverAddress, propertyElement.InnerText.ToString()) = 0) Then

                                ControllerIpAddressMatch = True ' IP address matches, let us get the SQL Port

                            End If

                        End If

                        ' The match flag is never reset between systems. The value used is
                        ' therefore the first SQLPort element that comes after the matching
                        ' IpAddress element in document order.
                        If ((ControllerIpAddressMatch) And (String.Compare("SQLPort", propertyElement.LocalName.ToString()) = 0)) Then

                            SqlPort = propertyElement.InnerText.ToString()

                            If (String.Compare("0000", SqlPort) = 0) Then
                                GetSqlPortIfAny = ""
                                GoTo Finish
                            Else
                                msSQLPort = "," + SqlPort
                                GetSqlPortIfAny = msSQLPort
                                GoTo Finish
                            End If
                        End If
                    Next
                Next

            End If

        Next

        GetSqlPortIfAny = ""

Finish:
        Return GetSqlPortIfAny

    End Function

    Private Sub SetServer(astrServerName As String)

        ' This must run before InstanceName is read on the next line, because the InstanceName key
        ' includes msSQLPort.
        msSQLPort = GetSqlPortIfAny(astrServerName)

        Dim sInstanceName As String = Me.InstanceName
        Dim existingServer As String = astrServerName

        If Not String.IsNullOrEmpty(sInstanceName) Then
            astrServerName = astrServerName + "\" + sInstanceName
        End If
        astrServerName = astrServerName + msSQLPort

        ' Only the steps after this line are covered by the handler. Port lookup errors reach the
        ' caller directly.
        On Error GoTo ReportError

        Dim sCnStr As System.Data.SqlClient.SqlConnectionStringBuilder
        Dim blnTry As Short = 0

        sCnStr = New System.Data.SqlClient.SqlConnectionStringBuilder()

        sCnStr.DataSource = astrServerName
        ' The database name is fixed, and the 20-second connect timeout applies to each of
        ' OpenConnection's attempts.
        sCnStr.InitialCatalog = "DigitalSENTRY"
        sCnStr.ConnectTimeout = 20

        ' A SQL login uses the stored user name and password. Trusted mode uses integrated
        ' security and ignores both.
        If (Not Me.UseTrustedConnection) Then
            sCnStr.UserID = msUserName
            sCnStr.Password = msPassword
        Else
            sCnStr.IntegratedSecurity = True
            ' Check for ip address if found then replace that address in the data source with the loopback address.
            For i = 0 To _ipAddresses.Length - 1
                If (_ipAddresses(i).ToString = existingServer) Then
                    sCnStr.DataSource = "127.0.0.1" + astrServerName.Substring(existingServer.Length)
                    Exit For
                End If
            Next
        End If

        ' Assigning the string fails while the connection is open. The handler then closes the
        ' connection and the method ends without raising, leaving the old string in place.
        mcnConnection.ConnectionString = sCnStr.ConnectionString
        Exit Sub
ReportError:


        If (blnTry = 0) Then
            On Error Resume Next
            If (mcnConnection.State = ConnectionState.Open) Then
                mcnConnection.Close()
            End If
            blnTry += 1
        Else
            Err.Raise(Err.Number, Err.Source & " SetServer", Err.Description)
        End If
    End Sub

    ' Validate new server IP address
    Public Function IPAddressIsValid(ByRef strValue As String) As Boolean
        On Error GoTo ExitFunction
        Dim i As Short
        Dim x() As String
        Dim iOut As Boolean
        Dim b As Short
        iOut = True
        'Length
        If Len(strValue) <= 15 Then
            iOut = True
        Else
            iOut = False
        End If

        If iOut And Len(strValue) > 0 Then
            x = Split(strValue, ".")
            If UBound(x) <> 3 Then
                iOut = False
            Else
                For i = 0 To 3
                    If IsNumeric(x(i)) Then
                        ' A numeric part too large for a Short, such as "70000", raises an
                        ' overflow here, and the handler turns that into False.
                        b = x(i)
                    Else
                        iOut = False
                        Exit For
                    End If
                    If b < 0 Or b > 255 Then
                        iOut = False
                        Exit For
                    End If
                Next
            End If
        End If

        If iOut Then
            Return True
        Else
            Return False
        End If


ExitFunction:
        Return False

    End Function


    ' Open Connection
    ' Function for opening an ADO Connection to SQL Server
    Friend Function OpenConnection() As Boolean

        ' Tries to open with the stored instance name. On a SqlException it may switch the
        ' instance and retry once: a stored name is cleared to reach the default instance, and an
        ' empty name is replaced by the fixed fallback name. A successful retry leaves the new
        ' name in the shared store. Exceptions that are not SqlExceptions, such as an XML load
        ' failure, pass through with no retry.
        Dim lastInstanceName = Me.InstanceName
        Dim errDescr = String.Empty
        Dim errNumb = 0
        Dim errSource = String.Empty

        Try
            SetServer(ServerIP)

            Try
                mcnConnection.Open()
                Return True
            Catch ex As SqlClient.SqlException
                Trace.WriteLine(ex.ToString)
                errDescr = ex.Message
                errNumb = ex.Number
                errSource = ex.Source

                ' The exception is re-raised at once only when the instance is already the
                ' fallback name and the message lacks "instance-specific". Any other SqlException
                ' falls through to the retry.
                If Not ex.Message.Contains("instance-specific") AndAlso Me.InstanceName = "DS_MSSQLSERVER" Then
                    Throw
                End If
            End Try

            If Not String.IsNullOrEmpty(lastInstanceName) Then
                InstanceName = String.Empty
            Else
                InstanceName = "DS_MSSQLSERVER"
            End If

            SetServer(ServerIP)

            Try
                mcnConnection.Open()
                Return True
            Catch ex As SqlClient.SqlException
                Trace.WriteLine(ex.ToString)
                ' After a failed retry, the original instance name and connection string are
                ' restored before the exception is rethrown.
                InstanceName = lastInstanceName
                SetServer(ServerIP)

                ' When the second failure is an instance lookup error, the first attempt's details
                ' are kept, since they are usually the more telling ones.
                If Not ex.Message.Contains("instance-specific") Then
                    errDescr = ex.Message
                    errNumb = ex.Number
                    errSource = ex.Source
                End If
                Throw
            End Try
        Finally
            ' The Finally block runs on every exit, success included. It maps 18456, the SQL
            ' Server login-failure number, to 60010, and every other value, including 0 after a
            ' successful open, to 60000.
            If errNumb = 18456 Then
                errNumb = 60010
            Else
                errNumb = 60000
            End If

            msErrorString = errDescr
            msErrorSource = errSource
            mlErrorNumber = errNumb
        End Try
    End Function

    ' Close Connection
    ' Function for closing an ADO Connection to SQL Server
    Friend Function CloseConnection() As Boolean

        ' Closes only an open connection. A failure while closing is reported as False, not
        ' raised.
        On Error GoTo ExitFunction

        If mcnConnection.State = ConnectionState.Open Then
            mcnConnection.Close()
        End If

        Return True

ExitFunction:
        Return False

    End Function

    ' Get Recordset
    ' Function for getting a specified recordset
    Public Function GetRecordset(ByRef acmdCommand As Command, ByRef UseExistingConnection As Boolean) As ADODB.Recordset

        Dim retVal As ADODB.Recordset
        Dim mblnInternalOpen As Boolean
        Dim mcmdSqlCommand As System.Data.SqlClient.SqlCommand
        Dim mrcsRecordset As ADODB.Recordset = Nothing
        Dim blnMutexTaken As Boolean

        On Error GoTo ExitFunctionError
        ' The ADODB command is translated first, so an unsupported command type throws before any
        ' connection is opened.
        mcmdSqlCommand = BuildSqlCommand(acmdCommand)

        Const PROCNAME As String = "GetRecordset"

        ' With UseExistingConnection True, the caller must already have opened the connection.
        ' OpenConnection throws rather than returning False when it fails, so such failures reach
        ' the handler.
        If Not UseExistingConnection Then mblnInternalOpen = OpenConnection() Else mblnInternalOpen = True

        If mblnInternalOpen Then

            mcmdSqlCommand.Connection = mcnConnection
            ' A 120-second timeout replaces any timeout copied from the ADODB command.
            mcmdSqlCommand.CommandTimeout = 120
            SQLMutex.WaitOne()
            blnMutexTaken = True
            retVal = GetRecordset(mcmdSqlCommand)
            SQLMutex.ReleaseMutex()
            blnMutexTaken = False

            mrcsRecordset = retVal

            If Not UseExistingConnection Then mblnInternalOpen = CloseConnection()

        End If

ExitFunction:

        If retVal IsNot Nothing Then
            retVal = Nothing
        End If
        Return mrcsRecordset

ExitFunctionError:
        ' The handler closes the connection even when the caller supplied it, and releases the
        ' mutex only when it was taken. The error is kept first, since CloseConnection clears it.
        ' Every mapped case then re-raises with a 600xx number.
        Dim lErrNumber As Integer = Err.Number
        Dim sErrSource As String = Err.Source
        Dim sErrDescription As String = Err.Description
        mblnInternalOpen = CloseConnection()
        If blnMutexTaken Then SQLMutex.ReleaseMutex()
        Err.Number = lErrNumber
        Err.Source = sErrSource
        Err.Description = sErrDescription


        ' Known HRESULT-style numbers are re-raised as fixed 600xx numbers that keep the original
        ' source and description. Any other number is re-raised with this procedure's name as the
        ' source.
        Select Case Err.Number
            Case -2147467259
                Call Err.Raise(60000, Err.Source, Err.Description)
            Case -2147217843
                Call Err.Raise(60010, Err.Source, Err.Description)
            Case -2147217900
                Call Err.Raise(60100, Err.Source, Err.Description)
            Case -2147203052
                Call Err.Raise(60011, Err.Source, Err.Description)
            Case -2147217911
                Call Err.Raise(60040, Err.Source, Err.Description)
            Case -2147221504
                Call Err.Raise(60060, Err.Source, Err.Description)
            Case -2147220588
                Call Err.Raise(60071, Err.Source, Err.Description)
            Case Else
                Call Err.Raise(Err.Number, PROCNAME, Err.Description)


        End Select

        Resume ExitFunction

    End Function

    ' Exec SQL String
    ' Function for executing an SQL String
    Friend Function ExecSQLFull(ByRef sSQL As String, Optional ByRef WaitFor As Boolean = False) As Boolean

        ' Opens the connection, runs the text through ExecSQL, then closes. Because the error
        ' fields are cleared first, they describe only this call.
        On Error GoTo ExitFunctionError
        msErrorSource = ""
        msErrorString = ""
        mlErrorNumber = 0

        Const PROCNAME As String = "ExecSQLFull"
        Dim blnReturn As Boolean

        blnReturn = OpenConnection()

        If blnReturn = True Then
            blnReturn = ExecSQL(sSQL, WaitFor)
            CloseConnection()
        End If

ExitFunction:

        Return blnReturn

ExitFunctionError:
        msErrorString = Err.Description
        msErrorSource = Err.Source
        Select Case Err.Number
            Case -2147467259
                Call Err.Raise(60000, Err.Source, Err.Description)
            Case -2147217843
                Call Err.Raise(60010, Err.Source, Err.Description)
            Case -2147217900
                Call Err.Raise(60100, Err.Source, Err.Description)
            Case -2147203052
                Call Err.Raise(60011, Err.Source, Err.Description)
            Case -2147217911
                Call Err.Raise(60040, Err.Source, Err.Description)
            Case -2147221504
                Call Err.Raise(60060, Err.Source, Err.Description)
            Case -2147220588
                Call Err.Raise(60071, Err.Source, Err.Description)
            Case Else
                ' This test holds for every Integer, since any value not above -2147221504 is
                ' below -2147155968. An unmapped error is stored offset by vbObjectError, so
                ' vbObjectError + 513 is stored as 513. The method then closes the connection and
                ' returns False instead of raising.
                If Err.Number > -2147221504 Or Err.Number < -2147155968 Then
                    mlErrorNumber = Err.Number - vbObjectError
                Else
                    mlErrorNumber = Err.Number

                    Call Err.Raise(Err.Number, PROCNAME, Err.Description)
                End If
        End Select

        blnReturn = CloseConnection()
        blnReturn = False
        GoTo ExitFunction

    End Function

    ''' <summary>
    ''' Runs a text statement on mcnConnection, which must already be open. The shared mutex is held
    ''' for the execution. True means the statement completed.
    ''' </summary>
    Friend Function ExecSQL(ByRef sSQL As String, Optional ByVal WaitFor As Boolean = False) As Boolean

        On Error GoTo ExitFunctionError
        msErrorSource = ""
        msErrorString = ""
        mlErrorNumber = 0

        Const PROCNAME As String = "ExecSQL"
        Dim cmdSQLCommand As System.Data.SqlClient.SqlCommand

        SQLMutex.WaitOne()

        cmdSQLCommand = New System.Data.SqlClient.SqlCommand(sSQL, mcnConnection)
        cmdSQLCommand.CommandType = System.Data.CommandType.Text
        If WaitFor Then
            ' A CommandTimeout of 0 lets the statement run without a time limit. Otherwise the
            ' SqlCommand default timeout applies.
            cmdSQLCommand.CommandTimeout = 0
        End If
        cmdSQLCommand.ExecuteNonQuery()

        SQLMutex.ReleaseMutex()
        ExecSQL = True
ExitFunction:
        Exit Function
ExitFunctionError:
        SQLMutex.ReleaseMutex()
        msErrorString = Err.Description
        msErrorSource = Err.Source
        ExecSQL = False
        Select Case Err.Number
            Case -2147467259
                Call Err.Raise(60000, Err.Source, Err.Description)
            Case -2147217843
                Call Err.Raise(60010, Err.Source, Err.Description)
            Case -2147217900
                Call Err.Raise(60100, Err.Source, Err.Description)
            Case -2147203052
                Call Err.Raise(60011, Err.Source, Err.Description)
            Case -2147217911
                Call Err.Raise(60040, Err.Source, Err.Description)
            Case -2147221504
                Call Err.Raise(60060, Err.Source, Err.Description)
            Case -2147220588
                Call Err.Raise(60071, Err.Source, Err.Description)
            Case Else
                ' As in ExecSQLFull, this test holds for every number. Unmapped errors are stored
                ' offset by vbObjectError, and the method returns False.
                If Err.Number > -2147221504 Or Err.Number < -2147155968 Then
                    mlErrorNumber = Err.Number - vbObjectError
                Else
                    mlErrorNumber = Err.Number

                    Call Err.Raise(Err.Number, PROCNAME, Err.Description)
                End If
        End Select
    End Function

    ''' <summary>
    ''' Runs a text query and returns a DataSet with one table for each result set the query
    ''' produces.
    ''' </summary>
    Public Function GetDataSetFromSQL(astrSQL As String, Optional ByRef UseExistingConnection As Boolean = False) As DataSet

        ' The mutex is held across the open and the fill, and released even when either throws.
        ' GetDataSet is passed True so that it leaves the connection open, and this method then
        ' closes it itself when it opened it.
        SQLMutex.WaitOne()

        Dim retVal As DataSet
        Try
            If Not UseExistingConnection Then
                ' OpenConnection's result is not tested, because a failed open throws and the
                ' Finally block still releases the mutex.
                OpenConnection()
            End If

            Dim cmd As New System.Data.SqlClient.SqlCommand(astrSQL, mcnConnection)
            cmd.CommandType = CommandType.Text

            retVal = GetDataSet(cmd, True)
        Finally
            SQLMutex.ReleaseMutex()
        End Try
        If Not UseExistingConnection Then
            Me.CloseConnection()
        End If
        GetDataSetFromSQL = retVal
    End Function
    Friend Function GetRecordsetFromSQL(ByRef astrSQL As String, Optional ByRef UseExistingConnection As Boolean = False) As ADODB.Recordset
        On Error GoTo ExitFunctionError
        Const PROCNAME As String = "GetRecordsetFromSQL"
        ' The mutex is taken before the open and held through the fill and the conversion, so no
        ' other command in the process can run until the Recordset is built.
        SQLMutex.WaitOne()

        If Not UseExistingConnection Then
            OpenConnection()
        End If

        Dim cmd As New System.Data.SqlClient.SqlCommand(astrSQL, mcnConnection)
        cmd.CommandType = CommandType.Text

        ' The shared overload fills a DataTable and converts it into a client-side Recordset that
        ' has no tie to the connection.
        Dim ret = GetRecordset(cmd)
        SQLMutex.ReleaseMutex()

        GetRecordsetFromSQL = ret
        If Not UseExistingConnection Then
            Me.CloseConnection()
        End If

ExitFunction:
        If ret IsNot Nothing Then
            ret = Nothing
        End If

        Exit Function
ExitFunctionError:
        ' Resume re-runs the statement that failed for as long as the description is exactly
        ' "Timeout expired". Every other error releases the mutex and is re-raised, either mapped
        ' or under this procedure's name.
        If Err.Description = "Timeout expired" Then
            Resume
        End If
        SQLMutex.ReleaseMutex()
        msErrorString = Err.Description
        msErrorSource = Err.Source
        Select Case Err.Number
            Case -2147467259
                Call Err.Raise(60000, Err.Source, Err.Description)
            Case -2147217843
                Call Err.Raise(60010, Err.Source, Err.Description)
            Case -2147217900
                Call Err.Raise(60100, Err.Source, Err.Description)
            Case -2147203052
                Call Err.Raise(60011, Err.Source, Err.Description)
            Case -2147217911
                Call Err.Raise(60040, Err.Source, Err.Description)
            Case -2147221504
                Call Err.Raise(60060, Err.Source, Err.Description)
            Case -2147220588
                Call Err.Raise(60071, Err.Source, Err.Description)
            Case Else
                mlErrorNumber = Err.Number
                Call Err.Raise(Err.Number, PROCNAME, Err.Description)
        End Select
        Resume ExitFunction

    End Function

    ''' <summary>
    ''' Creates an ADODB parameter from the given pieces and appends it to the command, for later
    ''' translation by BuildSqlCommand.
    ''' </summary>
    Public Sub AddParamToCommand(ByRef acmdCommand As ADODB.Command, Optional ByRef astrName As String = "", Optional ByRef aType As ADODB.DataTypeEnum = ADODB.DataTypeEnum.adEmpty, Optional ByRef aDirection As ADODB.ParameterDirectionEnum = ADODB.ParameterDirectionEnum.adParamInput, Optional ByRef aSize As Integer = 0, Optional ByRef aValue As Object = Nothing)

        On Error GoTo ExitFunctionError

        Dim objParam As Parameter
        objParam = acmdCommand.CreateParameter(astrName, aType, aDirection, aSize, aValue)
        acmdCommand.Parameters.Append(objParam)

ExitFunction:
        objParam = Nothing

        Exit Sub
ExitFunctionError:
        msErrorString = Err.Description
        msErrorSource = Err.Source
        Select Case Err.Number
            ' The comma makes this an Or test, and every number satisfies it. Each error is
            ' re-raised offset by vbObjectError, for example vbObjectError + 5 as 5, with
            ' "BuildCommand:" put before the source.
            Case Is > -2147221504, Is < -2147155968
                mlErrorNumber = Err.Number - vbObjectError
            Case Else
                mlErrorNumber = Err.Number
        End Select
        Err.Raise(mlErrorNumber, "BuildCommand:" & msErrorSource, msErrorString)
        Resume ExitFunction

    End Sub

    ''' <summary>
    ''' Runs the command on whatever connection it already carries and does not open or close it.
    ''' The mutex is released even when the execution throws.
    ''' </summary>
    Public Sub ExecCommandNoReturnVal(ByVal acmdCommand As Data.SqlClient.SqlCommand)
        Try
            SQLMutex.WaitOne()
            acmdCommand.ExecuteNonQuery()

        Finally
            SQLMutex.ReleaseMutex()
        End Try

    End Sub


    Public Sub ExecCommandNoReturnVal(ByRef acmdCommand As ADODB.Command, ByRef UseExistingConnection As Boolean)

        On Error GoTo ExitFunctionError

        Dim mblnInternalOpen As Boolean
        Dim mcmdSqlCommand As System.Data.SqlClient.SqlCommand
        Dim blnMutexTaken As Boolean
        mcmdSqlCommand = BuildSqlCommand(acmdCommand)


        Const PROCNAME As String = "ExecCommand"

        ' Here the method opens the connection itself, holds the mutex only around the execution,
        ' and then closes. With an existing connection, the command runs directly on the
        ' connection the caller opened and leaves it open.
        If Not UseExistingConnection Then
            If OpenConnection() Then
                SQLMutex.WaitOne()
                blnMutexTaken = True
                mcmdSqlCommand.ExecuteNonQuery()
                SQLMutex.ReleaseMutex()
                blnMutexTaken = False
                ' A failure while closing after a successful command is ignored, so it does not
                ' reach the error handler.
                On Error Resume Next
                mblnInternalOpen = CloseConnection()

            End If
        Else
            mcmdSqlCommand.ExecuteNonQuery()
        End If

ExitFunction:


        Exit Sub
ExitFunctionError:
        ' Resume re-runs the failing statement while the description is exactly "Timeout expired".
        ' Any other error releases the mutex, if it was taken, and is re-raised with a mapped
        ' number.
        If Err.Description = "Timeout expired" Then
            Resume
        End If
        If blnMutexTaken Then SQLMutex.ReleaseMutex()
        msErrorString = Err.Description
        msErrorSource = Err.Source
        Select Case Err.Number
            Case -2147467259
                Call Err.Raise(60000, Err.Source, Err.Description)
            Case -2147217843
                Call Err.Raise(60010, Err.Source, Err.Description)
            Case -2147217900
                Call Err.Raise(60100, Err.Source, Err.Description)
            Case -2147203052
                Call Err.Raise(60011, Err.Source, Err.Description)
            Case -2147217911
                Call Err.Raise(60040, Err.Source, Err.Description)
            Case -2147221504
                Call Err.Raise(60060, Err.Source, Err.Description)
            Case -2147220588
                Call Err.Raise(60071, Err.Source, Err.Description)
            Case Else
                mlErrorNumber = Err.Number
                Call Err.Raise(mlErrorNumber, PROCNAME, Err.Description)
        End Select

        If Not UseExistingConnection Then
            mblnInternalOpen = CloseConnection()
        End If
        Resume ExitFunction
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the query returns no rows. The
    ''' command must carry an open connection.
    ''' </summary>
    Public Function ExecCommand(ByRef acmdCommand As Data.SqlClient.SqlCommand) As Object
        Try
            SQLMutex.WaitOne()
            Return acmdCommand.ExecuteScalar

        Finally
            SQLMutex.ReleaseMutex()
        End Try
    End Function

    ''' <summary>
    ''' Translates the ADODB command and returns its scalar result. Without an existing connection,
    ''' it opens the connection, executes and closes. With one, it runs the command on that
    ''' connection under the mutex.
    ''' </summary>
    Public Function ExecCommand(ByRef acmdCommand As ADODB.Command, ByRef UseExistingConnection As Boolean) As Object

        On Error GoTo ExitFunctionError

        Dim mblnInternalOpen As Boolean
        Dim mcmdSqlCommand As System.Data.SqlClient.SqlCommand
        Dim ret As Object = Nothing
        mcmdSqlCommand = BuildSqlCommand(acmdCommand)

        Const PROCNAME As String = "ExecCommand"

        If Not UseExistingConnection Then
            If OpenConnection() Then
                ret = mcmdSqlCommand.ExecuteScalar

                mblnInternalOpen = CloseConnection()
            End If
        Else
            SQLMutex.WaitOne()
            ret = mcmdSqlCommand.ExecuteScalar
            SQLMutex.ReleaseMutex()
        End If

ExitFunction:
        Return ret
ExitFunctionError:
        If Err.Description = "Timeout expired" Then
            Resume
        End If
        ' The cleanup matches the branch that was running. An internally opened connection is
        ' closed, while the existing-connection path releases the mutex it took.
        If Not UseExistingConnection Then
            mblnInternalOpen = CloseConnection()
        Else
            SQLMutex.ReleaseMutex()
        End If

        msErrorString = Err.Description
        msErrorSource = Err.Source
        Select Case Err.Number
            Case -2147467259
                Call Err.Raise(60000, Err.Source, Err.Description)
            Case -2147217843
                Call Err.Raise(60010, Err.Source, Err.Description)
            Case -2147217900
                Call Err.Raise(60100, Err.Source, Err.Description)
            Case -2147203052
                Call Err.Raise(60011, Err.Source, Err.Description)
            Case -2147217911
                Call Err.Raise(60040, Err.Source, Err.Description)
            Case -2147221504
                Call Err.Raise(60060, Err.Source, Err.Description)
            Case -2147220588
                Call Err.Raise(60071, Err.Source, Err.Description)
            Case Else
                ' With And, only numbers strictly between vbObjectError and vbObjectError + 65536
                ' are stored offset and not raised, and the method then returns its current
                ' result. All other unmapped numbers are raised under this procedure's name.
                If Err.Number > -2147221504 And Err.Number < -2147155968 Then
                    mlErrorNumber = Err.Number - vbObjectError
                Else
                    mlErrorNumber = Err.Number

                    Call Err.Raise(Err.Number, PROCNAME, Err.Description)
                End If
        End Select
        Resume ExitFunction
    End Function

    ' Connection: Validation
    ' Function returning whether the connection object can look for a server
    Public Function ConnectionInfoValid() As Boolean

        ' If the server name and user name are set
        If msServerIP <> "" And msUserName <> "" Then
            ' Both the server and the user name must be set, even in trusted mode. A True result
            ' also rebuilds the connection string through SetServer, which reads the port cache
            ' file.
            ConnectionInfoValid = True

            Call SetServer(ServerIP)
        Else
            ConnectionInfoValid = False
        End If

    End Function

    ''' <summary>
    ''' The check of the user-log routines (FLLogAddDeleteUser, FLLogFixNeeded, ReportUserSet), which
    ''' always log in with the login, password and server handed to them: as ConnectionInfoValid,
    ''' and the password must be set too unless the connection is trusted.
    ''' </summary>
    Public Function ConnectionInfoValidFLLog() As Boolean

        ' An empty password passes only in trusted mode. Otherwise the result is
        ' ConnectionInfoValid's, including its rebuild of the connection string.
        If msPassword <> "" Or UseTrustedConnection Then
            ConnectionInfoValidFLLog = ConnectionInfoValid()
        Else
            ConnectionInfoValidFLLog = False
        End If

    End Function

    ''' <summary>
    ''' Starts the credentials as empty strings, so the "" tests in ConnectionInfoValid work before
    ''' anything is set, and creates the single connection object.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        msUserName = ""
        msPassword = ""
        msServerIP = ""

        mcnConnection = New System.Data.SqlClient.SqlConnection

    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    Public Sub New(ByVal value As Boolean)
        Class_Initialize_Renamed()
        ' True selects integrated security for every later SetServer call.
        UseTrustedConnection = value
    End Sub

    Private Sub Class_Terminate_Renamed()
        ' Ensure the connection is closed
        On Error Resume Next
        CloseConnection()
    End Sub

    ' Function returning a .NET SqlCommand object
    Public Function CreateSqlCommand() As System.Data.SqlClient.SqlCommand

        ' If the connection is not currently opened
        ' Open it.
        ' Opening the connection should allow
        ' certain warnings or starting information that may be important
        If mcnConnection.State <> ConnectionState.Open Then OpenConnection()
        ' The command is bound to this instance's connection. Running it is left to the caller,
        ' and no mutex is taken here.
        Return mcnConnection.CreateCommand()
    End Function
    ' Build an equivalent SqlCommand from a passed ADODB.Command
    Public Function BuildSqlCommand(aCmd As ADODB.Command) As System.Data.SqlClient.SqlCommand
        ' The new command is bound to mcnConnection and keeps the ADODB text and timeout. For
        ' stored procedures the text is then rewritten into a bare procedure name.
        Dim cmd As New System.Data.SqlClient.SqlCommand(aCmd.CommandText, mcnConnection)
        cmd.CommandTimeout = aCmd.CommandTimeout
        ' Stop pauses here whenever a debugger is attached and does nothing otherwise.
        If System.Diagnostics.Debugger.IsAttached Then Stop

        If aCmd.CommandType = CommandTypeEnum.adCmdStoredProc Then
            ' To handle VB6 code, a stored procedure will have its own code transform applied to the command
            ' text, so that EXEC and parameters will be converted.

            ' Sample of the string being converted
            ' { call utils_GetBuildVersion2 }

            ' Sample of the string being converted, but only for the sproc that the Array Manager does GetDataSet on
            ' { ? = call monitor_getmonarrays_aux }


            Dim sproc As String

            sproc = aCmd.CommandText

            ' Worked example: "{ call proc_x(?, ?) }" loses its prefix, then " }", then everything
            ' from the last "(", which leaves "proc_x". "{ ? = call name }" becomes "name".
            ' Replace removes every occurrence of these pieces, not just the leading or trailing
            ' one.
            If sproc.StartsWith("{ ? = call ") Then
                sproc = sproc.Replace("{ ? = call ", "")
            End If

            If sproc.StartsWith("{ call ") Then
                sproc = sproc.Replace("{ call ", "")
            End If

            If sproc.EndsWith(" }") Then
                sproc = sproc.Replace(" }", "")
            End If

            If sproc.EndsWith(")") Then
                Dim iLast As Integer = sproc.LastIndexOf("(")
                If iLast >= 0 Then
                    sproc = sproc.Substring(0, iLast)
                End If
            End If

            cmd.CommandText = sproc
        End If

        ' Each ADODB parameter is re-created with its name, size and value. Its type goes through
        ' the DataTypeEnum-to-SqlDbType overload. A direction not matched below keeps the
        ' SqlParameter default, Input.
        For Each p As ADODB.Parameter In aCmd.Parameters
            Dim asqlp As System.Data.SqlClient.SqlParameter
            asqlp = cmd.Parameters.Add(p.Name, TranslateType(p.Type), p.Size)
            asqlp.Value = p.Value

            Select Case p.Direction
                Case ParameterDirectionEnum.adParamInput
                    asqlp.Direction = Data.ParameterDirection.Input
                Case ParameterDirectionEnum.adParamInputOutput
                    asqlp.Direction = Data.ParameterDirection.InputOutput
                Case ParameterDirectionEnum.adParamOutput
                    asqlp.Direction = Data.ParameterDirection.Output
                Case ParameterDirectionEnum.adParamReturnValue
                    asqlp.Direction = Data.ParameterDirection.ReturnValue

            End Select

        Next

        ' Unknown and unspecified ADODB types become Text. Any type not listed here, such as a
        ' table or file command, throws NotSupportedException after the parameters have been
        ' copied.
        Select Case aCmd.CommandType
            Case CommandTypeEnum.adCmdStoredProc
                cmd.CommandType = Data.CommandType.StoredProcedure
            Case CommandTypeEnum.adCmdTableDirect
                cmd.CommandType = Data.CommandType.TableDirect


            Case CommandTypeEnum.adCmdText, CommandTypeEnum.adCmdUnknown, CommandTypeEnum.adCmdUnspecified
                cmd.CommandType = Data.CommandType.Text
            Case Else
                Throw New NotSupportedException("Unsupported ADODB command type.")
        End Select
        BuildSqlCommand = cmd

    End Function

    ''' <summary>
    ''' The adapter opens a closed connection for the fill and closes it again. The Finally block
    ''' closes the connection too unless UseExisting is True, which is how GetDataSetFromSQL keeps
    ''' control of the close.
    ''' </summary>
    Public Function GetDataSet(cmd As Data.SqlClient.SqlCommand, Optional UseExisting As Boolean = False) As DataSet
        Try
            Using dsa As New Data.SqlClient.SqlDataAdapter(cmd)

                Dim ds As New DataSet
                dsa.Fill(ds)
                Return ds
            End Using
        Finally
            If Not UseExisting Then
                Me.CloseConnection()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Shared and free of the mutex, so callers that need serialization take the mutex themselves,
    ''' as GetRecordset and GetRecordsetFromSQL do.
    ''' </summary>
    Public Shared Function GetRecordset(cmd As Data.SqlClient.SqlCommand) As ADODB.Recordset

        Using dsa As New Data.SqlClient.SqlDataAdapter(cmd)

            Dim dt As New DataTable
            dsa.Fill(dt)
            Try
                Return ConvertToRecordset(dt)


            Catch ex As Exception
                ex.ToString()
                Throw
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Builds a disconnected client-side Recordset: one field per column, typed by the .NET-type
    ''' overload of TranslateType, then one record per row. It is returned positioned on the first
    ''' record when there is one.
    ''' </summary>
    Public Shared Function ConvertToRecordset(inTable As System.Data.DataTable) As ADODB.Recordset
        If System.Diagnostics.Debugger.IsAttached Then Stop
        Dim result As New ADODB.Recordset
        result.CursorLocation = CursorLocationEnum.adUseClient

        Dim resultFields As ADODB.Fields = result.Fields
        Dim inColumns As System.Data.DataColumnCollection = inTable.Columns

        For Each inColumn As System.Data.DataColumn In inColumns
            ' MaxLength is -1 for columns with no length limit. The field is marked nullable when
            ' the column allows DBNull.
            resultFields.Append(inColumn.ColumnName, TranslateType(inColumn.DataType), inColumn.MaxLength, If(inColumn.AllowDBNull, FieldAttributeEnum.adFldIsNullable, FieldAttributeEnum.adFldUnspecified))

        Next
        ' Opening with no source and no connection creates an empty static Recordset from the
        ' appended fields, ready for AddNew.
        result.Open(CursorType:=CursorTypeEnum.adOpenStatic, LockType:=LockTypeEnum.adLockOptimistic, Options:=0)

        For Each inRow As System.Data.DataRow In inTable.Rows
            result.AddNew()

            For columnIndex As Integer = 0 To inColumns.Count - 1
                Select Case resultFields(columnIndex).Type
                    ' String fields receive the value's text form. A DBNull value is never
                    ' assigned, so the field of the new record keeps its default empty value.
                    Case DataTypeEnum.adVarChar, DataTypeEnum.adBSTR, DataTypeEnum.adLongVarChar
                        ' This conversion is required to prevent Null Reference Exception Errors
                        If (Not inRow(columnIndex) Is Nothing) AndAlso Not inRow(columnIndex) Is DBNull.Value Then
                            resultFields(columnIndex).Value = inRow(columnIndex).ToString()
                        End If
                    Case DataTypeEnum.adVarWChar, DataTypeEnum.adLongVarWChar
                        ' This conversion is required to prevent Null Reference Exception Errors
                        If (Not inRow(columnIndex) Is Nothing) AndAlso Not inRow(columnIndex) Is DBNull.Value Then
                            resultFields(columnIndex).Value = inRow(columnIndex).ToString()
                        End If
                    Case Else
                        resultFields(columnIndex).Value = inRow(columnIndex)

                End Select
            Next
        Next


        ' Commits the batch of added records into the client-side Recordset. With no connection
        ' involved, nothing is written to the server.
        result.UpdateBatch()

        If result.RecordCount > 0 Then
            result.MoveFirst()
        End If

        Return result


    End Function

    ''' <summary>
    ''' Used when parameters are copied. Unsigned ADODB types map to the signed SqlDbType of the
    ''' same width, for example adUnsignedInt to Int.
    ''' </summary>
    Private Shared Function TranslateType(columnType As DataTypeEnum) As SqlDbType
        Select Case columnType
            Case DataTypeEnum.adBigInt, DataTypeEnum.adUnsignedBigInt : Return SqlDbType.BigInt
            Case DataTypeEnum.adBinary : Return SqlDbType.Binary
            Case DataTypeEnum.adBoolean : Return SqlDbType.Bit

            Case DataTypeEnum.adBSTR : Return SqlDbType.NVarChar
            Case DataTypeEnum.adChar : Return SqlDbType.Char

            Case DataTypeEnum.adCurrency : Return SqlDbType.Money

            Case DataTypeEnum.adDate : Return SqlDbType.DateTime

            Case DataTypeEnum.adDBDate, DataTypeEnum.adFileTime : Return SqlDbType.DateTime
            Case DataTypeEnum.adDBTime : Return SqlDbType.Time
            Case DataTypeEnum.adDBTimeStamp : Return SqlDbType.DateTime
            Case DataTypeEnum.adDecimal : Return SqlDbType.Decimal

            Case DataTypeEnum.adDouble : Return SqlDbType.Float
            Case DataTypeEnum.adGuid : Return SqlDbType.UniqueIdentifier
            Case DataTypeEnum.adInteger, DataTypeEnum.adUnsignedInt : Return SqlDbType.Int

            Case DataTypeEnum.adVarBinary, DataTypeEnum.adLongVarBinary : Return SqlDbType.VarBinary
            Case DataTypeEnum.adLongVarChar : Return SqlDbType.Text
            Case DataTypeEnum.adVarChar : Return SqlDbType.VarChar
            Case DataTypeEnum.adLongVarWChar : Return SqlDbType.NText
            Case DataTypeEnum.adVarWChar : Return SqlDbType.NVarChar
            Case DataTypeEnum.adNumeric, DataTypeEnum.adVarNumeric
                Return SqlDbType.Decimal

            Case DataTypeEnum.adSingle
                Return SqlDbType.Float
            Case DataTypeEnum.adSmallInt, DataTypeEnum.adUnsignedSmallInt
                Return SqlDbType.SmallInt
            Case DataTypeEnum.adUnsignedTinyInt, DataTypeEnum.adTinyInt
                Return SqlDbType.TinyInt
            Case DataTypeEnum.adEmpty, DataTypeEnum.adVariant
                Return SqlDbType.Variant
            ' Any ADODB type not listed is sent as NVarChar.
            Case Else
                ' Most conversion errors are plausibly arising using this fall-through case
                Return SqlDbType.NVarChar
        End Select
    End Function
    ''' <summary>
    ''' Not an exact inverse of the overload above. NVarChar maps back to adBSTR, Float to adSingle,
    ''' Real to adDouble, DateTime and DateTime2 both to adDBDate, and anything unlisted to
    ''' adVariant.
    ''' </summary>
    Private Shared Function TranslateType(columnType As SqlDbType) As DataTypeEnum
        Select Case columnType

            Case SqlDbType.BigInt
                Return DataTypeEnum.adBigInt
            Case SqlDbType.Binary
                Return DataTypeEnum.adBinary
            Case SqlDbType.Bit
                Return DataTypeEnum.adBoolean
            Case SqlDbType.NVarChar
                Return DataTypeEnum.adBSTR
            Case SqlDbType.Char
                Return DataTypeEnum.adChar
            Case SqlDbType.Money
                Return DataTypeEnum.adCurrency

            Case SqlDbType.Date
                Return DataTypeEnum.adDate
            Case SqlDbType.DateTime, SqlDbType.DateTime2
                Return DataTypeEnum.adDBDate
            Case SqlDbType.Time
                Return DataTypeEnum.adDBTime
            Case SqlDbType.Timestamp
                Return DataTypeEnum.adDBTimeStamp
            Case SqlDbType.Decimal
                Return DataTypeEnum.adDecimal

            Case SqlDbType.Real
                Return DataTypeEnum.adDouble
            Case SqlDbType.UniqueIdentifier
                Return DataTypeEnum.adGUID
            Case SqlDbType.Int
                Return DataTypeEnum.adInteger

            Case SqlDbType.VarBinary
                Return DataTypeEnum.adLongVarBinary
            Case SqlDbType.Text
                Return DataTypeEnum.adLongVarChar
            Case SqlDbType.VarChar
                Return DataTypeEnum.adVarChar
            Case SqlDbType.NText
                Return DataTypeEnum.adLongVarWChar

            Case SqlDbType.Float
                Return DataTypeEnum.adSingle
            Case SqlDbType.SmallInt
                Return DataTypeEnum.adSmallInt

            Case SqlDbType.TinyInt
                Return DataTypeEnum.adTinyInt

            Case SqlDbType.Variant
                Return DataTypeEnum.adVariant

            Case Else
                Return DataTypeEnum.adVariant

        End Select
    End Function

    Private Shared Function TranslateType(columnType As Type) As DataTypeEnum
        ' The .NET type is based on .NET to ensure exact type match
        ' This is required for the schema copy check
        Select Case columnType.UnderlyingSystemType.ToString

            Case "System.Boolean" : Return DataTypeEnum.adBoolean
            Case "System.Byte" : Return DataTypeEnum.adUnsignedTinyInt
            Case "System.Char" : Return DataTypeEnum.adChar
            Case "System.DateTime" : Return DataTypeEnum.adDate
            Case "System.Decimal" : Return DataTypeEnum.adCurrency
            Case "System.Double" : Return DataTypeEnum.adDouble
            Case "System.Int16" : Return DataTypeEnum.adSmallInt
            Case "System.Int32" : Return DataTypeEnum.adInteger
            Case "System.Int64" : Return DataTypeEnum.adBigInt
            Case "System.SByte" : Return DataTypeEnum.adTinyInt
            Case "System.Single" : Return DataTypeEnum.adSingle
            Case "System.UInt16" : Return DataTypeEnum.adUnsignedSmallInt
            Case "System.UInt32" : Return DataTypeEnum.adUnsignedInt
            Case "System.UInt64" : Return DataTypeEnum.adUnsignedBigInt
            Case Else : Return DataTypeEnum.adVarWChar

        End Select
    End Function

    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the managed path closes the connection. Closing reports failure as False rather
        ' than throwing, so Dispose does not raise from a failed close.
        If disposing Then
            CloseConnection()
        End If
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose(True) closes the connection, and SuppressFinalize tells the runtime no finalizer
        ' call is needed afterwards.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
