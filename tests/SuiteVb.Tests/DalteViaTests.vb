Imports dalteVia

Public Class DalteViaTests

    Private Shared Function TwoSystems() As dsUserRights
        Dim rights As New dsUserRights
        rights.Add(1, "admin", "secret", "10.0.0.1")
        rights.Add(2, "viewer", "secret", "10.0.0.2")
        Return rights
    End Function

    <Fact>
    Public Sub UserRights_KeepsOneEntryPerSystem()
        Dim rights As dsUserRights = TwoSystems()
        Assert.Equal(2, rights.Count)
        Assert.Equal("10.0.0.2", rights.ConnectionInfo(2).ServerIP)
        Assert.True(rights.Item("1").ChangePassword)
        Assert.False(rights.Item(1).LiveVideo)
        Assert.Throws(Of ArgumentException)(Sub() rights.Add(1, "again", "", "10.0.0.3"))

        Dim count As Integer = 0
        For Each right As dsUserRight In rights
            count += 1
        Next
        Assert.Equal(2, count)

        rights.Remove(1)
        Assert.Equal(1, rights.Count)
        rights.Remove(7)
        Assert.Equal(1, rights.Count)
        ' A system id is a key, not a position: system 2 is now the only entry.
        rights.Remove(2)
        Assert.Equal(0, rights.Count)
    End Sub

    <Fact>
    Public Sub UserRightsSummary_OrsTheRightsOfAllSystems()
        Dim rights As dsUserRights = TwoSystems()
        rights.Item("1").LiveVideo = True
        rights.Item("2").UserAdmin = True
        rights.Item("2").TapeRequest = True

        Dim summary As dsUserRight = rights.UserRightsSummary()
        Assert.True(summary.LiveVideo)
        Assert.True(summary.UserAdmin)
        Assert.True(summary.TapeRequest)
        Assert.False(summary.PrintUser)

        rights.SetToFalse(2)
        Assert.False(rights.Item("2").UserAdmin)
        Assert.True(rights.Item("2").TapeRequest)
        rights.SetToFalse(9)
        Assert.Equal(rights.Item("1").AllRolesTextAsString, rights.AllRightsTextAsString())
    End Sub

    <Fact>
    Public Sub RoleString_TurnsRightsIntoRolesAndBack()
        Dim right As New dsUserRight
        right.LiveVideo = True
        right.UserAdmin = True
        Assert.Equal("Live Video;Admin User", right.RoleString)

        right.RoleString = " print user;Reports in Client;Night Shift"
        Assert.True(right.PrintUser)
        Assert.True(right.ReportsInClient)
        Assert.False(right.LiveVideo)
        Assert.Equal("Print User;Reports in Client", right.RoleString)
        Assert.Equal("Unknown roles: Night Shift", right.RoleMsgString)
        Assert.Equal(33, Split(right.AllRolesTextAsString, ";").Length)

        ' With no server and login the roles are neither read nor saved.
        right.UserName = "bob"
        Assert.False(right.GetMyRoles())
        Assert.False(right.SaveRoles())
        Assert.Equal("Connection information is not valid for bob", right.RoleMsgString)
        Assert.Equal("", New dsUserRights().DefineSecurity(1, "bob", "Live Video"))
    End Sub

    <Fact>
    Public Sub ConnectionInfo_IsCheckedBeforeAnyConnection()
        Assert.True(IPAddressIsValid("192.168.1.20"))
        Assert.False(IPAddressIsValid("192.168.1"))
        Assert.False(IPAddressIsValid("192.168.1.256"))
        Assert.False(IPAddressIsValid("a.b.c.d"))
        Assert.False(IPAddressIsValid("10.0.0.70000"))
        ' Versions are compared part by part.
        Assert.True(DBVersionCheck("2.3", "2.2.2"))
        Assert.False(DBVersionCheck("2.0.0", "2.0.1"))
        Assert.Equal("it''s", FixQuotes("it's"))

        Dim connection As New clsMyConnection
        connection.ServerIP = "10.1.1.5"
        Assert.False(connection.ConnectionInfoValid())
        connection.UserName = "admin"
        Assert.False(connection.ConnectionInfoValidFLLog())

        ' A valid login reads the server's SQL port from the client's cache file.
        Dim cacheDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "AppData", "Roaming", "Dranetia")
        Dim cacheFile As String = Path.Combine(cacheDir, "ControlPointCache.xml")
        Dim created As Boolean = Not System.IO.File.Exists(cacheFile)
        If created Then
            ' A query that fails (here for want of the cache file) reports its own error.
            Dim command As New ADODB.Command
            command.CommandText = "SELECT 1"
            Dim failure As Exception = Assert.ThrowsAny(Of Exception)(Sub() connection.GetRecordset(command, False))
            Assert.Contains("ControlPointCache.xml", failure.Message)
            ' A failed open neither keeps the connections' lock nor releases one it never took.
            failure = Assert.ThrowsAny(Of Exception)(Sub() connection.ExecCommandNoReturnVal(command, False))
            Assert.Contains("ControlPointCache.xml", failure.Message)
            Assert.ThrowsAny(Of Exception)(Function() connection.GetDataSetFromSQL("SELECT 1"))
            Assert.True(System.Threading.Tasks.Task.Run(Sub() Assert.ThrowsAny(Of Exception)(Function() connection.GetDataSetFromSQL("SELECT 1"))).Wait(5000))
            Directory.CreateDirectory(cacheDir)
            System.IO.File.WriteAllText(cacheFile, "<Cache><Systems><System><IpAddress>10.1.1.5</IpAddress><SQLPort>1435</SQLPort></System></Systems></Cache>")
        End If
        Try
            connection.Password = "secret"
            Assert.True(connection.ConnectionInfoValidFLLog())
            If created Then
                ' The cached port follows the instance, if any.
                Assert.Equal("10.1.1.5,1435", DataSource(connection))
                connection.InstanceName = "RECORDER"
                Assert.Equal("RECORDER", InstanceHelper.GetInstanceName("10.1.1.5,1435"))
                Assert.True(connection.ConnectionInfoValid())
                Assert.Equal("10.1.1.5\RECORDER,1435", DataSource(connection))
                connection.InstanceName = ""
            End If
            ' A trusted connection to this machine's own address goes to the loopback address.
            Dim local As New clsMyConnection(True)
            local.ServerIP = System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName())(0).ToString()
            local.UserName = "admin"
            Assert.True(local.ConnectionInfoValid())
            Assert.Equal("127.0.0.1", DataSource(local))
        Finally
            If created Then System.IO.File.Delete(cacheFile)
        End Try
    End Sub

    Private Shared Function DataSource(ByVal connection As clsMyConnection) As String
        Return New System.Data.SqlClient.SqlConnectionStringBuilder(connection.BuildSqlCommand(New ADODB.Command).Connection.ConnectionString).DataSource
    End Function

    <Fact>
    Public Sub Commands_KeepTheirParameterTypesAndReportFailures()
        Dim connection As New clsMyConnection
        Dim command As New ADODB.Command
        command.CommandText = "SELECT 1"
        connection.AddParamToCommand(command, "pRate", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, 0.1234567891)
        connection.AddParamToCommand(command, "pWhen", ADODB.DataTypeEnum.adDBTimeStamp, ADODB.ParameterDirectionEnum.adParamInput, 0, #12/17/2026 9:30:00 AM#)
        Dim sqlCommand As System.Data.SqlClient.SqlCommand = connection.BuildSqlCommand(command)
        Assert.Equal(SqlDbType.Float, sqlCommand.Parameters("pRate").SqlDbType)
        Assert.Equal(SqlDbType.DateTime, sqlCommand.Parameters("pWhen").SqlDbType)
        ' A failed scalar query raises rather than returning Nothing as its result.
        Assert.ThrowsAny(Of Exception)(Function() connection.ExecCommand(command, True))
    End Sub
End Class
